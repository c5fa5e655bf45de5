' Implements a ladder-style instruction set as shared members of the partial class PLC, working on
' memory areas held in shared fields: word arrays, timer and counter arrays, and BitClass bit
' views. Callers run the instructions in a fixed order on each pass. Timers and counters keep
' their state in T and C between calls, and the edge detectors keep theirs in DFTemp at a slot
' chosen by how many detector calls came before. Range instructions (ZRST, SR, DT_SR) clear or
' shift whole address spans, and the comparisons and angle conversions are pure. Every instruction
' that changes state does nothing while PLCRun is False.
Imports Kintai.Repository



Partial Public Class PLC
    '是否可以进行PLC操作（这个变量用于站点切换时操纵其开关来控制PLC的所有操作下不执行动作
    Friend Shared PLCRun As Boolean
    '16-bit clusters
    Public Shared WX As BaseStructure.Bit16_()
    ''' <summary>
    ''' WY, WR, WHR, WS and WL are 16-bit word arrays whose Length values are used in BitAddrChecked
    ''' as the upper bound for the Y, R, HR, S and L address types.
    ''' </summary>
    Public Shared WY As BaseStructure.Bit16_()
    Public Shared WR As BaseStructure.Bit16_()
    Public Shared WHR As BaseStructure.Bit16_()
    Public Shared WS As BaseStructure.Bit16_()
    Public Shared WL As BaseStructure.Bit16_()

    ''' <summary>
    ''' DT is the data-register word array; DT_SR shifts its elements, and BitAddrChecked uses its
    ''' Length to bound DT addresses.
    ''' </summary>
    Public Shared DT As BaseStructure.Bit16_()

    ''' <summary>
    ''' LW's Length bounds the LW address type in BitAddrChecked.
    ''' </summary>
    Public Shared LW As BaseStructure.Bit16_()

    '定时器数组
    Public Shared T As BaseStructure.Time()
    ''' <summary>
    ''' T and C hold per-address timer and counter state. Tim, Tim1 and CT index them by Addr
    ''' without a bounds check, so an Addr at or past Length throws IndexOutOfRangeException;
    ''' BitAddrChecked's T and CT cases apply that same bound.
    ''' </summary>
    Public Shared C As BaseStructure.Counter()
    ''' <summary>
    ''' ReadOnly fixes only the array reference; DF, DN and DFN rewrite its elements. Each of those
    ''' calls uses one slot, so the array needs at least as many elements as detector calls made in
    ''' one pass, or indexing throws IndexOutOfRangeException.
    ''' </summary>
    Private Shared ReadOnly DFTemp As Boolean()
    ''' <summary>
    ''' Running slot index into DFTemp, incremented once by each call to DF, DN or DFN that runs
    ''' with PLCRun True. A call site finds its own history only when the same sequence of detector
    ''' calls runs before it on every pass, starting from the same DFNum.
    ''' </summary>
    Private Shared DFNum As UInt16
    ''' <summary>
    ''' These BitClass views are indexed with Double addresses in ZRST and SR (for example
    ''' R(Start_CH.Addr)) and are read and written as Boolean values.
    ''' </summary>
    Public Shared R As BitClass
    Public Shared HR As BitClass
    Public Shared S As BitClass
    Public Shared L As BitClass
    Public Shared DT_B As BitClass
    ''' <summary>
    ''' ZRST and SR use T_SV_Bit, T_EV_Bit, C_SV_Bit and C_EV_Bit for the TS, TE, CS and CE address
    ''' types. The T and CT types instead act directly on the Out member of the T and C elements.
    ''' </summary>
    Public Shared T_SV_Bit As BitClass
    Public Shared T_EV_Bit As BitClass
    Public Shared C_SV_Bit As BitClass
    Public Shared C_EV_Bit As BitClass
    ''' <summary>
    ''' Checks an address against the size of the area chosen by Type and returns the address, or 0
    ''' when it is out of range. A returned 0 therefore cannot be told apart from a real address 0.
    ''' The comparisons use a Double, so the bound allows a fractional part.
    ''' </summary>
    Public Shared Function BitAddrChecked(ByVal value As Double, ByVal Type As Module1.Bit_Type) As Double
        Select Case Type
            Case Module1.Bit_Type.X
                ' With WX.Length = 10 the limit is 9 + 0.15 = 9.15. An AddrCheck result of 9.15
                ' passes, and 9.16 returns 0.
                If Not AddrCheck(value) > WX.Length - 1 + 0.15 Then
                    Return AddrCheck(value)
                Else
                    Return 0
                End If
            Case Module1.Bit_Type.Y
                If Not AddrCheck(value) > WY.Length - 1 + 0.15 Then
                    Return AddrCheck(value)
                Else
                    Return 0
                End If
            Case Module1.Bit_Type.R
                If Not AddrCheck(value) > WR.Length - 1 + 0.15 Then
                    Return AddrCheck(value)
                Else
                    Return 0
                End If
            Case Module1.Bit_Type.HR
                If Not AddrCheck(value) > WHR.Length - 1 + 0.15 Then
                    Return AddrCheck(value)
                Else
                    Return 0
                End If
            Case Module1.Bit_Type.S
                If Not AddrCheck(value) > WS.Length - 1 + 0.15 Then
                    Return AddrCheck(value)
                Else
                    Return 0
                End If
            Case Module1.Bit_Type.DT
                If Not AddrCheck(value) > DT.Length - 1 + 0.15 Then
                    ' For DT the check uses AddrCheck(value), but the method returns value itself
                    ' and not the AddrCheck result that the other word areas return.
                    Return value
                Else
                    Return 0
                End If
            Case Module1.Bit_Type.T
                ' T and CT are plain element indexes, so they are compared with Length directly
                ' and get no 0.15 allowance. With T.Length = 8, 7 is returned and 8 gives 0.
                If value < T.Length Then
                    Return value
                Else
                    Return 0
                End If
            ' TS, TS1 and TE share the timer array's size as their bound. CS and CE below do the
            ' same with the counter array.
            Case Module1.Bit_Type.TS, Module1.Bit_Type.TS1, Module1.Bit_Type.TE
                If Not AddrCheck(value) > T.Length - 1 + 0.15 Then
                    Return AddrCheck(value)
                Else
                    Return 0
                End If
            Case Module1.Bit_Type.CT
                If value < C.Length Then
                    Return value
                Else
                    Return 0
                End If
            Case Module1.Bit_Type.CS, Module1.Bit_Type.CE
                If Not AddrCheck(value) > C.Length - 1 + 0.15 Then
                    Return AddrCheck(value)
                Else
                    Return 0
                End If
            Case Module1.Bit_Type.L
                If Not AddrCheck(value) > WL.Length - 1 + 0.15 Then
                    Return AddrCheck(value)
                Else
                    Return 0
                End If
            Case Module1.Bit_Type.LW
                If Not AddrCheck(value) > LW.Length - 1 + 0.15 Then
                    Return AddrCheck(value)
                Else
                    Return 0
                End If
            ' Any type not listed gets AddrCheck(value) with no range check.
            Case Else
                Return AddrCheck(value)
        End Select
    End Function

    ''' <summary>
    ''' 定时
    ''' </summary>
    ''' <param name="Start">定时器使能</param>
    ''' <param name="Addr">定时器地址</param>
    ''' <param name="SV">设定值</param>
    ''' <param name="Type">定时器类型</param>
    ''' <param name="Dir">计时方向</param>
    ''' <remarks></remarks>
    Friend Shared Sub Tim(ByVal Start As Boolean, ByVal Addr As UInt16, ByVal SV As UInt16, Optional ByVal Type As Module1.TIM_Type = Module1.TIM_Type._10ms, Optional ByVal Dir As Module1.Dir = Module1.Dir._Sub)
        ' Only records the request in T(Addr): it marks the element used, counts the call, and
        ' stores Type, Dir, SV and Start. Nothing here advances the elapsed value or sets Out to
        ' True.
        If PLCRun Then
            T(Addr).Useing = True
            ' UseCount grows by one on every call with PLCRun True, so it counts how many times
            ' this address was driven, not whether it is driven from a single place.
            T(Addr).UseCount += 1
            T(Addr).Type = Type
            T(Addr).Dir = Dir
            T(Addr).SV = SV
            T(Addr).Start = Start
            ' Dropping the enable clears Out at once, so the output never outlives its enable. Out
            ' is left as it is while Start stays True.
            If Start = False Then
                T(Addr).Out = False
            End If
        End If
    End Sub
    ''' <summary>
    ''' 可复位定时
    ''' </summary>
    ''' <param name="Start">定时器使能</param>
    ''' <param name="Addr">定时器地址</param>
    ''' <param name="SV">设定值</param>
    ''' <param name="SV1">第二设定值</param>
    ''' <param name="Type">定时器类型</param>
    ''' <remarks></remarks>
    Friend Shared Sub Tim1(ByVal Start As Boolean, ByVal Addr As UInt16, ByVal SV As UInt16, ByVal SV1 As UInt16, Optional ByVal Type As Module1.TIM_Type = Module1.TIM_Type._10ms)
        ' Same bookkeeping as Tim, but the direction is fixed to _OnOff and a second setpoint SV1
        ' is stored beside SV. No timing is done in this method either.
        If PLCRun Then
            T(Addr).Useing = True
            T(Addr).UseCount += 1
            T(Addr).Type = Type
            ' The caller cannot choose Dir for this variant; every call overwrites any direction a
            ' previous Tim call set on the same Addr.
            T(Addr).Dir = Module1.Dir._OnOff
            T(Addr).SV = SV
            T(Addr).SV1 = SV1
            T(Addr).Start = Start
            If Start = False Then
                T(Addr).Out = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' 计数
    ''' </summary>
    ''' <param name="Start">计数器使能</param>
    ''' <param name="Rst">计数器复位</param>
    ''' <param name="Addr">计数器地址</param>
    ''' <param name="SV">设定值</param>
    ''' <param name="Dir">计数方向</param>
    ''' <remarks></remarks>
    Friend Shared Sub CT(ByVal Start As Boolean, ByVal Rst As Boolean, ByVal Addr As UInt16, Optional ByVal SV As UInt16 = 0, Optional ByVal Dir As Module1.Dir = Module1.Dir._Sub)
        ' A scan-driven counter. Each rising edge of Start, with Rst False, moves EV one step
        ' toward the target, and Out goes True when the target is reached. With _Add, SV = 3 and
        ' EV = 0, three edges give EV = 1, 2, 3, and Out is True after the third. With _Sub, SV =
        ' 2 and EV = 2 after a reset, two edges give EV = 1, then 0, and Out is set.
        If PLCRun Then
            C(Addr).Useing = True
            C(Addr).UseCount += 1
            C(Addr).Dir = Dir
            ' An SV of 0, which is also the default, keeps the setpoint stored earlier, so a
            ' counter can be configured once and later called without SV.
            If SV > 0 Then
                C(Addr).SV = SV
            End If
            ' Clamps EV to a setpoint that may just have been lowered, so the comparisons below
            ' never start with EV above SV.
            If C(Addr).EV > C(Addr).SV Then
                C(Addr).EV = C(Addr).SV
            End If

            ' DF runs on every call, not only while counting, so this counter uses its DFTemp slot
            ' on every pass and keeps later detector slots aligned.
            Dim DF_T As Boolean = DF(Start)
            ' Start is both the count input and the enable: while it stays True only its rising
            ' edges count, and while it is False Out is held False but EV is kept.
            If Start Then
                Select Case C(Addr).Dir
                    Case Module1.Dir._Add
                        If C(Addr).EV < C(Addr).SV Then
                            ' Rst blocks counting even on a rising edge, and a reset requested in
                            ' the same call is applied after this block.
                            If DF_T = True And Rst = False Then
                                C(Addr).EV += 1
                            End If
                            If C(Addr).EV = C(Addr).SV Then
                                C(Addr).Out = True
                            End If
                        Else
                            ' EV is already at or past SV (after the clamp it can only be equal),
                            ' so Out is asserted without counting.
                            C(Addr).Out = True
                        End If
                    Case Module1.Dir._Sub
                        If C(Addr).EV > 0 Then
                            If DF_T = True And Rst = False Then
                                C(Addr).EV -= 1
                            End If
                            If C(Addr).EV = 0 Then
                                C(Addr).Out = True
                            End If
                        Else
                            C(Addr).Out = True
                        End If
                End Select
            Else
                ' EV is not touched here, so counting resumes from the same value when Start
                ' returns.
                C(Addr).Out = False
            End If
            ' Reset runs last, so it overrides any Out = True set above in the same call. It
            ' reloads EV to the start point for the direction: 0 when counting up, SV when
            ' counting down.
            If Rst Then
                If C(Addr).Dir = Module1.Dir._Add Then
                    C(Addr).EV = 0
                End If
                If C(Addr).Dir = Module1.Dir._Sub Then
                    C(Addr).EV = C(Addr).SV
                End If
                C(Addr).Out = False
            End If
        End If
    End Sub
    ''' <summary>
    ''' 上升沿检测
    '''每次调用时判断对应DFNum空间的输入信号input是否发生了变化则临时DFTemp(DFNum)，改变了则把它临时的反一下，化作不同的值。
    ''' </summary>
    ''' <param name="input">检测的输入bool值</param>
    ''' <returns>是否有上升沿返回的bool</returns>
    ''' <remarks></remarks>
    Public Shared Function DF(ByVal input As Boolean) As Boolean
        ' Rising-edge detector using the shared DFTemp slot at DFNum. The slot stores the input of
        ' the previous pass, and the result is True only for False followed by True. Inputs False,
        ' True, True, False, True give results False, True, False, False, True.
        If PLCRun Then
            If input Then
                ' Both branches store True, and the edge is reported only when the stored value
                ' was False, meaning the previous pass saw False.
                If DFTemp(DFNum) = False Then
                    DFTemp(DFNum) = True
                    DFNum += 1
                    Return True
                Else
                    DFTemp(DFNum) = True
                    DFNum += 1
                    Return False
                End If
            Else
                ' Every path advances DFNum, including a False input, so this call site always
                ' uses exactly one slot per pass.
                DFTemp(DFNum) = False
                DFNum += 1
                Return False
            End If
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' 下降沿检测
    ''' </summary>
    ''' <param name="input">检测的输入bool值</param>
    ''' <returns>是否有下降沿返回的bool</returns>
    ''' <remarks></remarks>
    Public Shared Function DN(ByVal input As Boolean) As Boolean
        ' Falling-edge detector on a DFTemp slot. Here the slot stores whether the previous input
        ' was False, inverted from DF. Inputs True, False, False, True, False give False, True,
        ' False, False, True.
        If PLCRun Then
            If Not input Then
                ' Because the stored meaning is inverted from DF, a slot written by DF on one pass
                ' and read here on the next would give a wrong edge. Keeping the call order the
                ' same on every pass avoids that.
                If DFTemp(DFNum) = False Then
                    DFTemp(DFNum) = True
                    DFNum += 1
                    Return True
                Else
                    DFTemp(DFNum) = True
                    DFNum += 1
                    Return False
                End If
            Else
                ' A True input stores False, which means the next False input counts as a new
                ' falling edge.
                DFTemp(DFNum) = False
                DFNum += 1
                Return False
            End If
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' 变化检测
    ''' </summary>
    ''' <param name="input">检测的输入bool值</param>
    ''' <returns>是否有下降沿或者上升沿变化返回的bool</returns>
    ''' <remarks></remarks>
    Public Shared Function DFN(ByVal input As Boolean) As Boolean
        ' Change detector that stores the input itself and returns True when it differs from the
        ' previous pass. Inputs False, True, True, False give False, True, False, True.
        If PLCRun Then
            ' Xor is True exactly when input and stored value differ, which covers both a rising
            ' and a falling change.
            If input Xor DFTemp(DFNum) Then
                DFTemp(DFNum) = input
                DFNum += 1
                Return True
            Else
                DFTemp(DFNum) = input
                DFNum += 1
                Return False
            End If
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' 上升沿检测
    '''检测对象指定到temp而不是DFTemp(DFNum)不核原理上升沿检测一样，适用与顺控指令Call的动作
    ''' </summary>
    ''' <param name="input">检测的输入bool值</param>
    ''' <returns>是否有上升沿返回的bool</returns>
    ''' <remarks></remarks>
    Public Shared Function DF(ByVal input As Boolean, ByRef temp As Boolean) As Boolean
        ' Same rising-edge logic as DF(input), but the history is the caller's own ByRef flag, so
        ' the result does not depend on DFNum or call order and no DFTemp slot is used. Each call
        ' site must pass its own flag; two sites sharing one flag see each other's inputs.
        If PLCRun Then
            If input Then
                ' The flag ends up equal to the input on every path while PLCRun is True. When
                ' PLCRun is False it is left untouched.
                If temp = False Then
                    temp = True
                    Return True
                Else
                    temp = True
                    Return False
                End If
            Else
                temp = False
                Return False
            End If
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' 下降沿检测
    ''' 检测对象指定到temp而不是DFTemp(DFNum)不核原理下降沿检测一样，适用与顺控指令Call的动作
    ''' </summary>
    ''' <param name="input">检测的输入bool值</param>
    ''' <returns>是否有下降沿返回的bool</returns>
    ''' <remarks></remarks>
    Public Shared Function DN(ByVal input As Boolean, ByRef temp As Boolean) As Boolean
        ' Falling-edge check on a caller-owned flag that stores whether the last input was False,
        ' the same encoding as DN(input).
        If PLCRun Then
            If Not input Then
                If temp = False Then
                    temp = True
                    Return True
                Else
                    temp = True
                    Return False
                End If
            Else
                temp = False
                Return False
            End If
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' 变化检测
    ''' 检测对象指定到temp而不是DFTemp(DFNum)不核原理变化检测一样，适用与顺控指令Call的动作
    ''' </summary>
    ''' <param name="input">检测的输入bool值</param>
    ''' <returns>是否有变化返回的bool</returns>
    ''' <remarks></remarks>
    Public Shared Function DFN(ByVal input As Boolean, ByRef temp As Boolean) As Boolean
        ' Change detection on a caller-owned flag that holds the last input. It returns True on
        ' either transition.
        If PLCRun Then
            If input Xor temp Then
                temp = input
                Return True
            Else
                temp = input
                Return False
            End If
        Else
            Return False
        End If
    End Function
#Region "基本指令"
    ''' <summary>
    ''' 弧度转角度
    ''' </summary>
    ''' <param name="Data"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function R_To_A(ByVal Data As Double) As Double
        ' Radians to degrees: Math.PI / 2 gives 90.
        Return Data / Math.PI * 180
    End Function
    ''' <summary>
    ''' 角度转弧度
    ''' </summary>
    ''' <param name="Data"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function A_To_R(ByVal Data As Double) As Double
        ' Degrees to radians: 180 gives Math.PI, and 90 gives Math.PI / 2.
        Return Data / 180 * Math.PI
    End Function
    ''' <summary>
    ''' 保持继电器
    ''' </summary>
    ''' <param name="Start">保持使能</param>
    ''' <param name="Rst">复位使能</param>
    ''' <param name="out">输出</param>
    ''' <remarks></remarks>
    Public Shared Sub KEEP(ByVal Start As Boolean, ByVal Rst As Boolean, ByRef out As Boolean)
        ' Latching relay: a True Start sets out and a True Rst clears it. When both are True,
        ' reset wins. When neither is True, out keeps its current value, which gives the hold.
        If PLCRun Then
            ' Rst is checked first, so a held reset keeps out False whatever Start does.
            If Rst Then
                out = False
            Else
                If Start Then
                    out = True
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' 区间复位
    ''' </summary>
    ''' <param name="Start">复位使能</param>
    ''' <param name="Start_Addr">起始地址</param>
    ''' <param name="End_Addr">结束地址</param>
    ''' <remarks></remarks>
    Public Shared Sub ZRST(ByVal Start As Boolean, ByVal Start_Addr As Double, ByVal End_Addr As Double, Optional ByVal Type As Module1.Bit_Type = Module1.Bit_Type.R)
        ' CHData wrappers are built before the PLCRun check; only the loops below depend on it.
        Dim Start_CH As New BaseStructure.CHData(Start_Addr), End_CH As New BaseStructure.CHData(End_Addr)
        Dim Interval As Integer
        If PLCRun Then
            ' Interval is the loop bound for the CHData-walking cases. The T and CT cases replace
            ' it with their own integer distance.
            Interval = BaseStructure.CHData.Interval(Start_CH.Addr, End_CH.Addr)
            Select Case Type
                Case Module1.Bit_Type.X
                    If Start Then
                        For i As Integer = 0 To Interval
                            ' Each address is cleared, then moved one step toward End_CH; once
                            ' Start_CH equals End_CH neither branch moves it, so both ends are
                            ' cleared. The walk works in either direction, so Start_Addr may be
                            ' above End_Addr.
                            X(Start_CH.Addr) = False
                            If End_CH.Addr > Start_CH.Addr Then
                                Start_CH.Add(1)
                            End If
                            If End_CH.Addr < Start_CH.Addr Then
                                Start_CH.Dec(1)
                            End If
                        Next
                    End If
                Case Module1.Bit_Type.Y
                    If Start Then
                        For i As Integer = 0 To Interval
                            Y(Start_CH.Addr) = False
                            If End_CH.Addr > Start_CH.Addr Then
                                Start_CH.Add(1)
                            End If
                            If End_CH.Addr < Start_CH.Addr Then
                                Start_CH.Dec(1)
                            End If
                        Next
                    End If
                Case Module1.Bit_Type.R
                    If Start Then
                        For i As Integer = 0 To Interval
                            R(Start_CH.Addr) = False
                            If End_CH.Addr > Start_CH.Addr Then
                                Start_CH.Add(1)
                            End If
                            If End_CH.Addr < Start_CH.Addr Then
                                Start_CH.Dec(1)
                            End If
                        Next
                    End If
                Case Module1.Bit_Type.HR
                    If Start Then
                        For i As Integer = 0 To Interval
                            HR(Start_CH.Addr) = False
                            If End_CH.Addr > Start_CH.Addr Then
                                Start_CH.Add(1)
                            End If
                            If End_CH.Addr < Start_CH.Addr Then
                                Start_CH.Dec(1)
                            End If
                        Next
                    End If
                Case Module1.Bit_Type.S
                    If Start Then
                        For i As Integer = 0 To Interval
                            S(Start_CH.Addr) = False
                            If End_CH.Addr > Start_CH.Addr Then
                                Start_CH.Add(1)
                            End If
                            If End_CH.Addr < Start_CH.Addr Then
                                Start_CH.Dec(1)
                            End If
                        Next
                    End If
                Case Module1.Bit_Type.DT
                    If Start Then
                        For i As Integer = 0 To Interval
                            DT_B(Start_CH.Addr) = False
                            If End_CH.Addr > Start_CH.Addr Then
                                Start_CH.Add(1)
                            End If
                            If End_CH.Addr < Start_CH.Addr Then
                                Start_CH.Dec(1)
                            End If
                        Next
                    End If
                ' The T case works on whole element indexes and starts from the lower of the two
                ' addresses. It clears Out on Interval elements, so the higher address itself is
                ' not cleared. Start_Addr 2 and End_Addr 5 clear T(2), T(3) and T(4), and equal
                ' addresses clear nothing.
                Case Module1.Bit_Type.T '复位如果是逆位则Satrt_Addr>End_Addr，即顺向计数
                    If CInt(End_Addr) > CInt(Start_Addr) Then
                        Interval = CInt(End_Addr) - CInt(Start_Addr)
                        If Start Then
                            ' Only Out is cleared; SV, EV and the other timer fields are left as
                            ' they are.
                            For i As Integer = 0 To Interval - 1
                                T(Start_Addr + i).Out = False
                            Next
                        End If
                    Else
                        Interval = CInt(Start_Addr) - CInt(End_Addr)
                        If Start Then
                            For i As Integer = 0 To Interval - 1
                                T(End_Addr + i).Out = False
                            Next
                        End If
                    End If
                ' TS and TE walk their bit views address by address, as the bit areas above do,
                ' and not through T elements.
                Case Module1.Bit_Type.TS
                    If Start Then
                        For i As Integer = 0 To Interval
                            T_SV_Bit(Start_CH.Addr) = False
                            If End_CH.Addr > Start_CH.Addr Then
                                Start_CH.Add(1)
                            End If
                            If End_CH.Addr < Start_CH.Addr Then
                                Start_CH.Dec(1)
                            End If
                        Next
                    End If
                Case Module1.Bit_Type.TE
                    If Start Then
                        For i As Integer = 0 To Interval
                            T_EV_Bit(Start_CH.Addr) = False
                            If End_CH.Addr > Start_CH.Addr Then
                                Start_CH.Add(1)
                            End If
                            If End_CH.Addr < Start_CH.Addr Then
                                Start_CH.Dec(1)
                            End If
                        Next
                    End If
                ' Same integer range rule as the T case, applied to C(...).Out: the lower address
                ' is included and the higher one is not.
                Case Module1.Bit_Type.CT
                    If CInt(End_Addr) > CInt(Start_Addr) Then
                        Interval = CInt(End_Addr) - CInt(Start_Addr)
                        If Start Then
                            For i As Integer = 0 To Interval - 1
                                C(Start_Addr + i).Out = False
                            Next
                        End If
                    Else
                        Interval = CInt(Start_Addr) - CInt(End_Addr)
                        If Start Then
                            For i As Integer = 0 To Interval - 1
                                C(End_Addr + i).Out = False
                            Next
                        End If
                    End If
                Case Module1.Bit_Type.CS
                    If Start Then
                        For i As Integer = 0 To Interval
                            C_SV_Bit(Start_CH.Addr) = False
                            If End_CH.Addr > Start_CH.Addr Then
                                Start_CH.Add(1)
                            End If
                            If End_CH.Addr < Start_CH.Addr Then
                                Start_CH.Dec(1)
                            End If
                        Next
                    End If
                Case Module1.Bit_Type.CE
                    If Start Then
                        For i As Integer = 0 To Interval
                            C_EV_Bit(Start_CH.Addr) = False
                            If End_CH.Addr > Start_CH.Addr Then
                                Start_CH.Add(1)
                            End If
                            If End_CH.Addr < Start_CH.Addr Then
                                Start_CH.Dec(1)
                            End If
                        Next
                    End If
                Case Else
            End Select
        End If
    End Sub
    ''' <summary>
    ''' 右移寄存器，由End地址不断向Start地址寄存（即右移），若Start大于End则不断由End地址向Start地址左移
    ''' </summary>
    ''' <param name="Start">是否使能</param>
    ''' <param name="State">往寄存器赋的值</param>
    ''' <param name="Start_Addr">寄存区域起始地址</param>
    ''' <param name="End_Addr">寄存区域结束地址</param>
    ''' <remarks></remarks>
    Public Shared Sub SR(ByVal Start As Boolean, ByVal State As Boolean, ByVal Start_Addr As Double, ByVal End_Addr As Double, Optional ByVal Type As Module1.Bit_Type = Module1.Bit_Type.R)
        Dim Start_CH As New BaseStructure.CHData(Start_Addr), End_CH As New BaseStructure.CHData(End_Addr)
        Dim Interval As Integer
        If PLCRun Then
            ' The loop below copies Interval times, so both ends are included, and then makes
            ' one last pass that writes State.
            Interval = BaseStructure.CHData.Interval(Start_CH.Addr, End_CH.Addr)
            ' The shift copies from the far end first. Each source is read before it is
            ' overwritten, and the vacated Start position then receives State.
            Select Case Type
                Case Module1.Bit_Type.X
                    ' For X, Y, HR, DT, TS, TE, CS and CE an Interval of 0 is accepted, and the
                    ' loop only writes State to Start_CH.Addr.
                    If Start And Interval >= 0 Then
                        For i As Integer = 0 To Interval
                            If i < Interval Then
                                If End_CH.Addr > Start_CH.Addr Then
                                    ' For End above Start, each address takes the value of the
                                    ' address one step closer to Start, working back from End. The
                                    ' value at End is dropped.
                                    X(BaseStructure.CHData.Dec(End_CH.Addr, i)) = X(BaseStructure.CHData.Dec(End_CH.Addr, i + 1))
                                End If
                                If End_CH.Addr < Start_CH.Addr Then
                                    ' For End below Start, the address End + i/100 takes the value
                                    ' from End + i/100 + 0.01, stepping up by 0.01 each time.
                                    ' Values move toward End, and the old value at End is dropped.
                                    X(End_CH.Addr + i / 100) = X(End_CH.Addr + i / 100 + 0.01)
                                End If
                            Else
                                ' Final pass (i = Interval): the start address, which has already
                                ' been copied onward, receives the new bit.
                                X(Start_CH.Addr) = State
                            End If
                        Next
                    End If
                Case Module1.Bit_Type.Y
                    If Start And Interval >= 0 Then
                        For i As Integer = 0 To Interval
                            If i < Interval Then
                                If End_CH.Addr > Start_CH.Addr Then
                                    Y(BaseStructure.CHData.Dec(End_CH.Addr, i)) = Y(BaseStructure.CHData.Dec(End_CH.Addr, i + 1))
                                End If
                                If End_CH.Addr < Start_CH.Addr Then
                                    Y(End_CH.Addr + i / 100) = Y(End_CH.Addr + i / 100 + 0.01)
                                End If
                            Else
                                Y(Start_CH.Addr) = State
                            End If
                        Next
                    End If
                Case Module1.Bit_Type.R
                    ' R, like S below, requires Interval > 0. A range with a single address is
                    ' therefore not touched at all, not even by writing State.
                    If Start And Interval > 0 Then
                        For i As Integer = 0 To Interval
                            If i < Interval Then
                                If End_CH.Addr > Start_CH.Addr Then
                                    R(BaseStructure.CHData.Dec(End_CH.Addr, i)) = R(BaseStructure.CHData.Dec(End_CH.Addr, i + 1))
                                End If
                                If End_CH.Addr < Start_CH.Addr Then
                                    R(End_CH.Addr + i / 100) = R(End_CH.Addr + i / 100 + 0.01)
                                End If
                            Else
                                R(Start_CH.Addr) = State
                            End If
                        Next
                    End If
                Case Module1.Bit_Type.HR
                    If Start And Interval >= 0 Then
                        For i As Integer = 0 To Interval
                            If i < Interval Then
                                If End_CH.Addr > Start_CH.Addr Then
                                    HR(BaseStructure.CHData.Dec(End_CH.Addr, i)) = HR(BaseStructure.CHData.Dec(End_CH.Addr, i + 1))
                                End If
                                If End_CH.Addr < Start_CH.Addr Then
                                    HR(End_CH.Addr + i / 100) = HR(End_CH.Addr + i / 100 + 0.01)
                                End If
                            Else
                                HR(Start_CH.Addr) = State
                            End If
                        Next
                    End If
                Case Module1.Bit_Type.S
                    ' Same Interval > 0 rule as R.
                    If Start And Interval > 0 Then
                        For i As Integer = 0 To Interval
                            If i < Interval Then
                                If End_CH.Addr > Start_CH.Addr Then
                                    S(BaseStructure.CHData.Dec(End_CH.Addr, i)) = S(BaseStructure.CHData.Dec(End_CH.Addr, i + 1))
                                End If
                                If End_CH.Addr < Start_CH.Addr Then
                                    S(End_CH.Addr + i / 100) = S(End_CH.Addr + i / 100 + 0.01)
                                End If
                            Else
                                S(Start_CH.Addr) = State
                            End If
                        Next
                    End If
                Case Module1.Bit_Type.DT
                    If Start And Interval >= 0 Then
                        For i As Integer = 0 To Interval
                            If i < Interval Then
                                If End_CH.Addr > Start_CH.Addr Then
                                    DT_B(BaseStructure.CHData.Dec(End_CH.Addr, i)) = DT_B(BaseStructure.CHData.Dec(End_CH.Addr, i + 1))
                                End If
                                If End_CH.Addr < Start_CH.Addr Then
                                    DT_B(End_CH.Addr + i / 100) = DT_B(End_CH.Addr + i / 100 + 0.01)
                                End If
                            Else
                                DT_B(Start_CH.Addr) = State
                            End If
                        Next
                    End If
                ' The T case shifts Out across whole elements. With Start 2 and End 5 (Interval
                ' 3): T(5) = T(4), T(4) = T(3), T(3) = T(2), then T(2) = State.
                Case Module1.Bit_Type.T '复位如果是逆位则Satrt_Addr>End_Addr，即顺向计数
                    If CInt(End_Addr) > CInt(Start_Addr) Then
                        Interval = CInt(End_Addr) - CInt(Start_Addr)
                        If Start And Interval >= 0 Then
                            For i As Integer = 0 To Interval
                                If i < Interval Then
                                    T(CInt(End_Addr) - i).Out = T(CInt(End_Addr) - i - 1).Out
                                Else
                                    T(Start_Addr).Out = State
                                End If
                            Next
                        End If
                    Else
                        ' Reverse direction, Start 5 and End 2: T(2) = T(3), T(3) = T(4), T(4) =
                        ' T(5), then T(5) = State. This branch also runs when the two integer
                        ' addresses are equal, with Interval 0, and then only State is written.
                        Interval = CInt(Start_Addr) - CInt(End_Addr)
                        If Start And Interval >= 0 Then
                            For i As Integer = 0 To Interval
                                If i < Interval Then
                                    T(CInt(End_Addr) + i).Out = T(CInt(End_Addr) + i + 1).Out
                                Else
                                    T(Start_Addr).Out = State
                                End If
                            Next
                        End If
                    End If
                Case Module1.Bit_Type.TS
                    If Start And Interval >= 0 Then
                        For i As Integer = 0 To Interval
                            If i < Interval Then
                                If End_CH.Addr > Start_CH.Addr Then
                                    T_SV_Bit(BaseStructure.CHData.Dec(End_CH.Addr, i)) = T_SV_Bit(BaseStructure.CHData.Dec(End_CH.Addr, i + 1))
                                End If
                                If End_CH.Addr < Start_CH.Addr Then
                                    T_SV_Bit(End_CH.Addr + i / 100) = T_SV_Bit(End_CH.Addr + i / 100 + 0.01)
                                End If
                            Else
                                T_SV_Bit(Start_CH.Addr) = State
                            End If
                        Next
                    End If
                Case Module1.Bit_Type.TE
                    If Start And Interval >= 0 Then
                        For i As Integer = 0 To Interval
                            If i < Interval Then
                                If End_CH.Addr > Start_CH.Addr Then
                                    T_EV_Bit(BaseStructure.CHData.Dec(End_CH.Addr, i)) = T_EV_Bit(BaseStructure.CHData.Dec(End_CH.Addr, i + 1))
                                End If
                                If End_CH.Addr < Start_CH.Addr Then
                                    T_EV_Bit(End_CH.Addr + i / 100) = T_EV_Bit(End_CH.Addr + i / 100 + 0.01)
                                End If
                            Else
                                T_EV_Bit(Start_CH.Addr) = State
                            End If
                        Next
                    End If
                Case Module1.Bit_Type.CT
                    ' CT follows the same element-wise Out shift as T, with the same reverse
                    ' branch for Start above End.
                    If CInt(End_Addr) > CInt(Start_Addr) Then
                        Interval = CInt(End_Addr) - CInt(Start_Addr)
                        If Start And Interval >= 0 Then
                            For i As Integer = 0 To Interval
                                If i < Interval Then
                                    C(CInt(End_Addr) - i).Out = C(CInt(End_Addr) - i - 1).Out
                                Else
                                    C(Start_Addr).Out = State
                                End If
                            Next
                        End If
                    Else
                        Interval = CInt(Start_Addr) - CInt(End_Addr)
                        If Start And Interval >= 0 Then
                            For i As Integer = 0 To Interval
                                If i < Interval Then
                                    C(CInt(End_Addr) + i).Out = C(CInt(End_Addr) + i + 1).Out
                                Else
                                    C(Start_Addr).Out = State
                                End If
                            Next
                        End If
                    End If
                ' CS and CE shift their bit views in the same way as the bit areas above.
                Case Module1.Bit_Type.CS
                    If Start And Interval >= 0 Then
                        For i As Integer = 0 To Interval
                            If i < Interval Then
                                If End_CH.Addr > Start_CH.Addr Then
                                    C_SV_Bit(BaseStructure.CHData.Dec(End_CH.Addr, i)) = C_SV_Bit(BaseStructure.CHData.Dec(End_CH.Addr, i + 1))
                                End If
                                If End_CH.Addr < Start_CH.Addr Then
                                    C_SV_Bit(End_CH.Addr + i / 100) = C_SV_Bit(End_CH.Addr + i / 100 + 0.01)
                                End If
                            Else
                                C_SV_Bit(Start_CH.Addr) = State
                            End If
                        Next
                    End If
                Case Module1.Bit_Type.CE
                    If Start And Interval >= 0 Then
                        For i As Integer = 0 To Interval
                            If i < Interval Then
                                If End_CH.Addr > Start_CH.Addr Then
                                    C_EV_Bit(BaseStructure.CHData.Dec(End_CH.Addr, i)) = C_EV_Bit(BaseStructure.CHData.Dec(End_CH.Addr, i + 1))
                                End If
                                If End_CH.Addr < Start_CH.Addr Then
                                    C_EV_Bit(End_CH.Addr + i / 100) = C_EV_Bit(End_CH.Addr + i / 100 + 0.01)
                                End If
                            Else
                                C_EV_Bit(Start_CH.Addr) = State
                            End If
                        Next
                    End If
                Case Else
            End Select
        End If
    End Sub
    ''' <summary>
    ''' 整体右移
    ''' </summary>
    ''' <param name="Start"></param>
    ''' <param name="Data"></param>
    ''' <param name="Start_Addr"></param>
    ''' <param name="End_Addr"></param>
    ''' <remarks></remarks>
    Public Shared Sub DT_SR(ByVal Start As Boolean, ByVal Data As Short, ByVal Start_Addr As UInt16, ByVal End_Addr As UInt16)
        ' Shifts whole 16-bit words. Interval is the absolute index distance and must be above 0,
        ' so equal addresses do nothing, not even store Data. Start 10 and End 12 give DT(12) =
        ' DT(11), DT(11) = DT(10), DT(10) = Data.
        If PLCRun Then
            Dim Interval As Integer = Math.Abs(CInt(End_Addr) - CInt(Start_Addr))
            ' Only Interval + 1 elements between the two addresses move; words outside that range
            ' are left as they are.
            If Start And Interval > 0 Then
                For i As Integer = 0 To Interval
                    If i < Interval Then
                        If End_Addr > Start_Addr Then
                            ' The shift copies the U member, so the word moves unchanged whatever
                            ' its signed or unsigned reading.
                            DT(End_Addr - i).U = DT(End_Addr - i - 1).U
                        End If
                        If End_Addr < Start_Addr Then
                            DT(End_Addr + i).U = DT(End_Addr + i + 1).U
                        End If
                    Else
                        ' This Short overload stores Data through the S member, and the UInt16
                        ' overload stores through U.
                        DT(Start_Addr).S = Data
                    End If
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' 整体右移
    ''' </summary>
    ''' <param name="Start"></param>
    ''' <param name="Data"></param>
    ''' <param name="Start_Addr"></param>
    ''' <param name="End_Addr"></param>
    ''' <remarks></remarks>
    Public Shared Sub DT_SR(ByVal Start As Boolean, ByVal Data As UInt16, ByVal Start_Addr As UInt16, ByVal End_Addr As UInt16)
        If PLCRun Then
            Dim Interval As Integer = Math.Abs(CInt(End_Addr) - CInt(Start_Addr))
            If Start And Interval > 0 Then
                For i As Integer = 0 To Interval
                    If i < Interval Then
                        If End_Addr > Start_Addr Then
                            DT(End_Addr - i).U = DT(End_Addr - i - 1).U
                        End If
                        If End_Addr < Start_Addr Then
                            DT(End_Addr + i).U = DT(End_Addr + i + 1).U
                        End If
                    Else
                        ' Same shift as the Short overload, but Data is stored as an unsigned
                        ' 16-bit value.
                        DT(Start_Addr).U = Data
                    End If
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' 小于比较
    ''' </summary>
    ''' <param name="p1"></param>
    ''' <param name="p2"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function LT(ByVal p1 As UInt16, ByVal p2 As UInt16) As Boolean
        ' Overload resolution picks the comparison by argument type, and signedness matters: -1 <
        ' 0 as Short is True, but the same 16-bit pattern read as UInt16 is 65535, and 65535 < 0
        ' is False.
        If p1 < p2 Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' 小于比较
    ''' </summary>
    ''' <param name="p1"></param>
    ''' <param name="p2"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function LT(ByVal p1 As Short, ByVal p2 As Short) As Boolean
        ' Signed 16-bit comparison, so negative values sort below 0: LT(-5, 3) is True.
        If p1 < p2 Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' 小于比较
    ''' </summary>
    ''' <param name="p1"></param>
    ''' <param name="p2"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function LT(ByVal p1 As UInt32, ByVal p2 As UInt32) As Boolean
        ' Unsigned 32-bit comparison; no argument is ever below 0, so LT(x, 0) is always False.
        If p1 < p2 Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' 小于比较
    ''' </summary>
    ''' <param name="p1"></param>
    ''' <param name="p2"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function LT(ByVal p1 As Integer, ByVal p2 As Integer) As Boolean
        ' Signed 32-bit comparison.
        If p1 < p2 Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' 小于比较
    ''' </summary>
    ''' <param name="p1"></param>
    ''' <param name="p2"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function LT(ByVal p1 As Single, ByVal p2 As Single) As Boolean
        ' Single-precision comparison: any comparison with NaN is False, so LT returns False when
        ' either argument is NaN.
        If p1 < p2 Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' 小于比较
    ''' </summary>
    ''' <param name="p1"></param>
    ''' <param name="p2"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function LT(ByVal p1 As Double, ByVal p2 As Double) As Boolean
        ' Double-precision comparison; as with Single, a NaN argument gives False.
        If p1 < p2 Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' 小于等于比较
    ''' </summary>
    ''' <param name="p1"></param>
    ''' <param name="p2"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function LE(ByVal p1 As UInt16, ByVal p2 As UInt16) As Boolean
        ' Unsigned 16-bit less-or-equal: LE(0, 0) is True, and LE(1, 0) is False.
        If p1 <= p2 Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' 小于等于比较
    ''' </summary>
    ''' <param name="p1"></param>
    ''' <param name="p2"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function LE(ByVal p1 As Short, ByVal p2 As Short) As Boolean
        ' Signed 16-bit less-or-equal; LE(-1, 0) is True here but would be False if the same bits
        ' were passed as UInt16.
        If p1 <= p2 Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' 小于等于比较
    ''' </summary>
    ''' <param name="p1"></param>
    ''' <param name="p2"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function LE(ByVal p1 As UInt32, ByVal p2 As UInt32) As Boolean
        ' Unsigned 32-bit less-or-equal; LE(0, x) is True for every x.
        If p1 <= p2 Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' 小于等于比较
    ''' </summary>
    ''' <param name="p1"></param>
    ''' <param name="p2"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function LE(ByVal p1 As Integer, ByVal p2 As Integer) As Boolean
        ' Signed 32-bit less-or-equal; no Single or Double overload of LE is declared here, so
        ' such arguments must convert to one of these types.
        If p1 <= p2 Then
            Return True
        Else
            Return False
        End If
    End Function
#End Region
End Class
