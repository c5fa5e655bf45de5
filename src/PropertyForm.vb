''' <summary>
''' Shows one object in a property grid; call SetObj before loading, or the form closes immediately.
''' </summary>
Public Class PropertyForm
    Private Sub PropertyForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If IsNothing(PropertyGrid1.SelectedObject) Then
            Close()
        End If
    End Sub

    Public Sub SetObj(ByRef Obj As Object)
        PropertyGrid1.SelectedObject = Obj
    End Sub

End Class
