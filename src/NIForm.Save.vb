Imports DvPro
Imports KT_Viewer
Imports NationalInstruments.Vision
Imports NationalInstruments.Vision.Analysis
Imports TrajectoryAlgorithms
Imports halcon
Imports halcondotnet
Imports Kintai.Logging.NLog
Imports Kintai.Core
Imports Kintai.Repository.FreeSql
Imports System.Windows.Forms.LinkLabel
Imports mscorlib
Imports Kintai.App
Imports Kintai.Repository
Imports DB_Form
Imports NationalInstruments.Vision.Acquisition.Imaqdx
Imports System.Runtime.InteropServices
Imports VeriCodeDotNet
Imports System.Xml.Serialization
Imports System.Drawing.Imaging
Imports System.Collections.Concurrent

Partial Public Class NIForm
    Inherits PLCForm

#Region "Base General Converion"
    ''' <summary>
    ''' Writes the parameters of the tool chosen in Mode into the current product's INI file under
    ''' this camera's section. For modes 1 to 3 it then asks about an empty filter result and saves.
    ''' Save is disabled only when the whole chosen branch completes without an exception or an Exit
    ''' Sub.
    ''' </summary>
    Private Sub 保存_Click(sender As Object, e As EventArgs) Handles 保存.Click
        ' Every step below, including building the INI path, runs inside this Try. The path joins
        ' AppDataPath, the product number and NI.ini. With AppDataPath C:\Data and a product value
        ' of "3", the file is C:\Data\3\NI.ini, the section for camera 2 is 相机2 and the key is
        ' Num. CInt on a product value that is not numeric throws and ends in the failed-save
        ' message.
        Try
            ' The ROI is cleared before anything else. It is gone from the first viewer even when
            ' the save is declined or fails.
            AxCWIMAQViewer1.Roi.Clear()

            ' Each mode reuses N1..N23, Contrast and Strategy for different fields, so the layout
            ' shown for a mode must match its branch. For example, Contrast sets Algorithm in mode
            ' 1, Contrast in mode 2 and ProcessType in mode 4.
            Select Case Mode.SelectedIndex

                ' An index of -1 (no selection) or above 18 matches no Case. Then nothing is
                ' written, yet the line after End Select still disables Save.
                Case 1
                    ' Convert.ToInt32 rounds to the nearest integer with ties to even, so 2.5
                    ' becomes 2 and 3.5 becomes 4. A value outside the Int32 range throws and ends
                    ' in the save-failed message.
                    NI_Pattern.X_Offset = Convert.ToInt32(N1.Value)
                    ' N1 and N2 hold the X and Y offsets in modes 1 to 3. Modes 4, 5, 6, 8 and 9
                    ' read the same two controls as coordinates, while modes 7, 10, 11, 12, 14 and
                    ' 18 use them for other fields.
                    NI_Pattern.Y_Offset = Convert.ToInt32(N2.Value)
                    ' N3 is MinScore here. Modes 7 and 10 take the score from N6 instead, so a
                    ' control cannot be assumed to mean the same thing from one mode to the next.
                    NI_Pattern.MinScore = Convert.ToInt32(N3.Value)
                    NI_Pattern.SearchNum = Convert.ToInt32(N4.Value)
                    NI_Pattern.RotationAngleRange = Convert.ToInt32(N5.Value)
                    ' Mode 1 stores N6 as Level, while modes 2 and 3 store the same control as
                    ' ScaleRange.
                    NI_Pattern.Level = Convert.ToInt32(N6.Value)
                    ' Check-box states are copied straight as Booleans, with no conversion step.
                    NI_Pattern.SubPixelAccuracy = SubPixelAccuracy.Checked

                    ' N20 to N23 give Top, Left, Width and High of the search rectangle in every
                    ' mode that has one: 1, 2, 3, 7, 10, 12, 13, 14, 15, 16 and 17. The values are
                    ' stored as converted, with no range check here.
                    NI_Pattern.Search_Top = Convert.ToInt32(N20.Value)
                    NI_Pattern.Search_Left = Convert.ToInt32(N21.Value)
                    NI_Pattern.Search_Width = Convert.ToInt32(N22.Value)
                    NI_Pattern.Search_High = Convert.ToInt32(N23.Value)
                    ' Modes 1 to 17 each copy ER and Morphology into their tool object, so these
                    ' two check boxes mean the same in every mode that has them.
                    NI_Pattern.ErEN = ER.Checked
                    NI_Pattern.MorphologyEN = Morphology.Checked
                    ' The combo index is stored as it is. With no item selected it is -1, and that
                    ' -1 is what Algorithm receives.
                    NI_Pattern.Algorithm = Contrast.SelectedIndex



                    ' The tool string is written here, before the empty-area check, so answering
                    ' No below exits with this value already in the file. The Save button stays
                    ' enabled in that case.
                    Call SetINI("相机" & NiCamera.CameraNum, Num, NI_Pattern.GetString, AppDataPath & "\" & (CInt(PLC.DT(PLC.Product1.Addr).S)) & "\NI.ini")

                    ' Any SysLanguage other than English gets the Chinese texts.
                    Select Case SysLanguage
                        Case LanguageEnum.英文
                            ' Only modes 1 to 3 run this check, show the progress window and call
                            ' SaveFile. Every other mode writes only the INI entry. An image with
                            ' zero width or height means the gray-value filter found no area.
                            If AxCWIMAQViewer2.Image.Width = 0 Or AxCWIMAQViewer2.Image.Height = 0 Then
                                ' MsgBox style 4 is Yes/No and 6 is the Yes result. Yes replaces
                                ' the entry just written with an empty string, the same value that
                                ' mode 0 writes.
                                If MsgBox("The Gray value area does not filter out any effective Area,are you determined try to ues this Shape Gray value", 4, "Hint") = 6 Then
                                    ' After a Yes, control leaves the Select and reaches the line
                                    ' that disables Save. On this path SaveFile is not called and
                                    ' no progress window is shown.
                                    Call SetINI("相机" & NiCamera.CameraNum, Num, "", AppDataPath & "\" & (CInt(PLC.DT(PLC.Product1.Addr).S)) & "\NI.ini")
                                Else
                                    ' Exit Sub inside Try still runs Finally, so the form is
                                    ' enabled again. The line that disables Save is skipped, so
                                    ' the operator can save again.
                                    Exit Sub
                                End If
                            Else
                                ' Only the English branch checks that Save is enabled. The Chinese
                                ' branch shows the progress window and saves regardless.
                                If 保存.Enabled = True Then
                                    ' The new window replaces the reference held in the MessgForm
                                    ' field. Its str is set before Show and Refresh, so the text
                                    ' is in place when the window first paints.
                                    MessgForm = New MessgForm
                                    MessgForm.str = "Saving Now..."
                                    MessgForm.Show()
                                    ' Refresh paints the message before SaveFile blocks the UI
                                    ' thread. Without it the window could stay unpainted until the
                                    ' save returns.
                                    MessgForm.Refresh()
                                    ' All six SaveFile calls in this method pass False. If
                                    ' SaveFile throws, the INI entry above is already written,
                                    ' Save stays enabled and the failed-save message appears.
                                    Call SaveFile(False)
                                End If
                            End If
                        ' This branch mirrors the English one with Chinese texts. A change to the
                        ' check or the prompt must be made in both branches, and again in modes 2
                        ' and 3.
                        Case Else
                            ' The test looks only at the second viewer's image size. The first
                            ' viewer, whose ROI was cleared above, is not consulted.
                            If AxCWIMAQViewer2.Image.Width = 0 Or AxCWIMAQViewer2.Image.Height = 0 Then
                                ' This prompt uses the same Yes/No style 4 and Yes result 6 as the
                                ' English one. Yes blanks the entry; No exits with the tool string
                                ' still stored.
                                If MsgBox("灰度值区域未过滤出任何一个有效Area，确定要使用此模板的灰度值吗？", 4, "提示") = 6 Then
                                    Call SetINI("相机" & NiCamera.CameraNum, Num, "", AppDataPath & "\" & (CInt(PLC.DT(PLC.Product1.Addr).S)) & "\NI.ini")
                                Else
                                    Exit Sub
                                End If
                            Else
                                MessgForm = New MessgForm
                                MessgForm.str = "数据保存中..."
                                MessgForm.Show()
                                MessgForm.Refresh()
                                Call SaveFile(False)
                            End If
                    End Select

                ' Mode 2 fills the same offset, score, count, rotation and search fields as mode 1
                ' but stores N6 as ScaleRange. It adds N10 to N12 as edge settings and reads both
                ' Contrast and Strategy.
                Case 2
                    NI_Geometric.X_Offset = Convert.ToInt32(N1.Value)
                    NI_Geometric.Y_Offset = Convert.ToInt32(N2.Value)
                    NI_Geometric.MinScore = Convert.ToInt32(N3.Value)
                    ' SearchNum comes from N4 in modes 1 to 3. In mode 4 the same control is
                    ' Y_End, in mode 14 MaxIterations and in modes 5, 6 and 8 Height.
                    NI_Geometric.SearchNum = Convert.ToInt32(N4.Value)
                    NI_Geometric.RotationAngleRange = Convert.ToInt32(N5.Value)
                    NI_Geometric.ScaleRange = Convert.ToInt32(N6.Value)
                    NI_Geometric.SubPixelAccuracy = SubPixelAccuracy.Checked

                    ' Threshold, MinLength and Size come from N10, N11 and N12, the same controls
                    ' that modes 3, 5, 7 and 10 use for those three fields.
                    NI_Geometric.Threshold = Convert.ToInt32(N10.Value)
                    NI_Geometric.MinLength = Convert.ToInt32(N11.Value)
                    NI_Geometric.Size = Convert.ToInt32(N12.Value)

                    NI_Geometric.Contrast = Contrast.SelectedIndex
                    ' Strategy is read only by modes 2, 5, 8, 9, 12, 15 and 17. In every other
                    ' mode its selection has no effect.
                    NI_Geometric.Strategy = Strategy.SelectedIndex
                    NI_Geometric.Search_Top = Convert.ToInt32(N20.Value)
                    NI_Geometric.Search_Left = Convert.ToInt32(N21.Value)
                    NI_Geometric.Search_Width = Convert.ToInt32(N22.Value)
                    NI_Geometric.Search_High = Convert.ToInt32(N23.Value)
                    NI_Geometric.ErEN = ER.Checked
                    NI_Geometric.MorphologyEN = Morphology.Checked

                    ' The prompt and save steps that follow copy mode 1's, with the same Yes, No
                    ' and Save-enabled outcomes.
                    Call SetINI("相机" & NiCamera.CameraNum, Num, NI_Geometric.GetString, AppDataPath & "\" & (CInt(PLC.DT(PLC.Product1.Addr).S)) & "\NI.ini")

                    Select Case SysLanguage
                        Case LanguageEnum.英文
                            If AxCWIMAQViewer2.Image.Width = 0 Or AxCWIMAQViewer2.Image.Height = 0 Then
                                If MsgBox("The Gray value area does not filter out any effective Area,are you determined try to ues this Shape Gray value", 4, "Hint") = 6 Then
                                    Call SetINI("相机" & NiCamera.CameraNum, Num, "", AppDataPath & "\" & (CInt(PLC.DT(PLC.Product1.Addr).S)) & "\NI.ini")
                                Else
                                    Exit Sub
                                End If
                            Else
                                If 保存.Enabled = True Then
                                    MessgForm = New MessgForm
                                    MessgForm.str = "Saving Now..."
                                    MessgForm.Show()
                                    MessgForm.Refresh()
                                    Call SaveFile(False)
                                End If
                            End If
                        Case Else
                            If AxCWIMAQViewer2.Image.Width = 0 Or AxCWIMAQViewer2.Image.Height = 0 Then
                                If MsgBox("灰度值区域未过滤出任何一个有效Area，确定要使用此模板的灰度值吗？", 4, "提示") = 6 Then
                                    Call SetINI("相机" & NiCamera.CameraNum, Num, "", AppDataPath & "\" & (CInt(PLC.DT(PLC.Product1.Addr).S)) & "\NI.ini")
                                Else
                                    Exit Sub
                                End If
                            Else
                                MessgForm = New MessgForm
                                MessgForm.str = "数据保存中..."
                                MessgForm.Show()
                                MessgForm.Refresh()
                                Call SaveFile(False)
                            End If
                    End Select

                ' Mode 3 maps N1 to N12 exactly as mode 2 does but reads neither Contrast nor
                ' Strategy, so those two selections do nothing in this mode.
                Case 3
                    NI_Feature.X_Offset = Convert.ToInt32(N1.Value)
                    NI_Feature.Y_Offset = Convert.ToInt32(N2.Value)
                    NI_Feature.MinScore = Convert.ToInt32(N3.Value)
                    NI_Feature.SearchNum = Convert.ToInt32(N4.Value)
                    NI_Feature.RotationAngleRange = Convert.ToInt32(N5.Value)
                    NI_Feature.ScaleRange = Convert.ToInt32(N6.Value)
                    NI_Feature.SubPixelAccuracy = SubPixelAccuracy.Checked

                    NI_Feature.Threshold = Convert.ToInt32(N10.Value)
                    NI_Feature.MinLength = Convert.ToInt32(N11.Value)
                    NI_Feature.Size = Convert.ToInt32(N12.Value)

                    NI_Feature.Search_Top = Convert.ToInt32(N20.Value)
                    NI_Feature.Search_Left = Convert.ToInt32(N21.Value)
                    NI_Feature.Search_Width = Convert.ToInt32(N22.Value)
                    NI_Feature.Search_High = Convert.ToInt32(N23.Value)
                    NI_Feature.ErEN = ER.Checked
                    NI_Feature.MorphologyEN = Morphology.Checked

                    ' The order is the same as in modes 1 and 2: write, then prompt, then save.
                    ' The three branches differ only in which tool object supplies the string.
                    Call SetINI("相机" & NiCamera.CameraNum, Num, NI_Feature.GetString, AppDataPath & "\" & (CInt(PLC.DT(PLC.Product1.Addr).S)) & "\NI.ini")

                    Select Case SysLanguage
                        Case LanguageEnum.英文
                            If AxCWIMAQViewer2.Image.Width = 0 Or AxCWIMAQViewer2.Image.Height = 0 Then
                                If MsgBox("The Gray value area does not filter out any effective Area,are you determined try to ues this Shape Gray value", 4, "Hint") = 6 Then
                                    Call SetINI("相机" & NiCamera.CameraNum, Num, "", AppDataPath & "\" & (CInt(PLC.DT(PLC.Product1.Addr).S)) & "\NI.ini")
                                Else
                                    Exit Sub
                                End If
                            Else
                                If 保存.Enabled = True Then
                                    MessgForm = New MessgForm
                                    MessgForm.str = "Saving Now..."
                                    MessgForm.Show()
                                    MessgForm.Refresh()
                                    Call SaveFile(False)
                                End If
                            End If
                        Case Else
                            If AxCWIMAQViewer2.Image.Width = 0 Or AxCWIMAQViewer2.Image.Height = 0 Then
                                If MsgBox("灰度值区域未过滤出任何一个有效Area，确定要使用此模板的灰度值吗？", 4, "提示") = 6 Then
                                    Call SetINI("相机" & NiCamera.CameraNum, Num, "", AppDataPath & "\" & (CInt(PLC.DT(PLC.Product1.Addr).S)) & "\NI.ini")
                                Else
                                    Exit Sub
                                End If
                            Else
                                MessgForm = New MessgForm
                                MessgForm.str = "数据保存中..."
                                MessgForm.Show()
                                MessgForm.Refresh()
                                Call SaveFile(False)
                            End If
                    End Select

                ' In the edge mode, N1 to N4 give a start point and an end point rather than
                ' offsets and search limits. N5 and N6 are not read.
                Case 4
                    NI_EdgeTool.X_Start = Convert.ToInt32(N1.Value)
                    NI_EdgeTool.Y_Start = Convert.ToInt32(N2.Value)
                    NI_EdgeTool.X_End = Convert.ToInt32(N3.Value)
                    NI_EdgeTool.Y_End = Convert.ToInt32(N4.Value)
                    NI_EdgeTool.MinimumThreshold = Convert.ToInt32(N10.Value)
                    NI_EdgeTool.KernelSize = Convert.ToInt32(N11.Value)
                    NI_EdgeTool.Width = Convert.ToInt32(N12.Value)
                    ' N13 is read only by modes 4, 7, 8, 9, 10 and 12. The pattern, geometric and
                    ' feature tools ignore it.
                    NI_EdgeTool.StepSize = Convert.ToInt32(N13.Value)
                    NI_EdgeTool.ProcessType = Contrast.SelectedIndex
                    NI_EdgeTool.ErEN = ER.Checked
                    NI_EdgeTool.MorphologyEN = Morphology.Checked
                    ' Edge and later modes write just this entry, with no empty-area prompt and no
                    ' SaveFile call.
                    Call SetINI("相机" & NiCamera.CameraNum, Num, NI_EdgeTool.GetString, AppDataPath & "\" & (CInt(PLC.DT(PLC.Product1.Addr).S)) & "\NI.ini")

                ' Mode 5 describes a rectangle by X, Y, Width and Height in N1 to N4, plus an
                ' angle in N5. It takes no separate search rectangle from N20 to N23.
                Case 5
                    NI_ExtractContour.X = Convert.ToInt32(N1.Value)
                    NI_ExtractContour.Y = Convert.ToInt32(N2.Value)
                    NI_ExtractContour.Width = Convert.ToInt32(N3.Value)
                    NI_ExtractContour.Height = Convert.ToInt32(N4.Value)
                    NI_ExtractContour.Angle = Convert.ToDouble(N5.Value)
                    NI_ExtractContour.Threshold = Convert.ToInt32(N10.Value)
                    NI_ExtractContour.MinLength = Convert.ToInt32(N11.Value)
                    NI_ExtractContour.Size = Convert.ToInt32(N12.Value)
                    NI_ExtractContour.Selection = Contrast.SelectedIndex
                    NI_ExtractContour.Direction = Strategy.SelectedIndex
                    NI_ExtractContour.ErEN = ER.Checked
                    NI_ExtractContour.MorphologyEN = Morphology.Checked
                    ' Modes 4 to 18 all write their string with this same section, key and path.
                    ' Each reaches the Save-disabling line unless a conversion or the write
                    ' throws.
                    Call SetINI("相机" & NiCamera.CameraNum, Num, NI_ExtractContour.GetString, AppDataPath & "\" & (CInt(PLC.DT(PLC.Product1.Addr).S)) & "\NI.ini")

                ' Mode 6 shares mode 5's rectangle and angle layout. Here N11 becomes KernelSize
                ' instead of MinLength, and Strategy is not read.
                Case 6
                    NI_Clamp.X = Convert.ToInt32(N1.Value)
                    NI_Clamp.Y = Convert.ToInt32(N2.Value)
                    NI_Clamp.Width = Convert.ToInt32(N3.Value)
                    NI_Clamp.Height = Convert.ToInt32(N4.Value)
                    NI_Clamp.Angle = Convert.ToDouble(N5.Value)
                    NI_Clamp.Threshold = Convert.ToInt32(N10.Value)
                    NI_Clamp.KernelSize = Convert.ToInt32(N11.Value)
                    NI_Clamp.Size = Convert.ToInt32(N12.Value)
                    NI_Clamp.Selection = Contrast.SelectedIndex
                    NI_Clamp.ErEN = ER.Checked
                    NI_Clamp.MorphologyEN = Morphology.Checked
                    Call SetINI("相机" & NiCamera.CameraNum, Num, NI_Clamp.GetString, AppDataPath & "\" & (CInt(PLC.DT(PLC.Product1.Addr).S)) & "\NI.ini")

                ' N1 to N4 hold two Max/Min pairs in the order Max1, Min1, Max2, Min2, and they
                ' are stored as entered. N5 and N6 then give the rotation range and the score,
                ' unlike mode 1, where N3 is the score.
                Case 7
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
                    ' Shape receives the raw Contrast index, including -1 when nothing is
                    ' selected.
                    NI_ShapeFind.Shape = Contrast.SelectedIndex

                    NI_ShapeFind.Search_Top = Convert.ToInt32(N20.Value)
                    NI_ShapeFind.Search_Left = Convert.ToInt32(N21.Value)
                    NI_ShapeFind.Search_Width = Convert.ToInt32(N22.Value)
                    NI_ShapeFind.Search_High = Convert.ToInt32(N23.Value)
                    NI_ShapeFind.ErEN = ER.Checked
                    NI_ShapeFind.MorphologyEN = Morphology.Checked
                    Call SetINI("相机" & NiCamera.CameraNum, Num, NI_ShapeFind.GetString, AppDataPath & "\" & (CInt(PLC.DT(PLC.Product1.Addr).S)) & "\NI.ini")

                ' Mode 8 uses mode 5's rectangle and angle controls, then N6 as Polarity and N10
                ' to N13 as edge settings.
                Case 8
                    NI_FindStraightEdge.X = Convert.ToInt32(N1.Value)
                    NI_FindStraightEdge.Y = Convert.ToInt32(N2.Value)
                    NI_FindStraightEdge.Width = Convert.ToInt32(N3.Value)
                    NI_FindStraightEdge.Height = Convert.ToInt32(N4.Value)
                    NI_FindStraightEdge.Angle = Convert.ToDouble(N5.Value)
                    ' Polarity is stored as a rounded number from N6. Mode 15 instead maps its
                    ' polarity value onto the QRPolarity enumeration.
                    NI_FindStraightEdge.Polarity = Convert.ToInt32(N6.Value)
                    NI_FindStraightEdge.Threshold = Convert.ToInt32(N10.Value)
                    NI_FindStraightEdge.KernelSize = Convert.ToInt32(N11.Value)
                    NI_FindStraightEdge.ProjectionWidth = Convert.ToInt32(N12.Value)
                    NI_FindStraightEdge.StepSize = Convert.ToInt32(N13.Value)
                    NI_FindStraightEdge.SearchMode = Contrast.SelectedIndex
                    NI_FindStraightEdge.Direction = Strategy.SelectedIndex
                    NI_FindStraightEdge.ErEN = ER.Checked
                    NI_FindStraightEdge.MorphologyEN = Morphology.Checked

                    Call SetINI("相机" & NiCamera.CameraNum, Num, NI_FindStraightEdge.GetString, AppDataPath & "\" & (CInt(PLC.DT(PLC.Product1.Addr).S)) & "\NI.ini")

                ' Mode 9 has no search rectangle. N1 to N6 give a position, two radii and two
                ' angles, and N10 to N13 carry the same four edge settings as mode 4.
                Case 9
                    NI_FindCircularEdge.X = Convert.ToInt32(N1.Value)
                    NI_FindCircularEdge.Y = Convert.ToInt32(N2.Value)
                    NI_FindCircularEdge.InnerRadius = Convert.ToInt32(N3.Value)
                    NI_FindCircularEdge.OuterRadius = Convert.ToInt32(N4.Value)
                    ' Both angles go through ToInt32, so unlike the Angle fields of modes 5, 6 and
                    ' 8 they lose any fraction.
                    NI_FindCircularEdge.StartAngle = Convert.ToInt32(N5.Value)
                    NI_FindCircularEdge.EndAngle = Convert.ToInt32(N6.Value)

                    NI_FindCircularEdge.MinimumThreshold = Convert.ToInt32(N10.Value)
                    NI_FindCircularEdge.KernelSize = Convert.ToInt32(N11.Value)
                    NI_FindCircularEdge.Width = Convert.ToInt32(N12.Value)
                    NI_FindCircularEdge.StepSize = Convert.ToInt32(N13.Value)
                    ' Contrast and Strategy are swapped here compared with mode 4: Contrast sets
                    ' direction and Strategy sets ProcessType.
                    NI_FindCircularEdge.direction = Contrast.SelectedIndex
                    NI_FindCircularEdge.ProcessType = Strategy.SelectedIndex

                    NI_FindCircularEdge.ErEN = ER.Checked
                    NI_FindCircularEdge.MorphologyEN = Morphology.Checked

                    Call SetINI("相机" & NiCamera.CameraNum, Num, NI_FindCircularEdge.GetString, AppDataPath & "\" & (CInt(PLC.DT(PLC.Product1.Addr).S)) & "\NI.ini")
                ' Mode 10 skips N4. N1 to N3 give Max, Min and Mode, and N5 and N6 give the
                ' rotation range and score, as in mode 7.
                Case 10
                    NI_LineCrossover.Max = Convert.ToInt32(N1.Value)
                    NI_LineCrossover.Min = Convert.ToInt32(N2.Value)
                    NI_LineCrossover.Mode = Convert.ToInt32(N3.Value)
                    NI_LineCrossover.RotationAngleRange = Convert.ToInt32(N5.Value)
                    NI_LineCrossover.MinScore = Convert.ToInt32(N6.Value)
                    ' The four edge fields from N10 to N13 match mode 7's Threshold, MinLength,
                    ' Size and MaxGap.
                    NI_LineCrossover.Threshold = Convert.ToInt32(N10.Value)
                    NI_LineCrossover.MinLength = Convert.ToInt32(N11.Value)
                    NI_LineCrossover.Size = Convert.ToInt32(N12.Value)
                    NI_LineCrossover.MaxGap = Convert.ToInt32(N13.Value)
                    NI_LineCrossover.Search_Top = Convert.ToInt32(N20.Value)
                    NI_LineCrossover.Search_Left = Convert.ToInt32(N21.Value)
                    NI_LineCrossover.Search_Width = Convert.ToInt32(N22.Value)
                    NI_LineCrossover.Search_High = Convert.ToInt32(N23.Value)
                    NI_LineCrossover.ErEN = ER.Checked
                    NI_LineCrossover.MorphologyEN = Morphology.Checked

                    Call SetINI("相机" & NiCamera.CameraNum, Num, NI_LineCrossover.GetString, AppDataPath & "\" & (CInt(PLC.DT(PLC.Product1.Addr).S)) & "\NI.ini")

                Case 11
                    NI_LineCrossover1.Num1 = Convert.ToInt32(N1.Value)
                    NI_LineCrossover1.Num2 = Convert.ToInt32(N2.Value)
                    NI_LineCrossover1.IncludedAngleErr = Convert.ToInt32(N3.Value)
                    NI_LineCrossover1.ErEN = ER.Checked
                    NI_LineCrossover1.MorphologyEN = Morphology.Checked

                    ' Mode 11 stores only three counts and the two flags. It has no search
                    ' rectangle.
                    Call SetINI("相机" & NiCamera.CameraNum, Num, NI_LineCrossover1.GetString, AppDataPath & "\" & (CInt(PLC.DT(PLC.Product1.Addr).S)) & "\NI.ini")

                ' Mode 12 reads N1, N2 and N10 to N13 but not N3 to N6. The two combo boxes give
                ' the OCR Mode and the DarkCharacters index.
                Case 12
                    NI_OCRSession.LineNum = Convert.ToInt32(N1.Value)
                    NI_OCRSession.AcceptanceLevel = Convert.ToInt32(N2.Value)
                    NI_OCRSession.ErosionCount = Convert.ToInt32(N10.Value)
                    NI_OCRSession.MinimumCharSpacing = Convert.ToInt32(N11.Value)
                    NI_OCRSession.Vertical = Convert.ToInt32(N12.Value)
                    NI_OCRSession.Horizontal = Convert.ToInt32(N13.Value)
                    NI_OCRSession.Mode = Contrast.SelectedIndex
                    ' DarkCharacters receives the Strategy index unchanged, so its meaning depends
                    ' on the order of the items in that combo box.
                    NI_OCRSession.DarkCharacters = Strategy.SelectedIndex
                    NI_OCRSession.Search_Top = Convert.ToInt32(N20.Value)
                    NI_OCRSession.Search_Left = Convert.ToInt32(N21.Value)
                    NI_OCRSession.Search_Width = Convert.ToInt32(N22.Value)
                    NI_OCRSession.Search_High = Convert.ToInt32(N23.Value)
                    NI_OCRSession.ErEN = ER.Checked
                    NI_OCRSession.MorphologyEN = Morphology.Checked

                    Call SetINI("相机" & NiCamera.CameraNum, Num, NI_OCRSession.GetString, AppDataPath & "\" & (CInt(PLC.DT(PLC.Product1.Addr).S)) & "\NI.ini")

                Case 13
                    NI_Barcode.Search_Top = Convert.ToInt32(N20.Value)
                    NI_Barcode.Search_Left = Convert.ToInt32(N21.Value)
                    NI_Barcode.Search_Width = Convert.ToInt32(N22.Value)
                    NI_Barcode.Search_High = Convert.ToInt32(N23.Value)
                    NI_Barcode.ErEN = ER.Checked
                    NI_Barcode.MorphologyEN = Morphology.Checked

                    ' Barcode modes 13 and 16 take only the search rectangle and flags. Their
                    ' other fields keep whatever values they already had.
                    Call SetINI("相机" & NiCamera.CameraNum, Num, NI_Barcode.GetString, AppDataPath & "\" & (CInt(PLC.DT(PLC.Product1.Addr).S)) & "\NI.ini")

                ' Mode 14 takes N1 to N5 for its own fields, including Threshold from N5 rather
                ' than the N10 that most other modes use.
                Case 14
                    NI_MatrixBarcode.Max = Convert.ToInt32(N1.Value)
                    NI_MatrixBarcode.Min = Convert.ToInt32(N2.Value)
                    NI_MatrixBarcode.Integrity = Convert.ToInt32(N3.Value)
                    NI_MatrixBarcode.MaxIterations = Convert.ToInt32(N4.Value)
                    NI_MatrixBarcode.Threshold = Convert.ToInt32(N5.Value)
                    NI_MatrixBarcode.Search_Top = Convert.ToInt32(N20.Value)
                    NI_MatrixBarcode.Search_Left = Convert.ToInt32(N21.Value)
                    NI_MatrixBarcode.Search_Width = Convert.ToInt32(N22.Value)
                    NI_MatrixBarcode.Search_High = Convert.ToInt32(N23.Value)
                    NI_MatrixBarcode.ErEN = ER.Checked
                    NI_MatrixBarcode.MorphologyEN = Morphology.Checked

                    Call SetINI("相机" & NiCamera.CameraNum, Num, NI_MatrixBarcode.GetString, AppDataPath & "\" & (CInt(PLC.DT(PLC.Product1.Addr).S)) & "\NI.ini")

                ' Mode 15 reads N10 and N11 for edge threshold and polarity and maps both combo
                ' boxes. It also uses the shared search rectangle.
                Case 15
                    NI_QRCode.EdgeThreshold = Convert.ToInt32(N10.Value)
                    ' A value other than 0, 1 or 2 leaves Polarity as it was.
                    Select Case N11.Value
                        Case 0
                            NI_QRCode.Polarity = QRPolarity.AutoDetect
                        Case 1
                            NI_QRCode.Polarity = QRPolarity.BlackOnWhite
                        Case 2
                            NI_QRCode.Polarity = QRPolarity.WhiteOnBlack
                    End Select
                    ' An index outside 0 to 3 leaves Dimensions as it was, including -1 when
                    ' nothing is selected.
                    Select Case Contrast.SelectedIndex
                        ' Index 0 leaves the size to detection. Indexes 1, 2 and 3 fix it at
                        ' 21x21, 25x25 and 29x29 in that order.
                        Case 0
                            NI_QRCode.Dimensions = QRDimension.AutoDetect
                        Case 1
                            NI_QRCode.Dimensions = QRDimension.Size21x21
                        Case 2
                            NI_QRCode.Dimensions = QRDimension.Size25x25
                        Case 3
                            NI_QRCode.Dimensions = QRDimension.Size29x29

                    End Select
                    ' ModelType takes the raw Strategy index, without the enum mapping used for
                    ' Polarity and Dimensions.
                    NI_QRCode.ModelType = Strategy.SelectedIndex
                    NI_QRCode.Search_Top = Convert.ToInt32(N20.Value)
                    NI_QRCode.Search_Left = Convert.ToInt32(N21.Value)
                    NI_QRCode.Search_Width = Convert.ToInt32(N22.Value)
                    NI_QRCode.Search_High = Convert.ToInt32(N23.Value)
                    NI_QRCode.ErEN = ER.Checked
                    NI_QRCode.MorphologyEN = Morphology.Checked

                    Call SetINI("相机" & NiCamera.CameraNum, Num, NI_QRCode.GetString, AppDataPath & "\" & (CInt(PLC.DT(PLC.Product1.Addr).S)) & "\NI.ini")

                Case 16
                    NI_PDF417Barcode.Search_Top = Convert.ToInt32(N20.Value)
                    NI_PDF417Barcode.Search_Left = Convert.ToInt32(N21.Value)
                    NI_PDF417Barcode.Search_Width = Convert.ToInt32(N22.Value)
                    NI_PDF417Barcode.Search_High = Convert.ToInt32(N23.Value)
                    NI_PDF417Barcode.ErEN = ER.Checked
                    NI_PDF417Barcode.MorphologyEN = Morphology.Checked

                    Call SetINI("相机" & NiCamera.CameraNum, Num, NI_PDF417Barcode.GetString, AppDataPath & "\" & (CInt(PLC.DT(PLC.Product1.Addr).S)) & "\NI.ini")

                ' Mode 17 reads N10 and N11, both combo boxes and the search rectangle. N1 to N6
                ' are not used.
                Case 17
                    NI_VeriCode.Width = Convert.ToInt32(N10.Value)
                    NI_VeriCode.GrabNum = Convert.ToInt32(N11.Value)
                    ' Cell and LightType hold combo indexes, so reordering either list changes
                    ' what a stored value means.
                    NI_VeriCode.Cell = Contrast.SelectedIndex
                    NI_VeriCode.LightType = Strategy.SelectedIndex
                    NI_VeriCode.Search_Top = Convert.ToInt32(N20.Value)
                    NI_VeriCode.Search_Left = Convert.ToInt32(N21.Value)
                    NI_VeriCode.Search_Width = Convert.ToInt32(N22.Value)
                    NI_VeriCode.Search_High = Convert.ToInt32(N23.Value)
                    NI_VeriCode.ErEN = ER.Checked
                    NI_VeriCode.MorphologyEN = Morphology.Checked

                    Call SetINI("相机" & NiCamera.CameraNum, Num, NI_VeriCode.GetString, AppDataPath & "\" & (CInt(PLC.DT(PLC.Product1.Addr).S)) & "\NI.ini")
                Case 18
                    ' ToInt16 limits these fields to -32768..32767. A larger value throws and
                    ' reports a failed save.
                    NI_Multi.T0 = Convert.ToInt16(N1.Value)
                    NI_Multi.T1 = Convert.ToInt16(N2.Value)
                    NI_Multi.T2 = Convert.ToInt16(N3.Value)
                    NI_Multi.T3 = Convert.ToInt16(N4.Value)
                    NI_Multi.T4 = Convert.ToInt16(N5.Value)
                    ' T0 to T5 come from N1 to N6 in order. The search rectangle and the N10 to
                    ' N13 controls play no part in this mode.
                    NI_Multi.T5 = Convert.ToInt16(N6.Value)
                    ' NI_Multi carries no ER or Morphology flags, unlike the other tools.
                    Call SetINI("相机" & NiCamera.CameraNum, Num, NI_Multi.GetString, AppDataPath & "\" & (CInt(PLC.DT(PLC.Product1.Addr).S)) & "\NI.ini")
                ' Case 0 comes last, but Select Case matches on value, so its position does not
                ' affect which branch runs.
                Case 0
                    ' Mode 0 clears this camera's entry for the current product by writing an
                    ' empty string.
                    Call SetINI("相机" & NiCamera.CameraNum, Num, "", AppDataPath & "\" & (CInt(PLC.DT(PLC.Product1.Addr).S)) & "\NI.ini")
            End Select

            保存.Enabled = False

        Catch ex As Exception
            ' Any exception from the conversions, the INI write or SaveFile lands here. The
            ' operator sees only the localized message, not the exception text.
            Select Case SysLanguage
                ' An exception raised after SetINI returned, for example in SaveFile, leaves the
                ' new entry in the file even though the failed-save message is shown. Save stays
                ' enabled, so the operator can try again.
                Case LanguageEnum.英文
                    MsgBox("Save failed! Please check that the parameters are normal.", MsgBoxStyle.OkOnly, "Hint")
                ' Every language other than English gets this Chinese message, matching the prompt
                ' branches above.
                Case Else
                    MsgBox("保存失败！请检查参数是否正常。", MsgBoxStyle.OkOnly, "提示")
            End Select
        Finally
            ' This runs on every exit path, including Exit Sub and exceptions, so the form is
            ' enabled again whatever happened.
            Me.Enabled = True
        End Try
    End Sub

#End Region

End Class
