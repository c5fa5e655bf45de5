' Raises a named periodic Tick on a System.Timers.Timer that fires once and is rearmed by hand
' after each tick, so ticks never overlap and each wait begins only after the handlers finish.
' Work2 records the period since the last tick (RunTime) and the time spent in Tick handlers
' (RealTime), then raises TimeComplete. Rearming continues only while PLC.Runing is True and Stop
' has not been called; Start must be called after construction.
Imports System.Timers

Public Class PLC_Timer
    Implements IDisposable

    Public Event Tick(ByVal Name As String, ByVal Interval As Integer)
    ''' <summary>
    ''' Created once in the constructor; no SynchronizingObject is set, so Elapsed and both events
    ''' run on thread-pool threads.
    ''' </summary>
    Private ReadOnly T As Timers.Timer

    Friend st As New Stopwatch
    Friend Name As String
    Private RunTimeT As Long
    Private RealTimeT As Long
    Private Enabled As Boolean

    Public Event TimeComplete(ByVal RunTime As Integer, ByVal Realtime As Integer)
    Public ReadOnly Property RunTime() As Long
        Get
            Return Me.RunTimeT
        End Get
    End Property
    Public ReadOnly Property RealTime() As Long
        Get
            Return Me.RealTimeT
        End Get
    End Property
    Public Sub Start()
        ' AutoReset False makes the timer fire once; Work2 restarts it.
        T.AutoReset = False
        st.Restart()
        Enabled = True
        T.Start()
    End Sub
    Public Sub [Stop]()
        T.Stop()
        st.Stop()
        Enabled = False
    End Sub
    ReadOnly Property IsAlive
        Get
            Return Enabled
        End Get
    End Property
    Private IntervalT As Double = 1
    Public Property Interval() As Integer
        Get
            Return CInt(IntervalT)
        End Get
        Set(ByVal value As Integer)
            ' A request below 1 becomes 1, and any request below 16 runs the timer at 1 ms, while
            ' Interval still returns the request: setting 10 reads back 10 but the timer waits 1
            ' ms.
            If value < 1 Then
                IntervalT = 1
            Else
                IntervalT = value
            End If
            If Me.T IsNot Nothing Then
                If IntervalT < 16 Then
                    Me.T.Interval = 1
                Else
                    Me.T.Interval = IntervalT
                End If

            End If
        End Set
    End Property
    Public Sub New(ByVal Name As String, Optional Interval As Integer = 1)
        Me.Name = Name
        ' T is still Nothing here, so the setter only clamps the value.
        Me.Interval = Interval
        If Interval < 16 Then
            Me.T = New Timers.Timer(1)
        Else
            Me.T = New Timers.Timer(Me.Interval)
        End If

        AddHandler T.Elapsed, AddressOf Work2
    End Sub
    Private Sub Work2(ByVal sender As Object, ByVal e As ElapsedEventArgs)
        Try
            ' Time since the last restart, so it covers the wait plus the previous TimeComplete
            ' handlers.
            Me.RunTimeT = st.ElapsedMilliseconds
            st.Restart()
            OnTick()
            Me.RealTimeT = st.ElapsedMilliseconds
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        Finally
            ' Raised even when a Tick handler throws.
            OnTimeComplete(CInt(Me.RunTime), CInt(Me.RealTime))
            ' If either condition fails, the timer stays stopped and IsAlive becomes False.
            If PLC.Runing AndAlso Enabled Then
                Me.T.Start()
            Else
                Enabled = False
            End If
        End Try

    End Sub
    Private Sub OnTick()
        RaiseEvent Tick(Name, Interval)
    End Sub
    Private Sub OnTimeComplete(ByVal RunTime As Integer, ByVal Realtime As Integer)
        RaiseEvent TimeComplete(RunTime, Realtime)
    End Sub
    Public Sub Dispose() Implements IDisposable.Dispose
        Me.T.Dispose()
    End Sub
End Class
