''' <summary>
''' Dialog of the batch changes of the program table: the rows SartDot..EndDot (0..Max) and the
''' Value (an X or Y shift, a Z position or a speed, as MeOption says).
''' </summary>
Public Class BatchChangeForm
    Inherits Form

    ''' <summary>
    ''' The chosen option sets the label, the title and the value range in OnLoad; the speed entry
    ''' is the Case Else there, so any value other than the three axis options gets the speed setup.
    ''' </summary>
    Public Enum _Option
        X轴位置
        Y轴位置
        Z轴位置
        速度
    End Enum

    ''' <summary>
    ''' The caller sets these three fields before showing the dialog, because OnLoad reads them. Dis
    ''' may be Nothing, in which case the axis options fall back to -9999 to 9999.
    ''' </summary>
    Public MeOption As _Option
    Public Dis As Dispensing
    ''' <summary>
    ''' Max is the highest row index offered; a negative Max is clamped to 0 in OnLoad.
    ''' </summary>
    Public Max As Integer

    Private ReadOnly StartBox As New NumericUpDown With {.Width = 160}
    Private ReadOnly EndBox As New NumericUpDown With {.Width = 160}
    Private ReadOnly ValueBox As New NumericUpDown With {.Width = 160, .DecimalPlaces = 4}
    Private ReadOnly ValueLabel As New Label With {.AutoSize = True, .Anchor = AnchorStyles.Left}
    Private WithEvents OK_Button As New Button With {.Text = "OK", .AutoSize = True}

    Public ReadOnly Property SartDot As Integer
        Get
            Return CInt(StartBox.Value)
        End Get
    End Property
    Public ReadOnly Property EndDot As Integer
        Get
            Return CInt(EndBox.Value)
        End Get
    End Property
    Public ReadOnly Property Value As Double
        Get
            Return Decimal.ToDouble(ValueBox.Value)
        End Get
    End Property

    Public Sub New()
        Dim T As New TableLayoutPanel With {.Dock = DockStyle.Fill, .ColumnCount = 2, .AutoSize = True}
        T.Controls.Add(New Label With {.Text = "起始行", .AutoSize = True, .Anchor = AnchorStyles.Left}, 0, 0)
        T.Controls.Add(StartBox, 1, 0)
        T.Controls.Add(New Label With {.Text = "结束行", .AutoSize = True, .Anchor = AnchorStyles.Left}, 0, 1)
        T.Controls.Add(EndBox, 1, 1)
        T.Controls.Add(ValueLabel, 0, 2)
        T.Controls.Add(ValueBox, 1, 2)
        Dim Cancel As New Button With {.Text = "Cancel", .AutoSize = True, .DialogResult = DialogResult.Cancel}
        Dim B As New FlowLayoutPanel With {.AutoSize = True}
        B.Controls.AddRange({OK_Button, Cancel})
        T.Controls.Add(B, 1, 3)
        Controls.Add(T)
        AutoSize = True
        AutoSizeMode = AutoSizeMode.GrowAndShrink
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        AcceptButton = OK_Button
        CancelButton = Cancel
    End Sub

    ''' <summary>
    ''' Both row boxes run from 0 to Max, and the end box starts at Max, so by default every row is
    ''' covered. For example, Max = 9 gives 0 to 9 with 0 to 9 preselected.
    ''' </summary>
    Protected Overrides Sub OnLoad(e As EventArgs)
        MyBase.OnLoad(e)
        StartBox.Maximum = Math.Max(Max, 0)
        EndBox.Maximum = Math.Max(Max, 0)
        EndBox.Value = EndBox.Maximum
        Select Case MeOption
            Case _Option.X轴位置
                ValueLabel.Text = "X偏移(mm)"
                ValueBox.Minimum = -9999 : ValueBox.Maximum = 9999
                ' A shift may span the full axis travel in either direction. For example, X_Min 0
                ' and X_Max 300 allow -300 to 300.
                If Dis IsNot Nothing Then ValueBox.Minimum = CDec(Dis.X_Min - Dis.X_Max) : ValueBox.Maximum = CDec(Dis.X_Max - Dis.X_Min)
            Case _Option.Y轴位置
                ValueLabel.Text = "Y偏移(mm)"
                ValueBox.Minimum = -9999 : ValueBox.Maximum = 9999
                If Dis IsNot Nothing Then ValueBox.Minimum = CDec(Dis.Y_Min - Dis.Y_Max) : ValueBox.Maximum = CDec(Dis.Y_Max - Dis.Y_Min)
            Case _Option.Z轴位置
                ValueLabel.Text = "Z(mm)"
                ValueBox.Minimum = -9999 : ValueBox.Maximum = 9999
                ' Unlike X and Y, Z is taken as a position rather than a shift, so it is limited
                ' to the axis limits themselves.
                If Dis IsNot Nothing Then ValueBox.Minimum = CDec(Dis.Z_Min) : ValueBox.Maximum = CDec(Dis.Z_Max)
            Case Else
                ValueLabel.Text = "速度"
                ValueBox.DecimalPlaces = 3
                ValueBox.Minimum = 0.001D : ValueBox.Maximum = 10000
                ' Only the speed option presets a value; the axis options keep the box's current
                ' value.
                ValueBox.Value = 100
        End Select
        Text = ValueLabel.Text
    End Sub

    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click
        ' A reversed range keeps the dialog open after the message. Setting DialogResult is what
        ' closes it with OK.
        If EndDot < SartDot Then
            MsgBox("结束行 < 起始行")
            Exit Sub
        End If
        DialogResult = DialogResult.OK
    End Sub
End Class
