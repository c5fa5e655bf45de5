' Sends command frames to a robot controller over a shared TcpClient and maps each text reply to
' OK, NG or FA. Every command follows the same sequence: confirm the connection through
' TcpConnect, take the Busy flag with a timed spin, call Buffer_Clear, send the frame, read with
' Tcp_Ack, strip the framing characters and look for the reply markers. The Busy flag serializes
' commands between threads on one instance, and Finally releases it only when the current call
' took it. Tcp_Err and FA_Info hold the outcome of the exchanges for callers to read.
Imports System.Threading
Imports System.Net.Sockets
Imports System.IO.Ports

Partial Public Class ToshibaRobot
    Implements IDisposable
    ''' <summary>
    ''' Single connection shared by every command method; each one checks it through TcpConnect
    ''' before it takes Busy.
    ''' </summary>
    Private tcpClient As TcpClient
    ''' <summary>
    ''' 0 when free and 1 while a command owns the socket; in this code it is read and written only
    ''' through Interlocked.Exchange.
    ''' </summary>
    Private Busy As Integer
    ''' <summary>
    ''' Cleared by RS_ERR as soon as RS_ERR gets any non-empty reply.
    ''' </summary>
    Public RS_ALM As Boolean
    ''' <summary>
    ''' Shared by all instances; RS_ERR sleeps this many milliseconds before sending, while the
    ''' other commands sleep 50 ms or not at all.
    ''' </summary>
    Private Shared Delay As Short
    ''' <summary>
    ''' Count of failed exchanges in a row. It is set to 0 on any OK or NG reply and raised by one
    ''' on every empty, unrecognised or throwing exchange, so three timeouts in a row leave it at 3.
    ''' A failed TcpConnect does not change it.
    ''' </summary>
    Public Tcp_Err As Integer

#Region "Robot Function"

    ''' <summary>
    ''' Set to -3 whenever an exchange fails after the connection check has passed.
    ''' </summary>
    Private FA_Info As Integer
#End Region

#Region "Robot指令"

    ''' <summary>
    ''' Sends the fixed frame for this command and returns OK or NG from the reply marker. It
    ''' returns FA on a failed connection, a lock wait timeout, an empty or unrecognised reply, or
    ''' an exception.
    ''' </summary>
    Public Function RS_PRG() As ReturnType
        Dim WaitTime As Integer
        ' Assigning to the function name makes FA the result when the lock wait ends through Exit
        ' Function or the connection check jumps to Lbl_Return_Fail.
        RS_PRG = ReturnType.FA
        Dim msg As String = ""
        Try
        Lbl_Start:
            ' The jump lands at the end of the Try block, so Finally runs and FA is returned with
            ' nothing logged and Tcp_Err and FA_Info unchanged.
            If TcpConnect() = False Then GoTo Lbl_Return_Fail
            ' Exchange writes 1 and returns the old value, so only a caller that saw 0 leaves the
            ' loop. Each turn sleeps about 1 ms, and the wait gives up once WaitTime reaches 1001,
            ' roughly a second.
            Do While Interlocked.Exchange(Me.Busy, 1) <> 0
                Thread.Sleep(1)
                WaitTime += 1
                If WaitTime > 1000 * 1 Then
                    ' The lock was never taken, so WaitTime is still positive and Finally leaves
                    ' Busy alone.
                    Exit Function
                End If
            Loop
            ' -1 marks that this call owns Busy; Finally releases the flag only in that case,
            ' including after an exception.
            WaitTime = -1
            Thread.Sleep(50)
            ' Fixed frame for this command; the frames of the other parameterless commands differ
            ' only in the bytes at indexes 4 to 6.
            Dim Message1() As Byte = {&H2, &H52, &H53, &H2C, &H50, &H52, &H47, &HD, &H3}
            Enqueue(My.StrLan.Get(62))
            ' Runs before Send, so it completes before the Tcp_Ack read for this command begins.
            Buffer_Clear()
            tcpClient.Client.Send(Message1)
            ' Waits with a limit of 1000; an empty string is treated as no reply.
            msg = Tcp_Ack(1000)
            If msg <> "" Then
                ' Drops the last two characters and the first one, so a reply of 10 characters
                ' leaves 7 to match. A reply shorter than 3 characters makes Remove throw, and the
                ' Catch then logs the untrimmed reply.
                msg = msg.Remove(msg.Length - 2, 2)
                msg = msg.Remove(0, 1)
                Enqueue(msg)
                ' Select Case True takes the first Case that matches, so a reply that contains
                ' both markers counts as OK.
                Select Case True
                    Case msg.Contains(My.StrLan.Get(61))
                        Tcp_Err = 0
                        Return ReturnType.OK
                    Case msg.Contains(My.StrLan.Get(63))
                        Tcp_Err = 0
                        Return ReturnType.NG
                End Select
            End If
            ' Reached when the reply was empty or contained neither marker.
            If msg.Length = 0 Then
                Enqueue(My.StrLan.Get(64))
            Else
                Enqueue(msg)
            End If
            Tcp_Err += 1
            FA_Info = -3
            Return ReturnType.FA
