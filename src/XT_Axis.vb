Imports XT_Controler = XT_MotionControler_Client_Lib.XT_Controler
Imports XT_Controler_Ex = XT_MotionControlerExtend_Client_Lib.XT_Controler

''' <summary>
''' One axis of the controller: its settings (section AXIS#Num of the config file), its signals on
''' the axis node, the values the scan reads back, and its point table.
''' The node's inputs come in groups of one per axis: RDY, ALM, INP, general (the last one is the
''' emergency stop), EL_P, EL_N, Home. Its outputs likewise: trigger output, AxisEnable, ALMClr,
''' ZHOME (also PLSM_REQ); MON_CLK is the trigger output.
''' </summary>
Public Class XT_Axis
    Public Enum AxisType
        PLC
        Virtual
    End Enum
    Public Enum EncoderIDType
        A6 = 99
    End Enum

    Public Shared JOG_Fast_Flag As Boolean
    Private Const PointCount As Integer = 16
    ''' <summary>A command counts as running this long (ms) before the controller reports it.</summary>
    Private Const BusyHold As Integer = 50

    Private ReadOnly MyNode As XT_Axis_Node
    Private ReadOnly MyNum, MyChannel, MyThread As Integer
    Private ReadOnly MyType As AxisType
    Private MyVel As Double
    Private MyAcc As Double = 1000
    Private MyEncoderPos As Double
    Private ReadOnly MyDotPosition(PointCount - 1), MyDotMaxVel(PointCount - 1) As Double
    Private ReadOnly MyDotNote(PointCount - 1) As String
    Private ReadOnly MyDotRun(PointCount - 1) As Boolean

    Public RDY, ALM, INP, EL_P, EL_N, Home As XT_X_Unit
    Public AxisEnable, ALMClr, ZHOME, PLSM_REQ, MON_CLK As XT_Y_Unit

    Public Remarks As String = ""
    Public Unit As String = XTControler.UnitStr(0)
    Public PPR As Integer = 10000
    Public TurnDistance As Double = 10
    Public Max_Vel As Double = 100
    Public Home_Mode As XTControler.Home_Mode = XTControler.Home_Mode.反向回零
    Public Home_Vel As Double = 20
    Public Home_Acc As Double = 500
    Public Home_Pos As Double
    Public Home_OK, Home_ERR, Homeing As Boolean
    Public JOG_Fast As Double = 50
    Public JOG_Slow As Double = 5
    Public Jog_fStep As Double = 0.1
    Public Jog_Link_AxisNum As Integer = -1
    Public JOG_P, JOG_N, JOG_Px, JOG_Nx As Boolean
    Friend JogTemp(1) As Boolean
    Public RLimit_UP, RLimit_Down As Double
    Public EL_P_EN, EL_N_EN, R_EL_P_EN, R_EL_N_EN As Boolean
    Public RotationMinPos As Double
    Public RotationMaxPos As Double = 360
    Private MyRotation As Boolean
    Public EncoderID As Integer = -1
    Public Bind As Integer
    Public BindMasterAxisID As Integer = -1
    Public ProgramNum As Integer
    Public TargetPos As Double
    Public Vector_AxisList(PointCount - 1, 4) As Integer
    Public Vector_Num(PointCount - 1) As Integer
    Public ReadOnly St As New Stopwatch

    Friend MyBusyTemp As Boolean
    Friend MyBusyTickCount As Integer
    Friend MyPosition1 As New LockDouble
    Friend MyTarget_Position As New LockDouble
    Friend MyCurrent_Speed As New LockDouble
    Friend MyPosition As Double
    Friend MyR_EL_P, MyR_EL_N As Boolean
    Friend MyRunState As XTControler.XT_RunState
    Friend MyHandWheel_EN As Boolean
    Friend MyHandWheel_CH As Integer = -1

    ''' <summary>Axis Channel of the axis node Node; it gets the next axis number of the card.</summary>
    Public Sub New(Channel As Integer, Node As XT_Axis_Node)
        MyNode = Node
        MyChannel = Channel
        MyNum = XTControler.Card.AxisCount
        Dim Free = Math.Max(1, XTControler.Card.MaxThreadCount - 12)
        MyThread = XTControler.Card.MaxThreadCount - 11 - MyNum Mod Free
        Dim n = If(Node.Node_Mode = XTControler.Node_Type.Axis4 OrElse Node.Node_Mode = XTControler.Node_Type.VirtualAxis4, 4, 6)
        RDY = Node.X(Channel)
        ALM = Node.X(n + Channel)
        INP = Node.X(2 * n + Channel)
        EL_P = Node.X(4 * n + Channel)
        EL_N = Node.X(5 * n + Channel)
        Home = Node.X(6 * n + Channel)
        MON_CLK = Node.Y(Channel)
        AxisEnable = Node.Y(n + Channel)
        ALMClr = Node.Y(2 * n + Channel)
        ZHOME = Node.Y(3 * n + Channel)
        PLSM_REQ = ZHOME
        If Node.Node_Mode = XTControler.Node_Type.VirtualAxis4 OrElse Node.Node_Mode = XTControler.Node_Type.VirtualAxis6 Then
            MyType = AxisType.Virtual
            RDY.Type = XTControler.Unit_Type.NC_Null
            For Each u In {ALM, INP, EL_P, EL_N, Home}
                u.Type = XTControler.Unit_Type.NO_Null
            Next
        End If
        For i = 0 To PointCount - 1
            MyDotNote(i) = ""
        Next
        If PLC.SaveBase IsNot Nothing Then Position = PLC.SaveBase.ReadDouble(SaveBase.Axis_No + MyNum * SaveBase.Axis_AddrCount)
    End Sub

    Public ReadOnly Property Num As Integer
        Get
            Return MyNum
        End Get
    End Property
    ''' <summary>The controller's axis number.</summary>
    Public ReadOnly Property ID As Integer
        Get
            Return MyNum
        End Get
    End Property
    ''' <summary>The controller thread that runs this axis's own commands.</summary>
    Public ReadOnly Property Thread As Integer
        Get
            Return MyThread
        End Get
    End Property
    Public ReadOnly Property Channel As Integer
        Get
            Return MyChannel
        End Get
    End Property
    Public ReadOnly Property NodeNum As Integer
        Get
            Return MyNode.NodeNum
        End Get
    End Property
    Public ReadOnly Property Type As AxisType
        Get
            Return MyType
        End Get
    End Property

    ''' <summary>The axis's top speed.</summary>
    Default Public ReadOnly Property Item(Real As Boolean) As Double
        Get
            Return Max_Vel
        End Get
    End Property
    Public ReadOnly Property Speed As Double
        Get
            Return Max_Vel
        End Get
    End Property
    Public ReadOnly Property SSpeed As Double
        Get
            Return Max_Vel
        End Get
    End Property

    ''' <summary>Speed of the next move; it is queued on the axis's thread.</summary>
    Public Property Vel As Double
        Get
            Return MyVel
        End Get
        Set(value As Double)
            MyVel = value
            XT_Controler.SET_MAX_VEL(MyThread, ID, value)
        End Set
    End Property
    Public Property Acc(Optional Real As Boolean = False) As Double
        Get
            Return MyAcc
        End Get
        Set(value As Double)
            MyAcc = value
            XT_Controler.SET_MAX_ACC(MyThread, ID, value)
        End Set
    End Property
    Public ReadOnly Property Rotation(Optional Real As Boolean = False) As Boolean
        Get
            Return MyRotation
        End Get
    End Property

    ''' <summary>
    ''' The position read by the scan (Real: read from the controller now). Setting it makes the
    ''' present place read the value.
    ''' </summary>
    Public Property Position(Optional Real As Boolean = False) As Double
        Get
            If Real Then Read_Position()
            Return MyPosition1.Value
        End Get
        Set(value As Double)
            XT_Controler.SET_AXIS_ZEROS(MyThread, ID, value)
            MyPosition1.Value = value
            TargetPos = value
        End Set
    End Property
    Public ReadOnly Property RealPosition As Double
        Get
            Return Position(True)
        End Get
    End Property
    Public ReadOnly Property Target_Position As Double
        Get
            Return MyTarget_Position.Value
        End Get
    End Property
    Public ReadOnly Property Current_Speed As Double
        Get
            Return MyCurrent_Speed.Value
        End Get
    End Property
    Public ReadOnly Property RunState As XTControler.XT_RunState
        Get
            Return MyRunState
        End Get
    End Property

    ''' <summary>
    ''' Running, as the scan read it, or commanded within the last BusyHold ms (Real: read now).
    ''' Setting False stops the axis and its thread; setting True marks a command just given.
    ''' </summary>
    Public Property Busy(Optional Real As Boolean = False) As Boolean
        Get
            If Real Then Read_Busy()
            Return MyBusyTemp OrElse GetTickCount() - MyBusyTickCount < BusyHold
        End Get
        Set(value As Boolean)
            If value Then
                MyBusyTemp = True
                MyBusyTickCount = GetTickCount()
            Else
                XT_Controler_Ex.General_Stop(1, {MyThread}, 1, {ID}, 0, Nothing, Nothing)
                MyBusyTemp = False
                MyBusyTickCount = GetTickCount() - BusyHold
            End If
        End Set
    End Property

    Public ReadOnly Property EL_P_Polarity As Integer
        Get
            Return EL_P.Type
        End Get
    End Property
    Public ReadOnly Property EL_N_Polarity As Integer
        Get
            Return EL_N.Type
        End Get
    End Property
    ''' <summary>Limit switch reached: 0 positive, 1 negative.</summary>
    Public ReadOnly Property EL(Dir As Integer) As Boolean
        Get
            Return If(Dir = 0, EL_P.Input, EL_N.Input)
        End Get
    End Property
    ''' <summary>Soft limit reached: 0 upper, 1 lower.</summary>
    Public ReadOnly Property R_EL(Dir As Integer) As Boolean
        Get
            If Dir = 0 Then Return R_EL_P_EN AndAlso (MyR_EL_P OrElse Position >= RLimit_UP)
            Return R_EL_N_EN AndAlso (MyR_EL_N OrElse Position <= RLimit_Down)
        End Get
    End Property

    ''' <summary>The encoder's position (CONNECT_ENC picks the card encoder), else the value kept here.</summary>
    Public Property EncoderPos As Double
        Get
            If EncoderID >= 0 AndAlso EncoderID < XTControler.Card.EncoderCount Then Return XTControler.Card.Encoder(EncoderID).EncoderPos(PPR, TurnDistance)
            Return MyEncoderPos
        End Get
        Set(value As Double)
            If EncoderID >= 0 AndAlso EncoderID < XTControler.Card.EncoderCount Then XTControler.Card.Encoder(EncoderID).EncoderPos(PPR, TurnDistance) = value
            MyEncoderPos = value
        End Set
    End Property

    Public ReadOnly Property HandWheel_EN As Boolean
        Get
            Return MyHandWheel_EN
        End Get
    End Property
    Public ReadOnly Property HandWheel_CH As Integer
        Get
            Return MyHandWheel_CH
        End Get
    End Property

#Region "Point table"
    Public Function DotCount() As Integer
        Return PointCount
    End Function
    Public Property DotPosition(i As Integer) As Double
        Get
            Return MyDotPosition(i)
        End Get
        Set(value As Double)
            MyDotPosition(i) = value
        End Set
    End Property
    Public Property DotMaxVel(i As Integer) As Double
        Get
            Return MyDotMaxVel(i)
        End Get
        Set(value As Double)
            MyDotMaxVel(i) = value
        End Set
    End Property
    Public Property DotNote(i As Integer) As String
        Get
            Return MyDotNote(i)
        End Get
        Set(value As String)
            MyDotNote(i) = value
        End Set
    End Property
    ''' <summary>A move to point i has been given.</summary>
    Public Property DotRun(i As Integer) As Boolean
        Get
            Return MyDotRun(i)
        End Get
        Set(value As Boolean)
            MyDotRun(i) = value
        End Set
    End Property
    ''' <summary>The axis stands at point i.</summary>
    Public ReadOnly Property DotFlag(i As Integer) As Boolean
        Get
            Return Not Busy AndAlso PositionQE(Position, MyDotPosition(i))
        End Get
    End Property
    Public Sub DotRunReset()
        Array.Clear(MyDotRun, 0, PointCount)
    End Sub
#End Region

    ''' <summary>Reads the running state from the controller (the scan without batch reads).</summary>
    Public Sub Read_Busy()
        Dim s(0) As Integer
        XT_Controler_Ex.Axis_BatchGet_RunState(1, {ID}, s)
        MyBusyTemp = s(0) <> 0
    End Sub

    ''' <summary>Reads position, target and speed from the controller (the scan without batch reads).</summary>
    Public Sub Read_Position()
        Dim p(0), t(0), v(0) As Double
        Dim ids = {ID}
        XT_Controler_Ex.Axis_BatchGet_Cur_Pos(1, ids, p)
        XT_Controler_Ex.Axis_BatchGet_Target_Pos(1, ids, t)
        XT_Controler_Ex.Axis_BatchGet_Cur_Vel(1, ids, v)
        MyPosition1.Value = If(MyRotation, Cal_Ring_Range(p(0), RotationMinPos, RotationMaxPos), p(0))
        MyTarget_Position.Value = t(0)
        MyCurrent_Speed.Value = v(0)
    End Sub

    ''' <summary>Keeps the position in the PLC memory; a new start takes it up again.</summary>
    Public Sub SavePosition()
        PLC.SaveBase.Write(SaveBase.Axis_No + MyNum * SaveBase.Axis_AddrCount, MyPosition1.Value)
    End Sub

    ''' <summary>Reads one setting of section AXIS#Num of the config file; a missing key keeps the value.</summary>
    Public Sub ReadConfig(Key As String)
        Dim Section = "AXIS#" & MyNum
        Dim Path = PLC.ConfigPath
        If Key = "AXIS" Then
            Max_Vel = Val(GetINI(Section, "MAX_VEL", CStr(Max_Vel), Path))
            Acc = Val(GetINI(Section, "ACC", CStr(MyAcc), Path))
            Home_Acc = Val(GetINI(Section, "HOME_ACC", CStr(Home_Acc), Path))
            MyRotation = Val(GetINI(Section, "ROTATION", "0", Path)) <> 0
            RotationMinPos = Val(GetINI(Section, "ROTATION_MIN", CStr(RotationMinPos), Path))
            RotationMaxPos = Val(GetINI(Section, "ROTATION_MAX", CStr(RotationMaxPos), Path))
            Jog_Link_AxisNum = CInt(Val(GetINI(Section, "JOG_LINK", CStr(Jog_Link_AxisNum), Path)))
            ProgramNum = CInt(Val(GetINI(Section, "PROGRAM", CStr(ProgramNum), Path)))
            Return
        End If
        Dim v = GetINI(Section, Key, "", Path)
        If v = "" Then Return
        Select Case Key
            Case "AXIS_NAME" : Remarks = v
            Case "TYPE" : Unit = XTControler.UnitStr(CInt(Val(v)))
            Case "MOTOR" : PPR = CInt(Val(v))
            Case "SCREW" : TurnDistance = Val(v)
            Case "SERVO_TYPE"
                RDY.Type = CInt(Val(v))
                INP.Type = CInt(Val(v))
            Case "SER_ERR_TYPE" : ALM.Type = CInt(Val(v))
            Case "CONNECT_ENC" : EncoderID = CInt(Val(v))
            Case "ELMODE_AXIS"
                EL_P.Type = CInt(Val(v))
                EL_N.Type = CInt(Val(v))
            Case "HOME_TYPE" : Home.Type = CInt(Val(v))
            Case "ENABLE_TYPE" : AxisEnable.Type = CInt(Val(v))
            Case "HOME_FAST_VEL" : Home_Vel = Val(v)
            Case "HOME_MODE" : Home_Mode = CInt(Val(v))
            Case "JOG_FAST_V" : JOG_Fast = Val(v)
            Case "JOG_LOW_V" : JOG_Slow = Val(v)
            Case "SINGLE_DIS" : Jog_fStep = Val(v)
            Case "AXIS_UPPER_LIMIT" : RLimit_UP = Val(v)
            Case "AXIS_LOWER_LIMIT" : RLimit_Down = Val(v)
            Case "HOME_OFFSET" : Home_Pos = Val(v)
            Case "EL_P_PORT" : If Val(v) >= 0 AndAlso Val(v) < MyNode.X.Length Then EL_P = MyNode.X(CInt(Val(v)))
            Case "EL_N_PORT" : If Val(v) >= 0 AndAlso Val(v) < MyNode.X.Length Then EL_N = MyNode.X(CInt(Val(v)))
        End Select
    End Sub
End Class
