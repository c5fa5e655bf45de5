''' <summary>
''' A slider with two thumbs over Minimum..Maximum; a dragged thumb does not pass the other. Dragging
''' a thumb changes its value and raises LeftValueChanged or RightValueChanged; SelectedThumb is
''' the thumb being dragged (None when the mouse is up).
''' </summary>
Public Class DoubleTrackBar
    Inherits Control

    ''' <summary>
    ''' None means no drag is in progress; only Left and Right are ever drawn.
    ''' </summary>
    Public Enum Thumbs
        None
        Left
        Right
    End Enum

    Public Event LeftValueChanged(sender As Object, e As EventArgs)
    Public Event RightValueChanged(sender As Object, e As EventArgs)

    ''' <summary>
    ''' The setters keep MyMinimum at or below MyMaximum and clamp both values into that range.
    ''' SetDefaults writes these fields directly, so it raises no value events.
    ''' </summary>
    Private MyMinimum As Double = 0
    Private MyMaximum As Double = 100
    Private MyValueLeft As Double = 0
    Private MyValueRight As Double = 100
    Private MySelectedThumb As Thumbs = Thumbs.None
    ''' <summary>
    ''' Width of a thumb in pixels. The track is inset by half a thumb at each end, so a thumb's
    ''' centre never leaves the control.
    ''' </summary>
    Private Const ThumbWidth As Integer = 10

    Public Sub New()
        ' ResizeRedraw is needed because every thumb position depends on Width. The double-buffer
        ' styles let OnPaint draw the whole control in one pass.
        SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
        SetDefaults()
    End Sub

    ''' <summary>Range 0..100, thumbs at both ends, the default size.</summary>
    Public Sub SetDefaults()
        MyMinimum = 0
        MyMaximum = 100
        MyValueLeft = 0
        MyValueRight = 100
        Size = New Size(200, 30)
        Invalidate()
    End Sub

    Public ReadOnly Property SelectedThumb As Thumbs
        Get
            Return MySelectedThumb
        End Get
    End Property

    Public Property Minimum As Double
        Get
            Return MyMinimum
        End Get
        Set(value As Double)
            MyMinimum = value
            ' Raising the maximum keeps Minimum at or below Maximum. Reassigning the values
            ' through their properties clamps them and raises an event only for a value that
            ' moves. With range 0..100 and values 20 and 80, Minimum = 50 moves only the left
            ' value, to 50.
            If MyMaximum < value Then MyMaximum = value
            ValueLeft = MyValueLeft
            ValueRight = MyValueRight
            Invalidate()
        End Set
    End Property

    Public Property Maximum As Double
        Get
            Return MyMaximum
        End Get
        Set(value As Double)
            MyMaximum = value
            If MyMinimum > value Then MyMinimum = value
            ' Clamping keeps the order of the two values, so Left at or below Right still holds
            ' afterwards if it held before.
            ValueRight = MyValueRight
            ValueLeft = MyValueLeft
            Invalidate()
        End Set
    End Property

    Public Property ValueLeft As Double
        Get
            Return MyValueLeft
        End Get
        Set(value As Double)
            ' This clamps only into Minimum..Maximum and does not look at the other thumb;
            ' MoveThumb does that during a drag. Setting the current value again raises nothing.
            value = Math.Max(MyMinimum, Math.Min(value, MyMaximum))
            If value <> MyValueLeft Then
                MyValueLeft = value
                Invalidate()
                RaiseEvent LeftValueChanged(Me, EventArgs.Empty)
            End If
        End Set
    End Property

    Public Property ValueRight As Double
        Get
            Return MyValueRight
        End Get
        Set(value As Double)
            value = Math.Max(MyMinimum, Math.Min(value, MyMaximum))
            If value <> MyValueRight Then
                MyValueRight = value
                Invalidate()
                RaiseEvent RightValueChanged(Me, EventArgs.Empty)
            End If
        End Set
    End Property

    Private Function ToX(Value As Double) As Integer
        ' With an empty range every value sits at the left end, which also avoids dividing by
        ' zero.
        If MyMaximum = MyMinimum Then Return ThumbWidth \ 2
        ' For Width 210 and range 0..100, value 50 maps to 5 + CInt(0.5 * 200) = 105, the thumb's
        ' centre.
        Return ThumbWidth \ 2 + CInt((Value - MyMinimum) / (MyMaximum - MyMinimum) * (Width - ThumbWidth))
    End Function

    Private Function ToValue(X As Integer) As Double
        ' A control no wider than a thumb has no track to map onto, and the divisor below would be
        ' zero or negative.
        If Width <= ThumbWidth Then Return MyMinimum
        ' This is the inverse of ToX: X 105 at Width 210 over 0..100 gives 50. X is not bounded,
        ' so a drag past the ends yields values outside the range, which the value setters then
        ' clamp.
        Return MyMinimum + (X - ThumbWidth \ 2) / (Width - ThumbWidth) * (MyMaximum - MyMinimum)
    End Function

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        MyBase.OnPaint(e)
        Dim g = e.Graphics
        Dim y = Height \ 2
        g.FillRectangle(SystemBrushes.ControlDark, ThumbWidth \ 2, y - 2, Math.Max(0, Width - ThumbWidth), 4)
        ' The highlight spans the pixels between the two thumbs. Math.Max keeps its width from
        ' going negative when ValueRight lies below ValueLeft.
        g.FillRectangle(SystemBrushes.Highlight, ToX(MyValueLeft), y - 2, Math.Max(0, ToX(MyValueRight) - ToX(MyValueLeft)), 4)
        For Each Thumb As Thumbs In {Thumbs.Left, Thumbs.Right}
            Dim x = ToX(If(Thumb = Thumbs.Left, MyValueLeft, MyValueRight))
            Dim r As New Rectangle(x - ThumbWidth \ 2, 2, ThumbWidth, Height - 5)
            ' A disabled control paints both thumbs light; otherwise the thumb being dragged is
            ' highlighted.
            g.FillRectangle(If(Enabled, If(Thumb = MySelectedThumb, SystemBrushes.Highlight, SystemBrushes.Control), SystemBrushes.ControlLight), r)
            g.DrawRectangle(SystemPens.ControlDarkDark, r)
        Next
    End Sub

    Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        If e.Button <> MouseButtons.Left Then Exit Sub
        ' Picks the nearer thumb, Left on a tie. When both thumbs sit on the same spot, a press to
        ' their right takes Right, so the pair can be pulled apart either way. With both at x 105,
        ' a press at 120 gives Right and a press at 90 gives Left.
        MySelectedThumb = If(Math.Abs(e.X - ToX(MyValueLeft)) <= Math.Abs(e.X - ToX(MyValueRight)) AndAlso Not (MyValueLeft = MyValueRight AndAlso e.X > ToX(MyValueRight)), Thumbs.Left, Thumbs.Right)
        ' The chosen thumb jumps to the press point at once.
        MoveThumb(e.X)
    End Sub

    Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        If MySelectedThumb <> Thumbs.None Then MoveThumb(e.X)
    End Sub

    Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        ' Releasing any button ends the drag, and the repaint drops the thumb's highlight.
        MySelectedThumb = Thumbs.None
        Invalidate()
    End Sub

    Private Sub MoveThumb(X As Integer)
        If MySelectedThumb = Thumbs.Left Then
            ' Each thumb is limited by the other, so a drag can't cross them; the property setters
            ' raise the change events.
            ValueLeft = Math.Min(ToValue(X), MyValueRight)
        ElseIf MySelectedThumb = Thumbs.Right Then
            ValueRight = Math.Max(ToValue(X), MyValueLeft)
        End If
        ' Repaints even when the value did not change, so the dragged thumb shows as selected from
        ' the first press.
        Invalidate()
    End Sub

End Class
