<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class NewUserForm
    Inherits PLCForm

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(NewUserForm))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.用户 = New System.Windows.Forms.TextBox()
        Me.输入密码 = New System.Windows.Forms.TextBox()
        Me.再次输入 = New System.Windows.Forms.TextBox()
        Me.OK = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.权限 = New System.Windows.Forms.ComboBox()
        Me.LonginBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.JT_dbDataSet = New PLCAP.JT_dbDataSet()
        Me.LonginTableAdapter = New PLCAP.JT_dbDataSetTableAdapters.longinTableAdapter()
        Me.UserTableAdapter = New PLCAP.JT_dbDataSetTableAdapters.UserTableAdapter()
        Me.UserBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.Label5 = New System.Windows.Forms.Label()
        Me.卡号 = New System.Windows.Forms.TextBox()
        CType(Me.LonginBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.JT_dbDataSet, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UserBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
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
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        '用户
        '
        resources.ApplyResources(Me.用户, "用户")
        Me.用户.Name = "用户"
        '
        '输入密码
        '
        resources.ApplyResources(Me.输入密码, "输入密码")
        Me.输入密码.Name = "输入密码"
        '
        '再次输入
        '
        resources.ApplyResources(Me.再次输入, "再次输入")
        Me.再次输入.Name = "再次输入"
        '
        'OK
        '
        resources.ApplyResources(Me.OK, "OK")
        Me.OK.Name = "OK"
        Me.OK.UseVisualStyleBackColor = True
        '
        'Cancel
        '
        resources.ApplyResources(Me.Cancel, "Cancel")
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.Name = "Cancel"
        Me.Cancel.UseVisualStyleBackColor = True
        '
        '权限
        '
        resources.ApplyResources(Me.权限, "权限")
        Me.权限.DataSource = Me.LonginBindingSource
        Me.权限.DisplayMember = "Type"
        Me.权限.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.权限.FormattingEnabled = True
        Me.权限.Name = "权限"
        Me.权限.ValueMember = "ID"
        '
        'LonginBindingSource
        '
        Me.LonginBindingSource.DataMember = "longin"
        Me.LonginBindingSource.DataSource = Me.JT_dbDataSet
        '
        'JT_dbDataSet
        '
        Me.JT_dbDataSet.DataSetName = "JT_dbDataSet"
        Me.JT_dbDataSet.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema
        '
        'LonginTableAdapter
        '
        Me.LonginTableAdapter.ClearBeforeFill = True
        '
        'UserTableAdapter
        '
        Me.UserTableAdapter.ClearBeforeFill = True
        '
        'UserBindingSource
        '
        Me.UserBindingSource.DataMember = "User"
        Me.UserBindingSource.DataSource = Me.JT_dbDataSet
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        '卡号
        '
        resources.ApplyResources(Me.卡号, "卡号")
        Me.卡号.Name = "卡号"
        '
        'NewUserForm
        '
        Me.AcceptButton = Me.OK
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel
        Me.Controls.Add(Me.卡号)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.权限)
        Me.Controls.Add(Me.Cancel)
        Me.Controls.Add(Me.OK)
        Me.Controls.Add(Me.再次输入)
        Me.Controls.Add(Me.输入密码)
        Me.Controls.Add(Me.用户)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "NewUserForm"
        CType(Me.LonginBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.JT_dbDataSet, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UserBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents 用户 As TextBox
    Friend WithEvents 输入密码 As TextBox
    Friend WithEvents 再次输入 As TextBox
    Friend WithEvents OK As Button
    Friend WithEvents Cancel As Button
    Friend WithEvents 权限 As ComboBox
    Friend WithEvents JT_dbDataSet As JT_dbDataSet
    Friend WithEvents LonginBindingSource As BindingSource
    Friend WithEvents LonginTableAdapter As JT_dbDataSetTableAdapters.longinTableAdapter
    Friend WithEvents UserTableAdapter As JT_dbDataSetTableAdapters.UserTableAdapter
    Friend WithEvents UserBindingSource As BindingSource
    Friend WithEvents Label5 As Label
    Friend WithEvents 卡号 As TextBox
End Class
