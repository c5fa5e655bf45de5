Partial Class IOForm
    Inherits PLCAP.PLCForm

    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents Timer1 As Timer
    Friend WithEvents VScrollBar1 As VScrollBar
    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents TabPage3 As TabPage
    Friend WithEvents TabPage2 As TabPage
    Friend WithEvents Bit_Label As Label
    Friend WithEvents TabPage4 As TabPage
    Friend WithEvents TableLayoutPanel7 As TableLayoutPanel
    Friend WithEvents VScrollBar3 As VScrollBar
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents TableLayoutPanel9 As TableLayoutPanel
    Friend WithEvents VScrollBar2 As VScrollBar
    Friend WithEvents TableLayoutPanel100 As TableLayoutPanel
    Friend WithEvents DT_U As RadioButton
    Friend WithEvents Label6 As Label
    Friend WithEvents DT_S As RadioButton
    Friend WithEvents DT_DF As RadioButton
    Friend WithEvents DT_D As RadioButton
    Friend WithEvents DT_F As RadioButton
    Friend WithEvents DT_L As RadioButton
    Friend WithEvents Reg_Label As Label
    Friend WithEvents TableLayoutPanel11 As TableLayoutPanel
    Friend WithEvents MyComboBox2 As MyComboBox
    Friend WithEvents Label28 As Label
    Friend WithEvents AccLabel As Label
    Friend WithEvents Acc As MyTextBox_
    Friend WithEvents Label19 As Label
    Friend WithEvents Units As MyTextBox_
    Friend WithEvents Remarks As MyTextBox_
    Friend WithEvents Label14 As Label
    Friend WithEvents Label18 As Label
    Friend WithEvents Units_pls As Label
    Friend WithEvents DT_ULng As RadioButton
    Friend WithEvents DT_Lng As RadioButton
    Friend WithEvents RDY As RadioButton
    Friend WithEvents INP As RadioButton
    Friend WithEvents ALM As RadioButton
    Friend WithEvents EL_P As RadioButton
    Friend WithEvents EL_N As RadioButton
End Class
