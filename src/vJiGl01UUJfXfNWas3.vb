Namespace Global.vJiGl01UUJfXfNWas3
    ''' <summary>
    ''' Lookup of the hidden strings left by the obfuscator (Io_db.DataRemarks.vb, XTControler.ArcMove.vb). Their texts
    ''' are not in this tree, so every lookup gives an empty string.
    ''' </summary>
    Public Class DyyVDbaRvM1YfIq9il
        Public Shared Function KX0HrYNeb(Id As Integer) As String
            Return String.Empty
        End Function
    End Class
End Namespace
