Imports System.IO.Ports
Imports System.Reflection
Imports Devices
Imports DS = Omron.Cxap.Modules.DisplacementSensorSDK.DSComm
Imports XT = XT_MotionControler_Client_Lib.XT_Controler

''' <summary>The devices as PLC.InitDevices creates them from a configuration naming each: serial ones on socat
''' pseudo-terminal pairs (COMn in the working folder, the stand-in on COMns), TCP ones on stand-ins on 127.0.0.1.</summary>
Public Class DeviceRig
    Implements IDisposable
    ''' <summary>
    ''' The socat processes, one per port pair; Dispose kills them.
    ''' </summary>
    Private ReadOnly Socat As New List(Of Process)
    ''' <summary>
    ''' The serial devices the program talks to. Each is started on the "s" end of a port pair, and
    ''' the program opens the other end.
    ''' </summary>
    Public ReadOnly Bus As New RS485Bus, Scale As New RS485Bus, Ch6 As New ModbusSlave, Line As New ModbusSlave, Drive As New NT60Drive(1)
    Public ReadOnly Efd As New EfdValveController With {.OnTime = 12.5, .Cycle = 20, .DispenseCount = 7, .ShotsCount = 42, .TemperatureSV = 30.5, .Temperature = 29.5, .StackTemperature = 31}
    Public ReadOnly Aot As New AotSensor, Lk As New LK3000Sensor, He As New ModbusSlave, Fp As New FpMaster, Mc As New MelsecPlc
    Public ReadOnly Robot As New RobotController With {.X = 12.5F, .Y = -3.25F, .Z = 40, .C = 30, .Hand = 2}

    Public Sub New()
        Program.Start()
        ' A failed start is cleaned up before rethrowing, because a constructor that throws
        ' returns no object that anyone could dispose.
        Try : Start() : Catch : Dispose() : Throw : End Try
    End Sub

    Private Sub Start()
        ' Eleven pairs: COM1 to COM11 for the program, COM1s to COM11s for the devices below. Pair
        ' 11 has nothing on its far end and serves the tests where nothing answers.
        For n = 1 To 11
            Dim L = If(n = 10, "Com10", "COM" & n)
            ' Stale links are removed first, so the wait below only sees links made by this socat.
            IO.File.Delete(L) : IO.File.Delete($"COM{n}s") ' links a killed socat left
            Socat.Add(Process.Start(New ProcessStartInfo("socat", $"pty,raw,echo=0,link={L} pty,raw,echo=0,link=COM{n}s") With {.UseShellExecute = False}))
            Dim Sw = Stopwatch.StartNew()
            ' Each pair gets up to 3 s for socat to create both links before the next pair starts.
            Do Until IO.File.Exists(L) AndAlso IO.File.Exists($"COM{n}s") OrElse Sw.ElapsedMilliseconds > 3000 : Threading.Thread.Sleep(5) : Loop
        Next
        Bus.Controllers(1) = New DtcController : Bus.Controllers(2) = New DtcController
        ' Two temperature controllers at stations 1 and 2. Station 1 holds 253 at &H1000 and 300
        ' at &H1001, which the RS485 test shows as 25.3 and 30.0.
        Bus.Controllers(1)(&H1000) = 253 : Bus.Controllers(1)(&H1001) = 300 : Bus.Controllers(2)(&H1000) = 180 : Bus.Controllers(2)(&H1001) = 200
        Bus.Modules(1) = New ST03DModule : Bus.Modules(1).Values(1) = 1000
        ' A negative value on the second bus checks signed reading: ST03D(0) reads -250.
        Scale.Modules(1) = New ST03DModule : Scale.Modules(1).Values(1) = -250
        Ch6.Unit(1).HoldingRegisters(13) = 77
        ' On Line, station 1 carries the encoder (count 100 at register 0, 7 at register 25),
        ' station 5 the pressure valve, and station 9 is the general Modbus slave.
        Line.Unit(1).HoldingRegisters(0) = 100 : Line.Unit(1).HoldingRegisters(25) = 7 : Line.Unit(5).HoldingRegisters(0) = 0
        Line.Unit(9).InputRegisters(3) = 4321 : Line.Unit(9).Inputs(2) = True
        Aot.Values(10) = 12.5 : Lk.Raw(0) = 1.5 : Lk.Raw(1) = 2.25
        ' &HFFC9 read as a signed word is -55, the temperature the sensor test expects; 615 is the
        ' humidity.
        He.Unit(3).HoldingRegisters(0) = &HFFC9 : He.Unit(3).HoldingRegisters(1) = 615
        Robot.SystemOut(23) = True : Robot.SystemOut(17) = True
        ' Each device listens on the "s" end of the pair whose program end devices.ini names by
        ' its COM number.
        Bus.Start("COM1s") : Scale.Start("COM2s") : Ch6.Start("COM3s", 38400) : Line.Start("COM4s") : Drive.Start("COM5s", 115200)
        Efd.Start("COM6s", 115200) : Aot.Start("COM7s") : Lk.Start("COM8s") : He.Start("COM9s") : Fp.Start("COM10s", 115200)
        ' le.cfg only needs to exist; its path is given for both confocal files.
        IO.File.WriteAllText("le.cfg", "x")
        ' Mc.Start and Robot.Start return the TCP ports they listen on, and those ports are
        ' written into the file for the program to connect to.
        IO.File.WriteAllText("devices.ini", String.Join(vbLf,
            "[Setting]", "COM=1", "DTC_Count=2", "ST03D_Count=1", "[ST03D]", "Count=1", "COM1=2", "[ST06D]", "Count=1", "COM1=3",
            "[ModbusRTU]", "COM=4", "EncoderCount=1", "CircleAddr=200", "[NT60]", "COM=5", "AxisCount=1", "[EFD]", "COM=6", "[AOT]", "COM=7",
            "[LK3000]", "COM=8", "[HE200M]", "COM=9", "[FP_Server]", "COM=10", "Station=1", "[MelsecMC]", "IP=127.0.0.1", "Port=" & Mc.Start(),
            "[Robot]", "Count=1", "IP1=127.0.0.1", "Port1=" & Robot.Start(), "JogAddr1=200", "PresetAngleAddr1=210",
            "[Omron]", "IP=127.0.0.1", "[LEConfocal]", "DeviceType=0", "ParamFile=" & IO.Path.GetFullPath("le.cfg"), "LWFile=" & IO.Path.GetFullPath("le.cfg")))
        Dim Old = PLC.ConfigPath
        PLC.ConfigPath = IO.Path.GetFullPath("devices.ini")
        ' ConfigPath is restored even when InitDevices throws, so other tests keep the usual
        ' configuration.
        Try : PLC.InitDevices() : Finally : PLC.ConfigPath = Old : End Try
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The program side closes before the device ends stop. The robot list and NT60 are then
        ' cleared so no later test reaches a closed device.
        PLC.CloseDevices()
        PLC.Robots = {} : PLC.NT60 = Nothing
        For Each d As SerialDevice In {Bus, Scale, Ch6, Line, Drive, Efd, Aot, Lk, He, Fp} : d.Stop() : Next
        Mc.Stop() : Robot.Stop()
        ' Killing socat removes the port pairs last, after both ends are closed.
        For Each p In Socat : p.Kill() : Next
    End Sub
End Class

Public Class DeviceTests
    Implements IClassFixture(Of DeviceRig)
    Private ReadOnly Rig As DeviceRig

    ''' <summary>
    ''' Program.Start runs for each test, while the rig is created once for the class and shared.
    ''' </summary>
    Public Sub New(Rig As DeviceRig)
        Program.Start()
        Me.Rig = Rig
        PLC.SetUser(_User.景泰, UserChageMode.Man, "t")
        PLC.WR(902).B(0) = True ' manual mode of program 0
        PLC.WR(906).B(0) = True ' door 0 closed
    End Sub

    Private Shared Function Until(Cond As Func(Of Boolean), Optional Ms As Integer = 3000) As Boolean
        Dim Sw = Stopwatch.StartNew()
        ' DoEvents lets form timers and handlers run on the test thread while it waits.
        Do Until Cond() OrElse Sw.ElapsedMilliseconds > Ms : Application.DoEvents() : Threading.Thread.Sleep(5) : Loop
        ' The condition is checked once more, so the result is its state at the end, even if it
        ' turned true at the deadline.
        Return Cond()
    End Function
    Private Shared Sub Raise(c As Control, Handler As String)
        ' Mouse handlers get a left click at (2, 2); all other handlers get empty args.
        c.GetType.GetMethod(Handler, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(c, {If(Handler = "OnMouseDown" OrElse Handler = "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 2, 2, 0), EventArgs.Empty)})
    End Sub
    ''' <summary>Presses Keys on the next modal dialog (keypad or message box) once it opens (within 10 s); a dialog without them is closed.</summary>
    Private Shared Sub Answer(ParamArray Keys As String())
        ' Set up before the click that opens the dialog. It waits up to 10 s for a dialog to
        ' appear, then gives up by disposing itself.
        Dim t As New Timer With {.Interval = 50}, Deadline = Now.AddSeconds(10)
        AddHandler t.Tick, Sub()
                               Dim f = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(o) o.Visible AndAlso o.Modal)
                               If f Is Nothing Then
                                   If Now > Deadline Then t.Dispose()
                                   Return
                               End If
                               ' Disposed before pressing, so the keys go to this one dialog only.
                               t.Dispose()
                               Try
                                   ' Keys are found by button text. A missing key throws, and the
                                   ' dialog is then closed instead of leaving the test blocked.
                                   For Each k In Keys : Buttons(f).First(Function(b) b.Text = k).PerformClick() : Next
                               Catch
                                   f.Close()
                               End Try
                           End Sub
        t.Start()
    End Sub
    Private Shared Function Buttons(c As Control) As IEnumerable(Of Button)
        ' The search does not look inside a Button for further buttons.
        Return c.Controls.Cast(Of Control).SelectMany(Function(x) If(TypeOf x Is Button, {DirectCast(x, Button)}, Buttons(x)))
    End Function

    <Fact>
    Public Sub ModbusRtuSendsTheRequestFrameAndReportsWrongAndMissingReplies()
        ' A fresh master on COM11, the pair with nothing on its far end, so the test plays the
        ' slave itself on COM11s.
        Dim m As New ModbusRTU("COM11", 9600)
        Using s As New SerialPort("COM11s", 9600)
            ' Bytes left over from earlier use of the port are dropped, so Sent holds only this
            ' request.
            s.Open() : s.DiscardInBuffer()
            m.ModbusOpen() : m.Time.Stop()
            Dim Sent(7) As Byte
            ' A background task reads exactly the 8-byte request and then sends Reply, while the
            ' main thread makes the call and waits for the task.
            Dim Exchange = Function(Reply As Byte())
                               Dim t = Task.Run(Sub()
                                                    Dim n = 0
                                                    Do While n < 8 : n += s.Read(Sent, n, 8 - n) : Loop
                                                    s.Write(Reply, 0, Reply.Length)
                                                End Sub)
                               Dim r = m.ReadHoldingRegisters(1, 0, 1)
                               t.Wait()
                               Return r
                           End Function
            ' The reply: station 1, function 3, 2 data bytes, value 0x002A = 42, then the CRC.
            Assert.Equal({42US}, Exchange({1, 3, 2, 0, 42, &H39, &H9B}))
            ' The request: station 1, function 3, start register 0, count 1, then the CRC, low
            ' byte first.
            Assert.Equal(New Byte() {1, 3, 0, 0, 0, 1, &H84, &HA}, Sent)
            Assert.False(m.Alarm)
            ' A reply from another station raises the alarm with the station asked.
            Assert.Empty(Exchange({2, 3, 2, 0, 42, &H7D, &H9B}))
            Assert.True(m.Alarm AndAlso m.AlarmID = 1)
            ' No reply: an empty result, the alarm left as it was.
            m.Alarm = False
            ' Nothing answers this time, so the result is empty.
            Assert.Empty(m.ReadHoldingRegisters(1, 0, 1))
            Assert.False(m.Alarm)
            ' A write's echo that arrives in two pieces is still a success.
            s.DiscardInBuffer()
            Dim Echo = Task.Run(Sub()
                                    Dim n = 0
                                    Do While n < 8 : n += s.Read(Sent, n, 8 - n) : Loop
                                    ' The echo is the request's own 8 bytes, sent as 1 byte and
                                    ' then, 100 ms later, the other 7.
                                    s.Write(Sent, 0, 1) : Threading.Thread.Sleep(100) : s.Write(Sent, 1, 7)
                                End Sub)
            Assert.True(m.WriteSingleRegister(1, 0, 5))
            Echo.Wait()
            Assert.False(m.Alarm)
            m.Close()
        End Using
    End Sub

    <Fact>
    Public Sub ModbusRtuFunctionCodesReadAndWriteTheSlave()
        ' Station 9 of Line answers the program's own Modbus master.
        Dim m = PLC.ModbusMaster, u = Rig.Line.Unit(9)
        ' Three registers written from 10 end at register 12, which holds the last value, 3.
        Assert.True(m.WriteMultipleRegisters(9, 10, {1US, 2US, 3US}) AndAlso u.HoldingRegisters(12) = 3)
        Assert.Equal({1US, 2US, 3US}, m.ReadHoldingRegisters(9, 10, 3))
        Assert.Equal({4321US}, m.ReadInputRegisters(9, 3, 1))
        Assert.True(m.WriteSingleRegister(9, 40, 555) AndAlso u.HoldingRegisters(40) = 555)
        Assert.True(m.WriteSingleCoil(9, 7, True) AndAlso u.Coils(7))
        ' Ten coils from 20: the first (True) goes to coil 20, the second (False) to 21, the last
        ' (True) to 29.
        Assert.True(m.WriteMultipleCoils(9, 20, {True, False, True, True, False, False, False, False, True, True}) AndAlso u.Coils(29) AndAlso Not u.Coils(21))
        Dim c = m.ReadCoils(9, 20, 10)
        Assert.True(c(0) AndAlso Not c(1) AndAlso c(2) AndAlso c(9))
        ' Input 2 was set in the rig and input 3 was not.
        Dim i = m.ReadInputs(9, 0, 8)
        Assert.True(i(2) AndAlso Not i(3))
    End Sub

    <Fact>
    Public Sub EncoderCountsTurnsIsZeroedAndTurnedAndTheValveTakesItsPressure()
        Dim Enc = PLC.BrtEncoder.EncodeValue(0), Reg = Rig.Line.Unit(1).HoldingRegisters
        ' The first poll copies the count 100 to DT(201), with the turn at 0.
        Assert.True(Until(Function() PLC.DT(201).U = 100 AndAlso Enc.Circle = 0))
        ' A jump of more than half a turn (PPR 1024) is a pass through zero.
        Reg(0) = 1000
        ' From 100 to 1000 is a jump of 900, more than 512, so it counts as going backwards
        ' through zero. The turn in DT(200) becomes -1, and ToPls is -1 × 1024 + 1000 = -24.
        Assert.True(Until(Function() Enc.SingleValue = 1000))
        Assert.Equal(-1S, PLC.DT(200).S)
        Assert.Equal(-24, Enc.ToPls)
        ' This is register 25 of station 1, set to 7 in the rig.
        Assert.Equal(7US, PLC.BrtEncoder.ReadEncoderValue2(0))
        ' Zeroing takes the turn from the count read back: above half a turn is turn -1.
        PLC.DT(200).S = 5
        ' The count read back is 1000, above 512, which gives turn -1; zeroing writes 1 to
        ' register 8.
        Assert.True(PLC.BrtEncoder.WriteEncoderZero(0) AndAlso Reg(8) = 1 AndAlso Enc.Circle = -1)
        Assert.True(PLC.BrtEncoder.WriteEncoderDirectiono(0, BrtEncoderModbus.Dir.CCW) AndAlso Reg(9) = 1)
        Dim v = Rig.Line.Unit(5).HoldingRegisters
        ' The valve is station 5: the pressure setpoint goes to register 0, and zeroing writes 1
        ' to register 3.
        Assert.True(PLC.EPV.PressureSet(5, 300) AndAlso v(0) = 300)
        ' Changed on the device side, so the read that follows has to come from the device.
        v(0) = 321
        Assert.Equal(321US, PLC.EPV.PressureGet(5))
        Assert.True(PLC.EPV.ZeroSet(5) AndAlso v(3) = 1)
        ' A poll whose read gets no answer leaves the turn and the count as they were.
        Dim m As New ModbusRTU("COM11", 9600), Saved = {PLC.DT(240).U, PLC.DT(241).U}
        m.ModbusOpen() : m.Time.Stop()
        Try
            ' Known turn and count before the poll. This encoder is bound to words 240 and 241 on
            ' COM11, where nothing answers.
            PLC.DT(240).S = 0 : PLC.DT(241).U = 1000
            Dim b As New BrtEncoderModbus(m, 1, 240)
            ' EncodeEx is the private poll step, called once directly.
            b.GetType.GetMethod("EncodeEx", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(b, Nothing)
            Assert.True(PLC.DT(240).S = 0 AndAlso PLC.DT(241).U = 1000)
        Finally
            ' The words are restored because DT is shared with the other tests.
            m.Close() : PLC.DT(240).U = Saved(0) : PLC.DT(241).U = Saved(1)
        End Try
    End Sub

    <Fact>
    Public Sub NT60AxisHomesMovesJogsAndKeepsItsRegisters()
        Dim nt = PLC.NT60, ax = nt.Axis(0)
        ' The drive starts ready with its servo off. Each later step waits until the axis state
        ' reflects the command.
        Assert.True(Until(Function() ax.RDY AndAlso Not ax.Servo_On))
        ax.Servo_On = True
        Assert.True(Until(Function() ax.Servo_On))
        ax.Homeing = True
        Assert.True(Until(Function() ax.Home_OK AndAlso Not ax.Homeing))
        ' An absolute move to 5; the next line waits for the position to settle within 0.0001.
        Assert.True(nt.PMove(ax, 5, 10, 100, Posi_Mode.绝对))
        Assert.True(Until(Function() Math.Abs(ax.Position - 5) < 0.0001))
        ' Jog through the scan: a press steps 0.01, holding runs to the upper limit.
        ax.JOG_P = True
        Assert.True(Until(Function() Math.Abs(ax.Position - 5.01) < 0.0001))
        Assert.True(Until(Function() Math.Abs(ax.Position - ax.MaxPos) < 0.001))
        ax.JOG_P = False
        ' JogSpeed 50 appears in register 77 of station 1 as 300, and GetJogSpeed reads the same
        ' 300 back.
        ax.JogSpeed = 50
        Assert.Equal(300US, Rig.Drive.Unit(1).HoldingRegisters(77))
        Dim r As New BaseStructure.Bit16_Base
        Assert.True(nt.GetJogSpeed(1, r) AndAlso r.S = 300)
    End Sub

    <Fact>
    Public Sub RS485ScreenShowsAndSetsTheTemperatureControllers()
        Dim r = PLC.RS485, Dtc = Rig.Bus.Controllers(1)
        ' Both controllers' PV and SV are polled into PLC.RS485 as stored; 253 shows on the form
        ' as 25.3.
        Assert.True(Until(Function() r.PV(0) = 253 AndAlso r.SV(0) = 300 AndAlso r.PV(1) = 180 AndAlso r.SV(1) = 200))
        ' A word, and two words with the second first.
        Dim v As Integer
        Assert.True(r.Read_Data(1, &H1000, v, True) AndAlso v = 253)
        ' With False, two words are read and the second is the high word: 300 << 16 Or 253.
        Assert.True(r.Read_Data(1, &H1000, v, False) AndAlso v = (300 << 16 Or 253))
        Dim f As New RS485Form
        f.Show()
        Try
            Assert.True(Until(Function() f.PV.Text = "25.3" AndAlso f.SV.Text = "30.0"))
            ' Each Answer is set up before the click, because the click blocks in the keypad until
            ' it is answered. 45 is written in tenths, as 450 at &H1001.
            Answer("4", "5", "OK") : Raise(f.SV, "OnClick")
            Assert.Equal(450US, Dtc(&H1001))
            Answer("8", "0", "OK") : Raise(f.OUT_U, "OnClick")
            Assert.Equal(800US, Dtc(&H1037))
            Answer("2", "OK") : Raise(f.ALM_U, "OnClick")
            Assert.Equal(20US, Dtc(&H1024))
            ' -2.5 in tenths is -25, written as the 16-bit word &HFFE7.
            Answer("-", "2", ".", "5", "OK") : Raise(f.温度误差, "OnClick")
            Assert.Equal(&HFFE7US, Dtc(&H1016))
            ' Double-clicking Run toggles it: the first double-click writes 1 at &H814, the second
            ' writes 0.
            Raise(f.Run, "OnDoubleClick")
            Assert.Equal(1US, Dtc(&H814))
            Raise(f.AT, "OnDoubleClick")
            Assert.Equal(1US, Dtc(&H813))
            Assert.True(Until(Function() f.SV.Text = "45.0" AndAlso f.OUT_U.Text = "80.0" AndAlso f.温度误差.Text = "-2.5" AndAlso f.Run.BackColor = Drawing.Color.Lime AndAlso f.AT.BackColor = Drawing.Color.Orange))
            Raise(f.Run, "OnDoubleClick")
            Assert.Equal(0US, Dtc(&H814))
            ' Choosing the second controller switches the panel to station 2, and PV then shows
            ' its 180 as 18.0.
            f.编号.SelectedIndex = 1
            Assert.Equal(2S, RS485.DTC_Panel_Addr)
            Assert.True(Until(Function() f.PV.Text = "18.0"))
        Finally
            f.Close()
        End Try
    End Sub

    <Fact>
    Public Sub WeighingModulesReadZeroAndClearOnTheirScreens()
        Assert.True(Until(Function() PLC.RS485.ST03D_Weight(0) = 1000 AndAlso PLC.ST03D(0).Weight = -250 AndAlso PLC.ST06D(0).Weight(5) = 77))
        ' The zero value 1000 lands in value 3 of the scale's module.
        Assert.True(PLC.ST03D(0).SetData(ST03D.Command_FUN.零点值, 1000))
        Assert.Equal(1000, Rig.Scale.Modules(1).Values(3))
        Dim f3 As New ST03DForm, f6 As New ST06DForm, r As BaseStructure.Bit16_Base() = Nothing
        Try
            ' Coil 12 is set so the bit read through PC2 returns 1; Finally clears it again.
            Rig.Ch6.Unit(1).Coils(12) = True
            Assert.True(PLC.ST06D(0).ReadBit(0, ST06D.CommandCode.PC2, 1, r) AndAlso r.Length = 1 AndAlso r(0).U = 1)
            f3.Show()
            Assert.True(Until(Function() f3.PV.Text = "-250"))
            f6.Show()
            f6.编号.SelectedIndex = 2 ' channel 3: its words from 550 + 2 * 4
            Assert.Equal(558, f6.PlcNumInput1.Addr)
            ' A value written to DT(558) shows up on the input bound to that word.
            PLC.DT(558).S = 12
            Assert.True(Until(Function() f6.PlcNumInput1.Text = "12"))
            ' The button's confirmation is answered with OK, after which coil 13 is set.
            Answer("OK") : Raise(f6.MyButton1, "OnClick")
            Assert.True(Rig.Ch6.Unit(1).Coils(13))
        Finally
            Rig.Ch6.Unit(1).Coils(12) = False
            f3.Close() : f6.Close()
        End Try
    End Sub

    <Fact>
    Public Sub DevicesThatDoNotAnswerAreReported()
        Dim v As Integer, d As Double, t As HE200M.Data
        ' Shortened so the missing station fails quickly. Finally restores it because the delay is
        ' shared.
        RS485.DTC_ReturnDelay = 50
        Try
            ' Station 3 has no controller on the bus.
            Assert.False(PLC.RS485.Read_Data(3, &H1000, v))
            Assert.True(RS485.ALM)
        Finally
            RS485.DTC_ReturnDelay = 1000
        End Try
        ' Nothing sits behind AOT station 11 or HE200M station 7; the stations used elsewhere are
        ' 10 and 3.
        Assert.False(PLC.AOTSensor.Read_Data(11, d))
        Assert.True(PLC.AOTSensor.ALM)
        Assert.False(PLC.HESensor.Read_Data(7, t))
        Assert.True(PLC.HESensor.ALM)
        ' A missing NT60 drive times out within the port's ReadTimeout (1 s); the drive present still answers.
        Dim r As New BaseStructure.Bit16_Base, Sw = Stopwatch.StartNew()
        Assert.Throws(Of TimeoutException)(Function() PLC.NT60.GetJogSpeed(7, r))
        ' The call takes the port's 1 s read timeout, with up to 1.5 s of slack.
        Assert.InRange(Sw.ElapsedMilliseconds, 1000L, 2500L)
        Assert.True(PLC.NT60.GetJogSpeed(1, r))
        ' LK3000 on COM11, which has nothing on its far end, so the read times out.
        Dim k As New LK3000(11) With {.ReturnDelay = 50}
        Assert.True(k.SerialPort_Open())
        Assert.Equal(LK3000.ErrType.超时错误, k.Read_Value(d))
        k.SerialPort_Close()
    End Sub

    <Fact>
    Public Sub EfdControllerReportsAndTakesItsSettings()
        ' These values were read at start from the rig's controller. The off time is the cycle
        ' less the on time: 20 - 12.5 = 7.5.
        Dim v = PLC.PulseValve, e = Rig.Efd ' read by InitDevices (Init)
        Assert.True(v.ON_Time = 12.5 AndAlso v.Cycle = 20 AndAlso v.OFF_Time = 7.5 AndAlso v.DispenseCount = 7 AndAlso v.ShotsCount = 42 AndAlso v.PowerON AndAlso v.Mode = EFD_PulseValve.ModeType.Timed)
        Assert.True(v.TemperatureSV = 30.5 AndAlso v.Temperature = 29.5 AndAlso v.StackTemperature = 31)
        ' Continuous mode shows as 3 on the controller.
        Assert.True(v.SetMode(EFD_PulseValve.ModeType.Continuous) AndAlso e.Mode = 3)
        Assert.True(v.SetDispenseCount(25) AndAlso e.DispenseCount = 25)
        Assert.True(v.SetON_Time(3.25) AndAlso e.OnTime = 3.25)
        Assert.True(v.SetHeaterMode(EFD_PulseValve.HeaterStatusType.使能) AndAlso e.HeaterOn)
        Assert.True(v.SetHeaterTem(45.5) AndAlso e.TemperatureSV = 45.5)
        Assert.True(v.ValveON_OFF(True) AndAlso e.ValveOn AndAlso v.ValveON_OFF(False) AndAlso Not e.ValveOn)
        ' Rereads the controller: the shot count is now 43, one more than the rig's 42, after the
        ' valve was switched on once.
        Assert.True(v.ReadyValveStatus() AndAlso v.ShotsCount = 43 AndAlso v.ON_Time = 3.25 AndAlso v.Mode = EFD_PulseValve.ModeType.Continuous)
        e.Alarm = "03"
        Dim Alarm As String = Nothing
        Assert.True(v.ReadyAlarm(Alarm) AndAlso Alarm = "03")
        ' The off time goes out as the cycle; a time just below a whole number is rounded; a zero setpoint is taken.
        Assert.True(v.SetOFF_Time(4.75) AndAlso e.Cycle = 8)
        Assert.True(v.SetON_Time(2.999) AndAlso e.OnTime = 3)
        Assert.True(v.SetHeaterTem(0) AndAlso e.TemperatureSV = 0)
    End Sub

    <Fact>
    Public Sub SensorsReadTheirValuesAndTheDisplacementSensorZeroes()
        Dim d, d2 As Double
        Assert.True(PLC.AOTSensor.Read_Data(10, d) AndAlso d = 12.5)
        Assert.Equal(LK3000.ErrType.成功, PLC.LK.Read_Value(d, d2))
        Assert.True(d = 1.5 AndAlso d2 = 2.25)
        ' Zeroing makes the first reading 0, while the second channel keeps 2.25.
        Assert.Equal(LK3000.ErrType.成功, PLC.LK.Zero(True))
        Assert.Equal(LK3000.ErrType.成功, PLC.LK.Read_Value(d, d2))
        Assert.True(d = 0 AndAlso d2 = 2.25)
        Dim t As HE200M.Data
        Assert.True(PLC.HESensor.Read_Data(3, t) AndAlso t.T = -55 AndAlso t.RH = 615)
    End Sub

    <Fact>
    Public Sub FPServerAnswersTheMasterFromThePLCAreas()
        ' Input 0 of IO node 1 is the one the scan copies into X0.00.
        Dim m = Rig.Fp, In0 = XTControler.Card.IoNode(1).X(0).ID ' the input the scan reads into X0.00
        XT.SetInput(In0, 1)
        Assert.True(Until(Function() PLC.X(0.0)))
        ' RCSPX0000 reads contact X0000, and the answer gives its state after RCS.
        Assert.Equal("RCS1", m.Request("RCSPX0000"))
        XT.SetInput(In0, 0)
        Assert.True(Until(Function() Not PLC.X(0.0)))
        Assert.Equal("RCS0", m.Request("RCSPX0000"))
        PLC.DT(300).U = &H1234
        ' RCPD0030000300 reads DT300 through DT300 and answers with its value in hex, 1234.
        Assert.Equal("RCP1234", m.Request("RCPD0030000300"))
        ' The data CDAB is taken low byte first, so DT301 becomes &HABCD.
        Assert.Equal("WCP00", m.Request("WCPD0030100301CDAB"))
        Assert.Equal(&HABCDUS, PLC.DT(301).U)
        ' An unknown command is logged and not answered.
        Assert.Throws(Of TimeoutException)(Function() m.Request("XYZ", 300))
        Assert.True(FP_Server.History.Contains("命令格式有误"))
    End Sub

    <Fact>
    Public Sub MelsecReadsAndWritesThePLCAndReportsARefusedConnection()
        Dim mc = PLC.Melsec, p = Rig.Mc
        ' The two words land at 100 and 101 of area &HA8 on the MC server, which is where DT
        ' writes go.
        Assert.True(mc.WriteWord(0, MelsecMC.Data_Type.DT, 100, {New BaseStructure.Bit16_Base With {.U = 11}, New BaseStructure.Bit16_Base With {.U = 22}}) AndAlso p.Word(&HA8, 101) = 22)
        p.Word(&HA8, 100) = 111
        Dim r As BaseStructure.Bit16_Base() = Nothing
        Assert.True(mc.ReadWord(0, MelsecMC.Data_Type.DT, 100, 2, r) AndAlso r(0).U = 111 AndAlso r(1).U = 22)
        ' Three Y bits written from 10: bits 10 and 12 are set, bit 11 is clear.
        Assert.True(mc.WriteBit(0, MelsecMC.Bit_Type.Y, 10, {True, False, True}) AndAlso p.Bit(&H9D, 12) AndAlso Not p.Bit(&H9D, 11))
        Dim b As Boolean() = Nothing
        Assert.True(mc.ReadBit(0, MelsecMC.Bit_Type.Y, 10, 3, b) AndAlso b(0) AndAlso Not b(1) AndAlso b(2))
        Dim Blocks = {New MelsecMC.WordBlockR With {.Type = MelsecMC.Data_Type.DT, .Start = 100, .Count = 2}, New MelsecMC.WordBlockR With {.Type = MelsecMC.Data_Type.WY, .Start = 0, .Count = 1}}
        ' One request reads both blocks: DT100 and DT101 (111 and 22), then WY0, whose bits 10 and
        ' 12 give &H1400.
        Assert.True(mc.ReadWordR(0, Blocks, r) AndAlso r.Length = 3 AndAlso r(1).U = 22 AndAlso r(2).U = &H1400)
        Dim l As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        ' Starting and stopping a listener on port 0 yields a free port with nothing behind it.
        l.Start() : l.Stop() ' a port nothing listens on
        Dim Closed As New MelsecMC With {.PLC_IP = "127.0.0.1", .port = CType(l.LocalEndpoint, Net.IPEndPoint).Port}
        ' The connection is refused, so Tcp_Client returns False and ALM is set.
        Assert.False(Closed.Tcp_Client())
        Assert.True(Closed.ALM)
    End Sub

    <Fact>
    Public Sub RobotPanelShowsTheRobotAndItsButtonsReachIt()
        Dim rb = PLC.Robots(0), c = Rig.Robot.Commands, Culture = Threading.Thread.CurrentThread.CurrentCulture
        Dim f As New ToshibaRobotForm With {.ToshibaRobot = PLC.Robots}
        f.Show()
        Try
            ' Waits until the panel shows the robot's X of 12.5 and servo ready, with only SVON
            ' enabled.
            Assert.True(Until(Function() f.X轴.Text.Contains("12.5") AndAlso f.SV_RDY.Checked AndAlso f.SVON.EEnabled AndAlso Not f.SVOFF.EEnabled))
            Raise(f.SVON, "OnClick")
            ' SVON opens the servo at once; the buttons swap on a later refresh.
            Assert.True(rb.SO_Open)
            Assert.True(Until(Function() f.SVOFF.EEnabled AndAlso Not f.SVON.EEnabled))
            ' A jog button is an X bit the scan turns into a jog command.
            Raise(f.PlcButton0, "OnMouseDown")
            ' The button is held until the robot receives a jog command for axis 1 in the plus
            ' direction.
            Assert.True(Until(Function() c.Contains("JG,1 +")))
            Raise(f.PlcButton0, "OnMouseUp")
            ' The preset angle entered on the panel (its word in thousandths) sets the C target of a point move.
            Answer("1", "2", ".", "5", "OK") : Raise(f.PlcNumInput17, "OnMouseDown")
            Assert.Equal(12500S, PLC.DT(210).S)
            Assert.True(Until(Function() rb.PresetAngle = 12.5))
            ' The move keeps its decimal point under a comma-decimal culture.
            Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
            rb.PMoveC(10, 50)
            ' Under de-DE, the value must still go out as 2.5, not 2,5.
            Assert.Contains("DO,PM,4,2.5,50", c)
            Raise(f.SVOFF, "OnClick")
            Assert.False(rb.SO_Open)
        Finally
            ' The culture is restored so other tests on this thread keep their own.
            Threading.Thread.CurrentThread.CurrentCulture = Culture
            f.Close()
        End Try
    End Sub

    <Fact>
    Public Sub RobotPointMoveDroppedByItsEnableFreesThePointMoves()
        Dim rb = PLC.Robots(0), Run = True
        ' The program's steps call Dot_Run once a scan, on the row SNum the scan starts at 0.
        SyncLock PLC.MainSl
            Try
                ' Point 3 gets a Z of 500, so there is a move to start.
                rb.Z_DotPOS(3) = 500
                PLC.SNum = 0
                ' With its enable on, the point move starts and sets DotBusy.
                rb.Dot_Run_Z(3, True, Run)
                Assert.True(PLC.DotBusy)
                PLC.SNum = 0
                ' Enable off on the same row frees the point moves, and DotBusy clears.
                rb.Dot_Run_Z(3, False, Run)
                Assert.False(PLC.DotBusy)
            Finally
                ' The point, the robot busy flag and DotBusy are reset, so later scans find no
                ' move left over.
                rb.Z_DotPOS(3) = 0 : rb.RobotBusy = False : PLC.DotBusy = False
            End Try
        End SyncLock
    End Sub

    <Fact>
    Public Sub DisplacementAndConfocalSensorsMeasure()
        Dim o = PLC.OmronSensor, d As Integer() = Nothing
        ' The values set for TASK1 are what GetMeasurementValue returns.
        DS.MeasurementValues(DS.Task.TASK1) = {1234}
        Assert.Equal(OmronDSComm.Return_value.OK, o.GetMeasurementValue(DS.Task.TASK1, d))
        Assert.Equal({1234}, d)
        Assert.Equal(OmronDSComm.Return_value.OK, o.Close())
        ' The confocal reads below come from these values.
        LightEConfocal.LEConfocalDLL.SimulatedValues = {1500.0, 2500.0}
        Dim v As Double
        Assert.True(PLC.Confocal.OpenState AndAlso PLC.Confocal.GetValue(2, v) AndAlso v = 2)
        ' A capture the device refuses is no value, not the last one.
        LightEConfocal.LEConfocalDLL.LE_EnableChannel(PLC.Confocal.SpecHandle, 1, False)
        Assert.False(PLC.Confocal.GetValue(2, v))
        LightEConfocal.LEConfocalDLL.LE_EnableChannel(PLC.Confocal.SpecHandle, 1, True)
        Dim a As Double() = Nothing
        Assert.True(PLC.Confocal.GetValue(a, 0, 1) AndAlso a.Length = 1 AndAlso a(0) = 2.5)
        Assert.True(PLC.Confocal.Close())
        Assert.False(PLC.Confocal.OpenState)
        ' After Close, reading fails.
        Assert.False(PLC.Confocal.GetValue(1, v))
    End Sub
End Class
