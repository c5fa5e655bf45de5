Imports System.Reflection

''' <summary>The PLC-bound controls, driven as the operator drives them; results read back from the PLC areas and Io_db.</summary>
Public Class ControlsTests
    ''' <summary>
    ''' Each test builds a PLC-bound control in code, sets its properties as the designer would,
    ''' drives it through Raise or its public Read, UpButton, DownButton or RemarksUpdate methods,
    ''' and asserts on the PLC word or bit, IO_db remark or log entry that results. Dialogs that a
    ''' control opens are handled by Answer, which is registered before the action that opens them;
    ''' Press clicks a dialog's buttons by text or name. The constructor runs for every test: it
    ''' starts the program and sets the user to 厂商 in Man mode. This undoes the 操作员 user that
    ''' RefusalsAndLimits leaves behind.
    ''' </summary>
    Public Sub New()
        Program.Start()
        PLC.SetUser(_User.厂商, UserChageMode.Man, "test")
    End Sub

    ''' <summary>Calls a control's protected On... method, as Windows does for a mouse action.</summary>
    Private Shared Sub Raise(c As Control, Handler As String, Optional Button As MouseButtons = MouseButtons.Left, Optional X As Integer = 0)
        ' OnClick and any handler whose name starts with OnSel get EventArgs.Empty. Every other
        ' handler gets a single-click MouseEventArgs at (X, 5) with the given button, so X:=43
        ' places the press 43 pixels from the control's left edge. Only non-public instance
        ' methods are searched.
        c.GetType.GetMethod(Handler, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(c, {If(Handler = "OnClick" OrElse Handler.StartsWith("OnSel"), EventArgs.Empty, New MouseEventArgs(Button, 1, X, 5, 0))})
    End Sub

    ''' <summary>Presses a dialog's buttons by their text or name.</summary>
    Private Shared Sub Press(f As Control, ParamArray Keys As String())
        For Each k In Keys
            ' First throws if no button has that text or name, so a misspelt key fails the test
            ' instead of being skipped. Keys are clicked in the order given.
            Buttons(f).First(Function(b) b.Text = k OrElse b.Name = k).PerformClick()
        Next
    End Sub
    Private Shared Function Buttons(c As Control) As IEnumerable(Of Button)
        ' Recurses through every nested container, so buttons inside panels are found; the
        ' children of a Button are not searched.
        Return c.Controls.Cast(Of Control).SelectMany(Function(x) If(TypeOf x Is Button, {DirectCast(x, Button)}, Buttons(x)))
    End Function

    Private Shared Function Logged(Type As Log_db.LogType, Text As String) As Boolean
        ' Searches a window from one minute before now to one minute after, so an entry logged by
        ' the action just taken is found.
        Return PLC.LogDb.Find(Type, Now.AddMinutes(-1), Now.AddMinutes(1), Text).Count > 0
    End Function

    <Fact>
    Public Sub LampClickTogglesItsBitAndMiddleClickEditsItsRemark()
        Dim Lamp As New PLCLamp1 With {.Name = "LampT", .Type = Bit_Type.R, .Addr = 30.05}
        ' Cleared first so that the first left click must set the bit, whatever earlier tests left
        ' there.
        PLC.R(30.05) = False
        Raise(Lamp, "OnMouseClick")
        Assert.True(PLC.R(30.05))
        Assert.True(Logged(Log_db.LogType.PLC, "LampT"))
        Raise(Lamp, "OnMouseClick")
        Assert.False(PLC.R(30.05))
        ' Only the left button toggles: the editors' middle and right clicks do not.
        Raise(Lamp, "OnMouseClick", MouseButtons.Middle)
        Assert.False(PLC.R(30.05))
        ' The right click goes to a PLCLamp, not the PLCLamp1, so both lamp classes are checked
        ' for ignoring a non-left button.
        Raise(New PLCLamp With {.Type = Bit_Type.R, .Addr = 30.05}, "OnMouseClick", MouseButtons.Right)
        Assert.False(PLC.R(30.05))
        ' Registered before the middle press so that the remarks dialog opened by OnMouseDown is
        ' filled in and accepted with OK; the remark is then read back from IO_db.
        Answer(Function(f) TypeOf f Is RemarksEditForm, Sub(f)
                                                            With CType(f, RemarksEditForm)
                                                                .Remarks = "夹紧" : .Explain = "夹紧气缸" : .DialogResult = DialogResult.OK
                                                            End With
                                                        End Sub)
        Raise(Lamp, "OnMouseDown", MouseButtons.Middle)
        Assert.Equal("夹紧", PLC.IO_db.Remarks(Bit_Type.R, 30.05))
        ' A lamp on a timer's SV1 bit shows that bit.
        Dim Timer As New PLCLamp With {.Type = Bit_Type.TS1, .Addr = 12.03}
        Dim Timer1 As New PLCLamp1 With {.Type = Bit_Type.TS1, .Addr = 12.03, .OnShowText = "SV1"}
        ' The bit is set only around the two Read calls and cleared before the asserts, so they
        ' check what Read captured, not the live bit.
        PLC.T_SV1_Bit(12.03) = True
        Timer.Read()
        Timer1.Read()
        PLC.T_SV1_Bit(12.03) = False
        Assert.True(Timer.Checked)
        Assert.Equal("SV1", Timer1.Text)
    End Sub

    <Fact>
    Public Sub DataControlsStoreAFirstRemarkInTheirLanguageAndTheirOwnRow()
        Dim Label As New PLCLabelData With {.Type = Data_Type.DT, .Addr = 570}
        ' The language is restored in Finally so that a failed assertion cannot leave later tests
        ' running in English.
        Try
            MainForm.ChooseLanguage(Language.LanguageEnum.英文)
            Label.RemarksUpdate("Speed", "Dispense speed")
            Assert.Equal({"Speed", "Dispense speed"}, {PLC.IO_db.Remarks(Bit_Type.DT, 570), PLC.IO_db.Explain(Data_Type.DT, 570)})
        Finally
            MainForm.ChooseLanguage(Language.LanguageEnum.中文)
        End Try
        ' A fresh address, so the Chinese pair is checked in its own row and not against the
        ' English one stored at 570.
        Label.Addr = 571
        Label.RemarksUpdate("速度", "点胶速度")
        Assert.Equal({"速度", "点胶速度"}, {PLC.IO_db.Remarks(Bit_Type.DT, 571), PLC.IO_db.Explain(Data_Type.DT, 571)})
        ' A counter's set value keeps its remark apart from the timer of the same number.
        PLC.IO_db.Update(Bit_Type.T, 17, "计时", "")
        Dim Bar As New PLCDoubleTrackBar With {.Type = Data_Type.C_SV, .Addr = 17}
        Bar.RemarksUpdate("计数", "")
        Assert.Equal({"计时", "计数"}, {PLC.IO_db.Remarks(Bit_Type.T, 17), PLC.IO_db.Remarks(Bit_Type.CT, 17)})
    End Sub

    <Fact>
    Public Sub NumericInputWritesTheKeypadEntryScaledByItsDecimals()
        ' Set up in the order the designer writes it (BKForm's inputs).
        Dim Box As New PLCNumInput With {.Addr = 60, .DecimalPlaces = 2, .DTType = DT_Type.S, .MaxNum = 3, .Name = "NumT", .Type = Data_Type.DT}
        ' The entry 2.5 with DecimalPlaces 2 is stored as 2.5 × 100 = 250 in the signed word DT
        ' 60; it stays within MaxNum 3.
        Answer(Function(f) TypeOf f Is KeyPads.NumKeyPad, Sub(f) Press(f, "2", ".", "5", "OK"))
        Raise(Box, "OnMouseDown")
        Assert.Equal(250S, PLC.DT(60).S)
        Assert.True(Logged(Log_db.LogType.Program0, "NumT"))
    End Sub

    <Fact>
    Public Sub SpinInputWritesItsWordByItsArrows()
        Dim Spin As New PLCNumInput1 With {.Type = Data_Type.T_SV, .Addr = 40, .DecimalPlaces = 1, .Maximum = 10, .Increment = 0.5D}
        ' With one decimal place, SV 90 reads as 9.0. One UpButton adds the 0.5 Increment to give
        ' 9.5, which is written back as 95.
        PLC.T(40).SV = 90
        Spin.Read()
        Spin.UpButton()
        Assert.Equal(95US, PLC.T(40).SV)
    End Sub

    <Fact>
    Public Sub BitButtonSetsResetsOrTogglesItsBitAndJogsItsAxisWhileHeld()
        Dim Hold As New PLCButton With {.Name = "HoldT", .WType = Bit_Type.R, .WAddr = 31.01}
        ' The default SetType is momentary: the bit is set on mouse down and reset on mouse up.
        Raise(Hold, "OnMouseDown")
        Assert.True(PLC.R(31.01))
        Raise(Hold, "OnMouseUp")
        Assert.False(PLC.R(31.01))
        ' With 切换开关 each press flips the bit: down then up leaves it set, and the next down clears
        ' it.
        Dim Switch As New PLCButton With {.Name = "SwitchT", .WType = Bit_Type.R, .WAddr = 31.02, .SetType = _SetType.切换开关}
        Raise(Switch, "OnMouseDown")
        Raise(Switch, "OnMouseUp")
        Assert.True(PLC.R(31.02))
        Raise(Switch, "OnMouseDown")
        Assert.False(PLC.R(31.02))
        Dim Axis = XTControler.Card.Axis(0)
        Dim Jog As New PLCButton With {.Name = "JogT", .WType = Bit_Type.Axis_JOG_P, .WAddr = 0}
        Dim Start = Axis.Position
        ' SpinUntil polls for up to 3 s until the jog flag is on and the position has moved past
        ' where it started.
        Raise(Jog, "OnMouseDown")
        Try
            Assert.True(Threading.SpinWait.SpinUntil(Function() Axis.JOG_P AndAlso Axis.Position > Start, 3000))
        Finally
            ' The release is in Finally so that a failed wait does not leave the axis jogging.
            Raise(Jog, "OnMouseUp")
        End Try
        ' After release, waits for the jog flag to drop and the axis to stop being busy, then
        ' checks over 100 ms that the position holds still.
        Assert.True(Threading.SpinWait.SpinUntil(Function() Not Axis.JOG_P AndAlso Not Axis.Busy(True), 3000))
        Start = Axis.Position(True)
        Threading.Thread.Sleep(100)
        Assert.Equal(Start, Axis.Position(True))
    End Sub

    <Fact>
    Public Sub MultimodeButtonWritesItsConstantStepsAndRepeatsWhileHeld()
        ' 写入常数 writes Data1 as it is, so the word becomes 42.
        Dim Btn As New PLCMultimodeButton With {.Addr = 63, .SetType = _MulitiSetType.写入常数, .Data1 = 42}
        Raise(Btn, "OnClick")
        Assert.Equal(42US, PLC.DT(63).U)
        ' One decimal place: the register holds ten times the value.
        Btn.DecimalPlaces = 1
        Raise(Btn, "OnClick")
        Assert.Equal(420US, PLC.DT(63).U)
        Btn.DecimalPlaces = 0
        PLC.DT(63).U = 95
        Btn.SetType = _MulitiSetType.递加
        Btn.Data1 = 10
        ' Read picks up the new word before stepping, so the click gives 95 + 10 = 100.
        Btn.Read()
        Raise(Btn, "OnClick")
        Assert.Equal(100US, PLC.DT(63).U)
        PLC.DT(63).U = 50
        Btn.SetType = _MulitiSetType.按住时递减
        Btn.Read()
        Raise(Btn, "OnMouseDown")
        Dim Until = Now.AddSeconds(2.5) ' a step at once, then after Lag + Speed = 2 s
        ' DoEvents pumps messages on this thread so that the button's repeat can run while the
        ' loop waits.
        While Now < Until : Application.DoEvents() : End While
        Raise(Btn, "OnMouseUp")
        ' 50 − 10 on the press, then − 10 after 2 s, gives 30 before the release at 2.5 s.
        Assert.Equal(30US, PLC.DT(63).U)
    End Sub

    <Fact>
    Public Sub ComboWritesItsIndexAndTrackBarWritesTwoWords()
        Dim Combo As New PLCComboBox With {.Name = "ComboT", .Addr = 64}
        Combo.Items.AddRange({"A", "B", "C"})
        Combo.SelectedIndex = 2
        ' SelectedIndex set in code does not commit a selection, so the committed handler is
        ' raised by hand; index 2 is written to the word.
        Raise(Combo, "OnSelectionChangeCommitted")
        Assert.Equal(2US, PLC.DT(64).U)
        Dim Bar As New PLCDoubleTrackBar With {.Type = Data_Type.DT, .Addr = 65}
        ' A click at x 43 followed by a drag from 195 to 157 must leave the two thumbs at 20 and
        ' 80, which are written to DT 65 and DT 66.
        Raise(Bar, "OnMouseDown", X:=43)
        Raise(Bar, "OnMouseUp")
        Raise(Bar, "OnMouseDown", X:=195)
        Raise(Bar, "OnMouseMove", X:=157)
        Raise(Bar, "OnMouseUp")
        Assert.Equal({20S, 80S}, {PLC.DT(65).S, PLC.DT(66).S})
    End Sub

    <Fact>
    Public Sub StringKeypadTypesTextIntoAStrTextBox()
        Dim Box As New StrTextBox With {.Text = "old"}
        ' Buttons are pressed by name. The result "ab1" replaces "old" rather than being appended
        ' to it.
        Answer(Function(f) TypeOf f Is StrKeyPad, Sub(f) Press(f, "Button_A", "Button_B", "Button1", "OK"))
        Raise(Box, "OnClick")
        Assert.Equal("ab1", Box.Text)
    End Sub

    <Fact>
    Public Sub ShowProgressAndLabelsDisplayTheirWordOrRemark()
        Dim Show As New PLCNumShow With {.Addr = 61, .DecimalPlaces = 2, .Type = Data_Type.DT}
        ' 12345 shown with two decimal places reads "123.45".
        PLC.DT(61).U = 12345
        Show.Read()
        Assert.Equal("123.45", Show.Text)
        Dim Bar As New PLCProgressBar With {.Addr = 62, .Maximum = 100}
        ' 150 exceeds Maximum 100: the bar's value stops at 100, while the word still holds 150.
        PLC.DT(62).U = 150
        Bar.Read()
        Assert.Equal(100, Bar.Value)
        Assert.Equal(150US, PLC.DT(62).U)
        ' A WR bar keeps the DTType that the designer sets before its Type.
        Dim WBar As New PLCProgressBar With {.Addr = 50, .DTType = DT_Type.S, .Type = Data_Type.WR, .Maximum = 100}
        PLC.WR(50).S = 40
        WBar.Read()
        Assert.Equal(40, WBar.Value)
        PLC.IO_db.Update(Bit_Type.X, 5.03, "门锁", "安全门锁")
        ' ShowSelect 注释 makes the label show the remark written just before, not the bit state.
        Dim Label As New PLCLabelBit With {.Type = Bit_Type.X, .Addr = 5.03, .ShowSelect = PLCLabelBit.Show_Type.注释}
        Label.Read()
        Assert.Equal("门锁", Label.Text)
    End Sub

    <Fact>
    Public Sub RefusalsAndLimits()
        ' The keypad refuses an entry above MaxNum: the word stays.
        PLC.DT(60).S = 100
        Dim Box As New PLCNumInput With {.Addr = 60, .DecimalPlaces = 2, .DTType = DT_Type.S, .MaxNum = 3, .Type = Data_Type.DT}
        ' Entering 4 exceeds MaxNum 3. The second Answer closes the message box, and ESC then
        ' leaves the keypad without a write.
        Answer(Function(f) TypeOf f Is KeyPads.NumKeyPad, Sub(f) Press(f, "4", "OK", "ESC"))
        Answer(Function(f) f.GetType.Name = "MessageBoxForm", Sub(f) f.Close())
        Raise(Box, "OnMouseDown")
        Assert.Equal(100S, PLC.DT(60).S)
        ' The spin refuses a step larger than MaxDifferent and shows the word again.
        Dim Spin As New PLCNumInput1 With {.Type = Data_Type.T_SV, .Addr = 41, .DecimalPlaces = 1, .Maximum = 10, .Increment = 0.5D, .MaxDifferent = 0.3}
        PLC.T(41).SV = 100
        Spin.Read()
        Spin.DownButton()
        Assert.Equal(100US, PLC.T(41).SV)
        Assert.Equal(10D, Spin.Value)
        ' A step down stops at MinNum.
        Dim Btn As New PLCMultimodeButton With {.Addr = 63, .SetType = _MulitiSetType.递减, .Data1 = 10, .MinNum = 5}
        PLC.DT(63).U = 12
        Btn.Read()
        Raise(Btn, "OnClick")
        Assert.Equal(5US, PLC.DT(63).U)
        ' A user below UserNum gets a disabled control.
        Dim Hold As New PLCButton With {.WType = Bit_Type.R, .WAddr = 31.03, .UserNum = _User.厂商}
        ' The user is changed after the button is built; Read applies the rights, so the press
        ' that follows leaves R 31.03 off.
        PLC.SetUser(_User.操作员, UserChageMode.Man, "test")
        Hold.Read()
        Raise(Hold, "OnMouseDown")
        Assert.False(PLC.R(31.03))
    End Sub
End Class
