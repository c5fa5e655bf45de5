' Declares the form's toolbar buttons, separators, layout panels, status label and background
' worker as assembly-visible WithEvents fields, so that handler methods with Handles clauses
' attach to whichever instance each field currently holds. Because the class is Partial, these
' declarations merge with any other DJForm parts into one Form subclass.
Partial Public Class DJForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' WithEvents fields start as Nothing and must be assigned a control before use; reassigning
    ''' one moves its Handles handlers from the old instance to the new one.
    ''' </summary>
    Friend WithEvents 下移 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents 恢复 As System.Windows.Forms.ToolStripButton
    Friend WithEvents 重做 As System.Windows.Forms.ToolStripButton
    Friend WithEvents 删除 As System.Windows.Forms.ToolStripButton
    Friend WithEvents 复制 As System.Windows.Forms.ToolStripButton
    Friend WithEvents 剪切 As System.Windows.Forms.ToolStripButton
    Friend WithEvents 粘贴 As System.Windows.Forms.ToolStripButton
    Friend WithEvents 插入剪贴板 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents 移动到 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents 自适应 As System.Windows.Forms.ToolStripButton
    Friend WithEvents 放大 As System.Windows.Forms.ToolStripButton
    Friend WithEvents 缩小 As System.Windows.Forms.ToolStripButton
    Friend WithEvents 移动 As System.Windows.Forms.ToolStripButton
    Friend WithEvents 选择 As System.Windows.Forms.ToolStripButton
    Friend WithEvents 全部删除 As System.Windows.Forms.ToolStripButton
    Friend WithEvents 批量修改Z轴位置 As System.Windows.Forms.ToolStripButton
    Friend WithEvents 批量修改点胶速度 As System.Windows.Forms.ToolStripButton
    Friend WithEvents 自动生成路径 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents 原画 As System.Windows.Forms.ToolStripButton
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents 复制到 As System.Windows.Forms.ToolStripButton
    ''' <summary>
    ''' 复制选项 is the only combo box among these items.
    ''' </summary>
    Friend WithEvents 复制选项 As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents Status As System.Windows.Forms.ToolStripStatusLabel
    ''' <summary>
    ''' DoWork handlers run on a thread-pool thread, so they must not touch these controls directly.
    ''' </summary>
    Friend WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    ''' <summary>
    ''' This menu item and the 导入 button below are separate controls, each with its own Click event.
    ''' </summary>
    Friend WithEvents 导入ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 导入 As System.Windows.Forms.ToolStripButton

End Class
