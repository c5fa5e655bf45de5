' Lets an operator watch and jog one robot at a time from the shared ToshibaRobot array; Z holds
' the index of the selected robot and every handler reads or writes ToshibaRobot(Z). Form_Load
' builds six 64-indicator grids, fills ComboBox1 with robot indexes and binds the jog controls to
' robot 0. Choosing another index in ComboBox1 rebinds the same controls to that robot. Timer1
' then polls that robot's System_State to refresh indicators, colours and button enables. The
' click and radio handlers only set properties on the selected robot object (SO_Open, RS_ALM,
' JOG_Vel), and PanleEN marks which robot this panel is driving.
Partial Public Class ToshibaRobotForm
    Inherits PLCForm

    ''' <summary>
    ''' Clears MyLoad and PanleEN on every robot, so that no robot stays flagged as driven by this
    ''' panel once the form is gone.
    ''' </summary>
    Private Sub Form_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        MyLoad = False
        For I = 0 To ToshibaRobot.Length - 1
            ToshibaRobot(I).PanleEN = False
        Next
    End Sub
    Private Sub Form_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Leaves at design time, so the designer never creates the runtime indicators or touches
        ' the ToshibaRobot array.
        If Me.DesignMode = True Then Exit Sub
        ' Each bank gets 64 indicators. I \ 16 picks the column and I Mod 16 picks the row, so I =
        ' 37 lands in column 2, row 5 and reads "X38" in the first bank. With AutoCheck off, a
        ' click changes nothing, and setting Checked in code does not uncheck sibling radio
        ' buttons, so each one works as an independent lamp.
        For I = 0 To 63
            X1(I) = New RadioButton
            X1(I).AutoCheck = False
            X1(I).Text = "X" & I + 1
            TableLayoutPanel10.Controls.Add(X1(I), I \ 16, I Mod 16)
            X101(I) = New RadioButton
            X101(I).AutoCheck = False
            X101(I).Text = "X" & I + 101
            TableLayoutPanel11.Controls.Add(X101(I), I \ 16, I Mod 16)
            X201(I) = New RadioButton
            X201(I).AutoCheck = False
            X201(I).Text = "X" & I + 201
            TableLayoutPanel12.Controls.Add(X201(I), I \ 16, I Mod 16)
            Y1(I) = New RadioButton
            Y1(I).AutoCheck = False
            Y1(I).Text = "Y" & I + 1
            TableLayoutPanel13.Controls.Add(Y1(I), I \ 16, I Mod 16)
            Y101(I) = New RadioButton
            Y101(I).AutoCheck = False
            Y101(I).Text = "Y" & I + 101
            TableLayoutPanel14.Controls.Add(Y101(I), I \ 16, I Mod 16)
            Y201(I) = New RadioButton
            Y201(I).AutoCheck = False
            Y201(I).Text = "Y" & I + 201
            TableLayoutPanel15.Controls.Add(Y201(I), I \ 16, I Mod 16)
        Next

        ' Items are the indexes 0 to Length-1, so SelectedIndex equals the robot index.
        ComboBox1.Items.Clear()
        For I = 0 To ToshibaRobot.Length - 1
            ComboBox1.Items.Add(I)
        Next
        ' After Clear the selection is -1, so moving it to 0 raises SelectedIndexChanged. Its
        ' handler already sets Z, PanleEN and the bindings; the lines below repeat them for robot
        ' 0.
        ComboBox1.SelectedIndex = 0
        Z = 0
        PlcNumInput17.Addr = ToshibaRobot(Z).PresetAngleAddr
        ' The eight jog buttons read and write consecutive offsets 0.00 to 0.07 from JOG_Addr. For
        ' example, if JOG_Addr were 100, PlcButton3 would bind to 100.03.
        PlcButton0.RAddr = ToshibaRobot(Z).JOG_Addr + 0.0
        PlcButton0.WAddr = ToshibaRobot(Z).JOG_Addr + 0.0
        PlcButton1.RAddr = ToshibaRobot(Z).JOG_Addr + 0.01
        PlcButton1.WAddr = ToshibaRobot(Z).JOG_Addr + 0.01
        PlcButton2.RAddr = ToshibaRobot(Z).JOG_Addr + 0.02
        PlcButton2.WAddr = ToshibaRobot(Z).JOG_Addr + 0.02
        PlcButton3.RAddr = ToshibaRobot(Z).JOG_Addr + 0.03
        PlcButton3.WAddr = ToshibaRobot(Z).JOG_Addr + 0.03
        PlcButton4.RAddr = ToshibaRobot(Z).JOG_Addr + 0.04
        PlcButton4.WAddr = ToshibaRobot(Z).JOG_Addr + 0.04
        PlcButton5.RAddr = ToshibaRobot(Z).JOG_Addr + 0.05
        PlcButton5.WAddr = ToshibaRobot(Z).JOG_Addr + 0.05
        PlcButton6.RAddr = ToshibaRobot(Z).JOG_Addr + 0.06
        PlcButton6.WAddr = ToshibaRobot(Z).JOG_Addr + 0.06
        PlcButton7.RAddr = ToshibaRobot(Z).JOG_Addr + 0.07
        PlcButton7.WAddr = ToshibaRobot(Z).JOG_Addr + 0.07
        ' Shows the stored jog speed. Checking one of RadioButton1 to 3 raises its CheckedChanged
        ' handler, which writes the same value back to JOG_Vel. A value matching no case leaves
        ' every button unchanged.
        Select Case ToshibaRobot(Z).JOG_Vel
            Case PLCAP.ToshibaRobot.VelMode.低速
                RadioButton1.Checked = True
            Case PLCAP.ToshibaRobot.VelMode.中速
                RadioButton2.Checked = True
            Case PLCAP.ToshibaRobot.VelMode.高速
                RadioButton3.Checked = True
        End Select

        ' Shows the stored coordinate mode through RadioButton4 to 7. A value that matches no case
        ' checks none of them.
        Select Case ToshibaRobot(Z).Coordinate
            Case PLCAP.ToshibaRobot.Coordinate_Mode.关节
                RadioButton4.Checked = True
            Case PLCAP.ToshibaRobot.Coordinate_Mode.工具
                RadioButton5.Checked = True
            Case PLCAP.ToshibaRobot.Coordinate_Mode.工件
                RadioButton6.Checked = True
            Case PLCAP.ToshibaRobot.Coordinate_Mode.世界
                RadioButton7.Checked = True
        End Select
        Timer1.Start()
    End Sub
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        ' The timer is stopped for the whole refresh and restarted on both the success path and
        ' the error path. Ticks therefore never overlap when a refresh runs long, and an exception
        ' does not end the polling.
        Timer1.Stop()
        Try
            ' Both servo buttons need the system to be ready. SVON is enabled only while SO_Open
            ' is false and SVOFF only while it is true, so at most one of them is usable. Alarm
            ' reset also needs an active alarm and RS_ALM not already set.
            SVON.EEnabled = ToshibaRobot(Z).System_State.系统RDY And Not ToshibaRobot(Z).SO_Open
            SVOFF.EEnabled = ToshibaRobot(Z).System_State.系统RDY And ToshibaRobot(Z).SO_Open
            错误复位.EEnabled = ToshibaRobot(Z).System_State.系统RDY And ToshibaRobot(Z).System_State.ALARM And Not ToshibaRobot(Z).RS_ALM
            ' The colours follow the real servo-ready state, not SO_Open. SVON turns green when
            ' the servo is ready, and SVOFF turns red when it is not.
            If ToshibaRobot(Z).System_State.伺服RDY Then
                SVON.BackColor = Color.LightGreen
            Else
                SVON.BackColor = SystemColors.Control
            End If
            If ToshibaRobot(Z).System_State.伺服RDY Then
                SVOFF.BackColor = SystemColors.Control
            Else
                SVOFF.BackColor = Color.Red
            End If
            ' The box is checked only while the TCP link is up and Pulse_200ms is high, so a live
            ' connection shows as a blinking mark. The text reports StTime in milliseconds.
            IP0.Checked = ToshibaRobot(Z).TcpConnect() And Pulse_200ms
            IP0.Text = "★Msg Wait " & ToshibaRobot(Z).StTime & "ms"
            Waiting.Checked = ToshibaRobot(Z).Waiting
            通讯故障.Checked = ToshibaRobot(Z).Tcp_Err >= 10

            ' Only the tab that is visible gets refreshed, which keeps the work per tick small.
            Select Case TabControl1.SelectedIndex
                Case 0
                    ' System inputs are read from bit indexes 16 to 29 of System_IN_233_264.
                    STROBE.Checked = ToshibaRobot(Z).System_State.System_IN_233_264(16)
                    PRG_RST.Checked = ToshibaRobot(Z).System_State.System_IN_233_264(17)
                    STEP_RST.Checked = ToshibaRobot(Z).System_State.System_IN_233_264(18)
                    CYC_RST.Checked = ToshibaRobot(Z).System_State.System_IN_233_264(19)
                    DO_RST.Checked = ToshibaRobot(Z).System_State.System_IN_233_264(20)
                    ALM_RST.Checked = ToshibaRobot(Z).System_State.System_IN_233_264(21)
                    RUN.Checked = ToshibaRobot(Z).System_State.System_IN_233_264(22)
                    EXT_SVON.Checked = ToshibaRobot(Z).System_State.System_IN_233_264(23)
                    STOP_.Checked = ToshibaRobot(Z).System_State.System_IN_233_264(24)
                    CYCLE.Checked = ToshibaRobot(Z).System_State.System_IN_233_264(25)
                    LOW_SPD.Checked = ToshibaRobot(Z).System_State.System_IN_233_264(26)
                    BREAK.Checked = ToshibaRobot(Z).System_State.System_IN_233_264(27)
                    SVOFF_.Checked = ToshibaRobot(Z).System_State.System_IN_233_264(28)
                    I_THACH.Checked = ToshibaRobot(Z).System_State.System_IN_233_264(29)

                    ' The system outputs use bit indexes 16 to 29, except index 27, which has no
                    ' indicator here.
                    EMG_ST.Checked = ToshibaRobot(Z).System_State.System_OUT_233_264(16)
                    SV_RDY.Checked = ToshibaRobot(Z).System_State.System_OUT_233_264(17)
                    ACK.Checked = ToshibaRobot(Z).System_State.System_OUT_233_264(18)
                    TEACH.Checked = ToshibaRobot(Z).System_State.System_OUT_233_264(19)
                    INT.Checked = ToshibaRobot(Z).System_State.System_OUT_233_264(20)
                    EXTSIG.Checked = ToshibaRobot(Z).System_State.System_OUT_233_264(21)
                    EXTHOST.Checked = ToshibaRobot(Z).System_State.System_OUT_233_264(22)
                    SYS_RDY.Checked = ToshibaRobot(Z).System_State.System_OUT_233_264(23)
                    AUTORUN.Checked = ToshibaRobot(Z).System_State.System_OUT_233_264(24)
                    CYC_END.Checked = ToshibaRobot(Z).System_State.System_OUT_233_264(25)
                    LOW_ST.Checked = ToshibaRobot(Z).System_State.System_OUT_233_264(26)
                    BT_ALM.Checked = ToshibaRobot(Z).System_State.System_OUT_233_264(28)
                    ALARM.Checked = ToshibaRobot(Z).System_State.System_OUT_233_264(29)

                    ' A state that matches no case leaves the previous label text in place. The
                    ' hand-pose label below behaves the same way.
                    Select Case ToshibaRobot(Z).System_State.执行状态
                        Case PLCAP.ToshibaRobot.StateType.Running
                            执行状态.Text = "运行"
                        Case PLCAP.ToshibaRobot.StateType.Stop_Continus
                            执行状态.Text = "暂停"
                        Case PLCAP.ToshibaRobot.StateType.Stop_Reset
                            执行状态.Text = "停止"
                        Case PLCAP.ToshibaRobot.StateType.Stop_Retry
                            执行状态.Text = "退回"
                    End Select
                    程序执行行号.Text = "程序执行行号:" & ToshibaRobot(Z).System_State.程序执行行
                    Select Case ToshibaRobot(Z).System_State.LeftRight
                        Case PLCAP.ToshibaRobot.LeftRightMode.左手
                            当前姿势.Text = "左手"
                        Case PLCAP.ToshibaRobot.LeftRightMode.右手
                            当前姿势.Text = "右手"
                    End Select
                    X轴.Text = "X轴: " & Format(ToshibaRobot(Z).System_State.X轴, 3) & "mm"
                    Y轴.Text = "Y轴: " & Format(ToshibaRobot(Z).System_State.Y轴, 3) & "mm"
                    Z轴.Text = "Z轴: " & Format(ToshibaRobot(Z).System_State.Z轴, 3) & "mm"
                    C轴.Text = "C轴: " & Format(ToshibaRobot(Z).System_State.C轴, 3) & "°"
                    关节1.Text = "关节1坐标: " & Format(ToshibaRobot(Z).System_State.关节1坐标, 3)
                    关节2.Text = "关节2坐标: " & Format(ToshibaRobot(Z).System_State.关节2坐标, 3)
                    关节3.Text = "关节3坐标: " & Format(ToshibaRobot(Z).System_State.关节3坐标, 3)
                    关节4.Text = "关节4坐标: " & Format(ToshibaRobot(Z).System_State.关节4坐标, 3)
                    扭矩1.Text = "关节1扭矩: " & Format(ToshibaRobot(Z).System_State.关节1扭矩, 3)
                    扭矩2.Text = "关节2扭矩: " & Format(ToshibaRobot(Z).System_State.关节2扭矩, 3)
                    扭矩3.Text = "关节3扭矩: " & Format(ToshibaRobot(Z).System_State.关节3扭矩, 3)
                    扭矩4.Text = "关节4扭矩: " & Format(ToshibaRobot(Z).System_State.关节4扭矩, 3)
                    ' The alarm list is cleared and rebuilt on every tick. A null array leaves the
                    ' list empty, and null entries inside the array are skipped.
                    If IsNothing(ToshibaRobot(Z).System_State.报警信息) Then
                        AlmInfo.Items.Clear()
                    Else
                        AlmInfo.Items.Clear()
                        For I = 0 To ToshibaRobot(Z).System_State.报警信息.Length - 1
                            If IsNothing(ToshibaRobot(Z).System_State.报警信息(I)) = False Then
                                AlmInfo.Items.Add(ToshibaRobot(Z).System_State.报警信息(I))
                            End If
                        Next

                    End If
                ' Each I/O tab fills its 64 lamps from two 32-element arrays. The first array
                ' drives indexes 0 to 31 and the second drives 32 to 63. For example, I = 5 sets
                ' X1(37) from IN_33_64(5).
                Case 1
                    For I = 0 To 31
                        X1(I).Checked = ToshibaRobot(Z).System_State.IN_1_32(I)
                        X1(I + 32).Checked = ToshibaRobot(Z).System_State.IN_33_64(I)
                    Next
                Case 2
                    For I = 0 To 31
                        X101(I).Checked = ToshibaRobot(Z).System_State.IN_101_132(I)
                        X101(I + 32).Checked = ToshibaRobot(Z).System_State.IN_133_164(I)
                    Next
                ' Tabs 3 and 6 use System_IN_233_264 and System_OUT_233_264 for their upper
                ' halves, which are the same arrays read by tab 0.
                Case 3
                    For I = 0 To 31
                        X201(I).Checked = ToshibaRobot(Z).System_State.System_IN_201_232(I)
                        X201(I + 32).Checked = ToshibaRobot(Z).System_State.System_IN_233_264(I)
                    Next
                Case 4
                    For I = 0 To 31
                        Y1(I).Checked = ToshibaRobot(Z).System_State.OUT_1_32(I)
                        Y1(I + 32).Checked = ToshibaRobot(Z).System_State.OUT_33_64(I)
                    Next
                Case 5
                    For I = 0 To 31
                        Y101(I).Checked = ToshibaRobot(Z).System_State.OUT_101_132(I)
                        Y101(I + 32).Checked = ToshibaRobot(Z).System_State.OUT_133_164(I)
                    Next
                Case 6
                    For I = 0 To 31
                        Y201(I).Checked = ToshibaRobot(Z).System_State.System_OUT_201_232(I)
                        Y201(I + 32).Checked = ToshibaRobot(Z).System_State.System_OUT_233_264(I)
                    Next
            End Select
            Timer1.Start()
        Catch ex As Exception
            ' MsgBox is modal, so polling stays paused until the dialog is closed. The timer then
            ' restarts.
            MsgBox(ex.ToString, vbOKOnly, "程序错误")
            Timer1.Start()
        End Try

    End Sub

    Private Sub SVON_Click(sender As Object, e As EventArgs) Handles SVON.Click
        ' Only sets the flag. On the next tick, the enable rule turns SVON off and SVOFF on while
        ' the system is ready.
        ToshibaRobot(Z).SO_Open = True '打开
    End Sub
    Private Sub SVOFF_Click(sender As Object, e As EventArgs) Handles SVOFF.Click
        ToshibaRobot(Z).SO_Open = False '关闭
    End Sub
    Private Sub 错误复位_Click(sender As Object, e As EventArgs) Handles 错误复位.Click
        ' RS_ALM is raised only while an alarm is active, and it is not cleared anywhere in this
        ' form.
        If ToshibaRobot(Z).System_State.ALARM = True Then
            ToshibaRobot(Z).RS_ALM = True
        End If
    End Sub
    Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox1.SelectedIndexChanged
        ' Z is updated first, so every later line refers to the newly selected robot.
        Z = ComboBox1.SelectedIndex
        ' Clears PanleEN on all robots and then sets it on the selected one, so exactly one robot
        ' carries the flag.
        For I = 0 To ToshibaRobot.Length - 1
            ToshibaRobot(I).PanleEN = False
        Next
        ToshibaRobot(Z).PanleEN = True
        ' If the matching button is already checked, setting Checked again would raise no event,
        ' so RT is called directly with the stored speed. Otherwise checking the button runs its
        ' CheckedChanged handler, which stores the same JOG_Vel and does not call RT.
        Select Case ToshibaRobot(Z).JOG_Vel
            Case PLCAP.ToshibaRobot.VelMode.低速
                If RadioButton1.Checked Then
                    ToshibaRobot(Z).RT(PLCAP.ToshibaRobot.VelMode.低速)
                Else
                    RadioButton1.Checked = True
                End If
            Case PLCAP.ToshibaRobot.VelMode.中速
                If RadioButton2.Checked Then
                    ToshibaRobot(Z).RT(PLCAP.ToshibaRobot.VelMode.中速)
                Else
                    RadioButton2.Checked = True
                End If
            Case PLCAP.ToshibaRobot.VelMode.高速
                If RadioButton3.Checked Then
                    ToshibaRobot(Z).RT(PLCAP.ToshibaRobot.VelMode.高速)
                Else
                    RadioButton3.Checked = True
                End If
        End Select

        ' Same pattern for the coordinate mode: SC is called with the stored mode only when its
        ' button was already checked. Otherwise that button is simply checked.
        Select Case ToshibaRobot(Z).Coordinate
            Case PLCAP.ToshibaRobot.Coordinate_Mode.关节
                If RadioButton4.Checked Then
                    ToshibaRobot(Z).SC(ToshibaRobot(Z).Coordinate)
                Else
                    RadioButton4.Checked = True
                End If
            Case PLCAP.ToshibaRobot.Coordinate_Mode.工具
                If RadioButton5.Checked Then
                    ToshibaRobot(Z).SC(ToshibaRobot(Z).Coordinate)
                Else
                    RadioButton5.Checked = True
                End If
            Case PLCAP.ToshibaRobot.Coordinate_Mode.工件
                If RadioButton6.Checked Then
                    ToshibaRobot(Z).SC(ToshibaRobot(Z).Coordinate)
                Else
                    RadioButton6.Checked = True
                End If
            Case PLCAP.ToshibaRobot.Coordinate_Mode.世界
                If RadioButton7.Checked Then
                    ToshibaRobot(Z).SC(ToshibaRobot(Z).Coordinate)
                Else
                    RadioButton7.Checked = True
                End If
        End Select

        ' Rebinds the preset-angle input and the eight jog buttons to the new robot's addresses,
        ' using the same offsets as Form_Load.
        PlcNumInput17.Addr = ToshibaRobot(Z).PresetAngleAddr
        PlcButton0.RAddr = ToshibaRobot(Z).JOG_Addr + 0.0
        PlcButton0.WAddr = ToshibaRobot(Z).JOG_Addr + 0.0
        PlcButton1.RAddr = ToshibaRobot(Z).JOG_Addr + 0.01
        PlcButton1.WAddr = ToshibaRobot(Z).JOG_Addr + 0.01
        PlcButton2.RAddr = ToshibaRobot(Z).JOG_Addr + 0.02
        PlcButton2.WAddr = ToshibaRobot(Z).JOG_Addr + 0.02
        PlcButton3.RAddr = ToshibaRobot(Z).JOG_Addr + 0.03
        PlcButton3.WAddr = ToshibaRobot(Z).JOG_Addr + 0.03
        PlcButton4.RAddr = ToshibaRobot(Z).JOG_Addr + 0.04
        PlcButton4.WAddr = ToshibaRobot(Z).JOG_Addr + 0.04
        PlcButton5.RAddr = ToshibaRobot(Z).JOG_Addr + 0.05
        PlcButton5.WAddr = ToshibaRobot(Z).JOG_Addr + 0.05
        PlcButton6.RAddr = ToshibaRobot(Z).JOG_Addr + 0.06
        PlcButton6.WAddr = ToshibaRobot(Z).JOG_Addr + 0.06
        PlcButton7.RAddr = ToshibaRobot(Z).JOG_Addr + 0.07
        PlcButton7.WAddr = ToshibaRobot(Z).JOG_Addr + 0.07
    End Sub

    Private Sub RadioButton1_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton1.CheckedChanged
        ' CheckedChanged fires on both check and uncheck. Writing only when Checked stops the
        ' button being unchecked from overwriting the new speed. The value goes to whichever robot
        ' Z currently selects.
        If RadioButton1.Checked Then
            ToshibaRobot(Z).JOG_Vel = PLCAP.ToshibaRobot.VelMode.低速
        End If
    End Sub

    Private Sub RadioButton2_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton2.CheckedChanged
        If RadioButton2.Checked Then
            ToshibaRobot(Z).JOG_Vel = PLCAP.ToshibaRobot.VelMode.中速
        End If
    End Sub

    Private Sub RadioButton3_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton3.CheckedChanged
        If RadioButton3.Checked Then
            ToshibaRobot(Z).JOG_Vel = PLCAP.ToshibaRobot.VelMode.高速
        End If
    End Sub
End Class
