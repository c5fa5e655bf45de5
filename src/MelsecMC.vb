' Talks to a PLC over TCP by building binary request frames byte by byte, sending them and polling
' the socket for a matching reply. Tcp_Client must connect first. Each public read or write then
' checks the connection, builds a frame that starts with 0x50 0x00, sends it through Write_Data
' and hands the reply to ReadBit_Ack, ReadWord_Ack or Write_Ack. Connect, read and write share one
' TcpClient and serialise on the Busy spin lock, so one request at a time is on the wire. Each
' read or write sends its frame up to LetCount + 1 times. ALM ends True after a failure and False
' after a success.
Imports System.Threading
Imports System.Net.Sockets

Public Class MelsecMC
    Implements IDisposable

    ''' <summary>
    ''' Each value is sent unchanged as byte 18 of a bit-unit request from ReadBit or WriteBit.
    ''' </summary>
    Public Enum Bit_Type As Byte
        X = &H9C
        Y = &H9D
        R = &H90
        T = &HC0
        C = &HC3
        L = &HA0
    End Enum
    ''' <summary>
    ''' Each value is sent unchanged as the device byte of a word request. WX, WY, WR and WL carry
    ''' the same bytes as X, Y, R and L in Bit_Type, so the same byte is used whether a device is
    ''' read in bits or in words.
    ''' </summary>
    Public Enum Data_Type As Byte
        WX = &H9C
        WY = &H9D
        WR = &H90
        WL = &HA0
        TE = &HC2
        CE = &HC5
        DT = &HA8
        LW = &HB4
    End Enum
    ''' <summary>
    ''' One block of a ReadWordR request: device byte, start address, and how many words to read.
    ''' </summary>
    Public Structure WordBlockR
        Public Type As Data_Type
        Public Start As UInteger
        Public Count As UShort
    End Structure
    ''' <summary>
    ''' One block of a WriteWordR request: the word count sent is Data.Length, and each word goes
    ''' out as By(0) then By(1).
    ''' </summary>
    Public Structure WordBlockW
        Public Type As Data_Type
        Public Start As UInteger
        Public Data As BaseStructure.Bit16_Base()
    End Structure

    ''' <summary>
    ''' Set True by any failed connect, read or write, and False by a successful one. Close also
    ''' clears it when it closes a live connection.
    ''' </summary>
    Public ALM As Boolean
    ''' <summary>
    ''' Extra attempts per request: the loops run 0 To LetCount, so the default of 1 gives two
    ''' sends.
    ''' </summary>
    Public LetCount As Integer = 1
    ''' <summary>
    ''' Milliseconds Write_Data sleeps after each send, before reply polling starts.
    ''' </summary>
    Public Delay As Integer = 3
    Private TcpClient As TcpClient

    ''' <summary>
    ''' Restarted at the start of each read or write and stopped on every return path, so Elapsed
    ''' gives the time of the last request.
    ''' </summary>
    Public Time As New Stopwatch
    ''' <summary>
    ''' 0 when free and 1 when held. Interlocked.Exchange returns the old value, so a caller spins
    ''' until it is the one that changed 0 to 1, and releases the lock in Finally.
    ''' </summary>
    Private Busy As Integer
    Private disposedValue As Boolean
    Public PLC_IP As String = SC.JGCS
    Public port As Integer = 1025
    ''' <summary>
    ''' Shared by all instances. The ack routines poll 0 To ReturnDelay, so they make ReturnDelay +
    ''' 1 checks, sleeping at least 1 ms after each empty one.
    ''' </summary>
    Public Shared Property ReturnDelay As Integer = 1000
