Partial Class Product
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents TableLayoutPanel2 As TableLayoutPanel
    Friend WithEvents PrescriptionDataGridView As DataGridView
    Friend WithEvents MyTextBox_1 As MyTextBox_
    Friend WithEvents TableLayoutPanel3 As TableLayoutPanel
    Friend WithEvents 当前 As MyButton
    Friend WithEvents 加载 As MyButton
    Friend WithEvents 新建 As MyButton
    Friend WithEvents Label1 As Label
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents PrescriptionBindingSource As BindingSource
    Friend WithEvents ProductDataSet As ProductDataSet
    Friend WithEvents PrescriptionTableAdapter As ProductDataSetTableAdapters.prescriptionTableAdapter
    Friend WithEvents 删除 As MyButton
    Friend WithEvents Timer1 As Timer
    Friend WithEvents Label3 As Label
    Friend WithEvents MyTextBox_3 As MyTextBox_
    Friend WithEvents MyTextBox_2 As MyTextBox_
    Friend WithEvents Label4 As Label
    Friend WithEvents TableLayoutPanel4 As TableLayoutPanel
    Friend WithEvents Label2 As Label
    Friend WithEvents MyTextBox_4 As MyTextBox_
    Friend WithEvents Timer2 As Timer
    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents TabPage2 As TabPage
    Friend WithEvents DataGridViewTextBoxColumn1 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn4 As DataGridViewTextBoxColumn
    Friend WithEvents ProductLogDataSet As ProductLogDataSet
    Friend WithEvents ProductLogTableAdapter As ProductLogDataSetTableAdapters.ProductLogTableAdapter
    Friend WithEvents ProductLogDataGridView As DataGridView
    Friend WithEvents ProductLogBindingSource As BindingSource
    Friend WithEvents TabPage3 As TabPage
    Friend WithEvents TableLayoutPanel5 As TableLayoutPanel
    Friend WithEvents PrescriptionDataGridView1 As DataGridView
    Friend WithEvents MyTextBox_5 As MyTextBox_
    Friend WithEvents PrescriptionBindingSource1 As BindingSource
    Friend WithEvents ProductDataSet1 As ProductDataSet
End Class
