' Runs multi-axis point-to-point moves as step sequences that advance by one scan per call. Each
' Dot_Run overload keeps its step flags in a row of PLC.Dot_S chosen by PLC.SNum, and increments
' SNum after running, so consecutive calls address consecutive rows. Each step issues motion
' through the DotMove overloads. DotMove commands one axis, or an interpolated group, to a
' numbered stored point and reports back only through the axes' DotFlag and DotRun state.
' PLC.DotBusy is a single lock shared by all rows, so a sequence can only start while no other row
' holds it. The usual order is Z to a wait point, then the other axes to the run point, then
' optionally Z to the run point.
Imports NationalInstruments
Imports NationalInstruments.Vision
Imports NationalInstruments.Vision.Acquisition.Imaqdx

Partial Public Class XTControler

    ''' <summary>
    ''' AxisZ_WaitPos and RunNum are both indices into each axis's point table (DotPosition,
    ''' DotMaxVel, DotFlag). For example, with AxisZ_WaitPos = 0 and RunNum = 5, both Z axes go to
    ''' point 0, the other four axes go to point 5, and if Drop is set the Z axes then go to point
    ''' 5.
    ''' </summary>
    Public Shared Sub Dot_Run(ByRef Axis1X As XT_Axis, ByRef Axis1Y As XT_Axis, ByRef Axis1Z As XT_Axis, ByRef Axis2X As XT_Axis, ByRef Axis2Z As XT_Axis, ByRef AxisC As XT_Axis, AxisZ_WaitPos As UInt16, Drop As Boolean, RunNum As UInt16, EN As Boolean, Run As Boolean, iDMC As Integer, Optional VectorEN As Boolean = True)
        ' This exit happens before SNum is incremented, so a call made while the PLC is not
        ' running does not consume a row.
        If PLC.PLCRun = False Then
            Exit Sub
        End If

        ' Disabling aborts the sequence in this row. DotBusy is released only if this row had a
        ' step active, so an idle disabled row never frees a lock that another row holds.
        If EN = False Then
            If PLC.Dot_S(PLC.SNum, 0) Or PLC.Dot_S(PLC.SNum, 1) Or PLC.Dot_S(PLC.SNum, 2) Then PLC.DotBusy = False
            PLC.Dot_S(PLC.SNum, 0) = False
            PLC.Dot_S(PLC.SNum, 1) = False
            PLC.Dot_S(PLC.SNum, 2) = False
        End If
        ' Run is tested as a level. Once a sequence finishes and clears its steps, a Run that is
        ' still true starts it again on a later call, as soon as DotBusy is free.
        If Run And Not (PLC.Dot_S(PLC.SNum, 0)) And Not (PLC.Dot_S(PLC.SNum, 1)) And Not (PLC.Dot_S(PLC.SNum, 2)) And PLC.DotBusy = False And EN Then
            ' PLC.DotBusy is shared by every sequence, so a Run request is ignored while any other
            ' sequence holds it. It is released by the completion branches below, or when EN goes
            ' false mid-sequence.
            PLC.DotBusy = True
            PLC.Dot_S(PLC.SNum, 0) = True
        End If


        ' Step 0 moves both Z axes to the wait point. The step blocks are separate Ifs in order,
        ' so when step 0 completes, step 1 is already evaluated and commanded in the same call.
        If PLC.Dot_S(PLC.SNum, 0) And EN Then
            DotMove(Axis1Z, AxisZ_WaitPos)
            DotMove(Axis2Z, AxisZ_WaitPos)

            ' Both Z axes must report the wait point before the XY step may begin; one axis
            ' arriving alone changes nothing.
            If Axis1Z.DotFlag(AxisZ_WaitPos) And Axis2Z.DotFlag(AxisZ_WaitPos) Then
                PLC.Dot_S(PLC.SNum, 0) = False  'AxisZ到位完成,进入XY运动
                PLC.Dot_S(PLC.SNum, 1) = True
            End If
        End If

        If PLC.Dot_S(PLC.SNum, 1) And EN Then
            ' With VectorEN, Axis1X and Axis1Y travel as one interpolated line on controller iDMC
            ' at Axis1X's point velocity, while Axis2X and AxisC move on their own. Without it,
            ' all four move independently, each with its own velocity and acceleration.
            If VectorEN Then
                DotMove(Axis1X, Axis1Y, RunNum, iDMC)
                DotMove(Axis2X, RunNum)
                DotMove(AxisC, RunNum)
            Else
                DotMove(Axis1X, RunNum)
                DotMove(Axis1Y, RunNum)
                DotMove(Axis2X, RunNum)
                DotMove(AxisC, RunNum)
            End If

            ' The step ends only when every axis moved in this step reports the run point; until
            ' then the DotMove calls above repeat on each call.
            If Axis1X.DotFlag(RunNum) And Axis1Y.DotFlag(RunNum) And Axis2X.DotFlag(RunNum) And AxisC.DotFlag(RunNum) Then
                PLC.Dot_S(PLC.SNum, 1) = False  'XY到位完成
                ' Drop chooses whether a Z step follows. Without it, the sequence ends here and
                ' clears every step and the shared lock.
                If Drop Then   'Drop完成
                    PLC.Dot_S(PLC.SNum, 2) = True
                Else
                    PLC.Dot_S(PLC.SNum, 0) = False
                    PLC.Dot_S(PLC.SNum, 1) = False
                    PLC.Dot_S(PLC.SNum, 2) = False
                    PLC.DotBusy = False
                End If
            End If
        End If

        ' Step 2 sends both Z axes to their entries for the same RunNum point, then clears the row
        ' and releases DotBusy.
        If PLC.Dot_S(PLC.SNum, 2) And EN Then
            DotMove(Axis1Z, RunNum)
            DotMove(Axis2Z, RunNum)
            If Axis1Z.DotFlag(RunNum) And Axis2Z.DotFlag(RunNum) Then
                PLC.Dot_S(PLC.SNum, 0) = False
                PLC.Dot_S(PLC.SNum, 1) = False
                PLC.Dot_S(PLC.SNum, 2) = False
                PLC.DotBusy = False
            End If
        End If

        ' The increment runs whether the row is idle, disabled or active, so each call site keeps
        ' a fixed row as long as the calls happen in the same order.
        PLC.SNum += 1
    End Sub

    ''' <summary>
    ''' Same sequence as the overload above, but the second head has its own Y axis and no C axis.
    ''' In vector mode each X/Y pair is interpolated separately, on iDMC1 and iDMC2.
    ''' </summary>
    Public Shared Sub Dot_Run(ByRef Axis1X As XT_Axis, ByRef Axis1Y As XT_Axis, ByRef Axis1Z As XT_Axis, ByRef Axis2X As XT_Axis, ByRef Axis2Y As XT_Axis, ByRef Axis2Z As XT_Axis, AxisZ_WaitPos As UInt16, Drop As Boolean, RunNum As UInt16, EN As Boolean, Run As Boolean, iDMC1 As Integer, iDMC2 As Integer, Optional VectorEN As Boolean = True)
        If PLC.PLCRun = False Then
            Exit Sub
        End If

        If EN = False Then
            If PLC.Dot_S(PLC.SNum, 0) Or PLC.Dot_S(PLC.SNum, 1) Or PLC.Dot_S(PLC.SNum, 2) Then PLC.DotBusy = False
            PLC.Dot_S(PLC.SNum, 0) = False
            PLC.Dot_S(PLC.SNum, 1) = False
            PLC.Dot_S(PLC.SNum, 2) = False
        End If
        If Run And Not (PLC.Dot_S(PLC.SNum, 0)) And Not (PLC.Dot_S(PLC.SNum, 1)) And Not (PLC.Dot_S(PLC.SNum, 2)) And PLC.DotBusy = False And EN Then
            PLC.DotBusy = True
            PLC.Dot_S(PLC.SNum, 0) = True
        End If


        If PLC.Dot_S(PLC.SNum, 0) And EN Then
            DotMove(Axis1Z, AxisZ_WaitPos)
            DotMove(Axis2Z, AxisZ_WaitPos)

            If Axis1Z.DotFlag(AxisZ_WaitPos) And Axis2Z.DotFlag(AxisZ_WaitPos) Then
                PLC.Dot_S(PLC.SNum, 0) = False  'AxisZ到位完成,进入XY运动
                PLC.Dot_S(PLC.SNum, 1) = True
            End If
        End If

        If PLC.Dot_S(PLC.SNum, 1) And EN Then
            If VectorEN Then
                DotMove(Axis1X, Axis1Y, RunNum, iDMC1)
                ' The two lines are commanded independently, so one pair can arrive before the
                ' other; step completion below waits for all four axes.
                DotMove(Axis2X, Axis2Y, RunNum, iDMC2)
            Else
                DotMove(Axis1X, RunNum)
                DotMove(Axis1Y, RunNum)
                DotMove(Axis2X, RunNum)
                DotMove(Axis2Y, RunNum)
            End If

            ' All four planar axes must be at RunNum before the sequence ends or moves on to the Z
            ' step.
            If (Axis1X.DotFlag(RunNum) And Axis1Y.DotFlag(RunNum) And Axis2X.DotFlag(RunNum) And Axis2Y.DotFlag(RunNum)) Then
                PLC.Dot_S(PLC.SNum, 1) = False  'XY到位完成
                If Drop Then   'Drop完成
                    PLC.Dot_S(PLC.SNum, 2) = True
                Else
                    PLC.Dot_S(PLC.SNum, 0) = False
                    PLC.Dot_S(PLC.SNum, 1) = False
                    PLC.Dot_S(PLC.SNum, 2) = False
                    PLC.DotBusy = False
                End If
            End If
        End If

        If PLC.Dot_S(PLC.SNum, 2) And EN Then
            DotMove(Axis1Z, RunNum)
            DotMove(Axis2Z, RunNum)
            If Axis1Z.DotFlag(RunNum) And Axis2Z.DotFlag(RunNum) Then
                PLC.Dot_S(PLC.SNum, 0) = False
                PLC.Dot_S(PLC.SNum, 1) = False
                PLC.Dot_S(PLC.SNum, 2) = False
                PLC.DotBusy = False
            End If
        End If

        PLC.SNum += 1
    End Sub

    ''' <summary>
    ''' Sequence without any Z motion: step 0 moves all four axes straight to the RunNum point and
    ''' ends the sequence when they arrive. Steps 1 and 2 are never set here, but they are cleared
    ''' with the rest so the row stays consistent with the shared step layout.
    ''' </summary>
    Public Shared Sub Dot_Run(ByRef AxisX As XT_Axis, ByRef AxisY As XT_Axis, ByRef Axis1X As XT_Axis, ByRef Axis2X As XT_Axis, RunNum As UInt16, EN As Boolean, Run As Boolean, iDMC As Integer, Optional VectorEN As Boolean = True)
        If PLC.PLCRun = False Then
            Exit Sub
        End If

        If EN = False Then
            If PLC.Dot_S(PLC.SNum, 0) Or PLC.Dot_S(PLC.SNum, 1) Or PLC.Dot_S(PLC.SNum, 2) Then PLC.DotBusy = False
            PLC.Dot_S(PLC.SNum, 0) = False
            PLC.Dot_S(PLC.SNum, 1) = False
            PLC.Dot_S(PLC.SNum, 2) = False
        End If
        If Run And Not (PLC.Dot_S(PLC.SNum, 0)) And Not (PLC.Dot_S(PLC.SNum, 1)) And Not (PLC.Dot_S(PLC.SNum, 2)) And PLC.DotBusy = False And EN Then
            PLC.DotBusy = True
            PLC.Dot_S(PLC.SNum, 0) = True
        End If


        ' With VectorEN, AxisX and AxisY are interpolated on iDMC while Axis1X and Axis2X move as
        ' single axes. Otherwise all four move independently.
        If PLC.Dot_S(PLC.SNum, 0) And EN Then
            If VectorEN Then
                DotMove(AxisX, AxisY, RunNum, iDMC)
                DotMove(Axis1X, RunNum)
                DotMove(Axis2X, RunNum)
            Else
                DotMove(AxisX, RunNum)
                DotMove(AxisY, RunNum)
                DotMove(Axis1X, RunNum)
                DotMove(Axis2X, RunNum)
            End If

            ' Arrival of all four axes completes the whole sequence and frees DotBusy in one step.
            If AxisX.DotFlag(RunNum) And AxisY.DotFlag(RunNum) And Axis1X.DotFlag(RunNum) And Axis2X.DotFlag(RunNum) Then
                PLC.Dot_S(PLC.SNum, 0) = False  'XY到位完成
                PLC.Dot_S(PLC.SNum, 1) = False  'XY到位完成
                PLC.Dot_S(PLC.SNum, 2) = False  'XY到位完成
                PLC.DotBusy = False
            End If
        End If

        PLC.SNum += 1
    End Sub
    ''' <summary>
    ''' Single-Z variant: X and Y are always interpolated on iDMC, since there is no VectorEN
    ''' switch, and C and A move as single axes.
    ''' </summary>
    Public Shared Sub Dot_Run(ByRef AxisX As XT_Axis, ByRef AxisY As XT_Axis, ByRef AxisZ As XT_Axis, ByRef AxisC As XT_Axis, ByRef AxisA As XT_Axis, AxisZ_WaitPos As UInt16, Drop As Boolean, RunNum As UInt16, EN As Boolean, Run As Boolean, iDMC As Integer)
        If PLC.PLCRun = False Then
            Exit Sub
        End If

        If EN = False Then
            If PLC.Dot_S(PLC.SNum, 0) Or PLC.Dot_S(PLC.SNum, 1) Or PLC.Dot_S(PLC.SNum, 2) Then PLC.DotBusy = False
            PLC.Dot_S(PLC.SNum, 0) = False
            PLC.Dot_S(PLC.SNum, 1) = False
            PLC.Dot_S(PLC.SNum, 2) = False
        End If
        If Run And Not (PLC.Dot_S(PLC.SNum, 0)) And Not (PLC.Dot_S(PLC.SNum, 1)) And Not (PLC.Dot_S(PLC.SNum, 2)) And PLC.DotBusy = False And EN Then
            PLC.DotBusy = True
            PLC.Dot_S(PLC.SNum, 0) = True
        End If


        If PLC.Dot_S(PLC.SNum, 0) And EN Then
            ' Only one Z axis has to reach the wait point before the planar step starts.
            DotMove(AxisZ, AxisZ_WaitPos)

            If AxisZ.DotFlag(AxisZ_WaitPos) Then
                PLC.Dot_S(PLC.SNum, 0) = False  'AxisZ到位完成,进入XY运动
                PLC.Dot_S(PLC.SNum, 1) = True
            End If
        End If

        If PLC.Dot_S(PLC.SNum, 1) And EN Then
            ' The XY line and the C and A moves are all issued in the same call, so the axes
            ' travel at the same time.
            DotMove(AxisX, AxisY, RunNum, iDMC)
            DotMove(AxisC, RunNum)
            DotMove(AxisA, RunNum)

            If AxisX.DotFlag(RunNum) And AxisY.DotFlag(RunNum) And AxisC.DotFlag(RunNum) And AxisA.DotFlag(RunNum) Then
                PLC.Dot_S(PLC.SNum, 1) = False  'XY到位完成

                If Drop Then   'Drop完成
                    PLC.Dot_S(PLC.SNum, 2) = True
                Else
                    PLC.Dot_S(PLC.SNum, 0) = False
                    PLC.Dot_S(PLC.SNum, 1) = False
                    PLC.Dot_S(PLC.SNum, 2) = False
                    PLC.DotBusy = False
                End If
            End If
        End If

        ' With Drop set, the single Z axis goes to its RunNum entry, and its arrival ends the
        ' sequence.
        If PLC.Dot_S(PLC.SNum, 2) And EN Then
            DotMove(AxisZ, RunNum)
            If AxisZ.DotFlag(RunNum) Then
                PLC.Dot_S(PLC.SNum, 0) = False
                PLC.Dot_S(PLC.SNum, 1) = False
                PLC.Dot_S(PLC.SNum, 2) = False
                PLC.DotBusy = False
            End If
        End If

        PLC.SNum += 1
    End Sub

    ''' <summary>
    ''' Extends the single-Z variant with AxisX1 and AxisY1, which move as independent single axes
    ''' alongside the interpolated X/Y line.
    ''' </summary>
    Public Shared Sub Dot_Run(ByRef AxisX As XT_Axis, ByRef AxisY As XT_Axis, ByRef AxisZ As XT_Axis, ByRef AxisC As XT_Axis, ByRef AxisA As XT_Axis, ByRef AxisX1 As XT_Axis, ByRef AxisY1 As XT_Axis, AxisZ_WaitPos As UInt16, Drop As Boolean, RunNum As UInt16, EN As Boolean, Run As Boolean, iDMC As Integer)
        If PLC.PLCRun = False Then
            Exit Sub
        End If

        If EN = False Then
            If PLC.Dot_S(PLC.SNum, 0) Or PLC.Dot_S(PLC.SNum, 1) Or PLC.Dot_S(PLC.SNum, 2) Then PLC.DotBusy = False
            PLC.Dot_S(PLC.SNum, 0) = False
            PLC.Dot_S(PLC.SNum, 1) = False
            PLC.Dot_S(PLC.SNum, 2) = False
        End If
        If Run And Not (PLC.Dot_S(PLC.SNum, 0)) And Not (PLC.Dot_S(PLC.SNum, 1)) And Not (PLC.Dot_S(PLC.SNum, 2)) And PLC.DotBusy = False And EN Then
            PLC.DotBusy = True
            PLC.Dot_S(PLC.SNum, 0) = True
        End If


        If PLC.Dot_S(PLC.SNum, 0) And EN Then
            DotMove(AxisZ, AxisZ_WaitPos)

            If AxisZ.DotFlag(AxisZ_WaitPos) Then
                PLC.Dot_S(PLC.SNum, 0) = False  'AxisZ到位完成,进入XY运动
                PLC.Dot_S(PLC.SNum, 1) = True
            End If
        End If

        If PLC.Dot_S(PLC.SNum, 1) And EN Then
            DotMove(AxisX, AxisY, RunNum, iDMC)
            DotMove(AxisC, RunNum)
            DotMove(AxisA, RunNum)
            DotMove(AxisX1, RunNum)
            DotMove(AxisY1, RunNum)

            ' All six axes must report the RunNum point before the step completes.
            If AxisX.DotFlag(RunNum) And AxisY.DotFlag(RunNum) And AxisC.DotFlag(RunNum) And AxisA.DotFlag(RunNum) And AxisX1.DotFlag(RunNum) And AxisY1.DotFlag(RunNum) Then
                PLC.Dot_S(PLC.SNum, 1) = False  'XY到位完成

                If Drop Then   'Drop完成
                    PLC.Dot_S(PLC.SNum, 2) = True
                Else
                    PLC.Dot_S(PLC.SNum, 0) = False
                    PLC.Dot_S(PLC.SNum, 1) = False
                    PLC.Dot_S(PLC.SNum, 2) = False
                    PLC.DotBusy = False
                End If
            End If
        End If

        If PLC.Dot_S(PLC.SNum, 2) And EN Then
            DotMove(AxisZ, RunNum)
            If AxisZ.DotFlag(RunNum) Then
                PLC.Dot_S(PLC.SNum, 0) = False
                PLC.Dot_S(PLC.SNum, 1) = False
                PLC.Dot_S(PLC.SNum, 2) = False
                PLC.DotBusy = False
            End If
        End If

        PLC.SNum += 1
    End Sub

    ''' <summary>
    ''' Single-Z variant where X and Y are interpolated on iDMC, and A plus three C axes each move
    ''' as single axes to the RunNum point.
    ''' </summary>
    Public Shared Sub Dot_Run1(ByRef AxisX As XT_Axis, ByRef AxisY As XT_Axis, ByRef AxisZ As XT_Axis, ByRef AxisA As XT_Axis, ByRef AxisC1 As XT_Axis, ByRef AxisC2 As XT_Axis, ByRef AxisC3 As XT_Axis, AxisZ_WaitPos As UInt16, Drop As Boolean, RunNum As UInt16, EN As Boolean, Run As Boolean, iDMC As Integer)
        If PLC.PLCRun = False Then
            Exit Sub
        End If

        If EN = False Then
            If PLC.Dot_S(PLC.SNum, 0) Or PLC.Dot_S(PLC.SNum, 1) Or PLC.Dot_S(PLC.SNum, 2) Then PLC.DotBusy = False
            PLC.Dot_S(PLC.SNum, 0) = False
            PLC.Dot_S(PLC.SNum, 1) = False
            PLC.Dot_S(PLC.SNum, 2) = False
        End If
        If Run And Not (PLC.Dot_S(PLC.SNum, 0)) And Not (PLC.Dot_S(PLC.SNum, 1)) And Not (PLC.Dot_S(PLC.SNum, 2)) And PLC.DotBusy = False And EN Then
            PLC.DotBusy = True
            PLC.Dot_S(PLC.SNum, 0) = True
        End If


        If PLC.Dot_S(PLC.SNum, 0) And EN Then
            DotMove(AxisZ, AxisZ_WaitPos)

            If AxisZ.DotFlag(AxisZ_WaitPos) Then
                PLC.Dot_S(PLC.SNum, 0) = False  'AxisZ到位完成,进入XY运动
                PLC.Dot_S(PLC.SNum, 1) = True
            End If
        End If

        If PLC.Dot_S(PLC.SNum, 1) And EN Then
            DotMove(AxisX, AxisY, RunNum, iDMC)
            DotMove(AxisA, RunNum)
            DotMove(AxisC1, RunNum)
            DotMove(AxisC2, RunNum)
            DotMove(AxisC3, RunNum)

            ' The step waits for all six axes, so the slowest axis decides when the Z step or the
            ' end of the sequence happens.
            If AxisX.DotFlag(RunNum) And AxisY.DotFlag(RunNum) And AxisA.DotFlag(RunNum) And AxisC1.DotFlag(RunNum) And AxisC2.DotFlag(RunNum) And AxisC3.DotFlag(RunNum) Then
                PLC.Dot_S(PLC.SNum, 1) = False  'XY到位完成

                If Drop Then   'Drop完成
                    PLC.Dot_S(PLC.SNum, 2) = True
                Else
                    PLC.Dot_S(PLC.SNum, 0) = False
                    PLC.Dot_S(PLC.SNum, 1) = False
                    PLC.Dot_S(PLC.SNum, 2) = False
                    PLC.DotBusy = False
                End If
            End If
        End If

        If PLC.Dot_S(PLC.SNum, 2) And EN Then
            DotMove(AxisZ, RunNum)
            If AxisZ.DotFlag(RunNum) Then
                PLC.Dot_S(PLC.SNum, 0) = False
                PLC.Dot_S(PLC.SNum, 1) = False
                PLC.Dot_S(PLC.SNum, 2) = False
                PLC.DotBusy = False
            End If
        End If

        PLC.SNum += 1
    End Sub

    '单轴点到点
    Public Shared Sub DotMove(ByRef Axis As XT_Axis, RunNum As UInt16) '点到点
        ' Single-axis move to point RunNum, meant to be called on every scan until DotFlag reports
        ' arrival. Nothing is commanded while the PLC is not running.
        If PLC.PLCRun = False Then
            Exit Sub
        End If

        ' Once DotFlag reports the point reached, the run markers are reset and the St timer is
        ' stopped, so later calls for the same point issue no motion.
        Select Case Axis.DotFlag(RunNum)
            Case True    '已到位
                Axis.DotRunReset()
                If Axis.St.IsRunning Then
                    Axis.St.Stop()
                End If
            Case False
                ' A command is issued when the axis is not already marked as travelling to this
                ' point, or when it has stopped. It must also not already be at the point's
                ' position. An axis that stopped short is therefore commanded again on the next
                ' call.
                If (Not (Axis.DotRun(RunNum)) Or Not (Axis.Busy)) And Not (PositionQE(Axis.Position, Axis.DotPosition(RunNum))) Then
                    ' Absolute move to the point's position at the point's maximum velocity and
                    ' the axis's acceleration. The markers below are set only when XT_PMove
                    ' returns True.
                    If XT_PMove(Axis, Axis.DotMaxVel(RunNum), Axis.DotPosition(RunNum), Axis.Acc, Posi_Mode.绝对, -1) = True Then
                        Axis.DotRunReset()
                        ' Vector_Num 0 records this point as a single-axis move on this axis; the
                        ' group overloads store the group size minus one instead.
                        Axis.Vector_Num(RunNum) = 0
                        Axis.DotRun(RunNum) = True

                        ' St is restarted from zero so that it measures time since this command
                        ' was issued.
                        Axis.St.Stop()
                        Axis.St.Reset()
                        Axis.St.Start()
                    End If
                ElseIf Axis.DotRun(RunNum) Then
                    ' Reached while DotRun is set and the axis is busy or already at the point. If
                    ' the controller's target no longer equals this point's position, DotRun is
                    ' cleared so the next call can issue the move again. For example,
                    ' DotPosition(5) = 100 but TargetPos = 40 means the axis was sent elsewhere.
                    If DecQE(Axis.DotPosition(RunNum), Axis.TargetPos) Then     '不满足则设置逻辑到位该点
                    Else
                        Axis.DotRun(RunNum) = False
                    End If
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Two-axis interpolated move to point RunNum. Axis1 holds the run marker, the group record and
    ''' the timer for the whole group.
    ''' </summary>
    Public Shared Sub DotMove(ByRef Axis1 As XT_Axis, ByRef Axis2 As XT_Axis, RunNum As UInt16, iDMC As Integer) '点到点
        If PLC.PLCRun = False Then
            Exit Sub
        End If

        ' Nothing is evaluated while any axis in the group is busy. Because of this exit,
        ' Axis1.Busy is always false below, so a line is issued whenever either axis is off its
        ' point. The DotRun check further down is reached only when both positions already match.
        If Axis1.Busy Or Axis2.Busy Then
            Exit Sub
        End If

        ' The group counts as arrived only when both axes report the point. Otherwise the code may
        ' issue or check a move.
        Select Case Axis1.DotFlag(RunNum) And Axis2.DotFlag(RunNum)
            Case True
                Axis1.DotRunReset()
                Axis2.DotRunReset()

                If Axis1.St.IsRunning Then
                    Axis1.St.Stop()
                End If
            Case False
                If (Not (Axis1.DotRun(RunNum)) Or Not (Axis1.Busy)) And (Not (PositionQE(Axis1.Position, Axis1.DotPosition(RunNum))) Or Not (PositionQE(Axis2.Position, Axis2.DotPosition(RunNum)))) Then
                    ' XT_Line2 takes both absolute targets from the point table. It uses Axis1's
                    ' point velocity as the path velocity on controller iDMC.
                    If XT_Line2(Axis1, Axis2, Axis1.DotPosition(RunNum), Axis2.DotPosition(RunNum), Axis1.DotMaxVel(RunNum), iDMC, Posi_Mode.绝对) = True Then
                        Axis1.DotRunReset()
                        Axis2.DotRunReset()
                        ' Row RunNum of Axis1's Vector_AxisList records the participating axis
                        ' numbers, and Vector_Num stores the count minus one, so two axes give 1.
                        Axis1.Vector_AxisList(RunNum, 0) = Axis1.Num
                        Axis1.Vector_AxisList(RunNum, 1) = Axis2.Num
                        Axis1.Vector_Num(RunNum) = 1
                        Axis1.DotRun(RunNum) = True

                        Axis1.St.Stop()
                        Axis1.St.Reset()
                        Axis1.St.Start()
                    End If
                ElseIf Axis1.DotRun(RunNum) Then
                    ' If either axis's controller target differs from its point position, Axis1's
                    ' DotRun is cleared so that the line is not treated as already issued.
                    If Not DecQE(Axis1.DotPosition(RunNum), Axis1.TargetPos) Or Not DecQE(Axis2.DotPosition(RunNum), Axis2.TargetPos) Then             '不满足则设置逻辑到位
                        Axis1.DotRun(RunNum) = False
                    End If
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Three-axis variant of the interpolated move, with the same busy exit and issue rules, using
    ''' XT_Line3.
    ''' </summary>
    Public Shared Sub DotMove(ByRef Axis1 As XT_Axis, ByRef Axis2 As XT_Axis, ByRef Axis3 As XT_Axis, RunNum As UInt16, iDMC As Integer) '点到点
        If PLC.PLCRun = False Then
            Exit Sub
        End If

        If Axis1.Busy Or Axis2.Busy Or Axis3.Busy Then
            Exit Sub
        End If

        ' All three DotFlags must be true; a single axis off its point triggers a new line command
        ' for the whole group.
        Select Case Axis1.DotFlag(RunNum) And Axis2.DotFlag(RunNum) And Axis3.DotFlag(RunNum)
            Case True
                Axis1.DotRunReset()
                Axis2.DotRunReset()
                Axis3.DotRunReset()

                If Axis1.St.IsRunning Then
                    Axis1.St.Stop()
                End If
            Case False
                If (Not (Axis1.DotRun(RunNum)) Or Not (Axis1.Busy)) And (Not (PositionQE(Axis1.Position, Axis1.DotPosition(RunNum))) Or Not (PositionQE(Axis2.Position, Axis2.DotPosition(RunNum))) Or Not (PositionQE(Axis3.Position, Axis3.DotPosition(RunNum)))) Then

                    If XT_Line3(Axis1, Axis2, Axis3, Axis1.DotPosition(RunNum), Axis2.DotPosition(RunNum), Axis3.DotPosition(RunNum), Axis1.DotMaxVel(RunNum), iDMC, Posi_Mode.绝对) = True Then
                        Axis1.DotRunReset()
                        Axis2.DotRunReset()
                        Axis3.DotRunReset()

                        Axis1.Vector_AxisList(RunNum, 0) = Axis1.Num
                        Axis1.Vector_AxisList(RunNum, 1) = Axis2.Num
                        Axis1.Vector_AxisList(RunNum, 2) = Axis3.Num
                        ' Three axes fill entries 0 to 2 of the row and give Vector_Num = 2.
                        Axis1.Vector_Num(RunNum) = 2
                        Axis1.DotRun(RunNum) = True
                        Axis1.St.Stop()
                        Axis1.St.Reset()
                        Axis1.St.Start()
                    End If
                ElseIf Axis1.DotRun(RunNum) Then
                    ' Any one of the three targets differing from its point position clears the
                    ' marker.
                    If Not DecQE(Axis1.DotPosition(RunNum), Axis1.TargetPos) Or Not DecQE(Axis2.DotPosition(RunNum), Axis2.TargetPos) Or Not DecQE(Axis3.DotPosition(RunNum), Axis3.TargetPos) Then             '不满足则设置逻辑到位
                        Axis1.DotRun(RunNum) = False
                    End If
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Four-axis variant using XT_Line4; path velocity, timer and group record again come from
    ''' Axis1 only.
    ''' </summary>
    Public Shared Sub DotMove(ByRef Axis1 As XT_Axis, ByRef Axis2 As XT_Axis, ByRef Axis3 As XT_Axis, ByRef Axis4 As XT_Axis, RunNum As UInt16, iDMC As Integer) '点到点
        If PLC.PLCRun = False Then
            Exit Sub
        End If

        If Axis1.Busy Or Axis2.Busy Or Axis3.Busy Or Axis4.Busy Then
            Exit Sub
        End If

        Select Case Axis1.DotFlag(RunNum) And Axis2.DotFlag(RunNum) And Axis3.DotFlag(RunNum) And Axis4.DotFlag(RunNum)
            Case True
                Axis1.DotRunReset()
                Axis2.DotRunReset()
                Axis3.DotRunReset()
                Axis4.DotRunReset()

                If Axis1.St.IsRunning Then
                    Axis1.St.Stop()
                End If
            Case False
                If (Not (Axis1.DotRun(RunNum)) Or Not (Axis1.Busy)) And (Not (PositionQE(Axis1.Position, Axis1.DotPosition(RunNum))) Or Not (PositionQE(Axis2.Position, Axis2.DotPosition(RunNum))) Or Not (PositionQE(Axis3.Position, Axis3.DotPosition(RunNum))) Or Not (PositionQE(Axis4.Position, Axis4.DotPosition(RunNum)))) Then
                    If XT_Line4(Axis1, Axis2, Axis3, Axis4, Axis1.DotPosition(RunNum), Axis2.DotPosition(RunNum), Axis3.DotPosition(RunNum), Axis4.DotPosition(RunNum), Axis1.DotMaxVel(RunNum), iDMC, Posi_Mode.绝对) = True Then
                        Axis1.DotRunReset()
                        Axis2.DotRunReset()
                        Axis3.DotRunReset()
                        Axis4.DotRunReset()

                        Axis1.Vector_AxisList(RunNum, 0) = Axis1.Num
                        Axis1.Vector_AxisList(RunNum, 1) = Axis2.Num
                        Axis1.Vector_AxisList(RunNum, 2) = Axis3.Num
                        Axis1.Vector_AxisList(RunNum, 3) = Axis4.Num
                        ' Four axes fill entries 0 to 3 and give Vector_Num = 3.
                        Axis1.Vector_Num(RunNum) = 3
                        Axis1.DotRun(RunNum) = True
                        Axis1.St.Stop()
                        Axis1.St.Reset()
                        Axis1.St.Start()
                    End If
                ElseIf Axis1.DotRun(RunNum) Then
                    ' Each of the four controller targets is compared with its point position; one
                    ' mismatch clears DotRun.
                    If Not DecQE(Axis1.DotPosition(RunNum), Axis1.TargetPos) Or Not DecQE(Axis2.DotPosition(RunNum), Axis2.TargetPos) Or Not DecQE(Axis3.DotPosition(RunNum), Axis3.TargetPos) Or Not DecQE(Axis4.DotPosition(RunNum), Axis4.TargetPos) Then              '不满足则设置逻辑到位
                        Axis1.DotRun(RunNum) = False
                    End If
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Five-axis variant using XT_Line5. It returns while any of the five axes is busy.
    ''' </summary>
    Public Shared Sub DotMove(ByRef Axis1 As XT_Axis, ByRef Axis2 As XT_Axis, ByRef Axis3 As XT_Axis, ByRef Axis4 As XT_Axis, ByRef Axis5 As XT_Axis, RunNum As UInt16, iDMC As Integer) '点到点
        If PLC.PLCRun = False Then
            Exit Sub
        End If

        If Axis1.Busy Or Axis2.Busy Or Axis3.Busy Or Axis4.Busy Or Axis5.Busy Then
            Exit Sub
        End If

        Select Case Axis1.DotFlag(RunNum) And Axis2.DotFlag(RunNum) And Axis3.DotFlag(RunNum) And Axis4.DotFlag(RunNum) And Axis5.DotFlag(RunNum)
            Case True
                Axis1.DotRunReset()
                Axis2.DotRunReset()
                Axis3.DotRunReset()
                Axis4.DotRunReset()
                Axis5.DotRunReset()

                If Axis1.St.IsRunning Then
                    Axis1.St.Stop()
                End If
            Case False
                ' Because of the busy exit, this reduces to: issue the line if any of the five
                ' axes is not at its point position.
                If (Not (Axis1.DotRun(RunNum)) Or Not (Axis1.Busy)) And (Not (PositionQE(Axis1.Position, Axis1.DotPosition(RunNum))) Or Not (PositionQE(Axis2.Position, Axis2.DotPosition(RunNum))) Or Not (PositionQE(Axis3.Position, Axis3.DotPosition(RunNum))) Or Not (PositionQE(Axis4.Position, Axis4.DotPosition(RunNum))) Or Not (PositionQE(Axis5.Position, Axis5.DotPosition(RunNum)))) Then
                    If XT_Line5(Axis1, Axis2, Axis3, Axis4, Axis5, Axis1.DotPosition(RunNum), Axis2.DotPosition(RunNum), Axis3.DotPosition(RunNum), Axis4.DotPosition(RunNum), Axis5.DotPosition(RunNum), Axis1.DotMaxVel(RunNum), iDMC, Posi_Mode.绝对) = True Then
                        Axis1.DotRunReset()
                        Axis2.DotRunReset()
                        Axis3.DotRunReset()
                        Axis4.DotRunReset()
                        Axis5.DotRunReset()

                        Axis1.Vector_AxisList(RunNum, 0) = Axis1.Num
                        Axis1.Vector_AxisList(RunNum, 1) = Axis2.Num
                        Axis1.Vector_AxisList(RunNum, 2) = Axis3.Num
                        Axis1.Vector_AxisList(RunNum, 3) = Axis4.Num
                        Axis1.Vector_AxisList(RunNum, 4) = Axis5.Num
                        ' Five axes fill entries 0 to 4 of the row and give Vector_Num = 4.
                        Axis1.Vector_Num(RunNum) = 4
                        Axis1.DotRun(RunNum) = True
                        Axis1.St.Stop()
                        Axis1.St.Reset()
                        Axis1.St.Start()
                    End If
                ElseIf Axis1.DotRun(RunNum) Then
                    ' One mismatch between a controller target and its point position among the
                    ' five axes clears Axis1's DotRun.
                    If Not DecQE(Axis1.DotPosition(RunNum), Axis1.TargetPos) Or Not DecQE(Axis2.DotPosition(RunNum), Axis2.TargetPos) Or Not DecQE(Axis3.DotPosition(RunNum), Axis3.TargetPos) Or Not DecQE(Axis4.DotPosition(RunNum), Axis4.TargetPos) Or Not DecQE(Axis5.DotPosition(RunNum), Axis5.TargetPos) Then             '不满足则设置逻辑到位
                        Axis1.DotRun(RunNum) = False
                    End If
                End If
        End Select
    End Sub
End Class
