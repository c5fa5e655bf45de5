' Stand-in for the XT motion controller client libraries: the extended client class
' (curve buffers with triggers, special moves, homing, batch IO and axis reads, encoders,
' hand wheels). Commands return True when the controller took them; Check_Finish returns 1
' when finished. It drives the same simulated device as the base client (XtDevice.vb).
Imports Dev = XT_MotionControler_Client_Lib.XtDevice
Imports XT_MotionControler_Client_Lib

Namespace XT_MotionControlerExtend_Client_Lib

    Public NotInheritable Class XT_Controler
        Private Sub New()
        End Sub

        Public Shared Function Start_Buffer_Sync(nThread As Integer) As Boolean
            Return Dev.Exec(Sub() Dev.SyncThread = nThread)
        End Function

        Public Shared Function Stop_Buffer_Sync() As Boolean
            Return Dev.Exec(Sub() Dev.SyncThread = -1)
        End Function

        ' Arms (nEnable <> 0) or disarms a stop of all threads and axes when input nIoIn
        ' changes to nLevel.
        Public Shared Function Set_Axis_All_Stop_Trig(nIoIn As Integer, nLevel As Integer, nEnable As Integer) As Boolean
            Return Dev.Exec(Sub()
                                Dev.StopIn = nIoIn
                                Dev.StopLevel = nLevel
                                Dev.StopOn = nEnable <> 0
                                Dev.StopLast = Dev.GetIn(nIoIn)
                            End Sub)
        End Function

