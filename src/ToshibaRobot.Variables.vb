' Sends single commands to a robot controller over the socket in tcpClient and turns each reply
' into OK, NG or FA. Each method follows the same sequence: it calls TcpConnect, takes the shared
' Busy flag, builds a frame that starts with &H2 and ends with &HD then &H3, logs the request with
' Enqueue, calls Buffer_Clear and Send, then waits on Tcp_Ack and strips the reply's framing
' characters before matching it against displaytext tokens. A recognised CR, OK or NG reply resets
' Tcp_Err to 0. A missing, unmatched or throwing exchange increments Tcp_Err and sets FA_Info to
' -3, while failing to connect or to get the flag returns FA without touching either. MR hands its
' value back through a ByRef argument, while AC and PS store what they parse into System_State.
Imports System.Net.Sockets
Imports System.Threading

Partial Public Class ToshibaRobot
    Implements IDisposable

#Region "成员变量"

#End Region

#Region "函数定义"

    ''' <summary>
    ''' Public flag that is never set in this code; EC clears it when a BREAK command gets an OK or
    ''' NG reply, but not on FA.
    ''' </summary>
    Public RobotBusy As Boolean

    ''' <summary>
    ''' 读取变量
    ''' </summary>
    ''' <param name="Var">变量名称/指令</param>
    ''' <param name="Type">变量类型</param>
    ''' <param name="Data">返回数据</param>
    ''' <returns></returns>
    Public Function MR(Var As String, Type As VarType, ByRef Data As String) As ReturnType
        ' Counts the 1 ms waits for the Busy flag so the wait is bounded.
        Dim k As Integer
        ' Records whether this call actually took Busy, so Finally releases only a flag this call
        ' owns and never clears one held by another caller after a timed-out wait.
        Dim Locked As Boolean
        Dim Info As String = ""
        Dim Datas(0) As String
        Try
            If Not TcpConnect() Then
                Return ReturnType.FA
            End If
            ' Exchange writes 1 and returns the previous value, so the loop ends only when it
            ' returns 0, meaning this call took the flag. After about a thousand sleeps it returns
            ' FA; Locked is still False, so Finally leaves the other holder's flag alone.
            While Interlocked.Exchange(Busy, 1) <> 0
                Thread.Sleep(1)
                k += 1
                If k > 1000 Then
                    Return ReturnType.FA
                End If
            End While
            Locked = True

            ' The frame is Var.Length + 7 bytes: a 4-byte header, the name, one type byte, then CR
            ' and the end byte in the last two positions.
            Dim Write_Info As Byte() = New Byte(Var.Length + 6) {}
            Write_Info(0) = &H2
            Write_Info(1) = &H4D
            Write_Info(2) = &H52
            Write_Info(3) = &H2C
            For m As Integer = 0 To Var.Length - 1
                ' Asc of a string reads only its first character, so Substring(m) yields character
                ' m's code. A code that does not fit in a Byte makes the assignment throw, and the
                ' Catch turns that into FA.
                Write_Info(4 + m) = Asc(Var.Substring(m))
            Next
            ' CShort turns the enum into a number, which is passed to Asc as its decimal text, so
            ' the type goes out as the code of its first digit; for example, a value of 2 is sent
            ' as the character "2".
            Write_Info(4 + Var.Length) = Asc(CShort(Type))  '类型
            Write_Info(Write_Info.Length - 2) = &HD '\r回车
            Write_Info(Write_Info.Length - 1) = &H3


            Enqueue($"{displaytext.Rcv}{Var}")
            ' This runs while Busy is held, so no other command on this object can slip in between
            ' the clear, the send and the wait for the reply.
            Buffer_Clear()
            Me.tcpClient.Client.Send(Write_Info)

            ' An empty result is treated below as no reply and falls through to the FA path.
            Info = Tcp_Ack(1000)

            If Not Info = "" Then
                ' Drops the reply's last two characters and then its first one, so a reply of
                ' length n leaves n - 3 characters. A reply shorter than two characters makes
                ' Remove throw, which ends in FA.
                Info = Info.Remove(Info.Length - 2, 2)
                Info = Info.Remove(0, 1)
                Enqueue(Info)

                ' Select Case True runs the first Case whose condition holds, so CR is tested
                ' before NG. A CR reply that fails the shape check below leaves the Select and
                ' ends as FA, not NG.
                Select Case True
                    Case Info.Contains(displaytext.CR)
                        Tcp_Err = 0
                        ' The reply must split on displaytext.Blank into exactly two parts, the
                        ' first being displaytext.CR. The value is the second part without its
                        ' last two characters. Data is assigned only on this OK path and keeps its
                        ' previous contents otherwise.
                        Datas = Split(Info, displaytext.Blank)
                        If Datas.Length = 2 And Datas(0) = displaytext.CR Then
                            Data = Datas(1).Remove(Datas(1).Length - 2, 2)
                            Return ReturnType.OK
                        End If

                    Case Info.Contains(displaytext.NG)
                        Tcp_Err = 0
                        Return ReturnType.NG
                End Select
            End If
            ' This is the common failure path. It logs the Information text when nothing arrived,
            ' or the raw reply otherwise. Because every recognised reply resets Tcp_Err, the count
            ' reflects failed exchanges since the last recognised one.
            If Info.Length = 0 Then
                Enqueue(displaytext.Information)
            Else
                Enqueue(Info)
            End If
            Tcp_Err += 1
            FA_Info = -3
            Return ReturnType.FA
        Catch ex As Exception
            ' Info may hold the raw reply or a partly stripped one here, depending on which step
            ' threw.
            If Info.Length = 0 Then
                Enqueue(displaytext.Information)
            Else
                Enqueue(Info)
            End If
            Tcp_Err += 1
            FA_Info = -3
            Return ReturnType.FA
        Finally
            ' Releasing Busy in Finally covers every return and exception after the flag was
            ' taken.
            If Locked Then Interlocked.Exchange(Busy, 0)
        End Try
    End Function

    ''' <summary>
    ''' 写入变量
    ''' </summary>
    ''' <param name="Var">变量名称/指令</param>
    ''' <param name="Type">变量类型</param>
    ''' <param name="Data">要写入的值</param>
    ''' <param name="mark">恢复程序文件</param>
    ''' <returns></returns>
    Public Function MW(Var() As String, Type() As VarType, Data() As String, Optional mark As MaskType = MaskType.不执行恢复程序文件) As ReturnType
        Dim k As Integer
        Dim Locked As Boolean
        ' Bytes are appended in frame order, and the whole list is passed to Socket.Send below.
        Dim Write_Info As New RunnelList(Of Byte)(255)
        Dim Info As String = ""
        Dim Datas(0) As String
        Try
            If Not TcpConnect() Then
                Return ReturnType.FA
            End If

            While Interlocked.Exchange(Busy, 1) <> 0
                Thread.Sleep(1)
                k += 1
                If k > 1000 Then
                    Return ReturnType.FA
                End If
            End While
            Locked = True

            Write_Info.Add(&H2)
            Write_Info.Add(&H4D)
            Write_Info.Add(&H57)
            Write_Info.Add(&H2C)
            ' The mark enum is sent the same way as the type: as the code of the first digit of
            ' its decimal text.
            Write_Info.Add(Asc(CShort(mark)))  'mark位

            ' Var, Type and Data are read as parallel arrays by index, so Type and Data need at
            ' least Var.Length entries; a shorter one throws and gives FA. Each entry adds a
            ' space, the name, a space, the type digit, a space and the value. For example, one
            ' variable "A" of type 1 with value "5" gives 4 header bytes + mark + 7 entry bytes +
            ' CR + end = 13 bytes.
            For ii As Integer = 0 To Var.Length - 1
                Write_Info.Add(&H20) '空格
                For m As Integer = 0 To Var(ii).Length - 1
                    Write_Info.Add(CByte(Asc(Var(ii).Substring(m))))
                Next

                Write_Info.Add(&H20)
                Write_Info.Add(Asc(CShort(Type(ii)))) '类型
                Write_Info.Add(&H20)

                For n As Integer = 0 To Data(ii).Length - 1
                    Write_Info.Add(CByte(Asc(Data(ii).Substring(n))))
                Next
            Next

            Write_Info.Add(CType(&HD, Byte)) '\r回车
            Write_Info.Add(CType(&H3, Byte))

            ' Only the first name is logged. An empty Var array throws here, before anything is
            ' sent, and ends as FA.
            Enqueue($"{displaytext.Wrt}{Var(0)}")
            Buffer_Clear()
            Me.tcpClient.Client.Send(Write_Info)

            Info = Tcp_Ack(1000)

            If Info <> "" Then
                Info = Info.Remove(Info.Length - 2, 2)
                Info = Info.Remove(0, 1)
                Enqueue(Info)

                ' A write reply carries no data; only OK or NG is checked, OK first.
                Select Case True
                    Case Info.Contains(displaytext.OK)
                        Tcp_Err = 0
                        Return ReturnType.OK
                    Case Info.Contains(displaytext.NG)
                        Tcp_Err = 0
                        Return ReturnType.NG
                End Select
            End If

            If Info.Length = 0 Then
                Enqueue(displaytext.Information)
            Else
                Enqueue(Info)
            End If
            Tcp_Err += 1
            FA_Info = -3
            Return ReturnType.FA

        Catch ex As Exception
            If Info.Length = 0 Then
                Enqueue(displaytext.Information)
            Else
                Enqueue(Info)
            End If
            Tcp_Err += 1
            FA_Info = -3
            Return ReturnType.FA
        Finally
            If Locked Then Interlocked.Exchange(Busy, 0)
        End Try
    End Function

    ''' <summary>
    ''' 叉车下降
    ''' </summary>
    ''' <returns></returns>
    Public Function FD() As ReturnType
        Dim k As Integer
        Dim Locked As Boolean
        Dim Write_Info As Byte()
        Dim Info As String = ""

        Try

            If Not TcpConnect() Then
                Return ReturnType.FA
            End If

            While Interlocked.Exchange(Busy, 1) <> 0
                Thread.Sleep(1)
                k += 1
                If k > 1000 Then
                    Return ReturnType.FA
                End If
            End While
            Locked = True

            ' Fixed five-byte frame with no parameters: the start byte, two command bytes, CR and
            ' the end byte.
            Write_Info = New Byte(4) {&H2, &H46, &H44, &HD, &H3}


            Enqueue(displaytext.FD)
            Buffer_Clear()
            Me.tcpClient.Client.Send(Write_Info)

            Info = Tcp_Ack(1000)

            If Info <> "" Then
                Info = Info.Remove(Info.Length - 2, 2)
                Info = Info.Remove(0, 1)
                Enqueue(Info)

                Select Case True
                    Case Info.Contains(displaytext.OK)
                        Tcp_Err = 0
                        Return ReturnType.OK
                    Case Info.Contains(displaytext.NG)
                        Tcp_Err = 0
                        Return ReturnType.NG

                End Select
            End If

            If Info.Length = 0 Then
                Enqueue(displaytext.Information)
            Else
                Enqueue(Info)
            End If
            Tcp_Err += 1
            FA_Info = -3
            Return ReturnType.FA

        Catch ex As Exception
            If Info.Length = 0 Then
                Enqueue(displaytext.Information)
            Else
                Enqueue(Info)
            End If
            Tcp_Err += 1
            FA_Info = -3
            Return ReturnType.FA
        Finally

            If Locked Then Interlocked.Exchange(Busy, 0)
        End Try
    End Function


    ''' <summary>
    ''' 运行控制
    ''' </summary>
    ''' <param name="Instruct">指令</param>
    ''' <param name="Data">附加数据（如:运行速度 0~100 百分比）</param>
    ''' <returns></returns>
    Public Function EC(Instruct As EC_ModeType, Optional Data As String = "10") As ReturnType
        ' Data is used only by the OVRD mode; the default "10" is sent as the two characters of
        ' that text.
        Dim k As Integer
        Dim Locked As Boolean
        Dim Write_Info As Byte()
        Dim Info As String = ""

        Try

            If Not TcpConnect() Then
                Return ReturnType.FA
            End If

            While Interlocked.Exchange(Busy, 1) <> 0
                Thread.Sleep(1)
                k += 1
                If k > 1000 Then
                    Return ReturnType.FA
                End If
            End While
            Locked = True

            ' Each mode except OVRD sends a fixed frame. For an Instruct value outside these cases
            ' nothing is sent, and the method still waits on Tcp_Ack.
            Select Case Instruct
                Case EC_ModeType.CONT
                    Write_Info = New Byte(14) {&H2, &H45, &H43, &H2C, &H4D, &H4F, &H44, &H45, &H20, &H43, &H4F, &H4E, &H54, &HD, &H3}
                    Enqueue(displaytext.CONT)
                    Buffer_Clear()
                    Me.tcpClient.Client.Send(Write_Info)

                Case EC_ModeType.CYCLE
                    Write_Info = New Byte(15) {&H2, &H45, &H43, &H2C, &H4D, &H4F, &H44, &H45, &H20, &H43, &H59, &H43, &H4C, &H45, &HD, &H3}
                    Enqueue(displaytext.CYCLE)
                    Buffer_Clear()
                    Me.tcpClient.Client.Send(Write_Info)

                Case EC_ModeType.STEP_
                    Write_Info = New Byte(14) {&H2, &H45, &H43, &H2C, &H4D, &H4F, &H44, &H45, &H20, &H53, &H54, &H45, &H50, &HD, &H3}
                    Enqueue(displaytext.STEP)
                    Buffer_Clear()
                    Me.tcpClient.Client.Send(Write_Info)

                Case EC_ModeType.SEG

                    Write_Info = New Byte(13) {&H2, &H45, &H43, &H2C, &H4D, &H4F, &H44, &H45, &H20, &H53, &H45, &H47, &HD, &H3}
                    Enqueue(displaytext.SEG)
                    Buffer_Clear()
                    Me.tcpClient.Client.Send(Write_Info)

                Case EC_ModeType.OVRD
                    ' The frame is Data.Length + 11 bytes: 9 fixed bytes, the text, then CR and
                    ' the end byte. For Data "10" that gives 13 bytes, with the digits at 9 and
                    ' 10, CR at 11 and the end byte at 12.
                    Write_Info = New Byte(Data.Length + 10) {}
                    Write_Info(0) = &H2
                    Write_Info(1) = &H45
                    Write_Info(2) = &H43
                    Write_Info(3) = &H2C
                    Write_Info(4) = &H4F
                    Write_Info(5) = &H56
                    Write_Info(6) = &H52
                    Write_Info(7) = &H44
                    Write_Info(8) = &H20 '空格
                    For m As Integer = 0 To Data.Length - 1
                        ' Each character is copied as its code; the text is not checked to be
                        ' numeric or within 0 to 100.
                        Write_Info(9 + m) = Asc(Data.Substring(m, 1))  '运行速度 百分比
                    Next
                    Write_Info(Write_Info.Length - 2) = &HD '\r回车
                    Write_Info(Write_Info.Length - 1) = &H3

                    Enqueue($"{displaytext.OVRD}{Data}")
                    Buffer_Clear()
                    Me.tcpClient.Client.Send(Write_Info)

                Case EC_ModeType.BREAK

                    Write_Info = New Byte(10) {&H2, &H45, &H43, &H2C, &H42, &H52, &H45, &H41, &H4B, &HD, &H3}

                    Enqueue(displaytext.BREAK)
                    Buffer_Clear()
                    Me.tcpClient.Client.Send(Write_Info)

            End Select

            ' All modes share the same reply handling; OK is tested before NG.
            Info = Tcp_Ack(1000)

            If Not Info = "" Then
                Info = Info.Remove(Info.Length - 2, 2)
                Info = Info.Remove(0, 1)
                Enqueue(Info)

                Select Case True
                    Case Info.Contains(displaytext.OK)
                        Tcp_Err = 0
                        ' RobotBusy is cleared on both OK and NG for BREAK, so any recognised
                        ' answer to BREAK counts as the robot no longer being busy.
                        If Instruct = EC_ModeType.BREAK Then
                            RobotBusy = False

                        End If
                        Return ReturnType.OK

                    Case Info.Contains(displaytext.NG)

                        Tcp_Err = 0
                        If Instruct = EC_ModeType.BREAK Then
                            RobotBusy = False
                        End If
                        Return ReturnType.NG
                End Select
            End If

            If Info.Length = 0 Then
                Enqueue(displaytext.Information)
            Else
                Enqueue(Info)
            End If
            Tcp_Err += 1
            FA_Info = -3
            Return ReturnType.FA


        Catch ex As Exception
            If Info.Length = 0 Then
                Enqueue(displaytext.Information)
            Else
                Enqueue(Info)
            End If
            Tcp_Err += 1
            FA_Info = -3
            Return ReturnType.FA
        Finally
            If Locked Then Interlocked.Exchange(Busy, 0)
        End Try
    End Function


    Public Function AC() As ReturnType ' alarm
        Dim k As Integer
        Dim Locked As Boolean
        Dim Write_Info As Byte()
        Dim Read_Byte As Byte() = Nothing
        Dim Info As String = ""
        Dim Datas(0) As String

        Try

            If Not TcpConnect() Then
                Return ReturnType.FA
            End If

            While Interlocked.Exchange(Busy, 1) <> 0
                Thread.Sleep(1)
                k += 1
                If k > 1000 Then
                    Return ReturnType.FA
                End If
            End While
            Locked = True

            ' The delay runs while Busy is held, so other commands on this object also wait it
            ' out.
            Thread.Sleep(Delay)
            Write_Info = New Byte(4) {&H2, &H41, &H43, &HD, &H3}


            Enqueue(displaytext.AC)
            Buffer_Clear()
            Me.tcpClient.Client.Send(Write_Info)

            ' This overload also receives the Read_Byte array, which is cleared in Finally.
            Info = Tcp_Ack(Read_Byte, 1000)

            If Info <> "" Then
                ' Three trailing characters are removed here, one more than in the other replies,
                ' plus the leading character.
                Info = Info.Remove(Info.Length - 3, 3)
                Info = Info.Remove(0, 1)
                Enqueue(Info)

                Select Case True
                    Case Info.Contains(displaytext.CR)
                        Tcp_Err = 0

                        Info = Info.Remove(0, 3)    '移除 CR\r\n

                        ' A non-digit count returns NG, even though Tcp_Err has already been reset
                        ' for the CR reply.
                        If IsNumeric(Info.Substring(0, 1)) Then  '有多少组报警
                            ' k is reused to hold the alarm count, converted implicitly from the
                            ' one-character string.
                            k = Info.Substring(0, 1)
                        Else
                            Return ReturnType.NG
                        End If
                        ' The count is a single character, so at most nine alarm groups are read.
                        ' The array is replaced only after the entry count is checked.


                        Info = Info.Remove(0, 2)   '将数量和，分隔符
                                                   '4,1,203,Cannot find command CD..;,1,250,CD..;;,1,250,CD..;;;,1,250,CD..;;;;

                        Datas = Split(Info, displaytext.CrossTab)
                        ' Split always returns at least one element, so a count of 0 never matches
                        ' and ends as FA. When the count matches, New String(k - 1) gives exactly
                        ' k entries.
                        If Datas.Length = k Then
                            System_State.报警信息 = New String(k - 1) {}

                            For ii As Integer = 0 To System_State.报警信息.Length - 1
                                ' Blanks in each entry are replaced with displaytext.Info before
                                ' the entry is stored in 报警信息.
                                Datas(ii) = Datas(ii).Replace(displaytext.Blank, displaytext.Info)
                                System_State.报警信息(ii) = Datas(ii)
                            Next
                            Return ReturnType.OK

                        End If


                    Case Info.Contains(displaytext.NG)
                        Tcp_Err = 0
                        Return ReturnType.NG
                End Select
            End If
            If Info.Length = 0 Then
                Enqueue(displaytext.Information)
            Else
                Enqueue(Info)
            End If
            Tcp_Err += 1
            FA_Info = -3
            Return ReturnType.FA

        Catch ex As Exception
            If Info.Length = 0 Then
                Enqueue(displaytext.Information)
            Else
                Enqueue(Info)
            End If
            Tcp_Err += 1
            FA_Info = -3
            Return ReturnType.FA
        Finally
            Read_Byte = Nothing
            If Locked Then Interlocked.Exchange(Busy, 0)
        End Try
    End Function

    ''' <summary>
    ''' ROBOT状态读取
    ''' 1关节的扭矩
    ''' 2关节的扭矩
    ''' 3关节的扭矩
    ''' 4关节的扭矩
    ''' </summary>
    Public Function PS() As ReturnType
        Dim k As Integer
        Dim Locked As Boolean
        Dim Write_Info As Byte()
        Dim Read_Value As Byte() = Nothing
        Dim Info As String = ""
        Dim Datas(0) As String
        Try
            If Not TcpConnect() Then
                Return ReturnType.FA
            End If

            While Interlocked.Exchange(Busy, 1) <> 0
                Thread.Sleep(1)
                k += 1
                If k > 1000 Then
                    Return ReturnType.FA
                End If
            End While
            Locked = True

            ' As in AC, the delay is taken while holding Busy.
            Thread.Sleep(Delay)
            Write_Info = New Byte(4) {&H2, &H50, &H53, &HD, &H3}


            Enqueue(displaytext.PS)
            Buffer_Clear()
            Me.tcpClient.Client.Send(Write_Info)

            Info = Tcp_Ack(Read_Value, 1000)

            If Not Info = "" Then
                Info = Info.Remove(Info.Length - 2, 2)
                Info = Info.Remove(0, 1)
                Enqueue(Info)

                Select Case True
                    Case Info.Contains(displaytext.CR)
                        Tcp_Err = 0
                        ' Removes the first three characters after the framing, so the remaining
                        ' text starts at the first comma-separated field.
                        Info = Info.Remove(0, 3)
                        '0 , 0 , 45875.9 ,    38.2187 ,    43.6993 ,    0 ,    0 ,    0 ,    177.9 ,    39.3824 ,    44.8386 ,    0 ,     0 ,    0 ,      0 ,      0 ,    0.004,    0.029,    0.019,    0.262
                        Datas = Split(Info, displaytext.ThousandSeparator)
                        For ii As Integer = 0 To Datas.Length - 1
                            Datas(ii) = Datas(ii).Replace(displaytext.ThousandSeparator, "")
                        Next
                        ' A reply without exactly 20 fields is counted as FA, and the torques keep
                        ' their previous values.
                        If Datas.Length = 20 Then
                            ' Each value is rounded to three decimals. For example, "38.21875"
                            ' times 1000 is 38218.75, CLng gives 38219, and dividing by 1000 gives
                            ' 38.219. A non-numeric field throws and ends as FA, but joints
                            ' assigned before it keep their new values.
                            System_State.关节1扭矩 = CLng(Datas(14) * 1000) / 1000
                            System_State.关节2扭矩 = CLng(Datas(15) * 1000) / 1000
                            System_State.关节3扭矩 = CLng(Datas(16) * 1000) / 1000
                            System_State.关节4扭矩 = CLng(Datas(17) * 1000) / 1000
                            Return ReturnType.OK
                        End If

                    Case Info.Contains(displaytext.NG)
                        Tcp_Err = 0
                        Return ReturnType.NG
                End Select
            End If

            If Info.Length = 0 Then
                Enqueue(displaytext.Information)
            Else
                Enqueue(Info)
            End If
            ' Like the other methods, every unrecognised or failed reply here ends with FA_Info
            ' set to -3.
            Tcp_Err += 1
            If Tcp_Err >= 10 Then
                FA_Info = -3
            End If
            FA_Info = -3
            Return ReturnType.FA

        Catch ex As Exception
            If Info.Length = 0 Then
                Enqueue(displaytext.Information)
            Else
                Enqueue(Info)
            End If
            Tcp_Err += 1
            FA_Info = -3
            Return ReturnType.FA
        Finally
            ' The byte array passed to Tcp_Ack is dropped whether the call succeeded or failed.
            Read_Value = Nothing
            If Locked Then Interlocked.Exchange(Busy, 0)
        End Try
    End Function
#End Region

End Class
