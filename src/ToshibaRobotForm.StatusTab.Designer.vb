Partial Class ToshibaRobotForm
    Inherits PLCForm

    Friend WithEvents TableLayoutPanel4 As TableLayoutPanel
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents X轴 As Label
    Friend WithEvents Y轴 As Label
    Friend WithEvents C轴 As Label
    Friend WithEvents Timer1 As Timer
    Friend WithEvents SVON As MyButton
    Friend WithEvents SV_RDY As RadioButton
    Friend WithEvents EMG_ST As RadioButton
    Friend WithEvents Z轴 As Label
    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents AxisState As TabPage
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents TableLayoutPanel10 As TableLayoutPanel
    Friend WithEvents TabPage2 As TabPage
    Friend WithEvents TableLayoutPanel11 As TableLayoutPanel
    Friend WithEvents TabPage3 As TabPage
    Friend WithEvents TabPage4 As TabPage
    Friend WithEvents TabPage5 As TabPage
    Friend WithEvents TabPage6 As TabPage
    Friend WithEvents TableLayoutPanel12 As TableLayoutPanel
    Friend WithEvents TableLayoutPanel13 As TableLayoutPanel
    Friend WithEvents TableLayoutPanel14 As TableLayoutPanel
    Friend WithEvents TableLayoutPanel15 As TableLayoutPanel
    Friend WithEvents 关节2 As Label
    Friend WithEvents 关节1 As Label
    Friend WithEvents 关节3 As Label
    Friend WithEvents 关节4 As Label
    Friend WithEvents ACK As RadioButton
    Friend WithEvents TEACH As RadioButton
    Friend WithEvents INT As RadioButton
    Friend WithEvents EXTSIG As RadioButton
    Friend WithEvents EXTHOST As RadioButton
    Friend WithEvents SYS_RDY As RadioButton
    Friend WithEvents AUTORUN As RadioButton
    Friend WithEvents CYC_END As RadioButton
    Friend WithEvents LOW_ST As RadioButton
    Friend WithEvents BT_ALM As RadioButton
    Friend WithEvents ALARM As RadioButton
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents AlmInfo As ListBox
    Friend WithEvents TableLayoutPanel2 As TableLayoutPanel
    Friend WithEvents 错误复位 As MyButton
    Friend WithEvents 执行状态 As Label
    Friend WithEvents 程序执行行号 As Label

    Friend WithEvents IP0 As RadioButton
End Class
