<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BKForm1
    Inherits PLCAP.PLCForm

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BKForm1))
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label47 = New System.Windows.Forms.Label()
        Me.PlcNumInput20 = New PLCAP.PLCNumInput()
        Me.Label46 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.PlcNumInput3 = New PLCAP.PLCNumInput()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.PlcNumInput2 = New PLCAP.PLCNumInput()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.PlcNumInput1 = New PLCAP.PLCNumInput()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Vision = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.PlcComboBox2 = New PLCAP.PLCComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.PlcComboBox1 = New PLCAP.PLCComboBox()
        Me.TableLayoutPanel4 = New System.Windows.Forms.TableLayoutPanel()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.TableLayoutPanel7 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.XU2 = New PLCAP.PLCNumInput()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.YU1 = New PLCAP.PLCNumInput()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.XU1 = New PLCAP.PLCNumInput()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.Label45 = New System.Windows.Forms.Label()
        Me.Label48 = New System.Windows.Forms.Label()
        Me.YU2 = New PLCAP.PLCNumInput()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.TableLayoutPanel8 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label49 = New System.Windows.Forms.Label()
        Me.Label50 = New System.Windows.Forms.Label()
        Me.XD2 = New PLCAP.PLCNumInput()
        Me.Label51 = New System.Windows.Forms.Label()
        Me.Label52 = New System.Windows.Forms.Label()
        Me.YD1 = New PLCAP.PLCNumInput()
        Me.Label53 = New System.Windows.Forms.Label()
        Me.XD1 = New PLCAP.PLCNumInput()
        Me.Label54 = New System.Windows.Forms.Label()
        Me.Label55 = New System.Windows.Forms.Label()
        Me.Label56 = New System.Windows.Forms.Label()
        Me.YD2 = New PLCAP.PLCNumInput()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.TableLayoutPanel5 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.XL2 = New PLCAP.PLCNumInput()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.YL1 = New PLCAP.PLCNumInput()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.XL1 = New PLCAP.PLCNumInput()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.YL2 = New PLCAP.PLCNumInput()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.TableLayoutPanel6 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.XR2 = New PLCAP.PLCNumInput()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.YR1 = New PLCAP.PLCNumInput()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.XR1 = New PLCAP.PLCNumInput()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.YR2 = New PLCAP.PLCNumInput()
        Me.ITO = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel11 = New System.Windows.Forms.TableLayoutPanel()
        Me.PlcNumInput5 = New PLCAP.PLCNumInput()
        Me.PlcNumInput4 = New PLCAP.PLCNumInput()
        Me.PlcNumInput6 = New PLCAP.PLCNumInput()
        Me.PlcNumInput7 = New PLCAP.PLCNumInput()
        Me.GroupBox4.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.TableLayoutPanel3.SuspendLayout()
        Me.Vision.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.TableLayoutPanel4.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TableLayoutPanel7.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TableLayoutPanel8.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.TableLayoutPanel5.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.TableLayoutPanel6.SuspendLayout()
        Me.ITO.SuspendLayout()
        Me.TableLayoutPanel11.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox4
        '
        Me.TableLayoutPanel4.SetColumnSpan(Me.GroupBox4, 2)
        Me.GroupBox4.Controls.Add(Me.PictureBox1)
        resources.ApplyResources(Me.GroupBox4, "GroupBox4")
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.TabStop = False
        '
        'PictureBox1
        '
        resources.ApplyResources(Me.PictureBox1, "PictureBox1")
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.TabStop = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.TableLayoutPanel3)
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'TableLayoutPanel3
        '
        resources.ApplyResources(Me.TableLayoutPanel3, "TableLayoutPanel3")
        Me.TableLayoutPanel3.Controls.Add(Me.Label47, 2, 3)
        Me.TableLayoutPanel3.Controls.Add(Me.PlcNumInput20, 1, 3)
        Me.TableLayoutPanel3.Controls.Add(Me.Label46, 0, 3)
        Me.TableLayoutPanel3.Controls.Add(Me.Label18, 2, 2)
        Me.TableLayoutPanel3.Controls.Add(Me.PlcNumInput3, 1, 2)
        Me.TableLayoutPanel3.Controls.Add(Me.Label17, 0, 2)
        Me.TableLayoutPanel3.Controls.Add(Me.Label12, 2, 1)
        Me.TableLayoutPanel3.Controls.Add(Me.PlcNumInput2, 1, 1)
        Me.TableLayoutPanel3.Controls.Add(Me.Label9, 2, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.PlcNumInput1, 1, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.Label2, 0, 1)
        Me.TableLayoutPanel3.Controls.Add(Me.Label1, 0, 0)
        Me.TableLayoutPanel3.GrowStyle = System.Windows.Forms.TableLayoutPanelGrowStyle.FixedSize
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        '
        'Label47
        '
        resources.ApplyResources(Me.Label47, "Label47")
        Me.Label47.Name = "Label47"
        '
        'PlcNumInput20
        '
        Me.PlcNumInput20.Addr = 5US
        Me.PlcNumInput20.AddrMaxMin = CType(-2, Short)
        resources.ApplyResources(Me.PlcNumInput20, "PlcNumInput20")
        Me.PlcNumInput20.BackColor = System.Drawing.Color.DarkBlue
        Me.PlcNumInput20.DecimalPlaces = 2
        Me.PlcNumInput20.DTType = PLCAP.DT_Type.S
        Me.PlcNumInput20.EEnabled = True
        Me.PlcNumInput20.ForeColor = System.Drawing.Color.Yellow
        Me.PlcNumInput20.Manual = False
        Me.PlcNumInput20.ManualNum = 0US
        Me.PlcNumInput20.MaxDifferent = 0R
        Me.PlcNumInput20.MaxNum = 3.0R
        Me.PlcNumInput20.MinNum = 0R
        Me.PlcNumInput20.Name = "PlcNumInput20"
        Me.PlcNumInput20.ShowMode = PLCAP.ShowModeEnum.十进制
        Me.PlcNumInput20.ShowText = ""
        Me.PlcNumInput20.TabStop = False
        Me.PlcNumInput20.Type = PLCAP.Data_Type.DT
        Me.PlcNumInput20.UserNum = PLCAP._User.操作员
        '
        'Label46
        '
        resources.ApplyResources(Me.Label46, "Label46")
        Me.Label46.Name = "Label46"
        '
        'Label18
        '
        resources.ApplyResources(Me.Label18, "Label18")
        Me.Label18.Name = "Label18"
        '
        'PlcNumInput3
        '
        Me.PlcNumInput3.Addr = 4US
        Me.PlcNumInput3.AddrMaxMin = CType(-2, Short)
        resources.ApplyResources(Me.PlcNumInput3, "PlcNumInput3")
        Me.PlcNumInput3.BackColor = System.Drawing.Color.DarkBlue
        Me.PlcNumInput3.DecimalPlaces = 2
        Me.PlcNumInput3.DTType = PLCAP.DT_Type.S
        Me.PlcNumInput3.EEnabled = True
        Me.PlcNumInput3.ForeColor = System.Drawing.Color.Yellow
        Me.PlcNumInput3.Manual = False
        Me.PlcNumInput3.ManualNum = 0US
        Me.PlcNumInput3.MaxDifferent = 0R
        Me.PlcNumInput3.MaxNum = 3.0R
        Me.PlcNumInput3.MinNum = 0R
        Me.PlcNumInput3.Name = "PlcNumInput3"
        Me.PlcNumInput3.ShowMode = PLCAP.ShowModeEnum.十进制
        Me.PlcNumInput3.ShowText = ""
        Me.PlcNumInput3.TabStop = False
        Me.PlcNumInput3.Type = PLCAP.Data_Type.DT
        Me.PlcNumInput3.UserNum = PLCAP._User.操作员
        '
        'Label17
        '
        resources.ApplyResources(Me.Label17, "Label17")
        Me.Label17.Name = "Label17"
        '
        'Label12
        '
        resources.ApplyResources(Me.Label12, "Label12")
        Me.Label12.Name = "Label12"
        '
        'PlcNumInput2
        '
        Me.PlcNumInput2.Addr = 2US
        Me.PlcNumInput2.AddrMaxMin = CType(-2, Short)
        resources.ApplyResources(Me.PlcNumInput2, "PlcNumInput2")
        Me.PlcNumInput2.BackColor = System.Drawing.Color.DarkBlue
        Me.PlcNumInput2.DecimalPlaces = 2
        Me.PlcNumInput2.DTType = PLCAP.DT_Type.L
        Me.PlcNumInput2.EEnabled = True
        Me.PlcNumInput2.ForeColor = System.Drawing.Color.Yellow
        Me.PlcNumInput2.Manual = False
        Me.PlcNumInput2.ManualNum = 0US
        Me.PlcNumInput2.MaxDifferent = 0R
        Me.PlcNumInput2.MaxNum = 200.0R
        Me.PlcNumInput2.MinNum = 1.0R
        Me.PlcNumInput2.Name = "PlcNumInput2"
        Me.PlcNumInput2.ShowMode = PLCAP.ShowModeEnum.十进制
        Me.PlcNumInput2.ShowText = ""
        Me.PlcNumInput2.TabStop = False
        Me.PlcNumInput2.Type = PLCAP.Data_Type.DT
        Me.PlcNumInput2.UserNum = PLCAP._User.操作员
        '
        'Label9
        '
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.Name = "Label9"
        '
        'PlcNumInput1
        '
        Me.PlcNumInput1.Addr = 0US
        Me.PlcNumInput1.AddrMaxMin = CType(-2, Short)
        resources.ApplyResources(Me.PlcNumInput1, "PlcNumInput1")
        Me.PlcNumInput1.BackColor = System.Drawing.Color.DarkBlue
        Me.PlcNumInput1.DecimalPlaces = 2
        Me.PlcNumInput1.DTType = PLCAP.DT_Type.L
        Me.PlcNumInput1.EEnabled = True
        Me.PlcNumInput1.ForeColor = System.Drawing.Color.Yellow
        Me.PlcNumInput1.Manual = False
        Me.PlcNumInput1.ManualNum = 0US
        Me.PlcNumInput1.MaxDifferent = 0R
        Me.PlcNumInput1.MaxNum = 200.0R
        Me.PlcNumInput1.MinNum = 1.0R
        Me.PlcNumInput1.Name = "PlcNumInput1"
        Me.PlcNumInput1.ShowMode = PLCAP.ShowModeEnum.十进制
        Me.PlcNumInput1.ShowText = ""
        Me.PlcNumInput1.TabStop = False
        Me.PlcNumInput1.Type = PLCAP.Data_Type.DT
        Me.PlcNumInput1.UserNum = PLCAP._User.操作员
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'Label32
        '
        resources.ApplyResources(Me.Label32, "Label32")
        Me.Label32.Name = "Label32"
        '
        'Label31
        '
        resources.ApplyResources(Me.Label31, "Label31")
        Me.Label31.Name = "Label31"
        '
        'Label41
        '
        resources.ApplyResources(Me.Label41, "Label41")
        Me.Label41.Name = "Label41"
        '
        'Label42
        '
        resources.ApplyResources(Me.Label42, "Label42")
        Me.Label42.Name = "Label42"
        '
        'Label43
        '
        resources.ApplyResources(Me.Label43, "Label43")
        Me.Label43.Name = "Label43"
        '
        'Label27
        '
        resources.ApplyResources(Me.Label27, "Label27")
        Me.Label27.Name = "Label27"
        '
        'Label44
        '
        resources.ApplyResources(Me.Label44, "Label44")
        Me.Label44.Name = "Label44"
        '
        'Label28
        '
        resources.ApplyResources(Me.Label28, "Label28")
        Me.Label28.Name = "Label28"
        '
        'Vision
        '
        Me.Vision.Controls.Add(Me.TableLayoutPanel2)
        resources.ApplyResources(Me.Vision, "Vision")
        Me.Vision.Name = "Vision"
        Me.Vision.TabStop = False
        '
        'TableLayoutPanel2
        '
        resources.ApplyResources(Me.TableLayoutPanel2, "TableLayoutPanel2")
        Me.TableLayoutPanel2.Controls.Add(Me.Label5, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.PlcComboBox2, 1, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.Label3, 0, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.PlcComboBox1, 1, 1)
        Me.TableLayoutPanel2.GrowStyle = System.Windows.Forms.TableLayoutPanelGrowStyle.FixedSize
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'PlcComboBox2
        '
        Me.PlcComboBox2.Addr = 15US
        resources.ApplyResources(Me.PlcComboBox2, "PlcComboBox2")
        Me.PlcComboBox2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.PlcComboBox2.DTType = PLCAP.DT_Type.U
        Me.PlcComboBox2.EEnabled = True
        Me.PlcComboBox2.FormattingEnabled = True
        Me.PlcComboBox2.Items.AddRange(New Object() {resources.GetString("PlcComboBox2.Items"), resources.GetString("PlcComboBox2.Items1")})
        Me.PlcComboBox2.Manual = False
        Me.PlcComboBox2.ManualNum = 0US
        Me.PlcComboBox2.Name = "PlcComboBox2"
        Me.PlcComboBox2.TabStop = False
        Me.PlcComboBox2.Type = PLCAP.Data_Type.DT
        Me.PlcComboBox2.UserNum = PLCAP._User.操作员
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'PlcComboBox1
        '
        Me.PlcComboBox1.Addr = 16US
        resources.ApplyResources(Me.PlcComboBox1, "PlcComboBox1")
        Me.PlcComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.PlcComboBox1.DTType = PLCAP.DT_Type.U
        Me.PlcComboBox1.EEnabled = True
        Me.PlcComboBox1.FormattingEnabled = True
        Me.PlcComboBox1.Items.AddRange(New Object() {resources.GetString("PlcComboBox1.Items"), resources.GetString("PlcComboBox1.Items1")})
        Me.PlcComboBox1.Manual = False
        Me.PlcComboBox1.ManualNum = 0US
        Me.PlcComboBox1.Name = "PlcComboBox1"
        Me.PlcComboBox1.TabStop = False
        Me.PlcComboBox1.Type = PLCAP.Data_Type.DT
        Me.PlcComboBox1.UserNum = PLCAP._User.操作员
        '
        'TableLayoutPanel4
        '
        resources.ApplyResources(Me.TableLayoutPanel4, "TableLayoutPanel4")
        Me.TableLayoutPanel4.Controls.Add(Me.GroupBox4, 0, 2)
        Me.TableLayoutPanel4.Controls.Add(Me.GroupBox1, 0, 0)
        Me.TableLayoutPanel4.Controls.Add(Me.Vision, 0, 1)
        Me.TableLayoutPanel4.Controls.Add(Me.TabControl1, 1, 1)
        Me.TableLayoutPanel4.Controls.Add(Me.ITO, 1, 0)
        Me.TableLayoutPanel4.Name = "TableLayoutPanel4"
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        resources.ApplyResources(Me.TabControl1, "TabControl1")
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage1.Controls.Add(Me.TableLayoutPanel7)
        resources.ApplyResources(Me.TabPage1, "TabPage1")
        Me.TabPage1.Name = "TabPage1"
        '
        'TableLayoutPanel7
        '
        resources.ApplyResources(Me.TableLayoutPanel7, "TableLayoutPanel7")
        Me.TableLayoutPanel7.Controls.Add(Me.Label35, 2, 3)
        Me.TableLayoutPanel7.Controls.Add(Me.Label36, 2, 2)
        Me.TableLayoutPanel7.Controls.Add(Me.XU2, 1, 2)
        Me.TableLayoutPanel7.Controls.Add(Me.Label37, 0, 2)
        Me.TableLayoutPanel7.Controls.Add(Me.Label38, 2, 1)
        Me.TableLayoutPanel7.Controls.Add(Me.YU1, 1, 1)
        Me.TableLayoutPanel7.Controls.Add(Me.Label39, 2, 0)
        Me.TableLayoutPanel7.Controls.Add(Me.XU1, 1, 0)
        Me.TableLayoutPanel7.Controls.Add(Me.Label40, 0, 0)
        Me.TableLayoutPanel7.Controls.Add(Me.Label45, 0, 1)
        Me.TableLayoutPanel7.Controls.Add(Me.Label48, 0, 3)
        Me.TableLayoutPanel7.Controls.Add(Me.YU2, 1, 3)
        Me.TableLayoutPanel7.GrowStyle = System.Windows.Forms.TableLayoutPanelGrowStyle.FixedSize
        Me.TableLayoutPanel7.Name = "TableLayoutPanel7"
        '
        'Label35
        '
        resources.ApplyResources(Me.Label35, "Label35")
        Me.Label35.Name = "Label35"
        '
        'Label36
        '
        resources.ApplyResources(Me.Label36, "Label36")
        Me.Label36.Name = "Label36"
        '
        'XU2
        '
        Me.XU2.Addr = 24US
        Me.XU2.AddrMaxMin = CType(-2, Short)
        resources.ApplyResources(Me.XU2, "XU2")
        Me.XU2.BackColor = System.Drawing.Color.DarkBlue
        Me.XU2.DecimalPlaces = 2
        Me.XU2.DTType = PLCAP.DT_Type.L
        Me.XU2.EEnabled = True
        Me.XU2.ForeColor = System.Drawing.Color.Yellow
        Me.XU2.Manual = False
        Me.XU2.ManualNum = 0US
        Me.XU2.MaxDifferent = 0R
        Me.XU2.MaxNum = 100.0R
        Me.XU2.MinNum = -100.0R
        Me.XU2.Name = "XU2"
        Me.XU2.ShowMode = PLCAP.ShowModeEnum.十进制
        Me.XU2.ShowText = ""
        Me.XU2.TabStop = False
        Me.XU2.Type = PLCAP.Data_Type.DT
        Me.XU2.UserNum = PLCAP._User.操作员
        '
        'Label37
        '
        resources.ApplyResources(Me.Label37, "Label37")
        Me.Label37.Name = "Label37"
        '
        'Label38
        '
        resources.ApplyResources(Me.Label38, "Label38")
        Me.Label38.Name = "Label38"
        '
        'YU1
        '
        Me.YU1.Addr = 22US
        Me.YU1.AddrMaxMin = CType(-2, Short)
        resources.ApplyResources(Me.YU1, "YU1")
        Me.YU1.BackColor = System.Drawing.Color.DarkBlue
        Me.YU1.DecimalPlaces = 2
        Me.YU1.DTType = PLCAP.DT_Type.L
        Me.YU1.EEnabled = True
        Me.YU1.ForeColor = System.Drawing.Color.Yellow
        Me.YU1.Manual = False
        Me.YU1.ManualNum = 0US
        Me.YU1.MaxDifferent = 0R
        Me.YU1.MaxNum = 200.0R
        Me.YU1.MinNum = 0.0R
        Me.YU1.Name = "YU1"
        Me.YU1.ShowMode = PLCAP.ShowModeEnum.十进制
        Me.YU1.ShowText = ""
        Me.YU1.TabStop = False
        Me.YU1.Type = PLCAP.Data_Type.DT
        Me.YU1.UserNum = PLCAP._User.操作员
        '
        'Label39
        '
        resources.ApplyResources(Me.Label39, "Label39")
        Me.Label39.Name = "Label39"
        '
        'XU1
        '
        Me.XU1.Addr = 20US
        Me.XU1.AddrMaxMin = CType(-2, Short)
        resources.ApplyResources(Me.XU1, "XU1")
        Me.XU1.BackColor = System.Drawing.Color.DarkBlue
        Me.XU1.DecimalPlaces = 2
        Me.XU1.DTType = PLCAP.DT_Type.L
        Me.XU1.EEnabled = True
        Me.XU1.ForeColor = System.Drawing.Color.Yellow
        Me.XU1.Manual = False
        Me.XU1.ManualNum = 0US
        Me.XU1.MaxDifferent = 0R
        Me.XU1.MaxNum = 100.0R
        Me.XU1.MinNum = -100.0R
        Me.XU1.Name = "XU1"
        Me.XU1.ShowMode = PLCAP.ShowModeEnum.十进制
        Me.XU1.ShowText = ""
        Me.XU1.TabStop = False
        Me.XU1.Type = PLCAP.Data_Type.DT
        Me.XU1.UserNum = PLCAP._User.操作员
        '
        'Label40
        '
        resources.ApplyResources(Me.Label40, "Label40")
        Me.Label40.Name = "Label40"
        '
        'Label45
        '
        resources.ApplyResources(Me.Label45, "Label45")
        Me.Label45.Name = "Label45"
        '
        'Label48
        '
        resources.ApplyResources(Me.Label48, "Label48")
        Me.Label48.Name = "Label48"
        '
        'YU2
        '
        Me.YU2.Addr = 26US
        Me.YU2.AddrMaxMin = CType(-2, Short)
        resources.ApplyResources(Me.YU2, "YU2")
        Me.YU2.BackColor = System.Drawing.Color.DarkBlue
        Me.YU2.DecimalPlaces = 2
        Me.YU2.DTType = PLCAP.DT_Type.L
        Me.YU2.EEnabled = True
        Me.YU2.ForeColor = System.Drawing.Color.Yellow
        Me.YU2.Manual = False
        Me.YU2.ManualNum = 0US
        Me.YU2.MaxDifferent = 0R
        Me.YU2.MaxNum = 200.0R
        Me.YU2.MinNum = 0.0R
        Me.YU2.Name = "YU2"
        Me.YU2.ShowMode = PLCAP.ShowModeEnum.十进制
        Me.YU2.ShowText = ""
        Me.YU2.TabStop = False
        Me.YU2.Type = PLCAP.Data_Type.DT
        Me.YU2.UserNum = PLCAP._User.操作员
        '
        'TabPage2
        '
        Me.TabPage2.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage2.Controls.Add(Me.TableLayoutPanel8)
        resources.ApplyResources(Me.TabPage2, "TabPage2")
        Me.TabPage2.Name = "TabPage2"
        '
        'TableLayoutPanel8
        '
        resources.ApplyResources(Me.TableLayoutPanel8, "TableLayoutPanel8")
        Me.TableLayoutPanel8.Controls.Add(Me.Label49, 2, 3)
        Me.TableLayoutPanel8.Controls.Add(Me.Label50, 2, 2)
        Me.TableLayoutPanel8.Controls.Add(Me.XD2, 1, 2)
        Me.TableLayoutPanel8.Controls.Add(Me.Label51, 0, 2)
        Me.TableLayoutPanel8.Controls.Add(Me.Label52, 2, 1)
        Me.TableLayoutPanel8.Controls.Add(Me.YD1, 1, 1)
        Me.TableLayoutPanel8.Controls.Add(Me.Label53, 2, 0)
        Me.TableLayoutPanel8.Controls.Add(Me.XD1, 1, 0)
        Me.TableLayoutPanel8.Controls.Add(Me.Label54, 0, 0)
        Me.TableLayoutPanel8.Controls.Add(Me.Label55, 0, 1)
        Me.TableLayoutPanel8.Controls.Add(Me.Label56, 0, 3)
        Me.TableLayoutPanel8.Controls.Add(Me.YD2, 1, 3)
        Me.TableLayoutPanel8.GrowStyle = System.Windows.Forms.TableLayoutPanelGrowStyle.FixedSize
        Me.TableLayoutPanel8.Name = "TableLayoutPanel8"
        '
        'Label49
        '
        resources.ApplyResources(Me.Label49, "Label49")
        Me.Label49.Name = "Label49"
        '
        'Label50
        '
        resources.ApplyResources(Me.Label50, "Label50")
        Me.Label50.Name = "Label50"
        '
        'XD2
        '
        Me.XD2.Addr = 32US
        Me.XD2.AddrMaxMin = CType(-2, Short)
        resources.ApplyResources(Me.XD2, "XD2")
        Me.XD2.BackColor = System.Drawing.Color.DarkBlue
        Me.XD2.DecimalPlaces = 2
        Me.XD2.DTType = PLCAP.DT_Type.L
        Me.XD2.EEnabled = True
        Me.XD2.ForeColor = System.Drawing.Color.Yellow
        Me.XD2.Manual = False
        Me.XD2.ManualNum = 0US
        Me.XD2.MaxDifferent = 0R
        Me.XD2.MaxNum = 100.0R
        Me.XD2.MinNum = -100.0R
        Me.XD2.Name = "XD2"
        Me.XD2.ShowMode = PLCAP.ShowModeEnum.十进制
        Me.XD2.ShowText = ""
        Me.XD2.TabStop = False
        Me.XD2.Type = PLCAP.Data_Type.DT
        Me.XD2.UserNum = PLCAP._User.操作员
        '
        'Label51
        '
        resources.ApplyResources(Me.Label51, "Label51")
        Me.Label51.Name = "Label51"
        '
        'Label52
        '
        resources.ApplyResources(Me.Label52, "Label52")
        Me.Label52.Name = "Label52"
        '
        'YD1
        '
        Me.YD1.Addr = 30US
        Me.YD1.AddrMaxMin = CType(-2, Short)
        resources.ApplyResources(Me.YD1, "YD1")
        Me.YD1.BackColor = System.Drawing.Color.DarkBlue
        Me.YD1.DecimalPlaces = 2
        Me.YD1.DTType = PLCAP.DT_Type.L
        Me.YD1.EEnabled = True
        Me.YD1.ForeColor = System.Drawing.Color.Yellow
        Me.YD1.Manual = False
        Me.YD1.ManualNum = 0US
        Me.YD1.MaxDifferent = 0R
        Me.YD1.MaxNum = 200.0R
        Me.YD1.MinNum = 0.0R
        Me.YD1.Name = "YD1"
        Me.YD1.ShowMode = PLCAP.ShowModeEnum.十进制
        Me.YD1.ShowText = ""
        Me.YD1.TabStop = False
        Me.YD1.Type = PLCAP.Data_Type.DT
        Me.YD1.UserNum = PLCAP._User.操作员
        '
        'Label53
        '
        resources.ApplyResources(Me.Label53, "Label53")
        Me.Label53.Name = "Label53"
        '
        'XD1
        '
        Me.XD1.Addr = 28US
        Me.XD1.AddrMaxMin = CType(-2, Short)
        resources.ApplyResources(Me.XD1, "XD1")
        Me.XD1.BackColor = System.Drawing.Color.DarkBlue
        Me.XD1.DecimalPlaces = 2
        Me.XD1.DTType = PLCAP.DT_Type.L
        Me.XD1.EEnabled = True
        Me.XD1.ForeColor = System.Drawing.Color.Yellow
        Me.XD1.Manual = False
        Me.XD1.ManualNum = 0US
        Me.XD1.MaxDifferent = 0R
        Me.XD1.MaxNum = 100.0R
        Me.XD1.MinNum = -100.0R
        Me.XD1.Name = "XD1"
        Me.XD1.ShowMode = PLCAP.ShowModeEnum.十进制
        Me.XD1.ShowText = ""
        Me.XD1.TabStop = False
        Me.XD1.Type = PLCAP.Data_Type.DT
        Me.XD1.UserNum = PLCAP._User.操作员
        '
        'Label54
        '
        resources.ApplyResources(Me.Label54, "Label54")
        Me.Label54.Name = "Label54"
        '
        'Label55
        '
        resources.ApplyResources(Me.Label55, "Label55")
        Me.Label55.Name = "Label55"
        '
        'Label56
        '
        resources.ApplyResources(Me.Label56, "Label56")
        Me.Label56.Name = "Label56"
        '
        'YD2
        '
        Me.YD2.Addr = 34US
        Me.YD2.AddrMaxMin = CType(-2, Short)
        resources.ApplyResources(Me.YD2, "YD2")
        Me.YD2.BackColor = System.Drawing.Color.DarkBlue
        Me.YD2.DecimalPlaces = 2
        Me.YD2.DTType = PLCAP.DT_Type.L
        Me.YD2.EEnabled = True
        Me.YD2.ForeColor = System.Drawing.Color.Yellow
        Me.YD2.Manual = False
        Me.YD2.ManualNum = 0US
        Me.YD2.MaxDifferent = 0R
        Me.YD2.MaxNum = 200.0R
        Me.YD2.MinNum = 0.0R
        Me.YD2.Name = "YD2"
        Me.YD2.ShowMode = PLCAP.ShowModeEnum.十进制
        Me.YD2.ShowText = ""
        Me.YD2.TabStop = False
        Me.YD2.Type = PLCAP.Data_Type.DT
        Me.YD2.UserNum = PLCAP._User.操作员
        '
        'TabPage3
        '
        Me.TabPage3.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage3.Controls.Add(Me.TableLayoutPanel5)
        resources.ApplyResources(Me.TabPage3, "TabPage3")
        Me.TabPage3.Name = "TabPage3"
        '
        'TableLayoutPanel5
        '
        resources.ApplyResources(Me.TableLayoutPanel5, "TableLayoutPanel5")
        Me.TableLayoutPanel5.Controls.Add(Me.Label13, 2, 3)
        Me.TableLayoutPanel5.Controls.Add(Me.Label14, 2, 2)
        Me.TableLayoutPanel5.Controls.Add(Me.XL2, 1, 2)
        Me.TableLayoutPanel5.Controls.Add(Me.Label15, 0, 2)
        Me.TableLayoutPanel5.Controls.Add(Me.Label16, 2, 1)
        Me.TableLayoutPanel5.Controls.Add(Me.YL1, 1, 1)
        Me.TableLayoutPanel5.Controls.Add(Me.Label19, 2, 0)
        Me.TableLayoutPanel5.Controls.Add(Me.XL1, 1, 0)
        Me.TableLayoutPanel5.Controls.Add(Me.Label20, 0, 0)
        Me.TableLayoutPanel5.Controls.Add(Me.Label21, 0, 1)
        Me.TableLayoutPanel5.Controls.Add(Me.Label22, 0, 3)
        Me.TableLayoutPanel5.Controls.Add(Me.YL2, 1, 3)
        Me.TableLayoutPanel5.GrowStyle = System.Windows.Forms.TableLayoutPanelGrowStyle.FixedSize
        Me.TableLayoutPanel5.Name = "TableLayoutPanel5"
        '
        'Label13
        '
        resources.ApplyResources(Me.Label13, "Label13")
        Me.Label13.Name = "Label13"
        '
        'Label14
        '
        resources.ApplyResources(Me.Label14, "Label14")
        Me.Label14.Name = "Label14"
        '
        'XL2
        '
        Me.XL2.Addr = 40US
        Me.XL2.AddrMaxMin = CType(-2, Short)
        resources.ApplyResources(Me.XL2, "XL2")
        Me.XL2.BackColor = System.Drawing.Color.DarkBlue
        Me.XL2.DecimalPlaces = 2
        Me.XL2.DTType = PLCAP.DT_Type.L
        Me.XL2.EEnabled = True
        Me.XL2.ForeColor = System.Drawing.Color.Yellow
        Me.XL2.Manual = False
        Me.XL2.ManualNum = 0US
        Me.XL2.MaxDifferent = 0R
        Me.XL2.MaxNum = 100.0R
        Me.XL2.MinNum = -100.0R
        Me.XL2.Name = "XL2"
        Me.XL2.ShowMode = PLCAP.ShowModeEnum.十进制
        Me.XL2.ShowText = ""
        Me.XL2.TabStop = False
        Me.XL2.Type = PLCAP.Data_Type.DT
        Me.XL2.UserNum = PLCAP._User.操作员
        '
        'Label15
        '
        resources.ApplyResources(Me.Label15, "Label15")
        Me.Label15.Name = "Label15"
        '
        'Label16
        '
        resources.ApplyResources(Me.Label16, "Label16")
        Me.Label16.Name = "Label16"
        '
        'YL1
        '
        Me.YL1.Addr = 38US
        Me.YL1.AddrMaxMin = CType(-2, Short)
        resources.ApplyResources(Me.YL1, "YL1")
        Me.YL1.BackColor = System.Drawing.Color.DarkBlue
        Me.YL1.DecimalPlaces = 2
        Me.YL1.DTType = PLCAP.DT_Type.L
        Me.YL1.EEnabled = True
        Me.YL1.ForeColor = System.Drawing.Color.Yellow
        Me.YL1.Manual = False
        Me.YL1.ManualNum = 0US
        Me.YL1.MaxDifferent = 0R
        Me.YL1.MaxNum = 200.0R
        Me.YL1.MinNum = 0.0R
        Me.YL1.Name = "YL1"
        Me.YL1.ShowMode = PLCAP.ShowModeEnum.十进制
        Me.YL1.ShowText = ""
        Me.YL1.TabStop = False
        Me.YL1.Type = PLCAP.Data_Type.DT
        Me.YL1.UserNum = PLCAP._User.操作员
        '
        'Label19
        '
        resources.ApplyResources(Me.Label19, "Label19")
        Me.Label19.Name = "Label19"
        '
        'XL1
        '
        Me.XL1.Addr = 36US
        Me.XL1.AddrMaxMin = CType(-2, Short)
        resources.ApplyResources(Me.XL1, "XL1")
        Me.XL1.BackColor = System.Drawing.Color.DarkBlue
        Me.XL1.DecimalPlaces = 2
        Me.XL1.DTType = PLCAP.DT_Type.L
        Me.XL1.EEnabled = True
        Me.XL1.ForeColor = System.Drawing.Color.Yellow
        Me.XL1.Manual = False
        Me.XL1.ManualNum = 0US
        Me.XL1.MaxDifferent = 0R
        Me.XL1.MaxNum = 100.0R
        Me.XL1.MinNum = -100.0R
        Me.XL1.Name = "XL1"
        Me.XL1.ShowMode = PLCAP.ShowModeEnum.十进制
        Me.XL1.ShowText = ""
        Me.XL1.TabStop = False
        Me.XL1.Type = PLCAP.Data_Type.DT
        Me.XL1.UserNum = PLCAP._User.操作员
        '
        'Label20
        '
        resources.ApplyResources(Me.Label20, "Label20")
        Me.Label20.Name = "Label20"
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
        'YL2
        '
        Me.YL2.Addr = 42US
        Me.YL2.AddrMaxMin = CType(-2, Short)
        resources.ApplyResources(Me.YL2, "YL2")
        Me.YL2.BackColor = System.Drawing.Color.DarkBlue
        Me.YL2.DecimalPlaces = 2
        Me.YL2.DTType = PLCAP.DT_Type.L
        Me.YL2.EEnabled = True
        Me.YL2.ForeColor = System.Drawing.Color.Yellow
        Me.YL2.Manual = False
        Me.YL2.ManualNum = 0US
        Me.YL2.MaxDifferent = 0R
        Me.YL2.MaxNum = 200.0R
        Me.YL2.MinNum = 0.0R
        Me.YL2.Name = "YL2"
        Me.YL2.ShowMode = PLCAP.ShowModeEnum.十进制
        Me.YL2.ShowText = ""
        Me.YL2.TabStop = False
        Me.YL2.Type = PLCAP.Data_Type.DT
        Me.YL2.UserNum = PLCAP._User.操作员
        '
        'TabPage4
        '
        Me.TabPage4.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage4.Controls.Add(Me.TableLayoutPanel6)
        resources.ApplyResources(Me.TabPage4, "TabPage4")
        Me.TabPage4.Name = "TabPage4"
        '
        'TableLayoutPanel6
        '
        resources.ApplyResources(Me.TableLayoutPanel6, "TableLayoutPanel6")
        Me.TableLayoutPanel6.Controls.Add(Me.Label23, 2, 3)
        Me.TableLayoutPanel6.Controls.Add(Me.Label24, 2, 2)
        Me.TableLayoutPanel6.Controls.Add(Me.XR2, 1, 2)
        Me.TableLayoutPanel6.Controls.Add(Me.Label25, 0, 2)
        Me.TableLayoutPanel6.Controls.Add(Me.Label26, 2, 1)
        Me.TableLayoutPanel6.Controls.Add(Me.YR1, 1, 1)
        Me.TableLayoutPanel6.Controls.Add(Me.Label29, 2, 0)
        Me.TableLayoutPanel6.Controls.Add(Me.XR1, 1, 0)
        Me.TableLayoutPanel6.Controls.Add(Me.Label30, 0, 0)
        Me.TableLayoutPanel6.Controls.Add(Me.Label33, 0, 1)
        Me.TableLayoutPanel6.Controls.Add(Me.Label34, 0, 3)
        Me.TableLayoutPanel6.Controls.Add(Me.YR2, 1, 3)
        Me.TableLayoutPanel6.GrowStyle = System.Windows.Forms.TableLayoutPanelGrowStyle.FixedSize
        Me.TableLayoutPanel6.Name = "TableLayoutPanel6"
        '
        'Label23
        '
        resources.ApplyResources(Me.Label23, "Label23")
        Me.Label23.Name = "Label23"
        '
        'Label24
        '
        resources.ApplyResources(Me.Label24, "Label24")
        Me.Label24.Name = "Label24"
        '
        'XR2
        '
        Me.XR2.Addr = 48US
        Me.XR2.AddrMaxMin = CType(-2, Short)
        resources.ApplyResources(Me.XR2, "XR2")
        Me.XR2.BackColor = System.Drawing.Color.DarkBlue
        Me.XR2.DecimalPlaces = 2
        Me.XR2.DTType = PLCAP.DT_Type.L
        Me.XR2.EEnabled = True
        Me.XR2.ForeColor = System.Drawing.Color.Yellow
        Me.XR2.Manual = False
        Me.XR2.ManualNum = 0US
        Me.XR2.MaxDifferent = 0R
        Me.XR2.MaxNum = 100.0R
        Me.XR2.MinNum = -100.0R
        Me.XR2.Name = "XR2"
        Me.XR2.ShowMode = PLCAP.ShowModeEnum.十进制
        Me.XR2.ShowText = ""
        Me.XR2.TabStop = False
        Me.XR2.Type = PLCAP.Data_Type.DT
        Me.XR2.UserNum = PLCAP._User.操作员
        '
        'Label25
        '
        resources.ApplyResources(Me.Label25, "Label25")
        Me.Label25.Name = "Label25"
        '
        'Label26
        '
        resources.ApplyResources(Me.Label26, "Label26")
        Me.Label26.Name = "Label26"
        '
        'YR1
        '
        Me.YR1.Addr = 46US
        Me.YR1.AddrMaxMin = CType(-2, Short)
        resources.ApplyResources(Me.YR1, "YR1")
        Me.YR1.BackColor = System.Drawing.Color.DarkBlue
        Me.YR1.DecimalPlaces = 2
        Me.YR1.DTType = PLCAP.DT_Type.L
        Me.YR1.EEnabled = True
        Me.YR1.ForeColor = System.Drawing.Color.Yellow
        Me.YR1.Manual = False
        Me.YR1.ManualNum = 0US
        Me.YR1.MaxDifferent = 0R
        Me.YR1.MaxNum = 200.0R
        Me.YR1.MinNum = 0.0R
        Me.YR1.Name = "YR1"
        Me.YR1.ShowMode = PLCAP.ShowModeEnum.十进制
        Me.YR1.ShowText = ""
        Me.YR1.TabStop = False
        Me.YR1.Type = PLCAP.Data_Type.DT
        Me.YR1.UserNum = PLCAP._User.操作员
        '
        'Label29
        '
        resources.ApplyResources(Me.Label29, "Label29")
        Me.Label29.Name = "Label29"
        '
        'XR1
        '
        Me.XR1.Addr = 44US
        Me.XR1.AddrMaxMin = CType(-2, Short)
        resources.ApplyResources(Me.XR1, "XR1")
        Me.XR1.BackColor = System.Drawing.Color.DarkBlue
        Me.XR1.DecimalPlaces = 2
        Me.XR1.DTType = PLCAP.DT_Type.L
        Me.XR1.EEnabled = True
        Me.XR1.ForeColor = System.Drawing.Color.Yellow
        Me.XR1.Manual = False
        Me.XR1.ManualNum = 0US
        Me.XR1.MaxDifferent = 0R
        Me.XR1.MaxNum = 100.0R
        Me.XR1.MinNum = -100.0R
        Me.XR1.Name = "XR1"
        Me.XR1.ShowMode = PLCAP.ShowModeEnum.十进制
        Me.XR1.ShowText = ""
        Me.XR1.TabStop = False
        Me.XR1.Type = PLCAP.Data_Type.DT
        Me.XR1.UserNum = PLCAP._User.操作员
        '
        'Label30
        '
        resources.ApplyResources(Me.Label30, "Label30")
        Me.Label30.Name = "Label30"
        '
        'Label33
        '
        resources.ApplyResources(Me.Label33, "Label33")
        Me.Label33.Name = "Label33"
        '
        'Label34
        '
        resources.ApplyResources(Me.Label34, "Label34")
        Me.Label34.Name = "Label34"
        '
        'YR2
        '
        Me.YR2.Addr = 50US
        Me.YR2.AddrMaxMin = CType(-2, Short)
        resources.ApplyResources(Me.YR2, "YR2")
        Me.YR2.BackColor = System.Drawing.Color.DarkBlue
        Me.YR2.DecimalPlaces = 2
        Me.YR2.DTType = PLCAP.DT_Type.L
        Me.YR2.EEnabled = True
        Me.YR2.ForeColor = System.Drawing.Color.Yellow
        Me.YR2.Manual = False
        Me.YR2.ManualNum = 0US
        Me.YR2.MaxDifferent = 0R
        Me.YR2.MaxNum = 200.0R
        Me.YR2.MinNum = 0.0R
        Me.YR2.Name = "YR2"
        Me.YR2.ShowMode = PLCAP.ShowModeEnum.十进制
        Me.YR2.ShowText = ""
        Me.YR2.TabStop = False
        Me.YR2.Type = PLCAP.Data_Type.DT
        Me.YR2.UserNum = PLCAP._User.操作员
        '
        'ITO
        '
        Me.ITO.Controls.Add(Me.TableLayoutPanel11)
        resources.ApplyResources(Me.ITO, "ITO")
        Me.ITO.Name = "ITO"
        Me.ITO.TabStop = False
        '
        'TableLayoutPanel11
        '
        resources.ApplyResources(Me.TableLayoutPanel11, "TableLayoutPanel11")
        Me.TableLayoutPanel11.Controls.Add(Me.Label32, 2, 1)
        Me.TableLayoutPanel11.Controls.Add(Me.Label41, 0, 0)
        Me.TableLayoutPanel11.Controls.Add(Me.Label31, 2, 0)
        Me.TableLayoutPanel11.Controls.Add(Me.PlcNumInput5, 1, 1)
        Me.TableLayoutPanel11.Controls.Add(Me.Label42, 0, 1)
        Me.TableLayoutPanel11.Controls.Add(Me.PlcNumInput4, 1, 0)
        Me.TableLayoutPanel11.Controls.Add(Me.Label43, 0, 2)
        Me.TableLayoutPanel11.Controls.Add(Me.Label44, 0, 3)
        Me.TableLayoutPanel11.Controls.Add(Me.PlcNumInput6, 1, 2)
        Me.TableLayoutPanel11.Controls.Add(Me.PlcNumInput7, 1, 3)
        Me.TableLayoutPanel11.Controls.Add(Me.Label27, 2, 2)
        Me.TableLayoutPanel11.Controls.Add(Me.Label28, 2, 3)
        Me.TableLayoutPanel11.GrowStyle = System.Windows.Forms.TableLayoutPanelGrowStyle.FixedSize
        Me.TableLayoutPanel11.Name = "TableLayoutPanel11"
        '
        'PlcNumInput5
        '
        Me.PlcNumInput5.Addr = 11US
        Me.PlcNumInput5.AddrMaxMin = CType(-2, Short)
        resources.ApplyResources(Me.PlcNumInput5, "PlcNumInput5")
        Me.PlcNumInput5.BackColor = System.Drawing.Color.DarkBlue
        Me.PlcNumInput5.DecimalPlaces = 2
        Me.PlcNumInput5.DTType = PLCAP.DT_Type.S
        Me.PlcNumInput5.EEnabled = True
        Me.PlcNumInput5.ForeColor = System.Drawing.Color.Yellow
        Me.PlcNumInput5.Manual = False
        Me.PlcNumInput5.ManualNum = 0US
        Me.PlcNumInput5.MaxDifferent = 0R
        Me.PlcNumInput5.MaxNum = 50.0R
        Me.PlcNumInput5.MinNum = 0R
        Me.PlcNumInput5.Name = "PlcNumInput5"
        Me.PlcNumInput5.ShowMode = PLCAP.ShowModeEnum.十进制
        Me.PlcNumInput5.ShowText = ""
        Me.PlcNumInput5.TabStop = False
        Me.PlcNumInput5.Type = PLCAP.Data_Type.DT
        Me.PlcNumInput5.UserNum = PLCAP._User.操作员
        '
        'PlcNumInput4
        '
        Me.PlcNumInput4.Addr = 10US
        Me.PlcNumInput4.AddrMaxMin = CType(-2, Short)
        resources.ApplyResources(Me.PlcNumInput4, "PlcNumInput4")
        Me.PlcNumInput4.BackColor = System.Drawing.Color.DarkBlue
        Me.PlcNumInput4.DecimalPlaces = 2
        Me.PlcNumInput4.DTType = PLCAP.DT_Type.S
        Me.PlcNumInput4.EEnabled = True
        Me.PlcNumInput4.ForeColor = System.Drawing.Color.Yellow
        Me.PlcNumInput4.Manual = False
        Me.PlcNumInput4.ManualNum = 0US
        Me.PlcNumInput4.MaxDifferent = 0R
        Me.PlcNumInput4.MaxNum = 50.0R
        Me.PlcNumInput4.MinNum = 0R
        Me.PlcNumInput4.Name = "PlcNumInput4"
        Me.PlcNumInput4.ShowMode = PLCAP.ShowModeEnum.十进制
        Me.PlcNumInput4.ShowText = ""
        Me.PlcNumInput4.TabStop = False
        Me.PlcNumInput4.Type = PLCAP.Data_Type.DT
        Me.PlcNumInput4.UserNum = PLCAP._User.操作员
        '
        'PlcNumInput6
        '
        Me.PlcNumInput6.Addr = 12US
        Me.PlcNumInput6.AddrMaxMin = CType(-2, Short)
        resources.ApplyResources(Me.PlcNumInput6, "PlcNumInput6")
        Me.PlcNumInput6.BackColor = System.Drawing.Color.DarkBlue
        Me.PlcNumInput6.DecimalPlaces = 2
        Me.PlcNumInput6.DTType = PLCAP.DT_Type.S
        Me.PlcNumInput6.EEnabled = True
        Me.PlcNumInput6.ForeColor = System.Drawing.Color.Yellow
        Me.PlcNumInput6.Manual = False
        Me.PlcNumInput6.ManualNum = 0US
        Me.PlcNumInput6.MaxDifferent = 0R
        Me.PlcNumInput6.MaxNum = 50.0R
        Me.PlcNumInput6.MinNum = 0R
        Me.PlcNumInput6.Name = "PlcNumInput6"
        Me.PlcNumInput6.ShowMode = PLCAP.ShowModeEnum.十进制
        Me.PlcNumInput6.ShowText = ""
        Me.PlcNumInput6.TabStop = False
        Me.PlcNumInput6.Type = PLCAP.Data_Type.DT
        Me.PlcNumInput6.UserNum = PLCAP._User.操作员
        '
        'PlcNumInput7
        '
        Me.PlcNumInput7.Addr = 13US
        Me.PlcNumInput7.AddrMaxMin = CType(-2, Short)
        resources.ApplyResources(Me.PlcNumInput7, "PlcNumInput7")
        Me.PlcNumInput7.BackColor = System.Drawing.Color.DarkBlue
        Me.PlcNumInput7.DecimalPlaces = 2
        Me.PlcNumInput7.DTType = PLCAP.DT_Type.S
        Me.PlcNumInput7.EEnabled = True
        Me.PlcNumInput7.ForeColor = System.Drawing.Color.Yellow
        Me.PlcNumInput7.Manual = False
        Me.PlcNumInput7.ManualNum = 0US
        Me.PlcNumInput7.MaxDifferent = 0R
        Me.PlcNumInput7.MaxNum = 50.0R
        Me.PlcNumInput7.MinNum = 0R
        Me.PlcNumInput7.Name = "PlcNumInput7"
        Me.PlcNumInput7.ShowMode = PLCAP.ShowModeEnum.十进制
        Me.PlcNumInput7.ShowText = ""
        Me.PlcNumInput7.TabStop = False
        Me.PlcNumInput7.Type = PLCAP.Data_Type.DT
        Me.PlcNumInput7.UserNum = PLCAP._User.操作员
        '
        'BKForm1
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TableLayoutPanel4)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "BKForm1"
        Me.GroupBox4.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.TableLayoutPanel3.PerformLayout()
        Me.Vision.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel2.PerformLayout()
        Me.TableLayoutPanel4.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TableLayoutPanel7.ResumeLayout(False)
        Me.TableLayoutPanel7.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TableLayoutPanel8.ResumeLayout(False)
        Me.TableLayoutPanel8.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.TableLayoutPanel5.ResumeLayout(False)
        Me.TableLayoutPanel5.PerformLayout()
        Me.TabPage4.ResumeLayout(False)
        Me.TableLayoutPanel6.ResumeLayout(False)
        Me.TableLayoutPanel6.PerformLayout()
        Me.ITO.ResumeLayout(False)
        Me.TableLayoutPanel11.ResumeLayout(False)
        Me.TableLayoutPanel11.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox4 As GroupBox
    Friend WithEvents TableLayoutPanel4 As TableLayoutPanel
    Friend WithEvents Vision As GroupBox
    Friend WithEvents TableLayoutPanel2 As TableLayoutPanel
    Friend WithEvents Label32 As Label
    Friend WithEvents Label31 As Label
    Friend WithEvents PlcNumInput4 As PLCNumInput
    Friend WithEvents Label41 As Label
    Friend WithEvents Label42 As Label
    Friend WithEvents PlcNumInput5 As PLCNumInput
    Friend WithEvents Label43 As Label
    Friend WithEvents PlcNumInput6 As PLCNumInput
    Friend WithEvents Label27 As Label
    Friend WithEvents Label44 As Label
    Friend WithEvents PlcNumInput7 As PLCNumInput
    Friend WithEvents Label28 As Label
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
    Friend WithEvents Label47 As Label
    Friend WithEvents PlcNumInput20 As PLCNumInput
    Friend WithEvents Label46 As Label
    Friend WithEvents ITO As GroupBox
    Friend WithEvents TableLayoutPanel11 As TableLayoutPanel
    Friend WithEvents TableLayoutPanel5 As TableLayoutPanel
    Friend WithEvents Label13 As Label
    Friend WithEvents Label14 As Label
    Friend WithEvents XL2 As PLCNumInput
    Friend WithEvents Label15 As Label
    Friend WithEvents Label16 As Label
    Friend WithEvents YL1 As PLCNumInput
    Friend WithEvents Label19 As Label
    Friend WithEvents XL1 As PLCNumInput
    Friend WithEvents Label20 As Label
    Friend WithEvents Label21 As Label
    Friend WithEvents Label22 As Label
    Friend WithEvents YL2 As PLCNumInput
    Friend WithEvents TableLayoutPanel6 As TableLayoutPanel
    Friend WithEvents Label23 As Label
    Friend WithEvents Label24 As Label
    Friend WithEvents XR2 As PLCNumInput
    Friend WithEvents Label25 As Label
    Friend WithEvents Label26 As Label
    Friend WithEvents YR1 As PLCNumInput
    Friend WithEvents Label29 As Label
    Friend WithEvents XR1 As PLCNumInput
    Friend WithEvents Label30 As Label
    Friend WithEvents Label33 As Label
    Friend WithEvents Label34 As Label
    Friend WithEvents YR2 As PLCNumInput
    Friend WithEvents TableLayoutPanel8 As TableLayoutPanel
    Friend WithEvents Label49 As Label
    Friend WithEvents Label50 As Label
    Friend WithEvents XD2 As PLCNumInput
    Friend WithEvents Label51 As Label
    Friend WithEvents Label52 As Label
    Friend WithEvents YD1 As PLCNumInput
    Friend WithEvents Label53 As Label
    Friend WithEvents XD1 As PLCNumInput
    Friend WithEvents Label54 As Label
    Friend WithEvents Label55 As Label
    Friend WithEvents Label56 As Label
    Friend WithEvents YD2 As PLCNumInput
    Friend WithEvents TableLayoutPanel7 As TableLayoutPanel
    Friend WithEvents Label35 As Label
    Friend WithEvents Label36 As Label
    Friend WithEvents XU2 As PLCNumInput
    Friend WithEvents Label37 As Label
    Friend WithEvents Label38 As Label
    Friend WithEvents YU1 As PLCNumInput
    Friend WithEvents Label39 As Label
    Friend WithEvents XU1 As PLCNumInput
    Friend WithEvents Label40 As Label
    Friend WithEvents Label45 As Label
    Friend WithEvents Label48 As Label
    Friend WithEvents YU2 As PLCNumInput
    Friend WithEvents Label5 As Label
    Friend WithEvents PlcComboBox2 As PLCComboBox
    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents TabPage2 As TabPage
    Friend WithEvents TabPage3 As TabPage
    Friend WithEvents TabPage4 As TabPage
    Friend WithEvents Label3 As Label
    Friend WithEvents PlcComboBox1 As PLCComboBox
End Class
