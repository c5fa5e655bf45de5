''' <summary>
''' A settings form that keeps a panel preview and the limits on its coordinate inputs in step with
''' a chosen origin mode. Three flags pick the origin: the horizontal centre or the left edge, and
''' the vertical centre or an edge; UDNegative_EN then decides whether vertical values are negative.
''' Load applies Max_L and Max_W to the two size inputs and places the origin. Editing any size or
''' coordinate input redraws the preview, and editing either size input also rebuilds the X1/X2 and
''' Y1/Y2 ranges from Panle's Width and Length. Drawing scales the panel to fit the picture box,
''' fills it black and paints its four edge bands green.
''' </summary>
Public Class BKForm3

    '尺寸模式，True中心为零点，False，角落为零点。
    Public LRCenPos_EN As Boolean = True '左右中心为零点
    Public UDCenPos_EN As Boolean '上下中心为零点

    Public UDNegative_EN As Boolean '上下为负数

    ''' <summary>
    ''' The origin in panel units. It is recomputed from the three flags at load and on every
    ''' redraw. In the edge-origin cases with UDNegative_EN set, it sits at Y = Length rather than
    ''' 0.
    ''' </summary>
    Private CenPos As BaseStructure.XYPosition '中心零点位置

    ''' <summary>
    ''' These are read only in the load handler, so they must be set before the form is shown;
    ''' changing them later does not reach the size inputs.
    ''' </summary>
    Public Max_L As Double = 200.0           '长
    Public Max_W As Double = 200.0           '宽


    Private Sub BKForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' In the designer, the handler skips setting limits and computing the origin.
        If DesignMode = True Then : Exit Sub : End If
        PlcNumInput1.MaxNum = Max_L
        PlcNumInput2.MaxNum = Max_W

        ' Select Case True runs the first case whose condition is True, so the order of the cases
        ' matters. Case Else covers the left origin with a vertical edge origin. For example,
        ' Width 200 and Length 100 with both flags set give an origin of (100, 50).
        Select Case True

            Case LRCenPos_EN And UDCenPos_EN : CenPos.X = Panle.Width / 2 : CenPos.Y = Panle.Length / 2
            Case Not LRCenPos_EN And UDCenPos_EN : CenPos.X = 0 : CenPos.Y = Panle.Length / 2
            Case LRCenPos_EN And Not UDCenPos_EN
                CenPos.X = Panle.Width / 2
                If UDNegative_EN = True Then : CenPos.Y = Panle.Length : Else : CenPos.Y = 0 : End If
            Case Else
                CenPos.X = 0
                If UDNegative_EN = True Then : CenPos.Y = Panle.Length : Else : CenPos.Y = 0 : End If
        End Select
    End Sub

    '维护数据范围
    Private Sub PlcNumInput1_TextChanged(sender As Object, e As EventArgs) Handles PlcNumInput1.TextChanged, PlcNumInput2.TextChanged
        ' Each axis range follows its origin: a centred axis spans minus half to plus half, and a
        ' left or top origin spans 0 to the full size. With UDNegative_EN, a vertical edge origin
        ' spans minus the full Length to 0. For example, a centred Width of 200 limits X1 and X2
        ' to −100 to 100.
        Select Case True
            Case LRCenPos_EN And UDCenPos_EN     '左右零点在中心，上下零点在中心。有负数
                X1.MaxNum = Panle.Width / 2
                X1.MinNum = -Panle.Width / 2
                X2.MaxNum = Panle.Width / 2
                X2.MinNum = -Panle.Width / 2
                Y1.MaxNum = Panle.Length / 2
                Y1.MinNum = -Panle.Length / 2
                Y2.MaxNum = Panle.Length / 2
                Y2.MinNum = -Panle.Length / 2
            Case Not LRCenPos_EN And UDCenPos_EN '左右零点在左边，上下中心开始
                X1.MaxNum = Panle.Width
                X1.MinNum = 0
                X2.MaxNum = Panle.Width
                X2.MinNum = 0
                Y1.MaxNum = Panle.Length / 2
                Y1.MinNum = -Panle.Length / 2
                Y2.MaxNum = Panle.Length / 2
                Y2.MinNum = -Panle.Length / 2
            Case LRCenPos_EN And Not UDCenPos_EN '左右中心开始，上下零点
                X1.MaxNum = Panle.Width / 2
                X1.MinNum = -Panle.Width / 2
                X2.MaxNum = Panle.Width / 2
                X2.MinNum = -Panle.Width / 2
                If UDNegative_EN = True Then
                    Y1.MaxNum = 0
                    Y1.MinNum = -Panle.Length
                    Y2.MaxNum = 0
                    Y2.MinNum = -Panle.Length
                Else
                    Y1.MaxNum = Panle.Length
                    Y1.MinNum = 0
                    Y2.MaxNum = Panle.Length
                    Y2.MinNum = 0
                End If
            Case Else
                X1.MaxNum = Panle.Width
                X1.MinNum = 0
                X2.MaxNum = Panle.Width
                X2.MinNum = 0
                If UDNegative_EN = True Then
                    Y1.MaxNum = 0
                    Y1.MinNum = -Panle.Length
                    Y2.MaxNum = 0
                    Y2.MinNum = -Panle.Length
                Else

                    Y1.MaxNum = Panle.Length
                    Y1.MinNum = 0
                    Y2.MaxNum = Panle.Length
                    Y2.MinNum = 0
                End If
        End Select
    End Sub
    Private Sub PlcNumInput_TextChanged(sender As Object, e As EventArgs) Handles X1.TextChanged, Y1.TextChanged, X2.TextChanged, Y2.TextChanged, PlcNumInput6.TextChanged, PlcNumInput7.TextChanged, PlcNumInput4.TextChanged, PlcNumInput5.TextChanged, PlcNumInput2.TextChanged, PlcNumInput1.TextChanged
        If Panle.Width <= 0 AndAlso Panle.Length <= 0 Then Return ' no panel size: nothing to draw
        Dim bitmap As New Drawing.Bitmap(PictureBox1.Width, PictureBox1.Height)
        Dim scale As Double
        ' The smaller of the two pixel-per-unit ratios is used so the whole panel fits. For a
        ' 400×300 box and a 200×100 panel, the ratios are 2 and 3, so scale = 2.
        If PictureBox1.Width / Panle.Width <= PictureBox1.Height / Panle.Length Then
            scale = PictureBox1.Width / Panle.Width
        Else
            scale = PictureBox1.Height / Panle.Length
        End If
        Dim pos As New PointF

        '中心零点
        Select Case True

            Case LRCenPos_EN And UDCenPos_EN : CenPos.X = Panle.Width / 2 : CenPos.Y = Panle.Length / 2
            Case Not LRCenPos_EN And UDCenPos_EN : CenPos.X = 0 : CenPos.Y = Panle.Length / 2
            Case LRCenPos_EN And Not UDCenPos_EN
                CenPos.X = Panle.Width / 2
                If UDNegative_EN = True Then : CenPos.Y = Panle.Length : Else : CenPos.Y = 0 : End If
            Case Else
                CenPos.X = 0
                If UDNegative_EN = True Then : CenPos.Y = Panle.Length : Else : CenPos.Y = 0 : End If
        End Select
        ' This offset is in panel units and centres the panel in the box; Draw_MK multiplies it by
        ' scale. With the numbers above, pos is (0, 25), so the panel is drawn 50 pixels down.
        pos.X = (PictureBox1.Width / scale - Panle.Width) / 2
        pos.Y = (PictureBox1.Height / scale - Panle.Length) / 2

        Draw_MK(scale, pos, bitmap)
        ' The new image is assigned before the old one is disposed, so the box never holds a
        ' disposed image, and each redraw's bitmap is released once it is replaced.
        Dim oldImage As Image = PictureBox1.Image
        PictureBox1.Image = bitmap
        If oldImage IsNot Nothing Then oldImage.Dispose()

    End Sub


    ''' <summary>
    ''' The coordinates are converted to the integer Rectangle, so they are rounded to whole pixels.
    ''' The black body is drawn first, then each green band over it. A band whose ITO value is zero
    ''' gets a zero-sized rectangle, which draws nothing.
    ''' </summary>
    Private Sub Draw_MK(ByVal scale As Double, ByVal Pos As PointF, ByRef Bitmap As Bitmap)
        Dim rect As New Rectangle()
        rect.X = Pos.X * scale
        rect.Y = Pos.Y * scale
        rect.Width = Panle.Width * scale
        rect.Height = Panle.Length * scale
        Using sb As New SolidBrush(Color.Black)
            Using g As Graphics = Graphics.FromImage(Bitmap)
                g.FillRectangle(sb, rect)
            End Using
        End Using
        '上边缘
        rect.X = Pos.X * scale
        rect.Y = Pos.Y * scale
        rect.Width = Panle.Width * scale
        rect.Height = Panle.ITO_U * scale
        ' A nonzero band that would round below one pixel is widened to 1 so it stays visible. For
        ' example, ITO_U = 0.2 at scale 2 gives 0.4, which rounds to 0 and is raised to 1.
        If rect.Width < 1 And Panle.ITO_U > 0 Then : rect.Width = 1 : End If
        If rect.Height < 1 And Panle.ITO_U > 0 Then : rect.Height = 1 : End If
        Using sb As New SolidBrush(Color.Green)
            Using g As Graphics = Graphics.FromImage(Bitmap)
                g.FillRectangle(sb, rect)
            End Using
        End Using
        '左边缘
        rect.X = Pos.X * scale
        rect.Y = Pos.Y * scale
        rect.Width = Panle.ITO_L * scale
        rect.Height = Panle.Length * scale
        If rect.Width < 1 And Panle.ITO_L > 0 Then : rect.Width = 1 : End If
        If rect.Height < 1 And Panle.ITO_L > 0 Then : rect.Height = 1 : End If
        Using sb As New SolidBrush(Color.Green)
            Using g As Graphics = Graphics.FromImage(Bitmap)
                g.FillRectangle(sb, rect)
            End Using
        End Using
        '下边缘
        rect.X = Pos.X * scale
        ' The bottom band starts ITO_D above the panel's lower edge, so it ends flush with that
        ' edge.
        rect.Y = (Pos.Y + Panle.Length - Panle.ITO_D) * scale
        rect.Width = Panle.Width * scale
        rect.Height = Panle.ITO_D * scale
        If rect.Width < 1 And Panle.ITO_D > 0 Then : rect.Width = 1 : End If
        If rect.Height < 1 And Panle.ITO_D > 0 Then : rect.Height = 1 : End If
        Using sb As New SolidBrush(Color.Green)
            Using g As Graphics = Graphics.FromImage(Bitmap)
                g.FillRectangle(sb, rect)
            End Using
        End Using
        '右边缘
        rect.X = (Pos.X + Panle.Width - Panle.ITO_R) * scale
        rect.Y = Pos.Y * scale
        rect.Width = Panle.ITO_R * scale
        rect.Height = Panle.Length * scale
        If rect.Width < 1 And Panle.ITO_R > 0 Then : rect.Width = 1 : End If
        If rect.Height < 1 And Panle.ITO_R > 0 Then : rect.Height = 1 : End If
        Using sb As New SolidBrush(Color.Green)
            Using g As Graphics = Graphics.FromImage(Bitmap)
                g.FillRectangle(sb, rect)
            End Using
        End Using

    End Sub

    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.MouseClick
        ' Clicking the preview opens a web page through the shell. If that start throws, an error
        ' box says that no browser is installed.
        Try
            Diagnostics.Process.Start("https://harm-proteome.org/")
        Catch ex As Exception
            MessageBox.Show("没有安装浏览器", "错误", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
