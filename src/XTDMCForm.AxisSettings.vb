''' <summary>
''' XTDMCForm's settings and commands for the chosen axis (Z). Each entry sets the axis member of
''' the same name and stores it in section AXIS#Num of PLC.ConfigPath under the key XT_Axis.ReadConfig
''' reads it from; Timer1 shows the axis state.
''' </summary>
Partial Public Class XTDMCForm

    ''' <summary>
    ''' The property reads Card.Axis(Z) again on every use, so once ComboBox1 changes Z, every
    ''' handler below acts on the newly chosen axis without keeping a copy of its own.
    ''' </summary>
    Private ReadOnly Property Axis As XT_Axis
        Get
            Return XTControler.Card.Axis(Z)
        End Get
    End Property

    ''' <summary>Writes one setting of the axis; nothing while the form fills its entries.</summary>
    Private Function Save(Key As String, Value As Object) As Boolean
        ' While ComboBox1_SelectedIndexChanged fills the entries, MyLoad is False, so the change
        ' events raised by that fill return False here. They neither write the file nor touch the
        ' axis; only changes made after the fill get through.
        If Not MyLoad Then Return False
        ' The section comes from the axis's Num, not from the combo index Z: an axis with Num 3 is
        ' written to section "AXIS#3". The value is stored as text through CStr.
        SetINI("AXIS#" & Axis.Num, Key, CStr(Value), PLC.ConfigPath)
        Return True
    End Function

    Private Sub Unit_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Unit.SelectedIndexChanged
        ' The unit's index is stored under TYPE, and the axis gets the matching UnitStr text. An
        ' index of -1 (no selection) is skipped. Because AndAlso puts Save first, the axis member
        ' changes only when the save went through.
        If Unit.SelectedIndex >= 0 AndAlso Save("TYPE", Unit.SelectedIndex) Then Axis.Unit = XTControler.UnitStr(Unit.SelectedIndex)
    End Sub

    Private Sub Remarks_TextChanged(sender As Object, e As EventArgs) Handles Remarks.TextChanged
        If Save("AXIS_NAME", Remarks.Text) Then Axis.Remarks = Remarks.Text
    End Sub

    ''' <summary>Rotation has no setter: it is taken up again from the "AXIS" settings.</summary>
    Private Sub Rotation_CheckedChanged(sender As Object, e As EventArgs) Handles Rotation.CheckedChanged
        ' The check state is stored as 1 or 0.
        If Save("ROTATION", If(Rotation.Checked, 1, 0)) Then Axis.ReadConfig("AXIS")
    End Sub

    Private Sub PPR_ValueChanged(sender As Object, e As EventArgs) Handles PPR.ValueChanged
        If Save("MOTOR", CInt(PPR.Value)) Then Axis.PPR = CInt(PPR.Value)
    End Sub

    Private Sub TurnDistance_ValueChanged(sender As Object, e As EventArgs) Handles TurnDistance.ValueChanged
        If Save("SCREW", TurnDistance.Value) Then Axis.TurnDistance = TurnDistance.Value
    End Sub

    Private Sub Max_Vel_ValueChanged(sender As Object, e As EventArgs) Handles Max_Vel.ValueChanged
        If Save("MAX_VEL", Max_Vel.Value) Then Axis.Max_Vel = Max_Vel.Value
    End Sub

    Private Sub Acc_ValueChanged(sender As Object, e As EventArgs) Handles Acc.ValueChanged
        If Save("ACC", Acc.Value) Then Axis.Acc = Acc.Value
    End Sub

    ''' <summary>The soft limits bound each other, as the fill does.</summary>
    Private Sub RLimit_U_ValueChanged(sender As Object, e As EventArgs) Handles RLimit_U.ValueChanged
        ' The bound moves before Save, so it follows even during the fill. NumericUpDown pulls a
        ' value that falls above a new Maximum down to it. Lowering the upper limit to 20 while
        ' the lower is 30 therefore drops the lower to 20. That raises RLimit_D_ValueChanged,
        ' which saves 20 as the lower limit as well.
        RLimit_D.Maximum = RLimit_U.Value
        If Save("AXIS_UPPER_LIMIT", RLimit_U.Value) Then Axis.RLimit_UP = RLimit_U.Value
    End Sub

    Private Sub RLimit_D_ValueChanged(sender As Object, e As EventArgs) Handles RLimit_D.ValueChanged
        ' Likewise, raising the lower limit above the upper pushes the upper up to match. The
        ' raised upper is then saved by its own handler.
        RLimit_U.Minimum = RLimit_D.Value
        If Save("AXIS_LOWER_LIMIT", RLimit_D.Value) Then Axis.RLimit_Down = RLimit_D.Value
    End Sub

    ''' <summary>The jog speeds bound each other, as the fill does.</summary>
    Private Sub JOG_Fast_ValueChanged(sender As Object, e As EventArgs) Handles JOG_Fast.ValueChanged
        ' Same coupling as the limits: lowering fast to 10 while slow is 15 drops slow to 10, and
        ' slow's handler saves it.
        JOG_Slow.Maximum = JOG_Fast.Value
        If Save("JOG_FAST_V", JOG_Fast.Value) Then Axis.JOG_Fast = JOG_Fast.Value
    End Sub

    Private Sub JOG_Slow_ValueChanged(sender As Object, e As EventArgs) Handles JOG_Slow.ValueChanged
        JOG_Fast.Minimum = JOG_Slow.Value
        If Save("JOG_LOW_V", JOG_Slow.Value) Then Axis.JOG_Slow = JOG_Slow.Value
    End Sub

    Private Sub Home_Vel_ValueChanged(sender As Object, e As EventArgs) Handles Home_Vel.ValueChanged
        If Save("HOME_FAST_VEL", Home_Vel.Value) Then Axis.Home_Vel = Home_Vel.Value
    End Sub

    Private Sub Home_Acc_ValueChanged(sender As Object, e As EventArgs) Handles Home_Acc.ValueChanged
        If Save("HOME_ACC", Home_Acc.Value) Then Axis.Home_Acc = Home_Acc.Value
    End Sub

    Private Sub Home_Mode_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Home_Mode.SelectedIndexChanged
        If Home_Mode.SelectedIndex >= 0 AndAlso Save("HOME_MODE", Home_Mode.SelectedIndex) Then Axis.Home_Mode = Home_Mode.SelectedIndex
    End Sub

    Private Sub Home_Pos_ValueChanged(sender As Object, e As EventArgs) Handles Home_Pos.ValueChanged
        If Save("HOME_OFFSET", Home_Pos.Value) Then Axis.Home_Pos = Home_Pos.Value
    End Sub

    ''' <summary>ReadConfig takes RDY and INP from one key, and EL_P and EL_N from one key.</summary>
    Private Sub Polarity_SelectedIndexChanged(sender As Object, e As EventArgs) Handles RDY_Polarity.SelectedIndexChanged, INP_Polarity.SelectedIndexChanged, ALM_Polarity.SelectedIndexChanged, EL_P_Polarity.SelectedIndexChanged, EL_N_Polarity.SelectedIndexChanged, Home_Polarity.SelectedIndexChanged
        ' The handler is shared, so the sender tells which combo changed, and Select Case True
        ' takes the first Case whose test is True.
        Dim Box = CType(sender, ComboBox)
        If Box.SelectedIndex < 0 Then Exit Sub
        Dim Input As XT_X_Unit, Key As String
        Select Case True
            ' RDY and INP both write SERVO_TYPE, so the file keeps whichever was changed last.
            ' Only the chosen input's Type is set here.
            Case Box Is RDY_Polarity : Input = Axis.RDY : Key = "SERVO_TYPE"
            Case Box Is INP_Polarity : Input = Axis.INP : Key = "SERVO_TYPE"
            Case Box Is ALM_Polarity : Input = Axis.ALM : Key = "SER_ERR_TYPE"
            Case Box Is EL_P_Polarity : Input = Axis.EL_P : Key = "ELMODE_AXIS"
            Case Box Is EL_N_Polarity : Input = Axis.EL_N : Key = "ELMODE_AXIS"
            ' Home_Polarity is the one remaining control in the Handles list.
            Case Else : Input = Axis.Home : Key = "HOME_TYPE"
        End Select
        If Save(Key, Box.SelectedIndex) Then Input.Type = Box.SelectedIndex
    End Sub

    Private Sub Enable_Polarity_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Enable_Polarity.SelectedIndexChanged
        If Enable_Polarity.SelectedIndex >= 0 AndAlso Save("ENABLE_TYPE", Enable_Polarity.SelectedIndex) Then Axis.AxisEnable.Type = Enable_Polarity.SelectedIndex
    End Sub

    ''' <summary>Switches the axis enable output.</summary>
    Private Sub Enable_Click(sender As Object, e As EventArgs) Handles Enable.Click
        ' The new output state shows in the Enable check box on the next Timer1 tick.
        If MyLoad Then Axis.AxisEnable.Out = Not Axis.AxisEnable.Out
    End Sub

    ''' <summary>A running axis is stopped (its Busy set to False).</summary>
    Private Sub Busy_Click(sender As Object, e As EventArgs) Handles Busy.Click
        If MyLoad AndAlso Axis.Busy Then Axis.Busy = False
    End Sub

    ''' <summary>Ends homing and jog and stops the axis.</summary>
    Private Sub Stop__Click(sender As Object, e As EventArgs) Handles Stop_.Click
        If Not MyLoad Then Exit Sub
        ' Homing and both jog directions are cleared as well as Busy, so one press ends any of
        ' these. Timer1_Tick enables Stop_ only while the axis is busy or homing.
        Axis.Homeing = False
        Axis.JOG_P = False
        Axis.JOG_N = False
        Axis.Busy = False
    End Sub

    ''' <summary>Makes the present place the axis's zero.</summary>
    Private Sub ZERO_Click(sender As Object, e As EventArgs) Handles ZERO.Click
        ' The Position line shows the new zero on the next tick.
        If MyLoad Then Axis.Position = 0
    End Sub

    ''' <summary>Asks for homing; the scan (XTControler.Homeing) runs it in the axis's Home_Mode.</summary>
    Private Sub 回零_Click(sender As Object, e As EventArgs) Handles 回零.Click
        If MyLoad Then Axis.Homeing = True
    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        ' Nothing is read while the entries are being filled or while the form is hidden.
        If Not MyLoad OrElse Not Visible Then Exit Sub
        Dim a = Axis
        Home_OK.Checked = a.Home_OK
        Homeing.Checked = a.Homeing
        Busy.Checked = a.Busy
        JOG_P.Checked = a.JOG_P
        JOG_N.Checked = a.JOG_N
        ' JOG_Fast_Flag is read from XT_Axis itself rather than from this axis, so every axis
        ' shows the same state.
        JOG_Fast_0.Checked = XT_Axis.JOG_Fast_Flag
        RDY.Checked = a.RDY.Input
        INP.Checked = a.INP.Input
        ALM.Checked = a.ALM.Input
        EL_P.Checked = a.EL_P.Input
        EL_N.Checked = a.EL_N.Input
        Home.Checked = a.Home.Input
        ' The check box is the inverse of the card's EMG input: it is checked when the input reads
        ' False.
        Emg.Checked = Not XTControler.Card.EMG.Input
        ' Index 0 of R_EL drives REL_P and index 1 drives REL_N.
        REL_P.Checked = a.R_EL(0)
        REL_N.Checked = a.R_EL(1)
        Enable.Checked = a.AxisEnable.Out
        ALMClr.Checked = a.ALMClr.Out
        ZHOME.Checked = a.ZHOME.Out
        PLSM_REQ.Checked = a.PLSM_REQ.Out
        MON_CLK.Checked = a.MON_CLK.Out
        ' Homing and zeroing wait for a standing axis; stop is for a moving one.
        回零.EEnabled = Not a.Busy AndAlso Not a.Homeing
        ZERO.EEnabled = Not a.Busy AndAlso Not a.Homeing
        ' This is the opposite of the two lines above, so stop is enabled exactly when homing and
        ' zeroing are not.
        Stop_.EEnabled = a.Busy OrElse a.Homeing
        ' For NodeNum 2 and ID 5, the label reads the type name followed by "2-5".
        TypeLabel.Text = a.Type.ToString & " " & a.NodeNum & "-" & a.ID
        RunState.Text = RunState.Headlinet & a.RunState.ToString
        ' With the hand wheel off, the label is blank and shows no headline.
        HandWheel.Text = If(a.HandWheel_EN, HandWheel.Headlinet & a.HandWheel_CH, "")
        Speed.Text = Speed.Headlinet & Format(a.Current_Speed, 3) & " " & a.Unit & "/s"
        Position.Text = Position.Headlinet & Format(a.Position, 3) & " " & a.Unit
        ' A target whose size reaches PLC.Infinite is shown as a sign and ∞ rather than a number.
        ' For example, a target of -PLC.Infinite reads "-∞".
        If Math.Abs(a.Target_Position) >= PLC.Infinite Then
            TargetEndPos.Text = TargetEndPos.Headlinet & If(a.Target_Position > 0, "+∞", "-∞")
        Else
            TargetEndPos.Text = TargetEndPos.Headlinet & Format(a.Target_Position, 3) & " " & a.Unit
        End If
        ' A negative EncoderID hides the encoder position, yet its text is still refreshed on
        ' every tick.
        EncoderPos.Visible = a.EncoderID >= 0
        EncoderPos.Text = EncoderPos.Headlinet & Format(a.EncoderPos, 3) & " " & a.Unit
    End Sub

End Class