#Region " IDisposable Support "

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Closing the client only on the first call with disposing True makes repeated Dispose
        ' calls harmless.
        If Not Me.disposedValue Then
            If disposing Then
                If Not IsNothing(TcpClient) Then TcpClient.Close()
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' VB 加入這個 Code 是為正確實作 IDisposable。
    Public Sub Dispose() Implements IDisposable.Dispose
        ' 不要變更這個 Code。請將清除 Code 放在上方的 Dispose(disposing) 中。
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region
    ''' <summary>
    ''' Callers rely on this sleep to give the reply time to arrive before the ack routines read
    ''' Available.
    ''' </summary>
    Private Sub Write_Data(ByVal Command As Byte())
        Me.TcpClient.Client.Send(Command)
        Threading.Thread.Sleep(Delay)
    End Sub
    ''' <summary>
    ''' Pings the PLC first so an unreachable host fails fast without a connect attempt. Status 0 is
    ''' IPStatus.Success. Any old client is closed before the new one connects, and the TcpClient
    ''' constructor connects before returning. Takes Busy so it cannot swap the client during a
    ''' request.
    ''' </summary>
    Public Function Tcp_Client() As Boolean
        Dim MyPing As New System.Net.NetworkInformation.Ping()
        Do While Interlocked.Exchange(Busy, 1)
            Thread.Sleep(1)
        Loop
        Try
            If MyPing.Send(PLC_IP).Status = 0 Then
                If Not IsNothing(Me.TcpClient) Then Me.TcpClient.Close()
                Me.TcpClient = New System.Net.Sockets.TcpClient(PLC_IP, port)
                ALM = False
                Return True
            Else
                ALM = True
                Return False
            End If
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
            ALM = True
            Return False
        Finally
            MyPing.Dispose()
            Interlocked.Exchange(Busy, 0)
        End Try
    End Function
    ''' <summary>
    ''' Leaves TcpClient set to the closed instance, so Connected then reports False and read or
    ''' write calls fail until Tcp_Client runs again.
    ''' </summary>
    Public Sub Close()
        If Not IsNothing(TcpClient) Then
            If TcpClient.Connected Then
                TcpClient.Client.Close()
                TcpClient.Close()
                ALM = False
            Else
                TcpClient.Close()
            End If
        End If
    End Sub
    Public Function Connected() As Boolean
        If IsNothing(TcpClient) Then Return False Else Return TcpClient.Connected
    End Function
    ''' <summary>
    ''' Takes whatever bytes are available in one Receive, so the whole reply must already be
    ''' buffered. A reply split across reads fails the length check and the caller resends. Bits
    ''' come back four bits per value, two values per byte.
    ''' </summary>
    Private Function ReadBit_Ack(ByVal PLC_Addr As Byte, ByVal Count As UShort, ByRef Result As Boolean()) As Boolean
        Try
            For i As Integer = 0 To ReturnDelay
                Dim Buff As Byte()
                If TcpClient.Client.Available > 0 Then
                    ReDim Buff(TcpClient.Client.Available - 1)
                    TcpClient.Client.Receive(Buff)
                    ' Expected size is an 11-byte header plus one byte per two bits. For example,
                    ' Count 3 needs 11 + 2 = 13 bytes.
                    If Buff.Length <> 11 + (Count + 1) \ 2 Then Return False
                    ' Bytes 0–6 must match the reply lead 0xD0 0x00 and echo the station bytes of
                    ' the request, including PLC_Addr. Bytes 9–10 must be zero for the reply to be
                    ' accepted.
                    If Buff(0) = &HD0 And Buff(1) = &H0 And Buff(2) = &H0 And Buff(3) = PLC_Addr And Buff(4) = &HFF And Buff(5) = &H3 And Buff(6) = &H0 And Buff(9) = &H0 And Buff(10) = &H0 Then
                        ' The little-endian length in bytes 7–8 counts the two bytes at 9–10 plus
                        ' the data. Subtracting 2 gives data bytes, and doubling gives how many
                        ' bit values they hold.
                        If (Buff(8) * 256 + Buff(7) - 2) * 2 >= Count Then
                            ReDim Result(Count - 1)
                            For j As Integer = 0 To Count - 1
                                ' Even indexes take the high nibble and odd ones the low nibble,
                                ' and any nonzero nibble converts to True. With data 0x10 0x10 and
                                ' Count 3, the result is True, False, True.
                                If j And &H1 Then
                                    Result(j) = Buff(j \ 2 + 11) Mod 16
                                Else
                                    Result(j) = Buff(j \ 2 + 11) \ 16
                                End If
                            Next
                            Return True
                        Else
                            Return False
                        End If
                    Else
                        Return False
                    End If
                Else
                    If Me.TcpClient.Connected = False Then Return False Else Thread.Sleep(1)
                End If
            Next
            Return False
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Shared by ReadWord and ReadWordR. ReadWordR passes the summed word count of all its blocks,
    ''' so Result is one flat array in block order.
    ''' </summary>
    Private Function ReadWord_Ack(ByVal PLC_Addr As Byte, ByVal Count As UShort, ByRef Result As BaseStructure.Bit16_Base()) As Boolean
        Try
            For i As Integer = 0 To ReturnDelay
                Dim Buff As Byte()
                If TcpClient.Client.Available > 0 Then
                    ReDim Buff(TcpClient.Client.Available - 1)
                    TcpClient.Client.Receive(Buff)
                    ' Each word is two bytes after the 11-byte header. For example, Count 2 needs
                    ' 15 bytes.
                    If Buff.Length <> 11 + Count * 2 Then Return False
                    If Buff(0) = &HD0 And Buff(1) = &H0 And Buff(2) = &H0 And Buff(3) = PLC_Addr And Buff(4) = &HFF And Buff(5) = &H3 And Buff(6) = &H0 And Buff(9) = &H0 And Buff(10) = &H0 Then
                        ' The length field minus the 2 bytes at 9–10 gives the data bytes, and
                        ' halving that gives the word count the reply carries.
                        If (Buff(8) * 256 + Buff(7) - 2) \ 2 >= Count Then
                            ReDim Result(Count - 1)
                            For j As Integer = 0 To Count - 1
                                ' Low byte first: data bytes 0x34 0x12 give U = 0x1234.
                                Result(j).U = Buff(j * 2 + 11) + Buff(j * 2 + 11 + 1) * &H100
                            Next
                            Return True
                        Else
                            Return False
                        End If
                    Else
                        Return False
                    End If
                Else
                    If Me.TcpClient.Connected = False Then Return False Else Thread.Sleep(1)
                End If
            Next
            Return False
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' A write reply carries no data, so a valid reply is exactly the 11-byte header with zero
    ''' bytes at 9–10.
    ''' </summary>
    Private Function Write_Ack(ByVal PLC_Addr As Byte) As Boolean
        Try
            For i As Integer = 0 To ReturnDelay
                Dim Buff As Byte()
                If TcpClient.Client.Available > 0 Then
                    ReDim Buff(TcpClient.Client.Available - 1)
                    TcpClient.Client.Receive(Buff)
                    If Buff.Length <> 11 Then Return False
                    If Buff(0) = &HD0 And Buff(1) = &H0 And Buff(2) = &H0 And Buff(3) = PLC_Addr And Buff(4) = &HFF And Buff(5) = &H3 And Buff(6) = &H0 And Buff(9) = &H0 And Buff(10) = &H0 Then
                        Return True
                    Else
                        Return False
                    End If
                Else
                    If Me.TcpClient.Connected = False Then Return False Else Thread.Sleep(1)
                End If
            Next
            Return False
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Builds a fixed 21-byte frame: lead bytes, PLC_Addr and station bytes, length at 7–8, bytes
    ''' 9–10, command at 11–12, subcommand at 13–14, the first three bytes of Start via Addr.By, the
    ''' device byte, then Count low byte first. Result is reassigned only on success.
    ''' </summary>
    Public Function ReadBit(ByVal PLC_Addr As Byte, ByVal Type As Bit_Type, ByVal Start As UInteger, ByVal Count As UShort, ByRef Result As Boolean()) As Boolean
        Dim Addr As BaseStructure.Bit32_Base
        Dim Command As New List(Of Byte)
        Do While Interlocked.Exchange(Busy, 1)
            Thread.Sleep(1)
        Loop
        Try
            ' Stop and Reset before Start so Time measures only this call, including the wait for
            ' Busy.
            Time.Stop()
            Time.Reset()
            Time.Start()

            ' Throws into the Catch if Tcp_Client has never succeeded, because TcpClient is then
            ' Nothing.
            If TcpClient.Connected = True Then
                For iter As Integer = 0 To LetCount
                    Addr.D = Start
                    Command.Clear()
                    Command.Add(&H50)
                    Command.Add(&H0)
                    Command.Add(&H0)
                    Command.Add(PLC_Addr)
                    Command.Add(&HFF)
                    Command.Add(&H3)
                    Command.Add(&H0)
                    ' The length byte is fixed at 12 because this frame is always 21 bytes and the
                    ' length counts from byte 9 onward.
                    Command.Add(&HC)
                    Command.Add(&H0)
                    Command.Add(&H10)
                    Command.Add(&H0)
                    Command.Add(&H1)
                    Command.Add(&H4)
                    ' 1 here against 0 in ReadWord is the only byte that differs between the two
                    ' requests, apart from the device byte.
                    Command.Add(1)
                    Command.Add(&H0)
                    Command.Add(Addr.By(0))
                    Command.Add(Addr.By(1))
                    Command.Add(Addr.By(2))
                    Command.Add(Type)
                    Command.Add(Count Mod &H100)
                    Command.Add(Count \ &H100)
                    Write_Data(Command.ToArray)
                    If ReadBit_Ack(PLC_Addr, Count, Result) = True Then
                        ALM = False
                        Time.Stop()
                        Return True
                    End If
                Next
                ALM = True
                Time.Stop()
                Return False
            Else
                ALM = True
                Time.Stop()
                Return False
            End If
        Catch ex As Exception
            ALM = True
            Time.Stop()
            Debug.WriteLine(ex.ToString)
            Return False
        Finally
            Interlocked.Exchange(Busy, 0)
        End Try
    End Function
    ''' <summary>
    ''' Same frame as ReadBit, but with a zero byte 13 and a Data_Type device byte, and the reply is
    ''' parsed as little-endian words.
    ''' </summary>
    Public Function ReadWord(ByVal PLC_Addr As Byte, ByVal Type As Data_Type, ByVal Start As UInteger, ByVal Count As UShort, ByRef Result As BaseStructure.Bit16_Base()) As Boolean
        Dim Addr As BaseStructure.Bit32_Base
        Dim Command As New List(Of Byte)
        Do While Interlocked.Exchange(Busy, 1)
            Thread.Sleep(1)
        Loop
        Try
            Time.Stop()
            Time.Reset()
            Time.Start()

            If TcpClient.Connected = True Then
                For iter As Integer = 0 To LetCount
                    Addr.D = Start
                    Command.Clear()
                    Command.Add(&H50)
                    Command.Add(&H0)
                    Command.Add(&H0)
                    Command.Add(PLC_Addr)
                    Command.Add(&HFF)
                    Command.Add(&H3)
                    Command.Add(&H0)
                    Command.Add(&HC)
                    Command.Add(&H0)
                    Command.Add(&H10)
                    Command.Add(&H0)
                    Command.Add(&H1)
                    Command.Add(&H4)
                    Command.Add(&H0)
                    Command.Add(&H0)
                    Command.Add(Addr.By(0))
                    Command.Add(Addr.By(1))
                    Command.Add(Addr.By(2))
                    Command.Add(Type)
                    Command.Add(Count Mod &H100)
                    Command.Add(Count \ &H100)
                    Write_Data(Command.ToArray)
                    If ReadWord_Ack(PLC_Addr, Count, Result) = True Then
                        ALM = False
                        Time.Stop()
                        Return True
                    End If
                Next
                ALM = True
                Time.Stop()
                Return False
            Else
                ALM = True
                Time.Stop()
                Return False
            End If
        Catch ex As Exception
            ALM = True
            Time.Stop()
            Debug.WriteLine(ex.ToString)
            Return False
        Finally
            Interlocked.Exchange(Busy, 0)
        End Try
    End Function
    ''' <summary>
    ''' Packs two bits per byte, first bit in the high nibble, after a 21-byte header whose length
    ''' field is patched once the data is appended.
    ''' </summary>
    Public Function WriteBit(ByVal PLC_Addr As Byte, ByVal Type As Bit_Type, ByVal Start As UInteger, ByVal Data As Boolean()) As Boolean
        Dim Addr As BaseStructure.Bit32_Base
        Dim Command As New List(Of Byte)
        Do While Interlocked.Exchange(Busy, 1)
            Thread.Sleep(1)
        Loop
        Try
            Time.Stop()
            Time.Reset()
            Time.Start()

            If TcpClient.Connected = True Then
                For iter As Integer = 0 To LetCount
                    Addr.D = Start
                    Command.Clear()
                    Command.Add(&H50)
                    Command.Add(&H0)
                    Command.Add(&H0)
                    Command.Add(PLC_Addr)
                    Command.Add(&HFF)
                    Command.Add(&H3)
                    Command.Add(&H0)
                    Command.Add(&H0)
                    Command.Add(&H0)
                    Command.Add(&H10)
                    Command.Add(&H0)
                    Command.Add(&H1)
                    Command.Add(&H14)
                    Command.Add(1)
                    Command.Add(&H0)
                    Command.Add(Addr.By(0))
                    Command.Add(Addr.By(1))
                    Command.Add(Addr.By(2))
                    Command.Add(Type)
                    Command.Add(Data.Length Mod &H100)
                    Command.Add(Data.Length \ &H100)
                    ' Odd counts need one extra byte whose low nibble stays 0. Data {True, False,
                    ' True} runs i = 0..1 and gives 0x10, then 0x10 for the last bit.
                    If Data.Length And &H1 Then
                        For i As Integer = 0 To Data.Length \ 2
                            If i < Data.Length \ 2 Then
                                ' CInt(True) is -1 in VB, so Math.Abs maps each Boolean to 1 or 0
                                ' before shifting into a nibble.
                                Command.Add(Math.Abs(CInt(Data(i * 2))) * &H10 + Math.Abs(CInt(Data(i * 2 + 1))))
                            Else
                                Command.Add(Math.Abs(CInt(Data(i * 2))) * &H10)
                            End If
                        Next
                    Else
                        For i As Integer = 0 To Data.Length \ 2 - 1
                            Command.Add(Math.Abs(CInt(Data(i * 2))) * &H10 + Math.Abs(CInt(Data(i * 2 + 1))))
                        Next

                    End If
                    ' Length counts everything after byte 8. The three-bit example gives 23 − 9 =
                    ' 14, written as 14, 0.
                    Command(7) = (Command.Count - 9) Mod &H100
                    Command(8) = (Command.Count - 9) \ &H100

                    Write_Data(Command.ToArray)
                    If Write_Ack(PLC_Addr) = True Then
                        ALM = False
                        Time.Stop()
                        Return True
                    End If
                Next
                ALM = True
                Time.Stop()
                Return False
            Else
                ALM = True
                Time.Stop()
                Return False
            End If
        Catch ex As Exception
            ALM = True
            Time.Stop()
            Debug.WriteLine(ex.ToString)
            Return False
        Finally
            Interlocked.Exchange(Busy, 0)
        End Try
    End Function
    ''' <summary>
    ''' Data is only read, never modified. Each word goes out as By(0) then By(1), two bytes per
    ''' word after the 21-byte header.
    ''' </summary>
    Public Function WriteWord(ByVal PLC_Addr As Byte, ByVal Type As Data_Type, ByVal Start As UInteger, ByRef Data As BaseStructure.Bit16_Base()) As Boolean
        Dim Addr As BaseStructure.Bit32_Base
        Dim Command As New List(Of Byte)

        Do While Interlocked.Exchange(Busy, 1)
            Thread.Sleep(1)
        Loop
        Try
            Time.Stop()
            Time.Reset()
            Time.Start()

            If TcpClient.Connected = True Then
                For iter As Integer = 0 To LetCount
                    Addr.D = Start
                    Command.Clear()
                    Command.Add(&H50)
                    Command.Add(&H0)
                    Command.Add(&H0)
                    Command.Add(PLC_Addr)
                    Command.Add(&HFF)
                    Command.Add(&H3)
                    Command.Add(&H0)
                    Command.Add(&H0)
                    Command.Add(&H0)
                    Command.Add(&H10)
                    Command.Add(&H0)
                    Command.Add(&H1)
                    Command.Add(&H14)
                    Command.Add(&H0)
                    Command.Add(&H0)
                    Command.Add(Addr.By(0))
                    Command.Add(Addr.By(1))
                    Command.Add(Addr.By(2))
                    Command.Add(Type)
                    Command.Add(Data.Length Mod &H100)
                    Command.Add(Data.Length \ &H100)
                    For i As Integer = 0 To Data.Length - 1
                        Command.Add(Data(i).By(0))
                        Command.Add(Data(i).By(1))
                    Next
                    ' For two words the frame is 25 bytes, so the length is 16.
                    Command(7) = (Command.Count - 9) Mod &H100
                    Command(8) = (Command.Count - 9) \ &H100

                    Write_Data(Command.ToArray)
                    If Write_Ack(PLC_Addr) = True Then
                        ALM = False
                        Time.Stop()
                        Return True
                    End If
                Next
                ALM = True
                Time.Stop()
                Return False
            Else
                ALM = True
                Time.Stop()
                Return False
            End If
        Catch ex As Exception
            ALM = True
            Time.Stop()
            Debug.WriteLine(ex.ToString)
            Return False
        Finally
            Interlocked.Exchange(Busy, 0)
        End Try
    End Function

    ''' <summary>
    ''' Reads several word blocks in one exchange. The header is 17 bytes, followed by 6 bytes per
    ''' block holding address, device byte and count, and the reply is every block's words back to
    ''' back.
    ''' </summary>
    Public Function ReadWordR(ByVal PLC_Addr As Byte, ByVal Block As WordBlockR(), ByRef Result As BaseStructure.Bit16_Base()) As Boolean
        Dim Addr As BaseStructure.Bit32_Base
        Dim Command As New List(Of Byte)
        Dim TotleCount As UShort
        Do While Interlocked.Exchange(Busy, 1)
            Thread.Sleep(1)
        Loop
        Try
            Time.Stop()
            Time.Reset()
            Time.Start()

            If TcpClient.Connected = True Then
                For iter As Integer = 0 To LetCount
                    TotleCount = 0
                    Command.Clear()
                    Command.Add(&H50)
                    Command.Add(&H0)
                    Command.Add(&H0)
                    Command.Add(PLC_Addr)
                    Command.Add(&HFF)
                    Command.Add(&H3)
                    Command.Add(&H0)
                    Command.Add(&H0)
                    Command.Add(&H0)
                    Command.Add(&H10)
                    Command.Add(&H0)
                    Command.Add(&H6)
                    Command.Add(&H4)
                    Command.Add(&H0)
                    Command.Add(&H0)
                    ' Stored as one byte, so more than 255 blocks overflows in the implicit
                    ' conversion, and the Catch returns False. Byte 16 is always zero here.
                    Command.Add(Block.Length)
                    Command.Add(&H0)
                    For i As Integer = 0 To Block.Length - 1
                        Addr.D = Block(i).Start
                        Command.Add(Addr.By(0))
                        Command.Add(Addr.By(1))
                        Command.Add(Addr.By(2))
                        Command.Add(Block(i).Type)
                        Command.Add(Block(i).Count Mod &H100)
                        Command.Add(Block(i).Count \ &H100)
                        ' UShort sum of the block counts. Blocks of 2 and 3 words expect 5 words,
                        ' a 21-byte reply. A sum over 65535 throws and ends in the Catch.
                        TotleCount += Block(i).Count
                    Next
                    ' For two blocks the frame is 17 + 12 = 29 bytes, so the length is 20.
                    Command(7) = (Command.Count - 9) Mod &H100
                    Command(8) = (Command.Count - 9) \ &H100

                    Write_Data(Command.ToArray)
                    ' Result comes back flat, so a caller splits it by each block's Count in the
                    ' order the blocks were given.
                    If ReadWord_Ack(PLC_Addr, TotleCount, Result) = True Then
                        ALM = False
                        Time.Stop()
                        Return True
                    End If
                Next
                ALM = True
                Time.Stop()
                Return False
            Else
                ALM = True
                Time.Stop()
                Return False
            End If
        Catch ex As Exception
            ALM = True
            Time.Stop()
            Debug.WriteLine(ex.ToString)
            Return False
        Finally
            Interlocked.Exchange(Busy, 0)
        End Try
    End Function
    ''' <summary>
    ''' Writes several word blocks in one frame. After the 17-byte header, each block adds 3 address
    ''' bytes, its device byte, a two-byte word count from Data.Length, then its words low byte
    ''' first.
    ''' </summary>
    Public Function WriteWordR(ByVal PLC_Addr As Byte, ByVal Data As WordBlockW()) As Boolean
        Dim Addr As BaseStructure.Bit32_Base
        Dim Command As New List(Of Byte)
        Do While Interlocked.Exchange(Busy, 1)
            Thread.Sleep(1)
        Loop
        Try
            Time.Stop()
            Time.Reset()
            Time.Start()

            If TcpClient.Connected = True Then
                For iter As Integer = 0 To LetCount
                    Command.Clear()
                    Command.Add(&H50)
                    Command.Add(&H0)
                    Command.Add(&H0)
                    Command.Add(PLC_Addr)
                    Command.Add(&HFF)
                    Command.Add(&H3)
                    Command.Add(&H0)
                    Command.Add(&H0)
                    Command.Add(&H0)
                    Command.Add(&H10)
                    Command.Add(&H0)
                    Command.Add(&H6)
                    Command.Add(&H14)
                    Command.Add(&H0)
                    Command.Add(&H0)
                    ' Block count as a single byte, with the zero byte after it as in ReadWordR.
                    ' More than 255 blocks overflows and ends in the Catch.
                    Command.Add(Data.Length)
                    Command.Add(&H0)
                    For i As Integer = 0 To Data.Length - 1
                        Addr.D = Data(i).Start
                        Command.Add(Addr.By(0))
                        Command.Add(Addr.By(1))
                        Command.Add(Addr.By(2))
                        Command.Add(Data(i).Type)
                        Command.Add(CInt(Data(i).Data.Length) Mod &H100)
                        Command.Add(CInt(Data(i).Data.Length) \ &H100)
                        For j As Integer = 0 To Data(i).Data.Length - 1
                            Command.Add(Data(i).Data(j).By(0))
                            Command.Add(Data(i).Data(j).By(1))
                        Next
                    Next
                    ' Patched after all blocks are appended. One block of 2 words gives 17 + 6 + 4
                    ' = 27 bytes, so the length is 18.
                    Command(7) = (Command.Count - 9) Mod &H100
                    Command(8) = (Command.Count - 9) \ &H100

                    Write_Data(Command.ToArray)
                    If Write_Ack(PLC_Addr) = True Then
                        ALM = False
                        Time.Stop()
                        Return True
                    End If
                Next
                ALM = True
                Time.Stop()
                Return False
            Else
                ALM = True
                Time.Stop()
                Return False
            End If
        Catch ex As Exception
            ALM = True
            Time.Stop()
            Debug.WriteLine(ex.ToString)
            Return False
        Finally
            Interlocked.Exchange(Busy, 0)
        End Try
    End Function
End Class
