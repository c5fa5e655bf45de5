' Draws the live-view overlay for the camera control onto a VisionImage. DrawRedStr first clears
' the default overlay. It then draws gold crosshair lines through the origin, a status column on
' the left and a camera-info column on the right. It picks one drawing branch for the latest
' vision result, using both the runtime type of the shared Results object and the Type or
' MultiType of the first CCD_Result entry. Text sizes and marker sizes scale with the image width
' relative to 640 pixels. The method reads and changes shared control state: it flips hr on every
' call, and when ClrEN is set it clears Results, the auxiliary point and line lists and
' SearchFrame.
Imports NationalInstruments.Vision
Imports NationalInstruments.Vision.Internal
Imports NationalInstruments.Vision.Acquisition
Imports NationalInstruments.Vision.Analysis
Imports System.Collections.ObjectModel
Imports System.Drawing.Imaging

Imports Point = NationalInstruments.Vision.PointContour

Partial Public Class NiCamera
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Rebuilds the whole overlay on each call, so callers can invoke it once per frame. The Try
    ''' has an empty Catch, so any exception stops drawing at that point without reporting it, and
    ''' the overlay items added before the failure stay on the image.
    ''' </summary>
    Sub DrawRedStr(ByRef Image As VisionImage)
        Dim PMResults As Collection(Of PatternMatchReport)
        Dim GeoResults As Collection(Of GeometricEdgeBasedPatternMatch)
        Dim GeoFResults As Collection(Of GeometricFeatureBasedPatternMatch)
        Dim EdgeReportResults As EdgeReport
        Dim ExtractContourReportResults As ExtractContourReport
        Dim ClampReportResults As ClampReport
        Dim CircleResults As Collection(Of CircleMatch)
        Dim EllipseResults As Collection(Of EllipseMatch)
        Dim RectangleResults As Collection(Of RectangleMatch)
        Dim LineMatchResults As Collection(Of LineMatch)
        Dim StraightEdgeReportResults As StraightEdgeReport
        Dim FindCircularEdgeReportResults As FindCircularEdgeReport
        Dim CrossoverResultsResults As CrossoverResults
        Dim CrossoverResults1Results As CrossoverResults1
        Dim ReadTextReportResults As ReadTextReport2
        Dim BarcodeReportResults As BarcodeReport
        Dim DataMatrixReportResults As DataMatrixReport
        Dim QRReportResults As QRReport
        Dim PDF417ReportResults As Collection(Of Pdf417Report)
        Dim VeriCodeReportResults As VeriCodeReport

        Dim ContourPoint As New PointContour
        Dim pts As New Collection(Of PointContour)
        Dim Line As New LineContour
        Dim options As New OverlayTextOptions

        Dim ErrMsgstr As String
        ' Every pixel size below is multiplied by this factor, so the overlay looks the same at
        ' any resolution. For example, a 1280-wide image gives ratio 2, so the status font is 80
        ' and the info lines are spaced 32 pixels apart.
        Dim ratio As Double = Image.Width / 640
        Try
            ' Clearing first keeps items from the previous frame from piling up, because
            ' everything below only adds to the default overlay.
            Image.Overlays.Default.Clear()
            ' The vertical and horizontal gold lines cross at (Org_x, Org_y) and span the full
            ' image. They mark the coordinate origin that the needle circle and the manual-result
            ' point are measured from.
            Line.Start.Initialize(InteriorValue.Org_x, 0)
            Line.End.Initialize(InteriorValue.Org_x, Image.Height)
            Image.Overlays.Default.AddLine(Line, New Rgb32Value(Color.Gold))
            Line.Start.Initialize(0, InteriorValue.Org_y)
            Line.End.Initialize(Image.Width, InteriorValue.Org_y)
            Image.Overlays.Default.AddLine(Line, New Rgb32Value(Color.Gold))
            options.FontSize = 40 * ratio
            options.TextDecoration.Bold = True
            Dim Str As String
            Dim S1 As String
            ' The status text is drawn green only when it equals exactly "正常". Any other value of
            ' ERR is drawn red.
            Str = ERR.ToString
            ContourPoint.X = 0
            ContourPoint.Y = 40 * ratio
            If Str = "正常" Then
                Image.Overlays.Default.AddText(Str, ContourPoint, Rgb32Value.GreenColor, options)
            Else
                Image.Overlays.Default.AddText(Str, ContourPoint, Rgb32Value.RedColor, options)
            End If
            ' The error message goes near the bottom edge, at Height minus 100*ratio. With ratio 1
            ' on a 480-high image, that is y = 380.
            If ErrMsg <> "" Then
                options.FontSize = 24 * ratio
                ContourPoint.X = 0
                ContourPoint.Y = Image.Height - 100 * ratio
                Image.Overlays.Default.AddText(ErrMsg, ContourPoint, Rgb32Value.BlueColor, options)
            End If
            ' From here the left-column info lines share a 16*ratio font, without bold. Each line
            ' sits 16*ratio below the previous one, starting at 56*ratio, just under the 40*ratio
            ' status line.
            options.FontSize = 16 * ratio
            options.TextDecoration.Bold = False

            options.FontSize = 16 * ratio
            S1 = "fps:" & Format(FPS, 3)
            ContourPoint.X = 0
            ContourPoint.Y = 16 * ratio + 40 * ratio
            Image.Overlays.Default.AddText(S1, ContourPoint, Rgb32Value.RedColor, options)
            ContourPoint.X = 0
            ContourPoint.Y = 32 * ratio + 40 * ratio
            Image.Overlays.Default.AddText("曝光时间:" & Format(InteriorValue.Exposure, 3) & "毫秒", ContourPoint, Rgb32Value.RedColor, options)
            ContourPoint.X = 0
            ContourPoint.Y = 48 * ratio + 40 * ratio
            Image.Overlays.Default.AddText("伽马值:" & Format(InteriorValue.Gamma, 3) & "毫秒", ContourPoint, Rgb32Value.RedColor, options)
            ContourPoint.X = 0
            ContourPoint.Y = 64 * ratio + 40 * ratio
            Image.Overlays.Default.AddText("增益:" & CStr(InteriorValue.Gain) & "毫秒", ContourPoint, Rgb32Value.RedColor, options)
            ContourPoint.X = 0
            ContourPoint.Y = 80 * ratio + 40 * ratio
            Image.Overlays.Default.AddText("宽度:" & CStr(Image.Width) & "毫秒", ContourPoint, Rgb32Value.RedColor, options)
            ContourPoint.X = 0
            ContourPoint.Y = 96 * ratio + 40 * ratio
            Image.Overlays.Default.AddText("高度:" & CStr(Image.Height) & "毫秒", ContourPoint, Rgb32Value.RedColor, options)
            ' Select Case True takes the first condition that holds. If TriggerMode is True but
            ' TriggerSource matches neither listed value, no case runs and Str still holds the ERR
            ' text assigned above.
            Select Case True
                Case TriggerMode = False
                    Str = "触发模式:关闭"
                Case TriggerSource = TriggerSourceType.Software
                    Str = "触发模式:软件触发"
                Case TriggerSource = TriggerSourceType.Line
                    Str = "触发模式:硬件触发" & ":" & CStr(BufferCount)
            End Select
            ContourPoint.X = 0
            ContourPoint.Y = 112 * ratio + 40 * ratio
            Image.Overlays.Default.AddText(Str, ContourPoint, Rgb32Value.RedColor, options)
            Str = "找图时间" & CStr(NIRunTime) & "  毫秒  分辨率:"
            ContourPoint.X = 0
            ContourPoint.Y = 128 * ratio + 40 * ratio
            Image.Overlays.Default.AddText(Str, ContourPoint, Rgb32Value.RedColor, options)
            ' hr is inverted after every use, so on successive calls this line alternates between
            ' "Snap(硬)" and "Grab(软)".
            If hr Then
                ErrMsgstr = "Snap(硬)"
            Else
                ErrMsgstr = "Grab(软)"
            End If
            hr = Not hr
            ContourPoint.X = 0
            ContourPoint.Y = 144 * ratio + 40 * ratio
            Image.Overlays.Default.AddText(ErrMsgstr, ContourPoint, Rgb32Value.RedColor, options)
            ' From here on, text is right-aligned to an anchor at x = Image.Width, which forms the
            ' right-hand info column. Later steps never set the alignment again, so result labels
            ' drawn further down are also right-aligned.
            options.HorizontalAlignment = HorizontalTextAlignment.Right
            ' ShowStr uses the same large font and the same 40*ratio baseline as the left status
            ' text. The lines below it reuse the left column's 16*ratio spacing.
            options.FontSize = 40 * ratio
            ContourPoint.X = Image.Width
            ContourPoint.Y = 40 * ratio
            Image.Overlays.Default.AddText(ShowStr, ContourPoint, Rgb32Value.GreenColor, options)
            options.FontSize = 16 * ratio
            ContourPoint.X = Image.Width
            ContourPoint.Y = 16 * ratio + 40 * ratio
            Image.Overlays.Default.AddText(ModelName & "", ContourPoint, Rgb32Value.RedColor, options)
            ContourPoint.X = Image.Width
            ContourPoint.Y = 32 * ratio + 40 * ratio
            Image.Overlays.Default.AddText(SerialNumber & "", ContourPoint, Rgb32Value.RedColor, options)
            ContourPoint.X = Image.Width
            ContourPoint.Y = 48 * ratio + 40 * ratio
            Image.Overlays.Default.AddText(VendorName & "", ContourPoint, Rgb32Value.RedColor, options)
            ContourPoint.X = Image.Width
            ContourPoint.Y = 64 * ratio + 40 * ratio
            Image.Overlays.Default.AddText(BusType & "", ContourPoint, Rgb32Value.RedColor, options)
            ContourPoint.X = Image.Width
            ContourPoint.Y = 80 * ratio + 40 * ratio
            Image.Overlays.Default.AddText(ActualBufferNumber & "", ContourPoint, Rgb32Value.RedColor, options)
            ' The needle circle is centred on the origin with diameter
            ' NeedleSize*100/InteriorValue.Ratio. For example, NeedleSize 1 with Ratio 0.5 gives a
            ' 200-pixel circle whose box starts 100 pixels left of and above (Org_x, Org_y). The
            ' circle is skipped when NeedleSize is 0 or less.
            If NeedleShow And NeedleSize > 0 Then
                Dim Circle As New OvalContour(InteriorValue.Org_x - NeedleSize * 50 / InteriorValue.Ratio,
                                          InteriorValue.Org_y - NeedleSize * 50 / InteriorValue.Ratio,
                                         NeedleSize * 100 / InteriorValue.Ratio,
                                         NeedleSize * 100 / InteriorValue.Ratio)
                Image.Overlays.Default.AddOval(Circle, Rgb32Value.BlueColor)
            End If
            ' A pending clear request wipes the shared result and the auxiliary lists before
            ' drawing, then resets the flag so the clear happens once. With Results set to
            ' Nothing, every TypeOf case below fails on this call, so only the manual case can
            ' still draw a result.
            If ClrEN Then
                Results = Nothing
                FindCircularLine.Clear()
                FindCircularPoint.Clear()
                SearchFrame.Clear()
                ClrEN = False
            End If

            ' Only the first CCD_Result entry picks the branch, by its Type or its MultiType. The
            ' Results object must also have the matching runtime type. Because these conditions
            ' use And rather than AndAlso, both sides are always evaluated, and the Count guard is
            ' what makes Item(0) safe to read.
            If CCD_Result.Count > 0 Then
                Select Case True
                    ' Manual results have no detection report, so the stored X and Y are mapped
                    ' back to pixels as value / GetRatio() + GetOrgX() (or GetOrgY()). For
                    ' example, X = 10, ratio 0.05 and origin x 320 give pixel x 520. After that
                    ' the axes are optionally swapped and then negated, in that order, and a
                    ' target is drawn there.
                    Case CCD_Result.Item(0).Type = NI_Type.手动
                        ContourPoint.X = CCD_Result.Item(0).X / GetRatio() + GetOrgX()
                        ContourPoint.Y = CCD_Result.Item(0).Y / GetRatio() + GetOrgY()
                        If InterchangeXY Then
                            Dim tt = ContourPoint.X
                            ContourPoint.X = ContourPoint.Y
                            ContourPoint.Y = tt
                        End If
                        If ReverseX Then ContourPoint.X = -ContourPoint.X
                        If ReverseY Then ContourPoint.Y = -ContourPoint.Y
                        DrawTarget(Image, ContourPoint, 0, 10)
                    ' The three pattern-match kinds hand the typed collection to DrawMatch.
                    ' Feature-based matches are drawn only when the first entry's Score is above
                    ' 0.
                    Case TypeOf Results Is Collection(Of PatternMatchReport) And (CCD_Result.Item(0).Type = NI_Type.图形匹配 OrElse CCD_Result.Item(0).MultiType = NI_Type.图形匹配)
                        PMResults = Results
                        DrawMatch(Image, PMResults)
                    Case TypeOf Results Is Collection(Of GeometricEdgeBasedPatternMatch) And (CCD_Result.Item(0).Type = NI_Type.几何匹配 OrElse CCD_Result.Item(0).MultiType = NI_Type.几何匹配)
                        GeoResults = Results
                        DrawMatch(Image, GeoResults)
                    Case TypeOf Results Is Collection(Of GeometricFeatureBasedPatternMatch) And (CCD_Result.Item(0).Type = NI_Type.特征匹配 OrElse CCD_Result.Item(0).MultiType = NI_Type.特征匹配) And CCD_Result.Item(0).Score > 0
                        GeoFResults = Results
                        DrawMatch(Image, GeoFResults)
                    ' Each detected edge gets a red square 5*ratio wide centred on its position,
                    ' since the square's corner is offset by half of that, 2.5*ratio.
                    Case TypeOf Results Is EdgeReport And (CCD_Result.Item(0).Type = NI_Type.边缘定位 OrElse CCD_Result.Item(0).MultiType = NI_Type.边缘定位)
                        EdgeReportResults = Results
                        Dim rect As RectangleContour
                        Dim i As Integer
                        For i = 0 To EdgeReportResults.Edges.Count - 1
                            rect = New RectangleContour(EdgeReportResults.Edges(i).Position.X - 2.5 * ratio, EdgeReportResults.Edges(i).Position.Y - 2.5 * ratio, 5 * ratio, 5 * ratio)
                            Image.Overlays.Default.AddRectangle(rect, Rgb32Value.RedColor)
                        Next
                    ' The contour points are copied into the method-local pts collection, which
                    ' starts empty on each call, and drawn as one open red polyline.
                    Case TypeOf Results Is ExtractContourReport And (CCD_Result.Item(0).Type = NI_Type.边缘轮廓 OrElse CCD_Result.Item(0).MultiType = NI_Type.边缘轮廓)
                        ExtractContourReportResults = Results
                        Dim i As Integer
                        For i = 0 To ExtractContourReportResults.ContourPoints.Count - 1
                            pts.Add(ExtractContourReportResults.ContourPoints(i))
                        Next
                        Image.Overlays.Default.AddPolyline(New PolylineContour(pts), Rgb32Value.RedColor)
                    ' The clamp result shows every rake search line in blue and every edge found
                    ' on it as a filled yellow dot of 4*ratio. Then it adds the two perpendicular
                    ' lines and filled red dots at firstEdge and lastEdge.
                    Case TypeOf Results Is ClampReport And (CCD_Result.Item(0).Type = NI_Type.宽度检测 OrElse CCD_Result.Item(0).MultiType = NI_Type.宽度检测)
                        ClampReportResults = Results
                        Dim i, c As Integer
                        For i = 0 To (ClampReportResults.vaRakeReport.SearchLines.Count - 1)
                            Image.Overlays.Default.AddLine(ClampReportResults.vaRakeReport.SearchLines(i).Line, Rgb32Value.BlueColor)
                            For c = 0 To (ClampReportResults.vaRakeReport.SearchLines(i).EdgeReport.Edges.Count - 1)
                                Dim Circle As New OvalContour(ClampReportResults.vaRakeReport.SearchLines(i).EdgeReport.Edges(c).Position.X - 2 * ratio,
                                                  ClampReportResults.vaRakeReport.SearchLines(i).EdgeReport.Edges(c).Position.Y - 2 * ratio,
                                                 4 * ratio,
                                                 4 * ratio)
                                Image.Overlays.Default.AddOval(Circle, Rgb32Value.YellowColor, DrawingMode.PaintValue)
                            Next
                        Next
                        Image.Overlays.Default.AddLine(ClampReportResults.firstPerpendicularLine, Rgb32Value.RedColor)
                        Image.Overlays.Default.AddLine(ClampReportResults.lastPerpendicularLine, Rgb32Value.RedColor)
                        Dim EdgeCircle As New OvalContour(ClampReportResults.firstEdge.X - 2 * ratio,
                                                 ClampReportResults.firstEdge.Y - 2 * ratio,
                                                4 * ratio,
                                                4 * ratio)
                        Image.Overlays.Default.AddOval(EdgeCircle, Rgb32Value.RedColor, DrawingMode.PaintValue)
                        EdgeCircle = New OvalContour(ClampReportResults.lastEdge.X - 2 * ratio,
                                                 ClampReportResults.lastEdge.Y - 2 * ratio,
                                                4 * ratio,
                                                4 * ratio)
                        Image.Overlays.Default.AddOval(EdgeCircle, Rgb32Value.RedColor, DrawingMode.PaintValue)
                    ' The circle, ellipse, rectangle and line cases share one NI_Type value. Only
                    ' the runtime type of Results decides which of them draws. Each shape gets an
                    ' index label, and the integer i is converted to text by AddText.
                    Case TypeOf Results Is Collection(Of CircleMatch) And (CCD_Result.Item(0).Type = NI_Type.形状查找 OrElse CCD_Result.Item(0).MultiType = NI_Type.形状查找)
                        CircleResults = Results
                        Dim i As Integer
                        For i = 0 To (CircleResults.Count - 1)
                            ' The oval's box is the centre minus the radius, with width and height
                            ' both twice the radius. A match at (100, 80) with radius 10 gives a
                            ' box from (90, 70) that is 20 by 20.
                            Dim Circle As New OvalContour(CircleResults(i).Center.X - CircleResults(i).Radius,
                                                  CircleResults(i).Center.Y - CircleResults(i).Radius,
                                                  CircleResults(i).Radius * 2,
                                                  CircleResults(i).Radius * 2)
                            Image.Overlays.Default.AddOval(Circle, Rgb32Value.RedColor)
                            DrawTarget(Image, CircleResults(i).Center, 0, 10)
                            Image.Overlays.Default.AddText(i, CircleResults(i).Center, Rgb32Value.RedColor, options)
                        Next
                    Case TypeOf Results Is Collection(Of EllipseMatch) And (CCD_Result.Item(0).Type = NI_Type.形状查找 OrElse CCD_Result.Item(0).MultiType = NI_Type.形状查找)
                        EllipseResults = Results
                        Dim i As Integer
                        For i = 0 To (EllipseResults.Count - 1)
                            ' The ellipse box is 2*MajorRadius wide and 2*MinorRadius high, both
                            ' centred on the match centre.
                            Dim Circle As New OvalContour(EllipseResults(i).Center.X - EllipseResults(i).MajorRadius,
                                                        EllipseResults(i).Center.Y - EllipseResults(i).MinorRadius,
                                                        EllipseResults(i).MajorRadius * 2,
                                                        EllipseResults(i).MinorRadius * 2)
                            Image.Overlays.Default.AddOval(Circle, Rgb32Value.RedColor)
                            DrawTarget(Image, EllipseResults(i).Center, 0, 10)
                            ' The label angle is 360 minus the match rotation. This value stays in
                            ' options for every later AddText in this call.
                            options.Angle = 360 - EllipseResults(i).Rotation
                            Image.Overlays.Default.AddText(i, EllipseResults(i).Center, Rgb32Value.RedColor, options)
                        Next
                    Case TypeOf Results Is Collection(Of RectangleMatch) And (CCD_Result.Item(0).Type = NI_Type.形状查找 OrElse CCD_Result.Item(0).MultiType = NI_Type.形状查找)
                        RectangleResults = Results
                        Dim i As Integer
                        For i = 0 To (RectangleResults.Count - 1)
                            ' The four corners of the match form a closed polygon. The index label
                            ' is placed at the first corner.
                            Dim RectangleC As New PolygonContour(RectangleResults(i).Corners)
                            Image.Overlays.Default.AddPolygon(RectangleC, Rgb32Value.RedColor)
                            options.Angle = 360 - RectangleResults(i).Rotation
                            Image.Overlays.Default.AddText(i, RectangleResults(i).Corners(0), Rgb32Value.RedColor, options)
                        Next
                    Case TypeOf Results Is Collection(Of LineMatch) And (CCD_Result.Item(0).Type = NI_Type.形状查找 OrElse CCD_Result.Item(0).MultiType = NI_Type.形状查找)
                        LineMatchResults = Results
                        Dim i As Integer
                        For i = 0 To (LineMatchResults.Count - 1)
                            Image.Overlays.Default.AddLine(LineMatchResults(i).Line, Rgb32Value.RedColor)
                            options.Angle = 360 - LineMatchResults(i).Rotation
                            Image.Overlays.Default.AddText(i, LineMatchResults(i).Line.Start, Rgb32Value.RedColor, options)
                        Next

                    ' Each fitted straight edge is drawn red, and each edge point used in the fit
                    ' is drawn as a filled yellow dot 2*ratio wide.
                    Case TypeOf Results Is StraightEdgeReport And (CCD_Result.Item(0).Type = NI_Type.寻找直线 OrElse CCD_Result.Item(0).MultiType = NI_Type.寻找直线)
                        StraightEdgeReportResults = Results
                        Dim i, c As Integer
                        For i = 0 To (StraightEdgeReportResults.StraightEdges.Count - 1)
                            Image.Overlays.Default.AddLine(StraightEdgeReportResults.StraightEdges(i).StraightEdge, Rgb32Value.RedColor)
                            For c = 0 To (StraightEdgeReportResults.StraightEdges(i).EdgesUsed.Count - 1)
                                Dim Circle As New OvalContour(StraightEdgeReportResults.StraightEdges(i).EdgesUsed(c).Position.X - 1 * ratio,
                                                  StraightEdgeReportResults.StraightEdges(i).EdgesUsed(c).Position.Y - 1 * ratio,
                                                 2 * ratio,
                                                 2 * ratio)
                                Image.Overlays.Default.AddOval(Circle, Rgb32Value.YellowColor, DrawingMode.PaintValue)
                            Next
                        Next

                    ' Nothing is drawn unless CircleFound is set. The auxiliary lists are drawn
                    ' only inside this branch, and only their 直线 and 点 entries. Each entry keeps
                    ' its own colour, and points also keep their own drawing mode.
                    Case TypeOf Results Is FindCircularEdgeReport And (CCD_Result.Item(0).Type = NI_Type.寻找圆 OrElse CCD_Result.Item(0).MultiType = NI_Type.寻找圆)
                        FindCircularEdgeReportResults = Results
                        If FindCircularEdgeReportResults.CircleFound Then
                            Dim Circle As New OvalContour(FindCircularEdgeReportResults.Center.X - FindCircularEdgeReportResults.Radius,
                                                  FindCircularEdgeReportResults.Center.Y - FindCircularEdgeReportResults.Radius,
                                                  FindCircularEdgeReportResults.Radius * 2,
                                                  FindCircularEdgeReportResults.Radius * 2)
                            Image.Overlays.Default.AddOval(Circle, Rgb32Value.RedColor)
                            DrawTarget(Image, FindCircularEdgeReportResults.Center, 0, 10)
                            If FindCircularLine.Count > 0 Then
                                Dim i As Integer
                                For i = 0 To (FindCircularLine.Count - 1)
                                    Select Case FindCircularLine.Item(i).Type
                                        Case ResultsAidedClass.ResultsAidedType.直线
                                            Line = CType(FindCircularLine.Item(i).Obj, LineContour)
                                            Image.Overlays.Default.AddLine(Line, FindCircularLine.Item(i).Color)
                                    End Select
                                Next
                            End If

                            If FindCircularPoint.Count > 0 Then
                                Dim i As Integer
                                For i = 0 To (FindCircularPoint.Count - 1)
                                    Select Case FindCircularPoint.Item(i).Type
                                        Case ResultsAidedClass.ResultsAidedType.点
                                            ContourPoint = CType(FindCircularPoint.Item(i).Obj, PointContour)
                                            ' Each auxiliary point becomes a 6*ratio oval centred
                                            ' on it. This reuses the Circle variable that was
                                            ' declared for the fitted circle.
                                            Circle = New OvalContour(ContourPoint.X - 3 * ratio,
                                             ContourPoint.Y - 3 * ratio,
                                            6 * ratio,
                                            6 * ratio)
                                            Image.Overlays.Default.AddOval(Circle, FindCircularPoint.Item(i).Color, FindCircularPoint.Item(i).DrawingMode)
                                    End Select
                                Next
                            End If
                        End If
                    ' Both matched lines are drawn, and the target at the intersection is rotated
                    ' by the angle the crossover result reports.
                    Case TypeOf Results Is CrossoverResults And (CCD_Result.Item(0).Type = NI_Type.直线交点 OrElse CCD_Result.Item(0).MultiType = NI_Type.直线交点)
                        CrossoverResultsResults = Results
                        Dim i As Integer
                        For i = 0 To (CrossoverResultsResults.vaLineMatches.Count - 1)
                            Image.Overlays.Default.AddLine(CrossoverResultsResults.vaLineMatches(i).Line, Rgb32Value.RedColor)
                        Next
                        DrawTarget(Image, CrossoverResultsResults.Point, CrossoverResultsResults.Angle, 10)

                    ' The target's rotation comes from 360 minus the angle of the first straight
                    ' edge. With no straight edges, StraightEdges(0) throws, and the empty Catch
                    ' absorbs it, leaving the overlay as drawn up to this point.
                    Case TypeOf Results Is CrossoverResults1 And (CCD_Result.Item(0).Type = NI_Type.直线交点1 OrElse CCD_Result.Item(0).MultiType = NI_Type.直线交点1)
                        CrossoverResults1Results = Results
                        Dim i As Integer
                        For i = 0 To (CrossoverResults1Results.EdgeReport.StraightEdges.Count - 1)
                            Image.Overlays.Default.AddLine(CrossoverResults1Results.EdgeReport.StraightEdges(i).StraightEdge, Rgb32Value.RedColor)
                        Next
                        DrawTarget(Image, CrossoverResults1Results.Point, 360 - CrossoverResults1Results.EdgeReport.StraightEdges(0).Angle, 10)
                    ' Each recognised character gets its bounding rectangle. Its value is written
                    ' at the rectangle's left edge, 16*ratio below the bottom. A box with top 50
                    ' and height 20 at ratio 1 puts the text at y = 86.
                    Case TypeOf Results Is ReadTextReport2 And (CCD_Result.Item(0).Type = NI_Type.识别字符 OrElse CCD_Result.Item(0).MultiType = NI_Type.识别字符)
                        ReadTextReportResults = Results
                        Dim i As Integer
                        For i = 0 To (ReadTextReportResults.CharacterReports.Count - 1)
                            Image.Overlays.Default.AddRectangle(ReadTextReportResults.CharacterReports(i).CharacterStatistics.BoundingRectangle, Rgb32Value.RedColor)
                            ContourPoint.X = ReadTextReportResults.CharacterReports(i).CharacterStatistics.BoundingRectangle.Left
                            ContourPoint.Y = ReadTextReportResults.CharacterReports(i).CharacterStatistics.BoundingRectangle.Top + ReadTextReportResults.CharacterReports(i).CharacterStatistics.BoundingRectangle.Height + 16 * ratio
                            Image.Overlays.Default.AddText(ReadTextReportResults.CharacterReports(i).CharacterValue, ContourPoint, Rgb32Value.RedColor, options)
                        Next
                        'BarcodeReportResults
                    Case TypeOf Results Is BarcodeReport And (CCD_Result.Item(0).Type = NI_Type.读取条形码 OrElse CCD_Result.Item(0).MultiType = NI_Type.读取条形码)
                        BarcodeReportResults = Results

                        ContourPoint.X = 0
                        ContourPoint.Y = CCD_Height / 2 - 16 * ratio
                        Image.Overlays.Default.AddText("条码类型:" & BarcodeReportResults.BarcodeType.ToString(), ContourPoint, Rgb32Value.RedColor, options)
                        ContourPoint.X = 0
                        ContourPoint.Y = CCD_Height / 2
                        Image.Overlays.Default.AddText("可信度:" & Format(BarcodeReportResults.ConfidenceLevel, 3), ContourPoint, Rgb32Value.RedColor, options)
                        ContourPoint.X = 0
                        ContourPoint.Y = CCD_Height / 2 + 16 * ratio
                        Image.Overlays.Default.AddText("条码内容:" & BarcodeReportResults.Text(), ContourPoint, Rgb32Value.RedColor, options)
                        'DataMatrixReportResults
                    Case TypeOf Results Is DataMatrixReport And (CCD_Result.Item(0).Type = NI_Type.读取DM OrElse CCD_Result.Item(0).MultiType = NI_Type.读取DM)
                        DataMatrixReportResults = Results
                        ' DataMatrix, PDF417 and VeriCode call the DrawTarget overload that takes
                        ' the corner set. The text is placed at corner 1 and rotated by 360 minus
                        ' the first entry's Angle.
                        DrawTarget(Image, DataMatrixReportResults.Corners, 360 - CCD_Result.Item(0).Angle, 10)
                        options.Angle = 360 - CCD_Result.Item(0).Angle
                        ContourPoint.X = DataMatrixReportResults.Corners(1).X
                        ContourPoint.Y = DataMatrixReportResults.Corners(1).Y
                        Image.Overlays.Default.AddText(DataMatrixReportResults.StringData(), ContourPoint, Rgb32Value.RedColor, options)
                        'QRReportResults
                    Case TypeOf Results Is QRReport And (CCD_Result.Item(0).Type = NI_Type.读取QR OrElse CCD_Result.Item(0).MultiType = NI_Type.读取QR)
                        QRReportResults = Results
                        Dim RectangleC As New PolygonContour(QRReportResults.Corners)
                        Image.Overlays.Default.AddPolygon(RectangleC, Rgb32Value.RedColor)
                        options.Angle = 360 - CCD_Result.Item(0).Angle
                        ContourPoint.X = QRReportResults.Corners(1).X
                        ContourPoint.Y = QRReportResults.Corners(1).Y

                        Dim encoding As New System.Text.ASCIIEncoding()


                        Image.Overlays.Default.AddText(encoding.GetString(QRReportResults.GetData()), ContourPoint, Rgb32Value.RedColor, options)
                        'PDF417ReportResults
                    Case TypeOf Results Is Collection(Of Pdf417Report) And (CCD_Result.Item(0).Type = NI_Type.读取PDF417 OrElse CCD_Result.Item(0).MultiType = NI_Type.读取PDF417)
                        ' Every PDF417 report gets its own target and text. The target angle comes
                        ' from CCD_Result entry 0, while the text angle is read from CCD_Result
                        ' entry i.
                        PDF417ReportResults = Results
                        Dim i As Integer
                        For i = 0 To (PDF417ReportResults.Count - 1)
                            DrawTarget(Image, PDF417ReportResults(i).Corners, 360 - CCD_Result.Item(0).Angle, 10)
                            options.Angle = 360 - CCD_Result.Item(i).Angle
                            ContourPoint.X = PDF417ReportResults(i).Corners(1).X
                            ContourPoint.Y = PDF417ReportResults(i).Corners(1).Y
                            Image.Overlays.Default.AddText(PDF417ReportResults(i).StringData(), ContourPoint, Rgb32Value.RedColor, options)
                        Next
                    Case TypeOf Results Is VeriCodeReport And (CCD_Result.Item(0).Type = NI_Type.读取VeriCode OrElse CCD_Result.Item(0).MultiType = NI_Type.读取VeriCode)
                        VeriCodeReportResults = Results
                        DrawTarget(Image, VeriCodeReportResults.Corners, 360 - CCD_Result.Item(0).Angle, 10)
                        options.Angle = 360 - CCD_Result.Item(0).Angle
                        ContourPoint.X = VeriCodeReportResults.Corners(1).X
                        ContourPoint.Y = VeriCodeReportResults.Corners(1).Y
                        Image.Overlays.Default.AddText(VeriCodeReportResults.Msg, ContourPoint, Rgb32Value.RedColor, options)
                End Select
            End If
            ' Any search-frame ROI is added last, with its points drawn as crosses. It is cleared
            ' only through the ClrEN request above.
            If SearchFrame.Count > 0 Then
                Dim PtSymbol As New PointSymbol
                PtSymbol.Type = PointSymbolType.Cross
                Image.Overlays.Default.AddRoi(SearchFrame, PtSymbol)
                PtSymbol = Nothing
            End If

        Catch ex As Exception

        End Try
    End Sub


End Class
