' Stand-in for the LK3000 two-head displacement sensor on its serial line (requests end in CR,
' answers in CR LF, fields split by TAB): "LON T1" gives N1, head 1, head 2; "LON" gives N1, head 1;
' "LZ T1" / "LZ T2" take the head's present value as its zero and answer A1 / A2. A head reports
' its raw value (set by a test) less its zero.
Imports System.Globalization

Namespace Devices
    Public Class LK3000Sensor
        Inherits SerialDevice

        Public ReadOnly Raw(1) As Double, Zero(1) As Double

        Private Function Head(i As Integer) As String
            Return (Raw(i) - Zero(i)).ToString(CultureInfo.InvariantCulture)
        End Function

        Protected Overrides Sub Handle(Received As List(Of Byte))
            Do
                Dim Line = TakeLine(Received, 13)
                If Line Is Nothing Then Exit Do
                Select Case Line.TrimEnd(ChrW(13))
                    Case "LON T1" : Send("N1" & vbTab & Head(0) & vbTab & Head(1) & vbCrLf)
                    Case "LON" : Send("N1" & vbTab & Head(0) & vbCrLf)
                    Case "LZ T1" : Zero(0) = Raw(0) : Send("A1" & vbCrLf)
                    Case "LZ T2" : Zero(1) = Raw(1) : Send("A2" & vbCrLf)
                End Select
            Loop
        End Sub
    End Class
End Namespace
