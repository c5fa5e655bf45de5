Partial Class MyNumericUpDown
    Inherits System.Windows.Forms.NumericUpDown

End Class
