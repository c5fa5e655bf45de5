' Finds a straight edge inside a rotated rectangle, or a circular edge inside an annulus, on a
' freshly grabbed image. Each result is turned into an offset from the camera's interior origin
' and scaled by its ratio. Each Run clears any pending template image and grabs through
' Camera.GrabWith. It then adds its search contour to Camera.SearchFrame, stores the raw report in
' Camera.Results and rewrites Camera.CCD_Result, which it leaves empty on NG or ERR. The circular
' search also walks its own spokes in AddPoint, adding edge points, radial distances and two-edge
' widths to the camera's drawing lists, and those distances take the place of the fitted
' roundness. NI_FindCircularEdge settings go to and from a comma-separated string through
' GetString and SetObj.
Imports NationalInstruments.Vision
Imports NationalInstruments.Vision.Analysis
Imports NationalInstruments.Vision.Acquisition.Imaqdx
Imports NationalInstruments
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Xml.Serialization
Imports System.Math
Partial Public Class NiCamera
    Inherits UserControl


    Partial Public Structure NI_FindStraightEdge

        ''' <summary>
        ''' Returns OK when at least one straight edge is found, NG when none is found, and ERR on
        ''' any exception; the grabbed image and ROI are disposed in every case by the Finally
        ''' block.
        ''' </summary>
        Friend Function Run(ByVal Num As Integer, ByRef Camera As NiCamera) As NICamera_ERR
            Dim R_FindStraightEdge As StraightEdgeReport
            Dim vaContourFrame As New RotatedRectangleContour

            Dim edgeOptions As New StraightEdgeOptions()
            Dim vaEdgeOptions As New EdgeOptions()

            Dim Res(3) As Double
            Dim Image1 As New VisionImage
            Dim vaRoi As New Roi
            Try
                ' A set template flag for this index is cleared and its stored template image
                ' disposed before the new grab.
                If Camera.FillImageTemplate(Num) Then
                    Camera.FillImageTemplate(Num) = False
                    If Not Camera.ImageTemplate(Num) Is Nothing Then Camera.ImageTemplate(Num).Dispose()
                End If

                Camera.GrabWith(ErEN, MorphologyEN, Image1)

                vaContourFrame.Center.X = X
                vaContourFrame.Center.Y = Y
                vaContourFrame.Width = Width
                vaContourFrame.Height = Height


                ' The stored Angle field itself is overwritten, not just the frame: 30 becomes
                ' 330, and -30 becomes 30.
                If Angle > 0.0 Then
                    Angle = 360.0 - Angle                 '顺时针旋转大于0的度  按照My-lab
                Else
                    Angle = -Angle
                End If
                vaContourFrame.Angle = Angle

                ' The same contour object goes into the local ROI used for the search and into the
                ' camera's SearchFrame list used for display.
                vaRoi.Add(vaContourFrame)
                Camera.SearchFrame.Add(vaContourFrame)

                vaEdgeOptions.ColumnProcessingMode = ColumnProcessingMode.Average
                vaEdgeOptions.InterpolationType = InterpolationMethod.Quadratic
                vaEdgeOptions.KernelSize = KernelSize
                vaEdgeOptions.MinimumThreshold = Threshold
                vaEdgeOptions.Polarity = Polarity
                vaEdgeOptions.Width = ProjectionWidth

                ' These straight-edge search settings are fixed here; only StepSize and SearchMode
                ' come from the structure's fields.
                edgeOptions.AngleRange = 45
                edgeOptions.AngleTolerance = 1
                edgeOptions.HoughIterations = 5
                edgeOptions.MinimumCoverage = 25
                edgeOptions.MinimumSignalToNoiseRatio = 0.0
                edgeOptions.NumberOfLines = 1
                edgeOptions.Orientation = 0
                edgeOptions.ScoreRange = New Range(0, 1000)
                edgeOptions.StepSize = StepSize

                edgeOptions.SearchMode = SearchMode
                R_FindStraightEdge = Algorithms.StraightEdge2(Image1, vaRoi, Direction, vaEdgeOptions, edgeOptions, True)
                Camera.Results = R_FindStraightEdge


                ' The list is cleared only after a line is found, so earlier results are replaced
                ' and not appended to.
                If R_FindStraightEdge.StraightEdges.Count > 0 Then
                    Camera.CCD_Result.Clear()

                    For i As Integer = 0 To R_FindStraightEdge.StraightEdges.Count - 1
                        ' Each reported line is described by its start point, taken relative to
                        ' the interior origin and converted by Ratio; the score is divided by 10
                        ' and the angle sign is flipped.
                        Res(0) = R_FindStraightEdge.StraightEdges(i).StraightEdge.Start.X - Camera.InteriorValue.Org_x
                        Res(1) = R_FindStraightEdge.StraightEdges(i).StraightEdge.Start.Y - Camera.InteriorValue.Org_y
                        Camera.CCD_Result.Add(New XY_Score(NiCamera.NI_Type.直线, 0, Res(0) * Camera.InteriorValue.Ratio, Res(1) * Camera.InteriorValue.Ratio,
                                                     R_FindStraightEdge.StraightEdges(i).Score / 10.0, -R_FindStraightEdge.StraightEdges(i).Angle, R_FindStraightEdge.StraightEdges(i).Straightness))
                    Next
                    Return NICamera_ERR.OK
                End If


                Camera.CCD_Result.Clear()
                Return NICamera_ERR.NG
            Catch ex As Exception
                ' The full exception text is shown only when User is 4 or higher; otherwise the
                ' failure is reported only through the ERR return value.
                If User >= 4 Then MsgBox(ex.ToString)
                Camera.CCD_Result.Clear()
                Return NICamera_ERR.ERR
            Finally
                vaRoi.Dispose()
                Image1.Dispose()
            End Try
        End Function
    End Structure


    ''' <summary>
    ''' Settings for one circular-edge inspection: the annulus geometry, edge detection options and
    ''' acquisition settings, plus the radial samples gathered by the last run.
    ''' </summary>
    Public Structure NI_FindCircularEdge
        ''' <summary>
        ''' Annulus center and radii in image pixels; StartAngle and EndAngle are in degrees,
        ''' because AddPoint multiplies them by PI/180.
        ''' </summary>
        Public X, Y, InnerRadius, OuterRadius As Integer
        Public StartAngle, EndAngle As Integer
        ''' <summary>
        ''' StepSize is both the fit step passed to the circle fit and the angular spacing in
        ''' degrees between AddPoint's spokes, so zero makes AddPoint divide by zero and Run return
        ''' ERR.
        ''' </summary>
        Public MinimumThreshold, KernelSize, Width, StepSize As Integer

        Public direction As Analysis.SpokeDirection
        Public ProcessType As RakeProcessType

        Public Exposure As Double
        Public Gamma As Double
        Public Gain As Integer
        Public ErEN As Boolean
        Public MorphologyEN As Boolean
        Public DefaultEN As Boolean

        ''' <summary>
        ''' Holds the value Distance_sqr returns between each spoke edge point and the fitted center
        ''' for the current run; Run recreates it before each search and clears it after roundness
        ''' is computed.
        ''' </summary>
        Friend DotR As List(Of Double)

#Region "读写对象"
        ''' <summary>
        ''' Fields are read by position, not by key: each field has a fixed-length prefix removed,
        ''' matching GetString's "Xp=", "InnerRadius=" and so on. A wrong first field or a field
        ''' count other than 19 returns False, but a field shorter than its prefix or a non-numeric
        ''' value throws.
        ''' </summary>
        Public Function SetObj(ByVal Str As String) As Boolean
            Dim info() As String = Split(Str, ","c)
            If info.Count > 0 Then
                Select Case info(0)
                    Case "NI_FindCircularEdge Type=1"       '择取client命令的角度范围
                        If info.Count = 19 Then
                            ' CDbl values are narrowed into the Integer fields, so a fractional
                            ' value such as 12.6 is stored as 13.
                            X = CDbl(info(1).Remove(0, 3))
                            Y = CDbl(info(2).Remove(0, 3))
                            InnerRadius = CDbl(info(3).Remove(0, 12))
                            OuterRadius = CDbl(info(4).Remove(0, 12))
                            StartAngle = CDbl(info(5).Remove(0, 11))
                            EndAngle = CDbl(info(6).Remove(0, 9))
                            MinimumThreshold = CDbl(info(7).Remove(0, 17))
                            KernelSize = CDbl(info(8).Remove(0, 11))
                            Width = CDbl(info(9).Remove(0, 6))
                            StepSize = CDbl(info(10).Remove(0, 9))
                            direction = CDbl(info(11).Remove(0, 10))
                            ProcessType = CDbl(info(12).Remove(0, 12))

                            Exposure = CDbl(info(13).Remove(0, 9))
                            Gamma = CDbl(info(14).Remove(0, 6))
                            Gain = CInt(info(15).Remove(0, 5))
                            ' A flag string becomes an integer and then a Boolean, so any nonzero
                            ' value reads as True.
                            ErEN = CInt(info(16).Remove(0, 5))
                            MorphologyEN = CInt(info(17).Remove(0, 13))
                            DefaultEN = CInt(info(18).Remove(0, 10))
                            Return True
                        End If
                End Select
            End If
            Return False
        End Function

        ''' <summary>
        ''' Booleans are written as Abs(CInt(...)) because CInt(True) is -1 in Visual Basic; this
        ''' gives 1 or 0, which SetObj reads back as True or False.
        ''' </summary>
        Public Function GetString() As String
            Return "NI_FindCircularEdge Type=1,Xp=" + CType(X, String) + ",Yp=" + CType(Y, String) + ",InnerRadius=" + CType(InnerRadius, String) + ",OuterRadius=" + CType(OuterRadius, String) + ",StartAngle=" + CType(StartAngle, String) + ",EndAngle=" + CType(EndAngle, String) + ",MinimumThreshold=" + CType(MinimumThreshold, String) + ",KernelSize=" + CType(KernelSize, String) + ",width=" + CType(Width, String) + ",StepSize=" + CType(StepSize, String) + ",direction=" + CType(direction, String) + ",ProcessType=" + CType(ProcessType, String) + ",Exposure=" + CStr(Exposure) + ",Gamma=" + CStr(Gamma) + ",Gain=" + CStr(Gain) + ",ErEN=" + CStr(Abs(CInt(ErEN))) + ",MorphologyEN=" + CStr(Abs(CInt(MorphologyEN))) + ",DefaultEN=" + CStr(Abs(CInt(DefaultEN)))
        End Function
#End Region

        ''' <summary>
        ''' Returns OK only when a circle is fitted, NG when none is found, and ERR on any
        ''' exception, including a zero StepSize inside AddPoint.
        ''' </summary>
        Friend Function Run(ByVal Num As Integer, ByRef Camera As NiCamera) As NICamera_ERR
            Dim R_FindCircularEdge As FindCircularEdgeReport
            Dim vaContourFrame As New AnnulusContour()

            Dim vaEdgeOptions As New EdgeOptions()
            Dim vaCircularEdgeFitOptions As New CircularEdgeFitOptions
            Dim Res(3) As Double
            Dim Image1 As New VisionImage
            Dim vaRoi As New Roi
            Try
                If Camera.FillImageTemplate(Num) Then
                    Camera.FillImageTemplate(Num) = False
                    If Not Camera.ImageTemplate(Num) Is Nothing Then Camera.ImageTemplate(Num).Dispose()
                End If

                Camera.GrabWith(ErEN, MorphologyEN, Image1)

                vaContourFrame.Center.X = X
                vaContourFrame.Center.Y = Y

                vaContourFrame.InnerRadius = InnerRadius
                vaContourFrame.OuterRadius = OuterRadius
                vaContourFrame.StartAngle = StartAngle
                vaContourFrame.EndAngle = EndAngle
                Camera.SearchFrame.Add(vaContourFrame)

                vaRoi.Add(vaContourFrame)
                ' Even kernel and projection widths are raised to the next odd value, for example
                ' 4 to 5, and the fields keep the adjusted value for later runs and for GetString.
                If KernelSize Mod 2 = 0 Then KernelSize += 1
                If Width Mod 2 = 0 Then Width += 1
                vaEdgeOptions.ColumnProcessingMode = ColumnProcessingMode.Average
                vaEdgeOptions.InterpolationType = InterpolationMethod.Bilinear
                vaEdgeOptions.KernelSize = KernelSize
                vaEdgeOptions.MinimumThreshold = MinimumThreshold
                ' Edges of both polarities are accepted, and interpolation is bilinear here, where
                ' the straight-edge search uses quadratic.
                vaEdgeOptions.Polarity = EdgePolaritySearchMode.All
                vaEdgeOptions.Width = Width

                vaCircularEdgeFitOptions.ProcessType = ProcessType
                vaCircularEdgeFitOptions.StepSize = StepSize
                vaCircularEdgeFitOptions.MaxPixelRadius = 6
                R_FindCircularEdge = FindCircularEdge(Image1, vaRoi, direction, vaEdgeOptions, vaCircularEdgeFitOptions)
                Camera.Results = R_FindCircularEdge

                DotR = New List(Of Double)
                ' The spoke scan needs the fitted center and radius, so it runs only after a
                ' successful fit.
                If R_FindCircularEdge.CircleFound Then Call AddPoint(Image1, Camera, vaContourFrame, vaEdgeOptions, R_FindCircularEdge)


                If R_FindCircularEdge.CircleFound Then
                    Camera.CCD_Result.Clear()
                    Res(0) = R_FindCircularEdge.Center.X - Camera.InteriorValue.Org_x
                    Res(1) = R_FindCircularEdge.Center.Y - Camera.InteriorValue.Org_y
                    Dim Roundness As Double
                    ' Roundness is the spread of the sampled radial distances scaled by Ratio; for
                    ' example, distances 49.5 and 50.7 with Ratio 0.02 give 1.2 × 0.02 = 0.024.
                    ' The fit's own roundness is used only when no spoke found an edge.
                    If DotR.Count > 0 Then
                        Roundness = (DotR.Max - DotR.Min) * CDbl(Camera.InteriorValue.Ratio)
                    Else
                        Roundness = R_FindCircularEdge.Roundness * CDbl(Camera.InteriorValue.Ratio)
                    End If
                    DotR.Clear()

                    ' The circle entry carries the search index Num, the scaled center offset, the
                    ' scaled radius and the roundness.
                    Camera.CCD_Result.Add(New XY_Score(NiCamera.NI_Type.圆, Num, Res(0) * Camera.InteriorValue.Ratio, Res(1) * Camera.InteriorValue.Ratio,
                                                       R_FindCircularEdge.Radius * Camera.InteriorValue.Ratio, Roundness))
                    Return NICamera_ERR.OK
                End If

                Camera.CCD_Result.Clear()
                Return NICamera_ERR.NG
            Catch ex As Exception
                If User >= 4 Then MsgBox(ex.ToString)
                Camera.CCD_Result.Clear()
                Return NICamera_ERR.ERR
            Finally
                vaRoi.Dispose()
                Image1.Dispose()
            End Try
        End Function


        ''' <summary>
        ''' When PLCRun is false, no search is made and a newly constructed report is returned.
        ''' </summary>
        Public Function FindCircularEdge(ByRef image As VisionImage, ByRef roi As Roi, ByRef direction As Analysis.SpokeDirection,
        ByRef options As EdgeOptions, ByRef fitOptions As CircularEdgeFitOptions) As FindCircularEdgeReport
            Dim findCircularEdgeOptions As New FindCircularEdgeOptions(direction)
            findCircularEdgeOptions.EdgeOptions = options
            Dim findCircularEdgeReport = New FindCircularEdgeReport()
            If Not PLCRun Then Return findCircularEdgeReport
            findCircularEdgeReport = Algorithms.FindCircularEdge(image, roi, findCircularEdgeOptions, fitOptions)
            Return findCircularEdgeReport
        End Function

        ''' <summary>
        ''' Spokes run from the outer radius to the inner radius, or the reverse, and are spaced
        ''' StepSize degrees apart. The count is the angular span divided by StepSize, rounded up:
        ''' start 30, end 120 and step 20 give 90 \ 20 = 4, plus 1 for the remainder, so vaStep is
        ''' 5. A wrapping span such as 300 to 60 adds 360, giving 120, and equal angles mean a full
        ''' 360°.
        ''' </summary>
        Private Sub AddPoint(ByRef image As VisionImage, ByRef Camera As NiCamera, ByVal AnnulusContour As AnnulusContour,
                                         ByVal vaEdgeOptions As EdgeOptions, ByRef vaCircularEdgeReport As FindCircularEdgeReport)
            Dim Xr, Yr, vaStep As Integer
            Select Case True
                Case AnnulusContour.EndAngle > AnnulusContour.StartAngle
                    vaStep = (AnnulusContour.EndAngle - AnnulusContour.StartAngle) \ StepSize
                    If (AnnulusContour.EndAngle - AnnulusContour.StartAngle) Mod StepSize > 0 Then vaStep += 1
                Case AnnulusContour.EndAngle < AnnulusContour.StartAngle
                    vaStep = (AnnulusContour.EndAngle - AnnulusContour.StartAngle + 360.0) \ StepSize
                    If (AnnulusContour.EndAngle - AnnulusContour.StartAngle + 360.0) Mod StepSize > 0 Then vaStep += 1
                Case Else
                    vaStep = 360 \ StepSize
                    If 360 Mod StepSize > 0 Then vaStep += 1
            End Select

            ' The loop runs vaStep + 1 times; with the numbers above, spokes sit at 30, 50, 70, 90
            ' and 110, and the last one is placed exactly on EndAngle (120) so the final spacing
            ' is shorter.
            For Conut As Integer = 0 To vaStep
                Dim RectEndPoint As New PointContour()
                Dim RectStartPoint As New PointContour()
                Dim RectLine As New LineContour()

                If Conut = vaStep Then  ' 360°时使最后一个点在原第一个点基础上
                    ' With the added 90°, x = cx + r·cos(a) and y = cy − r·sin(a); angle 0 points
                    ' right of center, and 90 points above it in image coordinates.
                    RectEndPoint.X = AnnulusContour.Center.X + Sin(Math.PI / 180 * (AnnulusContour.EndAngle + 90)) * AnnulusContour.InnerRadius
                    RectEndPoint.Y = AnnulusContour.Center.Y + Cos(Math.PI / 180 * (AnnulusContour.EndAngle + 90)) * AnnulusContour.InnerRadius

                    RectStartPoint.X = AnnulusContour.Center.X + Sin(Math.PI / 180 * (AnnulusContour.EndAngle + 90)) * AnnulusContour.OuterRadius
                    RectStartPoint.Y = AnnulusContour.Center.Y + Cos(Math.PI / 180 * (AnnulusContour.EndAngle + 90)) * AnnulusContour.OuterRadius
                Else
                    RectEndPoint.X = AnnulusContour.Center.X + Sin(Math.PI / 180 * (AnnulusContour.StartAngle + StepSize * Conut + 90)) * AnnulusContour.InnerRadius
                    RectEndPoint.Y = AnnulusContour.Center.Y + Cos(Math.PI / 180 * (AnnulusContour.StartAngle + StepSize * Conut + 90)) * AnnulusContour.InnerRadius

                    RectStartPoint.X = AnnulusContour.Center.X + Sin(Math.PI / 180 * (AnnulusContour.StartAngle + StepSize * Conut + 90)) * AnnulusContour.OuterRadius
                    RectStartPoint.Y = AnnulusContour.Center.Y + Cos(Math.PI / 180 * (AnnulusContour.StartAngle + StepSize * Conut + 90)) * AnnulusContour.OuterRadius
                End If
                ' Direction picks which radius the spoke line starts from, so the drawn line and
                ' the edge search follow the same direction.
                Select Case direction
                    Case SpokeDirection.OutsideToInside
                        RectLine = New LineContour(RectStartPoint, RectEndPoint)
                    Case SpokeDirection.InsideToOutside
                        RectLine = New LineContour(RectEndPoint, RectStartPoint)
                End Select
                ' Every spoke is drawn in blue, whether or not an edge is found on it.
                Camera.FindCircularLine.Add(New ResultsAidedClass(Conut, Conut * StepSize, RectLine, ResultsAidedClass.ResultsAidedType.直线, Rgb32Value.BlueColor, DrawingMode.DrawValue))

                Dim vaEdgeReportClass As New EdgeReport()
                Select Case direction
                    Case SpokeDirection.OutsideToInside
                        NI_EdgeTool.EdgeTool(image, RectStartPoint, RectEndPoint, vaEdgeOptions, vaEdgeReportClass, ProcessType)
                    Case SpokeDirection.InsideToOutside
                        NI_EdgeTool.EdgeTool(image, RectEndPoint, RectStartPoint, vaEdgeOptions, vaEdgeReportClass, ProcessType)
                End Select
                If vaEdgeReportClass.Edges.Count > 0 Then
                    For i As Integer = 0 To vaEdgeReportClass.Edges.Count - 1 '描绘
                        ' A local named DotR shadows the field here, so Me.DotR is used to reach
                        ' the list.
                        Dim DotR As Double = Distance_sqr(vaEdgeReportClass.Edges(i).Position, vaCircularEdgeReport.Center)
                        Me.DotR.Add(DotR)

                        ' A point is painted red when its distance differs from the fitted radius
                        ' by more than Camera.MaxDeviation, and yellow otherwise.
                        If Abs(DotR - vaCircularEdgeReport.Radius) > Camera.MaxDeviation Then
                            Camera.FindCircularPoint.Add(New ResultsAidedClass(Conut, Conut * StepSize, vaEdgeReportClass.Edges(i).Position, ResultsAidedClass.ResultsAidedType.点, Rgb32Value.RedColor, DrawingMode.PaintValue))
                        Else
                            Camera.FindCircularPoint.Add(New ResultsAidedClass(Conut, Conut * StepSize, vaEdgeReportClass.Edges(i).Position, ResultsAidedClass.ResultsAidedType.点, Rgb32Value.YellowColor, DrawingMode.PaintValue))
                        End If
                    Next

                    ' When a spoke has two or more edges, only the first two are used to measure a
                    ' width, and it is scaled by Camera.GetRatio rather than InteriorValue.Ratio.
                    If vaEdgeReportClass.Edges.Count > 1 Then
                        Dim CLS_Point As New PointContour
                        Dim CLT_Point As New PointContour
                        CLS_Point.X = vaEdgeReportClass.Edges(0).Position.X
                        CLS_Point.Y = vaEdgeReportClass.Edges(0).Position.Y
                        CLT_Point.X = vaEdgeReportClass.Edges(1).Position.X
                        CLT_Point.Y = vaEdgeReportClass.Edges(1).Position.Y
                        Dim Width As Double = Distance_sqr(CLS_Point, CLT_Point)
                        Camera.FindCircularWidth.Add(New CircularWidth(Conut, Width * Camera.GetRatio, Conut * StepSize))

                        Dim vaLine As New LineContour(CLS_Point, CLT_Point)
                        Dim vaLineLength As Double = Length(vaLine)

                        ' The line between the two edges is drawn yellow when its length is within
                        ' MinLine and MaxLine inclusive, and red otherwise.
                        If vaLineLength >= Camera.MinLine AndAlso vaLineLength <= Camera.MaxLine Then
                            Camera.FindCircularLine.Add(New ResultsAidedClass(Conut, Conut * StepSize, vaLine, ResultsAidedClass.ResultsAidedType.直线, Rgb32Value.YellowColor, DrawingMode.DrawValue))
                        Else
                            Camera.FindCircularLine.Add(New ResultsAidedClass(Conut, Conut * StepSize, vaLine, ResultsAidedClass.ResultsAidedType.直线, Rgb32Value.RedColor, DrawingMode.DrawValue))
                        End If
                    End If
                End If

                RectEndPoint = Nothing
                RectStartPoint = Nothing
                ' The per-spoke report's edge list is emptied before the next spoke builds a new
                ' report.
                vaEdgeReportClass.Edges.Clear()
                vaEdgeReportClass = Nothing
            Next
        End Sub

    End Structure

    Partial Public Structure NI_LineCrossover
        Public MinScore As Integer
        Public RotationAngleRange As Integer
        Public Threshold As Integer
        Public MinLength As Integer
        Public Size As Integer
        Public MaxGap As Integer
        Public Max As Integer
        Public Min As Integer
        Public Mode As Integer
        Public IncludedAngleErr As Integer
        ''' <summary>
        ''' Search_Top, Search_Left, Search_Width and Search_High describe a rectangular search
        ''' area.
        ''' </summary>
        Public Search_Top As Integer
        Public Search_Left As Integer
        Public Search_Width As Integer
        Public Search_High As Integer

        ''' <summary>
        ''' These are the same acquisition fields NI_FindCircularEdge carries: exposure, gamma, gain
        ''' and the three enable flags.
        ''' </summary>
        Public Exposure As Double
        Public Gamma As Double
        Public Gain As Integer
        Public ErEN As Boolean
        Public MorphologyEN As Boolean
        Public DefaultEN As Boolean

    End Structure

End Class
