' Draws pattern-match results as overlays on NI Vision images, runs the image viewer's pixel
' readout and wheel zoom, and holds plane-geometry helpers for this camera control. Each DrawMatch
' overload takes one kind of match result. For every match it calls the DrawTarget overload that
' takes corners and a position, which draws the outline, two arrowheads and a centre cross. It
' then writes a label whose numbers come from CCD_Result at the same index. Arrow lengths, cross
' arms and font size all scale with image width over 640. Circle_Center uses Y_Coordinates to find
' the centres of a circle of given radius through two points, Data_Validation says whether such a
' circle exists, and all three give Nothing, 0 or False while PLC.PLCRun is false.
Imports System.Runtime.InteropServices
Imports System.Threading
Imports HalconDotNet

Partial Public Class NiCamera
    Inherits System.Windows.Forms.UserControl

#Region "识别模块"

#Region "获取2次窗口最大像素最小像素"
#End Region

#End Region

    ''' <summary>
    ''' Updates the grey-value, X and Y status labels from the pixel under the pointer; the labels
    ''' are rewritten on every move even when no pixel could be read.
    ''' </summary>
    Private Sub ImageViewer1_ImageMouseMove(sender As Object, e As NationalInstruments.Vision.WindowsForms.ImageMouseEventArgs) Handles ImageViewer1.ImageMouseMove
        '鼠标滑动时，获取灰色图片的阀值和图像坐标
        Dim ff As Boolean = False
        ' With no image, Image?.Width yields Nothing and AndAlso treats that as False, so no pixel
        ' is read; a pointer outside the image bounds is also skipped, and GrayValue then keeps
        ' the value from the last good read.
        If ImageViewer1.Image?.Width > 0 AndAlso ImageViewer1.Image?.Height > 0 AndAlso e.Point.X < ImageViewer1.Image?.Width AndAlso e.Point.Y < ImageViewer1.Image?.Height Then
            Try
                ' ff is passed to Enter and checked in Finally, so Exit runs only when Enter set
                ' it true; any exception from GetPixel is swallowed.
                ImageSL.Enter(ff)
                Dim pixel = ImageViewer1.Image.GetPixel(e.Point)
                Select Case ImageViewer1.Image.Type
                    Case NationalInstruments.Vision.ImageType.U8 '8灰度
                        GrayValue = pixel.Grayscale
                    Case NationalInstruments.Vision.ImageType.I16
                        GrayValue = pixel.Grayscale
                    Case NationalInstruments.Vision.ImageType.Single
                        GrayValue = pixel.Grayscale
                    Case NationalInstruments.Vision.ImageType.Rgb32
                        ' Colour pixels are reduced to the plain mean of the three channels, e.g.
                        ' R=30, G=60, B=90 gives 60; the CInt casts stop Byte addition from
                        ' overflowing.
                        GrayValue = (CInt(pixel.Rgb32.Red) + CInt(pixel.Rgb32.Green) + CInt(pixel.Rgb32.Blue)) / 3
                    Case NationalInstruments.Vision.ImageType.RgbU64
                        GrayValue = (CInt(pixel.RgbU64.Red) + CInt(pixel.RgbU64.Green) + CInt(pixel.RgbU64.Blue)) / 3
                    Case NationalInstruments.Vision.ImageType.U16
                        GrayValue = pixel.Grayscale
                    ' Any other image type leaves GrayValue unchanged from the previous read.
                    Case Else
                End Select
            Catch ex As Exception
            Finally
                If ff Then ImageSL.Exit()
            End Try
        End If

        ' Only the two listed languages update the label; for any other SysLanguage value the old
        ' text stays.
        Select Case Language.SysLanguage
            Case Language.LanguageEnum.中文
                GrayLabel.Text = "阀值：" & CStr(CInt(GrayValue))
            Case Language.LanguageEnum.英文
                GrayLabel.Text = "G_Value:" & CStr(CInt(GrayValue))
        End Select


        '显示图像坐标
        XLabel.Text = "X:" & CStr(CInt(e.Point.X - InteriorValue.Org_x))
        ' Both coordinates are shown relative to InteriorValue.Org_x and Org_y: a pointer at X 500
        ' with Org_x 100 reads X:400, and CInt rounds fractional positions.
        YLabel.Text = "Y:" & CStr(CInt(e.Point.Y - InteriorValue.Org_y))

    End Sub

    ''' <summary>
    ''' Shows the newly active viewer tool by its enum name, in the current language; other
    ''' languages leave the label untouched.
    ''' </summary>
    Private Sub ImageViewer1_ActiveToolChanged(sender As Object, e As EventArgs) Handles ImageViewer1.ActiveToolChanged
        Select Case Language.SysLanguage
            Case Language.LanguageEnum.中文
                ToolLabel.Text = "当前工具：" & ImageViewer1.ActiveTool.ToString
            Case Language.LanguageEnum.英文
                ToolLabel.Text = "Cur_Tool:" & ImageViewer1.ActiveTool.ToString
        End Select

    End Sub

    ''' <summary>
    ''' Wheel up zooms in by 1.2 with no upper limit. Wheel down zooms out only while the image
    ''' stays wider than the viewer; otherwise it switches to fit.
    ''' </summary>
    Private Sub ImageViewer1_MouseWheel(sender As Object, e As MouseEventArgs) Handles ImageViewer1.MouseWheel
        '放缩视图
        If e.Delta > 0 Then
            ImageViewer1.ZoomInfo.X *= 1.2
            ImageViewer1.ZoomInfo.Y *= 1.2
        Else
            ' Example: image 1000 wide, zoom 1.0, viewer 800 wide: 1/1.2*1000 is about 833, which
            ' is more than 800, so zoom becomes 0.833; the next step gives about 694, which is
            ' less than 800, so ZoomToFit is set instead.
            If ImageViewer1.ZoomInfo.X / 1.2 * ImageViewer1.Image.Width > ImageViewer1.Width Then
                ImageViewer1.ZoomInfo.X /= 1.2
                ImageViewer1.ZoomInfo.Y /= 1.2
            Else
                ImageViewer1.ZoomToFit = True
            End If
        End If
        ' The tool is only reset when the view is not in fit mode; the value 1024 is cast straight
        ' to ViewerTools.
        If Me.ImageViewer1.ZoomToFit = False Then
            '设置鼠标方式为原来的模式 ctrl+c不然会每次打开图片时自动跳转到放大以后的监控区域
            Me.ImageViewer1.ActiveTool = CType(1024, NationalInstruments.Vision.WindowsForms.ViewerTools)
        End If
    End Sub

    ''' <summary>
    ''' Overload for PatternMatchReport results. Each match needs at least one corner, and
    ''' CCD_Result must hold at least MatchResults.Count items, because the label text is read from
    ''' CCD_Result(i), not from the match itself.
    ''' </summary>
    Private Sub DrawMatch(ByRef Image As NationalInstruments.Vision.VisionImage, ByVal MatchResults As Collections.ObjectModel.Collection(Of NationalInstruments.Vision.Analysis.PatternMatchReport))

        Dim PointText As New NationalInstruments.Vision.PointContour
        Dim textOptions As New NationalInstruments.Vision.OverlayTextOptions

        ' Scale factor for text size: a 1280-wide image gives 2, so the font becomes 32; a
        ' 320-wide image gives 0.5 and font 8.
        Dim Multiplier_resolution As Double = Image.Width / 640.0
        Dim StrShow As String
        Dim i As Integer

        For i = 0 To MatchResults.Count - 1
            DrawTarget(Image, MatchResults(i).Corners, MatchResults(i).Position, MatchResults(i).Rotation, 10)
            PointText.X = MatchResults(i).Corners(0).X
            PointText.Y = MatchResults(i).Corners(0).Y
            textOptions.FontSize = 16 * Multiplier_resolution
            ' The label is rotated by 360 minus the match rotation and anchored at the first
            ' corner, so it tilts with the matched outline.
            textOptions.Angle = 360 - MatchResults(i).Rotation
            ' Label layout is index, X and Y, then the angle between << and >>, then the score,
            ' each passed through Module1.Format with 2.
            StrShow = CStr(i) & ":X=" & Module1.Format(CCD_Result.Item(i).X, 2) & ",Y=" & Module1.Format(CCD_Result.Item(i).Y, 2) & ",<<" & Module1.Format(CCD_Result.Item(i).Angle, 2) & ">>" & Module1.Format(CCD_Result.Item(i).Score, 2)

            Image.Overlays.Default.AddText(StrShow, PointText, NationalInstruments.Vision.Rgb32Value.RedColor, textOptions)
        Next

    End Sub

    ''' <summary>
    ''' Same drawing as the PatternMatchReport overload, for edge-based geometric matches; Rotation
    ''' is converted to Single for DrawTarget.
    ''' </summary>
    Private Sub DrawMatch(ByRef Image As NationalInstruments.Vision.VisionImage, ByVal MatchResults As Collections.ObjectModel.Collection(Of NationalInstruments.Vision.Analysis.GeometricEdgeBasedPatternMatch))

        Dim PointText As New NationalInstruments.Vision.PointContour
        Dim textOptions As New NationalInstruments.Vision.OverlayTextOptions

        Dim Multiplier_resolution As Double = Image.Width / 640.0
        Dim StrShow As String
        Dim i As Integer

        For i = 0 To MatchResults.Count - 1
            DrawTarget(Image, MatchResults(i).Corners, MatchResults(i).Position, CSng(MatchResults(i).Rotation), 10)
            PointText.X = MatchResults(i).Corners(0).X
            PointText.Y = MatchResults(i).Corners(0).Y
            textOptions.FontSize = 16 * Multiplier_resolution
            textOptions.Angle = 360 - MatchResults(i).Rotation
            StrShow = CStr(i) & ":X=" & Module1.Format(CCD_Result.Item(i).X, 2) & ",Y=" & Module1.Format(CCD_Result.Item(i).Y, 2) & ",<<" & Module1.Format(CCD_Result.Item(i).Angle, 2) & ">>" & Module1.Format(CCD_Result.Item(i).Score, 2)

            Image.Overlays.Default.AddText(StrShow, PointText, NationalInstruments.Vision.Rgb32Value.RedColor, textOptions)
        Next

    End Sub

    ''' <summary>
    ''' Same drawing again, for feature-based geometric matches, with the same CCD_Result length
    ''' requirement.
    ''' </summary>
    Private Sub DrawMatch(ByRef Image As NationalInstruments.Vision.VisionImage, ByVal MatchResults As Collections.ObjectModel.Collection(Of NationalInstruments.Vision.Analysis.GeometricFeatureBasedPatternMatch))

        Dim PointText As New NationalInstruments.Vision.PointContour
        Dim textOptions As New NationalInstruments.Vision.OverlayTextOptions

        Dim Multiplier_resolution As Double = Image.Width / 640.0
        Dim StrShow As String
        Dim i As Integer

        For i = 0 To MatchResults.Count - 1
            DrawTarget(Image, MatchResults(i).Corners, MatchResults(i).Position, CSng(MatchResults(i).Rotation), 10)
            PointText.X = MatchResults(i).Corners(0).X
            PointText.Y = MatchResults(i).Corners(0).Y
            textOptions.FontSize = 16 * Multiplier_resolution
            textOptions.Angle = 360 - MatchResults(i).Rotation
            StrShow = CStr(i) & ":X=" & Module1.Format(CCD_Result.Item(i).X, 2) & ",Y=" & Module1.Format(CCD_Result.Item(i).Y, 2) & ",<<" & Module1.Format(CCD_Result.Item(i).Angle, 2) & ">>" & Module1.Format(CCD_Result.Item(i).Score, 2)

            Image.Overlays.Default.AddText(StrShow, PointText, NationalInstruments.Vision.Rgb32Value.RedColor, textOptions)
        Next

    End Sub

    ''' <summary>
    ''' Draws a cross centred on Point: one line along Angle (in degrees) and one perpendicular,
    ''' each 2*L*scale long. Example: L=10, width 640, Angle 0, Point (100,50) gives lines
    ''' (110,50)-(90,50) and (100,60)-(100,40).
    ''' </summary>
    Private Sub DrawTarget(ByRef Image As NationalInstruments.Vision.VisionImage, ByVal Point As NationalInstruments.Vision.PointContour, ByVal Angle As Single, Optional ByVal L As Double = 10)

        Dim Line As New NationalInstruments.Vision.LineContour
        Dim PointTemp As New NationalInstruments.Vision.PointContour
        Dim Multiplier_resolution As Double = Image.Width / 640.0

        ' Dividing by 57.2957… converts degrees to radians; adding π gives the opposite end, π/2
        ' and 3π/2 give the perpendicular arm.
        PointTemp.X = L * Multiplier_resolution * Math.Cos(Angle / 57.29577951308232) + Point.X
        PointTemp.Y = L * Multiplier_resolution * Math.Sin(Angle / 57.29577951308232) + Point.Y
        Line.Start.X = PointTemp.X
        Line.Start.Y = PointTemp.Y
        PointTemp.X = L * Multiplier_resolution * Math.Cos(Angle / 57.29577951308232 + 3.141592653589793) + Point.X
        PointTemp.Y = L * Multiplier_resolution * Math.Sin(Angle / 57.29577951308232 + 3.141592653589793) + Point.Y
        Line.End.X = PointTemp.X
        Line.End.Y = PointTemp.Y
        Image.Overlays.Default.AddLine(Line, NationalInstruments.Vision.Rgb32Value.RedColor)

        PointTemp.X = L * Multiplier_resolution * Math.Cos(Angle / 57.29577951308232 + 1.5707963267948966) + Point.X
        PointTemp.Y = L * Multiplier_resolution * Math.Sin(Angle / 57.29577951308232 + 1.5707963267948966) + Point.Y
        Line.Start.X = PointTemp.X
        Line.Start.Y = PointTemp.Y
        PointTemp.X = L * Multiplier_resolution * Math.Cos(Angle / 57.29577951308232 + 4.71238898038469) + Point.X
        PointTemp.Y = L * Multiplier_resolution * Math.Sin(Angle / 57.29577951308232 + 4.71238898038469) + Point.Y
        Line.End.X = PointTemp.X
        Line.End.Y = PointTemp.Y
        Image.Overlays.Default.AddLine(Line, NationalInstruments.Vision.Rgb32Value.RedColor)

    End Sub

    ''' <summary>
    ''' Outlines the match polygon and fills small triangular arrowheads at Corners(1) and
    ''' Corners(3); Corners must have at least four points or indexing fails.
    ''' </summary>
    Private Sub DrawTarget(ByRef Image As NationalInstruments.Vision.VisionImage, ByVal Corners As Collections.ObjectModel.Collection(Of NationalInstruments.Vision.PointContour), ByVal Angle As Single, Optional ByVal L As Double = 10)

        Dim ArrowPoint1 As New NationalInstruments.Vision.PointContour
        Dim ArrowPoint2 As New NationalInstruments.Vision.PointContour
        Dim ArrowPoint3 As New NationalInstruments.Vision.PointContour
        Dim Polygon As NationalInstruments.Vision.PolygonContour
        Dim Multiplier_resolution As Double = Image.Width / 640.0

        Polygon = New NationalInstruments.Vision.PolygonContour(Corners)
        Image.Overlays.Default.AddPolygon(Polygon, NationalInstruments.Vision.Rgb32Value.RedColor)

        Polygon.Points.Clear()
        Polygon.Points.Add(Corners(1))
        ' Arrowhead side points lie L*scale from the corner at Angle−180°±15° (0.2618 rad is 15°).
        ' Example: Angle 0, corner (200,100), scale 1: about (190.34,97.41) and (190.34,102.59),
        ' so the tip points along +X.
        ArrowPoint1.X = L * Multiplier_resolution * Math.Cos(Angle / 57.29577951308232 + 0.2617993877991494 - 3.141592653589793) + Corners(1).X
        ArrowPoint1.Y = L * Multiplier_resolution * Math.Sin(Angle / 57.29577951308232 + 0.2617993877991494 - 3.141592653589793) + Corners(1).Y
        Polygon.Points.Add(ArrowPoint1)
        ArrowPoint2.X = L * Multiplier_resolution * Math.Cos(Angle / 57.29577951308232 - 0.2617993877991494 - 3.141592653589793) + Corners(1).X
        ArrowPoint2.Y = L * Multiplier_resolution * Math.Sin(Angle / 57.29577951308232 - 0.2617993877991494 - 3.141592653589793) + Corners(1).Y
        Polygon.Points.Add(ArrowPoint2)
        ArrowPoint3.X = Corners(1).X
        ArrowPoint3.Y = Corners(1).Y
        ' The corner is appended again so the triangle closes, and PaintValue fills it.
        Polygon.Points.Add(ArrowPoint3)
        Image.Overlays.Default.AddPolygon(Polygon, NationalInstruments.Vision.Rgb32Value.RedColor, NationalInstruments.Vision.DrawingMode.PaintValue)

        Polygon.Points.Clear()
        Polygon.Points.Add(Corners(3))
        ' At Corners(3) the base sits at Angle−90°±15°, so this arrowhead points along Angle+90°;
        ' with Angle 0 and corner (200,100) the side points are about (202.59,90.34) and
        ' (197.41,90.34).
        ArrowPoint1.X = L * Multiplier_resolution * Math.Cos(Angle / 57.29577951308232 + 0.2617993877991494 - 1.5707963267948966) + Corners(3).X
        ArrowPoint1.Y = L * Multiplier_resolution * Math.Sin(Angle / 57.29577951308232 + 0.2617993877991494 - 1.5707963267948966) + Corners(3).Y
        Polygon.Points.Add(ArrowPoint1)
        ArrowPoint2.X = L * Multiplier_resolution * Math.Cos(Angle / 57.29577951308232 - 0.2617993877991494 - 1.5707963267948966) + Corners(3).X
        ArrowPoint2.Y = L * Multiplier_resolution * Math.Sin(Angle / 57.29577951308232 - 0.2617993877991494 - 1.5707963267948966) + Corners(3).Y
        Polygon.Points.Add(ArrowPoint2)
        ArrowPoint3.X = Corners(3).X
        ArrowPoint3.Y = Corners(3).Y
        Polygon.Points.Add(ArrowPoint3)
        Image.Overlays.Default.AddPolygon(Polygon, NationalInstruments.Vision.Rgb32Value.RedColor, NationalInstruments.Vision.DrawingMode.PaintValue)

    End Sub

    ''' <summary>
    ''' Combined marker used by all three DrawMatch overloads: outline plus arrowheads when there
    ''' are exactly four corners, otherwise the corners are drawn as point symbols, and in both
    ''' cases a cross is drawn at Point.
    ''' </summary>
    Private Sub DrawTarget(ByRef Image As NationalInstruments.Vision.VisionImage, ByVal Corners As Collections.ObjectModel.Collection(Of NationalInstruments.Vision.PointContour), ByVal Point As NationalInstruments.Vision.PointContour, ByVal Angle As Single, Optional ByVal L As Double = 10)

        Dim Line As New NationalInstruments.Vision.LineContour
        Dim PointTemp As New NationalInstruments.Vision.PointContour
        Dim ArrowPoint1 As New NationalInstruments.Vision.PointContour
        Dim ArrowPoint2 As New NationalInstruments.Vision.PointContour
        Dim ArrowPoint3 As New NationalInstruments.Vision.PointContour
        Dim Polygon As NationalInstruments.Vision.PolygonContour
        Dim Multiplier_resolution As Double = Image.Width / 640.0

        ' Only an exact count of four takes the polygon branch, so a result with five or more
        ' corners is drawn as points and never indexed past the list.
        If Corners.Count = 4 Then
            Polygon = New NationalInstruments.Vision.PolygonContour(Corners)
            Image.Overlays.Default.AddPolygon(Polygon, NationalInstruments.Vision.Rgb32Value.RedColor)

            Polygon.Points.Clear()
            Polygon.Points.Add(Corners(1))
            ArrowPoint1.X = L * Multiplier_resolution * Math.Cos(Angle / 57.29577951308232 + 0.2617993877991494 - 3.141592653589793) + Corners(1).X
            ArrowPoint1.Y = L * Multiplier_resolution * Math.Sin(Angle / 57.29577951308232 + 0.2617993877991494 - 3.141592653589793) + Corners(1).Y
            Polygon.Points.Add(ArrowPoint1)
            ArrowPoint2.X = L * Multiplier_resolution * Math.Cos(Angle / 57.29577951308232 - 0.2617993877991494 - 3.141592653589793) + Corners(1).X
            ArrowPoint2.Y = L * Multiplier_resolution * Math.Sin(Angle / 57.29577951308232 - 0.2617993877991494 - 3.141592653589793) + Corners(1).Y
            Polygon.Points.Add(ArrowPoint2)
            ArrowPoint3.X = Corners(1).X
            ArrowPoint3.Y = Corners(1).Y
            Polygon.Points.Add(ArrowPoint3)
            Image.Overlays.Default.AddPolygon(Polygon, NationalInstruments.Vision.Rgb32Value.RedColor, NationalInstruments.Vision.DrawingMode.PaintValue)

            Polygon.Points.Clear()
            Polygon.Points.Add(Corners(3))
            ArrowPoint1.X = L * Multiplier_resolution * Math.Cos(Angle / 57.29577951308232 + 0.2617993877991494 - 1.5707963267948966) + Corners(3).X
            ArrowPoint1.Y = L * Multiplier_resolution * Math.Sin(Angle / 57.29577951308232 + 0.2617993877991494 - 1.5707963267948966) + Corners(3).Y
            Polygon.Points.Add(ArrowPoint1)
            ArrowPoint2.X = L * Multiplier_resolution * Math.Cos(Angle / 57.29577951308232 - 0.2617993877991494 - 1.5707963267948966) + Corners(3).X
            ArrowPoint2.Y = L * Multiplier_resolution * Math.Sin(Angle / 57.29577951308232 - 0.2617993877991494 - 1.5707963267948966) + Corners(3).Y
            Polygon.Points.Add(ArrowPoint2)
            ArrowPoint3.X = Corners(3).X
            ArrowPoint3.Y = Corners(3).Y
            Polygon.Points.Add(ArrowPoint3)
            Image.Overlays.Default.AddPolygon(Polygon, NationalInstruments.Vision.Rgb32Value.RedColor, NationalInstruments.Vision.DrawingMode.PaintValue)
        Else
            ' The symbol type is cast from 0, and every corner gets that symbol in red.
            Image.Overlays.Default.AddPoints(Corners, NationalInstruments.Vision.Rgb32Value.RedColor, New NationalInstruments.Vision.PointSymbol(CType(0, NationalInstruments.Vision.PointSymbolType)))
        End If

        ' The cross is built the same way as in the Point-only overload: both ends at distance
        ' L*scale, on opposite sides of Point.
        PointTemp.X = L * Multiplier_resolution * Math.Cos(Angle / 57.29577951308232) + Point.X
        PointTemp.Y = L * Multiplier_resolution * Math.Sin(Angle / 57.29577951308232) + Point.Y
        Line.Start.X = PointTemp.X
        Line.Start.Y = PointTemp.Y
        PointTemp.X = L * Multiplier_resolution * Math.Cos(Angle / 57.29577951308232 + 3.141592653589793) + Point.X
        PointTemp.Y = L * Multiplier_resolution * Math.Sin(Angle / 57.29577951308232 + 3.141592653589793) + Point.Y
        Line.End.X = PointTemp.X
        Line.End.Y = PointTemp.Y
        Image.Overlays.Default.AddLine(Line, NationalInstruments.Vision.Rgb32Value.RedColor)

        PointTemp.X = L * Multiplier_resolution * Math.Cos(Angle / 57.29577951308232 + 1.5707963267948966) + Point.X
        PointTemp.Y = L * Multiplier_resolution * Math.Sin(Angle / 57.29577951308232 + 1.5707963267948966) + Point.Y
        Line.Start.X = PointTemp.X
        Line.Start.Y = PointTemp.Y
        PointTemp.X = L * Multiplier_resolution * Math.Cos(Angle / 57.29577951308232 + 4.71238898038469) + Point.X
        PointTemp.Y = L * Multiplier_resolution * Math.Sin(Angle / 57.29577951308232 + 4.71238898038469) + Point.Y
        Line.End.X = PointTemp.X
        Line.End.Y = PointTemp.Y
        Image.Overlays.Default.AddLine(Line, NationalInstruments.Vision.Rgb32Value.RedColor)

    End Sub

    ''' <summary>
    ''' Keeps the splitter at the height the image needs at the camera's aspect ratio, plus the
    ''' button row and 2 pixels. Example: width 800 with CCD 1280×1024 gives 640 + Button1.Height +
    ''' 2.
    ''' </summary>
    Private Sub NiCamera_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        SetSplitterDistance(CInt(Me.Width * CCD_Height / CCD_Width + Button1.Height + 2))
    End Sub

    Public Shared Function Get_Distance(ByVal Line As NationalInstruments.Vision.LineContour) As Double
        ' Euclidean length of the segment; a 3-4 segment gives 5.
        Return Math.Abs(Math.Sqrt((Line.Start.X - Line.End.X) ^ 2 + (Line.Start.Y - Line.End.Y) ^ 2))
    End Function

    Public Shared Function Get_Distance(ByVal Point1 As Point, ByVal Point2 As Point) As Double
        ' VB's ^ always returns Double, so squaring large Integer differences cannot overflow
        ' Integer.
        Return Math.Abs(Math.Sqrt((Point1.X - Point2.X) ^ 2 + (Point1.Y - Point2.Y) ^ 2))
    End Function

    Public Shared Function Get_Distance(ByVal Point1 As PointF, ByVal Point2 As PointF) As Double
        Return Math.Abs(Math.Sqrt((Point1.X - Point2.X) ^ 2 + (Point1.Y - Point2.Y) ^ 2))
    End Function

    ''' <summary>
    ''' Returns the two centres of circles of radius dRadius passing through p1 and p2. When
    ''' 2*dRadius is less than the chord length, Math.Sqrt gets a negative value and the coordinates
    ''' become NaN; Data_Validation tests this case.
    ''' </summary>
    Public Shared Function Circle_Center(ByVal p1 As BaseStructure.XYPosition, ByVal p2 As BaseStructure.XYPosition, ByVal dRadius As Double) As BaseStructure.XYPosition()
        Dim k As Double, k_verticle As Double, mid_x As Double, mid_y As Double, a As Double, b As Double, c As Double
        Dim center(1) As BaseStructure.XYPosition

        If Not PLC.PLCRun Then Return Nothing

        ' A point exactly at the origin is moved to X = 0.001 before the slope is taken.
        If p1.X = 0 And p1.Y = 0 Then
            p1.X = 0.001
        End If
        If p2.X = 0 And p2.Y = 0 Then
            p2.X = 0.001
        End If

        ' For a vertical chord the Double division gives Infinity; Round then isn't zero,
        ' k_verticle becomes zero, and the quadratic below gives x = mid_x ± half the chord offset
        ' with y = mid_y. Coincident points give NaN throughout.
        k = (p2.Y - p1.Y) / (p2.X - p1.X)
        ' A near-horizontal chord (|k| below 0.0005) puts both centres on the vertical bisector.
        ' Example: p1 (1,0), p2 (3,0), r √2 gives (2,1) and (2,−1).
        If Math.Round(k * 1000) = 0 Then
            center(0).X = (p1.X + p2.X) / 2
            center(1).X = (p1.X + p2.X) / 2
            center(0).Y = p1.Y + Math.Sqrt(dRadius * dRadius - (p1.X - p2.X) * (p1.X - p2.X) / 4)
            center(1).Y = p2.Y - Math.Sqrt(dRadius * dRadius - (p1.X - p2.X) * (p1.X - p2.X) / 4)
        Else
            ' Otherwise the centres lie on the perpendicular bisector through the midpoint.
            ' Substituting it into the distance-to-p1 condition gives a*x² + b*x + c = 0, with a =
            ' 1+k_v² and c = (1+k_v²)*mid_x² − (r² − half-chord²).
            k_verticle = -1 / k
            mid_x = (p1.X + p2.X) / 2
            mid_y = (p1.Y + p2.Y) / 2
            a = 1 + k_verticle * k_verticle
            b = -2 * mid_x - k_verticle * k_verticle * (p1.X + p2.X)
            c = mid_x * mid_x + k_verticle * k_verticle * (p1.X + p2.X) * (p1.X + p2.X) / 4 - (dRadius * dRadius - ((mid_x - p1.X) * (mid_x - p1.X) + (mid_y - p1.Y) * (mid_y - p1.Y)))
            ' Example: p1 (1,1), p2 (3,3), r 2: k_v −1, a 2, b −8, c 6, discriminant 16, so x is 3
            ' or 1; the y values are 1 and 3, giving centres (3,1) and (1,3).
            center(0).X = (-1 * b + Math.Sqrt(b * b - 4 * a * c)) / (2 * a)
            center(1).X = (-1 * b - Math.Sqrt(b * b - 4 * a * c)) / (2 * a)
            center(0).Y = Y_Coordinates(mid_x, mid_y, k_verticle, center(0).X)
            center(1).Y = Y_Coordinates(mid_x, mid_y, k_verticle, center(1).X)
        End If
        Return center
    End Function

    ''' <summary>
    ''' Same computation as the XYPosition overload; Z of both points is ignored.
    ''' </summary>
    Public Shared Function Circle_Center(ByVal p1 As BaseStructure.XYZPosition, ByVal p2 As BaseStructure.XYZPosition, ByVal dRadius As Double) As BaseStructure.XYPosition()
        Dim k As Double, k_verticle As Double, mid_x As Double, mid_y As Double, a As Double, b As Double, c As Double
        Dim center(1) As BaseStructure.XYPosition

        If Not PLC.PLCRun Then Return Nothing

        If p1.X = 0 And p1.Y = 0 Then
            p1.X = 0.001
        End If
        If p2.X = 0 And p2.Y = 0 Then
            p2.X = 0.001
        End If

        k = (p2.Y - p1.Y) / (p2.X - p1.X)
        If Math.Round(k * 1000) = 0 Then
            center(0).X = (p1.X + p2.X) / 2
            center(1).X = (p1.X + p2.X) / 2
            center(0).Y = p1.Y + Math.Sqrt(dRadius * dRadius - (p1.X - p2.X) * (p1.X - p2.X) / 4)
            center(1).Y = p2.Y - Math.Sqrt(dRadius * dRadius - (p1.X - p2.X) * (p1.X - p2.X) / 4)
        Else
            k_verticle = -1 / k
            mid_x = (p1.X + p2.X) / 2
            mid_y = (p1.Y + p2.Y) / 2
            a = 1 + k_verticle * k_verticle
            b = -2 * mid_x - k_verticle * k_verticle * (p1.X + p2.X)
            c = mid_x * mid_x + k_verticle * k_verticle * (p1.X + p2.X) * (p1.X + p2.X) / 4 - (dRadius * dRadius - ((mid_x - p1.X) * (mid_x - p1.X) + (mid_y - p1.Y) * (mid_y - p1.Y)))
            center(0).X = (-1 * b + Math.Sqrt(b * b - 4 * a * c)) / (2 * a)
            center(1).X = (-1 * b - Math.Sqrt(b * b - 4 * a * c)) / (2 * a)
            center(0).Y = Y_Coordinates(mid_x, mid_y, k_verticle, center(0).X)
            center(1).Y = Y_Coordinates(mid_x, mid_y, k_verticle, center(1).X)
        End If
        Return center
    End Function

    ''' <summary>
    ''' Evaluates the line through (x,y) with slope k at x0, i.e. y + k*(x0 − x). Example: (2,2), k
    ''' −1, x0 3 gives 1.
    ''' </summary>
    Friend Shared Function Y_Coordinates(ByVal x As Double, ByVal y As Double, ByVal k As Double, ByVal x0 As Double) As Double
        If Not PLC.PLCRun Then Return 0
        Return k * x0 - k * x + y
    End Function

    ''' <summary>
    ''' True only when the points differ and a circle of radius dRadius can reach both. Example:
    ''' (1,1) and (3,3) are about 2.83 apart, so r 2 passes and r 1.4 fails. Equality gives a single
    ''' centre, returned twice.
    ''' </summary>
    Friend Function Data_Validation(ByVal p1 As BaseStructure.XYPosition, ByVal p2 As BaseStructure.XYPosition, ByVal dRadius As Double) As Boolean
        If Not PLC.PLCRun Then Return False
        Dim distance As Double = Math.Sqrt((p1.X - p2.X) * (p1.X - p2.X) + (p1.Y - p2.Y) * (p1.Y - p2.Y))
        If distance = 0 Then
            Return False
        ElseIf 2 * dRadius >= distance Then
            Return True
        Else
            Return False
        End If
    End Function


End Class
