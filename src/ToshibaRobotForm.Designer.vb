Partial Class ToshibaRobotForm
    Inherits PLCAP.PLCForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ToshibaRobotForm))
        Me.TableLayoutPanel4 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel7 = New System.Windows.Forms.TableLayoutPanel()
        Me.RadioButton7 = New System.Windows.Forms.RadioButton()
        Me.RadioButton4 = New System.Windows.Forms.RadioButton()
        Me.RadioButton5 = New System.Windows.Forms.RadioButton()
        Me.RadioButton6 = New System.Windows.Forms.RadioButton()
        Me.TableLayoutPanel5 = New System.Windows.Forms.TableLayoutPanel()
        Me.PlcNumInput17 = New PLCAP.PLCNumInput()
        Me.Label54 = New System.Windows.Forms.Label()
        Me.Label53 = New System.Windows.Forms.Label()
        Me.PlcButton4 = New PLCAP.PLCButton()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.PlcButton1 = New PLCAP.PLCButton()
        Me.PlcButton0 = New PLCAP.PLCButton()
        Me.PlcButton2 = New PLCAP.PLCButton()
        Me.PlcButton3 = New PLCAP.PLCButton()
        Me.PlcButton5 = New PLCAP.PLCButton()
        Me.PlcButton6 = New PLCAP.PLCButton()
        Me.PlcButton7 = New PLCAP.PLCButton()
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
        Me.错误复位 = New PLCAP.MyButton()
        Me.SVOFF = New PLCAP.MyButton()
        Me.SVON = New PLCAP.MyButton()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel6 = New System.Windows.Forms.TableLayoutPanel()
        Me.RadioButton3 = New System.Windows.Forms.RadioButton()
        Me.RadioButton2 = New System.Windows.Forms.RadioButton()
        Me.RadioButton1 = New System.Windows.Forms.RadioButton()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.AxisState = New System.Windows.Forms.TabPage()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.扭矩1 = New System.Windows.Forms.Label()
        Me.通讯故障 = New System.Windows.Forms.RadioButton()
        Me.Waiting = New System.Windows.Forms.RadioButton()
        Me.PRG_RST = New System.Windows.Forms.RadioButton()
        Me.STROBE = New System.Windows.Forms.RadioButton()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.AlmInfo = New System.Windows.Forms.ListBox()
        Me.LOW_ST = New System.Windows.Forms.RadioButton()
        Me.CYC_END = New System.Windows.Forms.RadioButton()
        Me.AUTORUN = New System.Windows.Forms.RadioButton()
        Me.SYS_RDY = New System.Windows.Forms.RadioButton()
        Me.EXTHOST = New System.Windows.Forms.RadioButton()
        Me.EXTSIG = New System.Windows.Forms.RadioButton()
        Me.INT = New System.Windows.Forms.RadioButton()
        Me.TEACH = New System.Windows.Forms.RadioButton()
        Me.ACK = New System.Windows.Forms.RadioButton()
        Me.SV_RDY = New System.Windows.Forms.RadioButton()
        Me.EMG_ST = New System.Windows.Forms.RadioButton()
        Me.STEP_RST = New System.Windows.Forms.RadioButton()
        Me.CYC_RST = New System.Windows.Forms.RadioButton()
        Me.DO_RST = New System.Windows.Forms.RadioButton()
        Me.ALM_RST = New System.Windows.Forms.RadioButton()
        Me.RUN = New System.Windows.Forms.RadioButton()
        Me.EXT_SVON = New System.Windows.Forms.RadioButton()
        Me.STOP_ = New System.Windows.Forms.RadioButton()
        Me.CYCLE = New System.Windows.Forms.RadioButton()
        Me.LOW_SPD = New System.Windows.Forms.RadioButton()
        Me.BREAK = New System.Windows.Forms.RadioButton()
        Me.SVOFF_ = New System.Windows.Forms.RadioButton()
        Me.C轴 = New System.Windows.Forms.Label()
        Me.Z轴 = New System.Windows.Forms.Label()
        Me.Y轴 = New System.Windows.Forms.Label()
        Me.X轴 = New System.Windows.Forms.Label()
        Me.关节4 = New System.Windows.Forms.Label()
        Me.关节3 = New System.Windows.Forms.Label()
        Me.关节2 = New System.Windows.Forms.Label()
        Me.关节1 = New System.Windows.Forms.Label()
        Me.IP0 = New System.Windows.Forms.RadioButton()
        Me.ALARM = New System.Windows.Forms.RadioButton()
        Me.执行状态 = New System.Windows.Forms.Label()
        Me.BT_ALM = New System.Windows.Forms.RadioButton()
        Me.I_THACH = New System.Windows.Forms.RadioButton()
        Me.扭矩2 = New System.Windows.Forms.Label()
        Me.扭矩3 = New System.Windows.Forms.Label()
        Me.扭矩4 = New System.Windows.Forms.Label()
        Me.程序执行行号 = New System.Windows.Forms.Label()
        Me.当前姿势 = New System.Windows.Forms.Label()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.TableLayoutPanel10 = New System.Windows.Forms.TableLayoutPanel()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.TableLayoutPanel11 = New System.Windows.Forms.TableLayoutPanel()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.TableLayoutPanel12 = New System.Windows.Forms.TableLayoutPanel()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.TableLayoutPanel13 = New System.Windows.Forms.TableLayoutPanel()
        Me.TabPage5 = New System.Windows.Forms.TabPage()
        Me.TableLayoutPanel14 = New System.Windows.Forms.TableLayoutPanel()
        Me.TabPage6 = New System.Windows.Forms.TabPage()
        Me.TableLayoutPanel15 = New System.Windows.Forms.TableLayoutPanel()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.TableLayoutPanel4.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.TableLayoutPanel7.SuspendLayout()
        Me.TableLayoutPanel5.SuspendLayout()
        Me.TableLayoutPanel3.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.TableLayoutPanel6.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.AxisState.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.TabPage5.SuspendLayout()
        Me.TabPage6.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel4
        '
        Me.TableLayoutPanel4.ColumnCount = 5
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 70.0!))
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 180.0!))
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel4.Controls.Add(Me.Label3, 0, 0)
        Me.TableLayoutPanel4.Controls.Add(Me.GroupBox2, 0, 1)
        Me.TableLayoutPanel4.Controls.Add(Me.TabControl1, 2, 0)
        Me.TableLayoutPanel4.Controls.Add(Me.ComboBox1, 1, 0)
        Me.TableLayoutPanel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel4.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel4.Name = "TableLayoutPanel4"
        Me.TableLayoutPanel4.RowCount = 3
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 54.2654!))
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 45.7346!))
        Me.TableLayoutPanel4.Size = New System.Drawing.Size(944, 417)
        Me.TableLayoutPanel4.TabIndex = 2
        '
        'Label3
        '
        Me.Label3.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(36, 9)
        Me.Label3.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(29, 12)
        Me.Label3.TabIndex = 152
        Me.Label3.Text = "通道"
        '
        'GroupBox2
        '
        Me.TableLayoutPanel4.SetColumnSpan(Me.GroupBox2, 2)
        Me.GroupBox2.Controls.Add(Me.TableLayoutPanel2)
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox2.Location = New System.Drawing.Point(10, 40)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(10)
        Me.GroupBox2.Name = "GroupBox2"
        Me.TableLayoutPanel4.SetRowSpan(Me.GroupBox2, 2)
        Me.GroupBox2.Size = New System.Drawing.Size(230, 367)
        Me.GroupBox2.TabIndex = 4
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "操作"
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 4
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.GroupBox4, 2, 3)
        Me.TableLayoutPanel2.Controls.Add(Me.TableLayoutPanel5, 0, 5)
        Me.TableLayoutPanel2.Controls.Add(Me.PlcButton4, 0, 3)
        Me.TableLayoutPanel2.Controls.Add(Me.PlcButton1, 0, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.PlcButton0, 1, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.PlcButton2, 1, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.PlcButton3, 0, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.PlcButton5, 1, 3)
        Me.TableLayoutPanel2.Controls.Add(Me.PlcButton6, 1, 4)
        Me.TableLayoutPanel2.Controls.Add(Me.PlcButton7, 0, 4)
        Me.TableLayoutPanel2.Controls.Add(Me.TableLayoutPanel3, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.GroupBox3, 2, 1)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(3, 17)
        Me.TableLayoutPanel2.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 6
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 24.99999!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(224, 347)
        Me.TableLayoutPanel2.TabIndex = 0
        '
        'GroupBox4
        '
        Me.TableLayoutPanel2.SetColumnSpan(Me.GroupBox4, 2)
        Me.GroupBox4.Controls.Add(Me.TableLayoutPanel7)
        Me.GroupBox4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox4.Location = New System.Drawing.Point(122, 165)
        Me.GroupBox4.Margin = New System.Windows.Forms.Padding(10, 0, 10, 0)
        Me.GroupBox4.Name = "GroupBox4"
        Me.TableLayoutPanel2.SetRowSpan(Me.GroupBox4, 2)
        Me.GroupBox4.Size = New System.Drawing.Size(92, 130)
        Me.GroupBox4.TabIndex = 225
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "速度"
        '
        'TableLayoutPanel7
        '
        Me.TableLayoutPanel7.ColumnCount = 1
        Me.TableLayoutPanel7.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel7.Controls.Add(Me.RadioButton7, 0, 3)
        Me.TableLayoutPanel7.Controls.Add(Me.RadioButton4, 0, 0)
        Me.TableLayoutPanel7.Controls.Add(Me.RadioButton5, 0, 1)
        Me.TableLayoutPanel7.Controls.Add(Me.RadioButton6, 0, 2)
        Me.TableLayoutPanel7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel7.Location = New System.Drawing.Point(3, 17)
        Me.TableLayoutPanel7.Name = "TableLayoutPanel7"
        Me.TableLayoutPanel7.RowCount = 4
        Me.TableLayoutPanel7.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel7.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel7.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel7.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel7.Size = New System.Drawing.Size(86, 110)
        Me.TableLayoutPanel7.TabIndex = 0
        '
        'RadioButton7
        '
        Me.RadioButton7.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.RadioButton7.AutoSize = True
        Me.RadioButton7.Location = New System.Drawing.Point(3, 87)
        Me.RadioButton7.Name = "RadioButton7"
        Me.RadioButton7.Size = New System.Drawing.Size(47, 16)
        Me.RadioButton7.TabIndex = 4
        Me.RadioButton7.TabStop = True
        Me.RadioButton7.Text = "X100"
        Me.RadioButton7.UseVisualStyleBackColor = True
        '
        'RadioButton4
        '
        Me.RadioButton4.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.RadioButton4.AutoSize = True
        Me.RadioButton4.Location = New System.Drawing.Point(3, 5)
        Me.RadioButton4.Name = "RadioButton4"
        Me.RadioButton4.Size = New System.Drawing.Size(47, 16)
        Me.RadioButton4.TabIndex = 1
        Me.RadioButton4.TabStop = True
        Me.RadioButton4.Text = "X1"
        Me.RadioButton4.UseVisualStyleBackColor = True
        '
        'RadioButton5
        '
        Me.RadioButton5.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.RadioButton5.AutoSize = True
        Me.RadioButton5.Location = New System.Drawing.Point(3, 32)
        Me.RadioButton5.Name = "RadioButton5"
        Me.RadioButton5.Size = New System.Drawing.Size(47, 16)
        Me.RadioButton5.TabIndex = 2
        Me.RadioButton5.TabStop = True
        Me.RadioButton5.Text = "X10"
        Me.RadioButton5.UseVisualStyleBackColor = True
        '
        'RadioButton6
        '
        Me.RadioButton6.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.RadioButton6.AutoSize = True
        Me.RadioButton6.Location = New System.Drawing.Point(3, 59)
        Me.RadioButton6.Name = "RadioButton6"
        Me.RadioButton6.Size = New System.Drawing.Size(47, 16)
        Me.RadioButton6.TabIndex = 3
        Me.RadioButton6.TabStop = True
        Me.RadioButton6.Text = "X20"
        Me.RadioButton6.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel5
        '
        Me.TableLayoutPanel5.ColumnCount = 3
        Me.TableLayoutPanel2.SetColumnSpan(Me.TableLayoutPanel5, 4)
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.00001!))
        Me.TableLayoutPanel5.Controls.Add(Me.PlcNumInput17, 1, 0)
        Me.TableLayoutPanel5.Controls.Add(Me.Label54, 0, 0)
        Me.TableLayoutPanel5.Controls.Add(Me.Label53, 2, 0)
        Me.TableLayoutPanel5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel5.Location = New System.Drawing.Point(0, 295)
        Me.TableLayoutPanel5.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel5.Name = "TableLayoutPanel5"
        Me.TableLayoutPanel5.RowCount = 1
        Me.TableLayoutPanel5.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel5.Size = New System.Drawing.Size(224, 52)
        Me.TableLayoutPanel5.TabIndex = 223
        '
        'PlcNumInput17
        '
        Me.PlcNumInput17.Addr = 0
        Me.PlcNumInput17.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.PlcNumInput17.BackColor = System.Drawing.Color.DarkBlue
        Me.PlcNumInput17.DecimalPlaces = 3
        Me.PlcNumInput17.DTType = PLCAP.DT_Type.S
        Me.PlcNumInput17.EEnabled = True
        Me.PlcNumInput17.ForeColor = System.Drawing.Color.Yellow
        Me.PlcNumInput17.ShowMode = PLCAP.ShowModeEnum.十进制
        Me.PlcNumInput17.Location = New System.Drawing.Point(79, 15)
        Me.PlcNumInput17.Manual = False
        Me.PlcNumInput17.Margin = New System.Windows.Forms.Padding(5)
        Me.PlcNumInput17.MaxNum = 180R
        Me.PlcNumInput17.MinNum = -180R
        Me.PlcNumInput17.Name = "PlcNumInput17"
        Me.PlcNumInput17.Size = New System.Drawing.Size(64, 21)
        Me.PlcNumInput17.TabIndex = 153
        Me.PlcNumInput17.TabStop = False
        Me.PlcNumInput17.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.PlcNumInput17.Type = PLCAP.Data_Type.DT
        Me.PlcNumInput17.UserNum = PLCAP._User.管理员
        '
        'Label54
        '
        Me.Label54.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label54.AutoSize = True
        Me.Label54.Location = New System.Drawing.Point(16, 20)
        Me.Label54.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.Label54.Name = "Label54"
        Me.Label54.Size = New System.Drawing.Size(53, 12)
        Me.Label54.TabIndex = 151
        Me.Label54.Text = "机械速度"
        '
        'Label53
        '
        Me.Label53.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label53.AutoSize = True
        Me.Label53.Location = New System.Drawing.Point(153, 20)
        Me.Label53.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.Label53.Name = "Label53"
        Me.Label53.Size = New System.Drawing.Size(23, 12)
        Me.Label53.TabIndex = 152
        Me.Label53.Text = "mm/s"
        '
        'PlcButton4
        '
        Me.PlcButton4.Affirm = False
        Me.PlcButton4.AffirmStr = "操作确认"
        Me.PlcButton4.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.PlcButton4.BackColor = System.Drawing.SystemColors.Control
        Me.PlcButton4.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.PlcButton4.Door = True
        Me.PlcButton4.DoorNum = 0
        Me.PlcButton4.EEnabled = True
        Me.PlcButton4.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.PlcButton4.ImageIndex = 4
        Me.PlcButton4.ImageKeyNum = 4
        Me.PlcButton4.ImageList = Me.ImageList1
        Me.PlcButton4.Location = New System.Drawing.Point(3, 172)
        Me.PlcButton4.Manual = True
        Me.PlcButton4.Name = "PlcButton4"
        Me.PlcButton4.OffColor = System.Drawing.SystemColors.Control
        Me.PlcButton4.OffShowText = "左运行"
        Me.PlcButton4.OnColor = System.Drawing.SystemColors.Control
        Me.PlcButton4.OnShowText = "左运行"
        Me.PlcButton4.RAddr = 106.04R
        Me.PlcButton4.Reverse = False
        Me.PlcButton4.RType = PLCAP.Bit_Type.X
        Me.PlcButton4.SetType = PLCAP._SetType.复归型
        Me.PlcButton4.Size = New System.Drawing.Size(50, 50)
        Me.PlcButton4.TabIndex = 218
        Me.PlcButton4.TabStop = False
        Me.PlcButton4.Text = "左运行"
        Me.PlcButton4.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.PlcButton4.UserNum = PLCAP._User.操作员
        Me.PlcButton4.UseVisualStyleBackColor = True
        Me.PlcButton4.WAddr = 106.04R
        Me.PlcButton4.WType = PLCAP.Bit_Type.X
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.White
        Me.ImageList1.Images.SetKeyName(0, "水平夹紧.ICO")
        Me.ImageList1.Images.SetKeyName(1, "水平释放.ICO")
        Me.ImageList1.Images.SetKeyName(2, "垂直夹紧.ICO")
        Me.ImageList1.Images.SetKeyName(3, "垂直释放.ICO")
        Me.ImageList1.Images.SetKeyName(4, "升.ICO")
        Me.ImageList1.Images.SetKeyName(5, "降.ICO")
        Me.ImageList1.Images.SetKeyName(6, "启动.ICO")
        Me.ImageList1.Images.SetKeyName(7, "停止.ICO")
        Me.ImageList1.Images.SetKeyName(8, "前.ICO")
        Me.ImageList1.Images.SetKeyName(9, "后.ICO")
        Me.ImageList1.Images.SetKeyName(10, "左.ICO")
        Me.ImageList1.Images.SetKeyName(11, "右.ICO")
        Me.ImageList1.Images.SetKeyName(12, "收.ICO")
        Me.ImageList1.Images.SetKeyName(13, "放.ICO")
        Me.ImageList1.Images.SetKeyName(14, "伸.ICO")
        Me.ImageList1.Images.SetKeyName(15, "缩.ICO")
        '
        'PlcButton1
        '
        Me.PlcButton1.Affirm = False
        Me.PlcButton1.AffirmStr = "操作确认"
        Me.PlcButton1.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.PlcButton1.BackColor = System.Drawing.SystemColors.Control
        Me.PlcButton1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.PlcButton1.Door = True
        Me.PlcButton1.DoorNum = 0
        Me.PlcButton1.EEnabled = True
        Me.PlcButton1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.PlcButton1.ImageIndex = 4
        Me.PlcButton1.ImageKeyNum = 4
        Me.PlcButton1.ImageList = Me.ImageList1
        Me.PlcButton1.Location = New System.Drawing.Point(3, 42)
        Me.PlcButton1.Manual = True
        Me.PlcButton1.Name = "PlcButton1"
        Me.PlcButton1.OffColor = System.Drawing.SystemColors.Control
        Me.PlcButton1.OffShowText = "前运行"
        Me.PlcButton1.OnColor = System.Drawing.SystemColors.Control
        Me.PlcButton1.OnShowText = "前运行"
        Me.PlcButton1.RAddr = 106.01R
        Me.PlcButton1.Reverse = False
        Me.PlcButton1.RType = PLCAP.Bit_Type.X
        Me.PlcButton1.SetType = PLCAP._SetType.复归型
        Me.PlcButton1.Size = New System.Drawing.Size(50, 50)
        Me.PlcButton1.TabIndex = 214
        Me.PlcButton1.TabStop = False
        Me.PlcButton1.Text = "前运行"
        Me.PlcButton1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.PlcButton1.UserNum = PLCAP._User.操作员
        Me.PlcButton1.UseVisualStyleBackColor = True
        Me.PlcButton1.WAddr = 106.01R
        Me.PlcButton1.WType = PLCAP.Bit_Type.X
        '
        'PlcButton0
        '
        Me.PlcButton0.Affirm = False
        Me.PlcButton0.AffirmStr = "操作确认"
        Me.PlcButton0.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.PlcButton0.BackColor = System.Drawing.SystemColors.Control
        Me.PlcButton0.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.PlcButton0.Door = True
        Me.PlcButton0.DoorNum = 0
        Me.PlcButton0.EEnabled = True
        Me.PlcButton0.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.PlcButton0.ImageIndex = 6
        Me.PlcButton0.ImageKeyNum = 6
        Me.PlcButton0.ImageList = Me.ImageList1
        Me.PlcButton0.Location = New System.Drawing.Point(59, 42)
        Me.PlcButton0.Manual = True
        Me.PlcButton0.Name = "PlcButton0"
        Me.PlcButton0.OffColor = System.Drawing.SystemColors.Control
        Me.PlcButton0.OffShowText = "启动"
        Me.PlcButton0.OnColor = System.Drawing.SystemColors.Control
        Me.PlcButton0.OnShowText = "启动"
        Me.PlcButton0.RAddr = 106.0R
        Me.PlcButton0.Reverse = False
        Me.PlcButton0.RType = PLCAP.Bit_Type.X
        Me.PlcButton0.SetType = PLCAP._SetType.复归型
        Me.PlcButton0.Size = New System.Drawing.Size(50, 50)
        Me.PlcButton0.TabIndex = 217
        Me.PlcButton0.TabStop = False
        Me.PlcButton0.Text = "启动"
        Me.PlcButton0.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.PlcButton0.UserNum = PLCAP._User.操作员
        Me.PlcButton0.UseVisualStyleBackColor = True
        Me.PlcButton0.WAddr = 106.0R
        Me.PlcButton0.WType = PLCAP.Bit_Type.X
        '
        'PlcButton2
        '
        Me.PlcButton2.Affirm = False
        Me.PlcButton2.AffirmStr = "操作确认"
        Me.PlcButton2.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.PlcButton2.BackColor = System.Drawing.SystemColors.Control
        Me.PlcButton2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.PlcButton2.Door = True
        Me.PlcButton2.DoorNum = 0
        Me.PlcButton2.EEnabled = True
        Me.PlcButton2.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.PlcButton2.ImageIndex = 6
        Me.PlcButton2.ImageKeyNum = 6
        Me.PlcButton2.ImageList = Me.ImageList1
        Me.PlcButton2.Location = New System.Drawing.Point(59, 107)
        Me.PlcButton2.Manual = True
        Me.PlcButton2.Name = "PlcButton2"
        Me.PlcButton2.OffColor = System.Drawing.SystemColors.Control
        Me.PlcButton2.OffShowText = "结束"
        Me.PlcButton2.OnColor = System.Drawing.SystemColors.Control
        Me.PlcButton2.OnShowText = "结束"
        Me.PlcButton2.RAddr = 106.02R
        Me.PlcButton2.Reverse = False
        Me.PlcButton2.RType = PLCAP.Bit_Type.X
        Me.PlcButton2.SetType = PLCAP._SetType.复归型
        Me.PlcButton2.Size = New System.Drawing.Size(50, 50)
        Me.PlcButton2.TabIndex = 215
        Me.PlcButton2.TabStop = False
        Me.PlcButton2.Text = "结束"
        Me.PlcButton2.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.PlcButton2.UserNum = PLCAP._User.操作员
        Me.PlcButton2.UseVisualStyleBackColor = True
        Me.PlcButton2.WAddr = 106.02R
        Me.PlcButton2.WType = PLCAP.Bit_Type.X
        '
        'PlcButton3
        '
        Me.PlcButton3.Affirm = False
        Me.PlcButton3.AffirmStr = "操作确认"
        Me.PlcButton3.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.PlcButton3.BackColor = System.Drawing.SystemColors.Control
        Me.PlcButton3.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.PlcButton3.Door = True
        Me.PlcButton3.DoorNum = 0
        Me.PlcButton3.EEnabled = True
        Me.PlcButton3.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.PlcButton3.ImageIndex = 4
        Me.PlcButton3.ImageKeyNum = 4
        Me.PlcButton3.ImageList = Me.ImageList1
        Me.PlcButton3.Location = New System.Drawing.Point(3, 107)
        Me.PlcButton3.Manual = True
        Me.PlcButton3.Name = "PlcButton3"
        Me.PlcButton3.OffColor = System.Drawing.SystemColors.Control
        Me.PlcButton3.OffShowText = "后运行"
        Me.PlcButton3.OnColor = System.Drawing.SystemColors.Control
        Me.PlcButton3.OnShowText = "后运行"
        Me.PlcButton3.RAddr = 106.03R
        Me.PlcButton3.Reverse = False
        Me.PlcButton3.RType = PLCAP.Bit_Type.X
        Me.PlcButton3.SetType = PLCAP._SetType.复归型
        Me.PlcButton3.Size = New System.Drawing.Size(50, 50)
        Me.PlcButton3.TabIndex = 216
        Me.PlcButton3.TabStop = False
        Me.PlcButton3.Text = "后运行"
        Me.PlcButton3.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.PlcButton3.UserNum = PLCAP._User.操作员
        Me.PlcButton3.UseVisualStyleBackColor = True
        Me.PlcButton3.WAddr = 106.03R
        Me.PlcButton3.WType = PLCAP.Bit_Type.X
        '
        'PlcButton5
        '
        Me.PlcButton5.Affirm = False
        Me.PlcButton5.AffirmStr = "操作确认"
        Me.PlcButton5.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.PlcButton5.BackColor = System.Drawing.SystemColors.Control
        Me.PlcButton5.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.PlcButton5.Door = True
        Me.PlcButton5.DoorNum = 0
        Me.PlcButton5.EEnabled = True
        Me.PlcButton5.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.PlcButton5.ImageIndex = 6
        Me.PlcButton5.ImageKeyNum = 6
        Me.PlcButton5.ImageList = Me.ImageList1
        Me.PlcButton5.Location = New System.Drawing.Point(59, 172)
        Me.PlcButton5.Manual = True
        Me.PlcButton5.Name = "PlcButton5"
        Me.PlcButton5.OffColor = System.Drawing.SystemColors.Control
        Me.PlcButton5.OffShowText = "中断"
        Me.PlcButton5.OnColor = System.Drawing.SystemColors.Control
        Me.PlcButton5.OnShowText = "中断"
        Me.PlcButton5.RAddr = 106.05R
        Me.PlcButton5.Reverse = False
        Me.PlcButton5.RType = PLCAP.Bit_Type.X
        Me.PlcButton5.SetType = PLCAP._SetType.复归型
        Me.PlcButton5.Size = New System.Drawing.Size(50, 50)
        Me.PlcButton5.TabIndex = 219
        Me.PlcButton5.TabStop = False
        Me.PlcButton5.Text = "中断"
        Me.PlcButton5.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.PlcButton5.UserNum = PLCAP._User.操作员
        Me.PlcButton5.UseVisualStyleBackColor = True
        Me.PlcButton5.WAddr = 106.05R
        Me.PlcButton5.WType = PLCAP.Bit_Type.X
        '
        'PlcButton6
        '
        Me.PlcButton6.Affirm = False
        Me.PlcButton6.AffirmStr = "操作确认"
        Me.PlcButton6.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.PlcButton6.BackColor = System.Drawing.SystemColors.Control
        Me.PlcButton6.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.PlcButton6.Door = True
        Me.PlcButton6.DoorNum = 0
        Me.PlcButton6.EEnabled = True
        Me.PlcButton6.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.PlcButton6.ImageIndex = 6
        Me.PlcButton6.ImageKeyNum = 6
        Me.PlcButton6.ImageList = Me.ImageList1
        Me.PlcButton6.Location = New System.Drawing.Point(59, 237)
        Me.PlcButton6.Manual = True
        Me.PlcButton6.Name = "PlcButton6"
        Me.PlcButton6.OffColor = System.Drawing.SystemColors.Control
        Me.PlcButton6.OffShowText = "停止"
        Me.PlcButton6.OnColor = System.Drawing.SystemColors.Control
        Me.PlcButton6.OnShowText = "停止"
        Me.PlcButton6.RAddr = 106.06R
        Me.PlcButton6.Reverse = False
        Me.PlcButton6.RType = PLCAP.Bit_Type.X
        Me.PlcButton6.SetType = PLCAP._SetType.复归型
        Me.PlcButton6.Size = New System.Drawing.Size(50, 50)
        Me.PlcButton6.TabIndex = 221
        Me.PlcButton6.TabStop = False
        Me.PlcButton6.Text = "停止"
        Me.PlcButton6.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.PlcButton6.UserNum = PLCAP._User.操作员
        Me.PlcButton6.UseVisualStyleBackColor = True
        Me.PlcButton6.WAddr = 106.06R
        Me.PlcButton6.WType = PLCAP.Bit_Type.X
        '
        'PlcButton7
        '
        Me.PlcButton7.Affirm = False
        Me.PlcButton7.AffirmStr = "操作确认"
        Me.PlcButton7.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.PlcButton7.BackColor = System.Drawing.SystemColors.Control
        Me.PlcButton7.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.PlcButton7.Door = True
        Me.PlcButton7.DoorNum = 0
        Me.PlcButton7.EEnabled = True
        Me.PlcButton7.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.PlcButton7.ImageIndex = 4
        Me.PlcButton7.ImageKeyNum = 4
        Me.PlcButton7.ImageList = Me.ImageList1
        Me.PlcButton7.Location = New System.Drawing.Point(3, 237)
        Me.PlcButton7.Manual = True
        Me.PlcButton7.Name = "PlcButton7"
        Me.PlcButton7.OffColor = System.Drawing.SystemColors.Control
        Me.PlcButton7.OffShowText = "右运行"
        Me.PlcButton7.OnColor = System.Drawing.SystemColors.Control
        Me.PlcButton7.OnShowText = "右运行"
        Me.PlcButton7.RAddr = 106.07R
        Me.PlcButton7.Reverse = False
        Me.PlcButton7.RType = PLCAP.Bit_Type.X
        Me.PlcButton7.SetType = PLCAP._SetType.复归型
        Me.PlcButton7.Size = New System.Drawing.Size(50, 50)
        Me.PlcButton7.TabIndex = 220
        Me.PlcButton7.TabStop = False
        Me.PlcButton7.Text = "右运行"
        Me.PlcButton7.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.PlcButton7.UserNum = PLCAP._User.操作员
        Me.PlcButton7.UseVisualStyleBackColor = True
        Me.PlcButton7.WAddr = 106.07R
        Me.PlcButton7.WType = PLCAP.Bit_Type.X
        '
        'TableLayoutPanel3
        '
        Me.TableLayoutPanel3.ColumnCount = 3
        Me.TableLayoutPanel2.SetColumnSpan(Me.TableLayoutPanel3, 4)
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel3.Controls.Add(Me.错误复位, 2, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.SVOFF, 1, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.SVON, 0, 0)
        Me.TableLayoutPanel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel3.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel3.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        Me.TableLayoutPanel3.RowCount = 1
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel3.Size = New System.Drawing.Size(224, 35)
        Me.TableLayoutPanel3.TabIndex = 222
        '
        '错误复位
        '
        Me.错误复位.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.错误复位.BackColor = System.Drawing.SystemColors.Control
        Me.错误复位.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.错误复位.Door = False
        Me.错误复位.DoorNum = 0
        Me.错误复位.EEnabled = True
        Me.错误复位.ImageIndex = 0
        Me.错误复位.Location = New System.Drawing.Point(152, 0)
        Me.错误复位.Manual = False
        Me.错误复位.Margin = New System.Windows.Forms.Padding(0)
        Me.错误复位.Name = "错误复位"
        Me.错误复位.Size = New System.Drawing.Size(68, 35)
        Me.错误复位.TabIndex = 39
        Me.错误复位.TabStop = False
        Me.错误复位.Text = "错误复位"
        Me.错误复位.UserNum = PLCAP._User.景泰
        Me.错误复位.UseVisualStyleBackColor = True
        '
        'SVOFF
        '
        Me.SVOFF.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.SVOFF.BackColor = System.Drawing.SystemColors.Control
        Me.SVOFF.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.SVOFF.Door = False
        Me.SVOFF.DoorNum = 0
        Me.SVOFF.EEnabled = True
        Me.SVOFF.ImageIndex = 0
        Me.SVOFF.Location = New System.Drawing.Point(77, 0)
        Me.SVOFF.Manual = True
        Me.SVOFF.Margin = New System.Windows.Forms.Padding(0)
        Me.SVOFF.Name = "SVOFF"
        Me.SVOFF.Size = New System.Drawing.Size(68, 35)
        Me.SVOFF.TabIndex = 44
        Me.SVOFF.TabStop = False
        Me.SVOFF.Text = "SVOFF"
        Me.SVOFF.UserNum = PLCAP._User.景泰
        Me.SVOFF.UseVisualStyleBackColor = True
        '
        'SVON
        '
        Me.SVON.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.SVON.BackColor = System.Drawing.SystemColors.Control
        Me.SVON.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.SVON.Door = False
        Me.SVON.DoorNum = 0
        Me.SVON.EEnabled = True
        Me.SVON.ImageIndex = 0
        Me.SVON.Location = New System.Drawing.Point(3, 0)
        Me.SVON.Manual = True
        Me.SVON.Margin = New System.Windows.Forms.Padding(0)
        Me.SVON.Name = "SVON"
        Me.SVON.Size = New System.Drawing.Size(68, 35)
        Me.SVON.TabIndex = 31
        Me.SVON.TabStop = False
        Me.SVON.Text = "SVON"
        Me.SVON.UserNum = PLCAP._User.景泰
        Me.SVON.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.TableLayoutPanel2.SetColumnSpan(Me.GroupBox3, 2)
        Me.GroupBox3.Controls.Add(Me.TableLayoutPanel6)
        Me.GroupBox3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox3.Location = New System.Drawing.Point(122, 45)
        Me.GroupBox3.Margin = New System.Windows.Forms.Padding(10)
        Me.GroupBox3.Name = "GroupBox3"
        Me.TableLayoutPanel2.SetRowSpan(Me.GroupBox3, 2)
        Me.GroupBox3.Size = New System.Drawing.Size(92, 110)
        Me.GroupBox3.TabIndex = 224
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "坐标系"
        '
        'TableLayoutPanel6
        '
        Me.TableLayoutPanel6.ColumnCount = 1
        Me.TableLayoutPanel6.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel6.Controls.Add(Me.RadioButton3, 0, 2)
        Me.TableLayoutPanel6.Controls.Add(Me.RadioButton2, 0, 1)
        Me.TableLayoutPanel6.Controls.Add(Me.RadioButton1, 0, 0)
        Me.TableLayoutPanel6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel6.Location = New System.Drawing.Point(3, 17)
        Me.TableLayoutPanel6.Name = "TableLayoutPanel6"
        Me.TableLayoutPanel6.RowCount = 3
        Me.TableLayoutPanel6.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel6.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel6.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel6.Size = New System.Drawing.Size(86, 90)
        Me.TableLayoutPanel6.TabIndex = 0
        '
        'RadioButton3
        '
        Me.RadioButton3.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.RadioButton3.AutoSize = True
        Me.RadioButton3.Location = New System.Drawing.Point(3, 67)
        Me.RadioButton3.Name = "RadioButton3"
        Me.RadioButton3.Size = New System.Drawing.Size(47, 16)
        Me.RadioButton3.TabIndex = 2
        Me.RadioButton3.TabStop = True
        Me.RadioButton3.Text = "区域"
        Me.RadioButton3.UseVisualStyleBackColor = True
        '
        'RadioButton2
        '
        Me.RadioButton2.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Location = New System.Drawing.Point(3, 37)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(47, 16)
        Me.RadioButton2.TabIndex = 1
        Me.RadioButton2.TabStop = True
        Me.RadioButton2.Text = "工具"
        Me.RadioButton2.UseVisualStyleBackColor = True
        '
        'RadioButton1
        '
        Me.RadioButton1.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Location = New System.Drawing.Point(3, 7)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(47, 16)
        Me.RadioButton1.TabIndex = 0
        Me.RadioButton1.TabStop = True
        Me.RadioButton1.Text = "世界"
        Me.RadioButton1.UseVisualStyleBackColor = True
        '
        'TabControl1
        '
        Me.TableLayoutPanel4.SetColumnSpan(Me.TabControl1, 3)
        Me.TabControl1.Controls.Add(Me.AxisState)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Controls.Add(Me.TabPage5)
        Me.TabControl1.Controls.Add(Me.TabPage6)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.ItemSize = New System.Drawing.Size(60, 28)
        Me.TabControl1.Location = New System.Drawing.Point(260, 10)
        Me.TabControl1.Margin = New System.Windows.Forms.Padding(10)
        Me.TabControl1.Name = "TabControl1"
        Me.TableLayoutPanel4.SetRowSpan(Me.TabControl1, 3)
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(674, 397)
        Me.TabControl1.TabIndex = 20
        '
        'AxisState
        '
        Me.AxisState.BackColor = System.Drawing.SystemColors.Control
        Me.AxisState.Controls.Add(Me.TableLayoutPanel1)
        Me.AxisState.Location = New System.Drawing.Point(4, 32)
        Me.AxisState.Name = "AxisState"
        Me.AxisState.Padding = New System.Windows.Forms.Padding(3)
        Me.AxisState.Size = New System.Drawing.Size(666, 361)
        Me.AxisState.TabIndex = 0
        Me.AxisState.Text = "状态"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 5
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.扭矩1, 2, 10)
        Me.TableLayoutPanel1.Controls.Add(Me.通讯故障, 0, 9)
        Me.TableLayoutPanel1.Controls.Add(Me.Waiting, 0, 8)
        Me.TableLayoutPanel1.Controls.Add(Me.PRG_RST, 3, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.STROBE, 3, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.GroupBox1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.LOW_ST, 4, 10)
        Me.TableLayoutPanel1.Controls.Add(Me.CYC_END, 4, 9)
        Me.TableLayoutPanel1.Controls.Add(Me.AUTORUN, 4, 8)
        Me.TableLayoutPanel1.Controls.Add(Me.SYS_RDY, 4, 7)
        Me.TableLayoutPanel1.Controls.Add(Me.EXTHOST, 4, 6)
        Me.TableLayoutPanel1.Controls.Add(Me.EXTSIG, 4, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.INT, 4, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.TEACH, 4, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.ACK, 4, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.SV_RDY, 4, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.EMG_ST, 4, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.STEP_RST, 3, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.CYC_RST, 3, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.DO_RST, 3, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.ALM_RST, 3, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.RUN, 3, 6)
        Me.TableLayoutPanel1.Controls.Add(Me.EXT_SVON, 3, 7)
        Me.TableLayoutPanel1.Controls.Add(Me.STOP_, 3, 8)
        Me.TableLayoutPanel1.Controls.Add(Me.CYCLE, 3, 9)
        Me.TableLayoutPanel1.Controls.Add(Me.LOW_SPD, 3, 10)
        Me.TableLayoutPanel1.Controls.Add(Me.BREAK, 3, 11)
        Me.TableLayoutPanel1.Controls.Add(Me.SVOFF_, 3, 12)
        Me.TableLayoutPanel1.Controls.Add(Me.C轴, 0, 13)
        Me.TableLayoutPanel1.Controls.Add(Me.Z轴, 0, 12)
        Me.TableLayoutPanel1.Controls.Add(Me.Y轴, 0, 11)
        Me.TableLayoutPanel1.Controls.Add(Me.X轴, 0, 10)
        Me.TableLayoutPanel1.Controls.Add(Me.关节4, 1, 13)
        Me.TableLayoutPanel1.Controls.Add(Me.关节3, 1, 12)
        Me.TableLayoutPanel1.Controls.Add(Me.关节2, 1, 11)
        Me.TableLayoutPanel1.Controls.Add(Me.关节1, 1, 10)
        Me.TableLayoutPanel1.Controls.Add(Me.IP0, 0, 7)
        Me.TableLayoutPanel1.Controls.Add(Me.ALARM, 4, 13)
        Me.TableLayoutPanel1.Controls.Add(Me.执行状态, 1, 7)
        Me.TableLayoutPanel1.Controls.Add(Me.BT_ALM, 4, 12)
        Me.TableLayoutPanel1.Controls.Add(Me.I_THACH, 3, 13)
        Me.TableLayoutPanel1.Controls.Add(Me.扭矩2, 2, 11)
        Me.TableLayoutPanel1.Controls.Add(Me.扭矩3, 2, 12)
        Me.TableLayoutPanel1.Controls.Add(Me.扭矩4, 2, 13)
        Me.TableLayoutPanel1.Controls.Add(Me.程序执行行号, 1, 9)
        Me.TableLayoutPanel1.Controls.Add(Me.当前姿势, 1, 8)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.GrowStyle = System.Windows.Forms.TableLayoutPanelGrowStyle.FixedSize
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(3, 3)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 14
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 7.142859!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 7.142859!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 7.142859!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 7.142859!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 7.142859!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 7.142859!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 7.142859!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 7.142859!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 7.142859!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 7.142859!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 7.142859!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 7.142859!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 7.142859!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 7.142859!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(660, 355)
        Me.TableLayoutPanel1.TabIndex = 16
        '
        '扭矩1
        '
        Me.扭矩1.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.扭矩1.AutoSize = True
        Me.扭矩1.Location = New System.Drawing.Point(267, 256)
        Me.扭矩1.Name = "扭矩1"
        Me.扭矩1.Size = New System.Drawing.Size(71, 12)
        Me.扭矩1.TabIndex = 110
        Me.扭矩1.Text = "扭矩1"
        Me.扭矩1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        '通讯故障
        '
        Me.通讯故障.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.通讯故障.AutoCheck = False
        Me.通讯故障.AutoSize = True
        Me.通讯故障.Location = New System.Drawing.Point(10, 229)
        Me.通讯故障.Margin = New System.Windows.Forms.Padding(10, 3, 3, 3)
        Me.通讯故障.Name = "通讯故障"
        Me.通讯故障.Size = New System.Drawing.Size(71, 16)
        Me.通讯故障.TabIndex = 109
        Me.通讯故障.TabStop = True
        Me.通讯故障.Text = "通讯故障"
        Me.通讯故障.UseVisualStyleBackColor = True
        '
        'Waiting
        '
        Me.Waiting.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Waiting.AutoCheck = False
        Me.Waiting.AutoSize = True
        Me.Waiting.Location = New System.Drawing.Point(10, 204)
        Me.Waiting.Margin = New System.Windows.Forms.Padding(10, 3, 3, 3)
        Me.Waiting.Name = "Waiting"
        Me.Waiting.Size = New System.Drawing.Size(71, 16)
        Me.Waiting.TabIndex = 108
        Me.Waiting.TabStop = True
        Me.Waiting.Text = "WAITING"
        Me.Waiting.UseVisualStyleBackColor = True
        '
        'PRG_RST
        '
        Me.PRG_RST.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.PRG_RST.AutoCheck = False
        Me.PRG_RST.AutoSize = True
        Me.PRG_RST.Location = New System.Drawing.Point(406, 29)
        Me.PRG_RST.Margin = New System.Windows.Forms.Padding(10, 3, 3, 3)
        Me.PRG_RST.Name = "PRG_RST"
        Me.PRG_RST.Size = New System.Drawing.Size(89, 16)
        Me.PRG_RST.TabIndex = 95
        Me.PRG_RST.TabStop = True
        Me.PRG_RST.Text = "PRG_RST"
        Me.PRG_RST.UseVisualStyleBackColor = True
        '
        'STROBE
        '
        Me.STROBE.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.STROBE.AutoCheck = False
        Me.STROBE.AutoSize = True
        Me.STROBE.Location = New System.Drawing.Point(406, 4)
        Me.STROBE.Margin = New System.Windows.Forms.Padding(10, 3, 3, 3)
        Me.STROBE.Name = "STROBE"
        Me.STROBE.Size = New System.Drawing.Size(83, 16)
        Me.STROBE.TabIndex = 94
        Me.STROBE.TabStop = True
        Me.STROBE.Text = "STROBE"
        Me.STROBE.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.GroupBox1, 3)
        Me.GroupBox1.Controls.Add(Me.AlmInfo)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox1.Location = New System.Drawing.Point(3, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.TableLayoutPanel1.SetRowSpan(Me.GroupBox1, 7)
        Me.GroupBox1.Size = New System.Drawing.Size(390, 169)
        Me.GroupBox1.TabIndex = 81
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "报警信息"
        '
        'AlmInfo
        '
        Me.AlmInfo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AlmInfo.FormattingEnabled = True
        Me.AlmInfo.ItemHeight = 12
        Me.AlmInfo.Location = New System.Drawing.Point(3, 17)
        Me.AlmInfo.Name = "AlmInfo"
        Me.AlmInfo.Size = New System.Drawing.Size(384, 149)
        Me.AlmInfo.TabIndex = 0
        '
        'LOW_ST
        '
        Me.LOW_ST.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.LOW_ST.AutoCheck = False
        Me.LOW_ST.AutoSize = True
        Me.LOW_ST.Location = New System.Drawing.Point(538, 254)
        Me.LOW_ST.Margin = New System.Windows.Forms.Padding(10, 3, 3, 3)
        Me.LOW_ST.Name = "LOW_ST"
        Me.LOW_ST.Size = New System.Drawing.Size(83, 16)
        Me.LOW_ST.TabIndex = 65
        Me.LOW_ST.TabStop = True
        Me.LOW_ST.Text = "LOW_ST"
        Me.LOW_ST.UseVisualStyleBackColor = True
        '
        'CYC_END
        '
        Me.CYC_END.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.CYC_END.AutoCheck = False
        Me.CYC_END.AutoSize = True
        Me.CYC_END.Location = New System.Drawing.Point(538, 229)
        Me.CYC_END.Margin = New System.Windows.Forms.Padding(10, 3, 3, 3)
        Me.CYC_END.Name = "CYC_END"
        Me.CYC_END.Size = New System.Drawing.Size(89, 16)
        Me.CYC_END.TabIndex = 64
        Me.CYC_END.TabStop = True
        Me.CYC_END.Text = "CYC_END"
        Me.CYC_END.UseVisualStyleBackColor = True
        '
        'AUTORUN
        '
        Me.AUTORUN.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.AUTORUN.AutoCheck = False
        Me.AUTORUN.AutoSize = True
        Me.AUTORUN.Location = New System.Drawing.Point(538, 204)
        Me.AUTORUN.Margin = New System.Windows.Forms.Padding(10, 3, 3, 3)
        Me.AUTORUN.Name = "AUTORUN"
        Me.AUTORUN.Size = New System.Drawing.Size(89, 16)
        Me.AUTORUN.TabIndex = 63
        Me.AUTORUN.TabStop = True
        Me.AUTORUN.Text = "AUTORUN"
        Me.AUTORUN.UseVisualStyleBackColor = True
        '
        'SYS_RDY
        '
        Me.SYS_RDY.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.SYS_RDY.AutoCheck = False
        Me.SYS_RDY.AutoSize = True
        Me.SYS_RDY.Location = New System.Drawing.Point(538, 179)
        Me.SYS_RDY.Margin = New System.Windows.Forms.Padding(10, 3, 3, 3)
        Me.SYS_RDY.Name = "SYS_RDY"
        Me.SYS_RDY.Size = New System.Drawing.Size(89, 16)
        Me.SYS_RDY.TabIndex = 62
        Me.SYS_RDY.TabStop = True
        Me.SYS_RDY.Text = "SYS_RDY"
        Me.SYS_RDY.UseVisualStyleBackColor = True
        '
        'EXTHOST
        '
        Me.EXTHOST.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.EXTHOST.AutoCheck = False
        Me.EXTHOST.AutoSize = True
        Me.EXTHOST.Location = New System.Drawing.Point(538, 154)
        Me.EXTHOST.Margin = New System.Windows.Forms.Padding(10, 3, 3, 3)
        Me.EXTHOST.Name = "EXTHOST"
        Me.EXTHOST.Size = New System.Drawing.Size(89, 16)
        Me.EXTHOST.TabIndex = 61
        Me.EXTHOST.TabStop = True
        Me.EXTHOST.Text = "EXTHOST"
        Me.EXTHOST.UseVisualStyleBackColor = True
        '
        'EXTSIG
        '
        Me.EXTSIG.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.EXTSIG.AutoCheck = False
        Me.EXTSIG.AutoSize = True
        Me.EXTSIG.Location = New System.Drawing.Point(538, 129)
        Me.EXTSIG.Margin = New System.Windows.Forms.Padding(10, 3, 3, 3)
        Me.EXTSIG.Name = "EXTSIG"
        Me.EXTSIG.Size = New System.Drawing.Size(83, 16)
        Me.EXTSIG.TabIndex = 60
        Me.EXTSIG.TabStop = True
        Me.EXTSIG.Text = "EXTSIG"
        Me.EXTSIG.UseVisualStyleBackColor = True
        '
        'INT
        '
        Me.INT.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.INT.AutoCheck = False
        Me.INT.AutoSize = True
        Me.INT.Location = New System.Drawing.Point(538, 104)
        Me.INT.Margin = New System.Windows.Forms.Padding(10, 3, 3, 3)
        Me.INT.Name = "INT"
        Me.INT.Size = New System.Drawing.Size(65, 16)
        Me.INT.TabIndex = 59
        Me.INT.TabStop = True
        Me.INT.Text = "INT"
        Me.INT.UseVisualStyleBackColor = True
        '
        'TEACH
        '
        Me.TEACH.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.TEACH.AutoCheck = False
        Me.TEACH.AutoSize = True
        Me.TEACH.Location = New System.Drawing.Point(538, 79)
        Me.TEACH.Margin = New System.Windows.Forms.Padding(10, 3, 3, 3)
        Me.TEACH.Name = "TEACH"
        Me.TEACH.Size = New System.Drawing.Size(77, 16)
        Me.TEACH.TabIndex = 58
        Me.TEACH.TabStop = True
        Me.TEACH.Text = "TEACH"
        Me.TEACH.UseVisualStyleBackColor = True
        '
        'ACK
        '
        Me.ACK.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.ACK.AutoCheck = False
        Me.ACK.AutoSize = True
        Me.ACK.Location = New System.Drawing.Point(538, 54)
        Me.ACK.Margin = New System.Windows.Forms.Padding(10, 3, 3, 3)
        Me.ACK.Name = "ACK"
        Me.ACK.Size = New System.Drawing.Size(65, 16)
        Me.ACK.TabIndex = 57
        Me.ACK.TabStop = True
        Me.ACK.Text = "ACK"
        Me.ACK.UseVisualStyleBackColor = True
        '
        'SV_RDY
        '
        Me.SV_RDY.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.SV_RDY.AutoCheck = False
        Me.SV_RDY.AutoSize = True
        Me.SV_RDY.Location = New System.Drawing.Point(538, 29)
        Me.SV_RDY.Margin = New System.Windows.Forms.Padding(10, 3, 3, 3)
        Me.SV_RDY.Name = "SV_RDY"
        Me.SV_RDY.Size = New System.Drawing.Size(83, 16)
        Me.SV_RDY.TabIndex = 26
        Me.SV_RDY.TabStop = True
        Me.SV_RDY.Text = "SV_RDY"
        Me.SV_RDY.UseVisualStyleBackColor = True
        '
        'EMG_ST
        '
        Me.EMG_ST.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.EMG_ST.AutoCheck = False
        Me.EMG_ST.AutoSize = True
        Me.EMG_ST.Location = New System.Drawing.Point(538, 4)
        Me.EMG_ST.Margin = New System.Windows.Forms.Padding(10, 3, 3, 3)
        Me.EMG_ST.Name = "EMG_ST"
        Me.EMG_ST.Size = New System.Drawing.Size(83, 16)
        Me.EMG_ST.TabIndex = 44
        Me.EMG_ST.TabStop = True
        Me.EMG_ST.Text = "EMG_ST"
        Me.EMG_ST.UseVisualStyleBackColor = True
        '
        'STEP_RST
        '
        Me.STEP_RST.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.STEP_RST.AutoCheck = False
        Me.STEP_RST.AutoSize = True
        Me.STEP_RST.Location = New System.Drawing.Point(406, 54)
        Me.STEP_RST.Margin = New System.Windows.Forms.Padding(10, 3, 3, 3)
        Me.STEP_RST.Name = "STEP_RST"
        Me.STEP_RST.Size = New System.Drawing.Size(95, 16)
        Me.STEP_RST.TabIndex = 96
        Me.STEP_RST.TabStop = True
        Me.STEP_RST.Text = "STEP_RST"
        Me.STEP_RST.UseVisualStyleBackColor = True
        '
        'CYC_RST
        '
        Me.CYC_RST.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.CYC_RST.AutoCheck = False
        Me.CYC_RST.AutoSize = True
        Me.CYC_RST.Location = New System.Drawing.Point(406, 79)
        Me.CYC_RST.Margin = New System.Windows.Forms.Padding(10, 3, 3, 3)
        Me.CYC_RST.Name = "CYC_RST"
        Me.CYC_RST.Size = New System.Drawing.Size(89, 16)
        Me.CYC_RST.TabIndex = 97
        Me.CYC_RST.TabStop = True
        Me.CYC_RST.Text = "CYC_RST"
        Me.CYC_RST.UseVisualStyleBackColor = True
        '
        'DO_RST
        '
        Me.DO_RST.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.DO_RST.AutoCheck = False
        Me.DO_RST.AutoSize = True
        Me.DO_RST.Location = New System.Drawing.Point(406, 104)
        Me.DO_RST.Margin = New System.Windows.Forms.Padding(10, 3, 3, 3)
        Me.DO_RST.Name = "DO_RST"
        Me.DO_RST.Size = New System.Drawing.Size(83, 16)
        Me.DO_RST.TabIndex = 98
        Me.DO_RST.TabStop = True
        Me.DO_RST.Text = "DO_RST"
        Me.DO_RST.UseVisualStyleBackColor = True
        '
        'ALM_RST
        '
        Me.ALM_RST.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.ALM_RST.AutoCheck = False
        Me.ALM_RST.AutoSize = True
        Me.ALM_RST.Location = New System.Drawing.Point(406, 129)
        Me.ALM_RST.Margin = New System.Windows.Forms.Padding(10, 3, 3, 3)
        Me.ALM_RST.Name = "ALM_RST"
        Me.ALM_RST.Size = New System.Drawing.Size(89, 16)
        Me.ALM_RST.TabIndex = 99
        Me.ALM_RST.TabStop = True
        Me.ALM_RST.Text = "ALM_RST"
        Me.ALM_RST.UseVisualStyleBackColor = True
        '
        'RUN
        '
        Me.RUN.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.RUN.AutoCheck = False
        Me.RUN.AutoSize = True
        Me.RUN.Location = New System.Drawing.Point(406, 154)
        Me.RUN.Margin = New System.Windows.Forms.Padding(10, 3, 3, 3)
        Me.RUN.Name = "RUN"
        Me.RUN.Size = New System.Drawing.Size(65, 16)
        Me.RUN.TabIndex = 100
        Me.RUN.TabStop = True
        Me.RUN.Text = "RUN"
        Me.RUN.UseVisualStyleBackColor = True
        '
        'EXT_SVON
        '
        Me.EXT_SVON.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.EXT_SVON.AutoCheck = False
        Me.EXT_SVON.AutoSize = True
        Me.EXT_SVON.Location = New System.Drawing.Point(406, 179)
        Me.EXT_SVON.Margin = New System.Windows.Forms.Padding(10, 3, 3, 3)
        Me.EXT_SVON.Name = "EXT_SVON"
        Me.EXT_SVON.Size = New System.Drawing.Size(95, 16)
        Me.EXT_SVON.TabIndex = 101
        Me.EXT_SVON.TabStop = True
        Me.EXT_SVON.Text = "EXT_SVON"
        Me.EXT_SVON.UseVisualStyleBackColor = True
        '
        'STOP_
        '
        Me.STOP_.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.STOP_.AutoCheck = False
        Me.STOP_.AutoSize = True
        Me.STOP_.Location = New System.Drawing.Point(406, 204)
        Me.STOP_.Margin = New System.Windows.Forms.Padding(10, 3, 3, 3)
        Me.STOP_.Name = "STOP_"
        Me.STOP_.Size = New System.Drawing.Size(71, 16)
        Me.STOP_.TabIndex = 102
        Me.STOP_.TabStop = True
        Me.STOP_.Text = "STOP_"
        Me.STOP_.UseVisualStyleBackColor = True
        '
        'CYCLE
        '
        Me.CYCLE.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.CYCLE.AutoCheck = False
        Me.CYCLE.AutoSize = True
        Me.CYCLE.Location = New System.Drawing.Point(406, 229)
        Me.CYCLE.Margin = New System.Windows.Forms.Padding(10, 3, 3, 3)
        Me.CYCLE.Name = "CYCLE"
        Me.CYCLE.Size = New System.Drawing.Size(77, 16)
        Me.CYCLE.TabIndex = 103
        Me.CYCLE.TabStop = True
        Me.CYCLE.Text = "CYCLE"
        Me.CYCLE.UseVisualStyleBackColor = True
        '
        'LOW_SPD
        '
        Me.LOW_SPD.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.LOW_SPD.AutoCheck = False
        Me.LOW_SPD.AutoSize = True
        Me.LOW_SPD.Location = New System.Drawing.Point(406, 254)
        Me.LOW_SPD.Margin = New System.Windows.Forms.Padding(10, 3, 3, 3)
        Me.LOW_SPD.Name = "LOW_SPD"
        Me.LOW_SPD.Size = New System.Drawing.Size(89, 16)
        Me.LOW_SPD.TabIndex = 104
        Me.LOW_SPD.TabStop = True
        Me.LOW_SPD.Text = "LOW_SPD"
        Me.LOW_SPD.UseVisualStyleBackColor = True
        '
        'BREAK
        '
        Me.BREAK.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.BREAK.AutoCheck = False
        Me.BREAK.AutoSize = True
        Me.BREAK.Location = New System.Drawing.Point(406, 279)
        Me.BREAK.Margin = New System.Windows.Forms.Padding(10, 3, 3, 3)
        Me.BREAK.Name = "BREAK"
        Me.BREAK.Size = New System.Drawing.Size(77, 16)
        Me.BREAK.TabIndex = 105
        Me.BREAK.TabStop = True
        Me.BREAK.Text = "BREAK"
        Me.BREAK.UseVisualStyleBackColor = True
        '
        'SVOFF_
        '
        Me.SVOFF_.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.SVOFF_.AutoCheck = False
        Me.SVOFF_.AutoSize = True
        Me.SVOFF_.Location = New System.Drawing.Point(406, 304)
        Me.SVOFF_.Margin = New System.Windows.Forms.Padding(10, 3, 3, 3)
        Me.SVOFF_.Name = "SVOFF_"
        Me.SVOFF_.Size = New System.Drawing.Size(77, 16)
        Me.SVOFF_.TabIndex = 106
        Me.SVOFF_.TabStop = True
        Me.SVOFF_.Text = "SVOFF"
        Me.SVOFF_.UseVisualStyleBackColor = True
        '
        'C轴
        '
        Me.C轴.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.C轴.AutoSize = True
        Me.C轴.Location = New System.Drawing.Point(3, 334)
        Me.C轴.Name = "C轴"
        Me.C轴.Size = New System.Drawing.Size(77, 12)
        Me.C轴.TabIndex = 49
        Me.C轴.Text = "J6轴/C轴："
        Me.C轴.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Z轴
        '
        Me.Z轴.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Z轴.AutoSize = True
        Me.Z轴.Location = New System.Drawing.Point(3, 306)
        Me.Z轴.Name = "Z轴"
        Me.Z轴.Size = New System.Drawing.Size(71, 12)
        Me.Z轴.TabIndex = 52
        Me.Z轴.Text = "J3轴/Z轴："
        '
        'Y轴
        '
        Me.Y轴.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Y轴.AutoSize = True
        Me.Y轴.Location = New System.Drawing.Point(3, 281)
        Me.Y轴.Name = "Y轴"
        Me.Y轴.Size = New System.Drawing.Size(71, 12)
        Me.Y轴.TabIndex = 48
        Me.Y轴.Text = "J2轴/Y轴："
        '
        'X轴
        '
        Me.X轴.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.X轴.AutoSize = True
        Me.X轴.Location = New System.Drawing.Point(3, 256)
        Me.X轴.Name = "X轴"
        Me.X轴.Size = New System.Drawing.Size(71, 12)
        Me.X轴.TabIndex = 12
        Me.X轴.Text = "J1轴/X轴："
        Me.X轴.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        '关节4
        '
        Me.关节4.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.关节4.AutoSize = True
        Me.关节4.Location = New System.Drawing.Point(135, 334)
        Me.关节4.Name = "关节4"
        Me.关节4.Size = New System.Drawing.Size(71, 12)
        Me.关节4.TabIndex = 55
        Me.关节4.Text = "J6轴/C轴"
        Me.关节4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        '关节3
        '
        Me.关节3.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.关节3.AutoSize = True
        Me.关节3.Location = New System.Drawing.Point(135, 306)
        Me.关节3.Name = "关节3"
        Me.关节3.Size = New System.Drawing.Size(71, 12)
        Me.关节3.TabIndex = 56
        Me.关节3.Text = "J3轴/Z轴"
        '
        '关节2
        '
        Me.关节2.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.关节2.AutoSize = True
        Me.关节2.Location = New System.Drawing.Point(135, 281)
        Me.关节2.Name = "关节2"
        Me.关节2.Size = New System.Drawing.Size(71, 12)
        Me.关节2.TabIndex = 54
        Me.关节2.Text = "J2轴/Y轴"
        '
        '关节1
        '
        Me.关节1.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.关节1.AutoSize = True
        Me.关节1.Location = New System.Drawing.Point(135, 256)
        Me.关节1.Name = "关节1"
        Me.关节1.Size = New System.Drawing.Size(71, 12)
        Me.关节1.TabIndex = 53
        Me.关节1.Text = "J1轴/X轴"
        Me.关节1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'IP0
        '
        Me.IP0.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.IP0.AutoCheck = False
        Me.IP0.AutoSize = True
        Me.IP0.Location = New System.Drawing.Point(10, 179)
        Me.IP0.Margin = New System.Windows.Forms.Padding(10, 3, 3, 3)
        Me.IP0.Name = "IP0"
        Me.IP0.Size = New System.Drawing.Size(41, 16)
        Me.IP0.TabIndex = 92
        Me.IP0.TabStop = True
        Me.IP0.Text = "IP0"
        Me.IP0.UseVisualStyleBackColor = True
        '
        'ALARM
        '
        Me.ALARM.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.ALARM.AutoCheck = False
        Me.ALARM.AutoSize = True
        Me.ALARM.Location = New System.Drawing.Point(538, 332)
        Me.ALARM.Margin = New System.Windows.Forms.Padding(10, 3, 3, 3)
        Me.ALARM.Name = "ALARM"
        Me.ALARM.Size = New System.Drawing.Size(77, 16)
        Me.ALARM.TabIndex = 67
        Me.ALARM.TabStop = True
        Me.ALARM.Text = "ALARM"
        Me.ALARM.UseVisualStyleBackColor = True
        '
        '执行状态
        '
        Me.执行状态.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.执行状态.AutoSize = True
        Me.执行状态.Location = New System.Drawing.Point(135, 181)
        Me.执行状态.Name = "执行状态"
        Me.执行状态.Size = New System.Drawing.Size(59, 12)
        Me.执行状态.TabIndex = 87
        Me.执行状态.Text = "执行状态："
        Me.执行状态.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'BT_ALM
        '
        Me.BT_ALM.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.BT_ALM.AutoCheck = False
        Me.BT_ALM.AutoSize = True
        Me.BT_ALM.Location = New System.Drawing.Point(538, 304)
        Me.BT_ALM.Margin = New System.Windows.Forms.Padding(10, 3, 3, 3)
        Me.BT_ALM.Name = "BT_ALM"
        Me.BT_ALM.Size = New System.Drawing.Size(83, 16)
        Me.BT_ALM.TabIndex = 66
        Me.BT_ALM.TabStop = True
        Me.BT_ALM.Text = "BT_ALM"
        Me.BT_ALM.UseVisualStyleBackColor = True
        '
        'I_THACH
        '
        Me.I_THACH.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.I_THACH.AutoCheck = False
        Me.I_THACH.AutoSize = True
        Me.I_THACH.Location = New System.Drawing.Point(406, 332)
        Me.I_THACH.Margin = New System.Windows.Forms.Padding(10, 3, 3, 3)
        Me.I_THACH.Name = "I_THACH"
        Me.I_THACH.Size = New System.Drawing.Size(89, 16)
        Me.I_THACH.TabIndex = 107
        Me.I_THACH.TabStop = True
        Me.I_THACH.Text = "I_THACH"
        Me.I_THACH.UseVisualStyleBackColor = True
        '
        '扭矩2
        '
        Me.扭矩2.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.扭矩2.AutoSize = True
        Me.扭矩2.Location = New System.Drawing.Point(267, 281)
        Me.扭矩2.Name = "扭矩2"
        Me.扭矩2.Size = New System.Drawing.Size(71, 12)
        Me.扭矩2.TabIndex = 111
        Me.扭矩2.Text = "扭矩2"
        '
        '扭矩3
        '
        Me.扭矩3.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.扭矩3.AutoSize = True
        Me.扭矩3.Location = New System.Drawing.Point(267, 306)
        Me.扭矩3.Name = "扭矩3"
        Me.扭矩3.Size = New System.Drawing.Size(71, 12)
        Me.扭矩3.TabIndex = 113
        Me.扭矩3.Text = "扭矩3"
        '
        '扭矩4
        '
        Me.扭矩4.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.扭矩4.AutoSize = True
        Me.扭矩4.Location = New System.Drawing.Point(267, 334)
        Me.扭矩4.Name = "扭矩4"
        Me.扭矩4.Size = New System.Drawing.Size(71, 12)
        Me.扭矩4.TabIndex = 112
        Me.扭矩4.Text = "扭矩4"
        Me.扭矩4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        '程序执行行号
        '
        Me.程序执行行号.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.程序执行行号.AutoSize = True
        Me.程序执行行号.Location = New System.Drawing.Point(135, 231)
        Me.程序执行行号.Name = "程序执行行号"
        Me.程序执行行号.Size = New System.Drawing.Size(83, 12)
        Me.程序执行行号.TabIndex = 88
        Me.程序执行行号.Text = "程序执行行号："
        Me.程序执行行号.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        '当前姿势
        '
        Me.当前姿势.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.当前姿势.AutoSize = True
        Me.当前姿势.Location = New System.Drawing.Point(135, 206)
        Me.当前姿势.Name = "当前姿势"
        Me.当前姿势.Size = New System.Drawing.Size(59, 12)
        Me.当前姿势.TabIndex = 114
        Me.当前姿势.Text = "当前姿势："
        Me.当前姿势.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage1.Controls.Add(Me.TableLayoutPanel10)
        Me.TabPage1.Location = New System.Drawing.Point(4, 32)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(666, 361)
        Me.TabPage1.TabIndex = 1
        Me.TabPage1.Text = "寄存器"
        '
        'TableLayoutPanel10
        '
        Me.TableLayoutPanel10.ColumnCount = 4
        Me.TableLayoutPanel10.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel10.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel10.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel10.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel10.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel10.GrowStyle = System.Windows.Forms.TableLayoutPanelGrowStyle.FixedSize
        Me.TableLayoutPanel10.Location = New System.Drawing.Point(3, 3)
        Me.TableLayoutPanel10.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel10.Name = "TableLayoutPanel10"
        Me.TableLayoutPanel10.RowCount = 16
        Me.TableLayoutPanel10.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 6.25!))
        Me.TableLayoutPanel10.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 6.25!))
        Me.TableLayoutPanel10.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 6.25!))
        Me.TableLayoutPanel10.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 6.25!))
        Me.TableLayoutPanel10.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 6.25!))
        Me.TableLayoutPanel10.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 6.25!))
        Me.TableLayoutPanel10.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 6.25!))
        Me.TableLayoutPanel10.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 6.25!))
        Me.TableLayoutPanel10.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 6.25!))
        Me.TableLayoutPanel10.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 6.25!))
        Me.TableLayoutPanel10.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 6.25!))
        Me.TableLayoutPanel10.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 6.25!))
        Me.TableLayoutPanel10.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 6.25!))
        Me.TableLayoutPanel10.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 6.25!))
        Me.TableLayoutPanel10.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 6.25!))
        Me.TableLayoutPanel10.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 6.25!))
        Me.TableLayoutPanel10.Size = New System.Drawing.Size(660, 355)
        Me.TableLayoutPanel10.TabIndex = 17
        '
        'TabPage2
        '
        Me.TabPage2.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage2.Controls.Add(Me.TableLayoutPanel11)
        Me.TabPage2.Location = New System.Drawing.Point(4, 32)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(666, 361)
        Me.TabPage2.TabIndex = 2
        Me.TabPage2.Text = "其它寄存器"
        '
        'TableLayoutPanel11
        '
        Me.TableLayoutPanel11.ColumnCount = 4
        Me.TableLayoutPanel11.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel11.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel11.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel11.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel11.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel11.GrowStyle = System.Windows.Forms.TableLayoutPanelGrowStyle.FixedSize
        Me.TableLayoutPanel11.Location = New System.Drawing.Point(3, 3)
        Me.TableLayoutPanel11.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel11.Name = "TableLayoutPanel11"
        Me.TableLayoutPanel11.RowCount = 16
        Me.TableLayoutPanel11.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 6.25!))
        Me.TableLayoutPanel11.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 6.25!))
        Me.TableLayoutPanel11.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 6.25!))
        Me.TableLayoutPanel11.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 6.25!))
        Me.TableLayoutPanel11.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 6.25!))
        Me.TableLayoutPanel11.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 6.25!))
        Me.TableLayoutPanel11.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 6.25!))
        Me.TableLayoutPanel11.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 6.25!))
        Me.TableLayoutPanel11.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 6.25!))
        Me.TableLayoutPanel11.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 6.25!))
        Me.TableLayoutPanel11.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 6.25!))
        Me.TableLayoutPanel11.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 6.25!))
        Me.TableLayoutPanel11.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 6.25!))
        Me.TableLayoutPanel11.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 6.25!))
        Me.TableLayoutPanel11.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 6.25!))
        Me.TableLayoutPanel11.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 6.25!))
        Me.TableLayoutPanel11.Size = New System.Drawing.Size(660, 355)
        Me.TableLayoutPanel11.TabIndex = 18
        '
        'TabPage3
        '
        Me.TabPage3.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage3.Controls.Add(Me.TableLayoutPanel12)
        Me.TabPage3.Location = New System.Drawing.Point(4, 32)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(666, 361)
        Me.TabPage3.TabIndex = 3
        Me.TabPage3.Text = "其它寄存器"
        '
        'TableLayoutPanel12
        '
        Me.TableLayoutPanel12.ColumnCount = 4
        Me.TableLayoutPanel12.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel12.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel12.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel12.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel12.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel12.GrowStyle = System.Windows.Forms.TableLayoutPanelGrowStyle.FixedSize
        Me.TableLayoutPanel12.Location = New System.Drawing.Point(3, 3)
        Me.TableLayoutPanel12.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel12.Name = "TableLayoutPanel12"
        Me.TableLayoutPanel12.RowCount = 16
        Me.TableLayoutPanel12.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 6.25!))
        Me.TableLayoutPanel12.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 6.25!))
        Me.TableLayoutPanel12.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 6.25!))
        Me.TableLayoutPanel12.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 6.25!))
        Me.TableLayoutPanel12.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 6.25!))
        Me.TableLayoutPanel12.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 6.25!))
        Me.TableLayoutPanel12.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 6.25!))
        Me.TableLayoutPanel12.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 6.25!))
        Me.TableLayoutPanel12.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 6.25!))
        Me.TableLayoutPanel12.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 6.25!))
        Me.TableLayoutPanel12.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 6.25!))
        Me.TableLayoutPanel12.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 6.25!))
        Me.TableLayoutPanel12.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 6.25!))
        Me.TableLayoutPanel12.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 6.25!))
        Me.TableLayoutPanel12.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 6.25!))
        Me.TableLayoutPanel12.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 6.25!))
        Me.TableLayoutPanel12.Size = New System.Drawing.Size(660, 355)
        Me.TableLayoutPanel12.TabIndex = 19
        '
        'TabPage4
        '
        Me.TabPage4.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage4.Controls.Add(Me.TableLayoutPanel13)
        Me.TabPage4.Location = New System.Drawing.Point(4, 32)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage4.Size = New System.Drawing.Size(666, 361)
        Me.TabPage4.TabIndex = 4
        Me.TabPage4.Text = "其它寄存器"
        '
        'TableLayoutPanel13
        '
        Me.TableLayoutPanel13.ColumnCount = 4
        Me.TableLayoutPanel13.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel13.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel13.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel13.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel13.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel13.GrowStyle = System.Windows.Forms.TableLayoutPanelGrowStyle.FixedSize
        Me.TableLayoutPanel13.Location = New System.Drawing.Point(3, 3)
        Me.TableLayoutPanel13.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel13.Name = "TableLayoutPanel13"
        Me.TableLayoutPanel13.RowCount = 16
        Me.TableLayoutPanel13.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 6.25!))
        Me.TableLayoutPanel13.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 6.25!))
        Me.TableLayoutPanel13.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 6.25!))
        Me.TableLayoutPanel13.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 6.25!))
        Me.TableLayoutPanel13.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 6.25!))
        Me.TableLayoutPanel13.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 6.25!))
        Me.TableLayoutPanel13.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 6.25!))
        Me.TableLayoutPanel13.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 6.25!))
        Me.TableLayoutPanel13.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 6.25!))
        Me.TableLayoutPanel13.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 6.25!))
        Me.TableLayoutPanel13.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 6.25!))
        Me.TableLayoutPanel13.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 6.25!))
        Me.TableLayoutPanel13.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 6.25!))
        Me.TableLayoutPanel13.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 6.25!))
        Me.TableLayoutPanel13.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 6.25!))
        Me.TableLayoutPanel13.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 6.25!))
        Me.TableLayoutPanel13.Size = New System.Drawing.Size(660, 355)
        Me.TableLayoutPanel13.TabIndex = 19
        '
        'TabPage5
        '
        Me.TabPage5.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage5.Controls.Add(Me.TableLayoutPanel14)
        Me.TabPage5.Location = New System.Drawing.Point(4, 32)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage5.Size = New System.Drawing.Size(666, 361)
        Me.TabPage5.TabIndex = 5
        Me.TabPage5.Text = "其它寄存器"
        '
        'TableLayoutPanel14
        '
        Me.TableLayoutPanel14.ColumnCount = 4
        Me.TableLayoutPanel14.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel14.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel14.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel14.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel14.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel14.GrowStyle = System.Windows.Forms.TableLayoutPanelGrowStyle.FixedSize
        Me.TableLayoutPanel14.Location = New System.Drawing.Point(3, 3)
        Me.TableLayoutPanel14.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel14.Name = "TableLayoutPanel14"
        Me.TableLayoutPanel14.RowCount = 16
        Me.TableLayoutPanel14.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 6.25!))
        Me.TableLayoutPanel14.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 6.25!))
        Me.TableLayoutPanel14.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 6.25!))
        Me.TableLayoutPanel14.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 6.25!))
        Me.TableLayoutPanel14.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 6.25!))
        Me.TableLayoutPanel14.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 6.25!))
        Me.TableLayoutPanel14.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 6.25!))
        Me.TableLayoutPanel14.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 6.25!))
        Me.TableLayoutPanel14.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 6.25!))
        Me.TableLayoutPanel14.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 6.25!))
        Me.TableLayoutPanel14.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 6.25!))
        Me.TableLayoutPanel14.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 6.25!))
        Me.TableLayoutPanel14.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 6.25!))
        Me.TableLayoutPanel14.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 6.25!))
        Me.TableLayoutPanel14.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 6.25!))
        Me.TableLayoutPanel14.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 6.25!))
        Me.TableLayoutPanel14.Size = New System.Drawing.Size(660, 355)
        Me.TableLayoutPanel14.TabIndex = 19
        '
        'TabPage6
        '
        Me.TabPage6.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage6.Controls.Add(Me.TableLayoutPanel15)
        Me.TabPage6.Location = New System.Drawing.Point(4, 32)
        Me.TabPage6.Name = "TabPage6"
        Me.TabPage6.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage6.Size = New System.Drawing.Size(666, 361)
        Me.TabPage6.TabIndex = 6
        Me.TabPage6.Text = "其它寄存器"
        '
        'TableLayoutPanel15
        '
        Me.TableLayoutPanel15.ColumnCount = 4
        Me.TableLayoutPanel15.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel15.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel15.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel15.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel15.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel15.GrowStyle = System.Windows.Forms.TableLayoutPanelGrowStyle.FixedSize
        Me.TableLayoutPanel15.Location = New System.Drawing.Point(3, 3)
        Me.TableLayoutPanel15.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel15.Name = "TableLayoutPanel15"
        Me.TableLayoutPanel15.RowCount = 16
        Me.TableLayoutPanel15.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 6.25!))
        Me.TableLayoutPanel15.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 6.25!))
        Me.TableLayoutPanel15.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 6.25!))
        Me.TableLayoutPanel15.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 6.25!))
        Me.TableLayoutPanel15.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 6.25!))
        Me.TableLayoutPanel15.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 6.25!))
        Me.TableLayoutPanel15.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 6.25!))
        Me.TableLayoutPanel15.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 6.25!))
        Me.TableLayoutPanel15.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 6.25!))
        Me.TableLayoutPanel15.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 6.25!))
        Me.TableLayoutPanel15.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 6.25!))
        Me.TableLayoutPanel15.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 6.25!))
        Me.TableLayoutPanel15.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 6.25!))
        Me.TableLayoutPanel15.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 6.25!))
        Me.TableLayoutPanel15.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 6.25!))
        Me.TableLayoutPanel15.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 6.25!))
        Me.TableLayoutPanel15.Size = New System.Drawing.Size(660, 355)
        Me.TableLayoutPanel15.TabIndex = 19
        '
        'ComboBox1
        '
        Me.ComboBox1.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Location = New System.Drawing.Point(73, 5)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(121, 20)
        Me.ComboBox1.TabIndex = 21
        '
        'Timer1
        '
        Me.Timer1.Interval = 50
        '
        'ToshibaRobotForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(944, 417)
        Me.Controls.Add(Me.TableLayoutPanel4)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ToshibaRobotForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "5.5.2.2 人机操作方式（东芝机器人）"
        Me.TableLayoutPanel4.ResumeLayout(False)
        Me.TableLayoutPanel4.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.TableLayoutPanel7.ResumeLayout(False)
        Me.TableLayoutPanel7.PerformLayout()
        Me.TableLayoutPanel5.ResumeLayout(False)
        Me.TableLayoutPanel5.PerformLayout()
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.TableLayoutPanel6.ResumeLayout(False)
        Me.TableLayoutPanel6.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.AxisState.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage5.ResumeLayout(False)
        Me.TabPage6.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
