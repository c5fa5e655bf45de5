' Adds two nested structures to NiCamera. NI_ShapeFind turns its integer settings into an NI
' Vision geometric search for a 圆, 椭圆, 矩形 or 直线 inside one rectangle. Its Run grabs an image
' through the camera and calls the shared ShapeFind, which wraps the rectangle in a Roi and
' dispatches to IVA_ShapeFind. Run then writes each match into Camera.CCD_Result as a scaled
' offset from the camera origin. Run also touches the camera's ImageTemplate, FillImageTemplate,
' SearchFrame and Results. NI_FindStraightEdge holds straight-edge settings and round-trips them
' through one tab-separated, labeled text line with GetString and SetObj.
Imports NationalInstruments.Vision
Imports NationalInstruments.Vision.Analysis
Imports NationalInstruments.Vision.WindowsForms
Imports System.Collections.ObjectModel

Partial Public Class NiCamera
    Inherits UserControl

    Partial Structure NI_ShapeFind
        ''' <summary>
        ''' Selects which branch of Run executes; a value outside the four handled shapes makes Run
        ''' return NG without searching.
        ''' </summary>
        Dim Shape As ShapeType
        ''' <summary>
        ''' Multiplied by 10 before it becomes MinimumMatchScore, and match scores are divided by 10
        ''' on output, so both ends share the same scale.
        ''' </summary>
        Dim MinScore As Integer
        ''' <summary>
        ''' Half-width in degrees of the accepted rotation around zero; any value of 5 or less is
        ''' treated as 5.
        ''' </summary>
        Dim RotationAngleRange As Integer
        ''' <summary>
        ''' Copied into CurveOptions.Threshold for curve extraction.
        ''' </summary>
        Dim Threshold As Integer
        Dim MinLength As Integer
        ''' <summary>
        ''' Used for both the row and the column step of curve extraction.
        ''' </summary>
        Dim Size As Integer
        Dim MaxGap As Integer
        ''' <summary>
        ''' Max1 and Min1 bound the first descriptor range, and Max2 and Min2 bound the second;
        ''' circle and line descriptors use only the first pair.
        ''' </summary>
        Dim Max1 As Integer
        Dim Min1 As Integer
        Dim Max2 As Integer
        Dim Min2 As Integer
        ''' <summary>
        ''' The four Search_ fields build the RectangleContour in the order Left, Top, Width, High,
        ''' which is also the region searched.
        ''' </summary>
        Dim Search_Top As Integer
        Dim Search_Left As Integer
        Dim Search_Width As Integer
        Dim Search_High As Integer
        ''' <summary>
        ''' ErEN and MorphologyEN are forwarded unchanged to Camera.GrabWith and affect only image
        ''' acquisition.
        ''' </summary>
        Dim ErEN As Boolean ' 腐蚀
        Dim MorphologyEN As Boolean

        ''' <summary>
        ''' Returns OK when at least one match is found, NG when none is found or the shape is
        ''' unhandled, and ERR when anything throws. In every case CCD_Result is cleared first, so
        ''' it holds only this call's matches.
        ''' </summary>
        Friend Function Run(ByVal Num As Integer, ByRef Camera As NiCamera) As NICamera_ERR
            Dim Circle As New Collection(Of CircleMatch)
            Dim Ellipse As New Collection(Of EllipseMatch)
            Dim Rectangle As New Collection(Of RectangleMatch)
            Dim Line As New Collection(Of LineMatch)
            Dim vaRect As RectangleContour
            Dim tXY(3) As Double

            Dim Image As New VisionImage

            Try
                ' When the fill flag for slot Num is set, the flag is reset and any stored
                ' template image for that slot is disposed before a new image is grabbed.
                If Camera.FillImageTemplate(Num) = True Then
                    Camera.FillImageTemplate(Num) = False
                    If IsNothing(Camera.ImageTemplate(Num)) = False Then
                        Camera.ImageTemplate(Num).Dispose()
                    End If
                End If

                ' Image is created before the Try and disposed in Finally, so it is released on
                ' every return path, including the exception path.
                Camera.GrabWith(ErEN, MorphologyEN, Image)
                Select Case Shape
                    Case ShapeType.圆
                        Dim 旋转角度(2) As Double
                        Dim 旋转值(2) As Double
                        ' CircleDescriptor takes Min1 and Max1 directly, while the ellipse and
                        ' rectangle branches wrap both pairs in Range objects.
                        Dim Circle_Box As New CircleDescriptor(Min1, Max1)
                        Dim ColorEdgeOptions As New CurveOptions()
                        vaRect = New RectangleContour(Search_Left, Search_Top, Search_Width, Search_High)
                        ' Each call appends one more rectangle to Camera.SearchFrame; nothing in
                        ' this method removes earlier ones.
                        Camera.SearchFrame.Add(vaRect)

                        ' The four shape branches configure curve extraction identically; only the
                        ' descriptor and the point taken from each match differ.
                        ColorEdgeOptions.ColumnStepSize = Size
                        ColorEdgeOptions.ExtractionMode = ExtractionMode.NormalImage
                        ColorEdgeOptions.FilterSize = EdgeFilterSize.Normal
                        ColorEdgeOptions.MaximumEndPointGap = MaxGap
                        ColorEdgeOptions.MinimumLength = MinLength
                        ColorEdgeOptions.RowStepSize = Size
                        ColorEdgeOptions.Threshold = Threshold

                        ' With MinScore 80, the minimum match score becomes 800; a match scoring
                        ' 850 is later reported as 85.
                        Dim ShapeDetectionOptions1 As New ShapeDetectionOptions With {
                            .MinimumMatchScore = MinScore * 10,
                            .Mode = GeometricMatchModes.RotationInvariant
                            }
                        ' With RotationAngleRange 20, the accepted ranges are 0–20 and 340–360,
                        ' which is ±20 degrees around zero. With 3, the fixed ranges 0–5 and
                        ' 355–360 are used instead.
                        If RotationAngleRange > 5 Then
                            旋转角度(0) = 0
                            旋转值(0) = RotationAngleRange
                            旋转角度(1) = 360 - RotationAngleRange
                            旋转值(1) = 360
                        Else
                            旋转角度(0) = 0
                            旋转值(0) = 5
                            旋转角度(1) = 355
                            旋转值(1) = 360
                        End If
                        旋转角度(2) = 50
                        旋转值(2) = 200
                        ShapeDetectionOptions1.RotationAngleRanges.Add(New Range(旋转角度(0), 旋转值(0)))
                        ShapeDetectionOptions1.RotationAngleRanges.Add(New Range(旋转角度(1), 旋转值(1)))
                        ' Index 2 of the two arrays does not hold an angle; it holds the bounds 50
                        ' and 200 of the scale range.
                        ShapeDetectionOptions1.ScaleRange = New Range(旋转角度(2), 旋转值(2))

                        ' Circle goes in through a ByRef Object parameter and is assigned back
                        ' after the call. If ShapeFind returns early without searching, Circle
                        ' stays the empty collection and this branch returns NG.
                        ShapeFind(Image, ShapeType.圆, vaRect, Circle_Box, ColorEdgeOptions, ShapeDetectionOptions1, Circle)

                        ' The raw match collection is exposed on the camera, alongside the
                        ' converted results in CCD_Result.
                        Camera.Results = Circle

                        旋转角度 = Nothing
                        旋转值 = Nothing
                        Circle_Box = Nothing
                        ColorEdgeOptions = Nothing

                        If Circle.Count > 0 Then
                            Camera.CCD_Result.Clear()
                            For i = 0 To Circle.Count - 1
                                ' Each center is shifted by the camera origin and then scaled by
                                ' Ratio. For example, X 612 with Org_x 512 and Ratio 0.02 gives
                                ' (612 − 512) × 0.02 = 2.0.
                                tXY(0) = Circle.Item(i).Center.X - Camera.InteriorValue.Org_x
                                tXY(1) = Circle.Item(i).Center.Y - Camera.InteriorValue.Org_y
                                ' Each entry stores the shape kind, the slot Num, the scaled X and
                                ' Y, and the score divided by 10, followed by the constant
                                ' arguments 0, 1 and an empty string.
                                Camera.CCD_Result.Add(New XY_Score(NiCamera.NI_Type.圆, Num, tXY(0) * Camera.InteriorValue.Ratio, tXY(1) * Camera.InteriorValue.Ratio, Circle.Item(i).Score / 10, 0, 1, ""))
                            Next
                            Return NICamera_ERR.OK
                        Else
                            Camera.CCD_Result.Clear()
                            Return NICamera_ERR.NG
                        End If

                    Case ShapeType.椭圆
                        Dim 旋转角度(2) As Double
                        Dim 旋转值(2) As Double
                        ' The ellipse search uses Min1–Max1 for the first range and Min2–Max2 for
                        ' the second; everything else mirrors the 圆 branch.
                        Dim Ellipse_Box As New EllipseDescriptor(New Range(Min1, Max1), New Range(Min2, Max2))
                        Dim ColorEdgeOptions As New CurveOptions()
                        vaRect = New RectangleContour(Search_Left, Search_Top, Search_Width, Search_High)
                        Camera.SearchFrame.Add(vaRect)

                        ColorEdgeOptions.ColumnStepSize = Size
                        ColorEdgeOptions.ExtractionMode = ExtractionMode.NormalImage
                        ColorEdgeOptions.FilterSize = EdgeFilterSize.Normal
                        ColorEdgeOptions.MaximumEndPointGap = MaxGap
                        ColorEdgeOptions.MinimumLength = MinLength
                        ColorEdgeOptions.RowStepSize = Size
                        ColorEdgeOptions.Threshold = Threshold

                        Dim ShapeDetectionOptions1 As New ShapeDetectionOptions With {
                            .MinimumMatchScore = MinScore * 10,
                            .Mode = GeometricMatchModes.RotationInvariant
                            }
                        If RotationAngleRange > 5 Then
                            旋转角度(0) = 0
                            旋转值(0) = RotationAngleRange
                            旋转角度(1) = 360 - RotationAngleRange
                            旋转值(1) = 360
                        Else
                            旋转角度(0) = 0
                            旋转值(0) = 5
                            旋转角度(1) = 355
                            旋转值(1) = 360
                        End If
                        旋转角度(2) = 50
                        旋转值(2) = 200
                        ShapeDetectionOptions1.RotationAngleRanges.Add(New Range(旋转角度(0), 旋转值(0)))
                        ShapeDetectionOptions1.RotationAngleRanges.Add(New Range(旋转角度(1), 旋转值(1)))
                        ShapeDetectionOptions1.ScaleRange = New Range(旋转角度(2), 旋转值(2))

                        ShapeFind(Image, ShapeType.椭圆, vaRect, Ellipse_Box, ColorEdgeOptions, ShapeDetectionOptions1, Ellipse)

                        Camera.Results = Ellipse

                        旋转角度 = Nothing
                        旋转值 = Nothing
                        Ellipse_Box = Nothing
                        ColorEdgeOptions = Nothing

                        If Ellipse.Count > 0 Then
                            Camera.CCD_Result.Clear()
                            For i = 0 To Ellipse.Count - 1
                                tXY(0) = Ellipse.Item(i).Center.X - Camera.InteriorValue.Org_x
                                tXY(1) = Ellipse.Item(i).Center.Y - Camera.InteriorValue.Org_y
                                ' Ellipse matches are recorded with NI_Type.圆 and use the ellipse
                                ' center as the reference point.
                                Camera.CCD_Result.Add(New XY_Score(NiCamera.NI_Type.圆, Num, tXY(0) * Camera.InteriorValue.Ratio, tXY(1) * Camera.InteriorValue.Ratio, Ellipse.Item(i).Score / 10, 0, 1, ""))
                            Next
                            Return NICamera_ERR.OK
                        Else
                            Camera.CCD_Result.Clear()
                            Return NICamera_ERR.NG
                        End If

                    Case ShapeType.矩形
                        Dim 旋转角度(2) As Double
                        Dim 旋转值(2) As Double
                        ' The rectangle descriptor takes two ranges, built from the first and
                        ' second Min/Max pairs.
                        Dim Rectangle_Box As New RectangleDescriptor(New Range(Min1, Max1), New Range(Min2, Max2))
                        Dim ColorEdgeOptions As New CurveOptions()
                        vaRect = New RectangleContour(Search_Left, Search_Top, Search_Width, Search_High)
                        Camera.SearchFrame.Add(vaRect)

                        ColorEdgeOptions.ColumnStepSize = Size
                        ColorEdgeOptions.ExtractionMode = ExtractionMode.NormalImage
                        ColorEdgeOptions.FilterSize = EdgeFilterSize.Normal
                        ColorEdgeOptions.MaximumEndPointGap = MaxGap
                        ColorEdgeOptions.MinimumLength = MinLength
                        ColorEdgeOptions.RowStepSize = Size
                        ColorEdgeOptions.Threshold = Threshold

                        Dim ShapeDetectionOptions1 As New ShapeDetectionOptions With {
                            .MinimumMatchScore = MinScore * 10,
                            .Mode = GeometricMatchModes.RotationInvariant
                            }
                        If RotationAngleRange > 5 Then
                            旋转角度(0) = 0
                            旋转值(0) = RotationAngleRange
                            旋转角度(1) = 360 - RotationAngleRange
                            旋转值(1) = 360
                        Else
                            旋转角度(0) = 0
                            旋转值(0) = 5
                            旋转角度(1) = 355
                            旋转值(1) = 360
                        End If
                        旋转角度(2) = 50
                        旋转值(2) = 200
                        ShapeDetectionOptions1.RotationAngleRanges.Add(New Range(旋转角度(0), 旋转值(0)))
                        ShapeDetectionOptions1.RotationAngleRanges.Add(New Range(旋转角度(1), 旋转值(1)))
                        ShapeDetectionOptions1.ScaleRange = New Range(旋转角度(2), 旋转值(2))

                        ShapeFind(Image, ShapeType.矩形, vaRect, Rectangle_Box, ColorEdgeOptions, ShapeDetectionOptions1, Rectangle)

                        Camera.Results = Rectangle

                        旋转角度 = Nothing
                        旋转值 = Nothing
                        Rectangle_Box = Nothing
                        ColorEdgeOptions = Nothing

                        If Rectangle.Count > 0 Then
                            Camera.CCD_Result.Clear()
                            For i = 0 To Rectangle.Count - 1
                                ' For rectangles the reported point is the first corner, not a
                                ' center, so it depends on the corner order returned by the match.
                                tXY(0) = Rectangle.Item(i).Corners(0).X - Camera.InteriorValue.Org_x
                                tXY(1) = Rectangle.Item(i).Corners(0).Y - Camera.InteriorValue.Org_y
                                Camera.CCD_Result.Add(New XY_Score(NiCamera.NI_Type.圆, Num, tXY(0) * Camera.InteriorValue.Ratio, tXY(1) * Camera.InteriorValue.Ratio, Rectangle.Item(i).Score / 10, 0, 1, ""))
                            Next
                            Return NICamera_ERR.OK
                        Else
                            Camera.CCD_Result.Clear()
                            Return NICamera_ERR.NG
                        End If

                    Case ShapeType.直线
                        Dim 旋转角度(2) As Double
                        Dim 旋转值(2) As Double
                        ' LineDescriptor takes Min1 and Max1 directly; Min2 and Max2 are not used
                        ' in this branch.
                        Dim Line_Box As New LineDescriptor(Min1, Max1)
                        Dim ColorEdgeOptions As New CurveOptions()
                        vaRect = New RectangleContour(Search_Left, Search_Top, Search_Width, Search_High)
                        Camera.SearchFrame.Add(vaRect)

                        ColorEdgeOptions.ColumnStepSize = Size
                        ColorEdgeOptions.ExtractionMode = ExtractionMode.NormalImage
                        ColorEdgeOptions.FilterSize = EdgeFilterSize.Normal
                        ColorEdgeOptions.MaximumEndPointGap = MaxGap
                        ColorEdgeOptions.MinimumLength = MinLength
                        ColorEdgeOptions.RowStepSize = Size
                        ColorEdgeOptions.Threshold = Threshold

                        Dim ShapeDetectionOptions1 As New ShapeDetectionOptions With {
                            .MinimumMatchScore = MinScore * 10,
                            .Mode = GeometricMatchModes.RotationInvariant
                            }
                        If RotationAngleRange > 5 Then
                            旋转角度(0) = 0
                            旋转值(0) = RotationAngleRange
                            旋转角度(1) = 360 - RotationAngleRange
                            旋转值(1) = 360
                        Else
                            旋转角度(0) = 0
                            旋转值(0) = 5
                            旋转角度(1) = 355
                            旋转值(1) = 360
                        End If
                        旋转角度(2) = 50
                        旋转值(2) = 200
                        ShapeDetectionOptions1.RotationAngleRanges.Add(New Range(旋转角度(0), 旋转值(0)))
                        ShapeDetectionOptions1.RotationAngleRanges.Add(New Range(旋转角度(1), 旋转值(1)))
                        ShapeDetectionOptions1.ScaleRange = New Range(旋转角度(2), 旋转值(2))

                        ShapeFind(Image, ShapeType.直线, vaRect, Line_Box, ColorEdgeOptions, ShapeDetectionOptions1, Line)

                        Camera.Results = Line

                        旋转角度 = Nothing
                        旋转值 = Nothing
                        Line_Box = Nothing
                        ColorEdgeOptions = Nothing

                        If Line.Count > 0 Then
                            Camera.CCD_Result.Clear()
                            For i = 0 To Line.Count - 1
                                ' For lines the reported point is the start point of the matched
                                ' line, converted with the same origin and Ratio as the other
                                ' shapes.
                                tXY(0) = Line.Item(i).Line.Start.X - Camera.InteriorValue.Org_x
                                tXY(1) = Line.Item(i).Line.Start.Y - Camera.InteriorValue.Org_y
                                Camera.CCD_Result.Add(New XY_Score(NiCamera.NI_Type.圆, Num, tXY(0) * Camera.InteriorValue.Ratio, tXY(1) * Camera.InteriorValue.Ratio, Line.Item(i).Score / 10, 0, 1, ""))
                            Next
                            Return NICamera_ERR.OK
                        Else
                            Camera.CCD_Result.Clear()
                            Return NICamera_ERR.NG
                        End If

                    ' An unhandled shape performs no search and adds nothing to SearchFrame or
                    ' Results.
                    Case Else
                        Camera.CCD_Result.Clear()
                        Return NICamera_ERR.NG

                End Select

            Catch ex As Exception
                ' The exception text is shown only when User is at least UserEnum.锋; in every case
                ' the results are cleared and ERR is returned.
                If User >= UserEnum.锋 Then
                    MsgBox(ex.ToString)
                End If
                Camera.CCD_Result.Clear()
                Return NICamera_ERR.ERR
            Finally
                ' Runs after any Return inside the Try, so the grabbed image is disposed once the
                ' result code has been chosen.
                Image.Dispose()
            End Try

        End Function

        ''' <summary>
        ''' Always returns PaletteType.Gray; the real output is Results. The parameter must be the
        ''' descriptor type that matches Shape, otherwise DirectCast throws an InvalidCastException
        ''' that propagates to Run's Catch. A Shape outside the four cases leaves Results unchanged.
        ''' </summary>
        Public Overloads Shared Function ShapeFind(ByRef image As VisionImage, ByRef Shape As ShapeType, ByRef vaRect As RectangleContour, ByRef parameter As Object, ByRef vaCurveOptions As CurveOptions, ByRef vaShapeOptions As ShapeDetectionOptions, ByRef Results As Object) As PaletteType

            ' When PLC.PLCRun is False, nothing is searched and Results keeps whatever collection
            ' the caller passed in.
            If PLC.PLCRun = False Then
                Return PaletteType.Gray
            End If

            ' The search is limited to the single rectangle added to this region.
            Dim roiIn As Roi = New Roi
            roiIn.Add(vaRect)
            Try
                Select Case Shape
                    Case ShapeType.圆
                        Dim CircleParameter = DirectCast(parameter, CircleDescriptor)
                        ' The call returns a new match collection that replaces the caller's
                        ' collection through the ByRef Results.
                        Results = Vision_Assistant.Image_Processing.IVA_ShapeFind(image, CircleParameter, roiIn, vaCurveOptions, vaShapeOptions, 0)
                        CircleParameter = Nothing
                    Case ShapeType.椭圆
                        Dim 椭圆对象 = DirectCast(parameter, EllipseDescriptor)
                        Results = Vision_Assistant.Image_Processing.IVA_ShapeFind(image, 椭圆对象, roiIn, vaCurveOptions, vaShapeOptions, 0)
                        椭圆对象 = Nothing
                    Case ShapeType.矩形
                        Dim Rectangle = DirectCast(parameter, RectangleDescriptor)
                        Results = Vision_Assistant.Image_Processing.IVA_ShapeFind(image, Rectangle, roiIn, vaCurveOptions, vaShapeOptions, 0)
                        Rectangle = Nothing
                    Case ShapeType.直线
                        Dim Line = DirectCast(parameter, LineDescriptor)
                        Results = Vision_Assistant.Image_Processing.IVA_ShapeFind(image, Line, roiIn, vaCurveOptions, vaShapeOptions, 0)
                        Line = Nothing
                End Select
            Finally
                ' The region is disposed on every path, including an exception from the search.
                roiIn.Dispose()
            End Try

            Return PaletteType.Gray
        End Function

    End Structure

    Partial Structure NI_FindStraightEdge
        ''' <summary>
        ''' X, Y, Width and Height are stored and serialized here; no code in this file consumes
        ''' them for a search.
        ''' </summary>
        Dim X As Integer
        Dim Y As Integer
        Dim Width As Integer
        Dim Height As Integer
        Dim Angle As Double 'Deg
        Dim Polarity As EdgePolaritySearchMode
        Dim Threshold As Integer '阀值
        Dim KernelSize As Integer '核大小
        Dim ProjectionWidth As Integer '投影宽度
        Dim StepSize As Integer '步长
        Dim Direction As RakeDirection
        Dim SearchMode As StraightEdgeSearchMode
        ''' <summary>
        ''' Exposure, Gamma and Gain are kept only so they round-trip through GetString and SetObj.
        ''' </summary>
        Dim Exposure As Double '曝光
        Dim Gamma As Double
        Dim Gain As Integer
        Dim ErEN As Boolean ' 腐蚀
        Dim MorphologyEN As Boolean
        ''' <summary>
        ''' Serialized as 1 or 0 like the other two switches.
        ''' </summary>
        Dim DefaultEN As Boolean ' 默认

        ''' <summary>
        ''' Accepts only a tab-separated line whose first field is the tool name and which has
        ''' exactly 19 fields; anything else returns False and leaves every field unchanged. A value
        ''' that fails to convert throws out of this method, and the fields assigned before it stay
        ''' updated.
        ''' </summary>
        Public Function SetObj(ByVal Str As String) As Boolean
            Dim strs() As String = Split(Str, vbTab)
            If strs.Count > 0 Then
                Select Case strs(0)
                    Case "寻找直线"
                        If strs.Count = 19 Then
                            ' Each Remove count equals the length of the label and colon that
                            ' GetString writes, so "X:12.5" loses two characters to give "12.5".
                            ' CInt then rounds this to even, so the stored value is 12.
                            Me.X = CInt(CDbl(strs(1).Remove(0, 2)))
                            Me.Y = CInt(CDbl(strs(2).Remove(0, 2)))
                            Me.Width = CInt(CDbl(strs(3).Remove(0, 2)))
                            Me.Height = CInt(CDbl(strs(4).Remove(0, 2)))
                            ' Angle, Exposure, Gamma and Gain rely on VB's implicit conversion
                            ' from string, which uses the current culture, just as CStr does when
                            ' writing.
                            Me.Angle = strs(5).Remove(0, 3)
                            ' Enum fields are parsed as numbers because GetString writes enums
                            ' with CStr, which produces their numeric value.
                            Me.Polarity = CType(CDbl(strs(6).Remove(0, 3)), EdgePolaritySearchMode)
                            Me.Threshold = CInt(CDbl(strs(7).Remove(0, 3)))
                            Me.KernelSize = CInt(CDbl(strs(8).Remove(0, 4)))
                            Me.ProjectionWidth = CInt(CDbl(strs(9).Remove(0, 5)))
                            Me.StepSize = CInt(CDbl(strs(10).Remove(0, 3)))
                            ' Field 11 holds SearchMode and field 12 holds Direction, which
                            ' matches the order in which GetString writes them.
                            Me.SearchMode = CType(CDbl(strs(11).Remove(0, 5)), StraightEdgeSearchMode)
                            Me.Direction = CType(CDbl(strs(12).Remove(0, 3)), RakeDirection)
                            Me.Exposure = strs(13).Remove(0, 3)
                            Me.Gamma = strs(14).Remove(0, 6)
                            Me.Gain = strs(15).Remove(0, 3)
                            ' "1" becomes True and "0" becomes False; any non-zero integer also
                            ' reads as True.
                            Me.ErEN = CBool(CInt(strs(16).Remove(0, 5))) '腐蚀
                            Me.MorphologyEN = CBool(CInt(strs(17).Remove(0, 5)))
                            Me.DefaultEN = CBool(CInt(strs(18).Remove(0, 5)))
                            Return True
                        Else
                            Return False
                        End If
                    Case Else
                        Return False
                End Select
            Else
                Return False
            End If
        End Function
        ''' <summary>
        ''' The text starts with the tool's name, which SetObj needs in field 0.
        ''' </summary>
        Public Function GetString() As String
            ' Writes the same 19 fields in the order SetObj reads them. CInt(True) is −1 in VB, so
            ' Math.Abs turns each switch into 1 or 0, which SetObj converts back with
            ' CBool(CInt(...)).
            Return "寻找直线" & vbTab & "X:" & CStr(Me.X) & vbTab & "Y:" & CStr(Me.Y) & vbTab &
                "宽:" & CStr(Me.Width) & vbTab & "高:" & CStr(Me.Height) & vbTab &
                "角度:" & CStr(Me.Angle) & vbTab & "极性:" & CStr(Me.Polarity) & vbTab &
                "阀值:" & CStr(Me.Threshold) & vbTab & "核大小:" & CStr(Me.KernelSize) & vbTab &
                "投影宽度:" & CStr(Me.ProjectionWidth) & vbTab & "步长:" & CStr(Me.StepSize) & vbTab &
                "搜索模式:" & CStr(Me.SearchMode) & vbTab & "方向:" & CStr(Me.Direction) & vbTab &
                "曝光:" & CStr(Me.Exposure) & vbTab & "Gamma:" & CStr(Me.Gamma) & vbTab &
                "增益:" & CStr(Me.Gain) & vbTab & "腐蚀开关:" & CStr(Math.Abs(CInt(Me.ErEN))) & vbTab &
                "形态开关:" & CStr(Math.Abs(CInt(Me.MorphologyEN))) & vbTab & "默认开关:" & CStr(Math.Abs(CInt(Me.DefaultEN)))
        End Function

    End Structure

End Class
