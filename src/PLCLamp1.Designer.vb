Partial Class PLCLamp1
    Inherits System.Windows.Forms.Label

End Class
