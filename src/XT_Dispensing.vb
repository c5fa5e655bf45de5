' Wraps a motion-controller client library so a dispensing routine can set up, fill and run a
' five-axis (X, Y, Z, C, A) interpolated curve buffer. Curve_Param loads per-axis limits,
' XT_Conti_Line and XT_Conti_Curve append moves, and XT_Run executes the buffer. XT_Output_Out and
' XT_BufDelay act at once when the buffer holds no points, and otherwise queue into it. Both
' output paths take the shared Valve_Time_Offset in milliseconds and pass it on in seconds.
' DistanceValve holds per-valve settings and bookkeeping, and Work_Class pairs a workflow callback
' with a state flag.
Imports System.Math

Public Class DispensingXYZCA
    Public Shared Valve_Time_Offset As Double = 0.0 '点胶时间偏移
    ''' <summary>
    ''' 函数 Curve_Param
    ''' </summary>
    Public Shared Sub Curve_Param(ByVal AxisX As XT_Axis, ByVal AxisY As XT_Axis, ByVal AxisZ As XT_Axis, ByVal AxisC As XT_Axis, ByVal AxisA As XT_Axis, ByVal iDMC As Integer)
        Dim AxisID(4) As Integer ' 插补轴号
        Dim Max_Vel(4) As Double ' 各轴最大速度
        Dim Max_Acc(4) As Double ' 各轴最大加速度
        Dim Max_Dec(4) As Double ' 各轴最大减速度
        Dim Unit(4) As Integer ' 轴单位
        AxisID(0) = AxisX.ID
        AxisID(1) = AxisY.ID
        AxisID(2) = AxisZ.ID
        AxisID(3) = AxisC.ID
        AxisID(4) = AxisA.ID
        Max_Vel(0) = AxisX.Vel
        Max_Vel(1) = AxisY.Vel
        Max_Vel(2) = AxisZ.Vel
        Max_Vel(3) = AxisC.Vel
        Max_Vel(4) = AxisA.Vel
        Max_Acc(0) = AxisX.Acc
        Max_Acc(1) = AxisY.Acc
        Max_Acc(2) = AxisZ.Acc
        Max_Acc(3) = AxisC.Acc
        Max_Acc(4) = AxisA.Acc
        ' Deceleration limits are 20 times each axis's Acc, so an axis with Acc 500 gets Max_Dec
        ' 10000.
        Max_Dec(0) = AxisX.Acc * 20.0
        Max_Dec(1) = AxisY.Acc * 20.0
        Max_Dec(2) = AxisZ.Acc * 20.0
        Max_Dec(3) = AxisC.Acc * 20.0
        Max_Dec(4) = AxisA.Acc * 20.0
        Unit(0) = 1
        Unit(1) = 1
        Unit(2) = 1
        Unit(3) = 1
        Unit(4) = 1
        ' Arrays declared with bound 4 hold five elements, so AxisID.Length passes 5 axes; the
        ' second argument is fixed at 0.
        XT_MotionControlerExtend_Client_Lib.XT_Controler.Set_Curve_Param(iDMC, 0, AxisID.Length, AxisID, Max_Vel, Max_Acc, Max_Dec, Unit)
    End Sub
    ''' <summary>
    ''' 函数 XT_Output_Out
    ''' </summary>
    Public Shared Sub XT_Output_Out(ByVal Out As XT_Y_Unit, ByVal bOffsetToEnd As Integer, ByVal Distance As Double, ByVal State As Integer, ByVal iDMC As Integer)
        ' A point count of zero means no curve segments are queued, so the output is set
        ' immediately instead of being attached to the current segment at Distance.
        If XT_MotionControlerExtend_Client_Lib.XT_Controler.Get_Curve_Point_Count(iDMC) = 0 Then
            ' The offset is converted to seconds, so 20 ms is passed as 0.02.
            XT_MotionControlerExtend_Client_Lib.XT_Controler.DIGITOUT_PRECIOUTTRIG_SET_OUTPUT_IO(iDMC, Out.ID, Valve_Time_Offset / 1000.0, State)
        Else
            XT_MotionControlerExtend_Client_Lib.XT_Controler.Curve_Set_Cur_Trig_Output(iDMC, bOffsetToEnd, Distance, Valve_Time_Offset / 1000.0, Out.ID, State)
        End If
    End Sub
    ''' <summary>
    ''' 函数 XT_Conti_Line
    ''' </summary>
    Public Shared Sub XT_Conti_Line(ByVal AxisX As XT_Axis, ByVal AxisY As XT_Axis, ByVal AxisZ As XT_Axis, ByVal AxisC As XT_Axis, ByVal AxisA As XT_Axis, ByVal Position As BaseStructure.XYZCAPosition, ByVal Vel As Double, ByVal EndVel As Double, ByVal iDMC As Integer)
        Dim AxisID(4) As Integer
        Dim Pos(4) As Double

        AxisID(0) = AxisX.ID
        AxisID(1) = AxisY.ID
        AxisID(2) = AxisZ.ID
        AxisID(3) = AxisC.ID
        AxisID(4) = AxisA.ID

        Pos(0) = Position.X
        Pos(1) = Position.Y
        Pos(2) = Position.Z
        Pos(3) = Position.C
        Pos(4) = Position.A
        XT_MotionControlerExtend_Client_Lib.XT_Controler.Append_Line_Pos(iDMC, AxisID.Length, AxisID, Pos, Vel, EndVel, 0, -1)
    End Sub
    ''' <summary>
    ''' 函数 XT_Conti_Curve
    ''' </summary>
    Public Shared Sub XT_Conti_Curve(ByVal AxisX As XT_Axis, ByVal AxisY As XT_Axis, ByVal AxisZ As XT_Axis, ByVal AxisC As XT_Axis, ByVal AxisA As XT_Axis, ByVal Position() As BaseStructure.XYZCAPosition, ByVal Vel As Double(), ByVal EndVel As Double, ByVal iDMC As Integer)
        Dim AxisID(4) As Integer
        ' Points are flattened five values per point: point i occupies indices i*5 to i*5+4. Three
        ' points give 15 entries, and an empty array gives an empty Pos with count 0.
        Dim Pos(5 * Position.Count - 1) As Double

        AxisID(0) = AxisX.ID
        AxisID(1) = AxisY.ID
        AxisID(2) = AxisZ.ID
        AxisID(3) = AxisC.ID
        AxisID(4) = AxisA.ID

        For i As Integer = 0 To Position.Count - 1
            Pos(i * 5 + 0) = Position(i).X
            Pos(i * 5 + 1) = Position(i).Y
            Pos(i * 5 + 2) = Position(i).Z
            Pos(i * 5 + 3) = Position(i).C
            Pos(i * 5 + 4) = Position(i).A
        Next
        ' Vel is passed as the caller's array unchanged; the trailing 0 and -1 match the other
        ' append calls.
        XT_MotionControlerExtend_Client_Lib.XT_Controler.Append_Free_Curve(iDMC, AxisID.Length, AxisID, Position.Count, Pos, Vel, EndVel, 0, -1)
    End Sub
    Public Shared Sub XT_BufDelay(ByVal delayTime As Integer, ByVal iDMC As Integer)
        ' A zero delay queues nothing and does not wait.
        If delayTime = 0 Then
            Exit Sub
        End If
        If XT_MotionControlerExtend_Client_Lib.XT_Controler.Get_Curve_Point_Count(iDMC) = 0 Then
            ' With an empty buffer, the wait is issued directly with the raw delayTime.
            XT_MotionControler_Client_Lib.XT_Controler.TILLTIME(iDMC, delayTime)
        Else
            ' VB's / yields a Double, so 250 becomes 0.25 rather than being truncated to 0.
            XT_MotionControlerExtend_Client_Lib.XT_Controler.Append_Wait_Time(iDMC, delayTime / 1000, 0, -1)
        End If
    End Sub
    Public Shared Sub XT_Run(ByVal iDMC As Integer)

        ' Runs the queued curve using iDMC and iDMC plus the card's MaxInterpolationGroup, then
        ' calls Clear_Exec immediately after.
        XT_MotionControlerExtend_Client_Lib.XT_Controler.Exec_Curve(iDMC, iDMC, iDMC + XTControler.Card.MaxInterpolationGroup, 1)
        XT_MotionControlerExtend_Client_Lib.XT_Controler.Clear_Exec(iDMC)

    End Sub
