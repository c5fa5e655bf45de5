Imports NationalInstruments.Vision
Imports NationalInstruments.Vision.Analysis

''' <summary>
''' The tool being edited follows its controls: every parameter control writes its value into the
''' tool of the chosen Mode (the fields 保存 stores) and the shown ROI is redrawn; an ROI drawn on
''' the image goes into the controls.
''' </summary>
Partial Public Class NIForm
    Inherits PLCForm

    ''' <summary>Section prefix of the tool strings: the one SaveFile writes ("相机" and the camera number).</summary>
    Private Const VisionKey As String = "相机"
    ''' <summary>
    ''' Checked joins this with the camera number to name the INI section, so camera 2 reads section
    ''' 相机2.
    ''' </summary>
    Private Const strCameraName As String = "相机"
    ''' <summary>
    ''' The private constructor keeps the class from being created, so only its constant is used, as
    ''' Camera1.DB.
    ''' </summary>
    Private NotInheritable Class Camera1
        Friend Const DB As String = "相机"
        Private Sub New()
        End Sub
    End Class

    ''' <summary>The tool strings of the current product: AppDataPath\product\NI.ini.</summary>
    Private ReadOnly Property ToolFile As String
        Get
            ' The product folder sits between AppDataPath and NI.ini, so product A gives
            ' AppDataPath\A\NI.ini.
            Return AppDataPath & "\" & CStr(DT(Product1.Addr).S) & "\NI.ini"
        End Get
    End Property

    ''' <summary>A new tool starts with the whole frame as search area and no image processing; a template match with no offset, one match of score 80.</summary>
    Private Sub init(ByVal Type As NiCamera.NI_Type)
        ' Each value goes through SetValue and is clamped to its box. On a 1280 x 1024 sensor the
        ' area becomes top 0, left 0, width 1280, height 1024.
        SetValue(N20, 0) : SetValue(N21, 0) : SetValue(N22, NiCamera.CCD_Width) : SetValue(N23, NiCamera.CCD_Height)
        ER.Checked = False : Morphology.Checked = False
        Select Case Type
            ' Only the three template types get match defaults. Every other type keeps whatever N1
            ' to N4 and SubPixelAccuracy already hold.
            Case NiCamera.NI_Type.图形匹配, NiCamera.NI_Type.几何匹配, NiCamera.NI_Type.特征匹配
                SetValue(N1, 0) : SetValue(N2, 0) : SetValue(N3, 80) : SetValue(N4, 1)
                SubPixelAccuracy.Checked = True
        End Select
        ' A control already at its target value raises no change event, and events are ignored
        ' while Lod is False. This final call writes the tool in both cases.
        ToolFromControls()
    End Sub

    ''' <summary>
    ''' Clamps before setting, because NumericUpDown throws on a value outside Minimum..Maximum.
    ''' With a range of -2048..2048, 3000 becomes 2048 and -5000 becomes -2048.
    ''' </summary>
    Private Shared Sub SetValue(Box As NumericUpDown, Value As Decimal)
        Box.Value = Math.Min(Math.Max(Value, Box.Minimum), Box.Maximum)
    End Sub

    Private Sub Parameter_Changed(sender As Object, e As EventArgs) Handles N1.ValueChanged, N2.ValueChanged, N3.ValueChanged, N4.ValueChanged, N5.ValueChanged, N6.ValueChanged, N10.ValueChanged, N11.ValueChanged, N12.ValueChanged, N13.ValueChanged,
            N20.ValueChanged, N21.ValueChanged, N22.ValueChanged, N23.ValueChanged, ER.CheckedChanged, Morphology.CheckedChanged, SubPixelAccuracy.CheckedChanged, Contrast.SelectedIndexChanged, Strategy.SelectedIndexChanged
        ' Lod is False while Checked fills the controls. Without this check, each filled control
        ' would copy the half-loaded controls back over the tool that was just loaded.
        If Not Lod Then Return
        Try
            ' The tool is written first. If a setter throws, 保存 and Timer2 are left as they were
            ' and the Catch shows the error.
            ToolFromControls()
            保存.Enabled = True
            ' Timer2 is started on every accepted change, and starting a timer that is already
            ' running has no further effect.
            Timer2.Start()
            ' The red text on viewer 1 is redrawn after the tool has changed.
            NiCamera.DrawRedStr(AxCWIMAQViewer1.Image)
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>The ROI drawn on the image sets the controls of the chosen Mode (and so the tool): a search area on the second tab, else the tool's line, rectangle or annulus.</summary>
    Private Sub AxCWIMAQViewer1_RoiChanged(sender As Object, e As ContoursChangedEventArgs) Handles AxCWIMAQViewer1.RoiChanged
        ' Only the last ROI shape counts. Checked adds its own contours while Lod is False, and
        ' this check keeps them from being written back into the controls.
        If Not Lod OrElse AxCWIMAQViewer1.Roi.Count = 0 Then Return
        Try
            Dim s = AxCWIMAQViewer1.Roi(AxCWIMAQViewer1.Roi.Count - 1).Shape
            ' The first true case wins, so the tab tests must stay ahead of the Mode tests.
            Select Case True
                Case TabControl1.SelectedIndex = 1 AndAlso TypeOf s Is RectangleContour
                    Dim r = DirectCast(s, RectangleContour)
                    ' A rectangle at left 100, top 50, 200 by 80 gives N20 50, N21 100, N22 200
                    ' and N23 80. Each change raises Parameter_Changed, so the tool is written
                    ' once per box that changed.
                    SetValue(N20, CDec(r.Top)) : SetValue(N21, CDec(r.Left)) : SetValue(N22, CDec(r.Width)) : SetValue(N23, CDec(r.Height))
                ' This empty case takes every remaining shape on any tab but the first, so tool
                ' geometry is read from the ROI only on tab 0.
                Case TabControl1.SelectedIndex <> 0
                ' Start goes to N1 and N2 and end goes to N3 and N4, the same boxes
                ' ToolFromControls copies into the edge tool's start and end.
                Case Mode.SelectedIndex = 4 AndAlso TypeOf s Is LineContour
                    Dim l = DirectCast(s, LineContour)
                    SetValue(N1, CDec(l.Start.X)) : SetValue(N2, CDec(l.Start.Y)) : SetValue(N3, CDec(l.End.X)) : SetValue(N4, CDec(l.End.Y))
                ' Modes 5, 6 and 8 share one rotated rectangle: centre in N1 and N2, size in N3
                ' and N4, angle in N5.
                Case (Mode.SelectedIndex = 5 OrElse Mode.SelectedIndex = 6 OrElse Mode.SelectedIndex = 8) AndAlso TypeOf s Is RotatedRectangleContour
                    Dim r = DirectCast(s, RotatedRectangleContour)
                    SetValue(N1, CDec(r.Center.X)) : SetValue(N2, CDec(r.Center.Y)) : SetValue(N3, CDec(r.Width)) : SetValue(N4, CDec(r.Height))
                    ' This reverses the angle conversion in Checked. A contour angle of 330 gives
                    ' 30, 30 gives -30, and 0 stays 0, so stored angles of 30 and -30 come back
                    ' unchanged.
                    SetValue(N5, CDec(If(r.Angle > 180, 360 - r.Angle, -r.Angle)))
                ' Centre goes to N1 and N2, radii to N3 and N4, and the start and end angles to N5
                ' and N6.
                Case Mode.SelectedIndex = 9 AndAlso TypeOf s Is AnnulusContour
                    Dim a = DirectCast(s, AnnulusContour)
                    SetValue(N1, CDec(a.Center.X)) : SetValue(N2, CDec(a.Center.Y)) : SetValue(N3, CDec(a.InnerRadius)) : SetValue(N4, CDec(a.OuterRadius))
                    SetValue(N5, CDec(a.StartAngle)) : SetValue(N6, CDec(a.EndAngle))
            End Select
        Catch ex As Exception
            ' Errors from clamping or from the tool writes are shown in full. Controls already set
            ' keep their new values.
            MsgBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>Copies the controls into the tool of the chosen Mode, field by field as 保存 does.</summary>
    Private Sub ToolFromControls()
        ' Index 0, or any index past 18, matches no case and leaves every tool as it was.
        Select Case Mode.SelectedIndex
            Case 1
                With NI_Pattern
                    .X_Offset = N1.Value : .Y_Offset = N2.Value : .MinScore = N3.Value : .SearchNum = N4.Value : .RotationAngleRange = N5.Value : .Level = N6.Value
                    ' With no Contrast entry selected, SelectedIndex is -1 and Math.Max stores 0
                    ' instead.
                    .SubPixelAccuracy = SubPixelAccuracy.Checked : .Algorithm = Math.Max(Contrast.SelectedIndex, 0)
                    ' The search area comes from N20 to N23 in the order top, left, width, height,
                    ' as in the other cases that have one.
                    .Search_Top = N20.Value : .Search_Left = N21.Value : .Search_Width = N22.Value : .Search_High = N23.Value : .ErEN = ER.Checked : .MorphologyEN = Morphology.Checked
                End With
            Case 2
                With NI_Geometric
                    .X_Offset = N1.Value : .Y_Offset = N2.Value : .MinScore = N3.Value : .SearchNum = N4.Value : .RotationAngleRange = N5.Value : .ScaleRange = N6.Value
                    .SubPixelAccuracy = SubPixelAccuracy.Checked : .Threshold = N10.Value : .MinLength = N11.Value : .Size = N12.Value
                    ' The Contrast and Strategy indices go in as they are, so -1 is stored when
                    ' nothing is selected. Checked puts a default in place of a negative value on
                    ' the next load.
                    .Contrast = Contrast.SelectedIndex : .Strategy = Strategy.SelectedIndex
                    .Search_Top = N20.Value : .Search_Left = N21.Value : .Search_Width = N22.Value : .Search_High = N23.Value : .ErEN = ER.Checked : .MorphologyEN = Morphology.Checked
                End With
            Case 3
                With NI_Feature
                    ' The feature tool takes the same numbers as the geometric one, but no
                    ' Contrast or Strategy selection.
                    .X_Offset = N1.Value : .Y_Offset = N2.Value : .MinScore = N3.Value : .SearchNum = N4.Value : .RotationAngleRange = N5.Value : .ScaleRange = N6.Value
                    .SubPixelAccuracy = SubPixelAccuracy.Checked : .Threshold = N10.Value : .MinLength = N11.Value : .Size = N12.Value
                    .Search_Top = N20.Value : .Search_Left = N21.Value : .Search_Width = N22.Value : .Search_High = N23.Value : .ErEN = ER.Checked : .MorphologyEN = Morphology.Checked
                End With
            Case 4
                With NI_EdgeTool
                    .X_Start = N1.Value : .Y_Start = N2.Value : .X_End = N3.Value : .Y_End = N4.Value
                    ' For the edge tool, the Contrast box holds the ProcessType.
                    .MinimumThreshold = N10.Value : .KernelSize = N11.Value : .Width = N12.Value : .StepSize = N13.Value : .ProcessType = Contrast.SelectedIndex
                    .ErEN = ER.Checked : .MorphologyEN = Morphology.Checked
                End With
            Case 5
                With NI_ExtractContour
                    ' N5 is stored as the control shows it. The contour angle conversion happens
                    ' only when drawing, in Checked and RoiChanged.
                    .X = N1.Value : .Y = N2.Value : .Width = N3.Value : .Height = N4.Value : .Angle = N5.Value
                    .Threshold = N10.Value : .MinLength = N11.Value : .Size = N12.Value : .Selection = Contrast.SelectedIndex : .Direction = Strategy.SelectedIndex
                    .ErEN = ER.Checked : .MorphologyEN = Morphology.Checked
                End With
            Case 6
                With NI_Clamp
                    .X = N1.Value : .Y = N2.Value : .Width = N3.Value : .Height = N4.Value : .Angle = N5.Value
                    ' Direction is kept at 0 or above in the same way as Algorithm in case 1.
                    .Threshold = N10.Value : .KernelSize = N11.Value : .Size = N12.Value : .Selection = Contrast.SelectedIndex : .Direction = Math.Max(Strategy.SelectedIndex, 0)
                    .ErEN = ER.Checked : .MorphologyEN = Morphology.Checked
                End With
            Case 7
                With NI_ShapeFind
                    ' N1 to N4 carry two max/min pairs here and N6 holds the score, whereas the
                    ' template tools take the score from N3.
                    .Max1 = N1.Value : .Min1 = N2.Value : .Max2 = N3.Value : .Min2 = N4.Value : .RotationAngleRange = N5.Value : .MinScore = N6.Value
                    .Threshold = N10.Value : .MinLength = N11.Value : .Size = N12.Value : .MaxGap = N13.Value : .Shape = Contrast.SelectedIndex
                    .Search_Top = N20.Value : .Search_Left = N21.Value : .Search_Width = N22.Value : .Search_High = N23.Value : .ErEN = ER.Checked : .MorphologyEN = Morphology.Checked
                End With
            Case 8
                With NI_FindStraightEdge
                    ' Polarity is taken from the number box N6, not from a combo.
                    .X = N1.Value : .Y = N2.Value : .Width = N3.Value : .Height = N4.Value : .Angle = N5.Value : .Polarity = N6.Value
                    .Threshold = N10.Value : .KernelSize = N11.Value : .ProjectionWidth = N12.Value : .StepSize = N13.Value
                    .SearchMode = Contrast.SelectedIndex : .Direction = Strategy.SelectedIndex : .ErEN = ER.Checked : .MorphologyEN = Morphology.Checked
                End With
            Case 9
                With NI_FindCircularEdge
                    .X = N1.Value : .Y = N2.Value : .InnerRadius = N3.Value : .OuterRadius = N4.Value : .StartAngle = N5.Value : .EndAngle = N6.Value
                    .MinimumThreshold = N10.Value : .KernelSize = N11.Value : .Width = N12.Value : .StepSize = N13.Value
                    ' Here Contrast feeds direction and Strategy feeds ProcessType, whereas in
                    ' case 4 Contrast feeds ProcessType.
                    .direction = Contrast.SelectedIndex : .ProcessType = Strategy.SelectedIndex : .ErEN = ER.Checked : .MorphologyEN = Morphology.Checked
                End With
            Case 10
                With NI_LineCrossover
                    .Max = N1.Value : .Min = N2.Value : .Mode = N3.Value : .RotationAngleRange = N5.Value : .MinScore = N6.Value
                    .Threshold = N10.Value : .MinLength = N11.Value : .Size = N12.Value : .MaxGap = N13.Value
                    .Search_Top = N20.Value : .Search_Left = N21.Value : .Search_Width = N22.Value : .Search_High = N23.Value : .ErEN = ER.Checked : .MorphologyEN = Morphology.Checked
                End With
            Case 11
                With NI_LineCrossover1
                    ' This tool takes only three numbers and the two flags, with no search area.
                    .Num1 = N1.Value : .Num2 = N2.Value : .IncludedAngleErr = N3.Value : .ErEN = ER.Checked : .MorphologyEN = Morphology.Checked
                End With
            Case 12
                With NI_OCRSession
                    ' DarkCharacters is taken from the Strategy index, so the first entry stores
                    ' 0.
                    .LineNum = N1.Value : .AcceptanceLevel = N2.Value : .ErosionCount = N10.Value : .MinimumCharSpacing = N11.Value : .Vertical = N12.Value : .Horizontal = N13.Value
                    .Mode = Contrast.SelectedIndex : .DarkCharacters = Strategy.SelectedIndex
                    .Search_Top = N20.Value : .Search_Left = N21.Value : .Search_Width = N22.Value : .Search_High = N23.Value : .ErEN = ER.Checked : .MorphologyEN = Morphology.Checked
                End With
            Case 13
                With NI_Barcode
                    ' The barcode tool keeps only a search area and the two flags.
                    .Search_Top = N20.Value : .Search_Left = N21.Value : .Search_Width = N22.Value : .Search_High = N23.Value : .ErEN = ER.Checked : .MorphologyEN = Morphology.Checked
                End With
            Case 14
                With NI_MatrixBarcode
                    ' N5 feeds Threshold here, where most tools take a threshold from N10.
                    .Max = N1.Value : .Min = N2.Value : .Integrity = N3.Value : .MaxIterations = N4.Value : .Threshold = N5.Value
                    .Search_Top = N20.Value : .Search_Left = N21.Value : .Search_Width = N22.Value : .Search_High = N23.Value : .ErEN = ER.Checked : .MorphologyEN = Morphology.Checked
                End With
            Case 15
                With NI_QRCode
                    ' From the parameter boxes, only EdgeThreshold and ModelType are copied,
                    ' besides the search area and flags.
                    .EdgeThreshold = N10.Value : .ModelType = Strategy.SelectedIndex
                    .Search_Top = N20.Value : .Search_Left = N21.Value : .Search_Width = N22.Value : .Search_High = N23.Value : .ErEN = ER.Checked : .MorphologyEN = Morphology.Checked
                End With
            Case 16
                With NI_PDF417Barcode
                    .Search_Top = N20.Value : .Search_Left = N21.Value : .Search_Width = N22.Value : .Search_High = N23.Value : .ErEN = ER.Checked : .MorphologyEN = Morphology.Checked
                End With
            Case 17
                With NI_VeriCode
                    ' Width comes from N10 and GrabNum from N11. Cell and LightType are the raw
                    ' combo indices.
                    .Width = N10.Value : .GrabNum = N11.Value : .Cell = Contrast.SelectedIndex : .LightType = Strategy.SelectedIndex
                    .Search_Top = N20.Value : .Search_Left = N21.Value : .Search_Width = N22.Value : .Search_High = N23.Value : .ErEN = ER.Checked : .MorphologyEN = Morphology.Checked
                End With
            Case 18
                With NI_Multi
                    ' T0 to T5 come from N1 to N6 in order. No search area or flags are written.
                    .T0 = N1.Value : .T1 = N2.Value : .T2 = N3.Value : .T3 = N4.Value : .T4 = N5.Value : .T5 = N6.Value
                End With
        End Select
    End Sub
End Class
