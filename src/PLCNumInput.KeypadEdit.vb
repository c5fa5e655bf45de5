Imports System.Windows.Forms

Partial Public Class PLCNumInput
    Inherits TextBox

    ''' <summary>
    ''' Mouse-down handler. The left button edits the value through the keypad, the middle button
    ''' edits the address's remarks, and other buttons do nothing.
    ''' </summary>
    Private Sub Me_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        ' One Try covers both buttons' paths, so an error anywhere, even after a register was
        ' written, ends the click in the Catch's message box.
        Try
            ' Only the left and middle buttons have cases; any other button does nothing.
            Select Case e.Button
                Case Windows.Forms.MouseButtons.Left
                    ' InputAffirm is an optional check. When it is set and returns False, the
                    ' click is dropped before the keypad is configured. When it is Nothing, the
                    ' edit always goes ahead.
                    If Not IsNothing(InputAffirm) Then
                        If InputAffirm() = False Then
                            Exit Sub
                        End If
                    End If
                    ' The keypad is configured before MyType is inspected. SourceValue is set only
                    ' inside the branch that knows which register to read. If MyType matches no
                    ' case below, the keypad is configured but never shown.
                    NumKeyPad.InputControl = CType(Me, Windows.Forms.Control)
                    ' Float_Num and the scale divisor used below both come from MyDecimalPlaces,
                    ' so the keypad's place count and the scale of the shown value stay in step.
                    NumKeyPad.Float_Num = MyDecimalPlaces
                    NumKeyPad.MaxDifferent = MyMaxDifferent
                    ' The keypad is given MaxNum and MinNum as limits, and this handler writes
                    ' NumOutput exactly as the keypad returns it. The only gate on this path is
                    ' InputAffirm; no user level is checked here.
                    NumKeyPad.MAX = MaxNum
                    NumKeyPad.MIN = MinNum
                    ' CauseEN is handed to the keypad from PLC. What the user enters as the reason
                    ' comes back as CauseString and is placed in the log line.
                    NumKeyPad.CauseEN = PLC.CauseEN
                    Select Case AddrMaxMin
                        ' -1 makes the keypad use this control's own Addr as AddrMaxMin. Any other
                        ' value is passed through unchanged.
                        Case -1
                            NumKeyPad.AddrMaxMin = Addr
                        Case Else
                            NumKeyPad.AddrMaxMin = AddrMaxMin
                    End Select
                    ' DTType is handed to the keypad, while the branches below select on MyDtType.
                    NumKeyPad.DtType = DTType

                    ' Every register area repeats one pattern per data type: show the current
                    ' value, then on OK log, write and notify, in that order. Only the array and
                    ' the log tag differ, so a change to one branch usually belongs in all of
                    ' them.
                    Select Case MyType
                        ' Addr indexes WX directly when SourceValue is built, so an address
                        ' outside the array throws there, before any dialog is shown, and the
                        ' Catch reports it.
                        Case Data_Type.WX
                            ' A MyDtType with no matching case shows no keypad and changes
                            ' nothing.
                            Select Case MyDtType
                                Case DT_Type.U
                                    ' Integer registers hold the value times 10 ^ MyDecimalPlaces.
                                    ' With MyDecimalPlaces = 2, a raw 1234 is shown as 12.34. The
                                    ' same place count is passed to FormatDbl for display.
                                    NumKeyPad.SourceValue = FormatDbl(WX(Addr).U / (10 ^ MyDecimalPlaces), MyDecimalPlaces)
                                    ' Nothing is logged, written or notified unless the keypad
                                    ' returns OK. Cancelling leaves the register as it was.
                                    If NumKeyPad.ShowDialog(FindForm()) = DialogResult.OK Then
                                        ' The log line is built before the register is written, so
                                        ' its "old" side is the register as read right after OK,
                                        ' not the SourceValue shown when the dialog opened. If the
                                        ' register changed while the keypad was open, the log
                                        ' shows that later value. The layout is login, 修改,
                                        ' LogName, cause, ShowText, area tag with address, then
                                        ' old→new. For example, Addr 12 gives "[w_x12]".
                                        AddLog(LoginName & "修改" & LogName & ":" & NumKeyPad.CauseString & ":" & ShowText & "[w_x" & CStr(Addr) & "]" & ":" & Format((WX(Addr).U / (10 ^ DecimalPlaces)), DecimalPlaces) & "→" & Format(NumKeyPad.NumOutput, DecimalPlaces), ProgramNum)
                                        ' The keypad value is scaled back to raw register units.
                                        ' With MyDecimalPlaces = 2, entering 12.5 stores 12.5 *
                                        ' 100 = 1250. The product is a Double. If the target field
                                        ' is an integral type, VB converts it implicitly, rounding
                                        ' to the nearest whole number with ties to even, and
                                        ' throws OverflowException when it does not fit. That
                                        ' exception lands in the Catch at the end.
                                        WX(Addr).U = NumKeyPad.NumOutput * (10 ^ MyDecimalPlaces)
                                        ' Listeners are notified only after the write, only on OK,
                                        ' and with the value in display units (12.5, not 1250).
                                        OnDataUpdate(NumKeyPad.NumOutput)
                                    End If
                                Case DT_Type.S
                                    ' S takes the same scaling as U and keeps the sign. A raw -150
                                    ' with one decimal place shows as -15.0, and entering -15.0
                                    ' writes back -150.
                                    NumKeyPad.SourceValue = FormatDbl(WX(Addr).S / (10 ^ MyDecimalPlaces), MyDecimalPlaces)
                                    If NumKeyPad.ShowDialog(FindForm()) = DialogResult.OK Then
                                        ' The old value is read again from WX(Addr).S after OK, so
                                        ' it is the value the write is about to replace.
                                        AddLog(LoginName & "修改" & LogName & ":" & NumKeyPad.CauseString & ":" & ShowText & "[w_x" & CStr(Addr) & "]" & ":" & Format((WX(Addr).S / (10 ^ DecimalPlaces)), DecimalPlaces) & "→" & Format(NumKeyPad.NumOutput, DecimalPlaces), ProgramNum)
                                        ' With two places, entering -2.5 writes -2.5 * 100 = -250.
                                        WX(Addr).S = NumKeyPad.NumOutput * (10 ^ MyDecimalPlaces)
                                        OnDataUpdate(NumKeyPad.NumOutput)
                                    End If
                                ' D uses the same 10 ^ MyDecimalPlaces scale as U and S. With
                                ' three places, a raw 12345 is passed as 12.345.
                                Case DT_Type.D
                                    NumKeyPad.SourceValue = FormatDbl(WX(Addr).D / (10 ^ MyDecimalPlaces), MyDecimalPlaces)
                                    If NumKeyPad.ShowDialog(FindForm()) = DialogResult.OK Then
                                        AddLog(LoginName & "修改" & LogName & ":" & NumKeyPad.CauseString & ":" & ShowText & "[w_x" & CStr(Addr) & "]" & ":" & Format((WX(Addr).D / (10 ^ DecimalPlaces)), DecimalPlaces) & "→" & Format(NumKeyPad.NumOutput, DecimalPlaces), ProgramNum)
                                        ' Entering 12.345 with three places writes 12.345 * 1000,
                                        ' that is 12345. In a Double product such as 0.29 * 100,
                                        ' which comes out just under 29, an integral field rounds
                                        ' it to 29.
                                        WX(Addr).D = NumKeyPad.NumOutput * (10 ^ MyDecimalPlaces)
                                        OnDataUpdate(NumKeyPad.NumOutput)
                                    End If
                                ' L follows the U pattern. With one place, a raw 305 is passed as
                                ' 30.5.
                                Case DT_Type.L
                                    NumKeyPad.SourceValue = FormatDbl(WX(Addr).L / (10 ^ MyDecimalPlaces), MyDecimalPlaces)
                                    If NumKeyPad.ShowDialog(FindForm()) = DialogResult.OK Then
                                        AddLog(LoginName & "修改" & LogName & ":" & NumKeyPad.CauseString & ":" & ShowText & "[w_x" & CStr(Addr) & "]" & ":" & Format((WX(Addr).L / (10 ^ DecimalPlaces)), DecimalPlaces) & "→" & Format(NumKeyPad.NumOutput, DecimalPlaces), ProgramNum)
                                        ' Entering 30.5 with one place writes 305.
                                        WX(Addr).L = NumKeyPad.NumOutput * (10 ^ MyDecimalPlaces)
                                        OnDataUpdate(NumKeyPad.NumOutput)
                                    End If
                                Case DT_Type.F
                                    ' F holds the value itself, not a scaled integer, so it is
                                    ' neither divided here nor multiplied on write.
                                    ' MyDecimalPlaces only sets the places passed for display.
                                    NumKeyPad.SourceValue = FormatDbl(WX(Addr).F, MyDecimalPlaces)
                                    If NumKeyPad.ShowDialog(FindForm()) = DialogResult.OK Then
                                        ' Both sides of this log line are unscaled, since F holds
                                        ' the value itself.
                                        AddLog(LoginName & "修改" & LogName & ":" & NumKeyPad.CauseString & ":" & ShowText & "[w_x" & CStr(Addr) & "]" & ":" & Format((WX(Addr).F), DecimalPlaces) & "→" & Format(NumKeyPad.NumOutput, DecimalPlaces), ProgramNum)
                                        ' Written unscaled, matching how it was read above.
                                        WX(Addr).F = NumKeyPad.NumOutput
                                        OnDataUpdate(NumKeyPad.NumOutput)
                                    End If
                                Case DT_Type.DF
                                    ' DF is read and written unscaled, like F.
                                    NumKeyPad.SourceValue = FormatDbl(WX(Addr).DF, MyDecimalPlaces)
                                    If NumKeyPad.ShowDialog(FindForm()) = DialogResult.OK Then
                                        AddLog(LoginName & "修改" & LogName & ":" & NumKeyPad.CauseString & ":" & ShowText & "[w_x" & CStr(Addr) & "]" & ":" & Format((WX(Addr).DF), DecimalPlaces) & "→" & Format(NumKeyPad.NumOutput, DecimalPlaces), ProgramNum)
                                        WX(Addr).DF = NumKeyPad.NumOutput
                                        OnDataUpdate(NumKeyPad.NumOutput)
                                    End If
                                ' ULng is scaled like U. With two places, a raw 100000 is passed
                                ' as 1000.
                                Case DT_Type.ULng
                                    NumKeyPad.SourceValue = FormatDbl(WX(Addr).ULng / (10 ^ MyDecimalPlaces), MyDecimalPlaces)
                                    If NumKeyPad.ShowDialog(FindForm()) = DialogResult.OK Then
                                        AddLog(LoginName & "修改" & LogName & ":" & NumKeyPad.CauseString & ":" & ShowText & "[w_x" & CStr(Addr) & "]" & ":" & Format((WX(Addr).ULng / (10 ^ DecimalPlaces)), DecimalPlaces) & "→" & Format(NumKeyPad.NumOutput, DecimalPlaces), ProgramNum)
                                        ' Entering 1000 with two places writes 100000.
                                        WX(Addr).ULng = NumKeyPad.NumOutput * (10 ^ MyDecimalPlaces)
                                        OnDataUpdate(NumKeyPad.NumOutput)
                                    End If
                                ' Lng is scaled the same way. With one place, a raw -7 is passed
                                ' as -0.7.
                                Case DT_Type.Lng
                                    NumKeyPad.SourceValue = FormatDbl(WX(Addr).Lng / (10 ^ MyDecimalPlaces), MyDecimalPlaces)
                                    If NumKeyPad.ShowDialog(FindForm()) = DialogResult.OK Then
                                        AddLog(LoginName & "修改" & LogName & ":" & NumKeyPad.CauseString & ":" & ShowText & "[w_x" & CStr(Addr) & "]" & ":" & Format((WX(Addr).Lng / (10 ^ DecimalPlaces)), DecimalPlaces) & "→" & Format(NumKeyPad.NumOutput, DecimalPlaces), ProgramNum)
                                        ' Entering -0.7 with one place writes -7. An entry with
                                        ' more places than set, such as -0.75, gives -7.5, which
                                        ' an integral field takes as -8, the even neighbour.
                                        WX(Addr).Lng = NumKeyPad.NumOutput * (10 ^ MyDecimalPlaces)
                                        OnDataUpdate(NumKeyPad.NumOutput)
                                    End If
                            End Select
                        ' Same steps as WX, against WY. Log lines carry the "w_y" tag.
                        Case Data_Type.WY
                            ' MyDtType is tested on each click, so which field of WY(Addr) is
                            ' edited is decided at click time.
                            Select Case MyDtType
                                Case DT_Type.U
                                    ' The value passed is WY(Addr).U / 10 ^ MyDecimalPlaces, for
                                    ' example 1234 / 100 = 12.34 with two places.
                                    NumKeyPad.SourceValue = FormatDbl(WY(Addr).U / (10 ^ MyDecimalPlaces), MyDecimalPlaces)
                                    If NumKeyPad.ShowDialog(FindForm()) = DialogResult.OK Then
                                        ' For Addr 3 the log carries "[w_y3]", and its old side is
                                        ' WY(3).U read after OK.
                                        AddLog(LoginName & "修改" & LogName & ":" & NumKeyPad.CauseString & ":" & ShowText & "[w_y" & CStr(Addr) & "]" & ":" & Format((WY(Addr).U / (10 ^ DecimalPlaces)), DecimalPlaces) & "→" & Format(NumKeyPad.NumOutput, DecimalPlaces), ProgramNum)
                                        ' Entering 12.5 with two places stores 1250 in WY(3).U.
                                        WY(Addr).U = NumKeyPad.NumOutput * (10 ^ MyDecimalPlaces)
                                        ' Listeners get 12.5, the keypad value, not the stored
                                        ' 1250.
                                        OnDataUpdate(NumKeyPad.NumOutput)
                                    End If
                                Case DT_Type.S
                                    NumKeyPad.SourceValue = FormatDbl(WY(Addr).S / (10 ^ MyDecimalPlaces), MyDecimalPlaces)
                                    If NumKeyPad.ShowDialog(FindForm()) = DialogResult.OK Then
                                        AddLog(LoginName & "修改" & LogName & ":" & NumKeyPad.CauseString & ":" & ShowText & "[w_y" & CStr(Addr) & "]" & ":" & Format((WY(Addr).S / (10 ^ DecimalPlaces)), DecimalPlaces) & "→" & Format(NumKeyPad.NumOutput, DecimalPlaces), ProgramNum)
                                        ' With one place, entering -4 writes -4 * 10 = -40 to the
                                        ' signed field.
                                        WY(Addr).S = NumKeyPad.NumOutput * (10 ^ MyDecimalPlaces)
                                        OnDataUpdate(NumKeyPad.NumOutput)
                                    End If
                                Case DT_Type.D
                                    NumKeyPad.SourceValue = FormatDbl(WY(Addr).D / (10 ^ MyDecimalPlaces), MyDecimalPlaces)
                                    If NumKeyPad.ShowDialog(FindForm()) = DialogResult.OK Then
                                        AddLog(LoginName & "修改" & LogName & ":" & NumKeyPad.CauseString & ":" & ShowText & "[w_y" & CStr(Addr) & "]" & ":" & Format((WY(Addr).D / (10 ^ DecimalPlaces)), DecimalPlaces) & "→" & Format(NumKeyPad.NumOutput, DecimalPlaces), ProgramNum)
                                        ' With two places, entering 300.07 writes 300.07 * 100; an
                                        ' integral field rounds that product to 30007.
                                        WY(Addr).D = NumKeyPad.NumOutput * (10 ^ MyDecimalPlaces)
                                        OnDataUpdate(NumKeyPad.NumOutput)
                                    End If
                                Case DT_Type.L
                                    NumKeyPad.SourceValue = FormatDbl(WY(Addr).L / (10 ^ MyDecimalPlaces), MyDecimalPlaces)
                                    If NumKeyPad.ShowDialog(FindForm()) = DialogResult.OK Then
                                        AddLog(LoginName & "修改" & LogName & ":" & NumKeyPad.CauseString & ":" & ShowText & "[w_y" & CStr(Addr) & "]" & ":" & Format((WY(Addr).L / (10 ^ DecimalPlaces)), DecimalPlaces) & "→" & Format(NumKeyPad.NumOutput, DecimalPlaces), ProgramNum)
                                        ' With three places, entering 1.234 writes 1234.
                                        WY(Addr).L = NumKeyPad.NumOutput * (10 ^ MyDecimalPlaces)
                                        OnDataUpdate(NumKeyPad.NumOutput)
                                    End If
                                Case DT_Type.F
                                    ' F is handed to FormatDbl as stored, and MyDecimalPlaces only
                                    ' sets the places shown.
                                    NumKeyPad.SourceValue = FormatDbl(WY(Addr).F, MyDecimalPlaces)
                                    If NumKeyPad.ShowDialog(FindForm()) = DialogResult.OK Then
                                        AddLog(LoginName & "修改" & LogName & ":" & NumKeyPad.CauseString & ":" & ShowText & "[w_y" & CStr(Addr) & "]" & ":" & Format((WY(Addr).F), DecimalPlaces) & "→" & Format(NumKeyPad.NumOutput, DecimalPlaces), ProgramNum)
                                        ' The keypad value is stored as entered, so 2.75 is
                                        ' written as 2.75 whatever MyDecimalPlaces is.
                                        WY(Addr).F = NumKeyPad.NumOutput
                                        OnDataUpdate(NumKeyPad.NumOutput)
                                    End If
                                Case DT_Type.DF
                                    NumKeyPad.SourceValue = FormatDbl(WY(Addr).DF, MyDecimalPlaces)
                                    If NumKeyPad.ShowDialog(FindForm()) = DialogResult.OK Then
                                        AddLog(LoginName & "修改" & LogName & ":" & NumKeyPad.CauseString & ":" & ShowText & "[w_y" & CStr(Addr) & "]" & ":" & Format((WY(Addr).DF), DecimalPlaces) & "→" & Format(NumKeyPad.NumOutput, DecimalPlaces), ProgramNum)
                                        ' DF also stores the keypad value with no scale.
                                        WY(Addr).DF = NumKeyPad.NumOutput
                                        OnDataUpdate(NumKeyPad.NumOutput)
                                    End If
                                Case DT_Type.ULng
                                    NumKeyPad.SourceValue = FormatDbl(WY(Addr).ULng / (10 ^ MyDecimalPlaces), MyDecimalPlaces)
                                    If NumKeyPad.ShowDialog(FindForm()) = DialogResult.OK Then
                                        AddLog(LoginName & "修改" & LogName & ":" & NumKeyPad.CauseString & ":" & ShowText & "[w_y" & CStr(Addr) & "]" & ":" & Format((WY(Addr).ULng / (10 ^ DecimalPlaces)), DecimalPlaces) & "→" & Format(NumKeyPad.NumOutput, DecimalPlaces), ProgramNum)
                                        ' With one place, entering 6553.5 writes 65535.
                                        WY(Addr).ULng = NumKeyPad.NumOutput * (10 ^ MyDecimalPlaces)
                                        OnDataUpdate(NumKeyPad.NumOutput)
                                    End If
                                Case DT_Type.Lng
                                    NumKeyPad.SourceValue = FormatDbl(WY(Addr).Lng / (10 ^ MyDecimalPlaces), MyDecimalPlaces)
                                    If NumKeyPad.ShowDialog(FindForm()) = DialogResult.OK Then
                                        AddLog(LoginName & "修改" & LogName & ":" & NumKeyPad.CauseString & ":" & ShowText & "[w_y" & CStr(Addr) & "]" & ":" & Format((WY(Addr).Lng / (10 ^ DecimalPlaces)), DecimalPlaces) & "→" & Format(NumKeyPad.NumOutput, DecimalPlaces), ProgramNum)
                                        ' With two places, entering -0.5 writes -50.
                                        WY(Addr).Lng = NumKeyPad.NumOutput * (10 ^ MyDecimalPlaces)
                                        OnDataUpdate(NumKeyPad.NumOutput)
                                    End If
                            End Select
                        ' Same steps against WR, tagged "w_r".
                        Case Data_Type.WR
                            Select Case MyDtType
                                Case DT_Type.U
                                    ' With no places set, 10 ^ 0 = 1 and WR(Addr).U is passed on
                                    ' unchanged.
                                    NumKeyPad.SourceValue = FormatDbl(WR(Addr).U / (10 ^ MyDecimalPlaces), MyDecimalPlaces)
                                    If NumKeyPad.ShowDialog(FindForm()) = DialogResult.OK Then
                                        ' The tag is "w_r" followed by the address, for example
                                        ' "[w_r20]" for Addr 20.
                                        AddLog(LoginName & "修改" & LogName & ":" & NumKeyPad.CauseString & ":" & ShowText & "[w_r" & CStr(Addr) & "]" & ":" & Format((WR(Addr).U / (10 ^ DecimalPlaces)), DecimalPlaces) & "→" & Format(NumKeyPad.NumOutput, DecimalPlaces), ProgramNum)
                                        ' With no places the write is NumOutput * 1. A value of
                                        ' 7.5 would become 8 in an integral field, since ties go
                                        ' to the even neighbour.
                                        WR(Addr).U = NumKeyPad.NumOutput * (10 ^ MyDecimalPlaces)
                                        OnDataUpdate(NumKeyPad.NumOutput)
                                    End If
                                Case DT_Type.S
                                    NumKeyPad.SourceValue = FormatDbl(WR(Addr).S / (10 ^ MyDecimalPlaces), MyDecimalPlaces)
                                    If NumKeyPad.ShowDialog(FindForm()) = DialogResult.OK Then
                                        AddLog(LoginName & "修改" & LogName & ":" & NumKeyPad.CauseString & ":" & ShowText & "[w_r" & CStr(Addr) & "]" & ":" & Format((WR(Addr).S / (10 ^ DecimalPlaces)), DecimalPlaces) & "→" & Format(NumKeyPad.NumOutput, DecimalPlaces), ProgramNum)
                                        ' With no places, entering -3.5 gives -3.5, which an
                                        ' integral field takes as -4, the even neighbour.
                                        WR(Addr).S = NumKeyPad.NumOutput * (10 ^ MyDecimalPlaces)
                                        OnDataUpdate(NumKeyPad.NumOutput)
                                    End If
                                Case DT_Type.D
                                    NumKeyPad.SourceValue = FormatDbl(WR(Addr).D / (10 ^ MyDecimalPlaces), MyDecimalPlaces)
                                    If NumKeyPad.ShowDialog(FindForm()) = DialogResult.OK Then
                                        AddLog(LoginName & "修改" & LogName & ":" & NumKeyPad.CauseString & ":" & ShowText & "[w_r" & CStr(Addr) & "]" & ":" & Format((WR(Addr).D / (10 ^ DecimalPlaces)), DecimalPlaces) & "→" & Format(NumKeyPad.NumOutput, DecimalPlaces), ProgramNum)
                                        ' With four places, entering 0.0001 writes 0.0001 * 10000,
                                        ' which rounds to 1 in an integral field.
                                        WR(Addr).D = NumKeyPad.NumOutput * (10 ^ MyDecimalPlaces)
                                        OnDataUpdate(NumKeyPad.NumOutput)
                                    End If
                                Case DT_Type.L
                                    NumKeyPad.SourceValue = FormatDbl(WR(Addr).L / (10 ^ MyDecimalPlaces), MyDecimalPlaces)
                                    If NumKeyPad.ShowDialog(FindForm()) = DialogResult.OK Then
                                        AddLog(LoginName & "修改" & LogName & ":" & NumKeyPad.CauseString & ":" & ShowText & "[w_r" & CStr(Addr) & "]" & ":" & Format((WR(Addr).L / (10 ^ DecimalPlaces)), DecimalPlaces) & "→" & Format(NumKeyPad.NumOutput, DecimalPlaces), ProgramNum)
                                        ' With two places, entering 2.5 writes 250.
                                        WR(Addr).L = NumKeyPad.NumOutput * (10 ^ MyDecimalPlaces)
                                        OnDataUpdate(NumKeyPad.NumOutput)
                                    End If
                                Case DT_Type.F
                                    NumKeyPad.SourceValue = FormatDbl(WR(Addr).F, MyDecimalPlaces)
                                    If NumKeyPad.ShowDialog(FindForm()) = DialogResult.OK Then
                                        ' The log's old side is WR(Addr).F itself, not divided.
                                        AddLog(LoginName & "修改" & LogName & ":" & NumKeyPad.CauseString & ":" & ShowText & "[w_r" & CStr(Addr) & "]" & ":" & Format((WR(Addr).F), DecimalPlaces) & "→" & Format(NumKeyPad.NumOutput, DecimalPlaces), ProgramNum)
                                        WR(Addr).F = NumKeyPad.NumOutput
                                        OnDataUpdate(NumKeyPad.NumOutput)
                                    End If
                                Case DT_Type.DF
                                    NumKeyPad.SourceValue = FormatDbl(WR(Addr).DF, MyDecimalPlaces)
                                    If NumKeyPad.ShowDialog(FindForm()) = DialogResult.OK Then
                                        AddLog(LoginName & "修改" & LogName & ":" & NumKeyPad.CauseString & ":" & ShowText & "[w_r" & CStr(Addr) & "]" & ":" & Format((WR(Addr).DF), DecimalPlaces) & "→" & Format(NumKeyPad.NumOutput, DecimalPlaces), ProgramNum)
                                        ' The write is the keypad value with no scale.
                                        WR(Addr).DF = NumKeyPad.NumOutput
                                        OnDataUpdate(NumKeyPad.NumOutput)
                                    End If
                                Case DT_Type.ULng
                                    NumKeyPad.SourceValue = FormatDbl(WR(Addr).ULng / (10 ^ MyDecimalPlaces), MyDecimalPlaces)
                                    If NumKeyPad.ShowDialog(FindForm()) = DialogResult.OK Then
                                        AddLog(LoginName & "修改" & LogName & ":" & NumKeyPad.CauseString & ":" & ShowText & "[w_r" & CStr(Addr) & "]" & ":" & Format((WR(Addr).ULng / (10 ^ DecimalPlaces)), DecimalPlaces) & "→" & Format(NumKeyPad.NumOutput, DecimalPlaces), ProgramNum)
                                        ' With three places, entering 4.096 writes 4.096 * 1000,
                                        ' that is 4096.
                                        WR(Addr).ULng = NumKeyPad.NumOutput * (10 ^ MyDecimalPlaces)
                                        OnDataUpdate(NumKeyPad.NumOutput)
                                    End If
                                Case DT_Type.Lng
                                    NumKeyPad.SourceValue = FormatDbl(WR(Addr).Lng / (10 ^ MyDecimalPlaces), MyDecimalPlaces)
                                    If NumKeyPad.ShowDialog(FindForm()) = DialogResult.OK Then
                                        AddLog(LoginName & "修改" & LogName & ":" & NumKeyPad.CauseString & ":" & ShowText & "[w_r" & CStr(Addr) & "]" & ":" & Format((WR(Addr).Lng / (10 ^ DecimalPlaces)), DecimalPlaces) & "→" & Format(NumKeyPad.NumOutput, DecimalPlaces), ProgramNum)
                                        ' With one place, entering 1000000 writes 10000000.
                                        WR(Addr).Lng = NumKeyPad.NumOutput * (10 ^ MyDecimalPlaces)
                                        OnDataUpdate(NumKeyPad.NumOutput)
                                    End If
                            End Select
                        ' Same steps against WHR. Log lines carry the "user_wr" tag, not a "w_"
                        ' tag.
                        Case Data_Type.WHR
                            Select Case MyDtType
                                Case DT_Type.U
                                    NumKeyPad.SourceValue = FormatDbl(WHR(Addr).U / (10 ^ MyDecimalPlaces), MyDecimalPlaces)
                                    If NumKeyPad.ShowDialog(FindForm()) = DialogResult.OK Then
                                        ' For Addr 4 the log carries "[user_wr4]", while the
                                        ' middle-click title for the same address uses
                                        ' "user_r004".
                                        AddLog(LoginName & "修改" & LogName & ":" & NumKeyPad.CauseString & ":" & ShowText & "[user_wr" & CStr(Addr) & "]" & ":" & Format((WHR(Addr).U / (10 ^ DecimalPlaces)), DecimalPlaces) & "→" & Format(NumKeyPad.NumOutput, DecimalPlaces), ProgramNum)
                                        ' With two places, entering 0.01 writes 1.
                                        WHR(Addr).U = NumKeyPad.NumOutput * (10 ^ MyDecimalPlaces)
                                        OnDataUpdate(NumKeyPad.NumOutput)
                                    End If
                                Case DT_Type.S
                                    NumKeyPad.SourceValue = FormatDbl(WHR(Addr).S / (10 ^ MyDecimalPlaces), MyDecimalPlaces)
                                    If NumKeyPad.ShowDialog(FindForm()) = DialogResult.OK Then
                                        AddLog(LoginName & "修改" & LogName & ":" & NumKeyPad.CauseString & ":" & ShowText & "[user_wr" & CStr(Addr) & "]" & ":" & Format((WHR(Addr).S / (10 ^ DecimalPlaces)), DecimalPlaces) & "→" & Format(NumKeyPad.NumOutput, DecimalPlaces), ProgramNum)
                                        ' With two places, entering -0.01 writes -1.
                                        WHR(Addr).S = NumKeyPad.NumOutput * (10 ^ MyDecimalPlaces)
                                        OnDataUpdate(NumKeyPad.NumOutput)
                                    End If
                                Case DT_Type.D
                                    NumKeyPad.SourceValue = FormatDbl(WHR(Addr).D / (10 ^ MyDecimalPlaces), MyDecimalPlaces)
                                    If NumKeyPad.ShowDialog(FindForm()) = DialogResult.OK Then
                                        AddLog(LoginName & "修改" & LogName & ":" & NumKeyPad.CauseString & ":" & ShowText & "[user_wr" & CStr(Addr) & "]" & ":" & Format((WHR(Addr).D / (10 ^ DecimalPlaces)), DecimalPlaces) & "→" & Format(NumKeyPad.NumOutput, DecimalPlaces), ProgramNum)
                                        ' With one place, entering 99999.9 writes 999999.
                                        WHR(Addr).D = NumKeyPad.NumOutput * (10 ^ MyDecimalPlaces)
                                        OnDataUpdate(NumKeyPad.NumOutput)
                                    End If
                                Case DT_Type.L
                                    NumKeyPad.SourceValue = FormatDbl(WHR(Addr).L / (10 ^ MyDecimalPlaces), MyDecimalPlaces)
                                    If NumKeyPad.ShowDialog(FindForm()) = DialogResult.OK Then
                                        AddLog(LoginName & "修改" & LogName & ":" & NumKeyPad.CauseString & ":" & ShowText & "[user_wr" & CStr(Addr) & "]" & ":" & Format((WHR(Addr).L / (10 ^ DecimalPlaces)), DecimalPlaces) & "→" & Format(NumKeyPad.NumOutput, DecimalPlaces), ProgramNum)
                                        ' With no places the keypad value is written as entered,
                                        ' and an integral field rounds any fraction.
                                        WHR(Addr).L = NumKeyPad.NumOutput * (10 ^ MyDecimalPlaces)
                                        OnDataUpdate(NumKeyPad.NumOutput)
                                    End If
                                Case DT_Type.F
                                    NumKeyPad.SourceValue = FormatDbl(WHR(Addr).F, MyDecimalPlaces)
                                    If NumKeyPad.ShowDialog(FindForm()) = DialogResult.OK Then
                                        AddLog(LoginName & "修改" & LogName & ":" & NumKeyPad.CauseString & ":" & ShowText & "[user_wr" & CStr(Addr) & "]" & ":" & Format((WHR(Addr).F), DecimalPlaces) & "→" & Format(NumKeyPad.NumOutput, DecimalPlaces), ProgramNum)
                                        ' F is written unscaled, matching how it was read.
                                        WHR(Addr).F = NumKeyPad.NumOutput
                                        OnDataUpdate(NumKeyPad.NumOutput)
                                    End If
                                Case DT_Type.DF
                                    NumKeyPad.SourceValue = FormatDbl(WHR(Addr).DF, MyDecimalPlaces)
                                    If NumKeyPad.ShowDialog(FindForm()) = DialogResult.OK Then
                                        AddLog(LoginName & "修改" & LogName & ":" & NumKeyPad.CauseString & ":" & ShowText & "[user_wr" & CStr(Addr) & "]" & ":" & Format((WHR(Addr).DF), DecimalPlaces) & "→" & Format(NumKeyPad.NumOutput, DecimalPlaces), ProgramNum)
                                        WHR(Addr).DF = NumKeyPad.NumOutput
                                        OnDataUpdate(NumKeyPad.NumOutput)
                                    End If
                                Case DT_Type.ULng
                                    NumKeyPad.SourceValue = FormatDbl(WHR(Addr).ULng / (10 ^ MyDecimalPlaces), MyDecimalPlaces)
                                    If NumKeyPad.ShowDialog(FindForm()) = DialogResult.OK Then
                                        AddLog(LoginName & "修改" & LogName & ":" & NumKeyPad.CauseString & ":" & ShowText & "[user_wr" & CStr(Addr) & "]" & ":" & Format((WHR(Addr).ULng / (10 ^ DecimalPlaces)), DecimalPlaces) & "→" & Format(NumKeyPad.NumOutput, DecimalPlaces), ProgramNum)
                                        ' With two places, entering 5 writes 500.
                                        WHR(Addr).ULng = NumKeyPad.NumOutput * (10 ^ MyDecimalPlaces)
                                        OnDataUpdate(NumKeyPad.NumOutput)
                                    End If
                                Case DT_Type.Lng
                                    NumKeyPad.SourceValue = FormatDbl(WHR(Addr).Lng / (10 ^ MyDecimalPlaces), MyDecimalPlaces)
                                    If NumKeyPad.ShowDialog(FindForm()) = DialogResult.OK Then
                                        AddLog(LoginName & "修改" & LogName & ":" & NumKeyPad.CauseString & ":" & ShowText & "[user_wr" & CStr(Addr) & "]" & ":" & Format((WHR(Addr).Lng / (10 ^ DecimalPlaces)), DecimalPlaces) & "→" & Format(NumKeyPad.NumOutput, DecimalPlaces), ProgramNum)
                                        ' With three places, entering -1.5 writes -1500.
                                        WHR(Addr).Lng = NumKeyPad.NumOutput * (10 ^ MyDecimalPlaces)
                                        OnDataUpdate(NumKeyPad.NumOutput)
                                    End If
                            End Select
                        ' Same steps against WS, tagged "w_s".
                        Case Data_Type.WS
                            Select Case MyDtType
                                Case DT_Type.U
                                    ' With one place, a raw 98 is passed as 9.8.
                                    NumKeyPad.SourceValue = FormatDbl(WS(Addr).U / (10 ^ MyDecimalPlaces), MyDecimalPlaces)
                                    If NumKeyPad.ShowDialog(FindForm()) = DialogResult.OK Then
                                        ' For Addr 0 the tag reads "[w_s0]", and the old value is
                                        ' read again after OK.
                                        AddLog(LoginName & "修改" & LogName & ":" & NumKeyPad.CauseString & ":" & ShowText & "[w_s" & CStr(Addr) & "]" & ":" & Format((WS(Addr).U / (10 ^ DecimalPlaces)), DecimalPlaces) & "→" & Format(NumKeyPad.NumOutput, DecimalPlaces), ProgramNum)
                                        ' Entering 9.8 with one place writes 9.8 * 10, which an
                                        ' integral field takes as 98.
                                        WS(Addr).U = NumKeyPad.NumOutput * (10 ^ MyDecimalPlaces)
                                        OnDataUpdate(NumKeyPad.NumOutput)
                                    End If
                                Case DT_Type.S
                                    NumKeyPad.SourceValue = FormatDbl(WS(Addr).S / (10 ^ MyDecimalPlaces), MyDecimalPlaces)
                                    If NumKeyPad.ShowDialog(FindForm()) = DialogResult.OK Then
                                        AddLog(LoginName & "修改" & LogName & ":" & NumKeyPad.CauseString & ":" & ShowText & "[w_s" & CStr(Addr) & "]" & ":" & Format((WS(Addr).S / (10 ^ DecimalPlaces)), DecimalPlaces) & "→" & Format(NumKeyPad.NumOutput, DecimalPlaces), ProgramNum)
                                        ' With no places, the entered value is written unchanged,
                                        ' apart from rounding in an integral field.
                                        WS(Addr).S = NumKeyPad.NumOutput * (10 ^ MyDecimalPlaces)
                                        OnDataUpdate(NumKeyPad.NumOutput)
                                    End If
                                Case DT_Type.D
                                    NumKeyPad.SourceValue = FormatDbl(WS(Addr).D / (10 ^ MyDecimalPlaces), MyDecimalPlaces)
                                    If NumKeyPad.ShowDialog(FindForm()) = DialogResult.OK Then
                                        AddLog(LoginName & "修改" & LogName & ":" & NumKeyPad.CauseString & ":" & ShowText & "[w_s" & CStr(Addr) & "]" & ":" & Format((WS(Addr).D / (10 ^ DecimalPlaces)), DecimalPlaces) & "→" & Format(NumKeyPad.NumOutput, DecimalPlaces), ProgramNum)
                                        ' With two places, entering 1.23 writes 123.
                                        WS(Addr).D = NumKeyPad.NumOutput * (10 ^ MyDecimalPlaces)
                                        OnDataUpdate(NumKeyPad.NumOutput)
                                    End If
                                Case DT_Type.L
                                    NumKeyPad.SourceValue = FormatDbl(WS(Addr).L / (10 ^ MyDecimalPlaces), MyDecimalPlaces)
                                    If NumKeyPad.ShowDialog(FindForm()) = DialogResult.OK Then
                                        AddLog(LoginName & "修改" & LogName & ":" & NumKeyPad.CauseString & ":" & ShowText & "[w_s" & CStr(Addr) & "]" & ":" & Format((WS(Addr).L / (10 ^ DecimalPlaces)), DecimalPlaces) & "→" & Format(NumKeyPad.NumOutput, DecimalPlaces), ProgramNum)
                                        ' With one place, entering 0.1 writes 1.
                                        WS(Addr).L = NumKeyPad.NumOutput * (10 ^ MyDecimalPlaces)
                                        OnDataUpdate(NumKeyPad.NumOutput)
                                    End If
                                Case DT_Type.F
                                    NumKeyPad.SourceValue = FormatDbl(WS(Addr).F, MyDecimalPlaces)
                                    If NumKeyPad.ShowDialog(FindForm()) = DialogResult.OK Then
                                        AddLog(LoginName & "修改" & LogName & ":" & NumKeyPad.CauseString & ":" & ShowText & "[w_s" & CStr(Addr) & "]" & ":" & Format((WS(Addr).F), DecimalPlaces) & "→" & Format(NumKeyPad.NumOutput, DecimalPlaces), ProgramNum)
                                        ' The value is written unscaled, so the log's old and new
                                        ' sides are in the same units as the stored field.
                                        WS(Addr).F = NumKeyPad.NumOutput
                                        OnDataUpdate(NumKeyPad.NumOutput)
                                    End If
                                Case DT_Type.DF
                                    NumKeyPad.SourceValue = FormatDbl(WS(Addr).DF, MyDecimalPlaces)
                                    If NumKeyPad.ShowDialog(FindForm()) = DialogResult.OK Then
                                        AddLog(LoginName & "修改" & LogName & ":" & NumKeyPad.CauseString & ":" & ShowText & "[w_s" & CStr(Addr) & "]" & ":" & Format((WS(Addr).DF), DecimalPlaces) & "→" & Format(NumKeyPad.NumOutput, DecimalPlaces), ProgramNum)
                                        WS(Addr).DF = NumKeyPad.NumOutput
                                        OnDataUpdate(NumKeyPad.NumOutput)
                                    End If
                                Case DT_Type.ULng
                                    NumKeyPad.SourceValue = FormatDbl(WS(Addr).ULng / (10 ^ MyDecimalPlaces), MyDecimalPlaces)
                                    If NumKeyPad.ShowDialog(FindForm()) = DialogResult.OK Then
                                        AddLog(LoginName & "修改" & LogName & ":" & NumKeyPad.CauseString & ":" & ShowText & "[w_s" & CStr(Addr) & "]" & ":" & Format((WS(Addr).ULng / (10 ^ DecimalPlaces)), DecimalPlaces) & "→" & Format(NumKeyPad.NumOutput, DecimalPlaces), ProgramNum)
                                        ' With four places, entering 0.5 writes 5000.
                                        WS(Addr).ULng = NumKeyPad.NumOutput * (10 ^ MyDecimalPlaces)
                                        OnDataUpdate(NumKeyPad.NumOutput)
                                    End If
                                Case DT_Type.Lng
                                    NumKeyPad.SourceValue = FormatDbl(WS(Addr).Lng / (10 ^ MyDecimalPlaces), MyDecimalPlaces)
                                    If NumKeyPad.ShowDialog(FindForm()) = DialogResult.OK Then
                                        AddLog(LoginName & "修改" & LogName & ":" & NumKeyPad.CauseString & ":" & ShowText & "[w_s" & CStr(Addr) & "]" & ":" & Format((WS(Addr).Lng / (10 ^ DecimalPlaces)), DecimalPlaces) & "→" & Format(NumKeyPad.NumOutput, DecimalPlaces), ProgramNum)
                                        ' With two places, entering -12.34 writes -1234.
                                        WS(Addr).Lng = NumKeyPad.NumOutput * (10 ^ MyDecimalPlaces)
                                        OnDataUpdate(NumKeyPad.NumOutput)
                                    End If
                            End Select
                        ' Same steps against WL, tagged "w_l".
                        Case Data_Type.WL
                            Select Case MyDtType
                                Case DT_Type.U
                                    ' With two places, a raw 5 is passed as 0.05.
                                    NumKeyPad.SourceValue = FormatDbl(WL(Addr).U / (10 ^ MyDecimalPlaces), MyDecimalPlaces)
                                    If NumKeyPad.ShowDialog(FindForm()) = DialogResult.OK Then
                                        ' For Addr 15 the tag reads "[w_l15]", and the old value
                                        ' is read again after OK.
                                        AddLog(LoginName & "修改" & LogName & ":" & NumKeyPad.CauseString & ":" & ShowText & "[w_l" & CStr(Addr) & "]" & ":" & Format((WL(Addr).U / (10 ^ DecimalPlaces)), DecimalPlaces) & "→" & Format(NumKeyPad.NumOutput, DecimalPlaces), ProgramNum)
                                        ' Entering 0.05 with two places writes 5.
                                        WL(Addr).U = NumKeyPad.NumOutput * (10 ^ MyDecimalPlaces)
                                        OnDataUpdate(NumKeyPad.NumOutput)
                                    End If
                                Case DT_Type.S
                                    NumKeyPad.SourceValue = FormatDbl(WL(Addr).S / (10 ^ MyDecimalPlaces), MyDecimalPlaces)
                                    If NumKeyPad.ShowDialog(FindForm()) = DialogResult.OK Then
                                        AddLog(LoginName & "修改" & LogName & ":" & NumKeyPad.CauseString & ":" & ShowText & "[w_l" & CStr(Addr) & "]" & ":" & Format((WL(Addr).S / (10 ^ DecimalPlaces)), DecimalPlaces) & "→" & Format(NumKeyPad.NumOutput, DecimalPlaces), ProgramNum)
                                        ' With two places, entering -0.05 writes -5.
                                        WL(Addr).S = NumKeyPad.NumOutput * (10 ^ MyDecimalPlaces)
                                        OnDataUpdate(NumKeyPad.NumOutput)
                                    End If
                                Case DT_Type.D
                                    NumKeyPad.SourceValue = FormatDbl(WL(Addr).D / (10 ^ MyDecimalPlaces), MyDecimalPlaces)
                                    If NumKeyPad.ShowDialog(FindForm()) = DialogResult.OK Then
                                        AddLog(LoginName & "修改" & LogName & ":" & NumKeyPad.CauseString & ":" & ShowText & "[w_l" & CStr(Addr) & "]" & ":" & Format((WL(Addr).D / (10 ^ DecimalPlaces)), DecimalPlaces) & "→" & Format(NumKeyPad.NumOutput, DecimalPlaces), ProgramNum)
                                        ' With three places, entering 65.535 writes 65535.
                                        WL(Addr).D = NumKeyPad.NumOutput * (10 ^ MyDecimalPlaces)
                                        OnDataUpdate(NumKeyPad.NumOutput)
                                    End If
                                Case DT_Type.L
                                    NumKeyPad.SourceValue = FormatDbl(WL(Addr).L / (10 ^ MyDecimalPlaces), MyDecimalPlaces)
                                    If NumKeyPad.ShowDialog(FindForm()) = DialogResult.OK Then
                                        AddLog(LoginName & "修改" & LogName & ":" & NumKeyPad.CauseString & ":" & ShowText & "[w_l" & CStr(Addr) & "]" & ":" & Format((WL(Addr).L / (10 ^ DecimalPlaces)), DecimalPlaces) & "→" & Format(NumKeyPad.NumOutput, DecimalPlaces), ProgramNum)
                                        ' With one place, entering 12 writes 120.
                                        WL(Addr).L = NumKeyPad.NumOutput * (10 ^ MyDecimalPlaces)
                                        OnDataUpdate(NumKeyPad.NumOutput)
                                    End If
                                Case DT_Type.F
                                    NumKeyPad.SourceValue = FormatDbl(WL(Addr).F, MyDecimalPlaces)
                                    If NumKeyPad.ShowDialog(FindForm()) = DialogResult.OK Then
                                        AddLog(LoginName & "修改" & LogName & ":" & NumKeyPad.CauseString & ":" & ShowText & "[w_l" & CStr(Addr) & "]" & ":" & Format((WL(Addr).F), DecimalPlaces) & "→" & Format(NumKeyPad.NumOutput, DecimalPlaces), ProgramNum)
                                        ' F is written as entered, with no scale.
                                        WL(Addr).F = NumKeyPad.NumOutput
                                        OnDataUpdate(NumKeyPad.NumOutput)
                                    End If
                                Case DT_Type.DF
                                    NumKeyPad.SourceValue = FormatDbl(WL(Addr).DF, MyDecimalPlaces)
                                    If NumKeyPad.ShowDialog(FindForm()) = DialogResult.OK Then
                                        AddLog(LoginName & "修改" & LogName & ":" & NumKeyPad.CauseString & ":" & ShowText & "[w_l" & CStr(Addr) & "]" & ":" & Format((WL(Addr).DF), DecimalPlaces) & "→" & Format(NumKeyPad.NumOutput, DecimalPlaces), ProgramNum)
                                        WL(Addr).DF = NumKeyPad.NumOutput
                                        OnDataUpdate(NumKeyPad.NumOutput)
                                    End If
                                Case DT_Type.ULng
                                    NumKeyPad.SourceValue = FormatDbl(WL(Addr).ULng / (10 ^ MyDecimalPlaces), MyDecimalPlaces)
                                    If NumKeyPad.ShowDialog(FindForm()) = DialogResult.OK Then
                                        AddLog(LoginName & "修改" & LogName & ":" & NumKeyPad.CauseString & ":" & ShowText & "[w_l" & CStr(Addr) & "]" & ":" & Format((WL(Addr).ULng / (10 ^ DecimalPlaces)), DecimalPlaces) & "→" & Format(NumKeyPad.NumOutput, DecimalPlaces), ProgramNum)
                                        ' With two places, entering 42 writes 4200.
                                        WL(Addr).ULng = NumKeyPad.NumOutput * (10 ^ MyDecimalPlaces)
                                        OnDataUpdate(NumKeyPad.NumOutput)
                                    End If
                                Case DT_Type.Lng
                                    NumKeyPad.SourceValue = FormatDbl(WL(Addr).Lng / (10 ^ MyDecimalPlaces), MyDecimalPlaces)
                                    If NumKeyPad.ShowDialog(FindForm()) = DialogResult.OK Then
                                        AddLog(LoginName & "修改" & LogName & ":" & NumKeyPad.CauseString & ":" & ShowText & "[w_l" & CStr(Addr) & "]" & ":" & Format((WL(Addr).Lng / (10 ^ DecimalPlaces)), DecimalPlaces) & "→" & Format(NumKeyPad.NumOutput, DecimalPlaces), ProgramNum)
                                        ' With one place, entering -42 writes -420.
                                        WL(Addr).Lng = NumKeyPad.NumOutput * (10 ^ MyDecimalPlaces)
                                        OnDataUpdate(NumKeyPad.NumOutput)
                                    End If
                            End Select
                        ' Same steps against DT, tagged "DT".
                        Case Data_Type.DT
                            Select Case MyDtType
                                Case DT_Type.U
                                    ' With one place, a raw 250 in DT(Addr).U is passed as 25.
                                    NumKeyPad.SourceValue = FormatDbl(DT(Addr).U / (10 ^ MyDecimalPlaces), MyDecimalPlaces)
                                    If NumKeyPad.ShowDialog(FindForm()) = DialogResult.OK Then
                                        ' For Addr 100 the tag reads "[DT100]", while the
                                        ' middle-click title for the same address pads it to
                                        ' "dt0100".
                                        AddLog(LoginName & "修改" & LogName & ":" & NumKeyPad.CauseString & ":" & ShowText & "[DT" & CStr(Addr) & "]" & ":" & Format((DT(Addr).U / (10 ^ DecimalPlaces)), DecimalPlaces) & "→" & Format(NumKeyPad.NumOutput, DecimalPlaces), ProgramNum)
                                        ' Entering 25 with one place writes 250.
                                        DT(Addr).U = NumKeyPad.NumOutput * (10 ^ MyDecimalPlaces)
                                        OnDataUpdate(NumKeyPad.NumOutput)
                                    End If
                                Case DT_Type.S
                                    NumKeyPad.SourceValue = FormatDbl(DT(Addr).S / (10 ^ MyDecimalPlaces), MyDecimalPlaces)
                                    If NumKeyPad.ShowDialog(FindForm()) = DialogResult.OK Then
                                        AddLog(LoginName & "修改" & LogName & ":" & NumKeyPad.CauseString & ":" & ShowText & "[DT" & CStr(Addr) & "]" & ":" & Format((DT(Addr).S / (10 ^ DecimalPlaces)), DecimalPlaces) & "→" & Format(NumKeyPad.NumOutput, DecimalPlaces), ProgramNum)
                                        ' With one place, entering -25 writes -250.
                                        DT(Addr).S = NumKeyPad.NumOutput * (10 ^ MyDecimalPlaces)
                                        OnDataUpdate(NumKeyPad.NumOutput)
                                    End If
                                Case DT_Type.D
                                    NumKeyPad.SourceValue = FormatDbl(DT(Addr).D / (10 ^ MyDecimalPlaces), MyDecimalPlaces)
                                    If NumKeyPad.ShowDialog(FindForm()) = DialogResult.OK Then
                                        AddLog(LoginName & "修改" & LogName & ":" & NumKeyPad.CauseString & ":" & ShowText & "[DT" & CStr(Addr) & "]" & ":" & Format((DT(Addr).D / (10 ^ DecimalPlaces)), DecimalPlaces) & "→" & Format(NumKeyPad.NumOutput, DecimalPlaces), ProgramNum)
                                        ' With two places, entering 1234.56 writes 123456.
                                        DT(Addr).D = NumKeyPad.NumOutput * (10 ^ MyDecimalPlaces)
                                        OnDataUpdate(NumKeyPad.NumOutput)
                                    End If
                                Case DT_Type.L
                                    NumKeyPad.SourceValue = FormatDbl(DT(Addr).L / (10 ^ MyDecimalPlaces), MyDecimalPlaces)
                                    If NumKeyPad.ShowDialog(FindForm()) = DialogResult.OK Then
                                        AddLog(LoginName & "修改" & LogName & ":" & NumKeyPad.CauseString & ":" & ShowText & "[DT" & CStr(Addr) & "]" & ":" & Format((DT(Addr).L / (10 ^ DecimalPlaces)), DecimalPlaces) & "→" & Format(NumKeyPad.NumOutput, DecimalPlaces), ProgramNum)
                                        ' With three places, entering 0.5 writes 500.
                                        DT(Addr).L = NumKeyPad.NumOutput * (10 ^ MyDecimalPlaces)
                                        OnDataUpdate(NumKeyPad.NumOutput)
                                    End If
                                Case DT_Type.F
                                    NumKeyPad.SourceValue = FormatDbl(DT(Addr).F, MyDecimalPlaces)
                                    If NumKeyPad.ShowDialog(FindForm()) = DialogResult.OK Then
                                        AddLog(LoginName & "修改" & LogName & ":" & NumKeyPad.CauseString & ":" & ShowText & "[DT" & CStr(Addr) & "]" & ":" & Format((DT(Addr).F), DecimalPlaces) & "→" & Format(NumKeyPad.NumOutput, DecimalPlaces), ProgramNum)
                                        ' F in DT is written unscaled, so MyDecimalPlaces affects
                                        ' only the places shown.
                                        DT(Addr).F = NumKeyPad.NumOutput
                                        OnDataUpdate(NumKeyPad.NumOutput)
                                    End If
                                Case DT_Type.DF
                                    NumKeyPad.SourceValue = FormatDbl(DT(Addr).DF, MyDecimalPlaces)
                                    If NumKeyPad.ShowDialog(FindForm()) = DialogResult.OK Then
                                        AddLog(LoginName & "修改" & LogName & ":" & NumKeyPad.CauseString & ":" & ShowText & "[DT" & CStr(Addr) & "]" & ":" & Format((DT(Addr).DF), DecimalPlaces) & "→" & Format(NumKeyPad.NumOutput, DecimalPlaces), ProgramNum)
                                        DT(Addr).DF = NumKeyPad.NumOutput
                                        OnDataUpdate(NumKeyPad.NumOutput)
                                    End If
                                Case DT_Type.ULng
                                    NumKeyPad.SourceValue = FormatDbl(DT(Addr).ULng / (10 ^ MyDecimalPlaces), MyDecimalPlaces)
                                    If NumKeyPad.ShowDialog(FindForm()) = DialogResult.OK Then
                                        AddLog(LoginName & "修改" & LogName & ":" & NumKeyPad.CauseString & ":" & ShowText & "[DT" & CStr(Addr) & "]" & ":" & Format((DT(Addr).ULng / (10 ^ DecimalPlaces)), DecimalPlaces) & "→" & Format(NumKeyPad.NumOutput, DecimalPlaces), ProgramNum)
                                        ' With one place, entering 3 writes 30.
                                        DT(Addr).ULng = NumKeyPad.NumOutput * (10 ^ MyDecimalPlaces)
                                        OnDataUpdate(NumKeyPad.NumOutput)
                                    End If
                                Case DT_Type.Lng
                                    NumKeyPad.SourceValue = FormatDbl(DT(Addr).Lng / (10 ^ MyDecimalPlaces), MyDecimalPlaces)
                                    If NumKeyPad.ShowDialog(FindForm()) = DialogResult.OK Then
                                        AddLog(LoginName & "修改" & LogName & ":" & NumKeyPad.CauseString & ":" & ShowText & "[DT" & CStr(Addr) & "]" & ":" & Format((DT(Addr).Lng / (10 ^ DecimalPlaces)), DecimalPlaces) & "→" & Format(NumKeyPad.NumOutput, DecimalPlaces), ProgramNum)
                                        ' With two places, entering -3 writes -300.
                                        DT(Addr).Lng = NumKeyPad.NumOutput * (10 ^ MyDecimalPlaces)
                                        OnDataUpdate(NumKeyPad.NumOutput)
                                    End If
                            End Select
                        ' Same steps against LW, tagged "LW".
                        Case Data_Type.LW
                            Select Case MyDtType
                                Case DT_Type.U
                                    ' With one place, a raw 64 in LW(Addr).U is passed as 6.4.
                                    NumKeyPad.SourceValue = FormatDbl(LW(Addr).U / (10 ^ MyDecimalPlaces), MyDecimalPlaces)
                                    If NumKeyPad.ShowDialog(FindForm()) = DialogResult.OK Then
                                        ' For Addr 8 the tag reads "[LW8]", and the old value is
                                        ' read again after OK.
                                        AddLog(LoginName & "修改" & LogName & ":" & NumKeyPad.CauseString & ":" & ShowText & "[LW" & CStr(Addr) & "]" & ":" & Format((LW(Addr).U / (10 ^ DecimalPlaces)), DecimalPlaces) & "→" & Format(NumKeyPad.NumOutput, DecimalPlaces), ProgramNum)
                                        ' Entering 6.4 with one place writes 64.
                                        LW(Addr).U = NumKeyPad.NumOutput * (10 ^ MyDecimalPlaces)
                                        OnDataUpdate(NumKeyPad.NumOutput)
                                    End If
                                Case DT_Type.S
                                    NumKeyPad.SourceValue = FormatDbl(LW(Addr).S / (10 ^ MyDecimalPlaces), MyDecimalPlaces)
                                    If NumKeyPad.ShowDialog(FindForm()) = DialogResult.OK Then
                                        AddLog(LoginName & "修改" & LogName & ":" & NumKeyPad.CauseString & ":" & ShowText & "[LW" & CStr(Addr) & "]" & ":" & Format((LW(Addr).S / (10 ^ DecimalPlaces)), DecimalPlaces) & "→" & Format(NumKeyPad.NumOutput, DecimalPlaces), ProgramNum)
                                        ' With one place, entering -6.4 writes -64.
                                        LW(Addr).S = NumKeyPad.NumOutput * (10 ^ MyDecimalPlaces)
                                        OnDataUpdate(NumKeyPad.NumOutput)
                                    End If
                                Case DT_Type.D
                                    NumKeyPad.SourceValue = FormatDbl(LW(Addr).D / (10 ^ MyDecimalPlaces), MyDecimalPlaces)
                                    If NumKeyPad.ShowDialog(FindForm()) = DialogResult.OK Then
                                        AddLog(LoginName & "修改" & LogName & ":" & NumKeyPad.CauseString & ":" & ShowText & "[LW" & CStr(Addr) & "]" & ":" & Format((LW(Addr).D / (10 ^ DecimalPlaces)), DecimalPlaces) & "→" & Format(NumKeyPad.NumOutput, DecimalPlaces), ProgramNum)
                                        ' With two places, entering 10 writes 1000.
                                        LW(Addr).D = NumKeyPad.NumOutput * (10 ^ MyDecimalPlaces)
                                        OnDataUpdate(NumKeyPad.NumOutput)
                                    End If
                                Case DT_Type.L
                                    NumKeyPad.SourceValue = FormatDbl(LW(Addr).L / (10 ^ MyDecimalPlaces), MyDecimalPlaces)
                                    If NumKeyPad.ShowDialog(FindForm()) = DialogResult.OK Then
                                        AddLog(LoginName & "修改" & LogName & ":" & NumKeyPad.CauseString & ":" & ShowText & "[LW" & CStr(Addr) & "]" & ":" & Format((LW(Addr).L / (10 ^ DecimalPlaces)), DecimalPlaces) & "→" & Format(NumKeyPad.NumOutput, DecimalPlaces), ProgramNum)
                                        ' With three places, entering 0.25 writes 250.
                                        LW(Addr).L = NumKeyPad.NumOutput * (10 ^ MyDecimalPlaces)
                                        OnDataUpdate(NumKeyPad.NumOutput)
                                    End If
                                Case DT_Type.F
                                    NumKeyPad.SourceValue = FormatDbl(LW(Addr).F, MyDecimalPlaces)
                                    If NumKeyPad.ShowDialog(FindForm()) = DialogResult.OK Then
                                        AddLog(LoginName & "修改" & LogName & ":" & NumKeyPad.CauseString & ":" & ShowText & "[LW" & CStr(Addr) & "]" & ":" & Format((LW(Addr).F), DecimalPlaces) & "→" & Format(NumKeyPad.NumOutput, DecimalPlaces), ProgramNum)
                                        ' F is written unscaled.
                                        LW(Addr).F = NumKeyPad.NumOutput
                                        OnDataUpdate(NumKeyPad.NumOutput)
                                    End If
                                Case DT_Type.DF
                                    NumKeyPad.SourceValue = FormatDbl(LW(Addr).DF, MyDecimalPlaces)
                                    If NumKeyPad.ShowDialog(FindForm()) = DialogResult.OK Then
                                        AddLog(LoginName & "修改" & LogName & ":" & NumKeyPad.CauseString & ":" & ShowText & "[LW" & CStr(Addr) & "]" & ":" & Format((LW(Addr).DF), DecimalPlaces) & "→" & Format(NumKeyPad.NumOutput, DecimalPlaces), ProgramNum)
                                        LW(Addr).DF = NumKeyPad.NumOutput
                                        OnDataUpdate(NumKeyPad.NumOutput)
                                    End If
                                Case DT_Type.ULng
                                    NumKeyPad.SourceValue = FormatDbl(LW(Addr).ULng / (10 ^ MyDecimalPlaces), MyDecimalPlaces)
                                    If NumKeyPad.ShowDialog(FindForm()) = DialogResult.OK Then
                                        AddLog(LoginName & "修改" & LogName & ":" & NumKeyPad.CauseString & ":" & ShowText & "[LW" & CStr(Addr) & "]" & ":" & Format((LW(Addr).ULng / (10 ^ DecimalPlaces)), DecimalPlaces) & "→" & Format(NumKeyPad.NumOutput, DecimalPlaces), ProgramNum)
                                        ' With one place, entering 0.9 writes 9.
                                        LW(Addr).ULng = NumKeyPad.NumOutput * (10 ^ MyDecimalPlaces)
                                        OnDataUpdate(NumKeyPad.NumOutput)
                                    End If
                                Case DT_Type.Lng
                                    NumKeyPad.SourceValue = FormatDbl(LW(Addr).Lng / (10 ^ MyDecimalPlaces), MyDecimalPlaces)
                                    If NumKeyPad.ShowDialog(FindForm()) = DialogResult.OK Then
                                        AddLog(LoginName & "修改" & LogName & ":" & NumKeyPad.CauseString & ":" & ShowText & "[LW" & CStr(Addr) & "]" & ":" & Format((LW(Addr).Lng / (10 ^ DecimalPlaces)), DecimalPlaces) & "→" & Format(NumKeyPad.NumOutput, DecimalPlaces), ProgramNum)
                                        ' With two places, entering -0.9 writes -90.
                                        LW(Addr).Lng = NumKeyPad.NumOutput * (10 ^ MyDecimalPlaces)
                                        OnDataUpdate(NumKeyPad.NumOutput)
                                    End If
                            End Select

                        Case Data_Type.T_SV
                            ' Timer and counter values are edited as whole numbers, so the scale
                            ' is forced to 0 here. This is an assignment to the field, not a local
                            ' copy, so the control keeps 0 after the dialog closes and every later
                            ' click uses 0 as well.
                            MyDecimalPlaces = 0 '定时器数据特殊处理
                            ' Float_Num was already set from MyDecimalPlaces before this override,
                            ' so it must be assigned again. Without this line the keypad would
                            ' still get the configured place count.
                            NumKeyPad.Float_Num = MyDecimalPlaces
                            ' With the scale at 0, dividing by 10 ^ 0 = 1 leaves SV unchanged, and
                            ' the multiply on write is a no-op too. The old value in the log line
                            ' below uses DecimalPlaces, not the local 0.
                            NumKeyPad.SourceValue = FormatDbl(T(Addr).SV / (10 ^ MyDecimalPlaces), MyDecimalPlaces)
                            If NumKeyPad.ShowDialog(FindForm()) = DialogResult.OK Then
                                ' The old side is read again after OK. If DecimalPlaces is also 0,
                                ' an SV of 150 is logged as 150.
                                AddLog(LoginName & "修改" & LogName & ":" & NumKeyPad.CauseString & ":" & ShowText & "[T" & CStr(Addr) & "]" & ":" & Format((T(Addr).SV / (10 ^ DecimalPlaces)), DecimalPlaces) & "→" & Format(NumKeyPad.NumOutput, DecimalPlaces), ProgramNum)
                                ' Multiplying by 10 ^ 0 = 1 keeps the entered whole number, so
                                ' entering 200 writes 200.
                                T(Addr).SV = NumKeyPad.NumOutput * (10 ^ MyDecimalPlaces)
                                ' Listeners get the same 200 that was stored, since the scale is
                                ' 1.
                                OnDataUpdate(NumKeyPad.NumOutput)
                            End If
                        ' Same as T_SV, but for SV1 of the same timer. The log tag is "T" for SV,
                        ' SV1 and EV alike, so the log line does not say which of the three fields
                        ' changed.
                        Case Data_Type.T_SV1
                            MyDecimalPlaces = 0
                            NumKeyPad.Float_Num = MyDecimalPlaces
                            ' SV1 is read from the same timer T(Addr) as SV and EV; only the field
                            ' differs.
                            NumKeyPad.SourceValue = FormatDbl(T(Addr).SV1 / (10 ^ MyDecimalPlaces), MyDecimalPlaces)
                            If NumKeyPad.ShowDialog(FindForm()) = DialogResult.OK Then
                                AddLog(LoginName & "修改" & LogName & ":" & NumKeyPad.CauseString & ":" & ShowText & "[T" & CStr(Addr) & "]" & ":" & Format((T(Addr).SV1 / (10 ^ DecimalPlaces)), DecimalPlaces) & "→" & Format(NumKeyPad.NumOutput, DecimalPlaces), ProgramNum)
                                ' Only SV1 is written; the timer's SV and EV are left as they
                                ' were.
                                T(Addr).SV1 = NumKeyPad.NumOutput * (10 ^ MyDecimalPlaces)
                                OnDataUpdate(NumKeyPad.NumOutput)
                            End If
                        ' EV of the timer, handled with the same forced scale of 0.
                        Case Data_Type.T_EV
                            MyDecimalPlaces = 0
                            NumKeyPad.Float_Num = MyDecimalPlaces
                            ' If EV changes while the keypad is open, the log's old side shows the
                            ' value after OK, and the entered value replaces whatever EV holds
                            ' then.
                            NumKeyPad.SourceValue = FormatDbl(T(Addr).EV / (10 ^ MyDecimalPlaces), MyDecimalPlaces)
                            If NumKeyPad.ShowDialog(FindForm()) = DialogResult.OK Then
                                AddLog(LoginName & "修改" & LogName & ":" & NumKeyPad.CauseString & ":" & ShowText & "[T" & CStr(Addr) & "]" & ":" & Format((T(Addr).EV / (10 ^ DecimalPlaces)), DecimalPlaces) & "→" & Format(NumKeyPad.NumOutput, DecimalPlaces), ProgramNum)
                                ' With the scale at 0, entering 30 writes 30 to EV.
                                T(Addr).EV = NumKeyPad.NumOutput * (10 ^ MyDecimalPlaces)
                                OnDataUpdate(NumKeyPad.NumOutput)
                            End If
                        ' Counters follow the timer pattern with the "C" tag. SV and EV share that
                        ' tag.
                        Case Data_Type.C_SV
                            MyDecimalPlaces = 0
                            NumKeyPad.Float_Num = MyDecimalPlaces
                            ' Counter SV is read from C(Addr) with the same forced scale of 0, so
                            ' a stored 12 is passed as 12.
                            NumKeyPad.SourceValue = FormatDbl(C(Addr).SV / (10 ^ MyDecimalPlaces), MyDecimalPlaces)
                            If NumKeyPad.ShowDialog(FindForm()) = DialogResult.OK Then
                                AddLog(LoginName & "修改" & LogName & ":" & NumKeyPad.CauseString & ":" & ShowText & "[C" & CStr(Addr) & "]" & ":" & Format((C(Addr).SV / (10 ^ DecimalPlaces)), DecimalPlaces) & "→" & Format(NumKeyPad.NumOutput, DecimalPlaces), ProgramNum)
                                ' Entering 12 writes 12 to the counter's SV, and only that field
                                ' changes.
                                C(Addr).SV = NumKeyPad.NumOutput * (10 ^ MyDecimalPlaces)
                                OnDataUpdate(NumKeyPad.NumOutput)
                            End If
                        ' Same as C_SV, for the counter's EV field.
                        Case Data_Type.C_EV
                            MyDecimalPlaces = 0
                            NumKeyPad.Float_Num = MyDecimalPlaces
                            ' Counter EV is read once when the keypad opens and again for the log
                            ' after OK.
                            NumKeyPad.SourceValue = FormatDbl(C(Addr).EV / (10 ^ MyDecimalPlaces), MyDecimalPlaces)
                            If NumKeyPad.ShowDialog(FindForm()) = DialogResult.OK Then
                                AddLog(LoginName & "修改" & LogName & ":" & NumKeyPad.CauseString & ":" & ShowText & "[C" & CStr(Addr) & "]" & ":" & Format((C(Addr).EV / (10 ^ DecimalPlaces)), DecimalPlaces) & "→" & Format(NumKeyPad.NumOutput, DecimalPlaces), ProgramNum)
                                ' Only the counter's EV is written; its SV stays as it was.
                                C(Addr).EV = NumKeyPad.NumOutput * (10 ^ MyDecimalPlaces)
                                OnDataUpdate(NumKeyPad.NumOutput)
                            End If
                        Case Data_Type.Max
                            ' Entries lie 8 bytes apart from a fixed base, one Double per address.
                            ' For example, Addr 5 reads at 323164 + 40 = 323204. This value is
                            ' read once, before the dialog opens.
                            Dim IniData As Double = PLC.SaveBase.ReadDouble(323164 + Addr * 8)
                            ' The stored Double goes to FormatDbl without any scale, unlike the
                            ' register cases.
                            NumKeyPad.SourceValue = FormatDbl(IniData, MyDecimalPlaces)
                            ' On OK the keypad value is logged and OnDataUpdate is raised with it
                            ' in display units.
                            If NumKeyPad.ShowDialog(FindForm()) = DialogResult.OK Then
                                ' The old value here comes from IniData, read before the dialog,
                                ' and is formatted with MyDecimalPlaces. The new value uses
                                ' DecimalPlaces.
                                AddLog(LoginName & "修改" & LogName & ":" & NumKeyPad.CauseString & ":" & ShowText & "[最大值" & CStr(Addr) & "]" & ":" & Format(IniData, MyDecimalPlaces) & "→" & Format(NumKeyPad.NumOutput, DecimalPlaces), ProgramNum)
                                ' Nothing is written to a register here; only SaveBase changes, at
                                ' the same offset the value was read from, for example 323204 for
                                ' Addr 5, after NumOutput passes through CDbl.
                                PLC.SaveBase.Write(323164 + Addr * 8, CDbl(NumKeyPad.NumOutput))
                                ' Listeners are raised after the write, as in the register cases.
                                OnDataUpdate(NumKeyPad.NumOutput)
                            End If
                        Case Data_Type.Min
                            ' Same 8-byte spacing from a different base. For example, Addr 5 reads
                            ' at 847444 + 40 = 847484.
                            Dim IniData As Double = PLC.SaveBase.ReadDouble(847444 + Addr * 8)
                            ' As for the maximum, the stored value is shown unscaled.
                            NumKeyPad.SourceValue = FormatDbl(IniData, MyDecimalPlaces)
                            If NumKeyPad.ShowDialog(FindForm()) = DialogResult.OK Then
                                ' Same layout as the maximum entry, tagged with 最小值 and the
                                ' address.
                                AddLog(LoginName & "修改" & LogName & ":" & NumKeyPad.CauseString & ":" & ShowText & "[最小值" & CStr(Addr) & "]" & ":" & Format(IniData, MyDecimalPlaces) & "→" & Format(NumKeyPad.NumOutput, DecimalPlaces), ProgramNum)
                                ' The value is written back at the offset it was read from, for
                                ' example 847484 for Addr 5.
                                PLC.SaveBase.Write(847444 + Addr * 8, CDbl(NumKeyPad.NumOutput))
                                OnDataUpdate(NumKeyPad.NumOutput)
                            End If
                    End Select
                Case Windows.Forms.MouseButtons.Middle
                    ' Only users at Programer level or above can edit remarks. For anyone else a
                    ' middle click does nothing.
                    If User >= PLC.Auth_type.Programer Then
                        ' Remarks are looked up and titled by Type, while the keypad path selects
                        ' on MyType.
                        Dim Form As New RemarksEditForm
                        ' Remarks and Explain are looked up by Type and Addr and loaded before the
                        ' form is shown, so the dialog opens with the current text.
                        Form.Remarks = PLC.IO_db.Remarks(Type, Addr)
                        Form.Explain = PLC.IO_db.Explain(Type, Addr)
                        ' The title tag depends on Type. T_SV1, Max and Min have no case here, so
                        ' no dialog appears for them, but the form is still created and then
                        ' disposed.
                        Select Case Type
                            Case Data_Type.WX
                                ' Strings.Format pads to three digits, so Addr 42 gives
                                ' "exp_x042", while the keypad log for the same address uses
                                ' "w_x42".
                                Form.Text = "替换标题[exp_x" & Strings.Format(Addr, "000") & "]"
                                ' This ShowDialog is given no owner, unlike the keypad dialog.
                                If Form.ShowDialog() = DialogResult.OK Then
                                    ' RemarksUpdate runs before OnUpdateRemarks, so handlers of
                                    ' that event are raised after the new text has been passed on.
                                    ' Both run only on OK.
                                    RemarksUpdate(Form.Remarks, Form.Explain)
                                    OnUpdateRemarks(Me)
                                End If
                            Case Data_Type.WY
                                ' For example, Addr 3 gives "exp_y003".
                                Form.Text = "替换标题[exp_y" & Strings.Format(Addr, "000") & "]"
                                If Form.ShowDialog() = DialogResult.OK Then
                                    RemarksUpdate(Form.Remarks, Form.Explain)
                                    OnUpdateRemarks(Me)
                                End If
                            Case Data_Type.WR
                                ' WR titles use "exp_r", for example "exp_r120" for Addr 120.
                                Form.Text = "替换标题[exp_r" & Strings.Format(Addr, "000") & "]"
                                If Form.ShowDialog() = DialogResult.OK Then
                                    RemarksUpdate(Form.Remarks, Form.Explain)
                                    OnUpdateRemarks(Me)
                                End If
                            Case Data_Type.WHR
                                ' WHR titles use "user_r", for example "user_r004" for Addr 4,
                                ' while its log tag is "user_wr".
                                Form.Text = "替换标题[user_r" & Strings.Format(Addr, "000") & "]"
                                If Form.ShowDialog() = DialogResult.OK Then
                                    RemarksUpdate(Form.Remarks, Form.Explain)
                                    OnUpdateRemarks(Me)
                                End If
                            Case Data_Type.WS
                                ' For example, Addr 9 gives "exp_s009".
                                Form.Text = "替换标题[exp_s" & Strings.Format(Addr, "000") & "]"
                                If Form.ShowDialog() = DialogResult.OK Then
                                    RemarksUpdate(Form.Remarks, Form.Explain)
                                    OnUpdateRemarks(Me)
                                End If
                            Case Data_Type.T_SV
                                ' Timer set values are titled "stv", for example "stv005" for Addr
                                ' 5.
                                Form.Text = "替换标题[stv" & Strings.Format(Addr, "000") & "]"
                                If Form.ShowDialog() = DialogResult.OK Then
                                    RemarksUpdate(Form.Remarks, Form.Explain)
                                    OnUpdateRemarks(Me)
                                End If
                            Case Data_Type.T_EV
                                ' A timer's EV is titled "etv", for example "etv005", so SV and EV
                                ' of one timer get separate titles even though both log as "T".
                                Form.Text = "替换标题[etv" & Strings.Format(Addr, "000") & "]"
                                If Form.ShowDialog() = DialogResult.OK Then
                                    RemarksUpdate(Form.Remarks, Form.Explain)
                                    OnUpdateRemarks(Me)
                                End If
                            Case Data_Type.C_SV
                                ' Counter set values use "scv", for example "scv010" for Addr 10.
                                Form.Text = "替换标题[scv" & Strings.Format(Addr, "000") & "]"
                                If Form.ShowDialog() = DialogResult.OK Then
                                    RemarksUpdate(Form.Remarks, Form.Explain)
                                    OnUpdateRemarks(Me)
                                End If
                            Case Data_Type.C_EV
                                ' Counter EV uses "ecv", for example "ecv010", apart from SV even
                                ' though both log as "C".
                                Form.Text = "替换标题[ecv" & Strings.Format(Addr, "000") & "]"
                                If Form.ShowDialog() = DialogResult.OK Then
                                    RemarksUpdate(Form.Remarks, Form.Explain)
                                    OnUpdateRemarks(Me)
                                End If
                            Case Data_Type.DT
                                ' DT addresses are padded to four digits and the others to three.
                                ' For example, Addr 7 gives "dt0007" here and "exp_x007" for WX.
                                ' Numbers wider than the pattern print in full, not cut.
                                Form.Text = "替换标题[dt" & Strings.Format(Addr, "0000") & "]"
                                If Form.ShowDialog() = DialogResult.OK Then
                                    ' On Cancel both texts stay as they were and no event is
                                    ' raised.
                                    RemarksUpdate(Form.Remarks, Form.Explain)
                                    OnUpdateRemarks(Me)
                                End If
                            Case Data_Type.WL
                                ' WL titles use "exp_l", for example "exp_l001" for Addr 1.
                                Form.Text = "替换标题[exp_l" & Strings.Format(Addr, "000") & "]"
                                If Form.ShowDialog() = DialogResult.OK Then
                                    RemarksUpdate(Form.Remarks, Form.Explain)
                                    OnUpdateRemarks(Me)
                                End If
                            Case Data_Type.LW
                                ' LW titles carry "lw" with three digits, for example "lw008",
                                ' while DT pads to four.
                                Form.Text = "替换标题[lw" & Strings.Format(Addr, "000") & "]"
                                If Form.ShowDialog() = DialogResult.OK Then
                                    RemarksUpdate(Form.Remarks, Form.Explain)
                                    OnUpdateRemarks(Me)
                                End If
                        End Select
                        ' A new form is created on each middle click, so it is disposed here after
                        ' whichever case ran has finished.
                        Form.Dispose()
                    End If
            End Select
        Catch ex As Exception
            ' Any exception from either button's path ends the handler here, for example an
            ' out-of-range Addr or a failed conversion on write. It is shown as a message box with
            ' the full exception text and is not rethrown.
            MsgBox(ex.ToString)
        End Try

    End Sub

End Class
