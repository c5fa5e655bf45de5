Partial Class IOForm
    Inherits PLCForm

    Friend WithEvents Note06 As Label
    Friend WithEvents Note07 As Label
    Friend WithEvents Note08 As Label
    Friend WithEvents Note09 As Label
    Friend WithEvents Note10 As Label
    Friend WithEvents Note11 As Label
    Friend WithEvents Note12 As Label
    Friend WithEvents Note13 As Label
    Friend WithEvents Note14 As Label
    Friend WithEvents Note15 As Label
    Friend WithEvents MyButton1 As MyButton
    Friend WithEvents TableLayoutPanel17 As TableLayoutPanel
    Friend WithEvents ComboBox1 As ComboBox
    Friend WithEvents Label11 As Label
    Friend WithEvents NumericUpDown1 As NumericUpDown
    Friend WithEvents Label3 As Label
    Friend WithEvents TableLayoutPanel2 As TableLayoutPanel
    Friend WithEvents Label4 As Label
    Friend WithEvents ComboBox2 As ComboBox
    Friend WithEvents Label5 As Label
    Friend WithEvents NumericUpDown2 As NumericUpDown
    Friend WithEvents NumericUpDown4 As NumericUpDown
    Friend WithEvents TableLayoutPanel3 As TableLayoutPanel
    Friend WithEvents Label7 As Label
    Friend WithEvents ComboBox3 As ComboBox
    Friend WithEvents Label8 As Label
    Friend WithEvents NumericUpDown3 As NumericUpDown
    Friend WithEvents TableLayoutPanel4 As TableLayoutPanel
    Friend WithEvents PlcNumShow1 As PLCNumShow
    Friend WithEvents MyComboBox1 As MyComboBox
    Friend WithEvents Home As RadioButton
End Class
