' Implements a Modbus RTU master by extending SerialPort, so every request and reply goes through
' this object's own port. Each public read or write method takes Lock, builds a request frame with
' one of the Get…Message builders (each appends CRC16), and hands it to SendDataMethod.
' SendDataMethod drains stale input, writes the frame and pauses. The method then polls
' BytesToRead up to 1000 times, parses the reply with GetCoil or GetRegister, and updates Alarm
' and AlarmID. ModbusOpen is the intended first call because it sets timeouts and starts Time,
' though SendDataMethod will also open a closed port.
Imports System.IO.Ports

Public Class ModbusRTU
    Inherits System.IO.Ports.SerialPort

    ''' <summary>
    ''' Slept once after every frame write in SendDataMethod, before the caller's polling loop
    ''' begins, so it adds to the polling window rather than replacing it.
    ''' </summary>
    Public Const SlaveWaitMilliseconds As Byte = 5               '子站默认响应时间
    ''' <summary>
    ''' Applied to ReadTimeout and WriteTimeout only in ModbusOpen; the polling loops never wait
    ''' inside Read because they request only the bytes BytesToRead already reports.
    ''' </summary>
    Public Const DefaultTimeout As Integer = 1000                '默认的超时时间

    Public Shared Simulation As Boolean                          '是否仿真运行

    ''' <summary>
    ''' Set True with AlarmID = slave address when an exception is caught or a register reply fails
    ''' Check, and reset to False and 0 on success; a read or write whose polling runs out leaves
    ''' both unchanged.
    ''' </summary>
    Public Alarm As Boolean                                      '是否报警
    Public AlarmID As Byte                                       '报警的索引
    ''' <summary>
    ''' Created in every constructor but started only by ModbusOpen, after the port has opened.
    ''' </summary>
    Public Time As PLC_Timer                                     '定时器

    ''' <summary>
    ''' Every read and write method holds this for its whole send-and-poll exchange, so two threads
    ''' cannot interleave frames or steal each other's reply bytes; being public, callers can also
    ''' lock it to group several requests.
    ''' </summary>
    Public [Lock] As New Object

#Region "功能码"

    ''' <summary>
    ''' Each value is the Modbus function code itself and is cast to a byte as the second frame byte
    ''' by GetReadMessage.
    ''' </summary>
    Private Enum ReadMode As Integer
        Read01 = 1          '独立线圈，1位，可读写，对类libmodbus中的函数read_bits()
        Read02              '独立触点，1位，只读，对类libmodbus中的函数read_input_bits()
        Read03              '保持寄存器，多个16位，可读写，对类libmodbus中的函数read_registers()
        Read04              '输入寄存器，多个16位，只读，对类libmodbus中的函数read_input_registers()
    End Enum

    ''' <summary>
    ''' Values equal the function codes; the write builders hard-code the same numbers rather than
    ''' reading this enum.
    ''' </summary>
    Private Enum WriteMode As Integer
        Write01 = 5         '预置单线圈，1位
        Write03 = 6         '预置单寄存器，16位，仅用于Modbus RTU
        Write01s = 15       '预置多线圈，多位
        Write03s = 16       '预置多寄存器，多个16位
    End Enum

#End Region

#Region "构造函数"

    ''' <summary>
    ''' Every overload passes its settings to the base constructor and then assigns the same
    ''' properties again; omitted settings default to 9600 baud, no parity, 8 data bits, one stop
    ''' bit.
    ''' </summary>
    Public Sub New(portName__1 As String)
        MyBase.New(portName__1, 9600, IO.Ports.Parity.None, 8, IO.Ports.StopBits.One)
        ' NewLine affects only SerialPort's line-based calls; the frame methods here use byte Read
        ' and Write and never depend on it.
        NewLine = Chr(13)
        PortName = portName__1
        BaudRate = 9600
        Parity = IO.Ports.Parity.None
        DataBits = 8
        StopBits = IO.Ports.StopBits.One

        Time = New PLC_Timer("BAO", 1)
    End Sub

    Public Sub New(portName__1 As String, baudRate__2 As Integer)
        MyBase.New(portName__1, baudRate__2, IO.Ports.Parity.None, 8, IO.Ports.StopBits.One)
        NewLine = Chr(13)
        PortName = portName__1
        BaudRate = baudRate__2
        Parity = IO.Ports.Parity.None
        DataBits = 8
        StopBits = IO.Ports.StopBits.One

        Time = New PLC_Timer("BAO", 1)
    End Sub

    Public Sub New(portName__1 As String, baudRate__2 As Integer, parity__3 As Parity)
        MyBase.New(portName__1, baudRate__2, parity__3, 8, IO.Ports.StopBits.One)
        NewLine = Chr(13)
        PortName = portName__1
        BaudRate = baudRate__2
        Parity = parity__3
        DataBits = 8
        StopBits = IO.Ports.StopBits.One

        Time = New PLC_Timer("BAO", 1)
    End Sub

    Public Sub New(portName__1 As String, baudRate__2 As Integer, parity__3 As Parity, dataBits__4 As Integer)
        MyBase.New(portName__1, baudRate__2, parity__3, dataBits__4, IO.Ports.StopBits.One)
        NewLine = Chr(13)
        PortName = portName__1
        BaudRate = baudRate__2
        Parity = parity__3
        DataBits = dataBits__4
        StopBits = IO.Ports.StopBits.One

        Time = New PLC_Timer("BAO", 1)
    End Sub

    Public Sub New(portName__1 As String, baudRate__2 As Integer, parity__3 As Parity, dataBits__4 As Integer, stopBits__5 As StopBits)
        MyBase.New(portName__1, baudRate__2, parity__3, dataBits__4, stopBits__5)
        NewLine = Chr(13)
        PortName = portName__1
        BaudRate = baudRate__2
        Parity = parity__3
        DataBits = dataBits__4
        StopBits = stopBits__5

        Time = New PLC_Timer("BAO", 1)
    End Sub

