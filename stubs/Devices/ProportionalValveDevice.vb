' Stand-in for the proportional valve controller on its serial line. Requests are binary, the first
' byte the length: 02 01 reset, 03 0D n read parameter n, 05 61 n hi lo write it, 04 21 hi lo write
' the set value, 02 2F read it, 02 3F read the actual value. Answers: 04 81 00 00, 04 0D n+80 hi lo,
' 04 61 n+80 hi lo, 04 A1 hi lo, 04 AF hi lo, 04 BF hi lo. The actual value follows the set value
' when that is written; a test may set it too.
Namespace Devices
    Public Class ProportionalValveDevice
        Inherits SerialDevice

        Public SV As UShort, PV As UShort
        Public ReadOnly Parameters(255) As UShort

        Protected Overrides Sub Handle(Received As List(Of Byte))
            Do While Received.Count >= 2
                Dim Length = Received(0)
                If Length < 2 OrElse Length > 5 Then Received.RemoveAt(0) : Continue Do
                If Received.Count < Length Then Exit Do
                Dim f = Received.Take(Length).ToArray()
                Received.RemoveRange(0, Length)
                Select Case f(1)
                    Case &H1 : Send(New Byte() {4, &H81, 0, 0})
                    Case &HD : If Length = 3 Then Send(Word(New Byte() {4, &HD, CByte(f(2) Or &H80)}, Parameters(f(2))))
                    Case &H61
                        If Length = 5 Then
                            Parameters(f(2)) = CUShort(f(3) * 256 + f(4))
                            Send(New Byte() {4, &H61, CByte(f(2) Or &H80), f(3), f(4)})
                        End If
                    Case &H21
                        If Length = 4 Then
                            SV = CUShort(f(2) * 256 + f(3))
                            PV = SV
                            Send(New Byte() {4, &HA1, f(2), f(3)})
                        End If
                    Case &H2F : Send(Word(New Byte() {4, &HAF}, SV))
                    Case &H3F : Send(Word(New Byte() {4, &HBF}, PV))
                End Select
            Loop
        End Sub

        Private Shared Function Word(Head As Byte(), Value As UShort) As Byte()
            Return Head.Concat({CByte(Value >> 8), CByte(Value And &HFF)}).ToArray()
        End Function
    End Class
End Namespace
