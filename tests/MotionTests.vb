Imports PLCAP.XTControler
Imports Xt = XT_MotionControler_Client_Lib.XT_Controler
Imports XtEx = XT_MotionControlerExtend_Client_Lib.XT_Controler

''' <summary>Motion and I/O on the controller stand-in, laid out by the shipped Config/PLCAP.ini (axes 0-3 on node 1, I/O node 2), with the scan running.</summary>
Public Class MotionTests
    Public Sub New()
        Program.Start()
    End Sub

    Private Shared Function WaitFor(Cond As Func(Of Boolean), Optional Ms As Integer = 3000) As Boolean
        Dim Sw = Diagnostics.Stopwatch.StartNew()
        Do
            If Cond() Then Return True
            Threading.Thread.Sleep(5)
        Loop While Sw.ElapsedMilliseconds < Ms
        Return False
    End Function

    Private Shared Function OutLevel(Id As Integer) As Integer
        Dim v(0) As Integer
        XtEx.IoOut_BatchGet_Value(1, {Id}, v)
        Return v(0)
    End Function

    <Fact>
    Public Sub ScanReadsInputsIntoXAndWritesYToOutputs()
        Dim Io = Card.IoNode(1)
        Try
            Xt.SetInput(Io.X(3).ID, 1)
            PLC.Y(Io.Y(5).Addr) = True
            Assert.True(WaitFor(Function() PLC.X(Io.X(3).Addr) AndAlso OutLevel(Io.Y(5).ID) = 1))
            ' Normally closed units are inverted both ways.
            Io.X(4).Type = Unit_Type.NC
            Io.Y(6).Type = Unit_Type.NC
            Assert.True(WaitFor(Function() PLC.X(Io.X(4).Addr) AndAlso OutLevel(Io.Y(6).ID) = 1))
            ' Without batch reads (IO_BATCH=0) each unit is read and written on its own.
            IoBatchEx = False
            Xt.SetInput(Io.X(2).ID, 1)
            PLC.Y(Io.Y(2).Addr) = True
            Assert.True(WaitFor(Function() PLC.X(Io.X(2).Addr) AndAlso OutLevel(Io.Y(2).ID) = 1))
        Finally
            IoBatchEx = True
            Io.X(4).Type = Unit_Type.NO
            Io.Y(6).Type = Unit_Type.NO
            For Each i In {2, 3, 5}
                Xt.SetInput(Io.X(i).ID, 0)
                PLC.Y(Io.Y(i).Addr) = False
            Next
        End Try
    End Sub

    <Fact>
    Public Sub JogRunsWhileTheBitIsHeldAndStopsAtTheLimit()
        Dim A = Card.Axis(0)
        Try
            Dim P0 = A.Position(True)
            PLC.PLCButtonJog_P("t", 0)
            Assert.True(WaitFor(Function() A.Position(True) > P0 + 0.3))
            PLC.PLCButtonJog_P_Stop("t", 0)
            Assert.True(WaitFor(Function() Not A.Busy(True)))
            Dim P1 = A.Position(True)
            ' The negative limit switch stops a negative jog and drops its bit.
            PLC.PLCButtonJog_N("t", 0)
            Assert.True(WaitFor(Function() A.Position(True) < P1 - 0.1))
            Xt.SetInput(A.EL_N.ID, 1)
            Assert.True(WaitFor(Function() Not A.JOG_N AndAlso Not A.Busy(True)))
            Xt.SetInput(A.EL_N.ID, 0)
            Assert.True(WaitFor(Function() Not A.EL(1)))
            ' A linked axis (JOG_LINK) steps with its partner on every press.
            A.Jog_Link_AxisNum = 1
            A.Home_OK = True
            Card.Axis(1).Home_OK = True
            Dim P2 = A.Position(True)
            For i = 1 To 2
                PLC.PLCButtonJog_N("t", 0)
                Assert.True(WaitFor(Function() PositionQE(A.Position(True), P2 - i * A.Jog_fStep) AndAlso Not A.Busy))
                PLC.PLCButtonJog_N_Stop("t", 0)
                Threading.Thread.Sleep(30)
            Next
        Finally
            A.Jog_Link_AxisNum = -1
            Xt.SetInput(A.EL_N.ID, 0)
            PLC.PLCButtonJog_P_Stop("t", 0)
            PLC.PLCButtonJog_N_Stop("t", 0)
        End Try
    End Sub

    <Fact>
    Public Sub AbsoluteAndRelativeMovesEndAtTheirTargets()
        Dim A = Card.Axis(2)
        Assert.True(XT_PMove(A, 50, 2, 1000))
        Assert.True(WaitFor(Function() Not A.Busy AndAlso PositionQE(A.Position, 2)))
        Assert.True(XT_PMove(A, 50, -1.5, 1000, Posi_Mode.相对))
        Assert.True(WaitFor(Function() Not A.Busy AndAlso PositionQE(A.Position, 0.5)))
        ' A drive that is not ready (RDY is normally closed: SERVO_TYPE=0) refuses a move.
        Try
            Xt.SetInput(A.RDY.ID, 1)
            Assert.True(WaitFor(Function() Not A.RDY.Input))
            Assert.False(XT_PMove(A, 50, 3, 1000))
        Finally
            Xt.SetInput(A.RDY.ID, 0)
        End Try
    End Sub

    <Fact>
    Public Sub HomingZeroesThePositionAndSetsHomeOK()
        Dim A = Card.Axis(1)
        ' The search ends at the home offset, which then reads 0.
        A.Home_Pos = 1.5
        A.Home_OK = False ' other tests leave it set
        A.Homeing = True
        Assert.True(WaitFor(Function() A.Home_OK, 5000))
        Assert.False(A.Homeing Or A.Home_ERR)
        Assert.Equal(0.0, A.Position(True), 3)
    End Sub

    <Fact>
    Public Sub EnableReachesTheDriveAndAlarmsClear()
        Dim A = Card.Axis(3)
        Try
            A.AxisEnable.Out = True
            Assert.True(WaitFor(Function() OutLevel(A.AxisEnable.ID) = 1))
            ' A drive alarm drops Home_OK.
            A.Home_OK = True
            Xt.SetInput(A.ALM.ID, 1)
            Assert.True(WaitFor(Function() Not A.Home_OK))
            ' The alarm clear output, and the alarm reset button, each clear a homing error.
            A.Home_ERR = True
            A.ALMClr.Out = True
            Assert.True(WaitFor(Function() Not A.Home_ERR AndAlso OutLevel(A.ALMClr.ID) = 1))
            A.ALMClr.Out = False
            A.Home_ERR = True
            PLC.报警复位按钮 = True
            Assert.True(WaitFor(Function() Not A.Home_ERR))
        Finally
            PLC.报警复位按钮 = False
            Xt.SetInput(A.ALM.ID, 0)
            A.AxisEnable.Out = False
            A.ALMClr.Out = False
        End Try
    End Sub

    <Fact>
    Public Sub LineBufferedRunAndArcEndAtTheirPoints()
        Dim X = Card.Axis(0), Y = Card.Axis(1), Z = Card.Axis(2), R = Card.Axis(3)
        X.Home_OK = True
        Y.Home_OK = True
        Assert.True(XT_Line2(X, Y, 1, 2, 50, 0))
        Assert.True(WaitFor(Function() Not X.Busy AndAlso Not Y.Busy AndAlso PositionQE(X.Position, 1) AndAlso PositionQE(Y.Position, 2)))
        ' A buffered run (R stands in for both C and A) goes through its points and a dwell.
        DispensingXYZCA.Curve_Param(X, Y, Z, R, R, 2)
        DispensingXYZCA.XT_Conti_Line(X, Y, Z, R, R, New BaseStructure.XYZCAPosition(1, 1, 0.5, 0, 0), 50, 0, 2)
        DispensingXYZCA.XT_BufDelay(20, 2)
        DispensingXYZCA.XT_Conti_Curve(X, Y, Z, R, R, {New BaseStructure.XYZCAPosition(1.5, 0.5, 0.5, 0, 0), New BaseStructure.XYZCAPosition(2, 0, 0, 0, 0)}, {50, 50}, 0, 2)
        DispensingXYZCA.XT_Run(2)
        Assert.True(WaitFor(Function() XtEx.Check_Finish(2) = 1))
        Assert.Equal({2.0, 0.0, 0.0, 0.0}, {X, Y, Z, R}.Select(Function(a) Math.Round(a.Position(True), 3)))
        ' A clockwise half circle around (1, 0) passes below its centre.
        Assert.True(WaitFor(Function() Not X.Busy AndAlso Not Y.Busy))
        Assert.True(XT_Arc_Move(X, Y, 0, 0, 1, 0, 50, Arc_Dir.顺时针, 0, 1))
        Dim MinY As Double
        Assert.True(WaitFor(Function()
                                MinY = Math.Min(MinY, Y.Position(True))
                                Return Not X.Busy AndAlso Not Y.Busy AndAlso PositionQE(X.Position, 0) AndAlso PositionQE(Y.Position, 0)
                            End Function))
        Assert.InRange(MinY, -1.01, -0.9)
    End Sub

    <Fact>
    Public Sub DotRunEndsAtItsPoint()
        Dim X = Card.Axis(0), Y = Card.Axis(1)
        X.Home_OK = True
        Y.Home_OK = True
        X.DotPosition(2) = 0.5
        Y.DotPosition(2) = 1.5
        X.DotMaxVel(2) = 50
        ' The program's steps call Dot_Run once a scan, on the row SNum the scan starts at 0.
        Assert.True(WaitFor(Function()
                                SyncLock PLC.MainSl
                                    PLC.SNum = 0
                                    Dot_Run(X, Y, 2, True, True, 0)
                                End SyncLock
                                Return Not PLC.DotBusy
                            End Function))
        Assert.Equal({0.5, 1.5}, {X, Y}.Select(Function(a) Math.Round(a.Position(True), 3)))
        Assert.False(X.DotRun(2))
    End Sub

    ''' <summary>A layout of every node kind; slot 5 holds an unknown entry and slots 8-63 are empty.</summary>
    Private Const OwnLayout As String = "[TOOLS]
