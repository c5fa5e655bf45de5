Imports Kintai.Repository
Imports NationalInstruments.Vision.Analysis
Imports NationalInstruments.Vision.WindowsForms

Partial Public Class NIForm
    Inherits PLCForm


    ''' <summary>
    ''' Rebuilds the settings panel for one inspection type: the drawing tool and ROI color on
    ''' AxCWIMAQViewer1, which labels and numeric fields are shown, their ranges, and the Contrast
    ''' and Strategy option lists. When inital is True it also calls init(Type). For the pattern,
    ''' geometric and feature types it then relearns the stored .IMAQ template and writes it back to
    ''' disk. Nothing is reset before the Select, so any control a case leaves alone keeps the state
    ''' the previously chosen type gave it.
    ''' </summary>
    Private Sub Changed(ByVal Type As NiCamera.NI_Type, ByVal inital As Boolean)
        ' c holds the edge-curve settings for the template learn in the 几何匹配 and 特征匹配 cases. It is
        ' filled only there, and only when inital is True. Every other path leaves it at its
        ' defaults, and the Finally drops the reference without using it.
        Dim c As New NationalInstruments.Vision.Analysis.CurveOptions
        ' vi is the working copy that the three template cases learn into and then write back to
        ' disk. It is created before the Try, so an exception from its construction leaves Changed
        ' directly, with no message box and no Finally. Once the Try is entered, the Finally
        ' disposes it on every path, including the types that never use it.
        Dim vi As New NationalInstruments.Vision.VisionImage
        Try


            ' The ROI is cleared before the Select, so a shape drawn for the previous type does
            ' not carry over. Each case also clears it again.
            AxCWIMAQViewer1.Roi.Clear()
            ' There is no Case Else. A Type value not listed below matches nothing, so the call
            ' only clears the ROI of AxCWIMAQViewer1 and then recomputes 编辑.Enabled from whatever
            ' image AxCWIMAQViewer2 still holds. Each listed case sets the tool, the panels, the
            ' labels, the field ranges and the lists for its type, then calls init when asked.
            Select Case Type

                ' With inital False, this case keeps the template image in AxCWIMAQViewer2 and
                ' only clears its overlays. With inital True, it empties that viewer and reads the
                ' stored template. Unless Contrast item 0 is selected, it then relearns the
                ' template with the chosen algorithm, writes it back, and copies the learned
                ' offsets and pyramid level into the fields.
                Case NiCamera.NI_Type.图形匹配
                    AxCWIMAQViewer1.Roi.Clear()
                    ' The tool depends on the tab. On tab 0, TempleteRotated chooses a rotated or
                    ' a plain rectangle. Tab 1 uses a blue rectangle, and tab 2 only pans.
                    Select Case TabControl1.SelectedIndex
                        ' A TabControl1 index outside 0..2, such as -1 when no tab is selected,
                        ' matches no case here. The tool and the ROI color then stay as the
                        ' previous call left them.
                        Case 0

                            ' The cast to NationalInstruments.Vision.Roi is needed to reach Color.
                            ' If the viewer's Roi cannot be cast, CType throws, the rest of the
                            ' layout is skipped, and the outer Catch shows the exception in a
                            ' message box.
                            CType(AxCWIMAQViewer1.Roi, NationalInstruments.Vision.Roi).Color = NationalInstruments.Vision.Rgb32Value.GreenColor

                            If Me.NiCamera.TempleteRotated Then
                                ' With TempleteRotated set, a tilted region can be drawn. Without
                                ' it, only axis-aligned rectangles can be drawn.
                                AxCWIMAQViewer1.ActiveTool = ViewerTools.RotatedRectangle
                            Else
                                AxCWIMAQViewer1.ActiveTool = ViewerTools.Rectangle
                            End If

                        ' Tab 1 always gets a plain blue rectangle, whatever TempleteRotated says,
                        ' so the region drawn there is always axis-aligned. Tabs 0 and 2 keep
                        ' green, so regions drawn on tab 1 can be told apart on screen by their
                        ' color.
                        Case 1
                            CType(AxCWIMAQViewer1.Roi, NationalInstruments.Vision.Roi).Color = NationalInstruments.Vision.Rgb32Value.BlueColor
                            AxCWIMAQViewer1.ActiveTool = ViewerTools.Rectangle

                        ' Tab 2 sets only the pan tool, so no region can be drawn on this tab. The
                        ' ROI color is still set to green, the same as tab 0.
                        Case 2
                            CType(AxCWIMAQViewer1.Roi, NationalInstruments.Vision.Roi).Color = NationalInstruments.Vision.Rgb32Value.GreenColor
                            AxCWIMAQViewer1.ActiveTool = ViewerTools.Pan

                    End Select

                    ' TabControl1 is enabled by every type except 无, which is the only case that
                    ' disables it.
                    TabControl1.Enabled = True
                    ' Both panels are made visible here, and their contents are then toggled one
                    ' by one. In this case the second panel ends up with only Label14 and the
                    ' Contrast list visible among the controls set here, because N10..N13,
                    ' Label10..Label13 and Label15 are hidden further down.
                    TableLayoutPanel4.Visible = True
                    TableLayoutPanel6.Visible = True

                    ' Only two label sets exist: the 英文 branch and Case Else, which serves every
                    ' other SysLanguage value. Label1 and Label2 get the same text IDs in both
                    ' branches, so only Label3..Label6 and Label14 change with the language. The
                    ' same two IDs for Label1 and Label2 recur in 几何匹配, 特征匹配 and 寻找圆.
                    Select Case Language.SysLanguage
                        Case Language.LanguageEnum.英文
                            Label1.Visible = True
                            Label1.Text = Language.StrTran(6060)
                            Label2.Visible = True
                            Label2.Text = Language.StrTran(6098)
                            Label3.Visible = True
                            Label3.Text = Language.StrTran(15506)
                            Label4.Visible = True
                            Label4.Text = Language.StrTran(15526)
                            Label5.Visible = True
                            Label5.Text = Language.StrTran(15546)
                            Label6.Visible = True
                            Label6.Text = Language.StrTran(15578)
                            ' Label14 receives its text here, but it is made visible only further
                            ' down, after the other labels of the second panel are hidden.
                            Label14.Text = Language.StrTran(12412)
                        Case Else
                            Label1.Visible = True
                            Label1.Text = Language.StrTran(6060)
                            Label2.Visible = True
                            Label2.Text = Language.StrTran(6098)
                            Label3.Visible = True
                            Label3.Text = Language.StrTran(15592)
                            Label4.Visible = True
                            Label4.Text = Language.StrTran(15602)
                            Label5.Visible = True
                            Label5.Text = Language.StrTran(15614)
                            Label6.Visible = True
                            Label6.Text = Language.StrTran(15640)
                            Label14.Text = Language.StrTran(15648)


                    End Select
                    ' The label texts above and these field ranges are set independently. A label
                    ' shown without its field, or the other way round, keeps whatever the previous
                    ' type left on the other control.
                    N1.Visible = True
                    ' "/" yields a Double, so the range is symmetric about zero and can be
                    ' fractional. A width of 1280 gives -640..640, and a width of 641 gives
                    ' -320.5..320.5. An empty image gives 0..0, and any value is clamped to 0.
                    N1.Maximum = AxCWIMAQViewer2.Image.Width / 2
                    ' Maximum is set before Minimum. NumericUpDown pulls the other bound along
                    ' whenever Minimum would exceed Maximum or the reverse, so the final range is
                    ' the one set last.
                    N1.Minimum = -AxCWIMAQViewer2.Image.Width / 2

                    ' N2 is bounded the same way by the height. An image 480 pixels high gives
                    ' -240..240. A height of 0, as the non-template types leave it, gives 0..0.
                    N2.Visible = True
                    N2.Maximum = AxCWIMAQViewer2.Image.Height / 2
                    N2.Minimum = -AxCWIMAQViewer2.Image.Height / 2


                    ' N3 and N4 get fixed ranges that do not depend on any image. Both learning
                    ' branches below repeat the same values, so these two ranges are identical on
                    ' every path through this case.
                    N3.Visible = True
                    N3.Maximum = 100
                    N3.Minimum = 10

                    N4.Visible = True
                    N4.Maximum = 100
                    N4.Minimum = 1


                    ' N5 gets 0..180 in all three template types. The 边缘轮廓, 宽度检测 and 寻找直线 cases
                    ' widen it to -180..180, and 寻找圆 widens it to 0..360, so a value saved under
                    ' one of those types can be clamped when switching back here.
                    N5.Visible = True
                    N5.Maximum = 180
                    N5.Minimum = 0

                    ' N6 is capped at 10 for now. When inital is True and a nonzero Contrast item
                    ' is selected, the learning branch below replaces this cap with the
                    ' MaxPyramidLevel of the learned template. In every other situation the cap of
                    ' 10 stays.
                    N6.Visible = True
                    N6.Maximum = 10
                    N6.Minimum = 0

                    ' This group of four fields, four labels and MyButton1 is shown here and again
                    ' after the template block. It therefore ends up visible whether or not inital
                    ' is set, and whether or not the template read succeeds.
                    N20.Visible = True
                    N21.Visible = True
                    N22.Visible = True
                    N23.Visible = True
                    Label20.Visible = True
                    Label21.Visible = True
                    Label22.Visible = True
                    Label23.Visible = True
                    MyButton1.Visible = True
                    ' SubPixelAccuracy is shown only for the pattern, geometric and feature types.
                    ' Every other case hides it.
                    SubPixelAccuracy.Visible = True



                    ' Only the overlays of AxCWIMAQViewer2 are cleared here. The image is kept,
                    ' unlike the non-template types, which also shrink it to 0x0.
                    AxCWIMAQViewer2.Image.Overlays.Default.Clear()
                    ' Label10..Label13 and Label15 are hidden together with N10..N13. Their texts
                    ' are not touched, so they keep whatever the previous type wrote until another
                    ' type shows them again.
                    Label10.Visible = False
                    Label11.Visible = False
                    Label12.Visible = False
                    Label13.Visible = False
                    Label14.Visible = True
                    Label15.Visible = False
                    N10.Visible = False
                    N11.Visible = False
                    N12.Visible = False
                    N13.Visible = False
                    ' locate keeps the previous Contrast choice across the rebuild of the list.
                    Dim locate As Integer
                    ' Strategy is hidden, but its items and selection are left as they are. A
                    ' later type that restores Strategy.SelectedIndex therefore still sees the
                    ' index it had before this case ran.
                    Strategy.Visible = False
                    Contrast.Visible = True
                    ' The index is saved before Items.Clear, because clearing the ComboBox resets
                    ' SelectedIndex to -1. The restore below would otherwise always see -1.
                    locate = Contrast.SelectedIndex
                    Contrast.Items.Clear()
                    Select Case Language.SysLanguage
                        Case Language.LanguageEnum.英文
                            ' The 英文 list has one entry from StrTran followed by three entries
                            ' built from MatchingAlgorithm member names. Position 0 is therefore
                            ' the only entry whose text comes from the translation table.
                            Contrast.Items.Add(Language.StrTran(15656))
                            ' Enum ToString gives the member name, and Remove(0, 5) drops its
                            ' first five characters. For example, MatchGrayValuePyramid becomes
                            ' GrayValuePyramid.
                            Contrast.Items.Add(MatchingAlgorithm.MatchGrayValuePyramid.ToString.Remove(0, 5))
                            Contrast.Items.Add(MatchingAlgorithm.MatchGradientsPyramid.ToString.Remove(0, 5))
                            ' The value 3 is converted with CType because the list needs the name
                            ' of the member with that numeric value. If that value had no named
                            ' member, ToString would return the digit alone. Remove(0, 5) would
                            ' then throw on a string shorter than five characters, and the call
                            ' would end in the outer Catch.
                            Contrast.Items.Add(CType(3, MatchingAlgorithm).ToString.Remove(0, 5))

                        Case Else
                            ' Case Else also builds four entries, so a saved index of 0..3 means
                            ' the same position in either language, and the restore below treats
                            ' both the same way.
                            Contrast.Items.Add(Language.StrTran(15688))
                            Contrast.Items.Add(Language.StrTran(15700))
                            Contrast.Items.Add(Language.StrTran(15710))
                            Contrast.Items.Add(Language.StrTran(15724))


                    End Select
                    ' The pattern type falls back to item 1, not 0. A first visit, or a saved
                    ' index beyond the four items, therefore lands on the learning branch below.
                    ' For example, a saved index of 3 stays 3, while 4 or -1 becomes 1.
                    If locate < 0 Or locate > Contrast.Items.Count - 1 Then locate = 1
                    ' Assigning the index raises SelectedIndexChanged, because the list was just
                    ' cleared to -1. Any handler on Contrast runs here, in the middle of the
                    ' layout change.
                    Contrast.SelectedIndex = locate
                    ' Before this block, N1 and N2 were bounded by the image AxCWIMAQViewer2 held
                    ' on entry. Coming from a type that left that viewer at 0x0, both ranges are
                    ' 0..0. With inital False they stay 0..0 for this call, because nothing after
                    ' this point widens them.
                    If inital Then
                        ' init(Type) runs before the template viewer is emptied, and before
                        ' Contrast.SelectedIndex is tested below. Which branch runs therefore
                        ' depends on the index as it stands after init returns.
                        init(Type)
                        ' The image is emptied before ReadFile. If the read fails, the viewer
                        ' stays at 0x0 and the 编辑 button is disabled at the end of the method.
                        AxCWIMAQViewer2.Image.SetSize(0, 0)
                        ' RefreshImage shows the emptied image at once. If the read below fails,
                        ' the viewer shows nothing instead of the previous template, which matches
                        ' the disabled 编辑 button at the end.
                        AxCWIMAQViewer2.RefreshImage()
                        ' The read, the learn, the write and the field updates form one unit here.
                        ' A step that throws skips every later step. A failed write, for example,
                        ' leaves N1, N2 and N6 with the values they held before this block, while
                        ' the ranges set above stay in force.
                        Try
                            ' The template path is
                            ' AppDataPath\Templets\<DT(Product1.Addr).S>\<CameraNum>_<Num>.IMAQ.
                            ' For example, CameraNum 2 and Num 3 give a file named 2_3.IMAQ in
                            ' that product folder.
                            AxCWIMAQViewer2.Image.ReadFile(AppDataPath & "\Templets\" & DT(Product1.Addr).S & "\" & Me.NiCamera.CameraNum & "_" & Num & ".IMAQ")

                            ' Learning runs on the copy vi, so the image shown in AxCWIMAQViewer2
                            ' stays exactly as it was read from the file.
                            NationalInstruments.Vision.Analysis.Algorithms.Copy(AxCWIMAQViewer2.Image, vi)
                            ' The template is learned for the full 0 to 360 degree rotation range,
                            ' whatever N5 allows.
                            Dim rotaion As New RotationAngleRange
                            ' Lower and Upper are set on a fresh RotationAngleRange, and
                            ' TempleteRotated is not consulted. The same 0..360 range is therefore
                            ' passed whether tab 0 draws rotated or plain rectangles.
                            rotaion.Lower = 0
                            rotaion.Upper = 360

                            ' Index 0 skips learning entirely. The template file is left as it was
                            ' read, the offsets and pyramid level are reset to 0, and N6 keeps a
                            ' fixed upper bound of 10. Any other index relearns the template and
                            ' takes the offsets and levels from the learned template info.
                            If Contrast.SelectedIndex = 0 Then
                                ' On this branch the template that was read is neither relearned
                                ' nor written again. Only the fields are rebuilt from the image
                                ' just loaded. vi still holds the copy, but nothing uses it after
                                ' this point except the disposal in the Finally.
                                N1.Visible = True
                                ' The same ranges as above are repeated after the file read, so
                                ' they follow the size of the template just loaded.
                                N1.Maximum = AxCWIMAQViewer2.Image.Width / 2
                                N1.Minimum = -AxCWIMAQViewer2.Image.Width / 2

                                N2.Visible = True
                                N2.Maximum = AxCWIMAQViewer2.Image.Height / 2
                                N2.Minimum = -AxCWIMAQViewer2.Image.Height / 2


                                ' The fixed ranges are reapplied unchanged. Together with the
                                ' image-based ranges above, they bound N1..N6 before the values
                                ' below are written.
                                N3.Visible = True
                                N3.Maximum = 100
                                N3.Minimum = 10

                                N4.Visible = True
                                N4.Maximum = 100
                                N4.Minimum = 1


                                N5.Visible = True
                                N5.Maximum = 180
                                N5.Minimum = 0

                                N6.Visible = True
                                N6.Maximum = 10
                                N6.Minimum = 0
                                ' Zero lies inside every range set just above, so these
                                ' assignments cannot throw.
                                N1.Value = 0
                                N2.Value = 0
                                N6.Value = 0
                                ' NI_Pattern.Level is reset here even though nothing was learned.
                                ' A level stored by an earlier learn therefore does not survive a
                                ' switch to Contrast item 0.
                                NI_Pattern.Level = 0

                            Else
                                ' All three advanced learn options are passed with the value 0.
                                Dim lea As New System.Collections.ObjectModel.Collection(Of PMLearnAdvancedSetupDataOption)
                                ' Because the relearned template overwrites the stored file,
                                ' changing any of these three option values affects every template
                                ' relearned through this path, not only the current one. The
                                ' options are added in the order LearningMode, LowThreshold,
                                ' ExtractionMode.
                                lea.Add(New PMLearnAdvancedSetupDataOption(LearnSetupOption.LearningMode, 0))
                                lea.Add(New PMLearnAdvancedSetupDataOption(LearnSetupOption.LowThreshold, 0))
                                lea.Add(New PMLearnAdvancedSetupDataOption(LearnSetupOption.ExtractionMode, 0))
                                ' Contrast.SelectedIndex is passed directly as the
                                ' MatchingAlgorithm. In both language lists, position i must
                                ' therefore stand for algorithm value i. The English list builds
                                ' entries 1 to 3 from values 1 to 3 for exactly this reason.
                                ' Reordering or inserting items changes which algorithm is
                                ' learned.
                                NationalInstruments.Vision.Analysis.Algorithms.LearnPattern2(vi, Nothing, Contrast.SelectedIndex, rotaion, lea)

                                ' The relearned template overwrites the same file it was read
                                ' from. The next call with inital True reads the relearned
                                ' version.
                                vi.WriteVisionFile(AppDataPath & "\Templets\" & DT(Product1.Addr).S & "\" & Me.NiCamera.CameraNum & "_" & Num & ".IMAQ")

                                ' The template info is read from vi after learning, so the offsets
                                ' and pyramid levels describe the template that was just written.
                                Dim info11 = NationalInstruments.Vision.Analysis.Algorithms.GetPatternMatchTemplateInfo(vi, Nothing, Contrast.SelectedIndex)

                                ' The offset ranges are rebuilt from AxCWIMAQViewer2, which holds
                                ' the image as read from the file, not from vi. For a 200x100
                                ' template this gives N1 -100..100 and N2 -50..50, before the
                                ' learned offsets are assigned below.
                                N1.Visible = True
                                N1.Maximum = AxCWIMAQViewer2.Image.Width / 2
                                N1.Minimum = -AxCWIMAQViewer2.Image.Width / 2

                                N2.Visible = True
                                N2.Maximum = AxCWIMAQViewer2.Image.Height / 2
                                N2.Minimum = -AxCWIMAQViewer2.Image.Height / 2


                                ' N3, N4 and N5 get the same fixed ranges as before the read. On
                                ' this branch only N6 differs from the index-0 branch.
                                N3.Visible = True
                                N3.Maximum = 100
                                N3.Minimum = 10

                                N4.Visible = True
                                N4.Maximum = 100
                                N4.Minimum = 1


                                N5.Visible = True
                                N5.Maximum = 180
                                N5.Minimum = 0

                                N6.Visible = True
                                ' The upper bound of N6 comes from the learned template instead of
                                ' the fixed 10 used on the index-0 branch. It is set before the
                                ' value so that OptimalPyramidLevel fits.
                                N6.Maximum = info11.PyramidMatchInfo.MaxPyramidLevel
                                ' If MaxPyramidLevel is 0, N6 collapses to 0..0, and a nonzero
                                ' OptimalPyramidLevel would then throw on assignment below. That
                                ' throw is caught by the inner Catch, after the write has already
                                ' happened.
                                N6.Minimum = 0
                                ' The Value setter of a NumericUpDown throws when the value lies
                                ' outside Minimum..Maximum. The ranges must therefore be set
                                ' before these values. An offset beyond ±half the image size ends
                                ' the block at the inner Catch, after the file has already been
                                ' written and before the flag is set.
                                N1.Value = info11.MatchOffsetInfo.MatchOffsetX
                                N2.Value = info11.MatchOffsetInfo.MatchOffsetY
                                N6.Value = info11.PyramidMatchInfo.OptimalPyramidLevel

                                ' NI_Pattern.Level receives the same optimal level that is shown
                                ' in N6. On the index-0 branch, both are set to 0.
                                NI_Pattern.Level = info11.PyramidMatchInfo.OptimalPyramidLevel
                                ' info11 and lea are released here on the success path only. If an
                                ' earlier step throws, they simply go out of scope with the block.
                                info11 = Nothing
                                lea = Nothing
                            End If
                            N20.Visible = True
                            N21.Visible = True
                            N22.Visible = True
                            N23.Visible = True
                            Label20.Visible = True
                            Label21.Visible = True
                            Label22.Visible = True
                            Label23.Visible = True
                            MyButton1.Visible = True

                            ' rotaion is built before the branch test, but only the learning
                            ' branch passes it on. The index-0 branch leaves it unused until this
                            ' release.
                            rotaion = Nothing
                            ' The flag is set only when every step above succeeded. Any exception
                            ' in the read, learn, write or field updates goes to the inner Catch,
                            ' which discards it. The flag then stays as it was and no message is
                            ' shown.
                            Me.NiCamera.FillImageTemplate(Num) = True
                        Catch ex As Exception

                        End Try
                    End If

                ' The geometric type shares the tool layout of the pattern type. It also shows
                ' N10..N12 and the Strategy list.
                Case NiCamera.NI_Type.几何匹配
                    AxCWIMAQViewer1.Roi.Clear()
                    Select Case TabControl1.SelectedIndex
                        Case 0

                            CType(AxCWIMAQViewer1.Roi, NationalInstruments.Vision.Roi).Color = NationalInstruments.Vision.Rgb32Value.GreenColor
                            ' TempleteRotated is read only when Changed runs. Changing it takes
                            ' effect on the next call, not on the tool already active.
                            If Me.NiCamera.TempleteRotated Then
                                AxCWIMAQViewer1.ActiveTool = ViewerTools.RotatedRectangle
                            Else
                                AxCWIMAQViewer1.ActiveTool = ViewerTools.Rectangle
                            End If

                        Case 1
                            CType(AxCWIMAQViewer1.Roi, NationalInstruments.Vision.Roi).Color = NationalInstruments.Vision.Rgb32Value.BlueColor
                            AxCWIMAQViewer1.ActiveTool = ViewerTools.Rectangle

                        Case 2
                            CType(AxCWIMAQViewer1.Roi, NationalInstruments.Vision.Roi).Color = NationalInstruments.Vision.Rgb32Value.GreenColor
                            AxCWIMAQViewer1.ActiveTool = ViewerTools.Pan

                    End Select

                    ' Both panels are shown. Unlike 图形匹配, the second panel gets N10..N12 with
                    ' their labels, while N13 and Label13 stay hidden in both languages.
                    TabControl1.Enabled = True
                    TableLayoutPanel4.Visible = True
                    TableLayoutPanel6.Visible = True
                    ' Label1..Label5 get the same IDs as in 图形匹配. Only Label6 and the second-panel
                    ' labels differ, and Label14 and Label15 are shown with their own texts.
                    Select Case Language.SysLanguage
                        Case Language.LanguageEnum.英文
                            Label1.Visible = True
                            Label1.Text = Language.StrTran(6060)
                            Label2.Visible = True
                            Label2.Text = Language.StrTran(6098)
                            Label3.Visible = True
                            Label3.Text = Language.StrTran(15506)
                            Label4.Visible = True
                            Label4.Text = Language.StrTran(15526)
                            Label5.Visible = True
                            Label5.Text = Language.StrTran(15546)
                            Label6.Visible = True
                            Label6.Text = Language.StrTran(15738)
                            Label10.Visible = True
                            Label10.Text = Language.StrTran(15766)
                            Label11.Visible = True
                            Label11.Text = Language.StrTran(15788)
                            Label12.Visible = True
                            Label12.Text = Language.StrTran(15812)
                            Label13.Visible = False
                            Label14.Visible = True
                            Label14.Text = Language.StrTran(14904)
                            Label15.Visible = True
                            Label15.Text = Language.StrTran(14924)

                        Case Else
                            Label1.Visible = True
                            Label1.Text = Language.StrTran(6060)
                            Label2.Visible = True
                            Label2.Text = Language.StrTran(6098)
                            Label3.Visible = True
                            Label3.Text = Language.StrTran(15592)
                            Label4.Visible = True
                            Label4.Text = Language.StrTran(15602)
                            Label5.Visible = True
                            Label5.Text = Language.StrTran(15614)
                            Label6.Visible = True
                            Label6.Text = Language.StrTran(15834)
                            Label10.Visible = True
                            Label10.Text = Language.StrTran(15860)
                            Label11.Visible = True
                            Label11.Text = Language.StrTran(15870)
                            Label12.Visible = True
                            Label12.Text = Language.StrTran(15882)
                            Label13.Visible = False
                            Label14.Visible = True
                            Label14.Text = Language.StrTran(15890)
                            Label15.Visible = True
                            Label15.Text = Language.StrTran(15898)

                    End Select
                    ' N1 and N2 are bounded by the image held on entry and, unlike in 图形匹配, are
                    ' not rebuilt after the template read below. Entering from a type that left
                    ' AxCWIMAQViewer2 at 0x0 therefore leaves both at 0..0 for this call, even
                    ' when the read succeeds.
                    N1.Visible = True
                    N1.Maximum = AxCWIMAQViewer2.Image.Width / 2
                    N1.Minimum = -AxCWIMAQViewer2.Image.Width / 2

                    N2.Visible = True
                    N2.Maximum = AxCWIMAQViewer2.Image.Height / 2
                    N2.Minimum = -AxCWIMAQViewer2.Image.Height / 2


                    N3.Visible = True
                    N3.Maximum = 100
                    N3.Minimum = 10

                    N4.Visible = True
                    N4.Maximum = 100
                    N4.Minimum = 1


                    N5.Visible = True
                    N5.Maximum = 180
                    N5.Minimum = 0

                    N6.Visible = True
                    ' N6 allows 0..100 here, unlike the pattern type's 0..10 or learned maximum.
                    N6.Maximum = 100
                    N6.Minimum = 0

                    ' N10 and N12 share the range 1..255. When the template is relearned below,
                    ' N10 becomes the curve threshold and N12 the step size in both directions, so
                    ' narrowing either range here also narrows what the learn can receive.
                    N10.Visible = True
                    N10.Maximum = 255
                    N10.Minimum = 1

                    N11.Visible = True
                    ' N11 allows 3..10000 here. Its value later becomes the MinimumLength of the
                    ' curve options.
                    N11.Maximum = 10000
                    N11.Minimum = 3

                    N12.Visible = True
                    N12.Maximum = 255
                    N12.Minimum = 1
                    ' N13 is hidden without a new range, so it keeps whatever bounds and value the
                    ' previous type gave it.
                    N13.Visible = False


                    ' Unlike 图形匹配, this case clears neither the overlays nor the ROI of
                    ' AxCWIMAQViewer2. With inital False, anything drawn on the template image
                    ' stays in place.
                    Contrast.Visible = True
                    Strategy.Visible = True
                    N20.Visible = True
                    N21.Visible = True
                    N22.Visible = True
                    N23.Visible = True
                    Label20.Visible = True
                    Label21.Visible = True
                    Label22.Visible = True
                    Label23.Visible = True
                    MyButton1.Visible = True



                    Select Case Language.SysLanguage
                        Case Language.LanguageEnum.英文

                            ' locate is declared separately inside each language branch. Each Dim
                            ' is scoped to its own Case block, so the two variables do not clash.
                            Dim locate As Integer
                            locate = Contrast.SelectedIndex
                            Contrast.Items.Clear()
                            ' Only three entries are built here. A saved index of 3, for example
                            ' one left by the four-entry 图形匹配 list, is out of range and becomes 0
                            ' below.
                            Contrast.Items.Add(Language.StrTran(15906))
                            Contrast.Items.Add(Language.StrTran(15926))
                            Contrast.Items.Add(Language.StrTran(15946))
                            ' The geometric and all later list types fall back to item 0 when the
                            ' saved index does not fit the new list.
                            If locate < 0 Or locate > Contrast.Items.Count - 1 Then locate = 0

                            ' Assigning the index raises SelectedIndexChanged on Contrast while
                            ' the list is being rebuilt.
                            Contrast.SelectedIndex = locate
                            ' The saved Strategy index is read after Contrast has been reassigned.
                            ' Any SelectedIndexChanged handler on Contrast has therefore already
                            ' run when Strategy is rebuilt.
                            locate = Strategy.SelectedIndex
                            Strategy.Items.Clear()
                            Strategy.Items.Add(Language.StrTran(15958))
                            Strategy.Items.Add(Language.StrTran(15986))
                            Strategy.Items.Add(Language.StrTran(16006))

                            ' Strategy is clamped separately. A saved Strategy index of 3 falls
                            ' back to 0 because this list has only three entries.
                            If locate < 0 Or locate > Strategy.Items.Count - 1 Then locate = 0
                            Strategy.SelectedIndex = locate


                        ' Case Else follows the same three-plus-three structure with its own text
                        ' IDs. Indexes 0..2 of both lists therefore carry over when the language
                        ' changes.
                        Case Else
                            Dim locate As Integer
                            locate = Contrast.SelectedIndex
                            Contrast.Items.Clear()
                            Contrast.Items.Add(Language.StrTran(16030))
                            Contrast.Items.Add(Language.StrTran(16038))
                            Contrast.Items.Add(Language.StrTran(16046))
                            If locate < 0 Or locate > Contrast.Items.Count - 1 Then locate = 0
                            Contrast.SelectedIndex = locate

                            locate = Strategy.SelectedIndex
                            Strategy.Items.Clear()
                            Strategy.Items.Add(Language.StrTran(16054))
                            Strategy.Items.Add(Language.StrTran(16062))
                            Strategy.Items.Add(Language.StrTran(16070))

                            If locate < 0 Or locate > Strategy.Items.Count - 1 Then locate = 0
                            Strategy.SelectedIndex = locate

                    End Select

                    SubPixelAccuracy.Visible = True

                    ' ImageUpdate runs only when tab 1 is already selected. On the other tabs it
                    ' is not called from here.
                    If TabControl1.SelectedIndex = 1 Then
                        ImageUpdate()

                    End If


                    ' init(Type) runs before the template is read, so the learning below uses the
                    ' field values it leaves.
                    If inital Then
                        init(Type)
                        ' The image is emptied before the read. A missing file therefore leaves
                        ' the viewer at 0x0, and 编辑 is disabled at the end of the method.
                        AxCWIMAQViewer2.Image.SetSize(0, 0)
                        AxCWIMAQViewer2.RefreshImage()

                        Try
                            ' The path is built exactly as in 图形匹配 and 特征匹配, so the three template
                            ' types share one file for each camera number and Num. Relearning
                            ' under one type overwrites the file another type wrote.
                            AxCWIMAQViewer2.Image.ReadFile(AppDataPath & "\Templets\" & DT(Product1.Addr).S & "\" & Me.NiCamera.CameraNum & "_" & Num & ".IMAQ")

                            NationalInstruments.Vision.Analysis.Algorithms.Copy(AxCWIMAQViewer2.Image, vi)

                            ' The extraction mode, filter size and end-point gap of 10 are fixed.
                            ' Only the threshold, minimum length and step size come from the
                            ' fields.
                            c.ExtractionMode = ExtractionMode.NormalImage
                            c.FilterSize = EdgeFilterSize.Normal
                            c.MaximumEndPointGap = 10
                            ' These values are read after init(Type), so they reflect whatever
                            ' that call left in the fields. The ranges set above bound them: N10
                            ' 1..255, N11 3..10000, N12 1..255.
                            c.Threshold = N10.Value
                            c.MinimumLength = N11.Value
                            ' The same N12 value sets both row and column step. For example, N12 =
                            ' 4 samples every fourth row and every fourth column.
                            c.RowStepSize = N12.Value
                            c.ColumnStepSize = N12.Value

                            ' The edge-based learn uses a PointContour(0, 0) and 0 as its further
                            ' arguments. The result is then written back over the same template
                            ' file.
                            NationalInstruments.Vision.Analysis.Algorithms.LearnGeometricPatternEdgeBased(vi, New NationalInstruments.Vision.PointContour(0, 0), 0, c)
                            vi.WriteVisionFile(AppDataPath & "\Templets\" & DT(Product1.Addr).S & "\" & Me.NiCamera.CameraNum & "_" & Num & ".IMAQ")
                            ' This mirrors the pattern type: the flag is set only after the learn
                            ' and the write both succeed. A failure is discarded by the Catch
                            ' below.
                            Me.NiCamera.FillImageTemplate(Num) = True
                        Catch ex As Exception

                        End Try

                    End If


                ' The feature type repeats the geometric layout but hides both Contrast and
                ' Strategy. Their item lists stay as the previous type built them.
                Case NiCamera.NI_Type.特征匹配
                    AxCWIMAQViewer1.Roi.Clear()
                    Select Case TabControl1.SelectedIndex
                        Case 0

                            CType(AxCWIMAQViewer1.Roi, NationalInstruments.Vision.Roi).Color = NationalInstruments.Vision.Rgb32Value.GreenColor

                            If Me.NiCamera.TempleteRotated Then
                                AxCWIMAQViewer1.ActiveTool = ViewerTools.RotatedRectangle
                            Else
                                AxCWIMAQViewer1.ActiveTool = ViewerTools.Rectangle
                            End If

                        Case 1
                            CType(AxCWIMAQViewer1.Roi, NationalInstruments.Vision.Roi).Color = NationalInstruments.Vision.Rgb32Value.BlueColor
                            AxCWIMAQViewer1.ActiveTool = ViewerTools.Rectangle

                        Case 2
                            CType(AxCWIMAQViewer1.Roi, NationalInstruments.Vision.Roi).Color = NationalInstruments.Vision.Rgb32Value.GreenColor
                            AxCWIMAQViewer1.ActiveTool = ViewerTools.Pan

                    End Select

                    TabControl1.Enabled = True
                    TableLayoutPanel4.Visible = True
                    TableLayoutPanel6.Visible = True

                    ' The labels match 几何匹配 in both languages, except that Label14 and Label15 are
                    ' hidden here. Their texts are left as the previous type set them.
                    Select Case Language.SysLanguage
                        Case Language.LanguageEnum.英文

                            Label1.Visible = True
                            Label1.Text = Language.StrTran(6060)
                            Label2.Visible = True
                            Label2.Text = Language.StrTran(6098)
                            Label3.Visible = True
                            Label3.Text = Language.StrTran(15506)
                            Label4.Visible = True
                            Label4.Text = Language.StrTran(15526)
                            Label5.Visible = True
                            Label5.Text = Language.StrTran(15546)
                            Label6.Visible = True
                            Label6.Text = Language.StrTran(15738)
                            Label10.Visible = True
                            Label10.Text = Language.StrTran(15766)
                            Label11.Visible = True
                            Label11.Text = Language.StrTran(15788)
                            Label12.Visible = True
                            Label12.Text = Language.StrTran(15812)
                            Label13.Visible = False
                            Label14.Visible = False
                            Label15.Visible = False
                        Case Else
                            Label1.Visible = True
                            Label1.Text = Language.StrTran(6060)
                            Label2.Visible = True
                            Label2.Text = Language.StrTran(6098)
                            Label3.Visible = True
                            Label3.Text = Language.StrTran(15592)
                            Label4.Visible = True
                            Label4.Text = Language.StrTran(15602)
                            Label5.Visible = True
                            Label5.Text = Language.StrTran(15614)
                            Label6.Visible = True
                            Label6.Text = Language.StrTran(15834)
                            Label10.Visible = True
                            Label10.Text = Language.StrTran(15860)
                            Label11.Visible = True
                            Label11.Text = Language.StrTran(15870)
                            Label12.Visible = True
                            Label12.Text = Language.StrTran(15882)
                            Label13.Visible = False
                            Label14.Visible = False
                            Label15.Visible = False
                    End Select
                    ' Every range from N1 to N12 matches 几何匹配, including N6 0..100 and N11
                    ' 3..10000. As there, N1 and N2 come from the image held on entry and are not
                    ' rebuilt after the read below.
                    N1.Visible = True
                    N1.Maximum = AxCWIMAQViewer2.Image.Width / 2
                    N1.Minimum = -AxCWIMAQViewer2.Image.Width / 2

                    N2.Visible = True
                    N2.Maximum = AxCWIMAQViewer2.Image.Height / 2
                    N2.Minimum = -AxCWIMAQViewer2.Image.Height / 2


                    N3.Visible = True
                    N3.Maximum = 100
                    N3.Minimum = 10

                    N4.Visible = True
                    N4.Maximum = 100
                    N4.Minimum = 1


                    N5.Visible = True
                    N5.Maximum = 180
                    N5.Minimum = 0

                    N6.Visible = True
                    N6.Maximum = 100
                    N6.Minimum = 0

                    N10.Visible = True
                    N10.Maximum = 255
                    N10.Minimum = 1

                    N11.Visible = True
                    N11.Maximum = 10000
                    N11.Minimum = 3

                    N12.Visible = True
                    N12.Maximum = 255
                    N12.Minimum = 1
                    N13.Visible = False


                    ' Hiding the lists does not clear them. Their items and selection remain from
                    ' the last type that filled them.
                    Contrast.Visible = False
                    Strategy.Visible = False
                    SubPixelAccuracy.Visible = True
                    N20.Visible = True
                    N21.Visible = True
                    N22.Visible = True
                    N23.Visible = True
                    Label20.Visible = True
                    Label21.Visible = True
                    Label22.Visible = True
                    Label23.Visible = True
                    MyButton1.Visible = True

                    ' As for the geometric type, ImageUpdate is called only when tab 1 is
                    ' selected.
                    If TabControl1.SelectedIndex = 1 Then
                        ImageUpdate()
                    End If


                    ' Only the template types read, relearn and write an .IMAQ file here. All
                    ' later types call init(Type) alone.
                    If inital Then
                        ' init(Type) runs before c is filled. The threshold, length and step
                        ' values read below are therefore those left in N10..N12 after init
                        ' returns.
                        init(Type)
                        AxCWIMAQViewer2.Image.SetSize(0, 0)
                        AxCWIMAQViewer2.RefreshImage()

                        Try
                            ' This reads the same file that 图形匹配 and 几何匹配 use for this camera
                            ' number and Num.
                            AxCWIMAQViewer2.Image.ReadFile(AppDataPath & "\Templets\" & DT(Product1.Addr).S & "\" & Me.NiCamera.CameraNum & "_" & Num & ".IMAQ")

                            NationalInstruments.Vision.Analysis.Algorithms.Copy(AxCWIMAQViewer2.Image, vi)


                            ' The curve options are set exactly as in 几何匹配, so for the same
                            ' N10..N12 values both learns start from identical extraction settings
                            ' and differ only in the learn call itself.
                            c.ExtractionMode = ExtractionMode.NormalImage
                            c.FilterSize = EdgeFilterSize.Normal
                            c.MaximumEndPointGap = 10
                            c.Threshold = N10.Value
                            c.MinimumLength = N11.Value
                            c.RowStepSize = N12.Value
                            c.ColumnStepSize = N12.Value
                            ' The feature-based learn takes the same curve options as the
                            ' geometric type but no extra numeric argument.
                            NationalInstruments.Vision.Analysis.Algorithms.LearnGeometricPatternFeatureBased(vi, New NationalInstruments.Vision.PointContour(0, 0), c)

                            ' The feature-based result overwrites the stored file. A later 几何匹配 or
                            ' 图形匹配 call with inital True therefore reads and relearns this
                            ' version.
                            vi.WriteVisionFile(AppDataPath & "\Templets\" & DT(Product1.Addr).S & "\" & Me.NiCamera.CameraNum & "_" & Num & ".IMAQ")
                            ' This flag is set only when the feature-based learn and the write
                            ' both completed without an exception.
                            Me.NiCamera.FillImageTemplate(Num) = True
                        Catch ex As Exception

                        End Try

                    End If


                ' The edge-locating type draws a line on tab 0. Tabs 1 and 2 only pan.
                Case NiCamera.NI_Type.边缘定位

                    AxCWIMAQViewer1.Roi.Clear()
                    ' Unlike the template types, tab 1 pans here instead of drawing a blue
                    ' rectangle. Only the ROI color still changes to blue.
                    Select Case TabControl1.SelectedIndex
                        Case 0

                            CType(AxCWIMAQViewer1.Roi, NationalInstruments.Vision.Roi).Color = NationalInstruments.Vision.Rgb32Value.GreenColor
                            AxCWIMAQViewer1.ActiveTool = ViewerTools.Line

                        Case 1
                            CType(AxCWIMAQViewer1.Roi, NationalInstruments.Vision.Roi).Color = NationalInstruments.Vision.Rgb32Value.BlueColor
                            AxCWIMAQViewer1.ActiveTool = ViewerTools.Pan

                        Case 2
                            CType(AxCWIMAQViewer1.Roi, NationalInstruments.Vision.Roi).Color = NationalInstruments.Vision.Rgb32Value.GreenColor
                            AxCWIMAQViewer1.ActiveTool = ViewerTools.Pan

                    End Select

                    TabControl1.Enabled = True
                    TableLayoutPanel4.Visible = True
                    TableLayoutPanel6.Visible = True
                    ' Label5 and Label6 are hidden and Label13 is shown, the reverse of the
                    ' template types. This matches the fields below, where N5 and N6 are hidden
                    ' and N13 is shown.
                    Select Case Language.SysLanguage
                        Case Language.LanguageEnum.英文
                            Label1.Visible = True
                            Label1.Text = Language.StrTran(16078)
                            Label2.Visible = True
                            Label2.Text = Language.StrTran(16096)
                            Label3.Visible = True
                            Label3.Text = Language.StrTran(16114)
                            Label4.Visible = True
                            Label4.Text = Language.StrTran(16128)
                            Label5.Visible = False
                            Label6.Visible = False
                            Label10.Visible = True
                            Label10.Text = Language.StrTran(15766)
                            Label11.Visible = True
                            Label11.Text = Language.StrTran(16142)
                            Label12.Visible = True
                            Label12.Text = Language.StrTran(16158)
                            Label13.Visible = True
                            Label13.Text = Language.StrTran(15812)
                            Label14.Visible = True
                            Label14.Text = Language.StrTran(16192)
                            Label15.Visible = False

                        Case Else
                            Label1.Visible = True
                            Label1.Text = Language.StrTran(16218)
                            Label2.Visible = True
                            Label2.Text = Language.StrTran(16230)
                            Label3.Visible = True
                            Label3.Text = Language.StrTran(16242)
                            Label4.Visible = True
                            Label4.Text = Language.StrTran(16254)
                            Label5.Visible = False
                            Label6.Visible = False
                            Label10.Visible = True
                            Label10.Text = Language.StrTran(15860)
                            Label11.Visible = True
                            Label11.Text = Language.StrTran(16266)
                            Label12.Visible = True
                            Label12.Text = Language.StrTran(16274)
                            Label13.Visible = True
                            Label13.Text = Language.StrTran(15882)
                            Label14.Visible = True
                            Label14.Text = Language.StrTran(16286)
                            Label15.Visible = False


                    End Select


                    N1.Visible = True
                    ' These ranges use AxCWIMAQViewer1, not the template viewer, and include Width
                    ' itself. A 640-pixel-wide image gives 0..640.
                    N1.Maximum = AxCWIMAQViewer1.Image.Width
                    ' Minimum is set after Maximum, so an empty inspection image gives 0..0 and
                    ' any stored value is pulled to 0.
                    N1.Minimum = 0

                    N2.Visible = True
                    N2.Maximum = AxCWIMAQViewer1.Image.Height
                    N2.Minimum = 0


                    ' N3 and N4 reuse the width and height bounds of N1 and N2, so all four fields
                    ' share the 0..Width and 0..Height limits of the inspection image.
                    N3.Visible = True
                    N3.Maximum = AxCWIMAQViewer1.Image.Width
                    N3.Minimum = 0

                    N4.Visible = True
                    N4.Maximum = AxCWIMAQViewer1.Image.Height
                    N4.Minimum = 0


                    ' N5 and N6 are hidden without new ranges, so they keep whatever bounds the
                    ' previous type set.
                    N5.Visible = False

                    N6.Visible = False

                    ' N10, N11 and N12 all get 1..255 here. N11's range is narrower than the
                    ' 3..10000 used by 几何匹配 and 特征匹配, so a larger saved value is clamped on the
                    ' switch.
                    N10.Visible = True
                    N10.Maximum = 255
                    N10.Minimum = 1

                    N11.Visible = True
                    N11.Maximum = 255
                    N11.Minimum = 1

                    N12.Visible = True
                    N12.Maximum = 255
                    N12.Minimum = 1
                    N13.Visible = True
                    N13.Maximum = 1000
                    ' N13 is shown with a range of 1..1000 only in the types that use four
                    ' parameters in this block.
                    N13.Minimum = 1
                    ' Contrast is rebuilt with four entries below, while Strategy is hidden with
                    ' its items left as they were.
                    Contrast.Visible = True
                    Strategy.Visible = False

                    N20.Visible = False
                    N21.Visible = False
                    N22.Visible = False
                    N23.Visible = False
                    Label20.Visible = False
                    Label21.Visible = False
                    Label22.Visible = False
                    Label23.Visible = False
                    ' MyButton1 and the N20..N23 group are hidden for the edge and contour tools
                    ' and shown for the template and code-reading types.
                    MyButton1.Visible = False


                    ' Here locate is declared once for the whole case, before the language switch,
                    ' and both branches share it.
                    Dim locate As Integer
                    Select Case Language.SysLanguage
                        Case Language.LanguageEnum.英文
                            locate = Contrast.SelectedIndex
                            Contrast.Items.Clear()
                            Contrast.Items.Add(Language.StrTran(16298))
                            Contrast.Items.Add(Language.StrTran(16324))
                            Contrast.Items.Add(Language.StrTran(16346))
                            Contrast.Items.Add(Language.StrTran(16370))
                            ' Out-of-range indexes fall back to 0. Four entries are built in both
                            ' languages, so indexes 0..3 survive the switch.
                            If locate < 0 Or locate > Contrast.Items.Count - 1 Then locate = 0
                            Contrast.SelectedIndex = locate
                        Case Else
                            locate = Contrast.SelectedIndex
                            Contrast.Items.Clear()
                            Contrast.Items.Add(Language.StrTran(16392))
                            Contrast.Items.Add(Language.StrTran(16402))
                            Contrast.Items.Add(Language.StrTran(16414))
                            Contrast.Items.Add(Language.StrTran(16426))
                            If locate < 0 Or locate > Contrast.Items.Count - 1 Then locate = 0
                            Contrast.SelectedIndex = locate
                    End Select

                    ' SubPixelAccuracy is hidden in this case and in every later case except 无,
                    ' which leaves it as it was.
                    SubPixelAccuracy.Visible = False
                    ' The template viewer is emptied for every type that does not learn a
                    ' template. 编辑 is therefore disabled at the end of the method.
                    AxCWIMAQViewer2.Image.SetSize(0, 0)
                    AxCWIMAQViewer2.RefreshImage()
                    ' The ROI and the overlays are cleared after SetSize. The template viewer is
                    ' left with no image, shapes or annotations, so nothing from a template type
                    ' shows through.
                    AxCWIMAQViewer2.Roi.Clear()
                    AxCWIMAQViewer2.Image.Overlays.Default.Clear()

                    If inital Then
                        ' When inital is False, the layout still changes but init is skipped. The
                        ' fields keep their current values within the new ranges.
                        init(Type)

                    End If


                ' The contour type draws a rotated rectangle on tab 0. The angle field N5 accepts
                ' -180..180.
                Case NiCamera.NI_Type.边缘轮廓

                    AxCWIMAQViewer1.Roi.Clear()
                    Select Case TabControl1.SelectedIndex
                        Case 0

                            CType(AxCWIMAQViewer1.Roi, NationalInstruments.Vision.Roi).Color = NationalInstruments.Vision.Rgb32Value.GreenColor
                            ' The rotated rectangle is used regardless of TempleteRotated, which
                            ' only the three template types consult.
                            AxCWIMAQViewer1.ActiveTool = ViewerTools.RotatedRectangle

                        Case 1
                            CType(AxCWIMAQViewer1.Roi, NationalInstruments.Vision.Roi).Color = NationalInstruments.Vision.Rgb32Value.BlueColor
                            AxCWIMAQViewer1.ActiveTool = ViewerTools.Pan

                        Case 2
                            CType(AxCWIMAQViewer1.Roi, NationalInstruments.Vision.Roi).Color = NationalInstruments.Vision.Rgb32Value.GreenColor
                            AxCWIMAQViewer1.ActiveTool = ViewerTools.Pan

                    End Select

                    TabControl1.Enabled = True
                    TableLayoutPanel4.Visible = True
                    TableLayoutPanel6.Visible = True
                    ' Label5 is shown and Label6 hidden, matching N5 shown and N6 hidden below.
                    ' Label13 is hidden together with N13.
                    Select Case Language.SysLanguage
                        Case Language.LanguageEnum.英文
                            Label1.Visible = True
                            Label1.Text = Language.StrTran(16438)
                            Label2.Visible = True
                            Label2.Text = Language.StrTran(16452)
                            Label3.Visible = True
                            Label3.Text = Language.StrTran(16466)
                            Label4.Visible = True
                            Label4.Text = Language.StrTran(16478)
                            Label5.Visible = True
                            Label5.Text = Language.StrTran(12502)
                            Label6.Visible = False

                            Label10.Visible = True
                            Label10.Text = Language.StrTran(15766)
                            Label11.Visible = True
                            Label11.Text = Language.StrTran(15788)
                            Label12.Visible = True
                            Label12.Text = Language.StrTran(15812)
                            Label13.Visible = False
                            Label14.Visible = True
                            Label14.Text = Language.StrTran(12412)
                            Label15.Visible = True
                            Label15.Text = Language.StrTran(16494)

                        Case Else
                            Label1.Visible = True
                            Label1.Text = Language.StrTran(16516)
                            Label2.Visible = True
                            Label2.Text = Language.StrTran(16528)
                            Label3.Visible = True
                            Label3.Text = Language.StrTran(16540)
                            Label4.Visible = True
                            Label4.Text = Language.StrTran(16546)
                            Label5.Visible = True
                            Label5.Text = Language.StrTran(16552)
                            Label6.Visible = False

                            Label10.Visible = True
                            Label10.Text = Language.StrTran(15860)
                            Label11.Visible = True
                            Label11.Text = Language.StrTran(15870)
                            Label12.Visible = True
                            Label12.Text = Language.StrTran(15882)
                            Label13.Visible = False
                            Label14.Visible = True
                            Label14.Text = Language.StrTran(15648)
                            Label15.Visible = True
                            Label15.Text = Language.StrTran(16560)

                    End Select

                    ' N1..N4 follow the inspection image in AxCWIMAQViewer1, as in 边缘定位. The
                    ' bounds change only when that image size changes and this method is called
                    ' again.
                    N1.Visible = True
                    N1.Maximum = AxCWIMAQViewer1.Image.Width
                    N1.Minimum = 0

                    N2.Visible = True
                    N2.Maximum = AxCWIMAQViewer1.Image.Height
                    N2.Minimum = 0


                    N3.Visible = True
                    N3.Maximum = AxCWIMAQViewer1.Image.Width
                    N3.Minimum = 0

                    N4.Visible = True
                    N4.Maximum = AxCWIMAQViewer1.Image.Height
                    N4.Minimum = 0


                    N5.Visible = True
                    N5.Maximum = 180
                    ' This is a signed angle range, unlike the 0..180 range of the matching types.
                    N5.Minimum = -180

                    N6.Visible = False

                    ' N10 gets 1..255 in every case that shows it, except 识别字符, 读取QR and
                    ' 读取VeriCode, which each set their own range.
                    N10.Visible = True
                    N10.Maximum = 255
                    N10.Minimum = 1

                    N11.Visible = True
                    ' For this type N11 tops out at 1000 and N12 at 10000, the reverse of the
                    ' geometric type's ranges.
                    N11.Maximum = 1000
                    N11.Minimum = 3

                    N12.Visible = True
                    N12.Maximum = 10000
                    N12.Minimum = 1
                    ' N13 is hidden here without a new range, so it keeps whatever bounds 边缘定位 or
                    ' another type gave it.
                    N13.Visible = False
                    Contrast.Visible = True
                    Strategy.Visible = True

                    N20.Visible = False
                    N21.Visible = False
                    N22.Visible = False
                    N23.Visible = False
                    Label20.Visible = False
                    Label21.Visible = False
                    Label22.Visible = False
                    Label23.Visible = False
                    MyButton1.Visible = False

                    Dim locate As Integer
                    Select Case Language.SysLanguage
                        Case Language.LanguageEnum.英文
                            locate = Contrast.SelectedIndex
                            Contrast.Items.Clear()
                            ' Only three Contrast entries exist here. A saved index of 3 from 边缘定位
                            ' or 宽度检测 therefore becomes 0.
                            Contrast.Items.Add(Language.StrTran(16568))
                            Contrast.Items.Add(Language.StrTran(16586))
                            Contrast.Items.Add(Language.StrTran(16602))
                            If locate < 0 Or locate > Contrast.Items.Count - 1 Then locate = 0
                            Contrast.SelectedIndex = locate

                            ' The Strategy list has four entries here. Indexes 0..3 from an
                            ' earlier type are kept.
                            locate = Strategy.SelectedIndex
                            Strategy.Items.Clear()
                            Strategy.Items.Add(Language.StrTran(16624))
                            Strategy.Items.Add(Language.StrTran(16654))
                            Strategy.Items.Add(Language.StrTran(16684))
                            Strategy.Items.Add(Language.StrTran(16714))
                            If locate < 0 Or locate > Strategy.Items.Count - 1 Then locate = 0
                            Strategy.SelectedIndex = locate
                        Case Else
                            locate = Contrast.SelectedIndex
                            Contrast.Items.Clear()
                            Contrast.Items.Add(Language.StrTran(16744))
                            Contrast.Items.Add(Language.StrTran(16752))
                            Contrast.Items.Add(Language.StrTran(16760))
                            If locate < 0 Or locate > Contrast.Items.Count - 1 Then locate = 0
                            Contrast.SelectedIndex = locate

                            locate = Strategy.SelectedIndex
                            Strategy.Items.Clear()
                            Strategy.Items.Add(Language.StrTran(16768))
                            Strategy.Items.Add(Language.StrTran(16778))
                            Strategy.Items.Add(Language.StrTran(16788))
                            Strategy.Items.Add(Language.StrTran(16798))
                            If locate < 0 Or locate > Strategy.Items.Count - 1 Then locate = 0
                            Strategy.SelectedIndex = locate
                    End Select
                    SubPixelAccuracy.Visible = False

                    AxCWIMAQViewer2.Image.SetSize(0, 0)
                    AxCWIMAQViewer2.RefreshImage()
                    AxCWIMAQViewer2.Roi.Clear()
                    AxCWIMAQViewer2.Image.Overlays.Default.Clear()

                    ' init(Type) runs only when inital is True. Otherwise only the layout changes.
                    If inital Then init(Type)

                ' The width check uses the same layout as the contour type. N11 and N12 are capped
                ' at 255, and the Contrast list uses a different set of four entries.
                Case NiCamera.NI_Type.宽度检测

                    AxCWIMAQViewer1.Roi.Clear()
                    Select Case TabControl1.SelectedIndex
                        Case 0

                            CType(AxCWIMAQViewer1.Roi, NationalInstruments.Vision.Roi).Color = NationalInstruments.Vision.Rgb32Value.GreenColor
                            ' Tab 0 draws a rotated rectangle, as in 边缘轮廓, and ignores
                            ' TempleteRotated.
                            AxCWIMAQViewer1.ActiveTool = ViewerTools.RotatedRectangle

                        Case 1
                            CType(AxCWIMAQViewer1.Roi, NationalInstruments.Vision.Roi).Color = NationalInstruments.Vision.Rgb32Value.BlueColor
                            AxCWIMAQViewer1.ActiveTool = ViewerTools.Pan

                        Case 2
                            CType(AxCWIMAQViewer1.Roi, NationalInstruments.Vision.Roi).Color = NationalInstruments.Vision.Rgb32Value.GreenColor
                            AxCWIMAQViewer1.ActiveTool = ViewerTools.Pan

                    End Select

                    TabControl1.Enabled = True
                    TableLayoutPanel4.Visible = True
                    TableLayoutPanel6.Visible = True
                    ' Every label text in both languages matches 边缘轮廓, so only the field ranges
                    ' and the Contrast entries differ between the two types.
                    Select Case Language.SysLanguage
                        Case Language.LanguageEnum.英文
                            Label1.Visible = True
                            Label1.Text = Language.StrTran(16438)
                            Label2.Visible = True
                            Label2.Text = Language.StrTran(16452)
                            Label3.Visible = True
                            Label3.Text = Language.StrTran(16466)
                            Label4.Visible = True
                            Label4.Text = Language.StrTran(16478)
                            Label5.Visible = True
                            Label5.Text = Language.StrTran(12502)
                            Label6.Visible = False

                            Label10.Visible = True
                            Label10.Text = Language.StrTran(15766)
                            Label11.Visible = True
                            Label11.Text = Language.StrTran(15788)
                            Label12.Visible = True
                            Label12.Text = Language.StrTran(15812)
                            Label13.Visible = False
                            Label14.Visible = True
                            Label14.Text = Language.StrTran(12412)
                            Label15.Visible = True
                            Label15.Text = Language.StrTran(16494)

                        Case Else
                            Label1.Visible = True
                            Label1.Text = Language.StrTran(16516)
                            Label2.Visible = True
                            Label2.Text = Language.StrTran(16528)
                            Label3.Visible = True
                            Label3.Text = Language.StrTran(16540)
                            Label4.Visible = True
                            Label4.Text = Language.StrTran(16546)
                            Label5.Visible = True
                            Label5.Text = Language.StrTran(16552)
                            Label6.Visible = False

                            Label10.Visible = True
                            Label10.Text = Language.StrTran(15860)
                            Label11.Visible = True
                            Label11.Text = Language.StrTran(15870)
                            Label12.Visible = True
                            Label12.Text = Language.StrTran(15882)
                            Label13.Visible = False
                            Label14.Visible = True
                            Label14.Text = Language.StrTran(15648)
                            Label15.Visible = True
                            Label15.Text = Language.StrTran(16560)

                    End Select

                    N1.Visible = True
                    N1.Maximum = AxCWIMAQViewer1.Image.Width
                    N1.Minimum = 0

                    N2.Visible = True
                    N2.Maximum = AxCWIMAQViewer1.Image.Height
                    N2.Minimum = 0


                    N3.Visible = True
                    N3.Maximum = AxCWIMAQViewer1.Image.Width
                    N3.Minimum = 0

                    N4.Visible = True
                    N4.Maximum = AxCWIMAQViewer1.Image.Height
                    N4.Minimum = 0


                    N5.Visible = True
                    N5.Maximum = 180
                    N5.Minimum = -180

                    N6.Visible = False

                    N10.Visible = True
                    N10.Maximum = 255
                    N10.Minimum = 1

                    ' N11 is 1..255 here, against 3..1000 for 边缘轮廓. N12 is 1..255, against
                    ' 1..10000. A large value saved under 边缘轮廓 is therefore clamped to 255 on the
                    ' switch.
                    N11.Visible = True
                    N11.Maximum = 255
                    N11.Minimum = 1

                    N12.Visible = True
                    N12.Maximum = 255
                    N12.Minimum = 1
                    N13.Visible = False
                    Contrast.Visible = True
                    Strategy.Visible = True

                    N20.Visible = False
                    N21.Visible = False
                    N22.Visible = False
                    N23.Visible = False
                    Label20.Visible = False
                    Label21.Visible = False
                    Label22.Visible = False
                    Label23.Visible = False
                    MyButton1.Visible = False

                    Dim locate As Integer
                    Select Case Language.SysLanguage
                        Case Language.LanguageEnum.英文
                            locate = Contrast.SelectedIndex
                            Contrast.Items.Clear()
                            ' Four Contrast entries are built here, against three for 边缘轮廓. Index
                            ' 3 survives only when switching between this type and another type
                            ' with at least four entries.
                            Contrast.Items.Add(Language.StrTran(16808))
                            Contrast.Items.Add(Language.StrTran(16844))
                            Contrast.Items.Add(Language.StrTran(16876))
                            Contrast.Items.Add(Language.StrTran(16916))
                            If locate < 0 Or locate > Contrast.Items.Count - 1 Then locate = 0
                            Contrast.SelectedIndex = locate

                            locate = Strategy.SelectedIndex
                            Strategy.Items.Clear()
                            ' The Strategy entries are the same IDs as in the contour type, so a
                            ' Strategy choice carries over between the two.
                            Strategy.Items.Add(Language.StrTran(16624))
                            Strategy.Items.Add(Language.StrTran(16654))
                            Strategy.Items.Add(Language.StrTran(16684))
                            Strategy.Items.Add(Language.StrTran(16714))
                            If locate < 0 Or locate > Strategy.Items.Count - 1 Then locate = 0
                            Strategy.SelectedIndex = locate
                        Case Else
                            locate = Contrast.SelectedIndex
                            Contrast.Items.Clear()
                            Contrast.Items.Add(Language.StrTran(16952))
                            Contrast.Items.Add(Language.StrTran(16964))
                            Contrast.Items.Add(Language.StrTran(16976))
                            Contrast.Items.Add(Language.StrTran(16988))
                            If locate < 0 Or locate > Contrast.Items.Count - 1 Then locate = 0
                            Contrast.SelectedIndex = locate

                            locate = Strategy.SelectedIndex
                            Strategy.Items.Clear()
                            Strategy.Items.Add(Language.StrTran(16768))
                            Strategy.Items.Add(Language.StrTran(16778))
                            Strategy.Items.Add(Language.StrTran(16788))
                            Strategy.Items.Add(Language.StrTran(16798))
                            If locate < 0 Or locate > Strategy.Items.Count - 1 Then locate = 0
                            Strategy.SelectedIndex = locate
                    End Select
                    SubPixelAccuracy.Visible = False

                    AxCWIMAQViewer2.Image.SetSize(0, 0)
                    AxCWIMAQViewer2.RefreshImage()
                    AxCWIMAQViewer2.Roi.Clear()
                    AxCWIMAQViewer2.Image.Overlays.Default.Clear()

                    If inital Then init(Type)

                ' The shape type shows the drawing tool only on tab 1. Tab 0 only pans.
                Case NiCamera.NI_Type.形状查找

                    AxCWIMAQViewer1.Roi.Clear()
                    Select Case TabControl1.SelectedIndex
                        Case 0

                            CType(AxCWIMAQViewer1.Roi, NationalInstruments.Vision.Roi).Color = NationalInstruments.Vision.Rgb32Value.GreenColor
                            AxCWIMAQViewer1.ActiveTool = ViewerTools.Pan

                        Case 1
                            CType(AxCWIMAQViewer1.Roi, NationalInstruments.Vision.Roi).Color = NationalInstruments.Vision.Rgb32Value.BlueColor
                            AxCWIMAQViewer1.ActiveTool = ViewerTools.Rectangle

                        Case 2
                            CType(AxCWIMAQViewer1.Roi, NationalInstruments.Vision.Roi).Color = NationalInstruments.Vision.Rgb32Value.GreenColor
                            AxCWIMAQViewer1.ActiveTool = ViewerTools.Pan

                    End Select

                    ' Both panels are shown. Unlike the other list types, the fields of the first
                    ' panel depend on NI_ShapeFind.Shape as read when this method runs, so
                    ' changing the shape elsewhere has no effect until Changed is called again.
                    TabControl1.Enabled = True
                    TableLayoutPanel4.Visible = True
                    TableLayoutPanel6.Visible = True

                    N20.Visible = True
                    N21.Visible = True
                    N22.Visible = True
                    N23.Visible = True
                    Label20.Visible = True
                    Label21.Visible = True
                    Label22.Visible = True
                    Label23.Visible = True
                    MyButton1.Visible = True
                    ' There is no Case Else. A shape value not listed here leaves Label1..Label4
                    ' and N1..N4 as the previous type set them.
                    Select Case NI_ShapeFind.Shape
                        ' Each listed shape branch sets the labels and the N1..N4 ranges together,
                        ' so a change of shape rebuilds all four fields at once.
                        Case NiCamera.ShapeType.圆
                            Select Case Language.SysLanguage
                                Case Language.LanguageEnum.英文
                                    Label1.Visible = True
                                    Label1.Text = Language.StrTran(17000)
                                    Label2.Visible = True
                                    Label2.Text = Language.StrTran(17024)
                                    Label3.Visible = False
                                    Label4.Visible = False
                                Case Else
                                    Label1.Visible = True
                                    Label1.Text = Language.StrTran(17048)
                                    Label2.Visible = True
                                    Label2.Text = Language.StrTran(17060)
                                    Label3.Visible = False
                                    Label4.Visible = False

                            End Select

                            ' N1 and N2 get 3..10000 for every listed shape. A value below 3 left
                            ' by another type, such as 0 from 边缘定位, is raised to 3 here.
                            N1.Visible = True
                            N1.Maximum = 10000
                            N1.Minimum = 3

                            N2.Visible = True
                            N2.Maximum = 10000
                            N2.Minimum = 3

                            ' N3 and N4 are hidden for circles and lines but still get a range of
                            ' 3..10000. Their stored values are clamped as if visible.
                            N3.Visible = False
                            N3.Maximum = 10000
                            N3.Minimum = 3

                            N4.Visible = False
                            N4.Maximum = 10000
                            N4.Minimum = 3
                        ' The ellipse and rectangle show all four size fields, each bounded
                        ' 3..10000.
                        Case NiCamera.ShapeType.椭圆
                            Select Case Language.SysLanguage
                                Case Language.LanguageEnum.英文
                                    Label1.Visible = True
                                    Label1.Text = Language.StrTran(17072)
                                    Label2.Visible = True
                                    Label2.Text = Language.StrTran(17104)
                                    Label3.Visible = True
                                    Label3.Text = Language.StrTran(17136)
                                    Label4.Visible = True
                                    Label4.Text = Language.StrTran(17168)
                                Case Else
                                    Label1.Visible = True
                                    Label1.Text = Language.StrTran(17200)
                                    Label2.Visible = True
                                    Label2.Text = Language.StrTran(17218)
                                    Label3.Visible = True
                                    Label3.Text = Language.StrTran(17236)
                                    Label4.Visible = True
                                    Label4.Text = Language.StrTran(17254)
                            End Select

                            N1.Visible = True
                            N1.Maximum = 10000
                            N1.Minimum = 3

                            N2.Visible = True
                            N2.Maximum = 10000
                            N2.Minimum = 3

                            N3.Visible = True
                            N3.Maximum = 10000
                            N3.Minimum = 3

                            N4.Visible = True
                            N4.Maximum = 10000
                            N4.Minimum = 3
                        ' The rectangle branch matches the ellipse branch in visibility and
                        ' ranges. Only the label texts differ.
                        Case NiCamera.ShapeType.矩形
                            Select Case Language.SysLanguage
                                Case Language.LanguageEnum.英文
                                    Label1.Visible = True
                                    Label1.Text = Language.StrTran(17272)
                                    Label2.Visible = True
                                    Label2.Text = Language.StrTran(17296)
                                    Label3.Visible = True
                                    Label3.Text = Language.StrTran(17320)
                                    Label4.Visible = True
                                    Label4.Text = Language.StrTran(17342)
                                Case Else
                                    Label1.Visible = True
                                    Label1.Text = Language.StrTran(17364)
                                    Label2.Visible = True
                                    Label2.Text = Language.StrTran(17376)
                                    Label3.Visible = True
                                    Label3.Text = Language.StrTran(17388)
                                    Label4.Visible = True
                                    Label4.Text = Language.StrTran(17400)
                            End Select
                            N1.Visible = True
                            N1.Maximum = 10000
                            N1.Minimum = 3

                            N2.Visible = True
                            N2.Maximum = 10000
                            N2.Minimum = 3

                            N3.Visible = True
                            N3.Maximum = 10000
                            N3.Minimum = 3

                            N4.Visible = True
                            N4.Maximum = 10000
                            N4.Minimum = 3

                        ' The line branch mirrors the circle branch: two visible size fields, and
                        ' N3 and N4 hidden with the same 3..10000 range.
                        Case NiCamera.ShapeType.直线
                            Select Case Language.SysLanguage
                                Case Language.LanguageEnum.英文
                                    Label1.Visible = True
                                    Label1.Text = Language.StrTran(17412)
                                    Label2.Visible = True
                                    Label2.Text = Language.StrTran(15788)
                                    Label3.Visible = False
                                    Label4.Visible = False
                                Case Else
                                    Label1.Visible = True
                                    Label1.Text = Language.StrTran(17436)
                                    Label2.Visible = True
                                    Label2.Text = Language.StrTran(15870)
                                    Label3.Visible = False
                                    Label4.Visible = False
                            End Select

                            N1.Visible = True
                            N1.Maximum = 10000
                            N1.Minimum = 3

                            N2.Visible = True
                            N2.Maximum = 10000
                            N2.Minimum = 3

                            N3.Visible = False
                            N3.Maximum = 10000
                            N3.Minimum = 3

                            N4.Visible = False
                            N4.Maximum = 10000
                            N4.Minimum = 3
                    End Select

                    ' Label5, Label6 and Label10..Label14 are set after the shape switch. These
                    ' labels are the same for every shape.
                    Select Case Language.SysLanguage
                        Case Language.LanguageEnum.英文
                            ' Label6 gets text here while N6 is shown below with 0..100. Label13
                            ' is shown together with N13, and Label15 is hidden.
                            Label5.Visible = True
                            Label5.Text = Language.StrTran(17448)
                            Label6.Visible = True
                            Label6.Text = Language.StrTran(15506)
                            Label10.Visible = True
                            Label10.Text = Language.StrTran(15766)
                            Label11.Visible = True
                            Label11.Text = Language.StrTran(15788)
                            Label12.Visible = True
                            Label12.Text = Language.StrTran(15812)
                            Label13.Visible = True
                            Label13.Text = Language.StrTran(17478)
                            Label14.Visible = True
                            Label14.Text = Language.StrTran(17496)
                            Label15.Visible = False
                        Case Else
                            Label5.Visible = True
                            Label5.Text = Language.StrTran(15614)
                            Label6.Visible = True
                            Label6.Text = Language.StrTran(15592)
                            Label10.Visible = True
                            Label10.Text = Language.StrTran(15860)
                            Label11.Visible = True
                            Label11.Text = Language.StrTran(15870)
                            Label12.Visible = True
                            Label12.Text = Language.StrTran(15882)
                            Label13.Visible = True
                            Label13.Text = Language.StrTran(17510)
                            Label14.Visible = True
                            Label14.Text = Language.StrTran(17522)
                            Label15.Visible = False

                    End Select

                    ' N5 0..180 and N6 0..100 apply to every shape, so they are set once after the
                    ' shape switch.
                    N5.Visible = True
                    N5.Maximum = 180
                    N5.Minimum = 0

                    N6.Visible = True
                    N6.Maximum = 100
                    N6.Minimum = 0

                    N10.Visible = True
                    N10.Maximum = 255
                    N10.Minimum = 1


                    N11.Visible = True
                    N11.Maximum = 255
                    ' N11 starts at 3 here, while N10, N12 and N13 start at 1.
                    N11.Minimum = 3

                    N12.Visible = True
                    N12.Maximum = 255
                    N12.Minimum = 1
                    ' N13 is capped at 255 here, against 1000 for 边缘定位, 寻找直线 and 寻找圆.
                    N13.Visible = True
                    N13.Maximum = 255
                    N13.Minimum = 1


                    Contrast.Visible = True
                    Strategy.Visible = False

                    Select Case Language.SysLanguage
                        Case Language.LanguageEnum.英文
                            Contrast.Items.Clear()
                            Contrast.Items.Add(Language.StrTran(17534))
                            Contrast.Items.Add(Language.StrTran(17550))
                            Contrast.Items.Add(Language.StrTran(17568))
                            Contrast.Items.Add(Language.StrTran(17590))
                            ' The Contrast choice is always reset to item 0 here. Unlike most
                            ' types, the previous selection is not carried over.
                            Contrast.SelectedIndex = 0
                        Case Else
                            Contrast.Items.Clear()
                            Contrast.Items.Add(Language.StrTran(17602))
                            Contrast.Items.Add(Language.StrTran(17608))
                            Contrast.Items.Add(Language.StrTran(17616))
                            Contrast.Items.Add(Language.StrTran(17624))
                            Contrast.SelectedIndex = 0

                    End Select
                    SubPixelAccuracy.Visible = False

                    AxCWIMAQViewer2.Image.SetSize(0, 0)
                    AxCWIMAQViewer2.RefreshImage()
                    AxCWIMAQViewer2.Roi.Clear()
                    AxCWIMAQViewer2.Image.Overlays.Default.Clear()

                    If inital Then init(Type)


                ' The line-finding type reuses the contour labels. It adds N6 (0..2) and N13
                ' (1..1000).
                Case NiCamera.NI_Type.寻找直线
                    AxCWIMAQViewer1.Roi.Clear()
                    Select Case TabControl1.SelectedIndex
                        Case 0

                            CType(AxCWIMAQViewer1.Roi, NationalInstruments.Vision.Roi).Color = NationalInstruments.Vision.Rgb32Value.GreenColor
                            AxCWIMAQViewer1.ActiveTool = ViewerTools.RotatedRectangle

                        Case 1
                            CType(AxCWIMAQViewer1.Roi, NationalInstruments.Vision.Roi).Color = NationalInstruments.Vision.Rgb32Value.BlueColor
                            AxCWIMAQViewer1.ActiveTool = ViewerTools.Pan

                        Case 2
                            CType(AxCWIMAQViewer1.Roi, NationalInstruments.Vision.Roi).Color = NationalInstruments.Vision.Rgb32Value.GreenColor
                            AxCWIMAQViewer1.ActiveTool = ViewerTools.Pan

                    End Select

                    TabControl1.Enabled = True
                    TableLayoutPanel4.Visible = True
                    TableLayoutPanel6.Visible = True
                    ' Label1..Label5 and Label15 follow 边缘轮廓, but Label6 and Label13 are shown
                    ' too, matching N6 and N13 below. Label11 and Label12 take the IDs used by
                    ' 边缘定位.
                    Select Case Language.SysLanguage
                        Case Language.LanguageEnum.英文
                            Label1.Visible = True
                            Label1.Text = Language.StrTran(16438)
                            Label2.Visible = True
                            Label2.Text = Language.StrTran(16452)
                            Label3.Visible = True
                            Label3.Text = Language.StrTran(16466)
                            Label4.Visible = True
                            Label4.Text = Language.StrTran(16478)
                            Label5.Visible = True
                            Label5.Text = Language.StrTran(12502)
                            Label6.Visible = True
                            Label6.Text = Language.StrTran(17632)
                            Label10.Visible = True
                            Label10.Text = Language.StrTran(15766)
                            Label11.Visible = True
                            Label11.Text = Language.StrTran(16142)
                            Label12.Visible = True
                            Label12.Text = Language.StrTran(16158)
                            Label13.Visible = True
                            Label13.Text = Language.StrTran(15812)
                            Label14.Visible = True
                            Label14.Text = Language.StrTran(17652)
                            Label15.Visible = True
                            Label15.Text = Language.StrTran(16494)

                        Case Else
                            Label1.Visible = True
                            Label1.Text = Language.StrTran(16516)
                            Label2.Visible = True
                            Label2.Text = Language.StrTran(16528)
                            Label3.Visible = True
                            Label3.Text = Language.StrTran(16540)
                            Label4.Visible = True
                            Label4.Text = Language.StrTran(16546)
                            Label5.Visible = True
                            Label5.Text = Language.StrTran(16552)
                            Label6.Visible = True
                            Label6.Text = Language.StrTran(17674)
                            Label10.Visible = True
                            Label10.Text = Language.StrTran(15860)
                            Label11.Visible = True
                            Label11.Text = Language.StrTran(17682)
                            Label12.Visible = True
                            Label12.Text = Language.StrTran(16274)
                            Label13.Visible = True
                            Label13.Text = Language.StrTran(15882)
                            Label14.Visible = True
                            Label14.Text = Language.StrTran(17690)
                            Label15.Visible = True
                            Label15.Text = Language.StrTran(16560)

                    End Select

                    N1.Visible = True
                    N1.Maximum = AxCWIMAQViewer1.Image.Width
                    N1.Minimum = 0

                    N2.Visible = True
                    N2.Maximum = AxCWIMAQViewer1.Image.Height
                    N2.Minimum = 0


                    N3.Visible = True
                    N3.Maximum = AxCWIMAQViewer1.Image.Width
                    N3.Minimum = 0

                    N4.Visible = True
                    N4.Maximum = AxCWIMAQViewer1.Image.Height
                    N4.Minimum = 0


                    N5.Visible = True
                    N5.Maximum = 180
                    N5.Minimum = -180

                    N6.Visible = True
                    ' N6 accepts only 0, 1 or 2 for this type.
                    N6.Maximum = 2
                    N6.Minimum = 0

                    N10.Visible = True
                    N10.Maximum = 255
                    N10.Minimum = 1

                    N11.Visible = True
                    N11.Maximum = 255
                    N11.Minimum = 3

                    ' N12 and N13 both allow 1..1000 here, while N10 and N11 stay within 255.
                    N12.Visible = True
                    N12.Maximum = 1000
                    N12.Minimum = 1
                    N13.Visible = True
                    N13.Maximum = 1000
                    N13.Minimum = 1
                    Contrast.Visible = True
                    Strategy.Visible = True

                    N20.Visible = False
                    N21.Visible = False
                    N22.Visible = False
                    N23.Visible = False
                    Label20.Visible = False
                    Label21.Visible = False
                    Label22.Visible = False
                    Label23.Visible = False
                    MyButton1.Visible = False

                    Dim locate As Integer
                    Select Case Language.SysLanguage
                        Case Language.LanguageEnum.英文
                            locate = Contrast.SelectedIndex
                            Contrast.Items.Clear()
                            Contrast.Items.Add(Language.StrTran(17702))
                            Contrast.Items.Add(Language.StrTran(17726))
                            Contrast.Items.Add(Language.StrTran(17748))
                            Contrast.Items.Add(Language.StrTran(17782))
                            ' The Contrast list has five entries here. A saved index of 4 from
                            ' this type becomes 0 in any four-entry list.
                            Contrast.Items.Add(Language.StrTran(17822))
                            If locate < 0 Or locate > Contrast.Items.Count - 1 Then locate = 0
                            Contrast.SelectedIndex = locate

                            ' Strategy uses the same four IDs as 边缘轮廓 and 宽度检测 in each language,
                            ' so its index carries over among the three.
                            locate = Strategy.SelectedIndex
                            Strategy.Items.Clear()
                            Strategy.Items.Add(Language.StrTran(16624))
                            Strategy.Items.Add(Language.StrTran(16654))
                            Strategy.Items.Add(Language.StrTran(16684))
                            Strategy.Items.Add(Language.StrTran(16714))
                            If locate < 0 Or locate > Strategy.Items.Count - 1 Then locate = 0
                            Strategy.SelectedIndex = locate
                        Case Else
                            locate = Contrast.SelectedIndex
                            Contrast.Items.Clear()
                            Contrast.Items.Add(Language.StrTran(17860))
                            Contrast.Items.Add(Language.StrTran(17878))
                            Contrast.Items.Add(Language.StrTran(17896))
                            Contrast.Items.Add(Language.StrTran(17914))
                            Contrast.Items.Add(Language.StrTran(17932))
                            If locate < 0 Or locate > Contrast.Items.Count - 1 Then locate = 0
                            Contrast.SelectedIndex = locate

                            locate = Strategy.SelectedIndex
                            Strategy.Items.Clear()
                            Strategy.Items.Add(Language.StrTran(16768))
                            Strategy.Items.Add(Language.StrTran(16778))
                            Strategy.Items.Add(Language.StrTran(16788))
                            Strategy.Items.Add(Language.StrTran(16798))
                            If locate < 0 Or locate > Strategy.Items.Count - 1 Then locate = 0
                            Strategy.SelectedIndex = locate

                    End Select

                    SubPixelAccuracy.Visible = False

                    AxCWIMAQViewer2.Image.SetSize(0, 0)
                    AxCWIMAQViewer2.RefreshImage()
                    AxCWIMAQViewer2.Roi.Clear()
                    AxCWIMAQViewer2.Image.Overlays.Default.Clear()

                    If inital Then init(Type)

                ' The circle-finding type draws an annulus on tab 0.
                Case NiCamera.NI_Type.寻找圆
                    AxCWIMAQViewer1.Roi.Clear()
                    Select Case TabControl1.SelectedIndex
                        Case 0

                            CType(AxCWIMAQViewer1.Roi, NationalInstruments.Vision.Roi).Color = NationalInstruments.Vision.Rgb32Value.GreenColor
                            ' No other case selects the annulus tool.
                            AxCWIMAQViewer1.ActiveTool = ViewerTools.Annulus

                        Case 1
                            CType(AxCWIMAQViewer1.Roi, NationalInstruments.Vision.Roi).Color = NationalInstruments.Vision.Rgb32Value.BlueColor
                            AxCWIMAQViewer1.ActiveTool = ViewerTools.Pan

                        Case 2
                            CType(AxCWIMAQViewer1.Roi, NationalInstruments.Vision.Roi).Color = NationalInstruments.Vision.Rgb32Value.GreenColor
                            AxCWIMAQViewer1.ActiveTool = ViewerTools.Pan

                    End Select

                    TabControl1.Enabled = True
                    TableLayoutPanel4.Visible = True
                    TableLayoutPanel6.Visible = True
                    ' Label1 and Label2 reuse the IDs of the template types, while the other
                    ' labels have their own IDs. All twelve labels set here are shown in both
                    ' languages.
                    Select Case Language.SysLanguage
                        Case Language.LanguageEnum.英文
                            Label1.Visible = True
                            Label1.Text = Language.StrTran(6060)
                            Label2.Visible = True
                            Label2.Text = Language.StrTran(6098)
                            Label3.Visible = True
                            Label3.Text = Language.StrTran(17950)
                            Label4.Visible = True
                            Label4.Text = Language.StrTran(17970)
                            Label5.Visible = True
                            Label5.Text = Language.StrTran(17990)
                            Label6.Visible = True
                            Label6.Text = Language.StrTran(18016)
                            Label10.Visible = True
                            Label10.Text = Language.StrTran(18038)
                            Label11.Visible = True
                            Label11.Text = Language.StrTran(16142)
                            Label12.Visible = True
                            Label12.Text = Language.StrTran(16158)
                            Label13.Visible = True
                            Label13.Text = Language.StrTran(15812)
                            Label14.Visible = True
                            Label14.Text = Language.StrTran(16494)
                            Label15.Visible = True
                            Label15.Text = Language.StrTran(16192)

                        Case Else
                            Label1.Visible = True
                            Label1.Text = Language.StrTran(6060)
                            Label2.Visible = True
                            Label2.Text = Language.StrTran(6098)
                            Label3.Visible = True
                            Label3.Text = Language.StrTran(18066)
                            Label4.Visible = True
                            Label4.Text = Language.StrTran(18078)
                            Label5.Visible = True
                            Label5.Text = Language.StrTran(18090)
                            Label6.Visible = True
                            Label6.Text = Language.StrTran(18102)
                            Label10.Visible = True
                            Label10.Text = Language.StrTran(18114)
                            Label11.Visible = True
                            Label11.Text = Language.StrTran(16266)
                            Label12.Visible = True
                            Label12.Text = Language.StrTran(16274)
                            Label13.Visible = True
                            Label13.Text = Language.StrTran(15882)
                            Label14.Visible = True
                            Label14.Text = Language.StrTran(16560)
                            Label15.Visible = True
                            Label15.Text = Language.StrTran(16286)

                    End Select

                    N1.Visible = True
                    N1.Maximum = AxCWIMAQViewer1.Image.Width
                    N1.Minimum = 0

                    N2.Visible = True
                    N2.Maximum = AxCWIMAQViewer1.Image.Height
                    N2.Minimum = 0


                    N3.Visible = True
                    ' Both N3 and N4 are bounded by the image height, with a lower bound of 1.
                    N3.Maximum = AxCWIMAQViewer1.Image.Height
                    ' With a minimum of 1, an empty inspection image gives 1..1 once Minimum pulls
                    ' Maximum up. An image 480 pixels high gives 1..480 for both N3 and N4.
                    N3.Minimum = 1

                    N4.Visible = True
                    N4.Maximum = AxCWIMAQViewer1.Image.Height
                    N4.Minimum = 1

                    N5.Visible = True
                    ' N5 and N6 span a full 0..360 for this type.
                    N5.Maximum = 360
                    N5.Minimum = 0

                    N6.Visible = True
                    N6.Maximum = 360
                    N6.Minimum = 0

                    N10.Visible = True
                    N10.Maximum = 255
                    N10.Minimum = 1

                    N11.Visible = True
                    N11.Maximum = 255
                    N11.Minimum = 1

                    N12.Visible = True
                    N12.Maximum = 255
                    N12.Minimum = 1
                    N13.Visible = True
                    N13.Maximum = 1000
                    N13.Minimum = 1
                    Contrast.Visible = True
                    Strategy.Visible = True

                    N20.Visible = False
                    N21.Visible = False
                    N22.Visible = False
                    N23.Visible = False
                    Label20.Visible = False
                    Label21.Visible = False
                    Label22.Visible = False
                    Label23.Visible = False
                    MyButton1.Visible = False
                    ' Neither list restores an earlier index in this case, and no locate variable
                    ' is declared.
                    Select Case Language.SysLanguage
                        Case Language.LanguageEnum.英文

                            Contrast.Items.Clear()
                            Contrast.Items.Add(Language.StrTran(18128))
                            ' Only two Contrast entries exist here, in both languages.
                            Contrast.Items.Add(Language.StrTran(18166))
                            ' Both lists are reset to item 0 on every call, so earlier selections
                            ' are dropped.
                            Contrast.SelectedIndex = 0

                            Strategy.Items.Clear()
                            ' The Strategy entries reuse the IDs of the edge-locating Contrast
                            ' list, in a different order for the English list.
                            Strategy.Items.Add(Language.StrTran(16298))
                            Strategy.Items.Add(Language.StrTran(18204))
                            Strategy.Items.Add(Language.StrTran(16370))
                            Strategy.Items.Add(Language.StrTran(16346))
                            Strategy.SelectedIndex = 0
                        Case Else

                            Contrast.Items.Clear()
                            Contrast.Items.Add(Language.StrTran(18248))
                            Contrast.Items.Add(Language.StrTran(18258))
                            Contrast.SelectedIndex = 0

                            ' Case Else keeps the 边缘定位 Case Else IDs in their exact order. In the
                            ' 英文 list above, position 1 uses a new ID and positions 2 and 3 are
                            ' swapped.
                            Strategy.Items.Clear()
                            Strategy.Items.Add(Language.StrTran(16392))
                            Strategy.Items.Add(Language.StrTran(16402))
                            Strategy.Items.Add(Language.StrTran(16414))
                            Strategy.Items.Add(Language.StrTran(16426))
                            Strategy.SelectedIndex = 0

                    End Select

                    SubPixelAccuracy.Visible = False

                    AxCWIMAQViewer2.Image.SetSize(0, 0)
                    AxCWIMAQViewer2.RefreshImage()
                    AxCWIMAQViewer2.Roi.Clear()
                    AxCWIMAQViewer2.Image.Overlays.Default.Clear()

                    If inital Then init(Type)

                ' The line-intersection type shows the drawing tool only on tab 1. Contrast and
                ' Strategy are hidden.
                Case NiCamera.NI_Type.直线交点
                    AxCWIMAQViewer1.Roi.Clear()
                    Select Case TabControl1.SelectedIndex
                        Case 0

                            CType(AxCWIMAQViewer1.Roi, NationalInstruments.Vision.Roi).Color = NationalInstruments.Vision.Rgb32Value.GreenColor
                            AxCWIMAQViewer1.ActiveTool = ViewerTools.Pan

                        Case 1
                            CType(AxCWIMAQViewer1.Roi, NationalInstruments.Vision.Roi).Color = NationalInstruments.Vision.Rgb32Value.BlueColor
                            AxCWIMAQViewer1.ActiveTool = ViewerTools.Rectangle

                        Case 2
                            CType(AxCWIMAQViewer1.Roi, NationalInstruments.Vision.Roi).Color = NationalInstruments.Vision.Rgb32Value.GreenColor
                            AxCWIMAQViewer1.ActiveTool = ViewerTools.Pan

                    End Select

                    TabControl1.Enabled = True
                    TableLayoutPanel4.Visible = True
                    TableLayoutPanel6.Visible = True
                    ' Label14 and Label15 are hidden. Label13 is shown together with N13.
                    Select Case Language.SysLanguage
                        Case Language.LanguageEnum.英文
                            Label1.Visible = True
                            Label1.Text = Language.StrTran(17412)
                            Label2.Visible = True
                            Label2.Text = Language.StrTran(15788)
                            Label3.Visible = True
                            Label3.Text = Language.StrTran(14068)
                            Label4.Visible = True
                            Label4.Text = Language.StrTran(18268)
                            Label5.Visible = True
                            Label5.Text = Language.StrTran(15546)
                            Label6.Visible = True
                            Label6.Text = Language.StrTran(15506)
                            Label10.Visible = True
                            Label10.Text = Language.StrTran(15766)
                            Label11.Visible = True
                            Label11.Text = Language.StrTran(15788)
                            Label12.Visible = True
                            Label12.Text = Language.StrTran(15812)
                            Label13.Visible = True
                            Label13.Text = Language.StrTran(17478)
                            Label14.Visible = False
                            Label15.Visible = False

                        Case Else
                            Label1.Visible = True
                            Label1.Text = Language.StrTran(17436)
                            Label2.Visible = True
                            Label2.Text = Language.StrTran(15870)
                            Label3.Visible = True
                            Label3.Text = Language.StrTran(18310)
                            Label4.Visible = True
                            Label4.Text = Language.StrTran(18318)
                            Label5.Visible = True
                            Label5.Text = Language.StrTran(15614)
                            Label6.Visible = True
                            Label6.Text = Language.StrTran(15592)
                            Label10.Visible = True
                            Label10.Text = Language.StrTran(15860)
                            Label11.Visible = True
                            Label11.Text = Language.StrTran(15870)
                            Label12.Visible = True
                            Label12.Text = Language.StrTran(15882)
                            Label13.Visible = True
                            Label13.Text = Language.StrTran(17510)
                            Label14.Visible = False
                            Label15.Visible = False

                    End Select



                    ' N1 and N2 get fixed ranges of 3..10000 here, not ranges based on the image.
                    N1.Visible = True

                    N1.Maximum = 10000
                    N1.Minimum = 3

                    N2.Visible = True
                    N2.Maximum = 10000
                    N2.Minimum = 3


                    N3.Visible = True
                    ' N3 accepts 0..4 and N4 accepts 0..60 here.
                    N3.Maximum = 4
                    N3.Minimum = 0

                    N4.Visible = True
                    N4.Maximum = 60
                    N4.Minimum = 0


                    N5.Visible = True
                    N5.Maximum = 180
                    N5.Minimum = 0

                    N6.Visible = True
                    N6.Maximum = 100
                    N6.Minimum = 0

                    N10.Visible = True
                    N10.Maximum = 255
                    N10.Minimum = 1

                    ' N11 runs 1..1000, while N10, N12 and N13 stay within 1..255.
                    N11.Visible = True
                    N11.Maximum = 1000
                    N11.Minimum = 1

                    N12.Visible = True
                    N12.Maximum = 255
                    N12.Minimum = 1
                    N13.Visible = True
                    N13.Maximum = 255
                    N13.Minimum = 1
                    ' Both lists are hidden with their items left untouched, so a later type still
                    ' sees the indexes they held.
                    Contrast.Visible = False
                    Strategy.Visible = False
                    SubPixelAccuracy.Visible = False

                    N20.Visible = True
                    N21.Visible = True
                    N22.Visible = True
                    N23.Visible = True
                    Label20.Visible = True
                    Label21.Visible = True
                    Label22.Visible = True
                    Label23.Visible = True
                    MyButton1.Visible = True

                    AxCWIMAQViewer2.Image.SetSize(0, 0)
                    AxCWIMAQViewer2.RefreshImage()
                    AxCWIMAQViewer2.Roi.Clear()
                    AxCWIMAQViewer2.Image.Overlays.Default.Clear()

                    If inital Then init(Type)


                ' This variant hides TableLayoutPanel6 and shows only N1..N3.
                Case NiCamera.NI_Type.直线交点1
                    AxCWIMAQViewer1.Roi.Clear()
                    Select Case TabControl1.SelectedIndex
                        Case 0

                            CType(AxCWIMAQViewer1.Roi, NationalInstruments.Vision.Roi).Color = NationalInstruments.Vision.Rgb32Value.GreenColor
                            AxCWIMAQViewer1.ActiveTool = ViewerTools.Pan

                        Case 1
                            CType(AxCWIMAQViewer1.Roi, NationalInstruments.Vision.Roi).Color = NationalInstruments.Vision.Rgb32Value.BlueColor
                            AxCWIMAQViewer1.ActiveTool = ViewerTools.Rectangle

                        Case 2
                            CType(AxCWIMAQViewer1.Roi, NationalInstruments.Vision.Roi).Color = NationalInstruments.Vision.Rgb32Value.GreenColor
                            AxCWIMAQViewer1.ActiveTool = ViewerTools.Pan

                    End Select

                    TabControl1.Enabled = True
                    TableLayoutPanel4.Visible = True
                    ' With TableLayoutPanel6 hidden, N10..N13 are also set invisible below, so
                    ' neither panel shows stale fields.
                    TableLayoutPanel6.Visible = False
                    ' Only Label1..Label3 are shown. Every other label in both panels is hidden,
                    ' matching the three visible fields.
                    Select Case Language.SysLanguage
                        Case Language.LanguageEnum.英文
                            Label1.Visible = True
                            Label1.Text = Language.StrTran(18344)
                            Label2.Visible = True
                            Label2.Text = Language.StrTran(18368)
                            Label3.Visible = True
                            Label3.Text = Language.StrTran(18268)
                            Label4.Visible = False
                            Label5.Visible = False
                            Label6.Visible = False
                            Label10.Visible = False
                            Label11.Visible = False
                            Label12.Visible = False
                            Label13.Visible = False
                            Label14.Visible = False
                            Label15.Visible = False

                        Case Else
                            Label1.Visible = True
                            Label1.Text = Language.StrTran(18392)
                            Label2.Visible = True
                            Label2.Text = Language.StrTran(18406)
                            Label3.Visible = True
                            Label3.Text = Language.StrTran(18318)
                            Label4.Visible = False
                            Label5.Visible = False
                            Label6.Visible = False
                            Label10.Visible = False
                            Label11.Visible = False
                            Label12.Visible = False
                            Label13.Visible = False
                            Label14.Visible = False
                            Label15.Visible = False
                    End Select

                    N1.Visible = True
                    ' The range is 0..MB_Count-1. With MB_Count 0, Maximum first becomes -1, then
                    ' Minimum 0 raises Maximum back to 0, so the range is 0..0.
                    N1.Maximum = Me.NiCamera.MB_Count - 1
                    N1.Minimum = 0

                    ' N2 shares N1's range. With MB_Count 3, both allow 0, 1 or 2.
                    N2.Visible = True
                    N2.Maximum = Me.NiCamera.MB_Count - 1
                    N2.Minimum = 0


                    ' N3 is fixed at 0..60. Unlike N1 and N2, it does not depend on MB_Count.
                    N3.Visible = True
                    N3.Maximum = 60
                    N3.Minimum = 0

                    N4.Visible = False
                    N5.Visible = False
                    N6.Visible = False

                    N10.Visible = False
                    N11.Visible = False
                    N12.Visible = False
                    N13.Visible = False
                    Contrast.Visible = False
                    Strategy.Visible = False
                    SubPixelAccuracy.Visible = False

                    N20.Visible = False
                    N21.Visible = False
                    N22.Visible = False
                    N23.Visible = False
                    Label20.Visible = False
                    Label21.Visible = False
                    Label22.Visible = False
                    Label23.Visible = False
                    MyButton1.Visible = False

                    AxCWIMAQViewer2.Image.SetSize(0, 0)
                    AxCWIMAQViewer2.RefreshImage()
                    AxCWIMAQViewer2.Roi.Clear()
                    AxCWIMAQViewer2.Image.Overlays.Default.Clear()

                    If inital Then init(Type)

                ' Character reading shows N1, N2 and N10..N13, plus both lists.
                Case NiCamera.NI_Type.识别字符
                    AxCWIMAQViewer1.Roi.Clear()
                    Select Case TabControl1.SelectedIndex
                        Case 0

                            CType(AxCWIMAQViewer1.Roi, NationalInstruments.Vision.Roi).Color = NationalInstruments.Vision.Rgb32Value.GreenColor
                            AxCWIMAQViewer1.ActiveTool = ViewerTools.Pan

                        Case 1
                            CType(AxCWIMAQViewer1.Roi, NationalInstruments.Vision.Roi).Color = NationalInstruments.Vision.Rgb32Value.BlueColor
                            AxCWIMAQViewer1.ActiveTool = ViewerTools.Rectangle

                        Case 2
                            CType(AxCWIMAQViewer1.Roi, NationalInstruments.Vision.Roi).Color = NationalInstruments.Vision.Rgb32Value.GreenColor
                            AxCWIMAQViewer1.ActiveTool = ViewerTools.Pan

                    End Select

                    TabControl1.Enabled = True
                    TableLayoutPanel4.Visible = True
                    TableLayoutPanel6.Visible = True
                    ' Label1, Label2 and Label10..Label15 are shown. Label3..Label6 are hidden
                    ' along with N3..N6 below.
                    Select Case Language.SysLanguage
                        Case Language.LanguageEnum.英文
                            Label1.Visible = True
                            Label1.Text = Language.StrTran(18420)
                            Label2.Visible = True
                            Label2.Text = Language.StrTran(15506)
                            Label3.Visible = False
                            Label4.Visible = False
                            Label5.Visible = False
                            Label6.Visible = False
                            Label10.Visible = True
                            Label10.Text = Language.StrTran(18438)
                            Label11.Visible = True
                            Label11.Text = Language.StrTran(18466)
                            Label12.Visible = True
                            Label12.Text = Language.StrTran(18492)
                            Label13.Visible = True
                            Label13.Text = Language.StrTran(18516)
                            Label14.Visible = True
                            Label14.Text = Language.StrTran(14068)
                            Label15.Visible = True
                            Label15.Text = Language.StrTran(18536)
                        Case Else
                            Label1.Visible = True
                            Label1.Text = Language.StrTran(18560)
                            Label2.Visible = True
                            Label2.Text = Language.StrTran(15592)
                            Label3.Visible = False
                            Label4.Visible = False
                            Label5.Visible = False
                            Label6.Visible = False
                            Label10.Visible = True
                            Label10.Text = Language.StrTran(18568)
                            Label11.Visible = True
                            Label11.Text = Language.StrTran(18578)
                            Label12.Visible = True
                            Label12.Text = Language.StrTran(18590)
                            Label13.Visible = True
                            Label13.Text = Language.StrTran(18602)
                            Label14.Visible = True
                            Label14.Text = Language.StrTran(18310)
                            Label15.Visible = True
                            Label15.Text = Language.StrTran(18614)
                    End Select


                    ' N1 allows 0..1000 and N2 allows 1..100. Both ranges are fixed and
                    ' independent of the image.
                    N1.Visible = True
                    N1.Maximum = 1000
                    N1.Minimum = 0

                    N2.Visible = True
                    N2.Maximum = 100
                    N2.Minimum = 1


                    N3.Visible = False
                    N4.Visible = False
                    N5.Visible = False
                    N6.Visible = False


                    N10.Visible = True
                    ' N10 allows 0..999 here, while N11..N13 allow 1..99.
                    N10.Maximum = 999
                    N10.Minimum = 0

                    N11.Visible = True
                    N11.Maximum = 99
                    N11.Minimum = 1

                    N12.Visible = True
                    N12.Maximum = 99
                    N12.Minimum = 1
                    N13.Visible = True
                    N13.Maximum = 99
                    N13.Minimum = 1
                    Contrast.Visible = True
                    Strategy.Visible = True

                    ' locate is shared by the Contrast and Strategy restores in this case.
                    Dim locate As Integer

                    locate = Contrast.SelectedIndex
                    Contrast.Items.Clear()
                    ' The Contrast entries use the same IDs in both languages. Only the Strategy
                    ' list below changes with the language.
                    Contrast.Items.Add(Language.StrTran(18622))
                    Contrast.Items.Add(Language.StrTran(18646))
                    Contrast.Items.Add(Language.StrTran(18674))
                    Contrast.Items.Add(Language.StrTran(18700))
                    If locate < 0 Or locate > Contrast.Items.Count - 1 Then locate = 0
                    Contrast.SelectedIndex = locate

                    locate = Strategy.SelectedIndex
                    ' The saved Strategy index is taken before the language switch, so both
                    ' branches restore it the same way.
                    Select Case Language.SysLanguage
                        Case Language.LanguageEnum.英文
                            Strategy.Items.Clear()
                            Strategy.Items.Add(Language.StrTran(18734))
                            Strategy.Items.Add(Language.StrTran(18764))
                        Case Else
                            Strategy.Items.Clear()
                            Strategy.Items.Add(Language.StrTran(18794))
                            Strategy.Items.Add(Language.StrTran(18804))
                    End Select
                    ' The list has only two entries. Any saved index above 1 falls back to 0.
                    If locate < 0 Or locate > Strategy.Items.Count - 1 Then locate = 0
                    Strategy.SelectedIndex = locate
                    SubPixelAccuracy.Visible = False

                    N20.Visible = True
                    N21.Visible = True
                    N22.Visible = True
                    N23.Visible = True
                    Label20.Visible = True
                    Label21.Visible = True
                    Label22.Visible = True
                    Label23.Visible = True
                    MyButton1.Visible = True

                    AxCWIMAQViewer2.Image.SetSize(0, 0)
                    AxCWIMAQViewer2.RefreshImage()
                    AxCWIMAQViewer2.Roi.Clear()
                    AxCWIMAQViewer2.Image.Overlays.Default.Clear()

                    If inital Then init(Type)


                ' Barcode, DM and PDF417 share one layout. The nested Select on Type only decides
                ' whether TableLayoutPanel4 and N1..N5 are shown.
                Case NiCamera.NI_Type.读取条形码, NiCamera.NI_Type.读取DM, NiCamera.NI_Type.读取PDF417
                    AxCWIMAQViewer1.Roi.Clear()
                    Select Case TabControl1.SelectedIndex
                        Case 0

                            CType(AxCWIMAQViewer1.Roi, NationalInstruments.Vision.Roi).Color = NationalInstruments.Vision.Rgb32Value.GreenColor
                            AxCWIMAQViewer1.ActiveTool = ViewerTools.Pan

                        Case 1
                            CType(AxCWIMAQViewer1.Roi, NationalInstruments.Vision.Roi).Color = NationalInstruments.Vision.Rgb32Value.BlueColor
                            AxCWIMAQViewer1.ActiveTool = ViewerTools.Rectangle

                        Case 2
                            CType(AxCWIMAQViewer1.Roi, NationalInstruments.Vision.Roi).Color = NationalInstruments.Vision.Rgb32Value.GreenColor
                            AxCWIMAQViewer1.ActiveTool = ViewerTools.Pan

                    End Select

                    ' Unlike most cases, TableLayoutPanel4 is set inside the nested Select below,
                    ' because its visibility depends on which code type was chosen.
                    TabControl1.Enabled = True


                    ' The second panel and all its labels are hidden for all three code types.
                    ' N10..N13 are hidden further down.
                    TableLayoutPanel6.Visible = False
                    Label10.Visible = False
                    Label11.Visible = False
                    Label12.Visible = False
                    Label13.Visible = False
                    Label14.Visible = False
                    Label15.Visible = False
                    ' Only DM shows the first panel. The other code types hide it but still assign
                    ' ranges to its fields.
                    Select Case Type

                        Case NiCamera.NI_Type.读取DM
                            TableLayoutPanel4.Visible = True
                            ' Label1..Label5 are shown to match N1..N5, while Label6 is hidden
                            ' together with N6.
                            Select Case Language.SysLanguage
                                Case Language.LanguageEnum.英文
                                    Label1.Visible = True
                                    Label1.Text = Language.StrTran(18814)
                                    Label2.Visible = True
                                    Label2.Text = Language.StrTran(18824)
                                    Label3.Visible = True
                                    Label3.Text = Language.StrTran(18834)
                                    Label4.Visible = True
                                    Label4.Text = Language.StrTran(18856)
                                    Label5.Visible = True
                                    Label5.Text = Language.StrTran(15766)
                                    Label6.Visible = False
                                Case Else
                                    Label1.Visible = True
                                    Label1.Text = Language.StrTran(18886)
                                    Label2.Visible = True
                                    Label2.Text = Language.StrTran(18894)
                                    Label3.Visible = True
                                    Label3.Text = Language.StrTran(18902)
                                    Label4.Visible = True
                                    Label4.Text = Language.StrTran(18912)
                                    Label5.Visible = True
                                    Label5.Text = Language.StrTran(15860)
                                    Label6.Visible = False

                            End Select

                            ' For this type N1 and N2 range 1..1000, N3 10..100 and N5 1..255.
                            N1.Visible = True
                            N1.Maximum = 1000
                            N1.Minimum = 1

                            N2.Visible = True
                            N2.Maximum = 1000
                            N2.Minimum = 1

                            N3.Visible = True
                            N3.Maximum = 100
                            N3.Minimum = 10
                            N4.Visible = True
                            ' N4 allows up to 100000, the largest bound in this form.
                            N4.Maximum = 100000
                            N4.Minimum = 10
                            N5.Visible = True
                            N5.Maximum = 255
                            N5.Minimum = 1
                            ' N6 is hidden but still gets the range 1..100.
                            N6.Visible = False

                            N6.Maximum = 100
                            N6.Minimum = 1

                        Case Else
                            ' With the panel hidden, every label and field in it is set invisible.
                            ' Their ranges are still set, so stored values stay clamped.
                            TableLayoutPanel4.Visible = False
                            Label1.Visible = False
                            Label2.Visible = False
                            Label3.Visible = False
                            Label4.Visible = False
                            Label5.Visible = False
                            Label6.Visible = False

                            ' The bounds given to these hidden fields differ from the DM ones. N1
                            ' allows 0..1000 here against 1..1000 for DM, so a value of 0 is kept
                            ' only on this path.
                            N1.Visible = False

                            N1.Maximum = 1000
                            N1.Minimum = 0

                            N2.Visible = False
                            N2.Maximum = 100
                            N2.Minimum = 1


                            N3.Visible = False
                            N3.Maximum = 10000
                            N3.Minimum = 3

                            N4.Visible = False
                            N4.Maximum = 10000
                            N4.Minimum = 3
                            N5.Visible = False

                            N5.Maximum = 180
                            N5.Minimum = 0
                            N6.Visible = False
                            N6.Maximum = 100
                            N6.Minimum = 1

                    End Select


                    N10.Visible = False
                    N11.Visible = False
                    N12.Visible = False
                    N13.Visible = False
                    ' Contrast and Strategy are hidden for all three code types without clearing
                    ' their items.
                    Contrast.Visible = False
                    Strategy.Visible = False

                    SubPixelAccuracy.Visible = False

                    N20.Visible = True
                    N21.Visible = True
                    N22.Visible = True
                    N23.Visible = True
                    Label20.Visible = True
                    Label21.Visible = True
                    Label22.Visible = True
                    Label23.Visible = True
                    MyButton1.Visible = True


                    AxCWIMAQViewer2.Image.SetSize(0, 0)
                    AxCWIMAQViewer2.RefreshImage()
                    AxCWIMAQViewer2.Roi.Clear()
                    AxCWIMAQViewer2.Image.Overlays.Default.Clear()

                    If inital Then init(Type)

                ' QR reading hides the first panel and shows only N10 and N11 from the second.
                Case NiCamera.NI_Type.读取QR
                    AxCWIMAQViewer1.Roi.Clear()
                    Select Case TabControl1.SelectedIndex
                        Case 0

                            CType(AxCWIMAQViewer1.Roi, NationalInstruments.Vision.Roi).Color = NationalInstruments.Vision.Rgb32Value.GreenColor
                            AxCWIMAQViewer1.ActiveTool = ViewerTools.Pan

                        Case 1
                            CType(AxCWIMAQViewer1.Roi, NationalInstruments.Vision.Roi).Color = NationalInstruments.Vision.Rgb32Value.BlueColor
                            AxCWIMAQViewer1.ActiveTool = ViewerTools.Rectangle

                        Case 2
                            CType(AxCWIMAQViewer1.Roi, NationalInstruments.Vision.Roi).Color = NationalInstruments.Vision.Rgb32Value.GreenColor
                            AxCWIMAQViewer1.ActiveTool = ViewerTools.Pan

                    End Select

                    TabControl1.Enabled = True


                    ' Only the second panel is shown. The first panel and its six labels are
                    ' hidden.
                    TableLayoutPanel4.Visible = False
                    TableLayoutPanel6.Visible = True
                    Select Case Language.SysLanguage
                        Case Language.LanguageEnum.英文
                            Label1.Visible = False
                            Label2.Visible = False
                            Label3.Visible = False
                            Label4.Visible = False
                            Label5.Visible = False
                            Label6.Visible = False
                            Label10.Visible = True
                            Label10.Text = Language.StrTran(15766)
                            Label11.Visible = True
                            Label11.Text = Language.StrTran(17632)
                            Label12.Visible = False
                            Label13.Visible = False
                            Label14.Visible = True
                            Label14.Text = Language.StrTran(18924)

                            Label15.Visible = True
                            Label15.Text = Language.StrTran(18948)


                        Case Else
                            Label1.Visible = False
                            Label2.Visible = False
                            Label3.Visible = False
                            Label4.Visible = False
                            Label5.Visible = False
                            Label6.Visible = False
                            Label10.Visible = True
                            Label10.Text = Language.StrTran(15860)
                            Label11.Visible = True
                            Label11.Text = Language.StrTran(18970)
                            Label12.Visible = False
                            Label13.Visible = False
                            Label14.Visible = True
                            Label14.Text = Language.StrTran(18978)
                            Label15.Visible = True
                            Label15.Text = Language.StrTran(18986)

                    End Select

                    ' The hidden fields of the first panel get the same ranges as on the barcode
                    ' and PDF417 path, so a value set there is clamped the same way here.
                    N1.Visible = False
                    N1.Maximum = 1000
                    N1.Minimum = 0

                    N2.Visible = False
                    N2.Maximum = 100
                    N2.Minimum = 1


                    N3.Visible = False
                    N3.Maximum = 10000
                    N3.Minimum = 3

                    N4.Visible = False
                    N4.Maximum = 10000
                    N4.Minimum = 3
                    N5.Visible = False

                    N5.Maximum = 180
                    N5.Minimum = 0
                    N6.Visible = False
                    N6.Maximum = 100
                    N6.Minimum = 1


                    N10.Visible = True
                    N10.Maximum = 255
                    ' N10 may be 0 here, unlike the other types' lower bound of 1. N11 accepts
                    ' only 0..2.
                    N10.Minimum = 0

                    N11.Visible = True
                    N11.Maximum = 2
                    N11.Minimum = 0
                    ' N12 and N13 are hidden without new ranges.
                    N12.Visible = False
                    N13.Visible = False
                    Contrast.Visible = True
                    Strategy.Visible = True
                    ' The Contrast list uses the same IDs in both languages, so no language switch
                    ' is needed here.
                    Dim locate As Integer
                    locate = Contrast.SelectedIndex
                    Contrast.Items.Clear()
                    Contrast.Items.Add(Language.StrTran(18994))
                    Contrast.Items.Add(Language.StrTran(19006))
                    Contrast.Items.Add(Language.StrTran(19020))
                    Contrast.Items.Add(Language.StrTran(19034))
                    If locate < 0 Or locate > Contrast.Items.Count - 1 Then locate = 0
                    Contrast.SelectedIndex = locate

                    ' Strategy also uses fixed IDs. Both lists have four entries, so saved indexes
                    ' 0..3 are kept.
                    locate = Strategy.SelectedIndex
                    Strategy.Items.Clear()
                    ' The first Strategy entry uses the same ID as the first Contrast entry.
                    Strategy.Items.Add(Language.StrTran(18994))
                    Strategy.Items.Add(Language.StrTran(19048))
                    Strategy.Items.Add(Language.StrTran(19062))
                    Strategy.Items.Add(Language.StrTran(19078))

                    If locate < 0 Or locate > Strategy.Items.Count - 1 Then locate = 0
                    Strategy.SelectedIndex = locate

                    SubPixelAccuracy.Visible = False

                    N20.Visible = True
                    N21.Visible = True
                    N22.Visible = True
                    N23.Visible = True
                    Label20.Visible = True
                    Label21.Visible = True
                    Label22.Visible = True
                    Label23.Visible = True
                    MyButton1.Visible = True


                    AxCWIMAQViewer2.Image.SetSize(0, 0)
                    AxCWIMAQViewer2.RefreshImage()
                    AxCWIMAQViewer2.Roi.Clear()
                    AxCWIMAQViewer2.Image.Overlays.Default.Clear()

                    If inital Then init(Type)


                ' VeriCode reading uses the same panel split as QR, with other ranges.
                Case NiCamera.NI_Type.读取VeriCode
                    AxCWIMAQViewer1.Roi.Clear()
                    Select Case TabControl1.SelectedIndex
                        Case 0

                            CType(AxCWIMAQViewer1.Roi, NationalInstruments.Vision.Roi).Color = NationalInstruments.Vision.Rgb32Value.GreenColor
                            AxCWIMAQViewer1.ActiveTool = ViewerTools.Pan

                        Case 1
                            CType(AxCWIMAQViewer1.Roi, NationalInstruments.Vision.Roi).Color = NationalInstruments.Vision.Rgb32Value.BlueColor
                            AxCWIMAQViewer1.ActiveTool = ViewerTools.Rectangle

                        Case 2
                            CType(AxCWIMAQViewer1.Roi, NationalInstruments.Vision.Roi).Color = NationalInstruments.Vision.Rgb32Value.GreenColor
                            AxCWIMAQViewer1.ActiveTool = ViewerTools.Pan

                    End Select

                    TabControl1.Enabled = True


                    ' The panel split matches 读取QR: the first panel hidden, and the second shown
                    ' with N10, N11, Label10, Label11, Label14 and Label15.
                    TableLayoutPanel4.Visible = False
                    TableLayoutPanel6.Visible = True
                    Select Case Language.SysLanguage
                        Case Language.LanguageEnum.英文
                            Label1.Visible = False
                            Label2.Visible = False
                            Label3.Visible = False
                            Label4.Visible = False
                            Label5.Visible = False
                            Label6.Visible = False
                            Label10.Visible = True
                            Label10.Text = Language.StrTran(19094)
                            Label11.Visible = True
                            Label11.Text = Language.StrTran(19126)

                            Label12.Visible = False
                            Label13.Visible = False
                            Label14.Visible = True
                            Label14.Text = Language.StrTran(19144)

                            Label15.Visible = True
                            Label15.Text = Language.StrTran(19156)

                        Case Else
                            Label1.Visible = False
                            Label2.Visible = False
                            Label3.Visible = False
                            Label4.Visible = False
                            Label5.Visible = False
                            Label6.Visible = False
                            Label10.Visible = True
                            Label10.Text = Language.StrTran(19178)
                            Label11.Visible = True
                            Label11.Text = Language.StrTran(19190)
                            Label12.Visible = False
                            Label13.Visible = False
                            Label14.Visible = True
                            Label14.Text = Language.StrTran(19202)
                            Label15.Visible = True
                            Label15.Text = Language.StrTran(15648)

                    End Select

                    ' The hidden ranges repeat those of 读取QR.
                    N1.Visible = False
                    N1.Maximum = 1000
                    N1.Minimum = 0

                    N2.Visible = False
                    N2.Maximum = 100
                    N2.Minimum = 1


                    N3.Visible = False
                    N3.Maximum = 10000
                    N3.Minimum = 3

                    N4.Visible = False
                    N4.Maximum = 10000
                    N4.Minimum = 3
                    N5.Visible = False

                    N5.Maximum = 180
                    N5.Minimum = 0
                    N6.Visible = False
                    N6.Maximum = 100
                    N6.Minimum = 1


                    N10.Visible = True
                    ' N10 accepts 1..8 and N11 accepts -1..9.
                    N10.Maximum = 8
                    N10.Minimum = 1

                    N11.Visible = True
                    N11.Maximum = 9
                    N11.Minimum = -1
                    N12.Visible = False
                    ' N12 is hidden but still gets the range 0..255.
                    N12.Maximum = 255
                    N12.Minimum = 0

                    ' N13 is hidden without a new range.
                    N13.Visible = False

                    Contrast.Visible = True
                    Strategy.Visible = True
                    ' The Contrast IDs are the same in both languages, while Strategy is rebuilt
                    ' per language below.
                    Dim locate As Integer
                    locate = Contrast.SelectedIndex
                    Contrast.Items.Clear()
                    Contrast.Items.Add(Language.StrTran(19210))
                    Contrast.Items.Add(Language.StrTran(19216))
                    Contrast.Items.Add(Language.StrTran(19222))
                    Contrast.Items.Add(Language.StrTran(19228))
                    If locate < 0 Or locate > Contrast.Items.Count - 1 Then locate = 0
                    Contrast.SelectedIndex = locate

                    ' The Strategy index is saved once, before the language switch. Each branch
                    ' then clears, refills and restores it.
                    locate = Strategy.SelectedIndex
                    Select Case Language.SysLanguage
                        Case Language.LanguageEnum.英文
                            Strategy.Items.Clear()
                            Strategy.Items.Add(Language.StrTran(19236))
                            Strategy.Items.Add(Language.StrTran(19262))
                            Strategy.Items.Add(Language.StrTran(19284))

                            ' Each language builds three Strategy entries, so indexes 0..2 are
                            ' kept and anything higher becomes 0.
                            If locate < 0 Or locate > Strategy.Items.Count - 1 Then locate = 0
                            Strategy.SelectedIndex = locate
                        Case Else
                            Strategy.Items.Clear()
                            Strategy.Items.Add(Language.StrTran(19306))
                            Strategy.Items.Add(Language.StrTran(19318))
                            Strategy.Items.Add(Language.StrTran(19330))
                            If locate < 0 Or locate > Strategy.Items.Count - 1 Then locate = 0
                            Strategy.SelectedIndex = locate
                    End Select
                    SubPixelAccuracy.Visible = False

                    N20.Visible = True
                    N21.Visible = True
                    N22.Visible = True
                    N23.Visible = True
                    Label20.Visible = True
                    Label21.Visible = True
                    Label22.Visible = True
                    Label23.Visible = True
                    MyButton1.Visible = True


                    AxCWIMAQViewer2.Image.SetSize(0, 0)
                    AxCWIMAQViewer2.RefreshImage()
                    AxCWIMAQViewer2.Roi.Clear()
                    AxCWIMAQViewer2.Image.Overlays.Default.Clear()

                    If inital Then init(Type)


                ' This type hides the second panel and all drawing tools, and shows six index
                ' fields.
                Case NiCamera.NI_Type.多个

                    AxCWIMAQViewer1.Roi.Clear()
                    ' Every tab gets the pan tool, so no region can be drawn for this type. Only
                    ' the ROI color still changes with the tab.
                    Select Case TabControl1.SelectedIndex
                        Case 0

                            CType(AxCWIMAQViewer1.Roi, NationalInstruments.Vision.Roi).Color = NationalInstruments.Vision.Rgb32Value.GreenColor
                            AxCWIMAQViewer1.ActiveTool = ViewerTools.Pan

                        Case 1
                            CType(AxCWIMAQViewer1.Roi, NationalInstruments.Vision.Roi).Color = NationalInstruments.Vision.Rgb32Value.BlueColor
                            AxCWIMAQViewer1.ActiveTool = ViewerTools.Pan

                        Case 2
                            CType(AxCWIMAQViewer1.Roi, NationalInstruments.Vision.Roi).Color = NationalInstruments.Vision.Rgb32Value.GreenColor
                            AxCWIMAQViewer1.ActiveTool = ViewerTools.Pan

                    End Select

                    TabControl1.Enabled = True
                    ' Only the first panel is shown, with all six labels and N1..N6.
                    TableLayoutPanel4.Visible = True
                    TableLayoutPanel6.Visible = False
                    ' These label texts are set without a language switch. The same IDs are used
                    ' in every language.
                    Label1.Visible = True
                    Label1.Text = Language.StrTran(19340)
                    Label2.Visible = True
                    Label2.Text = Language.StrTran(19356)
                    Label3.Visible = True
                    Label3.Text = Language.StrTran(19364)
                    Label4.Visible = True
                    Label4.Text = Language.StrTran(19372)
                    Label5.Visible = True
                    Label5.Text = Language.StrTran(19380)
                    Label6.Visible = True
                    Label6.Text = Language.StrTran(19388)
                    Label10.Visible = False

                    Label11.Visible = False
                    Label12.Visible = False
                    Label13.Visible = False
                    Label14.Visible = False

                    Label15.Visible = False

                    N1.Visible = True
                    ' Each field allows -1 up to MB_Count-1. With MB_Count 0 the range collapses
                    ' to -1..-1, and with MB_Count 5 it is -1..4.
                    N1.Maximum = Me.NiCamera.MB_Count - 1
                    N1.Minimum = -1

                    ' N2..N6 repeat N1's range, so all six fields are bound by the same MB_Count.
                    N2.Visible = True

                    N2.Maximum = Me.NiCamera.MB_Count - 1
                    N2.Minimum = -1


                    N3.Visible = True
                    N3.Maximum = Me.NiCamera.MB_Count - 1
                    N3.Minimum = -1

                    N4.Visible = True
                    N4.Maximum = Me.NiCamera.MB_Count - 1
                    N4.Minimum = -1
                    N5.Visible = True
                    N5.Maximum = Me.NiCamera.MB_Count - 1
                    N5.Minimum = -1
                    N6.Visible = True
                    N6.Maximum = Me.NiCamera.MB_Count - 1
                    N6.Minimum = -1

                    ' The fields of the second panel are hidden along with their panel.
                    N10.Visible = False
                    N11.Visible = False
                    N12.Visible = False
                    N13.Visible = False

                    Contrast.Visible = False
                    Strategy.Visible = False

                    N20.Visible = False
                    N21.Visible = False
                    N22.Visible = False
                    N23.Visible = False
                    Label20.Visible = False
                    Label21.Visible = False
                    Label22.Visible = False
                    Label23.Visible = False
                    MyButton1.Visible = False
                    SubPixelAccuracy.Visible = False

                    AxCWIMAQViewer2.Image.SetSize(0, 0)
                    AxCWIMAQViewer2.RefreshImage()
                    AxCWIMAQViewer2.Roi.Clear()
                    AxCWIMAQViewer2.Image.Overlays.Default.Clear()

                    If inital Then init(Type)

                ' 无 clears both viewers and disables the tabs. It is the only case that clears the
                ' overlays of AxCWIMAQViewer1.
                Case NiCamera.NI_Type.无


                    AxCWIMAQViewer1.Roi.Clear()
                    AxCWIMAQViewer1.Image.Overlays.Default.Clear()

                    ' The ROI is reset to green with the pan tool, so nothing can be drawn while 无
                    ' is selected.
                    CType(AxCWIMAQViewer1.Roi, NationalInstruments.Vision.Roi).Color = NationalInstruments.Vision.Rgb32Value.GreenColor
                    AxCWIMAQViewer1.ActiveTool = ViewerTools.Pan

                    AxCWIMAQViewer2.Image.SetSize(0, 0)
                    AxCWIMAQViewer2.RefreshImage()
                    AxCWIMAQViewer2.Roi.Clear()
                    AxCWIMAQViewer2.Image.Overlays.Default.Clear()

                    TabControl1.Enabled = False


                    ' Only the two panels are hidden. The individual labels, fields, lists,
                    ' SubPixelAccuracy and MyButton1 keep the visibility the previous type gave
                    ' them, and Lod is left True when the method returns.
                    TableLayoutPanel4.Visible = False
                    TableLayoutPanel6.Visible = False
                    ' Lod is set before init runs.
                    Lod = True
                    ' init receives Mode.SelectedIndex instead of Type, and is called whether or
                    ' not inital is set.
                    init(Mode.SelectedIndex)


            End Select
            编辑.Enabled = AxCWIMAQViewer2.Image.Width > 0
        Catch ex As Exception
            ' ex.ToString shows the exception type, message and stack trace. Errors inside the
            ' inner template Try blocks never reach here, because those blocks catch them first.
            MsgBox(ex.ToString)
        Finally
            ' vi is disposed on every path, including the types that never touch it. A new use of
            ' vi must finish before this Finally runs.
            vi.Dispose()
            ' c is only dropped, not disposed. vi, the one object this method disposes, is
            ' released just above.
            c = Nothing
        End Try



    End Sub

End Class
