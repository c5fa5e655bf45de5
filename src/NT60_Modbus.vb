' Drives one or more Modbus RTU slave stations over this serial port, reading and writing holding
' registers whose addresses come from the Addr enum. Every register call takes the shared Lock, so
' only one request and reply is ever on the wire. The caller builds the object, opens the port and
' calls Run. A worker timer then polls every NtAxis in Axis on each tick. The motion helpers
' (Vmove, PMove, LineMove, JOG, DotMove) turn axis requests into NtAxis property writes plus one
' mode-control register write per axis, and mark the axis busy. They expect the polling loop to
' refresh position and status so that completion checks such as PositionQE see fresh values.
Imports System.ComponentModel
Imports System.IO.Ports

<ToolboxBitmap(GetType(System.IO.Ports.SerialPort))>
Public Class NT60_Modbus
    Inherits System.IO.Ports.SerialPort
    ''' <summary>
    ''' Win32 millisecond tick counter, used by JOG to time how long a jog button has been held.
    ''' </summary>
    Declare Function GetTickCount Lib "kernel32" Alias "GetTickCount" () As Integer
#Region "100%CPLC轴"
    ''' <summary>
    ''' Axes polled by the worker tick in list order; it must be non-Nothing, which the constructor
    ''' ensures, because the tick reads Count without a null check.
    ''' </summary>
    Public Axis As List(Of NtAxis)
#End Region
#Region "扩展"
    ''' <summary>
    ''' Sets up "COM&lt;n&gt;" at 115200 baud, 8 data bits, no parity, 1 stop bit and 1000 ms
    ''' read/write timeouts, but does not open the port, so every register call returns False until
    ''' the caller opens it. For example, New(3) targets "COM3".
    ''' </summary>
    Public Sub New(Com As Integer)
        MyBase.PortName = "COM" & Com.ToString
        MyBase.BaudRate = 115200
        MyBase.DataBits = 8
        MyBase.Parity = Parity.None
        MyBase.StopBits = StopBits.One
        MyBase.ReadTimeout = 1000
        MyBase.WriteTimeout = 1000
        ' RTU master built over this same SerialPort instance, so each Modbus transaction uses the
        ' port settings above.
        Master = Modbus.Device.ModbusSerialMaster.CreateRtu(Me)
        WorkTh = New PLC_Timer("WorkTh", 1)
        Axis = New List(Of NtAxis)
    End Sub
    Public Master As Modbus.Device.ModbusSerialMaster
    ''' <summary>
    ''' Runs on each worker tick: for every registered axis it refreshes the axis through ReadBase,
    ''' then ends a homing cycle once the axis reports MyHome_OK or has lost Servo_On.
    ''' </summary>
    Private Sub WorkTh_Tick(Name As String, Interval As Integer) Handles WorkTh.Tick
        If Axis.Count > 0 Then
            For i As Integer = 0 To Axis.Count - 1
                Axis(i).ReadBase()
                If Axis(i).Homeing Then
                    ' The flags are checked only after ReadBase, so the decision uses this tick's
                    ' data; with Servo_On False the Homeing flag is cleared even if homing never
                    ' completed.
                    If Axis(i).MyHome_OK Or (Not Axis(i).Servo_On) Then
                        Axis(i).Homeing = False
                    End If
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' True while the polling worker is alive; it says nothing about whether the serial port is
    ''' open.
    ''' </summary>
    Public ReadOnly Property Runing As Boolean
        Get
            Return WorkTh.IsAlive
        End Get
    End Property
    Private WithEvents WorkTh As PLC_Timer
    ''' <summary>
    ''' Starts the polling worker and returns True only when this call actually started it; if it is
    ''' already alive, or Start throws (the exception is shown in a message box), it returns False.
    ''' </summary>
    Public Function Run() As Boolean
        Try
            If Not WorkTh.IsAlive Then
                WorkTh.Start()
                Return True
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Stops the worker and then closes the port, in that order so the tick does not keep polling a
    ''' closed port; if the worker is not alive, the port is left as it is.
    ''' </summary>
    Public Sub [Stop]()
        If WorkTh.IsAlive Then
            WorkTh.Stop()
            MyBase.Close()
        End If
    End Sub
    ''' <summary>
    ''' True when the axis is within MinPosDeviation of stored point RunNum; with BusyEN False (the
    ''' default) Busy is ignored, and with BusyEN True the axis must also not be Busy. Example:
    ''' Position 10.0005, point 10, deviation 0.001 gives 0.0005 &lt; 0.001, so True.
    ''' </summary>
    Public Shared Function PositionQE(Axis As NtAxis, RunNum As UInt16, Optional BusyEN As Boolean = False) As Boolean
        Return Math.Abs(Axis.Position - Axis.DotPosition(RunNum)) < Axis.MinPosDeviation And (Not Axis.Busy Or Not BusyEN)
    End Function
    Public Shared Function PositionQE(Axis As NtAxis, Position As Double, Optional BusyEN As Boolean = False) As Boolean
        Return Math.Abs(Axis.Position - Position) < Axis.MinPosDeviation And (Not Axis.Busy Or Not BusyEN)
    End Function
    ''' <summary>
    ''' The comparison is strict, so two positions exactly MinPosDeviation apart count as not equal;
    ''' e.g. 5.0 and 5.001 with the default 0.001 return False.
    ''' </summary>
    Public Shared Function PositionQE(Position1 As Double, Position2 As Double, Optional MinPosDeviation As Double = 0.001) As Boolean
        Return Math.Abs(Position1 - Position2) < MinPosDeviation
    End Function


#End Region
#Region "NoEvent"
    ''' <summary>
    ''' Shared by every read and write, so requests from the worker tick and from UI or motion calls
    ''' never interleave on the single RTU line.
    ''' </summary>
    Private ReadOnly Lock As New Object
    ''' <summary>
    ''' Reads numberOfPoints holding registers from one station into result; result is replaced only
    ''' on success and left unchanged when the port is closed or the reply length differs.
    ''' Exceptions from the master are not caught here and reach the caller.
    ''' </summary>
    Public Function GetData(StationID As Byte, startAddress As UInt16, numberOfPoints As UInt16, ByRef result As UInt16()) As Boolean
        If Not (MyBase.IsOpen) Then Return False
        SyncLock Lock
            Dim data = Master.ReadHoldingRegisters(StationID, startAddress, numberOfPoints)
            ' The 1 ms pause stays inside the lock, so the next request on the line always starts
            ' at least 1 ms after this reply.
            Threading.Thread.Sleep(1)
            If data.Count = numberOfPoints Then
                result = data
                Return True
            End If
            Return False
        End SyncLock
    End Function
    ''' <summary>
    ''' Wraps one 16-bit alarm register so single flags can be tested by their AlarmCodeBit number.
    ''' </summary>
    Public Structure AlarmType
        Public Code As BaseStructure.Bit16_Base
        Public Function GetBit(No As AlarmCodeBit) As Boolean
            Return Code.B(No)
        End Function
    End Structure

    ''' <summary>
    ''' All the single-register getters below follow this pattern: check that the port is open, read
    ''' under the lock, pause 1 ms, and copy the word only when exactly one came back. Exceptions
    ''' propagate.
    ''' </summary>
    Public Function GetAlarmCode(StationID As Byte, ByRef result As AlarmType) As Boolean
        If Not (MyBase.IsOpen) Then Return False
        SyncLock Lock
            Dim data = Master.ReadHoldingRegisters(StationID, Addr.R_AlarmCode, 1)
            Threading.Thread.Sleep(1)
            If data.Length = 1 Then
                result.Code.U = data(0)
                Return True
            End If
            Return False
        End SyncLock
    End Function

    Public Structure StatusType
        Public Code As BaseStructure.Bit16_Base
        Public Function GetBit(No As StatusCodeBit) As Boolean
            Return Code.B(No)
        End Function
    End Structure
    Public Function GetStatusCode(StationID As Byte, ByRef result As StatusType) As Boolean
        If Not (MyBase.IsOpen) Then Return False
        SyncLock Lock
            Dim data = Master.ReadHoldingRegisters(StationID, Addr.R_StatusCode, 1)
            Threading.Thread.Sleep(1)
            If data.Length = 1 Then
                result.Code.U = data(0)
                Return True
            End If
            Return False
        End SyncLock
    End Function

    ''' <summary>
    ''' One wrapper serves both the input and the output register, because both are tested with the
    ''' same IoBit numbers.
    ''' </summary>
    Public Structure IoType
        Public Code As BaseStructure.Bit16_Base
        Public Function GetBit(No As IoBit) As Boolean
            Return Code.B(No)
        End Function
    End Structure

    Public Function GetInput(StationID As Byte, ByRef result As IoType) As Boolean
        If Not (MyBase.IsOpen) Then Return False
        SyncLock Lock
            Dim data = Master.ReadHoldingRegisters(StationID, Addr.R_Input, 1)
            Threading.Thread.Sleep(1)
            If data.Length = 1 Then
                result.Code.U = data(0)
                Return True
            End If
            Return False
        End SyncLock
    End Function
    Public Function GetOutput(StationID As Byte, ByRef result As IoType) As Boolean
        If Not (MyBase.IsOpen) Then Return False
        SyncLock Lock
            Dim data = Master.ReadHoldingRegisters(StationID, Addr.R_Output, 1)
            Threading.Thread.Sleep(1)
            If data.Length = 1 Then
                result.Code.U = data(0)
                Return True
            End If
            Return False
        End SyncLock
    End Function

    ''' <summary>
    ''' Position spans two consecutive registers starting at R_Position_2W; the words are stored
    ''' into the 32-bit union in reply order, U(0) then U(1), and the caller reads the combined
    ''' value from that union.
    ''' </summary>
    Public Function GetPosition(StationID As Byte, ByRef result As BaseStructure.Bit32_Base) As Boolean
        If Not (MyBase.IsOpen) Then Return False
        SyncLock Lock
            Dim data = Master.ReadHoldingRegisters(StationID, Addr.R_Position_2W, 2)
            Threading.Thread.Sleep(1)
            If data.Length = 2 Then
                result.U(0) = data(0)
                result.U(1) = data(1)
                Return True
            End If
            Return False
        End SyncLock
    End Function

    Public Function GetExtPosition(StationID As Byte, ByRef result As BaseStructure.Bit32_Base) As Boolean
        If Not (MyBase.IsOpen) Then Return False
        SyncLock Lock
            Dim data = Master.ReadHoldingRegisters(StationID, Addr.R_ExternalPulse_2W, 2)
            Threading.Thread.Sleep(1)
            If data.Length = 2 Then
                result.U(0) = data(0)
                result.U(1) = data(1)
                Return True
            End If
            Return False
        End SyncLock
    End Function


    Public Function GetSpeed(StationID As Byte, ByRef result As BaseStructure.Bit16_Base) As Boolean
        If Not (MyBase.IsOpen) Then Return False
        SyncLock Lock
            Dim data = Master.ReadHoldingRegisters(StationID, Addr.R_SpeedRPM, 1)
            Threading.Thread.Sleep(1)
            If data.Length = 1 Then
                result.U = data(0)
                Return True
            End If
            Return False
        End SyncLock
    End Function
    Public Function GetBusVoltage(StationID As Byte, ByRef result As BaseStructure.Bit16_Base) As Boolean
        If Not (MyBase.IsOpen) Then Return False
        SyncLock Lock
            Dim data = Master.ReadHoldingRegisters(StationID, Addr.R_BusVoltage, 1)
            Threading.Thread.Sleep(1)
            If data.Length = 1 Then
                result.U = data(0)
                Return True
            End If
            Return False
        End SyncLock
    End Function

    ''' <summary>
    ''' Two-word read like GetPosition, from R_TrackingErr_2W and the register after it.
    ''' </summary>
    Public Function GetTrackingErr(StationID As Byte, ByRef result As BaseStructure.Bit32_Base) As Boolean
        If Not (MyBase.IsOpen) Then Return False
        SyncLock Lock
            Dim data = Master.ReadHoldingRegisters(StationID, Addr.R_TrackingErr_2W, 2)
            Threading.Thread.Sleep(1)
            If data.Length = 2 Then
                result.U(0) = data(0)
                result.U(1) = data(1)
                Return True
            End If
            Return False
        End SyncLock
    End Function

    Public Function GetEncoder(StationID As Byte, ByRef result As BaseStructure.Bit16_Base) As Boolean
        If Not (MyBase.IsOpen) Then Return False
        SyncLock Lock
            Dim data = Master.ReadHoldingRegisters(StationID, Addr.R_Encoder, 1)
            Threading.Thread.Sleep(1)
            If data.Length = 1 Then
                result.U = data(0)
                Return True
            End If
            Return False
        End SyncLock
    End Function
    Public Enum Dir As Int16
        CW
        CCW
    End Enum
    ''' <summary>
    ''' The raw word is read back through the union's S view and converted to Dir, so 0 gives CW and
    ''' 1 gives CCW; a value with no Dir member still converts without error.
    ''' </summary>
    Public Function GetMotorDir(StationID As Byte, ByRef result As Dir) As Boolean
        If Not (MyBase.IsOpen) Then Return False
        SyncLock Lock
            Dim data = Master.ReadHoldingRegisters(StationID, Addr.RW_MotorDir, 1)
            Threading.Thread.Sleep(1)
            If data.Length = 1 Then
                Dim raw As New BaseStructure.Bit16_Base
                raw.U = data(0)
                result = raw.S
                Return True
            End If
            Return False
        End SyncLock
    End Function
    Public Function GetMotorSubdivide(StationID As Byte, ByRef result As BaseStructure.Bit16_Base) As Boolean
        If Not (MyBase.IsOpen) Then Return False
        SyncLock Lock
            Dim data = Master.ReadHoldingRegisters(StationID, Addr.RW_MotorSubdivide, 1)
            Threading.Thread.Sleep(1)
            If data.Length = 1 Then
                result.U = data(0)
                Return True
            End If
            Return False
        End SyncLock
    End Function
    Public Enum Home_Mode As Int16
        Home_F
        Home_R
        Fwd_LS
        Rev_LS
        Machine_F
        Machine_R
    End Enum
    ''' <summary>
    ''' Same conversion as GetMotorDir; a register value of 0 to 5 maps onto Home_F through
    ''' Machine_R in declaration order.
    ''' </summary>
    Public Function GetHomeMode(StationID As Byte, ByRef result As Home_Mode) As Boolean
        If Not (MyBase.IsOpen) Then Return False
        SyncLock Lock
            Dim data = Master.ReadHoldingRegisters(StationID, Addr.RW_HomeMode, 1)
            Threading.Thread.Sleep(1)
            If data.Length = 1 Then
                Dim raw As New BaseStructure.Bit16_Base
                raw.U = data(0)
                result = raw.S
                Return True
            End If
            Return False
        End SyncLock
    End Function
    Public Function GetHomeHighVel(StationID As Byte, ByRef result As BaseStructure.Bit16_Base) As Boolean
        If Not (MyBase.IsOpen) Then Return False
        SyncLock Lock
            Dim data = Master.ReadHoldingRegisters(StationID, Addr.RW_HomeHighVel, 1)
            Threading.Thread.Sleep(1)
            If data.Length = 1 Then
                result.U = data(0)
                Return True
            End If
            Return False
        End SyncLock
    End Function
    Public Function GetHomeSolwVel(StationID As Byte, ByRef result As BaseStructure.Bit16_Base) As Boolean
        If Not (MyBase.IsOpen) Then Return False
        SyncLock Lock
            Dim data = Master.ReadHoldingRegisters(StationID, Addr.RW_HomeSolwVel, 1)
            Threading.Thread.Sleep(1)
            If data.Length = 1 Then
                result.U = data(0)
                Return True
            End If
            Return False
        End SyncLock
    End Function
    Public Function GetHomeAccDec(StationID As Byte, ByRef result As BaseStructure.Bit16_Base) As Boolean
        If Not (MyBase.IsOpen) Then Return False
        SyncLock Lock
            Dim data = Master.ReadHoldingRegisters(StationID, Addr.RW_HomeAccDec, 1)
            Threading.Thread.Sleep(1)
            If data.Length = 1 Then
                result.U = data(0)
                Return True
            End If
            Return False
        End SyncLock
    End Function
    ''' <summary>
    ''' Joins the two words at RW_HomeOffset_2W through Bit32_Base and returns its L view as a plain
    ''' Integer, the reverse of SetHomeOffset.
    ''' </summary>
    Public Function GetHomeOffset(StationID As Byte, ByRef result As Integer) As Boolean
        If Not (MyBase.IsOpen) Then Return False
        SyncLock Lock
            Dim data = Master.ReadHoldingRegisters(StationID, Addr.RW_HomeOffset_2W, 2)
            Threading.Thread.Sleep(1)
            If data.Length = 2 Then
                Dim raw As New BaseStructure.Bit32_Base
                raw.U(0) = data(0)
                raw.U(1) = data(1)
                result = raw.L
                Return True
            End If
            Return False
        End SyncLock
    End Function
    Public Function GetDotMoveSpeed(StationID As Byte, ByRef result As BaseStructure.Bit16_Base) As Boolean
        If Not (MyBase.IsOpen) Then Return False
        SyncLock Lock
            Dim data = Master.ReadHoldingRegisters(StationID, Addr.RW_DotMoveSpeed, 1)
            Threading.Thread.Sleep(1)
            If data.Length = 1 Then
                result.U = data(0)
                Return True
            End If
            Return False
        End SyncLock
    End Function
    Public Function GetDotMoveAcc(StationID As Byte, ByRef result As BaseStructure.Bit16_Base) As Boolean
        If Not (MyBase.IsOpen) Then Return False
        SyncLock Lock
            Dim data = Master.ReadHoldingRegisters(StationID, Addr.RW_DotMoveAcc, 1)
            Threading.Thread.Sleep(1)
            If data.Length = 1 Then
                result.U = data(0)
                Return True
            End If
            Return False
        End SyncLock
    End Function
    Public Function GetDotMoveDec(StationID As Byte, ByRef result As BaseStructure.Bit16_Base) As Boolean
        If Not (MyBase.IsOpen) Then Return False
        SyncLock Lock
            Dim data = Master.ReadHoldingRegisters(StationID, Addr.RW_DotMoveDec, 1)
            Threading.Thread.Sleep(1)
            If data.Length = 1 Then
                result.U = data(0)
                Return True
            End If
            Return False
        End SyncLock
    End Function

    Public Function GetJogSpeed(StationID As Byte, ByRef result As BaseStructure.Bit16_Base) As Boolean
        If Not (MyBase.IsOpen) Then Return False
        SyncLock Lock
            Dim data = Master.ReadHoldingRegisters(StationID, Addr.RW_JogSpeed, 1)
            Threading.Thread.Sleep(1)
            If data.Length = 1 Then
                result.U = data(0)
                Return True
            End If
            Return False
        End SyncLock
    End Function
    Public Function GetJogAcc(StationID As Byte, ByRef result As BaseStructure.Bit16_Base) As Boolean
        If Not (MyBase.IsOpen) Then Return False
        SyncLock Lock
            Dim data = Master.ReadHoldingRegisters(StationID, Addr.RW_JogAcc, 1)
            Threading.Thread.Sleep(1)
            If data.Length = 1 Then
                result.U = data(0)
                Return True
            End If
            Return False
        End SyncLock
    End Function
    Public Function GetJogDec(StationID As Byte, ByRef result As BaseStructure.Bit16_Base) As Boolean
        If Not (MyBase.IsOpen) Then Return False
        SyncLock Lock
            Dim data = Master.ReadHoldingRegisters(StationID, Addr.RW_JogDec, 1)
            Threading.Thread.Sleep(1)
            If data.Length = 1 Then
                result.U = data(0)
                Return True
            End If
            Return False
        End SyncLock
    End Function
#End Region
#Region "写缺省关"
    ''' <summary>
    ''' Writes to RW_In1Set + InNo, so InNo 0 gives register 60 and 5 gives 65 (RW_In6Set). No range
    ''' check is made: InNo 6 gives 66, which Addr names RW_Out1Set.
    ''' </summary>
    Public Function SetInput(StationID As Byte, InNo As Int16, value As Int16) As Boolean
        If Not (MyBase.IsOpen) Then Return False
        SyncLock Lock
            Try
                Master.WriteSingleRegister(StationID, Addr.RW_In1Set + InNo, value)
                Threading.Thread.Sleep(1)
                Return True
            Catch ex As Exception
                Return False
            End Try
        End SyncLock
    End Function
    ''' <summary>
    ''' Writes the fixed value 4 to RW_HomeEnableMode. Unlike the reads, every write here catches
    ''' master exceptions and returns False instead.
    ''' </summary>
    Public Function Home(StationID As Byte) As Boolean
        If Not (MyBase.IsOpen) Then Return False
        SyncLock Lock
            Try
                Master.WriteSingleRegister(StationID, Addr.RW_HomeEnableMode, 4)
                Threading.Thread.Sleep(1)
                Return True
            Catch ex As Exception
                Return False
            End Try
        End SyncLock
    End Function
#End Region
#Region "写值关"
    ''' <summary>
    ''' Only values from 10 to 1000 are sent; anything else returns False without any bus traffic,
    ''' although the lock has already been taken. SetDotDec applies the same range.
    ''' </summary>
    Public Function SetDotAcc(StationID As Byte, value As Int16) As Boolean
        If Not (MyBase.IsOpen) Then Return False
        SyncLock Lock
            Dim V As New BaseStructure.Bit16_Base
            Select Case value
                Case 10 To 1000
                    Try
                        V.S = value
                        Master.WriteSingleRegister(StationID, Addr.RW_DotMoveAcc, V.U)
                        Threading.Thread.Sleep(1)
                        Return True
                    Catch ex As Exception
                        Return False
                    End Try
                Case Else : Return False
            End Select
        End SyncLock
    End Function
    Public Function SetDotDec(StationID As Byte, value As Int16) As Boolean
        If Not (MyBase.IsOpen) Then Return False
        SyncLock Lock
            Dim V As New BaseStructure.Bit16_Base
            Select Case value
                Case 10 To 1000
                    Try
                        V.S = value
                        Master.WriteSingleRegister(StationID, Addr.RW_DotMoveDec, V.U)
                        Threading.Thread.Sleep(1)
                        Return True
                    Catch ex As Exception
                        Return False
                    End Try
                Case Else : Return False
            End Select
        End SyncLock
    End Function
    ''' <summary>
    ''' Accepts 1 to 3000; SetDotSpeed(id, 0) returns False and writes nothing.
    ''' </summary>
    Public Function SetDotSpeed(StationID As Byte, value As Int16) As Boolean
        If Not (MyBase.IsOpen) Then Return False
        SyncLock Lock
            Dim V As New BaseStructure.Bit16_Base
            Select Case value
                Case 1 To 3000
                    Try
                        V.S = value
                        Master.WriteSingleRegister(StationID, Addr.RW_DotMoveSpeed, V.U)
                        Threading.Thread.Sleep(1)
                        Return True
                    Catch ex As Exception
                        Return False
                    End Try
                Case Else : Return False
            End Select
        End SyncLock
    End Function
    ''' <summary>
    ''' The point target is 32 bits wide, so it is split into two words through Bit32_Base and sent
    ''' in one multi-register write to RW_DotPosition and the register after it.
    ''' </summary>
    Public Function SetDotPosition(StationID As Byte, value As Integer) As Boolean
        If Not (MyBase.IsOpen) Then Return False
        SyncLock Lock
            Dim V(1) As UInt16
            Select Case value
                ' Both ends are inclusive: 16777216 is written, but 16777217 or -16777217 returns
                ' False.
                Case -16777216 To 16777216
                    Dim raw As New BaseStructure.Bit32_Base
                    raw.L = value
                    V(0) = raw.U(0)
                    V(1) = raw.U(1)
                    Try
                        Master.WriteMultipleRegisters(StationID, Addr.RW_DotPosition, V)
                        Threading.Thread.Sleep(1)
                        Return True
                    Catch ex As Exception
                        Return False
                    End Try
                Case Else : Return False
            End Select
        End SyncLock
    End Function
    ''' <summary>
    ''' Only numeric mode values 0 and 1 are written; any other Posi_Mode value returns False.
    ''' </summary>
    Public Function SetIntPulseRunMode(StationID As Byte, value As Posi_Mode) As Boolean
        If Not (MyBase.IsOpen) Then Return False
        SyncLock Lock
            Dim V As New BaseStructure.Bit16_Base
            Select Case value
                Case 0 To 1
                    Try
                        V.S = value
                        Master.WriteSingleRegister(StationID, Addr.RW_IntPulseRunMode, V.U)
                        Threading.Thread.Sleep(1)
                        Return True
                    Catch ex As Exception
                        Return False
                    End Try
                Case Else : Return False
            End Select
        End SyncLock
    End Function

    ''' <summary>
    ''' Accepts Wait (0) through Stop (6). This register is the one every motion helper below writes
    ''' last to start or stop movement on a station.
    ''' </summary>
    Public Function SetIntModeControl(StationID As Byte, value As IntModeControlType) As Boolean
        If Not (MyBase.IsOpen) Then Return False
        SyncLock Lock
            Dim V As New BaseStructure.Bit16_Base
            Select Case value
                Case IntModeControlType.Wait To IntModeControlType.Stop
                    Try
                        V.S = value
                        Master.WriteSingleRegister(StationID, Addr.RW_IntModeControl, V.U)
                        Threading.Thread.Sleep(1)
                        Return True
                    Catch ex As Exception
                        Return False
                    End Try
                Case Else : Return False
            End Select
        End SyncLock
    End Function

    Public Function SetMotorDir(StationID As Byte, value As Int16) As Boolean
        If Not (MyBase.IsOpen) Then Return False
        SyncLock Lock
            Dim V As New BaseStructure.Bit16_Base
            Select Case value
                Case 0 To 1
                    Try
                        V.S = value
                        Master.WriteSingleRegister(StationID, Addr.RW_MotorDir, V.U)
                        Threading.Thread.Sleep(1)
                        Return True
                    Catch ex As Exception
                        Return False
                    End Try
                Case Else : Return False
            End Select
        End SyncLock
    End Function
    ''' <summary>
    ''' From here on the setters write any Int16 without a range check; the signed value is placed
    ''' in the union's S view and its U view is what goes on the wire.
    ''' </summary>
    Public Function SetMotorSubdivide(StationID As Byte, value As Int16) As Boolean
        If Not (MyBase.IsOpen) Then Return False
        SyncLock Lock
            Dim V As New BaseStructure.Bit16_Base
            Try
                V.S = value
                Master.WriteSingleRegister(StationID, Addr.RW_MotorSubdivide, V.U)
                Threading.Thread.Sleep(1)
                Return True
            Catch ex As Exception
                Return False
            End Try
        End SyncLock
    End Function
    Public Function SetHomeMode(StationID As Byte, value As Home_Mode) As Boolean
        If Not (MyBase.IsOpen) Then Return False
        SyncLock Lock
            Dim V As New BaseStructure.Bit16_Base
            Try
                V.S = value
                Master.WriteSingleRegister(StationID, Addr.RW_HomeMode, V.U)
                Threading.Thread.Sleep(1)
                Return True
            Catch ex As Exception
                Return False
            End Try
        End SyncLock
    End Function
    Public Function SetHomeHighVel(StationID As Byte, value As Int16) As Boolean
        If Not (MyBase.IsOpen) Then Return False
        SyncLock Lock
            Dim V As New BaseStructure.Bit16_Base
            Try
                V.S = value
                Master.WriteSingleRegister(StationID, Addr.RW_HomeHighVel, V.U)
                Threading.Thread.Sleep(1)
                Return True
            Catch ex As Exception
                Return False
            End Try
        End SyncLock
    End Function
    Public Function SetHomeSolwVel(StationID As Byte, value As Int16) As Boolean
        If Not (MyBase.IsOpen) Then Return False
        SyncLock Lock
            Dim V As New BaseStructure.Bit16_Base
            Try
                V.S = value
                Master.WriteSingleRegister(StationID, Addr.RW_HomeSolwVel, V.U)
                Threading.Thread.Sleep(1)
                Return True
            Catch ex As Exception
                Return False
            End Try
        End SyncLock
    End Function
    Public Function SetHomeAccDec(StationID As Byte, value As Int16) As Boolean
        If Not (MyBase.IsOpen) Then Return False
        SyncLock Lock
            Dim V As New BaseStructure.Bit16_Base
            Try
                V.S = value
                Master.WriteSingleRegister(StationID, Addr.RW_HomeAccDec, V.U)
                Threading.Thread.Sleep(1)
                Return True
            Catch ex As Exception
                Return False
            End Try
        End SyncLock
    End Function
    ''' <summary>
    ''' Two-word counterpart of GetHomeOffset: the Integer is stored in L and sent as U(0), U(1) to
    ''' RW_HomeOffset_2W.
    ''' </summary>
    Public Function SetHomeOffset(StationID As Byte, value As Integer) As Boolean
        If Not (MyBase.IsOpen) Then Return False
        SyncLock Lock
            Dim V(1) As UInt16
            Dim raw As New BaseStructure.Bit32_Base
            raw.L = value
            V(0) = raw.U(0)
            V(1) = raw.U(1)
            Try
                Master.WriteMultipleRegisters(StationID, Addr.RW_HomeOffset_2W, V)
                Threading.Thread.Sleep(1)
                Return True
            Catch ex As Exception
                Return False
            End Try

        End SyncLock
    End Function
    ''' <summary>
    ''' Writes RW_JogSpeed, the same register GetJogSpeed reads.
    ''' </summary>
    Public Function SetJogVel(StationID As Byte, value As Int16) As Boolean
        If Not (MyBase.IsOpen) Then Return False
        SyncLock Lock
            Dim V As New BaseStructure.Bit16_Base
            Try
                V.S = value
                Master.WriteSingleRegister(StationID, Addr.RW_JogSpeed, V.U)
                Threading.Thread.Sleep(1)
                Return True
            Catch ex As Exception
                Return False
            End Try
        End SyncLock
    End Function
    Public Function SetJogAcc(StationID As Byte, value As Int16) As Boolean
        If Not (MyBase.IsOpen) Then Return False
        SyncLock Lock
            Dim V As New BaseStructure.Bit16_Base
            Try
                V.S = value
                Master.WriteSingleRegister(StationID, Addr.RW_JogAcc, V.U)
                Threading.Thread.Sleep(1)
                Return True
            Catch ex As Exception
                Return False
            End Try
        End SyncLock
    End Function
    Public Function SetJogDec(StationID As Byte, value As Int16) As Boolean
        If Not (MyBase.IsOpen) Then Return False
        SyncLock Lock
            Dim V As New BaseStructure.Bit16_Base
            Try
                V.S = value
                Master.WriteSingleRegister(StationID, Addr.RW_JogDec, V.U)
                Threading.Thread.Sleep(1)
                Return True
            Catch ex As Exception
                Return False
            End Try
        End SyncLock
    End Function
    ''' <summary>
    ''' Writes 1 to W_SaveParameter; other setters only change the registers, and this call is a
    ''' separate step.
    ''' </summary>
    Public Function SaveParameter(StationID As Byte) As Boolean
        If Not (MyBase.IsOpen) Then Return False
        SyncLock Lock
            Try
                Master.WriteSingleRegister(StationID, Addr.W_SaveParameter, 1)
                Threading.Thread.Sleep(1)
                Return True
            Catch ex As Exception
                Return False
            End Try
        End SyncLock
    End Function
#End Region

#Region "项目化功能代码区"
    ''' <summary>
    ''' Starts continuous velocity motion. Acc, Dec and Vel overwrite the axis's jog settings only
    ''' when they are positive, so passing 0 keeps the current value. Vel is capped at MaxVel, e.g.
    ''' Vel 500 with MaxVel 300 sets JogSpeed to 300. Returns False only when the servo is off.
    ''' </summary>
    Public Function Vmove(Axis As NtAxis, Dir As NtAxis.Dir, Vel As Double, Acc As Double, Dec As Double) As Boolean
        If Not Axis.Servo_On Then Return False
        If Acc > 0 Then
            Axis.JOGAcc = Acc
        End If
        If Dec > 0 Then
            Axis.JOGDec = Dec
        End If
        If Vel > 0 Then
            If Vel > Axis.MaxVel Then
                Axis.JogSpeed = Axis.MaxVel
            Else
                Axis.JogSpeed = Vel
            End If
        End If
        ' CW sends Fwd_Vel and CCW sends Rev_Vel; any other Dir value sends nothing, yet the axis
        ' is still marked busy and True is returned.
        Select Case Dir
            Case NtAxis.Dir.CW
                SetIntModeControl(Axis.StationID, IntModeControlType.Fwd_Vel)
            Case NtAxis.Dir.CCW
                SetIntModeControl(Axis.StationID, IntModeControlType.Rev_Vel)
        End Select
        ' Marked busy right after the command, so callers such as DotMove do not issue a second
        ' move before completion is detected.
        Axis._AxisBusy = True
        Return True
    End Function
    ''' <summary>
    ''' Single-axis point move; positive Vel and Acc update the axis, Vel is capped at MaxVel, and
    ''' the returned True means only that the command was issued. Arrival is not awaited.
    ''' </summary>
    Public Function PMove(Axis As NtAxis, TargetPos As Double, Vel As Double, Acc As Double, RunMode As Posi_Mode) As Boolean
        If Not Axis.Servo_On Then Return False
        If Acc > 0 Then
            Axis.Acc = Acc
        End If
        ' Acc is also used for deceleration, so both ramps are set to the same value.
        If Acc > 0 Then
            Axis.Dec = Acc
        End If
        If Vel > 0 Then
            If Vel > Axis.MaxVel Then
                Axis.Vel = Axis.MaxVel
            Else
                Axis.Vel = Vel
            End If
        End If
        Axis.IntPulseRunMode = RunMode
        ' In 绝对 mode TargetPos is a coordinate clamped into MinPos..MaxPos, so with MaxPos 200 a
        ' target of 250 moves to 200 instead of failing.
        Select Case RunMode
            Case Posi_Mode.绝对
                Select Case True
                    Case TargetPos > Axis.MaxPos
                        Axis.RunPosition = Axis.MaxPos
                    Case TargetPos < Axis.MinPos
                        Axis.RunPosition = Axis.MinPos
                    Case Else
                        Axis.RunPosition = TargetPos
                End Select
            Case Else
                ' In any other mode TargetPos is treated as an offset from the current Position,
                ' and a move that would leave MinPos..MaxPos is refused: Position 195, offset 10,
                ' MaxPos 200 returns False and sends nothing.
                Select Case True
                    Case TargetPos + Axis.Position > Axis.MaxPos
                        Return False
                    Case TargetPos + Axis.Position < Axis.MinPos
                        Return False
                    Case Else
                        Axis.RunPosition = TargetPos
                End Select
        End Select
        ' When RunMode is numerically 0, a negative target selects Rev; every other case,
        ' including all 绝对 moves, is started with Fwd.
        If RunMode = 0 And TargetPos < 0 Then
            SetIntModeControl(Axis.StationID, IntModeControlType.Rev)
        Else
            SetIntModeControl(Axis.StationID, IntModeControlType.Fwd)
        End If
        Axis._AxisBusy = True
        Return True
    End Function

    ''' <summary>
    ''' Chooses how LineMove measures the path: True uses the longest single-axis distance, False
    ''' the Euclidean length of all distances.
    ''' </summary>
    Public LineFast As Boolean = True
    ''' <summary>
    ''' Coordinated move: it gives each axis a speed proportional to its distance so all axes take
    ''' about the same time. Any servo-off axis, or, in 绝对 mode, any axis without Home_OK, rejects
    ''' the whole move before anything is written.
    ''' </summary>
    Public Function LineMove(Axis() As NtAxis, TargetPos() As Double, Vel As Double, Acc As Double, RunMode As Posi_Mode) As Boolean
        If Axis Is Nothing OrElse Axis.Length = 0 Then Return False
        If TargetPos Is Nothing OrElse Axis.Length <> TargetPos.Length Then Return False

        Dim L, Spos As Double
        Dim Times(Axis.Length - 1), AxisDiffPos(Axis.Length - 1), AxisTargetVel(Axis.Length - 1) As Double
        For i As Integer = 0 To Axis.Length - 1
            If (Not Axis(i).Servo_On) Then Return False
            If RunMode = Posi_Mode.绝对 AndAlso (Not Axis(i).Home_OK) Then Return False
            ' Distances are non-negative: in 绝对 mode the gap to the target, otherwise the size of
            ' the offset.
            AxisDiffPos(i) = If(RunMode = Posi_Mode.绝对, Math.Abs(Axis(i).Position - TargetPos(i)), Math.Abs(TargetPos(i)))
        Next
        ' Example: distances 30 and 40 give L = 40 with LineFast True, or sqrt(900 + 1600) = 50
        ' with it False.
        For i As Integer = 0 To Axis.Length - 1
            If LineFast Then
                L = Math.Max(AxisDiffPos(i), L)
            Else
                L += AxisDiffPos(i) ^ 2
            End If
        Next
        If Not LineFast Then
            L = Math.Sqrt(L)
        End If
        ' Rough move time, distance over speed plus one ramp time. With L 40, Vel 10 and Acc 100:
        ' 40/10 + 10/100 = 4.1.
        Spos = L / Vel + Vel / Acc
        For i As Integer = 0 To Axis.Length - 1
            AxisTargetVel(i) = AxisDiffPos(i) / Spos
            ' Each axis's speed is its share of that time, e.g. 30/4.1 ≈ 7.32 and 40/4.1 ≈ 9.76.
            ' An axis over MaxVel is capped, and each axis's own time, including its ramp, is
            ' recomputed. A zero-distance axis takes no time.
            Select Case AxisTargetVel(i)
                Case Is > Axis(i).MaxVel
                    AxisTargetVel(i) = Axis(i).MaxVel
                    Times(i) = AxisDiffPos(i) / AxisTargetVel(i) + AxisTargetVel(i) / Acc
                Case 0
                    Times(i) = 0
                Case Else
                    Times(i) = AxisDiffPos(i) / AxisTargetVel(i) + AxisTargetVel(i) / Acc
            End Select
        Next
        ' The slowest axis time becomes the common duration; in the example the times are 4.173
        ' and 4.198, so Spos is 4.198.
        Spos = 0
        For i As Integer = 0 To Axis.Length - 1
            Spos = Math.Max(Times(i), Spos)
        Next
        ' Speeds are rescaled to that common time (30/4.198 ≈ 7.15 and 40/4.198 ≈ 9.53), so each
        ' axis finishes with the slowest one and none exceeds its cap.
        For i As Integer = 0 To Axis.Length - 1
            AxisTargetVel(i) = AxisDiffPos(i) / Spos
        Next

        For i As Integer = 0 To Axis.Length - 1
            If Acc > 0 Then
                Axis(i).Acc = Acc
            End If
            If Acc > 0 Then
                Axis(i).Dec = Acc
            End If
            ' A zero-distance axis keeps its previous Vel because its computed speed is 0.
            If AxisTargetVel(i) > 0 Then
                Axis(i).Vel = AxisTargetVel(i)
            End If
            Axis(i).IntPulseRunMode = RunMode
            ' With numeric mode 0 the register receives the distance without its sign; the sign is
            ' instead carried by the Rev or Fwd command chosen below.
            If Axis(i).IntPulseRunMode = 0 Then
                Axis(i).RunPosition = Math.Abs(TargetPos(i))
            Else
                Axis(i).RunPosition = TargetPos(i)
            End If
        Next
        ' Axes with zero speed get no start command, but every axis, moved or not, is marked busy.
        For i As Integer = 0 To Axis.Length - 1
            Select Case True
                Case (RunMode = 0 And TargetPos(i) < 0 And AxisTargetVel(i) > 0)
                    SetIntModeControl(Axis(i).StationID, IntModeControlType.Rev)
                Case AxisTargetVel(i) > 0
                    SetIntModeControl(Axis(i).StationID, IntModeControlType.Fwd)
            End Select
            Axis(i)._AxisBusy = True
        Next

        Return True
    End Function

    ''' <summary>
    ''' Turns held jog buttons into motion. A press steps the axis by L as a relative move, a hold
    ''' of 200 ms or more starts a move to the soft limit, and a release clears Busy. The edge
    ''' memory lives in Axis.df, so this must be called every scan with the current button state.
    ''' </summary>
    Public Sub JOG(EN As Boolean, Axis As NtAxis, Optional L As Double = 0.01)
        Try
            ' A direction is active only while its button is pressed, EN is True and that
            ' direction's end limit is not active.
            Dim p As Boolean = Axis.JOG_P And EN And (Not Axis.EL_P)
            Dim n As Boolean = Axis.JOG_N And EN And (Not Axis.EL_N)
            ' The press time is stamped on the rising edge, so the hold timer restarts on every
            ' new press.
            If DF(p, Axis.df(JOG_DF.ButtonP_Temp)) Then Axis.time = GetTickCount()
            If DF(n, Axis.df(JOG_DF.ButtonN_Temp)) Then Axis.time = GetTickCount()
            ' DFN fires on both edges: on press it issues the L step (default 0.01), and on
            ' release it only clears Busy.
            If DFN(p, Axis.df(JOG_DF.JOG_Point_P)) Then
                If p Then
                    PMove(Axis, L, Axis.JogSpeed, Axis.JOGAcc, Posi_Mode.相对)
                Else
                    Axis.Busy = False
                End If
            End If
            If DFN(n, Axis.df(JOG_DF.JOG_Point_N)) Then
                If n Then
                    PMove(Axis, -L, Axis.JogSpeed, Axis.JOGAcc, Posi_Mode.相对)
                Else
                    Axis.Busy = False
                End If
            End If
            ' After 200 ms held, this fires once and moves toward MaxPos at JogFast or JogSlow,
            ' depending on the shared NtAxis.JOG_Fast_Flag.
            If DF(p AndAlso Not (GetTickCount() - Axis.time < 200), Axis.df(JOG_DF.JOG_MoveP)) Then
                If NtAxis.JOG_Fast_Flag Then
                    PMove(Axis, Axis.MaxPos, Axis.JogFast, Axis.JOGAcc, Posi_Mode.绝对)
                Else
                    PMove(Axis, Axis.MaxPos, Axis.JogSlow, Axis.JOGAcc, Posi_Mode.绝对)
                End If
            End If
            If DF(n AndAlso Not (GetTickCount() - Axis.time < 200), Axis.df(JOG_DF.JOG_MoveN)) Then
                If NtAxis.JOG_Fast_Flag Then
                    PMove(Axis, Axis.MinPos, Axis.JogFast, Axis.JOGAcc, Posi_Mode.绝对)
                Else
                    PMove(Axis, Axis.MinPos, Axis.JogSlow, Axis.JOGAcc, Posi_Mode.绝对)
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Meant to be called repeatedly. An idle, enabled, homed axis that is off point num starts a
    ''' move to that point's position and speed using the axis's own Acc. A later call that finds it
    ''' within tolerance clears Busy.
    ''' </summary>
    Public Sub DotMove(Axis As NtAxis, num As UInt16)
        If Not Axis.Busy AndAlso Axis.Servo_On AndAlso Axis.Home_OK AndAlso Not PositionQE(Axis, num) Then '不在点位上
            PMove(Axis, Axis.DotPosition(num), Axis.DotMaxVel(num), Axis.Acc, Posi_Mode.绝对)
            Exit Sub
        End If
        ' This PositionQE call ignores Busy, so arrival is judged by distance alone.
        If PositionQE(Axis, num) Then  '运行完成
            Axis.Busy = False
        End If
    End Sub

    ''' <summary>
    ''' Two-axis form: both axes must be idle, enabled and homed before a coordinated LineMove is
    ''' started, and both must be on the point before either Busy is cleared.
    ''' </summary>
    Public Sub DotMove(Axis1 As NtAxis, Axis2 As NtAxis, num As UInt16)
        If Not Axis1.Busy AndAlso Axis1.Servo_On AndAlso Axis1.Home_OK AndAlso
           Not Axis2.Busy AndAlso Axis2.Servo_On AndAlso Axis2.Home_OK Then
            If Not (PositionQE(Axis1, num) AndAlso PositionQE(Axis2, num)) Then '不在点位上
                Dim axes(1) As NtAxis
                Dim p(1) As Double
                axes(0) = Axis1 : axes(1) = Axis2
                p(0) = Axis1.DotPosition(num)
                p(1) = Axis2.DotPosition(num)
                ' The path speed and acceleration come from Axis1's settings for this point;
                ' Axis2's DotMaxVel is not used.
                LineMove(axes, p, Axis1.DotMaxVel(num), Axis1.Acc, Posi_Mode.绝对)
                Exit Sub
            End If
        End If
        If PositionQE(Axis1, num) AndAlso PositionQE(Axis2, num) Then  '运行完成
            Axis1.Busy = False
            Axis2.Busy = False
        End If
    End Sub
    ''' <summary>
    ''' Three-axis form with the same rules; again Axis1 alone supplies the speed and acceleration.
    ''' </summary>
    Public Sub DotMove(Axis1 As NtAxis, Axis2 As NtAxis, Axis3 As NtAxis, num As UInt16)
        If Not Axis1.Busy AndAlso Axis1.Servo_On AndAlso Axis1.Home_OK AndAlso
           Not Axis2.Busy AndAlso Axis2.Servo_On AndAlso Axis2.Home_OK AndAlso
           Not Axis3.Busy AndAlso Axis3.Servo_On AndAlso Axis3.Home_OK Then
            If Not (PositionQE(Axis1, num) AndAlso PositionQE(Axis2, num) AndAlso PositionQE(Axis3, num)) Then '不在点位上
                Dim axes(2) As NtAxis
                Dim p(2) As Double
                axes(0) = Axis1 : axes(1) = Axis2 : axes(2) = Axis3
                p(0) = Axis1.DotPosition(num)
                p(1) = Axis2.DotPosition(num)
                p(2) = Axis3.DotPosition(num)
                LineMove(axes, p, Axis1.DotMaxVel(num), Axis1.Acc, Posi_Mode.绝对)
                Exit Sub
            End If
        End If
        If PositionQE(Axis1, num) AndAlso PositionQE(Axis2, num) AndAlso PositionQE(Axis3, num) Then  '运行完成
            Axis1.Busy = False
            Axis2.Busy = False
            Axis3.Busy = False
        End If
    End Sub
#Region "辅助代码"
    ''' <summary>
    ''' Rising-edge detector: returns True only on the call where input turns True after a False (or
    ''' on the first call, when temp starts False). temp is the caller-owned memory and must persist
    ''' between calls.
    ''' </summary>
    Public Shared Function DF(input As Boolean, ByRef temp As Boolean) As Boolean
        If input Then
            If Not temp Then
                temp = True
                Return True
            Else
                temp = True
                Return False
            End If
        End If
        temp = False
        Return False
    End Function
    ''' <summary>
    ''' Returns True once when input is False and temp is False, then False while input stays False;
    ''' a True input resets temp. A False on the very first call with temp False also fires.
    ''' </summary>
    Public Shared Function DN(input As Boolean, ByRef temp As Boolean) As Boolean
        If Not input Then
            If Not temp Then
                temp = True
                Return True
            Else
                temp = True
                Return False
            End If
        End If
        temp = False
        Return False
    End Function
    ''' <summary>
    ''' Change detector: returns True whenever input differs from the previous call's value, on both
    ''' rising and falling edges.
    ''' </summary>
    Public Shared Function DFN(input As Boolean, ByRef temp As Boolean) As Boolean
        If input Xor temp Then
            temp = input
            Return True
        Else
            temp = input
            Return False
        End If
    End Function
#End Region
#End Region

    ''' <summary>
    ''' Holding-register numbers. Entries marked _2W take two consecutive registers, which is why
    ''' the next entry skips one (8 then 10, 125 then 127). The values are not in numerical order;
    ''' RW_Out3Set and RW_Out4Set are 102 and 103.
    ''' </summary>
    Public Enum Addr As Int16
        R_AlarmCode = 0
        R_StatusCode = 1
        R_Input = 2
        R_Output = 3
        R_InputOn = 4
        R_InputOff = 5
        W_InputOn = 6
        W_InputOff = 7
        R_Position_2W = 8
        R_SpeedRPM = 10
        R_BusVoltage = 11
        R_TrackingErr_2W = 12
        R_ExternalPulse_2W = 14
        W_CleanEncoder = 16
        RW_OperatMode = 17
        RW_IntModeControl = 18
        R_ExtModeSet = 19
        RW_IntModePro = 20
        RW_MotorType = 21
        RW_MotorRunMode = 22
        RW_MotorDir = 23
        RW_MotorSubdivide = 24
        RW_MotorCurrent = 25
        RW_MotorStandbyCurrent = 26
        RW_MotorStandbyTime = 27
        RW_PulseFilter = 28
        R_Encoder = 29
        RW_AutoPI = 30
        R_AutoResistance = 31
        R_AutoInductance = 32
        RW_UserResistance = 33
        RW_UserInductance = 34
        RW_MotorTorqueConstant = 35
        RW_CurrentP = 36
        RW_CurrentI = 37
        RW_EncoderResolution = 40
        RW_TrackingErrValue = 41
        RW_PositionCompleteValue = 42
        RW_PositionCompleteTime = 43
        RW_PositionCompleteStartTime = 44
        RW_CycleMaxCurrent = 45
        RW_CycleBaseCurrent = 46
        RW_In1Set = 60
        RW_In2Set = 61
        RW_In3Set = 62
        RW_In4Set = 63
        RW_In5Set = 64
        RW_In6Set = 65
        RW_Out1Set = 66
        RW_Out2Set = 67
        RW_Out3Set = 102
        RW_Out4Set = 103
        RW_DotMoveAcc = 70
        RW_DotMoveDec = 71
        RW_DotMoveSpeed = 72
        RW_DotPosition = 73
        RW_JogAcc = 75
        RW_JogDec = 76
        RW_JogSpeed = 77
        RW_EmergencyStopDec = 78
        RW_IntPulseRunMode = 84
        RW_CycleIntPulse = 85
        RW_OverproofEn = 88
        W_SaveParameter = 90
        W_RestoreDefault = 91
        R_DriverID = 93
        R_DriverVer = 94
        RW_SpeedListEffectTime = 100
        RW_IntSpeed1 = 105
        RW_IntSpeed2 = 106
        RW_IntSpeed3 = 107
        RW_IntSpeed4 = 108
        RW_IntSpeed5 = 109
        RW_IntSpeed6 = 110
        RW_IntSpeed7 = 111
        RW_IntSpeed8 = 112
        RW_IntSpeed9 = 113
        RW_IntSpeed10 = 114
        RW_IntSpeed11 = 115
        RW_IntSpeed12 = 116
        RW_IntSpeed13 = 117
        RW_IntSpeed14 = 118
        RW_IntSpeed15 = 119
        RW_IntSpeed16 = 120
        R_CurrentPositionList = 121
        RW_IntPosition1_2W = 125
        RW_IntPosition2_2W = 127
        RW_IntPosition3_2W = 129
        RW_IntPosition4_2W = 131
        RW_IntPosition5_2W = 133
        RW_IntPosition6_2W = 135
        RW_IntPosition7_2W = 137
        RW_IntPosition8_2W = 139
        RW_IntPosition9_2W = 141
        RW_IntPosition10_2W = 143
        RW_IntPosition11_2W = 145
        RW_IntPosition12_2W = 147
        RW_IntPosition13_2W = 149
        RW_IntPosition14_2W = 151
        RW_IntPosition15_2W = 153
        RW_IntPosition16_2W = 155
        RW_TorsionP = 157
        RW_TorsionI = 158
        RW_TorsionCurrent = 165
        RW_OperationMode_2W = 214
        RW_HoldTorsionTimeCompleteState = 220
        RW_MultiRunMode = 221
        RW_MultiEndNum = 222
        RW_MultiWaitTimeUnit = 223
        RW_MaxSpeed1 = 224
        RW_AccDec1 = 225
        RW_EndWaitTime1 = 226
        RW_MaxSpeed2 = 227
        RW_AccDec2 = 228
        RW_EndWaitTime2 = 229
        RW_MaxSpeed3 = 230
        RW_AccDec3 = 231
        RW_EndWaitTime3 = 232
        RW_MaxSpeed4 = 233
        RW_AccDec4 = 234
        RW_EndWaitTime4 = 235
        RW_MaxSpeed5 = 236
        RW_AccDec5 = 237
        RW_EndWaitTime5 = 238
        RW_MaxSpeed6 = 239
        RW_AccDec6 = 240
        RW_EndWaitTime6 = 241
        RW_MaxSpeed7 = 242
        RW_AccDec7 = 243
        RW_EndWaitTime7 = 244
        RW_MaxSpeed8 = 245
        RW_AccDec8 = 246
        RW_EndWaitTime8 = 247
        RW_MaxSpeed9 = 248
        RW_AccDec9 = 249
        RW_EndWaitTime9 = 250
        RW_MaxSpeed10 = 251
        RW_AccDec10 = 252
        RW_EndWaitTime10 = 253
        RW_MaxSpeed11 = 254
        RW_AccDec11 = 255
        RW_EndWaitTime11 = 256
        RW_MaxSpeed12 = 257
        RW_AccDec12 = 258
        RW_EndWaitTime12 = 259
        RW_MaxSpeed13 = 260
        RW_AccDec13 = 261
        RW_EndWaitTime13 = 262
        RW_MaxSpeed14 = 263
        RW_AccDec14 = 264
        RW_EndWaitTime14 = 265
        RW_MaxSpeed15 = 266
        RW_AccDec15 = 267
        RW_EndWaitTime15 = 268
        RW_MaxSpeed16 = 269
        RW_AccDec16 = 270
        RW_EndWaitTime16 = 271
        RW_ModbusErrCount = 280
        RW_ModbusCRCErrCount = 281
        RW_ModbusByteErrCount = 282
        RW_HomeEnableMode = 287
        RW_HomeMode = 288
        RW_HomeHighVel = 289
        RW_HomeSolwVel = 290
        RW_HomeAccDec = 291
        RW_HomeOffset_2W = 293
        RW_HomeLimitEx = 295
        RW_HomeTorsionTime = 296
        RW_HomeTorsionVel = 297
        RW_HomeTorsion = 298
    End Enum
    ''' <summary>
    ''' Bit positions within the alarm register, tested through AlarmType.GetBit.
    ''' </summary>
    Public Enum AlarmCodeBit As Int16
        IVE = 0
        OC = 1
        OV = 2
        UV = 3
        OT = 4
        MEM = 5
        MPE = 6
        POSE = 7
        ECDE1 = 8
    End Enum
    ''' <summary>
    ''' Values written to RW_IntModeControl; SetIntModeControl accepts the contiguous range 0 to 6
    ''' declared here.
    ''' </summary>
    Public Enum IntModeControlType As Int16
        Wait = 0
        Fwd = 1
        Rev = 2
        Fwd_Vel = 3
        Rev_Vel = 4
        E_Stop = 5
        [Stop] = 6
    End Enum
    Public Enum IoBit As Int16
        Bit0 = 0
        Bit1 = 1
        Bit2 = 2
        Bit3 = 3
        Bit4 = 4
        Bit5 = 5
    End Enum
    ''' <summary>
    ''' Indexes into each axis's df array, one remembered state per edge check in JOG; the order
    ''' must match that array.
    ''' </summary>
    Friend Enum JOG_DF
        ButtonP_Temp
        ButtonN_Temp
        JOG_Point_P
        JOG_Point_N
        JOG_MoveP
        JOG_MoveN
    End Enum
    ''' <summary>
    ''' Bit positions within the status register, tested through StatusType.GetBit.
    ''' </summary>
    Public Enum StatusCodeBit As Int16
        ENA = 0
        ALM = 1
        INPOS = 2
        MOV = 3
        HOME = 4
        RDY = 5
        ARRSPD = 6
        CLAMP = 7
        PL = 8
        NL = 9
        POW = 10
        TC = 11
    End Enum

End Class
