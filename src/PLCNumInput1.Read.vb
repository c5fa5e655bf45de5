' Refreshes a numeric up-down control from the memory image held in PLC. It first decides whether
' the control is enabled. Then, unless the focus rules below hold the value back, it reads the
' value chosen by MyType, MyDtType and Myaddr, scales it by the control's DecimalPlaces and shows
' it. Integer kinds are treated as scaled whole numbers, so a raw 1234 with two decimal places
' shows as 12.34, while F and DF are shown as read. When the read differs from the shown value,
' the limits are reloaded from two Double tables in PLC.SaveBase indexed by AddrMaxMin, and the
' value is clamped into them before it is assigned. Option Strict Off lets the Double results of
' the divisions and table reads convert implicitly to Decimal.
Option Strict Off
Imports System.Windows.Forms

Partial Public Class PLCNumInput1
    Inherits NumericUpDown

    ''' <summary>
    ''' Takes no arguments and returns nothing. All inputs come from the control's own fields and
    ''' the shared PLC state, and its only effects are on Enabled, Minimum, Maximum and Value.
    ''' </summary>
    Public Sub Read()
        ' While PLC.PLCRun is False the control is left exactly as it was, including its enabled
        ' state, so the last shown value stays on screen.
        If PLC.PLCRun = False Then Return
        ' Or and And here do not short-circuit, so PLC.Manual(MyManualNum) is always evaluated and
        ' MyManualNum must be a valid index even when man is False. With man False the first term
        ' is always True. The control is enabled only if MyEnabled is also set and PLC.User is at
        ' least MyUser; for example, User 2 against MyUser 3 disables it.
        Me.Enabled = (PLC.Manual(MyManualNum) Or (Not man)) And MyEnabled And (PLC.User >= MyUser)
        ' Nothing is read while MyChange is set. For Boolean fields the two focus terms reduce to
        ' this: with ClickEdit False, refresh only while the control is not focused, so typing is
        ' not overwritten; with ClickEdit True, refresh only while it is focused.
        If MyChange = False AndAlso (ClickEdit And Not Me.Focused) = False AndAlso (Not Me.Focused Or ClickEdit) Then
            ' Starts at 0 and stays 0 when MyType or MyDtType matches none of the cases below, so
            ' an unmatched configuration shows 0, clamped into the limits.
            Dim Value As Decimal
            ' Each register area follows the same pattern: pick the area by MyType, then the
            ' representation by MyDtType, then scale by DecimalPlaces. The timer and counter cases
            ' ignore MyDtType, and Max and Min read the limit tables instead.
            Select Case MyType
                Case Data_Type.DT
                    ' With DecimalPlaces 0 the raw value is shown unscaled; any other setting
                    ' treats the integer kinds as fixed-point numbers.
                    Select Case Me.DecimalPlaces
                        ' In the DT area the raw field is converted straight to Decimal, whereas
                        ' the other register areas pass the unscaled value through CStr first.
                        Case 0
                            Select Case MyDtType
                                Case DT_Type.U
                                    Value = PLC.DT(Myaddr).U
                                Case DT_Type.S
                                    Value = PLC.DT(Myaddr).S
                                Case DT_Type.D
                                    Value = PLC.DT(Myaddr).D
                                Case DT_Type.L
                                    Value = PLC.DT(Myaddr).L
                                Case DT_Type.F
                                    Value = PLC.DT(Myaddr).F
                                Case DT_Type.DF
                                    Value = PLC.DT(Myaddr).DF
                                Case DT_Type.ULng
                                    Value = PLC.DT(Myaddr).ULng
                                Case DT_Type.Lng
                                    Value = PLC.DT(Myaddr).Lng
                            End Select
                        Case Else
                            Select Case MyDtType
                                Case DT_Type.U
                                    ' The ^ operator yields a Double, so the quotient is a Double
                                    ' that is converted to Decimal on assignment. With
                                    ' DecimalPlaces 1, a raw 257 becomes 25.7.
                                    Value = PLC.DT(Myaddr).U / 10 ^ Me.DecimalPlaces
                                Case DT_Type.S
                                    Value = PLC.DT(Myaddr).S / 10 ^ Me.DecimalPlaces
                                Case DT_Type.D
                                    Value = PLC.DT(Myaddr).D / 10 ^ Me.DecimalPlaces
                                Case DT_Type.L
                                    Value = PLC.DT(Myaddr).L / 10 ^ Me.DecimalPlaces
                                Case DT_Type.F
                                    ' F and DF already hold fractional values, so they are not
                                    ' divided; DecimalPlaces then only sets how many digits the
                                    ' control displays.
                                    Value = PLC.DT(Myaddr).F
                                Case DT_Type.DF
                                    Value = PLC.DT(Myaddr).DF
                                Case DT_Type.ULng
                                    Value = PLC.DT(Myaddr).ULng / 10 ^ Me.DecimalPlaces
                                Case DT_Type.Lng
                                    Value = PLC.DT(Myaddr).Lng / 10 ^ Me.DecimalPlaces
                            End Select
                    End Select
                ' WX differs from DT only in the PLC array it reads and in how the unscaled value
                ' is converted.
                Case Data_Type.WX
                    Select Case Me.DecimalPlaces
                        Case 0
                            Select Case MyDtType
                                Case DT_Type.U
                                    ' CDec(CStr(...)) formats the value as text in the current
                                    ' culture and parses it back with that same culture, so the
                                    ' Decimal holds the digits the text shows.
                                    Value = CDec(CStr(PLC.WX(Myaddr).U))
                                Case DT_Type.S
                                    Value = CDec(CStr(PLC.WX(Myaddr).S))
                                Case DT_Type.D
                                    Value = CDec(CStr(PLC.WX(Myaddr).D))
                                Case DT_Type.L
                                    Value = CDec(CStr(PLC.WX(Myaddr).L))
                                Case DT_Type.F
                                    ' For F and DF the text keeps the fraction, so an unscaled
                                    ' float still carries its decimals in Value even though a
                                    ' control with DecimalPlaces 0 displays none.
                                    Value = CDec(CStr(PLC.WX(Myaddr).F))
                                Case DT_Type.DF
                                    Value = CDec(CStr(PLC.WX(Myaddr).DF))
                                Case DT_Type.ULng
                                    Value = CDec(CStr(PLC.WX(Myaddr).ULng))
                                Case DT_Type.Lng
                                    Value = CDec(CStr(PLC.WX(Myaddr).Lng))
                            End Select
                        ' Same scaling as the DT branch: integer kinds are divided by 10 ^
                        ' DecimalPlaces, and F and DF are taken as read.
                        Case Else
                            Select Case MyDtType
                                Case DT_Type.U
                                    ' With DecimalPlaces 3, a raw 12345 becomes 12345 / 1000 =
                                    ' 12.345.
                                    Value = PLC.WX(Myaddr).U / 10 ^ Me.DecimalPlaces
                                Case DT_Type.S
                                    Value = PLC.WX(Myaddr).S / 10 ^ Me.DecimalPlaces
                                Case DT_Type.D
                                    Value = PLC.WX(Myaddr).D / 10 ^ Me.DecimalPlaces
                                Case DT_Type.L
                                    Value = PLC.WX(Myaddr).L / 10 ^ Me.DecimalPlaces
                                Case DT_Type.F
                                    Value = PLC.WX(Myaddr).F
                                Case DT_Type.DF
                                    Value = PLC.WX(Myaddr).DF
                                Case DT_Type.ULng
                                    Value = PLC.WX(Myaddr).ULng / 10 ^ Me.DecimalPlaces
                                Case DT_Type.Lng
                                    Value = PLC.WX(Myaddr).Lng / 10 ^ Me.DecimalPlaces
                            End Select
                    End Select
                ' WY reads from PLC.WY under the same conversion and scaling rules as WX.
                Case Data_Type.WY
                    Select Case Me.DecimalPlaces
                        Case 0
                            Select Case MyDtType
                                Case DT_Type.U
                                    Value = CDec(CStr(PLC.WY(Myaddr).U))
                                Case DT_Type.S
                                    Value = CDec(CStr(PLC.WY(Myaddr).S))
                                Case DT_Type.D
                                    Value = CDec(CStr(PLC.WY(Myaddr).D))
                                Case DT_Type.L
                                    Value = CDec(CStr(PLC.WY(Myaddr).L))
                                Case DT_Type.F
                                    Value = CDec(CStr(PLC.WY(Myaddr).F))
                                Case DT_Type.DF
                                    Value = CDec(CStr(PLC.WY(Myaddr).DF))
                                Case DT_Type.ULng
                                    Value = CDec(CStr(PLC.WY(Myaddr).ULng))
                                Case DT_Type.Lng
                                    Value = CDec(CStr(PLC.WY(Myaddr).Lng))
                            End Select
                        Case Else
                            Select Case MyDtType
                                Case DT_Type.U
                                    Value = PLC.WY(Myaddr).U / 10 ^ Me.DecimalPlaces
                                Case DT_Type.S
                                    Value = PLC.WY(Myaddr).S / 10 ^ Me.DecimalPlaces
                                Case DT_Type.D
                                    Value = PLC.WY(Myaddr).D / 10 ^ Me.DecimalPlaces
                                Case DT_Type.L
                                    Value = PLC.WY(Myaddr).L / 10 ^ Me.DecimalPlaces
                                Case DT_Type.F
                                    Value = PLC.WY(Myaddr).F
                                Case DT_Type.DF
                                    Value = PLC.WY(Myaddr).DF
                                Case DT_Type.ULng
                                    Value = PLC.WY(Myaddr).ULng / 10 ^ Me.DecimalPlaces
                                Case DT_Type.Lng
                                    Value = PLC.WY(Myaddr).Lng / 10 ^ Me.DecimalPlaces
                            End Select
                    End Select
                ' WR, WHR, WS, WL and LW repeat the same two-level selection against their own PLC
                ' arrays. A change to conversion or scaling has to be repeated in every area block
                ' to keep the areas consistent.
                Case Data_Type.WR
                    Select Case Me.DecimalPlaces
                        Case 0
                            Select Case MyDtType
                                Case DT_Type.U
                                    Value = CDec(CStr(PLC.WR(Myaddr).U))
                                Case DT_Type.S
                                    Value = CDec(CStr(PLC.WR(Myaddr).S))
                                Case DT_Type.D
                                    Value = CDec(CStr(PLC.WR(Myaddr).D))
                                Case DT_Type.L
                                    Value = CDec(CStr(PLC.WR(Myaddr).L))
                                Case DT_Type.F
                                    Value = CDec(CStr(PLC.WR(Myaddr).F))
                                Case DT_Type.DF
                                    Value = CDec(CStr(PLC.WR(Myaddr).DF))
                                Case DT_Type.ULng
                                    Value = CDec(CStr(PLC.WR(Myaddr).ULng))
                                Case DT_Type.Lng
                                    Value = CDec(CStr(PLC.WR(Myaddr).Lng))
                            End Select
                        Case Else
                            Select Case MyDtType
                                Case DT_Type.U
                                    Value = PLC.WR(Myaddr).U / 10 ^ Me.DecimalPlaces
                                Case DT_Type.S
                                    Value = PLC.WR(Myaddr).S / 10 ^ Me.DecimalPlaces
                                Case DT_Type.D
                                    Value = PLC.WR(Myaddr).D / 10 ^ Me.DecimalPlaces
                                Case DT_Type.L
                                    Value = PLC.WR(Myaddr).L / 10 ^ Me.DecimalPlaces
                                Case DT_Type.F
                                    Value = PLC.WR(Myaddr).F
                                Case DT_Type.DF
                                    Value = PLC.WR(Myaddr).DF
                                Case DT_Type.ULng
                                    Value = PLC.WR(Myaddr).ULng / 10 ^ Me.DecimalPlaces
                                Case DT_Type.Lng
                                    Value = PLC.WR(Myaddr).Lng / 10 ^ Me.DecimalPlaces
                            End Select
                    End Select
                ' WHR reads from PLC.WHR; the cases mirror WR exactly.
                Case Data_Type.WHR
                    Select Case Me.DecimalPlaces
                        Case 0
                            Select Case MyDtType
                                Case DT_Type.U
                                    Value = CDec(CStr(PLC.WHR(Myaddr).U))
                                Case DT_Type.S
                                    Value = CDec(CStr(PLC.WHR(Myaddr).S))
                                Case DT_Type.D
                                    Value = CDec(CStr(PLC.WHR(Myaddr).D))
                                Case DT_Type.L
                                    Value = CDec(CStr(PLC.WHR(Myaddr).L))
                                Case DT_Type.F
                                    Value = CDec(CStr(PLC.WHR(Myaddr).F))
                                Case DT_Type.DF
                                    Value = CDec(CStr(PLC.WHR(Myaddr).DF))
                                Case DT_Type.ULng
                                    Value = CDec(CStr(PLC.WHR(Myaddr).ULng))
                                Case DT_Type.Lng
                                    Value = CDec(CStr(PLC.WHR(Myaddr).Lng))
                            End Select
                        Case Else
                            Select Case MyDtType
                                Case DT_Type.U
                                    Value = PLC.WHR(Myaddr).U / 10 ^ Me.DecimalPlaces
                                Case DT_Type.S
                                    Value = PLC.WHR(Myaddr).S / 10 ^ Me.DecimalPlaces
                                Case DT_Type.D
                                    Value = PLC.WHR(Myaddr).D / 10 ^ Me.DecimalPlaces
                                Case DT_Type.L
                                    Value = PLC.WHR(Myaddr).L / 10 ^ Me.DecimalPlaces
                                Case DT_Type.F
                                    Value = PLC.WHR(Myaddr).F
                                Case DT_Type.DF
                                    Value = PLC.WHR(Myaddr).DF
                                Case DT_Type.ULng
                                    Value = PLC.WHR(Myaddr).ULng / 10 ^ Me.DecimalPlaces
                                Case DT_Type.Lng
                                    Value = PLC.WHR(Myaddr).Lng / 10 ^ Me.DecimalPlaces
                            End Select
                    End Select
                ' WS reads from PLC.WS; the cases mirror WR exactly.
                Case Data_Type.WS
                    Select Case Me.DecimalPlaces
                        Case 0
                            Select Case MyDtType
                                Case DT_Type.U
                                    Value = CDec(CStr(PLC.WS(Myaddr).U))
                                Case DT_Type.S
                                    Value = CDec(CStr(PLC.WS(Myaddr).S))
                                Case DT_Type.D
                                    Value = CDec(CStr(PLC.WS(Myaddr).D))
                                Case DT_Type.L
                                    Value = CDec(CStr(PLC.WS(Myaddr).L))
                                Case DT_Type.F
                                    Value = CDec(CStr(PLC.WS(Myaddr).F))
                                Case DT_Type.DF
                                    Value = CDec(CStr(PLC.WS(Myaddr).DF))
                                Case DT_Type.ULng
                                    Value = CDec(CStr(PLC.WS(Myaddr).ULng))
                                Case DT_Type.Lng
                                    Value = CDec(CStr(PLC.WS(Myaddr).Lng))
                            End Select
                        Case Else
                            Select Case MyDtType
                                Case DT_Type.U
                                    Value = PLC.WS(Myaddr).U / 10 ^ Me.DecimalPlaces
                                Case DT_Type.S
                                    Value = PLC.WS(Myaddr).S / 10 ^ Me.DecimalPlaces
                                Case DT_Type.D
                                    Value = PLC.WS(Myaddr).D / 10 ^ Me.DecimalPlaces
                                Case DT_Type.L
                                    Value = PLC.WS(Myaddr).L / 10 ^ Me.DecimalPlaces
                                Case DT_Type.F
                                    Value = PLC.WS(Myaddr).F
                                Case DT_Type.DF
                                    Value = PLC.WS(Myaddr).DF
                                Case DT_Type.ULng
                                    Value = PLC.WS(Myaddr).ULng / 10 ^ Me.DecimalPlaces
                                Case DT_Type.Lng
                                    Value = PLC.WS(Myaddr).Lng / 10 ^ Me.DecimalPlaces
                            End Select
                    End Select
                ' Timer and counter entries expose SV and EV directly, with no MyDtType choice. A
                ' nonzero DecimalPlaces divides them just like the integer kinds.
                Case Data_Type.T_SV
                    Select Case Me.DecimalPlaces
                        Case 0
                            Value = PLC.T(Myaddr).SV
                        Case Else
                            ' For example, an SV of 50 with DecimalPlaces 1 is shown as 5.0.
                            Value = PLC.T(Myaddr).SV / 10 ^ Me.DecimalPlaces
                    End Select
                Case Data_Type.T_EV
                    Select Case Me.DecimalPlaces
                        Case 0
                            Value = PLC.T(Myaddr).EV
                        Case Else
                            Value = PLC.T(Myaddr).EV / 10 ^ Me.DecimalPlaces
                    End Select
                ' Counters read from PLC.C under the same rule as the timers above, for both SV
                ' and EV.
                Case Data_Type.C_SV
                    Select Case Me.DecimalPlaces
                        Case 0
                            Value = PLC.C(Myaddr).SV
                        Case Else
                            Value = PLC.C(Myaddr).SV / 10 ^ Me.DecimalPlaces
                    End Select
                Case Data_Type.C_EV
                    Select Case Me.DecimalPlaces
                        Case 0
                            Value = PLC.C(Myaddr).EV
                        Case Else
                            Value = PLC.C(Myaddr).EV / 10 ^ Me.DecimalPlaces
                    End Select
                ' WL reads from PLC.WL; the cases mirror WR exactly.
                Case Data_Type.WL
                    Select Case Me.DecimalPlaces
                        Case 0
                            Select Case MyDtType
                                Case DT_Type.U
                                    Value = CDec(CStr(PLC.WL(Myaddr).U))
                                Case DT_Type.S
                                    Value = CDec(CStr(PLC.WL(Myaddr).S))
                                Case DT_Type.D
                                    Value = CDec(CStr(PLC.WL(Myaddr).D))
                                Case DT_Type.L
                                    Value = CDec(CStr(PLC.WL(Myaddr).L))
                                Case DT_Type.F
                                    Value = CDec(CStr(PLC.WL(Myaddr).F))
                                Case DT_Type.DF
                                    Value = CDec(CStr(PLC.WL(Myaddr).DF))
                                Case DT_Type.ULng
                                    Value = CDec(CStr(PLC.WL(Myaddr).ULng))
                                Case DT_Type.Lng
                                    Value = CDec(CStr(PLC.WL(Myaddr).Lng))
                            End Select
                        Case Else
                            Select Case MyDtType
                                Case DT_Type.U
                                    Value = PLC.WL(Myaddr).U / 10 ^ Me.DecimalPlaces
                                Case DT_Type.S
                                    Value = PLC.WL(Myaddr).S / 10 ^ Me.DecimalPlaces
                                Case DT_Type.D
                                    Value = PLC.WL(Myaddr).D / 10 ^ Me.DecimalPlaces
                                Case DT_Type.L
                                    Value = PLC.WL(Myaddr).L / 10 ^ Me.DecimalPlaces
                                Case DT_Type.F
                                    Value = PLC.WL(Myaddr).F
                                Case DT_Type.DF
                                    Value = PLC.WL(Myaddr).DF
                                Case DT_Type.ULng
                                    Value = PLC.WL(Myaddr).ULng / 10 ^ Me.DecimalPlaces
                                Case DT_Type.Lng
                                    Value = PLC.WL(Myaddr).Lng / 10 ^ Me.DecimalPlaces
                            End Select
                    End Select
                ' LW reads from PLC.LW; the cases mirror WR exactly.
                Case Data_Type.LW
                    Select Case Me.DecimalPlaces
                        Case 0
                            Select Case MyDtType
                                Case DT_Type.U
                                    Value = CDec(CStr(PLC.LW(Myaddr).U))
                                Case DT_Type.S
                                    Value = CDec(CStr(PLC.LW(Myaddr).S))
                                Case DT_Type.D
                                    Value = CDec(CStr(PLC.LW(Myaddr).D))
                                Case DT_Type.L
                                    Value = CDec(CStr(PLC.LW(Myaddr).L))
                                Case DT_Type.F
                                    Value = CDec(CStr(PLC.LW(Myaddr).F))
                                Case DT_Type.DF
                                    Value = CDec(CStr(PLC.LW(Myaddr).DF))
                                Case DT_Type.ULng
                                    Value = CDec(CStr(PLC.LW(Myaddr).ULng))
                                Case DT_Type.Lng
                                    Value = CDec(CStr(PLC.LW(Myaddr).Lng))
                            End Select
                        Case Else
                            Select Case MyDtType
                                Case DT_Type.U
                                    Value = PLC.LW(Myaddr).U / 10 ^ Me.DecimalPlaces
                                Case DT_Type.S
                                    Value = PLC.LW(Myaddr).S / 10 ^ Me.DecimalPlaces
                                Case DT_Type.D
                                    Value = PLC.LW(Myaddr).D / 10 ^ Me.DecimalPlaces
                                Case DT_Type.L
                                    Value = PLC.LW(Myaddr).L / 10 ^ Me.DecimalPlaces
                                Case DT_Type.F
                                    Value = PLC.LW(Myaddr).F
                                Case DT_Type.DF
                                    Value = PLC.LW(Myaddr).DF
                                Case DT_Type.ULng
                                    Value = PLC.LW(Myaddr).ULng / 10 ^ Me.DecimalPlaces
                                Case DT_Type.Lng
                                    Value = PLC.LW(Myaddr).Lng / 10 ^ Me.DecimalPlaces
                            End Select
                    End Select
                ' Max and Min show entries of the two limit tables rather than a register. They
                ' are indexed by Addr, not Myaddr, and are not scaled by DecimalPlaces.
                Case Data_Type.Max
                    ' Each entry is an 8-byte Double, so entry n sits at the base plus n * 8; Addr
                    ' 3 reads offset 323164 + 24 = 323188. This base is the same one used below to
                    ' load Maximum for AddrMaxMin.
                    Dim Sl As Double = PLC.SaveBase.ReadDouble(323164 + Addr * 8)
                    Value = Sl
                Case Data_Type.Min
                    ' This is the other base, shared with the Minimum load below, so Min mode
                    ' shows the same lower-limit table that bounds other inputs.
                    Dim St1 As Double = PLC.SaveBase.ReadDouble(847444 + Addr * 8)
                    Value = St1
            End Select

            ' Limits are reloaded and Value is assigned only when the read differs from what is
            ' shown. The comparison uses the unclamped read, so a PLC value above Maximum differs
            ' from the clamped display on every call and reloads the limits each time.
            If Me.Value <> Value Then
                ' Only an AddrMaxMin from 0 to 65534 loads limits. Any other value, such as -1,
                ' keeps the Minimum and Maximum already set on the control.
                Select Case AddrMaxMin
                    Case 0 To 65534
                        ' Widening to the full Decimal range first means the new Minimum is never
                        ' compared with a stale Maximum. NumericUpDown raises Maximum when Minimum
                        ' is set above it, and lowers Minimum when Maximum is set below it.
                        Maximum = Decimal.MaxValue
                        Minimum = Decimal.MinValue
                        ' The Double read converts implicitly to Decimal. A stored entry outside
                        ' Decimal's range, or NaN, makes that conversion throw an
                        ' OverflowException.
                        Dim St1 As Double = PLC.SaveBase.ReadDouble(847444 + AddrMaxMin * 8)
                        Minimum = St1
                        ' Maximum comes from the other table at the same index. If the stored
                        ' Maximum is below the stored Minimum, NumericUpDown pulls Minimum down to
                        ' it.
                        Dim Sl As Double = PLC.SaveBase.ReadDouble(323164 + AddrMaxMin * 8)
                        Maximum = Sl
                End Select
                ' Clamping is needed because assigning a Value outside Minimum..Maximum makes
                ' NumericUpDown throw ArgumentOutOfRangeException. With limits 0 and 100, a read
                ' of 150 shows 100 and a read of -5 shows 0.
                Select Case Value
                    Case Is > CDec(Maximum)
                        Me.Value = Maximum
                    Case Is < CDec(Minimum)
                        Me.Value = Minimum
                    ' An in-range read is assigned as is, and the control then formats it with
                    ' DecimalPlaces digits.
                    Case Else
                        Me.Value = Value
                End Select
            End If
        End If
    End Sub
End Class
