' Sends framed ASCII commands to the controller over tcpClient and turns each reply into OK, NG or
' FA. The commands are a status query (PR), an I/O bit-map read (IO), jog mode, speed and
' coordinate-frame selection, axis jogging, and point moves on axes 3 and 4. Every request-reply
' method follows the same sequence: check TcpConnect, take the shared Busy flag with
' Interlocked.Exchange, build an STX … CR ETX frame, clear the buffer, send, wait in Tcp_Ack,
' strip the framing, then classify the reply text. All of them share Busy, Tcp_Err, FA_Info and
' System_State, so only one command is in flight at a time across these methods. PMoveZ and PMoveC
' instead build a text command, pass it to DO_, and guard on servo-ready and RobotBusy.
Imports System.Net.Sockets
Imports System.Threading

Partial Public Class ToshibaRobot
    Implements IDisposable

    ''' <summary>
    ''' Last coordinate frame the controller accepted; SC writes it only when the reply contains
    ''' SKP, so an NG or failed SC leaves the previous value in place.
    ''' </summary>
    Public Coordinate As Coordinate_Mode

#Region "函数"
    ''' <summary>
    ''' Sends the PR,1 query and, on an OK reply, reads its comma-separated fields. It returns NG
    ''' when the reply says so, and FA for no connection, lock timeout, an empty or unrecognised
    ''' reply, or any exception.
    ''' </summary>
    Public Function PR() As ReturnType

        Dim temp As Integer
        Dim SendData As Byte()
        Dim ReceiveData As Byte() = Nothing
        Dim str_Receive As String = ""
        Dim Str_INFO(0) As String

        Try

            ' TcpConnect is checked before Busy is taken, so a connection failure returns FA
            ' without waiting, without locking and without counting in Tcp_Err.
            If TcpConnect() = False Then Return ReturnType.FA

            ' Exchange writes 1 and returns the previous value, so a non-zero result means another
            ' call holds Busy. Each retry sleeps 1 ms, and after 1000 retries the call returns FA
            ' without ever having touched Busy.
            While Interlocked.Exchange(Busy, 1) <> 0

                Thread.Sleep(1)

                temp += 1
                If temp > 1000 Then Return ReturnType.FA

            End While
            ' -1 marks that this call holds Busy.
            temp = -1


            ' PR and IO pause for Delay before sending; the other commands here send at once.
            Thread.Sleep(Delay)

            ' Seven-byte frame: STX (2), 'P', 'R', ',', ASCII '1' (49), CR (13), ETX (3).
            ReDim SendData(6)
            SendData(0) = 2
            SendData(1) = AscW("P"c)
            SendData(2) = AscW("R"c)
            SendData(3) = AscW(","c)
            SendData(4) = 49
            SendData(5) = 13
            SendData(6) = 3

            Enqueue("发送:")
            Buffer_Clear()

            tcpClient.Client.Send(SendData)

            ' PR and IO call the overload that takes ReceiveData; IO reads ReceiveData afterwards
            ' for its bit decoding, while PR uses only the returned text.
            str_Receive = Tcp_Ack(ReceiveData, 1000)

            If str_Receive <> "" Then '收到回复

                ' Strips the framing: first the last two characters, then the first one. A reply
                ' of STX + "OK,a,b" + CR + ETX becomes "OK,a,b". A reply under two characters
                ' makes Remove throw, which ends in the Catch block with FA.
                str_Receive = str_Receive.Remove(str_Receive.Length - 2, 2)
                str_Receive = str_Receive.Remove(0, 1)
                Enqueue(str_Receive)

                ' Select Case True takes the first case whose Contains test is true, so a reply
                ' holding both OK and NG counts as OK. A reply matching neither case falls through
                ' to the failure path below.
                Select Case True

                    Case str_Receive.Contains("OK")
                        Tcp_Err = 0
                        ' Drops the leading "OK," so that only the data fields remain to split.
                        str_Receive = str_Receive.Remove(0, 3)
                        Str_INFO = Split(str_Receive, ",")
                        For i = 0 To Str_INFO.Length - 1
                            ' CR is removed from each field, so CInt below never sees a trailing
                            ' control character.
                            Str_INFO(i) = Str_INFO(i).Replace(vbCr, "")
                        Next

                        ' Only a reply with exactly seven fields updates LeftRight, taken from the
                        ' last field; any other count still returns OK with System_State
                        ' unchanged. A non-numeric seventh field makes CInt throw, and the call
                        ' returns FA.
                        If Str_INFO.Length = 7 Then
                            System_State.LeftRight = CInt(Str_INFO(6))
                        End If

                        Return ReturnType.OK

                    Case str_Receive.Contains("NG")
                        Tcp_Err = 0
                        Return ReturnType.NG

                End Select

            End If

            ' Reached when the reply was empty or held neither OK nor NG; the log distinguishes
            ' the two cases.
            If str_Receive.Length = 0 Then
                Enqueue("接收: 通讯错误")
            Else
                Enqueue(str_Receive)
            End If

            ' Every OK or NG reply resets Tcp_Err to 0, so it counts failures since the last
            ' recognised reply.
            Tcp_Err += 1

            If Tcp_Err >= 10 Then FA_Info = StateType.通讯出错
            FA_Info = StateType.通讯出错
            Return ReturnType.FA

        Catch ex As Exception

            ' Any exception, such as a send on a broken socket or a parsing failure, is logged,
            ' counted in Tcp_Err and reported as FA.
            If str_Receive.Length = 0 Then
                Enqueue("接收: 通讯错误")
            Else
                Enqueue(str_Receive)
            End If
            Tcp_Err += 1
            FA_Info = StateType.通讯出错
            Return ReturnType.FA
        Finally
            ReceiveData = Nothing
            ' Busy is released only by a call that acquired it; returns before acquisition leave
            ' temp at 0 or above and skip this step.
            If temp = -1 Then Interlocked.Exchange(Busy, 0)
        End Try


    End Function

    ''' <summary>
    ''' Sends IO,1 and, on an OK reply whose raw data has at least 85 bytes, unpacks input and
    ''' output bit groups into System_State arrays. It then copies single status flags out of the
    ''' last output group.
    ''' </summary>
    Public Function IO() As ReturnType

        Dim temp As Integer
        Dim SendData As Byte()
        Dim ReceiveData As Byte() = Nothing
        Dim str_Receive As String = ""
        Dim Str_INFO(0) As String
        Dim bit32 As New BaseStructure.Bit32_Base

        Try

            If TcpConnect() = False Then Return ReturnType.FA

            While Interlocked.Exchange(Busy, 1) <> 0

                Thread.Sleep(1)

                temp += 1
                If temp > 1000 Then Return ReturnType.FA

            End While
            ' -1 marks that this call holds Busy.
            temp = -1


            Thread.Sleep(Delay)

            ' Same frame shape as PR, with 'I' and 'O' as the command letters.
            ReDim SendData(6)
            SendData(0) = 2
            SendData(1) = AscW("I"c)
            SendData(2) = AscW("O"c)
            SendData(3) = AscW(","c)
            SendData(4) = 49
            SendData(5) = 13
            SendData(6) = 3

            Enqueue("发送:")
            Buffer_Clear()

            tcpClient.Client.Send(SendData)

            str_Receive = Tcp_Ack(ReceiveData, 1000)

            If str_Receive <> "" Then '收到回复

                str_Receive = str_Receive.Remove(str_Receive.Length - 2, 2)
                str_Receive = str_Receive.Remove(0, 1)
                Enqueue(str_Receive)

                Select Case True

                    Case str_Receive.Contains("OK")
                        Tcp_Err = 0
                        str_Receive = str_Receive.Remove(0, 3)
                        ' A shorter raw reply still returns OK but leaves every System_State field
                        ' unchanged.
                        If ReceiveData.Length >= 85 Then
                            ' Each group takes four consecutive bytes and loads them into bit32 in
                            ' the order 1, 0, 3, 2, so each pair of bytes is swapped.
                            bit32.By(1) = ReceiveData(4)
                            bit32.By(0) = ReceiveData(5)
                            bit32.By(3) = ReceiveData(6)
                            bit32.By(2) = ReceiveData(7)
                            ' Element i becomes whether bit i of bit32.D is set; for example i = 5
                            ' tests mask 1 << 5 = 32. The array length sets how many bits are
                            ' taken from each group.
                            For i = 0 To System_State.IN_1_32.Length - 1
                                System_State.IN_1_32(i) = CBool(bit32.D And (1 << i))

                            Next
                            ' Input groups continue in steps of four bytes up to byte 27; bytes 28
                            ' to 43 are never read.
                            bit32.By(1) = ReceiveData(8)
                            bit32.By(0) = ReceiveData(9)
                            bit32.By(3) = ReceiveData(10)
                            bit32.By(2) = ReceiveData(11)
                            For i = 0 To System_State.IN_33_64.Length - 1
                                System_State.IN_33_64(i) = CBool(bit32.D And (1 << i))

                            Next
                            bit32.By(1) = ReceiveData(12)
                            bit32.By(0) = ReceiveData(13)
                            bit32.By(3) = ReceiveData(14)
                            bit32.By(2) = ReceiveData(15)
                            For i = 0 To System_State.IN_101_132.Length - 1
                                System_State.IN_101_132(i) = CBool(bit32.D And (1 << i))

                            Next
                            bit32.By(1) = ReceiveData(16)
                            bit32.By(0) = ReceiveData(17)
                            bit32.By(3) = ReceiveData(18)
                            bit32.By(2) = ReceiveData(19)
                            For i = 0 To System_State.IN_133_164.Length - 1
                                System_State.IN_133_164(i) = CBool(bit32.D And (1 << i))

                            Next
                            bit32.By(1) = ReceiveData(20)
                            bit32.By(0) = ReceiveData(21)
                            bit32.By(3) = ReceiveData(22)
                            bit32.By(2) = ReceiveData(23)
                            For i = 0 To System_State.System_IN_201_232.Length - 1
                                System_State.System_IN_201_232(i) = CBool(bit32.D And (1 << i))

                            Next
                            bit32.By(1) = ReceiveData(24)
                            bit32.By(0) = ReceiveData(25)
                            bit32.By(3) = ReceiveData(26)
                            bit32.By(2) = ReceiveData(27)
                            For i = 0 To System_State.System_IN_233_264.Length - 1
                                System_State.System_IN_233_264(i) = CBool(bit32.D And (1 << i))

                            Next
                            ' Output groups start at byte 44 and run to byte 67 in the same
                            ' four-byte pattern. bit32 is reused, and each group overwrites all
                            ' four of its bytes before D is tested.
                            bit32.By(1) = ReceiveData(44)
                            bit32.By(0) = ReceiveData(45)
                            bit32.By(3) = ReceiveData(46)
                            bit32.By(2) = ReceiveData(47)
                            For i = 0 To System_State.OUT_1_32.Length - 1
                                System_State.OUT_1_32(i) = CBool(bit32.D And (1 << i))

                            Next
                            bit32.By(1) = ReceiveData(48)
                            bit32.By(0) = ReceiveData(49)
                            bit32.By(3) = ReceiveData(50)
                            bit32.By(2) = ReceiveData(51)
                            For i = 0 To System_State.OUT_33_64.Length - 1
                                System_State.OUT_33_64(i) = CBool(bit32.D And (1 << i))

                            Next
                            bit32.By(1) = ReceiveData(52)
                            bit32.By(0) = ReceiveData(53)
                            bit32.By(3) = ReceiveData(54)
                            bit32.By(2) = ReceiveData(55)
                            For i = 0 To System_State.OUT_101_132.Length - 1
                                System_State.OUT_101_132(i) = CBool(bit32.D And (1 << i))

                            Next
                            bit32.By(1) = ReceiveData(56)
                            bit32.By(0) = ReceiveData(57)
                            bit32.By(3) = ReceiveData(58)
                            bit32.By(2) = ReceiveData(59)
                            For i = 0 To System_State.OUT_133_164.Length - 1
                                System_State.OUT_133_164(i) = CBool(bit32.D And (1 << i))

                            Next
                            bit32.By(1) = ReceiveData(60)
                            bit32.By(0) = ReceiveData(61)
                            bit32.By(3) = ReceiveData(62)
                            bit32.By(2) = ReceiveData(63)
                            For i = 0 To System_State.System_OUT_201_232.Length - 1
                                System_State.System_OUT_201_232(i) = CBool(bit32.D And (1 << i))

                            Next
                            bit32.By(1) = ReceiveData(64)
                            bit32.By(0) = ReceiveData(65)
                            bit32.By(3) = ReceiveData(66)
                            bit32.By(2) = ReceiveData(67)
                            For i = 0 To System_State.System_OUT_233_264.Length - 1
                                System_State.System_OUT_233_264(i) = CBool(bit32.D And (1 << i))

                            Next

                            ' 执行状态 is set directly from raw byte 6, which also feeds the first
                            ' input group.
                            System_State.执行状态 = ReceiveData(6)
                            ' The named flags are single bits of the last output group, so they
                            ' are only as fresh as this decode. For example, 急停状态 is element 16
                            ' and ALARM element 29 of System_OUT_233_264.
                            System_State.急停状态 = System_State.System_OUT_233_264(16)
                            System_State.伺服RDY = System_State.System_OUT_233_264(17)
                            System_State.ACK = System_State.System_OUT_233_264(18)
                            System_State.EXTSIG = System_State.System_OUT_233_264(21)
                            System_State.系统RDY = System_State.System_OUT_233_264(23)
                            System_State.AutoRun = System_State.System_OUT_233_264(24)
                            System_State.CYCEND = System_State.System_OUT_233_264(25)
                            System_State.BT_ALM = System_State.System_OUT_233_264(28)
                            System_State.ALARM = System_State.System_OUT_233_264(29)
                        End If
                        Return ReturnType.OK

                    Case str_Receive.Contains("NG")
                        Tcp_Err = 0
                        Return ReturnType.NG

                End Select

            End If

            If str_Receive.Length = 0 Then
                Enqueue("接收: 通讯错误")
            Else
                Enqueue(str_Receive)
            End If

            Tcp_Err += 1

            If Tcp_Err >= 10 Then FA_Info = StateType.通讯出错
            FA_Info = StateType.通讯出错
            Return ReturnType.FA

        Catch ex As Exception

            If str_Receive.Length = 0 Then
                Enqueue("接收: 通讯错误")
            Else
                Enqueue(str_Receive)
            End If
            Tcp_Err += 1
            FA_Info = StateType.通讯出错
            Return ReturnType.FA
        Finally
            ReceiveData = Nothing
            If temp = -1 Then Interlocked.Exchange(Busy, 0)
        End Try


    End Function


    ''' <summary>
    ''' Sets jog mode with MD,&lt;digit&gt;: JOG sends '0' (48) and L sends '1' (49); any other Mode
    ''' value leaves that byte at 0. Success here is a reply containing SKP rather than OK.
    ''' </summary>
    Public Function MD(Mode As JOGMode) As ReturnType

        Dim temp As Integer
        Dim SendData As Byte()
        Dim str_Receive As String = ""

        Try

            If TcpConnect() = False Then Return ReturnType.FA

            While Interlocked.Exchange(Busy, 1) <> 0

                Thread.Sleep(1)

                temp += 1
                If temp > 1000 Then Return ReturnType.FA

            End While
            ' -1 marks that this call holds Busy.
            temp = -1

            ReDim SendData(6)
            SendData(0) = 2
            SendData(1) = AscW("M"c)
            SendData(2) = AscW("D"c)
            SendData(3) = AscW(","c)

            Select Case Mode
                Case JOGMode.JOG
                    SendData(4) = 48
                Case JOGMode.L
                    SendData(4) = 49
            End Select
            SendData(5) = 13
            SendData(6) = 3

            ' Logs the numeric enum value, not the byte that was sent.
            Enqueue("发送:" & CInt(Mode))
            Buffer_Clear()

            tcpClient.Client.Send(SendData)

            ' This overload passes no buffer; only the reply text is checked.
            str_Receive = Tcp_Ack(1000)

            If str_Receive <> "" Then '收到回复


                str_Receive = str_Receive.Remove(str_Receive.Length - 2, 2)
                str_Receive = str_Receive.Remove(0, 1)
                Enqueue(str_Receive)

                Select Case True

                    ' SKP is tested before NG, so a reply containing both counts as success.
                    Case str_Receive.Contains("SKP")
                        Tcp_Err = 0
                        Return ReturnType.OK

                    Case str_Receive.Contains("NG")
                        Tcp_Err = 0
                        Return ReturnType.NG

                End Select

            End If

            If str_Receive.Length = 0 Then
                Enqueue("接收: 通讯错误")
            Else
                Enqueue(str_Receive)
            End If

            Tcp_Err += 1

            FA_Info = StateType.通讯出错
            Return ReturnType.FA

        Catch ex As Exception

            If str_Receive.Length = 0 Then
                Enqueue("接收: 通讯错误")
            Else
                Enqueue(str_Receive)
            End If
            Tcp_Err += 1
            FA_Info = StateType.通讯出错
            Return ReturnType.FA
        Finally
            If temp = -1 Then Interlocked.Exchange(Busy, 0)
        End Try


    End Function

    ''' <summary>
    ''' Sets speed with RT,&lt;digit&gt;: 低速 sends '0', 中速 '1' and 高速 '2'. Reply handling is the
    ''' same as in MD.
    ''' </summary>
    Public Function RT(Vel As VelMode) As ReturnType

        Dim temp As Integer
        Dim SendData As Byte()
        Dim str_Receive As String = ""

        Try

            If TcpConnect() = False Then Return ReturnType.FA

            While Interlocked.Exchange(Busy, 1) <> 0

                Thread.Sleep(1)

                temp += 1
                If temp > 1000 Then Return ReturnType.FA

            End While
            ' -1 marks that this call holds Busy.
            temp = -1

            ReDim SendData(6)
            SendData(0) = 2
            SendData(1) = AscW("R"c)
            SendData(2) = AscW("T"c)
            SendData(3) = AscW(","c)

            Select Case Vel
                Case VelMode.低速
                    SendData(4) = 48
                Case VelMode.中速
                    SendData(4) = 49
                Case VelMode.高速
                    SendData(4) = 50
            End Select
            SendData(5) = 13
            SendData(6) = 3

            Enqueue("发送:" & CInt(Vel))
            Buffer_Clear()

            tcpClient.Client.Send(SendData)

            str_Receive = Tcp_Ack(1000)

            If str_Receive <> "" Then '收到回复


                str_Receive = str_Receive.Remove(str_Receive.Length - 2, 2)
                str_Receive = str_Receive.Remove(0, 1)
                Enqueue(str_Receive)

                Select Case True

                    Case str_Receive.Contains("SKP")
                        Tcp_Err = 0
                        Return ReturnType.OK

                    Case str_Receive.Contains("NG")
                        Tcp_Err = 0
                        Return ReturnType.NG

                End Select

            End If

            If str_Receive.Length = 0 Then
                Enqueue("接收: 通讯错误")
            Else
                Enqueue(str_Receive)
            End If

            Tcp_Err += 1

            FA_Info = StateType.通讯出错
            Return ReturnType.FA

        Catch ex As Exception

            If str_Receive.Length = 0 Then
                Enqueue("接收: 通讯错误")
            Else
                Enqueue(str_Receive)
            End If
            Tcp_Err += 1
            FA_Info = StateType.通讯出错
            Return ReturnType.FA
        Finally
            If temp = -1 Then Interlocked.Exchange(Busy, 0)
        End Try


    End Function

    ''' <summary>
    ''' Selects the coordinate frame with SC,&lt;digit&gt;: 关节 sends '0', 工具 '1', 工件 '2' and 世界 '3'.
    ''' </summary>
    Public Function SC(Mode As Coordinate_Mode) As ReturnType

        Dim temp As Integer
        Dim SendData As Byte()
        Dim str_Receive As String = ""

        Try

            If TcpConnect() = False Then Return ReturnType.FA

            While Interlocked.Exchange(Busy, 1) <> 0

                Thread.Sleep(1)

                temp += 1
                If temp > 1000 Then Return ReturnType.FA

            End While
            ' -1 marks that this call holds Busy.
            temp = -1

            ReDim SendData(6)
            SendData(0) = 2
            SendData(1) = AscW("S"c)
            SendData(2) = AscW("C"c)
            SendData(3) = AscW(","c)

            Select Case Mode
                Case Coordinate_Mode.关节
                    SendData(4) = 48
                Case Coordinate_Mode.工具
                    SendData(4) = 49
                Case Coordinate_Mode.工件
                    SendData(4) = 50
                Case Coordinate_Mode.世界
                    SendData(4) = 51
            End Select
            SendData(5) = 13
            SendData(6) = 3

            Enqueue("发送:" & CInt(Mode))
            Buffer_Clear()

            tcpClient.Client.Send(SendData)

            str_Receive = Tcp_Ack(1000)

            If str_Receive <> "" Then '收到回复


                str_Receive = str_Receive.Remove(str_Receive.Length - 2, 2)
                str_Receive = str_Receive.Remove(0, 1)
                Enqueue(str_Receive)

                Select Case True

                    Case str_Receive.Contains("SKP")
                        Tcp_Err = 0
                        ' Coordinate changes only after the controller acknowledges, so it follows
                        ' the frame the controller accepted rather than the one requested.
                        Coordinate = Mode
                        Return ReturnType.OK

                    Case str_Receive.Contains("NG")
                        Tcp_Err = 0
                        Return ReturnType.NG

                End Select

            End If

            If str_Receive.Length = 0 Then
                Enqueue("接收: 通讯错误")
            Else
                Enqueue(str_Receive)
            End If

            Tcp_Err += 1

            FA_Info = StateType.通讯出错
            Return ReturnType.FA

        Catch ex As Exception

            If str_Receive.Length = 0 Then
                Enqueue("接收: 通讯错误")
            Else
                Enqueue(str_Receive)
            End If
            Tcp_Err += 1
            FA_Info = StateType.通讯出错
            Return ReturnType.FA
        Finally
            If temp = -1 Then Interlocked.Exchange(Busy, 0)
        End Try


    End Function

    ''' <summary>
    ''' Jogs one axis with a nine-byte frame: STX, 'J', 'G', ',', axis, ' ', direction, CR, ETX. The
    ''' direction is '+' (43) for 正转, '-' (45) for 反转 and '!' (33) for 停止.
    ''' </summary>
    Public Function JG(axis As UInt16, dir As DirMode) As ReturnType

        Dim temp As Integer
        Dim SendData As Byte()
        Dim str_Receive As String = ""

        Try

            If TcpConnect() = False Then Return ReturnType.FA

            While Interlocked.Exchange(Busy, 1) <> 0

                Thread.Sleep(1)

                temp += 1
                If temp > 1000 Then Return ReturnType.FA

            End While
            ' -1 marks that this call holds Busy.
            temp = -1

            ReDim SendData(8)
            SendData(0) = 2
            SendData(1) = AscW("J"c)
            SendData(2) = AscW("G"c)
            SendData(3) = AscW(","c)
            ' Asc returns the code of the first character of the decimal text. Axis 3 gives '3'
            ' (51), but axis 12 gives only '1' (49).
            SendData(4) = Asc(axis.ToString)
            SendData(5) = AscW(" "c)

            Select Case dir
                Case DirMode.正转
                    SendData(6) = 43
                Case DirMode.反转
                    SendData(6) = 45
                Case DirMode.停止
                    SendData(6) = 33
            End Select
            SendData(7) = 13
            SendData(8) = 3

            ' Logs the direction character, for example "发送:+".
            Enqueue("发送:" & Chr(SendData(6)))
            Buffer_Clear()

            tcpClient.Client.Send(SendData)

            str_Receive = Tcp_Ack(1000)

            If str_Receive <> "" Then '收到回复


                str_Receive = str_Receive.Remove(str_Receive.Length - 2, 2)
                str_Receive = str_Receive.Remove(0, 1)
                Enqueue(str_Receive)

                Select Case True

                    Case str_Receive.Contains("SKP")
                        Tcp_Err = 0
                        Return ReturnType.OK

                    Case str_Receive.Contains("NG")
                        Tcp_Err = 0
                        Return ReturnType.NG

                End Select

            End If

            If str_Receive.Length = 0 Then
                Enqueue("接收: 通讯错误")
            Else
                Enqueue(str_Receive)
            End If

            Tcp_Err += 1

            FA_Info = StateType.通讯出错
            Return ReturnType.FA

        Catch ex As Exception

            If str_Receive.Length = 0 Then
                Enqueue("接收: 通讯错误")
            Else
                Enqueue(str_Receive)
            End If
            Tcp_Err += 1
            FA_Info = StateType.通讯出错
            Return ReturnType.FA
        Finally
            If temp = -1 Then Interlocked.Exchange(Busy, 0)
        End Try


    End Function

    ''' <summary>
    ''' Starts a move on axis 3 and does not wait for it to finish. It returns silently when the
    ''' servo is not ready, there is no connection, or RobotBusy is already set.
    ''' </summary>
    Public Sub PMoveZ(Pos As Double, Vel As Double)

        Dim str As String

        ' Or does not short-circuit, so TcpConnect runs even when 伺服RDY is False.
        If System_State.伺服RDY = False Or TcpConnect() = False Then Return

        If RobotBusy = True Then Return

        ' The target sent is Z_OffSet minus Pos: Z_OffSet 100 and Pos 30 send CommandNumber(70),
        ' giving "PM,3,<target>,<vel>".
        str = "PM" & ","c & 3 & "," & CommandNumber(Z_OffSet - Pos) & "," & CommandNumber(Vel)

        Dim time As Int16 = DO_(str)
        ' Only a 0 result from DO_ marks the robot Running and sets RobotBusy. Once RobotBusy is
        ' True, later PMoveZ and PMoveC calls return early until it is False again.
        If time = 0 Then
            System_State.执行状态 = StateType.Running
            RobotBusy = True
        End If

    End Sub


    ''' <summary>
    ''' Same as PMoveZ but for axis 4, sending PresetAngle minus Pos; for example, PresetAngle 90
    ''' and Pos 30 send 60.
    ''' </summary>
    Public Sub PMoveC(Pos As Double, Vel As Double)

        Dim str As String

        If System_State.伺服RDY = False Or TcpConnect() = False Then Return

        If RobotBusy = True Then Return


        str = "PM" & ","c & 4 & "," & CommandNumber(PresetAngle - Pos) & "," & CommandNumber(Vel)

        Dim time As Int16 = DO_(str)
        If time = 0 Then
            System_State.执行状态 = StateType.Running
            RobotBusy = True
        End If

    End Sub


#End Region

End Class
