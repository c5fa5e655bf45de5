' Stand-in for a master on the line of the program's FP_Server (the program as a serial slave):
' Request sends "%" + station (two digits) + the command text (e.g. "RCSPX0010", "WCSPY00101",
' "RCP" + "D0001000010", "WDS00010001" + "?" + data ...) + BCC + CR, where BCC is the XOR of all
' bytes before it as two hex digits, waits for one answer line and checks its head ("@" and the
' station) and its BCC. It returns the answer without head, station and BCC, e.g. "RCS1".
Namespace Devices
    Public Class FpMaster
        Inherits SerialDevice

        Public Station As Integer = 1
        Private ReadOnly Lines As New Concurrent.BlockingCollection(Of String)

        Protected Overrides Sub Handle(Received As List(Of Byte))
            Do
                Dim Line = TakeLine(Received, 13)
                If Line Is Nothing Then Exit Do
                Lines.Add(Line.TrimEnd(ChrW(13)))
            Loop
        End Sub

        Public Shared Function Bcc(Text As String) As String
            Dim x = 0
            For Each b In Text.Select(Function(c) AscW(c))
                x = x Xor b
            Next
            Return x.ToString("X2")
        End Function

        ''' <summary>Sends one command and returns the checked answer; throws on no answer or a bad one.</summary>
        Public Function Request(Command As String, Optional TimeOut As Integer = 1000) As String
            Dim Line As String = Nothing
            Do While Lines.TryTake(Line)
            Loop
            Dim Frame = "%" & Station.ToString("00") & Command
            Send(Frame & Bcc(Frame) & vbCr)
            If Not Lines.TryTake(Line, TimeOut) Then Throw New TimeoutException("No answer to " & Frame)
            If Line.Length < 5 OrElse Not Line.StartsWith("@" & Station.ToString("00")) Then Throw New IO.IOException("Bad answer " & Line)
            Dim Body = Line.Substring(0, Line.Length - 2)
            If Bcc(Body) <> Line.Substring(Line.Length - 2) Then Throw New IO.IOException("Bad BCC in " & Line)
            Return Body.Substring(3)
        End Function
    End Class
End Namespace
