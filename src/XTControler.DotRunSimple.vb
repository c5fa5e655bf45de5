' Runs motion step sequences that are meant to be called once per controller scan. Each Dot_PRun
' or Dot_Run call advances a small state machine kept in row PLC.SNum of PLC.Dot_S, using flags 0,
' 1 and 2, then increments SNum so the next call in the scan uses the next row. Dot_PRun drives
' four to eight axes together to point RunNum. The Dot_Run variants first clear a Z cylinder or Z
' axis, then move, then optionally set the Z side again. PLC.DotBusy is a shared lock that lets
' only one unlinked sequence start at a time, and every call does nothing while PLC.PLCRun is
' false.
Imports DSComm
Imports TrajectoryAlgorithms
Imports Microsoft.Win32
Imports System.Runtime.Serialization.Formatters.Binary


Partial Public Class XTControler

    ''' <summary>
    ''' Moves four axes together to point RunNum using only step flag 0 of its row. It calls DotMove
    ''' on every axis each scan until all four DotFlag(RunNum) read true.
    ''' </summary>
    Public Shared Sub Dot_PRun(ByRef Axis1 As XT_Axis, ByRef Axis2 As XT_Axis, ByRef Axis3 As XT_Axis, ByRef Axis4 As XT_Axis, ByVal RunNum As UShort, ByVal EN As Boolean, ByVal Run As Boolean, Optional ByVal Link As Boolean = False)
        ' Returns before SNum is incremented. This keeps row numbering consistent only because
        ' every call in the scan returns at the same point.
        If Not PLC.PLCRun Then Exit Sub
        ' Dropping EN clears this row's step flags and frees DotBusy if an unlinked step held it.
        If Not EN Then
            ' A linked row never takes DotBusy, so dropping EN on a linked row leaves the lock to
            ' whichever sequence owns it.
            If Not Link And (PLC.Dot_S(PLC.SNum, 0) Or PLC.Dot_S(PLC.SNum, 1) Or PLC.Dot_S(PLC.SNum, 2)) Then PLC.DotBusy = False
            PLC.Dot_S(PLC.SNum, 0) = False
            PLC.Dot_S(PLC.SNum, 1) = False
            PLC.Dot_S(PLC.SNum, 2) = False
        End If
        ' In linked mode this row runs alongside a sequence that already holds DotBusy. It neither
        ' takes nor releases the lock.
        If Link Then
            ' The start condition needs DotBusy already true. A linked row started while no
            ' sequence holds the lock waits until one does. Run is sampled only on this scan, and
            ' all three flags must be clear.
            If Run And PLC.DotBusy And EN And Not PLC.Dot_S(PLC.SNum, 0) And Not PLC.Dot_S(PLC.SNum, 1) And Not PLC.Dot_S(PLC.SNum, 2) Then
                PLC.Dot_S(PLC.SNum, 0) = True
            End If

            ' Once flag 0 is set, it stays set across scans even if Run drops. Only EN going false
            ' or all axes reporting DotFlag ends it.
            If PLC.Dot_S(PLC.SNum, 0) And EN Then
                DotMove(Axis1, RunNum)
                DotMove(Axis2, RunNum)
                DotMove(Axis3, RunNum)
                DotMove(Axis4, RunNum)
                ' Plain And evaluates every DotFlag. The step ends only on a scan where all four
                ' axes report done together.
                If Axis1.DotFlag(RunNum) And Axis2.DotFlag(RunNum) And Axis3.DotFlag(RunNum) And Axis4.DotFlag(RunNum) Then
                    ' Only the row's flag is cleared here. DotBusy stays with its owner.
                    PLC.Dot_S(PLC.SNum, 0) = False
                End If
            End If

        Else
            ' Unlinked start takes the lock. While another sequence holds DotBusy, this row does
            ' not start even with Run true, and starts on the first scan after the lock is freed
            ' if Run is still true then.
            If Run And Not PLC.DotBusy And EN And Not PLC.Dot_S(PLC.SNum, 0) And Not PLC.Dot_S(PLC.SNum, 1) And Not PLC.Dot_S(PLC.SNum, 2) Then
                PLC.DotBusy = True
                PLC.Dot_S(PLC.SNum, 0) = True
            End If

            ' DotMove runs on the same scan the step was set, so motion begins immediately after
            ' start.
            If PLC.Dot_S(PLC.SNum, 0) And EN Then
                DotMove(Axis1, RunNum)
                DotMove(Axis2, RunNum)
                DotMove(Axis3, RunNum)
                DotMove(Axis4, RunNum)
                If Axis1.DotFlag(RunNum) And Axis2.DotFlag(RunNum) And Axis3.DotFlag(RunNum) And Axis4.DotFlag(RunNum) Then
                    PLC.Dot_S(PLC.SNum, 0) = False
                    ' Freeing the lock together with flag 0 means Run still held true restarts the
                    ' sequence on the next scan, since nothing latches completion.
                    PLC.DotBusy = False
                End If
            End If
        End If
        ' Each call owns one Dot_S row by its position in the scan. The first call uses the
        ' starting SNum, the next uses SNum+1, and so on. Skipping a call on some scans shifts the
        ' later calls onto rows holding other sequences' flags.
        PLC.SNum += 1
    End Sub

    ''' <summary>
    ''' Same start, lock and completion rules as the four-axis form, with a fifth axis included in
    ''' both the DotMove calls and the completion test.
    ''' </summary>
    Public Shared Sub Dot_PRun(ByRef Axis1 As XT_Axis, ByRef Axis2 As XT_Axis, ByRef Axis3 As XT_Axis, ByRef Axis4 As XT_Axis, ByRef Axis5 As XT_Axis, ByVal RunNum As UShort, ByVal EN As Boolean, ByVal Run As Boolean, Optional ByVal Link As Boolean = False)
        If Not PLC.PLCRun Then Exit Sub
        If Not EN Then
            ' Only an unlinked row releases DotBusy when EN drops.
            If Not Link And (PLC.Dot_S(PLC.SNum, 0) Or PLC.Dot_S(PLC.SNum, 1) Or PLC.Dot_S(PLC.SNum, 2)) Then PLC.DotBusy = False
            PLC.Dot_S(PLC.SNum, 0) = False
            PLC.Dot_S(PLC.SNum, 1) = False
            PLC.Dot_S(PLC.SNum, 2) = False
        End If
        If Link Then
            If Run And PLC.DotBusy And EN And Not PLC.Dot_S(PLC.SNum, 0) And Not PLC.Dot_S(PLC.SNum, 1) And Not PLC.Dot_S(PLC.SNum, 2) Then
                PLC.Dot_S(PLC.SNum, 0) = True
            End If

            If PLC.Dot_S(PLC.SNum, 0) And EN Then
                DotMove(Axis1, RunNum)
                DotMove(Axis2, RunNum)
                DotMove(Axis3, RunNum)
                DotMove(Axis4, RunNum)
                DotMove(Axis5, RunNum)
                ' Completes only when all five axes report DotFlag(RunNum) on the same scan.
                If Axis1.DotFlag(RunNum) And Axis2.DotFlag(RunNum) And Axis3.DotFlag(RunNum) And Axis4.DotFlag(RunNum) And Axis5.DotFlag(RunNum) Then
                    PLC.Dot_S(PLC.SNum, 0) = False
                End If
            End If
        Else
            If Run And Not PLC.DotBusy And EN And Not PLC.Dot_S(PLC.SNum, 0) And Not PLC.Dot_S(PLC.SNum, 1) And Not PLC.Dot_S(PLC.SNum, 2) Then
                PLC.DotBusy = True
                PLC.Dot_S(PLC.SNum, 0) = True
            End If

            If PLC.Dot_S(PLC.SNum, 0) And EN Then
                DotMove(Axis1, RunNum)
                DotMove(Axis2, RunNum)
                DotMove(Axis3, RunNum)
                DotMove(Axis4, RunNum)
                DotMove(Axis5, RunNum)
                If Axis1.DotFlag(RunNum) And Axis2.DotFlag(RunNum) And Axis3.DotFlag(RunNum) And Axis4.DotFlag(RunNum) And Axis5.DotFlag(RunNum) Then
                    PLC.Dot_S(PLC.SNum, 0) = False
                    PLC.DotBusy = False
                End If
            End If
        End If
        PLC.SNum += 1
    End Sub

    ''' <summary>
    ''' Six-axis form of the same grouped move. All six axes must report DotFlag(RunNum) before flag
    ''' 0 clears.
    ''' </summary>
    Public Shared Sub Dot_PRun(ByRef Axis1 As XT_Axis, ByRef Axis2 As XT_Axis, ByRef Axis3 As XT_Axis, ByRef Axis4 As XT_Axis, ByRef Axis5 As XT_Axis, ByRef Axis6 As XT_Axis, ByVal RunNum As UShort, ByVal EN As Boolean, ByVal Run As Boolean, Optional ByVal Link As Boolean = False)
        If Not PLC.PLCRun Then Exit Sub
        If Not EN Then
            If Not Link And (PLC.Dot_S(PLC.SNum, 0) Or PLC.Dot_S(PLC.SNum, 1) Or PLC.Dot_S(PLC.SNum, 2)) Then PLC.DotBusy = False
            PLC.Dot_S(PLC.SNum, 0) = False
            PLC.Dot_S(PLC.SNum, 1) = False
            PLC.Dot_S(PLC.SNum, 2) = False
        End If
        If Link Then
            If Run And PLC.DotBusy And EN And Not PLC.Dot_S(PLC.SNum, 0) And Not PLC.Dot_S(PLC.SNum, 1) And Not PLC.Dot_S(PLC.SNum, 2) Then
                PLC.Dot_S(PLC.SNum, 0) = True
            End If

            If PLC.Dot_S(PLC.SNum, 0) And EN Then
                DotMove(Axis1, RunNum)
                DotMove(Axis2, RunNum)
                DotMove(Axis3, RunNum)
                DotMove(Axis4, RunNum)
                DotMove(Axis5, RunNum)
                DotMove(Axis6, RunNum)
                If Axis1.DotFlag(RunNum) And Axis2.DotFlag(RunNum) And Axis3.DotFlag(RunNum) And Axis4.DotFlag(RunNum) And Axis5.DotFlag(RunNum) And Axis6.DotFlag(RunNum) Then
                    PLC.Dot_S(PLC.SNum, 0) = False
                End If
            End If
        Else
            ' Unlinked start needs DotBusy free and the row idle.
            If Run And Not PLC.DotBusy And EN And Not PLC.Dot_S(PLC.SNum, 0) And Not PLC.Dot_S(PLC.SNum, 1) And Not PLC.Dot_S(PLC.SNum, 2) Then
                PLC.DotBusy = True
                PLC.Dot_S(PLC.SNum, 0) = True
            End If

            If PLC.Dot_S(PLC.SNum, 0) And EN Then
                DotMove(Axis1, RunNum)
                DotMove(Axis2, RunNum)
                DotMove(Axis3, RunNum)
                DotMove(Axis4, RunNum)
                DotMove(Axis5, RunNum)
                DotMove(Axis6, RunNum)
                If Axis1.DotFlag(RunNum) And Axis2.DotFlag(RunNum) And Axis3.DotFlag(RunNum) And Axis4.DotFlag(RunNum) And Axis5.DotFlag(RunNum) And Axis6.DotFlag(RunNum) Then
                    PLC.Dot_S(PLC.SNum, 0) = False
                    PLC.DotBusy = False
                End If
            End If
        End If
        ' Advance to the next row for the next call in this scan.
        PLC.SNum += 1
    End Sub

    ''' <summary>
    ''' Seven-axis form of the grouped move, with identical linked and unlinked behaviour.
    ''' </summary>
    Public Shared Sub Dot_PRun(ByRef Axis1 As XT_Axis, ByRef Axis2 As XT_Axis, ByRef Axis3 As XT_Axis, ByRef Axis4 As XT_Axis, ByRef Axis5 As XT_Axis, ByRef Axis6 As XT_Axis, ByRef Axis7 As XT_Axis, ByVal RunNum As UShort, ByVal EN As Boolean, ByVal Run As Boolean, Optional ByVal Link As Boolean = False)
        If Not PLC.PLCRun Then Exit Sub
        If Not EN Then
            If Not Link And (PLC.Dot_S(PLC.SNum, 0) Or PLC.Dot_S(PLC.SNum, 1) Or PLC.Dot_S(PLC.SNum, 2)) Then PLC.DotBusy = False
            PLC.Dot_S(PLC.SNum, 0) = False
            PLC.Dot_S(PLC.SNum, 1) = False
            PLC.Dot_S(PLC.SNum, 2) = False
        End If
        If Link Then
            If Run And PLC.DotBusy And EN And Not PLC.Dot_S(PLC.SNum, 0) And Not PLC.Dot_S(PLC.SNum, 1) And Not PLC.Dot_S(PLC.SNum, 2) Then
                PLC.Dot_S(PLC.SNum, 0) = True
            End If

            If PLC.Dot_S(PLC.SNum, 0) And EN Then
                DotMove(Axis1, RunNum)
                DotMove(Axis2, RunNum)
                DotMove(Axis3, RunNum)
                DotMove(Axis4, RunNum)
                DotMove(Axis5, RunNum)
                DotMove(Axis6, RunNum)
                DotMove(Axis7, RunNum)
                If Axis1.DotFlag(RunNum) And Axis2.DotFlag(RunNum) And Axis3.DotFlag(RunNum) And Axis4.DotFlag(RunNum) And Axis5.DotFlag(RunNum) And Axis6.DotFlag(RunNum) And Axis7.DotFlag(RunNum) Then
                    PLC.Dot_S(PLC.SNum, 0) = False
                End If
            End If
        Else
            ' Lock and flag 0 are set together, so another unlinked sequence later in the same
            ' scan sees DotBusy true and waits.
            If Run And Not PLC.DotBusy And EN And Not PLC.Dot_S(PLC.SNum, 0) And Not PLC.Dot_S(PLC.SNum, 1) And Not PLC.Dot_S(PLC.SNum, 2) Then
                PLC.DotBusy = True
                PLC.Dot_S(PLC.SNum, 0) = True
            End If

            If PLC.Dot_S(PLC.SNum, 0) And EN Then
                DotMove(Axis1, RunNum)
                DotMove(Axis2, RunNum)
                DotMove(Axis3, RunNum)
                DotMove(Axis4, RunNum)
                DotMove(Axis5, RunNum)
                DotMove(Axis6, RunNum)
                DotMove(Axis7, RunNum)
                If Axis1.DotFlag(RunNum) And Axis2.DotFlag(RunNum) And Axis3.DotFlag(RunNum) And Axis4.DotFlag(RunNum) And Axis5.DotFlag(RunNum) And Axis6.DotFlag(RunNum) And Axis7.DotFlag(RunNum) Then
                    PLC.Dot_S(PLC.SNum, 0) = False
                    PLC.DotBusy = False
                End If
            End If
        End If
        PLC.SNum += 1
    End Sub

    ''' <summary>
    ''' Eight-axis form of the grouped move. Every axis is commanded each scan until all eight
    ''' report DotFlag(RunNum).
    ''' </summary>
    Public Shared Sub Dot_PRun(ByRef Axis1 As XT_Axis, ByRef Axis2 As XT_Axis, ByRef Axis3 As XT_Axis, ByRef Axis4 As XT_Axis, ByRef Axis5 As XT_Axis, ByRef Axis6 As XT_Axis, ByRef Axis7 As XT_Axis, ByRef Axis8 As XT_Axis, ByVal RunNum As UShort, ByVal EN As Boolean, ByVal Run As Boolean, Optional ByVal Link As Boolean = False)
        If Not PLC.PLCRun Then Exit Sub
        If Not EN Then
            If Not Link And (PLC.Dot_S(PLC.SNum, 0) Or PLC.Dot_S(PLC.SNum, 1) Or PLC.Dot_S(PLC.SNum, 2)) Then PLC.DotBusy = False
            PLC.Dot_S(PLC.SNum, 0) = False
            PLC.Dot_S(PLC.SNum, 1) = False
            PLC.Dot_S(PLC.SNum, 2) = False
        End If
        If Link Then
            If Run And PLC.DotBusy And EN And Not PLC.Dot_S(PLC.SNum, 0) And Not PLC.Dot_S(PLC.SNum, 1) And Not PLC.Dot_S(PLC.SNum, 2) Then
                PLC.Dot_S(PLC.SNum, 0) = True
            End If

            If PLC.Dot_S(PLC.SNum, 0) And EN Then
                DotMove(Axis1, RunNum)
                DotMove(Axis2, RunNum)
                DotMove(Axis3, RunNum)
                DotMove(Axis4, RunNum)
                DotMove(Axis5, RunNum)
                DotMove(Axis6, RunNum)
                DotMove(Axis7, RunNum)
                DotMove(Axis8, RunNum)
                If Axis1.DotFlag(RunNum) And Axis2.DotFlag(RunNum) And Axis3.DotFlag(RunNum) And Axis4.DotFlag(RunNum) And Axis5.DotFlag(RunNum) And Axis6.DotFlag(RunNum) And Axis7.DotFlag(RunNum) And Axis8.DotFlag(RunNum) Then
                    PLC.Dot_S(PLC.SNum, 0) = False
                End If
            End If
        Else
            If Run And Not PLC.DotBusy And EN And Not PLC.Dot_S(PLC.SNum, 0) And Not PLC.Dot_S(PLC.SNum, 1) And Not PLC.Dot_S(PLC.SNum, 2) Then
                PLC.DotBusy = True
                PLC.Dot_S(PLC.SNum, 0) = True
            End If

            If PLC.Dot_S(PLC.SNum, 0) And EN Then
                DotMove(Axis1, RunNum)
                DotMove(Axis2, RunNum)
                DotMove(Axis3, RunNum)
                DotMove(Axis4, RunNum)
                DotMove(Axis5, RunNum)
                DotMove(Axis6, RunNum)
                DotMove(Axis7, RunNum)
                DotMove(Axis8, RunNum)
                If Axis1.DotFlag(RunNum) And Axis2.DotFlag(RunNum) And Axis3.DotFlag(RunNum) And Axis4.DotFlag(RunNum) And Axis5.DotFlag(RunNum) And Axis6.DotFlag(RunNum) And Axis7.DotFlag(RunNum) And Axis8.DotFlag(RunNum) Then
                    PLC.Dot_S(PLC.SNum, 0) = False
                    ' The lock is released only when all eight axes finish, or when EN drops.
                    PLC.DotBusy = False
                End If
            End If
        End If
        ' One row per call, as in the other overloads.
        PLC.SNum += 1
    End Sub


    ''' <summary>
    ''' Three-step sequence. Step 0 turns the cylinder valve off until AxisZ.Off reads true. Step 1
    ''' moves Axis to point RunNum. Step 2, only when Drop is set, turns the valve on until AxisZ.On
    ''' reads true. This form has no Link mode, so it always takes and frees DotBusy.
    ''' </summary>
    Public Shared Sub Dot_Run(ByRef Axis As XT_Axis, ByRef AxisZ As Cylinder, ByVal Drop As Boolean, ByVal RunNum As UShort, ByVal EN As Boolean, ByVal Run As Boolean)
        If Not PLC.PLCRun Then Exit Sub
        If Not EN Then
            ' Any active step means this row held DotBusy, so disabling it releases the lock.
            If PLC.Dot_S(PLC.SNum, 0) Or PLC.Dot_S(PLC.SNum, 1) Or PLC.Dot_S(PLC.SNum, 2) Then PLC.DotBusy = False
            PLC.Dot_S(PLC.SNum, 0) = False
            PLC.Dot_S(PLC.SNum, 1) = False
            PLC.Dot_S(PLC.SNum, 2) = False
        End If
        ' Starts only with Run true, the lock free, EN set and the row idle.
        If Run And Not PLC.DotBusy And Not PLC.Dot_S(PLC.SNum, 0) And Not PLC.Dot_S(PLC.SNum, 1) And Not PLC.Dot_S(PLC.SNum, 2) And EN Then
            PLC.DotBusy = True
            PLC.Dot_S(PLC.SNum, 0) = True
        End If
        If PLC.Dot_S(PLC.SNum, 0) And EN Then
            ' The valve is written every scan while step 0 is active. If AxisZ.Off already reads
            ' true on the starting scan, step 1 is set and its block below runs in the same call,
            ' so the move begins on that scan.
            AxisZ.Valve = False
            If AxisZ.Off Then
                PLC.Dot_S(PLC.SNum, 0) = False
                PLC.Dot_S(PLC.SNum, 1) = True
            End If
        End If
        ' Steps are checked in order 0, 1, 2 within one call. A transition can therefore carry
        ' straight into the next step's block on the same scan.
        If PLC.Dot_S(PLC.SNum, 1) And EN Then
            DotMove(Axis, RunNum)
            If Axis.DotFlag(RunNum) Then
                PLC.Dot_S(PLC.SNum, 1) = False
                ' Drop is read only at the moment the move finishes. With Drop false the sequence
                ' ends here and the valve is left off.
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
        ' Keeps commanding the valve on until AxisZ.On confirms. Then all flags clear and the lock
        ' is released.
        If PLC.Dot_S(PLC.SNum, 2) And EN Then
            AxisZ.Valve = True
            If AxisZ.On Then
                PLC.Dot_S(PLC.SNum, 0) = False
                PLC.Dot_S(PLC.SNum, 1) = False
                PLC.Dot_S(PLC.SNum, 2) = False
                PLC.DotBusy = False
            End If
        End If
        ' This row is done for the scan, so the next call gets the next row.
        PLC.SNum += 1
    End Sub

    ''' <summary>
    ''' Same three steps with two cylinders. Step 0 turns both valves off and waits for both Off
    ''' signals. After the move, DropNum 0 or 1 picks which single cylinder is turned on.
    ''' </summary>
    Public Shared Sub Dot_Run(ByRef Axis As XT_Axis, ByRef AxisZ1 As Cylinder, ByRef AxisZ2 As Cylinder, ByVal DropNum As Integer, ByVal Drop As Boolean, ByVal RunNum As UShort, ByVal EN As Boolean, ByVal Run As Boolean)
        If Not PLC.PLCRun Then Exit Sub
        If Not EN Then
            If PLC.Dot_S(PLC.SNum, 0) Or PLC.Dot_S(PLC.SNum, 1) Or PLC.Dot_S(PLC.SNum, 2) Then PLC.DotBusy = False
            PLC.Dot_S(PLC.SNum, 0) = False
            PLC.Dot_S(PLC.SNum, 1) = False
            PLC.Dot_S(PLC.SNum, 2) = False
        End If
        If Run And Not PLC.DotBusy And Not PLC.Dot_S(PLC.SNum, 0) And Not PLC.Dot_S(PLC.SNum, 1) And Not PLC.Dot_S(PLC.SNum, 2) And EN Then
            PLC.DotBusy = True
            PLC.Dot_S(PLC.SNum, 0) = True
        End If
        If PLC.Dot_S(PLC.SNum, 0) And EN Then
            AxisZ1.Valve = False
            AxisZ2.Valve = False
            ' Both cylinders must report Off on the same scan before the move starts.
            If AxisZ1.Off And AxisZ2.Off Then
                PLC.Dot_S(PLC.SNum, 0) = False
                PLC.Dot_S(PLC.SNum, 1) = True
            End If
        End If
        If PLC.Dot_S(PLC.SNum, 1) And EN Then
            DotMove(Axis, RunNum)
            If Axis.DotFlag(RunNum) Then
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
        If PLC.Dot_S(PLC.SNum, 2) And EN Then
            ' Only DropNum 0 or 1 matches a case. Any other value matches none, so step 2 and
            ' DotBusy stay set until EN drops. For example, DropNum = 2 with Drop true stops at
            ' step 2 after the move.
            Select Case DropNum
                Case 0
                    AxisZ1.Valve = True
                    ' The sequence ends as soon as the chosen cylinder reports On. The other
                    ' cylinder stays off.
                    If AxisZ1.On Then
                        PLC.Dot_S(PLC.SNum, 0) = False
                        PLC.Dot_S(PLC.SNum, 1) = False
                        PLC.Dot_S(PLC.SNum, 2) = False
                        PLC.DotBusy = False
                    End If
                Case 1
                    AxisZ2.Valve = True
                    If AxisZ2.On Then
                        PLC.Dot_S(PLC.SNum, 0) = False
                        PLC.Dot_S(PLC.SNum, 1) = False
                        PLC.Dot_S(PLC.SNum, 2) = False
                        PLC.DotBusy = False
                    End If
            End Select
        End If
        ' Advance to the next row.
        PLC.SNum += 1
    End Sub

    ''' <summary>
    ''' Three-cylinder form. All three valves go off in step 0, the move follows, and DropNum 0, 1
    ''' or 2 picks the one cylinder to turn on afterward.
    ''' </summary>
    Public Shared Sub Dot_Run(ByRef Axis As XT_Axis, ByRef AxisZ1 As Cylinder, ByRef AxisZ2 As Cylinder, ByRef AxisZ3 As Cylinder, ByVal DropNum As Integer, ByVal Drop As Boolean, ByVal RunNum As UShort, ByVal EN As Boolean, ByVal Run As Boolean)
        If Not PLC.PLCRun Then Exit Sub
        If Not EN Then
            If PLC.Dot_S(PLC.SNum, 0) Or PLC.Dot_S(PLC.SNum, 1) Or PLC.Dot_S(PLC.SNum, 2) Then PLC.DotBusy = False
            PLC.Dot_S(PLC.SNum, 0) = False
            PLC.Dot_S(PLC.SNum, 1) = False
            PLC.Dot_S(PLC.SNum, 2) = False
        End If
        If Run And Not PLC.DotBusy And Not PLC.Dot_S(PLC.SNum, 0) And Not PLC.Dot_S(PLC.SNum, 1) And Not PLC.Dot_S(PLC.SNum, 2) And EN Then
            PLC.DotBusy = True
            PLC.Dot_S(PLC.SNum, 0) = True
        End If
        If PLC.Dot_S(PLC.SNum, 0) And EN Then
            AxisZ1.Valve = False
            AxisZ2.Valve = False
            AxisZ3.Valve = False
            ' Waits until all three Off signals read true together.
            If AxisZ1.Off And AxisZ2.Off And AxisZ3.Off Then
                PLC.Dot_S(PLC.SNum, 0) = False
                PLC.Dot_S(PLC.SNum, 1) = True
            End If
        End If
        If PLC.Dot_S(PLC.SNum, 1) And EN Then
            DotMove(Axis, RunNum)
            If Axis.DotFlag(RunNum) Then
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
        If PLC.Dot_S(PLC.SNum, 2) And EN Then
            ' DropNum outside 0 to 2 matches no case, leaving step 2 and the lock held until EN
            ' drops.
            Select Case DropNum
                Case 0
                    AxisZ1.Valve = True
                    If AxisZ1.On Then
                        PLC.Dot_S(PLC.SNum, 0) = False
                        PLC.Dot_S(PLC.SNum, 1) = False
                        PLC.Dot_S(PLC.SNum, 2) = False
                        PLC.DotBusy = False
                    End If
                Case 1
                    AxisZ2.Valve = True
                    If AxisZ2.On Then
                        PLC.Dot_S(PLC.SNum, 0) = False
                        PLC.Dot_S(PLC.SNum, 1) = False
                        PLC.Dot_S(PLC.SNum, 2) = False
                        PLC.DotBusy = False
                    End If
                Case 2
                    AxisZ3.Valve = True
                    If AxisZ3.On Then
                        PLC.Dot_S(PLC.SNum, 0) = False
                        PLC.Dot_S(PLC.SNum, 1) = False
                        PLC.Dot_S(PLC.SNum, 2) = False
                        PLC.DotBusy = False
                    End If
            End Select
        End If
        ' One row per call.
        PLC.SNum += 1
    End Sub

    ''' <summary>
    ''' 针头单轴上升 下降
    ''' </summary>
    ''' <param name="Axis"></param>
    ''' <param name="AxisZ"></param>
    ''' <param name="Drop"></param>
    ''' <param name="RunNum"></param>
    ''' <param name="EN"></param>
    ''' <param name="Run"></param>
    Public Shared Sub Dot_Run(ByRef Axis As XT_Axis, ByRef AxisZ As XT_Axis, ByVal AxisZ_WaitPos As UShort, ByVal Drop As Boolean, ByVal RunNum As UShort, ByVal EN As Boolean, ByVal Run As Boolean)
        ' Z is a servo axis here instead of a cylinder. Step 0 moves AxisZ to point AxisZ_WaitPos,
        ' step 1 moves Axis to RunNum, and with Drop step 2 moves AxisZ to point RunNum.
        If Not PLC.PLCRun Then Exit Sub
        If Not EN Then
            If PLC.Dot_S(PLC.SNum, 0) Or PLC.Dot_S(PLC.SNum, 1) Or PLC.Dot_S(PLC.SNum, 2) Then PLC.DotBusy = False
            PLC.Dot_S(PLC.SNum, 0) = False
            PLC.Dot_S(PLC.SNum, 1) = False
            PLC.Dot_S(PLC.SNum, 2) = False
        End If
        ' The start rule is the same as the cylinder forms: Run, EN, lock free, row idle.
        If Run And Not PLC.Dot_S(PLC.SNum, 0) And Not PLC.Dot_S(PLC.SNum, 1) And Not PLC.Dot_S(PLC.SNum, 2) And Not PLC.DotBusy And EN Then
            PLC.DotBusy = True
            PLC.Dot_S(PLC.SNum, 0) = True
        End If
        If PLC.Dot_S(PLC.SNum, 0) And EN Then
            ' AxisZ_WaitPos is a point index for AxisZ, passed to DotMove and DotFlag just like
            ' RunNum.
            DotMove(AxisZ, AxisZ_WaitPos)
            If AxisZ.DotFlag(AxisZ_WaitPos) Then
                PLC.Dot_S(PLC.SNum, 0) = False
                PLC.Dot_S(PLC.SNum, 1) = True
            End If
        End If
        If PLC.Dot_S(PLC.SNum, 1) And EN Then
            DotMove(Axis, RunNum)
            If Axis.DotFlag(RunNum) Then
                PLC.Dot_S(PLC.SNum, 1) = False
                ' With Drop false, AxisZ stays at AxisZ_WaitPos when the sequence ends.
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
        If PLC.Dot_S(PLC.SNum, 2) And EN Then
            ' The same index RunNum is used for AxisZ as for Axis. Point RunNum is therefore read
            ' for both axes.
            DotMove(AxisZ, RunNum)
            If AxisZ.DotFlag(RunNum) Then
                ' AxisZ.DotRun(RunNum) is reset before the row clears and the lock is freed.
                AxisZ.DotRun(RunNum) = False
                PLC.Dot_S(PLC.SNum, 0) = False
                PLC.Dot_S(PLC.SNum, 1) = False
                PLC.Dot_S(PLC.SNum, 2) = False
                PLC.DotBusy = False
            End If
        End If
        ' Advance to the next row.
        PLC.SNum += 1
    End Sub


    ''' <summary>
    ''' Single-step XY move to point RunNum. It takes DotBusy at start and frees it once both axes
    ''' report DotFlag(RunNum).
    ''' </summary>
    Public Shared Sub Dot_Run(ByRef AxisX As XT_Axis, ByRef AxisY As XT_Axis, ByVal RunNum As UShort, ByVal EN As Boolean, ByVal Run As Boolean, ByVal iDMC As Integer, Optional ByVal VectorEN As Boolean = True)
        If Not PLC.PLCRun Then Exit Sub
        If Not EN Then
            If PLC.Dot_S(PLC.SNum, 0) Or PLC.Dot_S(PLC.SNum, 1) Or PLC.Dot_S(PLC.SNum, 2) Then PLC.DotBusy = False
            PLC.Dot_S(PLC.SNum, 0) = False
            PLC.Dot_S(PLC.SNum, 1) = False
            PLC.Dot_S(PLC.SNum, 2) = False
        End If
        If Run And Not PLC.Dot_S(PLC.SNum, 0) And Not PLC.Dot_S(PLC.SNum, 1) And Not PLC.Dot_S(PLC.SNum, 2) And Not PLC.DotBusy And EN Then
            PLC.DotBusy = True
            PLC.Dot_S(PLC.SNum, 0) = True
        End If
        If PLC.Dot_S(PLC.SNum, 0) And EN Then
            ' With VectorEN true, the axes are moved by one combined DotMove call that also
            ' receives iDMC. With VectorEN false, each axis gets its own single-axis DotMove.
            If VectorEN Then
                DotMove(AxisX, AxisY, RunNum, iDMC)
            Else
                DotMove(AxisX, RunNum)
                DotMove(AxisY, RunNum)
            End If
            ' Both axes must report done on the same scan, whichever move form was used.
            If AxisX.DotFlag(RunNum) And AxisY.DotFlag(RunNum) Then
                PLC.Dot_S(PLC.SNum, 0) = False
                PLC.DotBusy = False
            End If
        End If
        ' One row per call.
        PLC.SNum += 1
    End Sub

    ''' <summary>
    ''' XY version of the servo-Z sequence. Z goes to AxisZ_WaitPos, X and Y move to RunNum, and
    ''' with Drop set Z then moves to point RunNum.
    ''' </summary>
    Public Shared Sub Dot_Run(ByRef AxisX As XT_Axis, ByRef AxisY As XT_Axis, ByRef AxisZ As XT_Axis, ByVal AxisZ_WaitPos As UShort, ByVal Drop As Boolean, ByVal RunNum As UShort, ByVal EN As Boolean, ByVal Run As Boolean, ByVal iDMC As Integer, Optional ByVal VectorEN As Boolean = True)
        If Not PLC.PLCRun Then Exit Sub
        If Not EN Then
            If PLC.Dot_S(PLC.SNum, 0) Or PLC.Dot_S(PLC.SNum, 1) Or PLC.Dot_S(PLC.SNum, 2) Then PLC.DotBusy = False
            PLC.Dot_S(PLC.SNum, 0) = False
            PLC.Dot_S(PLC.SNum, 1) = False
            PLC.Dot_S(PLC.SNum, 2) = False
        End If
        If Run And Not PLC.Dot_S(PLC.SNum, 0) And Not PLC.Dot_S(PLC.SNum, 1) And Not PLC.Dot_S(PLC.SNum, 2) And Not PLC.DotBusy And EN Then
            PLC.DotBusy = True
            PLC.Dot_S(PLC.SNum, 0) = True
        End If
        If PLC.Dot_S(PLC.SNum, 0) And EN Then
            ' X and Y are not commanded until AxisZ reports DotFlag(AxisZ_WaitPos).
            DotMove(AxisZ, AxisZ_WaitPos)
            If AxisZ.DotFlag(AxisZ_WaitPos) Then
                PLC.Dot_S(PLC.SNum, 0) = False
                PLC.Dot_S(PLC.SNum, 1) = True
            End If
        End If

        If PLC.Dot_S(PLC.SNum, 1) And EN Then
            If VectorEN Then
                ' VectorEN chooses the combined XY call with iDMC or two separate moves, as in the
                ' XY-only overload.
                DotMove(AxisX, AxisY, RunNum, iDMC)
            Else
                DotMove(AxisX, RunNum)
                DotMove(AxisY, RunNum)
            End If
            If AxisX.DotFlag(RunNum) And AxisY.DotFlag(RunNum) Then
                PLC.Dot_S(PLC.SNum, 1) = False
                ' Drop is sampled only on the scan the XY move finishes.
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
        If PLC.Dot_S(PLC.SNum, 2) And EN Then
            ' Z uses the same point index RunNum as X and Y.
            DotMove(AxisZ, RunNum)
            If AxisZ.DotFlag(RunNum) Then
                PLC.Dot_S(PLC.SNum, 0) = False
                PLC.Dot_S(PLC.SNum, 1) = False
                PLC.Dot_S(PLC.SNum, 2) = False
                PLC.DotBusy = False
            End If
        End If
        ' Advance to the next row for the next call.
        PLC.SNum += 1
    End Sub

End Class
