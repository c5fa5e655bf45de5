<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ST06DForm
    Inherits PLCForm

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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ST06DForm))
        Me.TableLayoutPanel5 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.TableLayoutPanel6 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.PV = New System.Windows.Forms.TextBox()
        Me.PlcNumInput1 = New PLCAP.PLCNumInput()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.PlcNumInput2 = New PLCAP.PLCNumInput()
        Me.PlcNumInput3 = New PLCAP.PLCNumInput()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.PlcNumInput4 = New PLCAP.PLCNumInput()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.编号 = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.站号 = New System.Windows.Forms.ComboBox()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.MyButton1 = New PLCAP.MyButton()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.TableLayoutPanel5.SuspendLayout()
        Me.TableLayoutPanel6.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel5
        '
        resources.ApplyResources(Me.TableLayoutPanel5, "TableLayoutPanel5")
        Me.TableLayoutPanel5.BackColor = System.Drawing.SystemColors.Control
        Me.TableLayoutPanel5.Controls.Add(Me.Label20, 0, 5)
        Me.TableLayoutPanel5.Controls.Add(Me.Label24, 2, 4)
        Me.TableLayoutPanel5.Controls.Add(Me.Label25, 2, 5)
        Me.TableLayoutPanel5.Controls.Add(Me.TableLayoutPanel6, 0, 0)
        Me.TableLayoutPanel5.Controls.Add(Me.PlcNumInput1, 1, 4)
        Me.TableLayoutPanel5.Controls.Add(Me.Label19, 0, 6)
        Me.TableLayoutPanel5.Controls.Add(Me.Label21, 0, 4)
        Me.TableLayoutPanel5.Controls.Add(Me.PlcNumInput2, 1, 5)
        Me.TableLayoutPanel5.Controls.Add(Me.PlcNumInput3, 1, 6)
        Me.TableLayoutPanel5.Controls.Add(Me.Label22, 2, 6)
        Me.TableLayoutPanel5.Controls.Add(Me.Label23, 0, 7)
        Me.TableLayoutPanel5.Controls.Add(Me.PlcNumInput4, 1, 7)
        Me.TableLayoutPanel5.Controls.Add(Me.Label18, 0, 2)
        Me.TableLayoutPanel5.Controls.Add(Me.编号, 1, 2)
        Me.TableLayoutPanel5.Controls.Add(Me.Label1, 0, 1)
        Me.TableLayoutPanel5.Controls.Add(Me.站号, 1, 1)
        Me.TableLayoutPanel5.Controls.Add(Me.TableLayoutPanel1, 0, 3)
        Me.TableLayoutPanel5.Controls.Add(Me.Label3, 2, 2)
        Me.TableLayoutPanel5.Name = "TableLayoutPanel5"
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
        resources.ApplyResources(Me.TableLayoutPanel6, "TableLayoutPanel6")
        Me.TableLayoutPanel6.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.TableLayoutPanel5.SetColumnSpan(Me.TableLayoutPanel6, 3)
        Me.TableLayoutPanel6.Controls.Add(Me.Label30, 2, 0)
        Me.TableLayoutPanel6.Controls.Add(Me.Label31, 0, 0)
        Me.TableLayoutPanel6.Controls.Add(Me.PV, 1, 0)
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
        'PlcNumInput1
        '
        resources.ApplyResources(Me.PlcNumInput1, "PlcNumInput1")
        Me.PlcNumInput1.Addr = 440
        Me.PlcNumInput1.BackColor = System.Drawing.Color.DarkBlue
        Me.PlcNumInput1.DecimalPlaces = CType(0, Byte)
        Me.PlcNumInput1.DTType = PLCAP.DT_Type.S
        Me.PlcNumInput1.EEnabled = True
        Me.PlcNumInput1.ForeColor = System.Drawing.Color.Yellow
        Me.PlcNumInput1.Manual = False
        Me.PlcNumInput1.ManualNum = 0
        Me.PlcNumInput1.MaxDifferent = 0.0R
        Me.PlcNumInput1.MaxNum = 1000.0R
        Me.PlcNumInput1.MinNum = 0.0R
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
        resources.ApplyResources(Me.PlcNumInput2, "PlcNumInput2")
        Me.PlcNumInput2.Addr = 441
        Me.PlcNumInput2.BackColor = System.Drawing.Color.DarkBlue
        Me.PlcNumInput2.DecimalPlaces = CType(0, Byte)
        Me.PlcNumInput2.DTType = PLCAP.DT_Type.S
        Me.PlcNumInput2.EEnabled = True
        Me.PlcNumInput2.ForeColor = System.Drawing.Color.Yellow
        Me.PlcNumInput2.Manual = False
        Me.PlcNumInput2.ManualNum = 0
        Me.PlcNumInput2.MaxDifferent = 0.0R
        Me.PlcNumInput2.MaxNum = 1000.0R
        Me.PlcNumInput2.MinNum = 0.0R
        Me.PlcNumInput2.Name = "PlcNumInput2"
        Me.PlcNumInput2.ShowMode = PLCAP.ShowModeEnum.十进制
        Me.PlcNumInput2.TabStop = False
        Me.PlcNumInput2.Type = PLCAP.Data_Type.DT
        Me.PlcNumInput2.UserNum = PLCAP._User.调机员
        '
        'PlcNumInput3
        '
        resources.ApplyResources(Me.PlcNumInput3, "PlcNumInput3")
        Me.PlcNumInput3.Addr = 442
        Me.PlcNumInput3.BackColor = System.Drawing.Color.DarkBlue
        Me.PlcNumInput3.DecimalPlaces = CType(0, Byte)
        Me.PlcNumInput3.DTType = PLCAP.DT_Type.S
        Me.PlcNumInput3.EEnabled = True
        Me.PlcNumInput3.ForeColor = System.Drawing.Color.Yellow
        Me.PlcNumInput3.Manual = False
        Me.PlcNumInput3.ManualNum = 0
        Me.PlcNumInput3.MaxDifferent = 0.0R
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
        resources.ApplyResources(Me.PlcNumInput4, "PlcNumInput4")
        Me.PlcNumInput4.Addr = 443
        Me.PlcNumInput4.BackColor = System.Drawing.Color.DarkBlue
        Me.PlcNumInput4.DecimalPlaces = CType(2, Byte)
        Me.PlcNumInput4.DTType = PLCAP.DT_Type.S
        Me.PlcNumInput4.EEnabled = True
        Me.PlcNumInput4.ForeColor = System.Drawing.Color.Yellow
        Me.PlcNumInput4.Manual = False
        Me.PlcNumInput4.ManualNum = 0
        Me.PlcNumInput4.MaxDifferent = 0.0R
        Me.PlcNumInput4.MaxNum = 10.0R
        Me.PlcNumInput4.MinNum = 0.01R
        Me.PlcNumInput4.Name = "PlcNumInput4"
        Me.PlcNumInput4.ShowMode = PLCAP.ShowModeEnum.十进制
        Me.PlcNumInput4.TabStop = False
        Me.PlcNumInput4.Type = PLCAP.Data_Type.DT
        Me.PlcNumInput4.UserNum = PLCAP._User.调机员
        '
        'Label18
        '
        resources.ApplyResources(Me.Label18, "Label18")
        Me.Label18.Name = "Label18"
        '
        '编号
        '
        resources.ApplyResources(Me.编号, "编号")
        Me.编号.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.编号.FormattingEnabled = True
        Me.编号.Items.AddRange(New Object() {resources.GetString("编号.Items"), resources.GetString("编号.Items1"), resources.GetString("编号.Items2"), resources.GetString("编号.Items3"), resources.GetString("编号.Items4"), resources.GetString("编号.Items5")})
        Me.编号.Name = "编号"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        '站号
        '
        resources.ApplyResources(Me.站号, "站号")
        Me.站号.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.站号.FormattingEnabled = True
        Me.站号.Name = "站号"
        '
        'TableLayoutPanel1
        '
        resources.ApplyResources(Me.TableLayoutPanel1, "TableLayoutPanel1")
        Me.TableLayoutPanel5.SetColumnSpan(Me.TableLayoutPanel1, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.Label2, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.MyButton1, 0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'MyButton1
        '
        resources.ApplyResources(Me.MyButton1, "MyButton1")
        Me.MyButton1.Door = False
        Me.MyButton1.DoorNum = CType(0, Short)
        Me.MyButton1.EEnabled = True
        Me.MyButton1.Manual = True
        Me.MyButton1.ManualNum = CType(0, Short)
        Me.MyButton1.Name = "MyButton1"
        Me.MyButton1.TabStop = False
        Me.MyButton1.UserNum = PLCAP._User.操作员
        Me.MyButton1.UseVisualStyleBackColor = True
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'Timer1
        '
        Me.Timer1.Interval = 10
        '
        'ST06DForm
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TableLayoutPanel5)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ST06DForm"
        Me.TableLayoutPanel5.ResumeLayout(False)
        Me.TableLayoutPanel5.PerformLayout()
        Me.TableLayoutPanel6.ResumeLayout(False)
        Me.TableLayoutPanel6.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents TableLayoutPanel5 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents TableLayoutPanel6 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents PV As System.Windows.Forms.TextBox
    Friend WithEvents 编号 As System.Windows.Forms.ComboBox
    Friend WithEvents PlcNumInput1 As PLCAP.PLCNumInput
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents PlcNumInput2 As PLCAP.PLCNumInput
    Friend WithEvents PlcNumInput3 As PLCAP.PLCNumInput
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents PlcNumInput4 As PLCAP.PLCNumInput
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents 站号 As System.Windows.Forms.ComboBox
    Friend WithEvents MyButton1 As PLCAP.MyButton
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As Label
End Class
