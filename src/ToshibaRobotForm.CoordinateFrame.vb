' Four radio-button handlers let the operator pick a coordinate mode from
' PLCAP.ToshibaRobot.Coordinate_Mode and relabel eight jog buttons to match. Each handler passes
' its mode to ToshibaRobot(Z).SC and then rewrites PlcButton0 through PlcButton7 with an axis name
' from RobotAxis plus a "+" or "-" suffix. The buttons work in pairs: button 2k jogs axis k
' positive and button 2k+1 jogs it negative, for axes 0 to 3. The 关节 handler reads its axis names
' from the 关节 entry of RobotAxis, while the 工具, 工件 and 世界 handlers all read theirs from the 工具
' entry.
Partial Public Class ToshibaRobotForm
    Inherits PLCForm

    ''' <summary>
    ''' Runs when RadioButton4 is checked or cleared, and acts only on the check.
    ''' </summary>
    Private Sub RadioButton4_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton4.CheckedChanged
        ' CheckedChanged also fires on the button that was cleared, so without this guard that
        ' handler would send its own mode and overwrite the labels after the new mode was applied.
        If RadioButton4.Checked = True Then
            ' The mode is passed to SC before any label changes, so if this call throws, the
            ' buttons keep the previous mode's labels.
            ToshibaRobot(Z).SC(PLCAP.ToshibaRobot.Coordinate_Mode.关节)
            ' OnShowText and OffShowText get the same text so the label does not change when the
            ' button switches state; for example, if RobotAxis(关节)(0) were "J1", PlcButton0 would
            ' show "J1+" in both states.
            PlcButton0.OnShowText = RobotAxis(PLCAP.ToshibaRobot.Coordinate_Mode.关节)(0) & "+"
            PlcButton0.OffShowText = RobotAxis(PLCAP.ToshibaRobot.Coordinate_Mode.关节)(0) & "+"
            PlcButton1.OnShowText = RobotAxis(PLCAP.ToshibaRobot.Coordinate_Mode.关节)(0) & "-"
            PlcButton1.OffShowText = RobotAxis(PLCAP.ToshibaRobot.Coordinate_Mode.关节)(0) & "-"
            ' The axis index is the button number divided by two, rounded down: PlcButton2 and
            ' PlcButton3 use index 1, and PlcButton5 uses index 2 with "-".
            PlcButton2.OnShowText = RobotAxis(PLCAP.ToshibaRobot.Coordinate_Mode.关节)(1) & "+"
            PlcButton2.OffShowText = RobotAxis(PLCAP.ToshibaRobot.Coordinate_Mode.关节)(1) & "+"
            PlcButton3.OnShowText = RobotAxis(PLCAP.ToshibaRobot.Coordinate_Mode.关节)(1) & "-"
            PlcButton3.OffShowText = RobotAxis(PLCAP.ToshibaRobot.Coordinate_Mode.关节)(1) & "-"
            PlcButton4.OnShowText = RobotAxis(PLCAP.ToshibaRobot.Coordinate_Mode.关节)(2) & "+"
            PlcButton4.OffShowText = RobotAxis(PLCAP.ToshibaRobot.Coordinate_Mode.关节)(2) & "+"
            PlcButton5.OnShowText = RobotAxis(PLCAP.ToshibaRobot.Coordinate_Mode.关节)(2) & "-"
            PlcButton5.OffShowText = RobotAxis(PLCAP.ToshibaRobot.Coordinate_Mode.关节)(2) & "-"
            PlcButton6.OnShowText = RobotAxis(PLCAP.ToshibaRobot.Coordinate_Mode.关节)(3) & "+"
            PlcButton6.OffShowText = RobotAxis(PLCAP.ToshibaRobot.Coordinate_Mode.关节)(3) & "+"
            ' Only indices 0 to 3 are read, so RobotAxis(关节) needs at least four entries, and any
            ' axes beyond the fourth get no jog button.
            PlcButton7.OnShowText = RobotAxis(PLCAP.ToshibaRobot.Coordinate_Mode.关节)(3) & "-"
            PlcButton7.OffShowText = RobotAxis(PLCAP.ToshibaRobot.Coordinate_Mode.关节)(3) & "-"
        End If

    End Sub
    ''' <summary>
    ''' Same steps as the RadioButton4 handler, using the 工具 mode and the 工具 axis names.
    ''' </summary>
    Private Sub RadioButton5_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton5.CheckedChanged
        If RadioButton5.Checked = True Then
            ' The mode goes to SC first, and the eight labels below are then rebuilt from
            ' RobotAxis(工具).
            ToshibaRobot(Z).SC(PLCAP.ToshibaRobot.Coordinate_Mode.工具)
            PlcButton0.OnShowText = RobotAxis(PLCAP.ToshibaRobot.Coordinate_Mode.工具)(0) & "+"
            PlcButton0.OffShowText = RobotAxis(PLCAP.ToshibaRobot.Coordinate_Mode.工具)(0) & "+"
            PlcButton1.OnShowText = RobotAxis(PLCAP.ToshibaRobot.Coordinate_Mode.工具)(0) & "-"
            PlcButton1.OffShowText = RobotAxis(PLCAP.ToshibaRobot.Coordinate_Mode.工具)(0) & "-"
            PlcButton2.OnShowText = RobotAxis(PLCAP.ToshibaRobot.Coordinate_Mode.工具)(1) & "+"
            PlcButton2.OffShowText = RobotAxis(PLCAP.ToshibaRobot.Coordinate_Mode.工具)(1) & "+"
            PlcButton3.OnShowText = RobotAxis(PLCAP.ToshibaRobot.Coordinate_Mode.工具)(1) & "-"
            PlcButton3.OffShowText = RobotAxis(PLCAP.ToshibaRobot.Coordinate_Mode.工具)(1) & "-"
            PlcButton4.OnShowText = RobotAxis(PLCAP.ToshibaRobot.Coordinate_Mode.工具)(2) & "+"
            PlcButton4.OffShowText = RobotAxis(PLCAP.ToshibaRobot.Coordinate_Mode.工具)(2) & "+"
            PlcButton5.OnShowText = RobotAxis(PLCAP.ToshibaRobot.Coordinate_Mode.工具)(2) & "-"
            PlcButton5.OffShowText = RobotAxis(PLCAP.ToshibaRobot.Coordinate_Mode.工具)(2) & "-"
            PlcButton6.OnShowText = RobotAxis(PLCAP.ToshibaRobot.Coordinate_Mode.工具)(3) & "+"
            PlcButton6.OffShowText = RobotAxis(PLCAP.ToshibaRobot.Coordinate_Mode.工具)(3) & "+"
            PlcButton7.OnShowText = RobotAxis(PLCAP.ToshibaRobot.Coordinate_Mode.工具)(3) & "-"
            PlcButton7.OffShowText = RobotAxis(PLCAP.ToshibaRobot.Coordinate_Mode.工具)(3) & "-"
        End If
    End Sub
    ''' <summary>
    ''' Sends the 工件 mode, while the button labels are built from the 工具 entry of RobotAxis.
    ''' </summary>
    Private Sub RadioButton6_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton6.CheckedChanged
        If RadioButton6.Checked = True Then
            ' Only this call tells the robot object about the 工件 mode; the label lines below do
            ' not depend on it.
            ToshibaRobot(Z).SC(PLCAP.ToshibaRobot.Coordinate_Mode.工件)
            ' The labels here are taken from the same RobotAxis(工具) names that the RadioButton5
            ' handler uses, so switching between 工具 and 工件 leaves the displayed text unchanged.
            PlcButton0.OnShowText = RobotAxis(PLCAP.ToshibaRobot.Coordinate_Mode.工具)(0) & "+"
            PlcButton0.OffShowText = RobotAxis(PLCAP.ToshibaRobot.Coordinate_Mode.工具)(0) & "+"
            PlcButton1.OnShowText = RobotAxis(PLCAP.ToshibaRobot.Coordinate_Mode.工具)(0) & "-"
            PlcButton1.OffShowText = RobotAxis(PLCAP.ToshibaRobot.Coordinate_Mode.工具)(0) & "-"
            PlcButton2.OnShowText = RobotAxis(PLCAP.ToshibaRobot.Coordinate_Mode.工具)(1) & "+"
            PlcButton2.OffShowText = RobotAxis(PLCAP.ToshibaRobot.Coordinate_Mode.工具)(1) & "+"
            PlcButton3.OnShowText = RobotAxis(PLCAP.ToshibaRobot.Coordinate_Mode.工具)(1) & "-"
            PlcButton3.OffShowText = RobotAxis(PLCAP.ToshibaRobot.Coordinate_Mode.工具)(1) & "-"
            PlcButton4.OnShowText = RobotAxis(PLCAP.ToshibaRobot.Coordinate_Mode.工具)(2) & "+"
            PlcButton4.OffShowText = RobotAxis(PLCAP.ToshibaRobot.Coordinate_Mode.工具)(2) & "+"
            PlcButton5.OnShowText = RobotAxis(PLCAP.ToshibaRobot.Coordinate_Mode.工具)(2) & "-"
            PlcButton5.OffShowText = RobotAxis(PLCAP.ToshibaRobot.Coordinate_Mode.工具)(2) & "-"
            PlcButton6.OnShowText = RobotAxis(PLCAP.ToshibaRobot.Coordinate_Mode.工具)(3) & "+"
            PlcButton6.OffShowText = RobotAxis(PLCAP.ToshibaRobot.Coordinate_Mode.工具)(3) & "+"
            PlcButton7.OnShowText = RobotAxis(PLCAP.ToshibaRobot.Coordinate_Mode.工具)(3) & "-"
            PlcButton7.OffShowText = RobotAxis(PLCAP.ToshibaRobot.Coordinate_Mode.工具)(3) & "-"
        End If
    End Sub

    ''' <summary>
    ''' Sends the 世界 mode, with button labels again taken from the 工具 entry of RobotAxis.
    ''' </summary>
    Private Sub RadioButton7_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton7.CheckedChanged
        If RadioButton7.Checked = True Then
            ' As in the other handlers, SC is called once per check, before relabeling; checking
            ' an already checked button raises no CheckedChanged event, so the call is not
            ' repeated.
            ToshibaRobot(Z).SC(PLCAP.ToshibaRobot.Coordinate_Mode.世界)
            PlcButton0.OnShowText = RobotAxis(PLCAP.ToshibaRobot.Coordinate_Mode.工具)(0) & "+"
            PlcButton0.OffShowText = RobotAxis(PLCAP.ToshibaRobot.Coordinate_Mode.工具)(0) & "+"
            PlcButton1.OnShowText = RobotAxis(PLCAP.ToshibaRobot.Coordinate_Mode.工具)(0) & "-"
            PlcButton1.OffShowText = RobotAxis(PLCAP.ToshibaRobot.Coordinate_Mode.工具)(0) & "-"
            PlcButton2.OnShowText = RobotAxis(PLCAP.ToshibaRobot.Coordinate_Mode.工具)(1) & "+"
            PlcButton2.OffShowText = RobotAxis(PLCAP.ToshibaRobot.Coordinate_Mode.工具)(1) & "+"
            PlcButton3.OnShowText = RobotAxis(PLCAP.ToshibaRobot.Coordinate_Mode.工具)(1) & "-"
            PlcButton3.OffShowText = RobotAxis(PLCAP.ToshibaRobot.Coordinate_Mode.工具)(1) & "-"
            PlcButton4.OnShowText = RobotAxis(PLCAP.ToshibaRobot.Coordinate_Mode.工具)(2) & "+"
            PlcButton4.OffShowText = RobotAxis(PLCAP.ToshibaRobot.Coordinate_Mode.工具)(2) & "+"
            PlcButton5.OnShowText = RobotAxis(PLCAP.ToshibaRobot.Coordinate_Mode.工具)(2) & "-"
            PlcButton5.OffShowText = RobotAxis(PLCAP.ToshibaRobot.Coordinate_Mode.工具)(2) & "-"
            PlcButton6.OnShowText = RobotAxis(PLCAP.ToshibaRobot.Coordinate_Mode.工具)(3) & "+"
            PlcButton6.OffShowText = RobotAxis(PLCAP.ToshibaRobot.Coordinate_Mode.工具)(3) & "+"
            ' PlcButton7 is the last button and takes index 3 with "-", which completes the four
            ' axis pairs.
            PlcButton7.OnShowText = RobotAxis(PLCAP.ToshibaRobot.Coordinate_Mode.工具)(3) & "-"
            PlcButton7.OffShowText = RobotAxis(PLCAP.ToshibaRobot.Coordinate_Mode.工具)(3) & "-"
        End If
    End Sub


End Class
