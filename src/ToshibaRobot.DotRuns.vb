' Runs the robot's point-to-point sequences and manual jogging from a PLC-style scan loop. Each
' Dot_Run routine is meant to be called once per scan. It advances a small state machine kept in
' the row PLC.Dot_S(PLC.SNum, 0..2), then increments PLC.SNum so the next call in the same scan
' uses the next row. The shared PLC.DotBusy flag lets only one sequence start at a time. Dot_Check
' builds the ordered list of points an XY move passes through by comparing polar angles. JOG turns
' eight button bits into timed jog commands for four axes, using nine timer slots from
' PLC.InternalTimAddr.
Imports TrajectoryAlgorithms

Partial Public Class ToshibaRobot
    Implements IDisposable

#Region "变量"
    ''' <summary>
    ''' Status snapshot of the controller; it is not read or written by the routines in this file.
    ''' </summary>
    Public State As StateStructure
    ''' <summary>
    ''' Read only through the timer on slot InternalTimAddr+8 in JOG: speed and coordinate changes
    ''' apply only after this has stayed False for that timer's delay.
    ''' </summary>
    Friend PanleEN As Boolean
    ''' <summary>
    ''' Point indexes that Dot_Check may insert between the current position and the target; an
    ''' empty array means the target is visited directly.
    ''' </summary>
    Public Range() As UShort
    ''' <summary>
    ''' DT register index whose signed value JOG divides by 1000 into PresetAngle.
    ''' </summary>
    Public PresetAngleAddr As UShort
    ''' <summary>
    ''' Speed passed to RT before every continuous jog; chosen from input X(210) when the timer on
    ''' slot 8 is out.
    ''' </summary>
    Public JOG_Vel As VelMode
    ''' <summary>
    ''' Base input address of the most recent JOG call, kept so other code can see which button
    ''' block is active.
    ''' </summary>
    Public JOG_Addr As Double
#End Region

