' Stand-in for a PLC answering MC protocol 3E binary frames over TCP (what MelsecMC sends): batch
' read 0401 and write 1401 in word (sub 0) or bit units (sub 1, two points a byte, high nibble
' first), multi-block read 0406 and write 1406 in words. Bit devices (X 9C, Y 9D, M 90, B A0,
' TS C0, CS C3) keep bits, and a word access to them packs 16 bits from the address upward; word
' devices (D A8, W B4, TN C2, CN C5) keep words. Answers carry end code 0; anything else gets C059.
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Namespace Devices
    Public Class MelsecPlc
        Implements IDisposable

        Private ReadOnly BitCodes As Byte() = {&H9C, &H9D, &H90, &HA0, &HC0, &HC3}
        Private ReadOnly Bits As New Dictionary(Of Integer, Boolean)
        Private ReadOnly Words As New Dictionary(Of Integer, UShort)
        Private Listener As TcpListener

        Public Property Bit(Code As Byte, Address As Integer) As Boolean
            Get
                SyncLock Bits
                    Dim v As Boolean
                    Bits.TryGetValue(CInt(Code) << 24 Or Address, v)
                    Return v
                End SyncLock
            End Get
            Set(Value As Boolean)
                SyncLock Bits
                    Bits(CInt(Code) << 24 Or Address) = Value
                End SyncLock
            End Set
        End Property

        Public Property Word(Code As Byte, Address As Integer) As UShort
            Get
                If BitCodes.Contains(Code) Then
                    Dim w = 0
                    For i = 0 To 15
                        If Bit(Code, Address + i) Then w = w Or (1 << i)
                    Next
                    Return CUShort(w)
                End If
                SyncLock Words
                    Dim v As UShort
                    Words.TryGetValue(CInt(Code) << 24 Or Address, v)
                    Return v
                End SyncLock
            End Get
            Set(Value As UShort)
                If BitCodes.Contains(Code) Then
                    For i = 0 To 15
                        Bit(Code, Address + i) = (Value And (1 << i)) <> 0
                    Next
                    Return
                End If
                SyncLock Words
                    Words(CInt(Code) << 24 Or Address) = Value
                End SyncLock
            End Set
        End Property

        ''' <summary>Listens on 127.0.0.1:Port (0 picks a free port) and returns the port.</summary>
        Public Function Start(Optional Port As Integer = 0) As Integer
            Listener = New TcpListener(IPAddress.Loopback, Port)
            Listener.Start()
            Dim Th As New Thread(AddressOf AcceptLoop) With {.IsBackground = True, .Name = "MelsecPlc"}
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

        Private Shared Function ReadExactly(s As NetworkStream, Count As Integer) As Byte()
            Dim b(Count - 1) As Byte, Got = 0
            Do While Got < Count
                Dim n = s.Read(b, Got, Count - Got)
                If n = 0 Then Return Nothing
                Got += n
            Loop
            Return b
        End Function

        Private Sub Serve(Client As TcpClient)
            Using Client
                Try
                    Dim s = Client.GetStream()
                    Do
                        Dim Head = ReadExactly(s, 9)
                        If Head Is Nothing Then Exit Do
                        Dim Body = ReadExactly(s, Head(7) + Head(8) * 256)
                        If Body Is Nothing Then Exit Do
                        Dim Data As New List(Of Byte), EndCode As Integer
                        Try
                            EndCode = Answer(Body, Data)
                        Catch ex As IndexOutOfRangeException
                            EndCode = &HC059 : Data.Clear()
                        End Try
                        Dim Reply As New List(Of Byte) From {&HD0, 0, Head(2), Head(3), Head(4), Head(5), Head(6)}
                        Reply.Add(CByte((Data.Count + 2) And &HFF)) : Reply.Add(CByte((Data.Count + 2) >> 8))
                        Reply.Add(CByte(EndCode And &HFF)) : Reply.Add(CByte(EndCode >> 8))
                        Reply.AddRange(Data)
                        s.Write(Reply.ToArray(), 0, Reply.Count)
                    Loop
                Catch ex As IO.IOException
                End Try
            End Using
        End Sub

        ' Body: timer(2) command(2) subcommand(2) then the request; returns the end code.
        Private Function Answer(b As Byte(), Data As List(Of Byte)) As Integer
            ' The monitoring timer in b(0) and b(1) is never read, so this stub answers at once
            ' and never times out. It also accepts any device address without a range check, where
            ' a real PLC answers an out-of-range device with an error end code.
            Dim Command = b(2) + b(3) * 256, Sub_ = b(4) + b(5) * 256
            Dim Addr = Function(i As Integer) b(i) + b(i + 1) * 256 + b(i + 2) * 65536
            Select Case True
                Case (Command = &H401 OrElse Command = &H1401) AndAlso (Sub_ = 0 OrElse Sub_ = 1)
                    Dim Start = Addr(6), Code = b(9), Count = b(10) + b(11) * 256
                    For i = 0 To Count - 1
                        If Sub_ = 1 Then
                            If Command = &H401 Then
                                If i Mod 2 = 0 Then Data.Add(CByte(If(Bit(Code, Start + i), &H10, 0))) Else Data(Data.Count - 1) = CByte(Data(Data.Count - 1) Or If(Bit(Code, Start + i), 1, 0))
                            Else
                                Bit(Code, Start + i) = If(i Mod 2 = 0, b(12 + i \ 2) >> 4, b(12 + i \ 2) And &HF) <> 0
                            End If
                        ElseIf Command = &H401 Then
                            Dim w = Word(Code, Start + i * If(BitCodes.Contains(Code), 16, 1))
                            Data.Add(CByte(w And &HFF)) : Data.Add(CByte(w >> 8))
                        Else
                            Word(Code, Start + i * If(BitCodes.Contains(Code), 16, 1)) = CUShort(b(12 + 2 * i) + b(13 + 2 * i) * 256)
                        End If
                    Next
                    Return 0
                Case (Command = &H406 OrElse Command = &H1406) AndAlso Sub_ = 0
                    Dim p = 8
                    For Block = 1 To b(6)
                        Dim Start = Addr(p), Code = b(p + 3), Count = b(p + 4) + b(p + 5) * 256
                        p += 6
                        For i = 0 To Count - 1
                            Dim a = Start + i * If(BitCodes.Contains(Code), 16, 1)
                            If Command = &H406 Then
                                Dim w = Word(Code, a)
                                Data.Add(CByte(w And &HFF)) : Data.Add(CByte(w >> 8))
                            Else
                                Word(Code, a) = CUShort(b(p) + b(p + 1) * 256)
                                p += 2
                            End If
                        Next
                    Next
                    Return 0
            End Select
            ' This stub sends end code C059 with nothing after it. A real PLC's error answer
            ' carries error information (network, station, command and subcommand) after the end
            ' code.
            Return &HC059
        End Function
    End Class
End Namespace
