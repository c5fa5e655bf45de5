' Keeps the form's coordinate inputs within limits set by the panel size and origin mode, and
' redraws a scaled preview of the panel whenever an input changes. Both handlers read Panle.Width,
' Panle.Length and the flags LRCenPos_EN, UDCenPos_EN and UDNegative_EN. As a result, the input
' limits and the drawing origin CenPos follow the same four cases. Changing PlcNumInput1 or
' PlcNumInput2 runs both handlers, while the other listed inputs only trigger a redraw. Clicking
' the picture tries to open a help document.
Imports KTFW.Repository.ORM.FreeSql
Partial Public Class BKForm
    Inherits PLCForm

    ''' <summary>
    ''' Recomputes the limits of the horizontal inputs (PlcNumInput9, 18, 13, X1, X2) from
    ''' Panle.Width and of the vertical inputs (PlcNumInput10, 19, Y1, Y2) from Panle.Length. Select
    ''' Case True runs only the first case whose condition is true.
    ''' </summary>
    Private Sub PlcNumInput1_TextChanged(sender As Object, e As EventArgs) Handles PlcNumInput2.TextChanged, PlcNumInput1.TextChanged
        ' PlcNumInput14 is capped at the full width in every case, and its minimum is left
        ' unchanged.
        PlcNumInput14.MaxNum = Panle.Width
        Select Case True
            ' Both axes are centred, so each range spans half the dimension on either side of
            ' zero; for example, a width of 1200 gives -600 to 600.
            Case LRCenPos_EN And UDCenPos_EN
                PlcNumInput9.MaxNum = Panle.Width / 2
                PlcNumInput9.MinNum = -Panle.Width / 2
                PlcNumInput18.MaxNum = Panle.Width / 2
                PlcNumInput18.MinNum = -Panle.Width / 2
                PlcNumInput13.MaxNum = Panle.Width / 2
                PlcNumInput13.MinNum = -Panle.Width / 2
                X1.MaxNum = Panle.Width / 2
                X1.MinNum = -Panle.Width / 2
                X2.MaxNum = Panle.Width / 2
                X2.MinNum = -Panle.Width / 2
                PlcNumInput10.MaxNum = Panle.Length / 2
                PlcNumInput10.MinNum = -Panle.Length / 2
                PlcNumInput19.MaxNum = Panle.Length / 2
                PlcNumInput19.MinNum = -Panle.Length / 2
                Y1.MaxNum = Panle.Length / 2
                Y1.MinNum = -Panle.Length / 2
                Y2.MaxNum = Panle.Length / 2
                Y2.MinNum = -Panle.Length / 2
            ' Horizontal origin at an edge and vertical origin centred: X runs from 0 to Width,
            ' and Y keeps the symmetric half-length range.
            Case Not LRCenPos_EN And UDCenPos_EN
                PlcNumInput9.MaxNum = Panle.Width
                PlcNumInput9.MinNum = 0
                PlcNumInput18.MaxNum = Panle.Width
                PlcNumInput18.MinNum = 0
                PlcNumInput13.MaxNum = Panle.Width
                PlcNumInput13.MinNum = 0
                X1.MaxNum = Panle.Width
                X1.MinNum = 0
                X2.MaxNum = Panle.Width
                X2.MinNum = 0
                PlcNumInput10.MaxNum = Panle.Length / 2
                PlcNumInput10.MinNum = -Panle.Length / 2
                PlcNumInput19.MaxNum = Panle.Length / 2
                PlcNumInput19.MinNum = -Panle.Length / 2
                Y1.MaxNum = Panle.Length / 2
                Y1.MinNum = -Panle.Length / 2
                Y2.MaxNum = Panle.Length / 2
                Y2.MinNum = -Panle.Length / 2
            ' Horizontal centred, vertical origin on an edge: Y covers the full length on one side
            ' of zero.
            Case LRCenPos_EN And Not UDCenPos_EN
                PlcNumInput9.MaxNum = Panle.Width / 2
                PlcNumInput9.MinNum = -Panle.Width / 2
                PlcNumInput18.MaxNum = Panle.Width / 2
                PlcNumInput18.MinNum = -Panle.Width / 2
                PlcNumInput13.MaxNum = Panle.Width / 2
                PlcNumInput13.MinNum = -Panle.Width / 2
                X1.MaxNum = Panle.Width / 2
                X1.MinNum = -Panle.Width / 2
                X2.MaxNum = Panle.Width / 2
                X2.MinNum = -Panle.Width / 2
                ' UDNegative_EN moves the vertical range below zero; for example, a length of 800
                ' gives -800 to 0. This matches CenPos.Y = Length in the redraw handler.
                If UDNegative_EN Then
                    PlcNumInput10.MaxNum = 0
                    PlcNumInput10.MinNum = -Panle.Length
                    PlcNumInput19.MaxNum = 0
                    PlcNumInput19.MinNum = -Panle.Length
                    Y1.MaxNum = 0
                    Y1.MinNum = -Panle.Length
                    Y2.MaxNum = 0
                    Y2.MinNum = -Panle.Length
                Else
                    PlcNumInput10.MaxNum = Panle.Length
                    PlcNumInput10.MinNum = 0
                    PlcNumInput19.MaxNum = Panle.Length
                    PlcNumInput19.MinNum = 0
                    Y1.MaxNum = Panle.Length
                    Y1.MinNum = 0
                    Y2.MaxNum = Panle.Length
                    Y2.MinNum = 0
                End If
            ' Neither axis is centred: X runs from 0 to Width, and Y is handled as in the previous
            ' case.
            Case Else
                PlcNumInput9.MaxNum = Panle.Width
                PlcNumInput9.MinNum = 0
                PlcNumInput18.MaxNum = Panle.Width
                PlcNumInput18.MinNum = 0
                PlcNumInput13.MaxNum = Panle.Width
                PlcNumInput13.MinNum = 0
                X1.MaxNum = Panle.Width
                X1.MinNum = 0
                X2.MaxNum = Panle.Width
                X2.MinNum = 0

                If UDNegative_EN Then
                    PlcNumInput10.MaxNum = 0
                    PlcNumInput10.MinNum = -Panle.Length
                    PlcNumInput19.MaxNum = 0
                    PlcNumInput19.MinNum = -Panle.Length
                    Y1.MaxNum = 0
                    Y1.MinNum = -Panle.Length
                    Y2.MaxNum = 0
                    Y2.MinNum = -Panle.Length
                Else
                    PlcNumInput10.MaxNum = Panle.Length
                    PlcNumInput10.MinNum = 0
                    PlcNumInput19.MaxNum = Panle.Length
                    PlcNumInput19.MinNum = 0
                    Y1.MaxNum = Panle.Length
                    Y1.MinNum = 0
                    Y2.MaxNum = Panle.Length
                    Y2.MinNum = 0
                End If
        End Select
    End Sub

    Private Sub PlcNumInput_TextChanged(sender As Object, e As EventArgs) Handles X2.TextChanged, Y1.TextChanged, X1.TextChanged, Y2.TextChanged, PlcNumInput15.TextChanged, PlcNumInput13.TextChanged, PlcNumInput14.TextChanged, PlcNumInput4.TextChanged, PlcNumInput9.TextChanged, PlcNumInput10.TextChanged, PlcNumInput12.TextChanged, PlcNumInput11.TextChanged, PlcNumInput5.TextChanged, PlcNumInput6.TextChanged, PlcNumInput7.TextChanged, PlcNumInput8.TextChanged, PlcNumInput17.TextChanged, PlcNumInput2.TextChanged, PlcNumInput1.TextChanged, PlcNumInput18.TextChanged, PlcNumInput19.TextChanged, PlcNumInput16.TextChanged
        ' Redraws the whole preview from scratch on every input change. With no panel size (a fresh
        ' machine) there is nothing to draw.
        If Panle.Width <= 0 AndAlso Panle.Length <= 0 Then Return
        ' A new bitmap the size of the picture box is built on every call.
        Dim bitmap As New Bitmap(PictureBox1.Width, PictureBox1.Height)
        Dim ratio As Double
        ' Picks the smaller of the two fit scales so the whole panel fits with its aspect ratio
        ' kept. For example, a 400x300 box and an 800x400 panel give 0.5 versus 0.75, so ratio is
        ' 0.5.
        If PictureBox1.Width / Panle.Width <= PictureBox1.Height / Panle.Length Then
            ratio = PictureBox1.Width / Panle.Width
        Else
            ratio = PictureBox1.Height / Panle.Length
        End If
        Dim picOffset As PointF
        ' CenPos is the origin in panel units, chosen by the same cases as the input ranges so
        ' that typed coordinates line up with the drawing.
        Select Case True
            Case LRCenPos_EN And UDCenPos_EN

                CenPos.X = Panle.Width / 2
                CenPos.Y = Panle.Length / 2
            Case Not LRCenPos_EN And UDCenPos_EN
                CenPos.X = 0
                CenPos.Y = Panle.Length / 2
            Case LRCenPos_EN And Not UDCenPos_EN
                CenPos.X = Panle.Width / 2
                If UDNegative_EN Then
                    CenPos.Y = Panle.Length
                Else
                    CenPos.Y = 0
                End If
            Case Else  '(Not LRCenPos_EN) And (Not UDCenPos_EN)
                CenPos.X = 0
                If UDNegative_EN Then
                    CenPos.Y = Panle.Length
                Else
                    CenPos.Y = 0
                End If
        End Select
        ' The offsets are in panel units and centre the panel along the axis that has spare room.
        ' Continuing the example, X is (800 - 800)/2 = 0 and Y is (600 - 400)/2 = 100.
        picOffset.X = (PictureBox1.Width / ratio - Panle.Width) / 2
        picOffset.Y = (PictureBox1.Height / ratio - Panle.Length) / 2
        Panle.Draw_MK(ratio, picOffset, CenPos, bitmap, UnitObject.PanelState.有)
        ' The new image is assigned before the old one is disposed, so the picture box never holds
        ' a disposed image.
        Dim oldImage As Image = PictureBox1.Image
        PictureBox1.Image = bitmap
        If oldImage IsNot Nothing Then oldImage.Dispose()
    End Sub
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        Try
            ' Any exception from starting the process is caught and shown in an error dialog
            ' instead of leaving the click handler.
            Process.Start($"操作教程")
        Catch ex As Exception
            MessageBox.Show($"[操作教程]文档加载失败{vbCrLf}您可以在PLC Map Manager中设置它", "提示", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub 导入数据ToolStripMenuItem1_Click(sender As Object, e As EventArgs)

    End Sub

    Private Sub 导入数据ToolStripMenuItem1_Click_1(sender As Object, e As EventArgs)

    End Sub
End Class
