Partial Class NIForm
    Inherits PLCForm

    Friend WithEvents TableLayoutPanel3 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents AxCWIMAQViewer2 As NationalInstruments.Vision.WindowsForms.ImageViewer
    Public WithEvents AxCWIMAQViewer1 As NationalInstruments.Vision.WindowsForms.ImageViewer
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TableLayoutPanel4 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents N1 As MyNumericUpDown
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents N2 As MyNumericUpDown
    Friend WithEvents N3 As MyNumericUpDown
    Friend WithEvents 新建模板 As MyButton
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Timer2 As System.Windows.Forms.Timer
    Friend WithEvents Mode As MyComboBox
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents 参数 As System.Windows.Forms.TabPage
    Friend WithEvents 边缘 As System.Windows.Forms.TabPage
    Friend WithEvents TableLayoutPanel6 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents N10 As MyNumericUpDown
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents N11 As MyNumericUpDown
    Friend WithEvents N12 As MyNumericUpDown
    Friend WithEvents N5 As MyNumericUpDown
    Friend WithEvents N6 As MyNumericUpDown
    Friend WithEvents SubPixelAccuracy As MyCheckBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents N4 As MyNumericUpDown
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Contrast As MyComboBox
End Class