#Region "方法"
    ''' <summary>
    ''' Scan-driven sequence: step 0 moves Z to AxisZ_WaitPos, step 1 moves XY through each point
    ''' from Dot_Check, and step 2, only when Drop is True, moves Z to the RunNum point. Run is a
    ''' ByRef start request; it is consumed when the sequence starts and cleared on finish or
    ''' disable.
    ''' </summary>
    Public Sub Dot_RunXY(ByVal AxisZ_WaitPos As UShort, ByVal Drop As Boolean, ByVal RunNum As UShort, ByVal EN As Boolean, ByRef Run As Boolean)
        ' Static, so one list is shared by every call of this method on the instance. DotBusy
        ' keeps a second sequence from starting and clearing the list while another row is still
        ' walking it.
        Static Temp_Dot As New List(Of Move_ResultStructure)
        ' When the PLC is not running nothing happens, including the SNum increment, so rows keep
        ' their step bits until it runs again.
        If PLC.Runing() Then
            ' Disabling aborts this row. DotBusy is released only if this row held a step, so
            ' disabling an idle row leaves another row's lock in place.
            If EN = False Then
                If PLC.Dot_S(PLC.SNum, 0) Or PLC.Dot_S(PLC.SNum, 1) Or PLC.Dot_S(PLC.SNum, 2) Then
                    PLC.DotBusy = False
                End If
                PLC.Dot_S(PLC.SNum, 0) = False
                PLC.Dot_S(PLC.SNum, 1) = False
                PLC.Dot_S(PLC.SNum, 2) = False
                Run = False
            End If
            ' Starts only when requested, enabled, this row is idle and no other sequence holds
            ' DotBusy; otherwise the request stays pending in Run.
            If Run And PLC.Dot_S(PLC.SNum, 0) = False And PLC.Dot_S(PLC.SNum, 1) = False And PLC.Dot_S(PLC.SNum, 2) = False And PLC.DotBusy = False And EN = True Then
                Temp_Dot.Clear()
                ' Dot_Check always ends its result with RunNum, so the list has at least one entry
                ' and Temp_Dot(0) is valid in step 1.
                Temp_Dot.AddRange(Dot_Check(RunNum))
                Run = False
                PLC.DotBusy = True
                PLC.Dot_S(PLC.SNum, 0) = True
            End If
            ' The Z move is reissued every scan until Z_DotFlag for the wait position reports
            ' completion; only then does step 1 begin.
            If PLC.Dot_S(PLC.SNum, 0) And EN = True Then
                DotMoveZ(EN, AxisZ_WaitPos)
                If Z_DotFlag(AxisZ_WaitPos) = True Then
                    PLC.Dot_S(PLC.SNum, 0) = False
                    PLC.Dot_S(PLC.SNum, 1) = True
                End If
            End If
            If PLC.Dot_S(PLC.SNum, 1) And EN = True Then
                ' Move_Mode(RunNum) takes the mode of the point being approached. The last entry
                ' carries the value Move_Mode(RunNum) had when Dot_Check ran, so the target's own
                ' mode is restored by the final move.
                Move_Mode(RunNum) = Temp_Dot(0).Mode
                DotMoveXY(EN, Temp_Dot(0).Num)
                ' Each completed point is removed; the next scan issues the move to the new head.
                ' An empty list ends step 1, leading to the drop step or straight to completion.
                If XY_DotFlag(Temp_Dot(0).Num) = True Then
                    Temp_Dot.RemoveAt(0)
                    If Temp_Dot.Count = 0 Then
                        PLC.Dot_S(PLC.SNum, 1) = False
                        If Drop Then
                            PLC.Dot_S(PLC.SNum, 2) = True
                        Else
                            PLC.Dot_S(PLC.SNum, 0) = False
                            PLC.Dot_S(PLC.SNum, 1) = False
                            PLC.Dot_S(PLC.SNum, 2) = False
                            PLC.DotBusy = False
                            Run = False
                        End If
                    End If
                End If
            End If
            ' Drop step: Z goes to the RunNum point's own Z; its completion clears the row and
            ' releases DotBusy.
            If PLC.Dot_S(PLC.SNum, 2) And EN = True Then
                DotMoveZ(EN, RunNum)
                If Z_DotFlag(RunNum) = True Then
                    PLC.Dot_S(PLC.SNum, 0) = False
                    PLC.Dot_S(PLC.SNum, 1) = False
                    PLC.Dot_S(PLC.SNum, 2) = False
                    PLC.DotBusy = False
                    Run = False
                End If
            End If
            ' Advanced on every running scan, whatever the step, so each call site keeps a fixed
            ' row only if the calls happen in the same order every scan.
            PLC.SNum += 1US
        End If
    End Sub
    ''' <summary>
    ''' Same three-step state machine and shared-list rules as Dot_RunXY; only the XY step differs,
    ''' issuing DotMoveXYC for each point.
    ''' </summary>
    Public Sub Dot_RunXYC(ByVal AxisZ_WaitPos As UShort, ByVal Drop As Boolean, ByVal RunNum As UShort, ByVal EN As Boolean, ByRef Run As Boolean)
        Static Temp_Dot As New List(Of Move_ResultStructure)
        If PLC.Runing() Then
            If EN = False Then
                If PLC.Dot_S(PLC.SNum, 0) Or PLC.Dot_S(PLC.SNum, 1) Or PLC.Dot_S(PLC.SNum, 2) Then
                    PLC.DotBusy = False
                End If
                PLC.Dot_S(PLC.SNum, 0) = False
                PLC.Dot_S(PLC.SNum, 1) = False
                PLC.Dot_S(PLC.SNum, 2) = False
                Run = False
            End If
            If Run And PLC.Dot_S(PLC.SNum, 0) = False And PLC.Dot_S(PLC.SNum, 1) = False And PLC.Dot_S(PLC.SNum, 2) = False And PLC.DotBusy = False And EN = True Then
                Temp_Dot.Clear()
                Temp_Dot.AddRange(Dot_Check(RunNum))
                Run = False
                PLC.DotBusy = True
                PLC.Dot_S(PLC.SNum, 0) = True
            End If
            If PLC.Dot_S(PLC.SNum, 0) And EN = True Then
                DotMoveZ(EN, AxisZ_WaitPos)
                If Z_DotFlag(AxisZ_WaitPos) = True Then
                    PLC.Dot_S(PLC.SNum, 0) = False
                    PLC.Dot_S(PLC.SNum, 1) = True
                End If
            End If
            If PLC.Dot_S(PLC.SNum, 1) And EN = True Then
                Move_Mode(RunNum) = Temp_Dot(0).Mode
                ' Called every scan for the head point until XY_DotFlag reports it done, exactly
                ' as in the XY variant.
                DotMoveXYC(EN, Temp_Dot(0).Num)
                If XY_DotFlag(Temp_Dot(0).Num) = True Then
                    Temp_Dot.RemoveAt(0)
                    If Temp_Dot.Count = 0 Then
                        PLC.Dot_S(PLC.SNum, 1) = False
                        If Drop Then
                            PLC.Dot_S(PLC.SNum, 2) = True
                        Else
                            PLC.Dot_S(PLC.SNum, 0) = False
                            PLC.Dot_S(PLC.SNum, 1) = False
                            PLC.Dot_S(PLC.SNum, 2) = False
                            PLC.DotBusy = False
                            Run = False
                        End If
                    End If
                End If
            End If
            If PLC.Dot_S(PLC.SNum, 2) And EN = True Then
                DotMoveZ(EN, RunNum)
                If Z_DotFlag(RunNum) = True Then
                    PLC.Dot_S(PLC.SNum, 0) = False
                    PLC.Dot_S(PLC.SNum, 1) = False
                    PLC.Dot_S(PLC.SNum, 2) = False
                    PLC.DotBusy = False
                    Run = False
                End If
            End If
            PLC.SNum += 1US
        End If
    End Sub
    ''' <summary>
    ''' Single-step variant: there is no Z wait and no drop. Step 0 moves each point with
    ''' DotMoveXYZC, and the row finishes when the list empties. Steps 1 and 2 are never set here,
    ''' only cleared.
    ''' </summary>
    Public Sub Dot_RunXYZC(ByVal RunNum As UShort, ByVal EN As Boolean, ByRef Run As Boolean)
        Static Temp_Dot As New List(Of Move_ResultStructure)
        If PLC.Runing() Then
            If EN = False Then
                If PLC.Dot_S(PLC.SNum, 0) Or PLC.Dot_S(PLC.SNum, 1) Or PLC.Dot_S(PLC.SNum, 2) Then
                    PLC.DotBusy = False
                End If
                PLC.Dot_S(PLC.SNum, 0) = False
                PLC.Dot_S(PLC.SNum, 1) = False
                PLC.Dot_S(PLC.SNum, 2) = False
                Run = False
            End If
            If Run And PLC.Dot_S(PLC.SNum, 0) = False And PLC.Dot_S(PLC.SNum, 1) = False And PLC.Dot_S(PLC.SNum, 2) = False And PLC.DotBusy = False And EN = True Then
                Temp_Dot.Clear()
                Temp_Dot.AddRange(Dot_Check(RunNum))
                Run = False
                PLC.DotBusy = True
                PLC.Dot_S(PLC.SNum, 0) = True
            End If
            If PLC.Dot_S(PLC.SNum, 0) And EN = True Then
                ' Same mode handling as Dot_RunXY, so Move_Mode(RunNum) is back at its start value
                ' after the last point.
                Move_Mode(RunNum) = Temp_Dot(0).Mode
                DotMoveXYZC(EN, Temp_Dot(0).Num)
                If XY_DotFlag(Temp_Dot(0).Num) = True Then
                    Temp_Dot.RemoveAt(0)
                    If Temp_Dot.Count = 0 Then
                        PLC.Dot_S(PLC.SNum, 0) = False
                        PLC.Dot_S(PLC.SNum, 1) = False
                        PLC.Dot_S(PLC.SNum, 2) = False
                        PLC.DotBusy = False
                        Run = False
                    End If
                End If
            End If
            ' The row index still advances so later calls in the scan stay aligned with their
            ' rows.
            PLC.SNum += 1US
        End If
    End Sub
    ''' <summary>
    ''' Returns the points to visit, ending with RunNum. Positions are mapped to (-X, Y), and Angle
    ''' is converted to degrees. Now is the current position's angle and NowREF the target's. Range
    ''' points between them are inserted. Example: Now = 10, NowREF = 90 and Range angles 0, 30, 60,
    ''' 120 give the points at 30 and 60, then RunNum. With equal angles only RunNum is returned.
    ''' </summary>
    Public Function Dot_Check(ByVal RunNum As UShort) As Move_ResultStructure()
        Dim Temp As New List(Of Move_ResultStructure)
        If Range.Length > 0 Then
            Dim TempAngle(Range.Length - 1) As Double
            Dim Now As Double, NowREF As Double
            Dim T1 As New BaseStructure.XYPosition
            ' The X sign is flipped here and for every point below, so all angles share one
            ' convention and can be compared.
            T1.X = -System_State.X轴
            T1.Y = System_State.Y轴
            Now = Angle(T1) * (180 / Math.PI)
            T1.X = -X_DotPOS(RunNum)
            T1.Y = Y_DotPOS(RunNum)
            NowREF = Angle(T1) * (180 / Math.PI)
            ' Angles are computed once per Range entry, and TempAngle(i) stays aligned with
            ' Range(i).
            For i As Integer = 0 To Range.Length - 1
                T1.X = -X_DotPOS(Range(i))
                T1.Y = Y_DotPOS(Range(i))
                TempAngle(i) = Angle(T1) * (180 / Math.PI)
            Next
            For i As Integer = 0 To TempAngle.Length - 1
                ' Select Case True runs the first true branch. When NowREF equals Now neither
                ' branch matches and no points are inserted.
                Select Case True
                    ' Target angle above current: Range is scanned forward, keeping points in
                    ' [Now, NowREF). Output follows Range order, so the sweep is steady only if
                    ' Range is listed by increasing angle.
                    Case NowREF > Now
                        If TempAngle(i) >= Now And TempAngle(i) < NowREF Then
                            Dim TT As Move_ResultStructure
                            TT.Num = Range(i)
                            TT.Mode = Move_Mode(Range(i))
                            Temp.Add(TT)
                            If Temp.Count > 1 Then
                                ' When two consecutive inserted points differ in LeftRight_Mode,
                                ' the later one is forced to 同步. The final RunNum entry is not
                                ' compared with the point before it.
                                If LeftRight_Mode(Temp(Temp.Count - 2).Num) <> LeftRight_Mode(Temp(Temp.Count - 1).Num) Then
                                    TT.Mode = MoveType.同步
                                    Temp(Temp.Count - 1) = TT
                                End If
                            End If
                        End If
                    ' Target angle below current: Range is scanned backward, keeping points in
                    ' (NowREF, Now]. With the example angles, Now = 90 and NowREF = 10 give 60,
                    ' then 30, then RunNum.
                    Case NowREF < Now
                        If TempAngle(TempAngle.Length - 1 - i) <= Now And TempAngle(TempAngle.Length - 1 - i) > NowREF Then
                            Dim TT As Move_ResultStructure
                            TT.Num = Range(TempAngle.Length - 1 - i)
                            TT.Mode = Move_Mode(Range(TempAngle.Length - 1 - i))
                            Temp.Add(TT)
                            If Temp.Count > 1 Then
                                If LeftRight_Mode(Temp(Temp.Count - 2).Num) <> LeftRight_Mode(Temp(Temp.Count - 1).Num) Then
                                    TT.Mode = MoveType.同步
                                    Temp(Temp.Count - 1) = TT
                                End If
                            End If
                        End If
                End Select
            Next
            ' The target is always appended last, with its current Move_Mode, so callers can count
            ' on a nonempty result.
            Dim TTT As Move_ResultStructure
            TTT.Num = RunNum
            TTT.Mode = Move_Mode(RunNum)
            Temp.Add(TTT)
            Return Temp.ToArray
        Else
            ' Empty Range: no angles are computed and only the target is returned.
            Dim TTT As Move_ResultStructure
            TTT.Num = RunNum
            TTT.Mode = Move_Mode(RunNum)
            Temp.Add(TTT)
            Return Temp.ToArray
        End If
    End Function
    ''' <summary>
    ''' Eight buttons at Bn_Addr + 0.00 to 0.07 map to axes in pairs. Each button has a DFN check on
    ''' its raw bit, which jogs once unless MD(JOGMode.L) is set. It also has a timer on slots
    ''' InternalTimAddr+0..7: when that timer's output changes to True, continuous jog starts at
    ''' JOG_Vel, and when it changes to False the axis stops.
    ''' </summary>
    Public Sub JOG(ByVal Bn_Addr As Double, ByVal JOG_Fast As Boolean, Optional ByVal Coordinate As Coordinate_Mode = Coordinate_Mode.世界)
        ' Servo not ready or emergency stop clears every completion flag, so a Dot sequence in
        ' progress must wait for the flags to be set again before it advances.
        If System_State.伺服RDY = False Or System_State.急停状态 = True Then
            Array.Clear(XY_DotFlag, 0, XY_DotFlag.Length)
            Array.Clear(Z_DotFlag, 0, Z_DotFlag.Length)
            Array.Clear(C_DotFlag, 0, C_DotFlag.Length)
        End If
        ' RS_ALM is cleared once the controller reports no alarm.
        If System_State.ALARM = False Then
            RS_ALM = False
        End If
        ' Scaled by 1/1000; a register value of 90000 gives PresetAngle 90.
        PresetAngle = PLC.DT(PresetAngleAddr).S / 1000
        JOG_Addr = Bn_Addr
        ' Fractional offsets select individual bits of the input word. Each button feeds its own
        ' timer slot with preset 20, and the slot is later read through .Out to detect a held
        ' button.
        PLC.T(PLC.InternalTimAddr + 0US).Tim(PLC.X(Bn_Addr + 0), 20, CType(-1, Module1.TIM_Type), Module1.Dir._Sub)
        PLC.T(PLC.InternalTimAddr + 1US).Tim(PLC.X(Bn_Addr + 0.01), 20, CType(-1, Module1.TIM_Type), Module1.Dir._Sub)
        PLC.T(PLC.InternalTimAddr + 2US).Tim(PLC.X(Bn_Addr + 0.02), 20, CType(-1, Module1.TIM_Type), Module1.Dir._Sub)
        PLC.T(PLC.InternalTimAddr + 3US).Tim(PLC.X(Bn_Addr + 0.03), 20, CType(-1, Module1.TIM_Type), Module1.Dir._Sub)
        PLC.T(PLC.InternalTimAddr + 4US).Tim(PLC.X(Bn_Addr + 0.04), 20, CType(-1, Module1.TIM_Type), Module1.Dir._Sub)
        PLC.T(PLC.InternalTimAddr + 5US).Tim(PLC.X(Bn_Addr + 0.05), 20, CType(-1, Module1.TIM_Type), Module1.Dir._Sub)
        PLC.T(PLC.InternalTimAddr + 6US).Tim(PLC.X(Bn_Addr + 0.06), 20, CType(-1, Module1.TIM_Type), Module1.Dir._Sub)
        PLC.T(PLC.InternalTimAddr + 7US).Tim(PLC.X(Bn_Addr + 0.07), 20, CType(-1, Module1.TIM_Type), Module1.Dir._Sub)
        ' Slot 8 times how long the panel has been disabled, with preset 50; speed and coordinate
        ' are updated only after its output is True.
        PLC.T(PLC.InternalTimAddr + 8US).Tim(Not PanleEN, 50, CType(-1, Module1.TIM_Type), Module1.Dir._Sub)
        If PLC.T(PLC.InternalTimAddr + 8US).Out = True Then
            If PLC.X(210) = True Then
                JOG_Vel = VelMode.中速
            Else
                JOG_Vel = VelMode.低速
            End If
            ' SC is sent only when the requested coordinate differs from the current one, so
            ' repeated scans do not resend it.
            If Me.Coordinate <> Coordinate Then
                Me.Coordinate = Coordinate
                SC(Me.Coordinate)
            End If
        End If
        If PLC.DFN(PLC.X(Bn_Addr + 0)) = True Then
            If Not CBool(MD(JOGMode.L)) Then
                ' When XY_R And Me.Coordinate is nonzero, buttons 0 and 1 drive axis 2 and buttons
                ' 2 and 3 drive axis 1; otherwise the mapping is reversed.
                If XY_R And Me.Coordinate Then
                    JG(2, DirMode.正转)
                Else
                    JG(1, DirMode.正转)
                End If
            End If
        End If
        ' One edge on the timer output covers both cases. The inner test tells a button held past
        ' the timer preset (start) from a release (stop).
        If PLC.DFN(PLC.T(PLC.InternalTimAddr + 0).Out) = True Then
            If PLC.T(PLC.InternalTimAddr + 0).Out = True Then
                If Not CBool(MD(JOGMode.JOG)) Then
                    RT(JOG_Vel)
                    If XY_R And Me.Coordinate Then
                        JG(2, DirMode.正转)
                    Else
                        JG(1, DirMode.正转)
                    End If
                End If
            Else
                If XY_R And Me.Coordinate Then
                    JG(2, DirMode.停止)
                Else
                    JG(1, DirMode.停止)
                End If
            End If
        End If
        If PLC.DFN(PLC.X(Bn_Addr + 0.01)) = True Then
            If Not CBool(MD(JOGMode.L)) Then
                If XY_R And Me.Coordinate Then
                    JG(2, DirMode.反转)
                Else
                    JG(1, DirMode.反转)
                End If
            End If
        End If
        If PLC.DFN(PLC.T(PLC.InternalTimAddr + 1).Out) = True Then
            If PLC.T(PLC.InternalTimAddr + 1).Out = True Then
                If Not CBool(MD(JOGMode.JOG)) Then
                    RT(JOG_Vel)
                    If XY_R And Me.Coordinate Then
                        JG(2, DirMode.反转)
                    Else
                        JG(1, DirMode.反转)
                    End If
                End If
            Else
                If XY_R And Me.Coordinate Then
                    JG(2, DirMode.停止)
                Else
                    JG(1, DirMode.停止)
                End If
            End If
        End If
        If PLC.DFN(PLC.X(Bn_Addr + 0.02)) = True Then
            If Not CBool(MD(JOGMode.L)) Then
                If XY_R And Me.Coordinate Then
                    JG(1, DirMode.正转)
                Else
                    JG(2, DirMode.正转)
                End If
            End If
        End If
        If PLC.DFN(PLC.T(PLC.InternalTimAddr + 2).Out) = True Then
            If PLC.T(PLC.InternalTimAddr + 2).Out = True Then
                If Not CBool(MD(JOGMode.JOG)) Then
                    RT(JOG_Vel)
                    If XY_R And Me.Coordinate Then
                        JG(1, DirMode.正转)
                    Else
                        JG(2, DirMode.正转)
                    End If
                End If
            Else
                If XY_R And Me.Coordinate Then
                    JG(1, DirMode.停止)
                Else
                    JG(2, DirMode.停止)
                End If
            End If
        End If
        If PLC.DFN(PLC.X(Bn_Addr + 0.03)) = True Then
            If Not CBool(MD(JOGMode.L)) Then
                If XY_R And Me.Coordinate Then
                    JG(1, DirMode.反转)
                Else
                    JG(2, DirMode.反转)
                End If
            End If
        End If
        If PLC.DFN(PLC.T(PLC.InternalTimAddr + 3).Out) = True Then
            If PLC.T(PLC.InternalTimAddr + 3).Out = True Then
                If Not CBool(MD(JOGMode.JOG)) Then
                    RT(JOG_Vel)
                    If XY_R And Me.Coordinate Then
                        JG(1, DirMode.反转)
                    Else
                        JG(2, DirMode.反转)
                    End If
                End If
            Else
                If XY_R And Me.Coordinate Then
                    JG(1, DirMode.停止)
                Else
                    JG(2, DirMode.停止)
                End If
            End If
        End If
        ' Buttons 4 and 5 always drive axis 3, in reverse then forward, whatever the coordinate
        ' mode.
        If PLC.DFN(PLC.X(Bn_Addr + 0.04)) = True Then
            If Not CBool(MD(JOGMode.L)) Then
                JG(3, DirMode.反转)
            End If
        End If
        If PLC.DFN(PLC.T(PLC.InternalTimAddr + 4).Out) = True Then
            If PLC.T(PLC.InternalTimAddr + 4).Out = True Then
                If Not CBool(MD(JOGMode.JOG)) Then
                    RT(JOG_Vel)
                    JG(3, DirMode.反转)
                End If
            Else
                JG(3, DirMode.停止)
            End If
        End If
        If PLC.DFN(PLC.X(Bn_Addr + 0.05)) = True Then
            If Not CBool(MD(JOGMode.L)) Then
                JG(3, DirMode.正转)
            End If
        End If
        If PLC.DFN(PLC.T(PLC.InternalTimAddr + 5).Out) = True Then
            If PLC.T(PLC.InternalTimAddr + 5).Out = True Then
                If Not CBool(MD(JOGMode.JOG)) Then
                    RT(JOG_Vel)
                    JG(3, DirMode.正转)
                End If
            Else
                JG(3, DirMode.停止)
            End If
        End If
        ' Buttons 6 and 7 drive axis 4 in the same reverse-then-forward order as axis 3.
        If PLC.DFN(PLC.X(Bn_Addr + 0.06)) = True Then
            If Not CBool(MD(JOGMode.L)) Then
                JG(4, DirMode.反转)
            End If
        End If
        If PLC.DFN(PLC.T(PLC.InternalTimAddr + 6).Out) = True Then
            If PLC.T(PLC.InternalTimAddr + 6).Out = True Then
                If Not CBool(MD(JOGMode.JOG)) Then
                    RT(JOG_Vel)
                    JG(4, DirMode.反转)
                End If
            Else
                JG(4, DirMode.停止)
            End If
        End If
        If PLC.DFN(PLC.X(Bn_Addr + 0.07)) = True Then
            If Not CBool(MD(JOGMode.L)) Then
                JG(4, DirMode.正转)
            End If
        End If
        If PLC.DFN(PLC.T(PLC.InternalTimAddr + 7).Out) = True Then
            If PLC.T(PLC.InternalTimAddr + 7).Out = True Then
                If Not CBool(MD(JOGMode.JOG)) Then
                    RT(JOG_Vel)
                    JG(4, DirMode.正转)
                End If
            Else
                JG(4, DirMode.停止)
            End If
        End If
        ' Nine slots were used, 0 through 8, so the next user of InternalTimAddr in this scan
        ' starts past them.
        PLC.InternalTimAddr += 9US
    End Sub
#End Region

    ''' <summary>
    ''' Passed to SC by JOG; 世界 is JOG's default request.
    ''' </summary>
    Public Enum Coordinate_Mode As Short
        关节 = 0
        工具 = 1
        工件 = 2
        世界 = 3
    End Enum
    ''' <summary>
    ''' Direction argument for JG; 停止 ends a continuous jog.
    ''' </summary>
    Public Enum DirMode As Short
        正转 = 0
        反转 = 1
        停止 = 2
    End Enum
    Public Enum EC_ModeType As Short
        CONT = 0
        CYCLE = 1
        STEP_ = 2
        SEG = 3
        OVRD = 4
        BREAK = 5
    End Enum
    ''' <summary>
    ''' Used as indexes into MD. A set L entry blocks the single-step jog, and a set JOG entry
    ''' blocks the continuous jog.
    ''' </summary>
    Public Enum JOGMode As Short
        JOG = 0
        L = 1
    End Enum
    ''' <summary>
    ''' Compared per point in Dot_Check, where a change between consecutive points forces a 同步 move.
    ''' </summary>
    Public Enum LeftRightMode As Short
        左手 = 1
        右手 = 2
    End Enum
    Public Enum ManageType As Short
        Teaching = 0
        Internal = 1
        EXT_SIG = 2
        EXT_HOST = 3
    End Enum
    Public Enum MaskType As Short
        不执行恢复程序文件 = 0
        执行恢复程序文件 = 1
    End Enum
    ''' <summary>
    ''' Mode written to Move_Mode before each point's move.
    ''' </summary>
    Public Enum MoveType As Short
        插补 = 0
        同步 = 1
    End Enum
    ''' <summary>
    ''' One entry of a Dot_Check result: Num indexes the point tables and completion flags, and Mode
    ''' is the move type for that point.
    ''' </summary>
    Public Structure Move_ResultStructure
        Public Num As UShort
        Public Mode As MoveType
    End Structure
    ''' <summary>
    ''' Negative values precede OK, and OK is zero.
    ''' </summary>
    Public Enum ReturnType As Short
        Do_ = -2
        FA = -1
        OK = 0
        NG = 1
        SP = 2
    End Enum
    ''' <summary>
    ''' Display-level status; 执行状态 reuses StateType.
    ''' </summary>
    Public Structure StateStructure
        Public 模式 As String
        Public 文件 As String
        Public 超驰 As Integer
        Public 速度 As Integer
        Public 机械状态 As String
        Public 执行状态 As StateType
    End Structure
    ''' <summary>
    ''' 通讯出错 is the only negative value and sits apart from the stop and run states.
    ''' </summary>
    Public Enum StateType As Short
        Stop_Reset = 0
        Running = 1
        Stop_Retry = 2
        Stop_Continus = 3
        通讯出错 = -3
    End Enum
    ''' <summary>
    ''' The trailing number in each name matches the gap to the next member where the members are
    ''' adjacent, for example X轴_4 = 144 and Y轴_4 = 148, or IN_0_63_8 = 56 and IN_100_163_8 = 64.
    ''' </summary>
    Public Enum System_StateNum As Short
        伺服使能_1 = 4
        急停状态_1 = 5
        执行状态_1 = 6
        报警信息_2_10 = 8
        程序执行行_2 = 28
        程序分析行_2 = 30
        程序执行任务_2 = 32
        程序解析任务_2 = 34
        暂停状态_2 = 36
        管理模式_2 = 44
        IN_0_63_8 = 56
        IN_100_163_8 = 64
        System_IN_200_263_8 = 72
        OUT_0_63_8 = 88
        OUT_100_163_8 = 96
        System_OUT_200_263_8 = 104
        关节坐标1_4 = 120
        关节坐标2_4 = 124
        关节坐标3_4 = 128
        关节坐标4_4 = 132
        X轴_4 = 144
        Y轴_4 = 148
        Z轴_4 = 152
        C轴_4 = 156
        T轴_4 = 160
        工件X轴_4 = 168
        工件Y轴_4 = 172
        工件Z轴_4 = 176
        工件C轴_4 = 180
        工件T轴_4 = 184
    End Enum
    ''' <summary>
    ''' Live controller state. Dot_Check reads X轴 and Y轴 as the current position, and JOG reads
    ''' 伺服RDY, 急停状态 and ALARM.
    ''' </summary>
    Public Structure System_StateStructure
        Public 伺服RDY As Boolean
        Public 系统RDY As Boolean
        Public AutoRun As Boolean
        Public ACK As Boolean
        Public EXTSIG As Boolean
        Public ALARM As Boolean
        Public CYCEND As Boolean
        Public BT_ALM As Boolean
        Public 急停状态 As Boolean
        Public 执行状态 As StateType
        Public 报警信息() As String
        Public 程序执行行 As UShort
        Public 程序分析行 As UShort
        Public 程序执行任务 As UShort
        Public 程序解析任务 As UShort
        Public 暂停状态 As Boolean
        Public 管理模式 As ManageType
        ''' <summary>
        ''' Each 0_63 block of inputs or outputs above is held here as two arrays named with
        ''' one-based ranges, 1–32 and 33–64.
        ''' </summary>
        Public IN_1_32() As Boolean
        Public IN_33_64() As Boolean
        Public IN_101_132() As Boolean
        Public IN_133_164() As Boolean
        Public System_IN_201_232() As Boolean
        Public System_IN_233_264() As Boolean
        Public OUT_1_32() As Boolean
        Public OUT_33_64() As Boolean
        Public OUT_101_132() As Boolean
        Public OUT_133_164() As Boolean
        Public System_OUT_201_232() As Boolean
        Public System_OUT_233_264() As Boolean
        Public 关节1坐标 As Double
        Public 关节2坐标 As Double
        Public 关节3坐标 As Double
        Public 关节4坐标 As Double
        Public 关节1扭矩 As Double
        Public 关节2扭矩 As Double
        Public 关节3扭矩 As Double
        Public 关节4扭矩 As Double
        ''' <summary>
        ''' Current position. Dot_Check negates X before taking its angle, the same as for every
        ''' stored point.
        ''' </summary>
        Public X轴 As Double
        Public Y轴 As Double
        Public Z轴 As Double
        Public C轴 As Double
        Public T轴 As Double
        Public 工件X轴 As Double
        Public 工件Y轴 As Double
        Public 工件Z轴 As Double
        Public 工件C轴 As Double
        Public 工件T轴 As Double
        Public LeftRight As LeftRightMode
    End Structure
    Public Enum VarType As Short
        不明 = -1
        整数 = 0
        实数 = 1
        载荷 = 2
        坐标 = 3
        位置 = 4
        整数数组 = 5
        实数数组 = 6
        载荷数组 = 7
        坐标数组 = 8
        位置数组 = 9
    End Enum
    ''' <summary>
    ''' JOG uses only 低速 and 中速; 高速 is not selected anywhere in this file.
    ''' </summary>
    Public Enum VelMode As Short
        低速 = 0
        中速 = 1
        高速 = 2
    End Enum

End Class
