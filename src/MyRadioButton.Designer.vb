Partial Class MyRadioButton
    Inherits System.Windows.Forms.RadioButton

End Class
