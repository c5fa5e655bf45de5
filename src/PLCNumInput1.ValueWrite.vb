' Writes a number entered in this NumericUpDown back into a PLC register area and records each
' real change in the PLC log. One ValueChanged handler chooses the target in two steps: MyType
' picks the register area, MyDtType picks the field of the entry, and Addr picks the entry.
' Integer-style fields hold the entered number multiplied by 10^DecimalPlaces, while F, DF, Max
' and Min hold it unscaled. When MyMaxDifferent is nonzero, a change larger than its absolute
' value is refused and the control is set back to the stored number. While the shared MyChange
' flag is True, no writing happens at all.
Partial Public Class PLCNumInput1
    Inherits NumericUpDown
    ''' <summary>
    ''' Handles the control's own ValueChanged event. The NumericUpDown raises it for a spin-button
    ''' step, for committed typed text and for code that assigns Value. Every handled branch follows
    ''' one sequence. It reads the stored number and logs if that differs from the new one. It then
    ''' either stores the new number or, when a nonzero limit is exceeded, assigns the stored number
    ''' back to Value. The read comes first because the log line needs the value from before the
    ''' write. The effects are the PLC write, the log entry and possibly a new Value.
    ''' </summary>
    Private Sub PLCNumericUpDown_ValueChanged(sender As Object, e As EventArgs) Handles Me.ValueChanged
        ' MyChange works as a mute switch. While it is True, nothing is read, compared, logged or
        ' written, so code that loads a PLC value into the control can set it first and avoid
        ' writing the same number straight back. Any assignment to Value made while the flag is
        ' False goes through the full write path below, including the reverting assignments this
        ' handler makes itself.
        If MyChange = False Then
            ' MyType chooses the register area. Only the areas listed as Case branches are
            ' handled. Any other MyType value passes through the Select without writing or
            ' logging, because there is no Case Else. MyDtType is used only inside the word areas;
            ' the T, C, Max and Min branches ignore it.
            Select Case MyType

                ' WX branch. Addr indexes PLC.WX directly, and the log names the entry as the text
                ' WX followed by Addr, so Addr 12 appears as WX12. Addr must be a valid index of
                ' PLC.WX, because nothing in this handler checks its range before reading or
                ' writing.
                Case Data_Type.WX

                    ' MyDtType selects which field of the WX entry receives the number. The eight
                    ' cases form two families. U, S, D, L, ULng and Lng store the number scaled by
                    ' 10^DecimalPlaces; F and DF store it as shown. A MyDtType outside these eight
                    ' leaves the PLC untouched and writes no log.
                    Select Case MyDtType
                        ' Scaled field. The control shows a decimal number, but the field holds
                        ' Value × 10^DecimalPlaces. With DecimalPlaces = 2, an entry of 12.34 is
                        ' written as 1234, and a stored 1234 is shown again as 1234 / 100 = 12.34.
                        ' With DecimalPlaces = 0 the factor is 10^0 = 1, so the number is written
                        ' as entered. Code that reads the same field elsewhere has to divide by
                        ' the same factor, or the display and the stored number will disagree.
                        Case DT_Type.U
                            ' A MyMaxDifferent of zero means there is no limit, and any new number
                            ' is accepted. A nonzero value, positive or negative, switches on the
                            ' check in the Else branch, where only its absolute value is used.
                            If MyMaxDifferent = 0 Then
                                ' The equality test is done in stored units, so the new display
                                ' value is scaled before comparing. Example with DecimalPlaces = 1
                                ' and stored 250: a new Value of 25.0 gives 25 × 10 = 250, the
                                ' numbers match and no log line is written. A new Value of 25.5
                                ' gives 255, which differs, so the change is logged.
                                If PLC.WX(Addr).U <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                                    ' The log line is built before the assignment below. After the
                                    ' write, the field would already hold the new number, and the
                                    ' old-value part would only repeat it. The line carries
                                    ' PLC.LoginName, LogName, ShowText, the area prefix with Addr,
                                    ' the old number divided back into display units and the new
                                    ' Value, with both values passed through Format using
                                    ' DecimalPlaces. PLC.ProgramNum is passed as a separate
                                    ' argument.
                                    PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（WX" & Addr & "）" & " 原值为:" & Format(PLC.WX(Addr).U / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                End If
                                ' The write happens even when the numbers were equal and nothing
                                ' was logged, so re-entering the same value stores it once more.
                                ' The scaled product is a Double and is assigned to the field as
                                ' is; no explicit rounding is applied in this handler.
                                PLC.WX(Addr).U = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                            Else
                                ' Limit check, done in display units. The stored field is divided
                                ' back by 10^DecimalPlaces and compared with the new Value.
                                ' Example with DecimalPlaces = 2 and MyMaxDifferent = 5, where
                                ' stored 1200 means 12.00: a new Value of 15.50 differs by 3.50 ≤
                                ' 5 and is accepted, while 18.00 differs by 6.00 > 5 and is
                                ' refused. A value exactly 5.00 away is still accepted, because
                                ' the test uses ≤.
                                If (Math.Abs((PLC.WX(Addr).U / (10 ^ Me.DecimalPlaces) - Convert.ToDouble(Me.Value))) <= Math.Abs(MyMaxDifferent)) Then
                                    ' Inside the accepted branch, the same stored-unit equality
                                    ' test as in the unlimited path decides whether a log line is
                                    ' needed. A step that lands back on the stored number is
                                    ' therefore written without being logged.
                                    If PLC.WX(Addr).U <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                                        PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（WX" & Addr & "）" & " 原值为:" & Format(PLC.WX(Addr).U / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                    End If
                                    PLC.WX(Addr).U = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                                Else
                                    ' Refused. Instead of writing, the control is set back to the
                                    ' stored number in display units; for example, stored 1200
                                    ' with DecimalPlaces = 2 restores 12.00. Assigning Value
                                    ' raises ValueChanged again. That nested call compares the
                                    ' restored number with the same field, finds a difference well
                                    ' inside the limit and takes the accept path, so it does not
                                    ' revert a second time. The stored number must also lie within
                                    ' Minimum and Maximum, because the NumericUpDown Value setter
                                    ' throws an ArgumentOutOfRangeException for values outside
                                    ' that range.
                                    Me.Value = CDec(PLC.WX(Addr).U / (10 ^ Me.DecimalPlaces))
                                End If
                            End If
                        ' The S field follows the same scaled pattern as U, reading and writing
                        ' PLC.WX(Addr).S. Negative entries pass through the same arithmetic: with
                        ' DecimalPlaces = 1, an entry of -3.5 is stored as -35 and shown again as
                        ' -35 / 10 = -3.5.
                        Case DT_Type.S
                            If MyMaxDifferent = 0 Then
                                If PLC.WX(Addr).S <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                                    PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（WX" & Addr & "）" & " 原值为:" & Format(PLC.WX(Addr).S / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                End If
                                PLC.WX(Addr).S = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                            Else
                                ' The limit is measured as a distance, so sign does not matter.
                                ' Example with DecimalPlaces = 1, stored -35 (shown as -3.5) and
                                ' MyMaxDifferent = 5: a new Value of 1.0 gives |-3.5 - 1.0| = 4.5
                                ' and is accepted, while 2.0 gives 5.5 and is refused.
                                If (Math.Abs((PLC.WX(Addr).S / (10 ^ Me.DecimalPlaces) - Convert.ToDouble(Me.Value))) <= Math.Abs(MyMaxDifferent)) Then
                                    If PLC.WX(Addr).S <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                                        PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（WX" & Addr & "）" & " 原值为:" & Format(PLC.WX(Addr).S / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                    End If
                                    PLC.WX(Addr).S = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                                Else
                                    Me.Value = CDec(PLC.WX(Addr).S / (10 ^ Me.DecimalPlaces))
                                End If
                            End If
                        ' The D field uses the same scaling. With DecimalPlaces = 3, an entry of
                        ' 1.25 becomes 1.25 × 1000 = 1250, and a stored 1250 is shown again as
                        ' 1.250.
                        Case DT_Type.D
                            If MyMaxDifferent = 0 Then
                                If PLC.WX(Addr).D <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                                    PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（WX" & Addr & "）" & " 原值为:" & Format(PLC.WX(Addr).D / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                End If
                                PLC.WX(Addr).D = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                            Else
                                ' MyMaxDifferent is passed through Math.Abs, so -10 behaves
                                ' exactly like 10. Example with DecimalPlaces = 0 and stored 100:
                                ' a new Value of 108 is 8 away and accepted, while 111 is 11 away
                                ' and refused, whichever sign the limit has.
                                If (Math.Abs((PLC.WX(Addr).D / (10 ^ Me.DecimalPlaces) - Convert.ToDouble(Me.Value))) <= Math.Abs(MyMaxDifferent)) Then
                                    If PLC.WX(Addr).D <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                                        PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（WX" & Addr & "）" & " 原值为:" & Format(PLC.WX(Addr).D / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                    End If
                                    PLC.WX(Addr).D = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                                Else
                                    Me.Value = CDec(PLC.WX(Addr).D / (10 ^ Me.DecimalPlaces))
                                End If
                            End If
                        ' The L field has the same scaled handling as U, S and D, including the
                        ' same log format and the same revert on a refused change.
                        Case DT_Type.L
                            If MyMaxDifferent = 0 Then
                                If PLC.WX(Addr).L <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                                    PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（WX" & Addr & "）" & " 原值为:" & Format(PLC.WX(Addr).L / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                End If
                                PLC.WX(Addr).L = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                            Else
                                ' The divide-then-subtract order keeps the check in the units the
                                ' operator sees. The limit therefore means the same number of
                                ' displayed units regardless of DecimalPlaces: with DecimalPlaces
                                ' = 2 and a limit of 1, a step from 4.00 to 5.00 is allowed, even
                                ' though the stored number moves by 100.
                                If (Math.Abs((PLC.WX(Addr).L / (10 ^ Me.DecimalPlaces) - Convert.ToDouble(Me.Value))) <= Math.Abs(MyMaxDifferent)) Then
                                    If PLC.WX(Addr).L <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                                        PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（WX" & Addr & "）" & " 原值为:" & Format(PLC.WX(Addr).L / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                    End If
                                    PLC.WX(Addr).L = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                                Else
                                    Me.Value = CDec(PLC.WX(Addr).L / (10 ^ Me.DecimalPlaces))
                                End If
                            End If
                        ' F is unscaled. The control's Value is stored as it is, and DecimalPlaces
                        ' only affects the formatting in the log. With DecimalPlaces = 2, an entry
                        ' of 3.14 is stored as 3.14, not 314. A field moved between the scaled and
                        ' unscaled families would change its stored meaning by a factor of
                        ' 10^DecimalPlaces.
                        Case DT_Type.F
                            If MyMaxDifferent = 0 Then
                                ' The comparison is made directly between the field and the
                                ' control's Decimal Value, with no factor, because the field is
                                ' not scaled.
                                If PLC.WX(Addr).F <> Me.Value Then
                                    PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（WX" & Addr & "）" & " 原值为:" & Format(PLC.WX(Addr).F, Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                End If
                                PLC.WX(Addr).F = Me.Value
                            Else
                                ' The limit for F is measured in the same units as the stored
                                ' number. Example with F = 10.0 and MyMaxDifferent = 0.5: a new
                                ' Value of 10.4 is 0.4 away and accepted, while 10.8 is 0.8 away
                                ' and refused.
                                If (Math.Abs((PLC.WX(Addr).F - Me.Value)) <= Math.Abs(MyMaxDifferent)) Then
                                    If PLC.WX(Addr).F <> Me.Value Then
                                        PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（WX" & Addr & "）" & " 原值为:" & Format(PLC.WX(Addr).F, Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                    End If
                                    PLC.WX(Addr).F = Me.Value
                                Else
                                    ' Refused. F is converted to Decimal with CDec and put back
                                    ' into the control, which re-raises ValueChanged. That nested
                                    ' call sees a zero difference, so it writes the same number
                                    ' again without reverting.
                                    Me.Value = CDec(PLC.WX(Addr).F)
                                End If
                            End If
                        Case DT_Type.DF
                            If MyMaxDifferent = 0 Then
                                If PLC.WX(Addr).DF <> Me.Value Then
                                    PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（WX" & Addr & "）" & " 原值为:" & Format(PLC.WX(Addr).DF, Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                End If
                                PLC.WX(Addr).DF = Convert.ToDouble(Me.Value)
                            Else
                                ' Double subtraction for the limit. Example with stored 2.5 and
                                ' MyMaxDifferent = 1: a new Value of 3.4 is 0.9 away and accepted,
                                ' while 3.6 is 1.1 away and refused.
                                If (Math.Abs((PLC.WX(Addr).DF - Convert.ToDouble(Me.Value))) <= Math.Abs(MyMaxDifferent)) Then
                                    If PLC.WX(Addr).DF <> Me.Value Then
                                        PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（WX" & Addr & "）" & " 原值为:" & Format(PLC.WX(Addr).DF, Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                    End If
                                    PLC.WX(Addr).DF = Convert.ToDouble(Me.Value)
                                Else
                                    ' Refused. The stored DF goes back into the control through
                                    ' CDec. The stored number has to fit the control's Minimum to
                                    ' Maximum range, or the Value setter throws.
                                    Me.Value = CDec(PLC.WX(Addr).DF)
                                End If
                            End If
                        ' The ULng field uses the same scaling as U. With DecimalPlaces = 0 the
                        ' factor is 1, so an entry of 70000 is written as 70000.
                        Case DT_Type.ULng
                            If MyMaxDifferent = 0 Then
                                If PLC.WX(Addr).ULng <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                                    PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（WX" & Addr & "）" & " 原值为:" & Format(PLC.WX(Addr).ULng / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                End If
                                PLC.WX(Addr).ULng = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                            Else
                                ' Same display-unit limit as the other scaled fields; here the
                                ' stored ULng number is divided by 10^DecimalPlaces before the
                                ' difference is taken.
                                If (Math.Abs((PLC.WX(Addr).ULng / (10 ^ Me.DecimalPlaces) - Convert.ToDouble(Me.Value))) <= Math.Abs(MyMaxDifferent)) Then
                                    If PLC.WX(Addr).ULng <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                                        PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（WX" & Addr & "）" & " 原值为:" & Format(PLC.WX(Addr).ULng / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                    End If
                                    PLC.WX(Addr).ULng = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                                Else
                                    ' Refused. The ULng number is divided back into display units
                                    ' and restored into the control, which re-raises the event and
                                    ' then settles on the accept path.
                                    Me.Value = CDec(PLC.WX(Addr).ULng / (10 ^ Me.DecimalPlaces))
                                End If
                            End If
                        ' The Lng field repeats the scaled pattern. With DecimalPlaces = 2, -0.05
                        ' becomes -5, and a stored -5 shows as -0.05.
                        Case DT_Type.Lng
                            If MyMaxDifferent = 0 Then
                                If PLC.WX(Addr).Lng <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                                    PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（WX" & Addr & "）" & " 原值为:" & Format(PLC.WX(Addr).Lng / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                End If
                                PLC.WX(Addr).Lng = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                            Else
                                ' The Lng limit check follows the same steps as for the other
                                ' scaled fields: divide the stored number, subtract the new Value,
                                ' then compare the absolute difference with |MyMaxDifferent|.
                                If (Math.Abs((PLC.WX(Addr).Lng / (10 ^ Me.DecimalPlaces) - Convert.ToDouble(Me.Value))) <= Math.Abs(MyMaxDifferent)) Then
                                    If PLC.WX(Addr).Lng <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                                        PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（WX" & Addr & "）" & " 原值为:" & Format(PLC.WX(Addr).Lng / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                    End If
                                    PLC.WX(Addr).Lng = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                                Else
                                    ' Refused Lng change: the stored number is restored into the
                                    ' control in display units.
                                    Me.Value = CDec(PLC.WX(Addr).Lng / (10 ^ Me.DecimalPlaces))
                                End If
                            End If
                    End Select

                ' WY branch. It has the same eight field cases and the same scaling, limit and
                ' revert rules as WX, with PLC.WY as the target and WY as the prefix in the log
                ' text, so Addr 3 is logged as WY3.
                Case Data_Type.WY

                    ' The field is chosen by MyDtType exactly as for WX. An unlisted MyDtType
                    ' leaves PLC.WY untouched.
                    Select Case MyDtType
                        Case DT_Type.U
                            If MyMaxDifferent = 0 Then
                                ' The equality test uses floating-point arithmetic. A display
                                ' value such as 0.1 with DecimalPlaces = 1 scales to 0.1 × 10 = 1,
                                ' which matches a stored 1. Whether a value counts as changed
                                ' depends on that product being equal to the stored number, not
                                ' merely close to it.
                                If PLC.WY(Addr).U <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                                    PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（WY" & Addr & "）" & " 原值为:" & Format(PLC.WY(Addr).U / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                End If
                                ' Written whether or not the equality test above found a
                                ' difference.
                                PLC.WY(Addr).U = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                            Else
                                ' Limit check for WY, in display units. Example with DecimalPlaces
                                ' = 1, stored 40 (shown as 4.0) and MyMaxDifferent = 2: a new
                                ' Value of 5.5 is 1.5 away and accepted, while 6.5 is 2.5 away and
                                ' refused.
                                If (Math.Abs((PLC.WY(Addr).U / (10 ^ Me.DecimalPlaces) - Convert.ToDouble(Me.Value))) <= Math.Abs(MyMaxDifferent)) Then
                                    If PLC.WY(Addr).U <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                                        PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（WY" & Addr & "）" & " 原值为:" & Format(PLC.WY(Addr).U / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                    End If
                                    ' Accepted: the scaled number is written.
                                    PLC.WY(Addr).U = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                                Else
                                    ' Refused: the control returns to the stored number, here 4.0
                                    ' in the example above. No message is shown for WY; the only
                                    ' visible sign of the refusal is the restored number.
                                    Me.Value = CDec(PLC.WY(Addr).U / (10 ^ Me.DecimalPlaces))
                                End If
                            End If
                        ' The S field of the WY entry, with the same scaled handling as the U case
                        ' above.
                        Case DT_Type.S
                            If MyMaxDifferent = 0 Then
                                If PLC.WY(Addr).S <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                                    PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（WY" & Addr & "）" & " 原值为:" & Format(PLC.WY(Addr).S / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                End If
                                PLC.WY(Addr).S = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                            Else
                                If (Math.Abs((PLC.WY(Addr).S / (10 ^ Me.DecimalPlaces) - Convert.ToDouble(Me.Value))) <= Math.Abs(MyMaxDifferent)) Then
                                    If PLC.WY(Addr).S <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                                        PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（WY" & Addr & "）" & " 原值为:" & Format(PLC.WY(Addr).S / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                    End If
                                    PLC.WY(Addr).S = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                                Else
                                    Me.Value = CDec(PLC.WY(Addr).S / (10 ^ Me.DecimalPlaces))
                                End If
                            End If
                        ' The D field of the WY entry, with the same scaled handling.
                        Case DT_Type.D
                            If MyMaxDifferent = 0 Then
                                If PLC.WY(Addr).D <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                                    PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（WY" & Addr & "）" & " 原值为:" & Format(PLC.WY(Addr).D / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                End If
                                PLC.WY(Addr).D = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                            Else
                                If (Math.Abs((PLC.WY(Addr).D / (10 ^ Me.DecimalPlaces) - Convert.ToDouble(Me.Value))) <= Math.Abs(MyMaxDifferent)) Then
                                    If PLC.WY(Addr).D <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                                        PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（WY" & Addr & "）" & " 原值为:" & Format(PLC.WY(Addr).D / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                    End If
                                    PLC.WY(Addr).D = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                                Else
                                    Me.Value = CDec(PLC.WY(Addr).D / (10 ^ Me.DecimalPlaces))
                                End If
                            End If
                        ' The L field of the WY entry, with the same scaled handling.
                        Case DT_Type.L
                            If MyMaxDifferent = 0 Then
                                If PLC.WY(Addr).L <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                                    PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（WY" & Addr & "）" & " 原值为:" & Format(PLC.WY(Addr).L / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                End If
                                PLC.WY(Addr).L = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                            Else
                                If (Math.Abs((PLC.WY(Addr).L / (10 ^ Me.DecimalPlaces) - Convert.ToDouble(Me.Value))) <= Math.Abs(MyMaxDifferent)) Then
                                    If PLC.WY(Addr).L <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                                        PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（WY" & Addr & "）" & " 原值为:" & Format(PLC.WY(Addr).L / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                    End If
                                    PLC.WY(Addr).L = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                                Else
                                    Me.Value = CDec(PLC.WY(Addr).L / (10 ^ Me.DecimalPlaces))
                                End If
                            End If
                        ' Unscaled F for WY. DecimalPlaces changes only the Format output in the
                        ' log, not the stored number.
                        Case DT_Type.F
                            If MyMaxDifferent = 0 Then
                                ' The unscaled F is compared directly with the control's Value.
                                If PLC.WY(Addr).F <> Me.Value Then
                                    PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（WY" & Addr & "）" & " 原值为:" & Format(PLC.WY(Addr).F, Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                End If
                                ' Me.Value is written without conversion.
                                PLC.WY(Addr).F = Me.Value
                            Else
                                ' Limit compared in the field's own units, with no factor applied.
                                If (Math.Abs((PLC.WY(Addr).F - Me.Value)) <= Math.Abs(MyMaxDifferent)) Then
                                    If PLC.WY(Addr).F <> Me.Value Then
                                        PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（WY" & Addr & "）" & " 原值为:" & Format(PLC.WY(Addr).F, Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                    End If
                                    PLC.WY(Addr).F = Me.Value
                                Else
                                    ' Refused: F is restored through CDec, which re-raises
                                    ' ValueChanged once and then settles.
                                    Me.Value = CDec(PLC.WY(Addr).F)
                                End If
                            End If
                        Case DT_Type.DF
                            If MyMaxDifferent = 0 Then
                                If PLC.WY(Addr).DF <> Me.Value Then
                                    PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（WY" & Addr & "）" & " 原值为:" & Format(PLC.WY(Addr).DF, Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                End If
                                ' Written even when unchanged.
                                PLC.WY(Addr).DF = Convert.ToDouble(Me.Value)
                            Else
                                ' Double-based limit check. Example with stored 7.25 and
                                ' MyMaxDifferent = 0.5: a new Value of 7.70 is accepted, while
                                ' 7.80 is refused.
                                If (Math.Abs((PLC.WY(Addr).DF - Convert.ToDouble(Me.Value))) <= Math.Abs(MyMaxDifferent)) Then
                                    If PLC.WY(Addr).DF <> Me.Value Then
                                        PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（WY" & Addr & "）" & " 原值为:" & Format(PLC.WY(Addr).DF, Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                    End If
                                    PLC.WY(Addr).DF = Convert.ToDouble(Me.Value)
                                Else
                                    ' Refused: DF goes back into the control.
                                    Me.Value = CDec(PLC.WY(Addr).DF)
                                End If
                            End If
                        ' The ULng field of the WY entry, scaled by 10^DecimalPlaces.
                        Case DT_Type.ULng
                            If MyMaxDifferent = 0 Then
                                If PLC.WY(Addr).ULng <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                                    PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（WY" & Addr & "）" & " 原值为:" & Format(PLC.WY(Addr).ULng / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                End If
                                PLC.WY(Addr).ULng = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                            Else
                                ' Limit in display units, as for the other scaled fields.
                                If (Math.Abs((PLC.WY(Addr).ULng / (10 ^ Me.DecimalPlaces) - Convert.ToDouble(Me.Value))) <= Math.Abs(MyMaxDifferent)) Then
                                    If PLC.WY(Addr).ULng <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                                        PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（WY" & Addr & "）" & " 原值为:" & Format(PLC.WY(Addr).ULng / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                    End If
                                    PLC.WY(Addr).ULng = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                                Else
                                    ' Refused: the stored number is restored.
                                    Me.Value = CDec(PLC.WY(Addr).ULng / (10 ^ Me.DecimalPlaces))
                                End If
                            End If
                        ' The Lng field of the WY entry, scaled by 10^DecimalPlaces.
                        Case DT_Type.Lng
                            If MyMaxDifferent = 0 Then
                                If PLC.WY(Addr).Lng <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                                    PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（WY" & Addr & "）" & " 原值为:" & Format(PLC.WY(Addr).Lng / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                End If
                                PLC.WY(Addr).Lng = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                            Else
                                ' Limit in display units.
                                If (Math.Abs((PLC.WY(Addr).Lng / (10 ^ Me.DecimalPlaces) - Convert.ToDouble(Me.Value))) <= Math.Abs(MyMaxDifferent)) Then
                                    If PLC.WY(Addr).Lng <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                                        PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（WY" & Addr & "）" & " 原值为:" & Format(PLC.WY(Addr).Lng / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                    End If
                                    PLC.WY(Addr).Lng = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                                Else
                                    ' Refused: the stored number is restored.
                                    Me.Value = CDec(PLC.WY(Addr).Lng / (10 ^ Me.DecimalPlaces))
                                End If
                            End If
                    End Select

                ' WR branch. It has the same rules as WX and WY, targets PLC.WR, and uses WR plus
                ' Addr in the log text.
                Case Data_Type.WR

                    ' The field is chosen by MyDtType; an unlisted type leaves PLC.WR unchanged.
                    Select Case MyDtType
                        ' Scaled U field. With DecimalPlaces = 2, an entry of 0.07 becomes 0.07 ×
                        ' 100 = 7.
                        Case DT_Type.U
                            If MyMaxDifferent = 0 Then
                                If PLC.WR(Addr).U <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                                    PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（WR" & Addr & "）" & " 原值为:" & Format(PLC.WR(Addr).U / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                End If
                                PLC.WR(Addr).U = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                            Else
                                ' With MyMaxDifferent = 0.5, DecimalPlaces = 2 and stored 700
                                ' (shown as 7.00): a new Value of 7.45 is accepted, while 7.60 is
                                ' refused.
                                If (Math.Abs((PLC.WR(Addr).U / (10 ^ Me.DecimalPlaces) - Convert.ToDouble(Me.Value))) <= Math.Abs(MyMaxDifferent)) Then
                                    If PLC.WR(Addr).U <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                                        PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（WR" & Addr & "）" & " 原值为:" & Format(PLC.WR(Addr).U / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                    End If
                                    PLC.WR(Addr).U = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                                Else
                                    ' Refused: the control shows 7.00 again in the example above,
                                    ' and the nested ValueChanged call takes the accept path.
                                    Me.Value = CDec(PLC.WR(Addr).U / (10 ^ Me.DecimalPlaces))
                                End If
                            End If
                        ' The S field of the WR entry, scaled by 10^DecimalPlaces.
                        Case DT_Type.S
                            If MyMaxDifferent = 0 Then
                                If PLC.WR(Addr).S <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                                    PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（WR" & Addr & "）" & " 原值为:" & Format(PLC.WR(Addr).S / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                End If
                                PLC.WR(Addr).S = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                            Else
                                ' Limit check in display units, on the absolute difference.
                                If (Math.Abs((PLC.WR(Addr).S / (10 ^ Me.DecimalPlaces) - Convert.ToDouble(Me.Value))) <= Math.Abs(MyMaxDifferent)) Then
                                    If PLC.WR(Addr).S <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                                        PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（WR" & Addr & "）" & " 原值为:" & Format(PLC.WR(Addr).S / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                    End If
                                    PLC.WR(Addr).S = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                                Else
                                    ' Refused: the stored number is restored.
                                    Me.Value = CDec(PLC.WR(Addr).S / (10 ^ Me.DecimalPlaces))
                                End If
                            End If
                        ' The D field of the WR entry, scaled by 10^DecimalPlaces.
                        Case DT_Type.D
                            If MyMaxDifferent = 0 Then
                                If PLC.WR(Addr).D <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                                    PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（WR" & Addr & "）" & " 原值为:" & Format(PLC.WR(Addr).D / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                End If
                                PLC.WR(Addr).D = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                            Else
                                ' Limit check in display units.
                                If (Math.Abs((PLC.WR(Addr).D / (10 ^ Me.DecimalPlaces) - Convert.ToDouble(Me.Value))) <= Math.Abs(MyMaxDifferent)) Then
                                    If PLC.WR(Addr).D <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                                        PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（WR" & Addr & "）" & " 原值为:" & Format(PLC.WR(Addr).D / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                    End If
                                    PLC.WR(Addr).D = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                                Else
                                    ' Refused: the stored number is restored.
                                    Me.Value = CDec(PLC.WR(Addr).D / (10 ^ Me.DecimalPlaces))
                                End If
                            End If
                        ' The L field of the WR entry, scaled by 10^DecimalPlaces.
                        Case DT_Type.L
                            If MyMaxDifferent = 0 Then
                                If PLC.WR(Addr).L <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                                    PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（WR" & Addr & "）" & " 原值为:" & Format(PLC.WR(Addr).L / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                End If
                                PLC.WR(Addr).L = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                            Else
                                ' Limit check in display units.
                                If (Math.Abs((PLC.WR(Addr).L / (10 ^ Me.DecimalPlaces) - Convert.ToDouble(Me.Value))) <= Math.Abs(MyMaxDifferent)) Then
                                    If PLC.WR(Addr).L <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                                        PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（WR" & Addr & "）" & " 原值为:" & Format(PLC.WR(Addr).L / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                    End If
                                    PLC.WR(Addr).L = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                                Else
                                    ' Refused: the stored number is restored.
                                    Me.Value = CDec(PLC.WR(Addr).L / (10 ^ Me.DecimalPlaces))
                                End If
                            End If
                        ' Unscaled F for WR.
                        Case DT_Type.F
                            If MyMaxDifferent = 0 Then
                                ' The change test compares the field directly with Value.
                                If PLC.WR(Addr).F <> Me.Value Then
                                    PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（WR" & Addr & "）" & " 原值为:" & Format(PLC.WR(Addr).F, Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                End If
                                ' Me.Value is stored directly.
                                PLC.WR(Addr).F = Me.Value
                            Else
                                ' Limit compared in the field's own units.
                                If (Math.Abs((PLC.WR(Addr).F - Me.Value)) <= Math.Abs(MyMaxDifferent)) Then
                                    If PLC.WR(Addr).F <> Me.Value Then
                                        PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（WR" & Addr & "）" & " 原值为:" & Format(PLC.WR(Addr).F, Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                    End If
                                    PLC.WR(Addr).F = Me.Value
                                Else
                                    ' Refused: the field is restored through CDec.
                                    Me.Value = CDec(PLC.WR(Addr).F)
                                End If
                            End If
                        ' Unscaled DF for WR, converted to Double.
                        Case DT_Type.DF
                            If MyMaxDifferent = 0 Then
                                If PLC.WR(Addr).DF <> Me.Value Then
                                    PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（WR" & Addr & "）" & " 原值为:" & Format(PLC.WR(Addr).DF, Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                End If
                                ' Written even when unchanged.
                                PLC.WR(Addr).DF = Convert.ToDouble(Me.Value)
                            Else
                                ' Double-based limit check.
                                If (Math.Abs((PLC.WR(Addr).DF - Convert.ToDouble(Me.Value))) <= Math.Abs(MyMaxDifferent)) Then
                                    If PLC.WR(Addr).DF <> Me.Value Then
                                        PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（WR" & Addr & "）" & " 原值为:" & Format(PLC.WR(Addr).DF, Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                    End If
                                    PLC.WR(Addr).DF = Convert.ToDouble(Me.Value)
                                Else
                                    ' Refused: the stored number is restored.
                                    Me.Value = CDec(PLC.WR(Addr).DF)
                                End If
                            End If
                        ' The ULng field of the WR entry, scaled by 10^DecimalPlaces.
                        Case DT_Type.ULng
                            If MyMaxDifferent = 0 Then
                                If PLC.WR(Addr).ULng <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                                    PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（WR" & Addr & "）" & " 原值为:" & Format(PLC.WR(Addr).ULng / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                End If
                                PLC.WR(Addr).ULng = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                            Else
                                ' Limit check in display units.
                                If (Math.Abs((PLC.WR(Addr).ULng / (10 ^ Me.DecimalPlaces) - Convert.ToDouble(Me.Value))) <= Math.Abs(MyMaxDifferent)) Then
                                    If PLC.WR(Addr).ULng <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                                        PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（WR" & Addr & "）" & " 原值为:" & Format(PLC.WR(Addr).ULng / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                    End If
                                    PLC.WR(Addr).ULng = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                                Else
                                    ' Refused: the stored number is restored.
                                    Me.Value = CDec(PLC.WR(Addr).ULng / (10 ^ Me.DecimalPlaces))
                                End If
                            End If
                        ' The Lng field of the WR entry, scaled by 10^DecimalPlaces.
                        Case DT_Type.Lng
                            If MyMaxDifferent = 0 Then
                                If PLC.WR(Addr).Lng <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                                    PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（WR" & Addr & "）" & " 原值为:" & Format(PLC.WR(Addr).Lng / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                End If
                                PLC.WR(Addr).Lng = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                            Else
                                ' Limit check in display units.
                                If (Math.Abs((PLC.WR(Addr).Lng / (10 ^ Me.DecimalPlaces) - Convert.ToDouble(Me.Value))) <= Math.Abs(MyMaxDifferent)) Then
                                    If PLC.WR(Addr).Lng <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                                        PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（WR" & Addr & "）" & " 原值为:" & Format(PLC.WR(Addr).Lng / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                    End If
                                    PLC.WR(Addr).Lng = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                                Else
                                    ' Refused: the stored number is restored.
                                    Me.Value = CDec(PLC.WR(Addr).Lng / (10 ^ Me.DecimalPlaces))
                                End If
                            End If
                    End Select

                ' WHR branch. It has the same rules as the other word areas, targets PLC.WHR, and
                ' uses WHR plus Addr in the log, for example WHR40.
                Case Data_Type.WHR

                    ' The field is chosen by MyDtType; an unlisted type changes nothing.
                    Select Case MyDtType
                        ' Scaled U field. With DecimalPlaces = 3, an entry of 2.5 becomes 2500,
                        ' and a stored 2500 is shown again as 2.500.
                        Case DT_Type.U
                            If MyMaxDifferent = 0 Then
                                If PLC.WHR(Addr).U <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                                    PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（WHR" & Addr & "）" & " 原值为:" & Format(PLC.WHR(Addr).U / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                End If
                                PLC.WHR(Addr).U = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                            Else
                                ' Example with DecimalPlaces = 3, stored 2500 and MyMaxDifferent =
                                ' 0.1: a new Value of 2.575 is 0.075 away and accepted, while
                                ' 2.650 is 0.15 away and refused.
                                If (Math.Abs((PLC.WHR(Addr).U / (10 ^ Me.DecimalPlaces) - Convert.ToDouble(Me.Value))) <= Math.Abs(MyMaxDifferent)) Then
                                    If PLC.WHR(Addr).U <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                                        PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（WHR" & Addr & "）" & " 原值为:" & Format(PLC.WHR(Addr).U / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                    End If
                                    PLC.WHR(Addr).U = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                                Else
                                    ' Refused: 2500 / 1000 = 2.5 goes back into the control.
                                    Me.Value = CDec(PLC.WHR(Addr).U / (10 ^ Me.DecimalPlaces))
                                End If
                            End If
                        ' The S field of the WHR entry, scaled by 10^DecimalPlaces.
                        Case DT_Type.S
                            If MyMaxDifferent = 0 Then
                                If PLC.WHR(Addr).S <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                                    PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（WHR" & Addr & "）" & " 原值为:" & Format(PLC.WHR(Addr).S / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                End If
                                PLC.WHR(Addr).S = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                            Else
                                ' Limit check in display units.
                                If (Math.Abs((PLC.WHR(Addr).S / (10 ^ Me.DecimalPlaces) - Convert.ToDouble(Me.Value))) <= Math.Abs(MyMaxDifferent)) Then
                                    If PLC.WHR(Addr).S <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                                        PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（WHR" & Addr & "）" & " 原值为:" & Format(PLC.WHR(Addr).S / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                    End If
                                    PLC.WHR(Addr).S = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                                Else
                                    ' Refused: the stored number is restored.
                                    Me.Value = CDec(PLC.WHR(Addr).S / (10 ^ Me.DecimalPlaces))
                                End If
                            End If
                        ' The D field of the WHR entry, scaled by 10^DecimalPlaces.
                        Case DT_Type.D
                            If MyMaxDifferent = 0 Then
                                If PLC.WHR(Addr).D <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                                    PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（WHR" & Addr & "）" & " 原值为:" & Format(PLC.WHR(Addr).D / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                End If
                                PLC.WHR(Addr).D = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                            Else
                                ' Limit check in display units.
                                If (Math.Abs((PLC.WHR(Addr).D / (10 ^ Me.DecimalPlaces) - Convert.ToDouble(Me.Value))) <= Math.Abs(MyMaxDifferent)) Then
                                    If PLC.WHR(Addr).D <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                                        PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（WHR" & Addr & "）" & " 原值为:" & Format(PLC.WHR(Addr).D / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                    End If
                                    PLC.WHR(Addr).D = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                                Else
                                    ' Refused: the stored number is restored.
                                    Me.Value = CDec(PLC.WHR(Addr).D / (10 ^ Me.DecimalPlaces))
                                End If
                            End If
                        ' The L field of the WHR entry, scaled by 10^DecimalPlaces.
                        Case DT_Type.L
                            If MyMaxDifferent = 0 Then
                                If PLC.WHR(Addr).L <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                                    PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（WHR" & Addr & "）" & " 原值为:" & Format(PLC.WHR(Addr).L / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                End If
                                PLC.WHR(Addr).L = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                            Else
                                ' Limit check in display units.
                                If (Math.Abs((PLC.WHR(Addr).L / (10 ^ Me.DecimalPlaces) - Convert.ToDouble(Me.Value))) <= Math.Abs(MyMaxDifferent)) Then
                                    If PLC.WHR(Addr).L <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                                        PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（WHR" & Addr & "）" & " 原值为:" & Format(PLC.WHR(Addr).L / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                    End If
                                    PLC.WHR(Addr).L = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                                Else
                                    ' Refused: the stored number is restored.
                                    Me.Value = CDec(PLC.WHR(Addr).L / (10 ^ Me.DecimalPlaces))
                                End If
                            End If
                        ' Unscaled F for WHR.
                        Case DT_Type.F
                            If MyMaxDifferent = 0 Then
                                ' The field is compared directly with Value.
                                If PLC.WHR(Addr).F <> Me.Value Then
                                    PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（WHR" & Addr & "）" & " 原值为:" & Format(PLC.WHR(Addr).F, Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                End If
                                ' Me.Value is stored directly.
                                PLC.WHR(Addr).F = Me.Value
                            Else
                                ' Limit compared without any factor.
                                If (Math.Abs((PLC.WHR(Addr).F - Me.Value)) <= Math.Abs(MyMaxDifferent)) Then
                                    If PLC.WHR(Addr).F <> Me.Value Then
                                        PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（WHR" & Addr & "）" & " 原值为:" & Format(PLC.WHR(Addr).F, Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                    End If
                                    PLC.WHR(Addr).F = Me.Value
                                Else
                                    ' Refused: the field is restored through CDec.
                                    Me.Value = CDec(PLC.WHR(Addr).F)
                                End If
                            End If
                        ' Unscaled DF for WHR, converted to Double.
                        Case DT_Type.DF
                            If MyMaxDifferent = 0 Then
                                If PLC.WHR(Addr).DF <> Me.Value Then
                                    PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（WHR" & Addr & "）" & " 原值为:" & Format(PLC.WHR(Addr).DF, Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                End If
                                ' Written even when unchanged.
                                PLC.WHR(Addr).DF = Convert.ToDouble(Me.Value)
                            Else
                                ' Double-based limit check.
                                If (Math.Abs((PLC.WHR(Addr).DF - Convert.ToDouble(Me.Value))) <= Math.Abs(MyMaxDifferent)) Then
                                    If PLC.WHR(Addr).DF <> Me.Value Then
                                        PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（WHR" & Addr & "）" & " 原值为:" & Format(PLC.WHR(Addr).DF, Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                    End If
                                    PLC.WHR(Addr).DF = Convert.ToDouble(Me.Value)
                                Else
                                    ' Refused: the stored number is restored.
                                    Me.Value = CDec(PLC.WHR(Addr).DF)
                                End If
                            End If
                        ' The ULng field of the WHR entry, scaled by 10^DecimalPlaces.
                        Case DT_Type.ULng
                            If MyMaxDifferent = 0 Then
                                If PLC.WHR(Addr).ULng <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                                    PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（WHR" & Addr & "）" & " 原值为:" & Format(PLC.WHR(Addr).ULng / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                End If
                                PLC.WHR(Addr).ULng = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                            Else
                                ' Limit check in display units.
                                If (Math.Abs((PLC.WHR(Addr).ULng / (10 ^ Me.DecimalPlaces) - Convert.ToDouble(Me.Value))) <= Math.Abs(MyMaxDifferent)) Then
                                    If PLC.WHR(Addr).ULng <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                                        PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（WHR" & Addr & "）" & " 原值为:" & Format(PLC.WHR(Addr).ULng / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                    End If
                                    PLC.WHR(Addr).ULng = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                                Else
                                    ' Refused: the stored number is restored.
                                    Me.Value = CDec(PLC.WHR(Addr).ULng / (10 ^ Me.DecimalPlaces))
                                End If
                            End If
                        ' The Lng field of the WHR entry, scaled by 10^DecimalPlaces.
                        Case DT_Type.Lng
                            If MyMaxDifferent = 0 Then
                                If PLC.WHR(Addr).Lng <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                                    PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（WHR" & Addr & "）" & " 原值为:" & Format(PLC.WHR(Addr).Lng / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                End If
                                PLC.WHR(Addr).Lng = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                            Else
                                ' Limit check in display units.
                                If (Math.Abs((PLC.WHR(Addr).Lng / (10 ^ Me.DecimalPlaces) - Convert.ToDouble(Me.Value))) <= Math.Abs(MyMaxDifferent)) Then
                                    If PLC.WHR(Addr).Lng <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                                        PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（WHR" & Addr & "）" & " 原值为:" & Format(PLC.WHR(Addr).Lng / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                    End If
                                    PLC.WHR(Addr).Lng = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                                Else
                                    ' Refused: the stored number is restored.
                                    Me.Value = CDec(PLC.WHR(Addr).Lng / (10 ^ Me.DecimalPlaces))
                                End If
                            End If
                    End Select


                ' WS branch. It has the same rules as the other word areas, targets PLC.WS, and
                ' uses WS plus Addr in the log.
                Case Data_Type.WS
                    ' The field is chosen by MyDtType; an unlisted type changes nothing.
                    Select Case MyDtType
                        ' Scaled U field. With DecimalPlaces = 1, an entry of 12.3 becomes 123.
                        Case DT_Type.U
                            If MyMaxDifferent = 0 Then
                                If PLC.WS(Addr).U <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                                    PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（WS" & Addr & "）" & " 原值为:" & Format(PLC.WS(Addr).U / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                End If
                                PLC.WS(Addr).U = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                            Else
                                ' The boundary is inclusive. With DecimalPlaces = 1, stored 100
                                ' (10.0) and MyMaxDifferent = 2: a new Value of 12.0 is exactly
                                ' 2.0 away and accepted, while 12.1 is refused.
                                If (Math.Abs((PLC.WS(Addr).U / (10 ^ Me.DecimalPlaces) - Convert.ToDouble(Me.Value))) <= Math.Abs(MyMaxDifferent)) Then
                                    If PLC.WS(Addr).U <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                                        PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（WS" & Addr & "）" & " 原值为:" & Format(PLC.WS(Addr).U / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                    End If
                                    PLC.WS(Addr).U = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                                Else
                                    ' Refused: 10.0 is shown again in the example above.
                                    Me.Value = CDec(PLC.WS(Addr).U / (10 ^ Me.DecimalPlaces))
                                End If
                            End If
                        ' The S field of the WS entry, scaled by 10^DecimalPlaces.
                        Case DT_Type.S
                            If MyMaxDifferent = 0 Then
                                If PLC.WS(Addr).S <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                                    PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（WS" & Addr & "）" & " 原值为:" & Format(PLC.WS(Addr).S / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                End If
                                PLC.WS(Addr).S = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                            Else
                                ' Limit check in display units.
                                If (Math.Abs((PLC.WS(Addr).S / (10 ^ Me.DecimalPlaces) - Convert.ToDouble(Me.Value))) <= Math.Abs(MyMaxDifferent)) Then
                                    If PLC.WS(Addr).S <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                                        PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（WS" & Addr & "）" & " 原值为:" & Format(PLC.WS(Addr).S / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                    End If
                                    PLC.WS(Addr).S = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                                Else
                                    ' Refused: the stored number is restored.
                                    Me.Value = CDec(PLC.WS(Addr).S / (10 ^ Me.DecimalPlaces))
                                End If
                            End If
                        ' The D field of the WS entry, scaled by 10^DecimalPlaces.
                        Case DT_Type.D
                            If MyMaxDifferent = 0 Then
                                If PLC.WS(Addr).D <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                                    PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（WS" & Addr & "）" & " 原值为:" & Format(PLC.WS(Addr).D / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                End If
                                PLC.WS(Addr).D = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                            Else
                                ' Limit check in display units.
                                If (Math.Abs((PLC.WS(Addr).D / (10 ^ Me.DecimalPlaces) - Convert.ToDouble(Me.Value))) <= Math.Abs(MyMaxDifferent)) Then
                                    If PLC.WS(Addr).D <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                                        PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（WS" & Addr & "）" & " 原值为:" & Format(PLC.WS(Addr).D / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                    End If
                                    PLC.WS(Addr).D = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                                Else
                                    ' Refused: the stored number is restored.
                                    Me.Value = CDec(PLC.WS(Addr).D / (10 ^ Me.DecimalPlaces))
                                End If
                            End If
                        ' The L field of the WS entry, scaled by 10^DecimalPlaces.
                        Case DT_Type.L
                            If MyMaxDifferent = 0 Then
                                If PLC.WS(Addr).L <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                                    PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（WS" & Addr & "）" & " 原值为:" & Format(PLC.WS(Addr).L / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                End If
                                PLC.WS(Addr).L = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                            Else
                                ' Limit check in display units.
                                If (Math.Abs((PLC.WS(Addr).L / (10 ^ Me.DecimalPlaces) - Convert.ToDouble(Me.Value))) <= Math.Abs(MyMaxDifferent)) Then
                                    If PLC.WS(Addr).L <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                                        PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（WS" & Addr & "）" & " 原值为:" & Format(PLC.WS(Addr).L / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                    End If
                                    PLC.WS(Addr).L = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                                Else
                                    ' Refused: the stored number is restored.
                                    Me.Value = CDec(PLC.WS(Addr).L / (10 ^ Me.DecimalPlaces))
                                End If
                            End If
                        ' Unscaled F for WS.
                        Case DT_Type.F
                            If MyMaxDifferent = 0 Then
                                ' The field is compared directly with Value.
                                If PLC.WS(Addr).F <> Me.Value Then
                                    PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（WS" & Addr & "）" & " 原值为:" & Format(PLC.WS(Addr).F, Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                End If
                                ' Me.Value is stored directly.
                                PLC.WS(Addr).F = Me.Value
                            Else
                                ' Limit compared in the field's own units.
                                If (Math.Abs((PLC.WS(Addr).F - Me.Value)) <= Math.Abs(MyMaxDifferent)) Then
                                    If PLC.WS(Addr).F <> Me.Value Then
                                        PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（WS" & Addr & "）" & " 原值为:" & Format(PLC.WS(Addr).F, Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                    End If
                                    PLC.WS(Addr).F = Me.Value
                                Else
                                    ' Refused: the field is restored through CDec.
                                    Me.Value = CDec(PLC.WS(Addr).F)
                                End If
                            End If
                        ' Unscaled DF for WS, converted to Double.
                        Case DT_Type.DF
                            If MyMaxDifferent = 0 Then
                                If PLC.WS(Addr).DF <> Me.Value Then
                                    PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（WS" & Addr & "）" & " 原值为:" & Format(PLC.WS(Addr).DF, Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                End If
                                ' Written even when unchanged.
                                PLC.WS(Addr).DF = Convert.ToDouble(Me.Value)
                            Else
                                ' Double-based limit check.
                                If (Math.Abs((PLC.WS(Addr).DF - Convert.ToDouble(Me.Value))) <= Math.Abs(MyMaxDifferent)) Then
                                    If PLC.WS(Addr).DF <> Me.Value Then
                                        PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（WS" & Addr & "）" & " 原值为:" & Format(PLC.WS(Addr).DF, Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                    End If
                                    PLC.WS(Addr).DF = Convert.ToDouble(Me.Value)
                                Else
                                    ' Refused: the stored number is restored.
                                    Me.Value = CDec(PLC.WS(Addr).DF)
                                End If
                            End If
                        ' The ULng field of the WS entry, scaled by 10^DecimalPlaces.
                        Case DT_Type.ULng
                            If MyMaxDifferent = 0 Then
                                If PLC.WS(Addr).ULng <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                                    PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（WS" & Addr & "）" & " 原值为:" & Format(PLC.WS(Addr).ULng / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                End If
                                PLC.WS(Addr).ULng = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                            Else
                                ' Limit check in display units.
                                If (Math.Abs((PLC.WS(Addr).ULng / (10 ^ Me.DecimalPlaces) - Convert.ToDouble(Me.Value))) <= Math.Abs(MyMaxDifferent)) Then
                                    If PLC.WS(Addr).ULng <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                                        PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（WS" & Addr & "）" & " 原值为:" & Format(PLC.WS(Addr).ULng / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                    End If
                                    PLC.WS(Addr).ULng = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                                Else
                                    ' Refused: the stored number is restored.
                                    Me.Value = CDec(PLC.WS(Addr).ULng / (10 ^ Me.DecimalPlaces))
                                End If
                            End If
                        ' The Lng field of the WS entry, scaled by 10^DecimalPlaces.
                        Case DT_Type.Lng
                            If MyMaxDifferent = 0 Then
                                If PLC.WS(Addr).Lng <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                                    PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（WS" & Addr & "）" & " 原值为:" & Format(PLC.WS(Addr).Lng / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                End If
                                PLC.WS(Addr).Lng = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                            Else
                                ' Limit check in display units.
                                If (Math.Abs((PLC.WS(Addr).Lng / (10 ^ Me.DecimalPlaces) - Convert.ToDouble(Me.Value))) <= Math.Abs(MyMaxDifferent)) Then
                                    If PLC.WS(Addr).Lng <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                                        PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（WS" & Addr & "）" & " 原值为:" & Format(PLC.WS(Addr).Lng / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                    End If
                                    PLC.WS(Addr).Lng = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                                Else
                                    ' Refused: the stored number is restored.
                                    Me.Value = CDec(PLC.WS(Addr).Lng / (10 ^ Me.DecimalPlaces))
                                End If
                            End If
                    End Select

                ' WL branch. It has the same rules as the other word areas, targets PLC.WL, and
                ' uses WL plus Addr in the log.
                Case Data_Type.WL
                    ' The field is chosen by MyDtType; an unlisted type changes nothing.
                    Select Case MyDtType
                        ' Scaled U field, multiplied by 10^DecimalPlaces before storing.
                        Case DT_Type.U
                            If MyMaxDifferent = 0 Then
                                If PLC.WL(Addr).U <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                                    PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（WL" & Addr & "）" & " 原值为:" & Format(PLC.WL(Addr).U / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                End If
                                PLC.WL(Addr).U = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                            Else
                                ' Limit check in display units.
                                If (Math.Abs((PLC.WL(Addr).U / (10 ^ Me.DecimalPlaces) - Convert.ToDouble(Me.Value))) <= Math.Abs(MyMaxDifferent)) Then
                                    If PLC.WL(Addr).U <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                                        PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（WL" & Addr & "）" & " 原值为:" & Format(PLC.WL(Addr).U / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                    End If
                                    PLC.WL(Addr).U = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                                Else
                                    ' Refused: the stored number is restored.
                                    Me.Value = CDec(PLC.WL(Addr).U / (10 ^ Me.DecimalPlaces))
                                End If
                            End If
                        ' The S field of the WL entry, scaled by 10^DecimalPlaces.
                        Case DT_Type.S
                            If MyMaxDifferent = 0 Then
                                If PLC.WL(Addr).S <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                                    PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（WL" & Addr & "）" & " 原值为:" & Format(PLC.WL(Addr).S / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                End If
                                PLC.WL(Addr).S = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                            Else
                                ' Limit check in display units.
                                If (Math.Abs((PLC.WL(Addr).S / (10 ^ Me.DecimalPlaces) - Convert.ToDouble(Me.Value))) <= Math.Abs(MyMaxDifferent)) Then
                                    If PLC.WL(Addr).S <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                                        PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（WL" & Addr & "）" & " 原值为:" & Format(PLC.WL(Addr).S / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                    End If
                                    PLC.WL(Addr).S = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                                Else
                                    ' Refused: the stored number is restored.
                                    Me.Value = CDec(PLC.WL(Addr).S / (10 ^ Me.DecimalPlaces))
                                End If
                            End If
                        ' The D field of the WL entry, scaled by 10^DecimalPlaces.
                        Case DT_Type.D
                            If MyMaxDifferent = 0 Then
                                If PLC.WL(Addr).D <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                                    PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（WL" & Addr & "）" & " 原值为:" & Format(PLC.WL(Addr).D / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                End If
                                PLC.WL(Addr).D = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                            Else
                                ' Limit check in display units.
                                If (Math.Abs((PLC.WL(Addr).D / (10 ^ Me.DecimalPlaces) - Convert.ToDouble(Me.Value))) <= Math.Abs(MyMaxDifferent)) Then
                                    If PLC.WL(Addr).D <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                                        PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（WL" & Addr & "）" & " 原值为:" & Format(PLC.WL(Addr).D / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                    End If
                                    PLC.WL(Addr).D = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                                Else
                                    ' Refused: the stored number is restored.
                                    Me.Value = CDec(PLC.WL(Addr).D / (10 ^ Me.DecimalPlaces))
                                End If
                            End If
                        ' The L field of the WL entry, scaled by 10^DecimalPlaces.
                        Case DT_Type.L
                            If MyMaxDifferent = 0 Then
                                If PLC.WL(Addr).L <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                                    PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（WL" & Addr & "）" & " 原值为:" & Format(PLC.WL(Addr).L / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                End If
                                PLC.WL(Addr).L = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                            Else
                                ' Limit check in display units.
                                If (Math.Abs((PLC.WL(Addr).L / (10 ^ Me.DecimalPlaces) - Convert.ToDouble(Me.Value))) <= Math.Abs(MyMaxDifferent)) Then
                                    If PLC.WL(Addr).L <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                                        PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（WL" & Addr & "）" & " 原值为:" & Format(PLC.WL(Addr).L / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                    End If
                                    PLC.WL(Addr).L = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                                Else
                                    ' Refused: the stored number is restored.
                                    Me.Value = CDec(PLC.WL(Addr).L / (10 ^ Me.DecimalPlaces))
                                End If
                            End If
                        ' Unscaled F for WL.
                        Case DT_Type.F
                            If MyMaxDifferent = 0 Then
                                ' The field is compared directly with Value.
                                If PLC.WL(Addr).F <> Me.Value Then
                                    PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（WL" & Addr & "）" & " 原值为:" & Format(PLC.WL(Addr).F, Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                End If
                                ' Me.Value is stored directly.
                                PLC.WL(Addr).F = Me.Value
                            Else
                                ' Limit compared in the field's own units.
                                If (Math.Abs((PLC.WL(Addr).F - Me.Value)) <= Math.Abs(MyMaxDifferent)) Then
                                    If PLC.WL(Addr).F <> Me.Value Then
                                        PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（WL" & Addr & "）" & " 原值为:" & Format(PLC.WL(Addr).F, Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                    End If
                                    PLC.WL(Addr).F = Me.Value
                                Else
                                    ' Refused: the field is restored through CDec.
                                    Me.Value = CDec(PLC.WL(Addr).F)
                                End If
                            End If
                        ' Unscaled DF for WL, converted to Double.
                        Case DT_Type.DF
                            If MyMaxDifferent = 0 Then
                                If PLC.WL(Addr).DF <> Me.Value Then
                                    PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（WL" & Addr & "）" & " 原值为:" & Format(PLC.WL(Addr).DF, Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                End If
                                ' Written even when unchanged.
                                PLC.WL(Addr).DF = Convert.ToDouble(Me.Value)
                            Else
                                ' Double-based limit check.
                                If (Math.Abs((PLC.WL(Addr).DF - Convert.ToDouble(Me.Value))) <= Math.Abs(MyMaxDifferent)) Then
                                    If PLC.WL(Addr).DF <> Me.Value Then
                                        PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（WL" & Addr & "）" & " 原值为:" & Format(PLC.WL(Addr).DF, Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                    End If
                                    PLC.WL(Addr).DF = Convert.ToDouble(Me.Value)
                                Else
                                    ' Refused: the stored number is restored.
                                    Me.Value = CDec(PLC.WL(Addr).DF)
                                End If
                            End If
                        ' The ULng field of the WL entry, scaled by 10^DecimalPlaces.
                        Case DT_Type.ULng
                            If MyMaxDifferent = 0 Then
                                If PLC.WL(Addr).ULng <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                                    PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（WL" & Addr & "）" & " 原值为:" & Format(PLC.WL(Addr).ULng / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                End If
                                PLC.WL(Addr).ULng = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                            Else
                                ' Limit check in display units.
                                If (Math.Abs((PLC.WL(Addr).ULng / (10 ^ Me.DecimalPlaces) - Convert.ToDouble(Me.Value))) <= Math.Abs(MyMaxDifferent)) Then
                                    If PLC.WL(Addr).ULng <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                                        PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（WL" & Addr & "）" & " 原值为:" & Format(PLC.WL(Addr).ULng / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                    End If
                                    PLC.WL(Addr).ULng = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                                Else
                                    ' Refused: the stored number is restored.
                                    Me.Value = CDec(PLC.WL(Addr).ULng / (10 ^ Me.DecimalPlaces))
                                End If
                            End If
                        ' The Lng field of the WL entry, scaled by 10^DecimalPlaces.
                        Case DT_Type.Lng
                            If MyMaxDifferent = 0 Then
                                If PLC.WL(Addr).Lng <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                                    PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（WL" & Addr & "）" & " 原值为:" & Format(PLC.WL(Addr).Lng / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                End If
                                PLC.WL(Addr).Lng = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                            Else
                                ' Limit check in display units.
                                If (Math.Abs((PLC.WL(Addr).Lng / (10 ^ Me.DecimalPlaces) - Convert.ToDouble(Me.Value))) <= Math.Abs(MyMaxDifferent)) Then
                                    If PLC.WL(Addr).Lng <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                                        PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（WL" & Addr & "）" & " 原值为:" & Format(PLC.WL(Addr).Lng / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                    End If
                                    PLC.WL(Addr).Lng = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                                Else
                                    ' Refused: the stored number is restored.
                                    Me.Value = CDec(PLC.WL(Addr).Lng / (10 ^ Me.DecimalPlaces))
                                End If
                            End If
                    End Select

                ' DT branch. It follows the word-area pattern on PLC.DT with the DT prefix in the
                ' log. It differs in one respect: every refused change in the DT cases also shows
                ' a message box after restoring the stored number.
                Case Data_Type.DT

                    ' The field is chosen by MyDtType; an unlisted type changes nothing and shows
                    ' no message.
                    Select Case MyDtType
                        ' Scaled U field, multiplied by 10^DecimalPlaces before storing.
                        Case DT_Type.U
                            If MyMaxDifferent = 0 Then
                                If PLC.DT(Addr).U <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                                    PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（DT" & Addr & "）" & " 原值为:" & Format(PLC.DT(Addr).U / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                End If
                                PLC.DT(Addr).U = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                            Else
                                ' Limit check in display units.
                                If (Math.Abs((PLC.DT(Addr).U / (10 ^ Me.DecimalPlaces) - Convert.ToDouble(Me.Value))) <= Math.Abs(MyMaxDifferent)) Then
                                    If PLC.DT(Addr).U <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                                        PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（DT" & Addr & "）" & " 原值为:" & Format(PLC.DT(Addr).U / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                    End If
                                    PLC.DT(Addr).U = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                                Else
                                    ' The revert comes before the message box. The re-raised
                                    ' ValueChanged therefore runs and settles while the control
                                    ' already shows the stored number, and only then does the
                                    ' modal box appear.
                                    Me.Value = CDec(PLC.DT(Addr).U / (10 ^ Me.DecimalPlaces))
                                    ' Modal MsgBox reporting that the entry was over the limit.
                                    ' The handler waits here until the operator closes it; the PLC
                                    ' has not been written.
                                    MsgBox("输入的数据超限")
                                End If
                            End If
                        ' The S field of the DT entry, scaled by 10^DecimalPlaces.
                        Case DT_Type.S
                            If MyMaxDifferent = 0 Then
                                If PLC.DT(Addr).S <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                                    PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（DT" & Addr & "）" & " 原值为:" & Format(PLC.DT(Addr).S / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                End If
                                PLC.DT(Addr).S = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                            Else
                                If (Math.Abs((PLC.DT(Addr).S / (10 ^ Me.DecimalPlaces) - Convert.ToDouble(Me.Value))) <= Math.Abs(MyMaxDifferent)) Then
                                    If PLC.DT(Addr).S <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                                        PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（DT" & Addr & "）" & " 原值为:" & Format(PLC.DT(Addr).S / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                    End If
                                    PLC.DT(Addr).S = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                                Else
                                    ' Refused: the stored number is restored first.
                                    Me.Value = CDec(PLC.DT(Addr).S / (10 ^ Me.DecimalPlaces))
                                    ' Then the over-limit message is shown.
                                    MsgBox("输入的数据超限")
                                End If
                            End If
                        ' The D field of the DT entry, scaled by 10^DecimalPlaces.
                        Case DT_Type.D
                            If MyMaxDifferent = 0 Then
                                If PLC.DT(Addr).D <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                                    PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（DT" & Addr & "）" & " 原值为:" & Format(PLC.DT(Addr).D / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                End If
                                PLC.DT(Addr).D = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                            Else
                                If (Math.Abs((PLC.DT(Addr).D / (10 ^ Me.DecimalPlaces) - Convert.ToDouble(Me.Value))) <= Math.Abs(MyMaxDifferent)) Then
                                    If PLC.DT(Addr).D <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                                        PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（DT" & Addr & "）" & " 原值为:" & Format(PLC.DT(Addr).D / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                    End If
                                    PLC.DT(Addr).D = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                                Else
                                    ' Refused: the stored number is restored first.
                                    Me.Value = CDec(PLC.DT(Addr).D / (10 ^ Me.DecimalPlaces))
                                    ' Then the over-limit message is shown.
                                    MsgBox("输入的数据超限")
                                End If
                            End If
                        ' The L field of the DT entry, scaled by 10^DecimalPlaces.
                        Case DT_Type.L
                            If MyMaxDifferent = 0 Then
                                If PLC.DT(Addr).L <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                                    PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（DT" & Addr & "）" & " 原值为:" & Format(PLC.DT(Addr).L / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                End If
                                PLC.DT(Addr).L = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                            Else
                                If (Math.Abs((PLC.DT(Addr).L / (10 ^ Me.DecimalPlaces) - Convert.ToDouble(Me.Value))) <= Math.Abs(MyMaxDifferent)) Then
                                    If PLC.DT(Addr).L <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                                        PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（DT" & Addr & "）" & " 原值为:" & Format(PLC.DT(Addr).L / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                    End If
                                    PLC.DT(Addr).L = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                                Else
                                    ' Refused: the stored number is restored first.
                                    Me.Value = CDec(PLC.DT(Addr).L / (10 ^ Me.DecimalPlaces))
                                    ' Then the over-limit message is shown.
                                    MsgBox("输入的数据超限")
                                End If
                            End If
                        ' Unscaled F for DT.
                        Case DT_Type.F
                            If MyMaxDifferent = 0 Then
                                If PLC.DT(Addr).F <> Me.Value Then
                                    PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（DT" & Addr & "）" & " 原值为:" & Format(PLC.DT(Addr).F, Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                End If
                                PLC.DT(Addr).F = Me.Value
                            Else
                                If (Math.Abs((PLC.DT(Addr).F - Me.Value)) <= Math.Abs(MyMaxDifferent)) Then
                                    If PLC.DT(Addr).F <> Me.Value Then
                                        PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（DT" & Addr & "）" & " 原值为:" & Format(PLC.DT(Addr).F, Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                    End If
                                    PLC.DT(Addr).F = Me.Value
                                Else
                                    ' Refused: F is restored through CDec.
                                    Me.Value = CDec(PLC.DT(Addr).F)
                                    ' Then the over-limit message is shown.
                                    MsgBox("输入的数据超限")
                                End If
                            End If
                        ' Unscaled DF for DT, converted to Double.
                        Case DT_Type.DF
                            If MyMaxDifferent = 0 Then
                                If PLC.DT(Addr).DF <> Me.Value Then
                                    PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（DT" & Addr & "）" & " 原值为:" & Format(PLC.DT(Addr).DF, Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                End If
                                PLC.DT(Addr).DF = Convert.ToDouble(Me.Value)
                            Else
                                If (Math.Abs((PLC.DT(Addr).DF - Convert.ToDouble(Me.Value))) <= Math.Abs(MyMaxDifferent)) Then
                                    If PLC.DT(Addr).DF <> Me.Value Then
                                        PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（DT" & Addr & "）" & " 原值为:" & Format(PLC.DT(Addr).DF, Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                    End If
                                    PLC.DT(Addr).DF = Convert.ToDouble(Me.Value)
                                Else
                                    ' Refused: DF is restored.
                                    Me.Value = CDec(PLC.DT(Addr).DF)
                                    ' Then the over-limit message is shown.
                                    MsgBox("输入的数据超限")
                                End If
                            End If
                        ' The ULng field of the DT entry, scaled by 10^DecimalPlaces.
                        Case DT_Type.ULng
                            If MyMaxDifferent = 0 Then
                                If PLC.DT(Addr).ULng <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                                    PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（DT" & Addr & "）" & " 原值为:" & Format(PLC.DT(Addr).ULng / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                End If
                                PLC.DT(Addr).ULng = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                            Else
                                If (Math.Abs((PLC.DT(Addr).ULng / (10 ^ Me.DecimalPlaces) - Convert.ToDouble(Me.Value))) <= Math.Abs(MyMaxDifferent)) Then
                                    If PLC.DT(Addr).ULng <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                                        PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（DT" & Addr & "）" & " 原值为:" & Format(PLC.DT(Addr).ULng / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                    End If
                                    PLC.DT(Addr).ULng = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                                Else
                                    ' Refused: the stored number is restored first.
                                    Me.Value = CDec(PLC.DT(Addr).ULng / (10 ^ Me.DecimalPlaces))
                                    ' Then the over-limit message is shown.
                                    MsgBox("输入的数据超限")
                                End If
                            End If
                        ' The Lng field of the DT entry, scaled by 10^DecimalPlaces.
                        Case DT_Type.Lng
                            If MyMaxDifferent = 0 Then
                                If PLC.DT(Addr).Lng <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                                    PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（DT" & Addr & "）" & " 原值为:" & Format(PLC.DT(Addr).Lng / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                End If
                                PLC.DT(Addr).Lng = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                            Else
                                If (Math.Abs((PLC.DT(Addr).Lng / (10 ^ Me.DecimalPlaces) - Convert.ToDouble(Me.Value))) <= Math.Abs(MyMaxDifferent)) Then
                                    If PLC.DT(Addr).Lng <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                                        PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（DT" & Addr & "）" & " 原值为:" & Format(PLC.DT(Addr).Lng / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                    End If
                                    PLC.DT(Addr).Lng = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                                Else
                                    ' Refused: the stored number is restored first.
                                    Me.Value = CDec(PLC.DT(Addr).Lng / (10 ^ Me.DecimalPlaces))
                                    ' Then the over-limit message is shown.
                                    MsgBox("输入的数据超限")
                                End If
                            End If
                    End Select

                ' LW branch. It has the same silent-revert rules as WX, targets PLC.LW, and uses
                ' LW plus Addr in the log.
                Case Data_Type.LW

                    ' The field is chosen by MyDtType; an unlisted type changes nothing.
                    Select Case MyDtType
                        ' Scaled U field, multiplied by 10^DecimalPlaces before storing.
                        Case DT_Type.U
                            If MyMaxDifferent = 0 Then
                                If PLC.LW(Addr).U <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                                    PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（LW" & Addr & "）" & " 原值为:" & Format(PLC.LW(Addr).U / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                End If
                                PLC.LW(Addr).U = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                            Else
                                ' Limit check in display units.
                                If (Math.Abs((PLC.LW(Addr).U / (10 ^ Me.DecimalPlaces) - Convert.ToDouble(Me.Value))) <= Math.Abs(MyMaxDifferent)) Then
                                    If PLC.LW(Addr).U <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                                        PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（LW" & Addr & "）" & " 原值为:" & Format(PLC.LW(Addr).U / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                    End If
                                    PLC.LW(Addr).U = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                                Else
                                    ' Refused: the stored number is restored.
                                    Me.Value = CDec(PLC.LW(Addr).U / (10 ^ Me.DecimalPlaces))
                                End If
                            End If
                        ' The S field of the LW entry, scaled by 10^DecimalPlaces.
                        Case DT_Type.S
                            If MyMaxDifferent = 0 Then
                                If PLC.LW(Addr).S <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                                    PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（LW" & Addr & "）" & " 原值为:" & Format(PLC.LW(Addr).S / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                End If
                                PLC.LW(Addr).S = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                            Else
                                If (Math.Abs((PLC.LW(Addr).S / (10 ^ Me.DecimalPlaces) - Convert.ToDouble(Me.Value))) <= Math.Abs(MyMaxDifferent)) Then
                                    If PLC.LW(Addr).S <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                                        PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（LW" & Addr & "）" & " 原值为:" & Format(PLC.LW(Addr).S / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                    End If
                                    PLC.LW(Addr).S = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                                Else
                                    Me.Value = CDec(PLC.LW(Addr).S / (10 ^ Me.DecimalPlaces))
                                End If
                            End If
                        ' The D field of the LW entry, scaled by 10^DecimalPlaces.
                        Case DT_Type.D
                            If MyMaxDifferent = 0 Then
                                If PLC.LW(Addr).D <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                                    PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（LW" & Addr & "）" & " 原值为:" & Format(PLC.LW(Addr).D / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                End If
                                PLC.LW(Addr).D = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                            Else
                                If (Math.Abs((PLC.LW(Addr).D / (10 ^ Me.DecimalPlaces) - Convert.ToDouble(Me.Value))) <= Math.Abs(MyMaxDifferent)) Then
                                    If PLC.LW(Addr).D <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                                        PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（LW" & Addr & "）" & " 原值为:" & Format(PLC.LW(Addr).D / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                    End If
                                    PLC.LW(Addr).D = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                                Else
                                    Me.Value = CDec(PLC.LW(Addr).D / (10 ^ Me.DecimalPlaces))
                                End If
                            End If
                        ' The L field of the LW entry, scaled by 10^DecimalPlaces.
                        Case DT_Type.L
                            If MyMaxDifferent = 0 Then
                                If PLC.LW(Addr).L <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                                    PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（LW" & Addr & "）" & " 原值为:" & Format(PLC.LW(Addr).L / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                End If
                                PLC.LW(Addr).L = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                            Else
                                If (Math.Abs((PLC.LW(Addr).L / (10 ^ Me.DecimalPlaces) - Convert.ToDouble(Me.Value))) <= Math.Abs(MyMaxDifferent)) Then
                                    If PLC.LW(Addr).L <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                                        PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（LW" & Addr & "）" & " 原值为:" & Format(PLC.LW(Addr).L / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                    End If
                                    PLC.LW(Addr).L = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                                Else
                                    Me.Value = CDec(PLC.LW(Addr).L / (10 ^ Me.DecimalPlaces))
                                End If
                            End If
                        ' Unscaled F for LW.
                        Case DT_Type.F
                            If MyMaxDifferent = 0 Then
                                ' The field is compared directly with Value.
                                If PLC.LW(Addr).F <> Me.Value Then
                                    PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（LW" & Addr & "）" & " 原值为:" & Format(PLC.LW(Addr).F, Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                End If
                                ' Me.Value is stored directly.
                                PLC.LW(Addr).F = Me.Value
                            Else
                                ' Limit compared in the field's own units.
                                If (Math.Abs((PLC.LW(Addr).F - Me.Value)) <= Math.Abs(MyMaxDifferent)) Then
                                    If PLC.LW(Addr).F <> Me.Value Then
                                        PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（LW" & Addr & "）" & " 原值为:" & Format(PLC.LW(Addr).F, Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                    End If
                                    PLC.LW(Addr).F = Me.Value
                                Else
                                    ' Refused: the field is restored through CDec.
                                    Me.Value = CDec(PLC.LW(Addr).F)
                                End If
                            End If
                        ' Unscaled DF for LW, converted to Double.
                        Case DT_Type.DF
                            If MyMaxDifferent = 0 Then
                                If PLC.LW(Addr).DF <> Me.Value Then
                                    PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（LW" & Addr & "）" & " 原值为:" & Format(PLC.LW(Addr).DF, Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                End If
                                ' Written even when unchanged.
                                PLC.LW(Addr).DF = Convert.ToDouble(Me.Value)
                            Else
                                ' Double-based limit check.
                                If (Math.Abs((PLC.LW(Addr).DF - Convert.ToDouble(Me.Value))) <= Math.Abs(MyMaxDifferent)) Then
                                    If PLC.LW(Addr).DF <> Me.Value Then
                                        PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（LW" & Addr & "）" & " 原值为:" & Format(PLC.LW(Addr).DF, Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                    End If
                                    PLC.LW(Addr).DF = Convert.ToDouble(Me.Value)
                                Else
                                    ' Refused: the stored number is restored.
                                    Me.Value = CDec(PLC.LW(Addr).DF)
                                End If
                            End If
                        ' The ULng field of the LW entry, scaled by 10^DecimalPlaces.
                        Case DT_Type.ULng
                            If MyMaxDifferent = 0 Then
                                If PLC.LW(Addr).ULng <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                                    PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（LW" & Addr & "）" & " 原值为:" & Format(PLC.LW(Addr).ULng / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                End If
                                PLC.LW(Addr).ULng = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                            Else
                                ' Limit check in display units.
                                If (Math.Abs((PLC.LW(Addr).ULng / (10 ^ Me.DecimalPlaces) - Convert.ToDouble(Me.Value))) <= Math.Abs(MyMaxDifferent)) Then
                                    If PLC.LW(Addr).ULng <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                                        PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（LW" & Addr & "）" & " 原值为:" & Format(PLC.LW(Addr).ULng / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                    End If
                                    PLC.LW(Addr).ULng = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                                Else
                                    ' Refused: the stored number is restored.
                                    Me.Value = CDec(PLC.LW(Addr).ULng / (10 ^ Me.DecimalPlaces))
                                End If
                            End If
                        ' The Lng field of the LW entry, scaled by 10^DecimalPlaces.
                        Case DT_Type.Lng
                            If MyMaxDifferent = 0 Then
                                If PLC.LW(Addr).Lng <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                                    PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（LW" & Addr & "）" & " 原值为:" & Format(PLC.LW(Addr).Lng / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                End If
                                PLC.LW(Addr).Lng = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                            Else
                                ' Limit check in display units.
                                If (Math.Abs((PLC.LW(Addr).Lng / (10 ^ Me.DecimalPlaces) - Convert.ToDouble(Me.Value))) <= Math.Abs(MyMaxDifferent)) Then
                                    If PLC.LW(Addr).Lng <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                                        PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（LW" & Addr & "）" & " 原值为:" & Format(PLC.LW(Addr).Lng / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                                    End If
                                    PLC.LW(Addr).Lng = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                                Else
                                    ' Refused: the stored number is restored.
                                    Me.Value = CDec(PLC.LW(Addr).Lng / (10 ^ Me.DecimalPlaces))
                                End If
                            End If
                    End Select

                ' T_SV branch. It writes the SV member of PLC.T(Addr) directly, without consulting
                ' MyDtType, and uses the same 10^DecimalPlaces scaling as the word fields. The log
                ' prefix is T plus Addr.
                Case Data_Type.T_SV

                    ' Zero means no limit, as in the word areas.
                    If MyMaxDifferent = 0 Then
                        ' The change test is made in stored units. With DecimalPlaces = 1 and SV =
                        ' 50, a new Value of 5.0 gives 50, so nothing is logged.
                        If PLC.T(Addr).SV <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                            ' The log is built before the write so that the old SV can still be
                            ' read.
                            PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（T" & Addr & "）" & " 原值为:" & Format(PLC.T(Addr).SV / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                        End If
                        ' SV is written even when unchanged.
                        PLC.T(Addr).SV = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                    Else
                        ' Example with DecimalPlaces = 1, SV = 50 and MyMaxDifferent = 3: a new
                        ' Value of 7.5 is 2.5 away and accepted, while 9.0 is 4.0 away and
                        ' refused.
                        If (Math.Abs((PLC.T(Addr).SV / (10 ^ Me.DecimalPlaces) - Convert.ToDouble(Me.Value))) <= Math.Abs(MyMaxDifferent)) Then
                            ' Logged only when the scaled number differs.
                            If PLC.T(Addr).SV <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                                PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（T" & Addr & "）" & " 原值为:" & Format(PLC.T(Addr).SV / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                            End If
                            ' Accepted: the scaled number is stored in SV.
                            PLC.T(Addr).SV = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                        Else
                            ' Refused: SV is restored in display units, 5.0 in the example above.
                            Me.Value = CDec(PLC.T(Addr).SV / (10 ^ Me.DecimalPlaces))
                        End If
                    End If

                ' T_SV1 branch. It has the same handling as T_SV but targets SV1. Its log prefix
                ' is also T plus Addr, so the SV and SV1 lines of one entry differ only in LogName
                ' and ShowText.
                Case Data_Type.T_SV1

                    ' Zero means no limit.
                    If MyMaxDifferent = 0 Then
                        ' Compared in stored units after scaling.
                        If PLC.T(Addr).SV1 <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                            PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（T" & Addr & "）" & " 原值为:" & Format(PLC.T(Addr).SV1 / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                        End If
                        PLC.T(Addr).SV1 = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                    Else
                        ' Limit check in display units.
                        If (Math.Abs((PLC.T(Addr).SV1 / (10 ^ Me.DecimalPlaces) - Convert.ToDouble(Me.Value))) <= Math.Abs(MyMaxDifferent)) Then
                            If PLC.T(Addr).SV1 <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                                PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（T" & Addr & "）" & " 原值为:" & Format(PLC.T(Addr).SV1 / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                            End If
                            PLC.T(Addr).SV1 = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                        Else
                            ' Refused: SV1 is restored in display units.
                            Me.Value = CDec(PLC.T(Addr).SV1 / (10 ^ Me.DecimalPlaces))
                        End If
                    End If

                ' T_EV branch. It has the same scaled handling, targets EV, and also logs with the
                ' prefix T.
                Case Data_Type.T_EV

                    ' Zero means no limit.
                    If MyMaxDifferent = 0 Then
                        If PLC.T(Addr).EV <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                            PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（T" & Addr & "）" & " 原值为:" & Format(PLC.T(Addr).EV / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                        End If
                        PLC.T(Addr).EV = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                    Else
                        ' Limit check in display units.
                        If (Math.Abs((PLC.T(Addr).EV / (10 ^ Me.DecimalPlaces) - Convert.ToDouble(Me.Value))) <= Math.Abs(MyMaxDifferent)) Then
                            If PLC.T(Addr).EV <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                                PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（T" & Addr & "）" & " 原值为:" & Format(PLC.T(Addr).EV / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                            End If
                            PLC.T(Addr).EV = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                        Else
                            ' Refused: EV is restored in display units.
                            Me.Value = CDec(PLC.T(Addr).EV / (10 ^ Me.DecimalPlaces))
                        End If
                    End If

                ' C_SV branch. It has the same scaled handling on the SV member of PLC.C(Addr),
                ' with prefix C plus Addr in the log.
                Case Data_Type.C_SV

                    ' Zero means no limit.
                    If MyMaxDifferent = 0 Then
                        If PLC.C(Addr).SV <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                            PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（C" & Addr & "）" & " 原值为:" & Format(PLC.C(Addr).SV / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                        End If
                        PLC.C(Addr).SV = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                    Else
                        ' Limit check in display units.
                        If (Math.Abs((PLC.C(Addr).SV / (10 ^ Me.DecimalPlaces) - Convert.ToDouble(Me.Value))) <= Math.Abs(MyMaxDifferent)) Then
                            If PLC.C(Addr).SV <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                                PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（C" & Addr & "）" & " 原值为:" & Format(PLC.C(Addr).SV / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                            End If
                            PLC.C(Addr).SV = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                        Else
                            ' Refused: SV is restored in display units.
                            Me.Value = CDec(PLC.C(Addr).SV / (10 ^ Me.DecimalPlaces))
                        End If
                    End If

                ' C_EV branch. It has the same scaled handling on EV, also logged with prefix C.
                Case Data_Type.C_EV

                    ' Zero means no limit.
                    If MyMaxDifferent = 0 Then
                        If PLC.C(Addr).EV <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                            PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（C" & Addr & "）" & " 原值为:" & Format(PLC.C(Addr).EV / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                        End If
                        PLC.C(Addr).EV = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                    Else
                        ' Limit check in display units.
                        If (Math.Abs((PLC.C(Addr).EV / (10 ^ Me.DecimalPlaces) - Convert.ToDouble(Me.Value))) <= Math.Abs(MyMaxDifferent)) Then
                            If PLC.C(Addr).EV <> Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces) Then
                                PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（C" & Addr & "）" & " 原值为:" & Format(PLC.C(Addr).EV / (10 ^ Me.DecimalPlaces), Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                            End If
                            PLC.C(Addr).EV = Convert.ToDouble(Me.Value) * (10 ^ Me.DecimalPlaces)
                        Else
                            ' Refused: EV is restored in display units.
                            Me.Value = CDec(PLC.C(Addr).EV / (10 ^ Me.DecimalPlaces))
                        End If
                    End If

                ' Max branch. The number is kept as a Double in PLC.SaveBase rather than in a
                ' register array. It is unscaled, so DecimalPlaces only shapes the log text. The
                ' log prefix is the lowercase text max plus Addr.
                Case Data_Type.Max
                    ' The offset is 323164 + Addr × 8, with one 8-byte Double per address so
                    ' neighbouring entries do not overlap: Addr 0 reads at 323164 and Addr 5 at
                    ' 323204. This local named Value hides the inherited Value property inside the
                    ' Case, which is why the control is reached only as Me.Value here. Each Case
                    ' block is its own scope, so the Min branch can declare the same name.
                    Dim Value As Double = PLC.SaveBase.ReadDouble(323164 + Addr * 8)
                    ' Zero means no limit.
                    If MyMaxDifferent = 0 Then
                        ' Both sides are Doubles, so the test needs no conversion of the stored
                        ' number.
                        If Value <> Convert.ToDouble(Me.Value) Then
                            ' The logged old value is the number read above, before the write.
                            PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（max" & Addr & "）" & " 原值为:" & Format(Value, Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                        End If
                        ' Written back at the same offset it was read from, so the read and the
                        ' write have to use the same base and stride.
                        PLC.SaveBase.Write(323164 + Addr * 8, Convert.ToDouble(Me.Value))
                    Else
                        ' Limit in plain units. Example with a stored 100.0 and MyMaxDifferent =
                        ' 10: a new Value of 108 is accepted, while 115 is refused.
                        If (Math.Abs(Value - Convert.ToDouble(Me.Value)) <= Math.Abs(MyMaxDifferent)) Then
                            ' Logged only on a real change.
                            If Value <> Convert.ToDouble(Me.Value) Then
                                PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（max" & Addr & "）" & " 原值为:" & Format(Value, Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                            End If
                            ' Accepted: the Double is written back to SaveBase.
                            PLC.SaveBase.Write(323164 + Addr * 8, Convert.ToDouble(Me.Value))
                        Else
                            ' Refused: the local Value read from SaveBase, converted with CDec,
                            ' goes back into the control and re-raises the event once.
                            Me.Value = CDec(Value)
                        End If
                    End If
                ' Min branch. It mirrors Max but uses base 847444 and the log prefix min.
                Case Data_Type.Min
                    ' The offset is 847444 + Addr × 8, with the same 8-byte stride as Max: Addr 0
                    ' reads at 847444 and Addr 5 at 847484. The local Value again hides the
                    ' control's Value property.
                    Dim Value As Double = PLC.SaveBase.ReadDouble(847444 + Addr * 8)
                    ' Zero means no limit.
                    If MyMaxDifferent = 0 Then
                        ' Both sides are Doubles.
                        If Value <> Convert.ToDouble(Me.Value) Then
                            PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（min" & Addr & "）" & " 原值为:" & Format(Value, Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                        End If
                        ' Written back at the same offset it was read from.
                        PLC.SaveBase.Write(847444 + Addr * 8, Convert.ToDouble(Me.Value))
                    Else
                        ' Limit in plain units, with no DecimalPlaces factor.
                        If (Math.Abs(Value - Convert.ToDouble(Me.Value)) <= Math.Abs(MyMaxDifferent)) Then
                            If Value <> Convert.ToDouble(Me.Value) Then
                                PLC.AddLog(PLC.LoginName & "修改变量及名称为" & LogName & "的变量, " & ShowText & "（min" & Addr & "）" & " 原值为:" & Format(Value, Me.DecimalPlaces) & " 现值为:" & Format(Convert.ToDouble(Me.Value), Me.DecimalPlaces), PLC.ProgramNum)
                            End If
                            ' Accepted: the Double is written.
                            PLC.SaveBase.Write(847444 + Addr * 8, Convert.ToDouble(Me.Value))
                        Else
                            ' Refused: the stored Min number is put back into the control.
                            Me.Value = CDec(Value)
                        End If
                    End If
            End Select
        End If


    End Sub
End Class
