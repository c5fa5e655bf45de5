Partial Class BKForm
    Inherits PLCForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BKForm))
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label47 = New System.Windows.Forms.Label()
        Me.PlcNumInput20 = New PLCNumInput()
        Me.Label46 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.PlcNumInput3 = New PLCNumInput()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.PlcNumInput2 = New PLCNumInput()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.PlcNumInput1 = New PLCNumInput()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.IC = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel5 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label55 = New System.Windows.Forms.Label()
        Me.PlcComboBox2 = New PLCComboBox()
        Me.Label49 = New System.Windows.Forms.Label()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel6 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.PlcNumInput9 = New PLCNumInput()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.PlcNumInput10 = New PLCNumInput()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.PlcNumInput12 = New PLCNumInput()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.PlcNumInput11 = New PLCNumInput()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.PlcNumInput8 = New PLCNumInput()
        Me.MyComboBox1 = New MyComboBox()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel7 = New System.Windows.Forms.TableLayoutPanel()
        Me.PlcNumInput15 = New PLCNumInput()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.PlcNumInput13 = New PLCNumInput()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.PlcNumInput14 = New PLCNumInput()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Vision = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.X2 = New PLCNumInput()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Y1 = New PLCNumInput()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.X1 = New PLCNumInput()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Y2 = New PLCNumInput()
        Me.TableLayoutPanel4 = New System.Windows.Forms.TableLayoutPanel()
        Me.ITO = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel11 = New System.Windows.Forms.TableLayoutPanel()
        Me.PlcNumInput5 = New PLCNumInput()
        Me.PlcNumInput7 = New PLCNumInput()
        Me.PlcNumInput4 = New PLCNumInput()
        Me.PlcNumInput6 = New PLCNumInput()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.银胶 = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel8 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label54 = New System.Windows.Forms.Label()
        Me.Label51 = New System.Windows.Forms.Label()
        Me.Label48 = New System.Windows.Forms.Label()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel9 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.PlcNumInput18 = New PLCNumInput()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.PlcNumInput19 = New PLCNumInput()
        Me.Label45 = New System.Windows.Forms.Label()
        Me.PlcNumInput16 = New PLCNumInput()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.MyComboBox3 = New MyComboBox()
        Me.PlcComboBox1 = New PLCComboBox()
        Me.FPC = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel10 = New System.Windows.Forms.TableLayoutPanel()
        Me.PlcComboBox5 = New PLCComboBox()
        Me.Label56 = New System.Windows.Forms.Label()
        Me.Label50 = New System.Windows.Forms.Label()
        Me.PlcNumInput17 = New PLCNumInput()
        Me.Label53 = New System.Windows.Forms.Label()
        Me.PlcNumInput21 = New PLCNumInput()
        Me.Label52 = New System.Windows.Forms.Label()
        Me.MyComboBox2 = New MyComboBox()
        Me.TableLayoutPanel12 = New System.Windows.Forms.TableLayoutPanel()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBox4.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.TableLayoutPanel3.SuspendLayout()
        Me.IC.SuspendLayout()
        Me.TableLayoutPanel5.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.TableLayoutPanel6.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.TableLayoutPanel7.SuspendLayout()
        Me.Vision.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.TableLayoutPanel4.SuspendLayout()
        Me.ITO.SuspendLayout()
        Me.TableLayoutPanel11.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.银胶.SuspendLayout()
        Me.TableLayoutPanel8.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.TableLayoutPanel9.SuspendLayout()
        Me.FPC.SuspendLayout()
        Me.TableLayoutPanel10.SuspendLayout()
        Me.TableLayoutPanel12.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox4
        '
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
        Me.PlcNumInput20.Addr = 5
        resources.ApplyResources(Me.PlcNumInput20, "PlcNumInput20")
        Me.PlcNumInput20.BackColor = System.Drawing.Color.DarkBlue
        Me.PlcNumInput20.DecimalPlaces = 2
        Me.PlcNumInput20.DTType = Module1.DT_Type.S
        Me.PlcNumInput20.EEnabled = True
        Me.PlcNumInput20.ForeColor = System.Drawing.Color.Yellow
        Me.PlcNumInput20.Manual = False
        Me.PlcNumInput20.ManualNum = 0
        Me.PlcNumInput20.MaxDifferent = 0.0R
        Me.PlcNumInput20.MaxNum = 3.0R
        Me.PlcNumInput20.MinNum = 0.0R
        Me.PlcNumInput20.Name = "PlcNumInput20"
        Me.PlcNumInput20.ShowMode = Module1.ShowModeEnum.十进制
        Me.PlcNumInput20.TabStop = False
        Me.ToolTip1.SetToolTip(Me.PlcNumInput20, resources.GetString("PlcNumInput20.ToolTip"))
        Me.PlcNumInput20.Type = Module1.Data_Type.DT
        Me.PlcNumInput20.UserNum = Module1._User.操作员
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
        Me.PlcNumInput3.Addr = 4
        resources.ApplyResources(Me.PlcNumInput3, "PlcNumInput3")
        Me.PlcNumInput3.BackColor = System.Drawing.Color.DarkBlue
        Me.PlcNumInput3.DecimalPlaces = 2
        Me.PlcNumInput3.DTType = Module1.DT_Type.S
        Me.PlcNumInput3.EEnabled = True
        Me.PlcNumInput3.ForeColor = System.Drawing.Color.Yellow
        Me.PlcNumInput3.Manual = False
        Me.PlcNumInput3.ManualNum = 0
        Me.PlcNumInput3.MaxDifferent = 0.0R
        Me.PlcNumInput3.MaxNum = 3.0R
        Me.PlcNumInput3.MinNum = 0.0R
        Me.PlcNumInput3.Name = "PlcNumInput3"
        Me.PlcNumInput3.ShowMode = Module1.ShowModeEnum.十进制
        Me.PlcNumInput3.TabStop = False
        Me.ToolTip1.SetToolTip(Me.PlcNumInput3, resources.GetString("PlcNumInput3.ToolTip"))
        Me.PlcNumInput3.Type = Module1.Data_Type.DT
        Me.PlcNumInput3.UserNum = Module1._User.操作员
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
        Me.PlcNumInput2.Addr = 2
        resources.ApplyResources(Me.PlcNumInput2, "PlcNumInput2")
        Me.PlcNumInput2.BackColor = System.Drawing.Color.DarkBlue
        Me.PlcNumInput2.DecimalPlaces = 2
        Me.PlcNumInput2.DTType = Module1.DT_Type.L
        Me.PlcNumInput2.EEnabled = True
        Me.PlcNumInput2.ForeColor = System.Drawing.Color.Yellow
        Me.PlcNumInput2.Manual = False
        Me.PlcNumInput2.ManualNum = 0
        Me.PlcNumInput2.MaxDifferent = 0.0R
        Me.PlcNumInput2.MaxNum = 200.0R
        Me.PlcNumInput2.MinNum = 1.0R
        Me.PlcNumInput2.Name = "PlcNumInput2"
        Me.PlcNumInput2.ShowMode = Module1.ShowModeEnum.十进制
        Me.PlcNumInput2.TabStop = False
        Me.ToolTip1.SetToolTip(Me.PlcNumInput2, resources.GetString("PlcNumInput2.ToolTip"))
        Me.PlcNumInput2.Type = Module1.Data_Type.DT
        Me.PlcNumInput2.UserNum = Module1._User.操作员
        '
        'Label9
        '
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.Name = "Label9"
        '
        'PlcNumInput1
        '
        Me.PlcNumInput1.Addr = 0
        resources.ApplyResources(Me.PlcNumInput1, "PlcNumInput1")
        Me.PlcNumInput1.BackColor = System.Drawing.Color.DarkBlue
        Me.PlcNumInput1.DecimalPlaces = 2
        Me.PlcNumInput1.DTType = Module1.DT_Type.L
        Me.PlcNumInput1.EEnabled = True
        Me.PlcNumInput1.ForeColor = System.Drawing.Color.Yellow
        Me.PlcNumInput1.Manual = False
        Me.PlcNumInput1.ManualNum = 0
        Me.PlcNumInput1.MaxDifferent = 0.0R
        Me.PlcNumInput1.MaxNum = 200.0R
        Me.PlcNumInput1.MinNum = 1.0R
        Me.PlcNumInput1.Name = "PlcNumInput1"
        Me.PlcNumInput1.ShowMode = Module1.ShowModeEnum.十进制
        Me.PlcNumInput1.TabStop = False
        Me.ToolTip1.SetToolTip(Me.PlcNumInput1, resources.GetString("PlcNumInput1.ToolTip"))
        Me.PlcNumInput1.Type = Module1.Data_Type.DT
        Me.PlcNumInput1.UserNum = Module1._User.操作员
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
        'IC
        '
        Me.IC.Controls.Add(Me.TableLayoutPanel5)
        resources.ApplyResources(Me.IC, "IC")
        Me.IC.Name = "IC"
        Me.TableLayoutPanel4.SetRowSpan(Me.IC, 2)
        Me.IC.TabStop = False
        '
        'TableLayoutPanel5
        '
        resources.ApplyResources(Me.TableLayoutPanel5, "TableLayoutPanel5")
        Me.TableLayoutPanel5.Controls.Add(Me.Label55, 0, 0)
        Me.TableLayoutPanel5.Controls.Add(Me.PlcComboBox2, 1, 0)
        Me.TableLayoutPanel5.Controls.Add(Me.Label49, 2, 1)
        Me.TableLayoutPanel5.Controls.Add(Me.GroupBox6, 0, 3)
        Me.TableLayoutPanel5.Controls.Add(Me.Label40, 0, 1)
        Me.TableLayoutPanel5.Controls.Add(Me.PlcNumInput8, 1, 1)
        Me.TableLayoutPanel5.Controls.Add(Me.MyComboBox1, 1, 2)
        Me.TableLayoutPanel5.Controls.Add(Me.Label39, 0, 2)
        Me.TableLayoutPanel5.GrowStyle = System.Windows.Forms.TableLayoutPanelGrowStyle.FixedSize
        Me.TableLayoutPanel5.Name = "TableLayoutPanel5"
        '
        'Label55
        '
        resources.ApplyResources(Me.Label55, "Label55")
        Me.Label55.Name = "Label55"
        '
        'PlcComboBox2
        '
        Me.PlcComboBox2.Addr = 98
        resources.ApplyResources(Me.PlcComboBox2, "PlcComboBox2")
        Me.PlcComboBox2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.PlcComboBox2.DTType = Module1.DT_Type.U
        Me.PlcComboBox2.EEnabled = True
        Me.PlcComboBox2.FormattingEnabled = True
        Me.PlcComboBox2.Items.AddRange(New Object() {resources.GetString("PlcComboBox2.Items"), resources.GetString("PlcComboBox2.Items1")})
        Me.PlcComboBox2.Manual = False
        Me.PlcComboBox2.ManualNum = 0
        Me.PlcComboBox2.Name = "PlcComboBox2"
        Me.PlcComboBox2.TabStop = False
        Me.ToolTip1.SetToolTip(Me.PlcComboBox2, resources.GetString("PlcComboBox2.ToolTip"))
        Me.PlcComboBox2.Type = Module1.Data_Type.DT
        Me.PlcComboBox2.UserNum = Module1._User.操作员
        '
        'Label49
        '
        resources.ApplyResources(Me.Label49, "Label49")
        Me.Label49.Name = "Label49"
        '
        'GroupBox6
        '
        Me.TableLayoutPanel5.SetColumnSpan(Me.GroupBox6, 3)
        Me.GroupBox6.Controls.Add(Me.TableLayoutPanel6)
        resources.ApplyResources(Me.GroupBox6, "GroupBox6")
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.TabStop = False
        '
        'TableLayoutPanel6
        '
        resources.ApplyResources(Me.TableLayoutPanel6, "TableLayoutPanel6")
        Me.TableLayoutPanel6.Controls.Add(Me.Label29, 0, 0)
        Me.TableLayoutPanel6.Controls.Add(Me.PlcNumInput9, 1, 0)
        Me.TableLayoutPanel6.Controls.Add(Me.Label30, 2, 0)
        Me.TableLayoutPanel6.Controls.Add(Me.Label33, 0, 1)
        Me.TableLayoutPanel6.Controls.Add(Me.PlcNumInput10, 1, 1)
        Me.TableLayoutPanel6.Controls.Add(Me.Label34, 2, 3)
        Me.TableLayoutPanel6.Controls.Add(Me.PlcNumInput12, 1, 3)
        Me.TableLayoutPanel6.Controls.Add(Me.Label35, 0, 3)
        Me.TableLayoutPanel6.Controls.Add(Me.Label36, 2, 1)
        Me.TableLayoutPanel6.Controls.Add(Me.Label37, 0, 2)
        Me.TableLayoutPanel6.Controls.Add(Me.PlcNumInput11, 1, 2)
        Me.TableLayoutPanel6.Controls.Add(Me.Label38, 2, 2)
        Me.TableLayoutPanel6.GrowStyle = System.Windows.Forms.TableLayoutPanelGrowStyle.FixedSize
        Me.TableLayoutPanel6.Name = "TableLayoutPanel6"
        '
        'Label29
        '
        resources.ApplyResources(Me.Label29, "Label29")
        Me.Label29.Name = "Label29"
        '
        'PlcNumInput9
        '
        Me.PlcNumInput9.Addr = 15
        resources.ApplyResources(Me.PlcNumInput9, "PlcNumInput9")
        Me.PlcNumInput9.BackColor = System.Drawing.Color.DarkBlue
        Me.PlcNumInput9.DecimalPlaces = 2
        Me.PlcNumInput9.DTType = Module1.DT_Type.S
        Me.PlcNumInput9.EEnabled = True
        Me.PlcNumInput9.ForeColor = System.Drawing.Color.Yellow
        Me.PlcNumInput9.Manual = False
        Me.PlcNumInput9.ManualNum = 0
        Me.PlcNumInput9.MaxDifferent = 0.0R
        Me.PlcNumInput9.MaxNum = 65.0R
        Me.PlcNumInput9.MinNum = -65.0R
        Me.PlcNumInput9.Name = "PlcNumInput9"
        Me.PlcNumInput9.ShowMode = Module1.ShowModeEnum.十进制
        Me.PlcNumInput9.TabStop = False
        Me.ToolTip1.SetToolTip(Me.PlcNumInput9, resources.GetString("PlcNumInput9.ToolTip"))
        Me.PlcNumInput9.Type = Module1.Data_Type.DT
        Me.PlcNumInput9.UserNum = Module1._User.操作员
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
        'PlcNumInput10
        '
        Me.PlcNumInput10.Addr = 16
        resources.ApplyResources(Me.PlcNumInput10, "PlcNumInput10")
        Me.PlcNumInput10.BackColor = System.Drawing.Color.DarkBlue
        Me.PlcNumInput10.DecimalPlaces = 2
        Me.PlcNumInput10.DTType = Module1.DT_Type.S
        Me.PlcNumInput10.EEnabled = True
        Me.PlcNumInput10.ForeColor = System.Drawing.Color.Yellow
        Me.PlcNumInput10.Manual = False
        Me.PlcNumInput10.ManualNum = 0
        Me.PlcNumInput10.MaxDifferent = 0.0R
        Me.PlcNumInput10.MaxNum = 130.0R
        Me.PlcNumInput10.MinNum = 0.0R
        Me.PlcNumInput10.Name = "PlcNumInput10"
        Me.PlcNumInput10.ShowMode = Module1.ShowModeEnum.十进制
        Me.PlcNumInput10.TabStop = False
        Me.ToolTip1.SetToolTip(Me.PlcNumInput10, resources.GetString("PlcNumInput10.ToolTip"))
        Me.PlcNumInput10.Type = Module1.Data_Type.DT
        Me.PlcNumInput10.UserNum = Module1._User.操作员
        '
        'Label34
        '
        resources.ApplyResources(Me.Label34, "Label34")
        Me.Label34.Name = "Label34"
        '
        'PlcNumInput12
        '
        Me.PlcNumInput12.Addr = 18
        resources.ApplyResources(Me.PlcNumInput12, "PlcNumInput12")
        Me.PlcNumInput12.BackColor = System.Drawing.Color.DarkBlue
        Me.PlcNumInput12.DecimalPlaces = 2
        Me.PlcNumInput12.DTType = Module1.DT_Type.S
        Me.PlcNumInput12.EEnabled = True
        Me.PlcNumInput12.ForeColor = System.Drawing.Color.Yellow
        Me.PlcNumInput12.Manual = False
        Me.PlcNumInput12.ManualNum = 0
        Me.PlcNumInput12.MaxDifferent = 0.0R
        Me.PlcNumInput12.MaxNum = 100.0R
        Me.PlcNumInput12.MinNum = 0.0R
        Me.PlcNumInput12.Name = "PlcNumInput12"
        Me.PlcNumInput12.ShowMode = Module1.ShowModeEnum.十进制
        Me.PlcNumInput12.TabStop = False
        Me.ToolTip1.SetToolTip(Me.PlcNumInput12, resources.GetString("PlcNumInput12.ToolTip"))
        Me.PlcNumInput12.Type = Module1.Data_Type.DT
        Me.PlcNumInput12.UserNum = Module1._User.操作员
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
        'Label37
        '
        resources.ApplyResources(Me.Label37, "Label37")
        Me.Label37.Name = "Label37"
        '
        'PlcNumInput11
        '
        Me.PlcNumInput11.Addr = 17
        resources.ApplyResources(Me.PlcNumInput11, "PlcNumInput11")
        Me.PlcNumInput11.BackColor = System.Drawing.Color.DarkBlue
        Me.PlcNumInput11.DecimalPlaces = 2
        Me.PlcNumInput11.DTType = Module1.DT_Type.S
        Me.PlcNumInput11.EEnabled = True
        Me.PlcNumInput11.ForeColor = System.Drawing.Color.Yellow
        Me.PlcNumInput11.Manual = False
        Me.PlcNumInput11.ManualNum = 0
        Me.PlcNumInput11.MaxDifferent = 0.0R
        Me.PlcNumInput11.MaxNum = 100.0R
        Me.PlcNumInput11.MinNum = 0.0R
        Me.PlcNumInput11.Name = "PlcNumInput11"
        Me.PlcNumInput11.ShowMode = Module1.ShowModeEnum.十进制
        Me.PlcNumInput11.TabStop = False
        Me.ToolTip1.SetToolTip(Me.PlcNumInput11, resources.GetString("PlcNumInput11.ToolTip"))
        Me.PlcNumInput11.Type = Module1.Data_Type.DT
        Me.PlcNumInput11.UserNum = Module1._User.操作员
        '
        'Label38
        '
        resources.ApplyResources(Me.Label38, "Label38")
        Me.Label38.Name = "Label38"
        '
        'Label40
        '
        resources.ApplyResources(Me.Label40, "Label40")
        Me.Label40.Name = "Label40"
        '
        'PlcNumInput8
        '
        Me.PlcNumInput8.Addr = 14
        resources.ApplyResources(Me.PlcNumInput8, "PlcNumInput8")
        Me.PlcNumInput8.BackColor = System.Drawing.Color.DarkBlue
        Me.PlcNumInput8.DecimalPlaces = 0
        Me.PlcNumInput8.DTType = Module1.DT_Type.S
        Me.PlcNumInput8.EEnabled = True
        Me.PlcNumInput8.ForeColor = System.Drawing.Color.Yellow
        Me.PlcNumInput8.Manual = False
        Me.PlcNumInput8.ManualNum = 0
        Me.PlcNumInput8.MaxDifferent = 0.0R
        Me.PlcNumInput8.MaxNum = 10.0R
        Me.PlcNumInput8.MinNum = 0.0R
        Me.PlcNumInput8.Name = "PlcNumInput8"
        Me.PlcNumInput8.ShowMode = Module1.ShowModeEnum.十进制
        Me.PlcNumInput8.TabStop = False
        Me.ToolTip1.SetToolTip(Me.PlcNumInput8, resources.GetString("PlcNumInput8.ToolTip"))
        Me.PlcNumInput8.Type = Module1.Data_Type.DT
        Me.PlcNumInput8.UserNum = Module1._User.操作员
        '
        'MyComboBox1
        '
        resources.ApplyResources(Me.MyComboBox1, "MyComboBox1")
        Me.MyComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.MyComboBox1.EEnabled = True
        Me.MyComboBox1.FormattingEnabled = True
        Me.MyComboBox1.Manual = False
        Me.MyComboBox1.ManualNum = 0
        Me.MyComboBox1.Name = "MyComboBox1"
        Me.MyComboBox1.TabStop = False
        Me.MyComboBox1.UserNum = Module1._User.操作员
        '
        'Label39
        '
        resources.ApplyResources(Me.Label39, "Label39")
        Me.Label39.Name = "Label39"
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
        'GroupBox7
        '
        Me.TableLayoutPanel10.SetColumnSpan(Me.GroupBox7, 3)
        Me.GroupBox7.Controls.Add(Me.TableLayoutPanel7)
        resources.ApplyResources(Me.GroupBox7, "GroupBox7")
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.TabStop = False
        '
        'TableLayoutPanel7
        '
        resources.ApplyResources(Me.TableLayoutPanel7, "TableLayoutPanel7")
        Me.TableLayoutPanel7.Controls.Add(Me.PlcNumInput15, 1, 2)
        Me.TableLayoutPanel7.Controls.Add(Me.Label13, 0, 0)
        Me.TableLayoutPanel7.Controls.Add(Me.PlcNumInput13, 1, 0)
        Me.TableLayoutPanel7.Controls.Add(Me.Label14, 2, 0)
        Me.TableLayoutPanel7.Controls.Add(Me.PlcNumInput14, 1, 1)
        Me.TableLayoutPanel7.Controls.Add(Me.Label16, 2, 1)
        Me.TableLayoutPanel7.Controls.Add(Me.Label15, 2, 2)
        Me.TableLayoutPanel7.Controls.Add(Me.Label23, 0, 2)
        Me.TableLayoutPanel7.Controls.Add(Me.Label21, 0, 1)
        Me.TableLayoutPanel7.GrowStyle = System.Windows.Forms.TableLayoutPanelGrowStyle.FixedSize
        Me.TableLayoutPanel7.Name = "TableLayoutPanel7"
        '
        'PlcNumInput15
        '
        Me.PlcNumInput15.Addr = 58
        resources.ApplyResources(Me.PlcNumInput15, "PlcNumInput15")
        Me.PlcNumInput15.BackColor = System.Drawing.Color.DarkBlue
        Me.PlcNumInput15.DecimalPlaces = 2
        Me.PlcNumInput15.DTType = Module1.DT_Type.S
        Me.PlcNumInput15.EEnabled = True
        Me.PlcNumInput15.ForeColor = System.Drawing.Color.Yellow
        Me.PlcNumInput15.Manual = False
        Me.PlcNumInput15.ManualNum = 0
        Me.PlcNumInput15.MaxDifferent = 0.0R
        Me.PlcNumInput15.MaxNum = 100.0R
        Me.PlcNumInput15.MinNum = 0.0R
        Me.PlcNumInput15.Name = "PlcNumInput15"
        Me.PlcNumInput15.ShowMode = Module1.ShowModeEnum.十进制
        Me.PlcNumInput15.TabStop = False
        Me.ToolTip1.SetToolTip(Me.PlcNumInput15, resources.GetString("PlcNumInput15.ToolTip"))
        Me.PlcNumInput15.Type = Module1.Data_Type.DT
        Me.PlcNumInput15.UserNum = Module1._User.操作员
        '
        'Label13
        '
        resources.ApplyResources(Me.Label13, "Label13")
        Me.Label13.Name = "Label13"
        '
        'PlcNumInput13
        '
        Me.PlcNumInput13.Addr = 56
        resources.ApplyResources(Me.PlcNumInput13, "PlcNumInput13")
        Me.PlcNumInput13.BackColor = System.Drawing.Color.DarkBlue
        Me.PlcNumInput13.DecimalPlaces = 2
        Me.PlcNumInput13.DTType = Module1.DT_Type.S
        Me.PlcNumInput13.EEnabled = True
        Me.PlcNumInput13.ForeColor = System.Drawing.Color.Yellow
        Me.PlcNumInput13.Manual = False
        Me.PlcNumInput13.ManualNum = 0
        Me.PlcNumInput13.MaxDifferent = 0.0R
        Me.PlcNumInput13.MaxNum = 65.0R
        Me.PlcNumInput13.MinNum = -65.0R
        Me.PlcNumInput13.Name = "PlcNumInput13"
        Me.PlcNumInput13.ShowMode = Module1.ShowModeEnum.十进制
        Me.PlcNumInput13.TabStop = False
        Me.ToolTip1.SetToolTip(Me.PlcNumInput13, resources.GetString("PlcNumInput13.ToolTip"))
        Me.PlcNumInput13.Type = Module1.Data_Type.DT
        Me.PlcNumInput13.UserNum = Module1._User.操作员
        '
        'Label14
        '
        resources.ApplyResources(Me.Label14, "Label14")
        Me.Label14.Name = "Label14"
        '
        'PlcNumInput14
        '
        Me.PlcNumInput14.Addr = 57
        resources.ApplyResources(Me.PlcNumInput14, "PlcNumInput14")
        Me.PlcNumInput14.BackColor = System.Drawing.Color.DarkBlue
        Me.PlcNumInput14.DecimalPlaces = 2
        Me.PlcNumInput14.DTType = Module1.DT_Type.S
        Me.PlcNumInput14.EEnabled = True
        Me.PlcNumInput14.ForeColor = System.Drawing.Color.Yellow
        Me.PlcNumInput14.Manual = False
        Me.PlcNumInput14.ManualNum = 0
        Me.PlcNumInput14.MaxDifferent = 0.0R
        Me.PlcNumInput14.MaxNum = 100.0R
        Me.PlcNumInput14.MinNum = 0.0R
        Me.PlcNumInput14.Name = "PlcNumInput14"
        Me.PlcNumInput14.ShowMode = Module1.ShowModeEnum.十进制
        Me.PlcNumInput14.TabStop = False
        Me.ToolTip1.SetToolTip(Me.PlcNumInput14, resources.GetString("PlcNumInput14.ToolTip"))
        Me.PlcNumInput14.Type = Module1.Data_Type.DT
        Me.PlcNumInput14.UserNum = Module1._User.操作员
        '
        'Label16
        '
        resources.ApplyResources(Me.Label16, "Label16")
        Me.Label16.Name = "Label16"
        '
        'Label15
        '
        resources.ApplyResources(Me.Label15, "Label15")
        Me.Label15.Name = "Label15"
        '
        'Label23
        '
        resources.ApplyResources(Me.Label23, "Label23")
        Me.Label23.Name = "Label23"
        '
        'Label21
        '
        resources.ApplyResources(Me.Label21, "Label21")
        Me.Label21.Name = "Label21"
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
        'Label19
        '
        resources.ApplyResources(Me.Label19, "Label19")
        Me.Label19.Name = "Label19"
        '
        'Label20
        '
        resources.ApplyResources(Me.Label20, "Label20")
        Me.Label20.Name = "Label20"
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
        Me.TableLayoutPanel2.Controls.Add(Me.Label11, 2, 3)
        Me.TableLayoutPanel2.Controls.Add(Me.Label10, 2, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.X2, 1, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.Label3, 0, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.Label5, 2, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.Y1, 1, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.Label6, 2, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.X1, 1, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.Label7, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.Label8, 0, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.Label4, 0, 3)
        Me.TableLayoutPanel2.Controls.Add(Me.Y2, 1, 3)
        Me.TableLayoutPanel2.GrowStyle = System.Windows.Forms.TableLayoutPanelGrowStyle.FixedSize
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        '
        'Label11
        '
        resources.ApplyResources(Me.Label11, "Label11")
        Me.Label11.Name = "Label11"
        '
        'Label10
        '
        resources.ApplyResources(Me.Label10, "Label10")
        Me.Label10.Name = "Label10"
        '
        'X2
        '
        Me.X2.Addr = 8
        resources.ApplyResources(Me.X2, "X2")
        Me.X2.BackColor = System.Drawing.Color.DarkBlue
        Me.X2.DecimalPlaces = 2
        Me.X2.DTType = Module1.DT_Type.S
        Me.X2.EEnabled = True
        Me.X2.ForeColor = System.Drawing.Color.Yellow
        Me.X2.Manual = False
        Me.X2.ManualNum = 0
        Me.X2.MaxDifferent = 0.0R
        Me.X2.MaxNum = 100.0R
        Me.X2.MinNum = -100.0R
        Me.X2.Name = "X2"
        Me.X2.ShowMode = Module1.ShowModeEnum.十进制
        Me.X2.TabStop = False
        Me.ToolTip1.SetToolTip(Me.X2, resources.GetString("X2.ToolTip"))
        Me.X2.Type = Module1.Data_Type.DT
        Me.X2.UserNum = Module1._User.操作员
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'Y1
        '
        Me.Y1.Addr = 7
        resources.ApplyResources(Me.Y1, "Y1")
        Me.Y1.BackColor = System.Drawing.Color.DarkBlue
        Me.Y1.DecimalPlaces = 2
        Me.Y1.DTType = Module1.DT_Type.S
        Me.Y1.EEnabled = True
        Me.Y1.ForeColor = System.Drawing.Color.Yellow
        Me.Y1.Manual = False
        Me.Y1.ManualNum = 0
        Me.Y1.MaxDifferent = 0.0R
        Me.Y1.MaxNum = 200.0R
        Me.Y1.MinNum = 0.0R
        Me.Y1.Name = "Y1"
        Me.Y1.ShowMode = Module1.ShowModeEnum.十进制
        Me.Y1.TabStop = False
        Me.ToolTip1.SetToolTip(Me.Y1, resources.GetString("Y1.ToolTip"))
        Me.Y1.Type = Module1.Data_Type.DT
        Me.Y1.UserNum = Module1._User.操作员
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        '
        'X1
        '
        Me.X1.Addr = 6
        resources.ApplyResources(Me.X1, "X1")
        Me.X1.BackColor = System.Drawing.Color.DarkBlue
        Me.X1.DecimalPlaces = 2
        Me.X1.DTType = Module1.DT_Type.S
        Me.X1.EEnabled = True
        Me.X1.ForeColor = System.Drawing.Color.Yellow
        Me.X1.Manual = False
        Me.X1.ManualNum = 0
        Me.X1.MaxDifferent = 0.0R
        Me.X1.MaxNum = 100.0R
        Me.X1.MinNum = -100.0R
        Me.X1.Name = "X1"
        Me.X1.ShowMode = Module1.ShowModeEnum.十进制
        Me.X1.TabStop = False
        Me.ToolTip1.SetToolTip(Me.X1, resources.GetString("X1.ToolTip"))
        Me.X1.Type = Module1.Data_Type.DT
        Me.X1.UserNum = Module1._User.操作员
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Name = "Label7"
        '
        'Label8
        '
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.Name = "Label8"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'Y2
        '
        Me.Y2.Addr = 9
        resources.ApplyResources(Me.Y2, "Y2")
        Me.Y2.BackColor = System.Drawing.Color.DarkBlue
        Me.Y2.DecimalPlaces = 2
        Me.Y2.DTType = Module1.DT_Type.S
        Me.Y2.EEnabled = True
        Me.Y2.ForeColor = System.Drawing.Color.Yellow
        Me.Y2.Manual = False
        Me.Y2.ManualNum = 0
        Me.Y2.MaxDifferent = 0.0R
        Me.Y2.MaxNum = 200.0R
        Me.Y2.MinNum = 0.0R
        Me.Y2.Name = "Y2"
        Me.Y2.ShowMode = Module1.ShowModeEnum.十进制
        Me.Y2.TabStop = False
        Me.ToolTip1.SetToolTip(Me.Y2, resources.GetString("Y2.ToolTip"))
        Me.Y2.Type = Module1.Data_Type.DT
        Me.Y2.UserNum = Module1._User.操作员
        '
        'TableLayoutPanel4
        '
        resources.ApplyResources(Me.TableLayoutPanel4, "TableLayoutPanel4")
        Me.TableLayoutPanel4.Controls.Add(Me.ITO, 2, 0)
        Me.TableLayoutPanel4.Controls.Add(Me.IC, 2, 1)
        Me.TableLayoutPanel4.Controls.Add(Me.TableLayoutPanel1, 1, 0)
        Me.TableLayoutPanel4.Controls.Add(Me.FPC, 3, 1)
        Me.TableLayoutPanel4.Controls.Add(Me.TableLayoutPanel12, 0, 0)
        Me.TableLayoutPanel4.Name = "TableLayoutPanel4"
        '
        'ITO
        '
        Me.TableLayoutPanel4.SetColumnSpan(Me.ITO, 2)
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
        Me.TableLayoutPanel11.Controls.Add(Me.Label44, 3, 1)
        Me.TableLayoutPanel11.Controls.Add(Me.PlcNumInput7, 4, 1)
        Me.TableLayoutPanel11.Controls.Add(Me.Label28, 5, 1)
        Me.TableLayoutPanel11.Controls.Add(Me.PlcNumInput4, 1, 0)
        Me.TableLayoutPanel11.Controls.Add(Me.Label43, 3, 0)
        Me.TableLayoutPanel11.Controls.Add(Me.PlcNumInput6, 4, 0)
        Me.TableLayoutPanel11.Controls.Add(Me.Label27, 5, 0)
        Me.TableLayoutPanel11.GrowStyle = System.Windows.Forms.TableLayoutPanelGrowStyle.FixedSize
        Me.TableLayoutPanel11.Name = "TableLayoutPanel11"
        '
        'PlcNumInput5
        '
        Me.PlcNumInput5.Addr = 11
        resources.ApplyResources(Me.PlcNumInput5, "PlcNumInput5")
        Me.PlcNumInput5.BackColor = System.Drawing.Color.DarkBlue
        Me.PlcNumInput5.DecimalPlaces = 2
        Me.PlcNumInput5.DTType = Module1.DT_Type.S
        Me.PlcNumInput5.EEnabled = True
        Me.PlcNumInput5.ForeColor = System.Drawing.Color.Yellow
        Me.PlcNumInput5.Manual = False
        Me.PlcNumInput5.ManualNum = 0
        Me.PlcNumInput5.MaxDifferent = 0.0R
        Me.PlcNumInput5.MaxNum = 50.0R
        Me.PlcNumInput5.MinNum = 0.0R
        Me.PlcNumInput5.Name = "PlcNumInput5"
        Me.PlcNumInput5.ShowMode = Module1.ShowModeEnum.十进制
        Me.PlcNumInput5.TabStop = False
        Me.ToolTip1.SetToolTip(Me.PlcNumInput5, resources.GetString("PlcNumInput5.ToolTip"))
        Me.PlcNumInput5.Type = Module1.Data_Type.DT
        Me.PlcNumInput5.UserNum = Module1._User.操作员
        '
        'PlcNumInput7
        '
        Me.PlcNumInput7.Addr = 13
        resources.ApplyResources(Me.PlcNumInput7, "PlcNumInput7")
        Me.PlcNumInput7.BackColor = System.Drawing.Color.DarkBlue
        Me.PlcNumInput7.DecimalPlaces = 2
        Me.PlcNumInput7.DTType = Module1.DT_Type.S
        Me.PlcNumInput7.EEnabled = True
        Me.PlcNumInput7.ForeColor = System.Drawing.Color.Yellow
        Me.PlcNumInput7.Manual = False
        Me.PlcNumInput7.ManualNum = 0
        Me.PlcNumInput7.MaxDifferent = 0.0R
        Me.PlcNumInput7.MaxNum = 50.0R
        Me.PlcNumInput7.MinNum = 0.0R
        Me.PlcNumInput7.Name = "PlcNumInput7"
        Me.PlcNumInput7.ShowMode = Module1.ShowModeEnum.十进制
        Me.PlcNumInput7.TabStop = False
        Me.ToolTip1.SetToolTip(Me.PlcNumInput7, resources.GetString("PlcNumInput7.ToolTip"))
        Me.PlcNumInput7.Type = Module1.Data_Type.DT
        Me.PlcNumInput7.UserNum = Module1._User.操作员
        '
        'PlcNumInput4
        '
        Me.PlcNumInput4.Addr = 10
        resources.ApplyResources(Me.PlcNumInput4, "PlcNumInput4")
        Me.PlcNumInput4.BackColor = System.Drawing.Color.DarkBlue
        Me.PlcNumInput4.DecimalPlaces = 2
        Me.PlcNumInput4.DTType = Module1.DT_Type.S
        Me.PlcNumInput4.EEnabled = True
        Me.PlcNumInput4.ForeColor = System.Drawing.Color.Yellow
        Me.PlcNumInput4.Manual = False
        Me.PlcNumInput4.ManualNum = 0
        Me.PlcNumInput4.MaxDifferent = 0.0R
        Me.PlcNumInput4.MaxNum = 50.0R
        Me.PlcNumInput4.MinNum = 0.0R
        Me.PlcNumInput4.Name = "PlcNumInput4"
        Me.PlcNumInput4.ShowMode = Module1.ShowModeEnum.十进制
        Me.PlcNumInput4.TabStop = False
        Me.ToolTip1.SetToolTip(Me.PlcNumInput4, resources.GetString("PlcNumInput4.ToolTip"))
        Me.PlcNumInput4.Type = Module1.Data_Type.DT
        Me.PlcNumInput4.UserNum = Module1._User.操作员
        '
        'PlcNumInput6
        '
        Me.PlcNumInput6.Addr = 12
        resources.ApplyResources(Me.PlcNumInput6, "PlcNumInput6")
        Me.PlcNumInput6.BackColor = System.Drawing.Color.DarkBlue
        Me.PlcNumInput6.DecimalPlaces = 2
        Me.PlcNumInput6.DTType = Module1.DT_Type.S
        Me.PlcNumInput6.EEnabled = True
        Me.PlcNumInput6.ForeColor = System.Drawing.Color.Yellow
        Me.PlcNumInput6.Manual = False
        Me.PlcNumInput6.ManualNum = 0
        Me.PlcNumInput6.MaxDifferent = 0.0R
        Me.PlcNumInput6.MaxNum = 50.0R
        Me.PlcNumInput6.MinNum = 0.0R
        Me.PlcNumInput6.Name = "PlcNumInput6"
        Me.PlcNumInput6.ShowMode = Module1.ShowModeEnum.十进制
        Me.PlcNumInput6.TabStop = False
        Me.ToolTip1.SetToolTip(Me.PlcNumInput6, resources.GetString("PlcNumInput6.ToolTip"))
        Me.PlcNumInput6.Type = Module1.Data_Type.DT
        Me.PlcNumInput6.UserNum = Module1._User.操作员
        '
        'TableLayoutPanel1
        '
        resources.ApplyResources(Me.TableLayoutPanel1, "TableLayoutPanel1")
        Me.TableLayoutPanel1.Controls.Add(Me.银胶, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Vision, 0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel4.SetRowSpan(Me.TableLayoutPanel1, 3)
        '
        '银胶
        '
        Me.银胶.Controls.Add(Me.TableLayoutPanel8)
        resources.ApplyResources(Me.银胶, "银胶")
        Me.银胶.Name = "银胶"
        Me.银胶.TabStop = False
        '
        'TableLayoutPanel8
        '
        resources.ApplyResources(Me.TableLayoutPanel8, "TableLayoutPanel8")
        Me.TableLayoutPanel8.Controls.Add(Me.Label54, 0, 0)
        Me.TableLayoutPanel8.Controls.Add(Me.Label51, 2, 1)
        Me.TableLayoutPanel8.Controls.Add(Me.Label48, 0, 2)
        Me.TableLayoutPanel8.Controls.Add(Me.GroupBox8, 0, 3)
        Me.TableLayoutPanel8.Controls.Add(Me.PlcNumInput16, 1, 1)
        Me.TableLayoutPanel8.Controls.Add(Me.Label22, 0, 1)
        Me.TableLayoutPanel8.Controls.Add(Me.MyComboBox3, 1, 2)
        Me.TableLayoutPanel8.Controls.Add(Me.PlcComboBox1, 1, 0)
        Me.TableLayoutPanel8.GrowStyle = System.Windows.Forms.TableLayoutPanelGrowStyle.FixedSize
        Me.TableLayoutPanel8.Name = "TableLayoutPanel8"
        '
        'Label54
        '
        resources.ApplyResources(Me.Label54, "Label54")
        Me.Label54.Name = "Label54"
        '
        'Label51
        '
        resources.ApplyResources(Me.Label51, "Label51")
        Me.Label51.Name = "Label51"
        '
        'Label48
        '
        resources.ApplyResources(Me.Label48, "Label48")
        Me.Label48.Name = "Label48"
        '
        'GroupBox8
        '
        Me.TableLayoutPanel8.SetColumnSpan(Me.GroupBox8, 3)
        Me.GroupBox8.Controls.Add(Me.TableLayoutPanel9)
        resources.ApplyResources(Me.GroupBox8, "GroupBox8")
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.TabStop = False
        '
        'TableLayoutPanel9
        '
        resources.ApplyResources(Me.TableLayoutPanel9, "TableLayoutPanel9")
        Me.TableLayoutPanel9.Controls.Add(Me.Label24, 0, 0)
        Me.TableLayoutPanel9.Controls.Add(Me.PlcNumInput18, 1, 0)
        Me.TableLayoutPanel9.Controls.Add(Me.Label25, 2, 0)
        Me.TableLayoutPanel9.Controls.Add(Me.Label26, 0, 1)
        Me.TableLayoutPanel9.Controls.Add(Me.PlcNumInput19, 1, 1)
        Me.TableLayoutPanel9.Controls.Add(Me.Label45, 2, 1)
        Me.TableLayoutPanel9.GrowStyle = System.Windows.Forms.TableLayoutPanelGrowStyle.FixedSize
        Me.TableLayoutPanel9.Name = "TableLayoutPanel9"
        '
        'Label24
        '
        resources.ApplyResources(Me.Label24, "Label24")
        Me.Label24.Name = "Label24"
        '
        'PlcNumInput18
        '
        Me.PlcNumInput18.Addr = 81
        resources.ApplyResources(Me.PlcNumInput18, "PlcNumInput18")
        Me.PlcNumInput18.BackColor = System.Drawing.Color.DarkBlue
        Me.PlcNumInput18.DecimalPlaces = 2
        Me.PlcNumInput18.DTType = Module1.DT_Type.S
        Me.PlcNumInput18.EEnabled = True
        Me.PlcNumInput18.ForeColor = System.Drawing.Color.Yellow
        Me.PlcNumInput18.Manual = False
        Me.PlcNumInput18.ManualNum = 0
        Me.PlcNumInput18.MaxDifferent = 0.0R
        Me.PlcNumInput18.MaxNum = 65.0R
        Me.PlcNumInput18.MinNum = -65.0R
        Me.PlcNumInput18.Name = "PlcNumInput18"
        Me.PlcNumInput18.ShowMode = Module1.ShowModeEnum.十进制
        Me.PlcNumInput18.TabStop = False
        Me.ToolTip1.SetToolTip(Me.PlcNumInput18, resources.GetString("PlcNumInput18.ToolTip"))
        Me.PlcNumInput18.Type = Module1.Data_Type.DT
        Me.PlcNumInput18.UserNum = Module1._User.操作员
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
        'PlcNumInput19
        '
        Me.PlcNumInput19.Addr = 82
        resources.ApplyResources(Me.PlcNumInput19, "PlcNumInput19")
        Me.PlcNumInput19.BackColor = System.Drawing.Color.DarkBlue
        Me.PlcNumInput19.DecimalPlaces = 2
        Me.PlcNumInput19.DTType = Module1.DT_Type.S
        Me.PlcNumInput19.EEnabled = True
        Me.PlcNumInput19.ForeColor = System.Drawing.Color.Yellow
        Me.PlcNumInput19.Manual = False
        Me.PlcNumInput19.ManualNum = 0
        Me.PlcNumInput19.MaxDifferent = 0.0R
        Me.PlcNumInput19.MaxNum = 100.0R
        Me.PlcNumInput19.MinNum = 0.0R
        Me.PlcNumInput19.Name = "PlcNumInput19"
        Me.PlcNumInput19.ShowMode = Module1.ShowModeEnum.十进制
        Me.PlcNumInput19.TabStop = False
        Me.ToolTip1.SetToolTip(Me.PlcNumInput19, resources.GetString("PlcNumInput19.ToolTip"))
        Me.PlcNumInput19.Type = Module1.Data_Type.DT
        Me.PlcNumInput19.UserNum = Module1._User.操作员
        '
        'Label45
        '
        resources.ApplyResources(Me.Label45, "Label45")
        Me.Label45.Name = "Label45"
        '
        'PlcNumInput16
        '
        Me.PlcNumInput16.Addr = 80
        resources.ApplyResources(Me.PlcNumInput16, "PlcNumInput16")
        Me.PlcNumInput16.BackColor = System.Drawing.Color.DarkBlue
        Me.PlcNumInput16.DecimalPlaces = 0
        Me.PlcNumInput16.DTType = Module1.DT_Type.S
        Me.PlcNumInput16.EEnabled = True
        Me.PlcNumInput16.ForeColor = System.Drawing.Color.Yellow
        Me.PlcNumInput16.Manual = False
        Me.PlcNumInput16.ManualNum = 0
        Me.PlcNumInput16.MaxDifferent = 0.0R
        Me.PlcNumInput16.MaxNum = 5.0R
        Me.PlcNumInput16.MinNum = 0.0R
        Me.PlcNumInput16.Name = "PlcNumInput16"
        Me.PlcNumInput16.ShowMode = Module1.ShowModeEnum.十进制
        Me.PlcNumInput16.TabStop = False
        Me.ToolTip1.SetToolTip(Me.PlcNumInput16, resources.GetString("PlcNumInput16.ToolTip"))
        Me.PlcNumInput16.Type = Module1.Data_Type.DT
        Me.PlcNumInput16.UserNum = Module1._User.操作员
        '
        'Label22
        '
        resources.ApplyResources(Me.Label22, "Label22")
        Me.Label22.Name = "Label22"
        '
        'MyComboBox3
        '
        resources.ApplyResources(Me.MyComboBox3, "MyComboBox3")
        Me.MyComboBox3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.MyComboBox3.EEnabled = True
        Me.MyComboBox3.FormattingEnabled = True
        Me.MyComboBox3.Manual = False
        Me.MyComboBox3.ManualNum = 0
        Me.MyComboBox3.Name = "MyComboBox3"
        Me.MyComboBox3.TabStop = False
        Me.MyComboBox3.UserNum = Module1._User.操作员
        '
        'PlcComboBox1
        '
        Me.PlcComboBox1.Addr = 97
        resources.ApplyResources(Me.PlcComboBox1, "PlcComboBox1")
        Me.PlcComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.PlcComboBox1.DTType = Module1.DT_Type.U
        Me.PlcComboBox1.EEnabled = True
        Me.PlcComboBox1.FormattingEnabled = True
        Me.PlcComboBox1.Items.AddRange(New Object() {resources.GetString("PlcComboBox1.Items"), resources.GetString("PlcComboBox1.Items1"), resources.GetString("PlcComboBox1.Items2"), resources.GetString("PlcComboBox1.Items3")})
        Me.PlcComboBox1.Manual = False
        Me.PlcComboBox1.ManualNum = 0
        Me.PlcComboBox1.Name = "PlcComboBox1"
        Me.PlcComboBox1.TabStop = False
        Me.ToolTip1.SetToolTip(Me.PlcComboBox1, resources.GetString("PlcComboBox1.ToolTip"))
        Me.PlcComboBox1.Type = Module1.Data_Type.DT
        Me.PlcComboBox1.UserNum = Module1._User.操作员
        '
        'FPC
        '
        Me.FPC.Controls.Add(Me.TableLayoutPanel10)
        resources.ApplyResources(Me.FPC, "FPC")
        Me.FPC.Name = "FPC"
        Me.TableLayoutPanel4.SetRowSpan(Me.FPC, 2)
        Me.FPC.TabStop = False
        '
        'TableLayoutPanel10
        '
        resources.ApplyResources(Me.TableLayoutPanel10, "TableLayoutPanel10")
        Me.TableLayoutPanel10.Controls.Add(Me.PlcComboBox5, 1, 0)
        Me.TableLayoutPanel10.Controls.Add(Me.Label56, 0, 0)
        Me.TableLayoutPanel10.Controls.Add(Me.Label50, 2, 1)
        Me.TableLayoutPanel10.Controls.Add(Me.Label19, 0, 1)
        Me.TableLayoutPanel10.Controls.Add(Me.PlcNumInput17, 1, 1)
        Me.TableLayoutPanel10.Controls.Add(Me.GroupBox7, 0, 4)
        Me.TableLayoutPanel10.Controls.Add(Me.Label53, 0, 2)
        Me.TableLayoutPanel10.Controls.Add(Me.PlcNumInput21, 1, 2)
        Me.TableLayoutPanel10.Controls.Add(Me.Label52, 2, 2)
        Me.TableLayoutPanel10.Controls.Add(Me.Label20, 0, 3)
        Me.TableLayoutPanel10.Controls.Add(Me.MyComboBox2, 1, 3)
        Me.TableLayoutPanel10.GrowStyle = System.Windows.Forms.TableLayoutPanelGrowStyle.FixedSize
        Me.TableLayoutPanel10.Name = "TableLayoutPanel10"
        '
        'PlcComboBox5
        '
        Me.PlcComboBox5.Addr = 99
        resources.ApplyResources(Me.PlcComboBox5, "PlcComboBox5")
        Me.PlcComboBox5.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.PlcComboBox5.DTType = Module1.DT_Type.U
        Me.PlcComboBox5.EEnabled = True
        Me.PlcComboBox5.FormattingEnabled = True
        Me.PlcComboBox5.Items.AddRange(New Object() {resources.GetString("PlcComboBox5.Items"), resources.GetString("PlcComboBox5.Items1")})
        Me.PlcComboBox5.Manual = False
        Me.PlcComboBox5.ManualNum = 0
        Me.PlcComboBox5.Name = "PlcComboBox5"
        Me.PlcComboBox5.TabStop = False
        Me.ToolTip1.SetToolTip(Me.PlcComboBox5, resources.GetString("PlcComboBox5.ToolTip"))
        Me.PlcComboBox5.Type = Module1.Data_Type.DT
        Me.PlcComboBox5.UserNum = Module1._User.操作员
        '
        'Label56
        '
        resources.ApplyResources(Me.Label56, "Label56")
        Me.Label56.Name = "Label56"
        '
        'Label50
        '
        resources.ApplyResources(Me.Label50, "Label50")
        Me.Label50.Name = "Label50"
        '
        'PlcNumInput17
        '
        Me.PlcNumInput17.Addr = 55
        resources.ApplyResources(Me.PlcNumInput17, "PlcNumInput17")
        Me.PlcNumInput17.BackColor = System.Drawing.Color.DarkBlue
        Me.PlcNumInput17.DecimalPlaces = 0
        Me.PlcNumInput17.DTType = Module1.DT_Type.S
        Me.PlcNumInput17.EEnabled = True
        Me.PlcNumInput17.ForeColor = System.Drawing.Color.Yellow
        Me.PlcNumInput17.Manual = False
        Me.PlcNumInput17.ManualNum = 0
        Me.PlcNumInput17.MaxDifferent = 0.0R
        Me.PlcNumInput17.MaxNum = 8.0R
        Me.PlcNumInput17.MinNum = 0.0R
        Me.PlcNumInput17.Name = "PlcNumInput17"
        Me.PlcNumInput17.ShowMode = Module1.ShowModeEnum.十进制
        Me.PlcNumInput17.TabStop = False
        Me.ToolTip1.SetToolTip(Me.PlcNumInput17, resources.GetString("PlcNumInput17.ToolTip"))
        Me.PlcNumInput17.Type = Module1.Data_Type.DT
        Me.PlcNumInput17.UserNum = Module1._User.操作员
        '
        'Label53
        '
        resources.ApplyResources(Me.Label53, "Label53")
        Me.Label53.Name = "Label53"
        '
        'PlcNumInput21
        '
        Me.PlcNumInput21.Addr = 91
        resources.ApplyResources(Me.PlcNumInput21, "PlcNumInput21")
        Me.PlcNumInput21.BackColor = System.Drawing.Color.DarkBlue
        Me.PlcNumInput21.DecimalPlaces = 2
        Me.PlcNumInput21.DTType = Module1.DT_Type.S
        Me.PlcNumInput21.EEnabled = True
        Me.PlcNumInput21.ForeColor = System.Drawing.Color.Yellow
        Me.PlcNumInput21.Manual = False
        Me.PlcNumInput21.ManualNum = 0
        Me.PlcNumInput21.MaxDifferent = 0.0R
        Me.PlcNumInput21.MaxNum = 200.0R
        Me.PlcNumInput21.MinNum = 0.0R
        Me.PlcNumInput21.Name = "PlcNumInput21"
        Me.PlcNumInput21.ShowMode = Module1.ShowModeEnum.十进制
        Me.PlcNumInput21.TabStop = False
        Me.ToolTip1.SetToolTip(Me.PlcNumInput21, resources.GetString("PlcNumInput21.ToolTip"))
        Me.PlcNumInput21.Type = Module1.Data_Type.DT
        Me.PlcNumInput21.UserNum = Module1._User.操作员
        '
        'Label52
        '
        resources.ApplyResources(Me.Label52, "Label52")
        Me.Label52.Name = "Label52"
        '
        'MyComboBox2
        '
        resources.ApplyResources(Me.MyComboBox2, "MyComboBox2")
        Me.MyComboBox2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.MyComboBox2.EEnabled = True
        Me.MyComboBox2.FormattingEnabled = True
        Me.MyComboBox2.Manual = False
        Me.MyComboBox2.ManualNum = 0
        Me.MyComboBox2.Name = "MyComboBox2"
        Me.MyComboBox2.TabStop = False
        Me.MyComboBox2.UserNum = Module1._User.操作员
        '
        'TableLayoutPanel12
        '
        resources.ApplyResources(Me.TableLayoutPanel12, "TableLayoutPanel12")
        Me.TableLayoutPanel12.Controls.Add(Me.GroupBox4, 0, 1)
        Me.TableLayoutPanel12.Controls.Add(Me.GroupBox1, 0, 0)
        Me.TableLayoutPanel12.Name = "TableLayoutPanel12"
        Me.TableLayoutPanel4.SetRowSpan(Me.TableLayoutPanel12, 3)
        '
        'BKForm
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TableLayoutPanel4)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "BKForm"
        Me.GroupBox4.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.TableLayoutPanel3.PerformLayout()
        Me.IC.ResumeLayout(False)
        Me.TableLayoutPanel5.ResumeLayout(False)
        Me.TableLayoutPanel5.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.TableLayoutPanel6.ResumeLayout(False)
        Me.TableLayoutPanel6.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.TableLayoutPanel7.ResumeLayout(False)
        Me.TableLayoutPanel7.PerformLayout()
        Me.Vision.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel2.PerformLayout()
        Me.TableLayoutPanel4.ResumeLayout(False)
        Me.ITO.ResumeLayout(False)
        Me.TableLayoutPanel11.ResumeLayout(False)
        Me.TableLayoutPanel11.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.银胶.ResumeLayout(False)
        Me.TableLayoutPanel8.ResumeLayout(False)
        Me.TableLayoutPanel8.PerformLayout()
        Me.GroupBox8.ResumeLayout(False)
        Me.TableLayoutPanel9.ResumeLayout(False)
        Me.TableLayoutPanel9.PerformLayout()
        Me.FPC.ResumeLayout(False)
        Me.TableLayoutPanel10.ResumeLayout(False)
        Me.TableLayoutPanel10.PerformLayout()
        Me.TableLayoutPanel12.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub


End Class