Lbl_Return_Fail:
        Catch ex As Exception
            ' msg still holds whatever was read before the exception, and that text may be
            ' untrimmed.
            If msg.Length = 0 Then
                Enqueue(My.StrLan.Get(64))
            Else
                Enqueue(msg)
            End If
            Tcp_Err += 1
            FA_Info = -3
            Return ReturnType.FA
        Finally
            ' Releasing only when WaitTime is -1 keeps a caller whose wait timed out from clearing
            ' a flag that another call holds.
            If WaitTime = -1 Then Interlocked.Exchange(Me.Busy, 0)
        End Try
    End Function

    ''' <summary>
    ''' Same exchange as RS_PRG, with its own fixed frame and log text.
    ''' </summary>
    Public Function RS_STP() As ReturnType
        Dim WaitTime As Integer
        RS_STP = ReturnType.FA
        Dim msg As String = ""
        Try
        Lbl_Start:
            If TcpConnect() = False Then GoTo Lbl_Return_Fail
            Do While Interlocked.Exchange(Me.Busy, 1) <> 0
                Thread.Sleep(1)
                WaitTime += 1
                If WaitTime > 1000 * 1 Then
                    Exit Function
                End If
            Loop
            WaitTime = -1
            Thread.Sleep(50)
            Dim Message1() As Byte = {&H2, &H52, &H53, &H2C, &H53, &H54, &H50, &HD, &H3}
            Enqueue(My.StrLan.Get(65))
            Buffer_Clear()
            tcpClient.Client.Send(Message1)
            msg = Tcp_Ack(1000)
            If msg <> "" Then
                msg = msg.Remove(msg.Length - 2, 2)
                msg = msg.Remove(0, 1)
                Enqueue(msg)
                Select Case True
                    Case msg.Contains(My.StrLan.Get(61))
                        Tcp_Err = 0
                        Return ReturnType.OK
                    Case msg.Contains(My.StrLan.Get(63))
                        Tcp_Err = 0
                        Return ReturnType.NG
                End Select
            End If
            If msg.Length = 0 Then
                Enqueue(My.StrLan.Get(64))
            Else
                Enqueue(msg)
            End If
            Tcp_Err += 1
            FA_Info = -3
            Return ReturnType.FA
Lbl_Return_Fail:
        Catch ex As Exception
            If msg.Length = 0 Then
                Enqueue(My.StrLan.Get(64))
            Else
                Enqueue(msg)
            End If
            Tcp_Err += 1
            FA_Info = -3
            Return ReturnType.FA
        Finally
            If WaitTime = -1 Then Interlocked.Exchange(Me.Busy, 0)
        End Try
    End Function

    ''' <summary>
    ''' Same exchange as RS_PRG, with its own fixed frame and log text.
    ''' </summary>
    Public Function RS_CYC() As ReturnType
        Dim WaitTime As Integer
        RS_CYC = ReturnType.FA
        Dim msg As String = ""
        Try
        Lbl_Start:
            If TcpConnect() = False Then GoTo Lbl_Return_Fail
            Do While Interlocked.Exchange(Me.Busy, 1) <> 0
                Thread.Sleep(1)
                WaitTime += 1
                If WaitTime > 1000 * 1 Then
                    Exit Function
                End If
            Loop
            WaitTime = -1
            Thread.Sleep(50)
            Dim Message1() As Byte = {&H2, &H52, &H53, &H2C, &H43, &H59, &H43, &HD, &H3}
            Enqueue(My.StrLan.Get(66))
            Buffer_Clear()
            tcpClient.Client.Send(Message1)
            msg = Tcp_Ack(1000)
            If msg <> "" Then
                msg = msg.Remove(msg.Length - 2, 2)
                msg = msg.Remove(0, 1)
                Enqueue(msg)
                Select Case True
                    Case msg.Contains(My.StrLan.Get(61))
                        Tcp_Err = 0
                        Return ReturnType.OK
                    Case msg.Contains(My.StrLan.Get(63))
                        Tcp_Err = 0
                        Return ReturnType.NG
                End Select
            End If
            If msg.Length = 0 Then
                Enqueue(My.StrLan.Get(64))
            Else
                Enqueue(msg)
            End If
            Tcp_Err += 1
            FA_Info = -3
            Return ReturnType.FA