#End Region

#Region "基础函数"

    ''' <summary>
    ''' 打开串口
    ''' </summary>
    Public Sub ModbusOpen()
        Try
            ' Closing first lets a reopen pick up any port settings changed since the last open.
            If IsOpen Then
                Call Close()
            End If

            Me.ReadTimeout = DefaultTimeout
            Me.WriteTimeout = DefaultTimeout

            Call Me.Open()

            ' Reached only when Open did not throw, so the timer never starts on a port that
            ' failed to open.
            Call Time.Start()
        Catch ex As Exception
            ' Errors are shown rather than rethrown, so the caller learns nothing from the return;
            ' the port may stay closed, and the next SendDataMethod will try Open again.
            System.Windows.Forms.MessageBox.Show(ex.ToString(), "PLCTCP")
        End Try
    End Sub


    ''' <summary>
    ''' Sends one complete frame and returns after the slave delay; it never reads the reply, which
    ''' is left in the input buffer for the caller's polling loop.
    ''' </summary>
    Public Sub SendDataMethod(data__1 As Byte())
        If Not IsOpen Then
            Call Me.Open()
        End If

        ' Any bytes already waiting are read and discarded so that a late reply from an earlier
        ' request cannot be taken as the answer to this one.
        If BytesToRead > 0 Then
            Dim alloc_out = New Byte(BytesToRead - 1) {}

            Call Me.Read(alloc_out, 0, alloc_out.Length)
        End If

        Call Me.Write(data__1, 0, data__1.Length)

        ' Gives the slave time to begin answering before polling starts.
        Call Threading.Thread.Sleep(SlaveWaitMilliseconds)
    End Sub

    ''' <summary>
    ''' Compares only the station address and the function code. A Modbus exception reply carries
    ''' the function code with its high bit set, so it fails here. A reply shorter than two bytes
    ''' would throw, so every caller waits for at least two.
    ''' </summary>
    Private Function Check(request As Byte(), response As Byte()) As Boolean
        Dim [return] As Boolean

        If request(0) <> response(0) Then
            [return] = False
        ElseIf request(1) <> response(1) Then
            [return] = False
        Else
            [return] = True
        End If

        Return [return]
    End Function

