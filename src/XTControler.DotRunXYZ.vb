' Each Dot_Run overload, and Dot_Run1, is a non-blocking sequence meant to be called over and
' over. A single call checks its steps, issues the commands for whichever are active, advances
' where the axes report done, and then returns, so one sequence is completed over many calls. The
' steps are held in row PLC.SNum of PLC.Dot_S. Column 0 closes the Z valve or moves Z to a wait
' point, column 1 moves the X/Y/C axes to point RunNum, and column 2 runs the Z drop only when
' Drop is True. PLC.DotBusy is one flag shared by every row, so while any call site's sequence is
' active no other can start. Each call that passes the PLCRun check advances PLC.SNum by one, so a
' call's row depends on its position in the order of calls, and that order must stay the same from
' pass to pass.
Partial Public Class XTControler

    ''' <summary>
    ''' This form takes an X/Y pair and a Cylinder Z. Step 0 sets AxisZ.Valve False and waits for
    ''' AxisZ.Off, and step 2 sets it True and waits for AxisZ.On. RunNum is the point index given
    ''' to both DotMove and DotFlag, and iDMC is used only by the combined X-Y DotMove call.
    ''' </summary>
    Public Shared Sub Dot_Run(ByRef AxisX As XT_Axis, ByRef AxisY As XT_Axis, ByRef AxisZ As Cylinder, Drop As Boolean, RunNum As UInt16, EN As Boolean, Run As Boolean, iDMC As Integer, Optional VectorEN As Boolean = True)
        ' With PLCRun False the call returns before PLC.SNum is advanced, which leaves every row
        ' and DotBusy as they are.
        If PLC.PLCRun = False Then
            Exit Sub
        End If

        ' Disabling clears this row's steps. DotBusy is released only if this row held a step, so
        ' disabling an idle call site never frees an interlock that another row has taken.
        If EN = False Then
            If PLC.Dot_S(PLC.SNum, 0) Or PLC.Dot_S(PLC.SNum, 1) Or PLC.Dot_S(PLC.SNum, 2) Then PLC.DotBusy = False
            PLC.Dot_S(PLC.SNum, 0) = False
            PLC.Dot_S(PLC.SNum, 1) = False
            PLC.Dot_S(PLC.SNum, 2) = False
        End If

        ' A start needs Run and EN, an idle row and a clear DotBusy. Taking DotBusy here blocks
        ' the start of every other row until this sequence ends or is disabled. If Run is still
        ' True after the sequence ends, it starts again on the next call.
        If Run And PLC.Dot_S(PLC.SNum, 0) = False And PLC.Dot_S(PLC.SNum, 1) = False And PLC.Dot_S(PLC.SNum, 2) = False And PLC.DotBusy = False And EN = True Then
            PLC.DotBusy = True
            PLC.Dot_S(PLC.SNum, 0) = True
        End If
        ' The step blocks are separate Ifs rather than ElseIf, so a step set by one block is acted
        ' on by the next block in the same call. For example, if AxisZ.Off is already True when
        ' Run starts, the X/Y move is commanded in that same call.
        If PLC.Dot_S(PLC.SNum, 0) = True And EN = True Then
            ' The valve command is written on every call while step 0 is active, and the step
            ' advances only once the Off feedback confirms it.
            AxisZ.Valve = False
            If AxisZ.Off Then
                PLC.Dot_S(PLC.SNum, 0) = False
                PLC.Dot_S(PLC.SNum, 1) = True
            End If
        End If
        ' DotMove is issued again on each call while step 1 is active. The step ends only when
        ' DotFlag(RunNum) is True on both axes.
        If PLC.Dot_S(PLC.SNum, 1) = True And EN = True Then
            ' VectorEN True, the default, sends X and Y in one DotMove call that also takes iDMC.
            ' False moves each axis with its own call.
            If VectorEN Then
                Call DotMove(AxisX, AxisY, RunNum, iDMC)
            Else
                Call DotMove(AxisX, RunNum)
                Call DotMove(AxisY, RunNum)
            End If
            If AxisX.DotFlag(RunNum) = True And AxisY.DotFlag(RunNum) = True Then
                PLC.Dot_S(PLC.SNum, 1) = False
                ' Without Drop the sequence ends right after the move and releases DotBusy. With
                ' Drop it goes on to step 2.
                If Drop Then
                    PLC.Dot_S(PLC.SNum, 2) = True
                Else
                    PLC.Dot_S(PLC.SNum, 0) = False
                    PLC.Dot_S(PLC.SNum, 1) = False
                    PLC.Dot_S(PLC.SNum, 2) = False
                    PLC.DotBusy = False
                End If
            End If
        End If
        ' Step 2 sets the valve True and holds the sequence until AxisZ.On reports True, then
        ' clears the row and DotBusy.
        If PLC.Dot_S(PLC.SNum, 2) = True And EN = True Then
            AxisZ.Valve = True
            If AxisZ.On = True Then
                PLC.Dot_S(PLC.SNum, 0) = False
                PLC.Dot_S(PLC.SNum, 1) = False
                PLC.Dot_S(PLC.SNum, 2) = False
                PLC.DotBusy = False
            End If
        End If

        ' This is advanced whether EN is True or False, so the next call in the pass uses the next
        ' row.
        PLC.SNum = PLC.SNum + 1
    End Sub
    ''' <summary>
    ''' This form takes X and C with a Cylinder Z. It has no VectorEN or iDMC, so X and C are always
    ''' moved with separate DotMove calls.
    ''' </summary>
    Public Shared Sub Dot_Run(ByRef AxisX As XT_Axis, ByRef AxisC As XT_Axis, ByRef AxisZ As Cylinder, Drop As Boolean, RunNum As UInt16, EN As Boolean, Run As Boolean)
        If PLC.PLCRun = False Then
            Exit Sub
        End If

        If EN = False Then
            If PLC.Dot_S(PLC.SNum, 0) Or PLC.Dot_S(PLC.SNum, 1) Or PLC.Dot_S(PLC.SNum, 2) Then PLC.DotBusy = False
            PLC.Dot_S(PLC.SNum, 0) = False
            PLC.Dot_S(PLC.SNum, 1) = False
            PLC.Dot_S(PLC.SNum, 2) = False
        End If

        If Run And PLC.Dot_S(PLC.SNum, 0) = False And PLC.Dot_S(PLC.SNum, 1) = False And PLC.Dot_S(PLC.SNum, 2) = False And PLC.DotBusy = False And EN = True Then
            PLC.DotBusy = True
            PLC.Dot_S(PLC.SNum, 0) = True
        End If
        If PLC.Dot_S(PLC.SNum, 0) = True And EN = True Then
            AxisZ.Valve = False
            If AxisZ.Off Then
                PLC.Dot_S(PLC.SNum, 0) = False
                PLC.Dot_S(PLC.SNum, 1) = True
            End If
        End If
        If PLC.Dot_S(PLC.SNum, 1) = True And EN = True Then
            Call DotMove(AxisX, RunNum)
            Call DotMove(AxisC, RunNum)
            ' Both X and C must report DotFlag(RunNum) before the step ends. If one never reports,
            ' the row stays in step 1 and DotBusy stays taken until EN goes False.
            If AxisX.DotFlag(RunNum) = True And AxisC.DotFlag(RunNum) = True Then
                PLC.Dot_S(PLC.SNum, 1) = False
                If Drop Then
                    PLC.Dot_S(PLC.SNum, 2) = True
                Else
                    PLC.Dot_S(PLC.SNum, 0) = False
                    PLC.Dot_S(PLC.SNum, 1) = False
                    PLC.Dot_S(PLC.SNum, 2) = False
                    PLC.DotBusy = False
                End If
            End If
        End If
        If PLC.Dot_S(PLC.SNum, 2) = True And EN = True Then
            AxisZ.Valve = True
            If AxisZ.On = True Then
                PLC.Dot_S(PLC.SNum, 0) = False
                PLC.Dot_S(PLC.SNum, 1) = False
                PLC.Dot_S(PLC.SNum, 2) = False
                PLC.DotBusy = False
            End If
        End If

        PLC.SNum = PLC.SNum + 1
    End Sub
    ''' <summary>
    ''' This form takes X, Y and C with a Cylinder Z. It runs the same sequence as the X/Y form,
    ''' with C added to the move step.
    ''' </summary>
    Public Shared Sub Dot_Run(ByRef AxisX As XT_Axis, ByRef AxisY As XT_Axis, ByRef AxisC As XT_Axis, ByRef AxisZ As Cylinder, Drop As Boolean, RunNum As UInt16, EN As Boolean, Run As Boolean, iDMC As Integer, Optional VectorEN As Boolean = True)
        If PLC.PLCRun = False Then
            Exit Sub
        End If

        If EN = False Then
            If PLC.Dot_S(PLC.SNum, 0) Or PLC.Dot_S(PLC.SNum, 1) Or PLC.Dot_S(PLC.SNum, 2) Then PLC.DotBusy = False
            PLC.Dot_S(PLC.SNum, 0) = False
            PLC.Dot_S(PLC.SNum, 1) = False
            PLC.Dot_S(PLC.SNum, 2) = False
        End If

        If Run And PLC.Dot_S(PLC.SNum, 0) = False And PLC.Dot_S(PLC.SNum, 1) = False And PLC.Dot_S(PLC.SNum, 2) = False And PLC.DotBusy = False And EN = True Then
            PLC.DotBusy = True
            PLC.Dot_S(PLC.SNum, 0) = True
        End If
        If PLC.Dot_S(PLC.SNum, 0) = True And EN = True Then
            AxisZ.Valve = False
            If AxisZ.Off Then
                PLC.Dot_S(PLC.SNum, 0) = False
                PLC.Dot_S(PLC.SNum, 1) = True
            End If
        End If
        If PLC.Dot_S(PLC.SNum, 1) = True And EN = True Then
            ' With VectorEN, X and Y go through the combined call with iDMC and C is moved on its
            ' own in the same pass. Without it, all three axes move with separate calls.
            If VectorEN Then
                Call DotMove(AxisX, AxisY, RunNum, iDMC)
                Call DotMove(AxisC, RunNum)
            Else
                Call DotMove(AxisX, RunNum)
                Call DotMove(AxisY, RunNum)
                Call DotMove(AxisC, RunNum)
            End If

            ' All three axes must report DotFlag(RunNum), so a single lagging axis keeps the row
            ' in step 1.
            If AxisX.DotFlag(RunNum) = True And AxisY.DotFlag(RunNum) = True And AxisC.DotFlag(RunNum) = True Then
                PLC.Dot_S(PLC.SNum, 1) = False
                If Drop Then
                    PLC.Dot_S(PLC.SNum, 2) = True
                Else
                    PLC.Dot_S(PLC.SNum, 0) = False
                    PLC.Dot_S(PLC.SNum, 1) = False
                    PLC.Dot_S(PLC.SNum, 2) = False
                    PLC.DotBusy = False
                End If
            End If
        End If
        If PLC.Dot_S(PLC.SNum, 2) = True And EN = True Then
            AxisZ.Valve = True
            If AxisZ.On = True Then
                PLC.Dot_S(PLC.SNum, 0) = False
                PLC.Dot_S(PLC.SNum, 1) = False
                PLC.Dot_S(PLC.SNum, 2) = False
                PLC.DotBusy = False
            End If
        End If

        PLC.SNum = PLC.SNum + 1
    End Sub
    ''' <summary>
    ''' This form takes a servo Z1 and a Cylinder Z2. Step 0 sets Z2.Valve False and also moves Z1
    ''' to point RunNum, while step 2 acts only on the valve of Z2.
    ''' </summary>
    Public Shared Sub Dot_Run(ByRef AxisX As XT_Axis, ByRef AxisY As XT_Axis, ByRef AxisC As XT_Axis, ByRef AxisZ1 As XT_Axis, ByRef AxisZ2 As Cylinder, Drop As Boolean, RunNum As UInt16, EN As Boolean, Run As Boolean, iDMC As Integer, Optional VectorEN As Boolean = True)
        If PLC.PLCRun = False Then
            Exit Sub
        End If

        If EN = False Then
            If PLC.Dot_S(PLC.SNum, 0) Or PLC.Dot_S(PLC.SNum, 1) Or PLC.Dot_S(PLC.SNum, 2) Then PLC.DotBusy = False
            PLC.Dot_S(PLC.SNum, 0) = False
            PLC.Dot_S(PLC.SNum, 1) = False
            PLC.Dot_S(PLC.SNum, 2) = False
        End If

        If Run And PLC.Dot_S(PLC.SNum, 0) = False And PLC.Dot_S(PLC.SNum, 1) = False And PLC.Dot_S(PLC.SNum, 2) = False And PLC.DotBusy = False And EN = True Then
            PLC.DotBusy = True
            PLC.Dot_S(PLC.SNum, 0) = True
        End If
        If PLC.Dot_S(PLC.SNum, 0) = True And EN = True Then
            AxisZ2.Valve = False
            Call DotMove(AxisZ1, RunNum)
            ' Step 0 waits for both conditions together: Z1 reporting DotFlag(RunNum) and Z2.Off.
            ' No later step commands Z1.
            If AxisZ1.DotFlag(RunNum) And AxisZ2.Off Then
                PLC.Dot_S(PLC.SNum, 0) = False
                PLC.Dot_S(PLC.SNum, 1) = True
            End If
        End If
        If PLC.Dot_S(PLC.SNum, 1) = True And EN = True Then
            If VectorEN Then
                Call DotMove(AxisX, AxisY, RunNum, iDMC)
                Call DotMove(AxisC, RunNum)
            Else
                Call DotMove(AxisX, RunNum)
                Call DotMove(AxisY, RunNum)
                Call DotMove(AxisC, RunNum)
            End If

            If AxisX.DotFlag(RunNum) = True And AxisY.DotFlag(RunNum) = True And AxisC.DotFlag(RunNum) = True Then
                PLC.Dot_S(PLC.SNum, 1) = False
                If Drop Then
                    PLC.Dot_S(PLC.SNum, 2) = True
                Else
                    PLC.Dot_S(PLC.SNum, 0) = False
                    PLC.Dot_S(PLC.SNum, 1) = False
                    PLC.Dot_S(PLC.SNum, 2) = False
                    PLC.DotBusy = False
                End If
            End If
        End If
        ' Step 2 uses only the cylinder. With Drop False it is skipped, and Z1 is left where step
        ' 0 sent it.
        If PLC.Dot_S(PLC.SNum, 2) = True And EN = True Then
            AxisZ2.Valve = True
            If AxisZ2.On = True Then
                PLC.Dot_S(PLC.SNum, 0) = False
                PLC.Dot_S(PLC.SNum, 1) = False
                PLC.Dot_S(PLC.SNum, 2) = False
                PLC.DotBusy = False
            End If
        End If

        PLC.SNum = PLC.SNum + 1
    End Sub
    ''' <summary>
    ''' This form takes two servo Z axes. Step 0 sends both to point AxisZ_WaitPos, step 1 moves X
    ''' and Y to RunNum, and step 2 moves the Z axis chosen by AxisZ_Num to RunNum. RunNum therefore
    ''' indexes points on the Z axes as well as on X and Y.
    ''' </summary>
    Public Shared Sub Dot_Run(ByRef AxisX As XT_Axis, ByRef AxisY As XT_Axis, ByRef AxisZ1 As XT_Axis, ByRef AxisZ2 As XT_Axis, AxisZ_Num As UInt16, AxisZ_WaitPos As UInt16, Drop As Boolean, RunNum As UInt16, EN As Boolean, Run As Boolean, iDMC As Integer, Optional VectorEN As Boolean = True)
        If PLC.PLCRun = False Then
            Exit Sub
        End If

        If EN = False Then
            If PLC.Dot_S(PLC.SNum, 0) Or PLC.Dot_S(PLC.SNum, 1) Or PLC.Dot_S(PLC.SNum, 2) Then PLC.DotBusy = False
            PLC.Dot_S(PLC.SNum, 0) = False
            PLC.Dot_S(PLC.SNum, 1) = False
            PLC.Dot_S(PLC.SNum, 2) = False
        End If

        If Run And PLC.Dot_S(PLC.SNum, 0) = False And PLC.Dot_S(PLC.SNum, 1) = False And PLC.Dot_S(PLC.SNum, 2) = False And PLC.DotBusy = False And EN = True Then
            PLC.DotBusy = True
            PLC.Dot_S(PLC.SNum, 0) = True
        End If
        If PLC.Dot_S(PLC.SNum, 0) = True And EN = True Then
            ' Both Z axes must report DotFlag(AxisZ_WaitPos) before X and Y may move, whichever
            ' one AxisZ_Num will use later.
            Call DotMove(AxisZ1, AxisZ_WaitPos)
            Call DotMove(AxisZ2, AxisZ_WaitPos)
            If AxisZ1.DotFlag(AxisZ_WaitPos) = True And AxisZ2.DotFlag(AxisZ_WaitPos) = True Then
                PLC.Dot_S(PLC.SNum, 0) = False
                PLC.Dot_S(PLC.SNum, 1) = True
            End If
        End If
        If PLC.Dot_S(PLC.SNum, 1) = True And EN = True Then
            If VectorEN Then
                Call DotMove(AxisX, AxisY, RunNum, iDMC)
            Else
                Call DotMove(AxisX, RunNum)
                Call DotMove(AxisY, RunNum)
            End If

            If AxisX.DotFlag(RunNum) = True And AxisY.DotFlag(RunNum) = True Then
                PLC.Dot_S(PLC.SNum, 1) = False
                If Drop Then
                    PLC.Dot_S(PLC.SNum, 2) = True
                Else
                    PLC.Dot_S(PLC.SNum, 0) = False
                    PLC.Dot_S(PLC.SNum, 1) = False
                    PLC.Dot_S(PLC.SNum, 2) = False
                    PLC.DotBusy = False
                End If
            End If
        End If
        If PLC.Dot_S(PLC.SNum, 2) = True And EN = True Then
            ' AxisZ_Num 0 moves only Z1 and 1 moves only Z2. Any other value, for example 2, moves
            ' both and waits for both. A Z axis that is not chosen is left where step 0 sent it.
            Select Case AxisZ_Num
                Case 0
                    Call DotMove(AxisZ1, RunNum)
                    If AxisZ1.DotFlag(RunNum) = True Then
                        PLC.Dot_S(PLC.SNum, 0) = False
                        PLC.Dot_S(PLC.SNum, 1) = False
                        PLC.Dot_S(PLC.SNum, 2) = False
                        PLC.DotBusy = False
                    End If
                Case 1
                    Call DotMove(AxisZ2, RunNum)
                    If AxisZ2.DotFlag(RunNum) = True Then
                        PLC.Dot_S(PLC.SNum, 0) = False
                        PLC.Dot_S(PLC.SNum, 1) = False
                        PLC.Dot_S(PLC.SNum, 2) = False
                        PLC.DotBusy = False
                    End If
                Case Else
                    Call DotMove(AxisZ1, RunNum)
                    Call DotMove(AxisZ2, RunNum)
                    If AxisZ1.DotFlag(RunNum) = True And AxisZ2.DotFlag(RunNum) = True Then
                        PLC.Dot_S(PLC.SNum, 0) = False
                        PLC.Dot_S(PLC.SNum, 1) = False
                        PLC.Dot_S(PLC.SNum, 2) = False
                        PLC.DotBusy = False
                    End If
            End Select
        End If

        PLC.SNum = PLC.SNum + 1
    End Sub
    ''' <summary>
    ''' This is like the two-Z form above, but with two X axes. X1 and Y take the combined call, X2
    ''' is moved on its own, and the move step ends only when X1, X2 and Y all report
    ''' DotFlag(RunNum).
    ''' </summary>
    Public Shared Sub Dot_Run(ByRef AxisX1 As XT_Axis, ByRef AxisX2 As XT_Axis, ByRef AxisY As XT_Axis, ByRef AxisZ1 As XT_Axis, ByRef AxisZ2 As XT_Axis, AxisZ_Num As UInt16, AxisZ_WaitPos As UInt16, Drop As Boolean, RunNum As UInt16, EN As Boolean, Run As Boolean, iDMC As Integer, Optional VectorEN As Boolean = True)
        If PLC.PLCRun = False Then
            Exit Sub
        End If

        If EN = False Then
            If PLC.Dot_S(PLC.SNum, 0) Or PLC.Dot_S(PLC.SNum, 1) Or PLC.Dot_S(PLC.SNum, 2) Then PLC.DotBusy = False
            PLC.Dot_S(PLC.SNum, 0) = False
            PLC.Dot_S(PLC.SNum, 1) = False
            PLC.Dot_S(PLC.SNum, 2) = False
        End If

        If Run And PLC.Dot_S(PLC.SNum, 0) = False And PLC.Dot_S(PLC.SNum, 1) = False And PLC.Dot_S(PLC.SNum, 2) = False And PLC.DotBusy = False And EN = True Then
            PLC.DotBusy = True
            PLC.Dot_S(PLC.SNum, 0) = True
        End If
        If PLC.Dot_S(PLC.SNum, 0) = True And EN = True Then
            ' The wait-point check reads DotFlag at index AxisZ_WaitPos, which is a different
            ' point from the RunNum checked in steps 1 and 2.
            Call DotMove(AxisZ1, AxisZ_WaitPos)
            Call DotMove(AxisZ2, AxisZ_WaitPos)
            If AxisZ1.DotFlag(AxisZ_WaitPos) = True And AxisZ2.DotFlag(AxisZ_WaitPos) = True Then
                PLC.Dot_S(PLC.SNum, 0) = False
                PLC.Dot_S(PLC.SNum, 1) = True
            End If
        End If
        If PLC.Dot_S(PLC.SNum, 1) = True And EN = True Then
            If VectorEN Then
                ' X2 gets the same RunNum index as X1 but through a separate call, so it is never
                ' passed with iDMC.
                Call DotMove(AxisX1, AxisY, RunNum, iDMC)
                Call DotMove(AxisX2, RunNum)
            Else
                Call DotMove(AxisX1, RunNum)
                Call DotMove(AxisX2, RunNum)
                Call DotMove(AxisY, RunNum)
            End If

            If AxisX1.DotFlag(RunNum) = True And AxisX2.DotFlag(RunNum) = True And AxisY.DotFlag(RunNum) = True Then
                PLC.Dot_S(PLC.SNum, 1) = False
                ' With Drop False, step 2 is skipped, so neither Z axis is sent to RunNum in this
                ' sequence.
                If Drop Then
                    PLC.Dot_S(PLC.SNum, 2) = True
                Else
                    PLC.Dot_S(PLC.SNum, 0) = False
                    PLC.Dot_S(PLC.SNum, 1) = False
                    PLC.Dot_S(PLC.SNum, 2) = False
                    PLC.DotBusy = False
                End If
            End If
        End If
        If PLC.Dot_S(PLC.SNum, 2) = True And EN = True Then
            ' AxisZ_Num is chosen the same way as above: 0 is Z1, 1 is Z2, and anything else is
            ' both.
            Select Case AxisZ_Num
                Case 0
                    Call DotMove(AxisZ1, RunNum)
                    If AxisZ1.DotFlag(RunNum) = True Then
                        PLC.Dot_S(PLC.SNum, 0) = False
                        PLC.Dot_S(PLC.SNum, 1) = False
                        PLC.Dot_S(PLC.SNum, 2) = False
                        PLC.DotBusy = False
                    End If
                Case 1
                    Call DotMove(AxisZ2, RunNum)
                    If AxisZ2.DotFlag(RunNum) = True Then
                        PLC.Dot_S(PLC.SNum, 0) = False
                        PLC.Dot_S(PLC.SNum, 1) = False
                        PLC.Dot_S(PLC.SNum, 2) = False
                        PLC.DotBusy = False
                    End If
                Case Else
                    Call DotMove(AxisZ1, RunNum)
                    Call DotMove(AxisZ2, RunNum)
                    If AxisZ1.DotFlag(RunNum) = True And AxisZ2.DotFlag(RunNum) = True Then
                        PLC.Dot_S(PLC.SNum, 0) = False
                        PLC.Dot_S(PLC.SNum, 1) = False
                        PLC.Dot_S(PLC.SNum, 2) = False
                        PLC.DotBusy = False
                    End If
            End Select
        End If

        PLC.SNum = PLC.SNum + 1
    End Sub
    ''' <summary>
    ''' This is the two-X form with a single servo Z. It waits for Z at AxisZ_WaitPos, moves X1, X2
    ''' and Y to RunNum, and then, with Drop, moves Z to RunNum. Its parameter types match the
    ''' Dot_Run overload below exactly, so it could not share the Dot_Run name.
    ''' </summary>
    Public Shared Sub Dot_Run1(ByRef AxisX1 As XT_Axis, ByRef AxisX2 As XT_Axis, ByRef AxisY As XT_Axis, ByRef AxisZ As XT_Axis, AxisZ_WaitPos As UInt16, Drop As Boolean, RunNum As UInt16, EN As Boolean, Run As Boolean, iDMC As Integer, Optional VectorEN As Boolean = True)
        If PLC.PLCRun = False Then
            Exit Sub
        End If

        If EN = False Then
            If PLC.Dot_S(PLC.SNum, 0) Or PLC.Dot_S(PLC.SNum, 1) Or PLC.Dot_S(PLC.SNum, 2) Then PLC.DotBusy = False
            PLC.Dot_S(PLC.SNum, 0) = False
            PLC.Dot_S(PLC.SNum, 1) = False
            PLC.Dot_S(PLC.SNum, 2) = False
        End If

        If Run And PLC.Dot_S(PLC.SNum, 0) = False And PLC.Dot_S(PLC.SNum, 1) = False And PLC.Dot_S(PLC.SNum, 2) = False And PLC.DotBusy = False And EN = True Then
            PLC.DotBusy = True
            PLC.Dot_S(PLC.SNum, 0) = True
        End If
        If PLC.Dot_S(PLC.SNum, 0) = True And EN = True Then
            ' Z is sent to AxisZ_WaitPos again on every call in step 0. X and Y are not commanded
            ' until Z reports DotFlag for that point.
            Call DotMove(AxisZ, AxisZ_WaitPos)

            If AxisZ.DotFlag(AxisZ_WaitPos) = True Then
                PLC.Dot_S(PLC.SNum, 0) = False
                PLC.Dot_S(PLC.SNum, 1) = True
            End If
        End If
        If PLC.Dot_S(PLC.SNum, 1) = True And EN = True Then
            If VectorEN Then
                Call DotMove(AxisX1, AxisY, RunNum, iDMC)
                Call DotMove(AxisX2, RunNum)
            Else
                Call DotMove(AxisX1, RunNum)
                Call DotMove(AxisX2, RunNum)
                Call DotMove(AxisY, RunNum)
            End If

            If AxisX1.DotFlag(RunNum) = True And AxisX2.DotFlag(RunNum) = True And AxisY.DotFlag(RunNum) = True Then
                PLC.Dot_S(PLC.SNum, 1) = False
                If Drop Then
                    PLC.Dot_S(PLC.SNum, 2) = True
                Else
                    PLC.Dot_S(PLC.SNum, 0) = False
                    PLC.Dot_S(PLC.SNum, 1) = False
                    PLC.Dot_S(PLC.SNum, 2) = False
                    PLC.DotBusy = False
                End If
            End If
        End If
        ' Step 2 sends the same Z axis on to RunNum, and the sequence ends when its
        ' DotFlag(RunNum) is True.
        If PLC.Dot_S(PLC.SNum, 2) = True And EN = True Then
            Call DotMove(AxisZ, RunNum)

            If AxisZ.DotFlag(RunNum) = True Then
                PLC.Dot_S(PLC.SNum, 0) = False
                PLC.Dot_S(PLC.SNum, 1) = False
                PLC.Dot_S(PLC.SNum, 2) = False
                PLC.DotBusy = False
            End If
        End If

        PLC.SNum = PLC.SNum + 1
    End Sub

    ''' <summary>
    ''' This form takes X, Y and C with a single servo Z. Z goes to AxisZ_WaitPos first, then X, Y
    ''' and C move to RunNum, and Drop sends Z to RunNum. All four axes have the same type, so an
    ''' argument order such as Z and C swapped still compiles.
    ''' </summary>
    Public Shared Sub Dot_Run(ByRef AxisX As XT_Axis, ByRef AxisY As XT_Axis, ByRef AxisZ As XT_Axis, ByRef AxisC As XT_Axis, AxisZ_WaitPos As UInt16, Drop As Boolean, RunNum As UInt16, EN As Boolean, Run As Boolean, iDMC As Integer, Optional VectorEN As Boolean = True)
        If PLC.PLCRun = False Then
            Exit Sub
        End If

        If EN = False Then
            If PLC.Dot_S(PLC.SNum, 0) Or PLC.Dot_S(PLC.SNum, 1) Or PLC.Dot_S(PLC.SNum, 2) Then PLC.DotBusy = False
            PLC.Dot_S(PLC.SNum, 0) = False
            PLC.Dot_S(PLC.SNum, 1) = False
            PLC.Dot_S(PLC.SNum, 2) = False
        End If

        If Run And PLC.Dot_S(PLC.SNum, 0) = False And PLC.Dot_S(PLC.SNum, 1) = False And PLC.Dot_S(PLC.SNum, 2) = False And PLC.DotBusy = False And EN = True Then
            PLC.DotBusy = True
            PLC.Dot_S(PLC.SNum, 0) = True
        End If
        If PLC.Dot_S(PLC.SNum, 0) = True And EN = True Then
            Call DotMove(AxisZ, AxisZ_WaitPos)

            If AxisZ.DotFlag(AxisZ_WaitPos) = True Then
                PLC.Dot_S(PLC.SNum, 0) = False
                PLC.Dot_S(PLC.SNum, 1) = True
            End If
        End If
        If PLC.Dot_S(PLC.SNum, 1) = True And EN = True Then
            ' C is moved by its own DotMove whether or not VectorEN is set. Only X and Y switch
            ' between the combined call and separate calls.
            If VectorEN Then
                Call DotMove(AxisX, AxisY, RunNum, iDMC)
                Call DotMove(AxisC, RunNum)
            Else
                Call DotMove(AxisX, RunNum)
                Call DotMove(AxisY, RunNum)
                Call DotMove(AxisC, RunNum)
            End If

            If AxisX.DotFlag(RunNum) = True And AxisY.DotFlag(RunNum) = True And AxisC.DotFlag(RunNum) = True Then
                PLC.Dot_S(PLC.SNum, 1) = False
                If Drop Then
                    PLC.Dot_S(PLC.SNum, 2) = True
                Else
                    PLC.Dot_S(PLC.SNum, 0) = False
                    PLC.Dot_S(PLC.SNum, 1) = False
                    PLC.Dot_S(PLC.SNum, 2) = False
                    PLC.DotBusy = False
                End If
            End If
        End If
        If PLC.Dot_S(PLC.SNum, 2) = True And EN = True Then
            Call DotMove(AxisZ, RunNum)

            If AxisZ.DotFlag(RunNum) = True Then
                PLC.Dot_S(PLC.SNum, 0) = False
                PLC.Dot_S(PLC.SNum, 1) = False
                PLC.Dot_S(PLC.SNum, 2) = False
                PLC.DotBusy = False
            End If
        End If

        PLC.SNum = PLC.SNum + 1
    End Sub

    ''' <summary>
    ''' This form adds a second Y axis. Axis1X, Axis1Y, Axis2Y and AxisC all move to the same RunNum
    ''' in step 1, while only Axis1Z is used for the wait point and the drop.
    ''' </summary>
    Public Shared Sub Dot_Run(ByRef Axis1X As XT_Axis, ByRef Axis1Y As XT_Axis, ByRef Axis1Z As XT_Axis, ByRef Axis2Y As XT_Axis, ByRef AxisC As XT_Axis, AxisZ_WaitPos As UInt16, Drop As Boolean, RunNum As UInt16, EN As Boolean, Run As Boolean, iDMC As Integer, Optional VectorEN As Boolean = True)
        If PLC.PLCRun = False Then
            Exit Sub
        End If

        If EN = False Then
            If PLC.Dot_S(PLC.SNum, 0) Or PLC.Dot_S(PLC.SNum, 1) Or PLC.Dot_S(PLC.SNum, 2) Then PLC.DotBusy = False
            PLC.Dot_S(PLC.SNum, 0) = False
            PLC.Dot_S(PLC.SNum, 1) = False
            PLC.Dot_S(PLC.SNum, 2) = False
        End If

        If Run And PLC.Dot_S(PLC.SNum, 0) = False And PLC.Dot_S(PLC.SNum, 1) = False And PLC.Dot_S(PLC.SNum, 2) = False And PLC.DotBusy = False And EN = True Then
            PLC.DotBusy = True
            PLC.Dot_S(PLC.SNum, 0) = True
        End If
        If PLC.Dot_S(PLC.SNum, 0) = True And EN = True Then
            Call DotMove(Axis1Z, AxisZ_WaitPos)

            If Axis1Z.DotFlag(AxisZ_WaitPos) = True Then
                PLC.Dot_S(PLC.SNum, 0) = False
                PLC.Dot_S(PLC.SNum, 1) = True
            End If
        End If
        If PLC.Dot_S(PLC.SNum, 1) = True And EN = True Then
            If VectorEN Then
                ' Only Axis1X and Axis1Y go through the combined call, and Axis2Y and AxisC get
                ' separate calls. With VectorEN False, four separate calls are issued.
                Call DotMove(Axis1X, Axis1Y, RunNum, iDMC)
                Call DotMove(Axis2Y, RunNum)
                Call DotMove(AxisC, RunNum)
            Else
                Call DotMove(Axis1X, RunNum)
                Call DotMove(Axis1Y, RunNum)
                Call DotMove(Axis2Y, RunNum)
                Call DotMove(AxisC, RunNum)
            End If

            ' The move step needs DotFlag(RunNum) from all four axes, so an axis that never
            ' reports arrival holds the sequence in step 1 until EN goes False.
            If Axis1X.DotFlag(RunNum) = True And Axis1Y.DotFlag(RunNum) = True And Axis2Y.DotFlag(RunNum) = True And AxisC.DotFlag(RunNum) = True Then
                PLC.Dot_S(PLC.SNum, 1) = False
                If Drop Then
                    PLC.Dot_S(PLC.SNum, 2) = True
                Else
                    PLC.Dot_S(PLC.SNum, 0) = False
                    PLC.Dot_S(PLC.SNum, 1) = False
                    PLC.Dot_S(PLC.SNum, 2) = False
                    PLC.DotBusy = False
                End If
            End If
        End If
        ' With Drop, Axis1Z moves from AxisZ_WaitPos to RunNum, and the row and DotBusy are
        ' cleared once it reports DotFlag(RunNum).
        If PLC.Dot_S(PLC.SNum, 2) = True And EN = True Then
            Call DotMove(Axis1Z, RunNum)

            If Axis1Z.DotFlag(RunNum) = True Then
                PLC.Dot_S(PLC.SNum, 0) = False
                PLC.Dot_S(PLC.SNum, 1) = False
                PLC.Dot_S(PLC.SNum, 2) = False
                PLC.DotBusy = False
            End If
        End If

        ' As in every overload, the row counter advances even when EN is False, which keeps later
        ' call sites on their own rows.
        PLC.SNum = PLC.SNum + 1
    End Sub

End Class
