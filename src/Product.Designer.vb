Partial Class Product
    Inherits System.Windows.Forms.UserControl

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Product))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.PrescriptionDataGridView = New System.Windows.Forms.DataGridView()
        Me.PrescriptionBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.ProductDataSet = New PLCAP.ProductDataSet()
        Me.MyTextBox_1 = New PLCAP.MyTextBox_()
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
        Me.当前 = New PLCAP.MyButton()
        Me.加载 = New PLCAP.MyButton()
        Me.新建 = New PLCAP.MyButton()
        Me.删除 = New PLCAP.MyButton()
        Me.TableLayoutPanel4 = New System.Windows.Forms.TableLayoutPanel()
        Me.MyTextBox_3 = New PLCAP.MyTextBox_()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.MyTextBox_2 = New PLCAP.MyTextBox_()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.MyTextBox_4 = New PLCAP.MyTextBox_()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.ProductLogDataGridView = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ProductLogBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.ProductLogDataSet = New PLCAP.ProductLogDataSet()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.TableLayoutPanel5 = New System.Windows.Forms.TableLayoutPanel()
        Me.PrescriptionDataGridView1 = New System.Windows.Forms.DataGridView()
        Me.PrescriptionBindingSource1 = New System.Windows.Forms.BindingSource(Me.components)
        Me.ProductDataSet1 = New PLCAP.ProductDataSet()
        Me.MyTextBox_5 = New PLCAP.MyTextBox_()
        Me.PrescriptionTableAdapter = New PLCAP.ProductDataSetTableAdapters.prescriptionTableAdapter()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ProductLogTableAdapter = New PLCAP.ProductLogDataSetTableAdapters.ProductLogTableAdapter()
        Me.IDDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ProductID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.名称DataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        CType(Me.PrescriptionDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PrescriptionBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ProductDataSet, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel3.SuspendLayout()
        Me.TableLayoutPanel4.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        CType(Me.ProductLogDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ProductLogBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ProductLogDataSet, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage3.SuspendLayout()
        Me.TableLayoutPanel5.SuspendLayout()
        CType(Me.PrescriptionDataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PrescriptionBindingSource1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ProductDataSet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        resources.ApplyResources(Me.TableLayoutPanel1, "TableLayoutPanel1")
        Me.TableLayoutPanel1.Controls.Add(Me.TableLayoutPanel2, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.TabControl1, 1, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        '
        'TableLayoutPanel2
        '
        resources.ApplyResources(Me.TableLayoutPanel2, "TableLayoutPanel2")
        Me.TableLayoutPanel2.Controls.Add(Me.Label4, 0, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.PrescriptionDataGridView, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.MyTextBox_1, 1, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.TableLayoutPanel3, 0, 3)
        Me.TableLayoutPanel2.Controls.Add(Me.Label1, 0, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.MyTextBox_4, 1, 2)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'PrescriptionDataGridView
        '
        Me.PrescriptionDataGridView.AllowUserToAddRows = False
        Me.PrescriptionDataGridView.AllowUserToDeleteRows = False
        Me.PrescriptionDataGridView.AllowUserToResizeColumns = False
        Me.PrescriptionDataGridView.AllowUserToResizeRows = False
        Me.PrescriptionDataGridView.AutoGenerateColumns = False
        Me.PrescriptionDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.PrescriptionDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.IDDataGridViewTextBoxColumn, Me.ProductID, Me.名称DataGridViewTextBoxColumn})
        Me.TableLayoutPanel2.SetColumnSpan(Me.PrescriptionDataGridView, 2)
        Me.PrescriptionDataGridView.DataSource = Me.PrescriptionBindingSource
        resources.ApplyResources(Me.PrescriptionDataGridView, "PrescriptionDataGridView")
        Me.PrescriptionDataGridView.MultiSelect = False
        Me.PrescriptionDataGridView.Name = "PrescriptionDataGridView"
        Me.PrescriptionDataGridView.ReadOnly = True
        Me.PrescriptionDataGridView.RowHeadersVisible = False
        Me.PrescriptionDataGridView.RowTemplate.Height = 23
        Me.PrescriptionDataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.PrescriptionDataGridView.TabStop = False
        '
        'PrescriptionBindingSource
        '
        Me.PrescriptionBindingSource.DataMember = "prescription"
        Me.PrescriptionBindingSource.DataSource = Me.ProductDataSet
        '
        'ProductDataSet
        '
        Me.ProductDataSet.DataSetName = "ProductDataSet"
        Me.ProductDataSet.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema
        '
        'MyTextBox_1
        '
        resources.ApplyResources(Me.MyTextBox_1, "MyTextBox_1")
        Me.MyTextBox_1.BackColor = System.Drawing.SystemColors.Control
        Me.MyTextBox_1.DataBindings.Add(New System.Windows.Forms.Binding("Tag", Me.PrescriptionBindingSource, "Name", True))
        Me.MyTextBox_1.EEnabled = True
        Me.MyTextBox_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.MyTextBox_1.Manual = True
        Me.MyTextBox_1.ManualNum = 0
        Me.MyTextBox_1.Name = "MyTextBox_1"
        Me.MyTextBox_1.ReadOnly = True
        Me.MyTextBox_1.TabStop = False
        Me.MyTextBox_1.UserNum = Module1._User.调机员
        '
        'TableLayoutPanel3
        '
        resources.ApplyResources(Me.TableLayoutPanel3, "TableLayoutPanel3")
        Me.TableLayoutPanel2.SetColumnSpan(Me.TableLayoutPanel3, 2)
        Me.TableLayoutPanel3.Controls.Add(Me.当前, 0, 1)
        Me.TableLayoutPanel3.Controls.Add(Me.加载, 0, 1)
        Me.TableLayoutPanel3.Controls.Add(Me.新建, 0, 1)
        Me.TableLayoutPanel3.Controls.Add(Me.删除, 3, 1)
        Me.TableLayoutPanel3.Controls.Add(Me.TableLayoutPanel4, 0, 0)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        '
        '当前
        '
        resources.ApplyResources(Me.当前, "当前")
        Me.当前.Door = False
        Me.当前.DoorNum = 0
        Me.当前.EEnabled = True
        Me.当前.Manual = False
        Me.当前.ManualNum = 0
        Me.当前.Name = "当前"
        Me.当前.TabStop = False
        Me.当前.UserNum = Module1._User.来宾
        Me.当前.UseVisualStyleBackColor = True
        '
        '加载
        '
        resources.ApplyResources(Me.加载, "加载")
        Me.加载.Door = False
        Me.加载.DoorNum = 0
        Me.加载.EEnabled = True
        Me.加载.Manual = True
        Me.加载.ManualNum = 0
        Me.加载.Name = "加载"
        Me.加载.TabStop = False
        Me.加载.UserNum = Module1._User.操作员
        Me.加载.UseVisualStyleBackColor = True
        '
        '新建
        '
        resources.ApplyResources(Me.新建, "新建")
        Me.新建.Door = False
        Me.新建.DoorNum = 0
        Me.新建.EEnabled = True
        Me.新建.Manual = True
        Me.新建.ManualNum = 0
        Me.新建.Name = "新建"
        Me.新建.TabStop = False
        Me.新建.UserNum = Module1._User.调机员
        Me.新建.UseVisualStyleBackColor = True
        '
        '删除
        '
        resources.ApplyResources(Me.删除, "删除")
        Me.删除.Door = False
        Me.删除.DoorNum = 0
        Me.删除.EEnabled = True
        Me.删除.Manual = True
        Me.删除.ManualNum = 0
        Me.删除.Name = "删除"
        Me.删除.TabStop = False
        Me.删除.UserNum = Module1._User.调机员
        Me.删除.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel4
        '
        resources.ApplyResources(Me.TableLayoutPanel4, "TableLayoutPanel4")
        Me.TableLayoutPanel3.SetColumnSpan(Me.TableLayoutPanel4, 4)
        Me.TableLayoutPanel4.Controls.Add(Me.MyTextBox_3, 3, 0)
        Me.TableLayoutPanel4.Controls.Add(Me.Label2, 0, 0)
        Me.TableLayoutPanel4.Controls.Add(Me.MyTextBox_2, 1, 0)
        Me.TableLayoutPanel4.Controls.Add(Me.Label3, 2, 0)
        Me.TableLayoutPanel4.Name = "TableLayoutPanel4"
        '
        'MyTextBox_3
        '
        resources.ApplyResources(Me.MyTextBox_3, "MyTextBox_3")
        Me.MyTextBox_3.BackColor = System.Drawing.Color.White
        Me.MyTextBox_3.DataBindings.Add(New System.Windows.Forms.Binding("Tag", Me.PrescriptionBindingSource, "PW2", True))
        Me.MyTextBox_3.EEnabled = False
        Me.MyTextBox_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.MyTextBox_3.Manual = False
        Me.MyTextBox_3.ManualNum = 0
        Me.MyTextBox_3.Name = "MyTextBox_3"
        Me.MyTextBox_3.ReadOnly = True
        Me.MyTextBox_3.TabStop = False
        Me.MyTextBox_3.UserNum = Module1._User.管理员
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'MyTextBox_2
        '
        resources.ApplyResources(Me.MyTextBox_2, "MyTextBox_2")
        Me.MyTextBox_2.BackColor = System.Drawing.Color.White
        Me.MyTextBox_2.DataBindings.Add(New System.Windows.Forms.Binding("Tag", Me.PrescriptionBindingSource, "PW1", True))
        Me.MyTextBox_2.EEnabled = False
        Me.MyTextBox_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.MyTextBox_2.Manual = False
        Me.MyTextBox_2.ManualNum = 0
        Me.MyTextBox_2.Name = "MyTextBox_2"
        Me.MyTextBox_2.ReadOnly = True
        Me.MyTextBox_2.TabStop = False
        Me.MyTextBox_2.UserNum = Module1._User.管理员
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'MyTextBox_4
        '
        resources.ApplyResources(Me.MyTextBox_4, "MyTextBox_4")
        Me.MyTextBox_4.DataBindings.Add(New System.Windows.Forms.Binding("Tag", Me.PrescriptionBindingSource, "ProductID", True))
        Me.MyTextBox_4.EEnabled = True
        Me.MyTextBox_4.Manual = True
        Me.MyTextBox_4.ManualNum = 0
        Me.MyTextBox_4.Name = "MyTextBox_4"
        Me.MyTextBox_4.ReadOnly = True
        Me.MyTextBox_4.TabStop = False
        Me.MyTextBox_4.UserNum = Module1._User.操作员
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        resources.ApplyResources(Me.TabControl1, "TabControl1")
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage1.Controls.Add(Me.PictureBox1)
        resources.ApplyResources(Me.TabPage1, "TabPage1")
        Me.TabPage1.Name = "TabPage1"
        '
        'PictureBox1
        '
        resources.ApplyResources(Me.PictureBox1, "PictureBox1")
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.TabStop = False
        '
        'TabPage2
        '
        resources.ApplyResources(Me.TabPage2, "TabPage2")
        Me.TabPage2.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage2.Controls.Add(Me.ProductLogDataGridView)
        Me.TabPage2.Name = "TabPage2"
        '
        'ProductLogDataGridView
        '
        Me.ProductLogDataGridView.AllowUserToAddRows = False
        Me.ProductLogDataGridView.AllowUserToDeleteRows = False
        Me.ProductLogDataGridView.AllowUserToResizeColumns = False
        Me.ProductLogDataGridView.AllowUserToResizeRows = False
        Me.ProductLogDataGridView.AutoGenerateColumns = False
        Me.ProductLogDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ProductLogDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn6, Me.DataGridViewTextBoxColumn7, Me.DataGridViewTextBoxColumn8})
        Me.ProductLogDataGridView.DataSource = Me.ProductLogBindingSource
        resources.ApplyResources(Me.ProductLogDataGridView, "ProductLogDataGridView")
        Me.ProductLogDataGridView.Name = "ProductLogDataGridView"
        Me.ProductLogDataGridView.ReadOnly = True
        Me.ProductLogDataGridView.RowTemplate.Height = 23
        '
        'DataGridViewTextBoxColumn6
        '
        Me.DataGridViewTextBoxColumn6.DataPropertyName = "Timer"
        DataGridViewCellStyle1.Format = "yyyy年MM月dd日HH时mm分ss秒"
        DataGridViewCellStyle1.NullValue = Nothing
        Me.DataGridViewTextBoxColumn6.DefaultCellStyle = DataGridViewCellStyle1
        resources.ApplyResources(Me.DataGridViewTextBoxColumn6, "DataGridViewTextBoxColumn6")
        Me.DataGridViewTextBoxColumn6.Name = "DataGridViewTextBoxColumn6"
        Me.DataGridViewTextBoxColumn6.ReadOnly = True
        '
        'DataGridViewTextBoxColumn7
        '
        Me.DataGridViewTextBoxColumn7.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DataGridViewTextBoxColumn7.DataPropertyName = "Text"
        resources.ApplyResources(Me.DataGridViewTextBoxColumn7, "DataGridViewTextBoxColumn7")
        Me.DataGridViewTextBoxColumn7.Name = "DataGridViewTextBoxColumn7"
        Me.DataGridViewTextBoxColumn7.ReadOnly = True
        '
        'DataGridViewTextBoxColumn8
        '
        Me.DataGridViewTextBoxColumn8.DataPropertyName = "User"
        resources.ApplyResources(Me.DataGridViewTextBoxColumn8, "DataGridViewTextBoxColumn8")
        Me.DataGridViewTextBoxColumn8.Name = "DataGridViewTextBoxColumn8"
        Me.DataGridViewTextBoxColumn8.ReadOnly = True
        '
        'ProductLogBindingSource
        '
        Me.ProductLogBindingSource.DataMember = "ProductLog"
        Me.ProductLogBindingSource.DataSource = Me.ProductLogDataSet
        '
        'ProductLogDataSet
        '
        Me.ProductLogDataSet.DataSetName = "ProductLogDataSet"
        Me.ProductLogDataSet.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema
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
        Me.TableLayoutPanel5.Controls.Add(Me.PrescriptionDataGridView1, 0, 1)
        Me.TableLayoutPanel5.Controls.Add(Me.MyTextBox_5, 0, 0)
        Me.TableLayoutPanel5.Name = "TableLayoutPanel5"
        '
        'PrescriptionDataGridView1
        '
        Me.PrescriptionDataGridView1.AllowUserToAddRows = False
        Me.PrescriptionDataGridView1.AllowUserToDeleteRows = False
        Me.PrescriptionDataGridView1.AllowUserToResizeColumns = False
        Me.PrescriptionDataGridView1.AllowUserToResizeRows = False
        Me.PrescriptionDataGridView1.AutoGenerateColumns = False
        Me.PrescriptionDataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.PrescriptionDataGridView1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn5, Me.DataGridViewTextBoxColumn10})
        Me.TableLayoutPanel5.SetColumnSpan(Me.PrescriptionDataGridView1, 2)
        Me.PrescriptionDataGridView1.DataSource = Me.PrescriptionBindingSource1
        resources.ApplyResources(Me.PrescriptionDataGridView1, "PrescriptionDataGridView1")
        Me.PrescriptionDataGridView1.MultiSelect = False
        Me.PrescriptionDataGridView1.Name = "PrescriptionDataGridView1"
        Me.PrescriptionDataGridView1.ReadOnly = True
        Me.PrescriptionDataGridView1.RowHeadersVisible = False
        Me.PrescriptionDataGridView1.RowTemplate.Height = 23
        Me.PrescriptionDataGridView1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.PrescriptionDataGridView1.TabStop = False
        '
        'PrescriptionBindingSource1
        '
        Me.PrescriptionBindingSource1.DataMember = "prescription"
        Me.PrescriptionBindingSource1.DataSource = Me.ProductDataSet1
        '
        'ProductDataSet1
        '
        Me.ProductDataSet1.DataSetName = "ProductDataSet"
        Me.ProductDataSet1.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema
        '
        'MyTextBox_5
        '
        resources.ApplyResources(Me.MyTextBox_5, "MyTextBox_5")
        Me.MyTextBox_5.EEnabled = True
        Me.MyTextBox_5.Manual = False
        Me.MyTextBox_5.ManualNum = 0
        Me.MyTextBox_5.Name = "MyTextBox_5"
        Me.MyTextBox_5.TabStop = False
        Me.MyTextBox_5.UserNum = Module1._User.操作员
        '
        'PrescriptionTableAdapter
        '
        Me.PrescriptionTableAdapter.ClearBeforeFill = True
        '
        'Timer1
        '
        Me.Timer1.Interval = 3600000
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.DataPropertyName = "ID"
        resources.ApplyResources(Me.DataGridViewTextBoxColumn1, "DataGridViewTextBoxColumn1")
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.DataPropertyName = "Timer"
        resources.ApplyResources(Me.DataGridViewTextBoxColumn2, "DataGridViewTextBoxColumn2")
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.ReadOnly = True
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DataGridViewTextBoxColumn3.DataPropertyName = "Text"
        resources.ApplyResources(Me.DataGridViewTextBoxColumn3, "DataGridViewTextBoxColumn3")
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.ReadOnly = True
        '
        'DataGridViewTextBoxColumn4
        '
        Me.DataGridViewTextBoxColumn4.DataPropertyName = "User"
        resources.ApplyResources(Me.DataGridViewTextBoxColumn4, "DataGridViewTextBoxColumn4")
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        Me.DataGridViewTextBoxColumn4.ReadOnly = True
        '
        'ProductLogTableAdapter
        '
        Me.ProductLogTableAdapter.ClearBeforeFill = True
        '
        'IDDataGridViewTextBoxColumn
        '
        Me.IDDataGridViewTextBoxColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.IDDataGridViewTextBoxColumn.DataPropertyName = "ID"
        resources.ApplyResources(Me.IDDataGridViewTextBoxColumn, "IDDataGridViewTextBoxColumn")
        Me.IDDataGridViewTextBoxColumn.Name = "IDDataGridViewTextBoxColumn"
        Me.IDDataGridViewTextBoxColumn.ReadOnly = True
        Me.IDDataGridViewTextBoxColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ProductID
        '
        Me.ProductID.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.ProductID.DataPropertyName = "ProductID"
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.ProductID.DefaultCellStyle = DataGridViewCellStyle7
        resources.ApplyResources(Me.ProductID, "ProductID")
        Me.ProductID.Name = "ProductID"
        Me.ProductID.ReadOnly = True
        Me.ProductID.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        '名称DataGridViewTextBoxColumn
        '
        Me.名称DataGridViewTextBoxColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.名称DataGridViewTextBoxColumn.DataPropertyName = "Name"
        resources.ApplyResources(Me.名称DataGridViewTextBoxColumn, "名称DataGridViewTextBoxColumn")
        Me.名称DataGridViewTextBoxColumn.Name = "名称DataGridViewTextBoxColumn"
        Me.名称DataGridViewTextBoxColumn.ReadOnly = True
        Me.名称DataGridViewTextBoxColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DataGridViewTextBoxColumn5
        '
        Me.DataGridViewTextBoxColumn5.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.DataGridViewTextBoxColumn5.DataPropertyName = "ID"
        resources.ApplyResources(Me.DataGridViewTextBoxColumn5, "DataGridViewTextBoxColumn5")
        Me.DataGridViewTextBoxColumn5.Name = "DataGridViewTextBoxColumn5"
        Me.DataGridViewTextBoxColumn5.ReadOnly = True
        Me.DataGridViewTextBoxColumn5.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridViewTextBoxColumn5.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DataGridViewTextBoxColumn10
        '
        Me.DataGridViewTextBoxColumn10.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DataGridViewTextBoxColumn10.DataPropertyName = "Name"
        resources.ApplyResources(Me.DataGridViewTextBoxColumn10, "DataGridViewTextBoxColumn10")
        Me.DataGridViewTextBoxColumn10.Name = "DataGridViewTextBoxColumn10"
        Me.DataGridViewTextBoxColumn10.ReadOnly = True
        Me.DataGridViewTextBoxColumn10.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridViewTextBoxColumn10.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Product
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Name = "Product"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel2.PerformLayout()
        CType(Me.PrescriptionDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PrescriptionBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ProductDataSet, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.TableLayoutPanel4.ResumeLayout(False)
        Me.TableLayoutPanel4.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        CType(Me.ProductLogDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ProductLogBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ProductLogDataSet, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage3.ResumeLayout(False)
        Me.TableLayoutPanel5.ResumeLayout(False)
        Me.TableLayoutPanel5.PerformLayout()
        CType(Me.PrescriptionDataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PrescriptionBindingSource1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ProductDataSet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
