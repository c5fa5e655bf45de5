Imports CSharp_DotNet.Api.Common
Imports Kintai.Repository.cls
Imports NationalInstruments.Vision
Imports NationalInstruments.Vision.Acquisition.Imaqdx
Imports NationalInstruments.Vision.Analysis
Imports NationalInstruments.Vision.WindowsForms
Imports PLCAP.NiCamera
Imports PLCAP.NiFormula
Imports CSharp_DotNet.Api.Common.GlobalData
Partial Public Class NIForm
    Inherits PLCForm
    ''' <summary>
    ''' Loads the saved settings of tool slot Num for the current product and camera. It picks the
    ''' matching Mode entry, copies the stored fields into the controls and redraws both viewers.
    ''' The load runs only while Lod is True. The 编辑 state and DrawRedStr are refreshed on every
    ''' call, whether or not a load happened.
    ''' </summary>
    Private Sub Checked()
        ' Declared with no type, a is Object, so it can hold whichever tool object NI_SetStr
        ' returns for the TypeOf tests below.
        Dim a
        ' One contour of each shape is built up front. A case fills at most one of them and adds
        ' it to a viewer's ROI, and the others stay unused.
        Dim pCont As New NationalInstruments.Vision.PointContour
        Dim lCont As New NationalInstruments.Vision.LineContour
        Dim rres As New NationalInstruments.Vision.RotatedRectangleContour
        Dim acont As New NationalInstruments.Vision.AnnulusContour
        Try
            ' Lod stays False for the whole load. Finally sets it back to True, so it is True
            ' again after a normal run, after Case Else and after an exception part way through.
            If Lod Then
                ' While Lod is False, Parameter_Changed and the RoiChanged handler return at once.
                ' Filling the controls below therefore neither rewrites the tool nor pushes the
                ' ROI this method adds back into the controls.
                Lod = False
                ' Settings come from AppDataPath\CorqCalibration\<product>.ini, in the section
                ' named by the camera name plus camera number, under key Num. The type of the
                ' returned object decides which Case below runs.
                a = NI_SetStr(GetINI(strCameraName & Me.NiCamera.CameraNum, CStr(Num), "", AppDataPath & DT(Product1.Addr).S & "\NI.ini"))
                ' Cases are tested top to bottom and only the first true one runs. A value of none
                ' of these types goes to Case Else.
                Select Case True
                    ' The three template types fill viewer 2 with a template file. The other tool
                    ' types empty viewer 2 instead, so for them 编辑 ends disabled.
                    Case TypeOf a Is NI_Pattern
                        ' SetSize(0, 0) empties the template view. 编辑 is enabled only when the
                        ' width is above 0, so it stays disabled unless a file is read into viewer
                        ' 2 after this.
                        AxCWIMAQViewer2.Image.SetSize(0, 0) : AxCWIMAQViewer2.RefreshImage()
                        ' The template file sits in a folder named after the product. Its name is
                        ' built from the camera name, camera number and Num, so each slot has its
                        ' own file. The geometric and feature cases read the same file name with
                        ' ReadFile.
                        AxCWIMAQViewer2.Image.ReadVisionFile(AppDataPath & DT(Product1.Addr).S & "\" & Me.NiCamera.CameraNum & "\" & Num & If(CType(a, NI_Pattern).Algorithm = 0, ".bmp", ".vis"))
                        ' Each tool type has a fixed Mode index: 1 to 18 in case order, and 0 when
                        ' nothing matched. Changed is called with the index explicitly, so it runs
                        ' even when the index was already correct.
                        If Mode.SelectedIndex <> 1 Then Mode.SelectedIndex = 1
                        Changed(Mode.SelectedIndex, False)
                        ' Here NI_Pattern is replaced after Changed has run. The shape-finding,
                        ' both line-crossover, OCR, both barcode, QR, PDF417 and VeriCode cases
                        ' replace their field before calling Changed.
                        NI_Pattern = CType(a, NI_Pattern)
                        ' NumericUpDown throws when Value is set outside its current
                        ' Minimum..Maximum. ComboBox throws when SelectedIndex is below -1 or past
                        ' the last item. Either one ends the load at that step: controls already
                        ' written keep the new values, later ones keep the old ones, and the Catch
                        ' shows the message.
                        N1.Value = NI_Pattern.X_Offset
                        ' N1 and N2 are checked here against the ranges they already hold. The
                        ' bounds taken from this template's size are set only after the point is
                        ' placed.
                        N2.Value = NI_Pattern.Y_Offset
                        N3.Value = NI_Pattern.MinScore
                        N4.Value = NI_Pattern.SearchNum
                        N5.Value = NI_Pattern.RotationAngleRange
                        ' The search area boxes got their ranges when the form loaded, with a
                        ' maximum of twice the sensor width or height.
                        N20.Value = NI_Pattern.Search_Top
                        N21.Value = NI_Pattern.Search_Left
                        N22.Value = NI_Pattern.Search_Width
                        N23.Value = NI_Pattern.Search_High
                        ' ER and Morphology are loaded in every tool case except NI_Multi.
                        ER.Checked = NI_Pattern.ErEN
                        Morphology.Checked = NI_Pattern.MorphologyEN
                        ' Algorithm is used directly as the index. Unlike the cases below, no
                        ' default replaces a negative value here.
                        Contrast.SelectedIndex = NI_Pattern.Algorithm
                        ' Algorithm 0 matches the .bmp file read above. Any other selection means
                        ' the .vis file was read, and its pyramid range is taken from that
                        ' template.
                        If Contrast.SelectedIndex = 0 Then
                            ' The range must be set before the value, or a stored Level outside
                            ' the old range throws. With algorithm 0, Level must lie in 0..10.
                            N6.Minimum = 0 : N6.Maximum = 10
                            N6.Value = NI_Pattern.Level
                        Else
                            ' This reads the template held by viewer 2, so the file must be read
                            ' above before this call. The allowed Level then runs from
                            ' MaxPyramidLevelToStoreData up to MaxPyramidLevel.
                            Dim res As PatternMatchTemplateInfo = Algorithms.GetPatternMatchTemplateInfo(AxCWIMAQViewer2.Image, Nothing, CType(Contrast.SelectedIndex, Analysis.MatchingAlgorithm))
                            ' The minimum is set before the maximum. If the new minimum is above
                            ' N6's old maximum, NumericUpDown raises the maximum to match rather
                            ' than throwing.
                            N6.Minimum = res.PyramidMatchInfo.MaxPyramidLevelToStoreData
                            N6.Maximum = res.PyramidMatchInfo.MaxPyramidLevel
                            N6.Value = NI_Pattern.Level
                        End If
                        ' SubPixelAccuracy is loaded only for the three template types.
                        SubPixelAccuracy.Checked = NI_Pattern.SubPixelAccuracy
                        ' The offsets are relative to the image centre. For a width of 640 and
                        ' X_Offset -20, the point is at X 300. CInt rounds halves to even, so a
                        ' width of 641 gives 320.5 and a centre of 320.
                        pCont.X = NI_Pattern.X_Offset + CInt(AxCWIMAQViewer2.Image.Width / 2)
                        ' A height of 480 with Y_Offset 15 puts the point at Y 255.
                        pCont.Y = NI_Pattern.Y_Offset + CInt(AxCWIMAQViewer2.Image.Height / 2)
                        ' Overlays are cleared on viewer 2 only, so viewer 1 keeps its overlays in
                        ' the template cases.
                        AxCWIMAQViewer2.Image.Overlays.Default.Clear()
                        AxCWIMAQViewer2.Roi.Clear()
                        ' Viewer 2 overlays and ROI are cleared first, so the only region left is
                        ' this point at the template centre plus the offset.
                        AxCWIMAQViewer2.Roi.Add(pCont)
                        ' The offset range is half the image on each side of the centre. A width
                        ' of 640 gives -320..320, and a height of 480 gives -240..240.
                        N1.Maximum = AxCWIMAQViewer2.Image.Width / 2
                        ' Width / 2 is a floating division, so a width of 641 gives bounds of
                        ' -320.5 and 320.5, while the point used the rounded centre 320. A value
                        ' in N1 outside the new bounds is moved to the nearest bound by
                        ' NumericUpDown without throwing.
                        N1.Minimum = (0 - AxCWIMAQViewer2.Image.Width) / 2
                        N2.Maximum = AxCWIMAQViewer2.Image.Height / 2
                        N2.Minimum = (0 - AxCWIMAQViewer2.Image.Height) / 2
                        ' Only the three template cases use the Selection tool. Every other case
                        ' sets Pan.
                        AxCWIMAQViewer2.ActiveTool = NationalInstruments.Vision.WindowsForms.ViewerTools.Selection
                    ' The steps match the pattern case, except that the template is always the
                    ' .vis file read with ReadFile, no pyramid Level is loaded and N6 holds
                    ' ScaleRange.
                    Case TypeOf a Is NI_Geometric
                        AxCWIMAQViewer2.Image.SetSize(0, 0) : AxCWIMAQViewer2.RefreshImage()
                        AxCWIMAQViewer2.Image.ReadFile(AppDataPath & DT(Product1.Addr).S & "\" & Me.NiCamera.CameraNum & "\" & Num & ".vis")
                        If Mode.SelectedIndex <> 2 Then Mode.SelectedIndex = 2
                        Changed(Mode.SelectedIndex, False)
                        NI_Geometric = CType(a, NI_Geometric)
                        N1.Value = NI_Geometric.X_Offset
                        N2.Value = NI_Geometric.Y_Offset
                        N3.Value = NI_Geometric.MinScore
                        N4.Value = NI_Geometric.SearchNum
                        N5.Value = NI_Geometric.RotationAngleRange
                        ' N6 gets no new bounds in this case, so ScaleRange is checked against the
                        ' range N6 already has, which may be the pyramid range set by an earlier
                        ' pattern load.
                        N6.Value = NI_Geometric.ScaleRange
                        ' N10 to N12 hold Threshold, MinLength and Size, the same boxes
                        ' ToolFromControls reads them from.
                        N10.Value = NI_Geometric.Threshold
                        N11.Value = NI_Geometric.MinLength
                        N12.Value = NI_Geometric.Size
                        N20.Value = NI_Geometric.Search_Top
                        N21.Value = NI_Geometric.Search_Left
                        N22.Value = NI_Geometric.Search_Width
                        N23.Value = NI_Geometric.Search_High
                        ER.Checked = NI_Geometric.ErEN
                        Morphology.Checked = NI_Geometric.MorphologyEN
                        ' A negative stored value is replaced by a default before it is used as an
                        ' index. The default is also written back to NI_Geometric, so the combo
                        ' always shows a selection. The later cases follow the same rule for their
                        ' own fields.
                        If NI_Geometric.Contrast < 0 Then NI_Geometric.Contrast = Geometric_Contrast.原始
                        Contrast.SelectedIndex = NI_Geometric.Contrast
                        If NI_Geometric.Strategy < 0 Then NI_Geometric.Strategy = Geometric_Strategy.保守
                        Strategy.SelectedIndex = NI_Geometric.Strategy
                        SubPixelAccuracy.Checked = NI_Geometric.SubPixelAccuracy
                        ' The point is placed as in the pattern case, from the offsets and the
                        ' centre of the template just read.
                        pCont.X = NI_Geometric.X_Offset + CInt(AxCWIMAQViewer2.Image.Width / 2)
                        pCont.Y = NI_Geometric.Y_Offset + CInt(AxCWIMAQViewer2.Image.Height / 2)
                        AxCWIMAQViewer2.Image.Overlays.Default.Clear()
                        AxCWIMAQViewer2.Roi.Clear()
                        AxCWIMAQViewer2.Roi.Add(pCont)
                        ' The offset bounds again follow the template size, so a 200 by 100
                        ' template gives N1 a range of -100..100 and N2 a range of -50..50.
                        N1.Maximum = AxCWIMAQViewer2.Image.Width / 2
                        N1.Minimum = (0 - AxCWIMAQViewer2.Image.Width) / 2
                        N2.Maximum = AxCWIMAQViewer2.Image.Height / 2
                        N2.Minimum = (0 - AxCWIMAQViewer2.Image.Height) / 2
                        AxCWIMAQViewer2.ActiveTool = NationalInstruments.Vision.WindowsForms.ViewerTools.Selection
                    ' Feature loads mirror the geometric ones and read the same .vis name, but no
                    ' Contrast or Strategy selection is restored.
                    Case TypeOf a Is NI_Feature
                        AxCWIMAQViewer2.Image.SetSize(0, 0) : AxCWIMAQViewer2.RefreshImage()
                        AxCWIMAQViewer2.Image.ReadFile(AppDataPath & DT(Product1.Addr).S & "\" & Me.NiCamera.CameraNum & "\" & Num & ".vis")
                        If Mode.SelectedIndex <> 3 Then Mode.SelectedIndex = 3
                        Changed(Mode.SelectedIndex, False)
                        NI_Feature = CType(a, NI_Feature)
                        N1.Value = NI_Feature.X_Offset
                        N2.Value = NI_Feature.Y_Offset
                        N3.Value = NI_Feature.MinScore
                        N4.Value = NI_Feature.SearchNum
                        N5.Value = NI_Feature.RotationAngleRange
                        N6.Value = NI_Feature.ScaleRange
                        N10.Value = NI_Feature.Threshold
                        N11.Value = NI_Feature.MinLength
                        N12.Value = NI_Feature.Size
                        N20.Value = NI_Feature.Search_Top
                        N21.Value = NI_Feature.Search_Left
                        N22.Value = NI_Feature.Search_Width
                        N23.Value = NI_Feature.Search_High
                        ER.Checked = NI_Feature.ErEN
                        Morphology.Checked = NI_Feature.MorphologyEN
                        SubPixelAccuracy.Checked = NI_Feature.SubPixelAccuracy
                        pCont.X = NI_Feature.X_Offset + CInt(AxCWIMAQViewer2.Image.Width / 2)
                        pCont.Y = NI_Feature.Y_Offset + CInt(AxCWIMAQViewer2.Image.Height / 2)
                        AxCWIMAQViewer2.Image.Overlays.Default.Clear()
                        AxCWIMAQViewer2.Roi.Clear()
                        AxCWIMAQViewer2.Roi.Add(pCont)
                        N1.Maximum = AxCWIMAQViewer2.Image.Width / 2
                        N1.Minimum = (0 - AxCWIMAQViewer2.Image.Width) / 2
                        N2.Maximum = AxCWIMAQViewer2.Image.Height / 2
                        N2.Minimum = (0 - AxCWIMAQViewer2.Image.Height) / 2
                        AxCWIMAQViewer2.ActiveTool = NationalInstruments.Vision.WindowsForms.ViewerTools.Selection
                    ' From here on, a tool's region, if it has one, is drawn on viewer 1. There is
                    ' no template, so viewer 2 is emptied.
                    Case TypeOf a Is NI_EdgeTool
                        ' Mode 4 is the same index that ToolFromControls and RoiChanged use for
                        ' the edge tool.
                        If Mode.SelectedIndex <> 4 Then Mode.SelectedIndex = 4
                        Changed(Mode.SelectedIndex, False)
                        NI_EdgeTool = CType(a, NI_EdgeTool)
                        ' The line endpoints are image coordinates copied as they are, unlike the
                        ' template offsets, which are measured from the centre.
                        N1.Value = NI_EdgeTool.X_Start
                        N2.Value = NI_EdgeTool.Y_Start
                        N3.Value = NI_EdgeTool.X_End
                        N4.Value = NI_EdgeTool.Y_End
                        ' N10 to N13 carry MinimumThreshold, KernelSize, Width and StepSize for
                        ' this tool.
                        N10.Value = NI_EdgeTool.MinimumThreshold
                        N11.Value = NI_EdgeTool.KernelSize
                        N12.Value = NI_EdgeTool.Width
                        N13.Value = NI_EdgeTool.StepSize
                        ER.Checked = NI_EdgeTool.ErEN
                        Morphology.Checked = NI_EdgeTool.MorphologyEN
                        ' A negative ProcessType becomes EdgeProcess.First, which is also written
                        ' back to the tool.
                        If NI_EdgeTool.ProcessType < 0 Then NI_EdgeTool.ProcessType = Analysis.EdgeProcess.First
                        Contrast.SelectedIndex = NI_EdgeTool.ProcessType
                        ' Viewer 2 is emptied after the controls are filled, so the 编辑 button ends
                        ' disabled for this tool.
                        AxCWIMAQViewer2.Image.SetSize(0, 0) : AxCWIMAQViewer2.RefreshImage()
                        AxCWIMAQViewer2.Image.Overlays.Default.Clear()
                        AxCWIMAQViewer2.Roi.Clear()
                        ' Viewer 1 overlays are cleared only when the first tab is selected. Its
                        ' ROI is always cleared, so only the region added below remains.
                        If TabControl1.SelectedIndex = 0 Then AxCWIMAQViewer1.Image.Overlays.Default.Clear()
                        AxCWIMAQViewer1.Roi.Clear()
                        ' The line takes the same four values as N1 to N4. Dragging it later on
                        ' tab 0 goes through RoiChanged back into those boxes.
                        lCont.Start.X = NI_EdgeTool.X_Start
                        lCont.Start.Y = NI_EdgeTool.Y_Start
                        lCont.End.X = NI_EdgeTool.X_End
                        lCont.End.Y = NI_EdgeTool.Y_End
                        AxCWIMAQViewer1.Roi.Add(lCont)
                        ' Pan is set on viewer 2 in every case except the three template ones.
                        AxCWIMAQViewer2.ActiveTool = ViewerTools.Pan
                    ' The contour, clamp and straight-edge cases follow one pattern: fill N1 to
                    ' N5, restore the combos, then draw a rotated rectangle on viewer 1.
                    Case TypeOf a Is NI_ExtractContour
                        If Mode.SelectedIndex <> 5 Then Mode.SelectedIndex = 5
                        Changed(Mode.SelectedIndex, False)
                        NI_ExtractContour = CType(a, NI_ExtractContour)
                        N1.Value = NI_ExtractContour.X
                        N2.Value = NI_ExtractContour.Y
                        N3.Value = NI_ExtractContour.Width
                        N4.Value = NI_ExtractContour.Height
                        ' N5 holds the stored angle unchanged. Only the contour drawn below uses
                        ' the converted angle.
                        N5.Value = NI_ExtractContour.Angle
                        N10.Value = NI_ExtractContour.Threshold
                        N11.Value = NI_ExtractContour.MinLength
                        N12.Value = NI_ExtractContour.Size
                        ER.Checked = NI_ExtractContour.ErEN
                        Morphology.Checked = NI_ExtractContour.MorphologyEN
                        ' Closest and RectLeftRight are the defaults when a negative selection or
                        ' direction was stored.
                        If NI_ExtractContour.Selection < 0 Then NI_ExtractContour.Selection = ExtractContourSelection.Closest
                        Contrast.SelectedIndex = NI_ExtractContour.Selection
                        If NI_ExtractContour.Direction < 0 Then NI_ExtractContour.Direction = ExtractContourDirection.RectLeftRight
                        Strategy.SelectedIndex = NI_ExtractContour.Direction
                        AxCWIMAQViewer2.Image.SetSize(0, 0) : AxCWIMAQViewer2.RefreshImage()
                        AxCWIMAQViewer2.Image.Overlays.Default.Clear()
                        AxCWIMAQViewer2.Roi.Clear()
                        If TabControl1.SelectedIndex = 0 Then AxCWIMAQViewer1.Image.Overlays.Default.Clear()
                        AxCWIMAQViewer1.Roi.Clear()
                        ' Centre and size come straight from the stored X, Y, Width and Height.
                        rres.Center.X = NI_ExtractContour.X
                        rres.Center.Y = NI_ExtractContour.Y
                        rres.Width = NI_ExtractContour.Width
                        rres.Height = NI_ExtractContour.Height
                        ' The contour angle runs opposite to the stored angle. A stored 30 gives
                        ' 330, a stored -30 gives 30, and 0 stays 0.
                        If NI_ExtractContour.Angle > 0 Then
                            rres.Angle = 360 - NI_ExtractContour.Angle
                        Else
                            rres.Angle = -NI_ExtractContour.Angle
                        End If
                        ' With Lod False, this new ROI is not copied back into the controls by
                        ' RoiChanged.
                        AxCWIMAQViewer1.Roi.Add(rres)
                        AxCWIMAQViewer2.ActiveTool = ViewerTools.Pan
                    ' Unlike the contour case, N11 carries KernelSize here.
                    Case TypeOf a Is NI_Clamp
                        ' Mode 6 here and Mode 8 for the straight edge both draw the rectangle
                        ' that RoiChanged reads back for modes 5, 6 and 8.
                        If Mode.SelectedIndex <> 6 Then Mode.SelectedIndex = 6
                        Changed(Mode.SelectedIndex, False)
                        NI_Clamp = CType(a, NI_Clamp)
                        N1.Value = NI_Clamp.X
                        N2.Value = NI_Clamp.Y
                        N3.Value = NI_Clamp.Width
                        N4.Value = NI_Clamp.Height
                        N5.Value = NI_Clamp.Angle
                        N10.Value = NI_Clamp.Threshold
                        N11.Value = NI_Clamp.KernelSize
                        N12.Value = NI_Clamp.Size
                        ER.Checked = NI_Clamp.ErEN
                        Morphology.Checked = NI_Clamp.MorphologyEN
                        ' 垂直外径 and LeftToRight are the defaults for a negative selection or
                        ' direction.
                        If NI_Clamp.Selection < 0 Then NI_Clamp.Selection = ClampType.垂直外径
                        Contrast.SelectedIndex = NI_Clamp.Selection
                        If NI_Clamp.Direction < 0 Then NI_Clamp.Direction = RakeDirection.LeftToRight
                        Strategy.SelectedIndex = NI_Clamp.Direction
                        AxCWIMAQViewer2.Image.SetSize(0, 0) : AxCWIMAQViewer2.RefreshImage()
                        AxCWIMAQViewer2.Image.Overlays.Default.Clear()
                        AxCWIMAQViewer2.Roi.Clear()
                        If TabControl1.SelectedIndex = 0 Then AxCWIMAQViewer1.Image.Overlays.Default.Clear()
                        AxCWIMAQViewer1.Roi.Clear()
                        rres.Center.X = NI_Clamp.X
                        rres.Center.Y = NI_Clamp.Y
                        rres.Width = NI_Clamp.Width
                        rres.Height = NI_Clamp.Height
                        ' Same angle conversion as in the contour case above.
                        If NI_Clamp.Angle > 0 Then
                            rres.Angle = 360 - NI_Clamp.Angle
                        Else
                            rres.Angle = -NI_Clamp.Angle
                        End If
                        ' The clamp draws the same kind of rotated rectangle, with the angle
                        ' converted as above.
                        AxCWIMAQViewer1.Roi.Add(rres)
                        AxCWIMAQViewer2.ActiveTool = ViewerTools.Pan
                    ' Shape finding has no region of its own. Only viewer 2 is cleared, and viewer
                    ' 1's ROI and overlays stay as they were.
                    Case TypeOf a Is NI_ShapeFind
                        AxCWIMAQViewer2.Image.SetSize(0, 0) : AxCWIMAQViewer2.RefreshImage()
                        If Mode.SelectedIndex <> 7 Then Mode.SelectedIndex = 7
                        NI_ShapeFind = CType(a, NI_ShapeFind)
                        Changed(Mode.SelectedIndex, False)
                        ' N1 to N4 carry Max1, Min1, Max2 and Min2, N5 holds the rotation range
                        ' and N6 the score.
                        N1.Value = NI_ShapeFind.Max1
                        N2.Value = NI_ShapeFind.Min1
                        N3.Value = NI_ShapeFind.Max2
                        N4.Value = NI_ShapeFind.Min2
                        N5.Value = NI_ShapeFind.RotationAngleRange
                        N6.Value = NI_ShapeFind.MinScore
                        N10.Value = NI_ShapeFind.Threshold
                        N11.Value = NI_ShapeFind.MinLength
                        N12.Value = NI_ShapeFind.Size
                        N13.Value = NI_ShapeFind.MaxGap
                        N20.Value = NI_ShapeFind.Search_Top
                        N21.Value = NI_ShapeFind.Search_Left
                        N22.Value = NI_ShapeFind.Search_Width
                        N23.Value = NI_ShapeFind.Search_High
                        ER.Checked = NI_ShapeFind.ErEN
                        Morphology.Checked = NI_ShapeFind.MorphologyEN
                        ' A negative Shape defaults to 圆 before it selects the Contrast entry.
                        If NI_ShapeFind.Shape < 0 Then NI_ShapeFind.Shape = ShapeType.圆
                        Contrast.SelectedIndex = NI_ShapeFind.Shape
                        AxCWIMAQViewer2.Image.Overlays.Default.Clear()
                        AxCWIMAQViewer2.Roi.Clear()
                        AxCWIMAQViewer2.ActiveTool = ViewerTools.Pan
                    ' This case follows the same pattern as the contour case, with Polarity in N6
                    ' and ProjectionWidth in N12.
                    Case TypeOf a Is NI_FindStraightEdge
                        If Mode.SelectedIndex <> 8 Then Mode.SelectedIndex = 8
                        Changed(Mode.SelectedIndex, False)
                        NI_FindStraightEdge = CType(a, NI_FindStraightEdge)
                        N1.Value = NI_FindStraightEdge.X
                        N2.Value = NI_FindStraightEdge.Y
                        N3.Value = NI_FindStraightEdge.Width
                        N4.Value = NI_FindStraightEdge.Height
                        N5.Value = NI_FindStraightEdge.Angle
                        N6.Value = NI_FindStraightEdge.Polarity
                        N10.Value = NI_FindStraightEdge.Threshold
                        N11.Value = NI_FindStraightEdge.KernelSize
                        N12.Value = NI_FindStraightEdge.ProjectionWidth
                        N13.Value = NI_FindStraightEdge.StepSize
                        ER.Checked = NI_FindStraightEdge.ErEN
                        Morphology.Checked = NI_FindStraightEdge.MorphologyEN
                        ' FirstRakeEdges and LeftToRight replace a negative search mode or
                        ' direction.
                        If NI_FindStraightEdge.SearchMode < 0 Then NI_FindStraightEdge.SearchMode = StraightEdgeSearchMode.FirstRakeEdges
                        Contrast.SelectedIndex = NI_FindStraightEdge.SearchMode
                        If NI_FindStraightEdge.Direction < 0 Then NI_FindStraightEdge.Direction = RakeDirection.LeftToRight
                        Strategy.SelectedIndex = NI_FindStraightEdge.Direction
                        AxCWIMAQViewer2.Image.SetSize(0, 0) : AxCWIMAQViewer2.RefreshImage()
                        AxCWIMAQViewer2.Image.Overlays.Default.Clear()
                        AxCWIMAQViewer2.Roi.Clear()
                        If TabControl1.SelectedIndex = 0 Then AxCWIMAQViewer1.Image.Overlays.Default.Clear()
                        AxCWIMAQViewer1.Roi.Clear()
                        rres.Center.X = NI_FindStraightEdge.X
                        rres.Center.Y = NI_FindStraightEdge.Y
                        rres.Width = NI_FindStraightEdge.Width
                        rres.Height = NI_FindStraightEdge.Height
                        ' Same angle conversion as in the contour case above.
                        If NI_FindStraightEdge.Angle > 0 Then
                            rres.Angle = 360 - NI_FindStraightEdge.Angle
                        Else
                            rres.Angle = -NI_FindStraightEdge.Angle
                        End If
                        AxCWIMAQViewer1.Roi.Add(rres)
                        AxCWIMAQViewer2.ActiveTool = ViewerTools.Pan
                    ' The circular edge tool draws an annulus on viewer 1. Viewer 2 is emptied
                    ' before Changed and again after the controls are filled.
                    Case TypeOf a Is NI_FindCircularEdge
                        AxCWIMAQViewer2.Image.SetSize(0, 0) : AxCWIMAQViewer2.RefreshImage()
                        ' Mode 9 is the index RoiChanged uses to read an annulus back into N1 to
                        ' N6.
                        If Mode.SelectedIndex <> 9 Then Mode.SelectedIndex = 9
                        Changed(Mode.SelectedIndex, False)
                        NI_FindCircularEdge = CType(a, NI_FindCircularEdge)
                        N1.Value = NI_FindCircularEdge.X
                        N2.Value = NI_FindCircularEdge.Y
                        N3.Value = NI_FindCircularEdge.InnerRadius
                        N4.Value = NI_FindCircularEdge.OuterRadius
                        N5.Value = NI_FindCircularEdge.StartAngle
                        N6.Value = NI_FindCircularEdge.EndAngle
                        N10.Value = NI_FindCircularEdge.MinimumThreshold
                        N11.Value = NI_FindCircularEdge.KernelSize
                        N12.Value = NI_FindCircularEdge.Width
                        N13.Value = NI_FindCircularEdge.StepSize
                        ER.Checked = NI_FindCircularEdge.ErEN
                        Morphology.Checked = NI_FindCircularEdge.MorphologyEN
                        ' Here no default replaces a negative value. A value of -1 clears the
                        ' combo selection, and an index past the last entry throws and ends the
                        ' load.
                        Contrast.SelectedIndex = NI_FindCircularEdge.direction
                        Strategy.SelectedIndex = NI_FindCircularEdge.ProcessType
                        AxCWIMAQViewer2.Image.SetSize(0, 0) : AxCWIMAQViewer2.RefreshImage()
                        AxCWIMAQViewer2.Image.Overlays.Default.Clear()
                        AxCWIMAQViewer2.Roi.Clear()
                        If TabControl1.SelectedIndex = 0 Then AxCWIMAQViewer1.Image.Overlays.Default.Clear()
                        AxCWIMAQViewer1.Roi.Clear()
                        ' The annulus centre and radii come from the same stored fields shown in
                        ' N1 to N4.
                        acont.Center.X = NI_FindCircularEdge.X
                        acont.Center.Y = NI_FindCircularEdge.Y
                        acont.InnerRadius = NI_FindCircularEdge.InnerRadius
                        acont.OuterRadius = NI_FindCircularEdge.OuterRadius
                        ' The annulus carries only the centre and radii. StartAngle and EndAngle
                        ' are shown in N5 and N6 but are not applied to the contour.
                        AxCWIMAQViewer1.Roi.Add(acont)
                        AxCWIMAQViewer2.ActiveTool = ViewerTools.Pan
                    ' Line crossover loads ten numbers plus the search area, with no combo and no
                    ' region drawn.
                    Case TypeOf a Is NI_LineCrossover
                        AxCWIMAQViewer2.Image.SetSize(0, 0) : AxCWIMAQViewer2.RefreshImage()
                        ' Mode 10 has no ROI case in RoiChanged, so only the search rectangle
                        ' drawn on tab 1 edits this tool from the image.
                        If Mode.SelectedIndex <> 10 Then Mode.SelectedIndex = 10
                        NI_LineCrossover = CType(a, NI_LineCrossover)
                        Changed(Mode.SelectedIndex, False)
                        N1.Value = NI_LineCrossover.Max
                        N2.Value = NI_LineCrossover.Min
                        N3.Value = NI_LineCrossover.Mode
                        ' N4 receives IncludedAngleErr, a name this tool shares with the next
                        ' type, which keeps it in N3.
                        N4.Value = NI_LineCrossover.IncludedAngleErr
                        N5.Value = NI_LineCrossover.RotationAngleRange
                        N6.Value = NI_LineCrossover.MinScore
                        N10.Value = NI_LineCrossover.Threshold
                        N11.Value = NI_LineCrossover.MinLength
                        N12.Value = NI_LineCrossover.Size
                        N13.Value = NI_LineCrossover.MaxGap
                        N20.Value = NI_LineCrossover.Search_Top
                        N21.Value = NI_LineCrossover.Search_Left
                        N22.Value = NI_LineCrossover.Search_Width
                        N23.Value = NI_LineCrossover.Search_High
                        ER.Checked = NI_LineCrossover.ErEN
                        Morphology.Checked = NI_LineCrossover.MorphologyEN
                        AxCWIMAQViewer2.Image.Overlays.Default.Clear()
                        AxCWIMAQViewer2.Roi.Clear()
                        AxCWIMAQViewer2.ActiveTool = ViewerTools.Pan
                    ' This type restores only three numbers and the two flags. The search area
                    ' boxes keep their earlier values.
                    Case TypeOf a Is NI_LineCrossover1
                        AxCWIMAQViewer2.Image.SetSize(0, 0) : AxCWIMAQViewer2.RefreshImage()
                        If Mode.SelectedIndex <> 11 Then Mode.SelectedIndex = 11
                        NI_LineCrossover1 = CType(a, NI_LineCrossover1)
                        Changed(Mode.SelectedIndex, False)
                        N1.Value = NI_LineCrossover1.Num1
                        N2.Value = NI_LineCrossover1.Num2
                        N3.Value = NI_LineCrossover1.IncludedAngleErr
                        ER.Checked = NI_LineCrossover1.ErEN
                        Morphology.Checked = NI_LineCrossover1.MorphologyEN
                        AxCWIMAQViewer2.Image.Overlays.Default.Clear()
                        AxCWIMAQViewer2.Roi.Clear()
                        AxCWIMAQViewer2.ActiveTool = ViewerTools.Pan
                    ' OCR settings fill N1, N2 and N10 to N13, then the two combos and the search
                    ' area.
                    Case TypeOf a Is NI_OCRSession
                        AxCWIMAQViewer2.Image.SetSize(0, 0) : AxCWIMAQViewer2.RefreshImage()
                        If Mode.SelectedIndex <> 12 Then Mode.SelectedIndex = 12
                        NI_OCRSession = CType(a, NI_OCRSession)
                        Changed(Mode.SelectedIndex, False)
                        N1.Value = NI_OCRSession.LineNum
                        N2.Value = NI_OCRSession.AcceptanceLevel
                        N10.Value = NI_OCRSession.ErosionCount
                        N11.Value = NI_OCRSession.MinimumCharSpacing
                        N12.Value = NI_OCRSession.Vertical
                        N13.Value = NI_OCRSession.Horizontal
                        ' FixedRange is the default for a negative threshold mode.
                        If NI_OCRSession.Mode < 0 Then NI_OCRSession.Mode = OcrThresholdMode.FixedRange
                        Contrast.SelectedIndex = NI_OCRSession.Mode
                        ' A negative DarkCharacters becomes 0, so Strategy starts at its first
                        ' entry.
                        If NI_OCRSession.DarkCharacters < 0 Then NI_OCRSession.DarkCharacters = 0
                        Strategy.SelectedIndex = NI_OCRSession.DarkCharacters
                        N20.Value = NI_OCRSession.Search_Top
                        N21.Value = NI_OCRSession.Search_Left
                        N22.Value = NI_OCRSession.Search_Width
                        N23.Value = NI_OCRSession.Search_High
                        ER.Checked = NI_OCRSession.ErEN
                        Morphology.Checked = NI_OCRSession.MorphologyEN
                        AxCWIMAQViewer2.Image.Overlays.Default.Clear()
                        AxCWIMAQViewer2.Roi.Clear()
                        AxCWIMAQViewer2.ActiveTool = ViewerTools.Pan
                    ' The barcode type restores only the search area and the flags. Every
                    ' parameter box keeps its previous value.
                    Case TypeOf a Is NI_Barcode
                        AxCWIMAQViewer2.Image.SetSize(0, 0) : AxCWIMAQViewer2.RefreshImage()
                        If Mode.SelectedIndex <> 13 Then Mode.SelectedIndex = 13
                        NI_Barcode = CType(a, NI_Barcode)
                        Changed(Mode.SelectedIndex, False)
                        N20.Value = NI_Barcode.Search_Top
                        N21.Value = NI_Barcode.Search_Left
                        N22.Value = NI_Barcode.Search_Width
                        N23.Value = NI_Barcode.Search_High
                        ER.Checked = NI_Barcode.ErEN
                        Morphology.Checked = NI_Barcode.MorphologyEN
                        AxCWIMAQViewer2.Image.Overlays.Default.Clear()
                        AxCWIMAQViewer2.Roi.Clear()
                        AxCWIMAQViewer2.ActiveTool = ViewerTools.Pan
                    ' N5 carries Threshold for this type, where most types keep a threshold in
                    ' N10.
                    Case TypeOf a Is NI_MatrixBarcode
                        AxCWIMAQViewer2.Image.SetSize(0, 0) : AxCWIMAQViewer2.RefreshImage()
                        If Mode.SelectedIndex <> 14 Then Mode.SelectedIndex = 14
                        NI_MatrixBarcode = CType(a, NI_MatrixBarcode)
                        Changed(Mode.SelectedIndex, False)
                        ' N1 to N4 carry Max, Min, Integrity and MaxIterations.
                        N1.Value = NI_MatrixBarcode.Max
                        N2.Value = NI_MatrixBarcode.Min
                        N3.Value = NI_MatrixBarcode.Integrity
                        N4.Value = NI_MatrixBarcode.MaxIterations
                        N5.Value = NI_MatrixBarcode.Threshold
                        N20.Value = NI_MatrixBarcode.Search_Top
                        N21.Value = NI_MatrixBarcode.Search_Left
                        N22.Value = NI_MatrixBarcode.Search_Width
                        N23.Value = NI_MatrixBarcode.Search_High
                        ER.Checked = NI_MatrixBarcode.ErEN
                        Morphology.Checked = NI_MatrixBarcode.MorphologyEN
                        AxCWIMAQViewer2.Image.Overlays.Default.Clear()
                        AxCWIMAQViewer2.Roi.Clear()
                        AxCWIMAQViewer2.ActiveTool = ViewerTools.Pan
                    ' Except for ModelType, the QR case maps stored values onto combo and box
                    ' positions instead of using them directly as indices.
                    Case TypeOf a Is NI_QRCode
                        AxCWIMAQViewer2.Image.SetSize(0, 0) : AxCWIMAQViewer2.RefreshImage()
                        If Mode.SelectedIndex <> 15 Then Mode.SelectedIndex = 15
                        NI_QRCode = CType(a, NI_QRCode)
                        Changed(Mode.SelectedIndex, False)
                        N10.Value = NI_QRCode.EdgeThreshold
                        ' Polarity maps to N11 positions as -2 to 0, 0 to 1 and 1 to 2. Any other
                        ' value leaves N11 as it was.
                        Select Case NI_QRCode.Polarity
                            Case -2 : N11.Value = 0
                            Case 0 : N11.Value = 1
                            Case 1 : N11.Value = 2
                        End Select
                        ' A negative Dimensions is first set to AutoDetect, so it then always
                        ' reaches entry 0 below.
                        If NI_QRCode.Dimensions < 0 Then NI_QRCode.Dimensions = NationalInstruments.Vision.Analysis.QRDimension.AutoDetect
                        ' Only these four dimensions select an entry. Any other value leaves
                        ' Contrast unchanged.
                        Select Case NI_QRCode.Dimensions
                            Case NationalInstruments.Vision.Analysis.QRDimension.AutoDetect : Contrast.SelectedIndex = 0
                            Case NationalInstruments.Vision.Analysis.QRDimension.Size21x21 : Contrast.SelectedIndex = 1
                            Case NationalInstruments.Vision.Analysis.QRDimension.Size25x25 : Contrast.SelectedIndex = 2
                            Case NationalInstruments.Vision.Analysis.QRDimension.Size29x29 : Contrast.SelectedIndex = 3
                        End Select
                        If NI_QRCode.ModelType < 0 Then NI_QRCode.ModelType = NationalInstruments.Vision.Analysis.QRModelType.AutoDetect
                        ' ModelType is used directly as the Strategy index once its default has
                        ' been applied.
                        Strategy.SelectedIndex = NI_QRCode.ModelType
                        N20.Value = NI_QRCode.Search_Top
                        N21.Value = NI_QRCode.Search_Left
                        N22.Value = NI_QRCode.Search_Width
                        N23.Value = NI_QRCode.Search_High
                        ER.Checked = NI_QRCode.ErEN
                        Morphology.Checked = NI_QRCode.MorphologyEN
                        AxCWIMAQViewer2.Image.Overlays.Default.Clear()
                        AxCWIMAQViewer2.Roi.Clear()
                        AxCWIMAQViewer2.ActiveTool = ViewerTools.Pan
                    ' PDF417 restores only the search area and the flags.
                    Case TypeOf a Is NI_PDF417Barcode
                        AxCWIMAQViewer2.Image.SetSize(0, 0) : AxCWIMAQViewer2.RefreshImage()
                        If Mode.SelectedIndex <> 16 Then Mode.SelectedIndex = 16
                        NI_PDF417Barcode = CType(a, NI_PDF417Barcode)
                        Changed(Mode.SelectedIndex, False)
                        N20.Value = NI_PDF417Barcode.Search_Top
                        N21.Value = NI_PDF417Barcode.Search_Left
                        N22.Value = NI_PDF417Barcode.Search_Width
                        N23.Value = NI_PDF417Barcode.Search_High
                        ER.Checked = NI_PDF417Barcode.ErEN
                        Morphology.Checked = NI_PDF417Barcode.MorphologyEN
                        AxCWIMAQViewer2.Image.Overlays.Default.Clear()
                        AxCWIMAQViewer2.Roi.Clear()
                        AxCWIMAQViewer2.ActiveTool = ViewerTools.Pan
                    ' VeriCode takes Cell and LightType as combo indices, with no default for
                    ' negative values.
                    Case TypeOf a Is NI_VeriCode
                        AxCWIMAQViewer2.Image.SetSize(0, 0) : AxCWIMAQViewer2.RefreshImage()
                        If Mode.SelectedIndex <> 17 Then Mode.SelectedIndex = 17
                        NI_VeriCode = CType(a, NI_VeriCode)
                        Changed(Mode.SelectedIndex, False)
                        N10.Value = NI_VeriCode.Width
                        N11.Value = NI_VeriCode.GrabNum
                        Contrast.SelectedIndex = NI_VeriCode.Cell
                        Strategy.SelectedIndex = NI_VeriCode.LightType
                        N20.Value = NI_VeriCode.Search_Top
                        N21.Value = NI_VeriCode.Search_Left
                        N22.Value = NI_VeriCode.Search_Width
                        N23.Value = NI_VeriCode.Search_High
                        ER.Checked = NI_VeriCode.ErEN
                        Morphology.Checked = NI_VeriCode.MorphologyEN
                        AxCWIMAQViewer2.Image.Overlays.Default.Clear()
                        AxCWIMAQViewer2.Roi.Clear()
                        AxCWIMAQViewer2.ActiveTool = ViewerTools.Pan
                    ' The multi type fills N1 to N6 with T0 to T5 and restores no flags. No region
                    ' is drawn.
                    Case TypeOf a Is NI_Multi
                        If Mode.SelectedIndex <> 18 Then Mode.SelectedIndex = 18
                        Changed(Mode.SelectedIndex, False)
                        NI_Multi = CType(a, NI_Multi)
                        N1.Value = NI_Multi.T0
                        N2.Value = NI_Multi.T1
                        N3.Value = NI_Multi.T2
                        N4.Value = NI_Multi.T3
                        N5.Value = NI_Multi.T4
                        N6.Value = NI_Multi.T5
                        AxCWIMAQViewer2.Image.SetSize(0, 0) : AxCWIMAQViewer2.RefreshImage()
                        AxCWIMAQViewer2.Image.Overlays.Default.Clear()
                        AxCWIMAQViewer2.Roi.Clear()
                        ' Viewer 1 is cleared as in the edge cases, so no earlier region stays on
                        ' the image.
                        If TabControl1.SelectedIndex = 0 Then AxCWIMAQViewer1.Image.Overlays.Default.Clear()
                        AxCWIMAQViewer1.Roi.Clear()
                        AxCWIMAQViewer2.ActiveTool = ViewerTools.Pan
                    ' A Nothing result, or an object of any other type, lands here, and the slot
                    ' starts as a new tool at Mode 0.
                    Case Else
                        ' Mode 0 is the entry that ToolFromControls leaves without a tool.
                        If Mode.SelectedIndex <> 0 Then Mode.SelectedIndex = 0
                        ' Lod is set back to True before init, so init runs with the load already
                        ' finished.
                        Lod = True
                        ' init receives the Mode index, 0 here, as its tool type. The
                        ' ToolFromControls call at its end matches no case for index 0 and so
                        ' writes no tool.
                        init(Mode.SelectedIndex)
                        AxCWIMAQViewer2.ActiveTool = ViewerTools.Pan
                End Select
                Lod = True
            End If
            编辑.Enabled = AxCWIMAQViewer2.Image.Width > 0

            ' Runs on every call, including when Lod was False and the load was skipped.
            Me.NiCamera.DrawRedStr(AxCWIMAQViewer1.Image)
        Catch ex As Exception
            ' The failing step's message is shown, and the steps after it in this Try are skipped,
            ' including the 编辑 state and DrawRedStr.
            MessageBox.Show(ex.Message)
        Finally
            ' Dropping these local references does not remove anything already added to a viewer's
            ' ROI.
            pCont = Nothing
            lCont = Nothing
            rres = Nothing
            acont = Nothing
            a = Nothing
            Lod = True
        End Try
    End Sub
End Class
