' Synchronises the controller hardware with the shared PLC image and the Card model, and also
' handles shutdown, the emergency-stop trigger and jogging. Input_Read pulls input levels and axis
' state into PLC.X and the Card.Axis objects. Output_Write reconciles outputs with PLC.Y, then
' does per-axis housekeeping for limits, alarms, run state and dot-run completion. Both methods
' choose a batched or a per-unit path through the shared IoBatchEx flag, and both walk nodes in
' Card order so that a running index pairs each channel with its slot in the batch arrays. Colse
' takes the live state down in a fixed order, and JOG turns operator jog flags into motion
' commands.
Imports System.Threading
Imports Kintai.Repository
Imports NationalInstruments.Vision.Acquisition.Imaqdx
Imports XT_MotionControler_Client_Lib
Imports XT_MotionControler_Client_Lib.XT_Controler
Imports XT_MotionControlerExtend_Client_Lib.XT_Controler

Partial Public Class XTControler
    ''' <summary>
    ''' When True, Input_Read and Output_Write use the batch calls and the pgn* ID arrays; when
    ''' False they call GetInput, SetOut, Read_Busy and Read_Position on each unit.
    ''' </summary>
    Public Shared IoBatchEx As Boolean
    ''' <summary>
    ''' Colse compares this against a value from VB1 and against the empty string to choose between
    ''' closing the server and rebuilding the system.
    ''' </summary>
    Public Shared ip_addr As String
    ''' <summary>
    ''' Shuts down in stages: clears every axis Busy flag, drives outputs off, stops I/O sync,
    ''' disables OnError, then either closes the server or rebuilds the system, and finally calls
    ''' ReleaseDevice. Outputs are cleared first, while the connection is still up.
    ''' </summary>
    Public Shared Sub Colse()
        ' 结束任务
        For i = 0 To Card.AxisCount - 1
            Card.Axis(i).Busy = False
        Next
        ' 关闭所有输出
        For i = 0 To Card.NodeCount - 1
            ' Each node kind keeps its outputs in a different collection, so the same switch-off
            ' loop is repeated per kind; node kinds not listed here keep their outputs as they
            ' are.
            Select Case Card.GetNodeMode(i)
                Case Node_Type.X6Y4, Node_Type.X8Y8, Node_Type.X32Y32
                    For j As Integer = 0 To Card.IoNode(i).Y.Length - 1
                        ' Outputs with Y_KeepEN set keep their current level through shutdown;
                        ' every other output gets Out cleared, and then SetOut1 is called for it.
                        If Card.IoNode(i).Y(j).Y_KeepEN = False Then
                            Card.IoNode(i).Y(j).Out = False
                            Card.IoNode(i).Y(j).SetOut1()
                        End If
                    Next
                Case Node_Type.EncoderX8Y8
                    For j As Integer = 0 To Card.EncoderNode(i).Y.Length - 1
                        If Card.EncoderNode(i).Y(j).Y_KeepEN = False Then
                            Card.EncoderNode(i).Y(j).Out = False
                            Card.EncoderNode(i).Y(j).SetOut1()
                        End If
                    Next
                Case Node_Type.Axis4, Node_Type.Axis6
                    For j As Integer = 0 To Card.Node(i).Y.Length - 1
                        If Card.Node(i).Y(j).Y_KeepEN = False Then
                            Card.Node(i).Y(j).Out = False
                            Card.Node(i).Y(j).SetOut1()
                        End If
                    Next
            End Select
        Next
        ' 停止IO主线程
        Stop_Buffer_Sync()
        '关闭OnError
        DisableOnErrorEvent()
        '关闭并释放控制服务器
        If (ip_addr = VB1(117650) OrElse ip_addr = "") Then
            ' With ip_addr empty or equal to the VB1 value the server is closed; any other address
            ' leads to ReBuildSystem instead. ReleaseDevice runs after either branch.
            CloseMotionControlerServer()
        Else
            ReBuildSystem()
        End If
        ReleaseDevice()
    End Sub
    ''' <summary>
    ''' Refreshes the PLC.X inputs and each axis's position, target, speed, busy flag and limit
    ''' flags from the controller, either in one batch call per quantity or unit by unit.
    ''' </summary>
    Public Shared Sub Input_Read()
        If IoBatchEx = True Then
            'IO
            If pgnIoInID.Count > 0 Then
                Dim j As Integer = 0
                ' One batch read fills inValue for every ID in pgnIoInID. j then walks that array
                ' in the node-then-channel order the loop below uses, so pgnIoInID must be built
                ' in that same order for each value to land on the right address.
                IoIn_BatchGet_Value(pgnIoInID.Count, pgnIoInID.ToArray(), inValue)
                For i = 0 To Card.NodeCount - 1
                    Select Case Card.GetNodeMode(i)
                        Case Node_Type.X6Y4, Node_Type.X8Y8, Node_Type.X32Y32
                            With Card.IoNode(i)
                                For k As Integer = 0 To .X.Length - 1
                                    ' Type maps the raw value to logic: NO is on for any nonzero
                                    ' reading, NC is on for zero (a raw 0 gives PLC.X True), and
                                    ' the _Null types force False or True whatever was read. j
                                    ' still advances for _Null channels, so later channels stay
                                    ' aligned.
                                    Select Case .X(k).Type
                                        Case Unit_Type.NO
                                            PLC.X(.X(k).Addr) = inValue(j) <> 0
                                        Case Unit_Type.NC
                                            PLC.X(.X(k).Addr) = inValue(j) = 0
                                        Case Unit_Type.NO_Null
                                            PLC.X(.X(k).Addr) = False
                                        Case Unit_Type.NC_Null
                                            PLC.X(.X(k).Addr) = True
                                    End Select
                                    j += 1
                                Next
                            End With
                        Case Node_Type.EncoderX8Y8
                            With Card.EncoderNode(i)
                                For k As Integer = 0 To .X.Length - 1
                                    Select Case .X(k).Type
                                        Case Unit_Type.NO
                                            PLC.X(.X(k).Addr) = inValue(j) <> 0
                                        Case Unit_Type.NC
                                            PLC.X(.X(k).Addr) = inValue(j) = 0
                                        Case Unit_Type.NO_Null
                                            PLC.X(.X(k).Addr) = False
                                        Case Unit_Type.NC_Null
                                            PLC.X(.X(k).Addr) = True
                                    End Select
                                    j += 1
                                Next
                            End With
                        Case Node_Type.Axis4, Node_Type.Axis6
                            With Card.Node(i)
                                For k As Integer = 0 To .X.Length - 1
                                    Select Case .X(k).Type
                                        Case Unit_Type.NO
                                            PLC.X(.X(k).Addr) = inValue(j) <> 0
                                        Case Unit_Type.NC
                                            PLC.X(.X(k).Addr) = inValue(j) = 0
                                        Case Unit_Type.NO_Null
                                            PLC.X(.X(k).Addr) = False
                                        Case Unit_Type.NC_Null
                                            PLC.X(.X(k).Addr) = True
                                    End Select
                                    j += 1
                                Next
                            End With
                    End Select
                Next
            End If

            '轴
            If Card.AxisCount > 0 Then
                ' The five batch reads share pgnAxisID, and the loop below indexes the result
                ' arrays by axis number i, so entry i of pgnAxisID must correspond to
                ' Card.Axis(i).
                Axis_BatchGet_Cur_Pos(pgnAxisID.Length, pgnAxisID, Cur_Pos)
                Axis_BatchGet_Target_Pos(pgnAxisID.Length, pgnAxisID, Target_Pos)
                Axis_BatchGet_Cur_Vel(pgnAxisID.Length, pgnAxisID, Cur_Vel)
                Axis_BatchGet_RunState(pgnAxisID.Length, pgnAxisID, RunState)
                Axis_BatchGet_SoftLimit_State(pgnAxisID.Length, 0, pgnAxisID, pgnLimit_Min, pgnLimit_Max)
                For i As Integer = 0 To Card.AxisCount - 1
                    Card.Axis(i).MyPosition1.Value = Cur_Pos(i)
                    ' Rotary axes have the raw position passed through Cal_Ring_Range with their
                    ' RotationMinPos and RotationMaxPos; linear axes keep the raw value.
                    If Card.Axis(i).Rotation Then
                        Card.Axis(i).MyPosition1.Value = Cal_Ring_Range(Card.Axis(i).MyPosition1.Value, Card.Axis(i).RotationMinPos, Card.Axis(i).RotationMaxPos)
                    Else
                        Card.Axis(i).MyPosition1.Value = Card.Axis(i).MyPosition1.Value
                    End If
                    Card.Axis(i).MyTarget_Position.Value = Target_Pos(i)
                    Card.Axis(i).MyCurrent_Speed.Value = Cur_Vel(i)
                    ' RunState, pgnLimit_Max and pgnLimit_Min are numeric, and CBool maps zero to
                    ' False and any other value to True. Max feeds the positive flag MyR_EL_P and
                    ' Min feeds the negative flag MyR_EL_N.
                    Card.Axis(i).MyBusyTemp = CBool(RunState(i))
                    Card.Axis(i).MyR_EL_P = CBool(pgnLimit_Max(i))
                    Card.Axis(i).MyR_EL_N = CBool(pgnLimit_Min(i))
                Next
            End If
        Else
            '输入
            For i = 0 To Card.NodeCount - 1
                ' Without batching, each input unit reads itself through GetInput, and each axis
                ' refreshes its busy flag and position separately.
                Select Case Card.GetNodeMode(i)
                    Case Node_Type.X6Y4, Node_Type.X8Y8, Node_Type.X32Y32
                        For j As Integer = 0 To Card.IoNode(i).X.Length - 1
                            Card.IoNode(i).X(j).GetInput()
                        Next
                    Case Node_Type.EncoderX8Y8
                        For j As Integer = 0 To Card.EncoderNode(i).X.Length - 1
                            Card.EncoderNode(i).X(j).GetInput()
                        Next
                    Case Node_Type.Axis4, Node_Type.Axis6
                        For j As Integer = 0 To Card.Node(i).X.Length - 1
                            Card.Node(i).X(j).GetInput()
                        Next
                End Select
            Next
            '轴
            For i As Integer = 0 To Card.AxisCount - 1
                Card.Axis(i).Read_Busy()
                Card.Axis(i).Read_Position()
            Next
        End If
    End Sub
    ''' <summary>
    ''' Round-robin index of the next axis whose position Output_Write saves; it is kept between
    ''' calls so that each call saves one axis.
    ''' </summary>
    Private Shared aji As Integer
    ''' <summary>
    ''' The same round-robin index, used for Card.Encoder.
    ''' </summary>
    Private Shared ajj As Integer
    ''' <summary>
    ''' Brings outputs and PLC.Y into agreement, then runs axis housekeeping: position saving, jog
    ''' limit stops, alarm aborts, run state and dot-run completion. The housekeeping after the
    ''' output section runs on both the batch path and the per-unit path.
    ''' </summary>
    Public Shared Sub Output_Write()
        If IoBatchEx = True Then
            'IO
            If pgnIoIOutID.Count > 0 Then
                Dim j As Integer = 0
                ' Only channels where the comparison finds a difference are collected, so the
                ' batch write below carries IDs and values in matching positions.
                Dim ChangeOutID As New List(Of Integer)
                Dim ChangeOutValue As New List(Of Integer)
                ' outValue receives the controller's current output levels for pgnIoIOutID, and j
                ' pairs them with channels in node order, as in Input_Read. Channels whose Type is
                ' neither NO nor NC still advance j.
                IoOut_BatchGet_Value(pgnIoIOutID.Count, pgnIoIOutID.ToArray(), outValue)
                For i = 0 To Card.NodeCount - 1
                    '输出
                    Select Case Card.GetNodeMode(i)
                        Case Node_Type.X6Y4, Node_Type.X8Y8, Node_Type.X32Y32
                            With Card.IoNode(i)
                                For k As Integer = 0 To .Y.Length - 1
                                    Dim y_value As Boolean
                                    Select Case .Y(k).Type
                                        Case Unit_Type.NO
                                            y_value = outValue(j) <> 0
                                            ' Y_EX decides which side owns the channel. When it is
                                            ' set, the controller's level is copied into PLC.Y,
                                            ' inverted for NC. Otherwise PLC.Y is the source, and
                                            ' the channel's ID and level are queued for the batch
                                            ' write when the comparison finds a difference.
                                            If Card.IoNode(i).Y(k).Y_EX Then
                                                PLC.Y(.Y(k).Addr) = y_value
                                            Else
                                                If Math.Abs(CInt(PLC.Y(.Y(k).Addr))) <> CInt(y_value) Then
                                                    ChangeOutID.Add(Card.IoNode(i).Y(k).ID)
                                                    ' Math.Abs turns the VB True value of -1 into 1, so
                                                    ' the queued value is 1 when PLC.Y is set and 0 when
                                                    ' it is not.
                                                    ChangeOutValue.Add(Math.Abs(CInt(PLC.Y(.Y(k).Addr))))
                                                End If
                                            End If
                                        Case Unit_Type.NC
                                            y_value = outValue(j) = 0
                                            If Card.IoNode(i).Y(k).Y_EX Then
                                                PLC.Y(.Y(k).Addr) = y_value
                                            Else
                                                If Math.Abs(CInt(PLC.Y(.Y(k).Addr))) <> CInt(y_value) Then
                                                    ChangeOutID.Add(Card.IoNode(i).Y(k).ID)
                                                    ' For NC channels the queued value is Not PLC.Y, so
                                                    ' a PLC.Y of True sends 0 and False sends 1,
                                                    ' matching the inverted reading used for y_value.
                                                    ChangeOutValue.Add(Math.Abs(CInt(Not PLC.Y(.Y(k).Addr))))
                                                End If
                                            End If
                                    End Select
                                    j += 1
                                Next
                            End With
                        Case Node_Type.EncoderX8Y8
                            With Card.EncoderNode(i)
                                For k As Integer = 0 To .Y.Length - 1
                                    Dim y_value As Boolean
                                    Select Case .Y(k).Type
                                        Case Unit_Type.NO
                                            y_value = outValue(j) <> 0
                                            If Card.EncoderNode(i).Y(k).Y_EX Then
                                                PLC.Y(.Y(k).Addr) = y_value
                                            Else
                                                If Math.Abs(CInt(PLC.Y(.Y(k).Addr))) <> CInt(y_value) Then
                                                    ChangeOutID.Add(Card.EncoderNode(i).Y(k).ID)
                                                    ChangeOutValue.Add(Math.Abs(CInt(PLC.Y(.Y(k).Addr))))
                                                End If
                                            End If
                                        Case Unit_Type.NC
                                            y_value = outValue(j) = 0
                                            If Card.EncoderNode(i).Y(k).Y_EX Then
                                                PLC.Y(.Y(k).Addr) = y_value
                                            Else
                                                If Math.Abs(CInt(PLC.Y(.Y(k).Addr))) <> CInt(y_value) Then
                                                    ChangeOutID.Add(Card.EncoderNode(i).Y(k).ID)
                                                    ChangeOutValue.Add(Math.Abs(CInt(Not PLC.Y(.Y(k).Addr))))
                                                End If
                                            End If
                                    End Select
                                    j += 1
                                Next
                            End With
                        Case Node_Type.Axis4, Node_Type.Axis6
                            With Card.Node(i)
                                For k As Integer = 0 To .Y.Length - 1
                                    Dim y_value As Boolean
                                    Select Case .Y(k).Type
                                        Case Unit_Type.NO
                                            y_value = outValue(j) <> 0
                                            If Card.Node(i).Y(k).Y_EX Then
                                                PLC.Y(.Y(k).Addr) = y_value
                                            Else
                                                If Math.Abs(CInt(PLC.Y(.Y(k).Addr))) <> CInt(y_value) Then
                                                    ChangeOutID.Add(Card.Node(i).Y(k).ID)
                                                    ChangeOutValue.Add(Math.Abs(CInt(PLC.Y(.Y(k).Addr))))
                                                End If
                                            End If
                                        Case Unit_Type.NC
                                            y_value = outValue(j) = 0
                                            If Card.Node(i).Y(k).Y_EX Then
                                                PLC.Y(.Y(k).Addr) = y_value
                                            Else
                                                If Math.Abs(CInt(PLC.Y(.Y(k).Addr))) <> CInt(y_value) Then
                                                    ChangeOutID.Add(Card.Node(i).Y(k).ID)
                                                    ChangeOutValue.Add(Math.Abs(CInt(Not PLC.Y(.Y(k).Addr))))
                                                End If
                                            End If
                                    End Select
                                    j += 1
                                Next
                            End With
                    End Select
                Next
                ' All changed channels go out in one IoOut_BatchSet_CurValue call. An exception
                ' from it is caught and dropped; nothing is retried here, and the next call
                ' compares again.
                If ChangeOutID.Count > 0 Then
                    Try
                        IoOut_BatchSet_CurValue(ChangeOutID.Count, ChangeOutID.ToArray(), ChangeOutValue.ToArray())
                    Catch ex As Exception

                    End Try
                End If
            End If
        Else
            '输出
            For i = 0 To Card.NodeCount - 1
                ' Without batching, every output unit is written through its own SetOut call.
                Select Case Card.GetNodeMode(i)
                    Case Node_Type.X6Y4, Node_Type.X8Y8, Node_Type.X32Y32
                        For j As Integer = 0 To Card.IoNode(i).Y.Length - 1
                            Card.IoNode(i).Y(j).SetOut()
                        Next
                    Case Node_Type.EncoderX8Y8
                        For j As Integer = 0 To Card.EncoderNode(i).Y.Length - 1
                            Card.EncoderNode(i).Y(j).SetOut()
                        Next
                    Case Node_Type.Axis4, Node_Type.Axis6
                        For j As Integer = 0 To Card.Node(i).Y.Length - 1
                            Card.Node(i).Y(j).SetOut()
                        Next
                End Select
            Next
        End If

        '轴
        '保存位置
        If Card.AxisCount > 0 Then
            ' One axis position is saved per call: with three axes, successive calls save axes 0,
            ' 1, 2, 0 and so on, which spreads the saving across cycles.
            Card.Axis(aji).SavePosition()
            aji += 1
            If aji >= Card.AxisCount Then
                aji = 0
            End If
        End If
        '光电编码器
        If Card.EncoderCount > 0 Then
            ' Encoders are saved the same way, one per call, using ajj.
            Card.Encoder(ajj).SaveEncoderPosition()
            ajj += 1
            If ajj >= Card.EncoderCount Then
                ajj = 0
            End If
        End If
        If Card.AxisCount > 0 Then
            For i As Integer = 0 To Card.AxisCount - 1
                ' While PLC.报警复位按钮 is set, Home_ERR is cleared on every axis.
                If PLC.报警复位按钮 Then
                    Card.Axis(i).Home_ERR = False
                End If
                'JOG
                If Card.Axis(i).JOG_P And Card.Axis(i).Busy And (Card.Axis(i).EL(0) Or Card.Axis(i).R_EL(0)) Then
                    Card.Axis(i).JOG_P = False
                    Card.Axis(i).Busy = False
                End If
                If Card.Axis(i).JOG_N And Card.Axis(i).Busy And (Card.Axis(i).EL(1) Or Card.Axis(i).R_EL(1)) Then
                    Card.Axis(i).JOG_N = False
                    Card.Axis(i).Busy = False
                End If
                ' A low emergency input, a high alarm input or a low ready input aborts the axis:
                ' its dot run is reset, homing ends, the outputs used by the two AZ homing modes
                ' are dropped, and Home_OK is cleared.
                If Card.EMG.Input = False Or Card.Axis(i).ALM.Input Or Card.Axis(i).RDY.Input = False Then
                    Card.Axis(i).DotRunReset()
                    Card.Axis(i).Homeing = False
                    If Card.Axis(i).Home_Mode = Home_Mode.AZ回零 Then Card.Axis(i).ZHOME.Out = False
                    If Card.Axis(i).Home_Mode = Home_Mode.AZ原地回零 Then
                        Card.Axis(i).PLSM_REQ.Out = False
                        Card.Axis(i).MON_CLK.Out = False
                    End If
                    Card.Axis(i).Home_OK = False
                End If
                ' When PLC.DN returns True for Home_OK, both R_EL enable flags are switched off.
                If PLC.DN(Card.Axis(i).Home_OK) Then
                    Card.Axis(i).R_EL_P_EN = False
                    Card.Axis(i).R_EL_N_EN = False
                End If
                ' MyPosition is refreshed only while the axis is not busy, so during a move it
                ' holds the position from the last idle cycle and direction is judged against it.
                ' A stored 100 with a current 150 gives FRW, 80 gives REV, and an equal value
                ' gives STOP.
                If Card.Axis(i).Homeing = True Then
                    Card.Axis(i).MyRunState = XT_RunState.Homeing
                Else
                    Dim P As Double = Card.Axis(i).Position
                    If P > Card.Axis(i).MyPosition Then
                        Card.Axis(i).MyRunState = XT_RunState.FRW
                    ElseIf P < Card.Axis(i).MyPosition Then
                        Card.Axis(i).MyRunState = XT_RunState.REV
                    Else
                        Card.Axis(i).MyRunState = XT_RunState.STOP
                    End If
                End If
                If Card.Axis(i).Busy = False Then
                    Card.Axis(i).MyPosition = Card.Axis(i).Position
                End If
                ' For each dot slot j that is running, Vector_Num gives how many axes took part: 1
                ' means two axes, 2 means three and 3 means four, listed in Vector_AxisList(j, n).
                ' When every listed axis has DotFlag(j) set, only the first listed axis gets
                ' DotRunReset. Any other Vector_Num waits for this axis's own DotFlag(j).
                For j As Integer = 0 To Card.Axis(i).DotCount - 1
                    If Card.Axis(i).DotRun(j) = True Then
                        Select Case Card.Axis(i).Vector_Num(j)
                            Case 1
                                If Card.Axis(CInt(Card.Axis(i).Vector_AxisList(j, 0))).DotFlag(j) And Card.Axis(CInt(Card.Axis(i).Vector_AxisList(j, 1))).DotFlag(j) Then
                                    Card.Axis(CInt(Card.Axis(i).Vector_AxisList(j, 0))).DotRunReset()
                                End If
                            Case 2
                                If Card.Axis(CInt(Card.Axis(i).Vector_AxisList(j, 0))).DotFlag(j) And Card.Axis(CInt(Card.Axis(i).Vector_AxisList(j, 1))).DotFlag(j) And Card.Axis(CInt(Card.Axis(i).Vector_AxisList(j, 2))).DotFlag(j) Then
                                    Card.Axis(CInt(Card.Axis(i).Vector_AxisList(j, 0))).DotRunReset()
                                End If
                            Case 3
                                If Card.Axis(CInt(Card.Axis(i).Vector_AxisList(j, 0))).DotFlag(j) And Card.Axis(CInt(Card.Axis(i).Vector_AxisList(j, 1))).DotFlag(j) And Card.Axis(CInt(Card.Axis(i).Vector_AxisList(j, 2))).DotFlag(j) And Card.Axis(CInt(Card.Axis(i).Vector_AxisList(j, 3))).DotFlag(j) Then
                                    Card.Axis(CInt(Card.Axis(i).Vector_AxisList(j, 0))).DotRunReset()
                                End If
                            Case Else
                                If Card.Axis(i).DotFlag(j) Then
                                    Card.Axis(i).DotRunReset()
                                End If
                        End Select
                    End If
                Next
            Next
        End If
    End Sub
    ''' <summary>
    ''' Moves the all-stop trigger to a new emergency input. The trigger on the current EMG ID is
    ''' set with a last argument of 0, Card.EMG is replaced, and the trigger on the new ID is set
    ''' with 1. If the first call fails, Card.EMG is left unchanged; if the second fails, the
    ''' function returns False with Card.EMG already replaced.
    ''' </summary>
    Public Shared Function SetEMG(ByRef Input As XT_X_Unit) As Boolean
        If Not Set_Axis_All_Stop_Trig(Card.EMG.ID, 0, 0) Then Return False
        Card.EMG = Input
        If Not Set_Axis_All_Stop_Trig(Card.EMG.ID, 0, 1) Then Return False
        Return True
    End Function
    ''' <summary>
    ''' Acts on changes in the jog commands of one axis. An axis with a Jog_Link_AxisNum of zero or
    ''' more jogs together with that axis through two-axis line moves on thread 0. Otherwise the
    ''' axis jogs alone, using JOG_GO and JOG_STOP on its own thread. JOG_Px and JOG_Nx are one-shot
    ''' requests that are cleared once the move starts.
    ''' </summary>
    Friend Shared Sub JOG(ByRef Axis As XT_Axis)
        '电位器速度 500-2000RPM
        '脉动码盘8000
        '丝杆导程 5000
        '    0.53881           mm/s
        '大概是 1/100000
        '正转
        If PLC.DFN(Axis.JOG_P OrElse Axis.JOG_Px, Axis.JogTemp(0)) Then
            If Axis.Jog_Link_AxisNum >= 0 Then
                If Axis.JOG_P OrElse Axis.JOG_Px Then
                    Axis.JOG_Px = False
                    If XT_Axis.JOG_Fast_Flag Then
                        XT_Line2_1(Axis, Card.Axis(Axis.Jog_Link_AxisNum), Axis.Position + Axis.Jog_fStep, Card.Axis(Axis.Jog_Link_AxisNum).Position + Axis.Jog_fStep, Axis.JOG_Fast, 0)
                        XT_MotionControler_Client_Lib.XT_Controler.TILLTIME(0, 200)
                        XT_Line2_1(Axis, Card.Axis(Axis.Jog_Link_AxisNum), Axis.Position + 100000, Card.Axis(Axis.Jog_Link_AxisNum).Position + 100000, Axis.JOG_Fast, 0)
                    Else
                        XT_Line2_1(Axis, Card.Axis(Axis.Jog_Link_AxisNum), Axis.Position + Axis.Jog_fStep, Card.Axis(Axis.Jog_Link_AxisNum).Position + Axis.Jog_fStep, Axis.JOG_Fast, 0)
                        XT_MotionControler_Client_Lib.XT_Controler.TILLTIME(0, 200)
                        XT_Line2_1(Axis, Card.Axis(Axis.Jog_Link_AxisNum), Axis.Position + 100000, Card.Axis(Axis.Jog_Link_AxisNum).Position + 100000, Axis.JOG_Slow, 0)
                    End If
                Else
                    Dim BS, BC As Integer
                    ' Stopping a linked jog reads the instruction buffer counts of thread 0 and
                    ' calls XT_Conti_Stop_List unless BC is 1 and BS is 0.
                    GetThreadInsBufferRemainCount(0, BS, BC)
                    If Not (BC = 1 And BS = 0) Then
                        XT_Conti_Stop_List(0, Axis, Card.Axis(Axis.Jog_Link_AxisNum))
                    End If
                End If
            Else
                If Axis.JOG_P OrElse Axis.JOG_Px Then
                    Axis.JOG_Px = False
                    ' A lone axis takes its speed from JOG_Fast or JOG_Slow through Vel, and
                    ' JOG_GO then starts it with step Jog_fStep and a limit of 1.0E+20.
                    If XT_Axis.JOG_Fast_Flag Then
                        Axis.Vel = Axis.JOG_Fast
                    Else
                        Axis.Vel = Axis.JOG_Slow
                    End If
                    JOG_GO(Axis.Thread, Axis.ID, Axis.Jog_fStep, 1.0E+20)
                Else
                    JOG_STOP(Axis.Thread, Axis.ID)
                End If
            End If
        End If
        '反转
        If PLC.DFN(Axis.JOG_N OrElse Axis.JOG_Nx, Axis.JogTemp(1)) Then
            If Axis.Jog_Link_AxisNum >= 0 Then
                If Axis.JOG_N OrElse Axis.JOG_Nx Then
                    Axis.JOG_Nx = False
                    If XT_Axis.JOG_Fast_Flag Then
                        XT_Line2_1(Axis, Card.Axis(Axis.Jog_Link_AxisNum), Axis.Position - Axis.Jog_fStep, Card.Axis(Axis.Jog_Link_AxisNum).Position - Axis.Jog_fStep, Axis.JOG_Fast, 0)
                        XT_MotionControler_Client_Lib.XT_Controler.TILLTIME(0, 200)
                        XT_Line2_1(Axis, Card.Axis(Axis.Jog_Link_AxisNum), Axis.Position - 100000, Card.Axis(Axis.Jog_Link_AxisNum).Position - 100000, Axis.JOG_Fast, 0)
                    Else
                        XT_Line2_1(Axis, Card.Axis(Axis.Jog_Link_AxisNum), Axis.Position - Axis.Jog_fStep, Card.Axis(Axis.Jog_Link_AxisNum).Position - Axis.Jog_fStep, Axis.JOG_Fast, 0)
                        XT_MotionControler_Client_Lib.XT_Controler.TILLTIME(0, 200)
                        XT_Line2_1(Axis, Card.Axis(Axis.Jog_Link_AxisNum), Axis.Position - 100000, Card.Axis(Axis.Jog_Link_AxisNum).Position - 100000, Axis.JOG_Slow, 0)
                    End If
                Else
                    Dim BS, BC As Integer
                    GetThreadInsBufferRemainCount(0, BS, BC)
                    If Not (BC = 1 And BS = 0) Then
                        XT_Conti_Stop_List(0, Axis, Card.Axis(Axis.Jog_Link_AxisNum))
                    End If
                End If
            Else
                If Axis.JOG_N OrElse Axis.JOG_Nx Then
                    Axis.JOG_Nx = False
                    If XT_Axis.JOG_Fast_Flag Then
                        Axis.Vel = Axis.JOG_Fast
                    Else
                        Axis.Vel = Axis.JOG_Slow
                    End If
                    JOG_GO(Axis.Thread, Axis.ID, -Axis.Jog_fStep, -1.0E+20)
                Else
                    JOG_STOP(Axis.Thread, Axis.ID)
                End If
            End If
        End If
    End Sub
End Class
