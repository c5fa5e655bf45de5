Imports System.IO.Ports
Imports System.Threading

Public Class EFD_PulseValve
    Inherits SerialPort

    ''' <summary>
    ''' Holds 0 when free and 1 while a command exchange owns the port. Commands claim it with
    ''' Interlocked.Exchange and spin in 1 ms sleeps until the value read back is 0, so concurrent
    ''' callers run one at a time.
    ''' </summary>
    Public Busy As Integer
    ''' <summary>
    ''' Alarm flag, set by a serial error event, a failed open or a command that used up its
    ''' retries. It is cleared by a successful open or any confirmed reply.
    ''' </summary>
    Public ALM As Boolean
    ''' <summary>
    ''' Milliseconds the last command exchange took, including every retry, copied from St in each
    ''' command's Finally block.
    ''' </summary>
    Public RunTime As Long
    ''' <summary>
    ''' These are Shared, so one setting affects every instance. Delay is the pause in ms after
    ''' writing a command before polling starts. ReturnDelay is how many 1 ms polls one attempt
    ''' waits, and RepeatCount is the number of extra attempts. With the defaults an attempt waits
    ''' about 2 + 1000 ms, and a command tries twice (RC = 0 to 1) before failing.
    ''' </summary>
    Public Shared Delay As Integer = 2, ReturnDelay As Integer = 1000, RepeatCount As UShort = 1
    ''' <summary>
    ''' Reply text built up by MyDataReceived on the port's event thread and cleared by each command
    ''' before it writes. CRC_Return reads it while the command polls.
    ''' </summary>
    Dim Ack_Str As String
    ''' <summary>
    ''' Times one command exchange; it is reset at the start and end of each command.
    ''' </summary>
    Dim St As Stopwatch = New Stopwatch()


    ''' <summary>
    ''' This form leaves PortName at the SerialPort default, so the port name must be set before
    ''' SerialPort_Open if another port is wanted.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        ' 设置串口的波特率(比特率)
        Me.BaudRate = 115200
        ' 数据位就是计算机发送一个信息包的实际数据量,停止位是用来表示单个包的最后一位,
        ' 检查位是在传输中用于检测错误的一种简易方法.每个串口可以自己定义数据位停止位
        ' 和校验方法.不太常用的 8080系统使用 2个停止位，10个数据位，而没有校验位.
        ' 设置单个数据包的标准波特率(比特率)在600到38400之间，而现在的电脑一般都是
        ' 波特率都是默认值为9600。其中9600和38400是最常用的波特率设置。
        ' 设置数据位的值。标准值为是8位，但你可以根据你的传输需要设置7位数据位。
        Me.DataBits = (8)
        ' 设置校验方法。一般情况下是 None
        Me.Parity = (System.IO.Ports.Parity.None)
        ' 设置数据停止位数。一般情况下是1位
        Me.StopBits = (System.IO.Ports.StopBits.One)
    End Sub

    ''' <summary>
    ''' Builds the port name from the number, so 3 gives "COM3". The line settings match the
    ''' parameterless constructor.
    ''' </summary>
    Public Sub New(ByVal COM As Integer)
        MyBase.New()
        ' 设置串口 "COM1"
        Me.PortName = "COM" & COM
        ' 设置串口的波特率(比特率)
        Me.BaudRate = 115200
        ' 数据位就是计算机发送一个信息包的实际数据量,停止位是用来表示单个包的最后一位,
        ' 检查位是在传输中用于检测错误的一种简易方法.每个串口可以自己定义数据位停止位
        ' 和校验方法.不太常用的 8080系统使用 2个停止位，10个数据位，而没有校验位.
        ' 设置单个数据包的标准波特率(比特率)在600到38400之间，而现在的电脑一般都是
        ' 波特率都是默认值为9600。其中9600和38400是最常用的波特率设置。
        ' 设置数据位的值。标准值为是8位，但你可以根据你的传输需要设置7位数据位。
        Me.DataBits = (8)
        ' 设置校验方法。一般情况下是 None
        Me.Parity = (System.IO.Ports.Parity.None)
        ' 设置数据停止位数。一般情况下是1位
        Me.StopBits = (System.IO.Ports.StopBits.One)
    End Sub

    ''' <summary>
    ''' SerialPort raises this on a secondary thread whenever bytes arrive. A reply can come in
    ''' several pieces, so each call appends to Ack_Str rather than replacing it.
    ''' </summary>
    Private Sub MyDataReceived() Handles Me.DataReceived
        Try
            ' Nothing compared with an Integer counts as 0, so this reads only when bytes are
            ' waiting.
            If (Me.BytesToRead > Nothing) Then
                Dim A_Byte(Me.BytesToRead - 1) As Byte
                Me.Read(A_Byte, 0, A_Byte.Length)
                For Each Ack_Byte In A_Byte
                    ' Chr turns each byte into one character, so the buffer holds the reply byte
                    ' for byte.
                    Ack_Str += Chr(Ack_Byte)
                Next
            End If
        Catch ex As Exception
            ' A read failure drops whatever partial reply was buffered. The polling command then
            ' sees no complete reply and resends once its wait runs out.
            MsgBox(ex.ToString)
            Ack_Str = ""
        End Try
    End Sub

    ''' <summary>
    ''' Latches ALM, which stays set until a later open or confirmed reply clears it.
    ''' </summary>
    Private Sub MyErrorReceived() Handles Me.ErrorReceived
        ALM = True
    End Sub

    Public Function SerialPort_Open() As Boolean
        Try
            ' Closing first lets this reopen a port that is already open, so the port starts
            ' fresh.
            If (Me.IsOpen) Then Me.Close()
            Me.Open()
            ' Frees the command lock in case an earlier exchange left it held.
            Interlocked.Exchange(Busy, 0)
            ALM = False
            Return True
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
            ' The port stays closed after a failed open, so every command returns False until an
            ' open succeeds.
            ALM = True
            Return False
        End Try
    End Function
    Public Sub SerialPort_Close()
        Try
            If (Me.IsOpen) Then Me.Close()
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' A reply is accepted only when it contains "(", ends in "~72" and its line end (so a reply
    ''' still arriving is waited for) and does not contain "NG". Before
    ''' any command has set Ack_Str it is Nothing, so Contains throws and this returns False.
    ''' </summary>
    Private Function CRC_Return(ByRef Data As String) As Boolean
        ' NG is checked first so that an error reply is rejected even when it is otherwise well
        ' formed.
        Try
            If (Ack_Str.Contains("NG")) Then Return False
            If (Not Ack_Str.Contains("(")) Then Return False
            ' The three characters before the final one must be "~72", and the last character is
            ' the line end. A reply shorter than 4 characters cannot hold that and is rejected.
            If (Ack_Str.Length < 4 OrElse Ack_Str.Substring(Ack_Str.Length - 4, 3) <> "~72") Then Return False
            If (Ack_Str.Length >= 6) Then
                ' Drops the first two characters and the last four ("~72" plus the line end). For
                ' example, a 10-character reply "(xDATA~72" plus its line end gives Substring(2,
                ' 4) = "DATA".
                Data = Ack_Str.Substring(2, Ack_Str.Length - 6)
            Else
                ' A reply of 4 or 5 characters passes the checks but carries no data, so Data
                ' comes back empty.
                Data = ""
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Queries valve status, then heater status. The heater query is skipped when the valve query
    ''' fails, and True means both replies were parsed.
    ''' </summary>
    Public Function Init() As Boolean
        If (Not ReadyValveStatus()) Then Return False
        If (Not ReadyHeaterStatus()) Then Return False
        Return True
    End Function
    ''' <summary>
    ''' Sends "(v " and parses the multi-field reply into the valve status fields. It returns True
    ''' only once a field containing "Oc" has been parsed.
    ''' </summary>
    Public Function ReadyValveStatus() As Boolean
        Dim DataArr() As String
        Dim Ready As Boolean
        Dim Data1, Command As String : Command = "" : Data1 = ""

        Try
            ' On a closed port nothing is sent and the result is False.
            If (Me.IsOpen) Then
                ' Interlocked.Exchange returns the old value, so the loop exits only for the
                ' caller that changed Busy from 0 to 1.
                Do While (Interlocked.Exchange(Busy, 1) <> 0)
                    Thread.Sleep(1)
                Loop
                St.Reset()
                St.Start()
                Ack_Str = ""
                Command = "(v "
                ' RC runs from 0 to RepeatCount inclusive, so RepeatCount = 1 gives two attempts.
                For RC = 0 To RepeatCount
                    ' Stale bytes from an earlier or timed-out reply are thrown away so they
                    ' cannot be taken for this reply.
                    Me.DiscardInBuffer() : Me.DiscardOutBuffer()
                    Ack_Str = ""
                    ' WriteLine appends the port's NewLine after the command text.
                    Me.WriteLine(Command)
                    Thread.Sleep(Delay)
                    ' Polls about once a millisecond for up to ReturnDelay polls. The first reply
                    ' CRC_Return accepts ends the wait, whether or not it held the fields needed.
                    For I = 0 To ReturnDelay - 1
                        If (CRC_Return(Data1)) Then
                            ' The reply carries several fields, each ending in "~72", so splitting
                            ' gives one segment per field. CRC_Return has already stripped the
                            ' final "~72".
                            DataArr = Split(Data1, "~72")
                            For II = 0 To DataArr.Length - 1
                                ' Select Case True takes the first Case whose test is true, so
                                ' order matters: a segment containing "OP" and both "1" and "0"
                                ' sets PowerON True. Contains is case-sensitive. A segment shorter
                                ' than a fixed Substring offset throws; the Catch then returns
                                ' False, and Finally still releases the lock.
                                Select Case True
                                    Case DataArr(II).Contains("OP") And DataArr(II).Contains("1") : PowerON = True
                                    Case DataArr(II).Contains("OP") And DataArr(II).Contains("0") : PowerON = False
                                    Case DataArr(II).Contains("MD1") : Mode = ModeType.Timed
                                    Case DataArr(II).Contains("MD2") : Mode = ModeType.Purege
                                    Case DataArr(II).Contains("MD3") : Mode = ModeType.Continuous
                                    Case DataArr(II).Contains("DC") : CloseNum = CInt(DataArr(II).Substring(15, 1))
                                    Case DataArr(II).Contains("DT") : OpenNum = CInt(DataArr(II).Substring(15, 1))
                                    Case DataArr(II).Contains("ONT") : ON_Time = CDbl(DataArr(II).Substring(7, 7))
                                    ' OFF_Time uses ON_Time from this reply only if the "ONT"
                                    ' segment came earlier in the array. Otherwise it uses the
                                    ' previous ON_Time.
                                    Case DataArr(II).Contains("Cyc") : Cycle = CDbl(DataArr(II).Substring(7, 7)) : OFF_Time = Cycle - ON_Time
                                        ' Frequency is 1000 / Cycle rounded to one decimal. For
                                        ' example, Cycle 3.00 gives 333.333, times 10 is 3333.33,
                                        ' CInt gives 3333, and dividing by 10 gives 333.3. A Cycle
                                        ' of 0 makes the quotient infinite, CInt throws, and the
                                        ' method returns False.
                                        Frequency = CInt(1000 / Cycle * 10) / 10
                                    Case DataArr(II).Contains("GPC") : DispenseCount = CInt(DataArr(II).Substring(7, 4))
                                    Case DataArr(II).Contains("Ds") : Stroke = CInt(DataArr(II).Substring(15, 4))
                                    Case DataArr(II).Contains("VCR") : CloseRamp = CDbl(DataArr(II).Substring(15, 7))
                                    Case DataArr(II).Contains("VOR") : OpenRamp = CDbl(DataArr(II).Substring(15, 7))
                                    Case DataArr(II).Contains("VOC") : CloseVoltage = CInt(DataArr(II).Substring(15, 3))
                                    ' Only this field marks the status read as complete.
                                    Case DataArr(II).Contains("Oc") : Ready = True : ShotsCount = CInt(DataArr(II).Substring(15, 10))
                                End Select
                            Next
                            ' Leaves the polling loop after the first accepted reply. If no "Oc"
                            ' field was present, Ready stays False and the command is resent.
                            Exit For
                        End If
                        Thread.Sleep(1)
                    Next
                    If (Ready) Then
                        ALM = False
                        Return True
                    Else
                        ' The last attempt reports failure through ALM; earlier failed attempts
                        ' fall through to resend the command.
                        If (RC = RepeatCount) Then
                            ALM = True
                            Return False
                        End If
                    End If
                Next
                ALM = False
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        Finally
            ' Finally runs on every exit path, including the Returns inside the loop and the
            ' Catch, so the lock is released and RunTime is recorded each time.
            Interlocked.Exchange(Busy, 0)
            St.Stop()
            RunTime = St.ElapsedMilliseconds
            St.Reset()
        End Try
    End Function
    ''' <summary>
    ''' Sends "(TE " and parses the heater fields. It returns True only once a field containing "TH"
    ''' is parsed.
    ''' </summary>
    Public Function ReadyHeaterStatus() As Boolean
        Dim DataArr() As String
        Dim Ready As Boolean
        Dim Data1, Command As String : Command = "" : Data1 = ""

        Try
            If (Me.IsOpen) Then
                Do While (Interlocked.Exchange(Busy, 1) <> 0)
                    Thread.Sleep(1)
                Loop
                St.Reset()
                St.Start()
                Ack_Str = ""
                Command = "(TE "
                For RC = 0 To RepeatCount
                    Me.DiscardInBuffer() : Me.DiscardOutBuffer()
                    Ack_Str = ""
                    Me.WriteLine(Command)
                    Thread.Sleep(Delay)
                    For I = 0 To ReturnDelay - 1
                        If (CRC_Return(Data1)) Then
                            DataArr = Split(Data1, "~72")
                            For II = 0 To DataArr.Length - 1
                                Select Case True
                                    ' "TEO" with "1" is tested before "TEO" with "0", so a segment
                                    ' holding both digits reads as 使能. "TD" and "TC" values are
                                    ' five characters starting at index 6.
                                    Case DataArr(II).Contains("TEO") And DataArr(II).Contains("1") : HeaterStatus = HeaterStatusType.使能
                                    Case DataArr(II).Contains("TEO") And DataArr(II).Contains("0") : HeaterStatus = HeaterStatusType.无效
                                    Case DataArr(II).Contains("TD") : TemperatureSV = CDbl(DataArr(II).Substring(6, 5))
                                    Case DataArr(II).Contains("TC") : Temperature = CDbl(DataArr(II).Substring(6, 5))
                                    ' Only the "TH" field marks the heater read as complete.
                                    Case DataArr(II).Contains("TH") : Ready = True : StackTemperature = CDbl(DataArr(II).Substring(8, 5))
                                End Select
                            Next
                            Exit For
                        End If
                        Thread.Sleep(1)
                    Next
                    If (Ready) Then
                        ALM = False
                        Return True
                    Else
                        If (RC = RepeatCount) Then
                            ALM = True
                            Return False
                        End If
                    End If
                Next
                ALM = False
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        Finally
            Interlocked.Exchange(Busy, 0)
            St.Stop()
            RunTime = St.ElapsedMilliseconds
            St.Reset()
        End Try
    End Function
    ''' <summary>
    ''' Sends "(ALARM " and returns the stripped reply text through Alarm. Any reply that CRC_Return
    ''' accepts counts as success, whatever its content.
    ''' </summary>
    Public Function ReadyAlarm(ByRef Alarm As String) As Boolean
        Dim Data1, Command As String : Command = "" : Data1 = ""
        Dim Ready As Boolean


        Try
            If (Me.IsOpen) Then
                Do While (Interlocked.Exchange(Busy, 1) <> 0)
                    Thread.Sleep(1)
                Loop
                St.Reset()
                St.Start()
                Ack_Str = ""
                Command = "(ALARM "
                For RC = 0 To RepeatCount
                    Me.DiscardInBuffer() : Me.DiscardOutBuffer()
                    Ack_Str = ""
                    Me.WriteLine(Command)
                    Thread.Sleep(Delay)
                    For I = 0 To ReturnDelay - 1
                        If (CRC_Return(Data1)) Then
                            Alarm = Data1
                            Ready = True
                            Exit For
                        End If
                        Thread.Sleep(1)
                    Next

                    If (Ready) Then
                        ALM = False
                        Return True
                    Else
                        If (RC = RepeatCount) Then
                            ALM = True
                            Return False
                        End If
                    End If
                Next
                ALM = False
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        Finally
            Interlocked.Exchange(Busy, 0)
            St.Stop()
            RunTime = St.ElapsedMilliseconds
            St.Reset()
        End Try
    End Function
    ''' <summary>
    ''' The mode number goes in front of the command, so ModeType.Continuous (3) sends "3(md ". Mode
    ''' is taken from the MD code in the reply rather than from Value. A reply without any MD code
    ''' leaves Ready False, and the command is resent.
    ''' </summary>
    Public Function SetMode(ByVal Value As ModeType) As Boolean
        Dim Ready As Boolean
        Dim Data1, Command As String : Command = "" : Data1 = ""

        Try
            If (Me.IsOpen) Then
                Do While (Interlocked.Exchange(Busy, 1) <> 0)
                    Thread.Sleep(1)
                Loop
                St.Reset()
                St.Start()
                Ack_Str = ""
                Command = Value & "(md "
                For RC = 0 To RepeatCount
                    Me.DiscardInBuffer() : Me.DiscardOutBuffer()
                    Ack_Str = ""
                    Me.WriteLine(Command)
                    Thread.Sleep(Delay)
                    For I = 0 To ReturnDelay - 1
                        If (CRC_Return(Data1)) Then
                            Select Case True
                                Case Data1.Contains("MD1") : Ready = True : Mode = ModeType.Timed
                                Case Data1.Contains("MD2") : Ready = True : Mode = ModeType.Purege
                                Case Data1.Contains("MD3") : Ready = True : Mode = ModeType.Continuous
                            End Select

                            Exit For
                        End If
                        Thread.Sleep(1)
                    Next

                    If (Ready) Then
                        ALM = False
                        Return True
                    Else
                        If (RC = RepeatCount) Then
                            ALM = True
                            Return False
                        End If
                    End If
                Next
                ALM = False
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        Finally
            Interlocked.Exchange(Busy, 0)
            St.Stop()
            RunTime = St.ElapsedMilliseconds
            St.Reset()
        End Try
    End Function
    ''' <summary>
    ''' Sends the count as four digits in front of the command, so 25 gives "0025(gpc ". Counts
    ''' above 9999 format to five digits.
    ''' </summary>
    Public Function SetDispenseCount(ByVal Value As UShort) As Boolean
        Dim Right As Boolean = True
        Dim Ready As Boolean
        Dim Data1, Command As String : Command = "" : Data1 = ""

        Try
            If (Me.IsOpen) Then
                Do While (Interlocked.Exchange(Busy, 1) <> 0)
                    Thread.Sleep(1)
                Loop
                St.Reset()
                St.Start()
                Ack_Str = ""
                Command = Format(Value, "0000") & "(gpc "
                For RC = 0 To RepeatCount
                    Me.DiscardInBuffer() : Me.DiscardOutBuffer()
                    Ack_Str = ""
                    Me.WriteLine(Command)
                    Thread.Sleep(Delay)
                    For I = 0 To ReturnDelay - 1
                        If (CRC_Return(Data1)) Then
                            ' Right is True, so this leaves the wait loop unconfirmed when the
                            ' reply does not echo the formatted count. The command is then resent.
                            If (Right <> Data1.Contains(Format(Value, "0000"))) Then Exit For
                            DispenseCount = Value
                            Ready = True

                            Exit For
                        End If
                        Thread.Sleep(1)
                    Next

                    If (Ready) Then
                        ALM = False
                        Return True
                    Else
                        If (RC = RepeatCount) Then
                            ALM = True
                            Return False
                        End If
                    End If
                Next
                ALM = False
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        Finally
            Interlocked.Exchange(Busy, 0)
            St.Stop()
            RunTime = St.ElapsedMilliseconds
            St.Reset()
        End Try
    End Function
    ''' <summary>
    ''' Value is written with two decimals in the invariant culture, so the decimal point is "." on
    ''' any machine locale; 1.5 gives "0001.50(ont ". Any accepted reply confirms the value, and the
    ''' echo is not compared.
    ''' </summary>
    Public Function SetON_Time(ByVal Value As Double) As Boolean
        Dim Ready As Boolean
        Dim Data1, Command As String : Command = "" : Data1 = ""

        Try
            If (Me.IsOpen) Then
                Do While (Interlocked.Exchange(Busy, 1) <> 0)
                    Thread.Sleep(1)
                Loop
                St.Reset()
                St.Start()
                Ack_Str = ""
                Command = Value.ToString("0000.00", System.Globalization.CultureInfo.InvariantCulture) & "(ont "
                For RC = 0 To RepeatCount
                    Me.DiscardInBuffer() : Me.DiscardOutBuffer()
                    Ack_Str = ""
                    Me.WriteLine(Command)
                    Thread.Sleep(Delay)
                    For I = 0 To ReturnDelay - 1
                        If (CRC_Return(Data1)) Then
                            ON_Time = Value
                            Ready = True

                            Exit For
                        End If
                        Thread.Sleep(1)
                    Next

                    If (Ready) Then
                        ALM = False
                        Return True
                    Else
                        If (RC = RepeatCount) Then
                            ALM = True
                            Return False
                        End If
                    End If
                Next
                ALM = False
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        Finally
            Interlocked.Exchange(Busy, 0)
            St.Stop()
            RunTime = St.ElapsedMilliseconds
            St.Reset()
        End Try
    End Function
    ''' <summary>
    ''' The command carries a cycle length, so this sends ON_Time + Value: with ON_Time 1.5 and
    ''' Value 2 the command is "0003.50(cyc ". ON_Time must already hold the device's on time, from
    ''' SetON_Time or ReadyValveStatus, for the sent cycle to match. Cycle and Frequency are not
    ''' updated here.
    ''' </summary>
    Public Function SetOFF_Time(ByVal Value As Double) As Boolean
        Dim Ready As Boolean
        Dim Data1, Command As String : Command = "" : Data1 = ""

        Try
            If (Me.IsOpen) Then
                Do While (Interlocked.Exchange(Busy, 1) <> 0)
                    Thread.Sleep(1)
                Loop
                St.Reset()
                St.Start()
                Ack_Str = ""
                Command = (ON_Time + Value).ToString("0000.00", System.Globalization.CultureInfo.InvariantCulture) & "(cyc "
                For RC = 0 To RepeatCount
                    Me.DiscardInBuffer() : Me.DiscardOutBuffer()
                    Ack_Str = ""
                    Me.WriteLine(Command)
                    Thread.Sleep(Delay)
                    For I = 0 To ReturnDelay - 1
                        If (CRC_Return(Data1)) Then
                            OFF_Time = Value
                            Ready = True
                            Exit For
                        End If
                        Thread.Sleep(1)
                    Next

                    If (Ready) Then
                        ALM = False
                        Return True
                    Else
                        If (RC = RepeatCount) Then
                            ALM = True
                            Return False
                        End If
                    End If
                Next
                ALM = False
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        Finally
            Interlocked.Exchange(Busy, 0)
            St.Stop()
            RunTime = St.ElapsedMilliseconds
            St.Reset()
        End Try
    End Function
    ''' <summary>
    ''' CInt(True) is -1 in Visual Basic, so Math.Abs maps True to "1(ef " and False to "0(ef ".
    ''' </summary>
    Public Function ValveON_OFF(ByVal Value As Boolean) As Boolean
        Dim Ready As Boolean
        Dim Data1, Command As String : Command = "" : Data1 = ""
        Try
            If (Me.IsOpen) Then
                Do While (Interlocked.Exchange(Busy, 1) <> 0)
                    Thread.Sleep(1)
                Loop
                St.Reset()
                St.Start()
                Ack_Str = ""
                Command = Math.Abs(CInt(Value)) & "(ef "
                For RC = 0 To RepeatCount
                    Me.DiscardInBuffer() : Me.DiscardOutBuffer()
                    Ack_Str = ""
                    Me.WriteLine(Command)
                    Thread.Sleep(Delay)
                    For I = 0 To ReturnDelay - 1
                        If (CRC_Return(Data1)) Then
                            ' A reply containing "1" is matched first. Exit For inside the Select
                            ' leaves the polling loop with Ready False when the reply's state
                            ' differs from Value, so the command is resent. A reply with neither
                            ' digit does the same through the Exit For below.
                            Select Case True
                                Case Data1.Contains("1")
                                    If (Not Value) Then Exit For
                                    Ready = True
                                Case Data1.Contains("0")
                                    If (Value) Then Exit For
                                    Ready = True
                            End Select

                            Exit For
                        End If
                        Thread.Sleep(1)
                    Next

                    If (Ready) Then
                        ALM = False
                        Return True
                    Else
                        If (RC = RepeatCount) Then
                            ALM = True
                            Return False
                        End If
                    End If
                Next
                ALM = False
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        Finally
            Interlocked.Exchange(Busy, 0)
            St.Stop()
            RunTime = St.ElapsedMilliseconds
            St.Reset()
        End Try
    End Function
    ''' <summary>
    ''' Uses the same exchange and reply check as ValveON_OFF, with the "(ope " command. PowerON is
    ''' not changed here.
    ''' </summary>
    Public Function ValvePowerON_OFF(ByVal Value As Boolean) As Boolean
        Dim Ready As Boolean
        Dim Data1, Command As String : Command = "" : Data1 = ""

        Try
            If (Me.IsOpen) Then
                Do While (Interlocked.Exchange(Busy, 1) <> 0)
                    Thread.Sleep(1)
                Loop
                St.Reset()
                St.Start()
                Ack_Str = ""
                Command = Math.Abs(CInt(Value)) & "(ope "
                For RC = 0 To RepeatCount
                    Me.DiscardInBuffer() : Me.DiscardOutBuffer()
                    Ack_Str = ""
                    Me.WriteLine(Command)
                    Thread.Sleep(Delay)
                    For I = 0 To ReturnDelay - 1
                        If (CRC_Return(Data1)) Then
                            Select Case True
                                Case Data1.Contains("1")
                                    If (Not Value) Then Exit For
                                    Ready = True
                                Case Data1.Contains("0")
                                    If (Value) Then Exit For
                                    Ready = True
                            End Select

                            Exit For
                        End If
                        Thread.Sleep(1)
                    Next

                    If (Ready) Then
                        ALM = False
                        Return True
                    Else
                        If (RC = RepeatCount) Then
                            ALM = True
                            Return False
                        End If
                    End If
                Next
                ALM = False
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        Finally
            Interlocked.Exchange(Busy, 0)
            St.Stop()
            RunTime = St.ElapsedMilliseconds
            St.Reset()
        End Try
    End Function
    ''' <summary>
    ''' The enum value is sent as its number: 无效 is 0, 使能 is 1 and 读取 is 2. For example, 使能 sends
    ''' "1(te ".
    ''' </summary>
    Public Function SetHeaterMode(ByVal Value As HeaterStatusType) As Boolean
        Dim Ready As Boolean
        Dim Data1, Command As String : Command = "" : Data1 = ""

        Try
            If (Me.IsOpen) Then
                Do While (Interlocked.Exchange(Busy, 1) <> 0)
                    Thread.Sleep(1)
                Loop
                St.Reset()
                St.Start()
                Ack_Str = ""
                Command = Value & "(te "
                For RC = 0 To RepeatCount
                    Me.DiscardInBuffer() : Me.DiscardOutBuffer()
                    Ack_Str = ""
                    Me.WriteLine(Command)
                    Thread.Sleep(Delay)
                    For I = 0 To ReturnDelay - 1
                        If (CRC_Return(Data1)) Then
                            Select Case True
                                ' The "0" case is tested before the "1" case. HeaterStatus is
                                ' taken from the reply, and a reply that does not match the
                                ' requested state is not confirmed.
                                Case Value <> HeaterStatusType.使能 And Data1.Contains("0") : Ready = True : HeaterStatus = HeaterStatusType.无效
                                ' With 读取 both Value tests pass, so whichever digit the reply
                                ' holds is taken, with "0" tested first.
                                Case Value <> HeaterStatusType.无效 And Data1.Contains("1") : Ready = True : HeaterStatus = HeaterStatusType.使能
                            End Select

                            Exit For
                        End If
                        Thread.Sleep(1)
                    Next

                    If (Ready) Then
                        ALM = False
                        Return True
                    Else
                        If (RC = RepeatCount) Then
                            ALM = True
                            Return False
                        End If
                    End If
                Next
                ALM = False
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        Finally
            Interlocked.Exchange(Busy, 0)
            St.Stop()
            RunTime = St.ElapsedMilliseconds
            St.Reset()
        End Try
    End Function
    ''' <summary>
    ''' The set point is sent with one decimal, so 45.26 becomes "045.3(td ". The echo must contain
    ''' that same text, while TemperatureSV stores the unrounded Value.
    ''' </summary>
    Public Function SetHeaterTem(ByVal Value As Double) As Boolean
        Dim Right As Boolean = True
        Dim Ready As Boolean
        Dim Data1, Command As String : Command = "" : Data1 = ""

        Try
            If (Me.IsOpen) Then
                Do While (Interlocked.Exchange(Busy, 1) <> 0)
                    Thread.Sleep(1)
                Loop
                St.Reset()
                St.Start()
                Ack_Str = ""
                Dim Text As String = Value.ToString("000.0", System.Globalization.CultureInfo.InvariantCulture)
                Command = Text & "(td "
                For RC = 0 To RepeatCount
                    Me.DiscardInBuffer() : Me.DiscardOutBuffer()
                    Ack_Str = ""
                    Me.WriteLine(Command)
                    Thread.Sleep(Delay)
                    For I = 0 To ReturnDelay - 1
                        If (CRC_Return(Data1)) Then
                            If (Right <> Data1.Contains(Text)) Then Exit For

                            TemperatureSV = Value
                            Ready = True

                            Exit For
                        End If
                        Thread.Sleep(1)
                    Next

                    If (Ready) Then
                        ALM = False
                        Return True
                    Else
                        If (RC = RepeatCount) Then
                            ALM = True
                            Return False
                        End If
                    End If
                Next
                ALM = False
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        Finally
            Interlocked.Exchange(Busy, 0)
            St.Stop()
            RunTime = St.ElapsedMilliseconds
            St.Reset()
        End Try
    End Function
    ''' <summary>
    ''' Stroke goes out as three digits, so 5 gives "005(ds ", and the reply must echo them.
    ''' </summary>
    Public Function SetStroke(ByVal Value As UShort) As Boolean
        Dim Right As Boolean = True
        Dim Ready As Boolean
        Dim Data1, Command As String : Command = "" : Data1 = ""

        Try
            If (Me.IsOpen) Then
                Do While (Interlocked.Exchange(Busy, 1) <> 0)
                    Thread.Sleep(1)
                Loop
                St.Reset()
                St.Start()
                Ack_Str = ""
                Command = Format(Value, "000") & "(ds "
                For RC = 0 To RepeatCount
                    Me.DiscardInBuffer() : Me.DiscardOutBuffer()
                    Ack_Str = ""
                    Me.WriteLine(Command)
                    Thread.Sleep(Delay)
                    For I = 0 To ReturnDelay - 1
                        If (CRC_Return(Data1)) Then
                            If (Right <> Data1.Contains(Format(Value, "000"))) Then Exit For

                            Stroke = Value
                            Ready = True

                            Exit For
                        End If
                        Thread.Sleep(1)
                    Next

                    If (Ready) Then
                        ALM = False
                        Return True
                    Else
                        If (RC = RepeatCount) Then
                            ALM = True
                            Return False
                        End If
                    End If
                Next
                ALM = False
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        Finally
            Interlocked.Exchange(Busy, 0)
            St.Stop()
            RunTime = St.ElapsedMilliseconds
            St.Reset()
        End Try
    End Function
    ''' <summary>
    ''' Sends the value as three digits with "(VCR " and stores it in CloseVoltage once the reply
    ''' echoes them; 80 gives "080(VCR ".
    ''' </summary>
    Public Function SetCloseVoltage(ByVal Value As UShort) As Boolean
        Dim Right As Boolean = True
        Dim Ready As Boolean
        Dim Data1, Command As String : Command = "" : Data1 = ""


        Try
            If (Me.IsOpen) Then
                Do While (Interlocked.Exchange(Busy, 1) <> 0)
                    Thread.Sleep(1)
                Loop
                St.Reset()
                St.Start()
                Ack_Str = ""
                Command = Format(Value, "000") & "(VCR "
                For RC = 0 To RepeatCount
                    Me.DiscardInBuffer() : Me.DiscardOutBuffer()
                    Ack_Str = ""
                    Me.WriteLine(Command)
                    Thread.Sleep(Delay)
                    For I = 0 To ReturnDelay - 1
                        If (CRC_Return(Data1)) Then
                            If (Right <> Data1.Contains(Format(Value, "000"))) Then Exit For

                            CloseVoltage = Value
                            Ready = True

                            Exit For
                        End If
                        Thread.Sleep(1)
                    Next

                    If (Ready) Then
                        ALM = False
                        Return True
                    Else
                        If (RC = RepeatCount) Then
                            ALM = True
                            Return False
                        End If
                    End If
                Next
                ALM = False
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        Finally
            Interlocked.Exchange(Busy, 0)
            St.Stop()
            RunTime = St.ElapsedMilliseconds
            St.Reset()
        End Try
    End Function
    ''' <summary>
    ''' Sends four digits with "(DcR " and stores Value / 1000 in OpenRamp once echoed. For example,
    ''' 250 gives "0250(DcR " and OpenRamp 0.25.
    ''' </summary>
    Public Function SetOpenRamp(ByVal Value As UShort) As Boolean
        Dim Right As Boolean = True
        Dim Ready As Boolean
        Dim Data1, Command As String : Command = "" : Data1 = ""

        Try
            If (Me.IsOpen) Then
                Do While (Interlocked.Exchange(Busy, 1) <> 0)
                    Thread.Sleep(1)
                Loop
                St.Reset()
                St.Start()
                Ack_Str = ""
                Command = Format(Value, "0000") & "(DcR "
                For RC = 0 To RepeatCount
                    Me.DiscardInBuffer() : Me.DiscardOutBuffer()
                    Ack_Str = ""
                    Me.WriteLine(Command)
                    Thread.Sleep(Delay)
                    For I = 0 To ReturnDelay - 1
                        If (CRC_Return(Data1)) Then
                            If (Right <> Data1.Contains(Format(Value, "0000"))) Then Exit For

                            OpenRamp = Value / 1000
                            Ready = True

                            Exit For
                        End If
                        Thread.Sleep(1)
                    Next

                    If (Ready) Then
                        ALM = False
                        Return True
                    Else
                        If (RC = RepeatCount) Then
                            ALM = True
                            Return False
                        End If
                    End If
                Next
                ALM = False
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        Finally
            Interlocked.Exchange(Busy, 0)
            St.Stop()
            RunTime = St.ElapsedMilliseconds
            St.Reset()
        End Try
    End Function
    ''' <summary>
    ''' Works like SetOpenRamp but with "(DoR " and CloseRamp; 1500 gives "1500(DoR " and CloseRamp
    ''' 1.5.
    ''' </summary>
    Public Function SetCloseRamp(ByVal Value As UShort) As Boolean
        Dim Right As Boolean = True
        Dim Ready As Boolean
        Dim Data1, Command As String : Command = "" : Data1 = ""

        Try
            If (Me.IsOpen) Then
                Do While (Interlocked.Exchange(Busy, 1) <> 0)
                    Thread.Sleep(1)
                Loop
                St.Reset()
                St.Start()
                Ack_Str = ""
                Command = Format(Value, "0000") & "(DoR "
                For RC = 0 To RepeatCount
                    Me.DiscardInBuffer() : Me.DiscardOutBuffer()
                    Ack_Str = ""
                    Me.WriteLine(Command)
                    Thread.Sleep(Delay)
                    For I = 0 To ReturnDelay - 1
                        If (CRC_Return(Data1)) Then
                            If (Right <> Data1.Contains(Format(Value, "0000"))) Then Exit For

                            CloseRamp = Value / 1000
                            Ready = True

                            Exit For
                        End If
                        Thread.Sleep(1)
                    Next

                    If (Ready) Then
                        ALM = False
                        Return True
                    Else
                        If (RC = RepeatCount) Then
                            ALM = True
                            Return False
                        End If
                    End If
                Next
                ALM = False
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        Finally
            Interlocked.Exchange(Busy, 0)
            St.Stop()
            RunTime = St.ElapsedMilliseconds
            St.Reset()
        End Try
    End Function
    ''' <summary>
    ''' These numbers are what SetMode sends, and they match the MD1 to MD3 codes that
    ''' ReadyValveStatus and SetMode read back.
    ''' </summary>
    Public Enum ModeType As UShort
        Timed = 1
        Purege = 2
        Continuous = 3
    End Enum
    ''' <summary>
    ''' Values start at 0, and SetHeaterMode sends them as digits.
    ''' </summary>
    Public Enum HeaterStatusType As UShort
        无效
        使能
        读取
    End Enum
    ''' <summary>
    ''' These fields are written by the status reads and by confirmed Set commands. They hold the
    ''' result of the last successful exchange, not a live reading.
    ''' </summary>
    Public HeaterStatus As HeaterStatusType
    Public Mode As ModeType
    Public TemperatureSV As Double
    Public Temperature As Double
    Public StackTemperature As Double
    Public DispenseCount As UShort
    Public ON_Time As Double
    Public OFF_Time As Double
    Public Cycle As Double
    Public Frequency As Double
    Public PowerON As Boolean
    Public OpenRamp As Double
    Public CloseRamp As Double
    Public OpenNum As UShort
    Public CloseNum As UShort
    Public Stroke As UShort
    Public CloseVoltage As UShort
    Public ShotsCount As UInteger
    Public ValveON As Boolean
    Public Alarm As String
End Class
