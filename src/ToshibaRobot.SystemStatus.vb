' Sends request/reply commands to a robot controller over a TCP socket and maps each reply to OK,
' NG or FA. Every frame starts with byte 0x02 and ends with 0x0D then 0x03. Each command follows
' the same path: TcpConnect, then a spin on the shared Busy flag through Interlocked.Exchange so
' these commands do not overlap on the socket, then Buffer_Clear, a blocking Send and Tcp_Ack for
' the reply. The reply text is trimmed of its first character and last two, then searched for "OK"
' or "NG"; an empty or unrecognised reply or an exception yields FA, adds one to Tcp_Err and sets
' FA_Info to -3. SF also decodes a 255-byte binary status block into System_State, using XY_R,
' Z_OffSet and PresetAngle to remap the axis values.
Imports NationalInstruments.Vision.Acquisition.Imaqdx
Imports NationalInstruments.Vision.WindowsForms
Imports NationalInstruments.Vision
Imports NationalInstruments.Vision.Analysis
Imports NationalInstruments.Vision.Assistant
Imports NationalInstruments.Vision.Caliper
Imports NationalInstruments.Vision.Setup
Imports System.Threading
Imports System.Runtime.Serialization.Formatters.Binary
Imports NationalInstruments.Vision.Processing
Imports NationalInstruments.Vision.WindowsForms.ManualROI
Imports System.Net.Sockets
Imports XT.Core
Imports Halcon


Partial Public Class ToshibaRobot
    Implements IDisposable

    ''' <summary>
    ''' Filled in place by SF from the status reply. Fields are overwritten only when a full
    ''' 255-byte block is decoded, so after a failed or short reply the previous values remain. Its
    ''' bit arrays must already be allocated before SF runs: a Nothing array makes .Length throw,
    ''' and SF turns that into FA.
    ''' </summary>
    Public System_State As System_StateStructure
    ''' <summary>
    ''' SF subtracts this from the rounded RZ value and then flips the sign. With a reported RZ of
    ''' 30 and PresetAngle 90, C轴 becomes -(30 - 90) = 60.
    ''' </summary>
    Public PresetAngle As Double
    ''' <summary>
    ''' When True, SF stores the controller's X in Y轴 and its Y in X轴, in both the base and tool
    ''' blocks.
    ''' </summary>
    Public XY_R As Boolean
    ''' <summary>
    ''' SF stores Z_OffSet minus the reported Z, so the Z direction is inverted about the offset.
    ''' With an offset of 100 and a reported 20.5, Z轴 becomes 79.5.
    ''' </summary>
    Public Z_OffSet As Double

