Partial Class XTDMCForm
    Inherits PLCAP.PLCForm

    Friend WithEvents RLimit_U As MyNumericUpDown
    Friend WithEvents JOG_Slow As MyNumericUpDown
    Friend WithEvents JOG_Fast As MyNumericUpDown
    Friend WithEvents ComboBox1 As MyComboBox
    Friend WithEvents Enable As MyRadioButton
    Friend WithEvents Home_Mode As MyComboBox
    Friend WithEvents Home_OK As RadioButton
    Friend WithEvents Homeing As RadioButton
    Friend WithEvents ALM As RadioButton
    Friend WithEvents INP As RadioButton
    Friend WithEvents EL_P As RadioButton
    Friend WithEvents EL_N As RadioButton
    Friend WithEvents JOG_P As RadioButton
    Friend WithEvents JOG_N As RadioButton
    Friend WithEvents JOG_Fast_0 As RadioButton
    Friend WithEvents Home As RadioButton
    Friend WithEvents Busy As RadioButton
    Friend WithEvents RDY As RadioButton
    Friend WithEvents Panel1 As Panel
    Friend WithEvents TableLayoutPanel11 As TableLayoutPanel
    Friend WithEvents Remarks As MyTextBox_
    Friend WithEvents RDY_Polarity As MyComboBox
    Friend WithEvents INP_Polarity As MyComboBox
    Friend WithEvents ALM_Polarity As MyComboBox
    Friend WithEvents EL_P_Polarity As MyComboBox
    Friend WithEvents EL_N_Polarity As MyComboBox
    Friend WithEvents Home_Polarity As MyComboBox
    Friend WithEvents Enable_Polarity As MyComboBox
    Friend WithEvents ALMClr As MyRadioButton
    Friend WithEvents ZHOME As MyRadioButton
    Friend WithEvents PLSM_REQ As MyRadioButton
    Friend WithEvents MON_CLK As MyRadioButton
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents Label13 As Label
    Friend WithEvents Max_Vel As MyNumericUpDown
    Friend WithEvents Label14 As Label
    Friend WithEvents EncoderPos As MyLabel
    Friend WithEvents PlcButton1 As PLCButton
    Friend WithEvents PlcButton2 As PLCButton
    Friend WithEvents PlcButton3 As PLCButton
    Friend WithEvents Stop_ As MyButton
End Class
