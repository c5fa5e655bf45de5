Partial Class MyTextBox_
    Inherits System.Windows.Forms.TextBox

End Class
