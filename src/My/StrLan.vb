Namespace My
    ''' <summary>
    ''' Hidden-string table left in the code (Get(n) stood for an encoded text). Nothing is decoded:
    ''' every id gives an empty string.
    ''' </summary>
    Friend NotInheritable Class StrLan
        Friend Shared Function [Get](ByVal id As Integer) As String
            Return String.Empty
        End Function
    End Class
End Namespace