#Region "Curve buffer"

        Private Shared Function Append(iDMC As Integer, it As XtItem, ByRef nPointID As Integer) As Boolean
            SyncLock Dev.Lock
                nPointID = Dev.Curve(iDMC).Add(it)
            End SyncLock
            Return True
        End Function

        Private Shared Function Polyline(iDMC As Integer, nAxisCount As Integer, nAxis As Integer(), nCount As Integer, dPos As Double(), dVel As Double(), dEndVel As Double) As XtItem
            Dim ids = nAxis.Take(nAxisCount).ToArray()
            Dim it As New XtItem With {.Axes = ids}
            Dim n = dPos.Length \ ids.Length
            If nCount > 0 Then n = Math.Min(n, nCount)
            SyncLock Dev.Lock
                it.Pts.Add(Dev.Curve(iDMC).Start(ids))
            End SyncLock
            For k = 0 To n - 1
                it.Pts.Add(dPos.Skip(k * ids.Length).Take(ids.Length).ToArray())
                If dVel Is Nothing OrElse dVel.Length = 0 Then
                    it.Vels.Add(dEndVel)
                Else
                    it.Vels.Add(dVel(Math.Min(k, dVel.Length - 1)))
                End If
            Next
            Return it
        End Function

        Public Shared Function Append_Line_Pos(iDMC As Integer, nAxisCount As Integer, nAxis As Integer(), dPos As Double(), dVel As Double, dEndVel As Double, nMark As Integer, ByRef nPointID As Integer) As Boolean
            Return Append(iDMC, Polyline(iDMC, nAxisCount, nAxis, 1, dPos, {dVel}, dEndVel), nPointID)
        End Function

        Public Shared Function Append_Free_Curve(iDMC As Integer, nAxisCount As Integer, nAxis As Integer(), nCount As Integer, dPos As Double(), dVel As Double(), dEndVel As Double, nMark As Integer, ByRef nPointID As Integer) As Boolean
            Return Append(iDMC, Polyline(iDMC, nAxisCount, nAxis, nCount, dPos, dVel, dEndVel), nPointID)
        End Function

        Public Shared Function Append_SpaceArc(iDMC As Integer, nAxisCount As Integer, nAxis As Integer(), nCount As Integer, dPos As Double(), dVel As Double(), dEndVel As Double, nMark As Integer, ByRef nPointID As Integer) As Boolean
            Return Append(iDMC, Polyline(iDMC, nAxisCount, nAxis, nCount, dPos, dVel, dEndVel), nPointID)
        End Function

        ' Arc around dCenter (first two axes) to dEnd; nDir 1 is clockwise, 0 counter-clockwise,
        ' plus nCircle whole turns. Ending where it starts makes a full circle.
        Public Shared Function Append_Arc_Center(iDMC As Integer, nAxisCount As Integer, nAxis As Integer(), dCenter As Double(), dEnd As Double(), nDir As Integer, nCircle As Integer, dVel As Double, dEndVel As Double, nMark As Integer, ByRef nPointID As Integer) As Boolean
            Dim ids = nAxis.Take(nAxisCount).ToArray()
            Dim it As New XtItem With {.Axes = ids}
            SyncLock Dev.Lock
                Dim p0 = Dev.Curve(iDMC).Start(ids)
                Dim p1 = dEnd.Take(ids.Length).ToArray()
                Dim s = Dev.Ccw(Math.Atan2(p0(1) - dCenter(1), p0(0) - dCenter(0)), Math.Atan2(p1(1) - dCenter(1), p1(0) - dCenter(0)))
                If nDir <> 0 Then
                    s -= 2 * Math.PI
                ElseIf s = 0 Then
                    s = 2 * Math.PI
                End If
                s += Math.Sign(s) * 2 * Math.PI * Math.Max(0, nCircle)
                Dev.AddArc(it, p0, p1, dCenter(0), dCenter(1), s, dVel)
            End SyncLock
            Return Append(iDMC, it, nPointID)
        End Function

        ' Arc from the present end of the buffer through dPass to dEnd (circle in the first two axes).
        Public Shared Function Append_Arc_3Pos(iDMC As Integer, nAxisCount As Integer, nAxis As Integer(), dPass As Double(), dEnd As Double(), nCircle As Integer, dVel As Double, dEndVel As Double, nMark As Integer, ByRef nPointID As Integer) As Boolean
            Dim ids = nAxis.Take(nAxisCount).ToArray()
            Dim it As New XtItem With {.Axes = ids}
            SyncLock Dev.Lock
                Dim a = Dev.Curve(iDMC).Start(ids)
                Dim b = dPass.Take(ids.Length).ToArray()
                Dim c = dEnd.Take(ids.Length).ToArray()
                Dim d = 2 * (a(0) * (b(1) - c(1)) + b(0) * (c(1) - a(1)) + c(0) * (a(1) - b(1)))
                If Math.Abs(d) < 0.000000000001 Then
                    it.Pts.Add(a)
                    it.Pts.Add(b)
                    it.Pts.Add(c)
                    it.Vels.Add(dVel)
                    it.Vels.Add(dVel)
                Else
                    Dim a2 = a(0) ^ 2 + a(1) ^ 2, b2 = b(0) ^ 2 + b(1) ^ 2, c2 = c(0) ^ 2 + c(1) ^ 2
                    Dim ux = (a2 * (b(1) - c(1)) + b2 * (c(1) - a(1)) + c2 * (a(1) - b(1))) / d
                    Dim uy = (a2 * (c(0) - b(0)) + b2 * (a(0) - c(0)) + c2 * (b(0) - a(0))) / d
                    Dim a0 = Math.Atan2(a(1) - uy, a(0) - ux)
                    Dim sEnd = Dev.Ccw(a0, Math.Atan2(c(1) - uy, c(0) - ux))
                    Dim sPass = Dev.Ccw(a0, Math.Atan2(b(1) - uy, b(0) - ux))
                    If sEnd = 0 Then sEnd = 2 * Math.PI
                    Dim s = If(sPass <= sEnd, sEnd, sEnd - 2 * Math.PI)
                    s += Math.Sign(s) * 2 * Math.PI * Math.Max(0, nCircle)
                    Dev.AddArc(it, a, c, ux, uy, s, dVel)
                End If
            End SyncLock
            Return Append(iDMC, it, nPointID)
        End Function

        Public Shared Function Append_Wait_Time(iDMC As Integer, dSeconds As Double, nMark As Integer, ByRef nPointID As Integer) As Boolean
            Return Append(iDMC, New XtItem With {.Kind = XtItem.WaitTime, .Seconds = dSeconds}, nPointID)
        End Function

        Public Shared Function Append_Wait_IoIn(iDMC As Integer, nIoIn As Integer, nLevel As Integer, nMark As Integer, ByRef nPointID As Integer) As Boolean
            Return Append(iDMC, New XtItem With {.Kind = XtItem.WaitIo, .Id = nIoIn, .Level = nLevel}, nPointID)
        End Function

        ' Waits until the axis's run state (1 running, 0 stopped) equals nState.
        Public Shared Function Append_Wait_Axis_State(iDMC As Integer, nAxis As Integer, nState As Integer, nMark As Integer, ByRef nPointID As Integer) As Boolean
            Return Append(iDMC, New XtItem With {.Kind = XtItem.WaitAxis, .Id = nAxis, .Level = nState}, nPointID)
        End Function

        Public Shared Function Get_Curve_Point_Count(iDMC As Integer) As Integer
            SyncLock Dev.Lock
                Return Dev.Curve(iDMC).Items.Count
            End SyncLock
        End Function

        ' Path length from the buffer's start to the end of point nPointID.
        Public Shared Function Curve_Get_LengthPos(iDMC As Integer, nPointID As Integer) As Double
            SyncLock Dev.Lock
                Return Dev.Curve(iDMC).EndLen(nPointID)
            End SyncLock
        End Function

        Public Shared Function Set_Curve_Param(iDMC As Integer, dCornerRadial As Double, nAxisCount As Integer, nAxis As Integer(), dMaxVel As Double(), dMaxAcc As Double(), dMaxJerk As Double(), nLinear As Integer()) As Boolean
            Return True
        End Function

        Public Shared Function Set_Rotate_Axis(iDMC As Integer, nAxisX As Integer, nAxisY As Integer, nAxisR As Integer, dXOffset As Double, dXRatio As Double, dYOffset As Double, dYRatio As Double, dROffset As Double, dRRatio As Double, nEnable As Integer) As Boolean
            Return True
        End Function

        ' Queues the buffer of group nGroup on thread nThread; the thread waits until it ends.
        Public Shared Function Exec_Curve(nThread As Integer, nGroup As Integer, nGroup2 As Integer, nFlag As Integer) As Boolean
            Dim items As List(Of XtItem), trigs As List(Of XtTrig)
            SyncLock Dev.Lock
                items = New List(Of XtItem)(Dev.Curve(nGroup).Items)
                trigs = New List(Of XtTrig)(Dev.Curve(nGroup).Trigs)
            End SyncLock
            Return Dev.QueueRun(nThread, Function() New XtPathRun(items, trigs))
        End Function

        Public Shared Function Clear_Exec(iDMC As Integer) As Boolean
            Return Dev.Exec(Sub() Dev.Curves.Remove(iDMC))
        End Function

        Public Shared Function Check_Finish(nThread As Integer) As Integer
            If Not Dev.ValidThread(nThread) Then Return 0
            SyncLock Dev.Lock
                Dev.Advance()
                Dim t = Dev.Threads(nThread)
                Return If(t.Run Is Nothing AndAlso t.Queue.Count = 0, 1, 0)
            End SyncLock
        End Function

        Public Shared Function Pause_Interpolation(nThread As Integer, nGroup As Integer, nOutCount As Integer, nOut As Integer(), nState As Integer(), dPos As Double(), nFlag As Integer) As Boolean
            If Not Dev.ValidThread(nThread) Then Return False
            Return Dev.Exec(Sub()
                                Dev.Threads(nThread).Paused = True
                                SetOuts(nOutCount, nOut, nState)
                            End Sub)
        End Function

        Public Shared Function Resume_Interpolation(nThread As Integer, nGroup As Integer, nOutCount As Integer, nOut As Integer(), nState As Integer(), dPos As Double()) As Boolean
            If Not Dev.ValidThread(nThread) Then Return False
            Return Dev.Exec(Sub()
                                Dev.Threads(nThread).Paused = False
                                SetOuts(nOutCount, nOut, nState)
                            End Sub)
        End Function

        Private Shared Sub SetOuts(n As Integer, ids As Integer(), states As Integer())
            For i = 0 To n - 1
                Dev.SetOut(ids(i), If(states Is Nothing, 0, states(i)))
            Next
        End Sub

        ' Stops the listed threads (with their curves and the moves they started) and axes, and
        ' sets the listed outputs.
        Public Shared Function General_Stop(nThreadCount As Integer, nThread As Integer(), nAxisCount As Integer, nAxis As Integer(), nOutCount As Integer, nOut As Integer(), nState As Integer()) As Boolean
            Return Dev.Exec(Sub()
                                For i = 0 To nThreadCount - 1
                                    Dev.StopThread(nThread(i))
                                Next
                                For i = 0 To nAxisCount - 1
                                    Dev.StopAxis(nAxis(i))
                                Next
                                SetOuts(nOutCount, nOut, nState)
                            End Sub)
        End Function

