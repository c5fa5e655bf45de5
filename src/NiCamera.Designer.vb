Partial Class NiCamera
    Inherits System.Windows.Forms.UserControl

    'NOTE: 以下过程是 Windows 窗体设计器所必需的
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As ComponentModel.ComponentResourceManager = New ComponentModel.ComponentResourceManager(GetType(NiCamera))
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.TableLayoutPanel4 = New System.Windows.Forms.TableLayoutPanel()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.ImageViewer1 = New NationalInstruments.Vision.WindowsForms.ImageViewer()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.GrayLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.XLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.YLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.TabControl100 = New System.Windows.Forms.TabControl()
        Me.操作 = New System.Windows.Forms.TabPage()
        Me.TableLayoutPanel48 = New System.Windows.Forms.TableLayoutPanel()
        Me.图片选择 = New PLCAP.MyButton()
        Me.模板编号 = New PLCAP.MyComboBox()
        Me.触发N = New PLCAP.MyButton()
        Me.编辑N = New PLCAP.MyButton()
        Me.截图 = New PLCAP.MyButton()
        Me.清屏 = New PLCAP.MyButton()
        Me.ListView1 = New System.Windows.Forms.ListView()
        Me.其他 = New System.Windows.Forms.TabPage()
        Me.TableLayoutPanel6 = New System.Windows.Forms.TableLayoutPanel()
        Me.org_xLabel = New System.Windows.Forms.Label()
        Me.org_yLabel = New System.Windows.Forms.Label()
        Me.org_xPix = New System.Windows.Forms.Label()
        Me.org_yPix = New System.Windows.Forms.Label()
        Me.org_x = New PLCAP.MyNumericUpDown()
        Me.org_y = New PLCAP.MyNumericUpDown()
        Me.Ratio = New PLCAP.MyNumericUpDown()
        Me.RatioLabel = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.QueueEn = New PLCAP.MyNumericUpDown()
        Me.特效 = New System.Windows.Forms.TabPage()
        Me.TableLayoutPanel5 = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel7 = New System.Windows.Forms.TableLayoutPanel()
        Me.MorphologyCheckBox = New PLCAP.MyCheckBox()
        Me.MorphologySize = New PLCAP.MyNumericUpDown()
        Me.MorphologyModeLabel = New System.Windows.Forms.Label()
        Me.Er = New PLCAP.MyNumericUpDown()
        Me.MorphologyMode = New PLCAP.MyComboBox()
        Me.MorphologySizeLabel = New System.Windows.Forms.Label()
        Me.ErLabel = New System.Windows.Forms.Label()
        Me.IntensifyLabel = New System.Windows.Forms.Label()
        Me.Intensify = New PLCAP.MyNumericUpDown()
        Me.ErCheckBox = New PLCAP.MyCheckBox()
        Me.图像 = New System.Windows.Forms.TabPage()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.ExposureLabel = New System.Windows.Forms.Label()
        Me.AutoExposure = New PLCAP.MyButton()
        Me.Exposure__ = New PLCAP.MyNumericUpDown()
        Me.RotateLabel = New System.Windows.Forms.Label()
        Me.Rotate__ = New PLCAP.MyNumericUpDown()
        Me.镜像 = New PLCAP.MyComboBox()
        Me.ImageLabel = New System.Windows.Forms.Label()
        Me.OperatorsValue = New PLCAP.MyNumericUpDown()
        Me.OperatorsSelect = New PLCAP.MyComboBox()
        Me.GammaLabel = New System.Windows.Forms.Label()
        Me.GainLabel = New System.Windows.Forms.Label()
        Me.Gamma__ = New PLCAP.MyNumericUpDown()
        Me.Gain__ = New PLCAP.MyNumericUpDown()
        Me.MyButton1 = New PLCAP.MyButton()
        Me.MyButton2 = New PLCAP.MyButton()
        Me.相机 = New System.Windows.Forms.TabPage()
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
        Me.MyButton3 = New PLCAP.MyButton()
        Me.attributeInfo = New System.Windows.Forms.RichTextBox()
        Me.rangeLabel = New System.Windows.Forms.Label()
        Me.tree = New System.Windows.Forms.TreeView()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.boolControl = New PLCAP.MyCheckBox()
        Me.commandControl = New PLCAP.MyButton()
        Me.stringControl = New PLCAP.MyTextBox_()
        Me.numericControl = New PLCAP.MyNumericUpDown()
        Me.enumItemsBox = New PLCAP.MyComboBox()
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.TableLayoutPanel4.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.TabControl100.SuspendLayout()
        Me.操作.SuspendLayout()
        Me.TableLayoutPanel48.SuspendLayout()
        Me.其他.SuspendLayout()
        Me.TableLayoutPanel6.SuspendLayout()
        CType(Me.org_x, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.org_y, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Ratio, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.QueueEn, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.特效.SuspendLayout()
        Me.TableLayoutPanel5.SuspendLayout()
        Me.TableLayoutPanel7.SuspendLayout()
        CType(Me.MorphologySize, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Er, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Intensify, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.图像.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        CType(Me.Exposure__, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Rotate__, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.OperatorsValue, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Gamma__, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Gain__, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.相机.SuspendLayout()
        Me.TableLayoutPanel3.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.numericControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.SplitContainer1, "SplitContainer1")
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.TableLayoutPanel4)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.TabControl100)
        '
        'TableLayoutPanel4
        '
        resources.ApplyResources(Me.TableLayoutPanel4, "TableLayoutPanel4")
        Me.TableLayoutPanel4.Controls.Add(Me.Button2, 0, 1)
        Me.TableLayoutPanel4.Controls.Add(Me.ImageViewer1, 0, 0)
        Me.TableLayoutPanel4.Controls.Add(Me.StatusStrip1, 0, 1)
        Me.TableLayoutPanel4.Controls.Add(Me.Button1, 2, 1)
        Me.TableLayoutPanel4.Name = "TableLayoutPanel4"
        '
        'Button2
        '
        resources.ApplyResources(Me.Button2, "Button2")
        Me.Button2.Name = "Button2"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'ImageViewer1
        '
        Me.ImageViewer1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TableLayoutPanel4.SetColumnSpan(Me.ImageViewer1, 3)
        resources.ApplyResources(Me.ImageViewer1, "ImageViewer1")
        Me.ImageViewer1.Name = "ImageViewer1"
        Me.ImageViewer1.ZoomToFit = True
        '
        'StatusStrip1
        '
        resources.ApplyResources(Me.StatusStrip1, "StatusStrip1")
        Me.StatusStrip1.GripMargin = New System.Windows.Forms.Padding(0)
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
        Me.XLabel.Margin = New System.Windows.Forms.Padding(20, 3, 0, 2)
        Me.XLabel.Name = "XLabel"
        resources.ApplyResources(Me.XLabel, "XLabel")
        '
        'YLabel
        '
        Me.YLabel.Margin = New System.Windows.Forms.Padding(20, 3, 0, 2)
        Me.YLabel.Name = "YLabel"
        resources.ApplyResources(Me.YLabel, "YLabel")
        '
        'Button1
        '
        resources.ApplyResources(Me.Button1, "Button1")
        Me.Button1.Name = "Button1"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'TabControl100
        '
        Me.TabControl100.Controls.Add(Me.操作)
        Me.TabControl100.Controls.Add(Me.其他)
        Me.TabControl100.Controls.Add(Me.特效)
        Me.TabControl100.Controls.Add(Me.图像)
        Me.TabControl100.Controls.Add(Me.相机)
        resources.ApplyResources(Me.TabControl100, "TabControl100")
        Me.TabControl100.Name = "TabControl100"
        Me.TabControl100.SelectedIndex = 0
        Me.TabControl100.SizeMode = System.Windows.Forms.TabSizeMode.Fixed
        '
        '操作
        '
        Me.操作.BackColor = System.Drawing.SystemColors.Control
        Me.操作.Controls.Add(Me.TableLayoutPanel48)
        resources.ApplyResources(Me.操作, "操作")
        Me.操作.Name = "操作"
        '
        'TableLayoutPanel48
        '
        resources.ApplyResources(Me.TableLayoutPanel48, "TableLayoutPanel48")
        Me.TableLayoutPanel48.Controls.Add(Me.图片选择, 3, 0)
        Me.TableLayoutPanel48.Controls.Add(Me.模板编号, 2, 0)
        Me.TableLayoutPanel48.Controls.Add(Me.触发N, 0, 0)
        Me.TableLayoutPanel48.Controls.Add(Me.编辑N, 1, 0)
        Me.TableLayoutPanel48.Controls.Add(Me.截图, 5, 0)
        Me.TableLayoutPanel48.Controls.Add(Me.清屏, 4, 0)
        Me.TableLayoutPanel48.Controls.Add(Me.ListView1, 0, 2)
        Me.TableLayoutPanel48.Name = "TableLayoutPanel48"
        '
        '图片选择
        '
        resources.ApplyResources(Me.图片选择, "图片选择")
        Me.图片选择.Door = False
        Me.图片选择.DoorNum = 0
        Me.图片选择.EEnabled = True
        Me.图片选择.Manual = True
        Me.图片选择.ManualNum = 0
        Me.图片选择.Name = "图片选择"
        Me.图片选择.TabStop = False
        Me.图片选择.UserNum = _User.操作员
        Me.图片选择.UseVisualStyleBackColor = True
        '
        '模板编号
        '
        resources.ApplyResources(Me.模板编号, "模板编号")
        Me.模板编号.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.模板编号.EEnabled = True
        Me.模板编号.FormattingEnabled = True
        Me.模板编号.Manual = False
        Me.模板编号.ManualNum = 0
        Me.模板编号.Name = "模板编号"
        Me.模板编号.TabStop = False
        Me.模板编号.UserNum = _User.操作员
        '
        '触发N
        '
        resources.ApplyResources(Me.触发N, "触发N")
        Me.触发N.Door = False
        Me.触发N.DoorNum = 0
        Me.触发N.EEnabled = True
        Me.触发N.Manual = True
        Me.触发N.ManualNum = 0
        Me.触发N.Name = "触发N"
        Me.触发N.TabStop = False
        Me.触发N.UserNum = _User.操作员
        Me.触发N.UseVisualStyleBackColor = True
        '
        '编辑N
        '
        resources.ApplyResources(Me.编辑N, "编辑N")
        Me.编辑N.Door = False
        Me.编辑N.DoorNum = 0
        Me.编辑N.EEnabled = True
        Me.编辑N.Manual = False
        Me.编辑N.ManualNum = 0
        Me.编辑N.Name = "编辑N"
        Me.编辑N.TabStop = False
        Me.编辑N.UserNum = _User.调机员
        Me.编辑N.UseVisualStyleBackColor = True
        '
        '截图
        '
        resources.ApplyResources(Me.截图, "截图")
        Me.截图.Door = False
        Me.截图.DoorNum = 0
        Me.截图.EEnabled = True
        Me.截图.Manual = True
        Me.截图.ManualNum = 0
        Me.截图.Name = "截图"
        Me.截图.TabStop = False
        Me.截图.UserNum = _User.操作员
        Me.截图.UseVisualStyleBackColor = True
        '
        '清屏
        '
        resources.ApplyResources(Me.清屏, "清屏")
        Me.清屏.Door = False
        Me.清屏.DoorNum = 0
        Me.清屏.EEnabled = True
        Me.清屏.Manual = True
        Me.清屏.ManualNum = 0
        Me.清屏.Name = "清屏"
        Me.清屏.TabStop = False
        Me.清屏.UserNum = _User.操作员
        Me.清屏.UseVisualStyleBackColor = True
        '
        'ListView1
        '
        Me.TableLayoutPanel48.SetColumnSpan(Me.ListView1, 6)
        resources.ApplyResources(Me.ListView1, "ListView1")
        Me.ListView1.HideSelection = False
        Me.ListView1.MultiSelect = False
        Me.ListView1.Name = "ListView1"
        Me.ListView1.UseCompatibleStateImageBehavior = False
        '
        '其他
        '
        Me.其他.BackColor = System.Drawing.SystemColors.Control
        Me.其他.Controls.Add(Me.TableLayoutPanel6)
        resources.ApplyResources(Me.其他, "其他")
        Me.其他.Name = "其他"
        '
        'TableLayoutPanel6
        '
        resources.ApplyResources(Me.TableLayoutPanel6, "TableLayoutPanel6")
        Me.TableLayoutPanel6.Controls.Add(Me.org_xLabel, 0, 0)
        Me.TableLayoutPanel6.Controls.Add(Me.org_yLabel, 0, 1)
        Me.TableLayoutPanel6.Controls.Add(Me.org_xPix, 2, 0)
        Me.TableLayoutPanel6.Controls.Add(Me.org_yPix, 2, 1)
        Me.TableLayoutPanel6.Controls.Add(Me.org_x, 1, 0)
        Me.TableLayoutPanel6.Controls.Add(Me.org_y, 1, 1)
        Me.TableLayoutPanel6.Controls.Add(Me.Ratio, 4, 0)
        Me.TableLayoutPanel6.Controls.Add(Me.RatioLabel, 3, 0)
        Me.TableLayoutPanel6.Controls.Add(Me.Label1, 3, 1)
        Me.TableLayoutPanel6.Controls.Add(Me.QueueEn, 4, 1)
        Me.TableLayoutPanel6.Name = "TableLayoutPanel6"
        '
        'org_xLabel
        '
        resources.ApplyResources(Me.org_xLabel, "org_xLabel")
        Me.org_xLabel.Name = "org_xLabel"
        '
        'org_yLabel
        '
        resources.ApplyResources(Me.org_yLabel, "org_yLabel")
        Me.org_yLabel.Name = "org_yLabel"
        '
        'org_xPix
        '
        resources.ApplyResources(Me.org_xPix, "org_xPix")
        Me.org_xPix.Name = "org_xPix"
        '
        'org_yPix
        '
        resources.ApplyResources(Me.org_yPix, "org_yPix")
        Me.org_yPix.Name = "org_yPix"
        '
        'org_x
        '
        resources.ApplyResources(Me.org_x, "org_x")
        Me.org_x.BackColor = System.Drawing.Color.DarkBlue
        Me.org_x.ClickEdit = False
        Me.org_x.EEnabled = True
        Me.org_x.ForeColor = System.Drawing.Color.Yellow
        Me.org_x.Manual = False
        Me.org_x.ManualNum = 0
        Me.org_x.MaxDifferent = 0.0R
        Me.org_x.Maximum = New Decimal(New Integer() {50000, 0, 0, 0})
        Me.org_x.Name = "org_x"
        Me.org_x.TabStop = False
        Me.org_x.UserNum = _User.管理员
        '
        'org_y
        '
        resources.ApplyResources(Me.org_y, "org_y")
        Me.org_y.BackColor = System.Drawing.Color.DarkBlue
        Me.org_y.ClickEdit = False
        Me.org_y.EEnabled = True
        Me.org_y.ForeColor = System.Drawing.Color.Yellow
        Me.org_y.Manual = False
        Me.org_y.ManualNum = 0
        Me.org_y.MaxDifferent = 0.0R
        Me.org_y.Maximum = New Decimal(New Integer() {50000, 0, 0, 0})
        Me.org_y.Name = "org_y"
        Me.org_y.TabStop = False
        Me.org_y.UserNum = _User.管理员
        '
        'Ratio
        '
        resources.ApplyResources(Me.Ratio, "Ratio")
        Me.Ratio.BackColor = System.Drawing.Color.DarkBlue
        Me.Ratio.ClickEdit = False
        Me.Ratio.DecimalPlaces = 6
        Me.Ratio.EEnabled = True
        Me.Ratio.ForeColor = System.Drawing.Color.Yellow
        Me.Ratio.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Ratio.Manual = False
        Me.Ratio.ManualNum = 0
        Me.Ratio.MaxDifferent = 0.0R
        Me.Ratio.Minimum = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.Ratio.Name = "Ratio"
        Me.Ratio.TabStop = False
        Me.Ratio.UserNum = _User.管理员
        Me.Ratio.Value = New Decimal(New Integer() {1, 0, 0, 65536})
        '
        'RatioLabel
        '
        resources.ApplyResources(Me.RatioLabel, "RatioLabel")
        Me.RatioLabel.Name = "RatioLabel"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'QueueEn
        '
        resources.ApplyResources(Me.QueueEn, "QueueEn")
        Me.QueueEn.BackColor = System.Drawing.Color.DarkBlue
        Me.QueueEn.ClickEdit = False
        Me.QueueEn.EEnabled = True
        Me.QueueEn.ForeColor = System.Drawing.Color.Yellow
        Me.QueueEn.Manual = False
        Me.QueueEn.ManualNum = 0
        Me.QueueEn.MaxDifferent = 0.0R
        Me.QueueEn.Maximum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.QueueEn.Name = "QueueEn"
        Me.QueueEn.TabStop = False
        Me.QueueEn.UserNum = _User.管理员
        Me.QueueEn.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        '特效
        '
        Me.特效.BackColor = System.Drawing.SystemColors.Control
        Me.特效.Controls.Add(Me.TableLayoutPanel5)
        resources.ApplyResources(Me.特效, "特效")
        Me.特效.Name = "特效"
        '
        'TableLayoutPanel5
        '
        resources.ApplyResources(Me.TableLayoutPanel5, "TableLayoutPanel5")
        Me.TableLayoutPanel5.Controls.Add(Me.TableLayoutPanel7, 0, 1)
        Me.TableLayoutPanel5.Name = "TableLayoutPanel5"
        '
        'TableLayoutPanel7
        '
        resources.ApplyResources(Me.TableLayoutPanel7, "TableLayoutPanel7")
        Me.TableLayoutPanel7.Controls.Add(Me.MorphologyCheckBox, 4, 1)
        Me.TableLayoutPanel7.Controls.Add(Me.MorphologySize, 1, 1)
        Me.TableLayoutPanel7.Controls.Add(Me.MorphologyModeLabel, 2, 1)
        Me.TableLayoutPanel7.Controls.Add(Me.Er, 0, 0)
        Me.TableLayoutPanel7.Controls.Add(Me.MorphologyMode, 3, 1)
        Me.TableLayoutPanel7.Controls.Add(Me.MorphologySizeLabel, 0, 1)
        Me.TableLayoutPanel7.Controls.Add(Me.ErLabel, 0, 0)
        Me.TableLayoutPanel7.Controls.Add(Me.IntensifyLabel, 2, 0)
        Me.TableLayoutPanel7.Controls.Add(Me.Intensify, 3, 0)
        Me.TableLayoutPanel7.Controls.Add(Me.ErCheckBox, 4, 0)
        Me.TableLayoutPanel7.Name = "TableLayoutPanel7"
        '
        'MorphologyCheckBox
        '
        resources.ApplyResources(Me.MorphologyCheckBox, "MorphologyCheckBox")
        Me.MorphologyCheckBox.EEnabled = True
        Me.MorphologyCheckBox.Manual = True
        Me.MorphologyCheckBox.ManualNum = 0
        Me.MorphologyCheckBox.Name = "MorphologyCheckBox"
        Me.MorphologyCheckBox.TabStop = False
        Me.MorphologyCheckBox.UserNum = _User.调机员
        Me.MorphologyCheckBox.UseVisualStyleBackColor = True
        '
        'MorphologySize
        '
        resources.ApplyResources(Me.MorphologySize, "MorphologySize")
        Me.MorphologySize.BackColor = System.Drawing.Color.DarkBlue
        Me.MorphologySize.ClickEdit = False
        Me.MorphologySize.EEnabled = True
        Me.MorphologySize.ForeColor = System.Drawing.Color.Yellow
        Me.MorphologySize.Increment = New Decimal(New Integer() {2, 0, 0, 0})
        Me.MorphologySize.Manual = False
        Me.MorphologySize.ManualNum = 0
        Me.MorphologySize.MaxDifferent = 0.0R
        Me.MorphologySize.Maximum = New Decimal(New Integer() {199, 0, 0, 0})
        Me.MorphologySize.Minimum = New Decimal(New Integer() {3, 0, 0, 0})
        Me.MorphologySize.Name = "MorphologySize"
        Me.MorphologySize.TabStop = False
        Me.MorphologySize.UserNum = _User.调机员
        Me.MorphologySize.Value = New Decimal(New Integer() {3, 0, 0, 0})
        '
        'MorphologyModeLabel
        '
        resources.ApplyResources(Me.MorphologyModeLabel, "MorphologyModeLabel")
        Me.MorphologyModeLabel.Name = "MorphologyModeLabel"
        '
        'Er
        '
        resources.ApplyResources(Me.Er, "Er")
        Me.Er.BackColor = System.Drawing.Color.DarkBlue
        Me.Er.ClickEdit = False
        Me.Er.EEnabled = True
        Me.Er.ForeColor = System.Drawing.Color.Yellow
        Me.Er.Manual = False
        Me.Er.ManualNum = 0
        Me.Er.MaxDifferent = 0.0R
        Me.Er.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.Er.Minimum = New Decimal(New Integer() {2, 0, 0, 0})
        Me.Er.Name = "Er"
        Me.Er.TabStop = False
        Me.Er.UserNum = _User.调机员
        Me.Er.Value = New Decimal(New Integer() {2, 0, 0, 0})
        '
        'MorphologyMode
        '
        resources.ApplyResources(Me.MorphologyMode, "MorphologyMode")
        Me.MorphologyMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.MorphologyMode.EEnabled = True
        Me.MorphologyMode.FormattingEnabled = True
        Me.MorphologyMode.Items.AddRange(New Object() {resources.GetString("MorphologyMode.Items"), resources.GetString("MorphologyMode.Items1"), resources.GetString("MorphologyMode.Items2"), resources.GetString("MorphologyMode.Items3"), resources.GetString("MorphologyMode.Items4"), resources.GetString("MorphologyMode.Items5"), resources.GetString("MorphologyMode.Items6"), resources.GetString("MorphologyMode.Items7"), resources.GetString("MorphologyMode.Items8"), resources.GetString("MorphologyMode.Items9"), resources.GetString("MorphologyMode.Items10"), resources.GetString("MorphologyMode.Items11"), resources.GetString("MorphologyMode.Items12")})
        Me.MorphologyMode.Manual = False
        Me.MorphologyMode.ManualNum = 0
        Me.MorphologyMode.Name = "MorphologyMode"
        Me.MorphologyMode.TabStop = False
        Me.MorphologyMode.UserNum = _User.调机员
        '
        'MorphologySizeLabel
        '
        resources.ApplyResources(Me.MorphologySizeLabel, "MorphologySizeLabel")
        Me.MorphologySizeLabel.Name = "MorphologySizeLabel"
        '
        'ErLabel
        '
        resources.ApplyResources(Me.ErLabel, "ErLabel")
        Me.ErLabel.Name = "ErLabel"
        '
        'IntensifyLabel
        '
        resources.ApplyResources(Me.IntensifyLabel, "IntensifyLabel")
        Me.IntensifyLabel.Name = "IntensifyLabel"
        '
        'Intensify
        '
        resources.ApplyResources(Me.Intensify, "Intensify")
        Me.Intensify.BackColor = System.Drawing.Color.DarkBlue
        Me.Intensify.ClickEdit = False
        Me.Intensify.EEnabled = True
        Me.Intensify.ForeColor = System.Drawing.Color.Yellow
        Me.Intensify.Manual = False
        Me.Intensify.ManualNum = 0
        Me.Intensify.MaxDifferent = 0.0R
        Me.Intensify.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.Intensify.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.Intensify.Name = "Intensify"
        Me.Intensify.TabStop = False
        Me.Intensify.UserNum = _User.调机员
        Me.Intensify.Value = New Decimal(New Integer() {255, 0, 0, 0})
        '
        'ErCheckBox
        '
        resources.ApplyResources(Me.ErCheckBox, "ErCheckBox")
        Me.ErCheckBox.EEnabled = True
        Me.ErCheckBox.Manual = True
        Me.ErCheckBox.ManualNum = 0
        Me.ErCheckBox.Name = "ErCheckBox"
        Me.ErCheckBox.TabStop = False
        Me.ErCheckBox.UserNum = _User.调机员
        Me.ErCheckBox.UseVisualStyleBackColor = True
        '
        '图像
        '
        Me.图像.BackColor = System.Drawing.SystemColors.Control
        Me.图像.Controls.Add(Me.TableLayoutPanel2)
        resources.ApplyResources(Me.图像, "图像")
        Me.图像.Name = "图像"
        '
        'TableLayoutPanel2
        '
        resources.ApplyResources(Me.TableLayoutPanel2, "TableLayoutPanel2")
        Me.TableLayoutPanel2.Controls.Add(Me.ExposureLabel, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.AutoExposure, 2, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.Exposure__, 1, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.RotateLabel, 3, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.Rotate__, 4, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.镜像, 5, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.ImageLabel, 3, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.OperatorsValue, 4, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.OperatorsSelect, 5, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.GammaLabel, 0, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.GainLabel, 0, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.Gamma__, 1, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.Gain__, 1, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.MyButton1, 2, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.MyButton2, 2, 1)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        '
        'ExposureLabel
        '
        resources.ApplyResources(Me.ExposureLabel, "ExposureLabel")
        Me.ExposureLabel.Name = "ExposureLabel"
        '
        'AutoExposure
        '
        resources.ApplyResources(Me.AutoExposure, "AutoExposure")
        Me.AutoExposure.Door = False
        Me.AutoExposure.DoorNum = 0
        Me.AutoExposure.EEnabled = True
        Me.AutoExposure.Manual = True
        Me.AutoExposure.ManualNum = 0
        Me.AutoExposure.Name = "AutoExposure"
        Me.AutoExposure.TabStop = False
        Me.AutoExposure.UserNum = _User.管理员
        Me.AutoExposure.UseVisualStyleBackColor = True
        '
        'Exposure__
        '
        resources.ApplyResources(Me.Exposure__, "Exposure__")
        Me.Exposure__.BackColor = System.Drawing.Color.DarkBlue
        Me.Exposure__.ClickEdit = False
        Me.Exposure__.DecimalPlaces = 3
        Me.Exposure__.EEnabled = True
        Me.Exposure__.ForeColor = System.Drawing.Color.Yellow
        Me.Exposure__.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Exposure__.Manual = False
        Me.Exposure__.ManualNum = 0
        Me.Exposure__.MaxDifferent = 0.0R
        Me.Exposure__.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me.Exposure__.Name = "Exposure__"
        Me.Exposure__.TabStop = False
        Me.Exposure__.UserNum = _User.调机员
        Me.Exposure__.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'RotateLabel
        '
        resources.ApplyResources(Me.RotateLabel, "RotateLabel")
        Me.RotateLabel.Name = "RotateLabel"
        '
        'Rotate__
        '
        resources.ApplyResources(Me.Rotate__, "Rotate__")
        Me.Rotate__.BackColor = System.Drawing.Color.DarkBlue
        Me.Rotate__.ClickEdit = False
        Me.Rotate__.DecimalPlaces = 3
        Me.Rotate__.EEnabled = True
        Me.Rotate__.ForeColor = System.Drawing.Color.Yellow
        Me.Rotate__.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.Rotate__.Manual = False
        Me.Rotate__.ManualNum = 0
        Me.Rotate__.MaxDifferent = 0.0R
        Me.Rotate__.Minimum = New Decimal(New Integer() {100, 0, 0, -2147483648})
        Me.Rotate__.Name = "Rotate__"
        Me.Rotate__.TabStop = False
        Me.Rotate__.UserNum = _User.管理员
        '
        '镜像
        '
        resources.ApplyResources(Me.镜像, "镜像")
        Me.镜像.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.镜像.EEnabled = True
        Me.镜像.FormattingEnabled = True
        Me.镜像.Items.AddRange(New Object() {resources.GetString("镜像.Items"), resources.GetString("镜像.Items1"), resources.GetString("镜像.Items2"), resources.GetString("镜像.Items3")})
        Me.镜像.Manual = True
        Me.镜像.ManualNum = 0
        Me.镜像.Name = "镜像"
        Me.镜像.TabStop = False
        Me.镜像.UserNum = _User.管理员
        '
        'ImageLabel
        '
        resources.ApplyResources(Me.ImageLabel, "ImageLabel")
        Me.ImageLabel.Name = "ImageLabel"
        '
        'OperatorsValue
        '
        resources.ApplyResources(Me.OperatorsValue, "OperatorsValue")
        Me.OperatorsValue.BackColor = System.Drawing.Color.DarkBlue
        Me.OperatorsValue.ClickEdit = False
        Me.OperatorsValue.EEnabled = True
        Me.OperatorsValue.ForeColor = System.Drawing.Color.Yellow
        Me.OperatorsValue.Manual = False
        Me.OperatorsValue.ManualNum = 0
        Me.OperatorsValue.MaxDifferent = 0.0R
        Me.OperatorsValue.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.OperatorsValue.Name = "OperatorsValue"
        Me.OperatorsValue.TabStop = False
        Me.OperatorsValue.UserNum = _User.管理员
        '
        'OperatorsSelect
        '
        resources.ApplyResources(Me.OperatorsSelect, "OperatorsSelect")
        Me.OperatorsSelect.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.OperatorsSelect.EEnabled = True
        Me.OperatorsSelect.FormattingEnabled = True
        Me.OperatorsSelect.Items.AddRange(New Object() {resources.GetString("OperatorsSelect.Items"), resources.GetString("OperatorsSelect.Items1"), resources.GetString("OperatorsSelect.Items2"), resources.GetString("OperatorsSelect.Items3"), resources.GetString("OperatorsSelect.Items4"), resources.GetString("OperatorsSelect.Items5"), resources.GetString("OperatorsSelect.Items6"), resources.GetString("OperatorsSelect.Items7"), resources.GetString("OperatorsSelect.Items8"), resources.GetString("OperatorsSelect.Items9"), resources.GetString("OperatorsSelect.Items10"), resources.GetString("OperatorsSelect.Items11"), resources.GetString("OperatorsSelect.Items12"), resources.GetString("OperatorsSelect.Items13"), resources.GetString("OperatorsSelect.Items14"), resources.GetString("OperatorsSelect.Items15"), resources.GetString("OperatorsSelect.Items16"), resources.GetString("OperatorsSelect.Items17"), resources.GetString("OperatorsSelect.Items18"), resources.GetString("OperatorsSelect.Items19"), resources.GetString("OperatorsSelect.Items20"), resources.GetString("OperatorsSelect.Items21")})
        Me.OperatorsSelect.Manual = True
        Me.OperatorsSelect.ManualNum = 0
        Me.OperatorsSelect.Name = "OperatorsSelect"
        Me.OperatorsSelect.TabStop = False
        Me.OperatorsSelect.UserNum = _User.管理员
        '
        'GammaLabel
        '
        resources.ApplyResources(Me.GammaLabel, "GammaLabel")
        Me.GammaLabel.Name = "GammaLabel"
        '
        'GainLabel
        '
        resources.ApplyResources(Me.GainLabel, "GainLabel")
        Me.GainLabel.Name = "GainLabel"
        '
        'Gamma__
        '
        resources.ApplyResources(Me.Gamma__, "Gamma__")
        Me.Gamma__.BackColor = System.Drawing.Color.DarkBlue
        Me.Gamma__.ClickEdit = False
        Me.Gamma__.DecimalPlaces = 3
        Me.Gamma__.EEnabled = True
        Me.Gamma__.ForeColor = System.Drawing.Color.Yellow
        Me.Gamma__.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.Gamma__.Manual = False
        Me.Gamma__.ManualNum = 0
        Me.Gamma__.MaxDifferent = 0.0R
        Me.Gamma__.Maximum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.Gamma__.Name = "Gamma__"
        Me.Gamma__.TabStop = False
        Me.Gamma__.UserNum = _User.调机员
        '
        'Gain__
        '
        resources.ApplyResources(Me.Gain__, "Gain__")
        Me.Gain__.BackColor = System.Drawing.Color.DarkBlue
        Me.Gain__.ClickEdit = False
        Me.Gain__.EEnabled = True
        Me.Gain__.ForeColor = System.Drawing.Color.Yellow
        Me.Gain__.Manual = False
        Me.Gain__.ManualNum = 0
        Me.Gain__.MaxDifferent = 0.0R
        Me.Gain__.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.Gain__.Minimum = New Decimal(New Integer() {190, 0, 0, 0})
        Me.Gain__.Name = "Gain__"
        Me.Gain__.TabStop = False
        Me.Gain__.UserNum = _User.调机员
        Me.Gain__.Value = New Decimal(New Integer() {190, 0, 0, 0})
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
        Me.MyButton1.TabStop = False
        Me.MyButton1.UserNum = _User.管理员
        Me.MyButton1.UseVisualStyleBackColor = True
        '
        'MyButton2
        '
        resources.ApplyResources(Me.MyButton2, "MyButton2")
        Me.MyButton2.Door = False
        Me.MyButton2.DoorNum = 0
        Me.MyButton2.EEnabled = True
        Me.MyButton2.Manual = True
        Me.MyButton2.ManualNum = 0
        Me.MyButton2.Name = "MyButton2"
        Me.MyButton2.TabStop = False
        Me.MyButton2.UserNum = _User.管理员
        Me.MyButton2.UseVisualStyleBackColor = True
        '
        '相机
        '
        Me.相机.Controls.Add(Me.TableLayoutPanel3)
        resources.ApplyResources(Me.相机, "相机")
        Me.相机.Name = "相机"
        Me.相机.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel3
        '
        Me.TableLayoutPanel3.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.TableLayoutPanel3, "TableLayoutPanel3")
        Me.TableLayoutPanel3.Controls.Add(Me.MyButton3, 1, 4)
        Me.TableLayoutPanel3.Controls.Add(Me.attributeInfo, 2, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.rangeLabel, 1, 2)
        Me.TableLayoutPanel3.Controls.Add(Me.tree, 0, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.Panel1, 1, 0)
        Me.TableLayoutPanel3.GrowStyle = System.Windows.Forms.TableLayoutPanelGrowStyle.FixedSize
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        '
        'MyButton3
        '
        resources.ApplyResources(Me.MyButton3, "MyButton3")
        Me.MyButton3.Door = False
        Me.MyButton3.DoorNum = 0
        Me.MyButton3.EEnabled = True
        Me.MyButton3.Manual = True
        Me.MyButton3.ManualNum = 0
        Me.MyButton3.Name = "MyButton3"
        Me.MyButton3.TabStop = False
        Me.MyButton3.UserNum = _User.管理员
        Me.MyButton3.UseVisualStyleBackColor = True
        '
        'attributeInfo
        '
        resources.ApplyResources(Me.attributeInfo, "attributeInfo")
        Me.attributeInfo.Name = "attributeInfo"
        Me.attributeInfo.ReadOnly = True
        Me.TableLayoutPanel3.SetRowSpan(Me.attributeInfo, 5)
        '
        'rangeLabel
        '
        resources.ApplyResources(Me.rangeLabel, "rangeLabel")
        Me.rangeLabel.Name = "rangeLabel"
        Me.TableLayoutPanel3.SetRowSpan(Me.rangeLabel, 2)
        '
        'tree
        '
        resources.ApplyResources(Me.tree, "tree")
        Me.tree.Name = "tree"
        Me.TableLayoutPanel3.SetRowSpan(Me.tree, 5)
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.boolControl)
        Me.Panel1.Controls.Add(Me.commandControl)
        Me.Panel1.Controls.Add(Me.stringControl)
        Me.Panel1.Controls.Add(Me.numericControl)
        Me.Panel1.Controls.Add(Me.enumItemsBox)
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Name = "Panel1"
        Me.TableLayoutPanel3.SetRowSpan(Me.Panel1, 2)
        '
        'boolControl
        '
        resources.ApplyResources(Me.boolControl, "boolControl")
        Me.boolControl.EEnabled = True
        Me.boolControl.Manual = True
        Me.boolControl.ManualNum = 0
        Me.boolControl.Name = "boolControl"
        Me.boolControl.TabStop = False
        Me.boolControl.UserNum = _User.管理员
        Me.boolControl.UseVisualStyleBackColor = True
        '
        'commandControl
        '
        resources.ApplyResources(Me.commandControl, "commandControl")
        Me.commandControl.Door = False
        Me.commandControl.DoorNum = 0
        Me.commandControl.EEnabled = True
        Me.commandControl.Manual = True
        Me.commandControl.ManualNum = 0
        Me.commandControl.Name = "commandControl"
        Me.commandControl.TabStop = False
        Me.commandControl.UserNum = _User.管理员
        Me.commandControl.UseVisualStyleBackColor = True
        '
        'stringControl
        '
        resources.ApplyResources(Me.stringControl, "stringControl")
        Me.stringControl.EEnabled = True
        Me.stringControl.Manual = True
        Me.stringControl.ManualNum = 0
        Me.stringControl.Name = "stringControl"
        Me.stringControl.TabStop = False
        Me.stringControl.UserNum = _User.管理员
        '
        'numericControl
        '
        resources.ApplyResources(Me.numericControl, "numericControl")
        Me.numericControl.BackColor = System.Drawing.Color.DarkBlue
        Me.numericControl.ClickEdit = True
        Me.numericControl.EEnabled = True
        Me.numericControl.ForeColor = System.Drawing.Color.Yellow
        Me.numericControl.Increment = New Decimal(New Integer() {0, 0, 0, 0})
        Me.numericControl.Manual = True
        Me.numericControl.ManualNum = 0
        Me.numericControl.MaxDifferent = 0.0R
        Me.numericControl.Name = "numericControl"
        Me.numericControl.TabStop = False
        Me.numericControl.UserNum = _User.管理员
        '
        'enumItemsBox
        '
        resources.ApplyResources(Me.enumItemsBox, "enumItemsBox")
        Me.enumItemsBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.enumItemsBox.EEnabled = True
        Me.enumItemsBox.FormattingEnabled = True
        Me.enumItemsBox.Manual = True
        Me.enumItemsBox.ManualNum = 0
        Me.enumItemsBox.Name = "enumItemsBox"
        Me.enumItemsBox.TabStop = False
        Me.enumItemsBox.UserNum = _User.管理员
        '
        'Timer1
        '
        Me.Timer1.Interval = 1
        '
        'Timer2
        '
        Me.Timer2.Interval = 200
        '
        'NiCamera
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.SplitContainer1)
        Me.Name = "NiCamera"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.TableLayoutPanel4.ResumeLayout(False)
        Me.TableLayoutPanel4.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.TabControl100.ResumeLayout(False)
        Me.操作.ResumeLayout(False)
        Me.TableLayoutPanel48.ResumeLayout(False)
        Me.其他.ResumeLayout(False)
        Me.TableLayoutPanel6.ResumeLayout(False)
        Me.TableLayoutPanel6.PerformLayout()
        CType(Me.org_x, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.org_y, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Ratio, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.QueueEn, System.ComponentModel.ISupportInitialize).EndInit()
        Me.特效.ResumeLayout(False)
        Me.TableLayoutPanel5.ResumeLayout(False)
        Me.TableLayoutPanel7.ResumeLayout(False)
        Me.TableLayoutPanel7.PerformLayout()
        CType(Me.MorphologySize, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Er, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Intensify, System.ComponentModel.ISupportInitialize).EndInit()
        Me.图像.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel2.PerformLayout()
        CType(Me.Exposure__, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Rotate__, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.OperatorsValue, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Gamma__, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Gain__, System.ComponentModel.ISupportInitialize).EndInit()
        Me.相机.ResumeLayout(False)
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.numericControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
