Imports NationalInstruments.Vision
Imports NationalInstruments.Vision.Acquisition.Imaqdx
Imports NationalInstruments.Vision.Analysis
Imports KT_Viewer

Partial Public Class NIForm
    Inherits PLCForm

    ''' <summary>
    ''' Saves the parameters of the selected vision tool into the product's NI_v2.xml for this
    ''' camera. In the matching modes it asks before closing without a template picture and saves an
    ''' unsaved picture, then releases the viewers. Any exception is shown and cancels the close.
    ''' </summary>
    Private Sub NIForm_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Everything below runs inside this Try, including each settings write and the disposal of
        ' the viewers. A write that has already reached the file stays there even if a later step
        ' throws and the Catch cancels the close, so a failed close can still have changed
        ' NI_v2.xml.
        Try
            ' Cleared first, so it is False even if the close is later cancelled.
            Lod = False
            ' Mode.SelectedIndex picks the vision tool whose parameters are saved. Index 0 stores
            ' an empty entry. Any index outside 0 to 18, such as -1 with nothing selected, writes
            ' nothing and leaves the stored entry as it was.
            Select Case Mode.SelectedIndex
                ' Pattern matching. N1 to N6, N10 to N13 and N20 to N23 are shared by all the
                ' modes but mean different things in each. N6 feeds Level here, ScaleRange in
                ' modes 2 and 3, MinScore in modes 7 and 10, Polarity in mode 8 and EndAngle in
                ' mode 9. A change to what one of them means must be checked against every Case.
                Case 1
                    ' Convert.ToInt32 rounds a fractional value to the nearest integer with ties
                    ' to even, so 2.5 gives 2 and 3.5 gives 4. It throws OverflowException outside
                    ' the Int32 range, which the Catch turns into a cancelled close.
                    NI_Pattern.X_Offset = Convert.ToInt32(N1.Value)
                    NI_Pattern.Y_Offset = Convert.ToInt32(N2.Value)
                    NI_Pattern.MinScore = Convert.ToInt32(N3.Value)
                    NI_Pattern.SearchNum = Convert.ToInt32(N4.Value)
                    NI_Pattern.RotationAngleRange = Convert.ToInt32(N5.Value)
                    NI_Pattern.Level = Convert.ToInt32(N6.Value)
                    NI_Pattern.SubPixelAccuracy = SubPixelAccuracy.Checked
                    ' N20 to N23 always carry the search rectangle in the order top, left, width,
                    ' height. Modes 1, 2, 3, 7, 10 and 12 to 17 read them. Modes 4, 5, 6, 8, 9, 11
                    ' and 18 ignore them and save no search rectangle.
                    NI_Pattern.Search_Top = Convert.ToInt32(N20.Value)
                    NI_Pattern.Search_Left = Convert.ToInt32(N21.Value)
                    NI_Pattern.Search_Width = Convert.ToInt32(N22.Value)
                    NI_Pattern.Search_High = Convert.ToInt32(N23.Value)
                    ' Every mode from 1 to 17 copies ER.Checked and Morphology.Checked into ErEN
                    ' and MorphologyEN. Modes 18 and 0 store neither.
                    NI_Pattern.ErEN = ER.Checked
                    NI_Pattern.MorphologyEN = Morphology.Checked
                    ' Contrast and Strategy are shared by all modes, and the index is cast
                    ' straight to the current mode's enum. Their item order must therefore follow
                    ' that enum, and an index of -1 yields an undefined enum value rather than an
                    ' error.
                    NI_Pattern.Algorithm = CType(Contrast.SelectedIndex, MatchingAlgorithm)
                    ' The parameters are written before the picture check. Answering No below
                    ' cancels the close but keeps this entry, while answering Yes replaces it with
                    ' an empty string. The file is AppDataPath\<CInt of the product's
                    ' S>\NI_v2.xml, the section is VisionKey followed by the camera number, and
                    ' Num is the entry name. For camera 2 and S = 5 that is section VisionKey &
                    ' "2" in AppDataPath\5\NI_v2.xml.
                    SetINI(VisionKey & CStr(NiCamera.CameraNum), Num, NI_Pattern.GetString, AppDataPath & "\" & CInt(DT(Product1.Addr).S) & "\NI_v2.xml")
                    ' The two language branches below differ only in prompt and caption text.
                    ' Modes 2 and 3 repeat the same pair, so a change to the picture check must be
                    ' made in all six copies to keep the three matching modes alike.
                    Select Case SysLanguage
                        Case LanguageEnum.英文
                            ' Either dimension being 0 is taken as no template picture. Only the
                            ' pattern, geometric and feature modes make this check.
                            If AxCWIMAQViewer2.Image.Width = 0 Or AxCWIMAQViewer2.Image.Height = 0 Then
                                ' MsgBox blocks until it is answered, so the close waits here.
                                ' Only vbYes lets the code go on to the disposal; the other answer
                                ' cancels.
                                If MsgBox("The picture has been unloaded. Is this on purpose?", MsgBoxStyle.YesNo, "Are you sure you want to close?") = vbYes Then
                                    ' Yes confirms closing without a picture. The entry just
                                    ' written is replaced by an empty string, the same value Case
                                    ' 0 stores.
                                    SetINI(VisionKey & CStr(NiCamera.CameraNum), Num, "", AppDataPath & "\" & CInt(DT(Product1.Addr).S) & "\NI_v2.xml")
                                Else
                                    ' Cancelling and leaving here skips the disposal at the end,
                                    ' so the viewers stay usable in the window that remains open.
                                    e.Cancel = True
                                    Exit Sub
                                End If
                            Else
                                '保存模板
                                If 保存.Enabled = True Then
                                    ' MessgForm is shown modelessly and refreshed at once so its
                                    ' text is painted before SaveFile runs on this thread. It is
                                    ' closed after the Select, whichever mode was active.
                                    MessgForm = New MessgForm
                                    ' This path is reached only when both picture dimensions are
                                    ' nonzero and 保存 is enabled. Otherwise nothing is shown and
                                    ' the close goes straight on.
                                    MessgForm.str = "The current picture has not been saved. Save it now?"
                                    MessgForm.Show()
                                    MessgForm.Refresh()
                                    ' SaveFile runs on this thread, so the form does not close
                                    ' until it returns. If it throws, the Catch cancels the close
                                    ' and the parameters written above stay in the file.
                                    Call SaveFile(False)
                                End If
                            End If
                        ' Every language other than English gets the Chinese prompts.
                        Case Else
                            ' Same test as in the English branch. A width or height of 0 counts as
                            ' no picture, and Or evaluates both sides.
                            If AxCWIMAQViewer2.Image.Width = 0 Or AxCWIMAQViewer2.Image.Height = 0 Then
                                If MsgBox("图片已卸载,是否确定退出", MsgBoxStyle.YesNo, "确定要关闭吗?") = vbYes Then
                                    SetINI(VisionKey & CStr(NiCamera.CameraNum), Num, "", AppDataPath & "\" & CInt(DT(Product1.Addr).S) & "\NI_v2.xml")
                                Else
                                    e.Cancel = True
                                    Exit Sub
                                End If
                            Else
                                '保存模板
                                If 保存.Enabled = True Then
                                    ' The instance assigned to MessgForm here is the one closed
                                    ' after the Select.
                                    MessgForm = New MessgForm
                                    MessgForm.str = "当前图片没有保存，是否保存?"
                                    MessgForm.Show()
                                    MessgForm.Refresh()
                                    Call SaveFile(False)
                                End If
                            End If
                    End Select
                ' Same save-then-check flow as mode 1, with the geometric matching fields.
                Case 2
                    NI_Geometric.X_Offset = Convert.ToInt32(N1.Value)
                    NI_Geometric.Y_Offset = Convert.ToInt32(N2.Value)
                    NI_Geometric.MinScore = Convert.ToInt32(N3.Value)
                    NI_Geometric.SearchNum = Convert.ToInt32(N4.Value)
                    NI_Geometric.RotationAngleRange = Convert.ToInt32(N5.Value)
                    ' ScaleRange takes N6, the input that mode 1 stores as Level.
                    NI_Geometric.ScaleRange = Convert.ToInt32(N6.Value)
                    NI_Geometric.SubPixelAccuracy = SubPixelAccuracy.Checked

                    ' N10 to N12 give Threshold, MinLength and Size, the same three that modes 3,
                    ' 5, 7 and 10 read from these inputs.
                    NI_Geometric.Threshold = Convert.ToInt32(N10.Value)
                    NI_Geometric.MinLength = Convert.ToInt32(N11.Value)
                    NI_Geometric.Size = Convert.ToInt32(N12.Value)
                    ' Unlike mode 1, this mode uses both lists. Contrast maps to
                    ' NiCamera.Geometric_Contrast and Strategy to NiCamera.Geometric_Strategy.
                    ' Each index is cast without a range check, so inserting an item into either
                    ' list shifts the stored values of every item after it.
                    NI_Geometric.Contrast = CType(Contrast.SelectedIndex, NiCamera.Geometric_Contrast)
                    NI_Geometric.Strategy = CType(Strategy.SelectedIndex, NiCamera.Geometric_Strategy)
                    NI_Geometric.Search_Top = Convert.ToInt32(N20.Value)
                    NI_Geometric.Search_Left = Convert.ToInt32(N21.Value)
                    NI_Geometric.Search_Width = Convert.ToInt32(N22.Value)
                    NI_Geometric.Search_High = Convert.ToInt32(N23.Value)
                    NI_Geometric.ErEN = ER.Checked
                    NI_Geometric.MorphologyEN = Morphology.Checked
                    ' As in mode 1, the entry is written before the picture check. A cancelled
                    ' close still leaves it saved, and a confirmed close replaces it with an empty
                    ' string.
                    SetINI(VisionKey & CStr(NiCamera.CameraNum), Num, NI_Geometric.GetString, AppDataPath & "\" & CInt(DT(Product1.Addr).S) & "\NI_v2.xml")
                    Select Case SysLanguage
                        Case LanguageEnum.英文
                            If AxCWIMAQViewer2.Image.Width = 0 Or AxCWIMAQViewer2.Image.Height = 0 Then
                                If MsgBox("The picture has been unloaded. Is this on purpose?", MsgBoxStyle.YesNo, "Are you sure you want to close?") = vbYes Then
                                    SetINI(VisionKey & CStr(NiCamera.CameraNum), Num, "", AppDataPath & "\" & CInt(DT(Product1.Addr).S) & "\NI_v2.xml")
                                Else
                                    e.Cancel = True
                                    Exit Sub
                                End If
                            Else
                                '保存模板
                                If 保存.Enabled = True Then
                                    MessgForm = New MessgForm
                                    MessgForm.str = "The current picture has not been saved. Save it now?"
                                    MessgForm.Show()
                                    MessgForm.Refresh()
                                    Call SaveFile(False)
                                End If
                            End If
                        Case Else
                            ' The Chinese-prompt copy of the check above, with the same result for
                            ' each answer.
                            If AxCWIMAQViewer2.Image.Width = 0 Or AxCWIMAQViewer2.Image.Height = 0 Then
                                If MsgBox("图片已卸载,是否确定退出", MsgBoxStyle.YesNo, "确定要关闭吗?") = vbYes Then
                                    SetINI(VisionKey & CStr(NiCamera.CameraNum), Num, "", AppDataPath & "\" & CInt(DT(Product1.Addr).S) & "\NI_v2.xml")
                                Else
                                    e.Cancel = True
                                    Exit Sub
                                End If
                            Else
                                '保存模板
                                If 保存.Enabled = True Then
                                    MessgForm = New MessgForm
                                    MessgForm.str = "当前图片没有保存，是否保存?"
                                    MessgForm.Show()
                                    MessgForm.Refresh()
                                    Call SaveFile(False)
                                End If
                            End If
                    End Select
                ' Same save-then-check flow as mode 1, with the feature matching fields.
                Case 3
                    NI_Feature.X_Offset = Convert.ToInt32(N1.Value)
                    NI_Feature.Y_Offset = Convert.ToInt32(N2.Value)
                    NI_Feature.MinScore = Convert.ToInt32(N3.Value)
                    NI_Feature.SearchNum = Convert.ToInt32(N4.Value)
                    NI_Feature.RotationAngleRange = Convert.ToInt32(N5.Value)
                    NI_Feature.ScaleRange = Convert.ToInt32(N6.Value)
                    NI_Feature.SubPixelAccuracy = SubPixelAccuracy.Checked
                    ' Mode 3 reads neither Contrast nor Strategy, so whatever those lists show is
                    ' not saved for this mode.
                    NI_Feature.Threshold = Convert.ToInt32(N10.Value)
                    NI_Feature.MinLength = Convert.ToInt32(N11.Value)
                    NI_Feature.Size = Convert.ToInt32(N12.Value)
                    NI_Feature.Search_Top = Convert.ToInt32(N20.Value)
                    NI_Feature.Search_Left = Convert.ToInt32(N21.Value)
                    NI_Feature.Search_Width = Convert.ToInt32(N22.Value)
                    NI_Feature.Search_High = Convert.ToInt32(N23.Value)
                    NI_Feature.ErEN = ER.Checked
                    NI_Feature.MorphologyEN = Morphology.Checked
                    ' Written before the picture check, as in modes 1 and 2.
                    SetINI(VisionKey & CStr(NiCamera.CameraNum), Num, NI_Feature.GetString, AppDataPath & "\" & CInt(DT(Product1.Addr).S) & "\NI_v2.xml")
                    Select Case SysLanguage
                        Case LanguageEnum.英文
                            If AxCWIMAQViewer2.Image.Width = 0 Or AxCWIMAQViewer2.Image.Height = 0 Then
                                If MsgBox("The picture has been unloaded. Is this on purpose?", MsgBoxStyle.YesNo, "Are you sure you want to close?") = vbYes Then
                                    SetINI(VisionKey & CStr(NiCamera.CameraNum), Num, "", AppDataPath & "\" & CInt(DT(Product1.Addr).S) & "\NI_v2.xml")
                                Else
                                    e.Cancel = True
                                    Exit Sub
                                End If
                            Else
                                '保存模板
                                If 保存.Enabled = True Then
                                    MessgForm = New MessgForm
                                    MessgForm.str = "The current picture has not been saved. Save it now?"
                                    MessgForm.Show()
                                    MessgForm.Refresh()
                                    Call SaveFile(False)
                                End If
                            End If
                        Case Else
                            If AxCWIMAQViewer2.Image.Width = 0 Or AxCWIMAQViewer2.Image.Height = 0 Then
                                If MsgBox("图片已卸载,是否确定退出", MsgBoxStyle.YesNo, "确定要关闭吗?") = vbYes Then
                                    SetINI(VisionKey & CStr(NiCamera.CameraNum), Num, "", AppDataPath & "\" & CInt(DT(Product1.Addr).S) & "\NI_v2.xml")
                                Else
                                    e.Cancel = True
                                    Exit Sub
                                End If
                            Else
                                '保存模板
                                If 保存.Enabled = True Then
                                    MessgForm = New MessgForm
                                    MessgForm.str = "当前图片没有保存，是否保存?"
                                    MessgForm.Show()
                                    MessgForm.Refresh()
                                    Call SaveFile(False)
                                End If
                            End If
                    End Select
                Case 4
                    ' From this mode on no picture check is made; the entry is written and the
                    ' window closes.
                    NI_EdgeTool.X_Start = Convert.ToInt32(N1.Value)
                    NI_EdgeTool.Y_Start = Convert.ToInt32(N2.Value)
                    NI_EdgeTool.X_End = Convert.ToInt32(N3.Value)
                    NI_EdgeTool.Y_End = Convert.ToInt32(N4.Value)
                    ' This mode reads N1 to N4 and N10 to N13 and skips N5 and N6. N10 to N13
                    ' become MinimumThreshold, KernelSize, Width and StepSize, the same order mode
                    ' 9 uses.
                    NI_EdgeTool.MinimumThreshold = Convert.ToInt32(N10.Value)
                    NI_EdgeTool.KernelSize = Convert.ToInt32(N11.Value)
                    NI_EdgeTool.Width = Convert.ToInt32(N12.Value)
                    NI_EdgeTool.StepSize = Convert.ToInt32(N13.Value)
                    ' Only Contrast is read, and its index becomes the EdgeProcess value. Strategy
                    ' is not saved in this mode.
                    NI_EdgeTool.ProcessType = CType(Contrast.SelectedIndex, EdgeProcess)
                    NI_EdgeTool.ErEN = ER.Checked
                    NI_EdgeTool.MorphologyEN = Morphology.Checked
                    SetINI(VisionKey & CStr(NiCamera.CameraNum), Num, NI_EdgeTool.GetString, AppDataPath & "\" & CInt(DT(Product1.Addr).S) & "\NI_v2.xml")
                Case 5
                    ' Modes 5, 6 and 8 share one region layout: N1 to N4 give X, Y, Width and
                    ' Height, and N5 gives Angle.
                    NI_ExtractContour.X = Convert.ToInt32(N1.Value)
                    NI_ExtractContour.Y = Convert.ToInt32(N2.Value)
                    NI_ExtractContour.Width = Convert.ToInt32(N3.Value)
                    NI_ExtractContour.Height = Convert.ToInt32(N4.Value)
                    NI_ExtractContour.Angle = Convert.ToDouble(N5.Value)
                    NI_ExtractContour.Threshold = Convert.ToInt32(N10.Value)
                    NI_ExtractContour.MinLength = Convert.ToInt32(N11.Value)
                    NI_ExtractContour.Size = Convert.ToInt32(N12.Value)
                    ' Contrast chooses the ExtractContourSelection and Strategy the
                    ' ExtractContourDirection, each cast from the raw index.
                    NI_ExtractContour.Selection = CType(Contrast.SelectedIndex, ExtractContourSelection)
                    NI_ExtractContour.Direction = CType(Strategy.SelectedIndex, Analysis.ExtractContourDirection)
                    NI_ExtractContour.ErEN = ER.Checked
                    NI_ExtractContour.MorphologyEN = Morphology.Checked
                    SetINI(VisionKey & CStr(NiCamera.CameraNum), Num, NI_ExtractContour.GetString, AppDataPath & "\" & CInt(DT(Product1.Addr).S) & "\NI_v2.xml")
                Case 6
                    NI_Clamp.X = Convert.ToInt32(N1.Value)
                    NI_Clamp.Y = Convert.ToInt32(N2.Value)
                    NI_Clamp.Width = Convert.ToInt32(N3.Value)
                    NI_Clamp.Height = Convert.ToInt32(N4.Value)
                    NI_Clamp.Angle = Convert.ToDouble(N5.Value)
                    NI_Clamp.Threshold = Convert.ToInt32(N10.Value)
                    NI_Clamp.KernelSize = Convert.ToInt32(N11.Value)
                    NI_Clamp.Size = Convert.ToInt32(N12.Value)
                    ' Selection is cast to the project's NiCamera.ClampType, while Direction uses
                    ' RakeDirection. Mode 8 reads the same RakeDirection from Strategy, so in both
                    ' modes the Strategy list must follow that enum.
                    NI_Clamp.Selection = CType(Contrast.SelectedIndex, NiCamera.ClampType)
                    NI_Clamp.Direction = CType(Strategy.SelectedIndex, Analysis.RakeDirection)
                    NI_Clamp.ErEN = ER.Checked
                    NI_Clamp.MorphologyEN = Morphology.Checked
                    SetINI(VisionKey & CStr(NiCamera.CameraNum), Num, NI_Clamp.GetString, AppDataPath & "\" & CInt(DT(Product1.Addr).S) & "\NI_v2.xml")
                Case 7
                    ' N1 to N4 are stored as Max1, Min1, Max2 and Min2 exactly as entered. Nothing
                    ' here checks that each minimum is below its maximum.
                    NI_ShapeFind.Max1 = Convert.ToInt32(N1.Value)
                    NI_ShapeFind.Min1 = Convert.ToInt32(N2.Value)
                    NI_ShapeFind.Max2 = Convert.ToInt32(N3.Value)
                    NI_ShapeFind.Min2 = Convert.ToInt32(N4.Value)
                    NI_ShapeFind.RotationAngleRange = Convert.ToInt32(N5.Value)
                    NI_ShapeFind.MinScore = Convert.ToInt32(N6.Value)
                    NI_ShapeFind.Threshold = Convert.ToInt32(N10.Value)
                    NI_ShapeFind.MinLength = Convert.ToInt32(N11.Value)
                    NI_ShapeFind.Size = Convert.ToInt32(N12.Value)
                    NI_ShapeFind.MaxGap = Convert.ToInt32(N13.Value)
                    ' Contrast's index is cast to NiCamera.ShapeType. Strategy is not read in this
                    ' mode.
                    NI_ShapeFind.Shape = CType(Contrast.SelectedIndex, NiCamera.ShapeType)
                    NI_ShapeFind.Search_Top = Convert.ToInt32(N20.Value)
                    NI_ShapeFind.Search_Left = Convert.ToInt32(N21.Value)
                    NI_ShapeFind.Search_Width = Convert.ToInt32(N22.Value)
                    NI_ShapeFind.Search_High = Convert.ToInt32(N23.Value)
                    NI_ShapeFind.ErEN = ER.Checked
                    NI_ShapeFind.MorphologyEN = Morphology.Checked
                    SetINI(VisionKey & CStr(NiCamera.CameraNum), Num, NI_ShapeFind.GetString, AppDataPath & "\" & CInt(DT(Product1.Addr).S) & "\NI_v2.xml")
                Case 8
                    NI_FindStraightEdge.X = Convert.ToInt32(N1.Value)
                    NI_FindStraightEdge.Y = Convert.ToInt32(N2.Value)
                    NI_FindStraightEdge.Width = Convert.ToInt32(N3.Value)
                    NI_FindStraightEdge.Height = Convert.ToInt32(N4.Value)
                    NI_FindStraightEdge.Angle = Convert.ToDouble(N5.Value)
                    ' The numeric value of N6 is cast straight to EdgePolaritySearchMode, so it
                    ' must equal the value of an existing member.
                    NI_FindStraightEdge.Polarity = CType(Convert.ToInt32(N6.Value), EdgePolaritySearchMode)
                    ' N10 to N13 become Threshold, KernelSize, ProjectionWidth and StepSize.
                    NI_FindStraightEdge.Threshold = Convert.ToInt32(N10.Value)
                    NI_FindStraightEdge.KernelSize = Convert.ToInt32(N11.Value)
                    NI_FindStraightEdge.ProjectionWidth = Convert.ToInt32(N12.Value)
                    NI_FindStraightEdge.StepSize = Convert.ToInt32(N13.Value)
                    ' Contrast chooses the StraightEdgeSearchMode and Strategy the RakeDirection,
                    ' both as unchecked casts of the list index.
                    NI_FindStraightEdge.SearchMode = CType(Contrast.SelectedIndex, StraightEdgeSearchMode)
                    NI_FindStraightEdge.Direction = CType(Strategy.SelectedIndex, Analysis.RakeDirection)
                    NI_FindStraightEdge.ErEN = ER.Checked
                    NI_FindStraightEdge.MorphologyEN = Morphology.Checked
                    SetINI(VisionKey & CStr(NiCamera.CameraNum), Num, NI_FindStraightEdge.GetString, AppDataPath & "\" & CInt(DT(Product1.Addr).S) & "\NI_v2.xml")
                Case 9
                    ' N1 to N4 become X, Y, InnerRadius and OuterRadius.
                    NI_FindCircularEdge.X = Convert.ToInt32(N1.Value)
                    NI_FindCircularEdge.Y = Convert.ToInt32(N2.Value)
                    NI_FindCircularEdge.InnerRadius = Convert.ToInt32(N3.Value)
                    NI_FindCircularEdge.OuterRadius = Convert.ToInt32(N4.Value)
                    ' StartAngle and EndAngle go through Convert.ToInt32, unlike Angle in modes 5,
                    ' 6 and 8. A fraction is therefore rounded with ties to even, so 30.5 becomes
                    ' 30 and 31.5 becomes 32.
                    NI_FindCircularEdge.StartAngle = Convert.ToInt32(N5.Value)
                    NI_FindCircularEdge.EndAngle = Convert.ToInt32(N6.Value)
                    NI_FindCircularEdge.MinimumThreshold = Convert.ToInt32(N10.Value)
                    NI_FindCircularEdge.KernelSize = Convert.ToInt32(N11.Value)
                    NI_FindCircularEdge.Width = Convert.ToInt32(N12.Value)
                    NI_FindCircularEdge.StepSize = Convert.ToInt32(N13.Value)
                    ' Here Contrast supplies the direction and Strategy the process type. This is
                    ' the reverse of mode 4, where Contrast supplies the process type.
                    NI_FindCircularEdge.direction = CType(Contrast.SelectedIndex, SpokeDirection)
                    NI_FindCircularEdge.ProcessType = CType(Strategy.SelectedIndex, RakeProcessType)
                    NI_FindCircularEdge.ErEN = ER.Checked
                    NI_FindCircularEdge.MorphologyEN = Morphology.Checked
                    SetINI(VisionKey & CStr(NiCamera.CameraNum), Num, NI_FindCircularEdge.GetString, AppDataPath & "\" & CInt(DT(Product1.Addr).S) & "\NI_v2.xml")
                Case 10
                    ' Max, Min, Mode and IncludedAngleErr come from N1 to N4. Mode is stored as a
                    ' plain integer, not through an enum cast.
                    NI_LineCrossover.Max = Convert.ToInt32(N1.Value)
                    NI_LineCrossover.Min = Convert.ToInt32(N2.Value)
                    NI_LineCrossover.Mode = Convert.ToInt32(N3.Value)
                    NI_LineCrossover.IncludedAngleErr = Convert.ToInt32(N4.Value)
                    NI_LineCrossover.RotationAngleRange = Convert.ToInt32(N5.Value)
                    NI_LineCrossover.MinScore = Convert.ToInt32(N6.Value)
                    NI_LineCrossover.Threshold = Convert.ToInt32(N10.Value)
                    NI_LineCrossover.MinLength = Convert.ToInt32(N11.Value)
                    NI_LineCrossover.Size = Convert.ToInt32(N12.Value)
                    NI_LineCrossover.MaxGap = Convert.ToInt32(N13.Value)
                    NI_LineCrossover.ErEN = ER.Checked
                    NI_LineCrossover.MorphologyEN = Morphology.Checked
                    NI_LineCrossover.Search_Top = Convert.ToInt32(N20.Value)
                    NI_LineCrossover.Search_Left = Convert.ToInt32(N21.Value)
                    NI_LineCrossover.Search_Width = Convert.ToInt32(N22.Value)
                    NI_LineCrossover.Search_High = Convert.ToInt32(N23.Value)
                    NI_LineCrossover.ErEN = ER.Checked
                    NI_LineCrossover.MorphologyEN = Morphology.Checked
                    SetINI(VisionKey & CStr(NiCamera.CameraNum), Num, NI_LineCrossover.GetString, AppDataPath & "\" & CInt(DT(Product1.Addr).S) & "\NI_v2.xml")
                Case 11
                    ' Mode 11 saves only Num1, Num2, IncludedAngleErr and the two flags. It has no
                    ' search rectangle and ignores both lists.
                    NI_LineCrossover1.Num1 = Convert.ToInt32(N1.Value)
                    NI_LineCrossover1.Num2 = Convert.ToInt32(N2.Value)
                    NI_LineCrossover1.IncludedAngleErr = Convert.ToInt32(N3.Value)
                    NI_LineCrossover1.ErEN = ER.Checked
                    NI_LineCrossover1.MorphologyEN = Morphology.Checked
                    SetINI(VisionKey & CStr(NiCamera.CameraNum), Num, NI_LineCrossover1.GetString, AppDataPath & "\" & CInt(DT(Product1.Addr).S) & "\NI_v2.xml")
                Case 12
                    ' N1 and N2 give LineNum and AcceptanceLevel. N10 to N13 give ErosionCount,
                    ' MinimumCharSpacing, Vertical and Horizontal.
                    NI_OCRSession.LineNum = Convert.ToInt32(N1.Value)
                    NI_OCRSession.AcceptanceLevel = Convert.ToInt32(N2.Value)
                    NI_OCRSession.ErosionCount = Convert.ToInt32(N10.Value)
                    NI_OCRSession.MinimumCharSpacing = Convert.ToInt32(N11.Value)
                    NI_OCRSession.Vertical = Convert.ToInt32(N12.Value)
                    NI_OCRSession.Horizontal = Convert.ToInt32(N13.Value)
                    NI_OCRSession.Mode = CType(Contrast.SelectedIndex, OcrThresholdMode)
                    ' DarkCharacters takes Strategy.SelectedIndex directly, without the CType that
                    ' Mode gets from Contrast. Its stored value therefore depends only on the
                    ' list's item order.
                    NI_OCRSession.DarkCharacters = Strategy.SelectedIndex
                    NI_OCRSession.Search_Top = Convert.ToInt32(N20.Value)
                    NI_OCRSession.Search_Left = Convert.ToInt32(N21.Value)
                    NI_OCRSession.Search_Width = Convert.ToInt32(N22.Value)
                    NI_OCRSession.Search_High = Convert.ToInt32(N23.Value)
                    NI_OCRSession.ErEN = ER.Checked
                    NI_OCRSession.MorphologyEN = Morphology.Checked
                    SetINI(VisionKey & CStr(NiCamera.CameraNum), Num, NI_OCRSession.GetString, AppDataPath & "\" & CInt(DT(Product1.Addr).S) & "\NI_v2.xml")
                Case 13
                    ' Mode 13 saves just the search rectangle and the two flags. N1 to N13 and
                    ' both lists are ignored, as in mode 16.
                    NI_Barcode.Search_Top = Convert.ToInt32(N20.Value)
                    NI_Barcode.Search_Left = Convert.ToInt32(N21.Value)
                    NI_Barcode.Search_Width = Convert.ToInt32(N22.Value)
                    NI_Barcode.Search_High = Convert.ToInt32(N23.Value)
                    NI_Barcode.ErEN = ER.Checked
                    NI_Barcode.MorphologyEN = Morphology.Checked
                    SetINI(VisionKey & CStr(NiCamera.CameraNum), Num, NI_Barcode.GetString, AppDataPath & "\" & CInt(DT(Product1.Addr).S) & "\NI_v2.xml")
                Case 14
                    ' Max, Min, Integrity and MaxIterations come from N1 to N4.
                    NI_MatrixBarcode.Max = Convert.ToInt32(N1.Value)
                    NI_MatrixBarcode.Min = Convert.ToInt32(N2.Value)
                    NI_MatrixBarcode.Integrity = Convert.ToInt32(N3.Value)
                    NI_MatrixBarcode.MaxIterations = Convert.ToInt32(N4.Value)
                    ' In this mode Threshold comes from N5, while modes 2, 3, 5, 6, 7, 8 and 10
                    ' take it from N10.
                    NI_MatrixBarcode.Threshold = Convert.ToInt32(N5.Value)
                    NI_MatrixBarcode.Search_Top = Convert.ToInt32(N20.Value)
                    NI_MatrixBarcode.Search_Left = Convert.ToInt32(N21.Value)
                    NI_MatrixBarcode.Search_Width = Convert.ToInt32(N22.Value)
                    NI_MatrixBarcode.Search_High = Convert.ToInt32(N23.Value)
                    NI_MatrixBarcode.ErEN = ER.Checked
                    NI_MatrixBarcode.MorphologyEN = Morphology.Checked
                    SetINI(VisionKey & CStr(NiCamera.CameraNum), Num, NI_MatrixBarcode.GetString, AppDataPath & "\" & CInt(DT(Product1.Addr).S) & "\NI_v2.xml")
                Case 15
                    ' EdgeThreshold takes N10. N1 to N6 are not read for this mode.
                    NI_QRCode.EdgeThreshold = Convert.ToInt32(N10.Value)
                    ' Only 0, 1 and 2 are mapped; any other value leaves Polarity as it was.
                    Select Case N11.Value
                        Case 0
                            NI_QRCode.Polarity = QRPolarity.AutoDetect
                        Case 1
                            NI_QRCode.Polarity = QRPolarity.BlackOnWhite
                        Case 2
                            NI_QRCode.Polarity = QRPolarity.WhiteOnBlack
                    End Select
                    ' Only indexes 0 to 3 are mapped; any other index, including -1, leaves
                    ' Dimensions as it was.
                    Select Case Contrast.SelectedIndex
                        Case 0
                            NI_QRCode.Dimensions = QRDimension.AutoDetect
                        Case 1
                            NI_QRCode.Dimensions = QRDimension.Size21x21
                        Case 2
                            NI_QRCode.Dimensions = QRDimension.Size25x25
                        Case 3
                            NI_QRCode.Dimensions = QRDimension.Size29x29
                    End Select
                    ' ModelType is a direct cast of Strategy's index, unlike Dimensions above. An
                    ' index of -1 therefore gives an undefined QRModelType instead of keeping the
                    ' old value.
                    NI_QRCode.ModelType = CType(Strategy.SelectedIndex, QRModelType)
                    NI_QRCode.Search_Top = Convert.ToInt32(N20.Value)
                    NI_QRCode.Search_Left = Convert.ToInt32(N21.Value)
                    NI_QRCode.Search_Width = Convert.ToInt32(N22.Value)
                    NI_QRCode.Search_High = Convert.ToInt32(N23.Value)
                    NI_QRCode.ErEN = ER.Checked
                    NI_QRCode.MorphologyEN = Morphology.Checked
                    SetINI(VisionKey & CStr(NiCamera.CameraNum), Num, NI_QRCode.GetString, AppDataPath & "\" & CInt(DT(Product1.Addr).S) & "\NI_v2.xml")
                Case 16
                    ' Same fields as mode 13: only the rectangle and the two flags are saved.
                    NI_PDF417Barcode.Search_Top = Convert.ToInt32(N20.Value)
                    NI_PDF417Barcode.Search_Left = Convert.ToInt32(N21.Value)
                    NI_PDF417Barcode.Search_Width = Convert.ToInt32(N22.Value)
                    NI_PDF417Barcode.Search_High = Convert.ToInt32(N23.Value)
                    NI_PDF417Barcode.ErEN = ER.Checked
                    NI_PDF417Barcode.MorphologyEN = Morphology.Checked
                    SetINI(VisionKey & CStr(NiCamera.CameraNum), Num, NI_PDF417Barcode.GetString, AppDataPath & "\" & CInt(DT(Product1.Addr).S) & "\NI_v2.xml")
                Case 17
                    ' Width and GrabNum take N10 and N11.
                    NI_VeriCode.Width = Convert.ToInt32(N10.Value)
                    NI_VeriCode.GrabNum = Convert.ToInt32(N11.Value)
                    ' Cell stores the raw Contrast index, so the item order of Contrast defines
                    ' the stored value.
                    NI_VeriCode.Cell = Contrast.SelectedIndex
                    ' LightType, unlike Cell, is cast from Strategy to VeriCodeLightType.
                    NI_VeriCode.LightType = CType(Strategy.SelectedIndex, VeriCodeLightType)
                    NI_VeriCode.Search_Top = Convert.ToInt32(N20.Value)
                    NI_VeriCode.Search_Left = Convert.ToInt32(N21.Value)
                    NI_VeriCode.Search_Width = Convert.ToInt32(N22.Value)
                    NI_VeriCode.Search_High = Convert.ToInt32(N23.Value)
                    NI_VeriCode.ErEN = ER.Checked
                    NI_VeriCode.MorphologyEN = Morphology.Checked
                    SetINI(VisionKey & CStr(NiCamera.CameraNum), Num, NI_VeriCode.GetString, AppDataPath & "\" & CInt(DT(Product1.Addr).S) & "\NI_v2.xml")
                Case 18
                    ' Convert.ToInt16 throws OverflowException outside -32768 to 32767, which
                    ' cancels the close.
                    NI_Multi.T0 = Convert.ToInt16(N1.Value)
                    ' N2 to N6 fill T1 to T5 in order, each with the same Int16 range limit as T0.
                    NI_Multi.T1 = Convert.ToInt16(N2.Value)
                    NI_Multi.T2 = Convert.ToInt16(N3.Value)
                    NI_Multi.T3 = Convert.ToInt16(N4.Value)
                    NI_Multi.T4 = Convert.ToInt16(N5.Value)
                    NI_Multi.T5 = Convert.ToInt16(N6.Value)
                    ' Mode 18 stores neither ErEN nor MorphologyEN and has no search rectangle.
                    ' Only T0 to T5 go into its entry.
                    SetINI(VisionKey & CStr(NiCamera.CameraNum), Num, NI_Multi.GetString, AppDataPath & "\" & CInt(DT(Product1.Addr).S) & "\NI_v2.xml")
                Case 0
                    ' No tool selected: an empty entry is stored for this camera.
                    SetINI(VisionKey & CStr(NiCamera.CameraNum), Num, "", AppDataPath & "\" & CInt(DT(Product1.Addr).S) & "\NI_v2.xml")
            End Select

            '注销视觉系统连接
            If MessgForm IsNot Nothing Then MessgForm.Close()

            ' Reached only when no branch above cancelled the close. The second viewer's ROI and
            ' overlays are cleared and its image disposed before the viewer itself is disposed.
            AxCWIMAQViewer1.Dispose()
            AxCWIMAQViewer2.Roi.Clear()
            AxCWIMAQViewer2.Image.Overlays.Default.Clear()
            AxCWIMAQViewer2.Image.Dispose()
            AxCWIMAQViewer2.Dispose()

            ' Cleared only after every SetINI call, since each one reads NiCamera.CameraNum to
            ' build the section name, and after Timer1 stops, since its tick reads NiCamera.
            Timer1.Stop()
            NiCamera = Nothing
        Catch ex As Exception
            ' The window stays open after an error, so it is enabled again to accept input.
            Me.Enabled = True
            ' Only the caption changes with the language. Both branches show the full exception
            ' text.
            Select Case SysLanguage
                Case LanguageEnum.英文
                    ' ex.ToString includes the exception type, message and stack trace.
                    MsgBox(ex.ToString, MsgBoxStyle.OkOnly, "Exception:")
                Case Else
                    MsgBox(ex.ToString, MsgBoxStyle.OkOnly, "异常:")
            End Select
            ' Any exception keeps the window open so closing can be retried. This includes a
            ' failed write of the settings file and a failed conversion.
            e.Cancel = True
        End Try
    End Sub

End Class
