Imports System.Net.Sockets
Imports System.Threading

''' <summary>
''' The controller link: TCP connection, reply framing (STX text CR ETX), the debug log and the
''' status poll. The string tables displaytext and SL_* are hidden-string residue and give empty
''' strings, like My.StrLan.
''' </summary>
Partial Public Class ToshibaRobot
    ''' <summary>
    ''' TcpConnect reads IP and Port only when it dials, so a change takes effect on the next
    ''' connection attempt, not while a link is up.
    ''' </summary>
    Public IP As String
    Public Port As Integer
    Public SO_Open As Boolean
    ''' <summary>
    ''' Tcp_Ack sets Waiting to True while it waits for a reply, and its Finally block clears it
    ''' again, even when an exception is thrown.
    ''' </summary>
    Public Waiting As Boolean
    ''' <summary>Milliseconds the last reply took.</summary>
    Public StTime As Long
    ''' <summary>
    ''' Enqueue locks Msg itself, so code on other threads that reads the log can take the same
    ''' lock.
    ''' </summary>
    Public ReadOnly Msg As New RunnelList(Of String)(200)
    ''' <summary>
    ''' LastTry starts at Date.MinValue, so the first call to TcpConnect is never held back by the
    ''' one-second limit.
    ''' </summary>
    Private LastTry As Date
    Private WithEvents PollTimer As PLC_Timer

    ''' <summary>
    ''' Each I/O bit array gets 32 entries (indexes 0 to 31), and each dot table gets DotCount
    ''' entries. For example, DotCount 100 gives indexes 0 to 99, and DotCount 0 gives empty arrays.
    ''' </summary>
    Public Sub New(IP As String, Port As Integer, Optional DotCount As Integer = 100)
        Me.IP = IP
        Me.Port = Port
        With System_State
            .IN_1_32 = New Boolean(31) {} : .IN_33_64 = New Boolean(31) {}
            .IN_101_132 = New Boolean(31) {} : .IN_133_164 = New Boolean(31) {}
            .System_IN_201_232 = New Boolean(31) {} : .System_IN_233_264 = New Boolean(31) {}
            .OUT_1_32 = New Boolean(31) {} : .OUT_33_64 = New Boolean(31) {}
            .OUT_101_132 = New Boolean(31) {} : .OUT_133_164 = New Boolean(31) {}
            .System_OUT_201_232 = New Boolean(31) {} : .System_OUT_233_264 = New Boolean(31) {}
        End With
        Range = New UShort() {}
        ReDim Move_Mode(DotCount - 1), LeftRight_Mode(DotCount - 1), X_DotPOS(DotCount - 1), Y_DotPOS(DotCount - 1)
        ReDim Z_DotPOS(DotCount - 1), C_DotPOS(DotCount - 1), DotMaxVel(DotCount - 1)
        ReDim XY_DotFlag(DotCount - 1), Z_DotFlag(DotCount - 1), C_DotFlag(DotCount - 1)
    End Sub

    ''' <summary>True while connected. A lost link is retried at most once a second.</summary>
    Public Function TcpConnect() As Boolean
        If tcpClient IsNot Nothing AndAlso tcpClient.Connected Then Return True
        ' The retry limit works like this: after a failed try at 10:00:00.200, any call before
        ' 10:00:01.200 returns False without dialing.
        If (Date.Now - LastTry).TotalMilliseconds < 1000 Then Return False
        LastTry = Date.Now
        Try
            Dim c As New TcpClient
            ' Wait(500) limits a connect attempt to half a second. A client that does not connect
            ' in time is closed below and never stored.
            If c.ConnectAsync(IP, Port).Wait(500) AndAlso c.Connected Then
                ' The old client is replaced only after the new one has connected, so a failed
                ' attempt leaves tcpClient as it was.
                If tcpClient IsNot Nothing Then tcpClient.Close()
                tcpClient = c
                Return True
            End If
            c.Close()
        Catch ex As Exception
            Debug.WriteLine(ex.Message)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' This overload throws away the reply bytes and returns only the text.
    ''' </summary>
    Private Function Tcp_Ack(TimeOut As Integer) As String
        Dim Data As Byte() = Nothing
        Return Tcp_Ack(Data, TimeOut)
    End Function

    ''' <summary>
    ''' Waits up to TimeOut ms for one reply ending in CR ETX. Returns its text (one character per
    ''' byte) and puts its bytes in Data; returns "" when no whole reply came.
    ''' </summary>
    Private Function Tcp_Ack(ByRef Data As Byte(), TimeOut As Integer) As String
        Dim Buf As New List(Of Byte)
        Dim Sw = Stopwatch.StartNew()
        Waiting = True
        Try
            Do While Sw.ElapsedMilliseconds < TimeOut
                If tcpClient.Client.Available > 0 Then
                    ' The buffer is sized from Available, so Receive takes only what is already
                    ' waiting and does not block.
                    Dim b(tcpClient.Client.Available - 1) As Byte
                    Dim n = tcpClient.Client.Receive(b)
                    Buf.AddRange(b.Take(n))
                    ' A reply counts as complete only when it has at least 3 bytes and its last
                    ' two bytes are CR (13) then ETX (3).
                    If Buf.Count >= 3 AndAlso Buf(Buf.Count - 2) = 13 AndAlso Buf(Buf.Count - 1) = 3 Then
                        ' After a short pause the code checks that no more bytes are waiting. If
                        ' more arrived, it keeps reading, and the end check is made again on the
                        ' new last two bytes.
                        Thread.Sleep(2)
                        If tcpClient.Client.Available = 0 Then
                            Data = Buf.ToArray()
                            ' Code page 28591 (ISO-8859-1) turns each byte into the character with
                            ' the same code, so the text has exactly one character per byte.
                            Return Text.Encoding.GetEncoding(28591).GetString(Data)
                        End If
                    End If
                Else
                    Thread.Sleep(1)
                End If
            Loop
            ' On timeout the method returns "" and leaves Data as the caller passed it.
            Return ""
        Finally
            Waiting = False
            ' StTime is set on every exit, so after a timeout it holds about TimeOut.
            StTime = Sw.ElapsedMilliseconds
        End Try
    End Function

    ''' <summary>
    ''' Buffer_Clear reads and drops every waiting byte, so the next Tcp_Ack sees only bytes that
    ''' arrive after this call.
    ''' </summary>
    Private Sub Buffer_Clear()
        Do While tcpClient.Client.Available > 0
            Dim b(tcpClient.Client.Available - 1) As Byte
            tcpClient.Client.Receive(b)
        Loop
    End Sub

    Private Sub Enqueue(Text As String)
        SyncLock Msg
            Msg.Add(Format(Date.Now, "HH:mm:ss.fff ") & Text)
        End SyncLock
    End Sub

    ''' <summary>Reads the status every Interval ms while the PLC runs, and sends the error reset the panel asks for.</summary>
    Public Sub StartPoll(Optional Interval As Integer = 100)
        ' Because PollTimer is declared WithEvents, assigning it hooks PollTimer_Tick to the new
        ' timer.
        PollTimer = New PLC_Timer("Robot", Interval)
        PollTimer.Start()
    End Sub

    Private Sub PollTimer_Tick(Name As String, Interval As Integer) Handles PollTimer.Tick
        SF()
        If RS_ALM Then RS_ERR()
    End Sub

    ''' <summary>
    ''' Both null checks let Dispose run before StartPoll or before any connection. Polling is
    ''' stopped first, then the socket is closed.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If PollTimer IsNot Nothing Then PollTimer.Stop()
        If tcpClient IsNot Nothing Then tcpClient.Close()
    End Sub

    Private NotInheritable Class ReturnState
        Public Const OK As ReturnType = ReturnType.OK
    End Class

    Private NotInheritable Class displaytext
        Public Shared ReadOnly Rcv As String = String.Empty, Wrt As String = String.Empty, CR As String = String.Empty
        Public Shared ReadOnly Blank As String = String.Empty, OK As String = String.Empty, NG As String = String.Empty
        Public Shared ReadOnly Information As String = String.Empty, Info As String = String.Empty, FD As String = String.Empty
        Public Shared ReadOnly CONT As String = String.Empty, CYCLE As String = String.Empty, [STEP] As String = String.Empty
        Public Shared ReadOnly SEG As String = String.Empty, OVRD As String = String.Empty, BREAK As String = String.Empty
        Public Shared ReadOnly AC As String = String.Empty, PS As String = String.Empty, CrossTab As String = String.Empty
        Public Shared ReadOnly ThousandSeparator As String = String.Empty
    End Class

    Private Shared ReadOnly SL_Pmove As String = String.Empty, SL_Cmove As String = String.Empty, SL_Comma As String = String.Empty
    Private Shared ReadOnly SL_XYt As String = String.Empty, SL_Yt As String = String.Empty, SL_Ct As String = String.Empty
    Private Shared ReadOnly SL_Speed As String = String.Empty, SL_LeftHand As String = String.Empty, SL_RightHand As String = String.Empty
End Class
