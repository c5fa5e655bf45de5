<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BKForm3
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

    '注意:  以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BKForm3))
        Me.TableLayoutPanel4 = New System.Windows.Forms.TableLayoutPanel()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.ITO = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel11 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.PlcNumInput5 = New PLCAP.PLCNumInput()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.PlcNumInput7 = New PLCAP.PLCNumInput()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.PlcNumInput4 = New PLCAP.PLCNumInput()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.PlcNumInput6 = New PLCAP.PLCNumInput()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.TableLayoutPanel12 = New System.Windows.Forms.TableLayoutPanel()
        Me.Vision = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.X2 = New PLCAP.PLCNumInput()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Y1 = New PLCAP.PLCNumInput()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.X1 = New PLCAP.PLCNumInput()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Y2 = New PLCAP.PLCNumInput()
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
        Me.TableLayoutPanel4.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ITO.SuspendLayout()
        Me.TableLayoutPanel11.SuspendLayout()
        Me.TableLayoutPanel12.SuspendLayout()
        Me.Vision.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TableLayoutPanel3.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel4
        '
        resources.ApplyResources(Me.TableLayoutPanel4, "TableLayoutPanel4")
        Me.TableLayoutPanel4.Controls.Add(Me.GroupBox4, 1, 1)
        Me.TableLayoutPanel4.Controls.Add(Me.ITO, 1, 0)
        Me.TableLayoutPanel4.Controls.Add(Me.TableLayoutPanel12, 0, 0)
        Me.TableLayoutPanel4.Name = "TableLayoutPanel4"
        '
        'GroupBox4
        '
        resources.ApplyResources(Me.GroupBox4, "GroupBox4")
        Me.TableLayoutPanel4.SetColumnSpan(Me.GroupBox4, 2)
        Me.GroupBox4.Controls.Add(Me.PictureBox1)
        Me.GroupBox4.Name = "GroupBox4"
        Me.TableLayoutPanel4.SetRowSpan(Me.GroupBox4, 2)
        Me.GroupBox4.TabStop = False
        '
        'PictureBox1
        '
        resources.ApplyResources(Me.PictureBox1, "PictureBox1")
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.TabStop = False
        '
        'ITO
        '
        resources.ApplyResources(Me.ITO, "ITO")
        Me.TableLayoutPanel4.SetColumnSpan(Me.ITO, 2)
        Me.ITO.Controls.Add(Me.TableLayoutPanel11)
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
        'Label32
        '
        resources.ApplyResources(Me.Label32, "Label32")
        Me.Label32.Name = "Label32"
        '
        'Label41
        '
        resources.ApplyResources(Me.Label41, "Label41")
        Me.Label41.Name = "Label41"
        '
        'Label31
        '
        resources.ApplyResources(Me.Label31, "Label31")
        Me.Label31.Name = "Label31"
        '
        'PlcNumInput5
        '
        resources.ApplyResources(Me.PlcNumInput5, "PlcNumInput5")
        Me.PlcNumInput5.Addr = 11
        Me.PlcNumInput5.AddrMaxMin = -2
        Me.PlcNumInput5.BackColor = System.Drawing.Color.DarkBlue
        Me.PlcNumInput5.DecimalPlaces = 2
        Me.PlcNumInput5.DTType = PLCAP.Module1.DT_Type.S
        Me.PlcNumInput5.EEnabled = True
        Me.PlcNumInput5.ForeColor = System.Drawing.Color.Yellow
        Me.PlcNumInput5.Manual = False
        Me.PlcNumInput5.ManualNum = 0
        Me.PlcNumInput5.MaxDifferent = 0.0R
        Me.PlcNumInput5.MaxNum = 50.0R
        Me.PlcNumInput5.MinNum = 0.0R
        Me.PlcNumInput5.Name = "PlcNumInput5"
        Me.PlcNumInput5.ShowMode = PLCAP.Module1.ShowModeEnum.十进制
        Me.PlcNumInput5.ShowText = ""
        Me.PlcNumInput5.TabStop = False
        Me.PlcNumInput5.Type = PLCAP.Module1.Data_Type.DT
        Me.PlcNumInput5.UserNum = PLCAP.Module1._User.操作员
        '
        'Label42
        '
        resources.ApplyResources(Me.Label42, "Label42")
        Me.Label42.Name = "Label42"
        '
        'Label44
        '
        resources.ApplyResources(Me.Label44, "Label44")
        Me.Label44.Name = "Label44"
        '
        'PlcNumInput7
        '
        resources.ApplyResources(Me.PlcNumInput7, "PlcNumInput7")
        Me.PlcNumInput7.Addr = 13
        Me.PlcNumInput7.AddrMaxMin = -2
        Me.PlcNumInput7.BackColor = System.Drawing.Color.DarkBlue
        Me.PlcNumInput7.DecimalPlaces = 2
        Me.PlcNumInput7.DTType = PLCAP.Module1.DT_Type.S
        Me.PlcNumInput7.EEnabled = True
        Me.PlcNumInput7.ForeColor = System.Drawing.Color.Yellow
        Me.PlcNumInput7.Manual = False
        Me.PlcNumInput7.ManualNum = 0
        Me.PlcNumInput7.MaxDifferent = 0.0R
        Me.PlcNumInput7.MaxNum = 50.0R
        Me.PlcNumInput7.MinNum = 0.0R
        Me.PlcNumInput7.Name = "PlcNumInput7"
        Me.PlcNumInput7.ShowMode = PLCAP.Module1.ShowModeEnum.十进制
        Me.PlcNumInput7.ShowText = ""
        Me.PlcNumInput7.TabStop = False
        Me.PlcNumInput7.Type = PLCAP.Module1.Data_Type.DT
        Me.PlcNumInput7.UserNum = PLCAP.Module1._User.操作员
        '
        'Label28
        '
        resources.ApplyResources(Me.Label28, "Label28")
        Me.Label28.Name = "Label28"
        '
        'PlcNumInput4
        '
        resources.ApplyResources(Me.PlcNumInput4, "PlcNumInput4")
        Me.PlcNumInput4.Addr = 10
        Me.PlcNumInput4.AddrMaxMin = -2
        Me.PlcNumInput4.BackColor = System.Drawing.Color.DarkBlue
        Me.PlcNumInput4.DecimalPlaces = 2
        Me.PlcNumInput4.DTType = PLCAP.Module1.DT_Type.S
        Me.PlcNumInput4.EEnabled = True
        Me.PlcNumInput4.ForeColor = System.Drawing.Color.Yellow
        Me.PlcNumInput4.Manual = False
        Me.PlcNumInput4.ManualNum = 0
        Me.PlcNumInput4.MaxDifferent = 0.0R
        Me.PlcNumInput4.MaxNum = 50.0R
        Me.PlcNumInput4.MinNum = 0.0R
        Me.PlcNumInput4.Name = "PlcNumInput4"
        Me.PlcNumInput4.ShowMode = PLCAP.Module1.ShowModeEnum.十进制
        Me.PlcNumInput4.ShowText = ""
        Me.PlcNumInput4.TabStop = False
        Me.PlcNumInput4.Type = PLCAP.Module1.Data_Type.DT
        Me.PlcNumInput4.UserNum = PLCAP.Module1._User.操作员
        '
        'Label43
        '
        resources.ApplyResources(Me.Label43, "Label43")
        Me.Label43.Name = "Label43"
        '
        'PlcNumInput6
        '
        resources.ApplyResources(Me.PlcNumInput6, "PlcNumInput6")
        Me.PlcNumInput6.Addr = 12
        Me.PlcNumInput6.AddrMaxMin = -2
        Me.PlcNumInput6.BackColor = System.Drawing.Color.DarkBlue
        Me.PlcNumInput6.DecimalPlaces = 2
        Me.PlcNumInput6.DTType = PLCAP.Module1.DT_Type.S
        Me.PlcNumInput6.EEnabled = True
        Me.PlcNumInput6.ForeColor = System.Drawing.Color.Yellow
        Me.PlcNumInput6.Manual = False
        Me.PlcNumInput6.ManualNum = 0
        Me.PlcNumInput6.MaxDifferent = 0.0R
        Me.PlcNumInput6.MaxNum = 50.0R
        Me.PlcNumInput6.MinNum = 0.0R
        Me.PlcNumInput6.Name = "PlcNumInput6"
        Me.PlcNumInput6.ShowMode = PLCAP.Module1.ShowModeEnum.十进制
        Me.PlcNumInput6.ShowText = ""
        Me.PlcNumInput6.TabStop = False
        Me.PlcNumInput6.Type = PLCAP.Module1.Data_Type.DT
        Me.PlcNumInput6.UserNum = PLCAP.Module1._User.操作员
        '
        'Label27
        '
        resources.ApplyResources(Me.Label27, "Label27")
        Me.Label27.Name = "Label27"
        '
        'TableLayoutPanel12
        '
        resources.ApplyResources(Me.TableLayoutPanel12, "TableLayoutPanel12")
        Me.TableLayoutPanel12.Controls.Add(Me.Vision, 0, 1)
        Me.TableLayoutPanel12.Controls.Add(Me.GroupBox1, 0, 0)
        Me.TableLayoutPanel12.Name = "TableLayoutPanel12"
        Me.TableLayoutPanel4.SetRowSpan(Me.TableLayoutPanel12, 3)
        '
        'Vision
        '
        resources.ApplyResources(Me.Vision, "Vision")
        Me.Vision.Controls.Add(Me.TableLayoutPanel2)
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
        resources.ApplyResources(Me.X2, "X2")
        Me.X2.Addr = 8
        Me.X2.AddrMaxMin = -2
        Me.X2.BackColor = System.Drawing.Color.DarkBlue
        Me.X2.DecimalPlaces = 2
        Me.X2.DTType = PLCAP.Module1.DT_Type.S
        Me.X2.EEnabled = True
        Me.X2.ForeColor = System.Drawing.Color.Yellow
        Me.X2.Manual = False
        Me.X2.ManualNum = 0
        Me.X2.MaxDifferent = 0.0R
        Me.X2.MaxNum = 100.0R
        Me.X2.MinNum = -100.0R
        Me.X2.Name = "X2"
        Me.X2.ShowMode = PLCAP.Module1.ShowModeEnum.十进制
        Me.X2.ShowText = ""
        Me.X2.TabStop = False
        Me.X2.Type = PLCAP.Module1.Data_Type.DT
        Me.X2.UserNum = PLCAP.Module1._User.操作员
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
        resources.ApplyResources(Me.Y1, "Y1")
        Me.Y1.Addr = 7
        Me.Y1.AddrMaxMin = -2
        Me.Y1.BackColor = System.Drawing.Color.DarkBlue
        Me.Y1.DecimalPlaces = 2
        Me.Y1.DTType = PLCAP.Module1.DT_Type.S
        Me.Y1.EEnabled = True
        Me.Y1.ForeColor = System.Drawing.Color.Yellow
        Me.Y1.Manual = False
        Me.Y1.ManualNum = 0
        Me.Y1.MaxDifferent = 0.0R
        Me.Y1.MaxNum = 200.0R
        Me.Y1.MinNum = 0.0R
        Me.Y1.Name = "Y1"
        Me.Y1.ShowMode = PLCAP.Module1.ShowModeEnum.十进制
        Me.Y1.ShowText = ""
        Me.Y1.TabStop = False
        Me.Y1.Type = PLCAP.Module1.Data_Type.DT
        Me.Y1.UserNum = PLCAP.Module1._User.操作员
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        '
        'X1
        '
        resources.ApplyResources(Me.X1, "X1")
        Me.X1.Addr = 6
        Me.X1.AddrMaxMin = -2
        Me.X1.BackColor = System.Drawing.Color.DarkBlue
        Me.X1.DecimalPlaces = 2
        Me.X1.DTType = PLCAP.Module1.DT_Type.S
        Me.X1.EEnabled = True
        Me.X1.ForeColor = System.Drawing.Color.Yellow
        Me.X1.Manual = False
        Me.X1.ManualNum = 0
        Me.X1.MaxDifferent = 0.0R
        Me.X1.MaxNum = 100.0R
        Me.X1.MinNum = -100.0R
        Me.X1.Name = "X1"
        Me.X1.ShowMode = PLCAP.Module1.ShowModeEnum.十进制
        Me.X1.ShowText = ""
        Me.X1.TabStop = False
        Me.X1.Type = PLCAP.Module1.Data_Type.DT
        Me.X1.UserNum = PLCAP.Module1._User.操作员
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
        resources.ApplyResources(Me.Y2, "Y2")
        Me.Y2.Addr = 9
        Me.Y2.AddrMaxMin = -2
        Me.Y2.BackColor = System.Drawing.Color.DarkBlue
        Me.Y2.DecimalPlaces = 2
        Me.Y2.DTType = PLCAP.Module1.DT_Type.S
        Me.Y2.EEnabled = True
        Me.Y2.ForeColor = System.Drawing.Color.Yellow
        Me.Y2.Manual = False
        Me.Y2.ManualNum = 0
        Me.Y2.MaxDifferent = 0.0R
        Me.Y2.MaxNum = 200.0R
        Me.Y2.MinNum = 0.0R
        Me.Y2.Name = "Y2"
        Me.Y2.ShowMode = PLCAP.Module1.ShowModeEnum.十进制
        Me.Y2.ShowText = ""
        Me.Y2.TabStop = False
        Me.Y2.Type = PLCAP.Module1.Data_Type.DT
        Me.Y2.UserNum = PLCAP.Module1._User.操作员
        '
        'GroupBox1
        '
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Controls.Add(Me.TableLayoutPanel3)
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
        resources.ApplyResources(Me.PlcNumInput20, "PlcNumInput20")
        Me.PlcNumInput20.Addr = 5
        Me.PlcNumInput20.AddrMaxMin = -2
        Me.PlcNumInput20.BackColor = System.Drawing.Color.DarkBlue
        Me.PlcNumInput20.DecimalPlaces = 2
        Me.PlcNumInput20.DTType = PLCAP.Module1.DT_Type.S
        Me.PlcNumInput20.EEnabled = True
        Me.PlcNumInput20.ForeColor = System.Drawing.Color.Yellow
        Me.PlcNumInput20.Manual = False
        Me.PlcNumInput20.ManualNum = 0
        Me.PlcNumInput20.MaxDifferent = 0.0R
        Me.PlcNumInput20.MaxNum = 3.0R
        Me.PlcNumInput20.MinNum = 0.0R
        Me.PlcNumInput20.Name = "PlcNumInput20"
        Me.PlcNumInput20.ShowMode = PLCAP.Module1.ShowModeEnum.十进制
        Me.PlcNumInput20.ShowText = ""
        Me.PlcNumInput20.TabStop = False
        Me.PlcNumInput20.Type = PLCAP.Module1.Data_Type.DT
        Me.PlcNumInput20.UserNum = PLCAP.Module1._User.操作员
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
        resources.ApplyResources(Me.PlcNumInput3, "PlcNumInput3")
        Me.PlcNumInput3.Addr = 4
        Me.PlcNumInput3.AddrMaxMin = -2
        Me.PlcNumInput3.BackColor = System.Drawing.Color.DarkBlue
        Me.PlcNumInput3.DecimalPlaces = 2
        Me.PlcNumInput3.DTType = PLCAP.Module1.DT_Type.S
        Me.PlcNumInput3.EEnabled = True
        Me.PlcNumInput3.ForeColor = System.Drawing.Color.Yellow
        Me.PlcNumInput3.Manual = False
        Me.PlcNumInput3.ManualNum = 0
        Me.PlcNumInput3.MaxDifferent = 0.0R
        Me.PlcNumInput3.MaxNum = 3.0R
        Me.PlcNumInput3.MinNum = 0.0R
        Me.PlcNumInput3.Name = "PlcNumInput3"
        Me.PlcNumInput3.ShowMode = PLCAP.Module1.ShowModeEnum.十进制
        Me.PlcNumInput3.ShowText = ""
        Me.PlcNumInput3.TabStop = False
        Me.PlcNumInput3.Type = PLCAP.Module1.Data_Type.DT
        Me.PlcNumInput3.UserNum = PLCAP.Module1._User.操作员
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
        resources.ApplyResources(Me.PlcNumInput2, "PlcNumInput2")
        Me.PlcNumInput2.Addr = 2
        Me.PlcNumInput2.AddrMaxMin = -2
        Me.PlcNumInput2.BackColor = System.Drawing.Color.DarkBlue
        Me.PlcNumInput2.DecimalPlaces = 2
        Me.PlcNumInput2.DTType = PLCAP.Module1.DT_Type.L
        Me.PlcNumInput2.EEnabled = True
        Me.PlcNumInput2.ForeColor = System.Drawing.Color.Yellow
        Me.PlcNumInput2.Manual = False
        Me.PlcNumInput2.ManualNum = 0
        Me.PlcNumInput2.MaxDifferent = 0.0R
        Me.PlcNumInput2.MaxNum = 200.0R
        Me.PlcNumInput2.MinNum = 1.0R
        Me.PlcNumInput2.Name = "PlcNumInput2"
        Me.PlcNumInput2.ShowMode = PLCAP.Module1.ShowModeEnum.十进制
        Me.PlcNumInput2.ShowText = ""
        Me.PlcNumInput2.TabStop = False
        Me.PlcNumInput2.Type = PLCAP.Module1.Data_Type.DT
        Me.PlcNumInput2.UserNum = PLCAP.Module1._User.操作员
        '
        'Label9
        '
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.Name = "Label9"
        '
        'PlcNumInput1
        '
        resources.ApplyResources(Me.PlcNumInput1, "PlcNumInput1")
        Me.PlcNumInput1.Addr = 0
        Me.PlcNumInput1.AddrMaxMin = -2
        Me.PlcNumInput1.BackColor = System.Drawing.Color.DarkBlue
        Me.PlcNumInput1.DecimalPlaces = 2
        Me.PlcNumInput1.DTType = PLCAP.Module1.DT_Type.L
        Me.PlcNumInput1.EEnabled = True
        Me.PlcNumInput1.ForeColor = System.Drawing.Color.Yellow
        Me.PlcNumInput1.Manual = False
        Me.PlcNumInput1.ManualNum = 0
        Me.PlcNumInput1.MaxDifferent = 0.0R
        Me.PlcNumInput1.MaxNum = 200.0R
        Me.PlcNumInput1.MinNum = 1.0R
        Me.PlcNumInput1.Name = "PlcNumInput1"
        Me.PlcNumInput1.ShowMode = PLCAP.Module1.ShowModeEnum.十进制
        Me.PlcNumInput1.ShowText = ""
        Me.PlcNumInput1.TabStop = False
        Me.PlcNumInput1.Type = PLCAP.Module1.Data_Type.DT
        Me.PlcNumInput1.UserNum = PLCAP.Module1._User.操作员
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
        'BKForm
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TableLayoutPanel4)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "BKForm"
        Me.TableLayoutPanel4.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ITO.ResumeLayout(False)
        Me.TableLayoutPanel11.ResumeLayout(False)
        Me.TableLayoutPanel11.PerformLayout()
        Me.TableLayoutPanel12.ResumeLayout(False)
        Me.Vision.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.TableLayoutPanel3.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel4 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents ITO As System.Windows.Forms.GroupBox
    Friend WithEvents TableLayoutPanel11 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents Label41 As System.Windows.Forms.Label
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents PlcNumInput5 As PLCAP.PLCNumInput
    Friend WithEvents Label42 As System.Windows.Forms.Label
    Friend WithEvents Label44 As System.Windows.Forms.Label
    Friend WithEvents PlcNumInput7 As PLCAP.PLCNumInput
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents PlcNumInput4 As PLCAP.PLCNumInput
    Friend WithEvents Label43 As System.Windows.Forms.Label
    Friend WithEvents PlcNumInput6 As PLCAP.PLCNumInput
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents Vision As System.Windows.Forms.GroupBox
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents X2 As PLCAP.PLCNumInput
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Y1 As PLCAP.PLCNumInput
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents X1 As PLCAP.PLCNumInput
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Y2 As PLCAP.PLCNumInput
    Friend WithEvents TableLayoutPanel12 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents TableLayoutPanel3 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label47 As System.Windows.Forms.Label
    Friend WithEvents PlcNumInput20 As PLCAP.PLCNumInput
    Friend WithEvents Label46 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents PlcNumInput3 As PLCAP.PLCNumInput
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents PlcNumInput2 As PLCAP.PLCNumInput
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents PlcNumInput1 As PLCAP.PLCNumInput
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
End Class
