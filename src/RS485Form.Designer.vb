<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class RS485Form
    Inherits PLCAP.PLCForm

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(disposing As Boolean)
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RS485Form))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.OUT_U = New System.Windows.Forms.TextBox()
        Me.OUT_D = New System.Windows.Forms.TextBox()
        Me.温度误差 = New System.Windows.Forms.TextBox()
        Me.ALM_U = New System.Windows.Forms.TextBox()
        Me.ALM_D = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.SV = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.PV = New System.Windows.Forms.TextBox()
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.TableLayoutPanel4 = New System.Windows.Forms.TableLayoutPanel()
        Me.Out1 = New System.Windows.Forms.Label()
        Me.Run = New System.Windows.Forms.Label()
        Me.AT = New System.Windows.Forms.Label()
        Me.ALM1 = New System.Windows.Forms.Label()
        Me.OUT = New System.Windows.Forms.TextBox()
        Me.编号 = New System.Windows.Forms.ComboBox()
        Me.电流 = New System.Windows.Forms.Label()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.TableLayoutPanel5 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.TableLayoutPanel6 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.PV1 = New System.Windows.Forms.TextBox()
        Me.编号1 = New System.Windows.Forms.ComboBox()
        Me.PlcNumInput1 = New PLCAP.PLCNumInput()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.PlcNumInput2 = New PLCAP.PLCNumInput()
        Me.PlcNumInput3 = New PLCAP.PLCNumInput()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.PlcNumInput4 = New PLCAP.PLCNumInput()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.TableLayoutPanel3.SuspendLayout()
        Me.TableLayoutPanel4.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TableLayoutPanel5.SuspendLayout()
        Me.TableLayoutPanel6.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.TableLayoutPanel1, "TableLayoutPanel1")
        Me.TableLayoutPanel1.Controls.Add(Me.Label17, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Label4, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.Label5, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.Label6, 0, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.Label7, 0, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.Label8, 0, 6)
        Me.TableLayoutPanel1.Controls.Add(Me.OUT_U, 1, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.OUT_D, 1, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.温度误差, 1, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.ALM_U, 1, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.ALM_D, 1, 6)
        Me.TableLayoutPanel1.Controls.Add(Me.Label9, 2, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.Label10, 2, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.Label11, 2, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.Label12, 2, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.Label13, 2, 6)
        Me.TableLayoutPanel1.Controls.Add(Me.TableLayoutPanel2, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.编号, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.电流, 2, 1)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        '
        'Label17
        '
        resources.ApplyResources(Me.Label17, "Label17")
        Me.Label17.Name = "Label17"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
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
        'OUT_U
        '
        resources.ApplyResources(Me.OUT_U, "OUT_U")
        Me.OUT_U.BackColor = System.Drawing.Color.Black
        Me.OUT_U.ForeColor = System.Drawing.Color.Yellow
        Me.OUT_U.Name = "OUT_U"
        Me.OUT_U.ReadOnly = True
        Me.OUT_U.TabStop = False
        '
        'OUT_D
        '
        resources.ApplyResources(Me.OUT_D, "OUT_D")
        Me.OUT_D.BackColor = System.Drawing.Color.Black
        Me.OUT_D.ForeColor = System.Drawing.Color.Yellow
        Me.OUT_D.Name = "OUT_D"
        Me.OUT_D.ReadOnly = True
        Me.OUT_D.TabStop = False
        '
        '温度误差
        '
        resources.ApplyResources(Me.温度误差, "温度误差")
        Me.温度误差.BackColor = System.Drawing.Color.Black
        Me.温度误差.ForeColor = System.Drawing.Color.Yellow
        Me.温度误差.Name = "温度误差"
        Me.温度误差.ReadOnly = True
        Me.温度误差.TabStop = False
        '
        'ALM_U
        '
        resources.ApplyResources(Me.ALM_U, "ALM_U")
        Me.ALM_U.BackColor = System.Drawing.Color.Black
        Me.ALM_U.ForeColor = System.Drawing.Color.Yellow
        Me.ALM_U.Name = "ALM_U"
        Me.ALM_U.ReadOnly = True
        Me.ALM_U.TabStop = False
        '
        'ALM_D
        '
        resources.ApplyResources(Me.ALM_D, "ALM_D")
        Me.ALM_D.BackColor = System.Drawing.Color.Black
        Me.ALM_D.ForeColor = System.Drawing.Color.Yellow
        Me.ALM_D.Name = "ALM_D"
        Me.ALM_D.ReadOnly = True
        Me.ALM_D.TabStop = False
        '
        'Label9
        '
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.Name = "Label9"
        '
        'Label10
        '
        resources.ApplyResources(Me.Label10, "Label10")
        Me.Label10.Name = "Label10"
        '
        'Label11
        '
        resources.ApplyResources(Me.Label11, "Label11")
        Me.Label11.Name = "Label11"
        '
        'Label12
        '
        resources.ApplyResources(Me.Label12, "Label12")
        Me.Label12.Name = "Label12"
        '
        'Label13
        '
        resources.ApplyResources(Me.Label13, "Label13")
        Me.Label13.Name = "Label13"
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        resources.ApplyResources(Me.TableLayoutPanel2, "TableLayoutPanel2")
        Me.TableLayoutPanel1.SetColumnSpan(Me.TableLayoutPanel2, 3)
        Me.TableLayoutPanel2.Controls.Add(Me.Label16, 2, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.SV, 1, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.Label15, 2, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.Label1, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.Label2, 0, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.PV, 1, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.TableLayoutPanel3, 0, 2)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        '
        'Label16
        '
        resources.ApplyResources(Me.Label16, "Label16")
        Me.Label16.ForeColor = System.Drawing.Color.Red
        Me.Label16.Name = "Label16"
        '
        'SV
        '
        resources.ApplyResources(Me.SV, "SV")
        Me.SV.BackColor = System.Drawing.Color.Black
        Me.SV.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.SV.ForeColor = System.Drawing.Color.Yellow
        Me.SV.Name = "SV"
        Me.SV.ReadOnly = True
        Me.SV.TabStop = False
        '
        'Label15
        '
        resources.ApplyResources(Me.Label15, "Label15")
        Me.Label15.ForeColor = System.Drawing.Color.Red
        Me.Label15.Name = "Label15"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.ForeColor = System.Drawing.Color.Red
        Me.Label1.Name = "Label1"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.ForeColor = System.Drawing.Color.Red
        Me.Label2.Name = "Label2"
        '
        'PV
        '
        resources.ApplyResources(Me.PV, "PV")
        Me.PV.BackColor = System.Drawing.Color.Black
        Me.PV.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.PV.ForeColor = System.Drawing.Color.White
        Me.PV.Name = "PV"
        Me.PV.ReadOnly = True
        Me.PV.TabStop = False
        '
        'TableLayoutPanel3
        '
        resources.ApplyResources(Me.TableLayoutPanel3, "TableLayoutPanel3")
        Me.TableLayoutPanel2.SetColumnSpan(Me.TableLayoutPanel3, 3)
        Me.TableLayoutPanel3.Controls.Add(Me.Label3, 0, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.Label14, 2, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.TableLayoutPanel4, 3, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.OUT, 1, 0)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.ForeColor = System.Drawing.Color.Red
        Me.Label3.Name = "Label3"
        '
        'Label14
        '
        resources.ApplyResources(Me.Label14, "Label14")
        Me.Label14.ForeColor = System.Drawing.Color.Red
        Me.Label14.Name = "Label14"
        '
        'TableLayoutPanel4
        '
        resources.ApplyResources(Me.TableLayoutPanel4, "TableLayoutPanel4")
        Me.TableLayoutPanel4.Controls.Add(Me.Out1, 0, 0)
        Me.TableLayoutPanel4.Controls.Add(Me.Run, 0, 0)
        Me.TableLayoutPanel4.Controls.Add(Me.AT, 3, 0)
        Me.TableLayoutPanel4.Controls.Add(Me.ALM1, 2, 0)
        Me.TableLayoutPanel4.Name = "TableLayoutPanel4"
        '
        'Out1
        '
        resources.ApplyResources(Me.Out1, "Out1")
        Me.Out1.BackColor = System.Drawing.Color.Olive
        Me.Out1.Name = "Out1"
        '
        'Run
        '
        resources.ApplyResources(Me.Run, "Run")
        Me.Run.BackColor = System.Drawing.Color.Green
        Me.Run.Name = "Run"
        '
        'AT
        '
        resources.ApplyResources(Me.AT, "AT")
        Me.AT.BackColor = System.Drawing.Color.SaddleBrown
        Me.AT.Name = "AT"
        '
        'ALM1
        '
        resources.ApplyResources(Me.ALM1, "ALM1")
        Me.ALM1.BackColor = System.Drawing.Color.Maroon
        Me.ALM1.Name = "ALM1"
        '
        'OUT
        '
        resources.ApplyResources(Me.OUT, "OUT")
        Me.OUT.BackColor = System.Drawing.Color.Black
        Me.OUT.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.OUT.ForeColor = System.Drawing.SystemColors.Window
        Me.OUT.Name = "OUT"
        Me.OUT.ReadOnly = True
        Me.OUT.TabStop = False
        '
        '编号
        '
        Me.编号.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.编号.FormattingEnabled = True
        resources.ApplyResources(Me.编号, "编号")
        Me.编号.Name = "编号"
        '
        '电流
        '
        resources.ApplyResources(Me.电流, "电流")
        Me.电流.Name = "电流"
        '
        'Timer1
        '
        Me.Timer1.Interval = 10
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        resources.ApplyResources(Me.TabControl1, "TabControl1")
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage1.Controls.Add(Me.TableLayoutPanel1)
        resources.ApplyResources(Me.TabPage1, "TabPage1")
        Me.TabPage1.Name = "TabPage1"
        '
        'TabPage2
        '
        Me.TabPage2.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage2.Controls.Add(Me.TableLayoutPanel5)
        resources.ApplyResources(Me.TabPage2, "TabPage2")
        Me.TabPage2.Name = "TabPage2"
        '
        'TableLayoutPanel5
        '
        Me.TableLayoutPanel5.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.TableLayoutPanel5, "TableLayoutPanel5")
        Me.TableLayoutPanel5.Controls.Add(Me.Label18, 0, 1)
        Me.TableLayoutPanel5.Controls.Add(Me.Label20, 0, 3)
        Me.TableLayoutPanel5.Controls.Add(Me.Label24, 2, 2)
        Me.TableLayoutPanel5.Controls.Add(Me.Label25, 2, 3)
        Me.TableLayoutPanel5.Controls.Add(Me.TableLayoutPanel6, 0, 0)
        Me.TableLayoutPanel5.Controls.Add(Me.编号1, 1, 1)
        Me.TableLayoutPanel5.Controls.Add(Me.PlcNumInput1, 1, 2)
        Me.TableLayoutPanel5.Controls.Add(Me.Label19, 0, 4)
        Me.TableLayoutPanel5.Controls.Add(Me.Label21, 0, 2)
        Me.TableLayoutPanel5.Controls.Add(Me.PlcNumInput2, 1, 3)
        Me.TableLayoutPanel5.Controls.Add(Me.PlcNumInput3, 1, 4)
        Me.TableLayoutPanel5.Controls.Add(Me.Label22, 2, 4)
        Me.TableLayoutPanel5.Controls.Add(Me.Label23, 0, 5)
        Me.TableLayoutPanel5.Controls.Add(Me.PlcNumInput4, 1, 5)
        Me.TableLayoutPanel5.Name = "TableLayoutPanel5"
        '
        'Label18
        '
        resources.ApplyResources(Me.Label18, "Label18")
        Me.Label18.Name = "Label18"
        '
        'Label20
        '
        resources.ApplyResources(Me.Label20, "Label20")
        Me.Label20.Name = "Label20"
        '
        'Label24
        '
        resources.ApplyResources(Me.Label24, "Label24")
        Me.Label24.Name = "Label24"
        '
        'Label25
        '
        resources.ApplyResources(Me.Label25, "Label25")
        Me.Label25.Name = "Label25"
        '
        'TableLayoutPanel6
        '
        Me.TableLayoutPanel6.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        resources.ApplyResources(Me.TableLayoutPanel6, "TableLayoutPanel6")
        Me.TableLayoutPanel5.SetColumnSpan(Me.TableLayoutPanel6, 3)
        Me.TableLayoutPanel6.Controls.Add(Me.Label30, 2, 0)
        Me.TableLayoutPanel6.Controls.Add(Me.Label31, 0, 0)
        Me.TableLayoutPanel6.Controls.Add(Me.PV1, 1, 0)
        Me.TableLayoutPanel6.Name = "TableLayoutPanel6"
        '
        'Label30
        '
        resources.ApplyResources(Me.Label30, "Label30")
        Me.Label30.ForeColor = System.Drawing.Color.Red
        Me.Label30.Name = "Label30"
        '
        'Label31
        '
        resources.ApplyResources(Me.Label31, "Label31")
        Me.Label31.ForeColor = System.Drawing.Color.Red
        Me.Label31.Name = "Label31"
        '
        'PV1
        '
        resources.ApplyResources(Me.PV1, "PV1")
        Me.PV1.BackColor = System.Drawing.Color.Black
        Me.PV1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.PV1.ForeColor = System.Drawing.Color.White
        Me.PV1.Name = "PV1"
        Me.PV1.ReadOnly = True
        Me.PV1.TabStop = False
        '
        '编号1
        '
        Me.编号1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.编号1.FormattingEnabled = True
        resources.ApplyResources(Me.编号1, "编号1")
        Me.编号1.Name = "编号1"
        '
        'PlcNumInput1
        '
        Me.PlcNumInput1.Addr = 440
        resources.ApplyResources(Me.PlcNumInput1, "PlcNumInput1")
        Me.PlcNumInput1.BackColor = System.Drawing.Color.DarkBlue
        Me.PlcNumInput1.DecimalPlaces = 0
        Me.PlcNumInput1.DTType = PLCAP.DT_Type.S
        Me.PlcNumInput1.EEnabled = True
        Me.PlcNumInput1.ForeColor = System.Drawing.Color.Yellow
        Me.PlcNumInput1.Manual = False
        Me.PlcNumInput1.ManualNum = 0
        Me.PlcNumInput1.MaxDifferent = 0R
        Me.PlcNumInput1.MaxNum = 1000.0R
        Me.PlcNumInput1.MinNum = 0R
        Me.PlcNumInput1.Name = "PlcNumInput1"
        Me.PlcNumInput1.ShowMode = PLCAP.ShowModeEnum.十进制
        Me.PlcNumInput1.TabStop = False
        Me.PlcNumInput1.Type = PLCAP.Data_Type.DT
        Me.PlcNumInput1.UserNum = PLCAP._User.调机员
        '
        'Label19
        '
        resources.ApplyResources(Me.Label19, "Label19")
        Me.Label19.Name = "Label19"
        '
        'Label21
        '
        resources.ApplyResources(Me.Label21, "Label21")
        Me.Label21.Name = "Label21"
        '
        'PlcNumInput2
        '
        Me.PlcNumInput2.Addr = 441
        resources.ApplyResources(Me.PlcNumInput2, "PlcNumInput2")
        Me.PlcNumInput2.BackColor = System.Drawing.Color.DarkBlue
        Me.PlcNumInput2.DecimalPlaces = 0
        Me.PlcNumInput2.DTType = PLCAP.DT_Type.S
        Me.PlcNumInput2.EEnabled = True
        Me.PlcNumInput2.ForeColor = System.Drawing.Color.Yellow
        Me.PlcNumInput2.Manual = False
        Me.PlcNumInput2.ManualNum = 0
        Me.PlcNumInput2.MaxDifferent = 0R
        Me.PlcNumInput2.MaxNum = 1000.0R
        Me.PlcNumInput2.MinNum = 0R
        Me.PlcNumInput2.Name = "PlcNumInput2"
        Me.PlcNumInput2.ShowMode = PLCAP.ShowModeEnum.十进制
        Me.PlcNumInput2.TabStop = False
        Me.PlcNumInput2.Type = PLCAP.Data_Type.DT
        Me.PlcNumInput2.UserNum = PLCAP._User.调机员
        '
        'PlcNumInput3
        '
        Me.PlcNumInput3.Addr = 442
        resources.ApplyResources(Me.PlcNumInput3, "PlcNumInput3")
        Me.PlcNumInput3.BackColor = System.Drawing.Color.DarkBlue
        Me.PlcNumInput3.DecimalPlaces = 0
        Me.PlcNumInput3.DTType = PLCAP.DT_Type.S
        Me.PlcNumInput3.EEnabled = True
        Me.PlcNumInput3.ForeColor = System.Drawing.Color.Yellow
        Me.PlcNumInput3.Manual = False
        Me.PlcNumInput3.ManualNum = 0
        Me.PlcNumInput3.MaxDifferent = 0R
        Me.PlcNumInput3.MaxNum = 32000.0R
        Me.PlcNumInput3.MinNum = -32000.0R
        Me.PlcNumInput3.Name = "PlcNumInput3"
        Me.PlcNumInput3.ShowMode = PLCAP.ShowModeEnum.十进制
        Me.PlcNumInput3.TabStop = False
        Me.PlcNumInput3.Type = PLCAP.Data_Type.DT
        Me.PlcNumInput3.UserNum = PLCAP._User.调机员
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
        'PlcNumInput4
        '
        Me.PlcNumInput4.Addr = 443
        resources.ApplyResources(Me.PlcNumInput4, "PlcNumInput4")
        Me.PlcNumInput4.BackColor = System.Drawing.Color.DarkBlue
        Me.PlcNumInput4.DecimalPlaces = 2
        Me.PlcNumInput4.DTType = PLCAP.DT_Type.S
        Me.PlcNumInput4.EEnabled = True
        Me.PlcNumInput4.ForeColor = System.Drawing.Color.Yellow
        Me.PlcNumInput4.Manual = False
        Me.PlcNumInput4.ManualNum = 0
        Me.PlcNumInput4.MaxDifferent = 0R
        Me.PlcNumInput4.MaxNum = 10.0R
        Me.PlcNumInput4.MinNum = 0.01R
        Me.PlcNumInput4.Name = "PlcNumInput4"
        Me.PlcNumInput4.ShowMode = PLCAP.ShowModeEnum.十进制
        Me.PlcNumInput4.TabStop = False
        Me.PlcNumInput4.Type = PLCAP.Data_Type.DT
        Me.PlcNumInput4.UserNum = PLCAP._User.调机员
        '
        'RS485Form
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TabControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "RS485Form"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel2.PerformLayout()
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.TableLayoutPanel3.PerformLayout()
        Me.TableLayoutPanel4.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.TableLayoutPanel5.ResumeLayout(False)
        Me.TableLayoutPanel5.PerformLayout()
        Me.TableLayoutPanel6.ResumeLayout(False)
        Me.TableLayoutPanel6.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents Label17 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents Label8 As Label
    Friend WithEvents OUT_U As TextBox
    Friend WithEvents OUT_D As TextBox
    Friend WithEvents 温度误差 As TextBox
    Friend WithEvents ALM_U As TextBox
    Friend WithEvents ALM_D As TextBox
    Friend WithEvents Label9 As Label
    Friend WithEvents Label10 As Label
    Friend WithEvents Label11 As Label
    Friend WithEvents Label12 As Label
    Friend WithEvents Label13 As Label
    Friend WithEvents TableLayoutPanel2 As TableLayoutPanel
    Friend WithEvents Label16 As Label
    Friend WithEvents SV As TextBox
    Friend WithEvents Label15 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents PV As TextBox
    Friend WithEvents TableLayoutPanel3 As TableLayoutPanel
    Friend WithEvents Label3 As Label
    Friend WithEvents Label14 As Label
    Friend WithEvents TableLayoutPanel4 As TableLayoutPanel
    Friend WithEvents Out1 As Label
    Friend WithEvents Run As Label
    Friend WithEvents AT As Label
    Friend WithEvents ALM1 As Label
    Friend WithEvents OUT As TextBox
    Friend WithEvents 编号 As ComboBox
    Friend WithEvents Timer1 As Timer
    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents TabPage2 As TabPage
    Friend WithEvents TableLayoutPanel5 As TableLayoutPanel
    Friend WithEvents Label18 As Label
    Friend WithEvents Label19 As Label
    Friend WithEvents Label20 As Label
    Friend WithEvents Label24 As Label
    Friend WithEvents Label25 As Label
    Friend WithEvents TableLayoutPanel6 As TableLayoutPanel
    Friend WithEvents Label30 As Label
    Friend WithEvents Label31 As Label
    Friend WithEvents PV1 As TextBox
    Friend WithEvents 编号1 As ComboBox
    Friend WithEvents PlcNumInput1 As PLCNumInput
    Friend WithEvents Label21 As Label
    Friend WithEvents PlcNumInput2 As PLCNumInput
    Friend WithEvents PlcNumInput3 As PLCNumInput
    Friend WithEvents Label22 As Label
    Friend WithEvents 电流 As Label
    Friend WithEvents Label23 As Label
    Friend WithEvents PlcNumInput4 As PLCNumInput
End Class