#End Region

#Region "Triggers"

        ' Trigger on the last appended point: nMode 0 measures dDist from its start, 1 back from its end.
        Private Shared Function CurTrig(iDMC As Integer, nMode As Integer, dDist As Double, dTime As Double, act As Action) As Boolean
            SyncLock Dev.Lock
                Dim c = Dev.Curve(iDMC)
                Dim k = c.Items.Count
                If nMode = 0 Then
                    c.Trig(k, c.EndLen(k - 1) + dDist, dTime, act)
                Else
                    c.Trig(If(dDist > 0, k, k + 1), c.EndLen(k) - dDist, dTime, act)
                End If
            End SyncLock
            Return True
        End Function

        ' Trigger dDist past the end of point nPointID.
        Private Shared Function PointTrig(iDMC As Integer, nPointID As Integer, dDist As Double, dTime As Double, act As Action) As Boolean
            SyncLock Dev.Lock
                Dim c = Dev.Curve(iDMC)
                c.Trig(nPointID + 1, c.EndLen(nPointID) + dDist, dTime, act)
            End SyncLock
            Return True
        End Function

        Public Shared Function Curve_Set_Cur_Trig_Output(iDMC As Integer, nMode As Integer, dDist As Double, dTime As Double, nOut As Integer, nState As Integer) As Boolean
            Return CurTrig(iDMC, nMode, dDist, dTime, Sub() Dev.SetOut(nOut, nState))
        End Function

        Public Shared Function Curve_Set_Trig_Output(iDMC As Integer, nPointID As Integer, dDist As Double, dTime As Double, nOut As Integer, nState As Integer) As Boolean
            Return PointTrig(iDMC, nPointID, dDist, dTime, Sub() Dev.SetOut(nOut, nState))
        End Function

        ' As Curve_Set_Trig_Output, with the output put back after dWidth seconds.
        Public Shared Function Curve_Set_Trig_Output_Pulse(iDMC As Integer, nPointID As Integer, dDist As Double, dTime As Double, nOut As Integer, nState As Integer, dWidth As Double) As Boolean
            Return PointTrig(iDMC, nPointID, dDist, dTime, Sub()
                                                              Dev.SetOut(nOut, nState)
                                                              Dev.Later(dWidth, Sub() Dev.SetOut(nOut, If(nState = 0, 1, 0)))
                                                          End Sub)
        End Function

        ' Starts a move of nAxis to dPos (nRelative <> 0: by dPos) at dVel when the trigger fires.
        Public Shared Function Set_Cur_Trig_Axis_Run(iDMC As Integer, nMode As Integer, dDist As Double, dTime As Double, nAxis As Integer, dVel As Double, dAcc As Double, dJerk As Double, dPos As Double, nRelative As Integer) As Boolean
            Return CurTrig(iDMC, nMode, dDist, dTime, Sub()
                                                          Dim goal = If(nRelative <> 0, Dev.Axis(nAxis).Goal + dPos, dPos)
                                                          Dev.StartMove(iDMC, nAxis, goal, dVel)
                                                      End Sub)
        End Function

        Public Shared Function Set_Cur_Trig_Axis_Stop(iDMC As Integer, nMode As Integer, dDist As Double, dTime As Double, nAxis As Integer) As Boolean
            Return CurTrig(iDMC, nMode, dDist, dTime, Sub() Dev.StopAxis(nAxis))
        End Function

        ' Sets the output from thread nThread, dTime seconds after the thread reaches it.
        Public Shared Function DIGITOUT_PRECIOUTTRIG_SET_OUTPUT_IO(nThread As Integer, nOut As Integer, dTime As Double, nState As Integer) As Boolean
            Return Dev.Queue(nThread, Function()
                                          Dev.Later(dTime, Sub() Dev.SetOut(nOut, nState))
                                          Return True
                                      End Function)
        End Function

        Public Shared Function DigitOut_PreciousTrig_Init(nNode As Integer, nNodeType As Integer, nChannel As Integer, nParam1 As Integer, nParam2 As Integer, nParam3 As Integer, nParam4 As Integer, nOut As Integer) As Boolean
            Return Dev.Exec(Sub() Dev.Nodes.Add(nNode))
        End Function