#End Region

#Region "读数据操作"

    ''' <summary>
    ''' Function 1. After sending, it polls once per millisecond for up to 1000 passes until the
    ''' expected header and data length has arrived, then decodes with GetCoil.
    ''' </summary>
    Public Function ReadCoils(slaveAddress As Byte, startAddress As UShort, numberOfPoints As UShort) As BitArray
        SyncLock [Lock]
            Try
                Dim msg = MessageGeneration(slaveAddress, ReadMode.Read01, startAddress, numberOfPoints)

                Call SendDataMethod(msg)

                For i As Integer = 0 To 999
                    ' Minimum is address, function and byte count plus one byte per 8 coils; for
                    ' 10 coils: (10 + 7) \ 8 = 2, plus 3 = 5 bytes. The two CRC bytes are not
                    ' awaited.
                    If BytesToRead >= (numberOfPoints + 7) \ 8 + 3 Then

                        ' The buffer takes everything available, which may include the CRC;
                        ' GetCoil uses only the byte count in byte 2, so trailing bytes are
                        ' ignored.
                        Dim outRead(BytesToRead - 1) As Byte

                        Call Read(outRead, 0, outRead.Length)

                        Dim return_out = GetCoil(outRead)

                        Alarm = False
                        AlarmID = 0

                        Return return_out
                    End If

                    ' With 1000 passes of at least 1 ms each, a slave has roughly one second or
                    ' more before the loop ends.
                    Threading.Thread.Sleep(1)
                Next

                ' Running out of passes returns an empty BitArray without changing Alarm, so
                ' callers must check the length to tell a timeout from data.
                Return New BitArray(0)
            Catch ex As Exception

                Call Debug.WriteLine(ex.ToString())
                Call Debug.WriteLine("达到重连次数失败")

                Alarm = True
                AlarmID = slaveAddress

                Return New BitArray(0)
            End Try
        End SyncLock
    End Function

    ''' <summary>
    ''' Same flow as ReadCoils but with function 2, and the same 5-byte threshold for 10 inputs.
    ''' </summary>
    Public Function ReadInputs(slaveAddress As Byte, startAddress As UShort, numberOfPoints As UShort) As BitArray
        SyncLock [Lock]
            Try
                Dim msg = MessageGeneration(slaveAddress, ReadMode.Read02, startAddress, numberOfPoints)

                Call SendDataMethod(msg)

                For i As Integer = 0 To 999
                    If BytesToRead >= (numberOfPoints + 7) \ 8 + 3 Then
                        Dim outRead(BytesToRead - 1) As Byte

                        Read(outRead, 0, outRead.Length)

                        Dim return_out = GetCoil(outRead)

                        Alarm = False
                        AlarmID = 0

                        Return return_out
                    End If

                    Threading.Thread.Sleep(1)
                Next

                Return New BitArray(0)
            Catch ex As Exception

                Call Debug.WriteLine(ex.ToString())
                Call Debug.WriteLine("达到重连次数失败")

                Alarm = True
                AlarmID = slaveAddress

                Return New BitArray(0)
            End Try
        End SyncLock
    End Function

    ''' <summary>
    ''' Function 4. Waits for 3 header bytes plus 2 per register; for 4 registers: 4 * 2 + 3 = 11
    ''' bytes before reading.
    ''' </summary>
    Public Function ReadInputRegisters(slaveAddress As Byte, startAddress As UShort, numberOfPoints As UShort) As UShort()
        SyncLock [Lock]
            Try
                Dim msg = MessageGeneration(slaveAddress, ReadMode.Read04, startAddress, numberOfPoints)

                Call SendDataMethod(msg)

                For i As Integer = 0 To 999
                    If BytesToRead >= numberOfPoints * 2 + 3 Then
                        Dim outRead(BytesToRead - 1) As Byte

                        Read(outRead, 0, outRead.Length)

                        ' A mismatched address or function code ends the call at once with an
                        ' alarm, unlike the write methods, which keep polling after a mismatch.
                        If Check(msg, outRead) Then
                            Dim [return] = GetRegister(outRead)

                            Alarm = False
                            AlarmID = 0

                            Return [return].ToArray()
                        Else
                            Alarm = True
                            AlarmID = slaveAddress
                            Return New UShort(-1) {}
                        End If
                    End If

                    Threading.Thread.Sleep(1)
                Next

                Return New UShort(-1) {}
            Catch ex As Exception

                Call Debug.WriteLine(ex.ToString())
                Call Debug.WriteLine("达到重连次数失败")

                Alarm = True
                AlarmID = slaveAddress

                Return New UShort(-1) {}
            End Try
        End SyncLock
    End Function

    ''' <summary>
    ''' Identical to ReadInputRegisters except for function 3.
    ''' </summary>
    Public Function ReadHoldingRegisters(slaveAddress As Byte, startAddress As UShort, numberOfPoints As UShort) As UShort()
        SyncLock [Lock]
            Try
                Dim msg = MessageGeneration(slaveAddress, ReadMode.Read03, startAddress, numberOfPoints)

                Call SendDataMethod(msg)

                For i As Integer = 0 To 999
                    If BytesToRead >= numberOfPoints * 2 + 3 Then
                        Dim outRead(BytesToRead - 1) As Byte

                        Read(outRead, 0, outRead.Length)

                        If Check(msg, outRead) Then
                            Dim [return] = GetRegister(outRead)

                            Alarm = False
                            AlarmID = 0

                            Return [return].ToArray()
                        Else
                            Alarm = True
                            AlarmID = slaveAddress
                            Return New UShort(-1) {}
                        End If
                    End If

                    Threading.Thread.Sleep(1)
                Next

                Return New UShort(-1) {}
            Catch ex As Exception

                Call Debug.WriteLine(ex.ToString())
                Call Debug.WriteLine("达到重连次数失败")

                Alarm = True
                AlarmID = slaveAddress

                Return New UShort(-1) {}
            End Try
        End SyncLock
    End Function

