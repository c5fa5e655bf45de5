Partial Public Class Language
    ''' <summary>
    ''' Hidden-string lookup left in the code (NIForm.ToolPanel.vb). Its texts are not in this tree, so
    ''' every lookup gives an empty string.
    ''' </summary>
    Public Shared Function StrTran(Id As Integer) As String
        Return String.Empty
    End Function
End Class
