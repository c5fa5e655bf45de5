Partial Class NiCamera
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Timer2 As System.Windows.Forms.Timer
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents GrayLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ImageViewer1 As NationalInstruments.Vision.WindowsForms.ImageViewer
    Friend WithEvents TabControl100 As System.Windows.Forms.TabControl
    Friend WithEvents 操作 As System.Windows.Forms.TabPage
    Friend WithEvents TableLayoutPanel48 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents 触发N As MyButton
    Friend WithEvents 编辑N As MyButton
    Friend WithEvents 模板编号 As MyComboBox
    Friend WithEvents 其他 As System.Windows.Forms.TabPage
    Friend WithEvents TableLayoutPanel6 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents org_xLabel As System.Windows.Forms.Label
    Friend WithEvents org_yLabel As System.Windows.Forms.Label
    Friend WithEvents org_xPix As System.Windows.Forms.Label
    Friend WithEvents org_yPix As System.Windows.Forms.Label
    Friend WithEvents RatioLabel As System.Windows.Forms.Label
    Friend WithEvents org_x As MyNumericUpDown
    Friend WithEvents org_y As MyNumericUpDown
    Friend WithEvents Ratio As MyNumericUpDown
    Friend WithEvents 特效 As System.Windows.Forms.TabPage
    Friend WithEvents TableLayoutPanel5 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TableLayoutPanel7 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents MorphologyCheckBox As MyCheckBox
    Friend WithEvents MorphologySize As MyNumericUpDown
    Friend WithEvents MorphologyModeLabel As System.Windows.Forms.Label
    Friend WithEvents Er As MyNumericUpDown
    Friend WithEvents MorphologyMode As MyComboBox
    Friend WithEvents MorphologySizeLabel As System.Windows.Forms.Label
    Friend WithEvents ErLabel As System.Windows.Forms.Label
    Friend WithEvents IntensifyLabel As System.Windows.Forms.Label
    Friend WithEvents Intensify As MyNumericUpDown
    Friend WithEvents ErCheckBox As MyCheckBox
    Friend WithEvents 图像 As System.Windows.Forms.TabPage
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OperatorsValue As MyNumericUpDown
    Friend WithEvents RotateLabel As Label
End Class