#End Region

#Region "写数据操作"

    ''' <summary>
    ''' Sends function 5 and returns True once a reply arrives whose first two bytes match the
    ''' request; the echoed address and value are not compared.
    ''' </summary>
    Public Function WriteSingleCoil(slaveAddress As Byte, startAddress As UShort, value As Boolean) As Boolean
        SyncLock [Lock]
            Try
                Dim msg = GetSingleBoolWriteMessage(slaveAddress, startAddress, value)

                Call SendDataMethod(msg)

                For i As Integer = 0 To 999
                    ' Waiting for at least two bytes keeps Check from indexing past the end of the
                    ' reply.
                    If BytesToRead > 1 Then
                        Dim outRead(BytesToRead - 1) As Byte

                        Read(outRead, 0, outRead.Length)

                        ' The bytes just read are consumed and the loop continues straight away,
                        ' skipping the 1 ms sleep for that pass.
                        If Not Check(msg, outRead) Then
                            Continue For
                        End If

                        Alarm = False
                        AlarmID = 0

                        Return True
                    End If

                    Threading.Thread.Sleep(1)
                Next

                Return False
            Catch ex As Exception

                Call Debug.WriteLine(ex.ToString())
                Call Debug.WriteLine("达到重连次数失败")

                Alarm = True
                AlarmID = slaveAddress

                Return False
            End Try
        End SyncLock
    End Function

    ''' <summary>
    ''' Same reply handling as WriteSingleCoil, for function 15; an oversized array throws inside
    ''' the builder and lands in the Catch with an alarm.
    ''' </summary>
    Public Function WriteMultipleCoils(slaveAddress As Byte, startAddress As UShort, data__1 As Boolean()) As Boolean
        SyncLock [Lock]
            Try
                Dim msg = GetArrayBoolWriteMessage(slaveAddress, startAddress, data__1)

                Call SendDataMethod(msg)

                For i As Integer = 0 To 999
                    If BytesToRead > 1 Then
                        Dim outRead(BytesToRead - 1) As Byte

                        Read(outRead, 0, outRead.Length)

                        If Not Check(msg, outRead) Then
                            Continue For
                        End If

                        Alarm = False
                        AlarmID = 0

                        Return True
                    End If

                    Threading.Thread.Sleep(1)
                Next

                Return False
            Catch ex As Exception

                Call Debug.WriteLine(ex.ToString())
                Call Debug.WriteLine("达到重连次数失败")

                Alarm = True
                AlarmID = slaveAddress

                Return False
            End Try
        End SyncLock
    End Function

    ''' <summary>
    ''' Same reply handling as WriteSingleCoil, for function 6.
    ''' </summary>
    Public Function WriteSingleRegister(slaveAddress As Byte, startAddress As UShort, value As UShort) As Boolean
        SyncLock [Lock]
            Try
                Dim msg = GetSingleDataWriteMessage(slaveAddress, startAddress, value)

                Call SendDataMethod(msg)

                For i As Integer = 0 To 999
                    If BytesToRead > 1 Then
                        Dim outRead(BytesToRead - 1) As Byte

                        Read(outRead, 0, outRead.Length)

                        If Not Check(msg, outRead) Then
                            Continue For
                        End If

                        Alarm = False
                        AlarmID = 0

                        Return True
                    End If

                    Threading.Thread.Sleep(1)
                Next

                Return False
            Catch ex As Exception

                Call Debug.WriteLine(ex.ToString())
                Call Debug.WriteLine("达到重连次数失败")

                Alarm = True
                AlarmID = slaveAddress
                Return False
            End Try
        End SyncLock
    End Function

    ''' <summary>
    ''' Same reply handling as WriteSingleCoil, for function 16.
    ''' </summary>
    Public Function WriteMultipleRegisters(slaveAddress As Byte, startAddress As UShort, data__1 As UShort()) As Boolean
        SyncLock [Lock]
            Try
                Dim msg = GetArrayDataWriteMessage(slaveAddress, startAddress, data__1)

                Call SendDataMethod(msg)

                For i As Integer = 0 To 999
                    If BytesToRead > 1 Then
                        Dim outRead(BytesToRead - 1) As Byte

                        Read(outRead, 0, outRead.Length)

                        If Not Check(msg, outRead) Then
                            Continue For
                        End If

                        Alarm = False
                        AlarmID = 0

                        Return True
                    End If

                    Threading.Thread.Sleep(1)
                Next

                Return False
            Catch ex As Exception

                Call Debug.WriteLine(ex.ToString())
                Call Debug.WriteLine("达到重连次数失败")

                Alarm = True
                AlarmID = slaveAddress
                Return False
            End Try
        End SyncLock
    End Function

