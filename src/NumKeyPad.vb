Namespace KeyPads

    ''' <summary>
    ''' The numeric keypad behind PLC.NumKeyPad. The caller sets the range, the decimals and the
    ''' current value (and the title, or InputControl whose ShowText becomes the title, which also
    ''' places the keypad under that control), shows it, and on OK reads NumOutput (StrOutput holds the typed text, which
    ''' the login password uses; CauseString the reason typed when CauseEN asks for one).
    ''' In its own namespace so that the unqualified NumKeyPad of the callers stays PLC.NumKeyPad.
    ''' </summary>
    Public Class NumKeyPad
        Inherits Form

        ''' <summary>
        ''' When this holds a PLCNumInput, OnLoad uses its ShowText as the title. Any control with a
        ''' created handle also places the keypad just below it. OnFormClosed clears it, so each
        ''' caller has to set it again.
        ''' </summary>
        Public InputControl As Control
        ''' <summary>
        ''' This is the number of decimals. Every use clamps it at zero. The dot key is enabled only
        ''' when it is above zero, Key_Click refuses digits past it, and Affirm rounds to it, capped
        ''' at 15.
        ''' </summary>
        Public Float_Num As Integer
        ''' <summary>
        ''' This is the largest allowed distance from SourceValue. Zero turns the check off, and its
        ''' sign is ignored because Affirm compares against Math.Abs. It is reset to 0 on close.
        ''' </summary>
        Public MaxDifferent As Double
        Public MAX As Double = 100
        Public MIN As Double
        Public CauseEN As Boolean
        ''' <summary>
        ''' OnFormClosed puts this back to -2, the same as its initial value.
        ''' </summary>
        Public AddrMaxMin As Integer = -2
        Public DtType As DT_Type
        ''' <summary>The value shown when the keypad opens; NaN shows an empty entry.</summary>
        Public SourceValue As Double = Double.NaN
        ''' <summary>
        ''' NumOutput, StrOutput and CauseString are written only by Affirm, just before it closes
        ''' with OK. They are never cleared, so after ESC they still hold the values of the previous
        ''' use.
        ''' </summary>
        Public NumOutput As Double
        Public StrOutput As String = ""
        Public CauseString As String = ""
        ''' <summary>
        ''' When set, the entry shows '*' and opens empty. OnFormClosed does not reset it, so a
        ''' caller that wants plain entry must clear it.
        ''' </summary>
        Public Password As Boolean

        Private ReadOnly Entry As New TextBox With {.Dock = DockStyle.Fill, .TextAlign = HorizontalAlignment.Right, .Font = New Font("Microsoft Sans Serif", 14.0!)}
        Private ReadOnly Range As New Label With {.Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleLeft}
        Private ReadOnly CauseLabel As New Label With {.Dock = DockStyle.Fill, .Text = "原因", .TextAlign = ContentAlignment.MiddleLeft}
        Private ReadOnly Cause As New TextBox With {.Dock = DockStyle.Fill}
        Private ReadOnly DotKey As Button
        ''' <summary>
        ''' This is true while the entry still shows the opening value. The first editing key
        ''' (digit, dot, minus or backspace) first empties the entry, so typing replaces the old
        ''' value instead of appending to it. Every key except OK and ESC clears the flag.
        ''' </summary>
        Private Start As Boolean

        Public Sub New()
            FormBorderStyle = FormBorderStyle.FixedToolWindow
            ShowInTaskbar = False
            MaximizeBox = False
            MinimizeBox = False
            KeyPreview = True
            ClientSize = New Size(260, 330)
            ' The grid has four 25% columns. Rows 0-2 (range, entry, reason) take 10% each and the
            ' five key rows take 14% each, which adds up to 100%.
            Dim Grid As New TableLayoutPanel With {.Dock = DockStyle.Fill, .ColumnCount = 4, .RowCount = 8}
            For i = 0 To 3
                Grid.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 25))
            Next
            For i = 0 To 7
                Grid.RowStyles.Add(New RowStyle(SizeType.Percent, If(i < 3, 10, 14)))
            Next
            Grid.Controls.Add(Range, 0, 0) : Grid.SetColumnSpan(Range, 4)
            Grid.Controls.Add(Entry, 0, 1) : Grid.SetColumnSpan(Entry, 4)
            Grid.Controls.Add(CauseLabel, 0, 2)
            Grid.Controls.Add(Cause, 1, 2) : Grid.SetColumnSpan(Cause, 3)
            Dim KeyTexts = {"7", "8", "9", "←", "4", "5", "6", "C", "1", "2", "3", "-", "0", ".", "OK", "ESC"}
            For i = 0 To KeyTexts.Length - 1
                Dim b As New Button With {.Text = KeyTexts(i), .Dock = DockStyle.Fill, .TabStop = False}
                AddHandler b.Click, AddressOf Key_Click
                ' Key i goes to column i Mod 4 and row 3 + i \ 4. For example, "OK" is index 14,
                ' so it lands in column 2, row 6.
                Grid.Controls.Add(b, i Mod 4, 3 + i \ 4)
                If KeyTexts(i) = "." Then DotKey = b
            Next
            Controls.Add(Grid)
        End Sub

        Protected Overrides Sub OnLoad(e As EventArgs)
            MyBase.OnLoad(e)
            If TypeOf InputControl Is PLCNumInput Then Text = CType(InputControl, PLCNumInput).ShowText
            Range.Text = Format(MIN, Math.Max(0, Float_Num)) & " ~ " & Format(MAX, Math.Max(0, Float_Num))
            Entry.PasswordChar = If(Password, "*"c, ControlChars.NullChar)
            ' A password, or a NaN SourceValue, opens an empty entry. Otherwise the value is shown
            ' with the same decimal count as the range label.
            Entry.Text = If(Password OrElse Double.IsNaN(SourceValue), "", Format(SourceValue, Math.Max(0, Float_Num)))
            DotKey.Enabled = Float_Num > 0
            CauseLabel.Visible = CauseEN
            Cause.Visible = CauseEN
            Cause.Text = ""
            Start = True
            If InputControl IsNot Nothing AndAlso InputControl.IsHandleCreated Then
                StartPosition = FormStartPosition.Manual
                ' This is the control's bottom-left corner in screen coordinates. The next lines
                ' clamp it so the whole form stays inside the working area. With an area 1920 wide
                ' and a form 270 wide, a control at X 1800 puts the keypad at X 1650.
                Dim p = InputControl.PointToScreen(New Point(0, InputControl.Height))
                Dim Area = Screen.FromControl(InputControl).WorkingArea
                Location = New Point(Math.Max(Area.Left, Math.Min(p.X, Area.Right - Width)), Math.Max(Area.Top, Math.Min(p.Y, Area.Bottom - Height)))
            Else
                ' Without a control that has a handle, the keypad is centred on its owner instead.
                StartPosition = FormStartPosition.CenterParent
            End If
        End Sub

        Protected Overrides Sub OnShown(e As EventArgs)
            MyBase.OnShown(e)
            ' Focus and a full selection let keys typed on a physical keyboard replace the opening
            ' value.
            Entry.Focus()
            Entry.SelectAll()
        End Sub

        Protected Overrides Sub OnFormClosed(e As FormClosedEventArgs)
            MyBase.OnFormClosed(e)
            ' The keypad is shared: it must not keep the form of its last use as its owner.
            Owner = Nothing
            ' The keypad is shared, so these fields go back to their defaults for the next caller.
            ' MAX, MIN, Float_Num, Password and the outputs stay as they were.
            InputControl = Nothing
            Text = ""
            SourceValue = Double.NaN
            MaxDifferent = 0
            AddrMaxMin = -2
            CauseEN = False
        End Sub

        Private Sub Key_Click(sender As Object, e As EventArgs)
            ' Every key button is told apart only by its caption, so the captions here must match
            ' KeyTexts.
            Dim k As String = CType(sender, Button).Text
            Select Case k
                Case "OK"
                    Affirm()
                Case "ESC"
                    DialogResult = DialogResult.Cancel
                Case "C"
                    Entry.Text = ""
                    Start = False
                Case "←"
                    ' After Start, backspace empties the entry instead of removing one character.
                    If Start Then Entry.Text = ""
                    If Entry.Text.Length > 0 Then Entry.Text = Entry.Text.Substring(0, Entry.Text.Length - 1)
                    Start = False
                Case "-"
                    If Start Then Entry.Text = ""
                    ' The minus key toggles a leading minus sign. As the first key it leaves just
                    ' "-", which Affirm then rejects as not a number.
                    Entry.Text = If(Entry.Text.StartsWith("-"), Entry.Text.Substring(1), "-" & Entry.Text)
                    Start = False
                Case Else
                    If Start Then Entry.Text = ""
                    If k = "." AndAlso Entry.Text.Contains(".") Then Exit Select
                    ' This refuses a digit when the decimal part is already full. With Float_Num
                    ' 2, "1.2" gives 3 - 1 = 2, which is not more than 2, so it becomes "1.23".
                    ' Then "1.23" gives 4 - 1 = 3, so the next digit is dropped.
                    If k <> "." AndAlso Entry.Text.Contains(".") AndAlso Entry.Text.Length - Entry.Text.IndexOf(".") > Float_Num Then Exit Select
                    Entry.Text &= k
                    Start = False
            End Select
            ' Focus and the caret go back to the end of the entry, so the next key, whether
            ' clicked or typed, continues from there.
            Entry.Focus()
            Entry.SelectionStart = Entry.Text.Length
            Entry.SelectionLength = 0
        End Sub

        Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            ' KeyPreview, set in the constructor, lets the form see Enter and Escape before the
            ' text box does. SuppressKeyPress keeps Enter from reaching the entry.
            If e.KeyCode = Windows.Forms.Keys.Enter Then
                e.Handled = True
                e.SuppressKeyPress = True
                Affirm()
            ElseIf e.KeyCode = Windows.Forms.Keys.Escape Then
                DialogResult = DialogResult.Cancel
            End If
        End Sub

        ''' <summary>Checks the entry against MIN..MAX, MaxDifferent and the reason, then closes with OK.</summary>
        Private Sub Affirm()
            Dim v As Double
            Dim t = Entry.Text.Trim
            ' Invariant culture makes '.' the decimal separator whatever the system locale is. An
            ' empty or "-" entry fails here.
            If Not Double.TryParse(t, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, v) Then
                MessageBox.Show(Me, "输入无效", Text)
                Exit Sub
            End If
            ' With Float_Num 1, "2.25" becomes 2.3 (away from zero), and the range test runs on
            ' the rounded value. The cap of 15 is the most digits Math.Round accepts.
            v = Math.Round(v, Math.Min(15, Math.Max(0, Float_Num)), MidpointRounding.AwayFromZero)
            If v > MAX OrElse v < MIN Then
                MessageBox.Show(Me, "超出范围 " & Range.Text, Text)
                Exit Sub
            End If
            ' Example: with SourceValue 10 and MaxDifferent -2, an input of 12.5 is refused
            ' because 2.5 > 2. A NaN SourceValue skips this check.
            If MaxDifferent <> 0 AndAlso Not Double.IsNaN(SourceValue) AndAlso Math.Abs(v - SourceValue) > Math.Abs(MaxDifferent) Then
                MessageBox.Show(Me, "与原值差异超过 " & Math.Abs(MaxDifferent), Text)
                Exit Sub
            End If
            If CauseEN AndAlso Cause.Text.Trim = "" Then
                MessageBox.Show(Me, "请输入修改原因", Text)
                Cause.Focus()
                Exit Sub
            End If
            NumOutput = v
            ' StrOutput keeps the trimmed text as typed, not the rounded number, which is what a
            ' password needs.
            StrOutput = t
            CauseString = If(CauseEN, Cause.Text.Trim, "")
            DialogResult = DialogResult.OK
        End Sub

    End Class

End Namespace
