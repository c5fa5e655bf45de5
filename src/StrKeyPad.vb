''' <summary>
''' An on-screen keyboard form that builds a string in TextBox1 from button clicks and keeps
''' StrOutput equal to that text. The caller can set Password before showing it to start with the
''' text masked. The Start flag makes the next key replace the whole text instead of appending to
''' it. Shift and Caps only relabel buttons through ShiftCheck and CapsCheck, and the shared click
''' handler inserts each button's current label. Enter in the text box closes the form with OK,
''' Escape on the form closes it with No, and both reset Password and the caption.
''' </summary>
Public Class StrKeyPad
    ''' <summary>
    ''' Copied from TextBox1 on every TextChanged, so it still holds the typed text after the form
    ''' has closed.
    ''' </summary>
    Public StrOutput As String
    ''' <summary>
    ''' Read only in Load to pick the initial masking; Enter and Escape set it back to False.
    ''' </summary>
    Public Password As Boolean
    ''' <summary>
    ''' Shift affects digits and punctuation only, Caps affects letters only, so Shift plus a letter
    ''' key still gives lowercase unless Caps is on.
    ''' </summary>
    Private Shift As Boolean = False
    Private Caps As Boolean = False
    ''' <summary>
    ''' When True, the next character or space replaces the text. Load and CLS set it; a key, space
    ''' or backspace clears it.
    ''' </summary>
    Private Start As Boolean

    Protected Overrides ReadOnly Property CreateParams() As CreateParams
        Get
            Dim cp As CreateParams = MyBase.CreateParams
            ' ORs one more extended window style into the parameters used when the handle is
            ' created, leaving the base class's bits intact.
            cp.ExStyle = cp.ExStyle Or &H2000000
            Return cp
        End Get
    End Property

    ''' <summary>
    ''' Shared by every character key; the inserted character is btn.Text, so the labels set by
    ''' ShiftCheck and CapsCheck decide what gets typed. Text is always added at the end, never at
    ''' the caret.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button9.Click, Button6.Click, Button3.Click, Button10.Click, Button7.Click, Button8.Click, Button5.Click, Button2.Click, Button4.Click, Button1.Click, Button_Q.Click, Button_W.Click, Button_E.Click, Button_R.Click, Button_T.Click, Button_Y.Click, Button_U.Click, Button_I.Click, Button_O.Click, Button_P.Click, Button_M.Click, Button_N.Click, Button_B.Click, Button_V.Click, Button_C.Click, Button_X.Click, Button_Z.Click, Button_左.Click, Button_L.Click, Button_K.Click, Button_J.Click, Button_H.Click, Button_G.Click, Button_F.Click, Button_D.Click, Button_S.Click, Button_A.Click, Button_右.Click, Button_dot.Click, Button_.Click, Button_分号.Click, Button_逗号.Click, Button_单引号.Click, Button_等于.Click, Button_左斜杠.Click, Button_右斜杠.Click, Button_顿号.Click
        Dim btn As Button = sender
        ' Focus returns to the text box so the caret stays visible, and deselecting drops the
        ' highlight that Load's SelectAll left.
        TextBox1.Focus()
        TextBox1.DeselectAll()

        ' Example: Load shows "abc" selected; pressing "x" gives "x", then pressing "y" gives
        ' "xy".
        If Start Then
            ' This replacing path skips the MaxLength check that the append path below applies.
            TextBox1.Text = btn.Text
            TextBox1.SelectionStart = TextBox1.Text.Length
            Start = False
        Else
            ' Example: with MaxLength 8 and eight characters typed, the key is ignored, but the
            ' caret is still moved to the end.
            If TextBox1.TextLength < TextBox1.MaxLength Then
                TextBox1.Text = TextBox1.Text + btn.Text
            End If
            TextBox1.SelectionStart = TextBox1.Text.Length
        End If
    End Sub

    ''' <summary>
    ''' Same replace-or-append logic as the character handler, with a fixed space.
    ''' </summary>
    Private Sub Space_Click(sender As Object, e As EventArgs) Handles Space.Click
        TextBox1.Focus()
        TextBox1.DeselectAll()
        If Start Then
            TextBox1.Text = " "
            TextBox1.SelectionStart = TextBox1.Text.Length
            Start = False
        Else
            If TextBox1.TextLength < TextBox1.MaxLength Then
                TextBox1.Text = TextBox1.Text + " "
            End If
            TextBox1.SelectionStart = TextBox1.Text.Length
        End If
    End Sub

    Private Sub StrKeyPad_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Closes at once when PLC.PLCRun is False; Exit Sub skips the rest of the setup.
        If PLC.PLCRun = False Then
            Me.Close()
            Exit Sub
        End If

        If Password Then
            ' The eye button's ImageIndex doubles as the masking state, 1 masked and 0 visible,
            ' and Button_Eye_Click reads it back.
            Button_Eye.ImageIndex = 1
            TextBox1.PasswordChar = "*"
        Else
            Button_Eye.ImageIndex = 0
            TextBox1.PasswordChar = Nothing
        End If

        TextBox1.Focus()

        ' The highlight together with Start = True shows that the first key will replace the
        ' existing text.
        TextBox1.SelectAll()

        Start = True
        ' Reapplies the labels and button colours, because Shift and Caps keep their values on
        ' this instance.
        ShiftCheck()
        CapsCheck()
    End Sub

    Private Sub Button_Eye_Click(sender As Object, e As EventArgs) Handles Button_Eye.Click
        ' Toggles from ImageIndex, not from Password, so the Password field is left unchanged.
        If Button_Eye.ImageIndex = 0 Then
            Button_Eye.ImageIndex = 1
            TextBox1.PasswordChar = "*"
        Else
            Button_Eye.ImageIndex = 0
            TextBox1.PasswordChar = Nothing
        End If
    End Sub

    Private Sub BK_Click(sender As Object, e As EventArgs) Handles BK.Click
        ' Cleared so that keys after a backspace append to the remaining text instead of replacing
        ' it.
        Start = False
        TextBox1.Focus()
        ' The Backspace keystroke goes to the focused TextBox1 and edits at the caret as a
        ' physical key would; TextChanged then updates StrOutput.
        SendKeys.Send("{BS}")

    End Sub

    Private Sub CLS_Click(sender As Object, e As EventArgs) Handles CLS.Click
        Start = True
        TextBox1.Focus()
        TextBox1.DeselectAll()
        TextBox1.Text = ""
    End Sub

    Private Sub TextBox1_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox1.KeyPress
        ' ChrW(Keys.Enter) is the carriage-return character, 13.
        If e.KeyChar = ChrW(Keys.Enter) Then
            ' DialogResult is set before Close so that ShowDialog returns OK; the caller reads
            ' StrOutput.
            Me.DialogResult = DialogResult.OK
            Password = False
            Me.Text = ""
            Me.Close()
        End If
    End Sub

    Private Sub KEY_KeyPress(sender As Object, e As KeyPressEventArgs) Handles MyBase.KeyPress
        ' Escape is character 27; the dialog returns No, but StrOutput keeps whatever was typed.
        If e.KeyChar = ChrW(Keys.Escape) Then
            Me.DialogResult = DialogResult.No
            Password = False
            Me.Text = ""
            Me.Close()
        End If
    End Sub

    Private Sub Button_Shift_Click(sender As Object, e As EventArgs) Handles Button_Shift.Click
        TextBox1.Focus()
        ' Toggles first, then relabels, so the buttons always match the new state.
        Shift = Not Shift
        ShiftCheck()
    End Sub

    Private Sub Button_Caps_Click(sender As Object, e As EventArgs) Handles Button_Caps.Click
        TextBox1.Focus()
        Caps = Not Caps
        CapsCheck()
    End Sub

    Private Sub TextBox1_TextChanged(sender As Object, e As EventArgs) Handles TextBox1.TextChanged
        StrOutput = TextBox1.Text
    End Sub

    Private Sub ShiftCheck()
        If Shift Then
            Button_Shift.BackColor = SystemColors.ControlDark
            Button1.Text = "!"
            Button2.Text = "@"
            Button3.Text = "#"
            Button4.Text = "$"
            Button5.Text = "%"
            Button6.Text = "^"
            Button7.Text = "&"
            Button8.Text = "*"
            Button9.Text = "("
            Button10.Text = ")"
            Button_dot.Text = ">"
            Button_左.Text = "{"
            Button_右.Text = "}"
            Button_.Text = "_"
            Button_等于.Text = "+"
            Button_分号.Text = ":"
            ' Chr(34) yields a double quote without escaping it inside a string literal.
            Button_单引号.Text = Chr(34)
            Button_逗号.Text = "<"
            Button_顿号.Text = "~"
            Button_左斜杠.Text = "?"
            Button_右斜杠.Text = "|"
        Else
            Button_Shift.BackColor = SystemColors.Control
            Button1.Text = "1"
            Button2.Text = "2"
            Button3.Text = "3"
            Button4.Text = "4"
            Button5.Text = "5"
            Button6.Text = "6"
            Button7.Text = "7"
            Button8.Text = "8"
            Button9.Text = "9"
            Button10.Text = "0"
            Button_dot.Text = "."
            Button_左.Text = "["
            Button_右.Text = "]"
            Button_.Text = "-"
            Button_等于.Text = "="
            Button_分号.Text = ";"
            Button_单引号.Text = "'"
            Button_逗号.Text = ","
            ' Button_顿号 switches between "~" when shifted and "、" when not.
            Button_顿号.Text = "、"
            Button_左斜杠.Text = "/"
            Button_右斜杠.Text = "\"
        End If
    End Sub

    Private Sub CapsCheck()
        ' The button colour shows the toggle's state: ControlDark when on, Control when off, the
        ' same as the Shift button.
        If Caps Then
            Button_Caps.BackColor = SystemColors.ControlDark
            Button_A.Text = "A"
            Button_B.Text = "B"
            Button_C.Text = "C"
            Button_D.Text = "D"
            Button_E.Text = "E"
            Button_F.Text = "F"
            Button_G.Text = "G"
            Button_H.Text = "H"
            Button_I.Text = "I"
            Button_J.Text = "J"
            Button_K.Text = "K"
            Button_L.Text = "L"
            Button_M.Text = "M"
            Button_N.Text = "N"
            Button_O.Text = "O"
            Button_P.Text = "P"
            Button_Q.Text = "Q"
            Button_R.Text = "R"
            Button_S.Text = "S"
            Button_T.Text = "T"
            Button_U.Text = "U"
            Button_V.Text = "V"
            Button_W.Text = "W"
            Button_X.Text = "X"
            Button_Y.Text = "Y"
            Button_Z.Text = "Z"
        Else
            Button_Caps.BackColor = SystemColors.Control
            Button_A.Text = "a"
            Button_B.Text = "b"
            Button_C.Text = "c"
            Button_D.Text = "d"
            Button_E.Text = "e"
            Button_F.Text = "f"
            Button_G.Text = "g"
            Button_H.Text = "h"
            Button_I.Text = "i"
            Button_J.Text = "j"
            Button_K.Text = "k"
            Button_L.Text = "l"
            Button_M.Text = "m"
            Button_N.Text = "n"
            Button_O.Text = "o"
            Button_P.Text = "p"
            Button_Q.Text = "q"
            Button_R.Text = "r"
            Button_S.Text = "s"
            Button_T.Text = "t"
            Button_U.Text = "u"
            Button_V.Text = "v"
            Button_W.Text = "w"
            Button_X.Text = "x"
            Button_Y.Text = "y"
            Button_Z.Text = "z"
        End If
    End Sub
End Class
