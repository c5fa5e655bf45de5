' Runs the UV point-table sequences that are called once per controller scan, and wraps an analog
' I/O node. Each ContinueMove_UV overload is a step machine kept in Static arrays indexed by Num.
' It lowers the valve, steps through the DataTable points, moves the axes to each point plus an
' origin, and holds each point for its Tim value using a timer. It then raises the valve and
' clears Run. The shared DotBusy flag lets only one sequence hold the motion at a time.
' XT_AIAO_Node maps its channels to controller IDs of NodeNum*10+channel and reads or writes
' values through those IDs.
Imports Garretor.Core.Enums
Imports PLCAP.XT_Axis
Imports NationalInstruments.Vision
Imports System.Runtime.InteropServices
Partial Public Class XTControler
#Region "枚举"
    Enum Unit_Type
        NC
        NO
        NO_Null
        NC_Null
    End Enum
    ''' <summary>
    ''' 失败 is 0 and 成功 is 1.
    ''' </summary>
    Enum XT_Return
        失败
        成功
    End Enum
    Enum Home_Mode
        反限回零
        正限回零
        反向回零
        正向回零
        AZ回零
        AZ原地回零
        A6原地回零
        其他回零
    End Enum
    Enum XT_RunState
        [STOP]
        FRW
        REV
        Homeing
    End Enum
    ''' <summary>
    ''' Null = -1 shifts the rest down by one, so Axis4 is 0, AIAO is 9 and EncoderX32Y32 is 12.
    ''' </summary>
    Enum Node_Type
        Null = -1
        Axis4
        Axis6
        VirtualAxis4
        VirtualAxis6
        X6Y4
        X8Y8
        X32Y32
        Encoder
        EncoderX8Y8
        AIAO
        HandWheel
        TorqueMotor
        EncoderX32Y32
    End Enum
    ''' <summary>
    ''' 无 = -1 keeps HandWheel0 at 0, so each HandWheelN entry has the value N.
    ''' </summary>
    Enum HandWheel_CH_Num
        无 = -1
        HandWheel0
        HandWheel1
        HandWheel2
        HandWheel3
        HandWheel4
        HandWheel5
    End Enum
#End Region

#Region "实数点胶数表连续多点编译运行---UV开关"
    ''' <summary>
    ''' Call this every scan until Run clears. Each call advances the machine by at most one pass
    ''' over its steps and returns without blocking. The steps run in this order: 0 raises the
    ''' valve, 1 checks whether points remain, 2 moves X/Y, 3 opens the valve and UV, 4 holds the
    ''' point time, and 5 raises the valve and finishes.
    ''' </summary>
    Public Shared Sub ContinueMove_UV(Num As Short,
                                      ByRef AxisX As PLCAP.XT_Axis, ByRef AxisY As PLCAP.XT_Axis, ByRef AxisZ As PLCAP.Cylinder,
                                      DataTable() As UV_Type,
                                      EN As Boolean, Wait As Boolean, ByRef UV As Boolean, ByRef Run As Boolean, Optional UpEn As Boolean = True)
        ' Static arrays persist across calls and belong to this overload only. Rows are Num 0 to
        ' 3, so a Num above 3 throws. At most one step column per row is True at a time.
        Static SStep(3, 5) As Boolean
        Static SCount(3) As Integer
        ' Returning here also skips the InternalTimAddr increment at the end.
        If PLCRun = False Then Exit Sub
        ' Dropping EN or Run aborts at whatever step is active, frees DotBusy and clears Run. The
        ' valve and UV are left as they are.
        If EN = False Or Run = False Then
            ' DotBusy is released only when this Num actually had a step active. An idle channel
            ' being disabled therefore cannot free a lock that another sequence holds.
            If SStep(Num, 0) Or SStep(Num, 1) Or SStep(Num, 2) Or SStep(Num, 3) Or SStep(Num, 4) Or SStep(Num, 5) Then DotBusy = False
            SStep(Num, 0) = False
            SStep(Num, 1) = False
            SStep(Num, 2) = False
            SStep(Num, 3) = False
            SStep(Num, 4) = False
            SStep(Num, 5) = False
            Run = False
        End If
        ' A new run starts only when this channel is idle and no other sequence holds DotBusy.
        ' Otherwise Run stays True and the start is retried on each later call.
        If Run = True And SStep(Num, 0) = False And SStep(Num, 1) = False And SStep(Num, 2) = False _
                And SStep(Num, 3) = False And SStep(Num, 4) = False And SStep(Num, 5) = False And DotBusy = False Then
            SCount(Num) = 0
            DotBusy = True
            SStep(Num, 0) = True
        End If
        ' With UpEn False the valve is left alone and step 0 passes straight on. Otherwise the
        ' sequence waits for AxisZ.Off.
        If SStep(Num, 0) = True And EN = True And Wait = False Then
            If UpEn = True Then
                AxisZ.Valve = False
            End If
            If AxisZ.Off = True Or UpEn = False Then
                SStep(Num, 0) = False
                SStep(Num, 1) = True
            End If
        End If
        If SStep(Num, 1) = True And EN = True Then
            ' This bounds check runs earlier in the call than the timer line. SCount is therefore
            ' reset to 0 before it can index past the end of DataTable. An empty table goes
            ' straight to step 5.
            If SCount(Num) < DataTable.Length Then
                SStep(Num, 1) = False
                SStep(Num, 2) = True
            Else
                SCount(Num) = 0
                SStep(Num, 1) = False
                SStep(Num, 5) = True
            End If
        End If
        If SStep(Num, 2) = True And Wait = False Then
            ' The last dot slot of each axis is overwritten as a scratch target. Table values are
            ' offsets from slot 0. For example, DotPosition(0)=100 and X=2.5 give a target of
            ' 102.5.
            AxisX.DotPosition(AxisX.DotCount - 1) = DataTable(SCount(Num)).X + AxisX.DotPosition(0)
            AxisY.DotPosition(AxisY.DotCount - 1) = DataTable(SCount(Num)).Y + AxisY.DotPosition(0)
            DotMove(AxisX, AxisX.DotCount - 1)
            DotMove(AxisY, AxisY.DotCount - 1)
            ' Both axes must report their flag before the valve opens. If only one axis has
            ' arrived, the move is reissued on the next call.
            If AxisX.DotFlag(AxisX.DotCount - 1) And AxisY.DotFlag(AxisY.DotCount - 1) Then
                SStep(Num, 2) = False
                SStep(Num, 3) = True
            End If
        End If
        If SStep(Num, 3) = True And EN = True And Wait = False Then
            ' The valve is set True at every point but is never raised between points. It is
            ' lowered only in step 0 and step 5.
            AxisZ.Valve = True
            UV = True
            If AxisZ.On = True Then
                SStep(Num, 3) = False
                SStep(Num, 4) = True
            End If
        End If
        ' The timer counts while step 4 is active and UV is set. The current point's Tim is its
        ' preset, in the 10 ms base chosen here. The If guard avoids indexing an empty table.
        Tim(SStep(Num, 4) And UV, InternalTimAddr, If(DataTable.Length > 0, DataTable(SCount(Num)).Tim, Nothing), TIM_Type._10ms, Dir._Sub)
        ' When the timer is done, the sequence moves to the next point and goes back to the bounds
        ' check in step 1.
        If T(InternalTimAddr).Out And EN = True Then
            SCount(Num) += 1
            SStep(Num, 4) = False
            SStep(Num, 1) = True
        End If
        ' After the last point, the valve is raised, or skipped if UpEn is False. Then UV, DotBusy
        ' and Run are cleared, which ends the sequence.
        If SStep(Num, 5) = True And EN = True And Wait = False Then
            If UpEn = True Then
                AxisZ.Valve = False '阀门抬起
            End If
            If AxisZ.Off = True Or UpEn = False Then
                SStep(Num, 5) = False
                UV = False '抬起UV标志
                DotBusy = False
                Run = False
            End If
        End If
        ' Every call that gets past the PLCRun check takes the next timer address. The timer a
        ' call uses therefore depends on how many calls ran before it, so reordering calls shifts
        ' the timer slots.
        InternalTimAddr += 1
    End Sub

    ''' <summary>
    ''' This overload uses a single axis with the same valve steps. The target is X plus OriginPos
    ''' instead of plus DotPosition(0). Its Static arrays are separate from the other overloads'
    ''' arrays.
    ''' </summary>
    Public Shared Sub ContinueMove_UV(Num As Short,
                                      ByRef AxisX As PLCAP.XT_Axis, ByRef AxisZ As PLCAP.Cylinder,
                                      DataTable() As UV_Type,
                                      EN As Boolean, Wait As Boolean, ByRef UV As Boolean, ByRef Run As Boolean, OriginPos As Double, Optional UpEn As Boolean = True)
        Static SStep(3, 5) As Boolean
        Static SCount(3) As Integer
        If PLCRun = False Then Exit Sub
        If EN = False Or Run = False Then
            If SStep(Num, 0) Or SStep(Num, 1) Or SStep(Num, 2) Or SStep(Num, 3) Or SStep(Num, 4) Or SStep(Num, 5) Then DotBusy = False
            SStep(Num, 0) = False
            SStep(Num, 1) = False
            SStep(Num, 2) = False
            SStep(Num, 3) = False
            SStep(Num, 4) = False
            SStep(Num, 5) = False
            Run = False
        End If
        If Run = True And SStep(Num, 0) = False And SStep(Num, 1) = False And SStep(Num, 2) = False _
                And SStep(Num, 3) = False And SStep(Num, 4) = False And SStep(Num, 5) = False And DotBusy = False Then
            SCount(Num) = 0
            DotBusy = True
            SStep(Num, 0) = True
        End If
        If SStep(Num, 0) = True And EN = True And Wait = False Then
            If UpEn = True Then
                AxisZ.Valve = False
            End If
            If AxisZ.Off = True Or UpEn = False Then
                SStep(Num, 0) = False
                SStep(Num, 1) = True
            End If
        End If
        If SStep(Num, 1) = True And EN = True Then
            If SCount(Num) < DataTable.Length Then
                SStep(Num, 1) = False
                SStep(Num, 2) = True
            Else
                SCount(Num) = 0
                SStep(Num, 1) = False
                SStep(Num, 5) = True
            End If
        End If
        If SStep(Num, 2) = True And Wait = False Then
            ' For example, OriginPos=50 and X=-3 give a target of 47 in the axis's last dot slot.
            AxisX.DotPosition(AxisX.DotCount - 1) = DataTable(SCount(Num)).X + OriginPos
            DotMove(AxisX, AxisX.DotCount - 1)
            If AxisX.DotFlag(AxisX.DotCount - 1) Then
                SStep(Num, 2) = False
                SStep(Num, 3) = True
            End If
        End If
        If SStep(Num, 3) = True And EN = True And Wait = False Then
            AxisZ.Valve = True
            UV = True
            If AxisZ.On = True Then
                SStep(Num, 3) = False
                SStep(Num, 4) = True
            End If
        End If
        Tim(SStep(Num, 4) And UV, InternalTimAddr, If(DataTable.Length > 0, DataTable(SCount(Num)).Tim, Nothing), TIM_Type._10ms, Dir._Sub)
        If T(InternalTimAddr).Out And EN = True Then
            SCount(Num) += 1
            SStep(Num, 4) = False
            SStep(Num, 1) = True
        End If
        If SStep(Num, 5) = True And EN = True And Wait = False Then
            If UpEn = True Then
                AxisZ.Valve = False '阀门抬起
            End If
            If AxisZ.Off = True Or UpEn = False Then
                SStep(Num, 5) = False
                UV = False '抬起UV标志
                DotBusy = False
                Run = False
            End If
        End If
        InternalTimAddr += 1
    End Sub

    ''' <summary>
    ''' This overload has no valve and only three steps: 0 checks for points or finishes, 1 moves
    ''' and sets UV, and 2 holds the time. The same OriginPos offsets both X and Y.
    ''' </summary>
    Public Shared Sub ContinueMove_UV(Num As Short,
                                  ByRef AxisX As PLCAP.XT_Axis, ByRef AxisY As PLCAP.XT_Axis,
                                  DataTable() As UV_Type, OriginPos As Double,
                                  EN As Boolean, Wait As Boolean, ByRef UV As Boolean, ByRef Run As Boolean)
        Static SStep(3, 2) As Boolean
        Static SCount(3) As Integer
        If PLCRun = False Then Exit Sub
        If EN = False Or Run = False Then
            If SStep(Num, 0) Or SStep(Num, 1) Or SStep(Num, 2) Then DotBusy = False
            SStep(Num, 0) = False
            SStep(Num, 1) = False
            SStep(Num, 2) = False
            Run = False
        End If
        If Run = True And SStep(Num, 0) = False And SStep(Num, 1) = False And SStep(Num, 2) = False And DotBusy = False Then
            SCount(Num) = 0
            DotBusy = True
            SStep(Num, 0) = True
        End If
        ' Step 0 does not wait on Wait. Once the table is exhausted, UV, DotBusy and Run are
        ' cleared here directly, with no lift step.
        If SStep(Num, 0) = True And EN = True Then
            If SCount(Num) < DataTable.Length Then
                SStep(Num, 0) = False
                SStep(Num, 1) = True
            Else
                SCount(Num) = 0
                SStep(Num, 0) = False
                UV = False
                DotBusy = False
                Run = False
            End If
        End If
        If SStep(Num, 1) = True And Wait = False Then
            AxisX.DotPosition(AxisX.DotCount - 1) = DataTable(SCount(Num)).X + OriginPos
            ' Y uses the same OriginPos as X, so the table's Y values are offsets from that same
            ' origin.
            AxisY.DotPosition(AxisY.DotCount - 1) = DataTable(SCount(Num)).Y + OriginPos
            DotMove(AxisX, AxisX.DotCount - 1)
            DotMove(AxisY, AxisY.DotCount - 1)
            ' UV is raised as soon as the move is issued, and the timer starts only after both
            ' axes report arrival.
            UV = True
            If AxisX.DotFlag(AxisX.DotCount - 1) And AxisY.DotFlag(AxisY.DotCount - 1) Then
                SStep(Num, 1) = False
                SStep(Num, 2) = True
            End If
        End If
        Tim(SStep(Num, 2) And UV, InternalTimAddr, If(DataTable.Length > 0, DataTable(SCount(Num)).Tim, Nothing), TIM_Type._10ms, Dir._Sub)
        If T(InternalTimAddr).Out And EN = True Then
            SCount(Num) += 1
            SStep(Num, 2) = False
            SStep(Num, 0) = True
        End If
        InternalTimAddr += 1
    End Sub
    ''' <summary>
    ''' This is the single-axis form of the three-step sequence. The target is X plus OriginPos, and
    ''' UV is set while moving.
    ''' </summary>
    Public Shared Sub ContinueMove_UV(Num As Short,
                                  ByRef Axis As PLCAP.XT_Axis,
                                   DataTable() As UV_Type, OriginPos As Double,
                                      EN As Boolean, Wait As Boolean, ByRef UV As Boolean, ByRef Run As Boolean)
        Static SStep(3, 2) As Boolean
        Static SCount(3) As Integer
        If PLCRun = False Then Exit Sub
        If EN = False Or Run = False Then
            If SStep(Num, 0) Or SStep(Num, 1) Or SStep(Num, 2) Then DotBusy = False
            SStep(Num, 0) = False
            SStep(Num, 1) = False
            SStep(Num, 2) = False
            Run = False
        End If
        If Run = True And SStep(Num, 0) = False And SStep(Num, 1) = False And SStep(Num, 2) = False And DotBusy = False Then
            SCount(Num) = 0
            DotBusy = True
            SStep(Num, 0) = True
        End If
        If SStep(Num, 0) = True And EN = True Then
            If SCount(Num) < DataTable.Length Then
                SStep(Num, 0) = False
                SStep(Num, 1) = True
            Else
                SCount(Num) = 0
                SStep(Num, 0) = False
                UV = False
                DotBusy = False
                Run = False
            End If
        End If
        If SStep(Num, 1) = True And Wait = False Then
            Axis.DotPosition(Axis.DotCount - 1) = DataTable(SCount(Num)).X + OriginPos
            DotMove(Axis, Axis.DotCount - 1)
            UV = True
            If Axis.DotFlag(Axis.DotCount - 1) Then
                SStep(Num, 1) = False
                SStep(Num, 2) = True
            End If
        End If
        Tim(SStep(Num, 2) And UV, InternalTimAddr, If(DataTable.Length > 0, DataTable(SCount(Num)).Tim, Nothing), TIM_Type._10ms, Dir._Sub)
        If T(InternalTimAddr).Out And EN = True Then
            SCount(Num) += 1
            SStep(Num, 2) = False
            SStep(Num, 0) = True
        End If
        InternalTimAddr += 1
    End Sub
