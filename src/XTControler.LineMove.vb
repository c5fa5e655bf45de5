' Wraps the XT motion-controller client libraries in guarded commands on XT_Axis objects: group
' stops, jogging, single-axis point moves, and two-, three- and four-axis linear interpolation.
' Each move first checks PLCRun and the RDY inputs of its axes, and most also read the target
' thread's instruction buffer. They send nothing and return False unless BufferipdatCnt is 1 and
' Inscnt is 0. A non-positive velocity throws ArgumentException, but only once the earlier guards
' have passed. After sending, a move stores the intended absolute target in TargetPos, sets
' MyBusyTemp and stamps MyBusyTickCount, so callers read False as "nothing sent, wait and retry".
Imports KtAlgorithmControler.KTAlgorithm

Imports System.Threading
Imports KTHardwareSpace
Imports KtHardwarePLCLinkSpace
Imports System.Runtime.CompilerServices
Imports XT_MotionControlerExtend_Client_Lib
Imports XT_MotionControler_Client_Lib
Imports System.IO.Ports
Imports System.Runtime.InteropServices
Partial Public Class XTControler


    ''' <summary>
    ''' Stops four axes of one controller with a single General_Stop call. The IDMC argument is
    ''' widened from Int16 into a one-element Int32 array, and the axis IDs go in the order the
    ''' arguments are given. The axes are taken ByRef but only their ID is read.
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining)>
    Public Overloads Shared Sub XT_Conti_Stop_List(ByVal IDMC As Int16, ByRef Axis1 As XT_Axis, ByRef Axis2 As XT_Axis, ByRef Axis3 As XT_Axis, ByRef Axis4 As XT_Axis)
        Dim IDMCAl(0) As Int32
        IDMCAl(0) = IDMC
        Dim AxisLi(3) As Integer
        AxisLi(0) = Axis1.ID
        AxisLi(1) = Axis2.ID
        AxisLi(2) = Axis3.ID
        AxisLi(3) = Axis4.ID
        ' Both counts come from the array lengths (1 controller, 4 axes), so they always match the
        ' arrays. The remaining arguments are 0 and Nothing, so no extra option data goes with the
        ' stop.
        XT_MotionControlerExtend_Client_Lib.XT_Controler.General_Stop(IDMCAl.Length, IDMCAl, AxisLi.Length, AxisLi, 0, Nothing, Nothing)
    End Sub
    ''' <summary>
    ''' Same packing as the four-axis overload, with a five-element axis ID array; General_Stop
    ''' receives a count of 5.
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining)>
    Public Overloads Shared Sub XT_Conti_Stop_List(ByVal IDMC As Int16, ByRef Axis1 As XT_Axis, ByRef Axis2 As XT_Axis, ByRef Axis3 As XT_Axis, ByRef Axis4 As XT_Axis, ByRef Axis5 As XT_Axis)
        Dim IDMCAl(0) As Int32
        IDMCAl(0) = IDMC
        Dim AxisLi(4) As Integer
        AxisLi(0) = Axis1.ID
        AxisLi(1) = Axis2.ID
        AxisLi(2) = Axis3.ID
        AxisLi(3) = Axis4.ID
        AxisLi(4) = Axis5.ID
        XT_MotionControlerExtend_Client_Lib.XT_Controler.General_Stop(IDMCAl.Length, IDMCAl, AxisLi.Length, AxisLi, 0, Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Six-axis variant of the same pattern; the ID array has indices 0 to 5, so the count passed
    ''' is 6.
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining)>
    Public Overloads Shared Sub XT_Conti_Stop_List(ByVal IDMC As Int16, ByRef Axis1 As XT_Axis, ByRef Axis2 As XT_Axis, ByRef Axis3 As XT_Axis, ByRef Axis4 As XT_Axis, ByRef Axis5 As XT_Axis, ByRef Axis6 As XT_Axis)
        Dim IDMCAl(0) As Int32
        IDMCAl(0) = IDMC
        Dim AxisLi(5) As Integer
        AxisLi(0) = Axis1.ID
        AxisLi(1) = Axis2.ID
        AxisLi(2) = Axis3.ID
        AxisLi(3) = Axis4.ID
        AxisLi(4) = Axis5.ID
        AxisLi(5) = Axis6.ID
        XT_MotionControlerExtend_Client_Lib.XT_Controler.General_Stop(IDMCAl.Length, IDMCAl, AxisLi.Length, AxisLi, 0, Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Seven-axis variant; AryLi is dimensioned (6), which VB sizes to seven elements, and it is
    ''' passed with its length 7.
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining)>
    Public Overloads Shared Sub XT_Conti_Stop_List(ByVal IDMC As Int16, ByRef Axis1 As XT_Axis, ByRef Axis2 As XT_Axis, ByRef Axis3 As XT_Axis, ByRef Axis4 As XT_Axis, ByRef Axis5 As XT_Axis, ByRef Axis6 As XT_Axis, ByRef Axis7 As XT_Axis)
        Dim IDMCAl(0) As Int32
        IDMCAl(0) = IDMC
        Dim AxisLi(6) As Integer
        AxisLi(0) = Axis1.ID
        AxisLi(1) = Axis2.ID
        AxisLi(2) = Axis3.ID
        AxisLi(3) = Axis4.ID
        AxisLi(4) = Axis5.ID
        AxisLi(5) = Axis6.ID
        AxisLi(6) = Axis7.ID

        XT_MotionControlerExtend_Client_Lib.XT_Controler.General_Stop(IDMCAl.Length, IDMCAl, AxisLi.Length, AxisLi, 0, Nothing, Nothing)
    End Sub
    ''' <summary>
    ''' Eight-axis variant; every overload builds its arrays locally on each call, so concurrent
    ''' calls share no buffers.
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining)>
    Public Overloads Shared Sub XT_Conti_Stop_List(ByVal IDMC As Int16, ByRef Axis1 As XT_Axis, ByRef Axis2 As XT_Axis, ByRef Axis3 As XT_Axis, ByRef Axis4 As XT_Axis, ByRef Axis5 As XT_Axis, ByRef Axis6 As XT_Axis, ByRef Axis7 As XT_Axis, ByRef Axis8 As XT_Axis)
        Dim IDMCAl(0) As Int32
        IDMCAl(0) = IDMC
        Dim AxisLi(7) As Integer
        AxisLi(0) = Axis1.ID
        AxisLi(1) = Axis2.ID
        AxisLi(2) = Axis3.ID
        AxisLi(3) = Axis4.ID
        AxisLi(4) = Axis5.ID
        AxisLi(5) = Axis6.ID
        AxisLi(6) = Axis7.ID
        AxisLi(7) = Axis8.ID
        XT_MotionControlerExtend_Client_Lib.XT_Controler.General_Stop(IDMCAl.Length, IDMCAl, AxisLi.Length, AxisLi, 0, Nothing, Nothing)
    End Sub
    ''' <summary>
    ''' XT轴运动JOG
    ''' </summary>
    ''' <param name="Axis">轴</param>
    ''' <param name="Dir">0为负向,1为正向</param>
    ''' <param name="MaxVel">最大速度</param>
    ''' <param name="Acc">加速度</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' 
    <MethodImpl(MethodImplOptions.NoInlining)>
    Public Overloads Shared Function XT_Vmove(ByRef Axis As XT_Axis, ByVal Dir As Orientation, ByVal MaxVel As Double, ByVal Acc As Double) As Boolean
        ' The PLC and ready checks come before the velocity check, so a bad MaxVel with the PLC
        ' stopped returns False instead of throwing.
        If (PLCRun = False) Or (Axis.RDY.Input = False) Then
            Return False
        End If
        If MaxVel <= 0 Then
            Throw New ArgumentException(cpp.CsCnCHhpp.strCHJ_XTJOGYDSD)                     'XT的运动速度必须设定大于零
        End If
        Dim Inscnt As Int32
        Dim BufferipdatCnt As Int32
        ' The jog is sent only when the axis's own thread shows BufferipdatCnt = 1 and Inscnt = 0;
        ' any other buffer state returns False and sends nothing.
        XT_MotionControler_Client_Lib.XT_Controler.GetThreadInsBufferRemainCount(Axis.Thread, Inscnt, BufferipdatCnt)
        If (BufferipdatCnt <> 1) Or (Inscnt <> 0) Then
            Return False
        End If
        ' MaxVel is written as given, with no clamp to the axis value, unlike XT_PMove. Acc is not
        ' validated here.
        Axis.Vel = MaxVel
        Axis.Acc(False) = Acc
        ' TILLSTOP goes ahead of SGO_INFINITE in both directions; the third argument, -1 or 1,
        ' sets the jog sign. An Orientation value matching neither case sends no motion command,
        ' yet the busy flag below is still set and True is returned.
        Select Case Dir
            Case Orientation.负向
                XT_MotionControler_Client_Lib.XT_Controler.TILLSTOP(Axis.Thread, Axis.ID)
                XT_MotionControlerExtend_Client_Lib.XT_Controler.SGO_INFINITE(Axis.Thread, Axis.ID, -1)
            Case Orientation.正向
                XT_MotionControler_Client_Lib.XT_Controler.TILLSTOP(Axis.Thread, Axis.ID)
                XT_MotionControlerExtend_Client_Lib.XT_Controler.SGO_INFINITE(Axis.Thread, Axis.ID, 1)
        End Select
        ' MyBusyTemp and the tick count are set right after sending, so the axis is flagged as
        ' busy from the moment the command was issued.
        Axis.MyBusyTemp = True
        Axis.MyBusyTickCount = GetTickCount()
        Return True

    End Function

    ''' <summary>
    ''' XT轴运动绝对或者相对运动-函数PP模式
    ''' </summary>
    ''' <param name="Axis">轴</param>
    ''' <param name="Vel">期望速度</param>
    ''' <param name="TargetPos">期望位置</param>
    ''' <param name="Acc">期望加速度</param>
    ''' <param name="Posi_Mode">定位模式，绝对定位或者相对定位</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' 
    <MethodImpl(MethodImplOptions.NoInlining)>
    Public Overloads Shared Function XT_PMove(ByRef Axis As XT_Axis, ByVal Vel As Double, ByVal TargetPos As Double, ByVal Acc As Double, Optional ByVal Posi_Mode As Posi_Mode = Posi_Mode.绝对, Optional ByVal Thread As Integer = -1) As Boolean
        ' The guard order matches XT_Vmove: PLC and ready first, then velocity, then buffer state.
        ' Only the last one depends on which thread is chosen.
        If (PLCRun = False) Or (Axis.RDY.Input = False) Then
            Return False
        End If
        If Vel <= 0 Then
            Throw New ArgumentException(cpp.CsCnCHhpp.strCHJ_XTYDSDSDDYL)          '运动速度必须设定大于零
        End If
        Dim Inscnt As Int32
        Dim BufferipdatCnt As Int32
        ' The move is queued only when BufferipdatCnt is exactly 1 and Inscnt is 0. Any other
        ' buffer state returns False and sends nothing. This check reads the thread the commands
        ' are sent on: the Thread argument when it is 0 or more, otherwise Axis.Thread.
        XT_MotionControler_Client_Lib.XT_Controler.GetThreadInsBufferRemainCount(If(Thread >= 0, Thread, Axis.Thread), Inscnt, BufferipdatCnt) '中间状态
        If (BufferipdatCnt <> 1) Or (Inscnt <> 0) Then
            Return False
        End If
        ' PlanType is the axis's current interpolation state. Each branch below issues TILLSTOP
        ' only when PlanType is 0 or more, and sends the move either way.
        Dim PlanType As Int32
        XT_MotionControlerExtend_Client_Lib.XT_Controler.Axis_Get_Cur_Interpolation_State(Axis.ID, PlanType)
        ' Vel is capped at the axis's own Axis(False) value. For example, Vel 500 against a value
        ' of 300 stores and uses 300, while Vel 200 is kept unchanged.
        If Vel > Axis(False) Then
            Axis.Vel = Axis(False)
        Else
            Axis.Vel = Vel
        End If
        Axis.Acc(False) = Acc
        ' The two outer halves are identical except for the thread. A Thread of 0 or more sends on
        ' that thread; the default -1 sends on Axis.Thread, the same thread the buffer check read.
        If Thread >= 0 Then
            ' Rotary axes use SGO_CIRCULAR with a period of RotationMaxPos - RotationMinPos. For
            ' example, min 0 and max 360 give 360. Its last argument is 0 for absolute and 1 for
            ' relative.
            If Axis.Rotation(False) Then
                Select Case Posi_Mode
                    Case Posi_Mode.绝对
                        If PlanType >= 0 Then
                            XT_MotionControler_Client_Lib.XT_Controler.TILLSTOP(Thread, Axis.ID)
                        End If
                        XT_MotionControlerExtend_Client_Lib.XT_Controler.SGO_CIRCULAR(Thread, Axis.ID, TargetPos, Axis.RotationMaxPos - Axis.RotationMinPos, 0) '绝对定位
                        ' The stored target is passed through GetCircularValue so that TargetPos
                        ' stays in the rotary range, not the raw value the caller gave.
                        Axis.TargetPos = GetCircularValue(Axis, TargetPos)
                    Case Posi_Mode.相对
                        If PlanType >= 0 Then
                            XT_MotionControler_Client_Lib.XT_Controler.TILLSTOP(Thread, Axis.ID)
                        End If
                        XT_MotionControlerExtend_Client_Lib.XT_Controler.SGO_CIRCULAR(Thread, Axis.ID, TargetPos, Axis.RotationMaxPos - Axis.RotationMinPos, 1) '相对定位
                        ' The relative target is built from the measured Position(False) at the
                        ' time of the call plus the offset, then wrapped. The XT_Line methods
                        ' instead use Target_Position as the base.
                        Axis.TargetPos = GetCircularValue(Axis, Axis.Position(False) + TargetPos)
                End Select
            Else
                Select Case Posi_Mode
                    Case Posi_Mode.绝对
                        If PlanType >= 0 Then
                            XT_MotionControler_Client_Lib.XT_Controler.TILLSTOP(Thread, Axis.ID)
                        End If
                        ' Linear absolute moves use plain SGO, and TargetPos is stored unchanged.
                        XT_MotionControler_Client_Lib.XT_Controler.SGO(Thread, Axis.ID, TargetPos)
                        Axis.TargetPos = TargetPos
                    Case Posi_Mode.相对
                        If PlanType >= 0 Then
                            XT_MotionControler_Client_Lib.XT_Controler.TILLSTOP(Thread, Axis.ID)
                        End If
                        ' Relative linear moves use SGO_INCREASE. The stored target is the current
                        ' position plus the offset: position 10 with offset 5 stores 15.
                        XT_MotionControlerExtend_Client_Lib.XT_Controler.SGO_INCREASE(Thread, Axis.ID, TargetPos)
                        Axis.TargetPos = Axis.Position(False) + TargetPos
                End Select
            End If
        Else
            If Axis.Rotation(False) Then
                Select Case Posi_Mode
                    Case Posi_Mode.绝对
                        If PlanType >= 0 Then
                            XT_MotionControler_Client_Lib.XT_Controler.TILLSTOP(Axis.Thread, Axis.ID)
                        End If
                        ' Same rotary absolute path as above, sent on Axis.Thread because no
                        ' Thread was given.
                        XT_MotionControlerExtend_Client_Lib.XT_Controler.SGO_CIRCULAR(Axis.Thread, Axis.ID, TargetPos, Axis.RotationMaxPos - Axis.RotationMinPos, 0) '绝对定位
                        Axis.TargetPos = GetCircularValue(Axis, TargetPos)
                    Case Posi_Mode.相对
                        If PlanType >= 0 Then
                            XT_MotionControler_Client_Lib.XT_Controler.TILLSTOP(Axis.Thread, Axis.ID)
                        End If
                        ' Rotary relative move on Axis.Thread, with the stored target wrapped by
                        ' GetCircularValue just as in the explicit-thread branch.
                        XT_MotionControlerExtend_Client_Lib.XT_Controler.SGO_CIRCULAR(Axis.Thread, Axis.ID, TargetPos, Axis.RotationMaxPos - Axis.RotationMinPos, 1) '相对定位
                        Axis.TargetPos = GetCircularValue(Axis, Axis.Position(False) + TargetPos)
                End Select
            Else
                Select Case Posi_Mode
                    Case Posi_Mode.绝对
                        If PlanType >= 0 Then
                            XT_MotionControler_Client_Lib.XT_Controler.TILLSTOP(Axis.Thread, Axis.ID)
                        End If
                        ' Linear absolute move on Axis.Thread; TargetPos is the caller's value.
                        XT_MotionControler_Client_Lib.XT_Controler.SGO(Axis.Thread, Axis.ID, TargetPos)
                        Axis.TargetPos = TargetPos
                    Case Posi_Mode.相对
                        If PlanType >= 0 Then
                            XT_MotionControler_Client_Lib.XT_Controler.TILLSTOP(Axis.Thread, Axis.ID)
                        End If
                        ' Linear relative move on Axis.Thread; TargetPos becomes Position(False)
                        ' plus the offset.
                        XT_MotionControlerExtend_Client_Lib.XT_Controler.SGO_INCREASE(Axis.Thread, Axis.ID, TargetPos)
                        Axis.TargetPos = Axis.Position(False) + TargetPos
                End Select
            End If
        End If
        ' The busy flag is set on every path that reaches this point, including when Posi_Mode
        ' matched no case.
        Axis.MyBusyTemp = True
        Axis.MyBusyTickCount = GetTickCount()
        Return True
    End Function


    ''' <summary>
    ''' XT轴运动直线插补并检查Buffer 有1个空间
    ''' </summary>
    ''' <param name="Axis1">轴1</param>
    ''' <param name="Axis2">轴2</param>
    ''' <param name="TargetPos1">绝对坐标</param>
    ''' <param name="TargetPos2">绝对坐标</param>
    ''' <param name="Vel">速度</param>
    ''' <param name="iDMC">Thread</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    '''
    <MethodImpl(MethodImplOptions.NoInlining)>
    Public Overloads Shared Function XT_Line2(ByRef Axis1 As XT_Axis, ByRef Axis2 As XT_Axis, TargetPos1 As Double, TargetPos2 As Double, Vel As Double, ByVal iDMC As Integer, Optional ByVal Posi_Mode As Posi_Mode = Posi_Mode.绝对) As Boolean

        ' The method fails fast, without throwing, if the PLC is off or either axis lacks its RDY
        ' input.
        If (PLCRun = False) Or (Axis1.RDY.Input = False) Or (Axis2.RDY.Input = False) Then
            Return False
        End If
        ' Homing is required only for absolute moves. A relative move may run on an unhomed axis
        ' because its target is an offset.
        If Axis1.Home_OK = False Or Axis2.Home_OK = False Then
            If Posi_Mode = Posi_Mode.绝对 Then
                Return False
            End If
        End If
        ' Refuses to start while either axis reports Busy. This includes the MyBusyTemp state set
        ' by an earlier call.
        If Axis1.Busy(False) = True Or Axis2.Busy(False) = True Then
            Return False
        End If
        Dim Inscnt As Int32
        Dim BufferipdatCnt As Int32
        ' Only the iDMC thread's buffer is checked, not each axis's own Thread. The interpolation
        ' is sent on iDMC alone.
        XT_MotionControler_Client_Lib.XT_Controler.GetThreadInsBufferRemainCount(iDMC, Inscnt, BufferipdatCnt)
        If (BufferipdatCnt <> 1) Or (Inscnt <> 0) Then
            Return False
        End If
        ' The velocity check sits after the buffer check, so a non-positive Vel throws only when
        ' every other guard has passed.
        If Vel <= 0 Then
            Throw New ArgumentException(cpp.CsCnCHhpp.strCHJ_XTZXCBYD)                               'XT的运动速度必须设定大于零
        End If
        Dim AryAxisID(1) As Int32
        Dim AryPosi(1) As Double
        Dim AryVel(1) As Double
        Dim AryAcc(1) As Double
        Dim AryDec(1) As Double
        Dim AryState(1) As Int32

        AryAxisID(0) = Axis1.ID
        AryAxisID(1) = Axis2.ID
        ' Each axis gets Vel capped at its own Axis(False) value. Vel 100 with limits 80 and 150
        ' gives AryVel {80, 100}.
        If Vel > Axis1(False) Then
            AryVel(0) = Axis1(False)
        Else
            AryVel(0) = Vel
        End If
        If Vel > Axis2(False) Then
            AryVel(1) = Axis2(False)
        Else
            AryVel(1) = Vel
        End If
        AryAcc(0) = Axis1.Acc(False)
        AryAcc(1) = Axis2.Acc(False)

        ' Deceleration is fixed at 20 times each axis's acceleration: Acc 1000 gives 20000.
        AryDec(0) = Axis1.Acc(False) * 20
        AryDec(1) = Axis2.Acc(False) * 20
        ' Every axis is sent with state value 1.
        AryState(0) = 1
        AryState(1) = 1
        Select Case Posi_Mode
            Case Posi_Mode.绝对
                AryPosi(0) = TargetPos1
                AryPosi(1) = TargetPos2
                ' Each axis is stopped on iDMC before the interpolation is queued, in axis order.
                XT_MotionControler_Client_Lib.XT_Controler.TILLSTOP(iDMC, Axis1.ID)
                XT_MotionControler_Client_Lib.XT_Controler.TILLSTOP(iDMC, Axis2.ID)
                ' The positions, IDs and per-axis arrays go in index order, so index 0 must stay
                ' Axis1 in every array. The first axis's clamped velocity, acceleration and
                ' deceleration are also passed as the single group values.
                XT_MotionControler_Client_Lib.XT_Controler.TILL_INTERPOLATION_S(iDMC, AryPosi, AryAxisID, AryAxisID.Length, 1, AryVel, AryAcc, AryDec, AryState, AryVel(0), AryAcc(0), AryDec(0), 0)

                Axis1.TargetPos = TargetPos1
                Axis2.TargetPos = TargetPos2
            Case Posi_Mode.相对
                AryPosi(0) = TargetPos1
                AryPosi(1) = TargetPos2
                ' Relative offsets are added to each axis's Target_Position, not its measured
                ' position. Target_Position 50 with offset 10 sends 60 as an absolute target.
                AryPosi(0) += Axis1.Target_Position
                AryPosi(1) += Axis2.Target_Position
                XT_MotionControler_Client_Lib.XT_Controler.TILLSTOP(iDMC, Axis1.ID)
                XT_MotionControler_Client_Lib.XT_Controler.TILLSTOP(iDMC, Axis2.ID)

                XT_MotionControler_Client_Lib.XT_Controler.TILL_INTERPOLATION_S(iDMC, AryPosi, AryAxisID, AryAxisID.Length, 1, AryVel, AryAcc, AryDec, AryState, AryVel(0), AryAcc(0), AryDec(0), 0)

                ' The absolute values actually sent are stored, so TargetPos never holds the raw
                ' offset.
                Axis1.TargetPos = AryPosi(0)
                Axis2.TargetPos = AryPosi(1)
        End Select
        ' Both axes are marked busy, and each gets its own GetTickCount reading.
        Axis1.MyBusyTemp = True
        Axis2.MyBusyTemp = True

        Axis1.MyBusyTickCount = GetTickCount()
        Axis2.MyBusyTickCount = GetTickCount()
        Return True
    End Function

    ''' <summary>
    ''' XT轴运动直线插补
    ''' </summary>
    ''' <param name="Axis1">轴1</param>
    ''' <param name="Axis2">轴2</param>
    ''' <param name="TargetPos1">绝对坐标</param>
    ''' <param name="TargetPos2">绝对坐标</param>
    ''' <param name="Vel">速度</param>
    ''' <param name="iDMC">Thread</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    '''
    <MethodImpl(MethodImplOptions.NoInlining)>
    Friend Overloads Shared Function XT_Line2_1(ByRef Axis1 As XT_Axis, ByRef Axis2 As XT_Axis, TargetPos1 As Double, TargetPos2 As Double, Vel As Double, iDMC As Integer) As Boolean

        ' Compared with XT_Line2, this method always requires homing, skips the buffer check and
        ' the TILLSTOP calls, and accepts absolute targets only.
        If (PLCRun = False) Or (Axis1.RDY.Input = False) Or (Axis2.RDY.Input = False) Then
            Return False
        End If
        If Axis1.Home_OK = False Or Axis2.Home_OK = False Then
            Return False
        End If
        If Axis1.Busy(False) = True Or Axis2.Busy(False) = True Then
            Return False
        End If
        If Vel <= 0 Then
            Throw New ArgumentException(cpp.CsCnCHhpp.strCHJ_XTZXCBYD)                               'XT的运动速度必须设定大于零
        End If

        Dim AryAxisID(1) As Int32
        Dim AryPosi(1) As Double
        Dim AryVel(1) As Double
        Dim AryAcc(1) As Double
        Dim AryDec(1) As Double
        Dim AryState(1) As Int32

        AryAxisID(0) = Axis1.ID
        AryAxisID(1) = Axis2.ID
        ' The per-axis velocity cap is the same as in XT_Line2: each entry is the smaller of Vel
        ' and that axis's Axis(False).
        If Vel > Axis1(False) Then
            AryVel(0) = Axis1(False)
        Else
            AryVel(0) = Vel
        End If
        If Vel > Axis2(False) Then
            AryVel(1) = Axis2(False)
        Else
            AryVel(1) = Vel
        End If
        AryAcc(0) = Axis1.Acc(False)
        AryAcc(1) = Axis2.Acc(False)

        ' Deceleration is again 20 times acceleration, with state 1 for both axes.
        AryDec(0) = Axis1.Acc(False) * 20
        AryDec(1) = Axis2.Acc(False) * 20
        AryState(0) = 1
        AryState(1) = 1

        AryPosi(0) = TargetPos1
        AryPosi(1) = TargetPos2
        ' Sent straight to iDMC with no TILLSTOP first and no check of the buffer state, so the
        ' result does not depend on what is already queued there.
        XT_MotionControler_Client_Lib.XT_Controler.TILL_INTERPOLATION_S(iDMC, AryPosi, AryAxisID, AryAxisID.Length, 1, AryVel, AryAcc, AryDec, AryState, AryVel(0), AryAcc(0), AryDec(0), 0)
        ' Stored targets are the caller's absolute positions.
        Axis1.TargetPos = TargetPos1
        Axis2.TargetPos = TargetPos2

        ' The axes are marked busy just as in the checked variant, so a later Busy check refuses
        ' new moves on them.
        Axis1.MyBusyTemp = True
        Axis2.MyBusyTemp = True

        Axis1.MyBusyTickCount = GetTickCount()
        Axis2.MyBusyTickCount = GetTickCount()
        Return True
    End Function


    ''' <summary>
    ''' XT轴运动直线插补并检查Buffer 有1个空间
    ''' </summary>
    ''' <param name="Axis1">轴</param>
    ''' <param name="Axis2">轴</param>
    ''' <param name="Axis3">轴3</param>
    ''' <param name="TargetPos1">绝对坐标</param>
    ''' <param name="TargetPos2">绝对坐标</param>
    ''' <param name="TargetPos3">绝对坐标</param>
    ''' <param name="Vel">速度</param>
    ''' <param name="iDMC">Thread</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    '''
    <MethodImpl(MethodImplOptions.NoInlining)>
    Public Overloads Shared Function XT_Line3(ByRef Axis1 As XT_Axis, ByRef Axis2 As XT_Axis, ByRef Axis3 As XT_Axis, TargetPos1 As Double, TargetPos2 As Double, TargetPos3 As Double, Vel As Double, ByVal iDMC As Integer, Optional ByVal Posi_Mode As Posi_Mode = Posi_Mode.绝对) As Boolean

        ' All three axes must be ready. The guards then run in the same order as XT_Line2: homing
        ' (absolute only), Busy, velocity, buffer.
        If (PLCRun = False) Or (Axis1.RDY.Input = False) Or (Axis2.RDY.Input = False) Or (Axis3.RDY.Input = False) Then
            Return False
        End If
        ' Unhomed axes are refused only in absolute mode.
        If Axis1.Home_OK = False Or Axis2.Home_OK = False Or Axis3.Home_OK = False Then
            If Posi_Mode = Posi_Mode.绝对 Then
                Return False
            End If
        End If
        If Axis1.Busy(False) = True Or Axis2.Busy(False) = True Or Axis3.Busy(False) = True Then
            Return False
        End If
        If Vel <= 0 Then
            Throw New ArgumentException(cpp.CsCnCHhpp.strCHJ_XTZXCBYD)                               'XT的运动速度必须设定大于零
        End If
        Dim Inscnt As Int32
        Dim BufferipdatCnt As Int32
        ' The buffer test on iDMC needs BufferipdatCnt exactly 1 and Inscnt 0; otherwise nothing
        ' is sent and False is returned.
        XT_MotionControler_Client_Lib.XT_Controler.GetThreadInsBufferRemainCount(iDMC, Inscnt, BufferipdatCnt)
        If (BufferipdatCnt <> 1) Or (Inscnt <> 0) Then
            Return False
        End If


        ' The six arrays share one index order: 0 is Axis1, 1 is Axis2, 2 is Axis3.
        Dim AryAxisID(2) As Int32
        Dim AryPosi(2) As Double
        Dim AryVel(2) As Double
        Dim AryAcc(2) As Double
        Dim AryDec(2) As Double
        Dim AryState(2) As Int32

        AryAxisID(0) = Axis1.ID
        AryAxisID(1) = Axis2.ID
        AryAxisID(2) = Axis3.ID
        ' Each axis's velocity is capped separately, so the three entries can differ when their
        ' Axis(False) values differ.
        If Vel > Axis1(False) Then
            AryVel(0) = Axis1(False)
        Else
            AryVel(0) = Vel
        End If
        If Vel > Axis2(False) Then
            AryVel(1) = Axis2(False)
        Else
            AryVel(1) = Vel
        End If
        If Vel > Axis3(False) Then
            AryVel(2) = Axis3(False)
        Else
            AryVel(2) = Vel
        End If
        AryAcc(0) = Axis1.Acc(False)
        AryAcc(1) = Axis2.Acc(False)
        AryAcc(2) = Axis3.Acc(False)

        ' Deceleration is 20 times each axis's acceleration.
        AryDec(0) = Axis1.Acc(False) * 20
        AryDec(1) = Axis2.Acc(False) * 20
        AryDec(2) = Axis3.Acc(False) * 20

        AryState(0) = 1
        AryState(1) = 1
        AryState(2) = 1
        Select Case Posi_Mode
            Case Posi_Mode.绝对
                AryPosi(0) = TargetPos1
                AryPosi(1) = TargetPos2
                AryPosi(2) = TargetPos3
                ' All three axes get TILLSTOP on iDMC before the combined move.
                XT_MotionControler_Client_Lib.XT_Controler.TILLSTOP(iDMC, Axis1.ID)
                XT_MotionControler_Client_Lib.XT_Controler.TILLSTOP(iDMC, Axis2.ID)
                XT_MotionControler_Client_Lib.XT_Controler.TILLSTOP(iDMC, Axis3.ID)
                ' AryAxisID.Length passes a count of 3, and index 0 supplies the group velocity,
                ' acceleration and deceleration.
                XT_MotionControler_Client_Lib.XT_Controler.TILL_INTERPOLATION_S(iDMC, AryPosi, AryAxisID, AryAxisID.Length, 1, AryVel, AryAcc, AryDec, AryState, AryVel(0), AryAcc(0), AryDec(0), 0)

                Axis1.TargetPos = TargetPos1
                Axis2.TargetPos = TargetPos2
                Axis3.TargetPos = TargetPos3
            Case Posi_Mode.相对
                AryPosi(0) = TargetPos1
                AryPosi(1) = TargetPos2
                AryPosi(2) = TargetPos3
                ' Relative targets are offset from Target_Position.
                AryPosi(0) += Axis1.Target_Position
                AryPosi(1) += Axis2.Target_Position
                AryPosi(2) += Axis3.Target_Position

                ' Relative mode also stops each axis first, after the absolute targets have been
                ' computed.
                XT_MotionControler_Client_Lib.XT_Controler.TILLSTOP(iDMC, Axis1.ID)
                XT_MotionControler_Client_Lib.XT_Controler.TILLSTOP(iDMC, Axis2.ID)
                XT_MotionControler_Client_Lib.XT_Controler.TILLSTOP(iDMC, Axis3.ID)

                XT_MotionControler_Client_Lib.XT_Controler.TILL_INTERPOLATION_S(iDMC, AryPosi, AryAxisID, AryAxisID.Length, 1, AryVel, AryAcc, AryDec, AryState, AryVel(0), AryAcc(0), AryDec(0), 0)

                ' The computed absolute positions are stored, not the offsets.
                Axis1.TargetPos = AryPosi(0)
                Axis2.TargetPos = AryPosi(1)
                Axis3.TargetPos = AryPosi(2)
        End Select

        ' All three axes are marked busy with their own tick readings.
        Axis1.MyBusyTemp = True
        Axis2.MyBusyTemp = True
        Axis3.MyBusyTemp = True

        Axis1.MyBusyTickCount = GetTickCount()
        Axis2.MyBusyTickCount = GetTickCount()
        Axis3.MyBusyTickCount = GetTickCount()
        Return True
    End Function


    ''' <summary>
    ''' XT轴运动直线插补并检查Buffer 有1个空间
    ''' </summary>
    ''' <param name="Axis1">轴</param>
    ''' <param name="Axis2">轴</param>
    ''' <param name="Axis3">轴3</param>
    ''' <param name="Axis4">轴4</param>
    ''' <param name="TargetPos1">绝对坐标</param>
    ''' <param name="TargetPos2">绝对坐标</param>
    ''' <param name="TargetPos3">绝对坐标</param>
    ''' <param name="TargetPos4">绝对坐标</param>
    ''' <param name="Vel">速度</param>
    ''' <param name="iDMC">Thread</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    '''
    <MethodImpl(MethodImplOptions.NoInlining)>
    Public Overloads Shared Function XT_Line4(ByRef Axis1 As XT_Axis, ByRef Axis2 As XT_Axis, ByRef Axis3 As XT_Axis, ByRef Axis4 As XT_Axis, TargetPos1 As Double, TargetPos2 As Double, TargetPos3 As Double, TargetPos4 As Double, Vel As Double, ByVal iDMC As Integer, Optional ByVal Posi_Mode As Posi_Mode = Posi_Mode.绝对) As Boolean

        ' All four axes must be ready before anything else is checked.
        If (PLCRun = False) Or (Axis1.RDY.Input = False) Or (Axis2.RDY.Input = False) Or (Axis3.RDY.Input = False) Or (Axis4.RDY.Input = False) Then
            Return False
        End If
        ' As in the other checked variants, homing is enforced only for absolute moves.
        If Axis1.Home_OK = False Or Axis2.Home_OK = False Or Axis3.Home_OK = False Or Axis4.Home_OK = False Then
            If Posi_Mode = Posi_Mode.绝对 Then
                Return False
            End If
        End If
        ' Any single busy axis blocks the whole four-axis move.
        If Axis1.Busy(False) = True Or Axis2.Busy(False) = True Or Axis3.Busy(False) = True Or Axis4.Busy(False) = True Then
            Return False
        End If
        If Vel <= 0 Then
            Throw New ArgumentException(cpp.CsCnCHhpp.strCHJ_XTZXCBYD)                               'XT的运动速度必须设定大于零
        End If
        Dim Inscnt As Int32
        Dim BufferipdatCnt As Int32
        ' The buffer state is read on iDMC, the thread the interpolation is sent on.
        XT_MotionControler_Client_Lib.XT_Controler.GetThreadInsBufferRemainCount(iDMC, Inscnt, BufferipdatCnt)
        If (BufferipdatCnt <> 1) Or (Inscnt <> 0) Then
            Return False
        End If


        Dim AryAxisID(3) As Int32
        Dim AryPosi(3) As Double
        Dim AryVel(3) As Double
        Dim AryAcc(3) As Double
        Dim AryDec(3) As Double
        Dim AryState(3) As Int32

        AryAxisID(0) = Axis1.ID
        AryAxisID(1) = Axis2.ID
        AryAxisID(2) = Axis3.ID
        AryAxisID(3) = Axis4.ID
        ' The per-axis cap gives each axis min(Vel, Axis(False)).
        If Vel > Axis1(False) Then
            AryVel(0) = Axis1(False)
        Else
            AryVel(0) = Vel
        End If
        If Vel > Axis2(False) Then
            AryVel(1) = Axis2(False)
        Else
            AryVel(1) = Vel
        End If
        If Vel > Axis3(False) Then
            AryVel(2) = Axis3(False)
        Else
            AryVel(2) = Vel
        End If
        If Vel > Axis4(False) Then
            AryVel(3) = Axis4(False)
        Else
            AryVel(3) = Vel
        End If
        AryAcc(0) = Axis1.Acc(False)
        AryAcc(1) = Axis2.Acc(False)
        AryAcc(2) = Axis3.Acc(False)
        AryAcc(3) = Axis4.Acc(False)


        ' Deceleration is 20 times acceleration for each of the four axes.
        AryDec(0) = Axis1.Acc(False) * 20
        AryDec(1) = Axis2.Acc(False) * 20
        AryDec(2) = Axis3.Acc(False) * 20
        AryDec(3) = Axis4.Acc(False) * 20
        AryState(0) = 1
        AryState(1) = 1
        AryState(2) = 1
        AryState(3) = 1
        Select Case Posi_Mode
            Case Posi_Mode.绝对
                AryPosi(0) = TargetPos1
                AryPosi(1) = TargetPos2
                AryPosi(2) = TargetPos3
                AryPosi(3) = TargetPos4
                ' The four TILLSTOP calls go on iDMC, ahead of the interpolation, in axis order.
                XT_MotionControler_Client_Lib.XT_Controler.TILLSTOP(iDMC, Axis1.ID)
                XT_MotionControler_Client_Lib.XT_Controler.TILLSTOP(iDMC, Axis2.ID)
                XT_MotionControler_Client_Lib.XT_Controler.TILLSTOP(iDMC, Axis3.ID)
                XT_MotionControler_Client_Lib.XT_Controler.TILLSTOP(iDMC, Axis4.ID)
                ' The count passed is 4, and index 0 (Axis1) supplies the group motion values.
                XT_MotionControler_Client_Lib.XT_Controler.TILL_INTERPOLATION_S(iDMC, AryPosi, AryAxisID, AryAxisID.Length, 1, AryVel, AryAcc, AryDec, AryState, AryVel(0), AryAcc(0), AryDec(0), 0)

                Axis1.TargetPos = TargetPos1
                Axis2.TargetPos = TargetPos2
                Axis3.TargetPos = TargetPos3
                Axis4.TargetPos = TargetPos4
            Case Posi_Mode.相对
                AryPosi(0) = TargetPos1
                AryPosi(1) = TargetPos2
                AryPosi(2) = TargetPos3
                AryPosi(3) = TargetPos4
                ' Relative targets are offset from Target_Position.
                AryPosi(0) += Axis1.Target_Position
                AryPosi(1) += Axis2.Target_Position
                AryPosi(2) += Axis3.Target_Position
                AryPosi(3) += Axis4.Target_Position

                ' Each axis is stopped after its relative target has been resolved to an absolute
                ' one.
                XT_MotionControler_Client_Lib.XT_Controler.TILLSTOP(iDMC, Axis1.ID)
                XT_MotionControler_Client_Lib.XT_Controler.TILLSTOP(iDMC, Axis2.ID)
                XT_MotionControler_Client_Lib.XT_Controler.TILLSTOP(iDMC, Axis3.ID)
                XT_MotionControler_Client_Lib.XT_Controler.TILLSTOP(iDMC, Axis4.ID)

                XT_MotionControler_Client_Lib.XT_Controler.TILL_INTERPOLATION_S(iDMC, AryPosi, AryAxisID, AryAxisID.Length, 1, AryVel, AryAcc, AryDec, AryState, AryVel(0), AryAcc(0), AryDec(0), 0)

                ' TargetPos receives the resolved absolute positions, which a later relative call
                ' uses as its base through Target_Position.
                Axis1.TargetPos = AryPosi(0)
                Axis2.TargetPos = AryPosi(1)
                Axis3.TargetPos = AryPosi(2)
                Axis4.TargetPos = AryPosi(3)
        End Select

        ' All four axes are marked busy, with a tick count taken separately for each.
        Axis1.MyBusyTemp = True
        Axis2.MyBusyTemp = True
        Axis3.MyBusyTemp = True
        Axis4.MyBusyTemp = True

        Axis1.MyBusyTickCount = GetTickCount()
        Axis2.MyBusyTickCount = GetTickCount()
        Axis3.MyBusyTickCount = GetTickCount()
        Axis4.MyBusyTickCount = GetTickCount()
        Return True
    End Function


End Class
