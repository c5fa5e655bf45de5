Imports System.IO.Ports

''' <summary>
''' The device instances and their start. InitDevices creates and opens each device whose section
''' in PLC.ConfigPath names a port or address (an empty value leaves the device out; RS485 is always
''' there, unopened, for its screen), and starts the polls that keep RS485, ST03D, ST06D and robot
''' values current while the PLC runs.
''' </summary>
Partial Public Class PLC
    ''' <summary>
    ''' This is the only device that always exists, even when the "COM" key of [Setting] is empty.
    ''' In that case it is just never initialised or polled.
    ''' </summary>
    Public Shared RS485 As New RS485
    ''' <summary>
    ''' These start empty so that loops in DevicesScan and CloseDevices run zero times until
    ''' InitDevices resizes the arrays.
    ''' </summary>
    Public Shared ST03D As ST03D() = {}
    Public Shared ST06D As ST06D() = {}
    Public Shared ModbusMaster As ModbusRTU
    Public Shared BrtEncoder As BrtEncoderModbus
    Public Shared EPV As ProportionalValveEPV
    Public Shared PValve As ProportionalValve
    Public Shared NT60 As NT60_Modbus
    Public Shared PulseValve As EFD_PulseValve
    Public Shared AOTSensor As AOT
    Public Shared LK As LK3000
    Public Shared HESensor As HE200M
    Public Shared FPServer As FP_Server
    Public Shared Melsec As MelsecMC
    Public Shared Robots As ToshibaRobot() = {}
    Public Shared OmronSensor As OmronDSComm
    Public Shared Confocal As LEConfocal
    ''' <summary>
    ''' WithEvents lets the Handles clauses below attach each Tick handler when StartPoll's timer is
    ''' assigned to the field. A field that is never assigned gets no ticks.
    ''' </summary>
    Private Shared WithEvents RS485Poll As PLC_Timer, ST03DPoll As PLC_Timer, ST06DPoll As PLC_Timer
    ''' <summary>
    ''' This runs parallel to Robots. Entry i is the X jog address of robot i, or -1 when it has
    ''' none.
    ''' </summary>
    Private Shared RobotJogAddr As Double() = {}

    ''' <summary>
    ''' Every value comes from ConfigPath. The default of "" is how an absent key reads as "device
    ''' not fitted".
    ''' </summary>
    Private Shared Function Ini(Section As String, Key As String, Optional DefaultValue As String = "") As String
        Return GetINI(Section, Key, DefaultValue, ConfigPath)
    End Function

    ''' <summary>Call once after PLC.Init and PLC.Run.</summary>
    Public Shared Sub InitDevices()
        If Ini("Setting", "COM") <> "" Then
            ' The shared counts and baud rates must be set before RS485.Init, and the poll tick
            ' later loops over DTC_Count and ST03D_Count. Val gives 0 for a missing or non-numeric
            ' value.
            PLCAP.RS485.DTC_Count = Val(Ini("Setting", "DTC_Count", "0"))
            PLCAP.RS485.ST03D_Count = Val(Ini("Setting", "ST03D_Count", "0"))
            PLCAP.RS485.DTC_BaudRate = Val(Ini("Setting", "DTC_BaudRate", "9600"))
            PLCAP.RS485.ST03D_BaudRate = Val(Ini("Setting", "ST03D_BaudRate", "9600"))
            WatchDataReceived(RS485)
            ' The poll starts only when Init reports success, at the interval RS485 itself
            ' supplies.
            If RS485.Init() Then RS485Poll = StartPoll("RS485", RS485.Interval)
        End If

        PLCAP.ST03D.Count = Val(Ini("ST03D", "Count", "0"))
        ' A count of 0 gives ReDim(-1), an empty array, so the loop and the poll below are both
        ' skipped.
        ReDim ST03D(PLCAP.ST03D.Count - 1)
        For i = 0 To ST03D.Length - 1
            ' The keys are numbered from 1 while the array starts at 0. For example, key COM1 =
            ' "5" gives ST03D(0) the port "COM5".
            ST03D(i) = New ST03D With {.PortName = "COM" & Ini("ST03D", "COM" & (i + 1))}
            WatchDataReceived(ST03D(i))
            ST03D(i).Init()
        Next
        If ST03D.Length > 0 Then ST03DPoll = StartPoll("ST03D", PLCAP.ST03D.Interval)

        PLCAP.ST06D.Count = Val(Ini("ST06D", "Count", "0"))
        ReDim ST06D(PLCAP.ST06D.Count - 1)
        For i = 0 To ST06D.Length - 1
            ST06D(i) = New ST06D With {.PortName = "COM" & Ini("ST06D", "COM" & (i + 1))}
            WatchDataReceived(ST06D(i))
            ST06D(i).Init()
        Next
        If ST06D.Length > 0 Then ST06DPoll = StartPoll("ST06D", PLCAP.ST06D.Interval)

        If Ini("ModbusRTU", "COM") <> "" Then
            ' One Modbus master is shared by the encoder and the EPV valve. Both are built on it
            ' before the port is opened.
            ModbusMaster = New ModbusRTU("COM" & Ini("ModbusRTU", "COM"), Val(Ini("ModbusRTU", "BaudRate", "9600")))
            BrtEncoder = New BrtEncoderModbus(ModbusMaster, Val(Ini("ModbusRTU", "EncoderCount", "0")), Val(Ini("ModbusRTU", "CircleAddr", "0")), ModbusMaster.BaudRate)
            EPV = New ProportionalValveEPV(ModbusMaster, ModbusMaster.BaudRate)
            ModbusMaster.ModbusOpen()
        End If

        If Ini("ProportionalValve", "COM") <> "" Then
            PValve = New ProportionalValve
            PValve.SetPort(Val(Ini("ProportionalValve", "COM")))
            WatchDataReceived(PValve)
            Try
                ' A failed open does not abort InitDevices. It only raises the valve's ALM flag.
                PValve.Open()
            Catch ex As Exception
                PValve.ALM = True
            End Try
        End If

        If Ini("NT60", "COM") <> "" Then
            NT60 = New NT60_Modbus(Val(Ini("NT60", "COM")))
            Try
                NT60.Open()
            Catch ex As Exception
                Debug.WriteLine(ex.Message)
            End Try
            ' Axis settings come from a separate file under AppDataPath, in one section
            ' "Axis.<Num>" per axis.
            Dim Path = AppDataPath & NtAxis.PLC_INI_Path
            For i = 0 To Val(Ini("NT60", "AxisCount", "0")) - 1
                Dim a As New NtAxis(NT60)
                NT60.Axis.Add(a)
                Try ' a drive that does not answer times out; the others still start
                    a.Init(Val(GetINI("Axis." & a.Num, "TurnDistance", "10", Path)))
                Catch ex As Exception
                    Debug.WriteLine(ex.Message)
                End Try
                a.Remarks = GetINI("Axis." & a.Num, "Remarks", "", Path)
                a.Unit = Val(GetINI("Axis." & a.Num, "Unit", "0", Path))
                a.MaxVel = Val(GetINI("Axis." & a.Num, "MaxVel", "10000", Path))
                a.JogFast = Val(GetINI("Axis." & a.Num, "JogFast", "1", Path))
                a.JogSlow = Val(GetINI("Axis." & a.Num, "JogSlow", "1", Path))
            Next
            ' Run comes after the loop, so every axis is already in NT60.Axis when it starts.
            NT60.Run()
        End If

        If Ini("EFD", "COM") <> "" Then
            PulseValve = New EFD_PulseValve(Val(Ini("EFD", "COM")))
            WatchDataReceived(PulseValve)
            ' Init runs only when the port actually opened.
            If PulseValve.SerialPort_Open() Then PulseValve.Init()
        End If
        If Ini("AOT", "COM") <> "" Then
            AOTSensor = New AOT(Val(Ini("AOT", "COM")), Val(Ini("AOT", "BaudRate", "9600")))
            WatchDataReceived(AOTSensor)
            AOTSensor.SerialPort_Open()
        End If
        If Ini("LK3000", "COM") <> "" Then
            LK = New LK3000(Val(Ini("LK3000", "COM")))
            LK.SerialPort_Open()
        End If
        If Ini("HE200M", "COM") <> "" Then
            HESensor = New HE200M(Val(Ini("HE200M", "COM")))
            WatchDataReceived(HESensor)
            HESensor.SerialPort_Open()
        End If
        If Ini("FP_Server", "COM") <> "" Then
            FPServer = New FP_Server(Val(Ini("FP_Server", "COM"))) With {.Station = Val(Ini("FP_Server", "Station", "1"))}
            WatchDataReceived(FPServer)
            FPServer.SerialPort_Open()
        End If

        If Ini("MelsecMC", "IP") <> "" Then
            Melsec = New MelsecMC With {.PLC_IP = Ini("MelsecMC", "IP"), .port = Val(Ini("MelsecMC", "Port", "1025"))}
            Melsec.Tcp_Client()
        End If

        ' A missing Count gives empty Robots and RobotJogAddr arrays of the same length.
        ReDim Robots(Val(Ini("Robot", "Count", "0")) - 1)
        ReDim RobotJogAddr(Robots.Length - 1)
        For i = 0 To Robots.Length - 1
            Robots(i) = New ToshibaRobot(Ini("Robot", "IP" & (i + 1), "127.0.0.1"), Val(Ini("Robot", "Port" & (i + 1), "0")))
            Robots(i).PresetAngleAddr = Val(Ini("Robot", "PresetAngleAddr" & (i + 1), "0"))
            Dim Jog = Ini("Robot", "JogAddr" & (i + 1))
            ' A blank JogAddr stores -1, which DevicesScan skips. "0" is a real address 0.
            RobotJogAddr(i) = If(Jog = "", -1, Val(Jog))
            Robots(i).TcpConnect()
            Robots(i).StartPoll()
        Next

        If Ini("Omron", "IP") <> "" Then
            OmronSensor = New OmronDSComm(Ini("Omron", "IP"))
            OmronSensor.Open()
        End If
        ' Because AndAlso short-circuits, LEConfocal.Init runs only when a ParamFile is
        ' configured. Device 0 is opened only when Init reports at least one device.
        If Ini("LEConfocal", "ParamFile") <> "" AndAlso LEConfocal.Init(Val(Ini("LEConfocal", "DeviceType", "0"))) AndAlso LEConfocal.DeviceCnt > 0 Then
            Confocal = New LEConfocal(0)
            Confocal.Open(Ini("LEConfocal", "ParamFile"), Ini("LEConfocal", "LWFile"))
        End If
    End Sub

    ''' <summary>
    ''' The devices' part of one scan: the jog buttons of each robot with a JogAddr (X JogAddr+0.00
    ''' to +0.07, its panel's buttons) and of each NT60 axis.
    ''' </summary>
    Friend Shared Sub DevicesScan()
        ' JOG uses the internal timers from InternalTimAddr, as Cylinder does.
        Tim_Internal = True
        For i = 0 To Robots.Length - 1
            If RobotJogAddr(i) >= 0 Then Robots(i).JOG(RobotJogAddr(i), False, Robots(i).Coordinate)
        Next
        ' The flag is cleared before the NT60 loop, so the axes jog without the internal timers.
        Tim_Internal = False
        If NT60 IsNot Nothing Then
            For Each a In NT60.Axis
                NT60.JOG(True, a)
            Next
        End If
    End Sub

    ''' <summary>Stops the polls and closes every device InitDevices opened.</summary>
    Public Shared Sub CloseDevices()
        ' The polls stop before the ports they read are closed further down.
        For Each Poll In {RS485Poll, ST03DPoll, ST06DPoll}
            If Poll IsNot Nothing Then Poll.Stop()
        Next
        For Each Robot In Robots
            Robot.Dispose()
        Next
        If NT60 IsNot Nothing Then NT60.Stop()
        If Melsec IsNot Nothing Then Melsec.Close()
        If OmronSensor IsNot Nothing Then OmronSensor.Close()
        If Confocal IsNot Nothing Then Confocal.Close()
        If ModbusMaster IsNot Nothing Then ModbusMaster.Time.Stop()
        ' Every serial device is handled as a SerialPort, followed by the ST03D and ST06D arrays.
        ' Absent (Nothing) and already closed ports are skipped.
        For Each p As SerialPort In New SerialPort() {RS485, ModbusMaster, PValve, PulseValve, AOTSensor, LK, HESensor, FPServer}.Concat(ST03D).Concat(ST06D)
            If p IsNot Nothing AndAlso p.IsOpen Then p.Close()
        Next
    End Sub

    Private Shared Function StartPoll(Name As String, Interval As Integer) As PLC_Timer
        ' The timer starts before StartPoll returns it. Its ticks reach a handler only once the
        ' caller stores it in a WithEvents field.
        Dim Timer As New PLC_Timer(Name, Interval)
        Timer.Start()
        Return Timer
    End Function

    ''' <summary>
    ''' Reads PV and SV of every temperature controller, the rest of the values for the one shown
    ''' on the open panel, and the weight of every weighing module on the bus.
    ''' </summary>
    Private Shared Sub RS485Poll_Tick(Name As String, Interval As Integer) Handles RS485Poll.Tick
        ' This value is reused by every read. When a read fails, the stored array value keeps its
        ' previous content.
        Dim v As Integer
        For i = 0 To PLCAP.RS485.DTC_Count - 1
            ' Bus address = index + 1, so controller 0 answers at address 1.
            Dim a = CByte(i + 1)
            If RS485.Read_Data(a, &H1000, v) Then RS485.PV(i) = v
            If RS485.Read_Data(a, &H1001, v) Then RS485.SV(i) = v
            ' Output, limits, compensation, alarms, current and RUN/AT are read only for the
            ' controller shown on the open panel. Every controller gets PV and SV.
            If PLCAP.RS485.DTC_Panel AndAlso a = PLCAP.RS485.DTC_Panel_Addr Then
                If RS485.Read_Data(a, &H1012, v) Then RS485.OUT_Value(i) = v
                If RS485.Read_Data(a, &H1037, v) Then RS485.OUT_Max(i) = v
                If RS485.Read_Data(a, &H1038, v) Then RS485.OUT_Min(i) = v
                If RS485.Read_Data(a, &H1016, v) Then RS485.补偿值(i) = v
                If RS485.Read_Data(a, &H1024, v) Then RS485.ALM_U(i) = v
                If RS485.Read_Data(a, &H1025, v) Then RS485.ALM_D(i) = v
                If RS485.Read_Data(a, &H102B, v) Then RS485.CT_Current(i) = v
                If RS485.Read_Data(a, &H814, v) Then RS485.RUN(i) = v <> 0
                If RS485.Read_Data(a, &H813, v) Then RS485.AT(i) = v <> 0
            End If
        Next
        For i = 0 To PLCAP.RS485.ST03D_Count - 1
            ' The weighing modules share the same bus and addresses from 1 upward, just like the
            ' temperature controllers.
            If RS485.GetData(CByte(i + 1), PLCAP.RS485.Command_FUN.测量值, v) Then RS485.ST03D_Weight(i) = v
        Next
    End Sub

    Private Shared Sub ST03DPoll_Tick(Name As String, Interval As Integer) Handles ST03DPoll.Tick
        For Each Scale In ST03D
            Dim v As Integer, Sw = Stopwatch.StartNew()
            ' RunTime records the time of this one request in milliseconds, whether or not the
            ' read succeeded.
            If Scale.GetData(PLCAP.ST03D.Command_FUN.测量值, v) Then Scale.Weight = v
            Scale.RunTime = Sw.ElapsedMilliseconds
        Next
    End Sub

    ''' <summary>Reads the six channel values (two words each, high word first) of every ST-06D.</summary>
    Private Shared Sub ST06DPoll_Tick(Name As String, Interval As Integer) Handles ST06DPoll.Tick
        For i = 0 To ST06D.Length - 1
            Dim d As BaseStructure.Bit16_Base() = Nothing
            ' The station address here is i itself, not i + 1. A reply is used only when it holds
            ' all 12 words.
            If ST06D(i).ReadData(CByte(i), PLCAP.ST06D.CommandCode.PV1, 12, d) AndAlso d IsNot Nothing AndAlso d.Length = 12 Then
                For ch = 0 To 5
                    ' The high word comes first. For example, words 1 and 2 give (1 << 16) Or 2 =
                    ' 65538.
                    ST06D(i).Weight(ch) = (CInt(d(ch * 2).U) << 16) Or d(ch * 2 + 1).U
                Next
            End If
        Next
    End Sub
End Class
