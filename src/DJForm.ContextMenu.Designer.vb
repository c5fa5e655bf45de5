Partial Class DJForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents ImageViewer1 As Vision.ImageViewer
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Timer2 As System.Windows.Forms.Timer
    Friend WithEvents DJ_dbDataSet As PLCAP.DJ_dbDataSet
    Friend WithEvents DotTableBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents 新建ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 插入ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 删除ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents 移动到ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 修改ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 上移ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 下移ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DotTableDataGridView As System.Windows.Forms.DataGridView
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents 复制ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 剪切ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 粘贴ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents 恢复ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 插入剪贴板ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 重做ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents 新建 As System.Windows.Forms.ToolStripButton
    Friend WithEvents 插入新指令 As System.Windows.Forms.ToolStripButton
    Friend WithEvents 修改 As System.Windows.Forms.ToolStripButton
    Friend WithEvents 上移 As System.Windows.Forms.ToolStripButton
End Class