#End Region

#Region "Axes"

        ' Homing: the axis travels to dHomePos at dVel; the thread waits until it is there.
        Public Shared Function AXIS_SEEKORIGIN_Z(nThread As Integer, nAxis As Integer, dVel As Double, nParam1 As Integer, nDir As Integer, dMaxPos As Double, dMinPos As Double, dHomePos As Double, dTolerance As Double, nLimitN As Integer, nLimitNLevel As Integer, nLimitP As Integer, nLimitPLevel As Integer, nNode As Integer, nChannel As Integer, dTurnDistance As Double) As Boolean
            Return Dev.QueueRun(nThread, Function()
                                             Dim it As New XtItem With {.Axes = {nAxis}}
                                             it.Pts.Add({Dev.Axis(nAxis).Pos})
                                             it.Pts.Add({dHomePos})
                                             it.Vels.Add(If(dVel > 0, dVel, Dev.Axis(nAxis).MaxVel))
                                             Dim c As New XtCurve
                                             c.Add(it)
                                             Return New XtPathRun(c.Items, c.Trigs)
                                         End Function)
        End Function

        ' Rotary move on a ring of length dRange: absolute takes the short way to dPos.
        Public Shared Function SGO_CIRCULAR(nThread As Integer, nAxis As Integer, dPos As Double, dRange As Double, nRelative As Integer) As Boolean
            Return Dev.Queue(nThread, Function()
                                          Dim a = Dev.Axis(nAxis)
                                          Dim goal = a.Goal + dPos
                                          If nRelative = 0 Then
                                              goal = dPos
                                              If dRange > 0 Then
                                                  Dim d = Cal_Ring_Range(dPos - a.Pos, -dRange / 2, dRange / 2)
                                                  goal = a.Pos + d
                                              End If
                                          End If
                                          Dev.StartMove(nThread, nAxis, goal, 0)
                                          Return True
                                      End Function)
        End Function

        Public Shared Function SGO_INFINITE(nThread As Integer, nAxis As Integer, nDir As Integer) As Boolean
            Return XT_MotionControler_Client_Lib.XT_Controler.SGO(nThread, nAxis, Math.Sign(nDir) * 1.0E+20)
        End Function

        Public Shared Function SGO_INCREASE(nThread As Integer, nAxis As Integer, dDist As Double) As Boolean
            Return Dev.Queue(nThread, Function()
                                          Dev.StartMove(nThread, nAxis, Dev.Axis(nAxis).Goal + dDist, 0)
                                          Return True
                                      End Function)
        End Function

        ' -1 idle, 0 single-axis move, 1 interpolation.
        Public Shared Function Axis_Get_Cur_Interpolation_State(nAxis As Integer, ByRef nPlanType As Integer) As Boolean
            SyncLock Dev.Lock
                Dev.Advance()
                Dim a = Dev.Axis(nAxis)
                nPlanType = If(a.InPath, 1, If(a.Speed > 0, 0, -1))
            End SyncLock
            Return True
        End Function

        ' The slave follows every move of the master while nEnable <> 0.
        Public Shared Function Set_Axis_Bind(nSlave As Integer, nMaster As Integer, nMode As Integer, nEnable As Integer) As Boolean
            Return Dev.Exec(Sub() Dev.Axis(nSlave).Master = If(nEnable <> 0, nMaster, -1))
        End Function

        Public Shared Function Cal_Ring_Range(dValue As Double, dMin As Double, dMax As Double) As Double
            Dim range = dMax - dMin
            If range <= 0 Then Return dValue
            Dim r = dValue - dMin
            Return dMin + r - Math.Floor(r / range) * range
        End Function

        Public Shared Function Axis_BatchGet_Cur_Pos(nCount As Integer, nAxis As Integer(), dValue As Double()) As Boolean
            Return Dev.Exec(Sub()
                                For i = 0 To nCount - 1
                                    dValue(i) = Dev.Axis(nAxis(i)).Pos
                                Next
                            End Sub)
        End Function

        Public Shared Function Axis_BatchGet_Target_Pos(nCount As Integer, nAxis As Integer(), dValue As Double()) As Boolean
            Return Dev.Exec(Sub()
                                For i = 0 To nCount - 1
                                    dValue(i) = Dev.Axis(nAxis(i)).Goal
                                Next
                            End Sub)
        End Function

        Public Shared Function Axis_BatchGet_Cur_Vel(nCount As Integer, nAxis As Integer(), dValue As Double()) As Boolean
            Return Dev.Exec(Sub()
                                For i = 0 To nCount - 1
                                    dValue(i) = Dev.Axis(nAxis(i)).Vel
                                Next
                            End Sub)
        End Function

        ' 1 while the axis moves, 0 when it stands.
        Public Shared Function Axis_BatchGet_RunState(nCount As Integer, nAxis As Integer(), nValue As Integer()) As Boolean
            Return Dev.Exec(Sub()
                                For i = 0 To nCount - 1
                                    nValue(i) = If(Dev.Axis(nAxis(i)).Running, 1, 0)
                                Next
                            End Sub)
        End Function

        ' No soft limits are ever set on this controller, so none is reported as reached.
        Public Shared Function Axis_BatchGet_SoftLimit_State(nCount As Integer, nFlag As Integer, nAxis As Integer(), nMin As Integer(), nMax As Integer()) As Boolean
            For i = 0 To nCount - 1
                nMin(i) = 0
                nMax(i) = 0
            Next
            Return True
        End Function

