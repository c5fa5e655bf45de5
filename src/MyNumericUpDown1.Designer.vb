Partial Class MyNumericUpDown1
    Inherits System.Windows.Forms.NumericUpDown

End Class
