<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UserForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UserForm))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.JT_dbDataSet = New PLCAP.JT_dbDataSet()
        Me.UserBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.UserTableAdapter = New PLCAP.JT_dbDataSetTableAdapters.UserTableAdapter()
        Me.UserDataGridView = New System.Windows.Forms.DataGridView()
        Me.ID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CardID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.LonginBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.LonginTableAdapter = New PLCAP.JT_dbDataSetTableAdapters.longinTableAdapter()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.password = New MyTextBox_()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.新增 = New System.Windows.Forms.Button()
        Me.删除 = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        CType(Me.JT_dbDataSet, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UserBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UserDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LonginBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'JT_dbDataSet
        '
        Me.JT_dbDataSet.DataSetName = "JT_dbDataSet"
        Me.JT_dbDataSet.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema
        '
        'UserBindingSource
        '
        Me.UserBindingSource.DataMember = "User"
        Me.UserBindingSource.DataSource = Me.JT_dbDataSet
        '
        'UserTableAdapter
        '
        Me.UserTableAdapter.ClearBeforeFill = True
        '
        'UserDataGridView
        '
        resources.ApplyResources(Me.UserDataGridView, "UserDataGridView")
        Me.UserDataGridView.AllowUserToAddRows = False
        Me.UserDataGridView.AllowUserToDeleteRows = False
        Me.UserDataGridView.AllowUserToResizeColumns = False
        Me.UserDataGridView.AllowUserToResizeRows = False
        Me.UserDataGridView.AutoGenerateColumns = False
        Me.UserDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.UserDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ID, Me.CardID, Me.DataGridViewTextBoxColumn2, Me.DataGridViewTextBoxColumn4})
        Me.TableLayoutPanel1.SetColumnSpan(Me.UserDataGridView, 5)
        Me.UserDataGridView.DataSource = Me.UserBindingSource
        Me.UserDataGridView.MultiSelect = False
        Me.UserDataGridView.Name = "UserDataGridView"
        Me.UserDataGridView.RowHeadersVisible = False
        Me.UserDataGridView.RowTemplate.Height = 23
        Me.UserDataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        '
        'ID
        '
        Me.ID.DataPropertyName = "ID"
        resources.ApplyResources(Me.ID, "ID")
        Me.ID.Name = "ID"
        Me.ID.ReadOnly = True
        Me.ID.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.ID.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'CardID
        '
        Me.CardID.DataPropertyName = "CardID"
        DataGridViewCellStyle1.NullValue = Nothing
        Me.CardID.DefaultCellStyle = DataGridViewCellStyle1
        resources.ApplyResources(Me.CardID, "CardID")
        Me.CardID.Name = "CardID"
        Me.CardID.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.DataPropertyName = "loginName"
        resources.ApplyResources(Me.DataGridViewTextBoxColumn2, "DataGridViewTextBoxColumn2")
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DataGridViewTextBoxColumn4
        '
        Me.DataGridViewTextBoxColumn4.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DataGridViewTextBoxColumn4.DataPropertyName = "loginLeve"
        Me.DataGridViewTextBoxColumn4.DataSource = Me.LonginBindingSource
        Me.DataGridViewTextBoxColumn4.DisplayMember = "Type"
        resources.ApplyResources(Me.DataGridViewTextBoxColumn4, "DataGridViewTextBoxColumn4")
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        Me.DataGridViewTextBoxColumn4.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridViewTextBoxColumn4.ValueMember = "ID"
        '
        'LonginBindingSource
        '
        Me.LonginBindingSource.DataMember = "longin"
        Me.LonginBindingSource.DataSource = Me.JT_dbDataSet
        '
        'LonginTableAdapter
        '
        Me.LonginTableAdapter.ClearBeforeFill = True
        '
        'TableLayoutPanel1
        '
        resources.ApplyResources(Me.TableLayoutPanel1, "TableLayoutPanel1")
        Me.TableLayoutPanel1.Controls.Add(Me.UserDataGridView, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.password, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Label1, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.新增, 2, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.删除, 3, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Button1, 4, 1)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        '
        'password
        '
        resources.ApplyResources(Me.password, "password")
        Me.password.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.UserBindingSource, "loginPassword", True))
        Me.password.EEnabled = True
        Me.password.Manual = False
        Me.password.Name = "password"
        Me.password.TabStop = False
        Me.password.UserNum = Module1._User.调机员
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        '新增
        '
        resources.ApplyResources(Me.新增, "新增")
        Me.新增.Name = "新增"
        Me.新增.UseVisualStyleBackColor = True
        '
        '删除
        '
        resources.ApplyResources(Me.删除, "删除")
        Me.删除.Name = "删除"
        Me.删除.UseVisualStyleBackColor = True
        '
        'Button1
        '
        resources.ApplyResources(Me.Button1, "Button1")
        Me.Button1.Name = "Button1"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'UserForm
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "UserForm"
        CType(Me.JT_dbDataSet, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UserBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UserDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LonginBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents JT_dbDataSet As PLCAP.JT_dbDataSet
    Friend WithEvents UserBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents UserTableAdapter As PLCAP.JT_dbDataSetTableAdapters.UserTableAdapter
    Friend WithEvents UserDataGridView As System.Windows.Forms.DataGridView
    Friend WithEvents LonginTableAdapter As PLCAP.JT_dbDataSetTableAdapters.longinTableAdapter
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents password As MyTextBox_
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents 新增 As System.Windows.Forms.Button
    Friend WithEvents 删除 As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents LonginBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents ID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CardID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn4 As System.Windows.Forms.DataGridViewComboBoxColumn
End Class
