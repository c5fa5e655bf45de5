' Homes motion axes as a state machine that advances a little on each call. Homeing is polled
' repeatedly for one axis. When the axis's Homeing flag is set and the axis is idle, it starts the
' sequence for the axis's mode, either by queueing controller commands through XT_Home or by
' driving the axis's own outputs. It then waits on PLC timers and inputs before setting Home_OK or
' Home_ERR and clearing Homeing. Progress for every axis lives in one Static flag array indexed by
' Axis.Num, and timer slots come from PLC.InternalTimAddr, which each call advances.
' XT_Thread_Stop and the XT_Conti_Stop_List overloads build thread and axis ID lists for
' General_Stop.
Option Strict Off
Option Explicit On

Imports System.Linq.Expressions
Imports NationalInstruments
Imports XT_DryRoast
Imports XT_MotionControler_Client_Lib.XT_Controler
Imports XT_MotionControlerExtend_Client_Lib

Partial Public Class XTControler
    ''' <summary>
    ''' Must be called over and over for the same axis. Each call moves the axis's sequence on by at
    ''' most one or two transitions and then returns; nothing here waits.
    ''' </summary>
    Friend Shared Sub Homeing(ByRef Axis As XT_Axis)
        ' Static means one array shared by every axis and every call, sized from Card.AxisCount on
        ' first use, so Axis.Num must lie in 0..AxisCount-1. Each row holds five flags, and a new
        ' sequence starts only when all five are clear.
        Static [Step](Card.AxisCount - 1, 4) As Boolean
        ' Clearing the row whenever Homeing is false means a cancel, timeout or completion leaves
        ' the axis ready to restart from the first step on the next request.
        If Axis.Homeing = False Then
            [Step](Axis.Num, 0) = False
            [Step](Axis.Num, 1) = False
            [Step](Axis.Num, 2) = False
            [Step](Axis.Num, 3) = False
            [Step](Axis.Num, 4) = False
        End If
        ' The overall watchdog runs while Homeing is true, with preset 12000 in TIM_Type._10ms
        ' units, on the slot InternalTimAddr points at on entry.
        PLC.Tim(Axis.Homeing, PLC.InternalTimAddr, 12000, TIM_Type._10ms, Module1.Dir._Sub)
        ' This is checked before the timeout below, so if both hold in one call the timeout wins
        ' and Home_ERR ends up true.
        If Axis.ALMClr.Out Then
            Axis.Home_ERR = False
        End If
        ' On timeout the request is dropped, and the next call's reset at the top clears this
        ' axis's step flags.
        If PLC.T(PLC.InternalTimAddr).Out Then
            Axis.Home_ERR = True
            Axis.Homeing = False
        End If
        ' Moves past the watchdog slot, so the mode branches below use the following slots.
        PLC.InternalTimAddr = PLC.InternalTimAddr + 1
        Select Case Axis.Type
            Case XT_Axis.AxisType.PLC
                Select Case Axis.Home_Mode
                    Case Home_Mode.反限回零
                        ' This step 0 to step 1 move sits before the start block, so a sequence
                        ' started in this call can only advance on a later call that sees Busy
                        ' false.
                        If [Step](Axis.Num, 0) = True And Axis.Busy = False Then
                            [Step](Axis.Num, 0) = False
                            [Step](Axis.Num, 1) = True
                        End If
                        ' Homing is cancelled here for a negative-limit type ordered after
                        ' Unit_Type.NO, so from this branch XT_Home never receives such a type.
                        If Axis.EL_N.Type > Unit_Type.NO And Axis.Home_Mode = Home_Mode.反限回零 Then
                            Axis.Homeing = False
                        End If
                        ' Start needs the request set, all five flags clear and the axis idle.
                        ' Results and soft-limit enables are cleared before the commands are
                        ' queued, so no stale Home_OK shows during the move.
                        If Axis.Homeing = True And [Step](Axis.Num, 0) = False And [Step](Axis.Num, 1) = False And [Step](Axis.Num, 2) = False And [Step](Axis.Num, 3) = False And [Step](Axis.Num, 4) = False And Axis.Busy = False Then
                            Axis.Home_OK = False
                            Axis.Home_ERR = False
                            Axis.R_EL_P_EN = False
                            Axis.R_EL_N_EN = False
                            XT_Home(Axis)
                            [Step](Axis.Num, 0) = True
                        End If
                        ' Settle timer: step 1 must hold with the axis not busy for 200 _10ms
                        ' units in a row before the result is judged.
                        PLC.Tim(([Step](Axis.Num, 1) = True) And Axis.Busy = False, PLC.InternalTimAddr, 200, TIM_Type._10ms, Module1.Dir._Sub)
                        ' After settling, both limit inputs must read inactive. If either is still
                        ' active, the sequence ends with Home_ERR instead of Home_OK.
                        If ([Step](Axis.Num, 1) = True) And PLC.T(PLC.InternalTimAddr).Out Then
                            If Axis.EL_P.Input = False And Axis.EL_N.Input = False Then
                                [Step](Axis.Num, 1) = False
                                Axis.Home_OK = True
                                Axis.Homeing = False
                                ' Zero here matches XT_Home, which calls SET_AXIS_ZEROS with 0 in
                                ' this mode. The encoder count is only touched when EncoderID is
                                ' not negative.
                                Axis.Position = 0
                                If Not Axis.EncoderID < 0 Then
                                    Axis.EncoderPos = 0
                                End If
                                ' Soft limits are enabled only for a non-empty range. For example,
                                ' UP 300 and Down 0 enables both, while UP 0 and Down 0 disables
                                ' both.
                                If Axis.RLimit_UP > Axis.RLimit_Down Then
                                    Axis.R_EL_P_EN = True
                                    Axis.R_EL_N_EN = True
                                Else
                                    Axis.R_EL_P_EN = False
                                    Axis.R_EL_N_EN = False
                                End If
                            Else
                                [Step](Axis.Num, 1) = False
                                Axis.Home_OK = False
                                Axis.Homeing = False
                                Axis.Home_ERR = True
                            End If
                        End If
                        ' Every PLC-mode branch advances the counter by 2, so the slots the next
                        ' axis gets do not depend on which mode this axis uses.
                        PLC.InternalTimAddr = PLC.InternalTimAddr + 2
                        Exit Sub
                    ' Mirrors 反限回零 using the positive limit input. The one difference in the
                    ' result is that Position is set to Home_Pos rather than 0.
                    Case Home_Mode.正限回零
                        If [Step](Axis.Num, 0) = True And Axis.Busy = False Then
                            [Step](Axis.Num, 0) = False
                            [Step](Axis.Num, 1) = True
                        End If
                        If Axis.EL_P.Type > Unit_Type.NO And Axis.Home_Mode = Home_Mode.正限回零 Then
                            Axis.Homeing = False
                        End If
                        If Axis.Homeing = True And [Step](Axis.Num, 0) = False And [Step](Axis.Num, 1) = False And [Step](Axis.Num, 2) = False And [Step](Axis.Num, 3) = False And [Step](Axis.Num, 4) = False And Axis.Busy = False Then
                            Axis.Home_OK = False
                            Axis.Home_ERR = False
                            Axis.R_EL_P_EN = False
                            Axis.R_EL_N_EN = False
                            XT_Home(Axis)
                            [Step](Axis.Num, 0) = True
                        End If
                        PLC.Tim(([Step](Axis.Num, 1) = True) And Axis.Busy = False, PLC.InternalTimAddr, 200, TIM_Type._10ms, Module1.Dir._Sub)
                        If ([Step](Axis.Num, 1) = True) And PLC.T(PLC.InternalTimAddr).Out Then
                            If Axis.EL_P.Input = False And Axis.EL_N.Input = False Then
                                [Step](Axis.Num, 1) = False
                                Axis.Home_OK = True
                                Axis.Homeing = False
                                ' Home_Pos here matches XT_Home, which passes Home_Pos to
                                ' SET_AXIS_ZEROS for this mode.
                                Axis.Position = Axis.Home_Pos
                                If Not (Axis.EncoderID < 0) Then
                                    Axis.EncoderPos = Axis.Home_Pos
                                End If
                                If Axis.RLimit_UP > Axis.RLimit_Down Then
                                    Axis.R_EL_P_EN = True
                                    Axis.R_EL_N_EN = True
                                Else
                                    Axis.R_EL_P_EN = False
                                    Axis.R_EL_N_EN = False
                                End If
                            Else
                                [Step](Axis.Num, 1) = False
                                Axis.Home_OK = False
                                Axis.Homeing = False
                                Axis.Home_ERR = True
                            End If
                        End If
                        PLC.InternalTimAddr = PLC.InternalTimAddr + 2
                        Exit Sub
                    ' These two modes share one path with no limit-type check. XT_Home sends them
                    ' to AXIS_SEEKORIGIN_Z, yet success still requires both limit inputs to be
                    ' inactive.
                    Case Home_Mode.正向回零, Home_Mode.反向回零
                        If [Step](Axis.Num, 0) = True And Axis.Busy = False Then
                            [Step](Axis.Num, 0) = False
                            [Step](Axis.Num, 1) = True
                        End If
                        If Axis.Homeing = True And [Step](Axis.Num, 0) = False And [Step](Axis.Num, 1) = False And [Step](Axis.Num, 2) = False And [Step](Axis.Num, 3) = False And [Step](Axis.Num, 4) = False And Axis.Busy = False Then
                            Axis.Home_OK = False
                            Axis.Home_ERR = False
                            Axis.R_EL_P_EN = False
                            Axis.R_EL_N_EN = False
                            XT_Home(Axis)
                            [Step](Axis.Num, 0) = True
                        End If
                        PLC.Tim(([Step](Axis.Num, 1) = True) And Not Axis.Busy, PLC.InternalTimAddr, 200, TIM_Type._10ms, Module1.Dir._Sub)
                        If ([Step](Axis.Num, 1) = True) And PLC.T(PLC.InternalTimAddr).Out Then
                            If Axis.EL_P.Input = False And Axis.EL_N.Input = False Then
                                [Step](Axis.Num, 1) = False
                                Axis.Home_OK = True
                                Axis.Homeing = False
                                Axis.Position = 0
                                If Not Axis.EncoderID < 0 Then
                                    Axis.EncoderPos = 0
                                End If
                                If Axis.RLimit_UP > Axis.RLimit_Down Then
                                    Axis.R_EL_P_EN = True
                                    Axis.R_EL_N_EN = True
                                Else
                                    Axis.R_EL_P_EN = False
                                    Axis.R_EL_N_EN = False
                                End If
                            Else
                                [Step](Axis.Num, 1) = False
                                Axis.Home_OK = False
                                Axis.Homeing = False
                                Axis.Home_ERR = True
                            End If
                        End If
                        PLC.InternalTimAddr = PLC.InternalTimAddr + 2
                        Exit Sub
                    Case Home_Mode.AZ回零
                        ' The sequence starts by raising ZHOME. XT_Home is only queued once
                        ' Home.Input goes true, so a missing input leaves the axis waiting until
                        ' the watchdog fires.
                        If (Axis.Homeing = True) And [Step](Axis.Num, 0) = False And [Step](Axis.Num, 1) = False And Axis.Busy = False Then
                            Axis.ZHOME.Out = True
                            Axis.Home_OK = False
                            [Step](Axis.Num, 0) = True
                            Axis.R_EL_P_EN = False
                            Axis.R_EL_N_EN = False
                        End If
                        If ([Step](Axis.Num, 0) = True) And Axis.Home.Input Then
                            XT_Home(Axis)
                            [Step](Axis.Num, 0) = False
                            [Step](Axis.Num, 1) = True
                        End If
                        PLC.Tim(([Step](Axis.Num, 1) = True) And Axis.Busy = False, PLC.InternalTimAddr, 200, TIM_Type._10ms, Module1.Dir._Sub)
                        ' This mode never checks the limits and sets no Home_ERR itself; only the
                        ' watchdog can fail it.
                        If ([Step](Axis.Num, 1) = True) And PLC.T(PLC.InternalTimAddr).Out Then
                            [Step](Axis.Num, 1) = False
                            Axis.ZHOME.Out = False
                            Axis.Position = 0
                            If Not Axis.EncoderID < 0 Then
                                Axis.EncoderPos = 0
                            End If
                            Axis.Home_OK = True
                            Axis.Homeing = False
                            If Axis.RLimit_UP > Axis.RLimit_Down Then
                                Axis.R_EL_P_EN = True
                                Axis.R_EL_N_EN = True
                            Else
                                Axis.R_EL_P_EN = False
                                Axis.R_EL_N_EN = False
                            End If
                        End If
                        PLC.InternalTimAddr = PLC.InternalTimAddr + 2
                        Exit Sub
                    Case Home_Mode.AZ原地回零
                        ' Both timers are fed with flags as they stood before this call's updates,
                        ' so their outputs lag the state changes below by one call.
                        PLC.Tim(Axis.MON_CLK.Out, PLC.InternalTimAddr, 10, TIM_Type._10ms, Module1.Dir._Sub)
                        PLC.Tim((([Step](Axis.Num, 1) = True) And Not Axis.Home.Input), PLC.InternalTimAddr + 1, 100, TIM_Type._10ms, Module1.Dir._Sub)
                        ' This mode needs an encoder, so a negative EncoderID cancels the request
                        ' at once.
                        If Axis.EncoderID < 0 Then
                            Axis.Homeing = False
                        End If
                        ' Requiring Home.Input to be false at start makes the next check react to
                        ' a rising edge rather than to an input that is already on.
                        If (Axis.Homeing = True) And [Step](Axis.Num, 0) = False And [Step](Axis.Num, 1) = False And Axis.Busy = False And Axis.Home.Input = False Then
                            Axis.PLSM_REQ.Out = True
                            Axis.MON_CLK.Out = False
                            Axis.Home_OK = False
                            ' The encoder count is cleared at start because the final Position is
                            ' copied from EncoderPos when the sequence finishes.
                            Axis.EncoderPos = 0
                            [Step](Axis.Num, 0) = True
                            Axis.R_EL_P_EN = False
                            Axis.R_EL_N_EN = False
                        End If
                        ' On the rising edge of Home.Input, MON_CLK is raised and step 1 begins.
                        If ([Step](Axis.Num, 0) = True) And Axis.Home.Input Then
                            Axis.MON_CLK.Out = True
                            [Step](Axis.Num, 0) = False
                            [Step](Axis.Num, 1) = True
                        End If
                        ' Drops MON_CLK once it has been on for 10 units, which makes a single
                        ' pulse.
                        If PLC.T(PLC.InternalTimAddr).Out Then
                            Axis.MON_CLK.Out = False
                        End If
                        ' Completion comes once step 1 holds and Home.Input has stayed false for
                        ' 100 units.
                        If PLC.T(PLC.InternalTimAddr + 1).Out Then
                            Axis.PLSM_REQ.Out = False
                            Axis.MON_CLK.Out = False
                            Axis.Position = Axis.EncoderPos
                            [Step](Axis.Num, 1) = False
                            Axis.Home_OK = True
                            Axis.Homeing = False
                            If Axis.RLimit_UP > Axis.RLimit_Down Then
                                Axis.R_EL_P_EN = True
                                Axis.R_EL_N_EN = True
                            Else
                                Axis.R_EL_P_EN = False
                                Axis.R_EL_N_EN = False
                            End If
                        End If
                        PLC.InternalTimAddr = PLC.InternalTimAddr + 2
                        Exit Sub
                    Case Home_Mode.A6原地回零
                        ' The timer needs step 0 and an idle axis for 10 units. It is fed with the
                        ' previous call's step state.
                        PLC.Tim(([Step](Axis.Num, 0) = True And Axis.Busy = False), PLC.InternalTimAddr, 10, TIM_Type._10ms, Module1.Dir._Sub)
                        ' Only an A6 encoder is accepted in this mode; any other EncoderID cancels
                        ' the request.
                        If Axis.EncoderID <> XT_Axis.EncoderIDType.A6 Then
                            Axis.Homeing = False
                        End If
                        If (Axis.Homeing = True) And [Step](Axis.Num, 0) = False And [Step](Axis.Num, 1) = False And Axis.Busy = False And Axis.EncoderID = XT_Axis.EncoderIDType.A6 Then
                            Axis.Home_OK = False
                            [Step](Axis.Num, 0) = True
                        End If
                        If ([Step](Axis.Num, 0) = True) And (Axis.EncoderID = XT_Axis.EncoderIDType.A6) And PLC.T(PLC.InternalTimAddr).Out Then
                            ' No motion is queued in this mode. Position is simply taken from the
                            ' encoder after the short settle.
                            Axis.Position = Axis.EncoderPos
                            Axis.Home_OK = True
                            [Step](Axis.Num, 0) = False
                            Axis.Homeing = False
                            If Axis.RLimit_UP > Axis.RLimit_Down Then
                                Axis.R_EL_P_EN = True
                                Axis.R_EL_N_EN = True
                            Else
                                Axis.R_EL_P_EN = False
                                Axis.R_EL_N_EN = False
                            End If
                        End If
                        PLC.InternalTimAddr = PLC.InternalTimAddr + 2
                        Exit Sub
                    Case Home_Mode.其他回零
                        ' This settle timer works like the A6 one: 10 units with step 0 set and
                        ' the axis idle.
                        PLC.Tim(([Step](Axis.Num, 0) = True And Axis.Busy = False), PLC.InternalTimAddr, 10, TIM_Type._10ms, Module1.Dir._Sub)
                        If (Axis.Homeing = True) And [Step](Axis.Num, 0) = False And [Step](Axis.Num, 1) = False And Axis.Busy = False Then
                            Axis.Home_OK = False
                            [Step](Axis.Num, 0) = True
                            Axis.R_EL_P_EN = False
                            Axis.R_EL_N_EN = False
                        End If
                        ' Completion needs Home_OK to be true again. This branch clears it at
                        ' start and never sets it.
                        If ([Step](Axis.Num, 0) = True) And Axis.Home_OK And PLC.T(PLC.InternalTimAddr).Out Then
                            [Step](Axis.Num, 0) = False
                            Axis.Homeing = False
                            If Axis.RLimit_UP > Axis.RLimit_Down Then
                                Axis.R_EL_P_EN = True
                                Axis.R_EL_N_EN = True
                            Else
                                Axis.R_EL_P_EN = False
                                Axis.R_EL_N_EN = False
                            End If
                        End If
                        ' No Exit Sub here; control falls out of the inner Select to the one that
                        ' follows.
                        PLC.InternalTimAddr = PLC.InternalTimAddr + 2
                End Select
                Exit Sub
            Case XT_Axis.AxisType.Virtual
                ' A virtual axis completes in a single call once it is idle, and only the watchdog
                ' slot is consumed.
                If Axis.Homeing And Not [Step](Axis.Num, 0) And Not [Step](Axis.Num, 1) And Not [Step](Axis.Num, 2) And Not [Step](Axis.Num, 3) And Not [Step](Axis.Num, 4) And Not Axis.Busy Then
                    Axis.Homeing = False
                    Axis.Home_OK = True
                    Axis.Position = Axis.Home_Pos
                End If
                Exit Sub
        End Select
    End Sub
    ''' <summary>
    ''' Queues a homing program on Axis.Thread and returns without waiting; Homeing then polls Busy
    ''' to follow it. Reg is register 0 after USE_LOCAL_REG. Modes not listed queue nothing and
    ''' leave MyBusyTemp untouched.
    ''' </summary>
    Public Shared Sub XT_Home(ByRef Axis As XT_Axis)
        Dim Reg As Integer = 0
        Select Case Axis.Home_Mode
            Case Home_Mode.AZ回零
                ' Waits for a stop and a 100 delay, then reads the output position into Reg and
                ' adds Home_Pos. It moves there at Home_Vel and calls SET_AXIS_ZEROS with 0.
                TILLSTOP(Axis.Thread, Axis.ID)
                USE_LOCAL_REG(Axis.Thread)
                TILLTIME(Axis.Thread, 100)
                GET_OUTPUT_POS(Axis.Thread, Axis.ID, Reg)
                ADD_R_C(Axis.Thread, Reg, Reg, Axis.Home_Pos)
                SET_MAX_VEL(Axis.Thread, Axis.ID, Axis.Home_Vel)
                SGO_R(Axis.Thread, Axis.ID, Reg)
                TILLSTOP(Axis.Thread, Axis.ID)
                TILLTIME(Axis.Thread, 10)
                SET_AXIS_ZEROS(Axis.Thread, Axis.ID, 0)

                ' Set after queueing so the caller sees the axis as just started. The tick count
                ' records when this happened.
                Axis.MyBusyTemp = True
                Axis.MyBusyTickCount = GetTickCount()
                Exit Sub
            Case Home_Mode.反限回零
                TILLSTOP(Axis.Thread, Axis.ID)
                USE_LOCAL_REG(Axis.Thread)
                ' Jerk is 20 times Home_Acc here but 10 times in 正限回零; for example, Home_Acc 500
                ' gives 10000 here.
                SET_MAX_JERK(Axis.Thread, Axis.ID, Axis.Home_Acc * 20)
                SET_MAX_ACC(Axis.Thread, Axis.ID, Axis.Home_Acc)
                SET_MAX_VEL(Axis.Thread, Axis.ID, Axis.Home_Vel)
                SGO(Axis.Thread, Axis.ID, 1.0E+20)
                ' There are two passes, the second at Home_Vel*0.05 (for example 40 becomes 2).
                ' Each pass moves toward the +1.0E+20 target until the first wait returns, then
                ' toward -1.0E+20 until the second. NC and NO swap TILLIO and TILLIO_NEG because
                ' their idle levels are opposite.
                Select Case Axis.EL_N.Type
                    Case Unit_Type.NC
                        TILLIO(Axis.Thread, Axis.EL_N.ID)
                        SGO(Axis.Thread, Axis.ID, -1.0E+20)
                        TILLIO_NEG(Axis.Thread, Axis.EL_N.ID)
                        ' Adding 0 makes SGO_R target the output position just read into Reg,
                        ' between the fast pass and the slow pass.
                        GET_OUTPUT_POS(Axis.Thread, Axis.ID, Reg)
                        ADD_R_C(Axis.Thread, Reg, Reg, 0)
                        SGO_R(Axis.Thread, Axis.ID, Reg)
                        TILLSTOP(Axis.Thread, Axis.ID)
                        TILLTIME(Axis.Thread, 10)
                        SET_MAX_VEL(Axis.Thread, Axis.ID, Axis.Home_Vel * 0.05)
                        SGO(Axis.Thread, Axis.ID, 1.0E+20)
                        TILLIO(Axis.Thread, Axis.EL_N.ID)
                        SGO(Axis.Thread, Axis.ID, -1.0E+20)
                        TILLIO_NEG(Axis.Thread, Axis.EL_N.ID)
                    Case Unit_Type.NO
                        TILLIO_NEG(Axis.Thread, Axis.EL_N.ID)
                        SGO(Axis.Thread, Axis.ID, -1.0E+20)
                        TILLIO(Axis.Thread, Axis.EL_N.ID)
                        GET_OUTPUT_POS(Axis.Thread, Axis.ID, Reg)
                        ADD_R_C(Axis.Thread, Reg, Reg, 0)
                        SGO_R(Axis.Thread, Axis.ID, Reg)
                        TILLSTOP(Axis.Thread, Axis.ID)
                        TILLTIME(Axis.Thread, 10)
                        SET_MAX_VEL(Axis.Thread, Axis.ID, Axis.Home_Vel * 0.05)
                        SGO(Axis.Thread, Axis.ID, 1.0E+20)
                        TILLIO_NEG(Axis.Thread, Axis.EL_N.ID)
                        SGO(Axis.Thread, Axis.ID, -1.0E+20)
                        TILLIO(Axis.Thread, Axis.EL_N.ID)
                End Select
                ' The final target is the position read plus Home_Pos + 2. For example, a read of
                ' 12.5 with Home_Pos 3 targets 17.5, and SET_AXIS_ZEROS with 0 follows once the
                ' axis stops.
                GET_OUTPUT_POS(Axis.Thread, Axis.ID, Reg)
                ADD_R_C(Axis.Thread, Reg, Reg, Axis.Home_Pos + 2)
                SET_MAX_VEL(Axis.Thread, Axis.ID, Axis.Home_Vel)
                SGO_R(Axis.Thread, Axis.ID, Reg)
                TILLSTOP(Axis.Thread, Axis.ID)
                TILLTIME(Axis.Thread, 10)
                SET_AXIS_ZEROS(Axis.Thread, Axis.ID, 0)
                Axis.MyBusyTemp = True
                Axis.MyBusyTickCount = GetTickCount()
                Exit Sub
            Case Home_Mode.正限回零
                TILLSTOP(Axis.Thread, Axis.ID)
                USE_LOCAL_REG(Axis.Thread)
                ' Mirror of 反限回零 on the positive limit, with the direction signs flipped and the
                ' jerk at 10 times Home_Acc.
                SET_MAX_JERK(Axis.Thread, Axis.ID, Axis.Home_Acc * 10)
                SET_MAX_ACC(Axis.Thread, Axis.ID, Axis.Home_Acc)
                SET_MAX_VEL(Axis.Thread, Axis.ID, Axis.Home_Vel)
                SGO(Axis.Thread, Axis.ID, -1.0E+20)
                Select Case Axis.EL_P.Type
                    Case Unit_Type.NC
                        TILLIO(Axis.Thread, Axis.EL_P.ID)
                        SGO(Axis.Thread, Axis.ID, 1.0E+20)
                        TILLIO_NEG(Axis.Thread, Axis.EL_P.ID)
                        GET_OUTPUT_POS(Axis.Thread, Axis.ID, Reg)
                        ADD_R_C(Axis.Thread, Reg, Reg, 0)
                        SGO_R(Axis.Thread, Axis.ID, Reg)
                        TILLSTOP(Axis.Thread, Axis.ID)
                        TILLTIME(Axis.Thread, 10)
                        SET_MAX_VEL(Axis.Thread, Axis.ID, Axis.Home_Vel * 0.05)
                        SGO(Axis.Thread, Axis.ID, -1.0E+20)
                        TILLIO(Axis.Thread, Axis.EL_P.ID)
                        SGO(Axis.Thread, Axis.ID, 1.0E+20)
                        TILLIO_NEG(Axis.Thread, Axis.EL_P.ID)
                    Case Unit_Type.NO
                        TILLIO_NEG(Axis.Thread, Axis.EL_P.ID)
                        SGO(Axis.Thread, Axis.ID, 1.0E+20)
                        TILLIO(Axis.Thread, Axis.EL_P.ID)
                        GET_OUTPUT_POS(Axis.Thread, Axis.ID, Reg)
                        ADD_R_C(Axis.Thread, Reg, Reg, 0)
                        SGO_R(Axis.Thread, Axis.ID, Reg)
                        TILLSTOP(Axis.Thread, Axis.ID)
                        TILLTIME(Axis.Thread, 10)
                        SET_MAX_VEL(Axis.Thread, Axis.ID, Axis.Home_Vel * 0.05)
                        SGO(Axis.Thread, Axis.ID, -1.0E+20)
                        TILLIO_NEG(Axis.Thread, Axis.EL_P.ID)
                        SGO(Axis.Thread, Axis.ID, 1.0E+20)
                        TILLIO(Axis.Thread, Axis.EL_P.ID)
                End Select
                ' The final offset is a fixed -2, and SET_AXIS_ZEROS receives Home_Pos, which
                ' matches Homeing setting Position to Home_Pos for this mode.
                GET_OUTPUT_POS(Axis.Thread, Axis.ID, Reg)
                ADD_R_C(Axis.Thread, Reg, Reg, -2)
                SET_MAX_VEL(Axis.Thread, Axis.ID, Axis.Home_Vel)
                SGO_R(Axis.Thread, Axis.ID, Reg)
                TILLSTOP(Axis.Thread, Axis.ID)
                TILLTIME(Axis.Thread, 10)
                SET_AXIS_ZEROS(Axis.Thread, Axis.ID, Axis.Home_Pos)
                Axis.MyBusyTemp = True
                Axis.MyBusyTickCount = GetTickCount()
                Exit Sub
            Case Home_Mode.反向回零
                ' CInt(True) is -1 in VB, so Math.Abs gives 1 when the polarity is below 2 and 0
                ' otherwise; polarity 1 gives 1 and polarity 2 gives 0. 反向回零 passes 0 with
                ' -TurnDistance, and 正向回零 passes 1 with +TurnDistance.
                XT_Controler.AXIS_SEEKORIGIN_Z(Axis.Thread, Axis.ID, Axis.Home_Vel, -1, 0, 1.0E+20, -1.0E+20, Axis.Home_Pos, 0.01, Axis.EL_N.ID, Math.Abs(CInt(Axis.EL_N_Polarity < 2)), Axis.EL_P.ID, Math.Abs(CInt(Axis.EL_P_Polarity < 2)), Axis.NodeNum, Axis.Channel, -Axis.TurnDistance)
                Axis.MyBusyTemp = True
                Axis.MyBusyTickCount = GetTickCount()
                Exit Sub
            Case Home_Mode.正向回零
                XT_Controler.AXIS_SEEKORIGIN_Z(Axis.Thread, Axis.ID, Axis.Home_Vel, -1, 1, 1.0E+20, -1.0E+20, Axis.Home_Pos, 0.01, Axis.EL_N.ID, Math.Abs(CInt(Axis.EL_N_Polarity < 2)), Axis.EL_P.ID, Math.Abs(CInt(Axis.EL_P_Polarity < 2)), Axis.NodeNum, Axis.Channel, Axis.TurnDistance)
                Axis.MyBusyTemp = True
                Axis.MyBusyTickCount = GetTickCount()
                Exit Sub
        End Select
    End Sub
    Public Shared Sub XT_Thread_Stop(ByRef Axis As XT_Axis)
        ' The first list holds just this axis's thread. Both other lists are passed with count 0
        ' and Nothing.
        Dim Slist1 As Integer() = {Axis.Thread}
        XT_Controler.General_Stop(Slist1.Length, Slist1, 0, Nothing, 0, Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' IDMC goes in the first list and the two axis IDs in the second, with each count taken from
    ''' its array's Length.
    ''' </summary>
    Public Overloads Shared Sub XT_Conti_Stop_List(ByVal IDMC As Short, ByRef Axis1 As XT_Axis, ByRef Axis2 As XT_Axis)
        Dim Slist1 As Integer() = {IDMC}
        Dim Slist2 As Integer() = {Axis1.ID, Axis2.ID}
        XT_Controler.General_Stop(Slist1.Length, Slist1, Slist2.Length, Slist2, 0, Nothing, Nothing)
    End Sub
    ''' <summary>
    ''' Same as the two-axis overload but with three axis IDs, so the second count is 3.
    ''' </summary>
    Public Overloads Shared Sub XT_Conti_Stop_List(ByVal IDMC As Short, ByRef Axis1 As XT_Axis, ByRef Axis2 As XT_Axis, ByRef Axis3 As XT_Axis)
        Dim Slist1 As Integer() = {IDMC}
        Dim Slist2 As Integer() = {Axis1.ID, Axis2.ID, Axis3.ID}
        XT_Controler.General_Stop(Slist1.Length, Slist1, Slist2.Length, Slist2, 0, Nothing, Nothing)
    End Sub



End Class
