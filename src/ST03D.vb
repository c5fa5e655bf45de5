' Drives a serial device that exchanges short XOR-checked frames ending in 0x23; the class is
' itself the SerialPort. Each read or write sends one frame and then polls a shared nine-byte
' reply buffer, which the DataReceived handler fills on the port's event thread. GetData and
' SetData take a spin lock on Busy so only one exchange uses the port at a time. Init must be
' called after Count is set, and it opens the port through SerialPort_Open. The Shared Simulation
' flag, seen by every instance, short-circuits opening, closing and both exchanges. The CRC16
' region separately computes and checks a 16-bit checksum stored in a frame's last two bytes, low
' byte first.
Imports System.IO.Ports
Imports System.Threading

Public Class ST03D
    Inherits SerialPort
    ''' <summary>
    ''' Function codes sent as the third frame byte; numbering starts at 0, so AD码 is 0, 测量值 is 1,
    ''' the nine 第n点AD码 run 5 to 13 and the nine 第n点设定值 run 14 to 22.
    ''' </summary>
    Public Enum Command_FUN As Byte
        AD码
        测量值
        设备地址
        零点值
        校准点数
        第1点AD码
        第2点AD码
        第3点AD码
        第4点AD码
        第5点AD码
        第6点AD码
        第7点AD码
        第8点AD码
        第9点AD码
        第1点设定值
        第2点设定值
        第3点设定值
        第4点设定值
        第5点设定值
        第6点设定值
        第7点设定值
        第8点设定值
        第9点设定值
    End Enum
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public Shared Property Interval As Integer = 100      '-隔i时间
    ''' <summary>
    ''' Init refuses to run while this is 0, its default, so callers must set it first.
    ''' </summary>
    Public Shared Property Count As Int16                                            '-重复获取个数
    ''' <summary>
    ''' Counts 1 ms polls rather than exact milliseconds; each Thread.Sleep(1) can take longer, so
    ''' the real wait is at least this many milliseconds.
    ''' </summary>
    Public Shared Property ReturnDelay As Integer = 1000                      '-等待返回时间
    Public Shared Property RepeatCount As UInt16 = 1                            '-重复写入次数
    Public Shared Property Buffer As Integer = 5                                        '-数据缓存
    ''' <summary>
    ''' Nine bytes, matching the reply frame: bytes 0 to 6 are XORed, byte 7 holds that XOR, byte 8
    ''' the 0x23 end mark, and data sits in bytes 3 to 6. Written by MyDataReceived on the port's
    ''' event thread and read by GetData and SetData.
    ''' </summary>
    Protected Friend Ack_Byte(8) As Byte
    ''' <summary>
    ''' Shared, so switching it affects every instance at once.
    ''' </summary>
    Public Shared Property Simulation As Boolean                                '-仿真
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public Busy As Integer ' 0 空闲，1 忙
    Protected Friend St As New Stopwatch
    ''' <summary>
    ''' Set by port errors, failed opens, timeouts and exceptions; cleared by a successful open or
    ''' exchange.
    ''' </summary>
    Public ALM As Boolean
    Public RunTime As Integer                                '运行时间
    Public ZERO As Integer
    Public Weight As Integer
    Public Scale As Double = 1
    Public unit As String
    Public DecimalPlaces As UInt16 = 0
    Public Remarks As String
    ''' <summary>
    ''' Defaults to COM1 at 9600 baud, 8 data bits, no parity and one stop bit; callers can change
    ''' these before Init.
    ''' </summary>
    Public Sub New()
        PortName = "COM" & 1
        BaudRate = 9600
        DataBits = 8
        Parity = Parity.None
        StopBits = 1
        AddHandler DataReceived, AddressOf MyDataReceived
        AddHandler ErrorReceived, AddressOf MyErrorReceived
    End Sub
    ''' <summary>
    ''' 事件
    ''' </summary>
    ''' <remarks></remarks> 
    Private Sub MyDataReceived()
        Try
            ' The event can fire while only part of a reply has arrived; reading only when exactly
            ' nine bytes wait keeps a partial frame out of Ack_Byte.
            If BytesToRead = Ack_Byte.Length Then
                Read(Ack_Byte, 0, Ack_Byte.Length)
            End If
        Catch ex As Exception

        End Try

    End Sub
    Private Sub MyErrorReceived()
        ALM = True
    End Sub
    ''' <summary>
    ''' 初始化
    ''' </summary>
    Public Function Init() As Boolean
        Try
            If Count = 0 Then Return False
            If SerialPort_Open() = False Then
                Debug.WriteLine(PortName & "初始化错误")
                Return False
            End If
            Return True 
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' 打开串口
    ''' </summary>
    Public Function SerialPort_Open() As Boolean
        Try
            ' Simulation reports success without touching the port, leaving ALM and Busy as they
            ' are.
            If Simulation = True Then Return True
            ' Closing first lets this also reopen a port after its settings change.
            If IsOpen Then Close()
            ' Clears any lock left from an earlier exchange so the next GetData or SetData can
            ' take it.
            Interlocked.Exchange(Busy, 0)
            Open()
            ALM = False
            Return True
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
            ALM = True
            Return False
        End Try
    End Function
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '关闭串口
    Public Sub SerialPort_Close()
        Try
            If Simulation = True Then Exit Sub
            If IsOpen Then Close()
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try
    End Sub
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
#Region "CRC16"
    ''' <summary>
    ''' Runs a 16-bit register, both halves starting at 0xFF, over every byte but the last two: each
    ''' byte is XORed into the low half, then eight times the pair shifts right as one value and,
    ''' when the bit shifted out is 1, is XORed with 0xA0 (high) and 0x01 (low). The low half goes
    ''' into the second-to-last byte and the high half into the last; an array shorter than two
    ''' bytes throws and returns False.
    ''' </summary>
    Public Shared Function CRC16(ByRef data As Byte()) As Boolean
        Try
            Dim Ret As Byte
            Dim CRClo As Byte = &HFFS '255
            Dim CRChi As Byte = &HFFS '255
            Const a1 As Byte = &H1S   '1
            Const a2 As Byte = &HA0S  '160
            Dim ji As Integer
            For i As Integer = 0 To data.Length - 3
                CRClo = CRClo Xor data(i)
                For ji = 0 To 7
                    Ret = CRChi
                    Dim Ret2 As Byte = CRClo
                    CRChi = CRChi \ 2
                    CRClo = CRClo \ 2
                    ' Carries the high half's low bit into bit 7 of the low half, so the two bytes
                    ' shift as one.
                    If (Ret And 1) = 1 Then CRClo = CRClo Or &H80S
                    If (Ret2 And 1) = 1 Then
                        CRChi = CRChi Xor a2
                        CRClo = CRClo Xor a1
                    End If
                Next
            Next
            data(data.Length - 1) = CRChi
            data(data.Length - 2) = CRClo
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Computes the same checksum as CRC16 and, only when it matches the last two bytes, unpacks
    ''' the reply into 16-bit items; a mismatch or exception returns False and leaves Data
    ''' untouched.
    ''' </summary>
    Public Shared Function CRC_Return(ByVal Ack_Byte As Byte(), ByRef Data() As BaseStructure.Bit16_Base) As Boolean
        Try
            Dim Ret As Byte
            Dim CRClo As Byte = &HFFS
            Dim CRChi As Byte = &HFFS
            Const A1 As Byte = &H1S
            Const A2 As Byte = &HA0S
            Dim ji As Integer
            For i As Integer = 0 To Ack_Byte.Length - 3
                CRClo = CRClo Xor Ack_Byte(i)
                For ji = 0 To 7
                    Ret = CRChi
                    Dim Ret2 As Byte = CRClo
                    CRChi = CRChi \ 2
                    CRClo = CRClo \ 2
                    If (Ret And 1) = 1 Then CRClo = CRClo Or &H80S
                    If (Ret2 And 1) = 1 Then
                        CRChi = CRChi Xor A2
                        CRClo = CRClo Xor A1
                    End If
                Next
            Next
            If Ack_Byte(Ack_Byte.Length - 1) = CRChi And Ack_Byte(Ack_Byte.Length - 2) = CRClo Then
                ' Byte 2 holds the count of data bytes; / divides as Double and the Byte
                ' conversion rounds, so 4 gives 2 items and 0 gives an empty array.
                Dim len As Byte = Ack_Byte(2) / 2
                ReDim Data(len - 1)
                For i As Integer = 0 To Data.Length - 1
                    ' Each item takes its byte pair high-first: item 0 puts Ack_Byte(3) into By(1)
                    ' and Ack_Byte(4) into By(0).
                    Data(i).By(1) = Ack_Byte(i * 2 + 3)
                    Data(i).By(0) = Ack_Byte(i * 2 + 4)
                Next
                Return True
            End If
            Return False
        Catch ex As Exception
            Return False
        End Try
    End Function
#End Region
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    ''' <summary>
    '''  获取数据
    ''' </summary>
    ''' <param name="Fun"></param>
    ''' <param name="ReturnData"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetData(ByVal Fun As ST03D.Command_FUN, ByRef ReturnData As Integer) As Boolean
        Dim TimeOut As Integer
        Dim Command As Byte() = New Byte(4) {}
        Try
            '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
            If PLC.PLCRun = False Then Return False
            If Simulation = True Then
                ReturnData = 0 : Return True
            End If
            '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
            If IsOpen Then
                ' Exchange returns the old value, so the loop spins while another call holds the
                ' lock and exits holding it.
                While Interlocked.Exchange(Busy, 1)
                    Thread.Sleep(1)
                End While
                '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
                Command(0) = &H3FS
                Command(1) = &H1S
                Command(2) = Fun
                '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
                If CRC(Command) = False Then Return False
                '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
                Array.Clear(Ack_Byte, 0, Ack_Byte.Length)
                DiscardInBuffer()
                DiscardOutBuffer()
                Write(Command, 0, Command.Length)
                Thread.Sleep(5)
                '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
                While CRC_Return(Ack_Byte, ReturnData)
                    Threading.Thread.Sleep(1)
                    TimeOut += 1
                    ' With the default ReturnDelay of 1000 this gives up after 1000 polls.
                    If TimeOut = ReturnDelay Then
                        ALM = True
                        Return False
                    End If
                End While
                ALM = False
                Return True
            End If
            Return False
        Catch ex As Exception
            ALM = True
            Return False
        Finally
            ' Runs on every exit path, including timeouts and exceptions, so the lock is released
            ' after each call.
            Interlocked.Exchange(Busy, 0)
        End Try
    End Function
    ''' <summary>
    ''' Sends the nine-byte write frame 0x3D, 0x01, Fun, four data bytes high first, XOR, 0x23, and
    ''' waits for any valid nine-byte reply; the reply's data is not copied into Data. Simulation
    ''' sets Data to 0 and returns True.
    ''' </summary>
    Public Function SetData(ByVal Fun As ST03D.Command_FUN, ByRef Data As Integer) As Boolean
        Dim TimeOut As Integer
        Dim Command As Byte() = New Byte(8) {}
        Try
            '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
            If PLC.PLCRun = False Then Return False
            If Simulation = True Then Data = 0 : Return True
            '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
            If IsOpen Then
                While Interlocked.Exchange(Busy, 1)
                    System.Threading.Thread.Sleep(1)
                End While
                '-将目标转换为16进制------------------------------------------------------------------------------------------------------
                Dim DataHex As String = Hex(Data)
                If DataHex.Length < 8 Then
                    For i As Integer = DataHex.Length To 7
                        DataHex = "0" & DataHex
                    Next
                End If
                '-创建命令---------------------------------------------------------------------------------------------------------------
                Command(0) = &H3DS
                Command(1) = &H1S
                Command(2) = Fun
                ' Each two-digit slice with an "&H" prefix is converted to Byte by the language's
                ' string conversion.
                Command(3) = "&H" & Mid(DataHex, 1, 2)
                Command(4) = "&H" & Mid(DataHex, 3, 2)
                Command(5) = "&H" & Mid(DataHex, 5, 2)
                Command(6) = "&H" & Mid(DataHex, 7, 2)
                '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
                If CRC(Command) = False Then Return False
                '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
                Array.Clear(Ack_Byte, 0, Ack_Byte.Length)
                DiscardInBuffer()
                DiscardOutBuffer()
                Write(Command, 0, Command.Length)                                                        'V.発送コマンド
                ' Waits 20 ms before the first check, on top of the ReturnDelay polls.
                Thread.Sleep(20)
                '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
                While CRC_Return(Ack_Byte)
                    Threading.Thread.Sleep(1)
                    TimeOut += 1
                    If TimeOut = ReturnDelay Then
                        ALM = True
                        Return False
                    End If
                End While
                ALM = False
                Return True
            End If
            Return False
        Catch ex As Exception
            ALM = True
            Return False
        Finally
            Interlocked.Exchange(Busy, 0)
        End Try
    End Function
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    ''' <summary>
    ''' 加入偶校验
    ''' </summary>
    ''' <param name="command"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>        
    Public Shared Function CRC(ByRef command() As Byte) As Boolean
        If PLC.PLCRun = False Then Return False
        Dim CRC_byte As Byte
        Try
            For i As Integer = 0 To command.Length - 3
                CRC_byte = CRC_byte Xor command(i)                  '↑将从起始位到数据位的所有数相异或（起始位+数据+校验位）
            Next
            command(command.Length - 2) = CRC_byte
            command(command.Length - 1) = &H23S                                                          '-加上结束符

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns False when the reply is valid and True while it is not, so callers can loop on it.
    ''' The XOR always covers bytes 0 to 6, matching the nine-byte Ack_Byte.
    ''' </summary>
    Public Shared Function CRC_Return(ByVal Ack_Byte As Byte(), ByRef Data As Integer) As Boolean
        If PLC.PLCRun = False Then Return False
        Dim CRC_byte As Byte
        Dim BF32 As BaseStructure.Bit32_Base
        Dim Buf(3) As String
        Try
            For i As Integer = 0 To 6
                CRC_byte = CRC_byte Xor Ack_Byte(i)
            Next
            If Ack_Byte(Ack_Byte.Length - 2) = CRC_byte And Ack_Byte(Ack_Byte.Length - 1) = &H23S Then
                ' Each data byte goes through a two-digit hex string and back, placing Ack_Byte(3)
                ' in By(3) down to Ack_Byte(6) in By(0); with data 00 00 03 E8, By(3) gets 0x00
                ' and By(0) gets 0xE8 before Data is read from L.
                For i As Integer = 0 To 3
                    Buf(i) = Hex(Ack_Byte(i + 3))
                    If Buf(i).Length < 2 Then
                        Buf(i) = "0" & Buf(i)
                    End If
                Next
                BF32.By(3) = "&H" & Buf(0)
                BF32.By(2) = "&H" & Buf(1)
                BF32.By(1) = "&H" & Buf(2)
                BF32.By(0) = "&H" & Buf(3)
                Data = BF32.L
                Return False
            Else
                Return True
            End If
        Catch ex As Exception
            ' An exception, such as a buffer shorter than seven bytes, counts as not yet valid, so
            ' the caller keeps waiting.
            Return True
        End Try
    End Function
    ''' <summary>
    ''' Same frame check as the overload above, without unpacking any data; SetData polls on it.
    ''' </summary>
    Public Shared Function CRC_Return(ByVal Ack_Byte As Byte()) As Boolean
        If PLC.PLCRun = False Then Return False
        Dim CRC_byte As Byte
        Try
            For i As Integer = 0 To 6
                CRC_byte = CRC_byte Xor Ack_Byte(i)
            Next
            If Ack_Byte(Ack_Byte.Length - 2) = CRC_byte And Ack_Byte(Ack_Byte.Length - 1) = &H23S Then
                Return False
            Else
                Return True
            End If
        Catch ex As Exception
            Return True
        End Try
    End Function

End Class
