Partial Class BKForm
    Inherits PLCAP.PLCForm

    Friend WithEvents Label37 As System.Windows.Forms.Label
    Friend WithEvents PlcNumInput11 As PLCAP.PLCNumInput
    Friend WithEvents Label38 As System.Windows.Forms.Label
    Friend WithEvents Label41 As System.Windows.Forms.Label
    Friend WithEvents Label42 As System.Windows.Forms.Label
    Friend WithEvents PlcNumInput5 As PLCAP.PLCNumInput
    Friend WithEvents Label43 As System.Windows.Forms.Label
    Friend WithEvents PlcNumInput6 As PLCAP.PLCNumInput
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents Label44 As System.Windows.Forms.Label
    Friend WithEvents PlcNumInput7 As PLCAP.PLCNumInput
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents Label40 As System.Windows.Forms.Label
    Friend WithEvents PlcNumInput8 As PLCAP.PLCNumInput
    Friend WithEvents MyComboBox1 As PLCAP.MyComboBox
    Friend WithEvents Label39 As System.Windows.Forms.Label
    Friend WithEvents MyComboBox2 As PLCAP.MyComboBox
    Friend WithEvents PlcNumInput17 As PLCAP.PLCNumInput
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents TableLayoutPanel3 As TableLayoutPanel
    Friend WithEvents Label18 As Label
    Friend WithEvents PlcNumInput3 As PLCNumInput
    Friend WithEvents Label17 As Label
    Friend WithEvents Label12 As Label
    Friend WithEvents PlcNumInput2 As PLCNumInput
    Friend WithEvents Label9 As Label
    Friend WithEvents PlcNumInput1 As PLCNumInput
    Friend WithEvents Label2 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents 银胶 As GroupBox
    Friend WithEvents TableLayoutPanel8 As TableLayoutPanel
    Friend WithEvents Label48 As Label
    Friend WithEvents GroupBox8 As GroupBox
    Friend WithEvents TableLayoutPanel9 As TableLayoutPanel
    Friend WithEvents Label24 As Label
    Friend WithEvents PlcNumInput18 As PLCNumInput
    Friend WithEvents Label25 As Label
End Class
