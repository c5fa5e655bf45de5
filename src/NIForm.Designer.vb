Partial Class NIForm
    Inherits PLCForm

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        components = New ComponentModel.Container()
        Dim resources As ComponentModel.ComponentResourceManager = New ComponentModel.ComponentResourceManager(GetType(NIForm))
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
        Me.AxCWIMAQViewer2 = New NationalInstruments.Vision.WindowsForms.ImageViewer()
        Me.AxCWIMAQViewer1 = New NationalInstruments.Vision.WindowsForms.ImageViewer()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.新建模板 = New PLCAP.MyButton()
        Me.Mode = New PLCAP.MyComboBox()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.参数 = New System.Windows.Forms.TabPage()
        Me.TableLayoutPanel4 = New System.Windows.Forms.TableLayoutPanel()
        Me.N6 = New PLCAP.MyNumericUpDown()
        Me.N5 = New PLCAP.MyNumericUpDown()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.N1 = New PLCAP.MyNumericUpDown()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.N2 = New PLCAP.MyNumericUpDown()
        Me.N3 = New PLCAP.MyNumericUpDown()
        Me.N4 = New PLCAP.MyNumericUpDown()
        Me.SubPixelAccuracy = New PLCAP.MyCheckBox()
        Me.设置 = New System.Windows.Forms.TabPage()
        Me.TableLayoutPanel5 = New System.Windows.Forms.TableLayoutPanel()
        Me.MyButton1 = New PLCAP.MyButton()
        Me.N20 = New PLCAP.MyNumericUpDown()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.N21 = New PLCAP.MyNumericUpDown()
        Me.N22 = New PLCAP.MyNumericUpDown()
        Me.N23 = New PLCAP.MyNumericUpDown()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.ER = New PLCAP.MyCheckBox()
        Me.Morphology = New PLCAP.MyCheckBox()
        Me.边缘 = New System.Windows.Forms.TabPage()
        Me.TableLayoutPanel6 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Contrast = New PLCAP.MyComboBox()
        Me.Strategy = New PLCAP.MyComboBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.N10 = New PLCAP.MyNumericUpDown()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.N11 = New PLCAP.MyNumericUpDown()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.N12 = New PLCAP.MyNumericUpDown()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.N13 = New PLCAP.MyNumericUpDown()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.保存 = New System.Windows.Forms.ToolStripButton()
        Me.编辑 = New System.Windows.Forms.ToolStripButton()
        Me.清屏 = New System.Windows.Forms.ToolStripButton()
        Me.触发 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.二值化 = New System.Windows.Forms.ToolStripButton()
        Me.规整图像 = New System.Windows.Forms.ToolStripButton()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.GrayLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.XLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.YLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.TableLayoutPanel3.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.参数.SuspendLayout()
        Me.TableLayoutPanel4.SuspendLayout()
        CType(Me.N6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.N5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.N1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.N2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.N3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.N4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.设置.SuspendLayout()
        Me.TableLayoutPanel5.SuspendLayout()
        CType(Me.N20, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.N21, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.N22, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.N23, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.边缘.SuspendLayout()
        Me.TableLayoutPanel6.SuspendLayout()
        CType(Me.N10, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.N11, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.N12, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.N13, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolStrip1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel3
        '
        resources.ApplyResources(Me.TableLayoutPanel3, "TableLayoutPanel3")
        Me.TableLayoutPanel3.Controls.Add(Me.AxCWIMAQViewer2, 1, 1)
        Me.TableLayoutPanel3.Controls.Add(Me.AxCWIMAQViewer1, 0, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.TableLayoutPanel1, 1, 2)
        Me.TableLayoutPanel3.Controls.Add(Me.ToolStrip1, 1, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.StatusStrip1, 0, 3)
        Me.TableLayoutPanel3.GrowStyle = System.Windows.Forms.TableLayoutPanelGrowStyle.FixedSize
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        '
        'AxCWIMAQViewer2
        '
        resources.ApplyResources(Me.AxCWIMAQViewer2, "AxCWIMAQViewer2")
        Me.AxCWIMAQViewer2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.AxCWIMAQViewer2.Name = "AxCWIMAQViewer2"
        Me.AxCWIMAQViewer2.ToolsShown = NationalInstruments.Vision.WindowsForms.ViewerTools.None
        Me.AxCWIMAQViewer2.ZoomToFit = True
        '
        'AxCWIMAQViewer1
        '
        resources.ApplyResources(Me.AxCWIMAQViewer1, "AxCWIMAQViewer1")
        Me.AxCWIMAQViewer1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.AxCWIMAQViewer1.Name = "AxCWIMAQViewer1"
        Me.TableLayoutPanel3.SetRowSpan(Me.AxCWIMAQViewer1, 3)
        Me.AxCWIMAQViewer1.ZoomToFit = True
        '
        'TableLayoutPanel1
        '
        resources.ApplyResources(Me.TableLayoutPanel1, "TableLayoutPanel1")
        Me.TableLayoutPanel1.Controls.Add(Me.TableLayoutPanel2, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.TabControl1, 0, 1)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel3.SetRowSpan(Me.TableLayoutPanel1, 2)
        '
        'TableLayoutPanel2
        '
        resources.ApplyResources(Me.TableLayoutPanel2, "TableLayoutPanel2")
        Me.TableLayoutPanel2.Controls.Add(Me.新建模板, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.Mode, 1, 0)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        '
        '新建模板
        '
        resources.ApplyResources(Me.新建模板, "新建模板")
        Me.新建模板.Door = False
        Me.新建模板.DoorNum = 0
        Me.新建模板.EEnabled = False
        Me.新建模板.Manual = True
        Me.新建模板.ManualNum = 0
        Me.新建模板.Name = "新建模板"
        Me.新建模板.TabStop = False
        Me.新建模板.UserNum = Module1._User.调机员
        Me.新建模板.UseVisualStyleBackColor = True
        '
        'Mode
        '
        resources.ApplyResources(Me.Mode, "Mode")
        Me.Mode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Mode.EEnabled = True
        Me.Mode.FormattingEnabled = True
        Me.Mode.Items.AddRange(New Object() {resources.GetString("Mode.Items"), resources.GetString("Mode.Items1"), resources.GetString("Mode.Items2"), resources.GetString("Mode.Items3"), resources.GetString("Mode.Items4"), resources.GetString("Mode.Items5"), resources.GetString("Mode.Items6"), resources.GetString("Mode.Items7"), resources.GetString("Mode.Items8"), resources.GetString("Mode.Items9"), resources.GetString("Mode.Items10"), resources.GetString("Mode.Items11"), resources.GetString("Mode.Items12"), resources.GetString("Mode.Items13"), resources.GetString("Mode.Items14"), resources.GetString("Mode.Items15"), resources.GetString("Mode.Items16"), resources.GetString("Mode.Items17"), resources.GetString("Mode.Items18")})
        Me.Mode.Manual = True
        Me.Mode.ManualNum = 0
        Me.Mode.Name = "Mode"
        Me.Mode.TabStop = False
        Me.Mode.UserNum = Module1._User.调机员
        '
        'TabControl1
        '
        resources.ApplyResources(Me.TabControl1, "TabControl1")
        Me.TabControl1.Controls.Add(Me.参数)
        Me.TabControl1.Controls.Add(Me.设置)
        Me.TabControl1.Controls.Add(Me.边缘)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        '
        '参数
        '
        resources.ApplyResources(Me.参数, "参数")
        Me.参数.BackColor = System.Drawing.SystemColors.Control
        Me.参数.Controls.Add(Me.TableLayoutPanel4)
        Me.参数.Name = "参数"
        '
        'TableLayoutPanel4
        '
        resources.ApplyResources(Me.TableLayoutPanel4, "TableLayoutPanel4")
        Me.TableLayoutPanel4.Controls.Add(Me.N6, 1, 5)
        Me.TableLayoutPanel4.Controls.Add(Me.N5, 1, 4)
        Me.TableLayoutPanel4.Controls.Add(Me.Label4, 0, 3)
        Me.TableLayoutPanel4.Controls.Add(Me.N1, 1, 0)
        Me.TableLayoutPanel4.Controls.Add(Me.Label6, 0, 5)
        Me.TableLayoutPanel4.Controls.Add(Me.Label5, 0, 4)
        Me.TableLayoutPanel4.Controls.Add(Me.Label1, 0, 0)
        Me.TableLayoutPanel4.Controls.Add(Me.Label2, 0, 1)
        Me.TableLayoutPanel4.Controls.Add(Me.Label3, 0, 2)
        Me.TableLayoutPanel4.Controls.Add(Me.N2, 1, 1)
        Me.TableLayoutPanel4.Controls.Add(Me.N3, 1, 2)
        Me.TableLayoutPanel4.Controls.Add(Me.N4, 1, 3)
        Me.TableLayoutPanel4.Controls.Add(Me.SubPixelAccuracy, 0, 6)
        Me.TableLayoutPanel4.Name = "TableLayoutPanel4"
        '
        'N6
        '
        resources.ApplyResources(Me.N6, "N6")
        Me.N6.BackColor = System.Drawing.SystemColors.MenuText
        Me.N6.ClickEdit = True
        Me.N6.EEnabled = True
        Me.N6.ForeColor = System.Drawing.Color.Yellow
        Me.N6.Manual = False
        Me.N6.ManualNum = 0
        Me.N6.MaxDifferent = 0R
        Me.N6.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.N6.Name = "N6"
        Me.N6.TabStop = False
        Me.N6.UserNum = Module1._User.调机员
        Me.N6.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'N5
        '
        resources.ApplyResources(Me.N5, "N5")
        Me.N5.BackColor = System.Drawing.SystemColors.MenuText
        Me.N5.ClickEdit = True
        Me.N5.EEnabled = True
        Me.N5.ForeColor = System.Drawing.Color.Yellow
        Me.N5.Manual = False
        Me.N5.ManualNum = 0
        Me.N5.MaxDifferent = 0R
        Me.N5.Maximum = New Decimal(New Integer() {180, 0, 0, 0})
        Me.N5.Minimum = New Decimal(New Integer() {5, 0, 0, 0})
        Me.N5.Name = "N5"
        Me.N5.TabStop = False
        Me.N5.UserNum = Module1._User.调机员
        Me.N5.Value = New Decimal(New Integer() {45, 0, 0, 0})
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'N1
        '
        resources.ApplyResources(Me.N1, "N1")
        Me.N1.BackColor = System.Drawing.SystemColors.MenuText
        Me.N1.ClickEdit = False
        Me.N1.EEnabled = True
        Me.N1.ForeColor = System.Drawing.Color.Yellow
        Me.N1.Manual = False
        Me.N1.ManualNum = 0
        Me.N1.MaxDifferent = 0R
        Me.N1.Maximum = New Decimal(New Integer() {640, 0, 0, 0})
        Me.N1.Minimum = New Decimal(New Integer() {640, 0, 0, -2147483648})
        Me.N1.Name = "N1"
        Me.N1.TabStop = False
        Me.N1.UserNum = Module1._User.调机员
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'N2
        '
        resources.ApplyResources(Me.N2, "N2")
        Me.N2.BackColor = System.Drawing.SystemColors.MenuText
        Me.N2.ClickEdit = False
        Me.N2.EEnabled = True
        Me.N2.ForeColor = System.Drawing.Color.Yellow
        Me.N2.Manual = False
        Me.N2.ManualNum = 0
        Me.N2.MaxDifferent = 0R
        Me.N2.Maximum = New Decimal(New Integer() {480, 0, 0, 0})
        Me.N2.Minimum = New Decimal(New Integer() {480, 0, 0, -2147483648})
        Me.N2.Name = "N2"
        Me.N2.TabStop = False
        Me.N2.UserNum = Module1._User.调机员
        '
        'N3
        '
        resources.ApplyResources(Me.N3, "N3")
        Me.N3.BackColor = System.Drawing.SystemColors.MenuText
        Me.N3.ClickEdit = True
        Me.N3.EEnabled = True
        Me.N3.ForeColor = System.Drawing.Color.Yellow
        Me.N3.Manual = False
        Me.N3.ManualNum = 0
        Me.N3.MaxDifferent = 0R
        Me.N3.Minimum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.N3.Name = "N3"
        Me.N3.TabStop = False
        Me.N3.UserNum = Module1._User.调机员
        Me.N3.Value = New Decimal(New Integer() {60, 0, 0, 0})
        '
        'N4
        '
        resources.ApplyResources(Me.N4, "N4")
        Me.N4.BackColor = System.Drawing.SystemColors.MenuText
        Me.N4.ClickEdit = True
        Me.N4.EEnabled = True
        Me.N4.ForeColor = System.Drawing.Color.Yellow
        Me.N4.Manual = False
        Me.N4.ManualNum = 0
        Me.N4.MaxDifferent = 0R
        Me.N4.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.N4.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.N4.Name = "N4"
        Me.N4.TabStop = False
        Me.N4.UserNum = Module1._User.调机员
        Me.N4.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'SubPixelAccuracy
        '
        resources.ApplyResources(Me.SubPixelAccuracy, "SubPixelAccuracy")
        Me.TableLayoutPanel4.SetColumnSpan(Me.SubPixelAccuracy, 2)
        Me.SubPixelAccuracy.EEnabled = True
        Me.SubPixelAccuracy.Manual = False
        Me.SubPixelAccuracy.ManualNum = 0
        Me.SubPixelAccuracy.Name = "SubPixelAccuracy"
        Me.SubPixelAccuracy.TabStop = False
        Me.SubPixelAccuracy.UserNum = Module1._User.调机员
        Me.SubPixelAccuracy.UseVisualStyleBackColor = True
        '
        '设置
        '
        resources.ApplyResources(Me.设置, "设置")
        Me.设置.BackColor = System.Drawing.SystemColors.Control
        Me.设置.Controls.Add(Me.TableLayoutPanel5)
        Me.设置.Name = "设置"
        '
        'TableLayoutPanel5
        '
        resources.ApplyResources(Me.TableLayoutPanel5, "TableLayoutPanel5")
        Me.TableLayoutPanel5.Controls.Add(Me.MyButton1, 2, 0)
        Me.TableLayoutPanel5.Controls.Add(Me.N20, 1, 0)
        Me.TableLayoutPanel5.Controls.Add(Me.Label20, 0, 0)
        Me.TableLayoutPanel5.Controls.Add(Me.N21, 1, 1)
        Me.TableLayoutPanel5.Controls.Add(Me.N22, 1, 2)
        Me.TableLayoutPanel5.Controls.Add(Me.N23, 1, 3)
        Me.TableLayoutPanel5.Controls.Add(Me.Label21, 0, 1)
        Me.TableLayoutPanel5.Controls.Add(Me.Label22, 0, 2)
        Me.TableLayoutPanel5.Controls.Add(Me.Label23, 0, 3)
        Me.TableLayoutPanel5.Controls.Add(Me.ER, 1, 4)
        Me.TableLayoutPanel5.Controls.Add(Me.Morphology, 1, 5)
        Me.TableLayoutPanel5.Name = "TableLayoutPanel5"
        '
        'MyButton1
        '
        resources.ApplyResources(Me.MyButton1, "MyButton1")
        Me.MyButton1.Door = False
        Me.MyButton1.DoorNum = 0
        Me.MyButton1.EEnabled = True
        Me.MyButton1.Manual = True
        Me.MyButton1.ManualNum = 0
        Me.MyButton1.Name = "MyButton1"
        Me.TableLayoutPanel5.SetRowSpan(Me.MyButton1, 2)
        Me.MyButton1.TabStop = False
        Me.MyButton1.UserNum = Module1._User.调机员
        Me.MyButton1.UseVisualStyleBackColor = True
        '
        'N20
        '
        resources.ApplyResources(Me.N20, "N20")
        Me.N20.BackColor = System.Drawing.SystemColors.MenuText
        Me.N20.ClickEdit = True
        Me.N20.EEnabled = True
        Me.N20.ForeColor = System.Drawing.Color.Yellow
        Me.N20.Manual = False
        Me.N20.ManualNum = 0
        Me.N20.MaxDifferent = 0R
        Me.N20.Maximum = New Decimal(New Integer() {1280, 0, 0, 0})
        Me.N20.Minimum = New Decimal(New Integer() {640, 0, 0, -2147483648})
        Me.N20.Name = "N20"
        Me.N20.TabStop = False
        Me.N20.UserNum = Module1._User.调机员
        '
        'Label20
        '
        resources.ApplyResources(Me.Label20, "Label20")
        Me.Label20.Name = "Label20"
        '
        'N21
        '
        resources.ApplyResources(Me.N21, "N21")
        Me.N21.BackColor = System.Drawing.SystemColors.MenuText
        Me.N21.ClickEdit = True
        Me.N21.EEnabled = True
        Me.N21.ForeColor = System.Drawing.Color.Yellow
        Me.N21.Manual = False
        Me.N21.ManualNum = 0
        Me.N21.MaxDifferent = 0R
        Me.N21.Maximum = New Decimal(New Integer() {960, 0, 0, 0})
        Me.N21.Minimum = New Decimal(New Integer() {480, 0, 0, -2147483648})
        Me.N21.Name = "N21"
        Me.N21.TabStop = False
        Me.N21.UserNum = Module1._User.调机员
        '
        'N22
        '
        resources.ApplyResources(Me.N22, "N22")
        Me.N22.BackColor = System.Drawing.SystemColors.MenuText
        Me.N22.ClickEdit = True
        Me.N22.EEnabled = True
        Me.N22.ForeColor = System.Drawing.Color.Yellow
        Me.N22.Manual = False
        Me.N22.ManualNum = 0
        Me.N22.MaxDifferent = 0R
        Me.N22.Maximum = New Decimal(New Integer() {640, 0, 0, 0})
        Me.N22.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.N22.Name = "N22"
        Me.N22.TabStop = False
        Me.N22.UserNum = Module1._User.调机员
        Me.N22.Value = New Decimal(New Integer() {640, 0, 0, 0})
        '
        'N23
        '
        resources.ApplyResources(Me.N23, "N23")
        Me.N23.BackColor = System.Drawing.SystemColors.MenuText
        Me.N23.ClickEdit = True
        Me.N23.EEnabled = True
        Me.N23.ForeColor = System.Drawing.Color.Yellow
        Me.N23.Manual = False
        Me.N23.ManualNum = 0
        Me.N23.MaxDifferent = 0R
        Me.N23.Maximum = New Decimal(New Integer() {480, 0, 0, 0})
        Me.N23.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.N23.Name = "N23"
        Me.N23.TabStop = False
        Me.N23.UserNum = Module1._User.调机员
        Me.N23.Value = New Decimal(New Integer() {480, 0, 0, 0})
        '
        'Label21
        '
        resources.ApplyResources(Me.Label21, "Label21")
        Me.Label21.Name = "Label21"
        '
        'Label22
        '
        resources.ApplyResources(Me.Label22, "Label22")
        Me.Label22.Name = "Label22"
        '
        'Label23
        '
        resources.ApplyResources(Me.Label23, "Label23")
        Me.Label23.Name = "Label23"
        '
        'ER
        '
        resources.ApplyResources(Me.ER, "ER")
        Me.ER.EEnabled = True
        Me.ER.Manual = False
        Me.ER.ManualNum = 0
        Me.ER.Name = "ER"
        Me.ER.TabStop = False
        Me.ER.UserNum = Module1._User.调机员
        Me.ER.UseVisualStyleBackColor = True
        '
        'Morphology
        '
        resources.ApplyResources(Me.Morphology, "Morphology")
        Me.Morphology.EEnabled = True
        Me.Morphology.Manual = False
        Me.Morphology.ManualNum = 0
        Me.Morphology.Name = "Morphology"
        Me.Morphology.TabStop = False
        Me.Morphology.UserNum = Module1._User.调机员
        Me.Morphology.UseVisualStyleBackColor = True
        '
        '边缘
        '
        resources.ApplyResources(Me.边缘, "边缘")
        Me.边缘.BackColor = System.Drawing.SystemColors.Control
        Me.边缘.Controls.Add(Me.TableLayoutPanel6)
        Me.边缘.Name = "边缘"
        '
        'TableLayoutPanel6
        '
        resources.ApplyResources(Me.TableLayoutPanel6, "TableLayoutPanel6")
        Me.TableLayoutPanel6.Controls.Add(Me.Label15, 0, 5)
        Me.TableLayoutPanel6.Controls.Add(Me.Label14, 0, 4)
        Me.TableLayoutPanel6.Controls.Add(Me.Contrast, 1, 4)
        Me.TableLayoutPanel6.Controls.Add(Me.Strategy, 1, 5)
        Me.TableLayoutPanel6.Controls.Add(Me.Label10, 0, 0)
        Me.TableLayoutPanel6.Controls.Add(Me.N10, 1, 0)
        Me.TableLayoutPanel6.Controls.Add(Me.Label11, 0, 1)
        Me.TableLayoutPanel6.Controls.Add(Me.N11, 1, 1)
        Me.TableLayoutPanel6.Controls.Add(Me.Label12, 0, 2)
        Me.TableLayoutPanel6.Controls.Add(Me.N12, 1, 2)
        Me.TableLayoutPanel6.Controls.Add(Me.Label13, 0, 3)
        Me.TableLayoutPanel6.Controls.Add(Me.N13, 1, 3)
        Me.TableLayoutPanel6.GrowStyle = System.Windows.Forms.TableLayoutPanelGrowStyle.FixedSize
        Me.TableLayoutPanel6.Name = "TableLayoutPanel6"
        '
        'Label15
        '
        resources.ApplyResources(Me.Label15, "Label15")
        Me.Label15.Name = "Label15"
        '
        'Label14
        '
        resources.ApplyResources(Me.Label14, "Label14")
        Me.Label14.Name = "Label14"
        '
        'Contrast
        '
        resources.ApplyResources(Me.Contrast, "Contrast")
        Me.TableLayoutPanel6.SetColumnSpan(Me.Contrast, 2)
        Me.Contrast.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Contrast.EEnabled = True
        Me.Contrast.FormattingEnabled = True
        Me.Contrast.Manual = False
        Me.Contrast.ManualNum = 0
        Me.Contrast.Name = "Contrast"
        Me.Contrast.TabStop = False
        Me.Contrast.UserNum = Module1._User.调机员
        '
        'Strategy
        '
        resources.ApplyResources(Me.Strategy, "Strategy")
        Me.TableLayoutPanel6.SetColumnSpan(Me.Strategy, 2)
        Me.Strategy.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Strategy.EEnabled = True
        Me.Strategy.FormattingEnabled = True
        Me.Strategy.Manual = False
        Me.Strategy.ManualNum = 0
        Me.Strategy.Name = "Strategy"
        Me.Strategy.TabStop = False
        Me.Strategy.UserNum = Module1._User.调机员
        '
        'Label10
        '
        resources.ApplyResources(Me.Label10, "Label10")
        Me.Label10.Name = "Label10"
        '
        'N10
        '
        resources.ApplyResources(Me.N10, "N10")
        Me.N10.BackColor = System.Drawing.SystemColors.MenuText
        Me.N10.ClickEdit = True
        Me.N10.EEnabled = True
        Me.N10.ForeColor = System.Drawing.Color.Yellow
        Me.N10.Manual = False
        Me.N10.ManualNum = 0
        Me.N10.MaxDifferent = 0R
        Me.N10.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.N10.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.N10.Name = "N10"
        Me.N10.TabStop = False
        Me.N10.UserNum = Module1._User.调机员
        Me.N10.Value = New Decimal(New Integer() {75, 0, 0, 0})
        '
        'Label11
        '
        resources.ApplyResources(Me.Label11, "Label11")
        Me.Label11.Name = "Label11"
        '
        'N11
        '
        resources.ApplyResources(Me.N11, "N11")
        Me.N11.BackColor = System.Drawing.SystemColors.MenuText
        Me.N11.ClickEdit = True
        Me.N11.EEnabled = True
        Me.N11.ForeColor = System.Drawing.Color.Yellow
        Me.N11.Manual = False
        Me.N11.ManualNum = 0
        Me.N11.MaxDifferent = 0R
        Me.N11.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.N11.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.N11.Name = "N11"
        Me.N11.TabStop = False
        Me.N11.UserNum = Module1._User.调机员
        Me.N11.Value = New Decimal(New Integer() {25, 0, 0, 0})
        '
        'Label12
        '
        resources.ApplyResources(Me.Label12, "Label12")
        Me.Label12.Name = "Label12"
        '
        'N12
        '
        resources.ApplyResources(Me.N12, "N12")
        Me.N12.BackColor = System.Drawing.SystemColors.MenuText
        Me.N12.ClickEdit = True
        Me.N12.EEnabled = True
        Me.N12.ForeColor = System.Drawing.Color.Yellow
        Me.N12.Manual = False
        Me.N12.ManualNum = 0
        Me.N12.MaxDifferent = 0R
        Me.N12.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.N12.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.N12.Name = "N12"
        Me.N12.TabStop = False
        Me.N12.UserNum = Module1._User.调机员
        Me.N12.Value = New Decimal(New Integer() {15, 0, 0, 0})
        '
        'Label13
        '
        resources.ApplyResources(Me.Label13, "Label13")
        Me.Label13.Name = "Label13"
        '
        'N13
        '
        resources.ApplyResources(Me.N13, "N13")
        Me.N13.BackColor = System.Drawing.SystemColors.MenuText
        Me.N13.ClickEdit = True
        Me.N13.EEnabled = True
        Me.N13.ForeColor = System.Drawing.Color.Yellow
        Me.N13.Manual = False
        Me.N13.ManualNum = 0
        Me.N13.MaxDifferent = 0R
        Me.N13.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.N13.Name = "N13"
        Me.N13.TabStop = False
        Me.N13.UserNum = Module1._User.调机员
        Me.N13.Value = New Decimal(New Integer() {15, 0, 0, 0})
        '
        'ToolStrip1
        '
        resources.ApplyResources(Me.ToolStrip1, "ToolStrip1")
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.保存, Me.编辑, Me.清屏, Me.触发, Me.ToolStripSeparator1, Me.二值化, Me.规整图像})
        Me.ToolStrip1.Name = "ToolStrip1"
        '
        '保存
        '
        resources.ApplyResources(Me.保存, "保存")
        Me.保存.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.保存.Image = My.Resources.Resources.saveHS
        Me.保存.Name = "保存"
        '
        '编辑
        '
        resources.ApplyResources(Me.编辑, "编辑")
        Me.编辑.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.编辑.Image = My.Resources.Resources.EditTableHS
        Me.编辑.Name = "编辑"
        '
        '清屏
        '
        resources.ApplyResources(Me.清屏, "清屏")
        Me.清屏.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.清屏.Name = "清屏"
        '
        '触发
        '
        resources.ApplyResources(Me.触发, "触发")
        Me.触发.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.触发.Image = My.Resources.Resources.DataContainer_MoveLastHS
        Me.触发.Name = "触发"
        '
        'ToolStripSeparator1
        '
        resources.ApplyResources(Me.ToolStripSeparator1, "ToolStripSeparator1")
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        '
        '二值化
        '
        resources.ApplyResources(Me.二值化, "二值化")
        Me.二值化.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.二值化.Name = "二值化"
        '
        '规整图像
        '
        resources.ApplyResources(Me.规整图像, "规整图像")
        Me.规整图像.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.规整图像.Image = My.Resources.Resources.Pointer
        Me.规整图像.Name = "规整图像"
        '
        'StatusStrip1
        '
        resources.ApplyResources(Me.StatusStrip1, "StatusStrip1")
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.GrayLabel, Me.ToolLabel, Me.XLabel, Me.YLabel})
        Me.StatusStrip1.Name = "StatusStrip1"
        '
        'GrayLabel
        '
        resources.ApplyResources(Me.GrayLabel, "GrayLabel")
        Me.GrayLabel.Name = "GrayLabel"
        '
        'ToolLabel
        '
        resources.ApplyResources(Me.ToolLabel, "ToolLabel")
        Me.ToolLabel.Margin = New System.Windows.Forms.Padding(20, 3, 0, 2)
        Me.ToolLabel.Name = "ToolLabel"
        '
        'XLabel
        '
        resources.ApplyResources(Me.XLabel, "XLabel")
        Me.XLabel.Margin = New System.Windows.Forms.Padding(20, 3, 0, 2)
        Me.XLabel.Name = "XLabel"
        '
        'YLabel
        '
        resources.ApplyResources(Me.YLabel, "YLabel")
        Me.YLabel.Margin = New System.Windows.Forms.Padding(20, 3, 0, 2)
        Me.YLabel.Name = "YLabel"
        '
        'Timer1
        '
        Me.Timer1.Interval = 10
        '
        'Timer2
        '
        Me.Timer2.Interval = 10
        '
        'NIForm
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TableLayoutPanel3)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "NIForm"
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.TableLayoutPanel3.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.参数.ResumeLayout(False)
        Me.TableLayoutPanel4.ResumeLayout(False)
        Me.TableLayoutPanel4.PerformLayout()
        CType(Me.N6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.N5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.N1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.N2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.N3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.N4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.设置.ResumeLayout(False)
        Me.TableLayoutPanel5.ResumeLayout(False)
        Me.TableLayoutPanel5.PerformLayout()
        CType(Me.N20, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.N21, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.N22, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.N23, System.ComponentModel.ISupportInitialize).EndInit()
        Me.边缘.ResumeLayout(False)
        Me.TableLayoutPanel6.ResumeLayout(False)
        Me.TableLayoutPanel6.PerformLayout()
        CType(Me.N10, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.N11, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.N12, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.N13, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub


End Class