Lbl_Return_Fail:
        Catch ex As Exception
            If msg.Length = 0 Then
                Enqueue(My.StrLan.Get(64))
            Else
                Enqueue(msg)
            End If
            Tcp_Err += 1
            FA_Info = -3
            Return ReturnType.FA
        Finally
            If WaitTime = -1 Then Interlocked.Exchange(Me.Busy, 0)
        End Try
    End Function

    ''' <summary>
    ''' Same exchange as RS_PRG, but without the 50 ms pause after taking Busy.
    ''' </summary>
    Public Function RS_SIG() As ReturnType
        Dim WaitTime As Integer
        RS_SIG = ReturnType.FA
        Dim msg As String = ""
        Try
        Lbl_Start:
            If TcpConnect() = False Then GoTo Lbl_Return_Fail
            Do While Interlocked.Exchange(Me.Busy, 1) <> 0
                Thread.Sleep(1)
                WaitTime += 1
                If WaitTime > 1000 * 1 Then
                    Exit Function
                End If
            Loop
            WaitTime = -1
            ' Built and sent right after the lock is taken, with no sleep in between.
            Dim Message1() As Byte = {&H2, &H52, &H53, &H2C, &H53, &H49, &H47, &HD, &H3}
            Enqueue(My.StrLan.Get(67))
            Buffer_Clear()
            tcpClient.Client.Send(Message1)
            msg = Tcp_Ack(1000)
            If msg <> "" Then
                msg = msg.Remove(msg.Length - 2, 2)
                msg = msg.Remove(0, 1)
                Enqueue(msg)
                Select Case True
                    Case msg.Contains(My.StrLan.Get(61))
                        Tcp_Err = 0
                        Return ReturnType.OK
                    Case msg.Contains(My.StrLan.Get(63))
                        Tcp_Err = 0
                        Return ReturnType.NG
                End Select
            End If
            If msg.Length = 0 Then
                Enqueue(My.StrLan.Get(64))
            Else
                Enqueue(msg)
            End If
            Tcp_Err += 1
            FA_Info = -3
            Return ReturnType.FA
Lbl_Return_Fail:
        Catch ex As Exception
            If msg.Length = 0 Then
                Enqueue(My.StrLan.Get(64))
            Else
                Enqueue(msg)
            End If
            Tcp_Err += 1
            FA_Info = -3
            Return ReturnType.FA
        Finally
            If WaitTime = -1 Then Interlocked.Exchange(Me.Busy, 0)
        End Try
    End Function

    ''' <summary>
    ''' Same exchange as RS_SIG, also without a pause, with its own frame and log text.
    ''' </summary>
    Public Function RS_SEL() As ReturnType
        Dim WaitTime As Integer
        RS_SEL = ReturnType.FA
        Dim msg As String = ""
        Try
        Lbl_Start:
            If TcpConnect() = False Then GoTo Lbl_Return_Fail
            Do While Interlocked.Exchange(Me.Busy, 1) <> 0
                Thread.Sleep(1)
                WaitTime += 1
                If WaitTime > 1000 * 1 Then
                    Exit Function
                End If
            Loop
            WaitTime = -1
            Dim Message1() As Byte = {&H2, &H52, &H53, &H2C, &H53, &H45, &H4C, &HD, &H3}
            Enqueue(My.StrLan.Get(68))
            Buffer_Clear()
            tcpClient.Client.Send(Message1)
            msg = Tcp_Ack(1000)
            If msg <> "" Then
                msg = msg.Remove(msg.Length - 2, 2)
                msg = msg.Remove(0, 1)
                Enqueue(msg)
                Select Case True
                    Case msg.Contains(My.StrLan.Get(61))
                        Tcp_Err = 0
                        Return ReturnType.OK
                    Case msg.Contains(My.StrLan.Get(63))
                        Tcp_Err = 0
                        Return ReturnType.NG
                End Select
            End If
            If msg.Length = 0 Then
                Enqueue(My.StrLan.Get(64))
            Else
                Enqueue(msg)
            End If
            Tcp_Err += 1
            FA_Info = -3
            Return ReturnType.FA
