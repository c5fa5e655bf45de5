Imports System.ComponentModel

''' <summary>
''' The rest of MyNumericUpDown (MyNumericUpDown1.vb): with ClickEdit a left click enters the value
''' on PLC.NumKeyPad, titled ZShowText.
''' </summary>
Partial Public Class MyNumericUpDown

    ''' <summary>
    ''' Off by default, so a new control behaves as a plain NumericUpDown until ClickEdit is set.
    ''' </summary>
    Private MyClickEdit As Boolean = False
    Private MyZShowText As String = ""

    <CategoryAttribute("PLC"), BrowsableAttribute(True), Description("单击编辑")>
    Public Property ClickEdit As Boolean
        Get
            Return MyClickEdit
        End Get
        Set(value As Boolean)
            MyClickEdit = value
        End Set
    End Property

    <CategoryAttribute("PLC"), BrowsableAttribute(True), Description("数字键盘显示文本")>
    Public Property ZShowText As String
        Get
            Return MyZShowText
        End Get
        Set(value As String)
            MyZShowText = value
        End Set
    End Property

    Private Sub MyNumericUpDown_MouseDown(sender As Object, e As MouseEventArgs) Handles Me.MouseDown
        ' A button other than the left one, or ClickEdit off, returns at once and leaves the usual
        ' mouse handling alone.
        If Not MyClickEdit OrElse e.Button <> MouseButtons.Left Then Exit Sub
        With PLC.NumKeyPad
            .Text = MyZShowText
            .MAX = Maximum
            .MIN = Minimum
            .Float_Num = DecimalPlaces
            .MaxDifferent = MaxDifferent
            ' The keypad starts from the current Value, passed through FormatDbl with the
            ' control's DecimalPlaces.
            .SourceValue = FormatDbl(Value, DecimalPlaces)
            .InputControl = Me
            ' Value changes only on OK, and a cancel leaves it as it was. NumericUpDown throws if
            ' the converted number lies outside Minimum..Maximum.
            If .ShowDialog(FindForm()) = DialogResult.OK Then Value = CDec(.NumOutput)
            ' The title is reset after the dialog closes, so the next use of the keypad does not
            ' carry this control's text.
            .Text = ""
        End With
    End Sub

End Class