End Class
''' <summary>
''' Holds one valve output plus Friend start/end points, distances, value and speed; fFreq_Max
''' defaults to 400 and fWidth to 0.
''' </summary>
Public Class DistanceValve
    Public Out As XT_Y_Unit 'Y口
    Public fFreq_Max As Double = 400
    Public fWidth As Double = 0
    Friend Open As Boolean
    Friend StartPoint As Integer
    Friend EdnPoint As Integer
    Friend StartDistance As Double
    Friend EndDistance As Double
    Friend Value As Double
    Friend Vel As Double
    ''' <summary>
    ''' Out is ByRef, but only the reference is stored in the field.
    ''' </summary>
    Sub New(ByRef Out As XT_Y_Unit)
        Me.Out = Out
    End Sub
End Class
''' <summary>
''' Stores the workflow callback handed in by the caller, with Flag holding its Dispensing.State.
''' </summary>
Public Class Work_Class
    Delegate Sub Work_Dl(ByVal iDMC As Integer, ByVal Num As Integer, ByVal Data As Integer, ByVal CCD_Num As Integer) '工作流程回调接口
    Public Work As Work_Dl
    Public Flag As Dispensing.State
    Sub New(ByRef Work As Work_Dl)
        Me.Work = Work
    End Sub

End Class
