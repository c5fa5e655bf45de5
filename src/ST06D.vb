Imports System.Runtime.InteropServices
Imports System.IO.Ports
Imports System
Imports System.Diagnostics

''' <summary>
''' One instance drives one port. All exchanges go through Ack_Byte and are serialised by Busy. The
''' Shared settings below (timing, retries, Simulation) apply to every instance at once.
''' </summary>
Public Class ST06D
    Inherits SerialPort

    ''' <summary>
    ''' Value sent in bytes 4-5 of a function 05 frame: &amp;HFF00 switches the bit on, &amp;H0
    ''' switches it off.
    ''' </summary>
    Public Enum EnType As UShort
        Invalid = &H0
        valid = &HFF00
    End Enum

    ''' <summary>
    ''' Each value is sent high byte first in bytes 2-3 of the request, as the start address.
    ''' </summary>
    Public Enum CommandCode As UShort
        ''' <summary>
        ''' 设置平台1的标定值/置零跟踪值/置零允许偏移量/去皮门限值
        ''' </summary>
        TV = &H0
        ''' <summary>
        ''' 设置平台1的标定值/置零跟踪值/置零允许偏移量/去皮门限值
        ''' </summary>
        PV1 = &H2
        ''' <summary>
        ''' 设置平台2的标定值/置零跟踪值/置零允许偏移量/去皮门限值
        ''' </summary>
        PV2 = &H4
        ''' <summary>
        ''' 设置平台3的标定值/置零跟踪值/置零允许偏移量/去皮门限值
        ''' </summary>
        PV3 = &H6
        ''' <summary>
        ''' 设置平台4的标定值/置零跟踪值/置零允许偏移量/去皮门限值
        ''' </summary>
        PV4 = &H8
        ''' <summary>
        ''' 设置平台5的标定值/置零跟踪值/置零允许偏移量/去皮门限值
        ''' </summary>
        PV5 = &HA
        ''' <summary>
        ''' 设置平台6的标定值/置零跟踪值/置零允许偏移量/去皮门限值
        ''' </summary>
        PV6 = &HC
        ''' <summary>
        ''' 设置通道1重量值
        ''' </summary>
        TC = &HA
        ''' <summary>
        ''' 设置通道2重量值
        ''' </summary>
        PC1 = &HB
        ''' <summary>
        ''' 设置通道3重量值
        ''' </summary>
        PC2 = &HC
        ''' <summary>
        ''' 设置通道4重量值
        ''' </summary>
        PC3 = &HD
        ''' <summary>
        ''' 设置通道5重量值
        ''' </summary>
        PC4 = &HE
        ''' <summary>
        ''' 设置通道6重量值
        ''' </summary>
        PC5 = &HF
        ''' <summary>
        ''' 设置通道7重量值
        ''' </summary>
        PC6 = &H10

    End Enum
    ''' <summary>
    ''' 功能码
    ''' </summary>
    Public Enum FunctionCode As Byte
        ''' <summary>
        ''' 读工作参数
        ''' </summary>
        Read = &H3
        ''' <summary>
        ''' 读位虚点 下限/上限/调零值/去皮门限值
        ''' </summary>
        ReadBit = &H1
        ''' <summary>
        ''' 写位虚点 下限/上限/调零值/去皮门限值
        ''' </summary>
        WritebBit = &H5
    End Enum
#Region "读写功能码"

    Public Shared Property Interval As Integer = 100

    ''' <summary>
    ''' Number of 1 ms polls for a reply per attempt, so the default waits at least about one second
    ''' after Delay.
    ''' </summary>
    Public Shared Property ReturnDelay As Integer = 1000
    ''' <summary>
    ''' Shared; Init only sizes the per-channel arrays when this is above zero.
    ''' </summary>
    Public Shared Property Count As Int16
    ''' <summary>
    ''' 发生通讯异常时的重试次数
    ''' </summary>
    Public Shared Property RepeatCount As UShort = 1
    ''' <summary>
    ''' 仿真模式
    ''' </summary>
    Public Shared Property Simulation As Boolean

    ''' <summary>
    ''' 返回值
    ''' </summary>
    Protected Friend Ack_Byte() As Byte
    ''' <summary>
    ''' 计时器
    ''' </summary>
    Protected Friend St As New Stopwatch
    Public RunTime As Integer
    ''' <summary>
    ''' 置零值
    ''' </summary>
    Public ZERO() As Integer
    ''' <summary>
    ''' 重量
    ''' </summary>
    Public Weight() As Integer
    ''' <summary>
    ''' 比例
    ''' </summary>
    Public Scale() As Double
    ''' <summary>
    ''' 单位
    ''' </summary>
    Public unit() As String
    ''' <summary>
    ''' 小数点位置
    ''' </summary>
    Public DecimalPlaces() As UShort
    ''' <summary>
    ''' 备注
    ''' </summary>
    Public Remarks() As String

    Public Sub New()

        ' 38400 baud, 8 data bits, no parity, one stop bit. The controller must be set to match,
        ' or no reply passes the CRC check.
        BaudRate = 38400
        DataBits = 8
        Parity = System.IO.Ports.Parity.None
        StopBits = System.IO.Ports.StopBits.One
        ' Handlers are added once per instance. Replies arrive on the port's event thread, not on
        ' the caller's thread.
        AddHandler Me.DataReceived, New SerialDataReceivedEventHandler(AddressOf Me.MyDataReceived)
        AddHandler Me.ErrorReceived, New SerialErrorReceivedEventHandler(AddressOf Me.MyErrorReceived)
    End Sub
    ''' <summary>
    ''' Modbus CRC校验码: X16+X15+X2+1
    ''' </summary>
    ''' <param name="data">待检测的数组</param>
    ''' <returns>True:表示计算成功</returns>
    ''' <remarks>计算后自动将checksum赋值到数组最后的两个字节上</remarks>
    Public Shared Function CRC16(ByRef data() As Byte) As Boolean
        ' Covers every byte except the last two and writes the result there: low byte at Length-2,
        ' high byte at Length-1, the order Modbus sends. An array shorter than two bytes ends in
        ' the Catch and returns False.
        Try
            ' Variable to hold the current result
            Dim current_crc_value As Byte = &HFF
            ' The two bytes act as one 16-bit register started at &HFFFF and shifted right. The
            ' high byte's dropped bit carries into bit 7 of the low byte.
            Dim current_crc_high As Byte = &HFF
            Dim last_crc_low As Byte
            Dim last_crc_high As Byte

            ' Calculate CRC value using X16+X15+X2+1 Polynomial
            Dim CRC16Poly1 As Byte = &H1
            ' &HA0 and &H01 together are &HA001, the bit-reversed form of X16+X15+X2+1, split
            ' across the high and low byte.
            Dim CRC16Poly2 As Byte = &HA0

            For first As Integer = 0 To data.Length - 3 'Stepping through the message
                'Step One, XOR message bytes with CRCLo
                current_crc_value = CByte(current_crc_value Xor CInt(data(first)))

                ' Step Two, shift right one bit
                ' Repeat this for every bit
                For second As Integer = 0 To 7
                    ' Save the CRCHi before it is shifted
                    last_crc_low = current_crc_high
                    ' Save the CRCLo before it is shifted
                    last_crc_high = current_crc_value
                    ' Shift CRCHi one bit (The LSB is dropped off) and the dropped off LSB is wiped out
                    current_crc_high = current_crc_high \ 2
                    ' Shift CRCLo one bit (The LSB is dropped off) and the dropped off LSB is wiped out
                    current_crc_value = current_crc_value \ 2

                    ' Check if the LSB of the CRCHi is 1
                    ' if the LSB is 1, the MSB of the CRCLo must set to 1
                    If (last_crc_low And &H1) = &H1 Then
                        ' last_crc_low holds the high byte from before the shift, so this carry
                        ' uses its old bit 0, not the shifted one.
                        current_crc_value = current_crc_value Or &H80
                    End If

                    ' Check if the dropped off LSB of the CRCLo is 1
                    ' then Xor CRCHi with Poly 2 and CRCLo with Poly 1
                    If (last_crc_high And &H1) = &H1 Then
                        ' The XOR is decided by bit 0 of the low byte before the shift, saved in
                        ' last_crc_high.
                        current_crc_high = current_crc_high Xor CRC16Poly2
                        current_crc_value = current_crc_value Xor CRC16Poly1
                    End If
                Next second
            Next first

            ' Assign CRC bytes to the Last two elements in the array
            data(data.Length - 1) = current_crc_high
            data(data.Length - 2) = current_crc_value

            ' Return success
            Return True

        Catch ex As Exception

            Return False

        End Try
    End Function
    ''' <summary>
    ''' Modbus CRC校验码 : X16+X15+X2+1
    ''' </summary>
    ''' <param name="Ack_Byte">返回值数组</param>
    ''' <param name="Data">返回的数据,高低位互换</param>
    ''' <returns>True:表示校验成功</returns>
    ''' <remarks></remarks>
    Public Shared Function CRC_Return(ByVal Ack_Byte() As Byte, ByRef Data() As BaseStructure.Bit16_Base) As Boolean
        ' Same CRC as CRC16, but it compares instead of writing. Data is only replaced when the
        ' CRC matches; on a mismatch it keeps its previous contents.
        Try
            ' Define CRC Data type
            Dim current_crc_value As Byte = &HFF
            Dim current_crc_high As Byte = &HFF
            Dim last_crc_low As Byte
            Dim last_crc_high As Byte

            ' Calculate CRC value using X16+X15+X2+1 Polynomial
            Dim CRC16Poly1 As Byte = &H1
            Dim CRC16Poly2 As Byte = &HA0

            ' Step through the String, assume array starts from 0

            For first As Integer = 0 To Ack_Byte.Length - 3
                'XOR the byte with Low CRC value
                current_crc_value = CByte(current_crc_value Xor CInt(Ack_Byte(first)))

                ' Step through each bit
                For second As Integer = 0 To 7

                    ' Save the CRCHi before it is shifted
                    last_crc_low = current_crc_high

                    ' Save the CRCLo before it is shifted
                    last_crc_high = current_crc_value

                    ' Shift the CRCHi 1 bit to the right
                    current_crc_high = current_crc_high \ 2

                    ' Shift the CRCLo 1 bit to the right
                    current_crc_value = current_crc_value \ 2

                    ' If the LSB of CRCHi was set to 1
                    ' then set the MSB of CRCLo
                    If (last_crc_low And &H1) = &H1 Then
                        current_crc_value = current_crc_value Or &H80
                    End If

                    ' If the LSB of CRCLo is set 1, Xor CRCHi and CRCLo
                    ' with the predefined Polynomial
                    If (last_crc_high And &H1) = &H1 Then
                        current_crc_high = current_crc_high Xor CRC16Poly2
                        current_crc_value = current_crc_value Xor CRC16Poly1
                    End If
                Next second
            Next first

            ' The reply ends with the low CRC byte, then the high CRC byte.
            If (Ack_Byte(Ack_Byte.Length - 1) = current_crc_high And Ack_Byte(Ack_Byte.Length - 2) = current_crc_value) Then

                ' Byte 2 is the reply's byte count, two bytes per value. For example, a count of 4
                ' gives two values taken from bytes 3-6.
                Dim Len As Byte = CByte(Ack_Byte(2) / 2)
                ReDim Data(Len - 1)
                For nVal As Integer = 0 To Data.Length - 1
                    ' The first byte of each pair on the wire goes to By(1), matching how requests
                    ' put By(1) first.
                    Data(nVal).By(1) = Ack_Byte(nVal * 2 + 3) 'byte[0]
                    Data(nVal).By(0) = Ack_Byte(nVal * 2 + 4) 'byte[1]
                Next

                Return True
            Else
                Return False
            End If
        Catch ex As Exception

            Return False

        End Try
    End Function
    ''' <summary>
    ''' Modbus CRC校验码 : X16+X15+X2+1
    ''' </summary>
    ''' <param name="Ack_Byte">返回的数据</param>
    ''' <returns>true:表示校验成功</returns>
    ''' <remarks></remarks>
    Public Shared Function CRC_Return(ByVal Ack_Byte() As Byte) As Boolean
        ' Check only; used where the reply carries no values to unpack.
        Try
            ' Define CRC Data type
            Dim current_crc_value As Byte = &HFF
            Dim current_crc_high As Byte = &HFF
            Dim last_crc_low As Byte
            Dim last_crc_high As Byte

            ' Calculate CRC value using X16+X15+X2+1 Polynomial
            Dim CRC16Poly1 As Byte = &H1
            Dim CRC16Poly2 As Byte = &HA0

            ' Step through the String, assume array starts from 0

            For first As Integer = 0 To Ack_Byte.Length - 3
                'XOR the byte with Low CRC value
                current_crc_value = CByte(current_crc_value Xor CInt(Ack_Byte(first)))

                ' Step through each bit
                For second As Integer = 0 To 7

                    ' Save the CRCHi before it is shifted
                    last_crc_low = current_crc_high

                    ' Save the CRCLo before it is shifted
                    last_crc_high = current_crc_value

                    ' Shift the CRCHi 1 bit to the right
                    current_crc_high = current_crc_high \ 2

                    ' Shift the CRCLo 1 bit to the right
                    current_crc_value = current_crc_value \ 2

                    ' If the LSB of CRCHi was set to 1
                    ' then set the MSB of CRCLo
                    If (last_crc_low And &H1) = &H1 Then
                        current_crc_value = current_crc_value Or &H80
                    End If

                    ' If the LSB of CRCLo is set 1, Xor CRCHi and CRCLo
                    ' with the predefined Polynomial
                    If (last_crc_high And &H1) = &H1 Then
                        current_crc_high = current_crc_high Xor CRC16Poly2
                        current_crc_value = current_crc_value Xor CRC16Poly1
                    End If
                Next second
            Next first

            If (Ack_Byte(Ack_Byte.Length - 1) = current_crc_high And Ack_Byte(Ack_Byte.Length - 2) = current_crc_value) Then

                Return True
            Else
                Return False
            End If
        Catch ex As Exception

            Return False
        End Try
    End Function


    ''' <summary>
    ''' 缓冲区读取返回值
    ''' </summary>
    Private Sub MyDataReceived()
        Try
            ' Bytes are taken only when exactly the expected reply length is waiting. A partial
            ' reply stays in the buffer for a later event. A reply of any other length is never
            ' copied, so the caller's wait runs out.
            If Me.BytesToRead = Ack_Byte.Length Then
                Me.Read(Ack_Byte, 0, Ack_Byte.Length)
            End If
        Catch ex As Exception

        End Try
    End Sub
    Private Sub MyErrorReceived()
        ' Stays set until an exchange succeeds or the port is reopened.
        ALM = True

    End Sub
    ''' <summary>
    ''' 打开串口
    ''' </summary>
    ''' <returns>True:表示打开成功,False:打开失败</returns>
    Public Function SerialPort_Open() As Boolean
        Try
            ' Simulation reports success without touching the port or ALM.
            If Simulation = True Then Return True
            ' Closing first lets the port be reopened with changed settings. Busy is cleared so a
            ' flag left set cannot block later exchanges.
            If MyBase.IsOpen Then MyBase.Close()
            Threading.Interlocked.Exchange(Busy, 0)
            MyBase.Open()
            ALM = False
            Return True

        Catch ex As Exception
            System.Diagnostics.Debug.WriteLine(ex.ToString)
            ALM = True
            Return False
        End Try

    End Function
    ''' <summary>
    ''' 断开串口连接
    ''' </summary>
    Public Sub SerialPort_Close()
        Try
            If Simulation = True Then Return
            If MyBase.IsOpen Then MyBase.Close()
        Catch ex As Exception
            System.Diagnostics.Debug.WriteLine(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' 串口繁忙标识,在同一时刻都只能有一个串口忙
    ''' </summary>
    Public Busy As Integer

    ''' <summary>
    ''' Set by any failed exchange, exception or port error. Cleared by a successful exchange or
    ''' open.
    ''' </summary>
    Public ALM As Boolean
    ''' <summary>
    ''' 读取寄存器中的值
    ''' </summary>
    ''' <param name="Addr">地址码</param>
    ''' <param name="Fun">功能码(读取)</param>
    ''' <param name="Count">读取数量</param>
    ''' <param name="ReturnData">返回值</param>
    ''' <returns>True:表示读取成功</returns>
    ''' <remarks></remarks>
    Public Function ReadData(ByVal Addr As Byte, ByVal Fun As CommandCode, ByVal Count As UInt16,
                             ByRef ReturnData() As BaseStructure.Bit16_Base, Optional Delay As Integer = 5) As Boolean
        '读取流程
        'TxD->01 01 00 00 00 08 3D CC 
        'RxD->01 01 01 00 51 88 
        Dim BuffSend(7) As Byte
        Dim un As BaseStructure.Bit16_Base
        Dim CheckSucc As Boolean

        Try
            If Simulation = True Then
                ' Returns Count * 2 elements with nothing read. Count 0 gives an empty array.
                ReDim ReturnData(Count * 2 - 1)
                Return True
            End If
            If MyBase.IsOpen Then
                ' Exchange returns the previous value, so the loop spins until this call is the
                ' one that changed Busy from 0 to 1.
                Do While Threading.Interlocked.Exchange(Busy, 1)
                    Threading.Thread.Sleep(1)
                Loop
                ' Expected reply length is Count*2+5: address, function, byte count, two bytes per
                ' register and two CRC bytes. For example, Count 2 gives 9.
                ReDim Ack_Byte(Count * 2 + 4)
                ' The address on the wire is Addr + 1, so callers pass a zero-based address. Addr
                ' 255 overflows the Byte and ends in the Catch with ALM set.
                BuffSend(0) = Addr + 1
                BuffSend(1) = FunctionCode.Read
                un.U = Fun
                BuffSend(2) = un.By(1)
                BuffSend(3) = un.By(0)
                un.U = Count
                BuffSend(4) = un.By(1)
                BuffSend(5) = un.By(0)
                ' A Return inside the Try still runs the Finally, so Busy is released.
                If CRC16(BuffSend) = False Then Return False

                ' RepeatCount + 1 attempts in all; the default of 1 means two sends.
                For nVal As Integer = 0 To RepeatCount
                    ' Clearing before each send keeps a reply from an earlier attempt from passing
                    ' the check. Discarding the input buffer makes BytesToRead count only the new
                    ' reply.
                    Array.Clear(Ack_Byte, 0, Ack_Byte.Length)
                    MyBase.DiscardInBuffer()
                    MyBase.DiscardOutBuffer()
                    MyBase.Write(BuffSend, 0, BuffSend.Length)
                    ' Delay gives the controller time to answer before polling starts. Each
                    ' attempt then polls up to ReturnDelay times.
                    Threading.Thread.Sleep(Delay)
                    For i As Integer = 0 To ReturnDelay - 1
                        If CRC_Return(Ack_Byte, ReturnData) = True Then CheckSucc = True : Exit For
                        Threading.Thread.Sleep(1)

                    Next
                    If CheckSucc = True Then Exit For
                    ' ALM is raised only when the last attempt has also failed.
                    If nVal = RepeatCount Then ALM = True : Return False
                Next
                ALM = False
                Return True

            Else Return False
            End If

        Catch ex As Exception
            ALM = True
            Return False
        Finally
            ' Runs on every exit from the Try, including the early returns.
            Threading.Interlocked.Exchange(Busy, 0)
        End Try

    End Function
    ''' <summary>
    ''' 读位虚点 下限/上限/调零值/去皮门限值
    ''' </summary>
    ''' <param name="Addr">地址码</param>
    ''' <param name="Fun">功能码</param>
    ''' <param name="Count">发送的数量(一般为单个)</param>
    ''' <param name="ReturnData">接收返回的值(0=关 1=开)</param>
    ''' <param name="Delay"></param>
    ''' <returns>True:表示设置成功</returns>
    ''' <remarks></remarks>
    Public Function ReadBit(ByVal Addr As Byte, ByVal Fun As CommandCode, ByVal Count As UShort, ByRef ReturnData() As BaseStructure.Bit16_Base, Optional Delay As Integer = 5) As Boolean
        '设置指令 

        Dim BuffSend(7) As Byte
        Dim un As BaseStructure.Bit16_Base
        Dim CheckSucc As Boolean

        Try
            If Simulation = True Then
                ' ReadBit simulation returns Count elements, unlike ReadData's Count * 2.
                ReDim ReturnData(Count - 1)
                Return True
            End If
            If MyBase.IsOpen Then
                Do While Threading.Interlocked.Exchange(Busy, 1)
                    Threading.Thread.Sleep(1)
                Loop
                ReDim Ack_Byte((Count + 7) \ 8 + 4)
                BuffSend(0) = Addr + 1
                BuffSend(1) = ST06D.FunctionCode.ReadBit

                un.U = Fun
                BuffSend(2) = un.By(1)
                BuffSend(3) = un.By(0)
                un.U = Count
                BuffSend(4) = un.By(1)
                BuffSend(5) = un.By(0)


                If CRC16(BuffSend) = False Then Return False

                For nVal As Integer = 0 To RepeatCount
                    Array.Clear(Ack_Byte, 0, Ack_Byte.Length)
                    MyBase.DiscardInBuffer()
                    MyBase.DiscardOutBuffer()
                    MyBase.Write(BuffSend, 0, BuffSend.Length)
                    Threading.Thread.Sleep(Delay)
                    For i As Integer = 0 To ReturnDelay - 1
                        If CRC_Return(Ack_Byte) = True Then
                            ReDim ReturnData(Count - 1)
                            For b As Integer = 0 To Count - 1
                                ReturnData(b).U = CUShort((Ack_Byte(3 + b \ 8) >> (b Mod 8)) And 1)
                            Next
                            CheckSucc = True : Exit For
                        End If
                        Threading.Thread.Sleep(1)
                    Next
                    If CheckSucc = True Then Exit For
                    If nVal = RepeatCount Then ALM = True : Return False
                Next
                ALM = False
                Return True

            Else Return False
            End If
        Catch ex As Exception
            ALM = True
            Return False
        Finally
            Threading.Interlocked.Exchange(Busy, 0)
        End Try

    End Function
    ''' <summary>
    ''' 写位虚点 下限/上限/调零值/去皮门限值
    ''' </summary>
    ''' <param name="Addr">地址码</param>
    ''' <param name="Fun">功能码</param>
    ''' <param name="Data">发送的值</param>
    ''' <param name="Delay"></param>
    ''' <returns>True:表示设置成功</returns>
    ''' <remarks></remarks>
    Public Function WriteBit(ByVal Addr As Byte, ByVal Fun As CommandCode,
                            ByRef Data As EnType,
                             Optional Delay As Integer = 5) As Boolean
        '设置指令 TxD->01 05 00 5A 63 76 5D E2 
        '        RxD->01 05 00 5A 63 76 5D E2 
        Dim BuffSend(7) As Byte
        Dim un As BaseStructure.Bit16_Base
        Dim CheckSucc As Boolean

        Try
            ' Simulation returns True without checking IsOpen or taking Busy.
            If Simulation = True Then Return True
            If MyBase.IsOpen Then
                Do While Threading.Interlocked.Exchange(Busy, 1)
                    Threading.Thread.Sleep(1)
                Loop
                ' The reply to function 05 is 8 bytes, the same length as the request.
                ReDim Ack_Byte(7)
                BuffSend(0) = Addr + 1
                BuffSend(1) = ST06D.FunctionCode.WritebBit
                un.U = Fun
                BuffSend(2) = un.By(1)
                BuffSend(3) = un.By(0)
                un.U = Data
                BuffSend(4) = un.By(1)
                BuffSend(5) = un.By(0)

                If CRC16(BuffSend) = False Then Return False

                For nVal As Integer = 0 To RepeatCount
                    Array.Clear(Ack_Byte, 0, Ack_Byte.Length)
                    MyBase.DiscardInBuffer()
                    MyBase.DiscardOutBuffer()
                    MyBase.Write(BuffSend, 0, BuffSend.Length)
                    Threading.Thread.Sleep(Delay)
                    For i As Integer = 0 To ReturnDelay - 1
                        ' Only the CRC is checked; the echoed address and value are not compared
                        ' with BuffSend.
                        If CRC_Return(Ack_Byte) = True Then CheckSucc = True : Exit For
                        Threading.Thread.Sleep(1)
                    Next
                    If CheckSucc = True Then Exit For
                    If nVal = RepeatCount Then ALM = True : Return False
                Next
                ALM = False
                Return True

            Else Return False
            End If
        Catch ex As Exception
            ALM = True
            Return False
        Finally
            Threading.Interlocked.Exchange(Busy, 0)
        End Try

    End Function


    Public Function Init() As Boolean
        Try

            ' The per-channel arrays always hold six entries, indices 0-5, whenever Count is above
            ' zero. With Count 0 they stay Nothing.
            If Count > 0 Then

                ReDim ZERO(5)
                ReDim Weight(5)

                ReDim Scale(5)

                ReDim unit(5)
                ReDim DecimalPlaces(5)
                ReDim Remarks(5)
                ' Defaults are scale 1, unit "kg" and no decimal places. Remarks, ZERO and Weight
                ' entries keep their type defaults.
                For i As Integer = 0 To Scale.Length - 1
                    Scale(i) = 1
                    unit(i) = "kg"
                    DecimalPlaces(i) = 0
                Next
            End If

            ' The port is opened even when Count is 0; in Simulation this always succeeds.
            If Not SerialPort_Open() Then
                Debug.WriteLine(PortName & "打开失败")
                Return False
            End If

            Return True
        Catch ex As Exception

            Debug.WriteLine(ex.ToString)
            Return False
        End Try
    End Function


#End Region

End Class