SIMULATION=1
NODE#1=TA4
NODE#2=ENCX8Y8
NODE#3=HAND
NODE#4=A6
NODE#5=A5
NODE#6=X6,Y4
NODE#7=AIAO
[AXIS#4]
CONNECT_ENC=1
MOTOR=1000
SCREW=5"

    <Fact>
    Public Sub OwnSettingsLayoutBuildsItsNodesAxesEncodersAndHandWheel()
        Dim Shipped = PLC.ConfigPath
        SyncLock PLC.MainSl
            Try
                PLC.ConfigPath = IO.Path.GetTempFileName()
                IO.File.WriteAllText(PLC.ConfigPath, OwnLayout)
                Assert.True(PLC.InitMotion())
                ' The unknown entry adds no node, so slot 6 becomes the fifth; an empty slot is written back as NULL.
                Assert.Equal("VirtualAxis4 EncoderX8Y8 HandWheel Axis6 X6Y4 AIAO Null", String.Join(" ", Enumerable.Range(0, 7).Select(Function(i) Card.GetNodeMode(i))))
                Assert.Equal("NULL", GetINI("TOOLS", "NODE#8", "", PLC.ConfigPath))
                Assert.Equal({62, 4, 6, 4, 6}, {Card.NodeCount, Card.Axis.Where(Function(a) a.Type = XT_Axis.AxisType.Virtual).Count, Card.Axis.Where(Function(a) a.NodeNum = 4).Count, Card.EncoderCount, Card.IoNode(4).X.Length})
                ' The first real axis node gives the emergency-stop input.
                Assert.Same(Card(3).X(23), Card.EMG)
                ' Encoder counts read as counts / MOTOR * SCREW, a quarter of that with AB1 counting.
                XtEx.Encoder_Write_Value(1, 2000)
                Assert.Equal(10.0, Card.Axis(4).EncoderPos, 6)
                Card.Encoder(1).CodeType = XT_Encoder.EnCode.AB1
                Assert.Equal(2.5, Card.Axis(4).EncoderPos, 6)
                ' The scan keeps an encoder's position in its own slot of the saved memory.
                Card.Encoder(1).SaveEncoderPosition()
                Assert.Equal(2.5, PLC.SaveBase.ReadDouble(SaveBase.Encoder_No + 8))
                ' A bound hand wheel moves its axis by pulses x ratio.
                Dim Wheel = Card.HandleNode(2)
                Dim P = Card.Axis(5).Position(True)
                Wheel.Bind_Axis(HandWheel_CH_Num.HandWheel0, Card.Axis(5), 0.01)
                Xt.TurnHandWheel(Wheel(HandWheel_CH_Num.HandWheel0), 300)
                Assert.Equal(P + 3, Card.Axis(5).Position(True), 6)
            Finally
                IO.File.Delete(PLC.ConfigPath)
                PLC.ConfigPath = Shipped
                PLC.InitMotion()
            End Try
        End SyncLock
    End Sub
End Class
