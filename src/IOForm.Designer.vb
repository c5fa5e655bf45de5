Partial Class IOForm
    Inherits PLCAP.PLCForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(IOForm))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.VScrollBar1 = New System.Windows.Forms.VScrollBar()
        Me.Bit_Label = New System.Windows.Forms.Label()
        Me.TableLayoutPanel17 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.NumericUpDown1 = New System.Windows.Forms.NumericUpDown()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.TableLayoutPanel9 = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.ComboBox2 = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.NumericUpDown2 = New System.Windows.Forms.NumericUpDown()
        Me.VScrollBar2 = New System.Windows.Forms.VScrollBar()
        Me.TableLayoutPanel100 = New System.Windows.Forms.TableLayoutPanel()
        Me.DT_DF = New System.Windows.Forms.RadioButton()
        Me.Reg_Label = New System.Windows.Forms.Label()
        Me.DT_L = New System.Windows.Forms.RadioButton()
        Me.DT_D = New System.Windows.Forms.RadioButton()
        Me.DT_S = New System.Windows.Forms.RadioButton()
        Me.DT_U = New System.Windows.Forms.RadioButton()
        Me.TableLayoutPanel14 = New System.Windows.Forms.TableLayoutPanel()
        Me.NumericUpDown4 = New System.Windows.Forms.NumericUpDown()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.PlcNumShow1 = New PLCAP.PLCNumShow()
        Me.TableLayoutPanel13 = New System.Windows.Forms.TableLayoutPanel()
        Me.RadioButton4 = New System.Windows.Forms.RadioButton()
        Me.RadioButton1 = New System.Windows.Forms.RadioButton()
        Me.RadioButton2 = New System.Windows.Forms.RadioButton()
        Me.RadioButton3 = New System.Windows.Forms.RadioButton()
        Me.DT_Lng = New System.Windows.Forms.RadioButton()
        Me.DT_F = New System.Windows.Forms.RadioButton()
        Me.DT_ULng = New System.Windows.Forms.RadioButton()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.TableLayoutPanel7 = New System.Windows.Forms.TableLayoutPanel()
        Me.VScrollBar3 = New System.Windows.Forms.VScrollBar()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.ComboBox3 = New System.Windows.Forms.ComboBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.NumericUpDown3 = New System.Windows.Forms.NumericUpDown()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.TableLayoutPanel11 = New System.Windows.Forms.TableLayoutPanel()
        Me.MyComboBox1 = New PLCAP.MyComboBox()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.MyComboBox2 = New PLCAP.MyComboBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Remarks = New PLCAP.MyTextBox_()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Units = New PLCAP.MyTextBox_()
        Me.Units_pls = New System.Windows.Forms.Label()
        Me.TableLayoutPanel16 = New System.Windows.Forms.TableLayoutPanel()
        Me.Vel15 = New System.Windows.Forms.Label()
        Me.Vel14 = New System.Windows.Forms.Label()
        Me.Vel13 = New System.Windows.Forms.Label()
        Me.Vel12 = New System.Windows.Forms.Label()
        Me.Vel11 = New System.Windows.Forms.Label()
        Me.Vel10 = New System.Windows.Forms.Label()
        Me.Vel09 = New System.Windows.Forms.Label()
        Me.Vel08 = New System.Windows.Forms.Label()
        Me.Vel07 = New System.Windows.Forms.Label()
        Me.Vel06 = New System.Windows.Forms.Label()
        Me.Vel05 = New System.Windows.Forms.Label()
        Me.Vel04 = New System.Windows.Forms.Label()
        Me.Vel03 = New System.Windows.Forms.Label()
        Me.Vel02 = New System.Windows.Forms.Label()
        Me.Vel01 = New System.Windows.Forms.Label()
        Me.Vel00 = New System.Windows.Forms.Label()
        Me.Pos00 = New System.Windows.Forms.Label()
        Me.DotRun00 = New System.Windows.Forms.RadioButton()
        Me.DotRun01 = New System.Windows.Forms.RadioButton()
        Me.DotRun02 = New System.Windows.Forms.RadioButton()
        Me.DotRun03 = New System.Windows.Forms.RadioButton()
        Me.DotRun04 = New System.Windows.Forms.RadioButton()
        Me.DotRun05 = New System.Windows.Forms.RadioButton()
        Me.DotRun06 = New System.Windows.Forms.RadioButton()
        Me.DotRun07 = New System.Windows.Forms.RadioButton()
        Me.DotRun08 = New System.Windows.Forms.RadioButton()
        Me.DotRun09 = New System.Windows.Forms.RadioButton()
        Me.DotRun10 = New System.Windows.Forms.RadioButton()
        Me.DotRun11 = New System.Windows.Forms.RadioButton()
        Me.DotRun12 = New System.Windows.Forms.RadioButton()
        Me.DotRun13 = New System.Windows.Forms.RadioButton()
        Me.DotRun14 = New System.Windows.Forms.RadioButton()
        Me.DotRun15 = New System.Windows.Forms.RadioButton()
        Me.DotFlag00 = New System.Windows.Forms.RadioButton()
        Me.DotFlag01 = New System.Windows.Forms.RadioButton()
        Me.DotFlag02 = New System.Windows.Forms.RadioButton()
        Me.DotFlag03 = New System.Windows.Forms.RadioButton()
        Me.DotFlag04 = New System.Windows.Forms.RadioButton()
        Me.DotFlag05 = New System.Windows.Forms.RadioButton()
        Me.DotFlag06 = New System.Windows.Forms.RadioButton()
        Me.DotFlag07 = New System.Windows.Forms.RadioButton()
        Me.DotFlag08 = New System.Windows.Forms.RadioButton()
        Me.DotFlag09 = New System.Windows.Forms.RadioButton()
        Me.DotFlag10 = New System.Windows.Forms.RadioButton()
        Me.DotFlag11 = New System.Windows.Forms.RadioButton()
        Me.DotFlag12 = New System.Windows.Forms.RadioButton()
        Me.DotFlag13 = New System.Windows.Forms.RadioButton()
        Me.DotFlag14 = New System.Windows.Forms.RadioButton()
        Me.DotFlag15 = New System.Windows.Forms.RadioButton()
        Me.Pos01 = New System.Windows.Forms.Label()
        Me.Pos02 = New System.Windows.Forms.Label()
        Me.Pos03 = New System.Windows.Forms.Label()
        Me.Pos04 = New System.Windows.Forms.Label()
        Me.Pos05 = New System.Windows.Forms.Label()
        Me.Pos06 = New System.Windows.Forms.Label()
        Me.Pos07 = New System.Windows.Forms.Label()
        Me.Pos08 = New System.Windows.Forms.Label()
        Me.Pos09 = New System.Windows.Forms.Label()
        Me.Pos10 = New System.Windows.Forms.Label()
        Me.Pos11 = New System.Windows.Forms.Label()
        Me.Pos12 = New System.Windows.Forms.Label()
        Me.Pos13 = New System.Windows.Forms.Label()
        Me.Pos14 = New System.Windows.Forms.Label()
        Me.Pos15 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Note00 = New System.Windows.Forms.Label()
        Me.Note01 = New System.Windows.Forms.Label()
        Me.Note02 = New System.Windows.Forms.Label()
        Me.Note03 = New System.Windows.Forms.Label()
        Me.Note04 = New System.Windows.Forms.Label()
        Me.Note05 = New System.Windows.Forms.Label()
        Me.Note06 = New System.Windows.Forms.Label()
        Me.Note07 = New System.Windows.Forms.Label()
        Me.Note08 = New System.Windows.Forms.Label()
        Me.Note09 = New System.Windows.Forms.Label()
        Me.Note10 = New System.Windows.Forms.Label()
        Me.Note11 = New System.Windows.Forms.Label()
        Me.Note12 = New System.Windows.Forms.Label()
        Me.Note13 = New System.Windows.Forms.Label()
        Me.Note14 = New System.Windows.Forms.Label()
        Me.Note15 = New System.Windows.Forms.Label()
        Me.TableLayoutPanel4 = New System.Windows.Forms.TableLayoutPanel()
        Me.RunState = New PLCAP.MyLabel()
        Me.Home = New System.Windows.Forms.RadioButton()
        Me.TypeLabel = New System.Windows.Forms.Label()
        Me.Speed = New PLCAP.MyLabel()
        Me.TargetEndPos = New PLCAP.MyLabel()
        Me.Position = New PLCAP.MyLabel()
        Me.EncoderPos = New PLCAP.MyLabel()
        Me.RDY = New System.Windows.Forms.RadioButton()
        Me.INP = New System.Windows.Forms.RadioButton()
        Me.ALM = New System.Windows.Forms.RadioButton()
        Me.EL_P = New System.Windows.Forms.RadioButton()
        Me.EL_N = New System.Windows.Forms.RadioButton()
        Me.HandWheel = New PLCAP.MyLabel()
        Me.Enable = New PLCAP.MyRadioButton()
        Me.Homeing = New System.Windows.Forms.RadioButton()
        Me.JOG_P = New System.Windows.Forms.RadioButton()
        Me.JOG_N = New System.Windows.Forms.RadioButton()
        Me.JOG_Fast_0 = New System.Windows.Forms.RadioButton()
        Me.Home_OK = New System.Windows.Forms.RadioButton()
        Me.Emg = New System.Windows.Forms.RadioButton()
        Me.Busy = New System.Windows.Forms.RadioButton()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Acc = New PLCAP.MyTextBox_()
        Me.AccLabel = New System.Windows.Forms.Label()
        Me.MyButton1 = New PLCAP.MyButton()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.TableLayoutPanel17.SuspendLayout()
        CType(Me.NumericUpDown1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TableLayoutPanel9.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        CType(Me.NumericUpDown2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel100.SuspendLayout()
        Me.TableLayoutPanel14.SuspendLayout()
        CType(Me.NumericUpDown4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel13.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.TableLayoutPanel7.SuspendLayout()
        Me.TableLayoutPanel3.SuspendLayout()
        CType(Me.NumericUpDown3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage4.SuspendLayout()
        Me.TableLayoutPanel11.SuspendLayout()
        Me.TableLayoutPanel16.SuspendLayout()
        Me.TableLayoutPanel4.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        resources.ApplyResources(Me.TableLayoutPanel1, "TableLayoutPanel1")
        Me.TableLayoutPanel1.BackColor = System.Drawing.Color.Black
        Me.TableLayoutPanel1.Controls.Add(Me.VScrollBar1, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Bit_Label, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.TableLayoutPanel17, 2, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        '
        'VScrollBar1
        '
        resources.ApplyResources(Me.VScrollBar1, "VScrollBar1")
        Me.VScrollBar1.LargeChange = 1
        Me.VScrollBar1.Maximum = 249
        Me.VScrollBar1.Name = "VScrollBar1"
        Me.TableLayoutPanel1.SetRowSpan(Me.VScrollBar1, 17)
        Me.VScrollBar1.TabStop = True
        '
        'Bit_Label
        '
        resources.ApplyResources(Me.Bit_Label, "Bit_Label")
        Me.Bit_Label.ForeColor = System.Drawing.Color.White
        Me.Bit_Label.Name = "Bit_Label"
        '
        'TableLayoutPanel17
        '
        resources.ApplyResources(Me.TableLayoutPanel17, "TableLayoutPanel17")
        Me.TableLayoutPanel17.Controls.Add(Me.Label3, 0, 0)
        Me.TableLayoutPanel17.Controls.Add(Me.ComboBox1, 1, 0)
        Me.TableLayoutPanel17.Controls.Add(Me.Label11, 2, 0)
        Me.TableLayoutPanel17.Controls.Add(Me.NumericUpDown1, 3, 0)
        Me.TableLayoutPanel17.Name = "TableLayoutPanel17"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.ForeColor = System.Drawing.Color.White
        Me.Label3.Name = "Label3"
        '
        'ComboBox1
        '
        Me.ComboBox1.BackColor = System.Drawing.Color.Black
        Me.ComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox1.ForeColor = System.Drawing.Color.White
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Items.AddRange(New Object() {resources.GetString("ComboBox1.Items"), resources.GetString("ComboBox1.Items1"), resources.GetString("ComboBox1.Items2"), resources.GetString("ComboBox1.Items3"), resources.GetString("ComboBox1.Items4"), resources.GetString("ComboBox1.Items5"), resources.GetString("ComboBox1.Items6"), resources.GetString("ComboBox1.Items7")})
        resources.ApplyResources(Me.ComboBox1, "ComboBox1")
        Me.ComboBox1.Name = "ComboBox1"
        '
        'Label11
        '
        resources.ApplyResources(Me.Label11, "Label11")
        Me.Label11.ForeColor = System.Drawing.Color.White
        Me.Label11.Name = "Label11"
        '
        'NumericUpDown1
        '
        Me.NumericUpDown1.BackColor = System.Drawing.Color.Black
        Me.NumericUpDown1.ForeColor = System.Drawing.Color.White
        resources.ApplyResources(Me.NumericUpDown1, "NumericUpDown1")
        Me.NumericUpDown1.Maximum = New Decimal(New Integer() {249, 0, 0, 0})
        Me.NumericUpDown1.Name = "NumericUpDown1"
        '
        'Timer1
        '
        Me.Timer1.Interval = 10
        '
        'TabControl1
        '
        resources.ApplyResources(Me.TabControl1, "TabControl1")
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.SizeMode = System.Windows.Forms.TabSizeMode.Fixed
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.Color.Black
        Me.TabPage1.Controls.Add(Me.TableLayoutPanel1)
        resources.ApplyResources(Me.TabPage1, "TabPage1")
        Me.TabPage1.Name = "TabPage1"
        '
        'TabPage2
        '
        Me.TabPage2.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage2.Controls.Add(Me.TableLayoutPanel9)
        resources.ApplyResources(Me.TabPage2, "TabPage2")
        Me.TabPage2.Name = "TabPage2"
        '
        'TableLayoutPanel9
        '
        resources.ApplyResources(Me.TableLayoutPanel9, "TableLayoutPanel9")
        Me.TableLayoutPanel9.BackColor = System.Drawing.Color.Black
        Me.TableLayoutPanel9.Controls.Add(Me.TableLayoutPanel2, 3, 0)
        Me.TableLayoutPanel9.Controls.Add(Me.VScrollBar2, 2, 0)
        Me.TableLayoutPanel9.Controls.Add(Me.TableLayoutPanel100, 4, 0)
        Me.TableLayoutPanel9.Name = "TableLayoutPanel9"
        '
        'TableLayoutPanel2
        '
        resources.ApplyResources(Me.TableLayoutPanel2, "TableLayoutPanel2")
        Me.TableLayoutPanel2.Controls.Add(Me.Label4, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.ComboBox2, 1, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.Label5, 2, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.NumericUpDown2, 3, 0)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.ForeColor = System.Drawing.Color.White
        Me.Label4.Name = "Label4"
        '
        'ComboBox2
        '
        Me.ComboBox2.BackColor = System.Drawing.Color.Black
        Me.ComboBox2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox2.ForeColor = System.Drawing.Color.White
        Me.ComboBox2.FormattingEnabled = True
        Me.ComboBox2.Items.AddRange(New Object() {resources.GetString("ComboBox2.Items"), resources.GetString("ComboBox2.Items1"), resources.GetString("ComboBox2.Items2"), resources.GetString("ComboBox2.Items3"), resources.GetString("ComboBox2.Items4"), resources.GetString("ComboBox2.Items5"), resources.GetString("ComboBox2.Items6"), resources.GetString("ComboBox2.Items7")})
        resources.ApplyResources(Me.ComboBox2, "ComboBox2")
        Me.ComboBox2.Name = "ComboBox2"
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.ForeColor = System.Drawing.Color.White
        Me.Label5.Name = "Label5"
        '
        'NumericUpDown2
        '
        Me.NumericUpDown2.BackColor = System.Drawing.Color.Black
        Me.NumericUpDown2.ForeColor = System.Drawing.Color.White
        resources.ApplyResources(Me.NumericUpDown2, "NumericUpDown2")
        Me.NumericUpDown2.Maximum = New Decimal(New Integer() {234, 0, 0, 0})
        Me.NumericUpDown2.Name = "NumericUpDown2"
        '
        'VScrollBar2
        '
        resources.ApplyResources(Me.VScrollBar2, "VScrollBar2")
        Me.VScrollBar2.LargeChange = 1
        Me.VScrollBar2.Maximum = 234
        Me.VScrollBar2.Name = "VScrollBar2"
        Me.TableLayoutPanel9.SetRowSpan(Me.VScrollBar2, 17)
        Me.VScrollBar2.TabStop = True
        '
        'TableLayoutPanel100
        '
        resources.ApplyResources(Me.TableLayoutPanel100, "TableLayoutPanel100")
        Me.TableLayoutPanel100.Controls.Add(Me.DT_DF, 0, 8)
        Me.TableLayoutPanel100.Controls.Add(Me.Reg_Label, 0, 14)
        Me.TableLayoutPanel100.Controls.Add(Me.DT_L, 0, 4)
        Me.TableLayoutPanel100.Controls.Add(Me.DT_D, 0, 3)
        Me.TableLayoutPanel100.Controls.Add(Me.DT_S, 0, 2)
        Me.TableLayoutPanel100.Controls.Add(Me.DT_U, 0, 1)
        Me.TableLayoutPanel100.Controls.Add(Me.TableLayoutPanel14, 0, 0)
        Me.TableLayoutPanel100.Controls.Add(Me.PlcNumShow1, 0, 15)
        Me.TableLayoutPanel100.Controls.Add(Me.TableLayoutPanel13, 0, 9)
        Me.TableLayoutPanel100.Controls.Add(Me.DT_Lng, 0, 7)
        Me.TableLayoutPanel100.Controls.Add(Me.DT_F, 0, 5)
        Me.TableLayoutPanel100.Controls.Add(Me.DT_ULng, 0, 6)
        Me.TableLayoutPanel100.Name = "TableLayoutPanel100"
        Me.TableLayoutPanel9.SetRowSpan(Me.TableLayoutPanel100, 17)
        '
        'DT_DF
        '
        resources.ApplyResources(Me.DT_DF, "DT_DF")
        Me.DT_DF.ForeColor = System.Drawing.Color.White
        Me.DT_DF.Name = "DT_DF"
        Me.DT_DF.TabStop = True
        Me.DT_DF.UseVisualStyleBackColor = True
        '
        'Reg_Label
        '
        resources.ApplyResources(Me.Reg_Label, "Reg_Label")
        Me.Reg_Label.ForeColor = System.Drawing.Color.White
        Me.Reg_Label.Name = "Reg_Label"
        '
        'DT_L
        '
        resources.ApplyResources(Me.DT_L, "DT_L")
        Me.DT_L.ForeColor = System.Drawing.Color.White
        Me.DT_L.Name = "DT_L"
        Me.DT_L.TabStop = True
        Me.DT_L.UseVisualStyleBackColor = True
        '
        'DT_D
        '
        resources.ApplyResources(Me.DT_D, "DT_D")
        Me.DT_D.ForeColor = System.Drawing.Color.White
        Me.DT_D.Name = "DT_D"
        Me.DT_D.TabStop = True
        Me.DT_D.UseVisualStyleBackColor = True
        '
        'DT_S
        '
        resources.ApplyResources(Me.DT_S, "DT_S")
        Me.DT_S.ForeColor = System.Drawing.Color.White
        Me.DT_S.Name = "DT_S"
        Me.DT_S.TabStop = True
        Me.DT_S.UseVisualStyleBackColor = True
        '
        'DT_U
        '
        resources.ApplyResources(Me.DT_U, "DT_U")
        Me.DT_U.ForeColor = System.Drawing.Color.White
        Me.DT_U.Name = "DT_U"
        Me.DT_U.TabStop = True
        Me.DT_U.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel14
        '
        resources.ApplyResources(Me.TableLayoutPanel14, "TableLayoutPanel14")
        Me.TableLayoutPanel14.Controls.Add(Me.NumericUpDown4, 0, 0)
        Me.TableLayoutPanel14.Controls.Add(Me.Label6, 0, 0)
        Me.TableLayoutPanel14.Name = "TableLayoutPanel14"
        '
        'NumericUpDown4
        '
        Me.NumericUpDown4.BackColor = System.Drawing.Color.Black
        Me.NumericUpDown4.ForeColor = System.Drawing.Color.White
        resources.ApplyResources(Me.NumericUpDown4, "NumericUpDown4")
        Me.NumericUpDown4.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.NumericUpDown4.Name = "NumericUpDown4"
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.ForeColor = System.Drawing.Color.White
        Me.Label6.Name = "Label6"
        '
        'PlcNumShow1
        '
        Me.PlcNumShow1.Addr = 0
        Me.PlcNumShow1.BackColor = System.Drawing.Color.Black
        Me.PlcNumShow1.DecimalPlaces = 0
        resources.ApplyResources(Me.PlcNumShow1, "PlcNumShow1")
        Me.PlcNumShow1.DTType = Module1.DT_Type.U
        Me.PlcNumShow1.ForeColor = System.Drawing.Color.White
        Me.PlcNumShow1.Name = "PlcNumShow1"
        Me.TableLayoutPanel100.SetRowSpan(Me.PlcNumShow1, 2)
        Me.PlcNumShow1.ShowMode = Module1.ShowModeEnum.十进制
        Me.PlcNumShow1.TabStop = False
        Me.PlcNumShow1.Type = Module1.Data_Type.DT
        Me.PlcNumShow1.UserNum = Module1._User.来宾
        '
        'TableLayoutPanel13
        '
        resources.ApplyResources(Me.TableLayoutPanel13, "TableLayoutPanel13")
        Me.TableLayoutPanel13.Controls.Add(Me.RadioButton4, 0, 3)
        Me.TableLayoutPanel13.Controls.Add(Me.RadioButton1, 0, 0)
        Me.TableLayoutPanel13.Controls.Add(Me.RadioButton2, 0, 1)
        Me.TableLayoutPanel13.Controls.Add(Me.RadioButton3, 0, 2)
        Me.TableLayoutPanel13.Name = "TableLayoutPanel13"
        Me.TableLayoutPanel100.SetRowSpan(Me.TableLayoutPanel13, 4)
        '
        'RadioButton4
        '
        resources.ApplyResources(Me.RadioButton4, "RadioButton4")
        Me.RadioButton4.ForeColor = System.Drawing.Color.White
        Me.RadioButton4.Name = "RadioButton4"
        Me.RadioButton4.TabStop = True
        Me.RadioButton4.UseVisualStyleBackColor = True
        '
        'RadioButton1
        '
        resources.ApplyResources(Me.RadioButton1, "RadioButton1")
        Me.RadioButton1.ForeColor = System.Drawing.Color.White
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.TabStop = True
        Me.RadioButton1.UseVisualStyleBackColor = True
        '
        'RadioButton2
        '
        resources.ApplyResources(Me.RadioButton2, "RadioButton2")
        Me.RadioButton2.ForeColor = System.Drawing.Color.White
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.TabStop = True
        Me.RadioButton2.UseVisualStyleBackColor = True
        '
        'RadioButton3
        '
        resources.ApplyResources(Me.RadioButton3, "RadioButton3")
        Me.RadioButton3.ForeColor = System.Drawing.Color.White
        Me.RadioButton3.Name = "RadioButton3"
        Me.RadioButton3.TabStop = True
        Me.RadioButton3.UseVisualStyleBackColor = True
        '
        'DT_Lng
        '
        resources.ApplyResources(Me.DT_Lng, "DT_Lng")
        Me.DT_Lng.ForeColor = System.Drawing.Color.White
        Me.DT_Lng.Name = "DT_Lng"
        Me.DT_Lng.TabStop = True
        Me.DT_Lng.UseVisualStyleBackColor = True
        '
        'DT_F
        '
        resources.ApplyResources(Me.DT_F, "DT_F")
        Me.DT_F.ForeColor = System.Drawing.Color.White
        Me.DT_F.Name = "DT_F"
        Me.DT_F.TabStop = True
        Me.DT_F.UseVisualStyleBackColor = True
        '
        'DT_ULng
        '
        resources.ApplyResources(Me.DT_ULng, "DT_ULng")
        Me.DT_ULng.ForeColor = System.Drawing.Color.White
        Me.DT_ULng.Name = "DT_ULng"
        Me.DT_ULng.TabStop = True
        Me.DT_ULng.UseVisualStyleBackColor = True
        '
        'TabPage3
        '
        Me.TabPage3.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage3.Controls.Add(Me.TableLayoutPanel7)
        resources.ApplyResources(Me.TabPage3, "TabPage3")
        Me.TabPage3.Name = "TabPage3"
        '
        'TableLayoutPanel7
        '
        resources.ApplyResources(Me.TableLayoutPanel7, "TableLayoutPanel7")
        Me.TableLayoutPanel7.BackColor = System.Drawing.Color.Black
        Me.TableLayoutPanel7.Controls.Add(Me.VScrollBar3, 3, 0)
        Me.TableLayoutPanel7.Controls.Add(Me.Label1, 1, 0)
        Me.TableLayoutPanel7.Controls.Add(Me.Label2, 2, 0)
        Me.TableLayoutPanel7.Controls.Add(Me.TableLayoutPanel3, 4, 0)
        Me.TableLayoutPanel7.Name = "TableLayoutPanel7"
        '
        'VScrollBar3
        '
        resources.ApplyResources(Me.VScrollBar3, "VScrollBar3")
        Me.VScrollBar3.LargeChange = 1
        Me.VScrollBar3.Maximum = 3984
        Me.VScrollBar3.Name = "VScrollBar3"
        Me.TableLayoutPanel7.SetRowSpan(Me.VScrollBar3, 17)
        Me.VScrollBar3.TabStop = True
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Name = "Label1"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.Name = "Label2"
        '
        'TableLayoutPanel3
        '
        resources.ApplyResources(Me.TableLayoutPanel3, "TableLayoutPanel3")
        Me.TableLayoutPanel3.Controls.Add(Me.Label7, 0, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.ComboBox3, 1, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.Label8, 2, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.NumericUpDown3, 3, 0)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.ForeColor = System.Drawing.Color.White
        Me.Label7.Name = "Label7"
        '
        'ComboBox3
        '
        Me.ComboBox3.BackColor = System.Drawing.Color.Black
        Me.ComboBox3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox3.ForeColor = System.Drawing.Color.White
        Me.ComboBox3.FormattingEnabled = True
        Me.ComboBox3.Items.AddRange(New Object() {resources.GetString("ComboBox3.Items"), resources.GetString("ComboBox3.Items1")})
        resources.ApplyResources(Me.ComboBox3, "ComboBox3")
        Me.ComboBox3.Name = "ComboBox3"
        '
        'Label8
        '
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.ForeColor = System.Drawing.Color.White
        Me.Label8.Name = "Label8"
        '
        'NumericUpDown3
        '
        Me.NumericUpDown3.BackColor = System.Drawing.Color.Black
        Me.NumericUpDown3.ForeColor = System.Drawing.Color.White
        resources.ApplyResources(Me.NumericUpDown3, "NumericUpDown3")
        Me.NumericUpDown3.Maximum = New Decimal(New Integer() {3984, 0, 0, 0})
        Me.NumericUpDown3.Name = "NumericUpDown3"
        '
        'TabPage4
        '
        Me.TabPage4.BackColor = System.Drawing.Color.Black
        Me.TabPage4.Controls.Add(Me.TableLayoutPanel11)
        resources.ApplyResources(Me.TabPage4, "TabPage4")
        Me.TabPage4.Name = "TabPage4"
        '
        'TableLayoutPanel11
        '
        resources.ApplyResources(Me.TableLayoutPanel11, "TableLayoutPanel11")
        Me.TableLayoutPanel11.BackColor = System.Drawing.Color.Transparent
        Me.TableLayoutPanel11.Controls.Add(Me.MyComboBox1, 2, 0)
        Me.TableLayoutPanel11.Controls.Add(Me.Label28, 0, 0)
        Me.TableLayoutPanel11.Controls.Add(Me.MyComboBox2, 1, 0)
        Me.TableLayoutPanel11.Controls.Add(Me.Label14, 0, 1)
        Me.TableLayoutPanel11.Controls.Add(Me.Remarks, 1, 1)
        Me.TableLayoutPanel11.Controls.Add(Me.Label18, 0, 2)
        Me.TableLayoutPanel11.Controls.Add(Me.Units, 1, 2)
        Me.TableLayoutPanel11.Controls.Add(Me.Units_pls, 2, 2)
        Me.TableLayoutPanel11.Controls.Add(Me.TableLayoutPanel16, 3, 0)
        Me.TableLayoutPanel11.Controls.Add(Me.TableLayoutPanel4, 0, 4)
        Me.TableLayoutPanel11.Controls.Add(Me.Label19, 0, 3)
        Me.TableLayoutPanel11.Controls.Add(Me.Acc, 1, 3)
        Me.TableLayoutPanel11.Controls.Add(Me.AccLabel, 2, 3)
        Me.TableLayoutPanel11.GrowStyle = System.Windows.Forms.TableLayoutPanelGrowStyle.FixedSize
        Me.TableLayoutPanel11.Name = "TableLayoutPanel11"
        '
        'MyComboBox1
        '
        resources.ApplyResources(Me.MyComboBox1, "MyComboBox1")
        Me.MyComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.MyComboBox1.EEnabled = True
        Me.MyComboBox1.FormattingEnabled = True
        Me.MyComboBox1.Items.AddRange(New Object() {resources.GetString("MyComboBox1.Items"), resources.GetString("MyComboBox1.Items1"), resources.GetString("MyComboBox1.Items2"), resources.GetString("MyComboBox1.Items3"), resources.GetString("MyComboBox1.Items4"), resources.GetString("MyComboBox1.Items5"), resources.GetString("MyComboBox1.Items6"), resources.GetString("MyComboBox1.Items7"), resources.GetString("MyComboBox1.Items8"), resources.GetString("MyComboBox1.Items9"), resources.GetString("MyComboBox1.Items10"), resources.GetString("MyComboBox1.Items11")})
        Me.MyComboBox1.Manual = False
        Me.MyComboBox1.ManualNum = 0
        Me.MyComboBox1.Name = "MyComboBox1"
        Me.MyComboBox1.TabStop = False
        Me.MyComboBox1.UserNum = Module1._User.来宾
        '
        'Label28
        '
        resources.ApplyResources(Me.Label28, "Label28")
        Me.Label28.BackColor = System.Drawing.Color.Black
        Me.Label28.ForeColor = System.Drawing.Color.White
        Me.Label28.Name = "Label28"
        '
        'MyComboBox2
        '
        resources.ApplyResources(Me.MyComboBox2, "MyComboBox2")
        Me.MyComboBox2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.MyComboBox2.EEnabled = True
        Me.MyComboBox2.FormattingEnabled = True
        Me.MyComboBox2.Items.AddRange(New Object() {resources.GetString("MyComboBox2.Items"), resources.GetString("MyComboBox2.Items1"), resources.GetString("MyComboBox2.Items2"), resources.GetString("MyComboBox2.Items3"), resources.GetString("MyComboBox2.Items4"), resources.GetString("MyComboBox2.Items5"), resources.GetString("MyComboBox2.Items6"), resources.GetString("MyComboBox2.Items7"), resources.GetString("MyComboBox2.Items8"), resources.GetString("MyComboBox2.Items9"), resources.GetString("MyComboBox2.Items10"), resources.GetString("MyComboBox2.Items11")})
        Me.MyComboBox2.Manual = False
        Me.MyComboBox2.ManualNum = 0
        Me.MyComboBox2.Name = "MyComboBox2"
        Me.MyComboBox2.TabStop = False
        Me.MyComboBox2.UserNum = Module1._User.来宾
        '
        'Label14
        '
        resources.ApplyResources(Me.Label14, "Label14")
        Me.Label14.BackColor = System.Drawing.Color.Black
        Me.Label14.ForeColor = System.Drawing.Color.White
        Me.Label14.Name = "Label14"
        '
        'Remarks
        '
        resources.ApplyResources(Me.Remarks, "Remarks")
        Me.Remarks.BackColor = System.Drawing.Color.Black
        Me.Remarks.EEnabled = True
        Me.Remarks.ForeColor = System.Drawing.Color.White
        Me.Remarks.Manual = False
        Me.Remarks.ManualNum = 0
        Me.Remarks.Name = "Remarks"
        Me.Remarks.ReadOnly = True
        Me.Remarks.TabStop = False
        Me.Remarks.UserNum = Module1._User.来宾
        '
        'Label18
        '
        resources.ApplyResources(Me.Label18, "Label18")
        Me.Label18.BackColor = System.Drawing.Color.Black
        Me.Label18.ForeColor = System.Drawing.Color.White
        Me.Label18.Name = "Label18"
        '
        'Units
        '
        resources.ApplyResources(Me.Units, "Units")
        Me.Units.BackColor = System.Drawing.Color.Black
        Me.Units.EEnabled = True
        Me.Units.ForeColor = System.Drawing.Color.White
        Me.Units.Manual = False
        Me.Units.ManualNum = 0
        Me.Units.Name = "Units"
        Me.Units.ReadOnly = True
        Me.Units.TabStop = False
        Me.Units.UserNum = Module1._User.来宾
        '
        'Units_pls
        '
        resources.ApplyResources(Me.Units_pls, "Units_pls")
        Me.Units_pls.BackColor = System.Drawing.Color.Black
        Me.Units_pls.ForeColor = System.Drawing.Color.White
        Me.Units_pls.Name = "Units_pls"
        '
        'TableLayoutPanel16
        '
        Me.TableLayoutPanel16.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.TableLayoutPanel16, "TableLayoutPanel16")
        Me.TableLayoutPanel11.SetColumnSpan(Me.TableLayoutPanel16, 2)
        Me.TableLayoutPanel16.Controls.Add(Me.Vel15, 3, 16)
        Me.TableLayoutPanel16.Controls.Add(Me.Vel14, 3, 15)
        Me.TableLayoutPanel16.Controls.Add(Me.Vel13, 3, 14)
        Me.TableLayoutPanel16.Controls.Add(Me.Vel12, 3, 13)
        Me.TableLayoutPanel16.Controls.Add(Me.Vel11, 3, 12)
        Me.TableLayoutPanel16.Controls.Add(Me.Vel10, 3, 11)
        Me.TableLayoutPanel16.Controls.Add(Me.Vel09, 3, 10)
        Me.TableLayoutPanel16.Controls.Add(Me.Vel08, 3, 9)
        Me.TableLayoutPanel16.Controls.Add(Me.Vel07, 3, 8)
        Me.TableLayoutPanel16.Controls.Add(Me.Vel06, 3, 7)
        Me.TableLayoutPanel16.Controls.Add(Me.Vel05, 3, 6)
        Me.TableLayoutPanel16.Controls.Add(Me.Vel04, 3, 5)
        Me.TableLayoutPanel16.Controls.Add(Me.Vel03, 3, 4)
        Me.TableLayoutPanel16.Controls.Add(Me.Vel02, 3, 3)
        Me.TableLayoutPanel16.Controls.Add(Me.Vel01, 3, 2)
        Me.TableLayoutPanel16.Controls.Add(Me.Vel00, 3, 1)
        Me.TableLayoutPanel16.Controls.Add(Me.Pos00, 2, 1)
        Me.TableLayoutPanel16.Controls.Add(Me.DotRun00, 0, 1)
        Me.TableLayoutPanel16.Controls.Add(Me.DotRun01, 0, 2)
        Me.TableLayoutPanel16.Controls.Add(Me.DotRun02, 0, 3)
        Me.TableLayoutPanel16.Controls.Add(Me.DotRun03, 0, 4)
        Me.TableLayoutPanel16.Controls.Add(Me.DotRun04, 0, 5)
        Me.TableLayoutPanel16.Controls.Add(Me.DotRun05, 0, 6)
        Me.TableLayoutPanel16.Controls.Add(Me.DotRun06, 0, 7)
        Me.TableLayoutPanel16.Controls.Add(Me.DotRun07, 0, 8)
        Me.TableLayoutPanel16.Controls.Add(Me.DotRun08, 0, 9)
        Me.TableLayoutPanel16.Controls.Add(Me.DotRun09, 0, 10)
        Me.TableLayoutPanel16.Controls.Add(Me.DotRun10, 0, 11)
        Me.TableLayoutPanel16.Controls.Add(Me.DotRun11, 0, 12)
        Me.TableLayoutPanel16.Controls.Add(Me.DotRun12, 0, 13)
        Me.TableLayoutPanel16.Controls.Add(Me.DotRun13, 0, 14)
        Me.TableLayoutPanel16.Controls.Add(Me.DotRun14, 0, 15)
        Me.TableLayoutPanel16.Controls.Add(Me.DotRun15, 0, 16)
        Me.TableLayoutPanel16.Controls.Add(Me.DotFlag00, 1, 1)
        Me.TableLayoutPanel16.Controls.Add(Me.DotFlag01, 1, 2)
        Me.TableLayoutPanel16.Controls.Add(Me.DotFlag02, 1, 3)
        Me.TableLayoutPanel16.Controls.Add(Me.DotFlag03, 1, 4)
        Me.TableLayoutPanel16.Controls.Add(Me.DotFlag04, 1, 5)
        Me.TableLayoutPanel16.Controls.Add(Me.DotFlag05, 1, 6)
        Me.TableLayoutPanel16.Controls.Add(Me.DotFlag06, 1, 7)
        Me.TableLayoutPanel16.Controls.Add(Me.DotFlag07, 1, 8)
        Me.TableLayoutPanel16.Controls.Add(Me.DotFlag08, 1, 9)
        Me.TableLayoutPanel16.Controls.Add(Me.DotFlag09, 1, 10)
        Me.TableLayoutPanel16.Controls.Add(Me.DotFlag10, 1, 11)
        Me.TableLayoutPanel16.Controls.Add(Me.DotFlag11, 1, 12)
        Me.TableLayoutPanel16.Controls.Add(Me.DotFlag12, 1, 13)
        Me.TableLayoutPanel16.Controls.Add(Me.DotFlag13, 1, 14)
        Me.TableLayoutPanel16.Controls.Add(Me.DotFlag14, 1, 15)
        Me.TableLayoutPanel16.Controls.Add(Me.DotFlag15, 1, 16)
        Me.TableLayoutPanel16.Controls.Add(Me.Pos01, 2, 2)
        Me.TableLayoutPanel16.Controls.Add(Me.Pos02, 2, 3)
        Me.TableLayoutPanel16.Controls.Add(Me.Pos03, 2, 4)
        Me.TableLayoutPanel16.Controls.Add(Me.Pos04, 2, 5)
        Me.TableLayoutPanel16.Controls.Add(Me.Pos05, 2, 6)
        Me.TableLayoutPanel16.Controls.Add(Me.Pos06, 2, 7)
        Me.TableLayoutPanel16.Controls.Add(Me.Pos07, 2, 8)
        Me.TableLayoutPanel16.Controls.Add(Me.Pos08, 2, 9)
        Me.TableLayoutPanel16.Controls.Add(Me.Pos09, 2, 10)
        Me.TableLayoutPanel16.Controls.Add(Me.Pos10, 2, 11)
        Me.TableLayoutPanel16.Controls.Add(Me.Pos11, 2, 12)
        Me.TableLayoutPanel16.Controls.Add(Me.Pos12, 2, 13)
        Me.TableLayoutPanel16.Controls.Add(Me.Pos13, 2, 14)
        Me.TableLayoutPanel16.Controls.Add(Me.Pos14, 2, 15)
        Me.TableLayoutPanel16.Controls.Add(Me.Pos15, 2, 16)
        Me.TableLayoutPanel16.Controls.Add(Me.Label15, 0, 0)
        Me.TableLayoutPanel16.Controls.Add(Me.Label16, 1, 0)
        Me.TableLayoutPanel16.Controls.Add(Me.Label22, 2, 0)
        Me.TableLayoutPanel16.Controls.Add(Me.Label29, 3, 0)
        Me.TableLayoutPanel16.Controls.Add(Me.Label13, 4, 0)
        Me.TableLayoutPanel16.Controls.Add(Me.Note00, 4, 1)
        Me.TableLayoutPanel16.Controls.Add(Me.Note01, 4, 2)
        Me.TableLayoutPanel16.Controls.Add(Me.Note02, 4, 3)
        Me.TableLayoutPanel16.Controls.Add(Me.Note03, 4, 4)
        Me.TableLayoutPanel16.Controls.Add(Me.Note04, 4, 5)
        Me.TableLayoutPanel16.Controls.Add(Me.Note05, 4, 6)
        Me.TableLayoutPanel16.Controls.Add(Me.Note06, 4, 7)
        Me.TableLayoutPanel16.Controls.Add(Me.Note07, 4, 8)
        Me.TableLayoutPanel16.Controls.Add(Me.Note08, 4, 9)
        Me.TableLayoutPanel16.Controls.Add(Me.Note09, 4, 10)
        Me.TableLayoutPanel16.Controls.Add(Me.Note10, 4, 11)
        Me.TableLayoutPanel16.Controls.Add(Me.Note11, 4, 12)
        Me.TableLayoutPanel16.Controls.Add(Me.Note12, 4, 13)
        Me.TableLayoutPanel16.Controls.Add(Me.Note13, 4, 14)
        Me.TableLayoutPanel16.Controls.Add(Me.Note14, 4, 15)
        Me.TableLayoutPanel16.Controls.Add(Me.Note15, 4, 16)
        Me.TableLayoutPanel16.Name = "TableLayoutPanel16"
        Me.TableLayoutPanel11.SetRowSpan(Me.TableLayoutPanel16, 17)
        '
        'Vel15
        '
        resources.ApplyResources(Me.Vel15, "Vel15")
        Me.Vel15.BackColor = System.Drawing.Color.Black
        Me.Vel15.ForeColor = System.Drawing.Color.White
        Me.Vel15.Name = "Vel15"
        '
        'Vel14
        '
        resources.ApplyResources(Me.Vel14, "Vel14")
        Me.Vel14.BackColor = System.Drawing.Color.Black
        Me.Vel14.ForeColor = System.Drawing.Color.White
        Me.Vel14.Name = "Vel14"
        '
        'Vel13
        '
        resources.ApplyResources(Me.Vel13, "Vel13")
        Me.Vel13.BackColor = System.Drawing.Color.Black
        Me.Vel13.ForeColor = System.Drawing.Color.White
        Me.Vel13.Name = "Vel13"
        '
        'Vel12
        '
        resources.ApplyResources(Me.Vel12, "Vel12")
        Me.Vel12.BackColor = System.Drawing.Color.Black
        Me.Vel12.ForeColor = System.Drawing.Color.White
        Me.Vel12.Name = "Vel12"
        '
        'Vel11
        '
        resources.ApplyResources(Me.Vel11, "Vel11")
        Me.Vel11.BackColor = System.Drawing.Color.Black
        Me.Vel11.ForeColor = System.Drawing.Color.White
        Me.Vel11.Name = "Vel11"
        '
        'Vel10
        '
        resources.ApplyResources(Me.Vel10, "Vel10")
        Me.Vel10.BackColor = System.Drawing.Color.Black
        Me.Vel10.ForeColor = System.Drawing.Color.White
        Me.Vel10.Name = "Vel10"
        '
        'Vel09
        '
        resources.ApplyResources(Me.Vel09, "Vel09")
        Me.Vel09.BackColor = System.Drawing.Color.Black
        Me.Vel09.ForeColor = System.Drawing.Color.White
        Me.Vel09.Name = "Vel09"
        '
        'Vel08
        '
        resources.ApplyResources(Me.Vel08, "Vel08")
        Me.Vel08.BackColor = System.Drawing.Color.Black
        Me.Vel08.ForeColor = System.Drawing.Color.White
        Me.Vel08.Name = "Vel08"
        '
        'Vel07
        '
        resources.ApplyResources(Me.Vel07, "Vel07")
        Me.Vel07.BackColor = System.Drawing.Color.Black
        Me.Vel07.ForeColor = System.Drawing.Color.White
        Me.Vel07.Name = "Vel07"
        '
        'Vel06
        '
        resources.ApplyResources(Me.Vel06, "Vel06")
        Me.Vel06.BackColor = System.Drawing.Color.Black
        Me.Vel06.ForeColor = System.Drawing.Color.White
        Me.Vel06.Name = "Vel06"
        '
        'Vel05
        '
        resources.ApplyResources(Me.Vel05, "Vel05")
        Me.Vel05.BackColor = System.Drawing.Color.Black
        Me.Vel05.ForeColor = System.Drawing.Color.White
        Me.Vel05.Name = "Vel05"
        '
        'Vel04
        '
        resources.ApplyResources(Me.Vel04, "Vel04")
        Me.Vel04.BackColor = System.Drawing.Color.Black
        Me.Vel04.ForeColor = System.Drawing.Color.White
        Me.Vel04.Name = "Vel04"
        '
        'Vel03
        '
        resources.ApplyResources(Me.Vel03, "Vel03")
        Me.Vel03.BackColor = System.Drawing.Color.Black
        Me.Vel03.ForeColor = System.Drawing.Color.White
        Me.Vel03.Name = "Vel03"
        '
        'Vel02
        '
        resources.ApplyResources(Me.Vel02, "Vel02")
        Me.Vel02.BackColor = System.Drawing.Color.Black
        Me.Vel02.ForeColor = System.Drawing.Color.White
        Me.Vel02.Name = "Vel02"
        '
        'Vel01
        '
        resources.ApplyResources(Me.Vel01, "Vel01")
        Me.Vel01.BackColor = System.Drawing.Color.Black
        Me.Vel01.ForeColor = System.Drawing.Color.White
        Me.Vel01.Name = "Vel01"
        '
        'Vel00
        '
        resources.ApplyResources(Me.Vel00, "Vel00")
        Me.Vel00.BackColor = System.Drawing.Color.Black
        Me.Vel00.ForeColor = System.Drawing.Color.White
        Me.Vel00.Name = "Vel00"
        '
        'Pos00
        '
        resources.ApplyResources(Me.Pos00, "Pos00")
        Me.Pos00.BackColor = System.Drawing.Color.Black
        Me.Pos00.ForeColor = System.Drawing.Color.White
        Me.Pos00.Name = "Pos00"
        '
        'DotRun00
        '
        resources.ApplyResources(Me.DotRun00, "DotRun00")
        Me.DotRun00.AutoCheck = False
        Me.DotRun00.BackColor = System.Drawing.Color.Black
        Me.DotRun00.ForeColor = System.Drawing.Color.White
        Me.DotRun00.Name = "DotRun00"
        Me.DotRun00.TabStop = True
        Me.DotRun00.UseVisualStyleBackColor = False
        '
        'DotRun01
        '
        resources.ApplyResources(Me.DotRun01, "DotRun01")
        Me.DotRun01.AutoCheck = False
        Me.DotRun01.BackColor = System.Drawing.Color.Black
        Me.DotRun01.ForeColor = System.Drawing.Color.White
        Me.DotRun01.Name = "DotRun01"
        Me.DotRun01.TabStop = True
        Me.DotRun01.UseVisualStyleBackColor = False
        '
        'DotRun02
        '
        resources.ApplyResources(Me.DotRun02, "DotRun02")
        Me.DotRun02.AutoCheck = False
        Me.DotRun02.BackColor = System.Drawing.Color.Black
        Me.DotRun02.ForeColor = System.Drawing.Color.White
        Me.DotRun02.Name = "DotRun02"
        Me.DotRun02.TabStop = True
        Me.DotRun02.UseVisualStyleBackColor = False
        '
        'DotRun03
        '
        resources.ApplyResources(Me.DotRun03, "DotRun03")
        Me.DotRun03.AutoCheck = False
        Me.DotRun03.BackColor = System.Drawing.Color.Black
        Me.DotRun03.ForeColor = System.Drawing.Color.White
        Me.DotRun03.Name = "DotRun03"
        Me.DotRun03.TabStop = True
        Me.DotRun03.UseVisualStyleBackColor = False
        '
        'DotRun04
        '
        resources.ApplyResources(Me.DotRun04, "DotRun04")
        Me.DotRun04.AutoCheck = False
        Me.DotRun04.BackColor = System.Drawing.Color.Black
        Me.DotRun04.ForeColor = System.Drawing.Color.White
        Me.DotRun04.Name = "DotRun04"
        Me.DotRun04.TabStop = True
        Me.DotRun04.UseVisualStyleBackColor = False
        '
        'DotRun05
        '
        resources.ApplyResources(Me.DotRun05, "DotRun05")
        Me.DotRun05.AutoCheck = False
        Me.DotRun05.BackColor = System.Drawing.Color.Black
        Me.DotRun05.ForeColor = System.Drawing.Color.White
        Me.DotRun05.Name = "DotRun05"
        Me.DotRun05.TabStop = True
        Me.DotRun05.UseVisualStyleBackColor = False
        '
        'DotRun06
        '
        resources.ApplyResources(Me.DotRun06, "DotRun06")
        Me.DotRun06.AutoCheck = False
        Me.DotRun06.BackColor = System.Drawing.Color.Black
        Me.DotRun06.ForeColor = System.Drawing.Color.White
        Me.DotRun06.Name = "DotRun06"
        Me.DotRun06.TabStop = True
        Me.DotRun06.UseVisualStyleBackColor = False
        '
        'DotRun07
        '
        resources.ApplyResources(Me.DotRun07, "DotRun07")
        Me.DotRun07.AutoCheck = False
        Me.DotRun07.BackColor = System.Drawing.Color.Black
        Me.DotRun07.ForeColor = System.Drawing.Color.White
        Me.DotRun07.Name = "DotRun07"
        Me.DotRun07.TabStop = True
        Me.DotRun07.UseVisualStyleBackColor = False
        '
        'DotRun08
        '
        resources.ApplyResources(Me.DotRun08, "DotRun08")
        Me.DotRun08.AutoCheck = False
        Me.DotRun08.BackColor = System.Drawing.Color.Black
        Me.DotRun08.ForeColor = System.Drawing.Color.White
        Me.DotRun08.Name = "DotRun08"
        Me.DotRun08.TabStop = True
        Me.DotRun08.UseVisualStyleBackColor = False
        '
        'DotRun09
        '
        resources.ApplyResources(Me.DotRun09, "DotRun09")
        Me.DotRun09.AutoCheck = False
        Me.DotRun09.BackColor = System.Drawing.Color.Black
        Me.DotRun09.ForeColor = System.Drawing.Color.White
        Me.DotRun09.Name = "DotRun09"
        Me.DotRun09.TabStop = True
        Me.DotRun09.UseVisualStyleBackColor = False
        '
        'DotRun10
        '
        resources.ApplyResources(Me.DotRun10, "DotRun10")
        Me.DotRun10.AutoCheck = False
        Me.DotRun10.BackColor = System.Drawing.Color.Black
        Me.DotRun10.ForeColor = System.Drawing.Color.White
        Me.DotRun10.Name = "DotRun10"
        Me.DotRun10.TabStop = True
        Me.DotRun10.UseVisualStyleBackColor = False
        '
        'DotRun11
        '
        resources.ApplyResources(Me.DotRun11, "DotRun11")
        Me.DotRun11.AutoCheck = False
        Me.DotRun11.BackColor = System.Drawing.Color.Black
        Me.DotRun11.ForeColor = System.Drawing.Color.White
        Me.DotRun11.Name = "DotRun11"
        Me.DotRun11.TabStop = True
        Me.DotRun11.UseVisualStyleBackColor = False
        '
        'DotRun12
        '
        resources.ApplyResources(Me.DotRun12, "DotRun12")
        Me.DotRun12.AutoCheck = False
        Me.DotRun12.BackColor = System.Drawing.Color.Black
        Me.DotRun12.ForeColor = System.Drawing.Color.White
        Me.DotRun12.Name = "DotRun12"
        Me.DotRun12.TabStop = True
        Me.DotRun12.UseVisualStyleBackColor = False
        '
        'DotRun13
        '
        resources.ApplyResources(Me.DotRun13, "DotRun13")
        Me.DotRun13.AutoCheck = False
        Me.DotRun13.BackColor = System.Drawing.Color.Black
        Me.DotRun13.ForeColor = System.Drawing.Color.White
        Me.DotRun13.Name = "DotRun13"
        Me.DotRun13.TabStop = True
        Me.DotRun13.UseVisualStyleBackColor = False
        '
        'DotRun14
        '
        resources.ApplyResources(Me.DotRun14, "DotRun14")
        Me.DotRun14.AutoCheck = False
        Me.DotRun14.BackColor = System.Drawing.Color.Black
        Me.DotRun14.ForeColor = System.Drawing.Color.White
        Me.DotRun14.Name = "DotRun14"
        Me.DotRun14.TabStop = True
        Me.DotRun14.UseVisualStyleBackColor = False
        '
        'DotRun15
        '
        resources.ApplyResources(Me.DotRun15, "DotRun15")
        Me.DotRun15.AutoCheck = False
        Me.DotRun15.BackColor = System.Drawing.Color.Black
        Me.DotRun15.ForeColor = System.Drawing.Color.White
        Me.DotRun15.Name = "DotRun15"
        Me.DotRun15.TabStop = True
        Me.DotRun15.UseVisualStyleBackColor = False
        '
        'DotFlag00
        '
        resources.ApplyResources(Me.DotFlag00, "DotFlag00")
        Me.DotFlag00.AutoCheck = False
        Me.DotFlag00.ForeColor = System.Drawing.Color.Red
        Me.DotFlag00.Name = "DotFlag00"
        Me.DotFlag00.TabStop = True
        Me.DotFlag00.UseVisualStyleBackColor = True
        '
        'DotFlag01
        '
        resources.ApplyResources(Me.DotFlag01, "DotFlag01")
        Me.DotFlag01.AutoCheck = False
        Me.DotFlag01.ForeColor = System.Drawing.Color.Red
        Me.DotFlag01.Name = "DotFlag01"
        Me.DotFlag01.TabStop = True
        Me.DotFlag01.UseVisualStyleBackColor = True
        '
        'DotFlag02
        '
        resources.ApplyResources(Me.DotFlag02, "DotFlag02")
        Me.DotFlag02.AutoCheck = False
        Me.DotFlag02.ForeColor = System.Drawing.Color.Red
        Me.DotFlag02.Name = "DotFlag02"
        Me.DotFlag02.TabStop = True
        Me.DotFlag02.UseVisualStyleBackColor = True
        '
        'DotFlag03
        '
        resources.ApplyResources(Me.DotFlag03, "DotFlag03")
        Me.DotFlag03.AutoCheck = False
        Me.DotFlag03.ForeColor = System.Drawing.Color.Red
        Me.DotFlag03.Name = "DotFlag03"
        Me.DotFlag03.TabStop = True
        Me.DotFlag03.UseVisualStyleBackColor = True
        '
        'DotFlag04
        '
        resources.ApplyResources(Me.DotFlag04, "DotFlag04")
        Me.DotFlag04.AutoCheck = False
        Me.DotFlag04.ForeColor = System.Drawing.Color.Red
        Me.DotFlag04.Name = "DotFlag04"
        Me.DotFlag04.TabStop = True
        Me.DotFlag04.UseVisualStyleBackColor = True
        '
        'DotFlag05
        '
        resources.ApplyResources(Me.DotFlag05, "DotFlag05")
        Me.DotFlag05.AutoCheck = False
        Me.DotFlag05.ForeColor = System.Drawing.Color.Red
        Me.DotFlag05.Name = "DotFlag05"
        Me.DotFlag05.TabStop = True
        Me.DotFlag05.UseVisualStyleBackColor = True
        '
        'DotFlag06
        '
        resources.ApplyResources(Me.DotFlag06, "DotFlag06")
        Me.DotFlag06.AutoCheck = False
        Me.DotFlag06.ForeColor = System.Drawing.Color.Red
        Me.DotFlag06.Name = "DotFlag06"
        Me.DotFlag06.TabStop = True
        Me.DotFlag06.UseVisualStyleBackColor = True
        '
        'DotFlag07
        '
        resources.ApplyResources(Me.DotFlag07, "DotFlag07")
        Me.DotFlag07.AutoCheck = False
        Me.DotFlag07.ForeColor = System.Drawing.Color.Red
        Me.DotFlag07.Name = "DotFlag07"
        Me.DotFlag07.TabStop = True
        Me.DotFlag07.UseVisualStyleBackColor = True
        '
        'DotFlag08
        '
        resources.ApplyResources(Me.DotFlag08, "DotFlag08")
        Me.DotFlag08.AutoCheck = False
        Me.DotFlag08.ForeColor = System.Drawing.Color.Red
        Me.DotFlag08.Name = "DotFlag08"
        Me.DotFlag08.TabStop = True
        Me.DotFlag08.UseVisualStyleBackColor = True
        '
        'DotFlag09
        '
        resources.ApplyResources(Me.DotFlag09, "DotFlag09")
        Me.DotFlag09.AutoCheck = False
        Me.DotFlag09.ForeColor = System.Drawing.Color.Red
        Me.DotFlag09.Name = "DotFlag09"
        Me.DotFlag09.TabStop = True
        Me.DotFlag09.UseVisualStyleBackColor = True
        '
        'DotFlag10
        '
        resources.ApplyResources(Me.DotFlag10, "DotFlag10")
        Me.DotFlag10.AutoCheck = False
        Me.DotFlag10.ForeColor = System.Drawing.Color.Red
        Me.DotFlag10.Name = "DotFlag10"
        Me.DotFlag10.TabStop = True
        Me.DotFlag10.UseVisualStyleBackColor = True
        '
        'DotFlag11
        '
        resources.ApplyResources(Me.DotFlag11, "DotFlag11")
        Me.DotFlag11.AutoCheck = False
        Me.DotFlag11.ForeColor = System.Drawing.Color.Red
        Me.DotFlag11.Name = "DotFlag11"
        Me.DotFlag11.TabStop = True
        Me.DotFlag11.UseVisualStyleBackColor = True
        '
        'DotFlag12
        '
        resources.ApplyResources(Me.DotFlag12, "DotFlag12")
        Me.DotFlag12.AutoCheck = False
        Me.DotFlag12.ForeColor = System.Drawing.Color.Red
        Me.DotFlag12.Name = "DotFlag12"
        Me.DotFlag12.TabStop = True
        Me.DotFlag12.UseVisualStyleBackColor = True
        '
        'DotFlag13
        '
        resources.ApplyResources(Me.DotFlag13, "DotFlag13")
        Me.DotFlag13.AutoCheck = False
        Me.DotFlag13.ForeColor = System.Drawing.Color.Red
        Me.DotFlag13.Name = "DotFlag13"
        Me.DotFlag13.TabStop = True
        Me.DotFlag13.UseVisualStyleBackColor = True
        '
        'DotFlag14
        '
        resources.ApplyResources(Me.DotFlag14, "DotFlag14")
        Me.DotFlag14.AutoCheck = False
        Me.DotFlag14.ForeColor = System.Drawing.Color.Red
        Me.DotFlag14.Name = "DotFlag14"
        Me.DotFlag14.TabStop = True
        Me.DotFlag14.UseVisualStyleBackColor = True
        '
        'DotFlag15
        '
        resources.ApplyResources(Me.DotFlag15, "DotFlag15")
        Me.DotFlag15.AutoCheck = False
        Me.DotFlag15.ForeColor = System.Drawing.Color.Red
        Me.DotFlag15.Name = "DotFlag15"
        Me.DotFlag15.TabStop = True
        Me.DotFlag15.UseVisualStyleBackColor = True
        '
        'Pos01
        '
        resources.ApplyResources(Me.Pos01, "Pos01")
        Me.Pos01.BackColor = System.Drawing.Color.Black
        Me.Pos01.ForeColor = System.Drawing.Color.White
        Me.Pos01.Name = "Pos01"
        '
        'Pos02
        '
        resources.ApplyResources(Me.Pos02, "Pos02")
        Me.Pos02.BackColor = System.Drawing.Color.Black
        Me.Pos02.ForeColor = System.Drawing.Color.White
        Me.Pos02.Name = "Pos02"
        '
        'Pos03
        '
        resources.ApplyResources(Me.Pos03, "Pos03")
        Me.Pos03.BackColor = System.Drawing.Color.Black
        Me.Pos03.ForeColor = System.Drawing.Color.White
        Me.Pos03.Name = "Pos03"
        '
        'Pos04
        '
        resources.ApplyResources(Me.Pos04, "Pos04")
        Me.Pos04.BackColor = System.Drawing.Color.Black
        Me.Pos04.ForeColor = System.Drawing.Color.White
        Me.Pos04.Name = "Pos04"
        '
        'Pos05
        '
        resources.ApplyResources(Me.Pos05, "Pos05")
        Me.Pos05.BackColor = System.Drawing.Color.Black
        Me.Pos05.ForeColor = System.Drawing.Color.White
        Me.Pos05.Name = "Pos05"
        '
        'Pos06
        '
        resources.ApplyResources(Me.Pos06, "Pos06")
        Me.Pos06.BackColor = System.Drawing.Color.Black
        Me.Pos06.ForeColor = System.Drawing.Color.White
        Me.Pos06.Name = "Pos06"
        '
        'Pos07
        '
        resources.ApplyResources(Me.Pos07, "Pos07")
        Me.Pos07.BackColor = System.Drawing.Color.Black
        Me.Pos07.ForeColor = System.Drawing.Color.White
        Me.Pos07.Name = "Pos07"
        '
        'Pos08
        '
        resources.ApplyResources(Me.Pos08, "Pos08")
        Me.Pos08.BackColor = System.Drawing.Color.Black
        Me.Pos08.ForeColor = System.Drawing.Color.White
        Me.Pos08.Name = "Pos08"
        '
        'Pos09
        '
        resources.ApplyResources(Me.Pos09, "Pos09")
        Me.Pos09.BackColor = System.Drawing.Color.Black
        Me.Pos09.ForeColor = System.Drawing.Color.White
        Me.Pos09.Name = "Pos09"
        '
        'Pos10
        '
        resources.ApplyResources(Me.Pos10, "Pos10")
        Me.Pos10.BackColor = System.Drawing.Color.Black
        Me.Pos10.ForeColor = System.Drawing.Color.White
        Me.Pos10.Name = "Pos10"
        '
        'Pos11
        '
        resources.ApplyResources(Me.Pos11, "Pos11")
        Me.Pos11.BackColor = System.Drawing.Color.Black
        Me.Pos11.ForeColor = System.Drawing.Color.White
        Me.Pos11.Name = "Pos11"
        '
        'Pos12
        '
        resources.ApplyResources(Me.Pos12, "Pos12")
        Me.Pos12.BackColor = System.Drawing.Color.Black
        Me.Pos12.ForeColor = System.Drawing.Color.White
        Me.Pos12.Name = "Pos12"
        '
        'Pos13
        '
        resources.ApplyResources(Me.Pos13, "Pos13")
        Me.Pos13.BackColor = System.Drawing.Color.Black
        Me.Pos13.ForeColor = System.Drawing.Color.White
        Me.Pos13.Name = "Pos13"
        '
        'Pos14
        '
        resources.ApplyResources(Me.Pos14, "Pos14")
        Me.Pos14.BackColor = System.Drawing.Color.Black
        Me.Pos14.ForeColor = System.Drawing.Color.White
        Me.Pos14.Name = "Pos14"
        '
        'Pos15
        '
        resources.ApplyResources(Me.Pos15, "Pos15")
        Me.Pos15.BackColor = System.Drawing.Color.Black
        Me.Pos15.ForeColor = System.Drawing.Color.White
        Me.Pos15.Name = "Pos15"
        '
        'Label15
        '
        resources.ApplyResources(Me.Label15, "Label15")
        Me.Label15.BackColor = System.Drawing.Color.Black
        Me.Label15.ForeColor = System.Drawing.Color.White
        Me.Label15.Name = "Label15"
        '
        'Label16
        '
        resources.ApplyResources(Me.Label16, "Label16")
        Me.Label16.BackColor = System.Drawing.Color.Black
        Me.Label16.ForeColor = System.Drawing.Color.White
        Me.Label16.Name = "Label16"
        '
        'Label22
        '
        resources.ApplyResources(Me.Label22, "Label22")
        Me.Label22.BackColor = System.Drawing.Color.Black
        Me.Label22.ForeColor = System.Drawing.Color.White
        Me.Label22.Name = "Label22"
        '
        'Label29
        '
        resources.ApplyResources(Me.Label29, "Label29")
        Me.Label29.BackColor = System.Drawing.Color.Black
        Me.Label29.ForeColor = System.Drawing.Color.White
        Me.Label29.Name = "Label29"
        '
        'Label13
        '
        resources.ApplyResources(Me.Label13, "Label13")
        Me.Label13.BackColor = System.Drawing.Color.Black
        Me.Label13.ForeColor = System.Drawing.Color.White
        Me.Label13.Name = "Label13"
        '
        'Note00
        '
        resources.ApplyResources(Me.Note00, "Note00")
        Me.Note00.BackColor = System.Drawing.Color.Black
        Me.Note00.ForeColor = System.Drawing.Color.White
        Me.Note00.Name = "Note00"
        '
        'Note01
        '
        resources.ApplyResources(Me.Note01, "Note01")
        Me.Note01.BackColor = System.Drawing.Color.Black
        Me.Note01.ForeColor = System.Drawing.Color.White
        Me.Note01.Name = "Note01"
        '
        'Note02
        '
        resources.ApplyResources(Me.Note02, "Note02")
        Me.Note02.BackColor = System.Drawing.Color.Black
        Me.Note02.ForeColor = System.Drawing.Color.White
        Me.Note02.Name = "Note02"
        '
        'Note03
        '
        resources.ApplyResources(Me.Note03, "Note03")
        Me.Note03.BackColor = System.Drawing.Color.Black
        Me.Note03.ForeColor = System.Drawing.Color.White
        Me.Note03.Name = "Note03"
        '
        'Note04
        '
        resources.ApplyResources(Me.Note04, "Note04")
        Me.Note04.BackColor = System.Drawing.Color.Black
        Me.Note04.ForeColor = System.Drawing.Color.White
        Me.Note04.Name = "Note04"
        '
        'Note05
        '
        resources.ApplyResources(Me.Note05, "Note05")
        Me.Note05.BackColor = System.Drawing.Color.Black
        Me.Note05.ForeColor = System.Drawing.Color.White
        Me.Note05.Name = "Note05"
        '
        'Note06
        '
        resources.ApplyResources(Me.Note06, "Note06")
        Me.Note06.BackColor = System.Drawing.Color.Black
        Me.Note06.ForeColor = System.Drawing.Color.White
        Me.Note06.Name = "Note06"
        '
        'Note07
        '
        resources.ApplyResources(Me.Note07, "Note07")
        Me.Note07.BackColor = System.Drawing.Color.Black
        Me.Note07.ForeColor = System.Drawing.Color.White
        Me.Note07.Name = "Note07"
        '
        'Note08
        '
        resources.ApplyResources(Me.Note08, "Note08")
        Me.Note08.BackColor = System.Drawing.Color.Black
        Me.Note08.ForeColor = System.Drawing.Color.White
        Me.Note08.Name = "Note08"
        '
        'Note09
        '
        resources.ApplyResources(Me.Note09, "Note09")
        Me.Note09.BackColor = System.Drawing.Color.Black
        Me.Note09.ForeColor = System.Drawing.Color.White
        Me.Note09.Name = "Note09"
        '
        'Note10
        '
        resources.ApplyResources(Me.Note10, "Note10")
        Me.Note10.BackColor = System.Drawing.Color.Black
        Me.Note10.ForeColor = System.Drawing.Color.White
        Me.Note10.Name = "Note10"
        '
        'Note11
        '
        resources.ApplyResources(Me.Note11, "Note11")
        Me.Note11.BackColor = System.Drawing.Color.Black
        Me.Note11.ForeColor = System.Drawing.Color.White
        Me.Note11.Name = "Note11"
        '
        'Note12
        '
        resources.ApplyResources(Me.Note12, "Note12")
        Me.Note12.BackColor = System.Drawing.Color.Black
        Me.Note12.ForeColor = System.Drawing.Color.White
        Me.Note12.Name = "Note12"
        '
        'Note13
        '
        resources.ApplyResources(Me.Note13, "Note13")
        Me.Note13.BackColor = System.Drawing.Color.Black
        Me.Note13.ForeColor = System.Drawing.Color.White
        Me.Note13.Name = "Note13"
        '
        'Note14
        '
        resources.ApplyResources(Me.Note14, "Note14")
        Me.Note14.BackColor = System.Drawing.Color.Black
        Me.Note14.ForeColor = System.Drawing.Color.White
        Me.Note14.Name = "Note14"
        '
        'Note15
        '
        resources.ApplyResources(Me.Note15, "Note15")
        Me.Note15.BackColor = System.Drawing.Color.Black
        Me.Note15.ForeColor = System.Drawing.Color.White
        Me.Note15.Name = "Note15"
        '
        'TableLayoutPanel4
        '
        resources.ApplyResources(Me.TableLayoutPanel4, "TableLayoutPanel4")
        Me.TableLayoutPanel11.SetColumnSpan(Me.TableLayoutPanel4, 3)
        Me.TableLayoutPanel4.Controls.Add(Me.Home, 0, 6)
        Me.TableLayoutPanel4.Controls.Add(Me.TypeLabel, 0, 0)
        Me.TableLayoutPanel4.Controls.Add(Me.Speed, 0, 12)
        Me.TableLayoutPanel4.Controls.Add(Me.TargetEndPos, 0, 11)
        Me.TableLayoutPanel4.Controls.Add(Me.Position, 0, 10)
        Me.TableLayoutPanel4.Controls.Add(Me.RunState, 1, 6)
        Me.TableLayoutPanel4.Controls.Add(Me.EncoderPos, 0, 9)
        Me.TableLayoutPanel4.Controls.Add(Me.RDY, 0, 1)
        Me.TableLayoutPanel4.Controls.Add(Me.INP, 0, 2)
        Me.TableLayoutPanel4.Controls.Add(Me.ALM, 0, 3)
        Me.TableLayoutPanel4.Controls.Add(Me.EL_P, 0, 4)
        Me.TableLayoutPanel4.Controls.Add(Me.EL_N, 0, 5)
        Me.TableLayoutPanel4.Controls.Add(Me.HandWheel, 0, 7)
        Me.TableLayoutPanel4.Controls.Add(Me.Enable, 2, 1)
        Me.TableLayoutPanel4.Controls.Add(Me.Homeing, 2, 2)
        Me.TableLayoutPanel4.Controls.Add(Me.JOG_P, 2, 3)
        Me.TableLayoutPanel4.Controls.Add(Me.JOG_N, 2, 4)
        Me.TableLayoutPanel4.Controls.Add(Me.JOG_Fast_0, 2, 5)
        Me.TableLayoutPanel4.Controls.Add(Me.Home_OK, 1, 1)
        Me.TableLayoutPanel4.Controls.Add(Me.Emg, 1, 2)
        Me.TableLayoutPanel4.Controls.Add(Me.Busy, 1, 3)
        Me.TableLayoutPanel4.Name = "TableLayoutPanel4"
        Me.TableLayoutPanel11.SetRowSpan(Me.TableLayoutPanel4, 13)
        '
        'RunState
        '
        resources.ApplyResources(Me.RunState, "RunState")
        Me.RunState.BackColor = System.Drawing.Color.Black
        Me.TableLayoutPanel4.SetColumnSpan(Me.RunState, 2)
        Me.RunState.ForeColor = System.Drawing.Color.White
        Me.RunState.Name = "RunState"
        '
        'Home
        '
        resources.ApplyResources(Me.Home, "Home")
        Me.Home.AutoCheck = False
        Me.Home.ForeColor = System.Drawing.Color.LimeGreen
        Me.Home.Name = "Home"
        Me.Home.TabStop = True
        Me.Home.UseVisualStyleBackColor = True
        '
        'TypeLabel
        '
        resources.ApplyResources(Me.TypeLabel, "TypeLabel")
        Me.TypeLabel.BackColor = System.Drawing.Color.Black
        Me.TableLayoutPanel4.SetColumnSpan(Me.TypeLabel, 3)
        Me.TypeLabel.ForeColor = System.Drawing.Color.White
        Me.TypeLabel.Name = "TypeLabel"
        '
        'Speed
        '
        resources.ApplyResources(Me.Speed, "Speed")
        Me.Speed.BackColor = System.Drawing.Color.Black
        Me.TableLayoutPanel4.SetColumnSpan(Me.Speed, 3)
        Me.Speed.ForeColor = System.Drawing.Color.White
        Me.Speed.Name = "Speed"
        '
        'TargetEndPos
        '
        resources.ApplyResources(Me.TargetEndPos, "TargetEndPos")
        Me.TargetEndPos.BackColor = System.Drawing.Color.Black
        Me.TableLayoutPanel4.SetColumnSpan(Me.TargetEndPos, 3)
        Me.TargetEndPos.ForeColor = System.Drawing.Color.White
        Me.TargetEndPos.Name = "TargetEndPos"
        '
        'Position
        '
        resources.ApplyResources(Me.Position, "Position")
        Me.Position.BackColor = System.Drawing.Color.Black
        Me.TableLayoutPanel4.SetColumnSpan(Me.Position, 3)
        Me.Position.ForeColor = System.Drawing.Color.White
        Me.Position.Name = "Position"
        '
        'EncoderPos
        '
        resources.ApplyResources(Me.EncoderPos, "EncoderPos")
        Me.EncoderPos.BackColor = System.Drawing.Color.Black
        Me.TableLayoutPanel4.SetColumnSpan(Me.EncoderPos, 3)
        Me.EncoderPos.ForeColor = System.Drawing.Color.White
        Me.EncoderPos.Name = "EncoderPos"
        '
        'RDY
        '
        resources.ApplyResources(Me.RDY, "RDY")
        Me.RDY.AutoCheck = False
        Me.RDY.ForeColor = System.Drawing.Color.LimeGreen
        Me.RDY.Name = "RDY"
        Me.RDY.TabStop = True
        Me.RDY.UseVisualStyleBackColor = True
        '
        'INP
        '
        resources.ApplyResources(Me.INP, "INP")
        Me.INP.AutoCheck = False
        Me.INP.ForeColor = System.Drawing.Color.LimeGreen
        Me.INP.Name = "INP"
        Me.INP.TabStop = True
        Me.INP.UseVisualStyleBackColor = True
        '
        'ALM
        '
        resources.ApplyResources(Me.ALM, "ALM")
        Me.ALM.AutoCheck = False
        Me.ALM.ForeColor = System.Drawing.Color.LimeGreen
        Me.ALM.Name = "ALM"
        Me.ALM.TabStop = True
        Me.ALM.UseVisualStyleBackColor = True
        '
        'EL_P
        '
        resources.ApplyResources(Me.EL_P, "EL_P")
        Me.EL_P.AutoCheck = False
        Me.EL_P.ForeColor = System.Drawing.Color.LimeGreen
        Me.EL_P.Name = "EL_P"
        Me.EL_P.TabStop = True
        Me.EL_P.UseVisualStyleBackColor = True
        '
        'EL_N
        '
        resources.ApplyResources(Me.EL_N, "EL_N")
        Me.EL_N.AutoCheck = False
        Me.EL_N.ForeColor = System.Drawing.Color.LimeGreen
        Me.EL_N.Name = "EL_N"
        Me.EL_N.TabStop = True
        Me.EL_N.UseVisualStyleBackColor = True
        '
        'HandWheel
        '
        resources.ApplyResources(Me.HandWheel, "HandWheel")
        Me.HandWheel.BackColor = System.Drawing.Color.Black
        Me.TableLayoutPanel4.SetColumnSpan(Me.HandWheel, 2)
        Me.HandWheel.ForeColor = System.Drawing.Color.White
        Me.HandWheel.Name = "HandWheel"
        Me.TableLayoutPanel4.SetRowSpan(Me.HandWheel, 2)
        '
        'Enable
        '
        resources.ApplyResources(Me.Enable, "Enable")
        Me.Enable.AutoCheck = False
        Me.Enable.EEnabled = True
        Me.Enable.ForeColor = System.Drawing.Color.Blue
        Me.Enable.Manual = True
        Me.Enable.ManualNum = 0
        Me.Enable.Name = "Enable"
        Me.Enable.TabStop = True
        Me.Enable.UserNum = Module1._User.景泰
        Me.Enable.UseVisualStyleBackColor = True
        '
        'Homeing
        '
        resources.ApplyResources(Me.Homeing, "Homeing")
        Me.Homeing.AutoCheck = False
        Me.Homeing.ForeColor = System.Drawing.Color.Blue
        Me.Homeing.Name = "Homeing"
        Me.Homeing.TabStop = True
        Me.Homeing.UseVisualStyleBackColor = True
        '
        'JOG_P
        '
        resources.ApplyResources(Me.JOG_P, "JOG_P")
        Me.JOG_P.AutoCheck = False
        Me.JOG_P.ForeColor = System.Drawing.Color.Blue
        Me.JOG_P.Name = "JOG_P"
        Me.JOG_P.TabStop = True
        Me.JOG_P.UseVisualStyleBackColor = True
        '
        'JOG_N
        '
        resources.ApplyResources(Me.JOG_N, "JOG_N")
        Me.JOG_N.AutoCheck = False
        Me.JOG_N.ForeColor = System.Drawing.Color.Blue
        Me.JOG_N.Name = "JOG_N"
        Me.JOG_N.TabStop = True
        Me.JOG_N.UseVisualStyleBackColor = True
        '
        'JOG_Fast_0
        '
        resources.ApplyResources(Me.JOG_Fast_0, "JOG_Fast_0")
        Me.JOG_Fast_0.AutoCheck = False
        Me.JOG_Fast_0.ForeColor = System.Drawing.Color.Blue
        Me.JOG_Fast_0.Name = "JOG_Fast_0"
        Me.JOG_Fast_0.TabStop = True
        Me.JOG_Fast_0.UseVisualStyleBackColor = True
        '
        'Home_OK
        '
        resources.ApplyResources(Me.Home_OK, "Home_OK")
        Me.Home_OK.AutoCheck = False
        Me.Home_OK.BackColor = System.Drawing.Color.Black
        Me.Home_OK.ForeColor = System.Drawing.Color.LimeGreen
        Me.Home_OK.Name = "Home_OK"
        Me.Home_OK.TabStop = True
        Me.Home_OK.UseVisualStyleBackColor = False
        '
        'Emg
        '
        resources.ApplyResources(Me.Emg, "Emg")
        Me.Emg.AutoCheck = False
        Me.Emg.ForeColor = System.Drawing.Color.LimeGreen
        Me.Emg.Name = "Emg"
        Me.Emg.TabStop = True
        Me.Emg.UseVisualStyleBackColor = True
        '
        'Busy
        '
        resources.ApplyResources(Me.Busy, "Busy")
        Me.Busy.AutoCheck = False
        Me.Busy.ForeColor = System.Drawing.Color.LimeGreen
        Me.Busy.Name = "Busy"
        Me.Busy.TabStop = True
        Me.Busy.UseVisualStyleBackColor = True
        '
        'Label19
        '
        resources.ApplyResources(Me.Label19, "Label19")
        Me.Label19.BackColor = System.Drawing.Color.Black
        Me.Label19.ForeColor = System.Drawing.Color.White
        Me.Label19.Name = "Label19"
        '
        'Acc
        '
        resources.ApplyResources(Me.Acc, "Acc")
        Me.Acc.BackColor = System.Drawing.Color.Black
        Me.Acc.EEnabled = True
        Me.Acc.ForeColor = System.Drawing.Color.White
        Me.Acc.Manual = False
        Me.Acc.ManualNum = 0
        Me.Acc.Name = "Acc"
        Me.Acc.ReadOnly = True
        Me.Acc.TabStop = False
        Me.Acc.UserNum = Module1._User.来宾
        '
        'AccLabel
        '
        resources.ApplyResources(Me.AccLabel, "AccLabel")
        Me.AccLabel.BackColor = System.Drawing.Color.Black
        Me.AccLabel.ForeColor = System.Drawing.Color.White
        Me.AccLabel.Name = "AccLabel"
        '
        'MyButton1
        '
        resources.ApplyResources(Me.MyButton1, "MyButton1")
        Me.MyButton1.BackColor = System.Drawing.SystemColors.Control
        Me.MyButton1.Door = False
        Me.MyButton1.DoorNum = 0
        Me.MyButton1.EEnabled = True
        Me.MyButton1.Manual = True
        Me.MyButton1.ManualNum = 0
        Me.MyButton1.Name = "MyButton1"
        Me.MyButton1.TabStop = False
        Me.MyButton1.UserNum = Module1._User.景泰
        Me.MyButton1.UseVisualStyleBackColor = False
        '
        'IOForm
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Black
        Me.Controls.Add(Me.MyButton1)
        Me.Controls.Add(Me.TabControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "IOForm"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.TableLayoutPanel17.ResumeLayout(False)
        Me.TableLayoutPanel17.PerformLayout()
        CType(Me.NumericUpDown1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.TableLayoutPanel9.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel2.PerformLayout()
        CType(Me.NumericUpDown2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel100.ResumeLayout(False)
        Me.TableLayoutPanel100.PerformLayout()
        Me.TableLayoutPanel14.ResumeLayout(False)
        Me.TableLayoutPanel14.PerformLayout()
        CType(Me.NumericUpDown4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel13.ResumeLayout(False)
        Me.TableLayoutPanel13.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.TableLayoutPanel7.ResumeLayout(False)
        Me.TableLayoutPanel7.PerformLayout()
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.TableLayoutPanel3.PerformLayout()
        CType(Me.NumericUpDown3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage4.ResumeLayout(False)
        Me.TableLayoutPanel11.ResumeLayout(False)
        Me.TableLayoutPanel11.PerformLayout()
        Me.TableLayoutPanel16.ResumeLayout(False)
        Me.TableLayoutPanel16.PerformLayout()
        Me.TableLayoutPanel4.ResumeLayout(False)
        Me.TableLayoutPanel4.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
