' Copies motion-card state from XTControler.Card into IOForm and CCDForm controls, and turns jog
' button presses into jog flags on a card axis. For IOForm the order matters: IOFormCheck3 fills
' the axis combo box and selects its first entry, IOFormCheck1 turns that selection into AxisNum
' and shows the axis parameters, and IOFormCheck0 then reads every status value through AxisNum.
' The jog handlers pick the axis from the last two decimal digits of an address, write a log entry
' through AddLog and then set or clear JOG_P or JOG_N. While DotBusy is set, each of the four jog
' handlers returns at once. On CCDForm, CCDFormCheck1 stores reference positions and CCDFormCheck0
' reports the current real positions relative to them.
Imports System.Threading
Imports NationalInstruments.Vision.Analysis
Imports NationalInstruments.Vision.Common
Imports NationalInstruments.Vision
Imports System.Runtime.InteropServices
Partial Public Class PLC
    ''' <summary>
    ''' Passed as the log type by PLCButtonJog_Fast, where the other jog handlers pass
    ''' Log_db.LogType.Program0.
    ''' </summary>
    Friend Shared ProgramNum As Integer
    ''' <summary>
    ''' Target positions at or beyond plus or minus this value are shown as a fixed text in
    ''' IOFormCheck0 instead of as a number.
    ''' </summary>
    Public Const Infinite As Double = 1.0E+20
    ''' <summary>
    ''' Put at the start of every log line written by the jog handlers.
    ''' </summary>
    Public Shared LoginName As String
    ''' <summary>
    ''' When True, the four jog start and stop handlers exit before logging or changing any flag;
    ''' PLCButtonJog_Fast and the JOG_P, JOG_N and JOG_Fast properties do not check it.
    ''' </summary>
    Public Shared DotBusy As Boolean
    Public Shared X As BitClass
    Public Shared Y As BitClass

    '/ <summary>
    '/ 通知IOForm读取一次状态
    '/ </summary>
    Friend Shared Sub IOFormCheck0(ByRef Form As IOForm)
        Dim Card = XTControler.Card
        With Form
            ' Only tab index 3 is filled in; with any other tab selected nothing on the form is
            ' written.
            Select Case .TabControl1.SelectedIndex
                Case 3
                    .Home_OK.Checked = Card.Axis(.AxisNum).Home_OK
                    .Homeing.Checked = Card.Axis(.AxisNum).Homeing
                    .Busy.Checked = Card.Axis(.AxisNum).Busy
                    .JOG_P.Checked = Card.Axis(.AxisNum).JOG_P
                    .JOG_N.Checked = Card.Axis(.AxisNum).JOG_N
                    ' This flag is shared by all axes, so the box shows the same value whichever
                    ' axis is chosen.
                    .JOG_Fast_0.Checked = XT_Axis.JOG_Fast_Flag
                    .RDY.Checked = Card.Axis(.AxisNum).RDY.Input
                    .INP.Checked = Card.Axis(.AxisNum).INP.Input
                    .ALM.Checked = Card.Axis(.AxisNum).ALM.Input
                    .EL_P.Checked = Card.Axis(.AxisNum).EL_P.Input
                    .EL_N.Checked = Card.Axis(.AxisNum).EL_N.Input
                    .Home.Checked = Card.Axis(.AxisNum).Home.Input
                    ' Inverted: the Emg box is checked when the card's EMG input reads False.
                    .Emg.Checked = Not (XTControler.Card.EMG.Input)
                    ' Shows the enable output the program drives, not an input read from the
                    ' drive.
                    .Enable.Checked = Card.Axis(.AxisNum).AxisEnable.Out
                    ' The sixteen point slots 0 to 15 each have their own run box, flag box,
                    ' position, velocity and note control, filled by index in the lines below.
                    .DotRun00.Checked = Card.Axis(.AxisNum).DotRun(0)
                    .DotRun01.Checked = Card.Axis(.AxisNum).DotRun(1)
                    .DotRun02.Checked = Card.Axis(.AxisNum).DotRun(2)
                    .DotRun03.Checked = Card.Axis(.AxisNum).DotRun(3)
                    .DotRun04.Checked = Card.Axis(.AxisNum).DotRun(4)
                    .DotRun05.Checked = Card.Axis(.AxisNum).DotRun(5)
                    .DotRun06.Checked = Card.Axis(.AxisNum).DotRun(6)
                    .DotRun07.Checked = Card.Axis(.AxisNum).DotRun(7)
                    .DotRun08.Checked = Card.Axis(.AxisNum).DotRun(8)
                    .DotRun09.Checked = Card.Axis(.AxisNum).DotRun(9)
                    .DotRun10.Checked = Card.Axis(.AxisNum).DotRun(10)
                    .DotRun11.Checked = Card.Axis(.AxisNum).DotRun(11)
                    .DotRun12.Checked = Card.Axis(.AxisNum).DotRun(12)
                    .DotRun13.Checked = Card.Axis(.AxisNum).DotRun(13)
                    .DotRun14.Checked = Card.Axis(.AxisNum).DotRun(14)
                    .DotRun15.Checked = Card.Axis(.AxisNum).DotRun(15)
                    .DotFlag00.Checked = Card.Axis(.AxisNum).DotFlag(0)
                    .DotFlag01.Checked = Card.Axis(.AxisNum).DotFlag(1)
                    .DotFlag02.Checked = Card.Axis(.AxisNum).DotFlag(2)
                    .DotFlag03.Checked = Card.Axis(.AxisNum).DotFlag(3)
                    .DotFlag04.Checked = Card.Axis(.AxisNum).DotFlag(4)
                    .DotFlag05.Checked = Card.Axis(.AxisNum).DotFlag(5)
                    .DotFlag06.Checked = Card.Axis(.AxisNum).DotFlag(6)
                    .DotFlag07.Checked = Card.Axis(.AxisNum).DotFlag(7)
                    .DotFlag08.Checked = Card.Axis(.AxisNum).DotFlag(8)
                    .DotFlag09.Checked = Card.Axis(.AxisNum).DotFlag(9)
                    .DotFlag10.Checked = Card.Axis(.AxisNum).DotFlag(10)
                    .DotFlag11.Checked = Card.Axis(.AxisNum).DotFlag(11)
                    .DotFlag12.Checked = Card.Axis(.AxisNum).DotFlag(12)
                    .DotFlag13.Checked = Card.Axis(.AxisNum).DotFlag(13)
                    .DotFlag14.Checked = Card.Axis(.AxisNum).DotFlag(14)
                    .DotFlag15.Checked = Card.Axis(.AxisNum).DotFlag(15)
                    .Pos00.Text = Format(Card.Axis(.AxisNum).DotPosition(0), 4)
                    .Pos01.Text = Format(Card.Axis(.AxisNum).DotPosition(1), 4)
                    .Pos02.Text = Format(Card.Axis(.AxisNum).DotPosition(2), 4)
                    .Pos03.Text = Format(Card.Axis(.AxisNum).DotPosition(3), 4)
                    .Pos04.Text = Format(Card.Axis(.AxisNum).DotPosition(4), 4)
                    .Pos05.Text = Format(Card.Axis(.AxisNum).DotPosition(5), 4)
                    .Pos06.Text = Format(Card.Axis(.AxisNum).DotPosition(6), 4)
                    .Pos07.Text = Format(Card.Axis(.AxisNum).DotPosition(7), 4)
                    .Pos08.Text = Format(Card.Axis(.AxisNum).DotPosition(8), 4)
                    .Pos09.Text = Format(Card.Axis(.AxisNum).DotPosition(9), 4)
                    .Pos10.Text = Format(Card.Axis(.AxisNum).DotPosition(10), 4)
                    .Pos11.Text = Format(Card.Axis(.AxisNum).DotPosition(11), 4)
                    .Pos12.Text = Format(Card.Axis(.AxisNum).DotPosition(12), 4)
                    .Pos13.Text = Format(Card.Axis(.AxisNum).DotPosition(13), 4)
                    .Pos14.Text = Format(Card.Axis(.AxisNum).DotPosition(14), 4)
                    .Pos15.Text = Format(Card.Axis(.AxisNum).DotPosition(15), 4)
                    .Vel00.Text = Format(Card.Axis(.AxisNum).DotMaxVel(0), 3)
                    .Vel01.Text = Format(Card.Axis(.AxisNum).DotMaxVel(1), 3)
                    .Vel02.Text = Format(Card.Axis(.AxisNum).DotMaxVel(2), 3)
                    .Vel03.Text = Format(Card.Axis(.AxisNum).DotMaxVel(3), 3)
                    .Vel04.Text = Format(Card.Axis(.AxisNum).DotMaxVel(4), 3)
                    .Vel05.Text = Format(Card.Axis(.AxisNum).DotMaxVel(5), 3)
                    .Vel06.Text = Format(Card.Axis(.AxisNum).DotMaxVel(6), 3)
                    .Vel07.Text = Format(Card.Axis(.AxisNum).DotMaxVel(7), 3)
                    .Vel08.Text = Format(Card.Axis(.AxisNum).DotMaxVel(8), 3)
                    .Vel09.Text = Format(Card.Axis(.AxisNum).DotMaxVel(9), 3)
                    .Vel10.Text = Format(Card.Axis(.AxisNum).DotMaxVel(10), 3)
                    .Vel11.Text = Format(Card.Axis(.AxisNum).DotMaxVel(11), 3)
                    .Vel12.Text = Format(Card.Axis(.AxisNum).DotMaxVel(12), 3)
                    .Vel13.Text = Format(Card.Axis(.AxisNum).DotMaxVel(13), 3)
                    .Vel14.Text = Format(Card.Axis(.AxisNum).DotMaxVel(14), 3)
                    .Vel15.Text = Format(Card.Axis(.AxisNum).DotMaxVel(15), 3)
                    .Note00.Text = Card.Axis(.AxisNum).DotNote(0)
                    .Note01.Text = Card.Axis(.AxisNum).DotNote(1)
                    .Note02.Text = Card.Axis(.AxisNum).DotNote(2)
                    .Note03.Text = Card.Axis(.AxisNum).DotNote(3)
                    .Note04.Text = Card.Axis(.AxisNum).DotNote(4)
                    .Note05.Text = Card.Axis(.AxisNum).DotNote(5)
                    .Note06.Text = Card.Axis(.AxisNum).DotNote(6)
                    .Note07.Text = Card.Axis(.AxisNum).DotNote(7)
                    .Note08.Text = Card.Axis(.AxisNum).DotNote(8)
                    .Note09.Text = Card.Axis(.AxisNum).DotNote(9)
                    .Note10.Text = Card.Axis(.AxisNum).DotNote(10)
                    .Note11.Text = Card.Axis(.AxisNum).DotNote(11)
                    .Note12.Text = Card.Axis(.AxisNum).DotNote(12)
                    .Note13.Text = Card.Axis(.AxisNum).DotNote(13)
                    .Note14.Text = Card.Axis(.AxisNum).DotNote(14)
                    .Note15.Text = Card.Axis(.AxisNum).DotNote(15)
                    ' Shows the RunState value through ToString.
                    .RunState.Text = Card.Axis(.AxisNum).RunState.ToString
                    ' Text is shown only while the handwheel is enabled, built from the control's
                    ' Headlinet prefix plus the channel; otherwise the label is blanked so an old
                    ' channel does not stay on screen.
                    If Card.Axis(.AxisNum).HandWheel_EN Then
                        .HandWheel.Text = .HandWheel.Headlinet &
                                          Card.Axis(.AxisNum).HandWheel_CH
                    Else
                        .HandWheel.Text = ""
                    End If
                    ' Joins global strings 230, 231, 232 and 238 with the axis type, node number,
                    ' ID and thread into one label.
                    .TypeLabel.Text = $"{GetGlobalStrings(230)}{Card.Axis(.AxisNum).Type.ToString}{GetGlobalStrings(231)}{Card.Axis(.AxisNum).NodeNum}{GetGlobalStrings(232)}{Card.Axis(.AxisNum).ID}{GetGlobalStrings(238)}{Card.Axis(.AxisNum).Thread}"
                    ' The three branches below have the same layout and differ only in which
                    ' GetGlobalStrings entries give the unit texts (239 to 252, 253 to 258, 259 to
                    ' 264). If Unit matches none of UnitStr(0) to UnitStr(2), the unit, speed,
                    ' target, position and encoder labels are left with their earlier text.
                    Select Case Card.Axis(.AxisNum).Unit
                        Case XTControler.UnitStr(0)
                            .Units_pls.Text = $"{GetGlobalStrings(239)}"
                            .AccLabel.Text = $"{GetGlobalStrings(240)}"
                            .Speed.Text = .Speed.Headlinet &
                                          Format(Card.Axis(.AxisNum).Current_Speed, 6) &
                                          $"{GetGlobalStrings(249)}"
                            ' Example: a target of 1.0E+20 shows string 250, -1.0E+20 shows string
                            ' 251, and 12.5 shows the formatted number followed by string 252.
                            Select Case (Card.Axis(.AxisNum).Target_Position)
                                Case Is >= Infinite
                                    .TargetEndPos.Text = .TargetEndPos.Headlinet & $"{GetGlobalStrings(250)}"
                                Case Is <= -Infinite
                                    .TargetEndPos.Text = .TargetEndPos.Headlinet & $"{GetGlobalStrings(251)}"
                                Case Else
                                    .TargetEndPos.Text = .TargetEndPos.Headlinet &
                                                         Format(Card.Axis(.AxisNum).Target_Position, 6) &
                                                         $"{GetGlobalStrings(252)}"
                            End Select
                            .Position.Text = .Position.Headlinet &
                                             Format(Card.Axis(.AxisNum).Position, 6) &
                                             $"{GetGlobalStrings(252)}"
                            ' A negative EncoderID hides the encoder label; zero or more shows the
                            ' encoder position with the same unit text as Position.
                            If Card.Axis(.AxisNum).EncoderID >= 0 Then
                                .EncoderPos.Visible = True
                                .EncoderPos.Text = .EncoderPos.Headlinet &
                                                   Format(Card.Axis(.AxisNum).EncoderPos, 6) &
                                                   $"{GetGlobalStrings(252)}"
                            Else
                                .EncoderPos.Visible = False
                            End If
                        ' Second unit: the same steps with strings 253 to 258.
                        Case XTControler.UnitStr(1)
                            .Units_pls.Text = $"{GetGlobalStrings(253)}"
                            .AccLabel.Text = $"{GetGlobalStrings(254)}"
                            .Speed.Text = .Speed.Headlinet &
                                          Format(Card.Axis(.AxisNum).Current_Speed, 6) &
                                          $"{GetGlobalStrings(255)}"
                            Select Case (Card.Axis(.AxisNum).Target_Position)
                                Case Is >= Infinite
                                    .TargetEndPos.Text = .TargetEndPos.Headlinet & $"{GetGlobalStrings(256)}"
                                Case Is <= -Infinite
                                    .TargetEndPos.Text = .TargetEndPos.Headlinet & $"{GetGlobalStrings(257)}"
                                Case Else
                                    .TargetEndPos.Text = .TargetEndPos.Headlinet &
                                                         Format(Card.Axis(.AxisNum).Target_Position, 6) &
                                                         $"{GetGlobalStrings(258)}"
                            End Select
                            .Position.Text = .Position.Headlinet &
                                             Format(Card.Axis(.AxisNum).Position, 6) &
                                             $"{GetGlobalStrings(258)}"
                            If Card.Axis(.AxisNum).EncoderID >= 0 Then
                                .EncoderPos.Visible = True
                                .EncoderPos.Text = .EncoderPos.Headlinet &
                                                   Format(Card.Axis(.AxisNum).EncoderPos, 6) &
                                                   $"{GetGlobalStrings(258)}"
                            Else
                                .EncoderPos.Visible = False
                            End If
                        ' Third unit: the same steps with strings 259 to 264.
                        Case XTControler.UnitStr(2)
                            .Units_pls.Text = $"{GetGlobalStrings(259)}"
                            .AccLabel.Text = $"{GetGlobalStrings(260)}"
                            .Speed.Text = .Speed.Headlinet &
                                          Format(Card.Axis(.AxisNum).Current_Speed, 6) &
                                          $"{GetGlobalStrings(261)}"
                            Select Case (Card.Axis(.AxisNum).Target_Position)
                                Case Is >= Infinite
                                    .TargetEndPos.Text = .TargetEndPos.Headlinet & $"{GetGlobalStrings(262)}"
                                Case Is <= -Infinite
                                    .TargetEndPos.Text = .TargetEndPos.Headlinet & $"{GetGlobalStrings(263)}"
                                Case Else
                                    .TargetEndPos.Text = .TargetEndPos.Headlinet &
                                                         Format(Card.Axis(.AxisNum).Target_Position, 6) &
                                                         $"{GetGlobalStrings(264)}"
                            End Select
                            .Position.Text = .Position.Headlinet &
                                             Format(Card.Axis(.AxisNum).Position, 6) &
                                             $"{GetGlobalStrings(264)}"
                            If Card.Axis(.AxisNum).EncoderID >= 0 Then
                                .EncoderPos.Visible = True
                                .EncoderPos.Text = .EncoderPos.Headlinet &
                                                   Format(Card.Axis(.AxisNum).EncoderPos, 6) &
                                                   $"{GetGlobalStrings(264)}"
                            Else
                                .EncoderPos.Visible = False
                            End If
                    End Select
            End Select
        End With
        ' Clears only the local variable; XTControler.Card itself is not changed.
        Card = Nothing
    End Sub


    '/ <summary>
    '/下拉选择轴后读取一次轴相关参数
    '/ </summary>
    Friend Shared Sub IOFormCheck1(ByRef Form As IOForm)
        Dim Card = XTControler.Card
        With Form
            .AxisNum = .MyComboBox2.SelectedIndex
            .Remarks.Text = Card.Axis(.AxisNum).Remarks
            .Acc.Text = CStr(Card.Axis(.AxisNum).Acc)
            ' Pulses per distance unit, PPR divided by TurnDistance: for example PPR 10000 and
            ' TurnDistance 5 give 2000. The / operator gives a Double, so a TurnDistance of 0
            ' leads to an infinite or NaN value rather than an integer division error.
            .Units.Text = Format(Card.Axis(.AxisNum).PPR /
                                 Card.Axis(.AxisNum).TurnDistance, 3)
        End With
        Card = Nothing
    End Sub
    ''' <summary>
    ''' Rebuilds the axis list. Each item shows the axis's Num, but its position in the list is the
    ''' loop index i, which is what IOFormCheck1 uses.
    ''' </summary>
    Friend Shared Sub IOFormCheck3(ByRef Form As IOForm)
        With Form
            .MyComboBox2.Items.Clear()
            Dim Card = XTControler.Card
            For i = 0 To Card.AxisCount - 1
                .MyComboBox2.Items.Add(Card.Axis(i).Num)
            Next
            Card = Nothing
            ' With no axes on the card nothing is selected, so AxisNum is not set through this
            ' path.
            If .MyComboBox2.Items.Count > 0 Then
                .MyComboBox2.SelectedIndex = 0
            End If
        End With
    End Sub

    ''' <summary>
    ''' Gives each axis position relative to the reference stored by CCDFormCheck1: current
    ''' RealPosition minus the reference, or the reverse when the Negate flag is set. Example:
    ''' RealPosition 105.2 with AxisX_Pos 100 gives X = 5.2, or -5.2 when AxisX_Negate is True. A
    ''' negative axis index leaves that coordinate unchanged.
    ''' </summary>
    Friend Shared Sub CCDFormCheck0(ByRef Form As CCDForm)
        With Form
            If .AxisX >= 0 Then
                If .AxisX_Negate Then
                    .Axis_Pos.X = .AxisX_Pos - XTControler.Card.Axis(.AxisX).RealPosition
                Else
                    .Axis_Pos.X = XTControler.Card.Axis(.AxisX).RealPosition - .AxisX_Pos
                End If
            End If
            If .AxisY >= 0 Then
                If .AxisY_Negate Then
                    .Axis_Pos.Y = .AxisY_Pos - XTControler.Card.Axis(.AxisY).RealPosition
                Else
                    .Axis_Pos.Y = XTControler.Card.Axis(.AxisY).RealPosition - .AxisY_Pos
                End If
            End If
        End With
    End Sub


    ''' <summary>
    ''' Stores each configured axis's current RealPosition as its reference, so a CCDFormCheck0 call
    ''' straight afterwards gives 0 for that coordinate; a negative axis index keeps the old
    ''' reference.
    ''' </summary>
    Friend Shared Sub CCDFormCheck1(ByRef Form As CCDForm)
        With Form
            If .AxisX >= 0 Then .AxisX_Pos = XTControler.Card.Axis(.AxisX).RealPosition
            If .AxisY >= 0 Then .AxisY_Pos = XTControler.Card.Axis(.AxisY).RealPosition
        End With
    End Sub
    ''' <summary>
    ''' Starts positive jog on axis Addr Mod 100, so address 1203 selects axis 3. The press is
    ''' ignored, with no log entry, when DotBusy is set or when EL(0) or R_EL(0) is True.
    ''' </summary>
    Friend Shared Sub PLCButtonJog_P(ByVal Name As String, ByVal Addr As Integer)
        If DotBusy Then
            Exit Sub
        End If
        Dim Card = XTControler.Card
        ' Index 0 of EL and R_EL is checked for the positive direction; PLCButtonJog_N checks
        ' index 1.
        If Not (Card.Axis(Addr Mod 100).EL(0)) And Not (Card.Axis(Addr Mod 100).R_EL(0)) Then
            ' The log records the JOG_P value before it changes, followed by string 268, which is
            ' the text also used when the fast jog flag is turned on. Addr Mod 100 Mod 100 is the
            ' same number as Addr Mod 100.
            AddLog(LoginName & GetGlobalStrings(265) & Name & GetGlobalStrings(266) & CStr(Addr Mod 100 Mod 100) & GetGlobalStrings(267) & Card.Axis(Addr Mod 100).JOG_P.ToString & GetGlobalStrings(268), Log_db.LogType.Program0)

            ' With a linked axis (Jog_Link_AxisNum of zero or more), JOG_Px is set along with
            ' JOG_P; otherwise only JOG_P is set.
            If Card.Axis(Addr Mod 100).Jog_Link_AxisNum >= 0 Then
                Card.Axis(Addr Mod 100).JOG_P = True
                Card.Axis(Addr Mod 100).JOG_Px = True
            Else
                Card.Axis(Addr Mod 100).JOG_P = True
            End If
        End If
        Card = Nothing
    End Sub
    ''' <summary>
    ''' Ends positive jog on axis Addr Mod 100. Unlike the start handler it does not check limits,
    ''' so a stop always goes through unless DotBusy is set; the log uses string 269, the text for
    ''' turning off.
    ''' </summary>
    Friend Shared Sub PLCButtonJog_P_Stop(ByVal Name As String, ByVal Addr As Integer)
        If DotBusy Then
            Exit Sub
        End If
        Dim Card = XTControler.Card
        AddLog(LoginName & GetGlobalStrings(265) & Name & GetGlobalStrings(266) & CStr(Addr Mod 100) & GetGlobalStrings(267) & Card.Axis(Addr Mod 100).JOG_P.ToString & GetGlobalStrings(269), Log_db.LogType.Program0)

        ' Both branches clear only JOG_P; this handler does not change JOG_Px.
        If Card.Axis(Addr Mod 100).Jog_Link_AxisNum >= 0 Then
            Card.Axis(Addr Mod 100).JOG_P = False
        Else
            Card.Axis(Addr Mod 100).JOG_P = False
        End If
        Card = Nothing
    End Sub
    ''' <summary>
    ''' Mirror of PLCButtonJog_P for the negative direction: it checks EL(1) and R_EL(1), logs with
    ''' string 270 in place of 267, and sets JOG_N, plus JOG_Nx when a linked axis is set.
    ''' </summary>
    Friend Shared Sub PLCButtonJog_N(ByVal Name As String, ByVal Addr As Integer)
        If DotBusy Then
            Exit Sub
        End If
        Dim Card = XTControler.Card
        If Not (Card.Axis(Addr Mod 100).EL(1)) And Not (Card.Axis(Addr Mod 100).R_EL(1)) Then
            AddLog(LoginName & GetGlobalStrings(265) & Name & GetGlobalStrings(266) & CStr(Addr Mod 100 Mod 100) & GetGlobalStrings(270) & Card.Axis(Addr Mod 100).JOG_N.ToString & GetGlobalStrings(268), Log_db.LogType.Program0)

            If Card.Axis(Addr Mod 100).Jog_Link_AxisNum >= 0 Then
                Card.Axis(Addr Mod 100).JOG_N = True
                Card.Axis(Addr Mod 100).JOG_Nx = True
            Else
                Card.Axis(Addr Mod 100).JOG_N = True
            End If
        End If
        Card = Nothing
    End Sub
    ''' <summary>
    ''' Mirror of PLCButtonJog_P_Stop for the negative direction: it logs with strings 270 and 269
    ''' and clears only JOG_N.
    ''' </summary>
    Friend Shared Sub PLCButtonJog_N_Stop(ByVal Name As String, ByVal Addr As Integer)
        If DotBusy Then
            Exit Sub
        End If
        Dim Card = XTControler.Card
        AddLog(LoginName & GetGlobalStrings(265) & Name & GetGlobalStrings(266) & CStr(Addr Mod 100) & GetGlobalStrings(270) & Card.Axis(Addr Mod 100).JOG_N.ToString & GetGlobalStrings(269), Log_db.LogType.Program0)

        If Card.Axis(Addr Mod 100).Jog_Link_AxisNum >= 0 Then
            Card.Axis(Addr Mod 100).JOG_N = False
        Else
            Card.Axis(Addr Mod 100).JOG_N = False
        End If
        Card = Nothing
    End Sub
    ''' <summary>
    ''' State 0 turns fast jog off, 1 turns it on, and any other value toggles it. Each case logs
    ''' the old value first; the toggle case adds the new value's text instead of string 268 or 269.
    ''' DotBusy is not checked here.
    ''' </summary>
    Friend Shared Sub PLCButtonJog_Fast(Type As String, State As Integer, Name As String)
        Select Case State
            Case 0
                AddLog(LoginName & GetGlobalStrings(271) & Type & GetGlobalStrings(271) & Name & GetGlobalStrings(272) & XT_Axis.JOG_Fast_Flag.ToString & (GetGlobalStrings(269)), ProgramNum)
                XT_Axis.JOG_Fast_Flag = False
            Case 1
                AddLog(LoginName & GetGlobalStrings(271) & Type & GetGlobalStrings(271) & Name & GetGlobalStrings(272) & XT_Axis.JOG_Fast_Flag.ToString & (GetGlobalStrings(268)), ProgramNum)
                XT_Axis.JOG_Fast_Flag = True
            Case Else
                AddLog(LoginName & GetGlobalStrings(271) & Type & GetGlobalStrings(271) & Name & GetGlobalStrings(272) & XT_Axis.JOG_Fast_Flag.ToString & (Not XT_Axis.JOG_Fast_Flag).ToString, ProgramNum)
                XT_Axis.JOG_Fast_Flag = Not XT_Axis.JOG_Fast_Flag
        End Select
    End Sub
    ''' <summary>
    ''' Reads or writes the jog flag of axis Addr Mod 100 with no limit check or log entry. The
    ''' getter returns False when the card has no axes instead of indexing an empty collection; the
    ''' setter has no such check.
    ''' </summary>
    Friend Shared Property JOG_P(ByVal Addr As Integer) As Boolean
        Get
            If XTControler.Card.Axis.Count > 0 Then
                Return XTControler.Card.Axis(Addr Mod 100).JOG_P
            Else
                Return False
            End If
        End Get
        Set(value As Boolean)
            XTControler.Card.Axis(Addr Mod 100).JOG_P = value
        End Set
    End Property
    ''' <summary>
    ''' Same as JOG_P for the negative direction: the getter returns False when there are no axes,
    ''' and the setter writes JOG_N of axis Addr Mod 100 directly.
    ''' </summary>
    Friend Shared Property JOG_N(ByVal Addr As Integer) As Boolean
        Get
            If XTControler.Card.Axis.Count > 0 Then
                Return XTControler.Card.Axis(Addr Mod 100).JOG_N
            Else
                Return False
            End If
        End Get
        Set(value As Boolean)
            XTControler.Card.Axis(Addr Mod 100).JOG_N = value
        End Set
    End Property
    ''' <summary>
    ''' Reads or writes the single fast jog flag shared by all axes, without the logging done by
    ''' PLCButtonJog_Fast.
    ''' </summary>
    Friend Shared Property JOG_Fast As Boolean
        Get
            Return XT_Axis.JOG_Fast_Flag
        End Get
        Set(value As Boolean)
            XT_Axis.JOG_Fast_Flag = value
        End Set
    End Property
    Friend Shared Sub Axis_ALM_Clr()

    End Sub
End Class
