' Tracks a device driven by a valve output with ON and OFF limit inputs, and raises Update
' whenever a tracked flag or the remarks actually change. Cylinder_S and Cylinder_D are meant to
' be called every scan. Each call evaluates five consecutive T slots starting at InternalTimAddr
' to derive ON/OFF confirmation and an alarm, times ON and OFF travel with two stopwatches,
' handles a manual toggle, and then advances InternalTimAddr by five. Cylinder_S drives Valve
' alone, while Cylinder_D drives the Valve/ValveEx pair, whose setters clear each other.
Imports System.Diagnostics

<Serializable>
Public Class Cylinder

    ''' <summary>
    ''' Because the event is NonSerialized, subscribers are not carried along when the object is
    ''' serialized, and a deserialized instance starts with no handlers.
    ''' </summary>
    <NonSerialized>
    Public Event Update(ByVal sender As Object)

    ''' <summary>
    ''' All setters funnel through here after a real change, so listeners always receive this
    ''' instance as the sender.
    ''' </summary>
    Private Sub OnUpdate()
        RaiseEvent Update(Me)
    End Sub

    Protected MyOn As Boolean
    Public Property [On] As Boolean
        Set(ByVal value As Boolean)
            ' The early return means Update fires only on a transition, not on every scan that
            ' writes the same value.
            If MyOn = value Then Return
            MyOn = value
            OnUpdate()
        End Set
        Get
            Return MyOn
        End Get
    End Property
    Protected MyOff As Boolean
    Public Property [Off] As Boolean
        Set(ByVal value As Boolean)
            If MyOff = value Then Return
            MyOff = value
            OnUpdate()
        End Set
        Get
            Return MyOff
        End Get
    End Property

    Protected MyMiddle As Boolean
    Public Property Middle As Boolean
        Set(ByVal value As Boolean)
            If MyMiddle = value Then Return
            MyMiddle = value
            OnUpdate()
        End Set
        Get
            Return MyMiddle
        End Get
    End Property

    Protected MyValve As Boolean
    Public Property Valve As Boolean
        Set(ByVal value As Boolean)
            ' Update fires only on change, but a True write always clears ValveEx. Example: with
            ' ValveEx True, setting Valve True raises Update, then ValveEx = False raises Update
            ' again. Because False does not call back into Valve, the chain stops there.
            If MyValve <> value Then
                MyValve = value
                OnUpdate()
            End If
            If value = True Then ValveEx = False
        End Set
        Get
            Return MyValve
        End Get
    End Property
    Protected MyValveEx As Boolean
    Public Property ValveEx As Boolean
        Set(ByVal value As Boolean)
            If MyValveEx <> value Then
                MyValveEx = value
                OnUpdate()
            End If
            ' This mirrors Valve: a True write clears Valve, and the recursion ends because
            ' writing False does not touch ValveEx.
            If value = True Then Valve = False
        End Set
        Get
            Return MyValveEx
        End Get
    End Property

    Protected MyALM As Boolean
    Public Property ALM As Boolean
        Set(value As Boolean)
            If MyALM = value Then Return
            MyALM = value
            OnUpdate()
        End Set
        Get
            Return MyALM
        End Get
    End Property

    Protected MyRemarks As String = ""
    Public Property Remarks As String
        Get
            Return MyRemarks
        End Get
        Set(value As String)
            If MyRemarks = value Then Return
            MyRemarks = value
            OnUpdate()
        End Set
    End Property

    ''' <summary>
    ''' Being NonSerialized, this is Nothing after deserialization until a scan method recreates it,
    ''' so OnTime depends on a scan having run first.
    ''' </summary>
    <NonSerialized>
    Friend St1 As New Stopwatch
    Public ReadOnly Property OnTime As Long
        Get
            ' Reports elapsed milliseconds since the valve began driving toward On without On
            ' confirmed, and freezes once On is reached until the next restart.
            Return St1.ElapsedMilliseconds
        End Get
    End Property
    <NonSerialized>
    Friend St2 As New Stopwatch
    Public ReadOnly Property OffTime As Long
        Get
            Return St2.ElapsedMilliseconds
        End Get
    End Property


    Public Overloads Sub Cylinder_S(man As Boolean, man_sw As Boolean, ON_Limit As Boolean, OFF_Limit As Boolean, ON_Limit_delay As UInt32, OFF_Limit_Delay As UInt32, ALM_EN As Boolean, ALM_Delay As UInt32, Cylinder_Delay As UInt32, ByRef ALM_Rst As Boolean, Optional Type As Cylinder_Type = Cylinder_Type.全有效)
        Dim Mode As Cylinder_Type = Type
        ' When PLCRun is False the method returns before anything runs, so InternalTimAddr does
        ' not advance for this call either.
        If PLCRun = False Then Return
        If XTControler.Simulation = True Then
            ' In simulation, mode 无 replaces both limit inputs with the outputs of slots +1 and
            ' +2, which follow the valve state after Cylinder_Delay.
            Mode = Cylinder_Type.无
        End If
        Tim_Internal = True


        ' Slot roles: +0 feeds ALM, +3 feeds On, +4 feeds Off. Slots +1 and +2 are fed further
        ' down and replace ON_Limit (in ON无效), OFF_Limit (in OFF无效) or both (in 无).
        Select Case Mode
            Case Cylinder_Type.全有效
                ' The alarm condition is the valve commanded on without On, or commanded off
                ' without Off, gated by ALM_EN. Example: Valve True, On False, ALM_EN True makes
                ' the condition true, and slot +0 is given ALM_Delay.
                T(InternalTimAddr).Tim(((Valve And Not [On]) Or (Not Valve And Not Off)) And ALM_EN, ALM_Delay, TIM_Type._10ms, Dir._Sub)
                ' ON needs the ON limit made, the OFF limit clear and the valve on. If both limits
                ' are made at once, neither On nor Off can be confirmed.
                T(InternalTimAddr + 3).Tim(ON_Limit And Not OFF_Limit And Valve, ON_Limit_delay, TIM_Type._10ms, Dir._Sub)
                T(InternalTimAddr + 4).Tim(OFF_Limit And Not ON_Limit And Not Valve, OFF_Limit_Delay, TIM_Type._10ms, Dir._Sub)
            Case Cylinder_Type.ON无效
                ' In VB And binds tighter than Or, so the first term groups as (Valve And Not
                ' slot+1.Out), matching the shape of the 全有效 case.
                T(InternalTimAddr).Tim((Valve And Not T(InternalTimAddr + 1).Out Or (Not Valve And Not Off)) And ALM_EN, ALM_Delay, TIM_Type._10ms, Dir._Sub)
                T(InternalTimAddr + 3).Tim(T(InternalTimAddr + 1).Out And Not OFF_Limit And Valve, ON_Limit_delay, TIM_Type._10ms, Dir._Sub)
                T(InternalTimAddr + 4).Tim(OFF_Limit And Not Valve, OFF_Limit_Delay, TIM_Type._10ms, Dir._Sub)
            Case Cylinder_Type.OFF无效
                T(InternalTimAddr).Tim((Valve And Not [On] Or (Not Valve And Not T(InternalTimAddr + 2).Out)) And ALM_EN, ALM_Delay, TIM_Type._10ms, Dir._Sub)
                T(InternalTimAddr + 3).Tim(ON_Limit And Valve, ON_Limit_delay, TIM_Type._10ms, Dir._Sub)
                T(InternalTimAddr + 4).Tim(T(InternalTimAddr + 2).Out And Not ON_Limit And Not Valve, OFF_Limit_Delay, TIM_Type._10ms, Dir._Sub)
            Case Cylinder_Type.无
                T(InternalTimAddr).Tim((Valve And Not T(InternalTimAddr + 1).Out Or (Not Valve And Not T(InternalTimAddr + 2).Out)) And ALM_EN, ALM_Delay, TIM_Type._10ms, Dir._Sub)
                T(InternalTimAddr + 3).Tim(T(InternalTimAddr + 1).Out And Valve, ON_Limit_delay, TIM_Type._10ms, Dir._Sub)
                T(InternalTimAddr + 4).Tim(T(InternalTimAddr + 2).Out And Not Valve, OFF_Limit_Delay, TIM_Type._10ms, Dir._Sub)
        End Select
        ' Both stopwatches are recreated here because NonSerialized fields come back as Nothing
        ' after deserialization.
        If IsNothing(St1) = True Then
            St1 = New Stopwatch
        End If
        If IsNothing(St2) = True Then
            St2 = New Stopwatch
        End If
        ' The timer restarts only on a scan where it is stopped, so it counts from the first scan
        ' of an ON command that is not yet confirmed.
        If Valve And Not [On] And Not St1.IsRunning Then
            St1.Stop()
            St1.Reset()
            St1.Start()
        End If
        If Valve And [On] And St1.IsRunning Then
            St1.Stop()
        End If

        If Not Valve And Not Off And Not St2.IsRunning Then
            St2.Stop()
            St2.Reset()
            St2.Start()
        End If
        If Not Valve And Off And St2.IsRunning Then
            St2.Stop()
        End If

        ' Order matters. A reset clears ALM only while slot +0 is not reporting, a reporting slot
        ' sets ALM, and ALM_EN False overrides both. Example: ALM_Rst True while slot +0.Out is
        ' True leaves ALM True.
        If ALM_Rst And Not T(InternalTimAddr).Out Then
            ALM = False
        End If
        If T(InternalTimAddr).Out Then
            ALM = True
        End If
        If ALM_EN = False Then
            ALM = False
        End If

        ' On and Off use slot outputs from this scan, and Middle is True exactly when neither
        ' position is confirmed.
        [On] = T(InternalTimAddr + 3).Out
        [Off] = T(InternalTimAddr + 4).Out
        Middle = Not [On] And Not Off
        ' Slots +1 and +2 are evaluated after their outputs were already read above, so a limit
        ' replaced by them lags by one scan. In 全有效 mode they run only while the opposite limit is
        ' clear.
        T(InternalTimAddr + 1).Tim(Valve And (Not OFF_Limit Or Mode = Cylinder_Type.OFF无效 Or Mode = Cylinder_Type.无), Cylinder_Delay, TIM_Type._10ms, Dir._Sub)
        T(InternalTimAddr + 2).Tim(Not Valve And (Not ON_Limit Or Mode = Cylinder_Type.ON无效 Or Mode = Cylinder_Type.无), Cylinder_Delay, TIM_Type._10ms, Dir._Sub)

        ' SET requires Not Valve and RST requires Valve, so at most one is ever True and the
        ' manual input flips the current state.
        Dim [SET] As Boolean = DF(man_sw) And man And Not DotBusy And Not Valve
        Dim RST As Boolean = DF(man_sw) And Not DotBusy And man And Valve
        KEEP([SET], RST, Valve)
        Tim_Internal = False
        ' The next call in the same scan takes the following five indices, so the slots an
        ' instance uses depend on the order in which the calls are made.
        InternalTimAddr += 5
    End Sub

    ''' <summary>
    ''' Same scan structure as Cylinder_S, except that the OFF side is driven by ValveEx instead of
    ''' Not Valve, which makes "both valves off" a distinct state.
    ''' </summary>
    Public Overloads Sub Cylinder_D(man As Boolean, man_sw As Boolean, ON_limit As Boolean, OFF_limit As Boolean, ON_limit_delay As UInt32, OFF_limit_delay As UInt32, ALM_EN As Boolean, ALM_delay As UInt32, Cylinder_delay As UInt32, ByRef ALM_Rst As Boolean, Optional Type As Cylinder_Type = Cylinder_Type.全有效)
        Dim Mode As Cylinder_Type = Type
        If PLCRun = False Then Return
        If XTControler.Simulation = True Then
            Mode = Cylinder_Type.无
        End If
        Tim_Internal = True


        Select Case Mode
            Case Cylinder_Type.全有效
                ' Besides the per-valve checks, this mode also raises the alarm condition when
                ' neither limit is made.
                T(InternalTimAddr).Tim(((Valve And Not [On]) Or (ValveEx And Not Off) Or (Not ON_limit And Not OFF_limit)) And ALM_EN, ALM_delay, TIM_Type._10ms, Dir._Sub)
                T(InternalTimAddr + 3).Tim(ON_limit And Not OFF_limit And Valve, ON_limit_delay, TIM_Type._10ms, Dir._Sub)
                T(InternalTimAddr + 4).Tim(OFF_limit And Not ON_limit And ValveEx, OFF_limit_delay, TIM_Type._10ms, Dir._Sub)
            Case Cylinder_Type.ON无效
                T(InternalTimAddr).Tim((Valve And Not T(InternalTimAddr + 1).Out Or (ValveEx And Not OFF_limit) Or (Not T(InternalTimAddr + 1).Out And Not OFF_limit)) And ALM_EN, ALM_delay, TIM_Type._10ms, Dir._Sub)
                T(InternalTimAddr + 3).Tim(T(InternalTimAddr + 1).Out And Not OFF_limit And Valve, ON_limit_delay, TIM_Type._10ms, Dir._Sub)
                T(InternalTimAddr + 4).Tim(OFF_limit And ValveEx, OFF_limit_delay, TIM_Type._10ms, Dir._Sub)
            Case Cylinder_Type.OFF无效
                T(InternalTimAddr).Tim((Valve And Not [On] Or (ValveEx And Not T(InternalTimAddr + 2).Out) Or (Not ON_limit And Not T(InternalTimAddr + 2).Out)) And ALM_EN, ALM_delay, TIM_Type._10ms, Dir._Sub)
                T(InternalTimAddr + 3).Tim(ON_limit And Valve, ON_limit_delay, TIM_Type._10ms, Dir._Sub)
                T(InternalTimAddr + 4).Tim(T(InternalTimAddr + 2).Out And Not ON_limit And ValveEx, OFF_limit_delay, TIM_Type._10ms, Dir._Sub)
            Case Cylinder_Type.无
                T(InternalTimAddr).Tim((Valve And Not T(InternalTimAddr + 1).Out Or (ValveEx And Not T(InternalTimAddr + 2).Out)) And ALM_EN, ALM_delay, TIM_Type._10ms, Dir._Sub)
                T(InternalTimAddr + 3).Tim(T(InternalTimAddr + 1).Out And Valve, ON_limit_delay, TIM_Type._10ms, Dir._Sub)
                T(InternalTimAddr + 4).Tim(T(InternalTimAddr + 2).Out And ValveEx, OFF_limit_delay, TIM_Type._10ms, Dir._Sub)
        End Select
        If IsNothing(St1) = True Then
            St1 = New Stopwatch
        End If
        If IsNothing(St2) = True Then
            St2 = New Stopwatch
        End If
        If Valve And Not [On] And Not St1.IsRunning Then
            St1.Stop()
            St1.Reset()
            St1.Start()
        End If
        If Valve And [On] And St1.IsRunning Then
            St1.Stop()
        End If

        If ValveEx And Not Off And Not St2.IsRunning Then
            St2.Stop()
            St2.Reset()
            St2.Start()
        End If
        If ValveEx And Off And St2.IsRunning Then
            St2.Stop()
        End If

        If DF(man_sw) And man And Not DotBusy Then
            Dim fTmp As Boolean = True
            ' fTmp is always True, so this reads: if Valve is on, or both are off, switch to
            ' ValveEx; otherwise, if ValveEx is on, switch to Valve. Example: both False gives
            ' ValveEx True and Valve False.
            If fTmp = (Valve Or Not Valve And Not ValveEx) Then
                ValveEx = True
                Valve = False
            ElseIf fTmp = ValveEx Then
                Valve = True
                ValveEx = False
            End If
        End If

        If ALM_Rst And Not T(InternalTimAddr).Out Then
            ALM = False
        End If
        If T(InternalTimAddr).Out Then
            ALM = True
        End If
        If ALM_EN = False Then
            ALM = False
        End If

        [On] = T(InternalTimAddr + 3).Out
        [Off] = T(InternalTimAddr + 4).Out
        Middle = Not [On] And Not Off
        T(InternalTimAddr + 1).Tim(Valve And (Not OFF_limit Or Mode = Cylinder_Type.OFF无效 Or Mode = Cylinder_Type.无), Cylinder_delay, TIM_Type._10ms, Dir._Sub)
        T(InternalTimAddr + 2).Tim(ValveEx And (Not ON_limit Or Mode = Cylinder_Type.ON无效 Or Mode = Cylinder_Type.无), Cylinder_delay, TIM_Type._10ms, Dir._Sub)

        ' These DF checks clear the opposite valve, in addition to the clearing already done by
        ' the setters.
        If DF(Valve) Then
            ValveEx = False
        End If
        If DF(ValveEx) Then
            Valve = False
        End If

        Tim_Internal = False
        InternalTimAddr += 5
    End Sub

End Class
