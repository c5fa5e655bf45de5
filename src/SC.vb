''' <summary>
''' Hidden-string table left in the code (SC.JGCS stood for an encoded default PLC address).
''' Nothing is decoded: it gives an empty string, so MelsecMC.PLC_IP must be set from the settings.
''' </summary>
Friend NotInheritable Class SC
    Friend Shared ReadOnly Property JGCS As String
        Get
            Return String.Empty
        End Get
    End Property
End Class
