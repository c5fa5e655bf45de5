''' <summary>
''' Lets the user enter a panel's size and a set of edge coordinates, keeps each coordinate input's
''' allowed range consistent with where the origin sits, and draws a scaled preview of the panel.
''' Three public flags choose the origin: centred left-right, centred up-down, and whether the
''' vertical axis runs negative. The Load handler and both TextChanged handlers read these flags, so
''' they must be set before the form is shown. Editing the size inputs re-bounds every X and Y input
''' through SetXPos and SetYPos, while editing the size or several other inputs redraws the preview
''' through Draw_MK.
''' </summary>
Public Class BKForm1
    '左右中间选择
    Public LRCenPos_EN As Boolean
    '上下中间选择
    Public UDCenPos_EN As Boolean
    '上下坐标负数选择 BK必然为上下坐标负数
    Public UDNegative_EN As Boolean = True
    '中心点
    Dim CenPos As BaseStructure.XYPosition
    '最大长
    Public Max_L As Double = 1300
    '最大宽
    Public Max_W As Double = 1300

    ''' <summary>
    ''' Skipped in the designer. Otherwise it caps the two size inputs at Max_L and Max_W and places
    ''' CenPos from the flags. For example, with both centring flags off and UDNegative_EN on, the
    ''' origin is (0, Length).
    ''' </summary>
    Private Sub BKForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If Not Me.DesignMode Then
            PlcNumInput1.MaxNum = Max_L
            PlcNumInput2.MaxNum = Max_W
            ' The four cases cover every combination of the two centring flags. UDNegative_EN
            ' matters only when up-down is not centred.
            Select Case True   '设置初始框图中心点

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
                Case Else
                    CenPos.X = 0
                    If UDNegative_EN Then
                        CenPos.Y = Panle.Length
                    Else
                        CenPos.Y = 0
                    End If

            End Select
        End If
    End Sub
    ''' <summary>
    ''' Gives all X and Y inputs a range that matches the origin. For example, with left-right
    ''' centred, up-down not centred, UDNegative_EN on and Width=Length=1300, X is limited to
    ''' -650..650 and Y to -1300..0.
    ''' </summary>
    Private Sub PlcNumInput1_TextChanged(sender As Object, e As EventArgs) Handles PlcNumInput1.TextChanged, PlcNumInput2.TextChanged
        Select Case True   '设置边界点

            Case LRCenPos_EN And UDCenPos_EN
                SetXPos(Panle.Width / 2, -Panle.Width / 2)
                SetYPos(Panle.Length / 2, -Panle.Length / 2)
            Case Not LRCenPos_EN And UDCenPos_EN
                SetXPos(Panle.Width, 0)
                SetYPos(Panle.Length / 2, -Panle.Length / 2)
            Case LRCenPos_EN And Not UDCenPos_EN
                SetXPos(Panle.Width / 2, -Panle.Width / 2)
                If UDNegative_EN Then
                    SetYPos(0, -Panle.Length)
                Else
                    SetYPos(Panle.Length, 0)
                End If
            Case Else
                SetXPos(Panle.Width, 0)
                If UDNegative_EN Then
                    SetYPos(0, -Panle.Length)
                Else
                    SetYPos(Panle.Length, 0)
                End If

        End Select
    End Sub

    ''' <summary>
    ''' 设置横轴边界
    ''' </summary>
    ''' <param name="Max"></param>
    ''' <param name="Min"></param>
    Private Sub SetXPos(ByVal Max As Double, ByVal Min As Double)
        ' Every X input, across the L, R, U and D pairs, gets the same Max and Min. The panel's
        ' height never affects X.
        XL1.MaxNum = Max
        XL1.MinNum = Min
        XL2.MaxNum = Max
        XL2.MinNum = Min
        XR1.MaxNum = Max
        XR1.MinNum = Min
        XR2.MaxNum = Max
        XR2.MinNum = Min
        XU1.MaxNum = Max
        XU1.MinNum = Min
        XU2.MaxNum = Max
        XU2.MinNum = Min
        XD1.MaxNum = Max
        XD1.MinNum = Min
        XD2.MaxNum = Max
        XD2.MinNum = Min
    End Sub

    ''' <summary>
    ''' 设置纵轴边界
    ''' </summary>
    ''' <param name="Max"></param>
    ''' <param name="Min"></param>
    Private Sub SetYPos(ByVal Max As Double, ByVal Min As Double)
        ' Mirrors SetXPos for every Y input, using bounds derived from the panel Length.
        YL1.MaxNum = Max
        YL1.MinNum = Min
        YL2.MaxNum = Max
        YL2.MinNum = Min
        YR1.MaxNum = Max
        YR1.MinNum = Min
        YR2.MaxNum = Max
        YR2.MinNum = Min
        YU1.MaxNum = Max
        YU1.MinNum = Min
        YU2.MaxNum = Max
        YU2.MinNum = Min
        YD1.MaxNum = Max
        YD1.MinNum = Min
        YD2.MaxNum = Max
        YD2.MinNum = Min
    End Sub

    ''' <summary>
    ''' Rebuilds the whole preview into a new bitmap whenever a size input or one of the other
    ''' listed inputs changes.
    ''' </summary>
    Private Sub PlcNumInput_TextChanged(sender As Object, e As EventArgs) Handles PlcNumInput1.TextChanged, PlcNumInput2.TextChanged, PlcNumInput4.TextChanged, PlcNumInput5.TextChanged, PlcNumInput6.TextChanged, PlcNumInput7.TextChanged, XL2.TextChanged
        If Panle.Width <= 0 AndAlso Panle.Length <= 0 Then Return ' no panel size: nothing to draw
        Dim Bitmap As New Bitmap(PictureBox1.Width, PictureBox1.Height)  '画一个位图
        Dim scale As Double    '计算缩放比例
        ' Picks the smaller of the two ratios so the whole panel fits inside the picture box. For
        ' example, a 400x300 box and a 1300x1000 panel give 0.3077 and 0.3, so the scale is 0.3.
        If PictureBox1.Width / Panle.Width <= PictureBox1.Height / Panle.Length Then
            scale = PictureBox1.Width / Panle.Width
        Else
            scale = PictureBox1.Height / Panle.Length
        End If
        Dim Pos As PointF   '绘图开始点

        Select Case True   '根据测量类型调整中心点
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
            Case Else
                CenPos.X = 0
                If UDNegative_EN Then
                    CenPos.Y = Panle.Length
                Else
                    CenPos.Y = 0
                End If
        End Select
        ' Pos is in panel units and centres the panel along the axis with spare room. Continuing
        ' the example, X = (400/0.3 - 1300)/2 ≈ 16.7 and Y = (1000 - 1000)/2 = 0.
        Pos.X = (PictureBox1.Width / scale - Panle.Width) / 2
        Pos.Y = (PictureBox1.Height / scale - Panle.Length) / 2
        Draw_MK(scale, Pos, Bitmap)
        ' Keeps the old image, assigns the new one, then disposes the old one. This order means
        ' the picture box never shows an image that has already been disposed.
        Dim OldImage As Image = PictureBox1.Image
        PictureBox1.Image = Bitmap
        If OldImage IsNot Nothing Then OldImage.Dispose()
    End Sub


    ''' <summary>
    ''' Draw_MK first fills the whole panel black, then paints the four green strips over it. The
    ''' black fill must come first, or it would cover the strips. Pos and the sizes are in panel
    ''' units and are multiplied by scale, then rounded to whole pixels when stored in the integer
    ''' Rectangle.
    ''' </summary>
    Private Sub Draw_MK(ByVal scale As Double, ByVal Pos As PointF, ByRef Bitmap As Bitmap)
        Dim CurrentRec As New Rectangle

        '画面板
        CurrentRec.X = Pos.X * scale
        CurrentRec.Y = Pos.Y * scale
        CurrentRec.Width = Panle.Width * scale
        CurrentRec.Height = Panle.Length * scale
        Using currentile = New SolidBrush(Color.Black)
            Using Graphics As Graphics = Graphics.FromImage(Bitmap)
                Graphics.FillRectangle(currentile, CurrentRec)
            End Using
        End Using
        '上ITO
        CurrentRec.X = Pos.X * scale
        CurrentRec.Y = Pos.Y * scale
        CurrentRec.Width = Panle.Width * scale
        CurrentRec.Height = Panle.ITO_U * scale
        ' A strip with a positive width rounds to 0 pixels if it is too thin, so it is widened to
        ' 1 pixel to stay visible. A zero-width strip stays 0 pixels, which means nothing is drawn
        ' for it.
        If CurrentRec.Width < 1 And Panle.ITO_U > 0 Then
            CurrentRec.Width = 1
        End If
        If CurrentRec.Height < 1 And Panle.ITO_U > 0 Then
            CurrentRec.Height = 1
        End If
        Using currentile = New SolidBrush(Color.Green)
            Using Graphics As Graphics = Graphics.FromImage(Bitmap)
                Graphics.FillRectangle(currentile, CurrentRec)
            End Using
        End Using

        '左ITO
        CurrentRec.X = Pos.X * scale
        CurrentRec.Y = Pos.Y * scale
        CurrentRec.Width = Panle.ITO_L * scale
        CurrentRec.Height = Panle.Length * scale
        If CurrentRec.Width < 1 And Panle.ITO_L > 0 Then
            CurrentRec.Width = 1
        End If
        If CurrentRec.Height < 1 And Panle.ITO_L > 0 Then
            CurrentRec.Height = 1
        End If
        Using currentile = New SolidBrush(Color.Green)
            Using Graphics As Graphics = Graphics.FromImage(Bitmap)
                Graphics.FillRectangle(currentile, CurrentRec)
            End Using
        End Using

        '下ITO
        CurrentRec.X = Pos.X * scale
        ' The bottom strip starts ITO_D above the panel's lower edge. For example, with Pos.Y=0,
        ' Length=1000 and ITO_D=20, it starts at 980 panel units.
        CurrentRec.Y = (Pos.Y + Panle.Length - Panle.ITO_D) * scale
        CurrentRec.Width = Panle.Width * scale
        CurrentRec.Height = Panle.ITO_D * scale
        If CurrentRec.Width < 1 And Panle.ITO_D > 0 Then
            CurrentRec.Width = 1
        End If
        If CurrentRec.Height < 1 And Panle.ITO_D > 0 Then
            CurrentRec.Height = 1
        End If
        Using currentile = New SolidBrush(Color.Green)
            Using Graphics As Graphics = Graphics.FromImage(Bitmap)
                Graphics.FillRectangle(currentile, CurrentRec)
            End Using
        End Using

        '右ITO
        CurrentRec.X = (Pos.X + Panle.Width - Panle.ITO_R) * scale
        CurrentRec.Y = Pos.Y * scale
        CurrentRec.Width = Panle.ITO_R * scale
        CurrentRec.Height = Panle.Length * scale
        If CurrentRec.Width < 1 And Panle.ITO_R > 0 Then
            CurrentRec.Width = 1
        End If
        If CurrentRec.Height < 1 And Panle.ITO_R > 0 Then
            CurrentRec.Height = 1
        End If
        Using currentile = New SolidBrush(Color.Green)
            Using Graphics As Graphics = Graphics.FromImage(Bitmap)
                Graphics.FillRectangle(currentile, CurrentRec)
            End Using
        End Using
    End Sub




    ''' <summary>
    ''' Clicking the preview asks the shell to open a fixed web address. If that call throws any
    ''' exception, an error message box is shown instead.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        Try

            Process.Start("https://donation.example/qrcode")
        Catch ex As Exception
            MessageBox.Show("捐赠二维码失效,开发不易，如愿意捐赠请访问公众号留言，请作者捐赠", "Unknown Error", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try
    End Sub
End Class
