' Stand-in for AOT sensors on one serial line: a request "&" + address (two hex digits) + LF is
' answered with "!" + the value the sensor at that address holds + LF; unknown addresses stay silent.
Imports System.Globalization

Namespace Devices
    Public Class AotSensor
        Inherits SerialDevice

        Public ReadOnly Values As New Dictionary(Of Byte, Double)

        Protected Overrides Sub Handle(Received As List(Of Byte))
            Do
                Dim Line = TakeLine(Received, 10)
                If Line Is Nothing Then Exit Do
                Dim v As Double
                If Line.Length = 4 AndAlso Line(0) = "&"c AndAlso Values.TryGetValue(Convert.ToByte(Line.Substring(1, 2), 16), v) Then
                    Send("!" & v.ToString(CultureInfo.InvariantCulture) & vbLf)
                End If
            Loop
        End Sub
    End Class
End Namespace