#End Region

#Region "IO, encoders, hand wheels"

        Public Shared Function Get_IoIn_State(nIoIn As Integer, ByRef nState As Integer) As Boolean
            SyncLock Dev.Lock
                Dev.Advance()
                nState = Dev.GetIn(nIoIn)
            End SyncLock
            Return True
        End Function

        Public Shared Function IoIn_BatchGet_Value(nCount As Integer, nIoIn As Integer(), nValue As Integer()) As Boolean
            Return Dev.Exec(Sub()
                                For i = 0 To nCount - 1
                                    nValue(i) = Dev.GetIn(nIoIn(i))
                                Next
                            End Sub)
        End Function

        Public Shared Function IoOut_BatchGet_Value(nCount As Integer, nIoOut As Integer(), nValue As Integer()) As Boolean
            Return Dev.Exec(Sub()
                                For i = 0 To nCount - 1
                                    nValue(i) = Dev.GetOut(nIoOut(i))
                                Next
                            End Sub)
        End Function

        Public Shared Function IoOut_BatchSet_CurValue(nCount As Integer, nIoOut As Integer(), nValue As Integer()) As Boolean
            Return Dev.Exec(Sub() SetOuts(nCount, nIoOut, nValue))
        End Function

        Public Shared Function Encoder_Init(nNode As Integer, nChannel As Integer, nEncoder As Integer) As Boolean
            Return Dev.Exec(Sub()
                                Dev.Nodes.Add(nNode)
                                If Not Dev.Encoders.ContainsKey(nEncoder) Then Dev.Encoders(nEncoder) = 0
                            End Sub)
        End Function

        Public Shared Function Encoder_Read_Value(nEncoder As Integer, ByRef nValue As Long) As Boolean
            SyncLock Dev.Lock
                Dev.Encoders.TryGetValue(nEncoder, nValue)
            End SyncLock
            Return True
        End Function

        Public Shared Function Encoder_Write_Value(nEncoder As Integer, nValue As Long) As Boolean
            Return Dev.Exec(Sub() Dev.Encoders(nEncoder) = nValue)
        End Function

        Public Shared Function HandWheel_Init(nNode As Integer, nCode As Integer, nHandWheel As Integer) As Boolean
            Return Dev.Exec(Sub()
                                Dev.Nodes.Add(nNode)
                                Dev.HandWheels(nHandWheel) = New KeyValuePair(Of Integer, Double)(-1, 0)
                            End Sub)
        End Function

        ' Binds the axis to the hand wheel with dRatio units per pulse; dRatio 0 unbinds it.
        Public Shared Function HandWheel_Bind_Axis(nHandWheel As Integer, nAxis As Integer, dRatio As Double) As Boolean
            Return Dev.Exec(Sub() Dev.HandWheels(nHandWheel) = New KeyValuePair(Of Integer, Double)(If(dRatio = 0, -1, nAxis), dRatio))
        End Function

#End Region
    End Class

End Namespace
