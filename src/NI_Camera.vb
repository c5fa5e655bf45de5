' Teaches a vision template from the image in AxCWIMAQViewer2 and defines two result holders.
' SaveFile copies that image and then, by SelectedIndex, builds a Halcon scaled shape model, an NI
' pattern-matching template, or an edge-based or feature-based geometric template. It writes the
' files to AppDataPath\<product>\<camera number>\, stores settings in NI.ini, and sets
' FillImageTemplate(Num). XY_Score holds one match result, and its FindOptimal picks the
' best-scoring entry from a list.
Imports System.Math

Imports Kintai.Logging.NLog
Imports NationalInstruments.Vision.Acquisition.Imaqdx
Imports NationalInstruments.Vision.Analysis
Imports NationalInstruments.Vision

Imports NationalInstruments.Vision.WindowsForms
Imports System.Runtime.InteropServices
Imports System.Collections.ObjectModel
Imports Halcon6DPos
Imports HalconDotNet

Partial Public Class NIForm
    Inherits PLCForm

    ''' <summary>
    ''' Opens &lt;Num&gt;.bmp in Paint. SaveFile's Halcon branch writes that file, while its other
    ''' branches write .vis files instead.
    ''' </summary>
    Private Sub 编辑_Click(sender As Object, e As EventArgs) Handles 编辑.Click
        ' The doubled quotes wrap the whole path in quotation marks, so a path with spaces reaches
        ' Paint as one argument.
        Process.Start("Paint.exe", """" & AppDataPath & "\" & CStr(DT(Product1.Addr).S) & "\" & NiCamera.CameraNum & "\" & Num & ".bmp" & """")
    End Sub

    ''' <summary>
    ''' When init is True, the NI branch learns with zero origin offsets, centres the ROI point and
    ''' forces the optimal pyramid level; otherwise the stored X/Y offsets and the current level are
    ''' kept.
    ''' </summary>
    Private Sub SaveFile(Optional init As Boolean = False)
        ' Disabling the form blocks further clicks while learning runs; the Finally block
        ' re-enables it even when an exception occurs.
        Me.Enabled = False
        Dim Snapshot As New NationalInstruments.Vision.VisionImage
        Try
            ' The learn calls work on this copy, which is then written to disk, so the displayed
            ' image is not altered.
            Algorithms.Copy(Me.AxCWIMAQViewer2.Image, Snapshot)
            ' CreateDirectory also creates missing parent folders and does nothing if the folder
            ' already exists.
            IO.Directory.CreateDirectory(AppDataPath & "\" & CStr(DT(Product1.Addr).S) & "\" & NiCamera.CameraNum)
            Select Case SelectedIndex
                Case 1
                    Dim point1 As New NationalInstruments.Vision.PointContour
                    Dim patternInfo As PatternMatchTemplateInfo
                    Dim rotationAngleRange As New RotationAngleRange With {.Lower = 0, .Upper = 360}
                    ' Index 0 selects the Halcon shape model. Any other index is passed unchanged
                    ' as the third argument of LearnPattern2 and GetPatternMatchTemplateInfo.
                    If Contrast.SelectedIndex = 0 Then
                        ' The Halcon path pins N6 to 0–10. LevelLimit records that maximum, and
                        ' Level takes N6's current value as the model's level count.
                        N6.Maximum = 10
                        N6.Minimum = 0
                        NI_Pattern.LevelLimit = N6.Maximum
                        NI_Pattern.Level = N6.Value
                        Dim pattern As New HObject
                        Dim pm_result As New HTuple
                        pattern = NiCamera.NI_Pattern.NiImage2HObject(Snapshot)
                        ' The angle range is symmetric: it starts at -R and spans 2R, both in
                        ' radians. For example, R = 30 gives a start of -0.5236 and an extent of
                        ' 1.0472. Scale may vary from 0.8 to 1.2.
                        HOperatorSet.CreateScaledShapeModel(pattern, NI_Pattern.Level, CType(-NI_Pattern.RotationAngleRange, HTuple).TupleRad(), CType(NI_Pattern.RotationAngleRange * 2, HTuple).TupleRad(), "auto", 0.8, 1.2, "auto", "auto", "use_polarity", "auto", "auto", pm_result)
                        ' Halcon takes the origin as row then column, so Y_Offset comes first.
                        HOperatorSet.SetShapeModelOrigin(pm_result, NI_Pattern.Y_Offset, NI_Pattern.X_Offset)
                        NiCamera.NI_Pattern.WriteModel(pm_result, AppDataPath & "\" & CStr(DT(Product1.Addr).S) & "\" & NiCamera.CameraNum & "\" & Num & ".shm")
                        ' The model handle is cleared once WriteModel has saved it, so each save
                        ' frees the handle it created.
                        HOperatorSet.ClearShapeModel(pm_result)
                        If Not IsNothing(pattern) Then
                            pattern.Dispose()
                        End If
                        ' Both branches store the parameter string under section 相机<camera
                        ' number>, key Num, in the product's NI.ini.
                        SetINI("相机" & NiCamera.CameraNum, Num, NiCamera.NI_GetStr(NI_Pattern), AppDataPath & "\" & CStr(DT(Product1.Addr).S) & "\NI.ini")
                        Snapshot.WriteFile(AppDataPath & "\" & CStr(DT(Product1.Addr).S) & "\" & NiCamera.CameraNum & "\" & Num & ".bmp")
                    Else
                        Dim learnSetupOptions As New Collection(Of PMLearnAdvancedSetupDataOption)
                        If init Then
                            learnSetupOptions.Add(New PMLearnAdvancedSetupDataOption(LearnSetupOption.PyramidLevel, 0))  '金字塔层级
                            learnSetupOptions.Add(New PMLearnAdvancedSetupDataOption(LearnSetupOption.PixelXOffset, 0))  '原点偏移量X
                            learnSetupOptions.Add(New PMLearnAdvancedSetupDataOption(LearnSetupOption.PixelYOffset, 0))  '原点偏移量Y
                            ' This puts the point one pixel up and left of centre. For width 640,
                            ' CInt(320) - 1 = 319. CInt rounds halves to even, so width 641 gives
                            ' CInt(320.5) = 320, then 319.
                            point1.X = CInt(AxCWIMAQViewer2.Image.Width / 2) - 1
                            point1.Y = CInt(AxCWIMAQViewer2.Image.Height / 2) - 1
                            Me.AxCWIMAQViewer2.Roi.Clear()
                            Me.AxCWIMAQViewer2.Roi.Add(point1)
                            Me.AxCWIMAQViewer1.Roi.Clear()
                        Else
                            learnSetupOptions.Add(New PMLearnAdvancedSetupDataOption(LearnSetupOption.PyramidLevel, 0))  '金字塔层级
                            learnSetupOptions.Add(New PMLearnAdvancedSetupDataOption(LearnSetupOption.PixelXOffset, NI_Pattern.X_Offset))  '原点偏移量X
                            learnSetupOptions.Add(New PMLearnAdvancedSetupDataOption(LearnSetupOption.PixelYOffset, NI_Pattern.Y_Offset))  '原点偏移量Y
                            ' The point is the centre plus the stored offsets. For example, width
                            ' 640 and X_Offset 15 give 335, consistent with the PixelXOffset
                            ' passed above.
                            point1.X = CInt(AxCWIMAQViewer2.Image.Width / 2) + NI_Pattern.X_Offset
                            point1.Y = CInt(AxCWIMAQViewer2.Image.Height / 2) + NI_Pattern.Y_Offset
                            Me.AxCWIMAQViewer2.Roi.Clear()
                            Me.AxCWIMAQViewer2.Roi.Add(point1)
                            Me.AxCWIMAQViewer1.Roi.Clear()
                        End If

                        ' A Nothing mask means the whole Snapshot is learned, with rotation
                        ' allowed over the full 0–360 range.
                        Algorithms.LearnPattern2(Snapshot, Nothing, Contrast.SelectedIndex, rotationAngleRange, learnSetupOptions)
                        patternInfo = Algorithms.GetPatternMatchTemplateInfo(Snapshot, Nothing, Contrast.SelectedIndex)

                        ' This is read before N6's range changes, because changing the range may
                        ' alter N6.Value.
                        Dim levelUnset As Boolean = (N6.Value = -1)
                        N6.Minimum = patternInfo.PyramidMatchInfo.MaxPyramidLevelToStoreData
                        N6.Maximum = patternInfo.PyramidMatchInfo.MaxPyramidLevel
                        ' On a first teach, or when no level is set, the optimal pyramid level
                        ' replaces both N6 and Level; otherwise the chosen level is kept.
                        If init Or levelUnset Then
                            N6.Value = patternInfo.PyramidMatchInfo.OptimalPyramidLevel
                            NI_Pattern.Level = patternInfo.PyramidMatchInfo.OptimalPyramidLevel
                        End If

                        ' Saved after Level may have been updated, so NI.ini gets the final level.
                        SetINI("相机" & NiCamera.CameraNum, Num, NiCamera.NI_GetStr(NI_Pattern), AppDataPath & "\" & CStr(DT(Product1.Addr).S) & "\NI.ini")
                        ' The .vis format keeps the learned template data together with the image.
                        Snapshot.WriteVisionFile(AppDataPath & "\" & CStr(DT(Product1.Addr).S) & "\" & NiCamera.CameraNum & "\" & Num & ".vis")

                        learnSetupOptions = Nothing
                    End If
                    patternInfo = Nothing
                    point1 = Nothing
                    rotationAngleRange = Nothing
                    ' Each of cases 1–3 sets this flag after writing its files. A SelectedIndex
                    ' outside 1–3 writes nothing and leaves the flag unchanged.
                    NiCamera.FillImageTemplate(Num) = True
                Case 2
                    Dim CurveOptions1 As New CurveOptions
                    Dim geometricPatternMatchingOptions As New LearnGeometricPatternEdgeBasedAdvancedOptions   '///< 此高级选项可根据处理需要进行调整
                    CurveOptions1.ExtractionMode = ExtractionMode.NormalImage
                    CurveOptions1.FilterSize = EdgeFilterSize.Normal
                    ' Row and column step sizes both come from N12.
                    CurveOptions1.MaximumEndPointGap = 10
                    CurveOptions1.Threshold = N10.Value
                    CurveOptions1.MinimumLength = N11.Value
                    CurveOptions1.RowStepSize = N12.Value
                    CurveOptions1.ColumnStepSize = N12.Value
                    ' The template origin is (N1, N2). The learned data goes into the .vis file
                    ' written next.
                    Algorithms.LearnGeometricPatternEdgeBased(Snapshot, New PointContour(N1.Value, N2.Value), 0, CurveOptions1)
                    Snapshot.WriteVisionFile(AppDataPath & "\" & CStr(DT(Product1.Addr).S) & "\" & NiCamera.CameraNum & "\" & Num & ".vis")
                    CurveOptions1 = Nothing
                    NiCamera.FillImageTemplate(Num) = True
                Case 3
                    Dim CurveOptions1 As New CurveOptions
                    CurveOptions1.ExtractionMode = ExtractionMode.NormalImage
                    CurveOptions1.FilterSize = EdgeFilterSize.Normal
                    CurveOptions1.MaximumEndPointGap = 10
                    CurveOptions1.Threshold = N10.Value
                    CurveOptions1.MinimumLength = N11.Value
                    CurveOptions1.RowStepSize = N12.Value
                    CurveOptions1.ColumnStepSize = N12.Value
                    ' Same curve settings as case 2, but feature-based learning takes no extra
                    ' options argument.
                    Algorithms.LearnGeometricPatternFeatureBased(Snapshot, New PointContour(N1.Value, N2.Value), CurveOptions1)
                    Snapshot.WriteVisionFile(AppDataPath & "\" & CStr(DT(Product1.Addr).S) & "\" & NiCamera.CameraNum & "\" & Num & ".vis")
                    CurveOptions1 = Nothing
                    NiCamera.FillImageTemplate(Num) = True
            End Select

        Catch ex As Exception
            ' Any failure is only reported. Files already written before the failure stay on disk.
            MsgBox(ex.ToString)
        Finally
            Snapshot.Dispose()

            Me.Enabled = True
            编辑.Enabled = Me.AxCWIMAQViewer2.Image.Width > 0
            ' Closing here runs on both success and failure, so MessgForm never outlives the save.
            If Me.MessgForm IsNot Nothing Then
                Me.MessgForm.Close()
                Me.MessgForm.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Sets N20–N23 to origin 0,0 with the full CCD width and height.
    ''' </summary>
    Private Sub MyButton1_Click(sender As Object, e As EventArgs) Handles MyButton1.Click
        N20.Value = 0
        N21.Value = 0
        N22.Value = NiCamera.CCD_Width
        N23.Value = NiCamera.CCD_Height
    End Sub


End Class


''' <summary>
''' Bundles an untyped Obj with a number, an angle, a kind (无, 点 or 直线), a colour and a drawing
''' mode.
''' </summary>
Public Class ResultsAidedClass
    Public Num As Integer
    Public Angle As Double
    Public Enum ResultsAidedType
        无
        点
        直线
    End Enum
    Public Type As ResultsAidedType = ResultsAidedType.无
    Public Color As NationalInstruments.Vision.Rgb32Value = NationalInstruments.Vision.Rgb32Value.GreenColor
    Public DrawingMode As DrawingMode = NationalInstruments.Vision.DrawingMode.PaintValue
    Public Obj As Object
    ''' <summary>
    ''' Keeps the field defaults: 无, green and PaintValue. The full constructor defaults DrawingMode
    ''' to DrawValue instead, so the two constructors differ.
    ''' </summary>
    Sub New()

    End Sub
    Sub New(ByVal Num As Integer, ByVal Angle As Double, ByVal Obj As Object, ByVal Type As ResultsAidedType, ByVal Color As NationalInstruments.Vision.Rgb32Value, Optional DrawingMode As DrawingMode = NationalInstruments.Vision.DrawingMode.DrawValue)

        Me.Num = Num
        Me.Angle = Angle
        Me.Type = Type
        Me.Color = Color
        Me.DrawingMode = DrawingMode
        Me.Obj = Obj
    End Sub

End Class

''' <summary>
''' One result: position, angle, scale and score, plus circle measures and free text.
''' </summary>
Public Class XY_Score
    Public Type As NiCamera.NI_Type = NiCamera.NI_Type.无
    Friend MultiType As NiCamera.NI_Type
    Public Template As Integer
    Public X As Double = 0
    Public Y As Double = 0
    Public Angle As Double = 0
    Public Radius As Double
    Public Diameter As Double
    Public Roundness As Double
    Public Scale As Double = 1
    Public Score As Double = 0
    Public Str As String = ""
    Sub New()
        ' Template -1 marks a result that has no template assigned.
        Template = -1 : MultiType = NiCamera.NI_Type.无
    End Sub
    Sub New(ByVal Type As NiCamera.NI_Type, ByVal Template As Integer, ByVal X As Double, ByVal Y As Double, ByVal Score As Double, Optional ByVal Angle As Double = 0, Optional ByVal Scale As Double = 1, Optional ByVal Str As String = "")
        Me.Type = Type
        Me.Template = Template
        Me.X = X
        Me.Y = Y
        Me.Score = Score
        Me.Angle = Angle
        Me.Radius = 0
        Me.Diameter = 0
        Me.Roundness = 0
        Me.Scale = Scale
        Me.Str = Str
        MultiType = NiCamera.NI_Type.无
    End Sub
    ''' <summary>
    ''' Circle results get a fixed Score of 100 and Diameter = 2 × Radius; for example, radius 12.5
    ''' gives diameter 25.
    ''' </summary>
    Sub New(ByVal Type As NiCamera.NI_Type, ByVal Template As Integer, ByVal X As Double, ByVal Y As Double, ByVal Radius As Double, ByVal Roundness As Double)
        Me.Type = Type
        Me.Template = Template
        Me.X = X
        Me.Y = Y
        Me.Score = 100
        Me.Angle = 0
        Me.Radius = Radius
        Me.Diameter = Radius * 2
        Me.Roundness = Roundness
        Me.Scale = 1
        Me.Str = ""
        MultiType = NiCamera.NI_Type.无
    End Sub
    ''' <summary>
    ''' Swaps X and Y through a temporary.
    ''' </summary>
    Sub InterchangeXY()
        Dim b = X
        X = Y
        Y = b
    End Sub
    Sub ReverseX()
        X = -X
    End Sub
    Sub ReverseY()
        Y = -Y
    End Sub

    ''' <summary>
    ''' Uses only its argument, not this instance. An empty list returns Nothing. Because the
    ''' comparison is strict, ties keep the earliest entry: scores 80, 95, 95 return index 1.
    ''' </summary>
    Function FindOptimal(CCD_Resu As List(Of XY_Score)) As XY_Score
        Select Case CCD_Resu.Count
            Case 0 : Return Nothing
            Case 1 : Return CCD_Resu(0)
            Case Else
                Dim Optimal As Integer = 0
                For K = 1 To CCD_Resu.Count - 1
                    If CCD_Resu(K).Score > CCD_Resu(Optimal).Score Then
                        Optimal = K
                    End If
                Next
                Return CCD_Resu(Optimal)
        End Select
    End Function

End Class
