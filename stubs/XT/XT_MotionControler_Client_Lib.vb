' Stand-in for the XT motion controller client libraries: the base client class
' (thread instructions, registers, IO maps, analog channels, server calls and OnError).
' Commands return True when the controller took them. Calls whose first argument is a controller
' thread are queued on that thread and run in order (see XtDevice.vb).
' SetInput, SetInputData and TurnHandWheel are for tests: they play the outside world.
Namespace XT_MotionControler_Client_Lib

    Public NotInheritable Class XT_Controler
        Private Sub New()
        End Sub

        Public Shared Event OnError(ByVal nErrorCode As Integer, ByVal strErrorMsg As String)

        Friend Shared Sub RaiseDeviceError(code As Integer, msg As String)
            If XtDevice.ErrorsOn Then RaiseEvent OnError(code, msg)
        End Sub

        Public Shared Function DisableOnErrorEvent() As Boolean
            XtDevice.ErrorsOn = False
            Return True
        End Function

        Public Shared Function CloseMotionControlerServer() As Boolean
            Return XtDevice.Exec(AddressOf XtDevice.StopAll)
        End Function

        Public Shared Function ReBuildSystem() As Boolean
            Return XtDevice.Exec(AddressOf XtDevice.StopAll)
        End Function

        Public Shared Function ReleaseDevice() As Boolean
            Return XtDevice.Exec(AddressOf XtDevice.StopAll)
        End Function

        Public Shared Function GetControlServerVersionNum(ByRef nServerVersion As ULong, ByRef nSlaverVersion As ULong) As Boolean
            nServerVersion = 1
            nSlaverVersion = 1
            Return True
        End Function

        Public Shared Function GetControlServerSupportProperty(ByRef nMaxLogicControler As Integer, ByRef nMaxInterpolationGroup As Integer, ByRef nMaxInterpolationAxisCount As Integer, ByRef nMaxPhysicAxisCount As Integer, ByRef nMaxAxisCount As Integer, ByRef nMaxThreadCount As Integer, ByRef nMaxThreadRegCount As Integer, ByRef nMaxGlobalRegCount As Integer, ByRef nMaxCanIDSupport As Integer, ByRef nControlerFreq As Integer, ByRef nOutLineSlotCount As Integer) As Boolean
            nMaxLogicControler = 1
            nMaxInterpolationGroup = 8
            nMaxInterpolationAxisCount = 8
            nMaxPhysicAxisCount = 64
            nMaxAxisCount = 128
            nMaxThreadCount = XtDevice.MaxThreads
            nMaxThreadRegCount = 256
            nMaxGlobalRegCount = 1024
            nMaxCanIDSupport = 127
            nControlerFreq = 1000
            nOutLineSlotCount = 0
            Return True
        End Function

        Public Shared Function CheckDeviceExist(nNode As Integer, ByRef nResult As Integer) As Boolean
            SyncLock XtDevice.Lock
                nResult = If(XtDevice.Nodes.Contains(nNode), 1, 0)
            End SyncLock
            Return True
        End Function

        Public Shared Function WaitForAllInsFinish(nThread As Integer) As Boolean
            If Not XtDevice.ValidThread(nThread) Then Return False
            Do
                SyncLock XtDevice.Lock
                    XtDevice.Advance()
                    If XtDevice.Threads(nThread).Queue.Count = 0 Then Return True
                End SyncLock
                System.Threading.Thread.Sleep(1)
            Loop
        End Function

        Public Shared Function GetThreadInsBufferRemainCount(nThread As Integer, ByRef nRemain As Integer, ByRef nFinish As Integer) As Boolean
            If Not XtDevice.ValidThread(nThread) Then Return False
            SyncLock XtDevice.Lock
                XtDevice.Advance()
                nRemain = XtDevice.Threads(nThread).Queue.Count
                nFinish = If(nRemain = 0, 1, 0)
            End SyncLock
            Return True
        End Function

        Public Shared Function TILLSTOP(nThread As Integer, nAxis As Integer) As Boolean
            Return XtDevice.Queue(nThread, Function() Not XtDevice.Axis(nAxis).Running)
        End Function

        Public Shared Function TILLTIME(nThread As Integer, nTimeMs As Integer) As Boolean
            Dim due As Double = -1
            Return XtDevice.Queue(nThread, Function()
                                               If due < 0 Then due = XtDevice.Now + nTimeMs / 1000.0
                                               Return XtDevice.Now >= due
                                           End Function)
        End Function

        Public Shared Function TILLIO(nThread As Integer, nIoIn As Integer) As Boolean
            Return XtDevice.Queue(nThread, Function() XtDevice.GetIn(nIoIn) <> 0)
        End Function

        Public Shared Function TILLIO_NEG(nThread As Integer, nIoIn As Integer) As Boolean
            Return XtDevice.Queue(nThread, Function() XtDevice.GetIn(nIoIn) = 0)
        End Function

        ' Line through nPointCount points (dPos holds nAxisCount values per point) at dPathVel;
        ' the thread waits until it ends.
        Public Shared Function TILL_INTERPOLATION_S(nThread As Integer, dPos As Double(), nAxis As Integer(), nAxisCount As Integer, nPointCount As Integer, dVel As Double(), dAcc As Double(), dDec As Double(), nState As Integer(), dPathVel As Double, dPathAcc As Double, dPathDec As Double, nFlag As Integer) As Boolean
            Dim ids = nAxis.Take(nAxisCount).ToArray()
            Dim pos = CType(dPos.Clone(), Double())
            Return XtDevice.QueueRun(nThread, Function()
                                                  Dim it As New XtItem With {.Axes = ids}
                                                  it.Pts.Add(ids.Select(Function(id) XtDevice.Axis(id).Pos).ToArray())
                                                  For k = 0 To Math.Max(1, nPointCount) - 1
                                                      it.Pts.Add(pos.Skip(k * ids.Length).Take(ids.Length).ToArray())
                                                      it.Vels.Add(dPathVel)
                                                  Next
                                                  Dim c As New XtCurve
                                                  c.Add(it)
                                                  Return New XtPathRun(c.Items, c.Trigs)
                                              End Function)
        End Function

        Public Shared Function SGO(nThread As Integer, nAxis As Integer, dPos As Double) As Boolean
            Return XtDevice.Queue(nThread, Function()
                                               XtDevice.StartMove(nThread, nAxis, dPos, 0)
                                               Return True
                                           End Function)
        End Function

        Public Shared Function SGO_R(nThread As Integer, nAxis As Integer, nReg As Integer) As Boolean
            Return XtDevice.Queue(nThread, Function()
                                               Dim v As Double
                                               XtDevice.Regs(nThread).TryGetValue(nReg, v)
                                               XtDevice.StartMove(nThread, nAxis, v, 0)
                                               Return True
                                           End Function)
        End Function

        Public Shared Function JOG_GO(nThread As Integer, nAxis As Integer, dStep As Double, dFarPos As Double) As Boolean
            Return SGO(nThread, nAxis, dFarPos)
        End Function

        Public Shared Function JOG_STOP(nThread As Integer, nAxis As Integer) As Boolean
            Return XtDevice.Exec(Sub() XtDevice.StopAxis(nAxis))
        End Function

        Public Shared Function ADD_R_C(nThread As Integer, nDstReg As Integer, nSrcReg As Integer, dValue As Double) As Boolean
            Return XtDevice.Queue(nThread, Function()
                                               Dim r = XtDevice.Regs(nThread)
                                               Dim v As Double
                                               r.TryGetValue(nSrcReg, v)
                                               r(nDstReg) = v + dValue
                                               Return True
                                           End Function)
        End Function

        Public Shared Function GET_OUTPUT_POS(nThread As Integer, nAxis As Integer, nReg As Integer) As Boolean
            Return XtDevice.Queue(nThread, Function()
                                               XtDevice.Regs(nThread)(nReg) = XtDevice.Axis(nAxis).Pos
                                               Return True
                                           End Function)
        End Function

        Public Shared Function USE_LOCAL_REG(nThread As Integer) As Boolean
            Return XtDevice.Queue(nThread, Function()
                                               XtDevice.Threads(nThread).LocalRegs = True
                                               Return True
                                           End Function)
        End Function

        Public Shared Function SET_MAX_VEL(nThread As Integer, nAxis As Integer, dValue As Double) As Boolean
            Return XtDevice.Queue(nThread, Function()
                                               XtDevice.Axis(nAxis).MaxVel = dValue
                                               Return True
                                           End Function)
        End Function

        Public Shared Function SET_MAX_ACC(nThread As Integer, nAxis As Integer, dValue As Double) As Boolean
            Return XtDevice.Queue(nThread, Function()
                                               XtDevice.Axis(nAxis).MaxAcc = dValue
                                               Return True
                                           End Function)
        End Function

        Public Shared Function SET_MAX_JERK(nThread As Integer, nAxis As Integer, dValue As Double) As Boolean
            Return XtDevice.Queue(nThread, Function()
                                               XtDevice.Axis(nAxis).MaxJerk = dValue
                                               Return True
                                           End Function)
        End Function

        ' Makes the axis's present position read dPos.
        Public Shared Function SET_AXIS_ZEROS(nThread As Integer, nAxis As Integer, dPos As Double) As Boolean
            Return XtDevice.Queue(nThread, Function()
                                               Dim a = XtDevice.Axis(nAxis)
                                               Dim d = dPos - a.Pos
                                               a.Pos += d
                                               a.Prev += d
                                               a.Goal += d
                                               Return True
                                           End Function)
        End Function

        Public Shared Function SET_IOIN_MAP(nThread As Integer, nNode As Integer, nNodeType As Integer, nChannel As Integer, nPolarity As Integer, nIoIn As Integer) As Boolean
            Return MapNode(nThread, nNode)
        End Function

        Public Shared Function SET_IOOUT_MAP(nThread As Integer, nNode As Integer, nNodeType As Integer, nChannel As Integer, nIoOut As Integer) As Boolean
            Return MapNode(nThread, nNode)
        End Function

        Public Shared Function SET_INPUT_DATA_MAP(nThread As Integer, nNode As Integer, nRegister As Integer, nSize As Integer, nChannel As Integer) As Boolean
            Return MapNode(nThread, nNode)
        End Function

        Public Shared Function SET_OUTPUT_DATA_MAP(nThread As Integer, nNode As Integer, nRegister As Integer, nSize As Integer, nChannel As Integer) As Boolean
            Return MapNode(nThread, nNode)
        End Function

        Private Shared Function MapNode(nThread As Integer, nNode As Integer) As Boolean
            Return XtDevice.Queue(nThread, Function() XtDevice.Nodes.Add(nNode) OrElse True)
        End Function

        Public Shared Function RESET_INPUT_DATA_FIFO(nThread As Integer, nChannel As Integer, nSize As Integer) As Boolean
            Return XtDevice.Queue(nThread, Function() True)
        End Function

        ' Hands back the channel's present value as one sample.
        Public Shared Function GetInputChannelData(nChannel As Integer, nMaxCount As Integer, ByRef nCount As Integer, dData As Double(), nTime As ULong()) As Boolean
            SyncLock XtDevice.Lock
                XtDevice.Advance()
                nCount = 0
                If nMaxCount < 1 OrElse dData Is Nothing OrElse dData.Length = 0 Then Return True
                XtDevice.Data.TryGetValue(nChannel, dData(0))
                If nTime IsNot Nothing AndAlso nTime.Length > 0 Then nTime(0) = CULng(XtDevice.Now * 1000)
                nCount = 1
            End SyncLock
            Return True
        End Function

        Public Shared Function OutputChannelData(nChannel As Integer, dValue As Double) As Boolean
            Return XtDevice.Exec(Sub() XtDevice.Data(nChannel) = dValue)
        End Function

        ' Test side: the level of digital input nIoIn, by the ID the program maps it to.
        Public Shared Sub SetInput(nIoIn As Integer, nValue As Integer)
            XtDevice.Exec(Sub() XtDevice.Inputs(nIoIn) = nValue)
        End Sub

        ' Test side: the value of analog input channel nChannel.
        Public Shared Sub SetInputData(nChannel As Integer, dValue As Double)
            XtDevice.Exec(Sub() XtDevice.Data(nChannel) = dValue)
        End Sub

        ' Test side: turns hand wheel nHandWheel by nPulses; a bound axis moves pulses x ratio.
        Public Shared Sub TurnHandWheel(nHandWheel As Integer, nPulses As Integer)
            XtDevice.Exec(Sub()
                              Dim b As KeyValuePair(Of Integer, Double)
                              If Not XtDevice.HandWheels.TryGetValue(nHandWheel, b) OrElse b.Key < 0 Then Return
                              Dim a = XtDevice.Axis(b.Key)
                              If a.Running Then Return
                              a.Pos += nPulses * b.Value
                              a.Goal = a.Pos
                          End Sub)
        End Sub
    End Class

End Namespace
