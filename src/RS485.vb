' Drives two kinds of devices over one shared serial port: DTC units, which use ASCII hex frames
' at 7 data bits and even parity, and ST03D units, which use binary frames at 8 data bits and no
' parity. Every transfer method takes the shared Busy spin lock, sets the port framing, and sets
' Choose so that MyDataReceived fills Ack_Str or Ack_Byte. It then writes a checksummed frame and
' polls that buffer every millisecond until a complete reply arrives or its ReturnDelay count runs
' out. Init must run first: it sets the port name, sizes the per-device arrays from DTC_Count and
' ST03D_Count, and opens the port. ALM is raised on timeouts, exceptions and port errors, and
' cleared when a reply arrives.
Imports System.IO.Ports
Imports System.Threading


''' <summary>
''' Being a SerialPort itself, the instance switches its own BaudRate, DataBits, Parity and StopBits
''' before each exchange, so DTC and ST03D devices can share the line as long as only one exchange
''' runs at a time.
''' </summary>
Public Class RS485
    Inherits SerialPort
    ''' <summary>
    ''' Register addresses passed as the Command argument of Read_Data, Write_Data and
    ''' Write_Data_Bit; each is split into two hex pairs in the frame, so &amp;H1000 becomes "10"
    ''' "00" and &amp;H811 becomes "08" "11".
    ''' </summary>
    Enum Command_Addr As UShort
        PV = &H1000S
        SV = &H1001S
        InPut_Max = &H1002S
        InPut_Min = &H1003S
        传感器 = &H1004S
        控制方式 = &H1005S
        输出1控制选择 = &H1006S
        第一组控制周期 = &H1007S
        第二组控制周期 = &H1008S
        PB比例带设定值 = &H1009S
        Ti积分设定值 = &H100AS
        Td微分设定值 = &H100BS
        积分量默认值 = &H100CS
        比例控制误差补偿 = &H100DS
        双输出时COEF设定 = &H100ES
        双输出时Dead_Band设定 = &H100FS
        输出1迟滞设定值 = &H1010S
        输出2迟滞设定值 = &H1011S
        输出1读写 = &H1012S
        输出2读写 = &H1013S
        模拟输出上限调整 = &H1014S
        模拟输出下限调整 = &H1015S
        误差补偿 = &H1016S
        警报1输出模式 = &H1020S
        警报2输出模式 = &H1021S
        自动设定通信 = &H1022S
        输出2控制选择 = &H1023S
        输出1上限报警值 = &H1024S
        输出1下限报警值 = &H1025S
        输出2上限报警值 = &H1026S
        输出2下限报警值 = &H1027S
        读写状态 = &H102AS
        读取CT电流 = &H102BS
        设定正负比例输出 = &H102CS
        LED状态 = &H102ES
        软件版本 = &H102FS
        比例输出上限 = &H1037S
        比例输出下限 = &H1038S
        读取CT警报状态 = &H1039S
        控制执行停止设定 = &H1068S
        读写通信地址 = &H1071S
        读写通信格式 = &H1072S
        读写通信速度 = &H1073S
        读写通信位长度 = &H1074S
        读写通信校验位 = &H1075S
        读写通信停止位 = &H1076S
        温度单位选择 = &H811S
        读写自动调谐状态 = &H813S
        控制执行停止 = &H814S
    End Enum

    ''' <summary>
    ''' Values for Write_Data_Bit, sent as four hex digits: FF00 for on and 0000 for off.
    ''' </summary>
    Enum Bit_OnOff As UShort
        To_On = &HFF00US
        To_Off = &H0US
    End Enum

    Enum 传感器 As UShort
        K = 0
        J = 1
        T = 2
        E = 3
        N = 4
        R = 5
        S = 6
        B = 7
        L = 8
        U = 9
        TXK = 10
        JPt100 = 11
        Pt100 = 12
        _0_5V = 13
        _0_10V = 14
        _0_20ma = 15
        _4_20ma = 16
        _0_50ma = 17
    End Enum

    ''' <summary>
    ''' Selects how MyDataReceived consumes incoming data; every exchange sets it before writing its
    ''' frame.
    ''' </summary>
    Enum Choose_ As Byte
        DTC
        ST03D
    End Enum

    ''' <summary>
    ''' Function bytes placed third in an ST03D request by GetData and SetData.
    ''' </summary>
    Enum Command_FUN As Byte
        AD码 = &H0S
        测量值 = &H1S
        设备地址 = &H2S
        零点值 = &H3S
        校准点数 = &H4S
        第1点AD码 = &H5S
        第2点AD码 = &H6S
        第3点AD码 = &H7S
        第4点AD码 = &H8S
        第5点AD码 = &H9S
        第6点AD码 = &HAS
        第7点AD码 = &HBS
        第8点AD码 = &HCS
        第9点AD码 = &HDS
        第1点设定值 = &HES
        第2点设定值 = &HFS
        第3点设定值 = &H10S
        第4点设定值 = &H11S
        第5点设定值 = &H12S
        第6点设定值 = &H13S
        第7点设定值 = &H14S
        第8点设定值 = &H15S
        第9点设定值 = &H16S
    End Enum

    ''' <summary>
    ''' Spin lock shared by every instance, where 0 means free and 1 means held. Methods exchange in
    ''' 1 until the old value was 0, release it in Finally, and SerialPort_Open forces it back to 0.
    ''' </summary>
    Public Shared Busy As Integer

    '是否报警
    Public Shared Property ALM As Boolean

    '控温表适配器
    Public Shared Property DTC_Panel As Boolean

    Public Shared Property DTC_Panel_Addr As Short = 1

    Public Shared Property DTC_Count As Short

    Public Shared Property DTC_BaudRate As Integer = 9600

    Public Shared Property ST03D_BaudRate As Integer = 9600

    ''' <summary>
    ''' Upper bound on the 1 ms polling passes a DTC exchange waits for its reply, after an initial
    ''' 5 ms sleep. A value of zero or below never equals the counter, so the wait then has no
    ''' limit.
    ''' </summary>
    Public Shared Property DTC_ReturnDelay As Integer = 1000

    ''' <summary>
    ''' Same limit for ST03D exchanges, counted in GetData and SetData.
    ''' </summary>
    Public Shared Property ST03D_ReturnDelay As Integer = 1000

    ''' <summary>
    ''' When set, open and close do nothing and exchanges report success without touching the port,
    ''' reads returning 0; GetData and SetData still require PLCRun.
    ''' </summary>
    Public Shared Property Simulation As Boolean

    '称重适配器
    Public Shared Property ST03D_Count As Short

    Public Shared Property ST03D_buffer As Integer = 5

    Public InputType As 传感器

    Public Interval As Integer = 100

    'PV实测值,SV预设值,RUN运行状态
    Public PV(), SV() As Integer, RUN(), Out1(), Out2() As Boolean, ALM1(), RX(), TX(), CT_ALM() As Boolean
    'CT_Current CT电流值
    Public CT_Current(), ALM_U(), ALM_D(), 补偿值() As Integer

    Public AT() As Boolean

    '控温输出
    Public OUT_Value() As Integer, OUT_Max() As Integer, OUT_Min() As Integer

    ''' <summary>
    ''' Collects DTC reply text from MyDataReceived; each DTC exchange clears it before writing and
    ''' then polls it through Check.
    ''' </summary>
    Protected Friend Ack_Str As String

    Private Choose As Choose_

    Public ST03D_ZERO() As Integer, ST03D_Weight() As Integer, ST03D_Scale() As Double

    ''' <summary>
    ''' Nine-byte ST03D reply buffer: MyDataReceived fills it only when exactly nine bytes are
    ''' waiting, and CRC_Return validates it in place.
    ''' </summary>
    Public Ack_Byte(8) As Byte

    ''' <summary>
    ''' Wires the port events to the receive and error handlers; the port is not opened here.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        AddHandler DataReceived, AddressOf MyDataReceived
        AddHandler ErrorReceived, AddressOf MyErrorReceived
    End Sub

    ''' <summary>
    ''' PortName is set to "COM" plus what GetINI returns for Setting/COM, even when the call goes
    ''' on to return False. False comes back when both counts are zero, when opening fails, or on
    ''' any exception.
    ''' </summary>
    Public Function Init() As Boolean
        Try
            PortName = "COM" & GetINI("Setting", "COM", "", ConfigPath)
            If DTC_Count = 0 And ST03D_Count = 0 Then Return False
            If DTC_Count > 0 Then
                ReDim PV(DTC_Count - 1)
                ReDim SV(DTC_Count - 1)
                ReDim OUT_Value(DTC_Count - 1)
                ReDim OUT_Max(DTC_Count - 1)
                ReDim OUT_Min(DTC_Count - 1)
                ReDim RUN(DTC_Count - 1)
                ReDim Out1(DTC_Count - 1)
                ReDim Out2(DTC_Count - 1)
                ReDim RX(DTC_Count - 1)
                ReDim TX(DTC_Count - 1)
                ReDim AT(DTC_Count - 1)
                ReDim CT_ALM(DTC_Count - 1)
                ReDim CT_Current(DTC_Count - 1)
                ReDim ALM1(DTC_Count - 1)
                ReDim ALM_U(DTC_Count - 1)
                ReDim ALM_D(DTC_Count - 1)
                ReDim 补偿值(DTC_Count - 1)
            End If
            If ST03D_Count > 0 Then
                ReDim ST03D_ZERO(ST03D_Count - 1)
                ReDim ST03D_Weight(ST03D_Count - 1)
                ReDim ST03D_Scale(ST03D_Count - 1)
                For i = 0 To ST03D_Count - 1
                    ST03D_Scale(i) = 1
                Next
            End If
            If Not SerialPort_Open() Then
                Debug.WriteLine("串口打开失败")
                Return False
            End If
            Return True
        Catch ex As Exception
            Debug.WriteLine(ex.ToString())
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Reopens the port from scratch, closing it first if it is already open; ALM mirrors the
    ''' outcome.
    ''' </summary>
    Public Function SerialPort_Open() As Boolean
        Try
            If Simulation Then Return True
            If IsOpen Then Close()
            ' Reset before Open so a lock still marked held cannot block the exchanges that
            ' follow.
            Interlocked.Exchange(Busy, 0)
            Open()
            ALM = False
            Return True
        Catch ex As Exception
            Debug.WriteLine(ex.ToString())
            ALM = True
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Closes only an open port and does nothing in Simulation mode; errors go to Debug and are not
    ''' returned.
    ''' </summary>
    Public Sub SerialPort_Close()
        Try
            If Simulation Then Return
            If IsOpen Then Close()
        Catch ex As Exception
            Debug.WriteLine(ex.ToString())
        End Try
    End Sub

    'DTC
    Private Shared Function CRC(Command() As String) As String
        ' Builds a DTC frame by parsing each element as hex, summing, negating, masking to the low
        ' byte, and joining "S", the elements, two checksum digits and CR. For address 1 reading
        ' &H1000, the elements 01 03 10 00 0 2 sum to 22 (&H16), and -22 masked gives &HEA, so the
        ' frame is "S0103100002EA" plus CR.
        Dim hex_str, CRC_T As String
        ' Short is wide enough here, because six hex bytes sum to at most 1530.
        Dim CRC_UInt16 As Short
        CRC_T = "S"
        For i As Integer = 0 To Command.Length - 1
            CRC_UInt16 += CByte("&H" & Command(i))
        Next
        ' Negating before masking makes the data bytes plus the checksum total a multiple of 256,
        ' which is what CRC(String) checks in replies.
        CRC_UInt16 = -CRC_UInt16
        For i As Integer = 0 To Command.Length - 1
            CRC_T &= Command(i)
        Next
        CRC_UInt16 = &HFFS And CRC_UInt16

        hex_str = Hex(CRC_UInt16)
        While hex_str.Length < 2
            hex_str = "0" + hex_str
        End While

        CRC_T &= (hex_str & vbCr)

        Return CRC_T
    End Function

    ''' <summary>
    ''' Runs on the port's event thread while the sending method polls. ReadLine strips only the
    ''' NewLine value, so a reply ending in CR followed by NewLine keeps its CR in Ack_Str, which is
    ''' what Check waits for. Exceptions here are swallowed, and the sender then runs into its own
    ''' timeout.
    ''' </summary>
    Private Sub MyDataReceived()
        Try
            Select Case Choose
                Case Choose_.DTC
                    Ack_Str &= ReadLine()
                Case Choose_.ST03D
                    ' A partial ST03D reply stays in the port buffer until a later event finds all
                    ' nine bytes; more than nine waiting bytes are never read here.
                    If BytesToRead = Ack_Byte.Length Then Read(Ack_Byte, 0, Ack_Byte.Length)
            End Select
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' A port error only raises ALM; the pending exchange keeps polling.
    ''' </summary>
    Private Sub MyErrorReceived()
        ALM = True
    End Sub

    Private Shared Function CRC(Str As String) As Boolean
        ' Validates a DTC reply: it must start with "S" and end with CR, and the negated low byte
        ' of the sum of all hex pairs but the last must equal the last pair. For "S0103100002EA"
        ' plus CR (length 14), text gets (14-4)\2+1 = 6 pairs; the first five sum to 22, giving
        ' EA, so it passes.
        Dim text(), Str1 As String
        Dim CRC_UInt16 As Short

        Try
            ReDim text((Str.Length - 4) \ 2)

            If Str.Length = 0 Then Return False
            If Str(0) <> "S" Then Return False
            If Str(Str.Length - 1) <> vbCr Then Return False

            For i As Integer = 0 To text.Length - 1
                text(i) = Mid(Str, (i + 1) * 2, 2)
            Next

            For i As Integer = 0 To text.Length - 2
                CRC_UInt16 += CByte("&H" & text(i))
            Next

            CRC_UInt16 = -CRC_UInt16

            CRC_UInt16 = &HFFS And CRC_UInt16

            Str1 = Hex(CRC_UInt16)

            While Str1.Length < 2
                Str1 = "0" + Str1
            End While

            ' Hex yields uppercase digits, so a reply whose checksum uses lowercase digits fails
            ' this comparison.
            If Str1 = text(text.Length - 1) Then Return True

            Return False
        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Returns True while the DTC reply is incomplete (empty or not yet ending in CR), so the
    ''' sender's While loop keeps waiting; returns False once the last character is CR.
    ''' </summary>
    Private Shared Function Check(Str As String) As Boolean
        If Str.Length < 1 Then
            Return True
        End If

        If Str(Str.Length - 1) = vbCr Then
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' After the first 7 characters of a two-word reply, Type True takes 4 hex digits and Type
    ''' False takes 8. Remove throws on a reply that is too short; the caller's Catch turns that
    ''' into ALM = True and False.
    ''' </summary>
    Private Shared Function CRC_IN(Str As String, ByRef Data As Integer, Type As Boolean) As Boolean

        If Not CRC(Str) Then Return False

        Dim DataStr, Data1, Data2, Data3, Data4 As String

        DataStr = Str
        ' Removes the leading "S" and the three hex pairs before the data, so the data words come
        ' first.
        DataStr = DataStr.Remove(0, 7)

        If Type Then

            ' Removes the second word, the checksum pair and the CR (4 + 2 + 1 = 7 characters);
            ' Data1 and Data2 rebuild the first word in its original order.
            DataStr = DataStr.Remove(4, 7)
            Data1 = Mid(DataStr, 1, 2)
            Data2 = Mid(DataStr, 3, 2)
            DataStr = Data1 & Data2

        Else

            ' Keeps both words and drops the checksum pair and the CR.
            DataStr = DataStr.Remove(8, 3)
            Data1 = Mid(DataStr, 1, 2)
            Data2 = Mid(DataStr, 3, 2)
            Data3 = Mid(DataStr, 5, 2)
            Data4 = Mid(DataStr, 7, 2)
            ' The second word becomes the high half, so words "0001" and "0002" give "00020001",
            ' which is 131073.
            DataStr = Data3 & Data4 & Data1 & Data2
        End If

        ' Type True parses as a signed 16-bit value, so "FFFF" becomes -1 and "0190" becomes 400.
        Data = If(Type, Convert.ToInt16(DataStr, 16), CInt(CDbl("&H" & DataStr)))

        Return True
    End Function

    Private Shared Function CRC_OUT(command As String, Str As String) As Boolean

        ' Succeeds only when the reply (which keeps its CR) equals the sent frame exactly and the
        ' reply's own checksum passes.
        If command <> Str Then Return False

        If Not CRC(Str) Then Return False

        Return True

    End Function

    ''' <summary>
    ''' Reads two words from register Command of DTC unit Addr using function 03. Returns False when
    ''' the port is closed, on timeout, on a failed checksum or on an exception; ALM is set only on
    ''' timeout and exceptions.
    ''' </summary>
    Public Function Read_Data(Addr As Byte, Command As UShort, ByRef Data As Integer, Type As Boolean) As Boolean
        Dim Command_Str(5), CRC_Str As String
        Dim Count As Integer

        Try
            If Simulation Then
                Data = 0
                Return True
            End If

            If Not IsOpen Then Return False

            ' Waits for the Busy lock; the Finally below releases it on every path out of the Try.
            While 0 <> Interlocked.Exchange(Busy, 1)
                Thread.Sleep(1)
            End While


            ' Framing is set on every call because ST03D exchanges on the same port switch it to 8
            ' data bits and no parity.
            BaudRate = DTC_BaudRate
            DataBits = 7
            Parity = Parity.Even
            StopBits = StopBits.One
            Choose = Choose_.DTC

            Command_Str(0) = Hex(Addr)
            If Command_Str(0).Length < 2 Then Command_Str(0) = "0" & Command_Str(0)
            Command_Str(1) = "03"
            ' \ and Mod split the 16-bit address into high and low bytes, each padded to two hex
            ' digits.
            Command_Str(2) = Hex(Command \ &H100S)
            If Command_Str(2).Length < 2 Then Command_Str(2) = "0" & Command_Str(2)
            Command_Str(3) = Hex(Command Mod &H100S)
            If Command_Str(3).Length < 2 Then Command_Str(3) = "0" & Command_Str(3)
            ' Two one-digit fields. They add 0 and 2 to the checksum, the same as a single byte
            ' 02, and they join to "02" in the frame: two words, which both Types parse.
            Command_Str(4) = "0"
            Command_Str(5) = "2"

            CRC_Str = CRC(Command_Str)

            ' Clearing Ack_Str and discarding both buffers before writing keeps an earlier reply
            ' from satisfying Check.
            Ack_Str = ""
            DiscardInBuffer()
            DiscardOutBuffer()
            Write(CRC_Str)

            System.Threading.Thread.Sleep(5)
            ' Each pass sleeps 1 ms; if DTC_ReturnDelay passes go by without a CR-terminated line,
            ' the call fails with ALM set.
            While Check(Ack_Str)
                System.Threading.Thread.Sleep(1)
                Count += 1
                If Count = DTC_ReturnDelay Then
                    ALM = True
                    Return False
                End If
            End While
            ' ALM clears as soon as a complete line arrives, even if its checksum then fails.
            ALM = False

            If CRC_IN(Ack_Str, Data, Type) Then Return True
            Return False
        Catch ex As Exception
            ALM = True
            Return False
        Finally
            Interlocked.Exchange(Busy, 0)
        End Try
    End Function

    Public Function Read_Data(Addr As Byte, Command As UShort, ByRef Data As Integer) As Boolean
        Dim Command_Str(5), CRC_Str As String
        Dim Count As Integer


        Try
            If Simulation Then
                Data = 0
                Return True
            End If

            If Not IsOpen Then Return False

            While 0 <> Interlocked.Exchange(Busy, 1)
                Thread.Sleep(1)
            End While


            BaudRate = DTC_BaudRate
            DataBits = 7
            Parity = Parity.Even
            StopBits = StopBits.One
            Choose = Choose_.DTC

            Command_Str(0) = Hex(Addr)
            If Command_Str(0).Length < 2 Then Command_Str(0) = "0" & Command_Str(0)
            Command_Str(1) = "03"
            Command_Str(2) = Hex(Command \ &H100S)
            If Command_Str(2).Length < 2 Then Command_Str(2) = "0" & Command_Str(2)
            Command_Str(3) = Hex(Command Mod &H100S)
            If Command_Str(3).Length < 2 Then Command_Str(3) = "0" & Command_Str(3)
            Command_Str(4) = "0"
            ' Same frame as the other overload. The reply is parsed with Type True.
            Command_Str(5) = "2"

            CRC_Str = CRC(Command_Str)

            Ack_Str = ""
            DiscardInBuffer()
            DiscardOutBuffer()
            Write(CRC_Str)

            System.Threading.Thread.Sleep(5)
            While Check(Ack_Str)
                System.Threading.Thread.Sleep(1)
                Count += 1
                If Count = DTC_ReturnDelay Then
                    ALM = True
                    Return False
                End If
            End While
            ALM = False

            If CRC_IN(Ack_Str, Data, True) Then Return True
            Return False
        Catch ex As Exception
            ALM = True
            Return False
        Finally
            Interlocked.Exchange(Busy, 0)
        End Try
    End Function

    ''' <summary>
    ''' Writes one 16-bit value with function 06 and succeeds only when the unit echoes the exact
    ''' frame. For Addr 1, register &amp;H1001 and Data 500 (&amp;H01F4), the pairs 01 06 10 01 01
    ''' F4 sum to 269, and -269 masked gives &amp;HF3, so the frame is "S0106100101F4F3" plus CR.
    ''' </summary>
    Public Function Write_Data(Addr As Byte, Command As UShort, Data As Short) As Boolean
        Dim Command_Str(5), CRC_Str, hex_Str As String
        Dim Count As Integer


        Try
            If Simulation Then Return True

            If Not IsOpen Then Return False

            While 0 <> Interlocked.Exchange(Busy, 1)
                Thread.Sleep(1)
            End While


            BaudRate = DTC_BaudRate
            DataBits = 7
            Parity = Parity.Even
            StopBits = StopBits.One
            Choose = Choose_.DTC

            Command_Str(0) = Hex(Addr)
            If Command_Str(0).Length < 2 Then Command_Str(0) = "0" & Command_Str(0)
            Command_Str(1) = "06"
            ' Padding to four digits sends &H811 as "08" "11".
            hex_Str = Hex(Command)
            While hex_Str.Length < 4
                hex_Str = "0" & hex_Str
            End While
            Command_Str(2) = Mid(hex_Str, 1, 2)
            Command_Str(3) = Mid(hex_Str, 3, 2)
            ' Hex of a Short gives its 16-bit two's complement, so -5 is sent as FFFB.
            hex_Str = Hex(Data)
            While hex_Str.Length < 4
                hex_Str = "0" & hex_Str
            End While
            Command_Str(4) = Mid(hex_Str, 1, 2)
            Command_Str(5) = Mid(hex_Str, 3, 2)

            CRC_Str = CRC(Command_Str)

            Ack_Str = ""
            DiscardInBuffer()
            DiscardOutBuffer()
            Write(CRC_Str)

            System.Threading.Thread.Sleep(5)
            While Check(Ack_Str)
                System.Threading.Thread.Sleep(1)
                Count += 1
                If Count = DTC_ReturnDelay Then
                    ALM = True
                    Return False
                End If
            End While
            ALM = False

            If CRC_OUT(CRC_Str, Ack_Str) Then Return True
            Return False
        Catch ex As Exception
            ALM = True
            Return False
        Finally
            Interlocked.Exchange(Busy, 0)
        End Try
    End Function

    ''' <summary>
    ''' Same exchange as Write_Data, but with function 05 and the Bit_OnOff value as the data word,
    ''' for example "FF00" to switch on.
    ''' </summary>
    Public Function Write_Data_Bit(Addr As Byte, Command As UShort, OnOff As Bit_OnOff) As Boolean
        Dim Command_Str(5), CRC_Str, hex_Str As String
        Dim Count As Integer

        Try
            If Simulation Then Return True

            If Not IsOpen Then Return False

            While 0 <> Interlocked.Exchange(Busy, 1)
                Thread.Sleep(1)
            End While


            BaudRate = DTC_BaudRate
            DataBits = 7
            Parity = Parity.Even
            StopBits = StopBits.One
            Choose = Choose_.DTC

            Command_Str(0) = Hex(Addr)
            If Command_Str(0).Length < 2 Then Command_Str(0) = "0" & Command_Str(0)
            Command_Str(1) = "05"
            hex_Str = Hex(Command)
            While hex_Str.Length < 4
                hex_Str = "0" & hex_Str
            End While
            Command_Str(2) = Mid(hex_Str, 1, 2)
            Command_Str(3) = Mid(hex_Str, 3, 2)
            hex_Str = Hex(OnOff)
            While hex_Str.Length < 4
                hex_Str = "0" & hex_Str
            End While
            Command_Str(4) = Mid(hex_Str, 1, 2)
            Command_Str(5) = Mid(hex_Str, 3, 2)

            CRC_Str = CRC(Command_Str)

            Ack_Str = ""
            DiscardInBuffer()
            DiscardOutBuffer()
            Write(CRC_Str)

            System.Threading.Thread.Sleep(5)
            While Check(Ack_Str)
                System.Threading.Thread.Sleep(1)
                Count += 1
                If Count = DTC_ReturnDelay Then
                    ALM = True
                    Return False
                End If
            End While
            ALM = False

            If CRC_OUT(CRC_Str, Ack_Str) Then Return True
            Return False
        Catch ex As Exception
            ALM = True
            Return False
        Finally
            Interlocked.Exchange(Busy, 0)
        End Try
    End Function
    'ST03D
    Public Function GetData(Addr As Byte, Fun As Command_FUN, ByRef ReturnData As Integer) As Boolean
        ' Queries ST03D unit Addr for the value named by Fun. The five-byte request is &H3F, Addr,
        ' Fun, an XOR checksum and &H23; for Addr 1 and Fun &H01 the checksum is &H3F Xor 1 Xor 1
        ' = &H3F. CRC_Return decodes the nine-byte reply into ReturnData.
        Dim i As Integer
        Dim command(4) As Byte
        Try
            ' Fails at once unless PLCRun is set, before Simulation is even checked.
            If Not PLCRun Then Return False
            If Simulation Then
                ReturnData = 0
                Return True
            End If

            If Not IsOpen Then Return False

            While 0 <> Interlocked.Exchange(Busy, 1)
                Thread.Sleep(1)
            End While


            ' Switches the shared port to ST03D framing.
            BaudRate = ST03D_BaudRate
            DataBits = 8
            Parity = Parity.None
            StopBits = StopBits.One
            Choose = Choose_.ST03D

            command(0) = &H3F
            command(1) = Addr
            command(2) = Fun

            If Not CRC(command) Then Return False

            ' Clearing Ack_Byte leaves its last byte at 0 rather than &H23, so the wait cannot
            ' pass before a new reply is read.
            Array.Clear(Ack_Byte, 0, Ack_Byte.Length)
            DiscardInBuffer()
            DiscardOutBuffer()
            Write(command, 0, command.Length)
            System.Threading.Thread.Sleep(5)
            ' CRC_Return returns True while the buffer is not a valid reply, so this loop waits;
            ' it ends once a valid reply has been decoded into ReturnData.
            While CRC_Return(Ack_Byte, ReturnData)
                System.Threading.Thread.Sleep(1)
                i += 1
                If i = ST03D_ReturnDelay Then
                    ALM = True
                    Return False
                End If
            End While
            ALM = False
            Return True
        Catch ex As Exception
            ALM = True
            Return False
        Finally
            Interlocked.Exchange(Busy, 0)
        End Try
    End Function

    Public Function SetData(Addr As Byte, Fun As Command_FUN, ByRef Data As Integer) As Boolean
        ' Writes Data to Fun on unit Addr in a nine-byte frame: &H3D, Addr, Fun, four data bytes
        ' high first, the checksum and &H23. Data 1000 becomes "000003E8", giving 00 00 03 E8.
        ' Success needs a valid nine-byte reply, whose content is not decoded.
        Dim i As Integer
        Dim command(8) As Byte, Data_STR As String
        Try
            If Not PLCRun Then Return False
            If Simulation Then
                Data = 0
                Return True
            End If

            If Not IsOpen Then Return False

            While 0 <> Interlocked.Exchange(Busy, 1)
                Thread.Sleep(1)
            End While

            BaudRate = ST03D_BaudRate
            DataBits = 8
            Parity = Parity.None
            StopBits = StopBits.One
            Choose = Choose_.ST03D

            ' Hex of an Integer gives up to eight digits (negatives as 32-bit two's complement),
            ' and the loop pads it to exactly eight.
            Data_STR = Hex(Data)
            If Data_STR.Length < 8 Then
                For i2 As Integer = Data_STR.Length To 7
                    Data_STR = "0" & Data_STR
                Next
            End If

            command(0) = &H3D
            command(1) = Addr
            command(2) = Fun
            command(3) = CByte(CDbl("&H" & Mid(Data_STR, 1, 2)))
            command(4) = CByte(CDbl("&H" & Mid(Data_STR, 3, 2)))
            command(5) = CByte(CDbl("&H" & Mid(Data_STR, 5, 2)))
            command(6) = CByte(CDbl("&H" & Mid(Data_STR, 7, 2)))

            If Not CRC(command) Then Return False

            Array.Clear(Ack_Byte, 0, Ack_Byte.Length)
            DiscardInBuffer()
            DiscardOutBuffer()
            Write(command, 0, command.Length)
            ' Waits 20 ms before polling, longer than GetData's 5 ms.
            System.Threading.Thread.Sleep(20)
            While CRC_Return(Ack_Byte)
                System.Threading.Thread.Sleep(1)
                i += 1
                If i = ST03D_ReturnDelay Then
                    ALM = True
                    Return False
                End If
            End While
            ALM = False
            Return True
        Catch ex As Exception
            ALM = True
            Return False
        Finally
            Interlocked.Exchange(Busy, 0)
        End Try
    End Function

    Public Shared Function CRC(ByRef command As Byte()) As Boolean
        ' XORs every byte except the last two into the next-to-last slot and puts &H23 in the
        ' last, filling the array in place. Returns False without touching it when PLCRun is
        ' unset, which makes GetData and SetData fail.
        Dim Data As Byte
        If Not PLCRun Then Return False
        Try
            For i As Integer = 0 To command.Length - 3
                Data = Data Xor command(i)
            Next
            command(command.Length - 2) = Data
            command(command.Length - 1) = &H23

            Return True
        Catch ex2 As Exception
            Return False
        End Try
    End Function

    Public Shared Function CRC_Return(Ack_Byte As Byte(), ByRef Data As Integer) As Boolean
        ' Inverted result: False means Ack_Byte is a valid reply (bytes 0 to 6 XOR to byte 7, and
        ' byte 8 is &H23) and Data was set; True means keep waiting, including after an exception.
        ' The fixed indices expect the nine-byte Ack_Byte.
        Dim Data1 As Byte
        Dim Data2 As BaseStructure.Bit32_Base
        Dim Data3(3) As String
        ' With PLCRun unset it returns False, which a caller's wait loop reads as done.
        If Not PLCRun Then Return False
        Try
            For i As Integer = 0 To 6
                Data1 = Data1 Xor Ack_Byte(i)
            Next
            If Ack_Byte(Ack_Byte.Length - 2) = Data1 And Ack_Byte(Ack_Byte.Length - 1) = &H23 Then
                For i As Integer = 0 To 3
                    Data3(i) = Hex(Ack_Byte(i + 3))
                    If Data3(i).Length < 2 Then
                        Data3(i) = "0" & Data3(i)
                    End If

                Next
                ' Ack_Byte(3) goes to By(3) and Ack_Byte(6) to By(0), each as a two-digit "&H"
                ' string; Data is then read from L.
                Data2.By(3) = "&H" & Data3(0)
                Data2.By(2) = "&H" & Data3(1)
                Data2.By(1) = "&H" & Data3(2)
                Data2.By(0) = "&H" & Data3(3)
                Data = Data2.L
                Return False
            Else
                Return True
            End If
        Catch ex2 As Exception
            Return True
        End Try
    End Function

    Public Shared Function CRC_Return(Ack_Byte As Byte()) As Boolean
        ' Same check without decoding; SetData uses it only to wait for a valid reply.
        Dim Data1 As Byte
        If Not PLCRun Then Return False
        Try
            For i As Integer = 0 To 6
                Data1 = Data1 Xor Ack_Byte(i)
            Next
            If Ack_Byte(Ack_Byte.Length - 2) = Data1 And Ack_Byte(Ack_Byte.Length - 1) = &H23 Then
                Return False
            Else
                Return True
            End If
        Catch ex2 As Exception
            Return True
        End Try
    End Function

End Class
