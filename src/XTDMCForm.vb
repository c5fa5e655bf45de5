' Designer half of a PLCForm-derived form: it declares the form's controls, builds them through
' InitializeComponent in the constructor, and disposes the component container before the base
' form.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class XTDMCForm
    Inherits PLCForm

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses bind to these controls' events.
    ''' </summary>
    Friend WithEvents 回零 As MyButton
    Friend WithEvents Emg As RadioButton
    Friend WithEvents RunState As MyLabel
    Friend WithEvents REL_P As RadioButton
    Friend WithEvents REL_N As RadioButton
    Friend WithEvents HandWheel As MyLabel
    Friend WithEvents TargetEndPos As MyLabel
    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents TypeLabel As Label

    Dim MyLoad As Boolean = False

    Private Z As Integer

    Public Sub New()

        ' 此调用是设计器所必需的。
        InitializeComponent()
        ' 在 InitializeComponent() 调用之后添加任何初始化。

    End Sub

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Components are released only on an explicit Dispose and only if a container exists.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Inside Finally, base disposal runs even if releasing the components throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
