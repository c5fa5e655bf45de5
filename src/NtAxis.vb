' Wraps one stepper drive on a Modbus link as a motion axis, caching the drive's raw register
' values and exposing them in user distance units. Init sets the travel per motor turn and then
' pulls three register blocks (status, motion and jog ramps, homing) through Master.GetData. Every
' status getter reads the cached copy, so ReadBase must run again to refresh it. Drive-side
' setters convert the user value to raw units, clamp it, send it through Master, and update the
' cache only when the send reports success. Settings kept only on this side are written to an INI
' section named after the axis number, and a table of stored points with comparison helpers tests
' the position against them once homing is done.
Imports PLCAP.NT60_Modbus
Imports PLCAP.Module1
Imports PLCAP.NtAxis
Imports Kintai.BaseStructure
Public Class NtAxis
    ''' <summary>
    ''' Drive link used for every read and write; its Axis collection count also numbers this axis.
    ''' </summary>
    Friend Master As NT60_Modbus

    ''' <summary>
    ''' Cached raw registers, filled by ReadBase from registers 0 to 3 and decoded bit by bit by the
    ''' status properties.
    ''' </summary>
    Friend AlarmCode As AlarmType
    Friend StatusCode As StatusType
    Friend Input As IoType
    Friend Output As IoType

    ''' <summary>
    ''' Fixed block of 100 flags, indices 0 to 99.
    ''' </summary>
    Friend df As Boolean() = New Boolean(99) {}
    ''' <summary>
    ''' File name only; every INI write prefixes it with PLC.AppDataPath and uses the section
    ''' "Axis." plus Num.
    ''' </summary>
    Friend Const PLC_INI_Path As String = "NtAxis.ini"

    Friend time As Integer
    Public MinPosDeviation As Double = 0.001

    Private MyNum As Byte
    Private MyRemarks As String
    Private MyUnit As Byte
    Private MyStationID As Byte
    Public Jog_fStep As Double = 0.01
    ''' <summary>
    ''' Travel per motor revolution in user units. Every position, speed and acceleration conversion
    ''' scales by it, so changing it rescales all reported values without touching the drive.
    ''' </summary>
    Private MyTurnDistance As Double = 10

    Private MyMaxVel As Double = 10000
    ''' <summary>
    ''' Software travel limits held in raw pulses, not user units. MaxPos and MinPos convert them,
    ''' and their setters keep the minimum below the maximum within plus or minus 16777216.
    ''' </summary>
    Private MyMaxPos As Integer = 16777216
    Private MyMinPos As Integer = -16777216

    ''' <summary>
    ''' Raw pulses per motor revolution as read from the drive; divisor in every pulse-to-distance
    ''' conversion.
    ''' </summary>
    Friend MyMotorSubdivide As Bit16_Base
    Friend MyMotorCurrent As Bit16_Base
    Friend MyMotorStandbyCurrent As Bit16_Base
    Friend MyMotorStandbyTime As Bit16_Base
    Friend MyBusVoltage As Bit16_Base
    Friend MyTrackingErr As Bit32_Base
    Friend MyMotorDir As Bit16_Base

    Friend MyMotorType As Bit16_Base
    Friend MyMotorRunMode As Bit16_Base

    Friend MyIntModeControl As Bit16_Base
    Private MyIntPulseRunMode As Bit16_Base
    ''' <summary>
    ''' Starts True so the first RunPosition write always reaches the drive. It is raised again when
    ''' IntPulseRunMode changes and cleared after a successful position write.
    ''' </summary>
    Private ModeChange As Boolean = True

    Private MyRunPosition As Bit32_Base
    Private MyVel As Bit16_Base
    Private MyAcc As Bit16_Base
    Private MyDec As Bit16_Base

    Private MyHome_Mode As Bit16_Base
    Private MyHome_HighVel As Bit16_Base
    Private MyHome_SolwVel As Bit16_Base
    Private MyHome_AccDec As Bit16_Base
    Private MyHomeOffset As Bit32_Base

    Private MyJogSpeed As Bit16_Base
    Private MyJOGAcc As Bit16_Base
    Private MyJOGDec As Bit16_Base

    Private MyJogFast As Double = 1
    Private MyJogSlow As Double = 1

    ''' <summary>
    ''' Live values, refreshed only by ReadBase.
    ''' </summary>
    Friend MyCurrent_Speed As Bit16_Base
    Friend MyPosition As Bit32_Base
    Friend MyExtPosition As Bit32_Base
    Private MyActualPos As Double
    ''' <summary>
    ''' Copy of the MOV status bit from the last ReadBase; returned by Busy.
    ''' </summary>
    Friend _AxisBusy As Boolean

    Friend MyEncoderPos As Bit16_Base

    ''' <summary>
    ''' Local homing request flag. MyHome_OK instead follows the HOME status bit and is cleared when
    ''' homing starts.
    ''' </summary>
    Private MyHomeing As Boolean
    Friend MyHome_OK As Boolean

    Public JOG_P, JOG_N As Boolean
    ''' <summary>
    ''' Shared by all axes, so setting it through one instance changes it for every instance.
    ''' </summary>
    Private Shared _JOG_Fast_Flag As Boolean
    Public Enum Dir
        CW
        CCW
    End Enum

    ''' <summary>
    ''' Numbers the axis by how many entries Master.Axis holds at this moment, with the station ID
    ''' one higher: with an empty collection the axis is Num 0 at station 1. The four point arrays
    ''' get 16 slots each, indices 0 to 15.
    ''' </summary>
    Public Sub New(Master As NT60_Modbus)
        Me.Master = Master
        MyNum = Me.Master.Axis.Count
        MyStationID = MyNum + 1
        ReDim DotPosition(15)
        ReDim DotMaxVel(15)
        ReDim DotNote(15)
        ReDim DotRun(15)

    End Sub

    ''' <summary>
    ''' Sets the travel per revolution first, then loads the status, motion and homing blocks. A
    ''' failed read leaves that block's previous cached values in place.
    ''' </summary>
    Public Sub Init(a As Double)
        TurnDistance = a
        ReadBase()
        ReadAccParameter()
        ReadHomeParameter()
    End Sub

    ''' <summary>
    ''' Reads 30 registers from address 0 in one request and copies them into the caches; nothing
    ''' changes if GetData returns False. Home_OK and the busy flag are refreshed only here, so they
    ''' stay stale until this runs again.
    ''' </summary>
    Friend Sub ReadBase()
        Dim res As ushort() = Nothing
        If Master.GetData(StationID, 0, 30, res) Then
            AlarmCode.Code.U = res(0)
            StatusCode.Code.U = res(1)
            MyHome_OK = StatusCode.GetBit(StatusCodeBit.HOME)
            _AxisBusy = StatusCode.GetBit(StatusCodeBit.MOV)

            Input.Code.U = res(2)

            Output.Code.U = res(3)


            ' Each 32-bit value spans two consecutive registers loaded into the two halves of a
            ' Bit32_Base: position 8 and 9, tracking error 12 and 13, external position 14 and 15.
            MyPosition.U(0) = res(8)
            MyPosition.U(1) = res(9)
            MyCurrent_Speed.U = res(10)
            MyBusVoltage.U = res(11)
            MyTrackingErr.U(0) = res(12)
            MyTrackingErr.U(1) = res(13)
            MyExtPosition.U(0) = res(14)
            MyExtPosition.U(1) = res(15)

            MyIntModeControl.U = res(18)
            MyMotorType.U = res(21)
            MyMotorRunMode.U = res(22)
            MyMotorDir.U = res(23)
            MyMotorSubdivide.U = res(24)
            MyMotorCurrent.U = res(25)
            MyMotorStandbyCurrent.U = res(26)
            MyMotorStandbyTime.U = res(27)
            MyEncoderPos.U = res(29)

        End If
    End Sub

    ''' <summary>
    ''' Reads 8 registers from address 70. Offsets 0 and 1 hold point-move acceleration and
    ''' deceleration, and offsets 5 to 7 hold jog acceleration, deceleration and speed.
    ''' </summary>
    Friend Sub ReadAccParameter()
        Dim res As ushort() = Nothing
        If Master.GetData(StationID, 70, 8, res) Then
            MyAcc.U = res(0)
            MyDec.U = res(1)
            MyJOGAcc.U = res(5)
            MyJOGDec.U = res(6)
            MyJogSpeed.U = res(7)
        End If
    End Sub

    ''' <summary>
    ''' Reads 7 registers from address 288. Offsets 0 to 3 are homing mode, fast speed, slow speed
    ''' and ramp, and the 32-bit home offset comes from offsets 5 and 6.
    ''' </summary>
    Friend Sub ReadHomeParameter()
        Dim res As ushort() = Nothing
        If Master.GetData(StationID, 288, 7, res) Then
            MyHome_Mode.U = res(0)
            MyHome_HighVel.U = res(1)
            MyHome_SolwVel.U = res(2)
            MyHome_AccDec.U = res(3)
            MyHomeOffset.U(0) = res(5)
            MyHomeOffset.U(1) = res(6)
        End If
    End Sub


    ''' <summary>
    ''' Asks the drive to store its parameters only while the cached busy flag is clear; otherwise
    ''' the call is silently skipped.
    ''' </summary>
    Public Sub SaveParameter()
        If [Busy] = False Then
            Master.SaveParameter(StationID)
        End If
    End Sub

    Public ReadOnly Property Num As Byte
        Get
            Return MyNum
        End Get
    End Property

    Public Property Remarks As String
        Get
            Return MyRemarks
        End Get
        Set(value As String)
            ' Writes the INI file only on a real change, so assigning the same text again costs no
            ' disk access.
            If MyRemarks <> value Then
                MyRemarks = value
                SetINI("Axis." & Num, "Remarks", Remarks, PLC.AppDataPath & PLC_INI_Path)
            End If
        End Set
    End Property

    Public Property Unit As Byte
        Get
            Return MyUnit
        End Get
        Set(value As Byte)
            ' Accepts only 0, 1 or 2; other values are ignored without error.
            If MyUnit <> value AndAlso value <= 2 Then
                MyUnit = value
                SetINI("Axis." & Num, "Unit", Unit, PLC.AppDataPath & PLC_INI_Path)
            End If
        End Set
    End Property

    Public ReadOnly Property StationID As Byte
        Get
            Return MyStationID
        End Get
    End Property
    Public Property TurnDistance() As Double
        Get
            Return MyTurnDistance
        End Get
        Set(ByVal value As Double)
            ' Values outside 0 to 1000 (both exclusive) are ignored; an accepted value is saved to
            ' the INI with three decimals.
            If MyTurnDistance <> value AndAlso value > 0 AndAlso value < 1000 Then
                MyTurnDistance = value
                SetINI("Axis." & Num, "TurnDistance", FormatDbl(TurnDistance, 3), PLC.AppDataPath & PLC_INI_Path)
            End If
        End Set
    End Property

    Public Property MaxVel() As Double
        Get
            Return MyMaxVel
        End Get
        Set(ByVal value As Double)
            ' Accepted only when strictly between 0 and 10000. The value is stored and saved, but
            ' nothing in this class sends it to the drive.
            If MyMaxVel <> value AndAlso value > 0 AndAlso value < 10000 Then
                MyMaxVel = value
                SetINI("Axis." & Num, "MaxVel", FormatDbl(MaxVel, 3), PLC.AppDataPath & PLC_INI_Path)
            End If
        End Set
    End Property

    Public Property MaxPos() As Double
        Get
            ' Pulses to distance: a limit of 40000 pulses, with 4000 pulses per turn and 10 per
            ' turn, gives 40000 / 4000 * 10 = 100.
            Return MyMaxPos / MotorSubdivide * TurnDistance
        End Get
        Set(ByVal value As Double)
            ' Distance to pulses with rounding to Integer. The limit stays only on this side and
            ' is rejected unless it is above the raw minimum and at most 16777216.
            Dim val As Integer = value / TurnDistance * MotorSubdivide
            If MyMaxPos <> val AndAlso val > MyMinPos AndAlso val <= 16777216 Then
                MyMaxPos = val
            End If
        End Set
    End Property

    Public Property MinPos() As Double
        Get
            Return MyMinPos / MotorSubdivide * TurnDistance
        End Get
        Set(ByVal value As Double)
            ' Must stay below the current raw maximum and not under -16777216. To move both
            ' limits, set them in the order that keeps the minimum below the maximum throughout.
            Dim val As Integer = value / TurnDistance * MotorSubdivide
            If MyMinPos <> val AndAlso val < MyMaxPos AndAlso val >= -16777216 Then
                MyMinPos = val
            End If
        End Set
    End Property


    Public Property MotorSubdivide As Short
        Get
            Return MyMotorSubdivide.S
        End Get
        Set(value As Short)
            ' Write-through: the cache changes only when the drive accepts the value. All distance
            ' conversions divide by it, so positions and limits read back differently afterwards.
            If Master.SetMotorSubdivide(StationID, value) Then
                MyMotorSubdivide.S = value
            End If
        End Set
    End Property

    Public ReadOnly Property MotorCurrent As Short
        Get
            Return MyMotorCurrent.S
        End Get
    End Property

    Public ReadOnly Property MotorStandbyCurrent As Short
        Get
            Return MyMotorStandbyCurrent.S
        End Get
    End Property

    Public ReadOnly Property MotorStandbyTime As Short
        Get
            Return MyMotorStandbyTime.S
        End Get
    End Property

    Public ReadOnly Property BusVoltage As Double
        Get
            ' The register holds thousandths, so 24000 reads as 24.0.
            Return MyBusVoltage.S / 1000
        End Get
    End Property

    Public ReadOnly Property TrackingErr As Double
        Get
            ' Uses the same pulse-to-distance scaling as Position, so the signed error is reported
            ' in user units.
            Return MyTrackingErr.L / MotorSubdivide * TurnDistance
        End Get
    End Property


    Public Property MotorDir As Dir
        Get
            ' The raw Short is returned as the Dir enum, where 0 is CW and 1 is CCW.
            Return MyMotorDir.S
        End Get
        Set(ByVal Dir As Dir)
            If Master.SetMotorDir(StationID, Dir) Then
                MyMotorDir.S = Dir
            End If
        End Set
    End Property

    Public ReadOnly Property MotorType As Short
        Get
            Return MyMotorType.S
        End Get
    End Property

    Public ReadOnly Property MotorRunMode As Short
        Get
            Return MyMotorRunMode.S
        End Get
    End Property


    Public Property IntModeControl As IntModeControlType
        Get
            Return MyIntModeControl.S
        End Get
        Set(I As IntModeControlType)
            If Master.SetIntModeControl(StationID, I) Then
                MyIntModeControl.S = I
            End If
        End Set
    End Property
    Public Property IntPulseRunMode As Posi_Mode
        Get
            Return MyIntPulseRunMode.S
        End Get
        Set(value As Posi_Mode)
            ' On success, ModeChange is raised so the next RunPosition write is sent even if the
            ' target has not changed.
            If Master.SetIntPulseRunMode(StationID, value) Then
                MyIntPulseRunMode.S = value
                ModeChange = True
            End If
        End Set
    End Property

    Public Property RunPosition() As Double
        Get
            Return MyRunPosition.L / MotorSubdivide * TurnDistance
        End Get
        Set(ByVal value As Double)
            ' Target in pulses: 12.5 with 10 per turn and 4000 pulses per turn gives 12.5 / 10 *
            ' 4000 = 5000. The drive is written when the pulse count differs or a mode change is
            ' pending, and the cache and ModeChange change only if the write succeeds.
            Dim val As Integer = value / TurnDistance * MotorSubdivide
            If MyRunPosition.L <> val OrElse ModeChange Then
                If Master.SetDotPosition(StationID, val) Then
                    MyRunPosition.L = val
                    ModeChange = False
                End If
            End If
        End Set
    End Property

    Public Property Vel() As Double
        Get
            ' The raw speed is in turns per minute, so multiplying by travel per turn and dividing
            ' by 60 gives distance per second.
            Return MyVel.S * TurnDistance / 60
        End Get
        Set(ByVal value As Double)
            ' A speed of 50 per second with 10 per turn becomes 50 / 10 * 60 = 300 turns per
            ' minute. Zero or negative requests are ignored, and a result beyond the Short range
            ' raises an OverflowException before the clamp runs.
            Dim val As Short = value / TurnDistance * 60
            If MyVel.S <> val AndAlso value > 0 Then
                ' Clamp to 1 to 3000 turns per minute. The cache comparison above used the
                ' unclamped number, so a request that clamps back to the cached value is still
                ' sent.
                Select Case val
                    Case Is < 1
                        val = 1
                    Case Is > 3000
                        val = 3000
                End Select
                If Master.SetDotSpeed(StationID, val) Then
                    MyVel.S = val
                End If
            End If
        End Set
    End Property

    Public Property Acc() As Double
        Get
            ' Raw acceleration times travel per turn, without the division by 60 used for speeds.
            Return MyAcc.S * TurnDistance
        End Get
        Set(ByVal value As Double)
            ' A request of 500 with 10 per turn gives 50 raw. A request of 50 would give 5, which
            ' is raised to 10 and reads back as 100.
            Dim val As Short = value / TurnDistance
            If MyAcc.S <> val AndAlso value > 0 Then
                Select Case val
                    Case Is < 10
                        val = 10
                    Case Is > 1000
                        val = 1000
                End Select
                If Master.SetDotAcc(StationID, val) Then
                    MyAcc.S = val
                End If
            End If
        End Set
    End Property

    Public Property Dec() As Double
        Get
            Return MyDec.S * TurnDistance
        End Get
        Set(ByVal value As Double)
            ' Same scaling and 10 to 1000 clamp as Acc, sent through SetDotDec.
            Dim val As Short = value / TurnDistance
            If MyDec.S <> val AndAlso value > 0 Then
                Select Case val
                    Case Is < 10
                        val = 10
                    Case Is > 1000
                        val = 1000
                End Select
                If Master.SetDotDec(StationID, val) Then
                    MyDec.S = val
                End If
            End If
        End Set
    End Property

    Public Property Home_Mode As Home_Mode
        Get
            Return MyHome_Mode.S
        End Get
        Set(value As Home_Mode)
            ' Written only when the mode differs from the cached one; a failed write leaves the
            ' cache unchanged.
            If MyHome_Mode.S <> value Then
                If Master.SetHomeMode(StationID, value) Then
                    MyHome_Mode.S = value
                End If
            End If
        End Set
    End Property

    Public Property Home_HighVel() As Double
        Get
            Return MyHome_HighVel.S * TurnDistance / 60
        End Get
        Set(ByVal value As Double)
            ' Same turns-per-minute scaling and 1 to 3000 clamp as Vel.
            Dim val As Short = value / TurnDistance * 60
            If MyHome_HighVel.S <> val AndAlso value > 0 Then
                Select Case val
                    Case Is < 1
                        val = 1
                    Case Is > 3000
                        val = 3000
                End Select
                If Master.SetHomeHighVel(StationID, val) Then
                    MyHome_HighVel.S = val
                End If
            End If
        End Set
    End Property

    Public Property Home_SolwVel() As Double
        Get
            Return MyHome_SolwVel.S * TurnDistance / 60
        End Get
        Set(ByVal value As Double)
            ' Same scaling and clamp as Vel, sent as the slow homing speed.
            Dim val As Short = value / TurnDistance * 60
            If MyHome_SolwVel.S <> val AndAlso value > 0 Then
                Select Case val
                    Case Is < 1
                        val = 1
                    Case Is > 3000
                        val = 3000
                End Select
                If Master.SetHomeSolwVel(StationID, val) Then
                    MyHome_SolwVel.S = val
                End If
            End If
        End Set
    End Property

    Public Property Home_AccDec() As Double
        Get
            Return MyHome_AccDec.S * TurnDistance
        End Get
        Set(ByVal value As Double)
            ' Same scaling and 10 to 1000 clamp as Acc.
            Dim val As Short = value / TurnDistance
            If MyHome_AccDec.S <> val AndAlso value > 0 Then
                Select Case val
                    Case Is < 10
                        val = 10
                    Case Is > 1000
                        val = 1000
                End Select
                If Master.SetHomeAccDec(StationID, val) Then
                    MyHome_AccDec.S = val
                End If
            End If
        End Set
    End Property

    Public Property HomeOffset As Double
        Get
            Return MyHomeOffset.L / MotorSubdivide * TurnDistance
        End Get
        Set(value As Double)
            ' Distance to pulses as in RunPosition; sent only when the pulse count changes.
            Dim val As Integer = value / TurnDistance * MotorSubdivide
            If MyHomeOffset.L <> val Then
                If Master.SetHomeOffset(StationID, val) Then
                    MyHomeOffset.L = val
                End If
            End If
        End Set
    End Property

    Public Property JogSpeed() As Double
        Get
            Return MyJogSpeed.S * TurnDistance / 60
        End Get
        Set(ByVal value As Double)
            ' Jog speed uses the scaling and clamp of Vel.
            Dim val As Short = value / TurnDistance * 60
            If MyJogSpeed.S <> val AndAlso value > 0 Then
                Select Case val
                    Case Is < 1
                        val = 1
                    Case Is > 3000
                        val = 3000
                End Select
                If Master.SetJogVel(StationID, val) Then
                    MyJogSpeed.S = val
                End If
            End If
        End Set
    End Property

    Public Property JOGAcc() As Double
        Get
            Return MyJOGAcc.S * TurnDistance
        End Get
        Set(ByVal value As Double)
            ' Jog acceleration uses the scaling and clamp of Acc.
            Dim val As Short = value / TurnDistance
            If MyJOGAcc.S <> val AndAlso value > 0 Then
                Select Case val
                    Case Is < 10
                        val = 10
                    Case Is > 1000
                        val = 1000
                End Select
                If Master.SetJogAcc(StationID, val) Then
                    MyJOGAcc.S = val
                End If
            End If
        End Set
    End Property

    Public Property JOGDec() As Double
        Get
            Return MyJOGDec.S * TurnDistance
        End Get
        Set(ByVal value As Double)
            ' Jog deceleration uses the scaling and clamp of Acc.
            Dim val As Short = value / TurnDistance
            If MyJOGDec.S <> val AndAlso value > 0 Then
                Select Case val
                    Case Is < 10
                        val = 10
                    Case Is > 1000
                        val = 1000
                End Select
                If Master.SetJogDec(StationID, val) Then
                    MyJOGDec.S = val
                End If
            End If
        End Set
    End Property

    Public Property JogFast() As Double
        Get
            Return MyJogFast
        End Get
        Set(ByVal value As Double)
            ' Factors are accepted in the range above 0 up to 1000 and saved to the INI; they are
            ' not sent to the drive.
            If MyJogFast <> value AndAlso value > 0 AndAlso value <= 1000 Then
                MyJogFast = value
                SetINI("Axis." & Num, "JogFast", FormatDbl(JogFast, 3), PLC.AppDataPath & PLC_INI_Path)
            End If
        End Set
    End Property

    Public Property JogSlow() As Double
        Get
            Return MyJogSlow
        End Get
        Set(ByVal value As Double)
            If MyJogSlow <> value AndAlso value > 0 AndAlso value <= 1000 Then
                MyJogSlow = value
                SetINI("Axis." & Num, "JogSlow", FormatDbl(JogSlow, 3), PLC.AppDataPath & PLC_INI_Path)
            End If
        End Set
    End Property

    Public ReadOnly Property Current_Speed() As Double
        Get
            ' Same conversion as the Vel getter, applied to the live speed from ReadBase.
            Return MyCurrent_Speed.S * TurnDistance / 60
        End Get
    End Property

    Public ReadOnly Property Position() As Double
        Get
            ' Live position in user units: 8000 pulses at 4000 per turn and 10 per turn reads as
            ' 20.
            Return MyPosition.L / MotorSubdivide * TurnDistance
        End Get
    End Property

    Public ReadOnly Property ExtPosition As Integer
        Get
            ' Raw pulse count, returned without scaling.
            Return MyExtPosition.L
        End Get
    End Property

    Public ReadOnly Property ActualPos() As Double
        Get
            Return MyActualPos
        End Get
    End Property

    ''' <summary>
    ''' The getter reports the MOV bit from the last ReadBase. Setting False while busy stops the
    ''' axis: it clears the homing request and the DotRun flags, then sends E_Stop if immediately is
    ''' True and Stop otherwise. Setting True, or setting False while idle, does nothing.
    ''' </summary>
    Public Property [Busy](Optional immediately As Boolean = False) As Boolean
        Get
            Return _AxisBusy
        End Get
        Set(value As Boolean)
            If Not value And [Busy] Then
                ' Goes through the Homeing setter, which changes the flag only while the servo is
                ' on.
                Homeing = False
                DotRunReset()
                If immediately Then
                    Master.SetIntModeControl(StationID, IntModeControlType.E_Stop)
                Else
                    Master.SetIntModeControl(StationID, IntModeControlType.Stop)
                End If
            End If
        End Set
    End Property

    Public ReadOnly Property EncoderPos As Short
        Get
            Return MyEncoderPos.S
        End Get
    End Property

    Public Property Homeing As Boolean
        Get
            Return MyHomeing
        End Get
        Set(value As Boolean)
            ' Requests are honoured only with the servo enabled and only on a change. Starting
            ' homing clears Home_OK until a later ReadBase sees the HOME bit again, and clearing
            ' the request sends nothing to the drive.
            If MyHomeing <> value AndAlso Servo_On Then
                MyHomeing = value
                If (Homeing) Then
                    MyHome_OK = False
                    Master.Home(StationID)
                End If
            End If
        End Set
    End Property

    Public ReadOnly Property Home_OK As Boolean
        Get
            Return MyHome_OK
        End Get
    End Property

    Public Shared Property JOG_Fast_Flag As Boolean
        Get
            Return _JOG_Fast_Flag
        End Get
        Set(value As Boolean)
            _JOG_Fast_Flag = value
        End Set
    End Property

    Public Property Servo_On As Boolean
        Get
            Return StatusCode.GetBit(StatusCodeBit.ENA)
        End Get
        Set(value As Boolean)
            ' Compared with the cached ENA bit, so a write is sent only when the request differs
            ' from the last polled state. Servo_On reflects the new state only after the next
            ' ReadBase.
            If value <> Servo_On Then

                If value Then
                    Master.SetInput(StationID, 5, 36)
                Else
                    Master.SetInput(StationID, 5, 4)
                End If
            End If
        End Set
    End Property

    Public ReadOnly Property OnLine As Boolean
        Get
            Return StatusCode.GetBit(StatusCodeBit.POW)
        End Get
    End Property

    Public ReadOnly Property ALM As Boolean
        Get
            Return StatusCode.GetBit(StatusCodeBit.ALM)
        End Get
    End Property

    Public ReadOnly Property ALM_Code As AlarmType
        Get
            Return AlarmCode
        End Get
    End Property

    Public ReadOnly Property RDY As Boolean
        Get
            Return StatusCode.GetBit(StatusCodeBit.RDY)
        End Get
    End Property

    Public ReadOnly Property INP As Boolean
        Get
            Return StatusCode.GetBit(StatusCodeBit.INPOS)
        End Get
    End Property

    Public ReadOnly Property EL_P As Boolean
        Get
            Return StatusCode.GetBit(StatusCodeBit.PL)
        End Get
    End Property

    Public ReadOnly Property EL_N As Boolean
        Get
            Return StatusCode.GetBit(StatusCodeBit.NL)
        End Get
    End Property

    ''' <summary>
    ''' Length of DotPosition, 16 after construction; the point helpers use it as the valid index
    ''' range.
    ''' </summary>
    Public Function DotCount() As Integer
        Return DotPosition.Length
    End Function

    Public DotPosition() As Double
    Public DotMaxVel() As Double
    Public DotRun() As Boolean
    Public DotNote() As String

    ''' <summary>
    ''' Sets every run flag to False; Busy calls this when stopping.
    ''' </summary>
    Public Sub DotRunReset()
        Array.Clear(DotRun, 0, DotRun.Length)
    End Sub

    ''' <summary>
    ''' Out-of-range indexes return False instead of throwing. In range, the PositionQE test must
    ''' pass and the axis must be homed.
    ''' </summary>
    Public Function DotFlag(Num As Integer) As Boolean
        Select Case Num
            Case 0 To DotCount() - 1
                Return NT60_Modbus.PositionQE(Me, DotPosition(Num), False) And Home_OK
            Case Else
                Return False
        End Select
    End Function

    ''' <summary>
    ''' True when PositionQE passes at target plus offset, or when the position is strictly past it,
    ''' and only once homed. With point 2 at 50 and an offset of 1, position 51.5 passes.
    ''' </summary>
    Public Function Dot_GE(Num As Integer, Optional Offset As Double = 0) As Boolean
        Select Case Num
            Case 0 To DotCount() - 1
                Return (NT60_Modbus.PositionQE(Me, DotPosition(Num) + Offset, False) Or Position > DotPosition(Num) + Offset) And Home_OK
            Case Else
                Return False
        End Select
    End Function

    ''' <summary>
    ''' Counterpart of Dot_GE for positions at or below target plus offset.
    ''' </summary>
    Public Function Dot_LE(Num As Integer, Optional Offset As Double = 0) As Boolean
        Select Case Num
            Case 0 To DotCount() - 1
                Return (NT60_Modbus.PositionQE(Me, DotPosition(Num) + Offset, False) Or Position < DotPosition(Num) + Offset) And Home_OK
            Case Else
                Return False
        End Select
    End Function

    ''' <summary>
    ''' Strict comparison without PositionQE, so a position exactly on the target gives False.
    ''' </summary>
    Public Function Dot_GT(Num As Integer, Optional Offset As Double = 0) As Boolean
        Select Case Num
            Case 0 To DotCount() - 1
                Return Position > DotPosition(Num) + Offset And Home_OK
            Case Else
                Return False
        End Select
    End Function

    Public Function Dot_LT(Num As Integer, Optional Offset As Double = 0) As Boolean
        Select Case Num
            Case 0 To DotCount() - 1
                Return Position < DotPosition(Num) + Offset And Home_OK
            Case Else
                Return False
        End Select
    End Function

    ''' <summary>
    ''' Same test as DotFlag.
    ''' </summary>
    Public Function Dot_EQ(Num As Integer) As Boolean
        Select Case Num
            Case 0 To DotCount() - 1
                Return NT60_Modbus.PositionQE(Me, DotPosition(Num), False) And Home_OK
            Case Else
                Return False
        End Select
    End Function

    ''' <summary>
    ''' Timer behind RunTime; nothing in this class starts it.
    ''' </summary>
    Friend St As New Stopwatch

    Public ReadOnly Property RunTime As Long
        Get
            Return St.ElapsedMilliseconds
        End Get
    End Property

    ''' <summary>
    ''' Stopwatch.Reset both stops and zeroes the timer, so RunTime reads 0 until the timer is
    ''' started again.
    ''' </summary>
    Public Sub RestTime()
        St.Reset()
    End Sub


End Class