#Region "TCP函数"
    ''' <summary>
    ''' Sends the SF status request. On an OK reply carrying 255 raw bytes, it decodes program line
    ''' and task numbers, pause state, management mode, all digital I/O words, joint positions and
    ''' Cartesian positions into System_State. It still returns OK when the raw length is not 255,
    ''' leaving System_State untouched. It returns NG when the text lacks OK but contains NG. It
    ''' returns FA when there is no connection, on a busy timeout, on an empty or unrecognised
    ''' reply, or on any exception.
    ''' </summary>
    Public Function SF() As ReturnType
        Dim ret_Info As String                  '返回信息
        Dim Send_Bytes() As Byte                '发送内容
        Dim Ret_Bytes() As Byte = Nothing       '返回内容
        Dim Ret_Msg(0) As String                '返回值分离
        Dim Rdbyte_Bit16 As BaseStructure.Bit16_Base
        Dim Rdbyte_Bit32 As BaseStructure.Bit32_Base
        Dim K As Integer
        ' Set only once this call has taken Busy, so the Finally block never clears a flag that
        ' another caller holds.
        Dim Busy_Owned As Boolean


        Try
            ' Checked before Busy is taken, so a failed connection returns FA without changing
            ' Tcp_Err or FA_Info.
            If TcpConnect() = False Then                                    '1未连接
                Return ReturnType.FA
            End If

            ' Interlocked.Exchange writes 1 and returns the old value; a return of 0 means this
            ' call now owns the flag. About 1000 polls of at least 1 ms each are allowed. After
            ' that it returns FA, leaving Busy and Tcp_Err unchanged.
            Do While Interlocked.Exchange(Busy, 1) <> 0
                Thread.Sleep(1)         '忙碌时等待1ms后重新查询
                K += 1
                If K > 1000 Then
                    Return ReturnType.FA
                End If
            Loop
            Busy_Owned = True

            ' The Delay pause runs while Busy is held, so it also holds back any other command
            ' waiting on the flag.
            Thread.Sleep(Delay)
            '////////////////////////////////////////////////////////////////
            'Token
            ReDim Send_Bytes(4)
            Send_Bytes(0) = &H2
            Send_Bytes(1) = &H53        'S
            Send_Bytes(2) = &H46        'F
            Send_Bytes(3) = &HD
            Send_Bytes(4) = &H3

            ' Enqueue collects debug text; each command logs its send and, when one arrives, the
            ' trimmed reply.
            Enqueue("SF指令发送")                       '写调试输出

            Buffer_Clear()
            ' A socket error here throws and is handled by the Catch as FA.
            tcpClient.Client.Send(Send_Bytes)                                        '使用Socket同步发送字节数组

            ' This overload returns the reply text and fills Ret_Bytes with the raw reply. SF
            ' passes 500 where the other commands pass 1000.
            ret_Info = Tcp_Ack(Ret_Bytes, 500)                                      '接收“ret_info”包含返回信息 “Ret_Bytes”包含返回数据

            If ret_Info <> "" Then                                                  '判断返回信息是否为空

                ' A reply shorter than three characters makes Remove throw
                ' ArgumentOutOfRangeException, which the Catch turns into FA.
                ret_Info = ret_Info.Remove(ret_Info.Length - 2, 2)                  '如果不为空，删除末尾2字符
                ret_Info = ret_Info.Remove(0, 1)

                Enqueue(ret_Info)                                                   '写调试输出
                '////////////////////////////////////////////////////////////////

                Select Case ret_Info.Contains("OK")                                 '如果返回信息中包含OK
                    ' Contains matches OK anywhere in the text, so Tcp_Err is reset even when the
                    ' first CR-separated field is not exactly OK. The status block is decoded only
                    ' when it is.
                    Case True
                        Tcp_Err = 0
                        ' Splitting on CR gives the status word as the first element and any data
                        ' fields after it.
                        Ret_Msg = Split(ret_Info, Chr(13))                              '如果包含ok，通过（返回信息到Ret_Msg("OK")）

                        ' VB's And does not short-circuit, so Ret_Bytes.Length is always
                        ' evaluated. If Tcp_Ack left Ret_Bytes as Nothing, this throws and the
                        ' call ends in FA.
                        If (Ret_Bytes.Length = 255) And (Ret_Msg(0) = "OK") Then
                            '////////////////////////////////////////////////////////////////
                            '程序执行行号,
                            Rdbyte_Bit16.By(1) = Ret_Bytes(28)
                            ' Together with the line above, the earlier wire byte goes into By(1)
                            ' and the later into By(0), reversing the pair before U is read. Every
                            ' 16-bit field below uses the same order.
                            Rdbyte_Bit16.By(0) = Ret_Bytes(29)
                            '将ret_Bytes中的28,29索引数据赋值给byte数组By(1),(0)
                            System_State.程序执行行 = Rdbyte_Bit16.U
                            '////////////////////////////////////////////////////////////////
                            '程序分析行
                            Rdbyte_Bit16.By(1) = Ret_Bytes(30)
                            Rdbyte_Bit16.By(0) = Ret_Bytes(31)
                            System_State.程序分析行 = Rdbyte_Bit16.U

                            '////////////////////////////////////////////////////////////////
                            '程序执行任务
                            Rdbyte_Bit16.By(1) = Ret_Bytes(32)
                            Rdbyte_Bit16.By(0) = Ret_Bytes(33)
                            System_State.程序执行任务 = Rdbyte_Bit16.U
                            '////////////////////////////////////////////////////////////////
                            '程序分析任务
                            Rdbyte_Bit16.By(1) = Ret_Bytes(34)
                            Rdbyte_Bit16.By(0) = Ret_Bytes(35)
                            System_State.程序解析任务 = Rdbyte_Bit16.U
                            '////////////////////////////////////////////////////////////////
                            '暂停状态
                            Rdbyte_Bit16.By(1) = Ret_Bytes(36)
                            Rdbyte_Bit16.By(0) = Ret_Bytes(37)
                            ' CBool maps any nonzero value to True, so only 0 gives False.
                            System_State.暂停状态 = CBool(Rdbyte_Bit16.U)
                            '////////////////////////////////////////////////////////////////
                            '管理模式
                            Rdbyte_Bit16.By(1) = Ret_Bytes(44)
                            Rdbyte_Bit16.By(0) = Ret_Bytes(45)
                            ' The raw value is cast to ManageType without a range check, so a
                            ' number with no matching member still converts.
                            System_State.管理模式 = CType(Rdbyte_Bit16.U, ManageType)
                            '////////////////////////////////////////////////////////////////
                            '开关量输入输出
                            '通用输入1-32信号
                            Rdbyte_Bit32.By(1) = Ret_Bytes(56)
                            ' Each 32-bit I/O word keeps the pair order of the wire but swaps the
                            ' bytes inside each pair: wire bytes 56, 57, 58 and 59 go to By(1),
                            ' By(0), By(3) and By(2).
                            Rdbyte_Bit32.By(0) = Ret_Bytes(57)
                            Rdbyte_Bit32.By(3) = Ret_Bytes(58)
                            Rdbyte_Bit32.By(2) = Ret_Bytes(59)
                            ' Bit K of D sets element K, for as many elements as the array holds.
                            ' With D = 5, elements 0 and 2 become True and the rest False. K
                            ' reuses the busy-wait counter, which is no longer needed here.
                            For K = 0 To System_State.IN_1_32.Length - 1
                                System_State.IN_1_32(K) = CBool((Rdbyte_Bit32.D And (1 << K)))
                            Next
                            '通用输入33-64信号
                            Rdbyte_Bit32.By(1) = Ret_Bytes(60)
                            Rdbyte_Bit32.By(0) = Ret_Bytes(61)
                            Rdbyte_Bit32.By(3) = Ret_Bytes(62)
                            Rdbyte_Bit32.By(2) = Ret_Bytes(63)
                            For K = 0 To System_State.IN_33_64.Length - 1
                                System_State.IN_33_64(K) = CBool((Rdbyte_Bit32.D And (1 << K)))
                            Next
                            '通用输入101-132信号
                            Rdbyte_Bit32.By(1) = Ret_Bytes(64)
                            Rdbyte_Bit32.By(0) = Ret_Bytes(65)
                            Rdbyte_Bit32.By(3) = Ret_Bytes(66)
                            Rdbyte_Bit32.By(2) = Ret_Bytes(67)
                            For K = 0 To System_State.IN_101_132.Length - 1
                                System_State.IN_101_132(K) = CBool((Rdbyte_Bit32.D And (1 << K)))
                            Next
                            '通用输入133-164信号
                            Rdbyte_Bit32.By(1) = Ret_Bytes(68)
                            Rdbyte_Bit32.By(0) = Ret_Bytes(69)
                            Rdbyte_Bit32.By(3) = Ret_Bytes(70)
                            Rdbyte_Bit32.By(2) = Ret_Bytes(71)
                            For K = 0 To System_State.IN_133_164.Length - 1
                                System_State.IN_133_164(K) = CBool((Rdbyte_Bit32.D And (1 << K)))
                            Next
                            '系统通用输入201-232信号
                            Rdbyte_Bit32.By(1) = Ret_Bytes(72)
                            Rdbyte_Bit32.By(0) = Ret_Bytes(73)
                            Rdbyte_Bit32.By(3) = Ret_Bytes(74)
                            Rdbyte_Bit32.By(2) = Ret_Bytes(75)
                            For K = 0 To System_State.System_IN_201_232.Length - 1
                                System_State.System_IN_201_232(K) = CBool((Rdbyte_Bit32.D And (1 << K)))
                            Next
                            '系统通用输入233-264信号
                            Rdbyte_Bit32.By(1) = Ret_Bytes(76)
                            Rdbyte_Bit32.By(0) = Ret_Bytes(77)
                            Rdbyte_Bit32.By(3) = Ret_Bytes(78)
                            Rdbyte_Bit32.By(2) = Ret_Bytes(79)
                            For K = 0 To System_State.System_IN_233_264.Length - 1
                                System_State.System_IN_233_264(K) = CBool((Rdbyte_Bit32.D And (1 << K)))
                            Next
                            '通用输出1-32信号
                            Rdbyte_Bit32.By(1) = Ret_Bytes(88)
                            Rdbyte_Bit32.By(0) = Ret_Bytes(89)
                            Rdbyte_Bit32.By(3) = Ret_Bytes(90)
                            Rdbyte_Bit32.By(2) = Ret_Bytes(91)
                            For K = 0 To System_State.OUT_1_32.Length - 1
                                System_State.OUT_1_32(K) = CBool((Rdbyte_Bit32.D And (1 << K)))
                            Next
                            '通用输出33-64信号
                            Rdbyte_Bit32.By(1) = Ret_Bytes(92)
                            Rdbyte_Bit32.By(0) = Ret_Bytes(93)
                            Rdbyte_Bit32.By(3) = Ret_Bytes(94)
                            Rdbyte_Bit32.By(2) = Ret_Bytes(95)
                            For K = 0 To System_State.OUT_33_64.Length - 1
                                System_State.OUT_33_64(K) = CBool((Rdbyte_Bit32.D And (1 << K)))
                            Next
                            '通用输出101-132信号
                            Rdbyte_Bit32.By(1) = Ret_Bytes(96)
                            Rdbyte_Bit32.By(0) = Ret_Bytes(97)
                            Rdbyte_Bit32.By(3) = Ret_Bytes(98)
                            Rdbyte_Bit32.By(2) = Ret_Bytes(99)
                            For K = 0 To System_State.OUT_101_132.Length - 1
                                System_State.OUT_101_132(K) = CBool((Rdbyte_Bit32.D And (1 << K)))
                            Next
                            '通用输出133-164信号
                            Rdbyte_Bit32.By(1) = Ret_Bytes(100)
                            Rdbyte_Bit32.By(0) = Ret_Bytes(101)
                            Rdbyte_Bit32.By(3) = Ret_Bytes(102)
                            Rdbyte_Bit32.By(2) = Ret_Bytes(103)
                            For K = 0 To System_State.OUT_133_164.Length - 1
                                System_State.OUT_133_164(K) = CBool((Rdbyte_Bit32.D And (1 << K)))
                            Next
                            '系统通用输出201-232信号
                            Rdbyte_Bit32.By(1) = Ret_Bytes(104)
                            Rdbyte_Bit32.By(0) = Ret_Bytes(105)
                            Rdbyte_Bit32.By(3) = Ret_Bytes(106)
                            Rdbyte_Bit32.By(2) = Ret_Bytes(107)
                            For K = 0 To System_State.System_OUT_201_232.Length - 1
                                System_State.System_OUT_201_232(K) = CBool((Rdbyte_Bit32.D And (1 << K)))
                            Next
                            '系统通用输出233-264信号
                            Rdbyte_Bit32.By(1) = Ret_Bytes(108)
                            Rdbyte_Bit32.By(0) = Ret_Bytes(109)
                            Rdbyte_Bit32.By(3) = Ret_Bytes(110)
                            Rdbyte_Bit32.By(2) = Ret_Bytes(111)
                            For K = 0 To System_State.System_OUT_233_264.Length - 1
                                ' This word must be decoded before the status flags that follow,
                                ' which copy its elements 16, 17, 18, 21, 23, 24, 25, 28 and 29
                                ' into single fields.
                                System_State.System_OUT_233_264(K) = CBool((Rdbyte_Bit32.D And (1 << K)))
                            Next
                            '////////////////////////////////////////////////////////////////
                            '执行状态
                            System_State.执行状态 = CType(Ret_Bytes(6), StateType)
                            '急停
                            System_State.急停状态 = System_State.System_OUT_233_264(16)
                            '伺服RDY
                            System_State.伺服RDY = System_State.System_OUT_233_264(17)
                            'ACK
                            System_State.ACK = System_State.System_OUT_233_264(18)
                            'EXTSIG
                            System_State.EXTSIG = System_State.System_OUT_233_264(21)
                            '系统RDY
                            System_State.系统RDY = System_State.System_OUT_233_264(23)
                            '运行中
                            System_State.AutoRun = System_State.System_OUT_233_264(24)
                            'CYCEND
                            System_State.CYCEND = System_State.System_OUT_233_264(25)
                            'BT.ALM
                            System_State.BT_ALM = System_State.System_OUT_233_264(28)
                            'ALARM
                            System_State.ALARM = System_State.System_OUT_233_264(29)
                            '关节1坐标
                            Rdbyte_Bit32.By(3) = Ret_Bytes(120)
                            ' Floats are fully byte-reversed: wire bytes 120 to 123 fill By(3)
                            ' down to By(0), and F is read only after all four are set.
                            Rdbyte_Bit32.By(2) = Ret_Bytes(121)
                            Rdbyte_Bit32.By(1) = Ret_Bytes(122)
                            Rdbyte_Bit32.By(0) = Ret_Bytes(123)
                            ' CLng rounds to the nearest whole number, with halves going to even,
                            ' so scaling by 1000 first keeps three decimals. For example, F =
                            ' 12.34567 gives 12345.67, then 12346, then 12.346.
                            System_State.关节1坐标 = CLng(Rdbyte_Bit32.F * 1000) / 1000
                            '关节2坐标
                            Rdbyte_Bit32.By(3) = Ret_Bytes(124)
                            Rdbyte_Bit32.By(2) = Ret_Bytes(125)
                            Rdbyte_Bit32.By(1) = Ret_Bytes(126)
                            Rdbyte_Bit32.By(0) = Ret_Bytes(127)
                            System_State.关节2坐标 = CLng(Rdbyte_Bit32.F * 1000) / 1000
                            '关节3坐标
                            Rdbyte_Bit32.By(3) = Ret_Bytes(128)
                            Rdbyte_Bit32.By(2) = Ret_Bytes(129)
                            Rdbyte_Bit32.By(1) = Ret_Bytes(130)
                            Rdbyte_Bit32.By(0) = Ret_Bytes(131)
                            System_State.关节3坐标 = CLng(Rdbyte_Bit32.F * 1000) / 1000
                            '关节4坐标
                            Rdbyte_Bit32.By(3) = Ret_Bytes(132)
                            Rdbyte_Bit32.By(2) = Ret_Bytes(133)
                            Rdbyte_Bit32.By(1) = Ret_Bytes(134)
                            Rdbyte_Bit32.By(0) = Ret_Bytes(135)
                            System_State.关节4坐标 = CLng(Rdbyte_Bit32.F * 1000) / 1000
                            '当前位置(基座标）
                            '基座标X
                            Rdbyte_Bit32.By(3) = Ret_Bytes(144)
                            Rdbyte_Bit32.By(2) = Ret_Bytes(145)
                            Rdbyte_Bit32.By(1) = Ret_Bytes(146)
                            Rdbyte_Bit32.By(0) = Ret_Bytes(147)
                            If XY_R = True Then
                                System_State.Y轴 = CLng(Rdbyte_Bit32.F * 1000) / 1000
                            Else
                                System_State.X轴 = CLng(Rdbyte_Bit32.F * 1000) / 1000
                            End If
                            '基座标Y
                            Rdbyte_Bit32.By(3) = Ret_Bytes(148)
                            Rdbyte_Bit32.By(2) = Ret_Bytes(149)
                            Rdbyte_Bit32.By(1) = Ret_Bytes(150)
                            Rdbyte_Bit32.By(0) = Ret_Bytes(151)
                            If XY_R = True Then
                                System_State.X轴 = CLng(Rdbyte_Bit32.F * 1000) / 1000
                            Else
                                System_State.Y轴 = CLng(Rdbyte_Bit32.F * 1000) / 1000
                            End If
                            '基座标Z
                            Rdbyte_Bit32.By(3) = Ret_Bytes(152)
                            Rdbyte_Bit32.By(2) = Ret_Bytes(153)
                            Rdbyte_Bit32.By(1) = Ret_Bytes(154)
                            Rdbyte_Bit32.By(0) = Ret_Bytes(155)
                            System_State.Z轴 = CLng((Z_OffSet - Rdbyte_Bit32.F) * 1000) / 1000
                            '基座标RZ
                            Rdbyte_Bit32.By(3) = Ret_Bytes(156)
                            Rdbyte_Bit32.By(2) = Ret_Bytes(157)
                            Rdbyte_Bit32.By(1) = Ret_Bytes(158)
                            Rdbyte_Bit32.By(0) = Ret_Bytes(159)
                            ' Only the raw value is rounded, so the result can carry more than
                            ' three decimals if PresetAngle does.
                            System_State.C轴 = -((CLng(Rdbyte_Bit32.F * 1000) / 1000) - PresetAngle)
                            '基座标附加轴1      超精密
                            Rdbyte_Bit32.By(3) = Ret_Bytes(160)
                            Rdbyte_Bit32.By(2) = Ret_Bytes(161)
                            Rdbyte_Bit32.By(1) = Ret_Bytes(162)
                            Rdbyte_Bit32.By(0) = Ret_Bytes(163)
                            ' Rounded like the other axes, but with no offset, sign change or
                            ' swap.
                            System_State.T轴 = CLng(Rdbyte_Bit32.F * 1000) / 1000
                            '////////////////////////////////////////////////////////////////
                            '当前位置(工具座标）
                            '工具坐标X
                            Rdbyte_Bit32.By(3) = Ret_Bytes(168)
                            ' The tool block writes the same X轴, Y轴, Z轴, C轴 and T轴 fields as the
                            ' base block, with the same transforms. When both blocks are decoded,
                            ' the fields end up holding the tool values.
                            Rdbyte_Bit32.By(2) = Ret_Bytes(169)
                            Rdbyte_Bit32.By(1) = Ret_Bytes(170)
                            Rdbyte_Bit32.By(0) = Ret_Bytes(171)
                            If XY_R = True Then
                                System_State.Y轴 = CLng(Rdbyte_Bit32.F * 1000) / 1000
                            Else
                                System_State.X轴 = CLng(Rdbyte_Bit32.F * 1000) / 1000
                            End If
                            '工具坐标Y
                            Rdbyte_Bit32.By(3) = Ret_Bytes(172)
                            Rdbyte_Bit32.By(2) = Ret_Bytes(173)
                            Rdbyte_Bit32.By(1) = Ret_Bytes(174)
                            Rdbyte_Bit32.By(0) = Ret_Bytes(175)
                            If XY_R = True Then
                                System_State.X轴 = CLng(Rdbyte_Bit32.F * 1000) / 1000
                            Else
                                System_State.Y轴 = CLng(Rdbyte_Bit32.F * 1000) / 1000
                            End If
                            '工具坐标Z
                            Rdbyte_Bit32.By(3) = Ret_Bytes(176)
                            Rdbyte_Bit32.By(2) = Ret_Bytes(177)
                            Rdbyte_Bit32.By(1) = Ret_Bytes(178)
                            Rdbyte_Bit32.By(0) = Ret_Bytes(179)
                            System_State.Z轴 = CLng((Z_OffSet - Rdbyte_Bit32.F) * 1000) / 1000
                            '工具坐标RZ
                            Rdbyte_Bit32.By(3) = Ret_Bytes(180)
                            Rdbyte_Bit32.By(2) = Ret_Bytes(181)
                            Rdbyte_Bit32.By(1) = Ret_Bytes(182)
                            Rdbyte_Bit32.By(0) = Ret_Bytes(183)
                            System_State.C轴 = -((CLng(Rdbyte_Bit32.F * 1000) / 1000) - PresetAngle)
                            '工具坐标附加轴1    超精密
                            Rdbyte_Bit32.By(3) = Ret_Bytes(184)
                            Rdbyte_Bit32.By(2) = Ret_Bytes(185)
                            Rdbyte_Bit32.By(1) = Ret_Bytes(186)
                            Rdbyte_Bit32.By(0) = Ret_Bytes(187)
                            System_State.T轴 = CLng(Rdbyte_Bit32.F * 1000) / 1000
                        End If

                        Return ReturnType.OK
                    Case False
                        ' NG resets Tcp_Err just as OK does, so only unanswered or unparseable
                        ' replies count toward it.
                        If (ret_Info.Contains("NG") = True) Then                 '收到NG返回NG
                            Tcp_Err = 0
                            'NG(收到NG之后进入NG判定)
                            Return ReturnType.NG
                        End If
                End Select
            End If

            ' Reached on an empty reply or on one with neither OK nor NG; SF logs the same fixed
            ' text in both cases.
            Enqueue("信令收信停止")

            ' Tcp_Err grows by one per failed exchange and returns to 0 on the next OK or NG
            ' reply.
            Tcp_Err += 1 '最大3次错误检测次数
            FA_Info = -3
            Return ReturnType.FA

        Catch ex As Exception
            ' The exception path counts the same way as an unrecognised reply but writes nothing
            ' to the debug output.
            Tcp_Err += 1 '最大3次错误检测次数
            FA_Info = -3
            Return ReturnType.FA
        Finally
            ' Runs after every Return above, so Busy is released whether the call succeeded,
            ' failed or threw.
            Ret_Bytes = Nothing
            If Busy_Owned Then Interlocked.Exchange(Busy, 0)
        End Try
    End Function

    ''' <summary>
    ''' [EU]错误复原函数
    ''' </summary>
    ''' <returns></returns>
    Public Function EU(ByRef ERR As String) As ReturnType
        ' Sends EU and, on an OK reply, passes the second CR-separated field back through ERR. The
        ' text must contain OK and its first field must be exactly OK. A bare "OK" with no second
        ' field makes Ret_Msg(1) throw IndexOutOfRangeException, which ends in FA. ERR is left
        ' unchanged on NG or FA.
        Dim i As Integer
        Dim Busy_Owned As Boolean
        Dim ret_Info As String = ""             '返回信息
        Dim Send_Bytes() As Byte
        Dim Ret_Msg(0) As String                '返回值切离

        Try
            If TcpConnect() = False Then                                    '1未连接
                Return ReturnType.FA
            End If

            Do While Interlocked.Exchange(Busy, 1) <> 0
                Thread.Sleep(1)
                i += 1
                If i > 1000 Then
                    Return ReturnType.FA
                End If
            Loop
            Busy_Owned = True

            '////////////////////////////////////////////////////////////////
            'Token
            ReDim Send_Bytes(4)
            Send_Bytes(0) = &H2
            Send_Bytes(1) = &H45        'E
            Send_Bytes(2) = &H55        'U
            Send_Bytes(3) = &HD
            Send_Bytes(4) = &H3

            Enqueue("EU指令发送")                       '写调试输出

            Buffer_Clear()
            tcpClient.Client.Send(Send_Bytes)

            ' This overload returns only the reply text, which is all EU reads.
            ret_Info = Tcp_Ack(1000)                            '返回信息

            If ret_Info <> "" Then

                ret_Info = ret_Info.Remove(ret_Info.Length - 2, 2)
                ret_Info = ret_Info.Remove(0, 1)
                Enqueue(ret_Info)

                Select Case ret_Info.Contains("OK")
                    Case True
                        Tcp_Err = 0
                        Ret_Msg = Split(ret_Info, Chr(13))

                        ' If the text contains OK but the first field differs, control falls out
                        ' of the Select into the failure path and counts as FA.
                        If (Ret_Msg(0) = "OK") Then
                            '////////////////////////////////////////////////////////////////
                            ERR = Ret_Msg(1)            '错误代码
                            Return ReturnType.OK
                        End If

                    Case False
                        If (ret_Info.Contains("NG") = True) Then
                            Tcp_Err = 0
                            '////////////////////////////////////////////////////////////////
                            Return ReturnType.NG
                        End If
                End Select
            End If

            ' Unlike SF, the failure path logs the trimmed reply when one arrived, so unexpected
            ' text appears in the debug output.
            If (ret_Info.Length = 0) Then
                Enqueue("信令收信停止")                  '写入调试输出
            Else
                Enqueue(ret_Info)
            End If

            Tcp_Err += 1 '最大3次错误检测次数
            FA_Info = -3
            Return ReturnType.FA

        Catch ex As Exception
            ' ret_Info starts as an empty string, so this check works even when the exception came
            ' before any reply.
            If (ret_Info.Length = 0) Then
                Enqueue("信令收信停止")                        '写入调试输出
            Else
                Enqueue(ret_Info)
            End If
            Tcp_Err += 1 '最大3次错误检测次数
            FA_Info = -3
            Return ReturnType.FA
        Finally
            If Busy_Owned Then Interlocked.Exchange(Busy, 0)
        End Try
    End Function

    ''' <summary>
    ''' [IW]信号记述函数
    ''' </summary>
    ''' <returns></returns>
    Public Function IW(ByVal No As UShort, ByVal ONOFF As Boolean) As ReturnType
        ' Sends IW with a signal number and an on/off state, and returns OK, NG or FA from the
        ' reply text; no reply fields are read.
        Dim i As Integer
        Dim Busy_Owned As Boolean
        Dim ret_Info As String = ""             '返回信息
        Dim Send_Bytes() As Byte

        Try
            If TcpConnect() = False Then                                    '1未连接
                Return ReturnType.FA
            End If

            Do While Interlocked.Exchange(Busy, 1) <> 0
                Thread.Sleep(1)
                i += 1
                If i > 1000 Then
                    Return ReturnType.FA
                End If
            Loop
            Busy_Owned = True

            '////////////////////////////////////////////////////////////////
            'Token
            ReDim Send_Bytes(7 + CStr(No).Length)
            ' The frame is "IW," followed by the digits of No, a space, then '0' or '1'. For the
            ' state, CInt(True) is -1, so Abs gives 1, and False gives 0.
            Send_Bytes(0) = &H2
            ' With No = 12 the array has 7 + 2 + 1 = 10 bytes: STX, I, W, comma, '1', '2', space,
            ' state digit, CR, ETX. The tail is indexed from the end, so it lands right after the
            ' digits for any number length.
            Send_Bytes(1) = &H49        'I
            Send_Bytes(2) = &H57        'W
            Send_Bytes(3) = &H2C        ','
            '信号号码
            For K As Integer = 0 To CStr(No).Length - 1
                ' Each decimal digit of No is written as its ASCII code, so '1' becomes 0x31.
                Send_Bytes(4 + K) = CByte(Asc(CStr(No).Substring(K, 1)))
            Next
            '空格
            Send_Bytes(Send_Bytes.Length - 4) = &H20
            '////////////////////////////////////////////////////////////////
            'ON:true OFF:false
            Send_Bytes(Send_Bytes.Length - 3) = Asc(CStr(Math.Abs(CInt(ONOFF))))
            Send_Bytes(Send_Bytes.Length - 2) = &HD
            Send_Bytes(Send_Bytes.Length - 1) = &H3

            Enqueue("IW指令发送" & ONOFF.ToString)                       '写调试输出

            Buffer_Clear()
            tcpClient.Client.Send(Send_Bytes)

            ret_Info = Tcp_Ack(1000)                            '返回信息

            If ret_Info <> "" Then

                ret_Info = ret_Info.Remove(ret_Info.Length - 2, 2)
                ret_Info = ret_Info.Remove(0, 1)
                Enqueue(ret_Info)

                Select Case ret_Info.Contains("OK")

                    ' Any reply containing OK counts as success; there is no payload to check.
                    Case True
                        Tcp_Err = 0
                        Return ReturnType.OK

                    Case False
                        If (ret_Info.Contains("NG") = True) Then
                            Tcp_Err = 0
                            Return ReturnType.NG

                        End If
                End Select
            End If

            If (ret_Info.Length = 0) Then
                Enqueue("信令收信停止")                  '写入调试输出
            Else
                Enqueue(ret_Info)
            End If

            Tcp_Err += 1 '最大3次错误检测次数
            FA_Info = -3
            Return ReturnType.FA

        Catch ex As Exception
            If (ret_Info.Length = 0) Then
                Enqueue("信令收信停止")                  '写入调试输出
            Else
                Enqueue(ret_Info)
            End If


            Tcp_Err += 1 '最大3次错误检测次数
            FA_Info = -3
            Return ReturnType.FA
        Finally
            If Busy_Owned Then Interlocked.Exchange(Busy, 0)
        End Try
    End Function

    ''' <summary>
    ''' [VR]版本记述
    ''' </summary>
    ''' <returns></returns>
    Public Function VR(ByRef VER As String) As ReturnType
        ' Sends VR and, on an OK reply whose first field is exactly OK, passes the second
        ' CR-separated field back through VER. The field rules and failure handling match EU,
        ' including FA when the second field is missing.
        Dim i As Integer
        Dim Busy_Owned As Boolean
        Dim ret_Info As String = ""             '返回信息
        Dim Send_Bytes() As Byte                '发送内容
        Dim Ret_Msg(0) As String                '返回值切离

        Try
            If TcpConnect() = False Then                                    '1未连接
                Return ReturnType.FA
            End If

            Do While Interlocked.Exchange(Busy, 1) <> 0
                Thread.Sleep(1)
                i += 1
                If i > 1000 Then
                    Return ReturnType.FA
                End If
            Loop
            Busy_Owned = True

            '////////////////////////////////////////////////////////////////
            'Token
            ReDim Send_Bytes(4)
            Send_Bytes(0) = &H2
            Send_Bytes(1) = &H56        'V
            Send_Bytes(2) = &H52        'R
            Send_Bytes(3) = &HD
            Send_Bytes(4) = &H3

            Enqueue("VR指令发送")

            Buffer_Clear()
            tcpClient.Client.Send(Send_Bytes)

            ret_Info = Tcp_Ack(1000)                            '返回信息

            If ret_Info <> "" Then

                ret_Info = ret_Info.Remove(ret_Info.Length - 2, 2)
                ret_Info = ret_Info.Remove(0, 1)

                Enqueue(ret_Info)

                Select Case ret_Info.Contains("OK")

                    Case True
                        Tcp_Err = 0
                        Ret_Msg = Split(ret_Info, Chr(13))

                        If (Ret_Msg(0) = "OK") Then
                            '////////////////////////////////////////////////////////////////
                            VER = Ret_Msg(1)            '版本编号
                            Return ReturnType.OK
                        End If

                    Case False
                        If (ret_Info.Contains("NG") = True) Then
                            Tcp_Err = 0
                            '////////////////////////////////////////////////////////////////
                            Return ReturnType.NG

                        End If
                End Select
            End If

            If (ret_Info.Length = 0) Then
                Enqueue("信令收信停止")                  '写入调试输出
            Else
                Enqueue(ret_Info)
            End If

            Tcp_Err += 1 '最大3次错误检测次数
            FA_Info = -3
            Return ReturnType.FA

        Catch ex As Exception
            If (ret_Info.Length = 0) Then
                Enqueue("信令收信停止")                        '写入调试输出
            Else
                Enqueue(ret_Info)
            End If
            Tcp_Err += 1 '最大3次错误检测次数
            FA_Info = -3
            Return ReturnType.FA
        Finally
            If Busy_Owned Then Interlocked.Exchange(Busy, 0)
        End Try
    End Function


    ''' <summary>
    ''' [DO]指令发送
    ''' </summary>
    ''' <param name="Do_Command"></param>
    ''' <returns></returns>
    Public Function DO_(ByRef Do_Command As String) As ReturnType
        ' Sends DO followed by the caller's command text, and reports only whether the controller
        ' answered OK or NG. Do_Command is not assigned here, so the caller's string is unchanged.
        Dim i As Integer
        Dim Busy_Owned As Boolean
        Dim ret_Info As String = "" '返回信息
        Dim Send_Bytes() As Byte

        Try
            If TcpConnect() = False Then '1未连接
                Return ReturnType.FA

            End If

            Do While Interlocked.Exchange(Busy, 1) <> 0
                Thread.Sleep(1)
                i += 1
                If i > 1000 Then
                    Return ReturnType.FA
                End If
            Loop
            Busy_Owned = True

            ' As in SF, the Delay pause runs while Busy is held.
            Thread.Sleep(Delay)

            '////////////////////////////////////////////////////////////////
            'Token
            ReDim Send_Bytes(Do_Command.Length + 5)

            ' With Do_Command "ABC" the array has 3 + 6 = 9 bytes: STX, D, O, comma, A, B, C, CR,
            ' ETX. An empty command gives 6 bytes with CR directly after the comma.
            Send_Bytes(0) = &H2 'STX
            Send_Bytes(1) = &H44 'D
            Send_Bytes(2) = &H4F 'O
            Send_Bytes(3) = &H2C ','

            For K As Integer = 0 To Do_Command.Length - 1

                ' Asc returns the character's code. A code outside 0 to 255 makes CByte throw
                ' OverflowException, and the Catch returns FA. A Nothing command fails the same
                ' way, earlier, when its Length is read for the ReDim.
                Send_Bytes(4 + K) = CByte(Asc(Do_Command.Substring(K, 1)))

            Next
            Send_Bytes(Send_Bytes.Length - 2) = &HD 'CR
            Send_Bytes(Send_Bytes.Length - 1) = &H3 'Etx

            Enqueue("DO指令发送" & Do_Command)

            Buffer_Clear()
            tcpClient.Client.Send(Send_Bytes)

            ' The reply handling from here on matches IW: OK or NG ends the call, and anything
            ' else counts as a failure.
            ret_Info = Tcp_Ack(1000) '返回信息

            If ret_Info <> "" Then

                ret_Info = ret_Info.Remove(ret_Info.Length - 2, 2)
                ret_Info = ret_Info.Remove(0, 1)

                Enqueue(ret_Info)

                Select Case ret_Info.Contains("OK")
                    Case True
                        Tcp_Err = 0

                        Return ReturnType.OK
                    Case False
                        If (ret_Info.Contains("NG") = True) Then
                            Tcp_Err = 0

                            Return ReturnType.NG
                        End If
                End Select
            End If

            If (ret_Info.Length = 0) Then
                Enqueue("信令收信停止")

            Else
                Enqueue(ret_Info)
            End If

            Tcp_Err += 1 '最大3次错误检测次数
            FA_Info = -3
            Return ReturnType.FA

        Catch ex As Exception
            If (ret_Info.Length = 0) Then
                Enqueue("信令收信停止")

            Else
                Enqueue(ret_Info)
            End If

            Tcp_Err += 1 '最大3次错误检测次数
            FA_Info = -3

            Return ReturnType.FA
        Finally
            If Busy_Owned Then Interlocked.Exchange(Busy, 0)
        End Try
    End Function

#End Region

End Class
