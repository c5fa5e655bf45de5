''' <summary>
''' Lookup of the hidden strings left by the obfuscator (NiCamera.ImageGrab.vb). Their texts are not in
''' this tree, so every lookup gives an empty string.
''' </summary>
Friend NotInheritable Class LNG
    Friend Shared Function Lookup(Id As Integer) As String
        Return String.Empty
    End Function
End Class
