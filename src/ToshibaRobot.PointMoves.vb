' Turns target points into motion command strings for the robot controller and drives numbered
' point moves from a polled, PLC-style sequence. LineXY, LineXYC and LineXYZC check servo
' readiness, the connection and RobotBusy. They then build a command from the SL_ text pieces with
' numbers formatted by CommandNumber, send it through DO_, and on acceptance set RobotBusy and the
' Running state. The DotMove subs read a numbered point from the public tables and compare the
' live axes in System_State with it, then either mark the point as reached in the flag arrays or
' issue the matching move. Dot_Run_Z and Dot_Run_C wrap DotMoveZ and DotMoveC in a start/finish
' step machine stored in PLC.Dot_S, where PLC.DotBusy lets one such run start at a time and
' PLC.SNum advances one row per call.
Partial Public Class ToshibaRobot
    Implements IDisposable

    ''' <summary>
    ''' Point tables indexed by point number: the move type, hand setting, target X, Y, Z and C, and
    ''' the speed the DotMove subs use for each point. Every table a DotMove call reads must hold an
    ''' entry at the Num passed, or the index throws.
    ''' </summary>
    Public Move_Mode() As MoveType
    Public LeftRight_Mode() As LeftRightMode
    Public X_DotPOS() As Double
    Public Y_DotPOS() As Double
    Public Z_DotPOS() As Double
    Public C_DotPOS() As Double
    Public DotMaxVel() As Double
    ''' <summary>
    ''' Arrival flags per point. A DotMove sub clears its axis group's array before sending a new
    ''' move, and on arrival clears it again and sets only the entry for the point reached.
    ''' </summary>
    Public XY_DotFlag() As Boolean
    Public Z_DotFlag() As Boolean
    Public C_DotFlag() As Boolean

    ''' <summary>
    ''' CLng(v * 1000) / 1000 rounds the value to three decimals, half to even. For example,
    ''' 12.34567 gives "12.346". A value whose thousandfold exceeds the Long range throws
    ''' OverflowException. The text is written with the invariant culture, so the decimal
    ''' separator is always a point.
    ''' </summary>
    Private Shared Function CommandNumber(Value As Double) As String
        Return (CLng(Value * 1000) / 1000).ToString(System.Globalization.CultureInfo.InvariantCulture)
    End Function

    '直线移动
    Public Function LineXY(ByVal X_Pos As Double, ByVal Y_Pos As Double, ByVal Vel As Double, ByVal LeftRight As LeftRightMode, Optional Mode As MoveType = MoveType.插补) As Boolean
        Dim MoveString As String
        Dim LftRite As String = ""
        ' And evaluates both sides, so TcpConnect() is called even when the servo is not ready.
        ' Failing either check sends nothing and returns False.
        If Not (System_State.伺服RDY And TcpConnect()) Then Return False
        ' Only one command is issued at a time; RobotBusy stays True until it is cleared, as the
        ' DotMove subs do once execution is no longer Running.
        If RobotBusy Then Return False
        ' Any LeftRightMode other than the two hands returns False before anything is sent.
        Select Case LeftRight
            Case LeftRightMode.左手
                LftRite = SL_LeftHand
            Case LeftRightMode.右手
                LftRite = SL_RightHand
            Case Else
                Return False
        End Select
        ' A Mode other than 插补 or 同步 matches no case, so nothing is sent and the function returns
        ' RobotBusy, which is False at this point.
        Select Case Mode
            Case MoveType.插补
                ' With XY_R set, the Y value goes in the first coordinate place and X second.
                ' Example with XY_R False: LineXY(10, 20.5, 50, 右手) builds SL_Cmove & "10" &
                ' SL_Comma & "20.5" & SL_XYt & SL_RightHand & SL_Speed & "50".
                If XY_R Then
                    MoveString = SL_Cmove & CommandNumber(Y_Pos) & SL_Comma & CommandNumber(X_Pos) & SL_XYt & LftRite & SL_Speed & CommandNumber(Vel)
                    ' If DO_ returns anything but OK, the state is left as it was and the function
                    ' returns False.
                    If DO_(MoveString) = ReturnState.OK Then
                        System_State.执行状态 = StateType.Running
                        RobotBusy = True
                    End If
                Else
                    MoveString = SL_Cmove & CommandNumber(X_Pos) & SL_Comma & CommandNumber(Y_Pos) & SL_XYt & LftRite & SL_Speed & CommandNumber(Vel)
                    If DO_(MoveString) = ReturnState.OK Then
                        System_State.执行状态 = StateType.Running
                        RobotBusy = True
                    End If
                End If

            ' 同步 builds the same text with SL_Pmove in place of SL_Cmove.
            Case MoveType.同步
                If XY_R Then
                    MoveString = SL_Pmove & CommandNumber(Y_Pos) & SL_Comma & CommandNumber(X_Pos) & SL_XYt & LftRite & SL_Speed & CommandNumber(Vel)
                    If DO_(MoveString) = ReturnState.OK Then
                        System_State.执行状态 = StateType.Running
                        RobotBusy = True
                    End If
                Else
                    MoveString = SL_Pmove & CommandNumber(X_Pos) & SL_Comma & CommandNumber(Y_Pos) & SL_XYt & LftRite & SL_Speed & CommandNumber(Vel)
                    If DO_(MoveString) = ReturnState.OK Then
                        System_State.执行状态 = StateType.Running
                        RobotBusy = True
                    End If
                End If

        End Select
        ' A sent command shows as RobotBusy = True and 执行状态 = Running. The return value is
        ' True only when the command was sent and accepted.
        Return RobotBusy
    End Function
    '直线移动
    Public Function LineXYC(ByVal X_Pos As Double, ByVal Y_Pos As Double, ByVal C_Pos As Double, ByVal Vel As Double, ByVal LeftRight As LeftRightMode, Optional Mode As MoveType = MoveType.插补) As Boolean
        Dim MoveString As String
        Dim LftRite As String = ""
        If Not (System_State.伺服RDY And TcpConnect()) Then Return False
        If RobotBusy Then Return False
        Select Case LeftRight
            Case LeftRightMode.左手
                LftRite = SL_LeftHand
            Case LeftRightMode.右手
                LftRite = SL_RightHand
            Case Else
                Return False
        End Select
        Select Case Mode
            Case MoveType.插补
                If XY_R Then
                    ' C is sent as PresetAngle - C_Pos and follows SL_Yt rather than SL_XYt. For
                    ' example, PresetAngle 90 and C_Pos 30 send "60".
                    MoveString = SL_Cmove & CommandNumber(Y_Pos) & SL_Comma & CommandNumber(X_Pos) & SL_Yt _
                        & CommandNumber(PresetAngle - C_Pos) & SL_Ct & LftRite & SL_Speed & CommandNumber(Vel)
                    If DO_(MoveString) = ReturnState.OK Then
                        System_State.执行状态 = StateType.Running
                        RobotBusy = True
                    End If
                Else
                    MoveString = SL_Cmove & CommandNumber(X_Pos) & SL_Comma & CommandNumber(Y_Pos) & SL_Yt _
                        & CommandNumber(PresetAngle - C_Pos) & SL_Ct & LftRite & SL_Speed & CommandNumber(Vel)
                    If DO_(MoveString) = ReturnState.OK Then
                        System_State.执行状态 = StateType.Running
                        RobotBusy = True
                    End If
                End If

            ' Same layout as the 插补 case, starting with SL_Pmove.
            Case MoveType.同步
                If XY_R Then
                    MoveString = SL_Pmove & CommandNumber(Y_Pos) & SL_Comma & CommandNumber(X_Pos) & SL_Yt _
                        & CommandNumber(PresetAngle - C_Pos) & SL_Ct & LftRite & SL_Speed & CommandNumber(Vel)
                    If DO_(MoveString) = ReturnState.OK Then
                        System_State.执行状态 = StateType.Running
                        RobotBusy = True
                    End If
                Else
                    MoveString = SL_Pmove & CommandNumber(X_Pos) & SL_Comma & CommandNumber(Y_Pos) & SL_Yt _
                        & CommandNumber(PresetAngle - C_Pos) & SL_Ct & LftRite & SL_Speed & CommandNumber(Vel)
                    If DO_(MoveString) = ReturnState.OK Then
                        System_State.执行状态 = StateType.Running
                        RobotBusy = True
                    End If
                End If

        End Select
        Return RobotBusy
    End Function
    '直线移动
    Public Function LineXYZC(ByVal X_Pos As Double, ByVal Y_Pos As Double, ByVal Z_Pos As Double, ByVal C_Pos As Double, ByVal Vel As Double, ByVal LeftRight As LeftRightMode, Optional Mode As MoveType = MoveType.插补) As Boolean
        Dim MoveString As String
        Dim LftRite As String = ""
        If Not (System_State.伺服RDY And TcpConnect()) Then Return False
        If RobotBusy Then Return False
        Select Case LeftRight
            Case LeftRightMode.左手
                LftRite = SL_LeftHand
            Case LeftRightMode.右手
                LftRite = SL_RightHand
            Case Else
                Return False
        End Select
        Select Case Mode
            Case MoveType.插补
                If XY_R Then
                    ' Z is sent as Z_OffSet - Z_Pos and C as PresetAngle - C_Pos, with all four
                    ' values comma separated; Z_OffSet 100 with Z_Pos 25 sends "75".
                    MoveString = SL_Cmove & CommandNumber(Y_Pos) & SL_Comma & CommandNumber(X_Pos) & SL_Comma _
                        & CommandNumber(Z_OffSet - Z_Pos) & SL_Comma _
                        & CommandNumber(PresetAngle - C_Pos) & SL_Ct & LftRite & SL_Speed & CommandNumber(Vel)
                    If DO_(MoveString) = ReturnState.OK Then
                        System_State.执行状态 = StateType.Running
                        RobotBusy = True
                    End If
                Else
                    MoveString = SL_Cmove & CommandNumber(X_Pos) & SL_Comma & CommandNumber(Y_Pos) & SL_Comma _
                        & CommandNumber(Z_OffSet - Z_Pos) & SL_Comma _
                        & CommandNumber(PresetAngle - C_Pos) & SL_Ct & LftRite & SL_Speed & CommandNumber(Vel)
                    If DO_(MoveString) = ReturnState.OK Then
                        System_State.执行状态 = StateType.Running
                        RobotBusy = True
                    End If
                End If

            ' Same layout as the 插补 case, starting with SL_Pmove.
            Case MoveType.同步
                If XY_R Then
                    MoveString = SL_Pmove & CommandNumber(Y_Pos) & SL_Comma & CommandNumber(X_Pos) & SL_Comma _
                        & CommandNumber(Z_OffSet - Z_Pos) & SL_Comma _
                        & CommandNumber(PresetAngle - C_Pos) & SL_Ct & LftRite & SL_Speed & CommandNumber(Vel)
                    If DO_(MoveString) = ReturnState.OK Then
                        System_State.执行状态 = StateType.Running
                        RobotBusy = True
                    End If
                Else
                    MoveString = SL_Pmove & CommandNumber(X_Pos) & SL_Comma & CommandNumber(Y_Pos) & SL_Comma _
                        & CommandNumber(Z_OffSet - Z_Pos) & SL_Comma _
                        & CommandNumber(PresetAngle - C_Pos) & SL_Ct & LftRite & SL_Speed & CommandNumber(Vel)
                    If DO_(MoveString) = ReturnState.OK Then
                        System_State.执行状态 = StateType.Running
                        RobotBusy = True
                    End If
                End If

        End Select
        Return RobotBusy
    End Function
    '点动Z
    Public Sub DotMoveZ(ByVal EN As Boolean, ByVal Num As UShort)
        ' Reached means the live Z is within 0.01 of the point's target and execution is not
        ' Running. For example, a target of 50 and an axis at 49.995 differ by 0.005 and count as
        ' reached.
        If Math.Abs(System_State.Z轴 - Z_DotPOS(Num)) <= 0.01 And System_State.执行状态 <> StateType.Running Then
            Array.Clear(Z_DotFlag, 0, Z_DotFlag.Length)
            Z_DotFlag(Num) = True
            ' RobotBusy = 0 sets it to False, so the Line moves can accept the next command.
            RobotBusy = 0
        Else
            ' Not yet at the point: if no command is pending, clear the Z flags and start PMoveZ
            ' toward the point at DotMaxVel(Num).
            If Not RobotBusy Then
                Array.Clear(Z_DotFlag, 0, Z_DotFlag.Length)

                PMoveZ(Z_DotPOS(Num), DotMaxVel(Num))
            ElseIf System_State.执行状态 <> StateType.Running Then
                ' Busy but no longer Running while still off target: clearing RobotBusy lets the
                ' next call send the move again instead of waiting on a command that has finished.
                RobotBusy = 0
            End If
        End If
    End Sub
    '点动C
    Public Sub DotMoveC(ByVal EN As Boolean, ByVal Num As UShort)
        ' Same test and sequence as DotMoveZ on the C axis, moving with PMoveC.
        If Math.Abs(System_State.C轴 - C_DotPOS(Num)) <= 0.01 And System_State.执行状态 <> StateType.Running Then
            Array.Clear(C_DotFlag, 0, C_DotFlag.Length)
            C_DotFlag(Num) = True
            RobotBusy = 0
        Else
            If Not RobotBusy Then
                Array.Clear(C_DotFlag, 0, C_DotFlag.Length)
                PMoveC(C_DotPOS(Num), DotMaxVel(Num))
            ElseIf System_State.执行状态 <> StateType.Running Then
                RobotBusy = 0
            End If
        End If
    End Sub
    '点动X,Y
    Public Sub DotMoveXY(ByVal EN As Boolean, ByVal Num As UShort)
        ' Both X and Y must be within 0.01 of the point.
        If Math.Abs(System_State.X轴 - X_DotPOS(Num)) <= 0.01 And Math.Abs(System_State.Y轴 - Y_DotPOS(Num)) <= 0.01 And System_State.执行状态 <> StateType.Running Then
            Array.Clear(XY_DotFlag, 0, XY_DotFlag.Length)
            XY_DotFlag(Num) = True
            RobotBusy = 0
        Else
            If Not RobotBusy Then
                Array.Clear(XY_DotFlag, 0, XY_DotFlag.Length)
                ' The point's stored hand and move type go to LineXY; its False result is not
                ' checked, so while RobotBusy stays False the next call simply sends again.
                LineXY(X_DotPOS(Num), Y_DotPOS(Num), DotMaxVel(Num), LeftRight_Mode(Num), Move_Mode(Num))
            ElseIf System_State.执行状态 <> StateType.Running Then
                RobotBusy = 0

            End If
        End If
    End Sub
    '点动X,Y,C
    Public Sub DotMoveXYC(ByVal EN As Boolean, ByVal Num As UShort)
        ' Unlike DotMoveXY, the reached test also needs RobotBusy True. When RobotBusy is False,
        ' the Else branch sends LineXYC even if the robot already sits on the point; the flags are
        ' then set on a later call, once that command was accepted and execution has left Running.
        If Math.Abs(System_State.X轴 - X_DotPOS(Num)) <= 0.01 And Math.Abs(System_State.Y轴 - Y_DotPOS(Num)) <= 0.01 And Math.Abs(System_State.C轴 - C_DotPOS(Num)) <= 0.01 And System_State.执行状态 <> StateType.Running And RobotBusy Then
            Array.Clear(XY_DotFlag, 0, XY_DotFlag.Length)
            Array.Clear(C_DotFlag, 0, C_DotFlag.Length)
            XY_DotFlag(Num) = True
            C_DotFlag(Num) = True
            RobotBusy = 0
        Else
            If Not RobotBusy Then
                Array.Clear(XY_DotFlag, 0, XY_DotFlag.Length)
                Array.Clear(C_DotFlag, 0, C_DotFlag.Length)
                LineXYC(X_DotPOS(Num), Y_DotPOS(Num), C_DotPOS(Num), DotMaxVel(Num), LeftRight_Mode(Num), Move_Mode(Num))
            ElseIf System_State.执行状态 <> StateType.Running Then
                RobotBusy = 0

            End If
        End If
    End Sub
    '点动X,Y,Z,C
    Public Sub DotMoveXYZC(ByVal EN As Boolean, ByVal Num As UShort)
        ' Same rule as DotMoveXYC for all four axes, with the move sent through LineXYZC and all
        ' three flag arrays updated.
        If Math.Abs(System_State.X轴 - X_DotPOS(Num)) <= 0.01 And Math.Abs(System_State.Y轴 - Y_DotPOS(Num)) <= 0.01 And Math.Abs(System_State.Z轴 - Z_DotPOS(Num)) <= 0.01 And Math.Abs(System_State.C轴 - C_DotPOS(Num)) <= 0.01 And System_State.执行状态 <> StateType.Running And RobotBusy Then
            Array.Clear(XY_DotFlag, 0, XY_DotFlag.Length)
            Array.Clear(Z_DotFlag, 0, Z_DotFlag.Length)
            Array.Clear(C_DotFlag, 0, C_DotFlag.Length)
            XY_DotFlag(Num) = True
            Z_DotFlag(Num) = True
            C_DotFlag(Num) = True
            RobotBusy = 0
        Else
            If Not RobotBusy Then
                Array.Clear(XY_DotFlag, 0, XY_DotFlag.Length)
                Array.Clear(Z_DotFlag, 0, Z_DotFlag.Length)
                Array.Clear(C_DotFlag, 0, C_DotFlag.Length)
                LineXYZC(X_DotPOS(Num), Y_DotPOS(Num), Z_DotPOS(Num), C_DotPOS(Num), DotMaxVel(Num), LeftRight_Mode(Num), Move_Mode(Num))
            ElseIf System_State.执行状态 <> StateType.Running Then
                RobotBusy = 0

            End If
        End If
    End Sub
    Public Sub Dot_Run_Z(ByVal RunNum As UShort, ByVal EN As Boolean, ByRef Run As Boolean)
        ' Without a running PLC the call returns before PLC.SNum is advanced.
        If Not PLC.Runing() Then Exit Sub
        ' Disabling resets this row's three step bits and the Run request; DotBusy is released
        ' only if this row held it in step 0.
        If EN = 0 Then
            If PLC.Dot_S(PLC.SNum, 0) Then PLC.DotBusy = False
            PLC.Dot_S(PLC.SNum, 0) = 0
            PLC.Dot_S(PLC.SNum, 1) = 0
            PLC.Dot_S(PLC.SNum, 2) = 0
            Run = 0
        End If
        ' A start needs a Run request, an idle row, no other run holding DotBusy, and EN. Run is
        ' consumed here, so one request starts one move.
        If Run And PLC.Dot_S(PLC.SNum, 0) = 0 And PLC.Dot_S(PLC.SNum, 1) = 0 And PLC.Dot_S(PLC.SNum, 2) = 0 And Not PLC.DotBusy And EN Then '启动工位一
            Run = False
            PLC.DotBusy = True
            PLC.Dot_S(PLC.SNum, 0) = True
        End If
        ' While step 0 is active, DotMoveZ is polled once per call; when it flags the point as
        ' reached, the row is cleared, DotBusy is released and Run is reset.
        If PLC.Dot_S(PLC.SNum, 0) And EN Then
            DotMoveZ(EN, RunNum)
            If (Z_DotFlag(RunNum)) Then
                PLC.Dot_S(PLC.SNum, 0) = 0
                PLC.Dot_S(PLC.SNum, 1) = 0
                PLC.Dot_S(PLC.SNum, 2) = False
                PLC.DotBusy = False
                Run = 0
            End If
        End If
        ' Each call moves on to the next row of Dot_S, so each call site keeps its own row only
        ' while the calls come in the same order on every pass.
        PLC.SNum += 1
    End Sub
    ''' <summary>
    ''' Same step machine as Dot_Run_Z, driving DotMoveC and finishing on C_DotFlag(RunNum).
    ''' </summary>
    Public Sub Dot_Run_C(ByVal RunNum As UShort, ByVal EN As Boolean, ByRef Run As Boolean)
        If Not PLC.Runing() Then Exit Sub
        If EN = 0 Then
            If PLC.Dot_S(PLC.SNum, 0) Then PLC.DotBusy = False
            PLC.Dot_S(PLC.SNum, 0) = 0
            PLC.Dot_S(PLC.SNum, 1) = 0
            PLC.Dot_S(PLC.SNum, 2) = 0
            Run = 0
        End If
        If Run And PLC.Dot_S(PLC.SNum, 0) = 0 And PLC.Dot_S(PLC.SNum, 1) = 0 And PLC.Dot_S(PLC.SNum, 2) = 0 And Not PLC.DotBusy And EN Then '启动工位一
            Run = False
            PLC.DotBusy = True
            PLC.Dot_S(PLC.SNum, 0) = True
        End If
        If PLC.Dot_S(PLC.SNum, 0) And EN Then
            DotMoveC(EN, RunNum)
            If (C_DotFlag(RunNum)) Then
                PLC.Dot_S(PLC.SNum, 0) = 0
                PLC.Dot_S(PLC.SNum, 1) = 0
                PLC.Dot_S(PLC.SNum, 2) = False
                PLC.DotBusy = False
                Run = 0
            End If
        End If
        PLC.SNum += 1
    End Sub
End Class