Lbl_Return_Fail:
        Catch ex As Exception
            If msg.Length = 0 Then
                Enqueue(My.StrLan.Get(64))
            Else
                Enqueue(msg)
            End If
            Tcp_Err += 1
            FA_Info = -3
            Return ReturnType.FA
        Finally
            If WaitTime = -1 Then Interlocked.Exchange(Me.Busy, 0)
        End Try
    End Function

    ''' <summary>
    ''' Same exchange as RS_PRG, except that the pause before sending is the shared Delay and that
    ''' RS_ALM is cleared on any non-empty reply.
    ''' </summary>
    Public Function RS_ERR() As ReturnType
        Dim WaitTime As Integer
        RS_ERR = ReturnType.FA
        Dim msg As String = ""
        Try
        Lbl_Start:
            If TcpConnect() = False Then GoTo Lbl_Return_Fail
            Do While Interlocked.Exchange(Me.Busy, 1) <> 0
                Thread.Sleep(1)
                WaitTime += 1
                If WaitTime > 1000 * 1 Then
                    Exit Function
                End If
            Loop
            WaitTime = -1
            ' Delay is a Short, so the pause can reach 32767 ms; -1 makes Sleep wait indefinitely
            ' while holding Busy, and any other negative value makes Sleep throw, which the Catch
            ' turns into FA.
            Thread.Sleep(Delay)
            Dim Message1() As Byte = {&H2, &H52, &H53, &H2C, &H45, &H52, &H52, &HD, &H3}
            Enqueue(My.StrLan.Get(69))
            Buffer_Clear()
            tcpClient.Client.Send(Message1)
            msg = Tcp_Ack(1000)
            If msg <> "" Then
                ' Happens before the marker check, so even an unrecognised reply clears the flag.
                RS_ALM = False
                msg = msg.Remove(msg.Length - 2, 2)
                msg = msg.Remove(0, 1)
                Enqueue(msg)
                Select Case True
                    Case msg.Contains(My.StrLan.Get(61))
                        Tcp_Err = 0
                        Return ReturnType.OK
                    Case msg.Contains(My.StrLan.Get(63))
                        Tcp_Err = 0
                        Return ReturnType.NG
                End Select
            End If
            If msg.Length = 0 Then
                Enqueue(My.StrLan.Get(64))
            Else
                Enqueue(msg)
            End If
            Tcp_Err += 1
            FA_Info = -3
            Return ReturnType.FA
Lbl_Return_Fail:
        Catch ex As Exception
            If msg.Length = 0 Then
                Enqueue(My.StrLan.Get(64))
            Else
                Enqueue(msg)
            End If
            Tcp_Err += 1
            FA_Info = -3
            Return ReturnType.FA
        Finally
            If WaitTime = -1 Then Interlocked.Exchange(Me.Busy, 0)
        End Try
    End Function

    ''' <summary>
    ''' Sends a frame of variable length carrying File and parses the reply the same way as the
    ''' fixed commands.
    ''' </summary>
    Public Function SL(File As String) As ReturnType
        Dim WaitTime As Integer
        SL = ReturnType.FA
        Dim msg As String = ""
        Try
        Lbl_Start:
            If TcpConnect() = False Then GoTo Lbl_Return_Fail
            Do While Interlocked.Exchange(Me.Busy, 1) <> 0
                Thread.Sleep(1)
                WaitTime += 1
                If WaitTime > 1000 * 1 Then
                    Exit Function
                End If
            Loop
            WaitTime = -1
            ' An upper bound of File.Length + 5 gives File.Length + 6 bytes: four header bytes,
            ' one byte per character and two closing bytes. For a 3-character name the array has 9
            ' bytes, with the characters at indexes 4 to 6 and the closing bytes at 7 and 8.
            Dim Message1(File.Length + 5) As Byte
            Message1(0) = &H2
            Message1(1) = &H53
            Message1(2) = &H4C
            Message1(3) = &H2C
            For i As Integer = 0 To File.Length - 1
                ' Asc of the substring starting at i returns the code of its first character,
                ' which is character i of File.
                Message1(4 + i) = Asc(File.Substring(i))
            Next
            ' Indexing from the end keeps the two closing bytes in the same place as in the fixed
            ' frames, whatever the length of File.
            Message1(Message1.Length - 2) = &HD
            Message1(Message1.Length - 1) = &H3
            ' The log entry appends the file name to the indexed text.
            Enqueue(My.StrLan.Get(70) & File)
            Buffer_Clear()
            tcpClient.Client.Send(Message1)
            msg = Tcp_Ack(1000)
            If msg <> "" Then
                msg = msg.Remove(msg.Length - 2, 2)
                msg = msg.Remove(0, 1)
                Enqueue(msg)
                Select Case True
                    Case msg.Contains(My.StrLan.Get(61))
                        Tcp_Err = 0
                        Return ReturnType.OK
                    Case msg.Contains(My.StrLan.Get(63))
                        Tcp_Err = 0
                        Return ReturnType.NG
                End Select
            End If
            If msg.Length = 0 Then
                Enqueue(My.StrLan.Get(64))
            Else
                Enqueue(msg)
            End If
            Tcp_Err += 1
            FA_Info = -3
            Return ReturnType.FA
Lbl_Return_Fail:
        Catch ex As Exception
            If msg.Length = 0 Then
                Enqueue(My.StrLan.Get(64))
            Else
                Enqueue(msg)
            End If
            Tcp_Err += 1
            FA_Info = -3
            Return ReturnType.FA
        Finally
            If WaitTime = -1 Then Interlocked.Exchange(Me.Busy, 0)
        End Try
    End Function
#End Region
End Class
