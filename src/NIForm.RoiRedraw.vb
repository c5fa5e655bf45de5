' Draws and redraws the regions of interest on the two vision viewers for the form's tabs and the
' selected Mode, runs curve extraction for the third tab, and handles the viewers' mouse, tool and
' zoom events. A Mode change updates the form through Changed and then starts Timer2, whose
' one-shot tick rebuilds the shape from the N1–N6 or N20–N23 controls. Tab changes, and changes to
' N10–N12, pick the viewer tool and ROI colour, and may redraw extracted curves. Modes 1–3 on the
' first tab mark a point on AxCWIMAQViewer2, while every other ROI goes to AxCWIMAQViewer1.
Imports NationalInstruments.Vision.WindowsForms

Partial Public Class NIForm
    Inherits PLCForm

    ''' <summary>
    ''' Runs once per start because it stops Timer2 straight away; Mode_SelectedIndexChanged starts
    ''' it again after Changed has run.
    ''' </summary>
    Private Sub Timer2_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer2.Tick
        Dim S5 As New NationalInstruments.Vision.LineContour
        Dim S6 As New NationalInstruments.Vision.RotatedRectangleContour
        Dim S4 As New NationalInstruments.Vision.RectangleContour
        Dim S3 As New NationalInstruments.Vision.AnnulusContour
        Dim S2 As New NationalInstruments.Vision.PointContour
        Timer2.Stop()
        Try
            Select Case TabControl1.SelectedIndex
                Case 0
                    ' Modes 1–3 take N1/N2 as an offset from the image centre. For example, a
                    ' 640-wide image with N1 = 10 gives X = 10 + 320 = 330. Modes 4–9 use N values
                    ' as absolute coordinates. Modes 0 and 7 fall through, so no shape is drawn
                    ' for them.
                    Select Case Mode.SelectedIndex
                        Case 1
                            S2.X = N1.Value + CInt(AxCWIMAQViewer2.Image.Width / 2)
                            S2.Y = N2.Value + CInt(AxCWIMAQViewer2.Image.Height / 2)
                            AxCWIMAQViewer2.Roi.Clear()
                            AxCWIMAQViewer2.Roi.Add(S2)
                        Case 2
                            S2.X = N1.Value + CInt(AxCWIMAQViewer2.Image.Width / 2)
                            S2.Y = N2.Value + CInt(AxCWIMAQViewer2.Image.Height / 2)
                            AxCWIMAQViewer2.Roi.Clear()
                            AxCWIMAQViewer2.Roi.Add(S2)
                        Case 3
                            S2.X = N1.Value + CInt(AxCWIMAQViewer2.Image.Width / 2)
                            S2.Y = N2.Value + CInt(AxCWIMAQViewer2.Image.Height / 2)
                            AxCWIMAQViewer2.Roi.Clear()
                            AxCWIMAQViewer2.Roi.Add(S2)

                        Case 4
                            S5.Start.X = N1.Value
                            S5.Start.Y = N2.Value
                            S5.End.X = N3.Value
                            S5.End.Y = N4.Value
                            AxCWIMAQViewer1.Roi.Clear()
                            AxCWIMAQViewer1.Roi.Add(S5)
                        Case 5, 6, 8
                            S6.Center.X = N1.Value
                            S6.Center.Y = N2.Value
                            S6.Width = N3.Value
                            S6.Height = N4.Value
                            ' Converts N5 to the contour's angle. N5 = 30 gives 330, N5 = -30
                            ' gives 30, and N5 = 0 gives 0.
                            If N5.Value > 0 Then
                                S6.Angle = 360 - N5.Value
                            Else
                                S6.Angle = -N5.Value
                            End If
                            AxCWIMAQViewer1.Roi.Clear()
                            AxCWIMAQViewer1.Roi.Add(S6)
                        Case 9
                            S3.Center.X = N1.Value
                            S3.Center.Y = N2.Value
                            S3.InnerRadius = N3.Value
                            S3.OuterRadius = N4.Value
                            S3.StartAngle = N5.Value
                            S3.EndAngle = N6.Value
                            AxCWIMAQViewer1.Roi.Clear()
                            AxCWIMAQViewer1.Roi.Add(S3)
                    End Select
                Case 1
                    ' Clears the ROI for every mode, but the N20–N23 rectangle is added back only
                    ' for the listed modes, so other modes leave the viewer empty.
                    AxCWIMAQViewer1.Roi.Clear()
                    S4.Top = N20.Value
                    S4.Left = N21.Value
                    S4.Width = N22.Value
                    S4.Height = N23.Value
                    Select Case Mode.SelectedIndex
                        Case 1, 2, 3, 7, 10, 12, 13, 14, 15, 16, 17
                            AxCWIMAQViewer1.Roi.Add(S4)
                    End Select
            End Select
            ' Both viewers accept input only when the PLC user level is at least Fabricator; this
            ' is re-evaluated on every tick.
            AxCWIMAQViewer1.Enabled = PLC.User >= PLC.Users.Fabricator
            AxCWIMAQViewer2.Enabled = PLC.User >= PLC.Users.Fabricator
        Catch ex As Exception
            ' Any failure, such as a viewer without an image, is shown to the user instead of
            ' stopping the timer handler.
            MsgBox(ex.ToString)

        Finally
            S2 = Nothing
            S5 = Nothing
            S6 = Nothing
            S3 = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' 切换选项卡清空 imageviewer_2 图像信息
    ''' </summary>
    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged, N10.ValueChanged, N11.ValueChanged, N12.ValueChanged
        ' Also runs when N10, N11 or N12 change, so on the third tab in modes 2 or 3 the curve
        ' overlay follows the parameters live.
        Try
            Select Case TabControl1.SelectedIndex
                Case 0
                    AxCWIMAQViewer2.Image.Overlays.Default.Clear()
                    Select Case Mode.SelectedIndex
                        Case 1, 2, 3
                            ' In modes 1–3 the tool depends on NiCamera.TempleteRotated, so the
                            ' same mode gets a different tool for a rotated template.
                            If NiCamera.TempleteRotated Then
                                AxCWIMAQViewer1.ActiveTool = 8192
                            Else
                                AxCWIMAQViewer1.ActiveTool = 8
                            End If
                        Case 4
                            AxCWIMAQViewer1.ActiveTool = 4
                        Case 5, 6, 8
                            AxCWIMAQViewer1.ActiveTool = &H2000
                        Case 7
                            AxCWIMAQViewer1.ActiveTool = &H400

                        Case 9
                            AxCWIMAQViewer1.ActiveTool = &H80

                        Case 10
                            AxCWIMAQViewer1.ActiveTool = &H400
                        Case 0
                            AxCWIMAQViewer1.ActiveTool = &H400
                    End Select

                    ' Clears the ROI after the tool is picked; the shape itself comes back on the
                    ' next Timer2 tick, not here.
                    AxCWIMAQViewer1.Roi.Clear()
                    AxCWIMAQViewer1.Roi.Color = NationalInstruments.Vision.Rgb32Value.GreenColor
                Case 1
                    ' Resets the camera state through NiCamera.Clr before the blue N20–N23
                    ' rectangle is drawn for the listed modes.
                    NiCamera.Clr()
                    AxCWIMAQViewer2.Image.Overlays.Default.Clear()
                    Dim I = Mode.SelectedIndex
                    Dim S4 As New NationalInstruments.Vision.RectangleContour
                    Select Case Mode.SelectedIndex
                        Case 1, 2, 3, 7, 10, 12, 13, 14, 15, 16, 17
                            AxCWIMAQViewer1.Roi.Clear()
                            S4.Top = N20.Value
                            S4.Left = N21.Value
                            S4.Width = N22.Value
                            S4.Height = N23.Value
                            AxCWIMAQViewer1.ActiveTool = 1
                            AxCWIMAQViewer1.Roi.Color = NationalInstruments.Vision.Rgb32Value.BlueColor
                            AxCWIMAQViewer1.Roi.Add(S4)
                        Case Else
                            AxCWIMAQViewer1.ActiveTool = 1024
                            AxCWIMAQViewer1.Roi.Clear()
                    End Select
                Case 2
                    AxCWIMAQViewer1.ActiveTool = 1024
                    AxCWIMAQViewer1.Roi.Clear()
                    ' Only modes 2 and 3 extract curves on this tab; other modes just get tool
                    ' 1024 and an empty ROI.
                    Select Case True
                        Case Mode.SelectedIndex = 2

                            ImageUpdate()
                        Case Mode.SelectedIndex = 3

                            ImageUpdate()
                    End Select


            End Select
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try

    End Sub

    Private Sub Mode_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Mode.SelectedIndexChanged
        SelectedIndex = Mode.SelectedIndex
        ' When Lod is True it is held False while Changed runs with True and 保存 is enabled, then
        ' restored. Any code that reads Lod during Changed sees False.
        If Lod Then
            Lod = False
            Changed(Mode.SelectedIndex, True)
            保存.Enabled = True
            Lod = True
        Else
            Changed(Mode.SelectedIndex, False)
        End If
        ' Starting Timer2 here defers the ROI redraw to the tick, after the mode's values have
        ' been applied.
        Timer2.Start()
    End Sub

    Private Sub ImageUpdate()
        Dim Curves As New Collections.ObjectModel.Collection(Of NationalInstruments.Vision.Analysis.CurveReport)
        Dim CurveDetails As New NationalInstruments.Vision.Analysis.CurveOptions
        Try
            ' Threshold comes from N10, minimum length from N11, and N12 sets both the row and
            ' column step. The end-point gap is fixed at 10.
            CurveDetails.ExtractionMode = NationalInstruments.Vision.Analysis.ExtractionMode.NormalImage
            CurveDetails.FilterSize = NationalInstruments.Vision.Analysis.EdgeFilterSize.Normal
            CurveDetails.MaximumEndPointGap = 10
            CurveDetails.Threshold = N10.Value
            CurveDetails.MinimumLength = N11.Value
            CurveDetails.RowStepSize = N12.Value
            CurveDetails.ColumnStepSize = N12.Value

            Curves = NationalInstruments.Vision.Analysis.Algorithms.ExtractCurves(AxCWIMAQViewer2.Image, CurveDetails)
            ' The old overlay is cleared only after extraction succeeds. Each curve's points then
            ' become one green polyline.
            AxCWIMAQViewer2.Image.Overlays.Default.Clear()
            For I As Int32 = 0 To Curves.Count - 1 Step 1
                Dim Line As New NationalInstruments.Vision.PolylineContour(Curves(I).Points)
                AxCWIMAQViewer2.Image.Overlays.Default.AddPolyline(Line, NationalInstruments.Vision.Rgb32Value.GreenColor)
            Next
        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            Curves = Nothing
            CurveDetails = Nothing
        End Try
    End Sub

    Private Sub AxCWIMAQViewer1_ImageMouseMove(sender As Object, e As ImageMouseEventArgs) Handles AxCWIMAQViewer1.ImageMouseMove
        ' Languages other than the two listed leave GrayLabel unchanged.
        Select Case Language.SysLanguage
            Case Language.LanguageEnum.中文
                GrayLabel.Text = "灰色 " & CInt(AxCWIMAQViewer1.Image.GetPixel(e.Point).Grayscale)
            Case Language.LanguageEnum.英文
                GrayLabel.Text = "GRAY " & CInt(AxCWIMAQViewer1.Image.GetPixel(e.Point).Grayscale)
        End Select

        ' Coordinates are shown relative to the camera origin. A pixel at x = 120 with Org_x = 100
        ' displays "X= 20".
        XLabel.Text = "X= " & CInt(e.Point.X - NiCamera.InteriorValue.Org_x)
        YLabel.Text = "Y= " & CInt(e.Point.Y - NiCamera.InteriorValue.Org_y)
    End Sub


    Private Sub AxCWIMAQViewer1_ActiveToolChanged(sender As Object, e As EventArgs) Handles AxCWIMAQViewer1.ActiveToolChanged
        Select Case Language.SysLanguage
            Case Language.LanguageEnum.中文
                ToolLabel.Text = "工具 : " & AxCWIMAQViewer1.ActiveTool.ToString
            Case Language.LanguageEnum.英文
                ToolLabel.Text = "TOOL : " & AxCWIMAQViewer1.ActiveTool.ToString
        End Select
    End Sub

    Private Sub AxCWIMAQViewer1_MouseWheel(sender As Object, e As MouseEventArgs) Handles AxCWIMAQViewer1.MouseWheel
        ' Each wheel event scales the zoom by 1.2 whatever the size of Delta, so 1.0 becomes 1.2,
        ' then 1.44. A Delta of 0 counts as zooming out.
        If e.Delta > 0 Then
            AxCWIMAQViewer1.ZoomInfo.X *= 1.2
            AxCWIMAQViewer1.ZoomInfo.Y *= 1.2
        Else
            AxCWIMAQViewer1.ZoomInfo.X /= 1.2
            AxCWIMAQViewer1.ZoomInfo.Y /= 1.2
        End If

    End Sub
    ''' <summary>
    ''' 调整缩放时，保证新的图像显示满窗口
    ''' </summary>
    Private Sub AxCWIMAQViewer1_ImageZoomed(ByVal sender As System.Object, ByVal e As ImageZoomedEventArgs) Handles AxCWIMAQViewer1.ImageZoomed
        ' Compares aspect ratios to find the limiting side. A 1000×500 image in a 400×400 viewer
        ' gives 2.5 > 1.25, so width limits. Fit is then forced once ZoomInfo.X × 1000 < 400, that
        ' is, X below 0.4.
        If (AxCWIMAQViewer1.Image.Width / AxCWIMAQViewer1.Width > AxCWIMAQViewer1.Image.Height / AxCWIMAQViewer1.Height) Then
            If (AxCWIMAQViewer1.ZoomInfo.X * AxCWIMAQViewer1.Image.Width < AxCWIMAQViewer1.Width) Then
                AxCWIMAQViewer1.ZoomToFit = True
            End If
        Else
            If (AxCWIMAQViewer1.ZoomInfo.Y * AxCWIMAQViewer1.Image.Height < AxCWIMAQViewer1.Height) Then
                AxCWIMAQViewer1.ZoomToFit = True
            End If
        End If
        ' ZoomToFit is only ever set True here, so a fit set earlier still selects tool 1.
        ' Otherwise tool 1024 is chosen.
        If AxCWIMAQViewer1.ZoomToFit Then
            AxCWIMAQViewer1.ActiveTool = 1
        Else
            AxCWIMAQViewer1.ActiveTool = 1024
        End If
    End Sub
End Class
