''' <summary>
''' Hidden-string class left in the code (its properties stood for encoded texts). Nothing is
''' decoded: every property gives an empty string.
''' </summary>
Friend NotInheritable Class SRM
    Friend Shared ReadOnly Property NewModelCurrentStation As String = String.Empty
    Friend Shared ReadOnly Property Tips As String = String.Empty
End Class
