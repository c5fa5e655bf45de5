' Stand-in for National Instruments Vision for .NET (NationalInstruments.Vision.Analysis.Algorithms): the image
' functions the program calls. Pixel operations are done plainly on the grey values; pattern matching locates the
' learnt template by normalised grey-level correlation (PatternMatcher). Geometric matching, shape detection, edge,
' contour, OCR and code reading find nothing here: they return empty results.
Imports System.Collections.ObjectModel
Imports System.Drawing.Drawing2D

Namespace NationalInstruments.Vision.Analysis

    Public NotInheritable Class Algorithms

        Private Sub New()
        End Sub

        ' ---- copying and cutting ----

        Public Shared Sub Copy(source As VisionImage, destination As VisionImage)
            destination.CopyFrom(source)
        End Sub

        Public Shared Sub Extract(source As VisionImage, destination As VisionImage, rectangle As RectangleContour)
            Dim r = Clip(source, rectangle.Left, rectangle.Top, rectangle.Width, rectangle.Height)
            Dim g(r.Width * r.Height - 1) As Single
            For y = 0 To r.Height - 1
                Array.Copy(source.Gray, (y + r.Top) * source.Width + r.Left, g, y * r.Width, r.Width)
            Next
            Dim t = source.Type
            destination.SetGray(r.Width, r.Height, g)
            If Not VisionImage.IsColor(t) Then destination.Type = t
        End Sub

        Public Shared Sub Extract(source As VisionImage, destination As VisionImage, roi As Roi)
            Extract(source, destination, roi.GetBoundingRectangle())
        End Sub

        Private Shared Function Clip(image As VisionImage, left As Double, top As Double, width As Double, height As Double) As Rectangle
            Dim r = Rectangle.Intersect(New Rectangle(CInt(Math.Floor(left)), CInt(Math.Floor(top)), CInt(Math.Round(width)), CInt(Math.Round(height))), New Rectangle(0, 0, image.Width, image.Height))
            Return If(r.Width > 0 AndAlso r.Height > 0, r, New Rectangle(0, 0, 0, 0))
        End Function

        ''' <summary>The region of an ROI within the image, or the whole image when the ROI is empty.</summary>
        Friend Shared Function RegionOf(image As VisionImage, roi As Roi) As Rectangle
            If roi Is Nothing OrElse roi.Count = 0 Then Return New Rectangle(0, 0, image.Width, image.Height)
            Dim b = roi.GetBoundingRectangle()
            Return Clip(image, b.Left, b.Top, b.Width, b.Height)
        End Function

        ' ---- per-pixel operations ----

        Private Shared Sub Map(source As VisionImage, destination As VisionImage, f As Func(Of Double, Double))
            Dim g(source.Gray.Length - 1) As Single
            Dim t = source.Type
            For i = 0 To g.Length - 1
                g(i) = source.Fit(f(source.Gray(i)))
            Next
            destination.SetGray(source.Width, source.Height, g)
            If Not VisionImage.IsColor(t) Then destination.Type = t
        End Sub

        Private Shared Function Bits(v As Double) As Integer
            Return CInt(Math.Round(v))
        End Function

        Public Shared Sub Add(source As VisionImage, value As PixelValue, destination As VisionImage)
            Map(source, destination, Function(v) v + value.Grayscale)
        End Sub
        Public Shared Sub Subtract(source As VisionImage, value As PixelValue, destination As VisionImage)
            Map(source, destination, Function(v) v - value.Grayscale)
        End Sub
        Public Shared Sub Multiply(source As VisionImage, value As PixelValue, destination As VisionImage)
            Map(source, destination, Function(v) v * value.Grayscale)
        End Sub
        Public Shared Sub Divide(source As VisionImage, value As PixelValue, destination As VisionImage)
            Map(source, destination, Function(v) If(value.Grayscale = 0, v, v / value.Grayscale))
        End Sub
        Public Shared Sub Modulo(source As VisionImage, value As PixelValue, destination As VisionImage)
            Map(source, destination, Function(v) If(value.Grayscale = 0, v, v Mod value.Grayscale))
        End Sub
        Public Shared Sub AbsoluteDifference(source As VisionImage, value As PixelValue, destination As VisionImage)
            Map(source, destination, Function(v) Math.Abs(v - value.Grayscale))
        End Sub
        Public Shared Sub [And](source As VisionImage, value As PixelValue, destination As VisionImage)
            Map(source, destination, Function(v) Bits(v) And Bits(value.Grayscale))
        End Sub
        Public Shared Sub Nand(source As VisionImage, value As PixelValue, destination As VisionImage)
            Map(source, destination, Function(v) (Not (Bits(v) And Bits(value.Grayscale))) And 255)
        End Sub
        Public Shared Sub [Or](source As VisionImage, value As PixelValue, destination As VisionImage)
            Map(source, destination, Function(v) Bits(v) Or Bits(value.Grayscale))
        End Sub
        Public Shared Sub Nor(source As VisionImage, value As PixelValue, destination As VisionImage)
            Map(source, destination, Function(v) (Not (Bits(v) Or Bits(value.Grayscale))) And 255)
        End Sub
        Public Shared Sub [Xor](source As VisionImage, value As PixelValue, destination As VisionImage)
            Map(source, destination, Function(v) Bits(v) Xor Bits(value.Grayscale))
        End Sub
        Public Shared Sub Xnor(source As VisionImage, value As PixelValue, destination As VisionImage)
            Map(source, destination, Function(v) (Not (Bits(v) Xor Bits(value.Grayscale))) And 255)
        End Sub
        Public Shared Sub LogicalDifference(source As VisionImage, value As PixelValue, destination As VisionImage)
            Map(source, destination, Function(v) Bits(v) And Not Bits(value.Grayscale))
        End Sub
        Public Shared Sub Average(source As VisionImage, value As PixelValue, destination As VisionImage)
            Map(source, destination, Function(v) (v + value.Grayscale) / 2)
        End Sub
        Public Shared Sub Min(source As VisionImage, value As PixelValue, destination As VisionImage)
            Map(source, destination, Function(v) Math.Min(v, value.Grayscale))
        End Sub
        Public Shared Sub Max(source As VisionImage, value As PixelValue, destination As VisionImage)
            Map(source, destination, Function(v) Math.Max(v, value.Grayscale))
        End Sub

        ''' <summary>Sets to 0 the pixels that meet the comparison with the value.</summary>
        Public Shared Sub Compare(source As VisionImage, value As PixelValue, destination As VisionImage, compareFunction As ComparisonFunction)
            Dim c = value.Grayscale
            Map(source, destination,
                Function(v)
                    Select Case compareFunction
                        Case ComparisonFunction.ClearLess : Return If(v < c, 0, v)
                        Case ComparisonFunction.ClearLessOrEqual : Return If(v <= c, 0, v)
                        Case ComparisonFunction.ClearEqual : Return If(v = c, 0, v)
                        Case ComparisonFunction.ClearGreaterOrEqual : Return If(v >= c, 0, v)
                        Case Else : Return If(v > c, 0, v)
                    End Select
                End Function)
        End Sub

        ''' <summary>Pixels inside the range become the replace value (or keep theirs), the others 0.</summary>
        Public Shared Sub Threshold(source As VisionImage, destination As VisionImage, range As Range, replaceValue As Boolean, newValue As Double)
            Map(source, destination, Function(v) If(v >= range.Minimum AndAlso v <= range.Maximum, If(replaceValue, newValue, v), 0))
        End Sub

        ''' <summary>Splits the grey levels in two classes (Otsu); the destination gets the class number of each pixel.</summary>
        Public Shared Function AutoThreshold(source As VisionImage, destination As VisionImage, numberOfClasses As Integer, method As ThresholdMethod) As Collection(Of ThresholdData)
            ' The numberOfClasses and method arguments are ignored, and the grey levels are always
            ' split into two classes by the between-class variance. NI Vision supports several
            ' threshold methods and more than two classes.
            Dim hist(255) As Double
            For Each v In source.Gray
                hist(CInt(Math.Max(0, Math.Min(255, v)))) += 1
            Next
            Dim total = source.Gray.Length, sumAll = 0.0
            For i = 0 To 255
                sumAll += i * hist(i)
            Next
            Dim best = 0, bestVar = -1.0, w0 = 0.0, sum0 = 0.0
            For t = 0 To 254
                w0 += hist(t) : sum0 += t * hist(t)
                Dim w1 = total - w0
                If w0 = 0 OrElse w1 = 0 Then Continue For
                Dim d = sum0 / w0 - (sumAll - sum0) / w1
                Dim var = w0 * w1 * d * d
                If var > bestVar Then bestVar = var : best = t
            Next
            Map(source, destination, Function(v) If(v > best, 1, 0))
            destination.Type = ImageType.U8
            Return New Collection(Of ThresholdData) From {
                New ThresholdData With {.Range = New Range(0, best)},
                New ThresholdData With {.Range = New Range(best + 1, 255)}}
        End Function

        ''' <summary>
        ''' Only the per-class counts are filled in; NI Vision's histogram report also carries
        ''' statistics such as the mean, standard deviation, minimum and maximum.
        ''' </summary>
        Public Shared Function Histogram(image As VisionImage, numberOfClasses As Integer, range As Range, mask As VisionImage) As HistogramReport
            Dim lo = range.Minimum, hi = range.Maximum
            If hi <= lo Then lo = 0 : hi = 256
            Dim h(Math.Max(1, numberOfClasses) - 1) As Integer
            For i = 0 To image.Gray.Length - 1
                If mask IsNot Nothing AndAlso mask.Gray.Length = image.Gray.Length AndAlso mask.Gray(i) = 0 Then Continue For
                Dim k = CInt(Math.Floor((image.Gray(i) - lo) / (hi - lo) * h.Length))
                If k >= 0 AndAlso k < h.Length Then h(k) += 1
            Next
            Return New HistogramReport With {.Histogram = h}
        End Function

        Public Shared Sub MathLookup(source As VisionImage, destination As VisionImage, [operator] As MathLookupOperator, value As Double)
            Map(source, destination,
                Function(v)
                    Dim x = Math.Max(0, Math.Min(255, v)) / 255
                    Select Case [operator]
                        Case MathLookupOperator.Logarithmic : Return 255 * Math.Log(1 + 255 * x) / Math.Log(256)
                        Case MathLookupOperator.Exponential : Return 255 * (Math.Exp(x) - 1) / (Math.E - 1)
                        Case MathLookupOperator.Square : Return 255 * x * x
                        Case MathLookupOperator.SquareRoot : Return 255 * Math.Sqrt(x)
                        Case MathLookupOperator.PowerX : Return 255 * Math.Pow(x, value)
                        Case MathLookupOperator.PowerXInverse : Return If(value = 0, v, 255 * Math.Pow(x, 1 / value))
                        Case Else : Return v
                    End Select
                End Function)
        End Sub

        ''' <summary>Brightness 128, contrast 45 (degrees) and gamma 1 leave the image as it is.</summary>
        Public Shared Sub BcgTransform(source As VisionImage, destination As VisionImage, options As BcgOptions, mask As VisionImage)
            ' The mask argument is ignored, so every pixel is transformed; NI Vision changes only
            ' the pixels where the mask is nonzero.
            Dim slope = Math.Tan(options.Contrast * Math.PI / 180)
            Map(source, destination,
                Function(v)
                    Dim x = 255 * Math.Pow(Math.Max(0, Math.Min(255, v)) / 255, options.Gamma)
                    Return (x - 128) * slope + options.Brightness
                End Function)
        End Sub

        Public Shared Sub Mask(source As VisionImage, destination As VisionImage, mask As VisionImage)
            Dim g = DirectCast(source.Gray.Clone(), Single())
            For y = 0 To source.Height - 1
                For x = 0 To source.Width - 1
                    If x >= mask.Width OrElse y >= mask.Height OrElse mask.GrayAt(x, y) = 0 Then g(y * source.Width + x) = 0
                Next
            Next
            Dim t = source.Type
            destination.SetGray(source.Width, source.Height, g)
            If Not VisionImage.IsColor(t) Then destination.Type = t
        End Sub

        ''' <summary>Makes a mask the size of the template image: the fill value inside the ROI's closed contours, 0 outside.</summary>
        Public Shared Sub RoiToMask(mask As VisionImage, roi As Roi, fillValue As PixelValue, templateImage As VisionImage)
            Dim w = If(templateImage Is Nothing, CInt(Math.Ceiling(roi.GetBoundingRectangle().Width)), templateImage.Width)
            Dim h = If(templateImage Is Nothing, CInt(Math.Ceiling(roi.GetBoundingRectangle().Height)), templateImage.Height)
            Dim g(w * h - 1) As Single
            For i = 0 To roi.Count - 1
                If Not roi(i).Shape.Closed Then Continue For
                Using p = roi(i).Shape.Outline()
                    Dim b = Rectangle.Intersect(Rectangle.Round(p.GetBounds()), New Rectangle(0, 0, w, h))
                    For y = b.Top To b.Bottom
                        For x = b.Left To b.Right
                            If x < w AndAlso y < h AndAlso p.IsVisible(x + 0.5F, y + 0.5F) Then g(y * w + x) = CSng(fillValue.Grayscale)
                        Next
                    Next
                End Using
            Next
            mask.SetGray(w, h, g)
            mask.Type = ImageType.U8
        End Sub

        ' ---- geometry ----

        Public Shared Sub Symmetry(source As VisionImage, destination As VisionImage, operation As SymmetryOperation)
            Dim w = source.Width, h = source.Height
            Dim diagonal = operation = SymmetryOperation.FirstDiagonal OrElse operation = SymmetryOperation.SecondDiagonal
            Dim nw = If(diagonal, h, w), nh = If(diagonal, w, h)
            Dim g(w * h - 1) As Single
            For y = 0 To h - 1
                For x = 0 To w - 1
                    Dim nx = x, ny = y
                    Select Case operation
                        Case SymmetryOperation.Horizontal : ny = h - 1 - y
                        Case SymmetryOperation.Vertical : nx = w - 1 - x
                        Case SymmetryOperation.CentralSymmetry : nx = w - 1 - x : ny = h - 1 - y
                        Case SymmetryOperation.FirstDiagonal : nx = y : ny = x
                        Case Else : nx = h - 1 - y : ny = w - 1 - x
                    End Select
                    g(ny * nw + nx) = source.Gray(y * w + x)
                Next
            Next
            Dim t = source.Type
            destination.SetGray(nw, nh, g)
            If Not VisionImage.IsColor(t) Then destination.Type = t
        End Sub

        ''' <summary>Rotates counter-clockwise by the angle in degrees about the image centre.</summary>
        Public Shared Sub Rotate(source As VisionImage, destination As VisionImage, angle As Double, fill As PixelValue, method As InterpolationMethod, maintainSize As Boolean)
            Dim a = angle * Math.PI / 180, c = Math.Cos(a), s = Math.Sin(a)
            Dim w = source.Width, h = source.Height
            Dim nw = w, nh = h
            If Not maintainSize Then
                nw = CInt(Math.Ceiling(Math.Abs(w * c) + Math.Abs(h * s)))
                nh = CInt(Math.Ceiling(Math.Abs(w * s) + Math.Abs(h * c)))
            End If
            Dim fv = CSng(If(fill Is Nothing, 0, fill.Grayscale))
            Dim g(nw * nh - 1) As Single
            Dim cx = (w - 1) / 2.0, cy = (h - 1) / 2.0, ncx = (nw - 1) / 2.0, ncy = (nh - 1) / 2.0
            For y = 0 To nh - 1
                For x = 0 To nw - 1
                    Dim dx = x - ncx, dy = y - ncy
                    Dim sx = c * dx - s * dy + cx, sy = s * dx + c * dy + cy
                    g(y * nw + x) = If(method = InterpolationMethod.ZeroOrder, Sample(source, Math.Round(sx), Math.Round(sy), fv), Sample(source, sx, sy, fv))
                Next
            Next
            Dim t = source.Type
            destination.SetGray(nw, nh, g)
            If Not VisionImage.IsColor(t) Then destination.Type = t
        End Sub

        Private Shared Function Sample(image As VisionImage, x As Double, y As Double, outside As Single) As Single
            If x < 0 OrElse y < 0 OrElse x > image.Width - 1 OrElse y > image.Height - 1 Then Return outside
            Dim x0 = CInt(Math.Floor(x)), y0 = CInt(Math.Floor(y))
            Dim x1 = Math.Min(x0 + 1, image.Width - 1), y1 = Math.Min(y0 + 1, image.Height - 1)
            Dim fx = x - x0, fy = y - y0
            Dim top = image.GrayAt(x0, y0) * (1 - fx) + image.GrayAt(x1, y0) * fx
            Dim bottom = image.GrayAt(x0, y1) * (1 - fx) + image.GrayAt(x1, y1) * fx
            Return CSng(top * (1 - fy) + bottom * fy)
        End Function

        Public Shared Function ConvertPixelToRealWorldCoordinates(image As VisionImage, pixelCoordinates As Collection(Of PointContour)) As CoordinatesReport
            ' The image's calibration is never used, so every real-world point equals its pixel
            ' point; NI Vision instead maps the points through the calibration attached to the
            ' image.
            Dim r As New CoordinatesReport
            For Each p In pixelCoordinates
                r.Points.Add(New PointContour(p.X, p.Y))
            Next
            Return r
        End Function

        Public Shared Function FindIntersectionPoint(line1 As LineContour, line2 As LineContour) As PointContour
            Dim x1 = line1.Start.X, y1 = line1.Start.Y, x2 = line1.End.X, y2 = line1.End.Y
            Dim x3 = line2.Start.X, y3 = line2.Start.Y, x4 = line2.End.X, y4 = line2.End.Y
            Dim d = (x1 - x2) * (y3 - y4) - (y1 - y2) * (x3 - x4)
            If d = 0 Then Throw New InvalidOperationException("The lines are parallel.")
            Dim a = x1 * y2 - y1 * x2, b = x3 * y4 - y3 * x4
            Return New PointContour((a * (x3 - x4) - (x1 - x2) * b) / d, (a * (y3 - y4) - (y1 - y2) * b) / d)
        End Function

        ' ---- morphology ----

        Public Shared Sub GrayMorphology(source As VisionImage, destination As VisionImage, method As MorphologyMethod, structuringElement As StructuringElement)
            Dim src = DirectCast(source.Gray.Clone(), Single())
            Dim w = source.Width, h = source.Height
            Dim se = structuringElement
            Dim er = Filter(src, w, h, se, False), di = Filter(src, w, h, se, True)
            Dim r As Single()
            Select Case method
                Case MorphologyMethod.Erode : r = er
                Case MorphologyMethod.Dilate : r = di
                ' POpen and PClose are treated here as plain opening and closing; in NI Vision the
                ' proper opening and proper closing combine several openings and closings and can
                ' give different results.
                Case MorphologyMethod.Open, MorphologyMethod.POpen : r = Filter(er, w, h, se, True)
                Case MorphologyMethod.Close, MorphologyMethod.PClose : r = Filter(di, w, h, se, False)
                Case MorphologyMethod.Gradient : r = Combine(di, er, -1)
                Case MorphologyMethod.GradientOut : r = Combine(di, src, -1)
                Case MorphologyMethod.GradientIn : r = Combine(src, er, -1)
                Case MorphologyMethod.TopHat : r = Combine(src, Filter(er, w, h, se, True), -1)
                Case MorphologyMethod.BlackTopHat : r = Combine(Filter(di, w, h, se, False), src, -1)
                Case Else : r = src
            End Select
            Dim t = source.Type
            destination.SetGray(w, h, r)
            If Not VisionImage.IsColor(t) Then destination.Type = t
        End Sub

        Private Shared Function Combine(a As Single(), b As Single(), sign As Integer) As Single()
            Dim r(a.Length - 1) As Single
            For i = 0 To a.Length - 1
                r(i) = a(i) + sign * b(i)
            Next
            Return r
        End Function

        ''' <summary>Minimum (erosion) or maximum (dilation) over the structuring element's 1 cells.</summary>
        Private Shared Function Filter(src As Single(), w As Integer, h As Integer, se As StructuringElement, max As Boolean) As Single()
            Dim r(src.Length - 1) As Single
            Dim kw = Math.Max(1, se.Width), kh = Math.Max(1, se.Height)
            For y = 0 To h - 1
                For x = 0 To w - 1
                    Dim v = src(y * w + x)
                    For j = 0 To kh - 1
                        For i = 0 To kw - 1
                            If se.Kernel IsNot Nothing AndAlso j * kw + i < se.Kernel.Length AndAlso se.Kernel(j * kw + i) = 0 Then Continue For
                            Dim xx = Math.Max(0, Math.Min(w - 1, x + i - kw \ 2)), yy = Math.Max(0, Math.Min(h - 1, y + j - kh \ 2))
                            Dim q = src(yy * w + xx)
                            If max Then v = Math.Max(v, q) Else v = Math.Min(v, q)
                        Next
                    Next
                    r(y * w + x) = v
                Next
            Next
            Return r
        End Function

        ' ---- colour planes ----

        ''' <summary>Fills the given planes (Nothing skips one) with red/green/blue or hue/saturation/luminance, 0 to 255.</summary>
        Public Shared Sub ExtractColorPlanes(image As VisionImage, mode As ColorMode, plane1 As VisionImage, plane2 As VisionImage, plane3 As VisionImage)
            Dim n = image.Gray.Length
            Dim p(2)() As Single
            For k = 0 To 2
                p(k) = New Single(n - 1) {}
            Next
            For i = 0 To n - 1
                Dim c = If(image.Argb Is Nothing, Color.FromArgb(CInt(image.Fit(image.Gray(i))) And 255, CInt(image.Fit(image.Gray(i))) And 255, CInt(image.Fit(image.Gray(i))) And 255), Color.FromArgb(image.Argb(i)))
                If mode = ColorMode.Hsl Then
                    p(0)(i) = CSng(c.GetHue() / 360 * 255) : p(1)(i) = CSng(c.GetSaturation() * 255) : p(2)(i) = CSng(c.GetBrightness() * 255)
                Else
                    p(0)(i) = c.R : p(1)(i) = c.G : p(2)(i) = c.B
                End If
            Next
            Dim planes = {plane1, plane2, plane3}
            For k = 0 To 2
                If planes(k) IsNot Nothing Then
                    planes(k).SetGray(image.Width, image.Height, p(k))
                    planes(k).Type = ImageType.U8
                End If
            Next
        End Sub

        ' ---- pattern matching ----

        ''' <summary>Learns the whole image as template; the PixelXOffset/PixelYOffset options give the match origin.</summary>
        Public Shared Sub LearnPattern2(image As VisionImage, mask As VisionImage, algorithm As MatchingAlgorithm, rotationAngleRange As RotationAngleRange, advancedOptions As Collection(Of PMLearnAdvancedSetupDataOption))
            ' No learning data is computed and the mask and rotation range are ignored; only the
            ' algorithm and the two offset options are kept. NI Vision instead stores the learnt
            ' pattern information in the template image.
            Dim t As New PatternTemplate With {.Algorithm = algorithm}
            If advancedOptions IsNot Nothing Then
                For Each o In advancedOptions
                    If o.Option = LearnSetupOption.PixelXOffset Then t.OffsetX = o.Value
                    If o.Option = LearnSetupOption.PixelYOffset Then t.OffsetY = o.Value
                Next
            End If
            image.Template = t
        End Sub

        Public Shared Function GetPatternMatchTemplateInfo(image As VisionImage, mask As VisionImage, algorithm As MatchingAlgorithm) As PatternMatchTemplateInfo
            Dim info As New PatternMatchTemplateInfo
            Dim levels = PatternMatcher.Levels(image.Width, image.Height)
            info.PyramidMatchInfo.MaxPyramidLevel = levels
            info.PyramidMatchInfo.OptimalPyramidLevel = levels
            info.PyramidMatchInfo.MaxPyramidLevelToStoreData = 0
            If image.Template IsNot Nothing Then
                info.MatchOffsetInfo.MatchOffsetX = image.Template.OffsetX
                info.MatchOffsetInfo.MatchOffsetY = image.Template.OffsetY
            End If
            Return info
        End Function

        ''' <summary>
        ''' Finds the template in the ROI's bounding rectangle (or the whole image) by normalised correlation, without
        ''' rotation. Position is the template centre plus its learnt offset, Corners the matched rectangle
        ''' (top-left, top-right, bottom-right, bottom-left), Score 0 to 1000; best match first.
        ''' </summary>
        Public Shared Function MatchPattern3(image As VisionImage, template As VisionImage, algorithm As MatchingAlgorithm, numberOfMatchesRequested As Integer, minimumMatchScore As Double, rotationAngleRanges As Collection(Of RotationAngleRange), roi As Roi, advancedOptions As Collection(Of PMMatchAdvancedSetupDataOption)) As Collection(Of PatternMatchReport)
            Dim result As New Collection(Of PatternMatchReport)
            Dim region = RegionOf(image, roi)
            ' The algorithm, the rotation angle ranges and the advanced options are ignored, so
            ' only unrotated matches are found; NI Vision can also find matches rotated within the
            ' requested angle ranges.
            Dim found = PatternMatcher.Find(image, region, template, Math.Max(1, numberOfMatchesRequested), minimumMatchScore / 1000)
            Dim ox = If(template.Template Is Nothing, 0, template.Template.OffsetX)
            Dim oy = If(template.Template Is Nothing, 0, template.Template.OffsetY)
            Dim tw = template.Width, th = template.Height
            For Each m In found
                Dim x = m.Item1, y = m.Item2
                Dim r As New PatternMatchReport With {.Position = New PointContour(x + tw / 2 + ox, y + th / 2 + oy), .Score = Math.Min(1, m.Item3) * 1000}
                r.Corners.Add(New PointContour(x, y))
                r.Corners.Add(New PointContour(x + tw, y))
                r.Corners.Add(New PointContour(x + tw, y + th))
                r.Corners.Add(New PointContour(x, y + th))
                result.Add(r)
            Next
            Return result
        End Function

        Public Shared Sub LearnGeometricPatternEdgeBased(image As VisionImage, originOffset As PointContour, minimumContrast As Integer, curveOptions As CurveOptions)
            ' The minimumContrast and curveOptions arguments are ignored and no edge curves are
            ' extracted; only the origin offset is stored. NI Vision instead learns the template's
            ' geometric features.
            image.Template = New PatternTemplate With {.OffsetX = originOffset.X, .OffsetY = originOffset.Y}
        End Sub

        Public Shared Sub LearnGeometricPatternFeatureBased(image As VisionImage, originOffset As PointContour, curveOptions As CurveOptions)
            ' The curve options are ignored and no features are learnt, only the origin offset; NI
            ' Vision extracts and stores the template's geometric features.
            image.Template = New PatternTemplate With {.OffsetX = originOffset.X, .OffsetY = originOffset.Y}
        End Sub

        Public Shared Function MatchGeometricPatternEdgeBased(image As VisionImage, template As VisionImage, curveOptions As CurveOptions, matchOptions As MatchGeometricPatternEdgeBasedOptions, roi As Roi) As Collection(Of GeometricEdgeBasedPatternMatch)
            ' Always returns an empty collection; NI Vision searches the image for the learnt
            ' edge-based geometric template.
            Return New Collection(Of GeometricEdgeBasedPatternMatch)
        End Function

        Public Shared Function MatchGeometricPatternFeatureBased(image As VisionImage, template As VisionImage, curveOptions As CurveOptions, matchOptions As MatchGeometricPatternFeatureBasedOptions, roi As Roi) As Collection(Of GeometricFeatureBasedPatternMatch)
            ' Always returns an empty collection; NI Vision searches the image for the learnt
            ' feature-based geometric template.
            Return New Collection(Of GeometricFeatureBasedPatternMatch)
        End Function

        ' ---- analyses that find nothing here ----

        Public Shared Function DetectCircles(image As VisionImage, descriptor As CircleDescriptor, roi As Roi, curveOptions As CurveOptions, shapeOptions As ShapeDetectionOptions) As Collection(Of CircleMatch)
            ' These four shape detectors always return empty collections; NI Vision searches the
            ' ROI for circles, ellipses, rectangles or lines that match the descriptor.
            Return New Collection(Of CircleMatch)
        End Function
        Public Shared Function DetectEllipses(image As VisionImage, descriptor As EllipseDescriptor, roi As Roi, curveOptions As CurveOptions, shapeOptions As ShapeDetectionOptions) As Collection(Of EllipseMatch)
            Return New Collection(Of EllipseMatch)
        End Function
        Public Shared Function DetectRectangles(image As VisionImage, descriptor As RectangleDescriptor, roi As Roi, curveOptions As CurveOptions, shapeOptions As ShapeDetectionOptions) As Collection(Of RectangleMatch)
            Return New Collection(Of RectangleMatch)
        End Function
        Public Shared Function DetectLines(image As VisionImage, descriptor As LineDescriptor, roi As Roi, curveOptions As CurveOptions, shapeOptions As ShapeDetectionOptions) As Collection(Of LineMatch)
            Return New Collection(Of LineMatch)
        End Function
        Public Shared Function StraightEdge2(image As VisionImage, roi As Roi, direction As RakeDirection, edgeOptions As EdgeOptions, straightEdgeOptions As StraightEdgeOptions, optimizedMode As Boolean) As StraightEdgeReport
            ' Returns an empty report; NI Vision fits a straight edge along the search lines
            ' inside the ROI.
            Return New StraightEdgeReport
        End Function
        Public Shared Function FindCircularEdge(image As VisionImage, roi As Roi, options As FindCircularEdgeOptions, fitOptions As CircularEdgeFitOptions) As FindCircularEdgeReport
            ' Returns an empty report; NI Vision locates and fits a circular edge inside the ROI.
            Return New FindCircularEdgeReport
        End Function
        Public Shared Function EdgeTool(image As VisionImage, roi As Roi, processType As EdgeProcess, edgeOptions As EdgeOptions) As EdgeReport
            ' Returns an empty report; NI Vision reports the edges found along the ROI's path.
            Return New EdgeReport
        End Function
        Public Shared Function RoiProfile(image As VisionImage, roi As Roi) As RoiProfileReport
            ' Returns an empty report; NI Vision returns the grey-level profile sampled along the
            ' ROI.
            Return New RoiProfileReport
        End Function
        Public Shared Function SimpleEdge(image As VisionImage, points As Collection(Of PointContour), options As SimpleEdgeOptions) As Collection(Of PointContour)
            ' Always returns an empty collection; NI Vision returns the edge points found along
            ' the given path.
            Return New Collection(Of PointContour)
        End Function
        Public Shared Function ExtractContour(image As VisionImage, roi As Roi, direction As ExtractContourDirection, curveParameters As CurveParameters, connectionConstraints As Collection(Of ConnectionConstraint), selection As ExtractContourSelection) As ExtractContourReport
            ' Returns an empty report; NI Vision traces and returns a contour found inside the
            ' ROI.
            Return New ExtractContourReport
        End Function
        Public Shared Function ExtractCurves(image As VisionImage, curveOptions As CurveOptions) As Collection(Of CurveReport)
            ' Always returns an empty collection; NI Vision extracts the curves found in the
            ' image.
            Return New Collection(Of CurveReport)
        End Function
        Public Shared Function ReadBarcode(image As VisionImage, types As BarcodeTypes, roi As Roi, validate As Boolean) As BarcodeReport
            ' Only the requested barcode types are echoed back and no barcode is decoded; NI
            ' Vision reads the barcode inside the ROI and returns its data.
            Return New BarcodeReport With {.BarcodeType = types}
        End Function
        Public Shared Function ReadDataMatrixBarcode4(image As VisionImage, roi As Roi, gradingMode As DataMatrixGradingMode, descriptionOptions As DataMatrixDescriptionOptions, sizeOptions As DataMatrixSizeOptions, searchOptions As DataMatrixSearchOptions, advancedOptions As Collection(Of DataMatrixAdvancedOptions)) As DataMatrixReport
            ' Returns an empty report; NI Vision locates and decodes a Data Matrix code inside the
            ' ROI.
            Return New DataMatrixReport
        End Function
        Public Shared Function ReadQRCode(image As VisionImage, roi As Roi, descriptionOptions As QRDescriptionOptions, sizeOptions As QRSizeOptions, searchOptions As QRSearchOptions) As QRReport
            ' Returns an empty report; NI Vision locates and decodes a QR code inside the ROI.
            Return New QRReport
        End Function
        Public Shared Function ReadPdf417Barcode(image As VisionImage, roi As Roi, searchMode As Pdf417SearchMode) As Collection(Of Pdf417Report)
            ' Always returns an empty collection; NI Vision returns the PDF417 codes it finds
            ' inside the ROI.
            Return New Collection(Of Pdf417Report)
        End Function

    End Class

End Namespace
