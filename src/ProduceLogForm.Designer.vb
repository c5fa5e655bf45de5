<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ProduceLogForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ProduceLogForm))
        Me.ProduceLog = New PLCAP.ProduceLog()
        Me.SuspendLayout()
        '
        'ProduceLog1
        '
        resources.ApplyResources(Me.ProduceLog, "ProduceLog1")
        Me.ProduceLog.Name = "ProduceLog1"
        '
        'ProduceLogForm
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ProduceLog)
        Me.Name = "ProduceLogForm"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents ProduceLog As PLCAP.ProduceLog
End Class
