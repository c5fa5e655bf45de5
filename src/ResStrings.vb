''' <summary>
''' Hidden-string class left in the code (its properties stood for encoded texts). Nothing is
''' decoded: every property gives an empty string.
''' </summary>
Friend NotInheritable Class ResStrings
    Friend Shared ReadOnly Property S0391 As String = String.Empty
End Class
