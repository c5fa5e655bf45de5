''' <summary>A vacuum of a unit: its valve, reported through Update like a Cylinder.</summary>
<Serializable>
Public Class Vacuum
    <NonSerialized>
    Public Event Update(ByVal sender As Object)

    Protected MyValve As Boolean
    Public Property Valve As Boolean
        Set(ByVal value As Boolean)
            If MyValve = value Then Return
            MyValve = value
            RaiseEvent Update(Me)
        End Set
        Get
            Return MyValve
        End Get
    End Property
End Class
