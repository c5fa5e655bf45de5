' Turns dispensing paths and valve or output actions into calls on the motion controller `iDMC`.
' Each action either runs at once or is attached to the curve buffer: `Get_Curve_Point_Count(iDMC)
' = 0` means nothing is buffered, so outputs switch and valve axes move immediately; otherwise the
' action becomes a trigger on the buffered curve. Path points are shifted by `OriginPos1` plus
' `DJOriginPosOffset` before being appended. Buffered steps (arcs, delays, input waits, valve
' triggers) must be appended first. `XT_Run` then executes and clears them, and when a `Barrier`
' is set it also blocks other threads' runs until the curve finishes. The `EndVel` field carries
' the exit speed of the last appended step between calls.
Imports System.Threading

Imports XT_MotionControler_Client_Lib
Imports XT_MotionControlerExtend_Client_Lib
Imports XT_MotionControlerExtend_Client_Lib.XT_MotionControlEnumeration

Imports PLCAP.Module1.BaseStructure
Imports PLCAP.XTControler

Partial Public Class Dispensing
    ''' <summary>
    ''' Appends one continuous space-arc through every point in `Dot`. It uses X and Y only when
    ''' there is no Z axis, and X, Y and Z otherwise. Each coordinate becomes machine position =
    ''' point + `OriginPos1` + `DJOriginPosOffset`. For example, X 10 with origin 100 and offset 2
    ''' gives 112. All checks run before anything is appended, so a thrown exception leaves the
    ''' curve buffer as it was.
    ''' </summary>
    Public Sub XT_Conti_SpaceArc(ByRef Dot As List(Of XYZPosition), Vel() As Double, EndVel As Double, Mark As Integer, Optional ByRef R_Init As Boolean = False)
        ' With no Z axis the readiness and homing checks test the X, Y and A axes, but only X and
        ' Y are passed to the controller.
        If AxisZ.Count = 0 Then
            ' Two axis IDs, and two values per point interleaved X,Y. Three points give six
            ' entries, and an empty `Dot` gives a zero-length array.
            Dim ID(1) As Integer, Pos(2 * Dot.Count - 1) As Double
            ' A stopped PLC or any axis without its ready input aborts the call with an exception
            ' carrying a localized message.
            If PLC.PLCRun = False Or AxisX(0).RDY.Input = False Or AxisY(0).RDY.Input = False Or AxisA(0).RDY.Input = False Then Throw New ArgumentException(Module1.GetString(49370))
            ' Every checked axis must have completed homing, otherwise the call throws before any
            ' position is computed.
            If AxisX(0).Home_OK = False Or AxisY(0).Home_OK = False Or AxisA(0).Home_OK = False Then Throw New ArgumentException(Module1.GetString(49440))
            ' Each speed in `Vel` must be strictly positive, and a zero or negative entry throws.
            ' An empty `Vel` passes this check unchanged.
            For i = 0 To Vel.Length - 1
                If Vel(i) <= 0 Then Throw New ArgumentException(Module1.GetString(49508))
            Next
            ID(0) = AxisX(0).ID
            ID(1) = AxisY(0).ID
            ' Point i fills indices 2i and 2i+1, the order the controller reads for the two IDs
            ' given.
            For i = 0 To Dot.Count - 1
                Pos(i * 2 + 0) = Dot(i).X + OriginPos1.X + DJOriginPosOffset.X
                Pos(i * 2 + 1) = Dot(i).Y + OriginPos1.Y + DJOriginPosOffset.Y
            Next
            ' Sends the axis count, the IDs, the point count, the flat positions, the speeds, the
            ' exit speed and `Mark`, along with the class field `pnPoint_ID`.
            XT_MotionControlerExtend_Client_Lib.XT_Controler.Append_SpaceArc(iDMC, ID.Length, ID, Dot.Count, Pos, Vel, EndVel, Mark, pnPoint_ID)
            ' Records the requested exit speed in the field so later steps can see the speed at
            ' which this arc ends.
            Me.EndVel = EndVel
        Else
            ' Three axis IDs and three values per point. Point i fills indices 3i, 3i+1 and 3i+2,
            ' so two points give six entries.
            Dim ID(2) As Integer, Pos(3 * Dot.Count - 1) As Double
            ' In the Z branch the readiness and homing checks cover Z in place of A.
            If PLC.PLCRun = False Or AxisX(0).RDY.Input = False Or AxisY(0).RDY.Input = False Or AxisZ(0).RDY.Input = False Then Throw New ArgumentException(Module1.GetString(49370))
            If AxisX(0).Home_OK = False Or AxisY(0).Home_OK = False Or AxisZ(0).Home_OK = False Then Throw New ArgumentException(Module1.GetString(49440))
            For i = 0 To Vel.Length - 1
                If Vel(i) <= 0 Then Throw New ArgumentException(Module1.GetString(49508))
            Next
            ID(0) = AxisX(0).ID
            ID(1) = AxisY(0).ID
            ID(2) = AxisZ(0).ID
            For i = 0 To Dot.Count - 1
                Pos(i * 3 + 0) = Dot(i).X + OriginPos1.X + DJOriginPosOffset.X
                Pos(i * 3 + 1) = Dot(i).Y + OriginPos1.Y + DJOriginPosOffset.Y
                Pos(i * 3 + 2) = Dot(i).Z + OriginPos1.Z + DJOriginPosOffset.Z
            Next
            XT_MotionControlerExtend_Client_Lib.XT_Controler.Append_SpaceArc(iDMC, ID.Length, ID, Dot.Count, Pos, Vel, EndVel, Mark, pnPoint_ID)
            Me.EndVel = EndVel
        End If
    End Sub
    ''' <summary>
    ''' Inserts a dwell. A zero delay returns at once and leaves `EndVel` as it was. With an empty
    ''' curve buffer `TILLTIME` gets `delayTime` unchanged. Otherwise a wait step of `delayTime /
    ''' 1000` is appended, so 500 becomes 0.5. Here `pnPoint_ID` is the parameter, which shadows the
    ''' class field of the same name.
    ''' </summary>
    Public Sub XT_BufDelay(ByVal delayTime As UShort, Mark As Integer, Optional ByRef pnPoint_ID As Integer = -1)
        If delayTime = 0 Then Exit Sub
        ' An empty buffer means no path is queued, so the delay is issued directly rather than as
        ' a curve step.
        If XT_MotionControlerExtend_Client_Lib.XT_Controler.Get_Curve_Point_Count(iDMC) = 0 Then
            XT_MotionControler_Client_Lib.XT_Controler.TILLTIME(iDMC, delayTime)
        Else
            ' VB's `/` yields a Double here, so fractional values such as 0.25 for 250 are kept.
            XT_MotionControlerExtend_Client_Lib.XT_Controler.Append_Wait_Time(iDMC, delayTime / 1000, Mark, pnPoint_ID)
        End If
        ' After any nonzero delay the recorded exit speed is zero, because the path is held still
        ' for the wait.
        EndVel = 0
    End Sub
    ''' <summary>
    ''' Opens (`Value &gt; 0`) or closes (`Value &lt;= 0`) dispensing valves. A negative `Num` means
    ''' every entry in `Valve`; otherwise only `Valve(Num)`. `XT_Y_Unit` valves switch a digital
    ''' output, and `AxisValve` valves drive their axis to `Height`. Buffered triggers here always
    ''' use mode 1 and distance 0. Opening honours Z-axis binding, but closing acts on every
    ''' selected valve regardless of binding.
    ''' </summary>
    Public Sub XT_Output_Valve(Value As Double, Optional Num As Integer = -1)
        If Num < 0 Then
            ' Immediate mode: with nothing buffered, outputs and valve axes are commanded right
            ' away.
            If XT_MotionControlerExtend_Client_Lib.XT_Controler.Get_Curve_Point_Count(iDMC) = 0 Then
                If Value > 0 Then
                    ' Entries of any type other than these two matching `Select Case True` arms
                    ' are skipped silently.
                    For ii = 0 To Valve.Count - 1
                        Select Case True
                            Case TypeOf Valve(ii) Is XT_Y_Unit
                                Dim XYu As XT_Y_Unit = Valve(ii)
                                ' With several Z axes, valve ii belongs to Z axis `ii Mod
                                ' AxisZ.Count`, and it opens only if that axis has `Bind = 1`.
                                ' With 4 valves and 2 Z axes, valves 0 and 2 follow Z0 and valves
                                ' 1 and 3 follow Z1. With at most one Z axis every valve opens.
                                If AxisZ.Count > 1 Then
                                    If AxisZ(ii Mod AxisZ.Count).Bind = 1 Then
                                        ' Sets the output to 1 after `Valve_Time_Offset / 1000`,
                                        ' so an offset of 20 gives 0.02.
                                        XT_MotionControlerExtend_Client_Lib.XT_Controler.DIGITOUT_PRECIOUTTRIG_SET_OUTPUT_IO(iDMC, XYu.ID, Valve_Time_Offset / 1000,
                                                                                         1)
                                    End If
                                Else
                                    XT_MotionControlerExtend_Client_Lib.XT_Controler.DIGITOUT_PRECIOUTTRIG_SET_OUTPUT_IO(iDMC, XYu.ID, Valve_Time_Offset / 1000, 1)
                                End If
                            Case TypeOf Valve(ii) Is AxisValve
                                Dim VV As AxisValve = Valve(ii)
                                If AxisZ.Count > 1 Then
                                    If AxisZ(ii Mod AxisZ.Count).Bind = 1 Then
                                        ' Value is a percentage of DispensingVel: 50 at Value 80
                                        ' gives 40. When that exceeds VV.Axis(False), VV.Axis(False) is used
                                        ' as the speed; otherwise the DisVelScale-scaled figure is
                                        ' used.
                                        If VV.DispensingVel * Value / 100 > VV.Axis(False) Then
                                            ' The comparison leaves out `DisVelScale` but the
                                            ' commanded speed includes it. With `DispensingVel`
                                            ' 50, `Value` 80, `DisVelScale` 1.2 and `Axis(False)`
                                            ' 45: 40 is not above 45, so the axis runs at 48.
                                            XTControler.XT_PMove(VV.Axis, VV.Axis(False), VV.Height, VV.Axis.Acc(), Module1.Posi_Mode.绝对, -1)
                                        Else
                                            XTControler.XT_PMove(VV.Axis, VV.DispensingVel * VV.DisVelScale * Value / 100, VV.Height, VV.Axis.Acc(), Module1.Posi_Mode.绝对, -1)
                                        End If
                                    End If
                                Else
                                    ' Same speed choice as the bound case, applied to every axis
                                    ' valve when there is at most one Z axis.
                                    If VV.DispensingVel * Value / 100 > VV.Axis(False) Then
                                        XTControler.XT_PMove(VV.Axis, VV.Axis(False), VV.Height, VV.Axis.Acc(), Module1.Posi_Mode.绝对, -1)
                                    Else
                                        XTControler.XT_PMove(VV.Axis, VV.DispensingVel * VV.DisVelScale * Value / 100, VV.Height, VV.Axis.Acc(), Module1.Posi_Mode.绝对, -1)
                                    End If
                                End If
                        End Select
                    Next
                Else
                    ' Closing in immediate mode ignores `Bind` and acts on every valve in the
                    ' list.
                    For ii = 0 To Valve.Count - 1
                        Select Case True
                            Case TypeOf Valve(ii) Is XT_Y_Unit
                                Dim XYu As XT_Y_Unit = Valve(ii)
                                ' Drives the output to 0 with the same time offset used for
                                ' opening.
                                XT_MotionControlerExtend_Client_Lib.XT_Controler.DIGITOUT_PRECIOUTTRIG_SET_OUTPUT_IO(iDMC, XYu.ID, Valve_Time_Offset / 1000, 0)
                            Case TypeOf Valve(ii) Is AxisValve
                                Dim VV As AxisValve = Valve(ii)
                                ' For an axis valve, closing only sets the axis's `Busy` property
                                ' to True. No controller stop call is issued from this method.
                                VV.Axis.Busy() = True
                        End Select
                    Next
                End If
            Else
                ' Buffered mode: each action is registered as a trigger on the current curve
                ' instead of running now.
                If Value > 0 Then
                    For ii = 0 To Valve.Count - 1
                        Select Case True
                            Case TypeOf Valve(ii) Is XT_Y_Unit
                                Dim XYu As XT_Y_Unit = Valve(ii)
                                If AxisZ.Count > 1 Then
                                    If AxisZ(ii Mod AxisZ.Count).Bind = 1 Then
                                        ' Trigger arguments are fixed at mode 1 and distance 0,
                                        ' followed by the offset in seconds, the output ID and the
                                        ' state 1.
                                        XT_MotionControlerExtend_Client_Lib.XT_Controler.Curve_Set_Cur_Trig_Output(iDMC, 1, 0, Valve_Time_Offset / 1000, XYu.ID, 1)
                                    End If
                                Else
                                    XT_MotionControlerExtend_Client_Lib.XT_Controler.Curve_Set_Cur_Trig_Output(iDMC, 1, 0, Valve_Time_Offset / 1000, XYu.ID, 1)
                                End If
                            Case TypeOf Valve(ii) Is AxisValve
                                Dim VV As AxisValve = Valve(ii)
                                If AxisZ.Count > 1 Then
                                    If AxisZ(ii Mod AxisZ.Count).Bind = 1 Then
                                        If VV.DispensingVel * Value / 100 > VV.Axis(False) Then
                                            ' Arms an axis run at the trigger using
                                            ' `Axis_Time_Offset`, the axis acceleration, twenty
                                            ' times that acceleration (500 gives 10000), target
                                            ' `Height`, and the speed capped by `Axis(False)`.
                                            XT_MotionControlerExtend_Client_Lib.XT_Controler.Set_Cur_Trig_Axis_Run(iDMC, 1, 0, Axis_Time_Offset / 1000, VV.Axis.ID, VV.Axis(False), VV.Axis.Acc(), VV.Axis.Acc() * 20, VV.Height, 0)
                                        Else
                                            ' Uncapped case: speed is `DispensingVel` ×
                                            ' `DisVelScale` × `Value` / 100, as in immediate mode.
                                            XT_MotionControlerExtend_Client_Lib.XT_Controler.Set_Cur_Trig_Axis_Run(iDMC, 1, 0, Axis_Time_Offset / 1000, VV.Axis.ID, VV.DispensingVel * VV.DisVelScale * Value / 100, VV.Axis.Acc(), VV.Axis.Acc() * 20, VV.Height, 0)
                                        End If
                                    End If
                                Else
                                    If VV.DispensingVel * Value / 100 > VV.Axis(False) Then
                                        XT_MotionControlerExtend_Client_Lib.XT_Controler.Set_Cur_Trig_Axis_Run(iDMC, 1, 0, Axis_Time_Offset / 1000, VV.Axis.ID, VV.Axis(False), VV.Axis.Acc(), VV.Axis.Acc() * 20, VV.Height, 0)
                                    Else
                                        XT_MotionControlerExtend_Client_Lib.XT_Controler.Set_Cur_Trig_Axis_Run(iDMC, 1, 0, Axis_Time_Offset / 1000, VV.Axis.ID, VV.DispensingVel * VV.DisVelScale * Value / 100, VV.Axis.Acc(), VV.Axis.Acc() * 20, VV.Height, 0)
                                    End If
                                End If
                        End Select
                    Next
                Else
                    ' Closing in buffered mode also ignores `Bind` and arms an off trigger for
                    ' every valve.
                    For ii = 0 To Valve.Count - 1
                        Select Case True
                            Case TypeOf Valve(ii) Is XT_Y_Unit
                                Dim XYu As XT_Y_Unit = Valve(ii)
                                XT_MotionControlerExtend_Client_Lib.XT_Controler.Curve_Set_Cur_Trig_Output(iDMC, 1, 0, Valve_Time_Offset / 1000, XYu.ID, 0)
                            Case TypeOf Valve(ii) Is AxisValve
                                Dim VV As AxisValve = Valve(ii)
                                ' Arms a stop of the valve axis at the trigger point after
                                ' `Axis_Time_Offset / 1000`.
                                XT_MotionControlerExtend_Client_Lib.XT_Controler.Set_Cur_Trig_Axis_Stop(iDMC, 1, 0, Axis_Time_Offset / 1000, VV.Axis.ID)
                        End Select
                    Next
                End If
            End If
        Else
            ' Single-valve branch: `Num` indexes `Valve` directly, so it must lie in 0 ..
            ' `Valve.Count - 1`. The binding check uses Z axis `Num Mod AxisZ.Count`.
            If XT_MotionControlerExtend_Client_Lib.XT_Controler.Get_Curve_Point_Count(iDMC) = 0 Then
                If Value > 0 Then
                    Select Case True
                        Case TypeOf Valve(Num) Is XT_Y_Unit
                            Dim XYu As XT_Y_Unit = Valve(Num)
                            If AxisZ.Count > 1 Then
                                If AxisZ(Num Mod AxisZ.Count).Bind = 1 Then
                                    XT_MotionControlerExtend_Client_Lib.XT_Controler.DIGITOUT_PRECIOUTTRIG_SET_OUTPUT_IO(iDMC, XYu.ID, Valve_Time_Offset / 1000, 1)
                                End If
                            Else
                                XT_MotionControlerExtend_Client_Lib.XT_Controler.DIGITOUT_PRECIOUTTRIG_SET_OUTPUT_IO(iDMC, XYu.ID, Valve_Time_Offset / 1000, 1)
                            End If
                        Case TypeOf Valve(Num) Is AxisValve
                            Dim VV As AxisValve = Valve(Num)
                            If AxisZ.Count > 1 Then
                                If AxisZ(Num Mod AxisZ.Count).Bind = 1 Then
                                    If VV.DispensingVel * Value / 100 > VV.Axis(False) Then
                                        XTControler.XT_PMove(VV.Axis, VV.Axis(False), VV.Height, VV.Axis.Acc(), Module1.Posi_Mode.绝对, -1)
                                    Else
                                        XTControler.XT_PMove(VV.Axis, VV.DispensingVel * VV.DisVelScale * Value / 100, VV.Height, VV.Axis.Acc(), Module1.Posi_Mode.绝对, -1)
                                    End If
                                End If
                            Else
                                If VV.DispensingVel * Value / 100 > VV.Axis(False) Then
                                    XTControler.XT_PMove(VV.Axis, VV.Axis(False), VV.Height, VV.Axis.Acc(), Module1.Posi_Mode.绝对, -1)
                                Else
                                    XTControler.XT_PMove(VV.Axis, VV.DispensingVel * VV.DisVelScale * Value / 100, VV.Height, VV.Axis.Acc(), Module1.Posi_Mode.绝对, -1)
                                End If
                            End If
                    End Select
                Else
                    Select Case True
                        Case TypeOf Valve(Num) Is XT_Y_Unit
                            Dim XYu As XT_Y_Unit = Valve(Num)
                            XT_MotionControlerExtend_Client_Lib.XT_Controler.DIGITOUT_PRECIOUTTRIG_SET_OUTPUT_IO(iDMC, XYu.ID, Valve_Time_Offset / 1000, 0)
                        Case TypeOf Valve(Num) Is AxisValve
                            Dim VV As AxisValve = Valve(Num)
                            ' As in the all-valves branch, an immediate close of an axis valve
                            ' only sets `Busy` to True.
                            VV.Axis.Busy() = True
                    End Select
                End If
            Else
                If Value > 0 Then
                    Select Case True
                        Case TypeOf Valve(Num) Is XT_Y_Unit
                            Dim XYu As XT_Y_Unit = Valve(Num)
                            If AxisZ.Count > 1 Then
                                If AxisZ(Num Mod AxisZ.Count).Bind = 1 Then
                                    ' Buffered open of the one selected output, with the same
                                    ' fixed mode 1 and distance 0.
                                    XT_MotionControlerExtend_Client_Lib.XT_Controler.Curve_Set_Cur_Trig_Output(iDMC, 1, 0, Valve_Time_Offset / 1000, XYu.ID, 1)
                                End If
                            Else
                                XT_MotionControlerExtend_Client_Lib.XT_Controler.Curve_Set_Cur_Trig_Output(iDMC, 1, 0, Valve_Time_Offset / 1000, XYu.ID, 1)
                            End If
                        Case TypeOf Valve(Num) Is AxisValve
                            Dim VV As AxisValve = Valve(Num)
                            If AxisZ.Count > 1 Then
                                If AxisZ(Num Mod AxisZ.Count).Bind = 1 Then
                                    If VV.DispensingVel * Value / 100 > VV.Axis(False) Then
                                        XT_MotionControlerExtend_Client_Lib.XT_Controler.Set_Cur_Trig_Axis_Run(iDMC, 1, 0, Axis_Time_Offset / 1000, VV.Axis.ID, VV.Axis(False), VV.Axis.Acc(), VV.Axis.Acc() * 20, VV.Height, 0)
                                    Else
                                        XT_MotionControlerExtend_Client_Lib.XT_Controler.Set_Cur_Trig_Axis_Run(iDMC, 1, 0, Axis_Time_Offset / 1000, VV.Axis.ID, VV.DispensingVel * VV.DisVelScale * Value / 100, VV.Axis.Acc(), VV.Axis.Acc() * 20, VV.Height, 0)
                                    End If
                                End If
                            Else
                                If VV.DispensingVel * Value / 100 > VV.Axis(False) Then
                                    XT_MotionControlerExtend_Client_Lib.XT_Controler.Set_Cur_Trig_Axis_Run(iDMC, 1, 0, Axis_Time_Offset / 1000, VV.Axis.ID, VV.Axis(False), VV.Axis.Acc(), VV.Axis.Acc() * 20, VV.Height, 0)
                                Else
                                    XT_MotionControlerExtend_Client_Lib.XT_Controler.Set_Cur_Trig_Axis_Run(iDMC, 1, 0, Axis_Time_Offset / 1000, VV.Axis.ID, VV.DispensingVel * VV.DisVelScale * Value / 100, VV.Axis.Acc(), VV.Axis.Acc() * 20, VV.Height, 0)
                                End If
                            End If
                    End Select
                Else
                    Select Case True
                        Case TypeOf Valve(Num) Is XT_Y_Unit
                            Dim XYu As XT_Y_Unit = Valve(Num)
                            XT_MotionControlerExtend_Client_Lib.XT_Controler.Curve_Set_Cur_Trig_Output(iDMC, 1, 0, Valve_Time_Offset / 1000, XYu.ID, 0)
                        Case TypeOf Valve(Num) Is AxisValve
                            Dim VV As AxisValve = Valve(Num)
                            ' Buffered close of the one selected axis valve, armed as a stop
                            ' trigger.
                            XT_MotionControlerExtend_Client_Lib.XT_Controler.Set_Cur_Trig_Axis_Stop(iDMC, 1, 0, Axis_Time_Offset / 1000, VV.Axis.ID)
                    End Select
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Variant driven by a `DJ_Actuate` record, which supplies `Num`, `Value`, `Mode` and
    ''' `Distance`. It has the same immediate/buffered and open/close split. It never checks Z-axis
    ''' `Bind`, so every selected valve acts. Buffered triggers take `Actuate.Mode` and
    ''' `Actuate.Distance` instead of fixed 1 and 0.
    ''' </summary>
    Public Sub XT_Output_Valve(Actuate As DJ_Actuate)
        If Actuate.Num < 0 Then
            If XT_MotionControlerExtend_Client_Lib.XT_Controler.Get_Curve_Point_Count(iDMC) = 0 Then
                If Actuate.Value > 0 Then
                    For ii = 0 To Valve.Count - 1
                        Select Case True
                            Case TypeOf Valve(ii) Is XT_Y_Unit
                                Dim XYu As XT_Y_Unit = Valve(ii)
                                XT_MotionControlerExtend_Client_Lib.XT_Controler.DIGITOUT_PRECIOUTTRIG_SET_OUTPUT_IO(iDMC, XYu.ID, Valve_Time_Offset / 1000,
                                                                                         1)
                            Case TypeOf Valve(ii) Is AxisValve
                                Dim VV As AxisValve = Valve(ii)
                                ' Speed rule matches the other overload: cap at `Axis(False)` when
                                ' `DispensingVel` × `Value` / 100 exceeds it, otherwise apply
                                ' `DisVelScale`.
                                If VV.DispensingVel * Actuate.Value / 100 > VV.Axis(False) Then
                                    XTControler.XT_PMove(VV.Axis, VV.Axis(False), VV.Height, VV.Axis.Acc(), Module1.Posi_Mode.绝对, -1)
                                Else
                                    XTControler.XT_PMove(VV.Axis, VV.DispensingVel * VV.DisVelScale * Actuate.Value / 100, VV.Height, VV.Axis.Acc(), Module1.Posi_Mode.绝对, -1)
                                End If
                        End Select
                    Next
                Else
                    For ii = 0 To Valve.Count - 1
                        Select Case True
                            Case TypeOf Valve(ii) Is XT_Y_Unit
                                Dim XYu As XT_Y_Unit = Valve(ii)
                                XT_MotionControlerExtend_Client_Lib.XT_Controler.DIGITOUT_PRECIOUTTRIG_SET_OUTPUT_IO(iDMC, XYu.ID, Valve_Time_Offset / 1000, 0)
                            Case TypeOf Valve(ii) Is AxisValve
                                Dim VV As AxisValve = Valve(ii)
                                ' The immediate close of an axis valve again only sets `Busy` to
                                ' True.
                                VV.Axis.Busy() = True
                        End Select
                    Next
                End If
            Else
                If Actuate.Value > 0 Then
                    For ii = 0 To Valve.Count - 1
                        Select Case True
                            Case TypeOf Valve(ii) Is XT_Y_Unit
                                Dim XYu As XT_Y_Unit = Valve(ii)
                                ' Mode and distance come from the actuate record, so the caller
                                ' controls where along the curve the output fires.
                                XT_MotionControlerExtend_Client_Lib.XT_Controler.Curve_Set_Cur_Trig_Output(iDMC, Actuate.Mode, Actuate.Distance, Valve_Time_Offset / 1000, XYu.ID, 1)
                            Case TypeOf Valve(ii) Is AxisValve
                                Dim VV As AxisValve = Valve(ii)
                                If VV.DispensingVel * Actuate.Value / 100 > VV.Axis(False) Then
                                    XT_MotionControlerExtend_Client_Lib.XT_Controler.Set_Cur_Trig_Axis_Run(iDMC, Actuate.Mode, Actuate.Distance, Axis_Time_Offset / 1000, VV.Axis.ID, VV.Axis(False), VV.Axis.Acc(), VV.Axis.Acc() * 20, VV.Height, 0)
                                Else
                                    XT_MotionControlerExtend_Client_Lib.XT_Controler.Set_Cur_Trig_Axis_Run(iDMC, Actuate.Mode, Actuate.Distance, Axis_Time_Offset / 1000, VV.Axis.ID, VV.DispensingVel * VV.DisVelScale * Actuate.Value / 100, VV.Axis.Acc(), VV.Axis.Acc() * 20, VV.Height, 0)
                                End If
                        End Select
                    Next
                Else
                    For ii = 0 To Valve.Count - 1
                        Select Case True
                            Case TypeOf Valve(ii) Is XT_Y_Unit
                                Dim XYu As XT_Y_Unit = Valve(ii)
                                XT_MotionControlerExtend_Client_Lib.XT_Controler.Curve_Set_Cur_Trig_Output(iDMC, Actuate.Mode, Actuate.Distance, Valve_Time_Offset / 1000, XYu.ID, 0)
                            Case TypeOf Valve(ii) Is AxisValve
                                Dim VV As AxisValve = Valve(ii)
                                ' The stop trigger also uses the record's mode and distance
                                ' together with `Axis_Time_Offset`.
                                XT_MotionControlerExtend_Client_Lib.XT_Controler.Set_Cur_Trig_Axis_Stop(iDMC, Actuate.Mode, Actuate.Distance, Axis_Time_Offset / 1000, VV.Axis.ID)
                        End Select
                    Next
                End If
            End If
        Else
            ' A non-negative `Actuate.Num` selects a single valve, which must be a valid index
            ' into `Valve`.
            If XT_MotionControlerExtend_Client_Lib.XT_Controler.Get_Curve_Point_Count(iDMC) = 0 Then
                If Actuate.Value > 0 Then
                    Select Case True
                        Case TypeOf Valve(Actuate.Num) Is XT_Y_Unit
                            Dim XYu As XT_Y_Unit = Valve(Actuate.Num)
                            XT_MotionControlerExtend_Client_Lib.XT_Controler.DIGITOUT_PRECIOUTTRIG_SET_OUTPUT_IO(iDMC, XYu.ID, Valve_Time_Offset / 1000, 1)
                        Case TypeOf Valve(Actuate.Num) Is AxisValve
                            Dim VV As AxisValve = Valve(Actuate.Num)
                            If VV.DispensingVel * Actuate.Value / 100 > VV.Axis(False) Then
                                XTControler.XT_PMove(VV.Axis, VV.Axis(False), VV.Height, VV.Axis.Acc(), Module1.Posi_Mode.绝对, -1)
                            Else
                                XTControler.XT_PMove(VV.Axis, VV.DispensingVel * VV.DisVelScale * Actuate.Value / 100, VV.Height, VV.Axis.Acc(), Module1.Posi_Mode.绝对, -1)
                            End If
                    End Select
                Else
                    Select Case True
                        Case TypeOf Valve(Actuate.Num) Is XT_Y_Unit
                            Dim XYu As XT_Y_Unit = Valve(Actuate.Num)
                            XT_MotionControlerExtend_Client_Lib.XT_Controler.DIGITOUT_PRECIOUTTRIG_SET_OUTPUT_IO(iDMC, XYu.ID, Valve_Time_Offset / 1000, 0)
                        Case TypeOf Valve(Actuate.Num) Is AxisValve
                            Dim VV As AxisValve = Valve(Actuate.Num)
                            VV.Axis.Busy() = True
                    End Select
                End If
            Else
                If Actuate.Value > 0 Then
                    Select Case True
                        Case TypeOf Valve(Actuate.Num) Is XT_Y_Unit
                            Dim XYu As XT_Y_Unit = Valve(Actuate.Num)
                            ' Buffered open of the selected valve output, positioned on the curve
                            ' by the record's mode and distance.
                            XT_MotionControlerExtend_Client_Lib.XT_Controler.Curve_Set_Cur_Trig_Output(iDMC, Actuate.Mode, Actuate.Distance, Valve_Time_Offset / 1000, XYu.ID, 1)
                        Case TypeOf Valve(Actuate.Num) Is AxisValve
                            Dim VV As AxisValve = Valve(Actuate.Num)
                            If VV.DispensingVel * Actuate.Value / 100 > VV.Axis(False) Then
                                XT_MotionControlerExtend_Client_Lib.XT_Controler.Set_Cur_Trig_Axis_Run(iDMC, Actuate.Mode, Actuate.Distance, Axis_Time_Offset / 1000, VV.Axis.ID, VV.Axis(False), VV.Axis.Acc(), VV.Axis.Acc() * 20, VV.Height, 0)
                            Else
                                XT_MotionControlerExtend_Client_Lib.XT_Controler.Set_Cur_Trig_Axis_Run(iDMC, Actuate.Mode, Actuate.Distance, Axis_Time_Offset / 1000, VV.Axis.ID, VV.DispensingVel * VV.DisVelScale * Actuate.Value / 100, VV.Axis.Acc(), VV.Axis.Acc() * 20, VV.Height, 0)
                            End If
                    End Select
                Else
                    Select Case True
                        Case TypeOf Valve(Actuate.Num) Is XT_Y_Unit
                            Dim XYu As XT_Y_Unit = Valve(Actuate.Num)
                            XT_MotionControlerExtend_Client_Lib.XT_Controler.Curve_Set_Cur_Trig_Output(iDMC, Actuate.Mode, Actuate.Distance, Valve_Time_Offset / 1000, XYu.ID, 0)
                        Case TypeOf Valve(Actuate.Num) Is AxisValve
                            Dim VV As AxisValve = Valve(Actuate.Num)
                            XT_MotionControlerExtend_Client_Lib.XT_Controler.Set_Cur_Trig_Axis_Stop(iDMC, Actuate.Mode, Actuate.Distance, Axis_Time_Offset / 1000, VV.Axis.ID)
                    End Select
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Sets general output `YOut(Out.Num)` to `Out.State`: immediately when nothing is buffered,
    ''' otherwise as a curve trigger using `Out.Mode` and `Out.Distance`. It reuses
    ''' `Valve_Time_Offset` as its delay. With an empty `YOut` it does nothing, and a `Num` outside
    ''' the list raises an out-of-range error.
    ''' </summary>
    Public Sub XT_Output_Out(Out As DJ_Out)
        If YOut.Count > 0 Then
            If XT_MotionControlerExtend_Client_Lib.XT_Controler.Get_Curve_Point_Count(iDMC) = 0 Then
                XT_MotionControlerExtend_Client_Lib.XT_Controler.DIGITOUT_PRECIOUTTRIG_SET_OUTPUT_IO(iDMC, YOut(Out.Num).ID, Valve_Time_Offset / 1000, Out.State)
            Else
                XT_MotionControlerExtend_Client_Lib.XT_Controler.Curve_Set_Cur_Trig_Output(iDMC, Out.Mode, Out.Distance, Valve_Time_Offset / 1000, YOut(Out.Num).ID, Out.State)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Appends a step that holds the curve until input `In_ID` reads 1 (`On_Off` True) or 0
    ''' (`On_Off` False). It is always appended, even when the buffer is empty. Here `pnPoint_ID` is
    ''' the parameter, not the class field.
    ''' </summary>
    Public Sub XT_Input_IO(In_ID As Integer, On_Off As Boolean, Mark As Integer, Optional ByRef pnPoint_ID As Integer = -1)
        If On_Off Then
            XT_MotionControlerExtend_Client_Lib.XT_Controler.Append_Wait_IoIn(iDMC, In_ID, 1, Mark, pnPoint_ID)
        Else
            XT_MotionControlerExtend_Client_Lib.XT_Controler.Append_Wait_IoIn(iDMC, In_ID, 0, Mark, pnPoint_ID)
        End If
    End Sub
    ''' <summary>
    ''' Pauses interpolation, passing every `YOut` output ID with a trigger flag of 0 and a trigger
    ''' value of 0 (the Double default). An empty `YOut` yields zero-length arrays and a count of 0.
    ''' `iDMC` is passed twice, in the same way `Exec_Curve` is called in `XT_Run`.
    ''' </summary>
    Public Sub XT_Pause(Mark As Integer)
        Dim OutID(YOut.Count - 1) As Integer, Tri(YOut.Count - 1) As Integer, TriVal(YOut.Count - 1) As Double
        For i = 0 To OutID.Length - 1
            OutID(i) = YOut(i).ID
            Tri(i) = 0
        Next
        XT_MotionControlerExtend_Client_Lib.XT_Controler.Pause_Interpolation(iDMC, iDMC, OutID.Length, OutID, Tri, TriVal, 1)
    End Sub
    ''' <summary>
    ''' Executes the buffered curve on groups `iDMC` through `iDMC + Card.MaxInterpolationGroup`,
    ''' then clears the execution buffer. When `Barrier` is set, this thread first waits for all
    ''' participants, and afterwards blocks until the controller reports completion. Without a
    ''' barrier it returns right after starting, without waiting.
    ''' </summary>
    Public Sub XT_Run()
        If Microsoft.VisualBasic.IsNothing(Barrier) = False Then
            ' Every participating thread must reach this point before any of them starts its
            ' curve, so the controllers begin together.
            Barrier.SignalAndWait()
            XT_MotionControlerExtend_Client_Lib.XT_Controler.Exec_Curve(iDMC, iDMC, iDMC + Card.MaxInterpolationGroup, 1)
            XT_MotionControlerExtend_Client_Lib.XT_Controler.Clear_Exec(iDMC)

            ' Both values start at 0, so the loop condition is false on entry and the buffer is
            ' polled at least once.
            Dim Remain As Integer, FinishSig As Integer
            ' Exits only when the finish signal is 1, no instructions remain and `Check_Finish`
            ' returns 1. There is no timeout, so a run that never finishes keeps this thread here.
            While Not (FinishSig = 1 And Remain = 0 And XT_MotionControlerExtend_Client_Lib.XT_Controler.Check_Finish(iDMC) = 1)
                ' A 1 ms sleep between polls keeps the wait from spinning the processor.
                Thread.Sleep(1)
                XT_MotionControler_Client_Lib.XT_Controler.GetThreadInsBufferRemainCount(iDMC, Remain, FinishSig)
            End While
        Else
            ' Without a barrier the curve starts and is cleared, and the method returns without
            ' waiting for motion to end.
            XT_MotionControlerExtend_Client_Lib.XT_Controler.Exec_Curve(iDMC, iDMC, iDMC + Card.MaxInterpolationGroup, 1)
            XT_MotionControlerExtend_Client_Lib.XT_Controler.Clear_Exec(iDMC)
        End If
    End Sub
End Class
