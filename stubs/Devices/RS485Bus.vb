' Stand-in for the RS485 line of DTC temperature controllers and ST-03D weighing modules, both of
' which answer on one line. A DTC frame is text: "S", address, function (03 read, 06 write word,
' 05 write bit), register (4 hex digits), count (2) or value (4), a checksum (2, the low byte of the
' negated sum of the byte pairs) and CR; a read is answered with "S", address, 03, byte count,
' the words, checksum, CR LF, a write with the request itself and LF. An ST-03D frame is binary:
' 3F address function XOR 23 (read) or 3D address function four value bytes XOR 23 (write), both
' answered with 9 bytes (the request's head, function, value, XOR of the first 7 bytes, 23).
' Controllers and modules hold what is written to them; PV, weights and the rest are set by a test.
Namespace Devices
    Public Class DtcController
        Private ReadOnly Values As New Dictionary(Of Integer, UShort)

        ''' <summary>A word register (e.g. &amp;H1000 PV, &amp;H1001 SV) or a bit (&amp;H813 AT, &amp;H814 run: 1 or 0).</summary>
        Default Public Property Register(Address As Integer) As UShort
            Get
                SyncLock Values
                    Dim v As UShort
                    Values.TryGetValue(Address, v)
                    Return v
                End SyncLock
            End Get
            Set(Value As UShort)
                SyncLock Values
                    Values(Address) = Value
                End SyncLock
            End Set
        End Property
    End Class

    Public Class ST03DModule
        ''' <summary>The values by function code (1 = measured weight, 3 = zero, ...).</summary>
        Public ReadOnly Values(22) As Integer
    End Class

    Public Class RS485Bus
        Inherits SerialDevice

        Public ReadOnly Controllers As New Dictionary(Of Byte, DtcController)
        Public ReadOnly Modules As New Dictionary(Of Byte, ST03DModule)

        Protected Overrides Sub Handle(Received As List(Of Byte))
            Do While Received.Count > 0
                Select Case Received(0)
                    Case AscW("S"c)
                        Dim Line = TakeLine(Received, 13)
                        If Line Is Nothing Then Exit Do
                        AnswerDtc(Line.Substring(0, Line.Length - 1))
                    Case &H3F, &H3D
                        Dim Length = If(Received(0) = &H3F, 5, 9)
                        If Received.Count < Length Then Exit Do
                        Dim Frame = Received.Take(Length).ToArray()
                        Received.RemoveRange(0, Length)
                        AnswerScale(Frame)
                    Case Else
                        Received.RemoveAt(0)
                End Select
            Loop
        End Sub

        Private Shared Function Checksum(Hex As String) As String
            Dim Sum = 0
            For i = 0 To Hex.Length - 2 Step 2
                Sum += Convert.ToInt32(Hex.Substring(i, 2), 16)
            Next
            Return ((-Sum) And &HFF).ToString("X2")
        End Function

        Private Sub AnswerDtc(Line As String)
            Dim Body = Line.Substring(1, Line.Length - 3)
            If Body.Length < 10 OrElse Checksum(Body) <> Line.Substring(Line.Length - 2) Then Exit Sub
            Dim Address = Convert.ToByte(Body.Substring(0, 2), 16)
            Dim Controller As DtcController = Nothing
            If Not Controllers.TryGetValue(Address, Controller) Then Exit Sub
            Dim Register = Convert.ToInt32(Body.Substring(4, 4), 16)
            Select Case Body.Substring(2, 2)
                Case "03"
                    Dim Count = Convert.ToInt32(Body.Substring(8, 2), 16)
                    Dim Reply = Body.Substring(0, 4) & (Count * 2).ToString("X2")
                    For i = 0 To Count - 1
                        Reply &= Controller(Register + i).ToString("X4")
                    Next
                    Send("S" & Reply & Checksum(Reply) & vbCr & vbLf)
                Case "06"
                    Controller(Register) = Convert.ToUInt16(Body.Substring(8, 4), 16)
                    Send(Line & vbCr & vbLf)
                Case "05"
                    Controller(Register) = If(Body.Substring(8, 4) = "FF00", 1US, 0US)
                    Send(Line & vbCr & vbLf)
            End Select
        End Sub

        Private Sub AnswerScale(Frame As Byte())
            Dim x As Byte = 0
            For i = 0 To Frame.Length - 3
                x = x Xor Frame(i)
            Next
            Dim Scale As ST03DModule = Nothing
            If Frame(Frame.Length - 2) <> x OrElse Frame(Frame.Length - 1) <> &H23 OrElse Frame(2) > 22 OrElse Not Modules.TryGetValue(Frame(1), Scale) Then Exit Sub
            If Frame(0) = &H3D Then Scale.Values(Frame(2)) = (CInt(Frame(3)) << 24) Or (CInt(Frame(4)) << 16) Or (CInt(Frame(5)) << 8) Or Frame(6)
            Dim v = Scale.Values(Frame(2))
            Dim Reply As Byte() = {Frame(0), Frame(1), Frame(2), CByte((v >> 24) And &HFF), CByte((v >> 16) And &HFF), CByte((v >> 8) And &HFF), CByte(v And &HFF), 0, &H23}
            For i = 0 To 6
                Reply(7) = Reply(7) Xor Reply(i)
            Next
            Send(Reply)
        End Sub
    End Class
End Namespace
