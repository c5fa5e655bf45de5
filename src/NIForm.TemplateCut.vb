' Cuts a template or a tool region out of the image in the first viewer and stores the vision-tool
' settings for the current camera and product. The ROI shape and the Mode selection decide the
' branch. Modes 1 to 3 copy the ROI pixels into the second viewer, resampling them by hand for a
' rotated rectangle, then fill NI_Pattern, NI_Geometric or NI_Feature and call SaveFile. Modes 4
' to 6 only turn the ROI geometry into NI_EdgeTool, NI_ExtractContour or NI_Clamp settings and
' write them to NI.ini. Lod is False while a branch works and True afterwards, and Finally clears
' the first viewer's ROI and re-enables the form on every path.
Imports NationalInstruments
Imports NationalInstruments.Vision
Imports NationalInstruments.Vision.Analysis
Imports NationalInstruments.Vision.WindowsForms
Imports NationalInstruments.Vision.Acquisition.Imaqdx
Imports PLCAP.NiCamera
Imports System.IO

Partial Public Class NIForm
    Inherits PLCForm

#Region "抠图"
    ''' <summary>
    ''' Runs only when the first viewer holds at least one ROI, and only Roi(0) decides the branch;
    ''' the whole collection is still passed to Algorithms.Extract for plain rectangles. With no
    ''' ROI, only the cleanup in Finally runs.
    ''' </summary>
    Private Sub GetTemplete()
        Dim Point_Src As PointContour, P1 As PointContour
        Point_Src = New PointContour
        P1 = New PointContour
        Dim LineROI As LineContour
        LineROI = New LineContour
        Dim RectangleROI As RotatedRectangleContour
        RectangleROI = New RotatedRectangleContour
        Dim CurveOptions As CurveOptions
        CurveOptions = New CurveOptions
        Dim ImageDst As VisionImage
        ImageDst = New VisionImage
        ' CImage carries pixels both ways: out of the rotated copy as a byte array, and back into
        ' the second viewer after resampling.
        Dim CImage As PixelValue2D, ImageValue_Dst As Byte(,), ImageValue_Src As Byte(,)
        Dim Re_Point As BaseStructure.XYPosition

        ' i and j are Doubles, so the pixel loops step by whole units but are bounded by the ROI's
        ' fractional Width and Height.
        Dim i As Double, j As Double, disantce As Double
        Dim A2 As Double, A3 As Double
        Dim Point_Dst As BaseStructure.XYPosition
        Re_Point = New BaseStructure.XYPosition
        Try
            If AxCWIMAQViewer1.Roi.Count > 0 Then
                ' Select Case True takes the first case that is true, so the shape-and-mode cases
                ' must stay above the Mode 0 prompt and Case Else.
                Select Case True
                    ' Modes 1 to 3 accept an axis-aligned or a rotated rectangle and build a
                    ' template image in the second viewer; they differ in which parameter object
                    ' they fill and how they save.
                    Case (TypeOf AxCWIMAQViewer1.Roi(0).Shape Is RectangleContour Or TypeOf AxCWIMAQViewer1.Roi(0).Shape Is RotatedRectangleContour) And Mode.SelectedIndex = 1
                        ' Finally also sets Lod back to True, so an exception cannot leave it
                        ' False.
                        Lod = False
                        Select Case True
                            Case TypeOf AxCWIMAQViewer1.Roi(0).Shape Is RectangleContour
                                ' A plain rectangle needs no resampling: the library extracts the
                                ' ROI region from viewer 1's image into viewer 2's image.
                                Algorithms.Extract(AxCWIMAQViewer1.Image, AxCWIMAQViewer2.Image, AxCWIMAQViewer1.Roi)
                            Case TypeOf AxCWIMAQViewer1.Roi(0).Shape Is RotatedRectangleContour
                                RectangleROI = AxCWIMAQViewer1.Roi(0).Shape
                                ' The live image is copied into ImageDst so that the rotations
                                ' below do not change what viewer 1 shows.
                                Algorithms.Copy(AxCWIMAQViewer1.Image, ImageDst)
                                ' The 90-degree turn here, the mirrored source and destination
                                ' indexes below and the -90 turn on the result belong together, so
                                ' all of them must change at once.
                                Vision_Assistant.Image_Processing.Rotate(ImageDst, 90, False, InterpolationMethod.Bilinear)
                                ' Only the U8 view of the rotated copy is read, as a 2-D byte
                                ' array.
                                CImage = ImageDst.ImageToArray
                                ImageValue_Src = CImage.U8
                                ' The buffer is sized from the rounded ROI size: a 120.4 × 80.6
                                ' ROI gives upper bounds 119 and 80, that is 120 × 81 bytes.
                                ReDim ImageValue_Dst(Math.Round(RectangleROI.Width) - 1, Math.Round(RectangleROI.Height) - 1)
                                ' Each destination pixel (i, j) is mapped back to one source pixel
                                ' by rotating its offset from the rectangle's centre through the
                                ' ROI angle, nearest pixel only, with no interpolation.
                                For j = 0 To RectangleROI.Height - 1
                                    For i = 0 To RectangleROI.Width - 1
                                        ' Offsets are taken from the centre: in a 100 × 40 ROI,
                                        ' pixel (0, 0) gives (-50, -20) and pixel (50, 20) gives
                                        ' (0, 0).
                                        Point_Dst.X = -RectangleROI.Width / 2 + i
                                        Point_Dst.Y = -RectangleROI.Height / 2 + j
                                        ' A2 is the offset's distance from the centre; (-50, -20)
                                        ' gives about 53.85.
                                        A2 = Math.Sqrt(Point_Dst.X ^ 2 + Point_Dst.Y ^ 2)
                                        ' The exact centre has no direction, so Angle is skipped
                                        ' and the point maps onto the ROI centre.
                                        If A2 > 0 Then
                                            A3 = Angle(Point_Dst, A2)
                                            ' An angle above π is brought down by one full turn
                                            ' before the ROI rotation is added.
                                            If A3 > Math.PI Then
                                                A3 -= 2 * Math.PI
                                            End If
                                            ' RectangleROI.Angle is in degrees and is converted to
                                            ' radians here (30 becomes about 0.5236) and
                                            ' subtracted from the offset's direction. The added 2π
                                            ' is a whole turn and does not change the Cos and Sin
                                            ' below.
                                            disantce = A3 + (2 * Math.PI - RectangleROI.Angle / (180 / Math.PI))
                                            ' Converting back from polar form gives the rotated
                                            ' offset: with A2 = 10, a direction of 0 and Angle =
                                            ' 90, disantce is 3π/2 and the result is about (0,
                                            ' -10).
                                            Re_Point.X = A2 * Math.Cos(disantce)
                                            Re_Point.Y = A2 * Math.Sin(disantce)
                                        Else
                                            Re_Point.X = 0
                                            Re_Point.Y = 0
                                        End If
                                        ' Adding the ROI centre and rounding picks the nearest
                                        ' source pixel: offset (0, -10) with centre (320.4, 240.7)
                                        ' selects (320, 231).
                                        P1.X = Math.Round(Re_Point.X + RectangleROI.Center.X)
                                        P1.Y = Math.Round(Re_Point.Y + RectangleROI.Center.Y)

                                        Point_Src.X = i
                                        Point_Src.Y = j
                                        ' Points outside the CCD_Width × CCD_Height frame are not
                                        ' read, which keeps the mirrored index CCD_Width - P1.X -
                                        ' 1 between 0 and CCD_Width - 1; P1.X = 0 reads index
                                        ' CCD_Width - 1.
                                        If (P1.X >= 0 And P1.X < NiCamera.CCD_Width) And (P1.Y >= 0 And P1.Y < NiCamera.CCD_Height) Then
                                            ' The destination column is mirrored as well (i = 0 is
                                            ' written at Width - 1), to match the mirrored source
                                            ' read.
                                            ImageValue_Dst(RectangleROI.Width - 1 - Point_Src.X, Point_Src.Y) = ImageValue_Src(NiCamera.CCD_Width - P1.X - 1, P1.Y)
                                        Else
                                            ' Parts of a rotated ROI that fall outside the camera
                                            ' frame become 0.
                                            ImageValue_Dst(RectangleROI.Width - 1 - Point_Src.X, Point_Src.Y) = 0
                                        End If
                                    Next
                                Next
                                ' The filled array replaces the second viewer's image, and the -90
                                ' turn reverses the +90 turn that was applied to the source copy.
                                CImage = New PixelValue2D(ImageValue_Dst)
                                AxCWIMAQViewer2.Image.ArrayToImage(CImage)
                                Vision_Assistant.Image_Processing.Rotate(AxCWIMAQViewer2.Image, -90, False, InterpolationMethod.Bilinear)

                        End Select
                        ' The ROI is cleared before the save message appears, and Finally clears
                        ' it again.
                        AxCWIMAQViewer1.Roi.Clear()

                        ' Templates go into a 模板 folder under the app data path, named by the
                        ' current product value converted to an integer. MkDir runs only when the
                        ' folder is missing.
                        If Not Directory.Exists(PLC.AppDataPath & CInt(PLC.DT(PLC.Product1.Addr).S) & "\模板") Then
                            MkDir(PLC.AppDataPath & CInt(PLC.DT(PLC.Product1.Addr).S) & "\模板")
                        End If
                        ' Every pattern setting is reset to fixed values, with the search window
                        ' covering the whole CCD_Width × CCD_Height frame from (0, 0), so nothing
                        ' carries over from an earlier template.
                        NI_Pattern.X_Offset = 0
                        NI_Pattern.Y_Offset = 0
                        NI_Pattern.SearchNum = 1
                        NI_Pattern.RotationAngleRange = 0
                        NI_Pattern.SubPixelAccuracy = True
                        NI_Pattern.DefaultEN = True
                        NI_Pattern.ErEN = False
                        NI_Pattern.MorphologyEN = False
                        NI_Pattern.Search_Top = 0
                        NI_Pattern.Search_Left = 0
                        NI_Pattern.Search_Width = NiCamera.CCD_Width
                        NI_Pattern.Search_High = NiCamera.CCD_Height

                        ' The current exposure, gamma and gain are recorded with the template
                        ' settings.
                        NI_Pattern.Exposure = NiCamera.Exposure
                        NI_Pattern.Gamma = NiCamera.Gamma
                        NI_Pattern.Gain = NiCamera.Gain

                        ' Contrast index 0 lowers MinScore to 50 with Level 0; any other selection
                        ' uses 80 with Level 2.
                        If Contrast.SelectedIndex = 0 Then
                            NI_Pattern.MinScore = 50
                            NI_Pattern.Level = 0
                        Else
                            NI_Pattern.MinScore = 80
                            NI_Pattern.Level = 2
                        End If

                        ' A new MessgForm is created on each cut, with English text or, for any
                        ' other system language, Chinese text.
                        MessgForm = New MessgForm
                        Select Case Language.SysLanguage
                            Case Language.LanguageEnum.英文 : MessgForm.str = "Saving,Please wait"
                            Case Else : MessgForm.str = "正在保存模板,请稍等..."
                        End Select

                        ' Refresh paints the message at once, because SaveFile runs on the same
                        ' thread and would otherwise delay the paint until it returns.
                        MessgForm.Show()
                        MessgForm.Refresh()
                        ' The pattern branch is the only one that passes True to SaveFile, and it
                        ' writes nothing to NI.ini itself.
                        SaveFile(True)

                        Lod = True
                    ' Mode 2 does the same cut as mode 1, but it fills NI_Geometric, writes it to
                    ' NI.ini and marks the template centre before saving.
                    Case (TypeOf AxCWIMAQViewer1.Roi(0).Shape Is RectangleContour Or TypeOf AxCWIMAQViewer1.Roi(0).Shape Is RotatedRectangleContour) And Mode.SelectedIndex = 2
                        Lod = False
                        Select Case True
                            Case TypeOf AxCWIMAQViewer1.Roi(0).Shape Is RectangleContour
                                Algorithms.Extract(AxCWIMAQViewer1.Image, AxCWIMAQViewer2.Image, AxCWIMAQViewer1.Roi)
                            ' This is the same hand resampling as in mode 1; a change to the
                            ' rotation math must be made in all three copies.
                            Case TypeOf AxCWIMAQViewer1.Roi(0).Shape Is RotatedRectangleContour
                                RectangleROI = AxCWIMAQViewer1.Roi(0).Shape
                                Algorithms.Copy(AxCWIMAQViewer1.Image, ImageDst)
                                Vision_Assistant.Image_Processing.Rotate(ImageDst, 90, False, InterpolationMethod.Bilinear)
                                CImage = ImageDst.ImageToArray
                                ImageValue_Src = CImage.U8
                                ReDim ImageValue_Dst(Math.Round(RectangleROI.Width) - 1, Math.Round(RectangleROI.Height) - 1)
                                For j = 0 To RectangleROI.Height - 1
                                    For i = 0 To RectangleROI.Width - 1
                                        Point_Dst.X = -RectangleROI.Width / 2 + i
                                        Point_Dst.Y = -RectangleROI.Height / 2 + j
                                        A2 = Math.Sqrt(Point_Dst.X ^ 2 + Point_Dst.Y ^ 2)
                                        If A2 > 0 Then
                                            A3 = Angle(Point_Dst, A2)
                                            If A3 > Math.PI Then
                                                A3 -= 2 * Math.PI
                                            End If
                                            disantce = A3 + (2 * Math.PI - RectangleROI.Angle / (180 / Math.PI))
                                            Re_Point.X = A2 * Math.Cos(disantce)
                                            Re_Point.Y = A2 * Math.Sin(disantce)
                                        Else
                                            Re_Point.X = 0
                                            Re_Point.Y = 0
                                        End If
                                        P1.X = Math.Round(Re_Point.X + RectangleROI.Center.X)
                                        P1.Y = Math.Round(Re_Point.Y + RectangleROI.Center.Y)

                                        Point_Src.X = i
                                        Point_Src.Y = j
                                        If (P1.X >= 0 And P1.X < NiCamera.CCD_Width) And (P1.Y >= 0 And P1.Y < NiCamera.CCD_Height) Then
                                            ImageValue_Dst(RectangleROI.Width - 1 - Point_Src.X, Point_Src.Y) = ImageValue_Src(NiCamera.CCD_Width - P1.X - 1, P1.Y)
                                        Else
                                            ImageValue_Dst(RectangleROI.Width - 1 - Point_Src.X, Point_Src.Y) = 0
                                        End If
                                    Next
                                Next
                                CImage = New PixelValue2D(ImageValue_Dst)
                                AxCWIMAQViewer2.Image.ArrayToImage(CImage)
                                Vision_Assistant.Image_Processing.Rotate(AxCWIMAQViewer2.Image, -90, False, InterpolationMethod.Bilinear)
                        End Select


                        AxCWIMAQViewer1.Roi.Clear()

                        If Not Directory.Exists(PLC.AppDataPath & CInt(PLC.DT(PLC.Product1.Addr).S) & "\模板") Then
                            MkDir(PLC.AppDataPath & CInt(PLC.DT(PLC.Product1.Addr).S) & "\模板")
                        End If

                        ' The geometric settings are reset to fixed values (score 80, threshold
                        ' 75, minimum length 25, size 3) with a full-frame search window.
                        NI_Geometric.X_Offset = 0
                        NI_Geometric.Y_Offset = 0

                        NI_Geometric.MinScore = 80
                        NI_Geometric.SearchNum = 1
                        NI_Geometric.RotationAngleRange = 0
                        NI_Geometric.ScaleRange = 0
                        NI_Geometric.SubPixelAccuracy = True
                        NI_Geometric.Threshold = 75
                        NI_Geometric.MinLength = 25
                        NI_Geometric.Size = 3
                        NI_Geometric.Contrast = NiCamera.Geometric_Contrast.原始
                        NI_Geometric.Strategy = NiCamera.Geometric_Strategy.保守
                        NI_Geometric.DefaultEN = True
                        NI_Geometric.ErEN = False
                        NI_Geometric.MorphologyEN = False
                        NI_Geometric.Search_Top = 0
                        NI_Geometric.Search_Left = 0
                        NI_Geometric.Search_Width = NiCamera.CCD_Width
                        NI_Geometric.Search_High = NiCamera.CCD_Height

                        NI_Geometric.Exposure = NiCamera.Exposure
                        NI_Geometric.Gamma = NiCamera.Gamma
                        NI_Geometric.Gain = NiCamera.Gain
                        ' NI_GetStr serializes the settings, which are stored under section 相机
                        ' plus the camera number, key Num, in NI.ini inside the product folder.
                        SetINI("相机" & NiCamera.CameraNum, Num, NI_GetStr(NI_Geometric), PLC.AppDataPath & CInt(PLC.DT(PLC.Product1.Addr).S) & "\NI.ini")
                        ' A point ROI marks the template's centre. CInt rounds halves to even, so
                        ' a width of 101 gives CInt(50.5) = 50 and X = 49, the same as a width of
                        ' 100.
                        Point_Src.X = CInt(AxCWIMAQViewer2.Image.Width / 2) - 1
                        Point_Src.Y = CInt(AxCWIMAQViewer2.Image.Height / 2) - 1
                        ' Old ROIs in the second viewer are removed first, so only the new centre
                        ' point remains.
                        AxCWIMAQViewer2.Roi.Clear()
                        AxCWIMAQViewer2.Roi.Add(Point_Src)
                        AxCWIMAQViewer1.Roi.Clear()


                        MessgForm = New MessgForm
                        Select Case Language.SysLanguage
                            Case Language.LanguageEnum.英文 : MessgForm.str = "Saving,Please wait"
                            Case Else : MessgForm.str = "正在保存模板,请稍等..."
                        End Select

                        MessgForm.Show()
                        MessgForm.Refresh()
                        ' Geometric and feature templates are saved with False, unlike mode 1.
                        SaveFile(False)
                        Lod = True
                    ' Mode 3 repeats the mode 2 sequence with NI_Feature. It sets no Contrast or
                    ' Strategy and uses Size 15 instead of 3.
                    Case (TypeOf AxCWIMAQViewer1.Roi(0).Shape Is RectangleContour Or TypeOf AxCWIMAQViewer1.Roi(0).Shape Is RotatedRectangleContour) And Mode.SelectedIndex = 3
                        Lod = False
                        Select Case True
                            Case TypeOf AxCWIMAQViewer1.Roi(0).Shape Is RectangleContour
                                Algorithms.Extract(AxCWIMAQViewer1.Image, AxCWIMAQViewer2.Image, AxCWIMAQViewer1.Roi)
                            Case TypeOf AxCWIMAQViewer1.Roi(0).Shape Is RotatedRectangleContour
                                RectangleROI = AxCWIMAQViewer1.Roi(0).Shape
                                Algorithms.Copy(AxCWIMAQViewer1.Image, ImageDst)
                                Vision_Assistant.Image_Processing.Rotate(ImageDst, 90, False, InterpolationMethod.Bilinear)
                                CImage = ImageDst.ImageToArray
                                ImageValue_Src = CImage.U8
                                ReDim ImageValue_Dst(Math.Round(RectangleROI.Width) - 1, Math.Round(RectangleROI.Height) - 1)
                                For j = 0 To RectangleROI.Height - 1
                                    For i = 0 To RectangleROI.Width - 1
                                        Point_Dst.X = -RectangleROI.Width / 2 + i
                                        Point_Dst.Y = -RectangleROI.Height / 2 + j
                                        A2 = Math.Sqrt(Point_Dst.X ^ 2 + Point_Dst.Y ^ 2)
                                        If A2 > 0 Then
                                            A3 = Angle(Point_Dst, A2)
                                            If A3 > Math.PI Then
                                                A3 -= 2 * Math.PI
                                            End If
                                            disantce = A3 + (2 * Math.PI - RectangleROI.Angle / (180 / Math.PI))
                                            Re_Point.X = A2 * Math.Cos(disantce)
                                            Re_Point.Y = A2 * Math.Sin(disantce)
                                        Else
                                            Re_Point.X = 0
                                            Re_Point.Y = 0
                                        End If
                                        P1.X = Math.Round(Re_Point.X + RectangleROI.Center.X)
                                        P1.Y = Math.Round(Re_Point.Y + RectangleROI.Center.Y)
                                        Point_Src.X = i
                                        Point_Src.Y = j
                                        If (P1.X >= 0 And P1.X < NiCamera.CCD_Width) And (P1.Y >= 0 And P1.Y < NiCamera.CCD_Height) Then
                                            ImageValue_Dst(RectangleROI.Width - 1 - Point_Src.X, Point_Src.Y) = ImageValue_Src(NiCamera.CCD_Width - P1.X - 1, P1.Y)
                                        Else
                                            ImageValue_Dst(RectangleROI.Width - 1 - Point_Src.X, Point_Src.Y) = 0
                                        End If
                                    Next
                                Next
                                CImage = New PixelValue2D(ImageValue_Dst)
                                AxCWIMAQViewer2.Image.ArrayToImage(CImage)
                                Vision_Assistant.Image_Processing.Rotate(AxCWIMAQViewer2.Image, -90, False, InterpolationMethod.Bilinear)
                        End Select
                        AxCWIMAQViewer1.Roi.Clear()

                        If Not Directory.Exists(PLC.AppDataPath & CInt(PLC.DT(PLC.Product1.Addr).S) & "\模板") Then
                            MkDir(PLC.AppDataPath & CInt(PLC.DT(PLC.Product1.Addr).S) & "\模板")
                        End If
                        NI_Feature.X_Offset = 0
                        NI_Feature.Y_Offset = 0

                        NI_Feature.MinScore = 80
                        NI_Feature.SearchNum = 1
                        NI_Feature.RotationAngleRange = 0
                        NI_Feature.ScaleRange = 0
                        NI_Feature.SubPixelAccuracy = True
                        NI_Feature.Threshold = 75
                        NI_Feature.MinLength = 25
                        NI_Feature.Size = 15

                        NI_Feature.DefaultEN = True
                        NI_Feature.ErEN = False
                        NI_Feature.MorphologyEN = False
                        NI_Feature.Search_Top = 0
                        NI_Feature.Search_Left = 0
                        NI_Feature.Search_Width = NiCamera.CCD_Width
                        NI_Feature.Search_High = NiCamera.CCD_Height
                        NI_Feature.Exposure = NiCamera.Exposure
                        NI_Feature.Gamma = NiCamera.Gamma
                        NI_Feature.Gain = NiCamera.Gain
                        ' Modes 2 to 6 all write to the same camera and Num key, so each cut
                        ' replaces whatever tool settings were stored there before.
                        SetINI("相机" & NiCamera.CameraNum, Num, NI_GetStr(NI_Feature), PLC.AppDataPath & CInt(PLC.DT(PLC.Product1.Addr).S) & "\NI.ini")
                        Point_Src.X = CInt(AxCWIMAQViewer2.Image.Width / 2) - 1
                        Point_Src.Y = CInt(AxCWIMAQViewer2.Image.Height / 2) - 1
                        AxCWIMAQViewer2.Roi.Clear()
                        AxCWIMAQViewer2.Roi.Add(Point_Src)
                        AxCWIMAQViewer1.Roi.Clear()

                        MessgForm = New MessgForm
                        Select Case Language.SysLanguage
                            Case Language.LanguageEnum.英文 : MessgForm.str = "Saving,Please wait"
                            Case Else : MessgForm.str = "正在保存模板,请稍等..."
                        End Select

                        MessgForm.Show()
                        MessgForm.Refresh()
                        SaveFile(False)
                        Lod = True
                    ' Mode 4 accepts only a line ROI and cuts no image; the line's end points
                    ' become the edge tool's start and end.
                    Case TypeOf AxCWIMAQViewer1.Roi(0).Shape Is LineContour And Mode.SelectedIndex = 4
                        Lod = False
                        LineROI = AxCWIMAQViewer1.Roi(0).Shape
                        ' CInt rounds to the nearest whole number with ties to even, so 12.5 is
                        ' stored as 12 and 13.5 as 14.
                        NI_EdgeTool.X_Start = CInt(LineROI.Start.X)
                        NI_EdgeTool.Y_Start = CInt(LineROI.Start.Y)
                        NI_EdgeTool.X_End = CInt(LineROI.End.X)
                        NI_EdgeTool.Y_End = CInt(LineROI.End.Y)
                        NI_EdgeTool.MinimumThreshold = 10
                        NI_EdgeTool.ProcessType = EdgeProcess.First
                        NI_EdgeTool.DefaultEN = True
                        NI_EdgeTool.ErEN = False
                        NI_EdgeTool.MorphologyEN = False

                        NI_EdgeTool.Exposure = NiCamera.Exposure
                        NI_EdgeTool.Gamma = NiCamera.Gamma
                        NI_EdgeTool.Gain = NiCamera.Gain
                        ' Modes 4 to 6 write straight to NI.ini; they show no message and do not
                        ' call SaveFile.
                        SetINI("相机" & NiCamera.CameraNum, Num, NI_GetStr(NI_EdgeTool), PLC.AppDataPath & CInt(PLC.DT(PLC.Product1.Addr).S) & "\NI.ini")
                        AxCWIMAQViewer1.Roi.Clear()
                        Lod = True
                    ' Modes 5 and 6 accept only a rotated rectangle; a plain rectangle with either
                    ' mode falls through to the mismatch prompt.
                    Case TypeOf AxCWIMAQViewer1.Roi(0).Shape Is RotatedRectangleContour And Mode.SelectedIndex = 5
                        Lod = False
                        RectangleROI = AxCWIMAQViewer1.Roi(0).Shape
                        ' Centre, width and height are rounded to whole pixels, while the angle
                        ' keeps its fractional degrees.
                        NI_ExtractContour.X = CInt(RectangleROI.Center.X)
                        NI_ExtractContour.Y = CInt(RectangleROI.Center.Y)
                        NI_ExtractContour.Width = CInt(RectangleROI.Width)
                        NI_ExtractContour.Height = CInt(RectangleROI.Height)
                        NI_ExtractContour.Angle = RectangleROI.Angle
                        NI_ExtractContour.Threshold = 75
                        NI_ExtractContour.MinLength = 25
                        NI_ExtractContour.Size = 15
                        NI_ExtractContour.Selection = ExtractContourSelection.Longest
                        NI_ExtractContour.Direction = ExtractContourDirection.RectLeftRight
                        NI_ExtractContour.DefaultEN = True
                        NI_ExtractContour.ErEN = False
                        NI_ExtractContour.MorphologyEN = False

                        NI_ExtractContour.Exposure = NiCamera.Exposure
                        NI_ExtractContour.Gamma = NiCamera.Gamma
                        NI_ExtractContour.Gain = NiCamera.Gain
                        SetINI("相机" & NiCamera.CameraNum, Num, NI_GetStr(NI_ExtractContour), PLC.AppDataPath & CInt(PLC.DT(PLC.Product1.Addr).S) & "\NI.ini")
                        AxCWIMAQViewer1.Roi.Clear()
                        Lod = True
                    ' Mode 6 stores the same rectangle geometry in NI_Clamp, with KernelSize 25
                    ' where mode 5 sets MinLength.
                    Case TypeOf AxCWIMAQViewer1.Roi(0).Shape Is RotatedRectangleContour And Mode.SelectedIndex = 6
                        Lod = False
                        RectangleROI = AxCWIMAQViewer1.Roi(0).Shape
                        NI_Clamp.X = CInt(RectangleROI.Center.X)
                        NI_Clamp.Y = CInt(RectangleROI.Center.Y)
                        NI_Clamp.Width = CInt(RectangleROI.Width)
                        NI_Clamp.Height = CInt(RectangleROI.Height)
                        NI_Clamp.Angle = RectangleROI.Angle
                        NI_Clamp.Threshold = 75
                        NI_Clamp.KernelSize = 25
                        NI_Clamp.Size = 15
                        NI_Clamp.Selection = ClampType.垂直外径
                        NI_Clamp.DefaultEN = True
                        NI_Clamp.ErEN = False
                        NI_Clamp.MorphologyEN = False

                        NI_Clamp.Exposure = NiCamera.Exposure
                        NI_Clamp.Gamma = NiCamera.Gamma
                        NI_Clamp.Gain = NiCamera.Gain

                        SetINI("相机" & NiCamera.CameraNum, Num, NI_GetStr(NI_Clamp), PLC.AppDataPath & CInt(PLC.DT(PLC.Product1.Addr).S) & "\NI.ini")
                        AxCWIMAQViewer1.Roi.Clear()
                        Lod = True

                    ' Reached when Mode index 0 is selected while an ROI exists; it only prompts
                    ' and saves nothing.
                    Case Mode.SelectedIndex = 0
                        Select Case Language.SysLanguage
                            Case Language.LanguageEnum.英文 : MsgBox("Please select the ROI area before extraction.", , "Prompt")
                            Case Else : MsgBox("抠模板请先选择ROI区域", , "提示")
                        End Select

                    ' Any other pairing ends here with no changes, for example a line with modes 1
                    ' to 3, 5 or 6, or a rectangle with mode 4.
                    Case Else
                        Select Case Language.SysLanguage
                            Case Language.LanguageEnum.英文 : MsgBox("ROI area and template type do not match.", , "Prompt")
                            Case Else : MsgBox("ROI区域与模板类型不符合", , "提示")
                        End Select
                End Select
            End If
            ' Exit Sub inside Try still runs the Finally block.
            Exit Sub
        Catch ex As Exception
            ' On any error, the entry for this camera and Num in NI.ini is overwritten with an
            ' empty string, so that slot holds no settings after a failed cut.
            SetINI("相机" & NiCamera.CameraNum, Num, "", PLC.AppDataPath & CInt(PLC.DT(PLC.Product1.Addr).S) & "\NI.ini")
            MessageBox.Show(ex.ToString)
        Finally

            ' Cleanup runs on every path, including when no ROI was drawn.
            AxCWIMAQViewer1.Roi.Clear()
            Point_Src = Nothing
            P1 = Nothing
            LineROI = Nothing
            RectangleROI = Nothing
            ' ImageDst is created at the top of the method, so it is disposed here even by
            ' branches that never used it.
            ImageDst.Dispose()
            ImageValue_Dst = Nothing
            ImageValue_Src = Nothing
            CImage = Nothing
            ' The form is re-enabled here whatever the outcome.
            Me.Enabled = True
            Lod = True
        End Try
    End Sub
#End Region

End Class
