' Stand-in for the XT motion controller client libraries: the controller they talk to.
' One simulated device shared by both client classes. Time advances with the real clock in
' 1 ms steps whenever a member is called. Each controller thread runs its queued instructions
' in order; moves run at their set speed, and waits hold the queue until met.
Imports System.Diagnostics

Namespace XT_MotionControler_Client_Lib

    Friend NotInheritable Class XtAxis
        Public Pos, Prev, Goal, Speed, Vel As Double
        Public MaxVel As Double = 100, MaxAcc, MaxJerk As Double
        Public InPath As Boolean
        Public Owner As Integer = -1
        Public Master As Integer = -1

        Public ReadOnly Property Running As Boolean
            Get
                Return InPath OrElse Speed > 0
            End Get
        End Property
    End Class

    Friend NotInheritable Class XtThread
        Public ReadOnly Queue As New Queue(Of Func(Of Boolean))
        Public ReadOnly Regs As New Dictionary(Of Integer, Double)
        Public LocalRegs, Paused As Boolean
        Public Run As XtPathRun
    End Class

    ' One buffer entry: a move along a polyline (Pts(0) is its start) or a wait.
    Friend NotInheritable Class XtItem
        Public Const Move As Integer = 0, WaitTime As Integer = 1, WaitIo As Integer = 2, WaitAxis As Integer = 3
        Public Kind As Integer
        Public Axes As Integer()
        Public ReadOnly Pts As New List(Of Double())
        Public ReadOnly Vels As New List(Of Double)
        Public ReadOnly Cum As New List(Of Double)
        Public StartLen, EndLen, Seconds As Double
        Public Id, Level As Integer
    End Class

    ' A trigger fires once item number Gate (1-based) runs and the path has reached length At.
    Friend NotInheritable Class XtTrig
        Public Gate As Integer
        Public At, Delay As Double
        Public Act As Action
    End Class

    ' The buffer that Append_* calls fill for one interpolation group.
    Friend NotInheritable Class XtCurve
        Public ReadOnly Items As New List(Of XtItem)
        Public ReadOnly Trigs As New List(Of XtTrig)
        Public ReadOnly Last As New Dictionary(Of Integer, Double)

        Public Function EndLen(k As Integer) As Double
            If k <= 0 OrElse Items.Count = 0 Then Return 0
            Return Items(Math.Min(k, Items.Count) - 1).EndLen
        End Function

        Public Function Start(axes As Integer()) As Double()
            Dim p(axes.Length - 1) As Double
            For i = 0 To axes.Length - 1
                If Not Last.TryGetValue(axes(i), p(i)) Then p(i) = XtDevice.Axis(axes(i)).Goal
            Next
            Return p
        End Function

        Public Function Add(it As XtItem) As Integer
            it.StartLen = EndLen(Items.Count)
            it.EndLen = it.StartLen
            If it.Kind = XtItem.Move Then
                it.Cum.Add(0)
                For k = 1 To it.Pts.Count - 1
                    it.Cum.Add(it.Cum(k - 1) + XtDevice.Dist(it.Pts(k - 1), it.Pts(k)))
                Next
                it.EndLen += it.Cum(it.Cum.Count - 1)
                For i = 0 To it.Axes.Length - 1
                    Last(it.Axes(i)) = it.Pts(it.Pts.Count - 1)(i)
                Next
            End If
            Items.Add(it)
            Return Items.Count
        End Function

        Public Sub Trig(gate As Integer, at As Double, delay As Double, act As Action)
            Trigs.Add(New XtTrig With {.Gate = gate, .At = at, .Delay = delay, .Act = act})
        End Sub
    End Class

    ' Runs a list of items on a thread, moving its axes and firing its triggers.
    Friend NotInheritable Class XtPathRun
        Private ReadOnly Items As List(Of XtItem)
        Private ReadOnly Trigs As List(Of XtTrig)
        Private ReadOnly Axes As New List(Of XtAxis)
        Private Idx, Seg As Integer
        Private SegPos, Waited As Double
        Public Done As Boolean

        Public Sub New(items As List(Of XtItem), trigs As List(Of XtTrig))
            Me.Items = items
            Me.Trigs = trigs
            For Each it In items
                If it.Kind <> XtItem.Move Then Continue For
                For i = 0 To it.Axes.Length - 1
                    Dim a = XtDevice.Axis(it.Axes(i))
                    If Not Axes.Contains(a) Then Axes.Add(a)
                    a.InPath = True
                    a.Speed = 0
                    a.Goal = it.Pts(it.Pts.Count - 1)(i)
                Next
            Next
            Advance(0)
        End Sub

        Private Function CurLen() As Double
            If Idx >= Items.Count Then Return If(Items.Count = 0, 0, Items(Items.Count - 1).EndLen)
            Dim it = Items(Idx)
            If it.Kind <> XtItem.Move Then Return it.StartLen
            Return it.StartLen + it.Cum(Seg) + SegPos
        End Function

        Private Sub Fire()
            Dim len = CurLen()
            Dim due = Trigs.FindAll(Function(t) Idx >= Items.Count OrElse (Idx + 1 >= t.Gate AndAlso len >= t.At - 0.000000001))
            For Each t In due
                Trigs.Remove(t)
                XtDevice.Later(t.Delay, t.Act)
            Next
        End Sub

        Private Sub Place(it As XtItem)
            Dim f As Double = 0
            Dim n = Math.Min(Seg + 1, it.Pts.Count - 1)
            Dim segLen = it.Cum(n) - it.Cum(Seg)
            If segLen > 0 Then f = SegPos / segLen
            For i = 0 To it.Axes.Length - 1
                XtDevice.Axis(it.Axes(i)).Pos = it.Pts(Seg)(i) + (it.Pts(n)(i) - it.Pts(Seg)(i)) * f
            Next
        End Sub

        Public Sub Advance(dt As Double)
            Dim t = dt
            Do
                Fire()
                If Idx >= Items.Count Then
                    Release()
                    Exit Do
                End If
                Dim it = Items(Idx)
                Select Case it.Kind
                    Case XtItem.Move
                        Do While Seg < it.Pts.Count - 1
                            Dim rest = it.Cum(Seg + 1) - it.Cum(Seg) - SegPos
                            Dim v = it.Vels(Seg)
                            If v > 0 AndAlso rest > v * t Then
                                SegPos += v * t
                                t = 0
                                Exit Do
                            End If
                            If v > 0 Then t -= rest / v
                            Seg += 1
                            SegPos = 0
                            Fire()
                        Loop
                        Place(it)
                        If Seg < it.Pts.Count - 1 Then Exit Do
                    Case XtItem.WaitTime
                        If it.Seconds - Waited > t Then
                            Waited += t
                            Exit Do
                        End If
                        t -= it.Seconds - Waited
                    Case XtItem.WaitIo
                        If XtDevice.GetIn(it.Id) <> it.Level Then Exit Do
                    Case XtItem.WaitAxis
                        If If(XtDevice.Axis(it.Id).Running, 1, 0) <> it.Level Then Exit Do
                End Select
                Idx += 1
                Seg = 0
                SegPos = 0
                Waited = 0
            Loop
        End Sub

        Public Sub Release()
            Done = True
            For Each a In Axes
                a.InPath = False
                a.Goal = a.Pos
            Next
        End Sub
    End Class

    Friend NotInheritable Class XtDevice
        Public Const MaxThreads As Integer = 32
        Public Shared ReadOnly Lock As New Object
        Private Shared ReadOnly Clock As Stopwatch = Stopwatch.StartNew()
        Public Shared Now As Double
        Public Shared ReadOnly Threads(MaxThreads - 1) As XtThread
        Public Shared ReadOnly Axes As New Dictionary(Of Integer, XtAxis)
        Public Shared ReadOnly Inputs As New Dictionary(Of Integer, Integer)
        Public Shared ReadOnly Outputs As New Dictionary(Of Integer, Integer)
        Public Shared ReadOnly Data As New Dictionary(Of Integer, Double)
        Public Shared ReadOnly Encoders As New Dictionary(Of Integer, Long)
        Public Shared ReadOnly Nodes As New HashSet(Of Integer)
        Public Shared ReadOnly HandWheels As New Dictionary(Of Integer, KeyValuePair(Of Integer, Double))
        Public Shared ReadOnly GlobalRegs As New Dictionary(Of Integer, Double)
        Public Shared ReadOnly Curves As New Dictionary(Of Integer, XtCurve)
        Private Shared ReadOnly Timed As New List(Of KeyValuePair(Of Double, Action))
        Public Shared StopIn, StopLevel, StopLast As Integer
        Public Shared StopOn As Boolean
        Public Shared ErrorsOn As Boolean = True
        Public Shared SyncThread As Integer = -1

        Shared Sub New()
            For i = 0 To MaxThreads - 1
                Threads(i) = New XtThread
            Next
        End Sub

        Public Shared Function Axis(id As Integer) As XtAxis
            Dim a As XtAxis = Nothing
            If Not Axes.TryGetValue(id, a) Then
                a = New XtAxis
                Axes(id) = a
            End If
            Return a
        End Function

        Public Shared Function Curve(n As Integer) As XtCurve
            Dim c As XtCurve = Nothing
            If Not Curves.TryGetValue(n, c) Then
                c = New XtCurve
                Curves(n) = c
            End If
            Return c
        End Function

        Public Shared Function Regs(n As Integer) As Dictionary(Of Integer, Double)
            Return If(Threads(n).LocalRegs, Threads(n).Regs, GlobalRegs)
        End Function

        Public Shared Function GetIn(id As Integer) As Integer
            Dim v As Integer
            Inputs.TryGetValue(id, v)
            Return v
        End Function

        Public Shared Function GetOut(id As Integer) As Integer
            Dim v As Integer
            Outputs.TryGetValue(id, v)
            Return v
        End Function

        Public Shared Sub SetOut(id As Integer, v As Integer)
            Outputs(id) = v
        End Sub

        Public Shared Function Dist(p As Double(), q As Double()) As Double
            Dim s As Double
            For i = 0 To p.Length - 1
                s += (q(i) - p(i)) ^ 2
            Next
            Return Math.Sqrt(s)
        End Function

        Public Shared Function ValidThread(n As Integer) As Boolean
            If n >= 0 AndAlso n < MaxThreads Then Return True
            XT_Controler.RaiseDeviceError(1, "thread " & n & " out of range")
            Return False
        End Function

        ' Queues an instruction on thread n. It is called until it returns True.
        Public Shared Function Queue(n As Integer, ins As Func(Of Boolean)) As Boolean
            SyncLock Lock
                Advance()
                If Not ValidThread(n) Then Return False
                Threads(n).Queue.Enqueue(ins)
                RunQueues()
                Return True
            End SyncLock
        End Function

        Public Shared Function QueueRun(n As Integer, make As Func(Of XtPathRun)) As Boolean
            Dim r As XtPathRun = Nothing
            Return Queue(n, Function()
                                If r Is Nothing Then
                                    r = make()
                                    Threads(n).Run = r
                                End If
                                If Not r.Done Then Return False
                                Threads(n).Run = Nothing
                                Return True
                            End Function)
        End Function

        ' Runs an immediate command under the lock, after bringing the device up to date.
        Public Shared Function Exec(act As Action) As Boolean
            SyncLock Lock
                Advance()
                act()
                RunQueues()
                Return True
            End SyncLock
        End Function

        Public Shared Sub Advance()
            Dim target = Clock.Elapsed.TotalSeconds
            RunQueues()
            While Now < target
                StepAll(Math.Min(0.001, target - Now))
                RunQueues()
            End While
        End Sub

        Private Shared Sub RunQueues()
            For Each t In Threads
                While Not t.Paused AndAlso t.Queue.Count > 0 AndAlso t.Queue.Peek()()
                    t.Queue.Dequeue()
                End While
            Next
        End Sub

        Private Shared Sub StepAll(dt As Double)
            Now += dt
            For Each a In Axes.Values
                a.Prev = a.Pos
            Next
            For Each t In Threads
                If t.Run IsNot Nothing AndAlso Not t.Paused AndAlso Not t.Run.Done Then t.Run.Advance(dt)
            Next
            For Each a In Axes.Values
                If a.InPath OrElse a.Speed <= 0 Then Continue For
                Dim d = a.Goal - a.Pos
                If Math.Abs(d) <= a.Speed * dt Then
                    a.Pos = a.Goal
                    a.Speed = 0
                Else
                    a.Pos += Math.Sign(d) * a.Speed * dt
                End If
            Next
            For Each a In Axes.Values
                If a.Master >= 0 AndAlso Axes.ContainsKey(a.Master) Then
                    Dim m = Axes(a.Master)
                    a.Pos += m.Pos - m.Prev
                    a.Goal = a.Pos
                End If
                a.Vel = (a.Pos - a.Prev) / dt
            Next
            Dim due = Timed.FindAll(Function(e) e.Key <= Now)
            Timed.RemoveAll(Function(e) e.Key <= Now)
            due.Sort(Function(x, y) x.Key.CompareTo(y.Key))
            For Each e In due
                e.Value.Invoke()
            Next
            If StopOn Then
                Dim v = GetIn(StopIn)
                If v = StopLevel AndAlso StopLast <> StopLevel Then
                    StopAll()
                    XT_Controler.RaiseDeviceError(2, "stop input " & StopIn & " triggered")
                End If
                StopLast = v
            End If
        End Sub

        Public Shared Sub Later(delay As Double, act As Action)
            If delay > 0 Then Timed.Add(New KeyValuePair(Of Double, Action)(Now + delay, act)) Else act()
        End Sub

        ' Starts a single-axis move toward goal; speed 0 or less uses the axis's maximum velocity.
        Public Shared Sub StartMove(n As Integer, id As Integer, goal As Double, speed As Double)
            Dim a = Axis(id)
            If a.InPath Then Return
            a.Goal = goal
            a.Owner = n
            a.Speed = If(speed > 0, speed, a.MaxVel)
            If a.Speed <= 0 Then a.Pos = goal
            If a.Pos = goal Then a.Speed = 0
        End Sub

        Public Shared Sub StopAxis(id As Integer)
            Dim a = Axis(id)
            a.Speed = 0
            a.Goal = a.Pos
        End Sub

        Public Shared Sub StopThread(n As Integer)
            If n < 0 OrElse n >= MaxThreads Then Return
            Dim t = Threads(n)
            t.Queue.Clear()
            t.Paused = False
            If t.Run IsNot Nothing Then t.Run.Release()
            t.Run = Nothing
            For Each a In Axes.Values
                If a.Owner = n AndAlso a.Speed > 0 Then
                    a.Speed = 0
                    a.Goal = a.Pos
                End If
            Next
        End Sub

        Public Shared Sub StopAll()
            For n = 0 To MaxThreads - 1
                StopThread(n)
            Next
            For Each id In Axes.Keys
                StopAxis(id)
            Next
        End Sub

        ' Points of an arc in the plane of the first two axes from p0 to p1 around (cx, cy),
        ' turning by sweep radians (positive is counter-clockwise); other axes move linearly.
        Public Shared Sub AddArc(it As XtItem, p0 As Double(), p1 As Double(), cx As Double, cy As Double, sweep As Double, vel As Double)
            Dim r0 = Math.Sqrt((p0(0) - cx) ^ 2 + (p0(1) - cy) ^ 2)
            Dim r1 = Math.Sqrt((p1(0) - cx) ^ 2 + (p1(1) - cy) ^ 2)
            Dim a0 = Math.Atan2(p0(1) - cy, p0(0) - cx)
            Dim n = Math.Max(1, CInt(Math.Ceiling(Math.Abs(sweep) / (Math.PI / 180))))
            it.Pts.Add(p0)
            For k = 1 To n
                Dim f = k / n
                Dim p(p0.Length - 1) As Double
                For i = 0 To p.Length - 1
                    p(i) = p0(i) + (p1(i) - p0(i)) * f
                Next
                If k < n Then
                    Dim r = r0 + (r1 - r0) * f
                    p(0) = cx + r * Math.Cos(a0 + sweep * f)
                    p(1) = cy + r * Math.Sin(a0 + sweep * f)
                End If
                it.Pts.Add(p)
                it.Vels.Add(vel)
            Next
        End Sub

        ' Angle from a to b going counter-clockwise, in [0, 2 pi).
        Public Shared Function Ccw(a As Double, b As Double) As Double
            Dim s = (b - a) Mod (2 * Math.PI)
            If s < 0 Then s += 2 * Math.PI
            Return s
        End Function
    End Class

End Namespace
