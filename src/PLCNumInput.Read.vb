' While the PLC is running, sets whether the box is enabled from PLC state and shows the value
' formatted from Addr.
Partial Public Class PLCNumInput
    Inherits TextBox

    Public Sub Read()
        If PLC.PLCRun Then
            Enabled = (PLC.Manual(MyManualNum) Or Not man) And MyEnabled And PLC.User >= MyUser
            Dim newt As String = PLC.DataShowText(Me.Type, ShowMode, DTType, DecimalPlaces, Addr)
            ' Assigns Text only when the formatted value differs, so an unchanged value triggers
            ' no update.
            If Text <> newt Then Text = newt
        End If
    End Sub

End Class
