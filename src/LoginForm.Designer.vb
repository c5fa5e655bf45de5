<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LoginForm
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

    Friend WithEvents LogoPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents UsernameLabel As System.Windows.Forms.Label
    Friend WithEvents PasswordLabel As System.Windows.Forms.Label
    Friend WithEvents PasswordTextBox As System.Windows.Forms.TextBox
    Friend WithEvents OK As System.Windows.Forms.Button
    Friend WithEvents Cancel As System.Windows.Forms.Button

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LoginForm))
        Me.UsernameLabel = New System.Windows.Forms.Label()
        Me.PasswordLabel = New System.Windows.Forms.Label()
        Me.PasswordTextBox = New System.Windows.Forms.TextBox()
        Me.OK = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.UserComboBox = New System.Windows.Forms.ComboBox()
        Me.Db_jtDataSet = New PLCAP.JT_dbDataSet()
        Me.LonginBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.LonginTableAdapter = New PLCAP.JT_dbDataSetTableAdapters.longinTableAdapter()
        Me.UserTableAdapter = New PLCAP.JT_dbDataSetTableAdapters.UserTableAdapter()
        Me.用户管理 = New PLCAP.MyButton()
        Me.LogoPictureBox = New System.Windows.Forms.PictureBox()
        CType(Me.Db_jtDataSet, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LonginBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LogoPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'UsernameLabel
        '
        resources.ApplyResources(Me.UsernameLabel, "UsernameLabel")
        Me.UsernameLabel.Name = "UsernameLabel"
        '
        'PasswordLabel
        '
        resources.ApplyResources(Me.PasswordLabel, "PasswordLabel")
        Me.PasswordLabel.Name = "PasswordLabel"
        '
        'PasswordTextBox
        '
        resources.ApplyResources(Me.PasswordTextBox, "PasswordTextBox")
        Me.PasswordTextBox.Name = "PasswordTextBox"
        '
        'OK
        '
        resources.ApplyResources(Me.OK, "OK")
        Me.OK.Name = "OK"
        '
        'Cancel
        '
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.Cancel, "Cancel")
        Me.Cancel.Name = "Cancel"
        '
        'UserComboBox
        '
        Me.UserComboBox.DisplayMember = "loginName"
        Me.UserComboBox.FormattingEnabled = True
        resources.ApplyResources(Me.UserComboBox, "UserComboBox")
        Me.UserComboBox.Name = "UserComboBox"
        Me.UserComboBox.ValueMember = "loginName"
        '
        'Db_jtDataSet
        '
        Me.Db_jtDataSet.DataSetName = "JT_dbDataSet"
        Me.Db_jtDataSet.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema
        '
        'LonginBindingSource
        '
        Me.LonginBindingSource.DataMember = "longin"
        Me.LonginBindingSource.DataSource = Me.Db_jtDataSet
        '
        'LonginTableAdapter
        '
        Me.LonginTableAdapter.ClearBeforeFill = True
        '
        'UserTableAdapter
        '
        Me.UserTableAdapter.ClearBeforeFill = True
        '
        '用户管理
        '
        resources.ApplyResources(Me.用户管理, "用户管理")
        Me.用户管理.Door = False
        Me.用户管理.DoorNum = 0
        Me.用户管理.EEnabled = True
        Me.用户管理.Manual = False
        Me.用户管理.Name = "用户管理"
        Me.用户管理.TabStop = False
        Me.用户管理.UserNum = PLCAP.Module1._User.调机员
        Me.用户管理.UseVisualStyleBackColor = True
        '
        'LogoPictureBox
        '
        resources.ApplyResources(Me.LogoPictureBox, "LogoPictureBox")
        Me.LogoPictureBox.Name = "LogoPictureBox"
        Me.LogoPictureBox.TabStop = False
        '
        'LoginForm
        '
        Me.AcceptButton = Me.OK
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel
        Me.Controls.Add(Me.用户管理)
        Me.Controls.Add(Me.UserComboBox)
        Me.Controls.Add(Me.Cancel)
        Me.Controls.Add(Me.OK)
        Me.Controls.Add(Me.PasswordTextBox)
        Me.Controls.Add(Me.PasswordLabel)
        Me.Controls.Add(Me.UsernameLabel)
        Me.Controls.Add(Me.LogoPictureBox)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "LoginForm"
        Me.ShowInTaskbar = False
        CType(Me.Db_jtDataSet, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LonginBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LogoPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents UserComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents Db_jtDataSet As PLCAP.JT_dbDataSet
    Friend WithEvents LonginBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents LonginTableAdapter As PLCAP.JT_dbDataSetTableAdapters.longinTableAdapter
    Friend WithEvents UserTableAdapter As PLCAP.JT_dbDataSetTableAdapters.UserTableAdapter
    Friend WithEvents 用户管理 As PLCAP.MyButton

End Class