#End Region

#Region "生成Modbus报文"

#Region "生成Read报文"

    Private Shared Function MessageGeneration(slaveStation As Byte, mode As ReadMode, startAdr As UShort, length As UShort) As Byte()
        ' Forwards to GetReadMessage; the overload chosen depends on whether mode is a ReadMode or
        ' a WriteMode.
        Return GetReadMessage(slaveStation, mode, startAdr, length)
    End Function

#End Region

#Region "生成write报文"

    ''' <summary>
    ''' Picks the builder from mode and converts value to the type that builder needs; a value of
    ''' the wrong type throws, and an unknown mode returns Nothing.
    ''' </summary>
    Private Shared Function MessageGeneration(slaveStation As Byte, mode As WriteMode, startAdr As UShort, value As Object) As Byte()
        Dim result As Byte()

        Select Case mode
            Case WriteMode.Write01
                result = GetSingleBoolWriteMessage(slaveStation, startAdr, CBool(value))
                Exit Select
            Case WriteMode.Write03
                result = GetSingleDataWriteMessage(slaveStation, startAdr, Convert.ToUInt16(value))
                Exit Select
            Case WriteMode.Write01s
                result = GetArrayBoolWriteMessage(slaveStation, startAdr, DirectCast(value, IEnumerable(Of Boolean)))
                Exit Select
            Case WriteMode.Write03s
                result = GetArrayDataWriteMessage(slaveStation, startAdr, DirectCast(value, IEnumerable(Of UShort)))
                Exit Select
            Case Else
                result = Nothing
                Exit Select
        End Select

        Return result
    End Function