#End Region
End Class
''' <summary>
''' Wraps one analog node. Channel values are reached through IDs of NodeNum*10 plus the enum value
''' of the channel. The constructor must run before any read or write, because it sets up the
''' mappings.
''' </summary>
Public Class XT_AIAO_Node
    Private MyNodeNum As Integer
    'AI0 = 0x0000
    'AI1 = 0x0001
    'AI2 = 0x0002
    'AI3 = 0x0003
    'AO0 = 0x0004
    'AO1 = 0x0005
    Public Enum AI_CH
        AI0
        AI1
        AI2
        AI3
    End Enum
    Public Enum AO_CH
        AO0 = 4
        AO1
    End Enum

    Public ReadOnly Property NodeNum() As Integer
        Get
            Return MyNodeNum
        End Get
    End Property
    Public ReadOnly Property Node_Mode As XTControler.Node_Type
        Get
            Return XTControler.Node_Type.AIAO
        End Get
    End Property
    ''' <summary>
    ''' AI_CH covers 0 to 3 and AO_CH covers 4 to 5. For node 3, AI2 maps to ID 32 and AO1 maps to
    ''' ID 35. With spacing of 10, the IDs of different nodes do not overlap.
    ''' </summary>
    Default Public ReadOnly Property ID(CH As AI_CH) As Integer
        Get
            Return NodeNum * 10 + CH
        End Get
    End Property
    Default Public ReadOnly Property ID(CH As AO_CH) As Integer
        Get
            Return NodeNum * 10 + CH
        End Get
    End Property
    Public ReadOnly Property AI(CH As AI_CH) As Double
        Get
            Dim DataA() As Double
            Dim T() As ULong
            Dim R As Integer
            ' A channel value outside AI0 to AI3 returns 0 without contacting the controller.
            If CH >= AI_CH.AI0 And CH <= AI_CH.AI3 Then
                ReDim DataA(9)
                ReDim T(9)
                ' Up to 10 buffered samples are requested, and R receives how many were returned.
                ' The last one returned is the result, and 0 is returned when none were.
                XT_MotionControler_Client_Lib.XT_Controler.GetInputChannelData(NodeNum * 10 + CH, 10, R, DataA, T)
                If R = 0 Then Return 0
                Return DataA(R - 1)
            Else
                Return 0
            End If
        End Get
    End Property
    Public Property AO(CH As AO_CH) As Double
        Get
            Dim DataA() As Double
            Dim T() As ULong
            Dim R As Integer
            If CH >= AO_CH.AO0 And CH <= AO_CH.AO1 Then
                ReDim DataA(9)
                ReDim T(9)
                ' Reading an output follows the same input-data path on the output's ID. It
                ' returns the last of up to 10 values, or 0 when none came back.
                XT_MotionControler_Client_Lib.XT_Controler.GetInputChannelData(NodeNum * 10 + CH, 10, R, DataA, T)
                If R = 0 Then Return 0
                Return DataA(R - 1)
            Else
                Return 0
            End If
        End Get
        Set(value As Double)
            ' Writes to values outside AO0 to AO1 are silently ignored.
            If CH >= AO_CH.AO0 And CH <= AO_CH.AO1 Then
                XT_MotionControler_Client_Lib.XT_Controler.OutputChannelData(NodeNum * 10 + CH, value)
            End If
        End Set
    End Property

    Public Sub New(ByVal NodeNum As Integer)
        MyNodeNum = NodeNum
        '设置模拟量输入通道0数据数据点为4组，并映射到节点NodeNum的

        XT_MotionControler_Client_Lib.XT_Controler.SET_INPUT_DATA_MAP(XTControler.Card.MaxThreadCount - 2, Me.NodeNum, &H14, 4, Me.NodeNum * 10 + 0)    '模拟量输入通道0
        XT_MotionControler_Client_Lib.XT_Controler.RESET_INPUT_DATA_FIFO(XTControler.Card.MaxThreadCount - 2, Me.NodeNum * 10 + 0, 1000)

        XT_MotionControler_Client_Lib.XT_Controler.SET_INPUT_DATA_MAP(XTControler.Card.MaxThreadCount - 2, Me.NodeNum, &H15, 4, Me.NodeNum * 10 + 1)    '模拟量输入通道1
        XT_MotionControler_Client_Lib.XT_Controler.RESET_INPUT_DATA_FIFO(XTControler.Card.MaxThreadCount - 2, Me.NodeNum * 10 + 1, 1000)

        XT_MotionControler_Client_Lib.XT_Controler.SET_INPUT_DATA_MAP(XTControler.Card.MaxThreadCount - 2, Me.NodeNum, &H16, 4, Me.NodeNum * 10 + 2)    '模拟量输入通道2
        XT_MotionControler_Client_Lib.XT_Controler.RESET_INPUT_DATA_FIFO(XTControler.Card.MaxThreadCount - 2, Me.NodeNum * 10 + 2, 1000)

        XT_MotionControler_Client_Lib.XT_Controler.SET_INPUT_DATA_MAP(XTControler.Card.MaxThreadCount - 2, Me.NodeNum, &H17, 4, Me.NodeNum * 10 + 3)    '模拟量输入通道3
        XT_MotionControler_Client_Lib.XT_Controler.RESET_INPUT_DATA_FIFO(XTControler.Card.MaxThreadCount - 2, Me.NodeNum * 10 + 3, 1000)
        ' Output registers &H14 and &H15 are bound to IDs NodeNum*10+4 and +5, matching AO0 and
        ' AO1. No FIFO reset is made for them.
        XT_MotionControler_Client_Lib.XT_Controler.SET_OUTPUT_DATA_MAP(XTControler.Card.MaxThreadCount - 2, Me.NodeNum, &H14, 4, Me.NodeNum * 10 + 4)   '模拟量输出通道
        XT_MotionControler_Client_Lib.XT_Controler.SET_OUTPUT_DATA_MAP(XTControler.Card.MaxThreadCount - 2, Me.NodeNum, &H15, 4, Me.NodeNum * 10 + 5)   '模拟量输出通道


    End Sub
End Class
