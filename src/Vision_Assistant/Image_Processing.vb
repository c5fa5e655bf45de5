Imports System.Drawing
Imports NationalInstruments.Vision
Imports NationalInstruments.Vision.Analysis
Imports NationalInstruments.Vision.WindowsForms
Imports System.Collections.ObjectModel

Namespace Vision_Assistant
''' <summary>
''' Shared wrappers around NI Vision Algorithms. Methods that return a palette process the image in
''' place and always report Grayscale, whatever the image type.
''' </summary>
Public Class Image_Processing

    'Struct for Pattern Matching Template Information
    Public Structure TemplateInfo_MatchPattern
        Dim TemplateFile As String
        Dim Level As Integer
        Dim SubpixelVal As Boolean
        Dim minAngleVals() As Single
        Dim maxAngleVals() As Single
        Dim NumMatchesRequested As Integer
        Dim MinMatchScore As Double
        Dim OffsetX As Double
        Dim OffsetY As Double
    End Structure

    'Method for the Match Pattern function
    Public Shared Function IVA_MatchPattern(ByRef image As VisionImage, ByRef imageTemplate As VisionImage, ByRef algorithm As MatchingAlgorithm, ByRef Level As Integer, ByRef subpixel As Boolean, ByRef angleRangeMin() As Single, ByRef angleRangeMax() As Single, ByRef matchesRequested As Integer, ByRef score As Double, ByRef roi As NationalInstruments.Vision.Roi, ByRef matchOffset_x As Double, ByRef matchOffset_y As Double, ByRef stepIndex As Integer) As Collection(Of PatternMatchReport)
        Dim imgType As Integer = 4
        Dim imgFrmt As Boolean = False
        Dim patternMatches As New Collection(Of PatternMatchReport)

        'Check the image format
        If Not image Is Nothing Then
            ' A nonzero result of the bitwise And counts as True.
            If image.InfoTypes And VisionInfoTypes.CompositePattern Then imgType = 7
        End If

        'Set the advanced match setup data
        Dim advancedOptionArray() As Integer = {102, 106, 107, 108, 109, 111, 112, 113, 103, 104, 105, 100}
        ' Values pair with advancedOptionArray by index, and the loop below expects exactly 12 of
        ' each. In VB True is -1, so Abs(-subpixel) gives 1 for True and 0 for False.
        Dim advancedValueArray() As Double = {10, 300, 0, 6, 1, 20, 10, 20, System.Math.Abs(-subpixel), 20, 0, (Level)}
        Dim advancedData As New Collection(Of PMMatchAdvancedSetupDataOption)
        For i As Integer = 0 To 11
            advancedData.Add(New PMMatchAdvancedSetupDataOption(advancedOptionArray(i), advancedValueArray(i)))
        Next

        'Set the angles to search within for a pattern match
        Dim angleRanges As New Collection(Of RotationAngleRange)
        ' Exactly two ranges are built, so angleRangeMin and angleRangeMax must each hold at least
        ' two entries or this throws IndexOutOfRangeException.
        For i As Integer = 0 To 1
            angleRanges.Add(New RotationAngleRange(angleRangeMin(i), angleRangeMax(i)))
        Next
        'Search for template matches
        patternMatches = Algorithms.MatchPattern3(image, imageTemplate, algorithm, matchesRequested, score, angleRanges, roi, advancedData)

        advancedOptionArray = Nothing
        advancedValueArray = Nothing
        advancedData = Nothing
        angleRanges = Nothing

        'If matches are detected, apply the match offset to each matched position
        If patternMatches.Count > 0 Then
            ' The offset is applied only to gray-value pyramid matches. Positions from any other
            ' algorithm are returned as the search reported them.
            Select Case algorithm
                Case MatchingAlgorithm.MatchGrayValuePyramid
                    Dim rectContours(patternMatches.Count - 1) As PointContour
                    Dim matchCoordinates As New CoordinatesReport

                    For i As Integer = 0 To patternMatches.Count - 1
                        rectContours(i) = New PointContour
                        ' Each position is shifted by an offset computed from the template offset
                        ' and the match's own rotation, so the same offset lands differently on
                        ' rotated matches.
                        rectContours(i).X = patternMatches(i).Position.X + (Utilities.Functions.IVA_ComputePMOffset(matchOffset_x, matchOffset_y, patternMatches(i).Rotation)).X
                        rectContours(i).Y = patternMatches(i).Position.Y + (Utilities.Functions.IVA_ComputePMOffset(matchOffset_x, matchOffset_y, patternMatches(i).Rotation)).Y
                        If imgType = 6 Then
                            Algorithms.ConvertPixelToRealWorldCoordinates(image, New Collection(Of PointContour)(New PointContour() {rectContours(i)}))
                        End If
                        ' Writes the shifted point back, so callers receive the offset position
                        ' rather than the position the search reported.
                        patternMatches(i).Position = rectContours(i)
                    Next
                    rectContours = Nothing
            End Select
        End If
        Return patternMatches

    End Function

    'Struct for Geometric Template Information
    Public Structure TemplateInfo_MatchGeometricPattern
        Dim TemplateFile As String
        Dim CurveOptions As CurveOptions
        Dim MatchEdgeMOptions As MatchGeometricPatternEdgeBasedOptions
        Dim MatchFeatureMOptions As MatchGeometricPatternFeatureBasedOptions
        Dim RangesMin() As Double
        Dim RangesMax() As Double
    End Structure

    'Method for the Match Geometric function - edge based
    Public Shared Function IVA_MatchGeometricPattern(ByRef image As VisionImage, ByRef imageTemplate As VisionImage, ByRef curveOptions As CurveOptions, ByRef matchOptions As MatchGeometricPatternEdgeBasedOptions, ByRef stepIndex As Integer, ByRef roi As NationalInstruments.Vision.Roi) As Collection(Of GeometricEdgeBasedPatternMatch)
        Dim geoMatches As Collection(Of GeometricEdgeBasedPatternMatch)

        'Filter traces with correlation scores lower than the set minimum correlation score
        geoMatches = Algorithms.MatchGeometricPatternEdgeBased(image, imageTemplate, curveOptions, matchOptions, roi)

        ' Removes matches scoring below MinimumMatchScore in place. The For bound is fixed at the
        ' starting count, and counter tracks removals so that i - counter always points at the
        ' next unchecked item. Example: scores 0.9, 0.3, 0.8 with a minimum of 0.5; i = 1 removes
        ' index 1, then i = 2 reads index 1, which now holds 0.8.
        Dim counter As Integer = 0
        For i As Integer = 0 To geoMatches.Count - 1
            If geoMatches.Item(i - counter).CorrelationScore < matchOptions.MinimumMatchScore Then
                geoMatches.RemoveAt(i - counter)
                counter += 1
            End If
        Next

        Return geoMatches
    End Function

    'Method for the Match Geometric function - feature based
    Public Shared Function IVA_MatchGeometricPattern(ByRef image As VisionImage, ByRef imageTemplate As VisionImage, ByRef curveOptions As CurveOptions, ByRef matchOptions As MatchGeometricPatternFeatureBasedOptions, ByRef stepIndex As Integer, ByRef roi As NationalInstruments.Vision.Roi) As Collection(Of GeometricFeatureBasedPatternMatch)
        Dim geoMatches As Collection(Of GeometricFeatureBasedPatternMatch)

        'Filter traces with correlation scores lower than the set minimum correlation score
        geoMatches = Algorithms.MatchGeometricPatternFeatureBased(image, imageTemplate, curveOptions, matchOptions, roi)

        ' Same in-place filter as the edge-based overload: counter moves the index back by one for
        ' each match already removed, so every original match is tested exactly once.
        Dim counter As Integer = 0
        For i As Integer = 0 To geoMatches.Count - 1
            If geoMatches.Item(i - counter).CorrelationScore < matchOptions.MinimumMatchScore Then
                geoMatches.RemoveAt(i - counter)
                counter += 1
            End If
        Next

        Return geoMatches
    End Function

    ''' <summary>
    ''' Unlike IVA_MatchGeometricPattern, no minimum-score pass is applied here; matches come back
    ''' as the library returned them.
    ''' </summary>
    Public Shared Function IVA_MatchGeometricPattern2(ByVal image As VisionImage, ByRef imageTemplate As VisionImage, ByVal curveOptions As CurveOptions, ByVal matchOptions As MatchGeometricPatternEdgeBasedOptions, stepIndex As Integer, roi As Roi) As Collection(Of GeometricEdgeBasedPatternMatch)
        Return Algorithms.MatchGeometricPatternEdgeBased(image, imageTemplate, curveOptions, matchOptions, roi)
    End Function

    'Method for the Edge function
    Public Shared Function IVA_EdgeTool(ByRef image As VisionImage, ByRef roi As NationalInstruments.Vision.Roi, ByRef processType As EdgeProcess, ByRef edgeOptions As EdgeOptions, ByRef stepIndex As Integer) As EdgeReport
        'Find the edges detected in the input ROI
        Dim edgeCoordinates As New CoordinatesReport
        Dim edgeTrace As New EdgeReport
        edgeTrace = Algorithms.EdgeTool(image, roi, processType, edgeOptions)

        Return edgeTrace
    End Function

    'Method for the Simple Edge function
    Public Shared Function IVA_SimpleEdge(ByRef image As VisionImage, ByRef roi As NationalInstruments.Vision.Roi, ByRef simpleEdgeOptions As SimpleEdgeOptions, ByRef stepIndex As Integer) As Collection(Of PointContour)
        ' The working image is always 8-bit, so colour input is reduced to a single plane before
        ' edges are searched.
        Using workingImage As New VisionImage(ImageType.U8, 7)
            'Extract color planes if image is a color type
            If image.Type = ImageType.HSL Or image.Type = ImageType.RGB32 Then
                ' Only the third HSL plane, luminance, is extracted; hue and saturation are
                ' discarded.
                Algorithms.ExtractColorPlanes(image, ColorMode.Hsl, Nothing, Nothing, workingImage)
            Else
                Algorithms.Copy(image, workingImage)
            End If
            ' Get edges with simple edge detection
            Dim profileReport As RoiProfileReport = Algorithms.RoiProfile(workingImage, (roi))

            Dim edges As New Collection(Of PointContour)
            ' Edges are searched along the pixel profile traced by the ROI, not across its area.
            edges = Algorithms.SimpleEdge(workingImage, profileReport.Pixels, simpleEdgeOptions)
            Return edges
        End Using
    End Function

    'Method for the Extract Contour function
    Public Shared Function IVA_ExtractContour(ByRef image As VisionImage, ByRef roi As NationalInstruments.Vision.Roi, ByRef direction As ExtractContourDirection, ByRef curveSettings As CurveParameters, ByRef constraintTypeArray() As ConnectionConstraintType, ByRef constraintMinArray() As Double, ByRef constraintMaxArray() As Double, ByRef selection As ExtractContourSelection) As ExtractContourReport
        Dim report As New ExtractContourReport

        ' Any failure, including constraint min or max arrays shorter than constraintTypeArray,
        ' returns Nothing instead of throwing, so callers must check for Nothing.
        Try
            'Fill in constraints based on the selection of the user
            Dim constraints As New Collection(Of ConnectionConstraint)
            ' Constraint i is built from the ith type, min and max. An empty type array passes no
            ' constraints.
            For i As Integer = 0 To constraintTypeArray.Length - 1
                constraints.Add(New ConnectionConstraint(constraintTypeArray(i), New Range(constraintMinArray(i), constraintMaxArray(i))))
            Next

            report = Algorithms.ExtractContour(image, roi, direction, curveSettings, constraints, selection)
        Catch ex As Exception
            Return Nothing
        End Try

        Return report
    End Function

    'Method for the Shape Matching function - circles
    Public Shared Function IVA_ShapeFind(ByRef image As VisionImage, ByRef circleDescriptor As CircleDescriptor, ByRef roi As NationalInstruments.Vision.Roi, curveOptions As CurveOptions, ByRef shapeOptions As ShapeDetectionOptions, ByRef stepIndex As Integer) As Collection(Of CircleMatch)

        Dim circleMatches As New System.Collections.ObjectModel.Collection(Of CircleMatch)

        'Look for shapes that match the pattern provided
        circleMatches = Algorithms.DetectCircles(image, circleDescriptor, roi, curveOptions, shapeOptions)

        Return circleMatches

    End Function

    'Method for the Shape Matching function - ellipses
    Public Shared Function IVA_ShapeFind(ByRef image As VisionImage, ByRef ellipseDescriptor As EllipseDescriptor, ByRef roi As NationalInstruments.Vision.Roi, ByRef curveOptions As CurveOptions, ByRef shapeOptions As ShapeDetectionOptions, ByRef stepIndex As Integer) As Collection(Of EllipseMatch)

        Dim ellipseMatches As New System.Collections.ObjectModel.Collection(Of EllipseMatch)

        'Look for shapes that match the pattern provided
        ellipseMatches = Algorithms.DetectEllipses(image, ellipseDescriptor, roi, curveOptions, shapeOptions)

        Return ellipseMatches

    End Function

    'Method for the Shape Matching function - rectangles
    Public Shared Function IVA_ShapeFind(ByRef image As VisionImage, ByRef rectDescriptor As RectangleDescriptor, ByRef roi As NationalInstruments.Vision.Roi, ByRef curveOptions As CurveOptions, ByRef shapeOptions As ShapeDetectionOptions, ByRef stepIndex As Integer) As Collection(Of RectangleMatch)

        Dim rectMatches As New System.Collections.ObjectModel.Collection(Of RectangleMatch)

        'Look for shapes that match the pattern provided
        rectMatches = Algorithms.DetectRectangles(image, rectDescriptor, roi, curveOptions, shapeOptions)

        Return rectMatches

    End Function

    'Method for the Shape Matching function - lines
    Public Shared Function IVA_ShapeFind(ByRef image As VisionImage, ByRef lineDescriptor As LineDescriptor, ByRef roi As NationalInstruments.Vision.Roi, ByRef curveOptions As CurveOptions, ByRef shapeOptions As ShapeDetectionOptions, ByRef stepIndex As Integer) As Collection(Of LineMatch)

        Dim lineMatches As New System.Collections.ObjectModel.Collection(Of LineMatch)

        'Look for shapes that match the pattern provided
        lineMatches = Algorithms.DetectLines(image, lineDescriptor, roi, curveOptions, shapeOptions)

        Return lineMatches

    End Function

    'Method for the Histogram function
    Public Shared Function IVA_Histogram_GrayMask(ByRef image As VisionImage, ByRef roi As NationalInstruments.Vision.Roi) As HistogramReport
        Dim report As HistogramReport

        ' The mask is 255 inside the ROI and sized from image, so the histogram counts only pixels
        ' inside the ROI, in 256 classes.
        Using mask As New VisionImage(ImageType.U8, 7)
            ' Convert region of interest to mask image
            Dim fillColor As New PixelValue(255)
            Algorithms.RoiToMask(mask, roi, fillColor, image)
            ' Compute the histogram report
            report = Algorithms.Histogram(image, 256, New Range(0, 0), mask)
        End Using

        Return report

    End Function

    'Method for the Mask function
    Public Shared Sub IVA_Mask_From_ROI(ByRef image As VisionImage, ByRef roi As NationalInstruments.Vision.Roi, Optional ByRef invertMask As Boolean = False, Optional ByRef extractRegion As Boolean = False)

        Using workingImage As VisionImage = New VisionImage(ImageType.U8, 7)
            'Convert the ROI to a mask image
            Dim whitePixel As New PixelValue(255)
            ' Inside the ROI is 255 and outside is 0. Xor with 255 swaps the two, so an inverted
            ' mask keeps the outside instead.
            Algorithms.RoiToMask(workingImage, roi, whitePixel, image)

            'If invert is selected, reverse the mask
            If invertMask Then Algorithms.Xor(workingImage, whitePixel, workingImage)

            'Mask the ROI
            Algorithms.Mask(image, image, workingImage)

            'If extractRegion is selected, crop the image down to the region within the ROI
            If extractRegion Then
                ' Crops to the ROI's bounding rectangle, so for a non-rectangular ROI the corners
                ' outside it stay in the result, already masked. This runs after masking because
                ' the mask matches the uncropped image size.
                Algorithms.[Extract](image, image, roi.GetBoundingRectangle)
            End If
        End Using
    End Sub

    'Method for the Symmetry function
    Public Shared Function Symmetry(ByRef image As VisionImage, Optional ByRef SymmetryOperation As SymmetryOperation = SymmetryOperation.Horizontal) As PaletteType
        ' Perform the symmetry function
        Analysis.Algorithms.Symmetry(image, image, SymmetryOperation)
        Return PaletteType.Grayscale
    End Function

    'Method for the Rotate function
    Public Shared Function Rotate(ByRef image As VisionImage, ByRef angle As Double, Optional ByRef MainSise As Boolean = False, Optional ByRef InterpolationMethod As InterpolationMethod = InterpolationMethod.Bilinear) As PaletteType
        ' Perform the rotate function
        Dim fillColor As PixelValue = Utilities.Functions.IVA_SetPixelValue(image.Type, 0, 0, 0, 0)
        ' The image rotates in place; areas no longer covered by the source get the zero fill
        ' value built above.
        Algorithms.Rotate(image, image, angle, fillColor, InterpolationMethod, MainSise)
        Return PaletteType.Grayscale
    End Function

    'Method for the Brightness, Contrast and Gamma function
    Public Shared Function BcgTransform(ByRef image As VisionImage, ByRef brightness As Double, ByRef contrast As Double, ByRef gamma As Double) As PaletteType
        ' Perform the BCG transform function
        Dim options As New BcgOptions(brightness, contrast, gamma)
        Algorithms.BcgTransform(image, image, options, Nothing)
        options = Nothing
        Return PaletteType.Grayscale
    End Function

    'Method for the Gray Morphology function
    Public Shared Function GrayMorphology(ByRef image As VisionImage, ByRef Method As MorphologyMethod, ByRef Size As UInt16, Optional ByRef Iterations As UInt16 = 0) As PaletteType

        ' Select Case True takes the first true branch: any size up to 3 becomes 3, otherwise an
        ' even size is raised by one, so the element is always odd with a centre pixel. Examples:
        ' 2 becomes 3, 4 becomes 5, 7 stays 7. Size is ByRef, so the caller's variable changes
        ' too.
        Select Case True
            Case Size <= 3
                Size = 3
            Case Not (Size Mod 2 <> 0)
                Size += 1
        End Select

        ' Make sure the image's Border is large enough
        If image.BorderWidth < Size \ 2 Then
            image.BorderWidth = Size \ 2
        End If

        ' Create the array that defines the shape of the structuring element
        Dim iArray() As Integer = New Integer((Size * Size) - 1) {}
        Dim centerPoint As Point
        centerPoint.X = Size \ 2S
        centerPoint.Y = Size \ 2S
        ' Builds a disk in row-major order: a cell is 1 when its distance from the centre is at
        ' most the radius. Example for Size 5, radius 2: cell (2,0) is at distance 2 and set; cell
        ' (0,0) is at 2.83 and cleared.
        For i As Integer = 0 To iArray.Length - 1
            Dim currentPoint As New Point()
            currentPoint.X = i Mod Size
            currentPoint.Y = i \ Size

            If Math.Sqrt(Math.Pow(currentPoint.X - centerPoint.X, 2) + Math.Pow(currentPoint.Y - centerPoint.Y, 2)) <= centerPoint.X Then
                iArray(i) = 1
            Else
                iArray(i) = 0
            End If
        Next i

        'Create a structuring element and define its shape with the array created
        Dim se As New StructuringElement(Size, Size, iArray)
        se.Shape = StructuringElementShape.Square

        ' Perform the GrayMorphology function
        Dim i2 As Integer = Iterations
        Dim j As Integer = 0
        ' Runs Iterations + 1 passes, because j counts from 0 through Iterations inclusive; the
        ' default of 0 still gives one pass.
        While j <= i2
            Algorithms.GrayMorphology(image, image, Method, se)
            j += 1
        End While

        se = Nothing
        iArray = Nothing
        Return PaletteType.Grayscale
    End Function

End Class
End Namespace
