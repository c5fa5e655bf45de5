Partial Class NiCamera
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents Rotate__ As MyNumericUpDown
    Friend WithEvents MyButton2 As MyButton
    Friend WithEvents MyButton1 As MyButton
    Friend WithEvents ExposureLabel As Label
    Friend WithEvents AutoExposure As MyButton
    Friend WithEvents GammaLabel As Label
    Friend WithEvents GainLabel As Label
    Friend WithEvents Exposure__ As MyNumericUpDown
    Friend WithEvents Gamma__ As MyNumericUpDown
    Friend WithEvents Gain__ As MyNumericUpDown
    Friend WithEvents 镜像 As MyComboBox
    Friend WithEvents ImageLabel As Label
    Friend WithEvents OperatorsSelect As MyComboBox
    Friend WithEvents 相机 As TabPage
    Friend WithEvents TableLayoutPanel3 As TableLayoutPanel
    Friend WithEvents MyButton3 As MyButton
    Private WithEvents attributeInfo As RichTextBox
    Private WithEvents rangeLabel As Label
    Private WithEvents tree As TreeView
    Friend WithEvents Panel1 As Panel
    Friend WithEvents boolControl As MyCheckBox
    Friend WithEvents commandControl As MyButton
    Friend WithEvents stringControl As MyTextBox_
    Friend WithEvents numericControl As MyNumericUpDown
    Friend WithEvents enumItemsBox As MyComboBox
    Friend WithEvents SplitContainer1 As SplitContainer
    Friend WithEvents TableLayoutPanel4 As TableLayoutPanel
    Friend WithEvents 清屏 As MyButton
    Friend WithEvents 截图 As MyButton
    Friend WithEvents ListView1 As ListView
    Friend WithEvents Button1 As Button
    Friend WithEvents 图片选择 As MyButton
    Friend WithEvents XLabel As ToolStripStatusLabel
    Friend WithEvents YLabel As ToolStripStatusLabel
    Friend WithEvents Button2 As Button
    Friend WithEvents Label1 As Label
    Friend WithEvents QueueEn As MyNumericUpDown
End Class
