Namespace Global.HiddenStrings
    ''' <summary>
    ''' Lookup of the hidden strings left by the obfuscator (Io_db.DataRemarks.vb, XTControler.ArcMove.vb). Their texts
    ''' are not in this tree, so every lookup gives an empty string.
    ''' </summary>
    Public Class StringTable
        Public Shared Function Lookup(Id As Integer) As String
            Return String.Empty
        End Function
    End Class
End Namespace
