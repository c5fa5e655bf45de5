<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CCDForm
    Inherits PLCForm

    '窗体重写 Dispose，以清理组件列表。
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CCDForm))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.X_R = New PLCButton()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Y_R = New PLCButton()
        Me.Y_F = New PLCButton()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.原画 = New System.Windows.Forms.ToolStripButton()
        Me.自适应 = New System.Windows.Forms.ToolStripButton()
        Me.放大 = New System.Windows.Forms.ToolStripButton()
        Me.缩小 = New System.Windows.Forms.ToolStripButton()
        Me.选择 = New System.Windows.Forms.ToolStripButton()
        Me.掌形 = New System.Windows.Forms.ToolStripButton()
        Me.X_F = New PLCButton()
        Me.AxCWIMAQViewer1 = New Vision.ImageViewer()
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
        Me.X = New MyNumericUpDown()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Y = New MyNumericUpDown()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.C = New MyNumericUpDown()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.TableLayoutPanel1.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.TableLayoutPanel3.SuspendLayout()
        CType(Me.X, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Y, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.C, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        resources.ApplyResources(Me.TableLayoutPanel1, "TableLayoutPanel1")
        Me.TableLayoutPanel1.Controls.Add(Me.X_R, 1, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.Button2, 5, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.Y_R, 2, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.Y_F, 2, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.ToolStrip1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.X_F, 3, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.AxCWIMAQViewer1, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.TableLayoutPanel3, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.Button1, 5, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.Button3, 4, 2)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        '
        'X_R
        '
        Me.X_R.Affirm = False
        resources.ApplyResources(Me.X_R, "X_R")
        Me.X_R.BackColor = System.Drawing.SystemColors.Control
        Me.X_R.Door = True
        Me.X_R.DoorNum = 0
        Me.X_R.EEnabled = True
        Me.X_R.ImageKeyNum = 4
        Me.X_R.ImageList = Me.ImageList1
        Me.X_R.Manual = False
        Me.X_R.ManualNum = 0
        Me.X_R.Name = "X_R"
        Me.X_R.OffColor = System.Drawing.SystemColors.Control
        Me.X_R.OnColor = System.Drawing.SystemColors.Control
        Me.X_R.RAddr = 0.0R
        Me.X_R.Reverse = False
        Me.TableLayoutPanel1.SetRowSpan(Me.X_R, 2)
        Me.X_R.RType = Module1.Bit_Type.Axis_JOG_N
        Me.X_R.SetType = Module1._SetType.复归型
        Me.X_R.StrDatabaseEN = True
        Me.X_R.TabStop = False
        Me.X_R.UserNum = Module1._User.操作员
        Me.X_R.UseVisualStyleBackColor = True
        Me.X_R.WAddr = 0.0R
        Me.X_R.WType = Module1.Bit_Type.Axis_JOG_N
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.White
        Me.ImageList1.Images.SetKeyName(0, "D.jpg")
        Me.ImageList1.Images.SetKeyName(1, "C1.jpg")
        Me.ImageList1.Images.SetKeyName(2, "C.jpg")
        Me.ImageList1.Images.SetKeyName(3, "B2.jpg")
        Me.ImageList1.Images.SetKeyName(4, "B1.jpg")
        Me.ImageList1.Images.SetKeyName(5, "A1.jpg")
        Me.ImageList1.Images.SetKeyName(6, "A.jpg")
        Me.ImageList1.Images.SetKeyName(7, "A2.jpg")
        Me.ImageList1.Images.SetKeyName(8, "B.jpg")
        Me.ImageList1.Images.SetKeyName(9, "B3.jpg")
        Me.ImageList1.Images.SetKeyName(10, "C2.jpg")
        Me.ImageList1.Images.SetKeyName(11, "D1.jpg")
        Me.ImageList1.Images.SetKeyName(12, "E1.jpg")
        Me.ImageList1.Images.SetKeyName(13, "E2.jpg")
        Me.ImageList1.Images.SetKeyName(14, "E.jpg")
        Me.ImageList1.Images.SetKeyName(15, "F1.jpg")
        Me.ImageList1.Images.SetKeyName(16, "F2.jpg")
        Me.ImageList1.Images.SetKeyName(17, "F.jpg")
        '
        'Button2
        '
        resources.ApplyResources(Me.Button2, "Button2")
        Me.Button2.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button2.Name = "Button2"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Y_R
        '
        Me.Y_R.Affirm = False
        resources.ApplyResources(Me.Y_R, "Y_R")
        Me.Y_R.BackColor = System.Drawing.SystemColors.Control
        Me.Y_R.Door = True
        Me.Y_R.DoorNum = 0
        Me.Y_R.EEnabled = True
        Me.Y_R.ImageKeyNum = 2
        Me.Y_R.ImageList = Me.ImageList1
        Me.Y_R.Manual = False
        Me.Y_R.ManualNum = 0
        Me.Y_R.Name = "Y_R"
        Me.Y_R.OffColor = System.Drawing.SystemColors.Control
        Me.Y_R.OnColor = System.Drawing.SystemColors.Control
        Me.Y_R.RAddr = 1.0R
        Me.Y_R.Reverse = False
        Me.Y_R.RType = Module1.Bit_Type.Axis_JOG_N
        Me.Y_R.SetType = Module1._SetType.复归型
        Me.Y_R.StrDatabaseEN = True
        Me.Y_R.TabStop = False
        Me.Y_R.UserNum = Module1._User.操作员
        Me.Y_R.UseVisualStyleBackColor = True
        Me.Y_R.WAddr = 1.0R
        Me.Y_R.WType = Module1.Bit_Type.Axis_JOG_N
        '
        'Y_F
        '
        Me.Y_F.Affirm = False
        resources.ApplyResources(Me.Y_F, "Y_F")
        Me.Y_F.BackColor = System.Drawing.SystemColors.Control
        Me.Y_F.Door = True
        Me.Y_F.DoorNum = 0
        Me.Y_F.EEnabled = True
        Me.Y_F.ImageKeyNum = 0
        Me.Y_F.ImageList = Me.ImageList1
        Me.Y_F.Manual = False
        Me.Y_F.ManualNum = 0
        Me.Y_F.Name = "Y_F"
        Me.Y_F.OffColor = System.Drawing.SystemColors.Control
        Me.Y_F.OnColor = System.Drawing.SystemColors.Control
        Me.Y_F.RAddr = 1.0R
        Me.Y_F.Reverse = False
        Me.Y_F.RType = Module1.Bit_Type.Axis_JOG_P
        Me.Y_F.SetType = Module1._SetType.复归型
        Me.Y_F.StrDatabaseEN = True
        Me.Y_F.TabStop = False
        Me.Y_F.UserNum = Module1._User.操作员
        Me.Y_F.UseVisualStyleBackColor = True
        Me.Y_F.WAddr = 1.0R
        Me.Y_F.WType = Module1.Bit_Type.Axis_JOG_P
        '
        'ToolStrip1
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.ToolStrip1, 6)
        resources.ApplyResources(Me.ToolStrip1, "ToolStrip1")
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.原画, Me.自适应, Me.放大, Me.缩小, Me.选择, Me.掌形})
        Me.ToolStrip1.Name = "ToolStrip1"
        '
        '原画
        '
        Me.原画.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.原画.Image = My.Resources.Resources.原图
        resources.ApplyResources(Me.原画, "原画")
        Me.原画.Name = "原画"
        '
        '自适应
        '
        Me.自适应.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.自适应.Image = My.Resources.Resources.自适应
        resources.ApplyResources(Me.自适应, "自适应")
        Me.自适应.Name = "自适应"
        '
        '放大
        '
        Me.放大.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.放大.Image = My.Resources.Resources.ZoomInHS
        resources.ApplyResources(Me.放大, "放大")
        Me.放大.Name = "放大"
        '
        '缩小
        '
        Me.缩小.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.缩小.Image = My.Resources.Resources.ZoomOutHS
        resources.ApplyResources(Me.缩小, "缩小")
        Me.缩小.Name = "缩小"
        '
        '选择
        '
        Me.选择.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.选择.Image = My.Resources.Resources.Pointer
        resources.ApplyResources(Me.选择, "选择")
        Me.选择.Name = "选择"
        '
        '掌形
        '
        Me.掌形.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.掌形.Image = My.Resources.Resources.BreakpointHS
        resources.ApplyResources(Me.掌形, "掌形")
        Me.掌形.Name = "掌形"
        '
        'X_F
        '
        Me.X_F.Affirm = False
        resources.ApplyResources(Me.X_F, "X_F")
        Me.X_F.BackColor = System.Drawing.SystemColors.Control
        Me.X_F.Door = True
        Me.X_F.DoorNum = 0
        Me.X_F.EEnabled = True
        Me.X_F.ImageKeyNum = 6
        Me.X_F.ImageList = Me.ImageList1
        Me.X_F.Manual = False
        Me.X_F.ManualNum = 0
        Me.X_F.Name = "X_F"
        Me.X_F.OffColor = System.Drawing.SystemColors.Control
        Me.X_F.OnColor = System.Drawing.SystemColors.Control
        Me.X_F.RAddr = 0.0R
        Me.X_F.Reverse = False
        Me.TableLayoutPanel1.SetRowSpan(Me.X_F, 2)
        Me.X_F.RType = Module1.Bit_Type.Axis_JOG_P
        Me.X_F.SetType = Module1._SetType.复归型
        Me.X_F.StrDatabaseEN = True
        Me.X_F.TabStop = False
        Me.X_F.UserNum = Module1._User.操作员
        Me.X_F.UseVisualStyleBackColor = True
        Me.X_F.WAddr = 0.0R
        Me.X_F.WType = Module1.Bit_Type.Axis_JOG_P
        '
        'AxCWIMAQViewer1
        '
        Me.AxCWIMAQViewer1.ActiveTool = Vision.ImageViewer.ViewerTools.None
        resources.ApplyResources(Me.AxCWIMAQViewer1, "AxCWIMAQViewer1")
        Me.AxCWIMAQViewer1.BackColor = System.Drawing.SystemColors.Control
        Me.AxCWIMAQViewer1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TableLayoutPanel1.SetColumnSpan(Me.AxCWIMAQViewer1, 6)
        Me.AxCWIMAQViewer1.LimitMinZoom = True
        Me.AxCWIMAQViewer1.Name = "AxCWIMAQViewer1"
        Me.AxCWIMAQViewer1.OverlayAutoDel = False
        Me.AxCWIMAQViewer1.ShowImageInfo = False
        Me.AxCWIMAQViewer1.Zoom = 1.0R
        Me.AxCWIMAQViewer1.ZoomToFit = True
        '
        'TableLayoutPanel3
        '
        resources.ApplyResources(Me.TableLayoutPanel3, "TableLayoutPanel3")
        Me.TableLayoutPanel3.Controls.Add(Me.X, 1, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.Label1, 0, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.Label2, 0, 1)
        Me.TableLayoutPanel3.Controls.Add(Me.Y, 1, 1)
        Me.TableLayoutPanel3.Controls.Add(Me.Label3, 0, 2)
        Me.TableLayoutPanel3.Controls.Add(Me.C, 1, 2)
        Me.TableLayoutPanel3.Controls.Add(Me.Label4, 2, 2)
        Me.TableLayoutPanel3.Controls.Add(Me.Label5, 2, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.Label6, 2, 1)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        Me.TableLayoutPanel1.SetRowSpan(Me.TableLayoutPanel3, 2)
        '
        'X
        '
        resources.ApplyResources(Me.X, "X")
        Me.X.BackColor = System.Drawing.Color.DarkBlue
        Me.X.ClickEdit = False
        Me.X.EEnabled = True
        Me.X.ForeColor = System.Drawing.Color.Yellow
        Me.X.Manual = False
        Me.X.ManualNum = 0
        Me.X.MaxDifferent = 0.0R
        Me.X.Maximum = New Decimal(New Integer() {1410065407, 2, 0, 0})
        Me.X.Minimum = New Decimal(New Integer() {1410065407, 2, 0, -2147483648})
        Me.X.Name = "X"
        Me.X.TabStop = False
        Me.X.UserNum = Module1._User.来宾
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
        'Y
        '
        resources.ApplyResources(Me.Y, "Y")
        Me.Y.BackColor = System.Drawing.Color.DarkBlue
        Me.Y.ClickEdit = False
        Me.Y.EEnabled = True
        Me.Y.ForeColor = System.Drawing.Color.Yellow
        Me.Y.Manual = False
        Me.Y.ManualNum = 0
        Me.Y.MaxDifferent = 0.0R
        Me.Y.Maximum = New Decimal(New Integer() {1410065407, 2, 0, 0})
        Me.Y.Minimum = New Decimal(New Integer() {1410065407, 2, 0, -2147483648})
        Me.Y.Name = "Y"
        Me.Y.TabStop = False
        Me.Y.UserNum = Module1._User.来宾
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'C
        '
        resources.ApplyResources(Me.C, "C")
        Me.C.BackColor = System.Drawing.Color.DarkBlue
        Me.C.ClickEdit = False
        Me.C.DecimalPlaces = 2
        Me.C.EEnabled = True
        Me.C.ForeColor = System.Drawing.Color.Yellow
        Me.C.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.C.Manual = False
        Me.C.ManualNum = 0
        Me.C.MaxDifferent = 0.0R
        Me.C.Maximum = New Decimal(New Integer() {180, 0, 0, 0})
        Me.C.Minimum = New Decimal(New Integer() {180, 0, 0, -2147483648})
        Me.C.Name = "C"
        Me.C.TabStop = False
        Me.C.UserNum = Module1._User.来宾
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
        'Button1
        '
        resources.ApplyResources(Me.Button1, "Button1")
        Me.Button1.Name = "Button1"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Button3
        '
        resources.ApplyResources(Me.Button3, "Button3")
        Me.Button3.Name = "Button3"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'Timer1
        '
        Me.Timer1.Interval = 50
        '
        'Timer2
        '
        '
        'CCDForm
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.Name = "CCDForm"
        Me.TopMost = True
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.TableLayoutPanel3.PerformLayout()
        CType(Me.X, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Y, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.C, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents AxCWIMAQViewer1 As Vision.ImageViewer
    Friend WithEvents TableLayoutPanel3 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents X As MyNumericUpDown
    Friend WithEvents Y As MyNumericUpDown
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents 原画 As System.Windows.Forms.ToolStripButton
    Friend WithEvents 自适应 As System.Windows.Forms.ToolStripButton
    Friend WithEvents 放大 As System.Windows.Forms.ToolStripButton
    Friend WithEvents 缩小 As System.Windows.Forms.ToolStripButton
    Friend WithEvents 选择 As System.Windows.Forms.ToolStripButton
    Friend WithEvents 掌形 As System.Windows.Forms.ToolStripButton
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents C As MyNumericUpDown
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents X_R As PLCButton
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents Y_F As PLCButton
    Friend WithEvents X_F As PLCButton
    Friend WithEvents Y_R As PLCButton
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Timer2 As System.Windows.Forms.Timer
    Friend WithEvents Button3 As System.Windows.Forms.Button
End Class
