' Stand-in for the robot controller the program's ToshibaRobot talks to over TCP. Requests and
' answers are STX text CR ETX. "SF" is answered OK with the 255-byte status frame, "IO,1" OK with
' the I/O frame, "PR,1" OK with seven fields (the last the hand, 1 left, 2 right), MD/RT/SC/JG with
' SKP, "RS,ERR" clears the alarm, EU and VR answer OK CR and the error code or version, anything
' else OK. Status and I/O words are those a test sets in Words (the order of the program's
' System_State: IN 1-32, 33-64, 101-132, 133-164, system IN 201-232, 233-264, then the same six
' for OUT); system OUT 233-264 bit 16 is emergency stop, 17 servo ready, 23 system ready, 29
' alarm. Every request text is kept in Commands.
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Namespace Devices
    Public Class RobotController
        Implements IDisposable

        Public ReadOnly Words(11) As UInteger
        Public State As Byte, ProgramLine As UShort, Hand As Integer = 1
        Public ReadOnly Joints(3) As Single
        Public X As Single, Y As Single, Z As Single, C As Single, T As Single
        Public ErrorCode As String = "0", Version As String = "1.0"
        Public ReadOnly Commands As New Concurrent.ConcurrentQueue(Of String)
        Private Listener As TcpListener

        Public Property SystemOut(Bit As Integer) As Boolean
            Get
                Return (Words(11) And (1UI << Bit)) <> 0
            End Get
            Set(Value As Boolean)
                If Value Then Words(11) = Words(11) Or (1UI << Bit) Else Words(11) = Words(11) And Not (1UI << Bit)
            End Set
        End Property

        ''' <summary>Listens on 127.0.0.1:Port (0 picks a free port) and returns the port.</summary>
        Public Function Start(Optional Port As Integer = 0) As Integer
            Listener = New TcpListener(IPAddress.Loopback, Port)
            Listener.Start()
            Dim Th As New Thread(AddressOf AcceptLoop) With {.IsBackground = True, .Name = "RobotController"}
            Th.Start()
            Return CType(Listener.LocalEndpoint, IPEndPoint).Port
        End Function

        Public Sub [Stop]()
            If Listener IsNot Nothing Then Listener.Stop()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            [Stop]()
        End Sub

        Private Sub AcceptLoop()
            Try
                Do
                    Dim Client = Listener.AcceptTcpClient()
                    Dim Th As New Thread(Sub() Serve(Client)) With {.IsBackground = True}
                    Th.Start()
                Loop
            Catch ex As SocketException
            Catch ex As ObjectDisposedException
            End Try
        End Sub

        Private Sub Serve(Client As TcpClient)
            Using Client
                Try
                    Dim s = Client.GetStream(), Buf As New List(Of Byte), b(1023) As Byte
                    Do
                        Dim n = s.Read(b, 0, b.Length)
                        If n = 0 Then Exit Do
                        Buf.AddRange(b.Take(n))
                        Do
                            Dim e = Buf.IndexOf(3)
                            If e < 0 Then Exit Do
                            Dim Frame = Buf.Take(e + 1).ToArray()
                            Buf.RemoveRange(0, e + 1)
                            If Frame.Length >= 3 AndAlso Frame(0) = 2 Then
                                Dim Reply = Answer(New String(Frame.Skip(1).Take(Frame.Length - 3).Select(Function(x) ChrW(x)).ToArray()))
                                s.Write(Reply, 0, Reply.Length)
                            End If
                        Loop
                    Loop
                Catch ex As IO.IOException
                End Try
            End Using
        End Sub

        Private Shared Function Frame(Text As String, Optional Data As Byte() = Nothing) As Byte()
            Dim f As New List(Of Byte) From {2}
            f.AddRange(Text.Select(Function(ch) CByte(AscW(ch) And &HFF)))
            If Data IsNot Nothing Then f.AddRange(Data)
            f.Add(13) : f.Add(3)
            Return f.ToArray()
        End Function

        ' A status word as the program reads it: bytes 1, 0, 3, 2 of the value.
        Private Shared Sub PutWord(d As Byte(), At As Integer, w As UInteger)
            d(At) = CByte((w >> 8) And &HFF) : d(At + 1) = CByte(w And &HFF)
            d(At + 2) = CByte(w >> 24) : d(At + 3) = CByte((w >> 16) And &HFF)
        End Sub

        Private Shared Sub PutSingle(d As Byte(), At As Integer, v As Single)
            Dim b = BitConverter.GetBytes(v)
            For i = 0 To 3
                d(At + i) = b(3 - i)
            Next
        End Sub

        Private Function Answer(Text As String) As Byte()
            Commands.Enqueue(Text)
            Select Case True
                Case Text = "SF"
                    ' Offsets below are those of the whole frame: STX "OK" CR come first.
                    Dim d(248) As Byte
                    d(6 - 4) = State
                    d(28 - 4) = CByte(ProgramLine >> 8) : d(29 - 4) = CByte(ProgramLine And &HFF)
                    For i = 0 To 5
                        PutWord(d, 56 - 4 + i * 4, Words(i))
                        PutWord(d, 88 - 4 + i * 4, Words(6 + i))
                    Next
                    For i = 0 To 3
                        PutSingle(d, 120 - 4 + i * 4, Joints(i))
                    Next
                    For Each At In {144, 168}
                        PutSingle(d, At - 4, X) : PutSingle(d, At, Y) : PutSingle(d, At + 4, Z)
                        PutSingle(d, At + 8, C) : PutSingle(d, At + 12, T)
                    Next
                    Return Frame("OK" & vbCr, d)
                Case Text = "IO,1"
                    Dim d(80) As Byte
                    For i = 0 To 5
                        PutWord(d, i * 4, Words(i))
                        PutWord(d, 40 + i * 4, Words(6 + i))
                    Next
                    Return Frame("OK,", d)
                Case Text = "PR,1" : Return Frame("OK,0,0,0,0,0,0," & Hand)
                Case Text.StartsWith("MD,"), Text.StartsWith("RT,"), Text.StartsWith("SC,"), Text.StartsWith("JG,") : Return Frame("SKP")
                Case Text = "RS,ERR"
                    SystemOut(29) = False
                    Return Frame("OK")
                Case Text = "EU" : Return Frame("OK" & vbCr & ErrorCode)
                Case Text = "VR" : Return Frame("OK" & vbCr & Version)
            End Select
            Return Frame("OK")
        End Function
    End Class
End Namespace
