''' <summary>
''' Lookup of the hidden strings left by the obfuscator (NiCamera.DeviceInfo.vb): it took an encoded text.
''' Nothing is decoded, so every lookup gives an empty string.
''' </summary>
Friend NotInheritable Class VariableReposition
    Friend Shared Function Decode(Encoded As String) As String
        Return String.Empty
    End Function
End Class