#End Region

#End Region

#Region "获取生成的报文"
    ''' <summary>
    ''' 获取Read报文
    ''' </summary>
    Private Shared Function GetReadMessage(slaveStation As Byte, mode As ReadMode, startAdr As UShort, length As UShort) As Byte()
        ' Builds the 8-byte read request: address, function, start and count in big-endian, then
        ' CRC. Slave 1, function 3, start 0, count 1 gives 01 03 00 00 00 01 84 0A.
        Dim list As New List(Of Byte)()

        list.Add(slaveStation)
        list.Add(CByte(mode))

        Dim tempAdr = BitConverter.GetBytes(startAdr)
        Dim tempLen = BitConverter.GetBytes(length)

        ' Modbus sends 16-bit fields high byte first, so the little-endian bytes from BitConverter
        ' are swapped.
        If BitConverter.IsLittleEndian Then
            Array.Reverse(tempAdr)
            Array.Reverse(tempLen)
        End If

        list.AddRange(tempAdr)
        list.AddRange(tempLen)

        ' The CRC covers all six bytes added so far and is appended last.
        list.AddRange(CRC16(list))

        Return list.ToArray()
    End Function


    ''' <summary>
    ''' 获取单个写报文，功能码：0x05
    ''' </summary>
    Private Shared Function GetSingleBoolWriteMessage(slaveStation As Byte, startAdr As UShort, value As Boolean) As Byte()
        ' Builds the 8-byte function 5 frame: address, 05, start address in big-endian, value,
        ' CRC.
        Dim list As New List(Of Byte)()
        list.Add(slaveStation)
        list.Add(5)

        Dim temp = BitConverter.GetBytes(startAdr)
        If BitConverter.IsLittleEndian Then
            Array.Reverse(temp)
        End If

        list.Add(temp(0))
        list.Add(temp(1))

        ' True is sent as FF 00 and False as 00 00.
        list.Add(If(value, CByte(255), CByte(0)))
        list.Add(0)

        Return list.ToArray().Concat(CRC16(list)).ToArray()
    End Function

    ''' <summary>
    ''' 获取单个写报文，功能码：0x06
    ''' </summary>
    Private Shared Function GetSingleDataWriteMessage(slaveStation As Byte, startAdr As UShort, value As UShort) As Byte()
        ' Builds the function 6 frame; slave 2, address 1, value 258 gives 02 06 00 01 01 02
        ' followed by the CRC of those six bytes.
        Dim temp1 As Byte = slaveStation
        Dim temp2 As Byte = 6

        Dim temp3 = BitConverter.GetBytes(startAdr)
        Dim temp4 = BitConverter.GetBytes(value)

        If BitConverter.IsLittleEndian Then
            Array.Reverse(temp3)
            Array.Reverse(temp4)
        End If

        Dim bytes As Byte() = New Byte() {temp1, temp2}
        bytes = bytes.Concat(temp3.Concat(temp4).ToArray()).ToArray()

        Return bytes.Concat(CRC16(bytes)).ToArray()
    End Function

    ''' <summary>
    ''' 数组写入报文，功能码：0x0f
    ''' </summary>
    Private Shared Function GetArrayBoolWriteMessage(slaveStation As Byte, startAdr As UShort, value As IEnumerable(Of Boolean)) As Byte()
        ' Builds the function 15 frame: header, coil count, byte count, packed coil bytes, CRC.
        Dim list As New List(Of Byte)()

        list.Add(slaveStation)
        list.Add(15)

        Dim temp1 = BitConverter.GetBytes(startAdr)

        'write coils count
        Dim temp2 = BitConverter.GetBytes(Convert.ToInt16(value.Count()))

        If BitConverter.IsLittleEndian Then
            Array.Reverse(temp1)
            Array.Reverse(temp2)
        End If

        list.Add(temp1(0))
        list.Add(temp1(1))

        list.Add(temp2(0))
        list.Add(temp2(1))

        Dim list_byte As New List(Of Byte)()

        ' Walks the values 8 at a time; for 10 values, i = 0 takes 8, and i = 8 takes the
        ' remaining 2, giving 2 packed bytes.
        For i As Integer = 0 To value.Count() - 1 Step 8
            Dim tmp = value.Skip(i).Take(8).ToList()

            ' Take already returns fewer items at the end, so this re-take with Count Mod 8 yields
            ' the same short group; for 10 values it is 2 items either way.
            If tmp.Count <> 8 Then
                '后面不足8个bool的情况
                Dim last = value.Count() Mod 8
                tmp = value.Skip(i).Take(last).ToList()
            End If
            Dim m = GetBitArray(tmp)
            list_byte.Add(m)
        Next

        ' CByte throws OverflowException when more than 255 bytes are packed, which means more
        ' than 2040 coils.
        Dim lb As Byte = CByte(list_byte.Count)
        list.Add(lb)
        list.AddRange(list_byte)

        Return list.ToArray().Concat(CRC16(list)).ToArray()
    End Function


    ''' <summary>
    ''' 数组写入，指令码：0x10
    ''' </summary>
    Private Shared Function GetArrayDataWriteMessage(slaveStation As Byte, startAdr As UShort, value As IEnumerable(Of UShort)) As Byte()
        ' Builds the function 16 frame: header, register count, byte count, registers high byte
        ' first, CRC.
        Dim list As New List(Of Byte)()

        list.Add(slaveStation)
        list.Add(16)
        Dim temp1 = BitConverter.GetBytes(startAdr)

        Dim temp2 = BitConverter.GetBytes(Convert.ToInt16(value.Count()))

        If BitConverter.IsLittleEndian Then
            Array.Reverse(temp1)
            Array.Reverse(temp2)
        End If

        list.AddRange(temp1)
        list.AddRange(temp2)

        Dim listByte As New List(Of Byte)()

        For Each register As UShort In value
            Dim temp = BitConverter.GetBytes(register)
            If BitConverter.IsLittleEndian Then
                Array.Reverse(temp)
            End If

            listByte.AddRange(temp)
        Next

        ' Convert.ToByte throws OverflowException above 255 bytes, so 128 or more registers fail
        ' here.
        Dim byteCount As Byte = Convert.ToByte(listByte.Count)
        list.Add(byteCount)
        list.AddRange(listByte)

        Return list.ToArray().Concat(CRC16(list)).ToArray()

    End Function
#End Region

#Region "报文解析"

    ''' <summary>
    ''' Packs up to 8 booleans into one byte; the loop sets bit i for the i-th item enumerated, so
    ''' True, False, True gives 1 + 4 = 5.
    ''' </summary>
    Private Shared Function GetBitArray(data As IEnumerable(Of Boolean)) As Byte
        data.Reverse()
        Dim resultByte As Byte = 0
        Dim i As Integer = 0
        For Each b As Boolean In data
            If b Then
                resultByte = resultByte Or CByte(1 << i)
            End If
            i += 1
        Next
        Return resultByte
    End Function

    ''' <summary>
    ''' Skips address, function and byte count and passes the data bytes to BitArray, which expands
    ''' each byte from bit 0 upward. For 10 coils, 2 bytes give 16 bits, and the last 6 are padding.
    ''' </summary>
    Private Shared Function GetCoil(receiveMsg As Byte()) As BitArray

        Return New BitArray(receiveMsg.Skip(3).Take(Convert.ToInt32(receiveMsg(2))).ToArray())
    End Function

    ''' <summary>
    ''' Reads byte 2 as the data length and converts each big-endian pair after it; a byte count of
    ''' 4 runs i = 3 and 5, giving two registers.
    ''' </summary>
    Private Shared Function GetRegister(receiveMsg As Byte()) As List(Of UInt16)
        Dim list As New List(Of UInt16)()

        Dim readCount = Convert.ToInt32(receiveMsg(2))
        Dim counter As Integer = 0

        For i = 3 To readCount + 2 Step 2
            counter += 1
            ' Swapping the pair lets the little-endian BitConverter rebuild the value, so bytes 01
            ' 02 become 258.
            Dim temp As Byte() = New Byte() {receiveMsg(i + 1), receiveMsg(i)}
            list.Add(BitConverter.ToUInt16(temp, 0))
        Next

        Return list
    End Function

#End Region

#Region "校验算法"

    ''' <summary>
    ''' CRC校验
    ''' </summary>
    Public Shared Function CRC16(data As Byte()) As Byte()
        Dim l As Integer = data.Length
        Dim returnValue As Byte()
        If l > 0 Then
            Dim returnTemp As UInt16 = &HFFFF
            For i As Integer = 0 To l - 1
                returnTemp = CUShort(returnTemp Xor data(i))
                For j As Integer = 0 To 7
                    returnTemp = If((returnTemp And 1) <> 0, CUShort((returnTemp >> 1) Xor &HA001), CUShort(returnTemp >> 1))
                Next
            Next
            Dim temp1 As Byte = CByte((returnTemp And &HFF00) >> 8)
            Dim temp2 As Byte = CByte(returnTemp And &HFF)

            ' On a little-endian host the low byte comes first, which is the order the frame
            ' builders append.
            If BitConverter.IsLittleEndian Then
                returnValue = New Byte() {temp2, temp1}
            Else
                returnValue = New Byte() {temp1, temp2}
            End If
        Else
            ' An empty input returns two zero bytes rather than the CRC of nothing.
            returnValue = New Byte(1) {}
        End If

        Return returnValue
    End Function

    ''' <summary>
    ''' CRC校验
    ''' </summary>
    Public Shared Function CRC16(data As List(Of Byte)) As Byte()
        Dim l As Integer = data.Count
        Dim returnValue As Byte()
        If l > 0 Then
            Dim returnTemp As UInt16 = &HFFFF
            For i As Integer = 0 To l - 1
                returnTemp = CUShort(returnTemp Xor data(i))
                For j As Integer = 0 To 7
                    returnTemp = If((returnTemp And 1) <> 0, CUShort((returnTemp >> 1) Xor &HA001), CUShort(returnTemp >> 1))
                Next
            Next
            Dim temp1 As Byte = CByte((returnTemp And &HFF00) >> 8)
            Dim temp2 As Byte = CByte(returnTemp And &HFF)

            If BitConverter.IsLittleEndian Then
                returnValue = New Byte() {temp2, temp1}
            Else
                returnValue = New Byte() {temp1, temp2}
            End If
        Else
            returnValue = New Byte(1) {}
        End If

        Return returnValue
    End Function

#End Region

End Class
