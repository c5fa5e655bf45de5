' Turns mouse input on two image viewers, and clicks on four controls, into changes of viewer
' tool, zoom and camera flags for the form. On the first viewer, right-click switches between
' panning and selection. Middle-click picks an ROI drawing tool and colour from the pair
' Mode.SelectedIndex and TabControl1.SelectedIndex, and for some modes it also reads
' NiCamera.TempleteRotated. The second viewer zooms in steps of 1.2 on the wheel, and its
' ImageZoomed handler switches back to fitted view once the image would become smaller than the
' control, then picks Selection or Pan to match. The click handlers flip NiCamera flags and copy
' them to the Checked state, clear the display, or ask for a trigger, and none of these handlers
' keeps fields of its own.
Partial Public Class NIForm
    Inherits PLCForm


    ''' <summary>
    ''' Only the right and middle buttons act here; a left press matches no branch, so it is handled
    ''' by whatever tool is already active, such as the rectangle chosen by an earlier middle-click.
    ''' </summary>
    Private Sub AxCWIMAQViewer1_ImageMouseDown(sender As Object, e As NationalInstruments.Vision.WindowsForms.ImageMouseEventArgs) Handles AxCWIMAQViewer1.ImageMouseDown
        Select Case e.Button
            ' When ZoomToFit is on, Selection is always chosen. Otherwise Pan flips to Selection,
            ' and any other tool, including an ROI tool set by middle-click, becomes Pan. Example:
            ' with Rectangle active and no fit, one click gives Pan and the next gives Selection.
            Case MouseButtons.Right
                If AxCWIMAQViewer1.ZoomToFit Then
                    AxCWIMAQViewer1.ActiveTool = NationalInstruments.Vision.WindowsForms.ViewerTools.Selection
                Else
                    Select Case AxCWIMAQViewer1.ActiveTool
                        Case NationalInstruments.Vision.WindowsForms.ViewerTools.Pan
                            AxCWIMAQViewer1.ActiveTool = NationalInstruments.Vision.WindowsForms.ViewerTools.Selection
                        Case Else
                            AxCWIMAQViewer1.ActiveTool = NationalInstruments.Vision.WindowsForms.ViewerTools.Pan
                    End Select
                End If
            ' The outer Select reads Mode.SelectedIndex and the inner one reads
            ' TabControl1.SelectedIndex. In modes 1 to 18, tab 1 colours the ROI blue, tabs 0 and
            ' 2 colour it green, and tab 2 always gives Pan. A mode index outside 0 to 18, or a
            ' tab index outside 0 to 2 in modes 1 to 18, matches no case and leaves both tool and
            ' colour unchanged.
            Case MouseButtons.Middle
                Select Case Mode.SelectedIndex
                    Case 1
                        ' Modes 1, 2 and 3 use the same table: tab 0 draws a rectangle whose kind
                        ' follows NiCamera.TempleteRotated, and tab 1 draws a blue plain
                        ' Rectangle.
                        Select Case TabControl1.SelectedIndex
                            Case 0
                                AxCWIMAQViewer1.Roi.Color = NationalInstruments.Vision.Rgb32Value.GreenColor
                                ' The flag is read on each click rather than stored, so a change
                                ' to TempleteRotated takes effect at the next middle-click: True
                                ' gives RotatedRectangle and False gives Rectangle.
                                If Me.NiCamera.TempleteRotated Then
                                    AxCWIMAQViewer1.ActiveTool = NationalInstruments.Vision.WindowsForms.ViewerTools.RotatedRectangle
                                Else
                                    AxCWIMAQViewer1.ActiveTool = NationalInstruments.Vision.WindowsForms.ViewerTools.Rectangle
                                End If
                            Case 1
                                AxCWIMAQViewer1.Roi.Color = NationalInstruments.Vision.Rgb32Value.BlueColor
                                AxCWIMAQViewer1.ActiveTool = NationalInstruments.Vision.WindowsForms.ViewerTools.Rectangle
                            Case 2
                                AxCWIMAQViewer1.Roi.Color = NationalInstruments.Vision.Rgb32Value.GreenColor
                                AxCWIMAQViewer1.ActiveTool = NationalInstruments.Vision.WindowsForms.ViewerTools.Pan
                        End Select
                    ' Same table as mode 1, including the TempleteRotated check on tab 0.
                    Case 2
                        Select Case TabControl1.SelectedIndex
                            Case 0
                                AxCWIMAQViewer1.Roi.Color = NationalInstruments.Vision.Rgb32Value.GreenColor
                                If Me.NiCamera.TempleteRotated Then
                                    AxCWIMAQViewer1.ActiveTool = NationalInstruments.Vision.WindowsForms.ViewerTools.RotatedRectangle
                                Else
                                    AxCWIMAQViewer1.ActiveTool = NationalInstruments.Vision.WindowsForms.ViewerTools.Rectangle
                                End If
                            Case 1
                                AxCWIMAQViewer1.Roi.Color = NationalInstruments.Vision.Rgb32Value.BlueColor
                                AxCWIMAQViewer1.ActiveTool = NationalInstruments.Vision.WindowsForms.ViewerTools.Rectangle
                            Case 2
                                AxCWIMAQViewer1.Roi.Color = NationalInstruments.Vision.Rgb32Value.GreenColor
                                AxCWIMAQViewer1.ActiveTool = NationalInstruments.Vision.WindowsForms.ViewerTools.Pan
                        End Select
                    ' Same table again as modes 1 and 2.
                    Case 3
                        Select Case TabControl1.SelectedIndex
                            Case 0
                                AxCWIMAQViewer1.Roi.Color = NationalInstruments.Vision.Rgb32Value.GreenColor
                                If Me.NiCamera.TempleteRotated Then
                                    AxCWIMAQViewer1.ActiveTool = NationalInstruments.Vision.WindowsForms.ViewerTools.RotatedRectangle
                                Else
                                    AxCWIMAQViewer1.ActiveTool = NationalInstruments.Vision.WindowsForms.ViewerTools.Rectangle
                                End If
                            Case 1
                                AxCWIMAQViewer1.Roi.Color = NationalInstruments.Vision.Rgb32Value.BlueColor
                                AxCWIMAQViewer1.ActiveTool = NationalInstruments.Vision.WindowsForms.ViewerTools.Rectangle
                            Case 2
                                AxCWIMAQViewer1.Roi.Color = NationalInstruments.Vision.Rgb32Value.GreenColor
                                AxCWIMAQViewer1.ActiveTool = NationalInstruments.Vision.WindowsForms.ViewerTools.Pan
                        End Select
                    ' Mode 4 is the only mode whose tab 0 uses the Line tool. Its tab 1 gives Pan
                    ' rather than a rectangle, although the ROI colour is still switched to blue.
                    Case 4
                        Select Case TabControl1.SelectedIndex
                            Case 0
                                AxCWIMAQViewer1.Roi.Color = NationalInstruments.Vision.Rgb32Value.GreenColor
                                AxCWIMAQViewer1.ActiveTool = NationalInstruments.Vision.WindowsForms.ViewerTools.Line
                            Case 1
                                AxCWIMAQViewer1.Roi.Color = NationalInstruments.Vision.Rgb32Value.BlueColor
                                AxCWIMAQViewer1.ActiveTool = NationalInstruments.Vision.WindowsForms.ViewerTools.Pan
                            Case 2
                                AxCWIMAQViewer1.Roi.Color = NationalInstruments.Vision.Rgb32Value.GreenColor
                                AxCWIMAQViewer1.ActiveTool = NationalInstruments.Vision.WindowsForms.ViewerTools.Pan
                        End Select
                    ' Modes 5, 6 and 8 always use RotatedRectangle on tab 0, whatever
                    ' TempleteRotated holds, and use Pan on tab 1.
                    Case 5
                        Select Case TabControl1.SelectedIndex
                            Case 0
                                AxCWIMAQViewer1.Roi.Color = NationalInstruments.Vision.Rgb32Value.GreenColor
                                AxCWIMAQViewer1.ActiveTool = NationalInstruments.Vision.WindowsForms.ViewerTools.RotatedRectangle
                            Case 1
                                AxCWIMAQViewer1.Roi.Color = NationalInstruments.Vision.Rgb32Value.BlueColor
                                AxCWIMAQViewer1.ActiveTool = NationalInstruments.Vision.WindowsForms.ViewerTools.Pan
                            Case 2
                                AxCWIMAQViewer1.Roi.Color = NationalInstruments.Vision.Rgb32Value.GreenColor
                                AxCWIMAQViewer1.ActiveTool = NationalInstruments.Vision.WindowsForms.ViewerTools.Pan
                        End Select
                    ' Same as mode 5: RotatedRectangle on tab 0 without reading TempleteRotated,
                    ' and Pan on tab 1.
                    Case 6
                        Select Case TabControl1.SelectedIndex
                            Case 0
                                AxCWIMAQViewer1.Roi.Color = NationalInstruments.Vision.Rgb32Value.GreenColor
                                AxCWIMAQViewer1.ActiveTool = NationalInstruments.Vision.WindowsForms.ViewerTools.RotatedRectangle
                            Case 1
                                AxCWIMAQViewer1.Roi.Color = NationalInstruments.Vision.Rgb32Value.BlueColor
                                AxCWIMAQViewer1.ActiveTool = NationalInstruments.Vision.WindowsForms.ViewerTools.Pan
                            Case 2
                                AxCWIMAQViewer1.Roi.Color = NationalInstruments.Vision.Rgb32Value.GreenColor
                                AxCWIMAQViewer1.ActiveTool = NationalInstruments.Vision.WindowsForms.ViewerTools.Pan
                        End Select

                    ' Modes 7 and 10 to 17 reverse the pattern of modes 1 to 3: tab 0 only pans,
                    ' and the drawing tool, a blue Rectangle, is offered on tab 1.
                    Case 7
                        Select Case TabControl1.SelectedIndex
                            Case 0
                                AxCWIMAQViewer1.Roi.Color = NationalInstruments.Vision.Rgb32Value.GreenColor
                                AxCWIMAQViewer1.ActiveTool = NationalInstruments.Vision.WindowsForms.ViewerTools.Pan
                            Case 1
                                AxCWIMAQViewer1.Roi.Color = NationalInstruments.Vision.Rgb32Value.BlueColor
                                AxCWIMAQViewer1.ActiveTool = NationalInstruments.Vision.WindowsForms.ViewerTools.Rectangle
                            Case 2
                                AxCWIMAQViewer1.Roi.Color = NationalInstruments.Vision.Rgb32Value.GreenColor
                                AxCWIMAQViewer1.ActiveTool = NationalInstruments.Vision.WindowsForms.ViewerTools.Pan
                        End Select
                    ' Same as mode 5.
                    Case 8
                        Select Case TabControl1.SelectedIndex
                            Case 0
                                AxCWIMAQViewer1.Roi.Color = NationalInstruments.Vision.Rgb32Value.GreenColor
                                AxCWIMAQViewer1.ActiveTool = NationalInstruments.Vision.WindowsForms.ViewerTools.RotatedRectangle
                            Case 1
                                AxCWIMAQViewer1.Roi.Color = NationalInstruments.Vision.Rgb32Value.BlueColor
                                AxCWIMAQViewer1.ActiveTool = NationalInstruments.Vision.WindowsForms.ViewerTools.Pan
                            Case 2
                                AxCWIMAQViewer1.Roi.Color = NationalInstruments.Vision.Rgb32Value.GreenColor
                                AxCWIMAQViewer1.ActiveTool = NationalInstruments.Vision.WindowsForms.ViewerTools.Pan
                        End Select
                    ' Mode 9 is the only mode that offers Annulus on tab 0; tab 1 pans.
                    Case 9
                        Select Case TabControl1.SelectedIndex
                            Case 0
                                AxCWIMAQViewer1.Roi.Color = NationalInstruments.Vision.Rgb32Value.GreenColor
                                AxCWIMAQViewer1.ActiveTool = NationalInstruments.Vision.WindowsForms.ViewerTools.Annulus
                            Case 1
                                AxCWIMAQViewer1.Roi.Color = NationalInstruments.Vision.Rgb32Value.BlueColor
                                AxCWIMAQViewer1.ActiveTool = NationalInstruments.Vision.WindowsForms.ViewerTools.Pan
                            Case 2
                                AxCWIMAQViewer1.Roi.Color = NationalInstruments.Vision.Rgb32Value.GreenColor
                                AxCWIMAQViewer1.ActiveTool = NationalInstruments.Vision.WindowsForms.ViewerTools.Pan
                        End Select
                    ' Same as mode 7: tab 0 pans and tab 1 draws a blue Rectangle.
                    Case 10
                        Select Case TabControl1.SelectedIndex
                            Case 0
                                AxCWIMAQViewer1.Roi.Color = NationalInstruments.Vision.Rgb32Value.GreenColor
                                AxCWIMAQViewer1.ActiveTool = NationalInstruments.Vision.WindowsForms.ViewerTools.Pan
                            Case 1
                                AxCWIMAQViewer1.Roi.Color = NationalInstruments.Vision.Rgb32Value.BlueColor
                                AxCWIMAQViewer1.ActiveTool = NationalInstruments.Vision.WindowsForms.ViewerTools.Rectangle
                            Case 2
                                AxCWIMAQViewer1.Roi.Color = NationalInstruments.Vision.Rgb32Value.GreenColor
                                AxCWIMAQViewer1.ActiveTool = NationalInstruments.Vision.WindowsForms.ViewerTools.Pan
                        End Select

                    ' Same as mode 7.
                    Case 11
                        Select Case TabControl1.SelectedIndex
                            Case 0
                                AxCWIMAQViewer1.Roi.Color = NationalInstruments.Vision.Rgb32Value.GreenColor
                                AxCWIMAQViewer1.ActiveTool = NationalInstruments.Vision.WindowsForms.ViewerTools.Pan
                            Case 1
                                AxCWIMAQViewer1.Roi.Color = NationalInstruments.Vision.Rgb32Value.BlueColor
                                AxCWIMAQViewer1.ActiveTool = NationalInstruments.Vision.WindowsForms.ViewerTools.Rectangle
                            Case 2
                                AxCWIMAQViewer1.Roi.Color = NationalInstruments.Vision.Rgb32Value.GreenColor
                                AxCWIMAQViewer1.ActiveTool = NationalInstruments.Vision.WindowsForms.ViewerTools.Pan
                        End Select
                    ' Same as mode 7.
                    Case 12
                        Select Case TabControl1.SelectedIndex
                            Case 0
                                AxCWIMAQViewer1.Roi.Color = NationalInstruments.Vision.Rgb32Value.GreenColor
                                AxCWIMAQViewer1.ActiveTool = NationalInstruments.Vision.WindowsForms.ViewerTools.Pan
                            Case 1
                                AxCWIMAQViewer1.Roi.Color = NationalInstruments.Vision.Rgb32Value.BlueColor
                                AxCWIMAQViewer1.ActiveTool = NationalInstruments.Vision.WindowsForms.ViewerTools.Rectangle
                            Case 2
                                AxCWIMAQViewer1.Roi.Color = NationalInstruments.Vision.Rgb32Value.GreenColor
                                AxCWIMAQViewer1.ActiveTool = NationalInstruments.Vision.WindowsForms.ViewerTools.Pan
                        End Select
                    ' Three mode indexes share one branch here, while 15, which gives the same
                    ' result, is matched by its own case below.
                    Case 13, 14, 16
                        Select Case TabControl1.SelectedIndex
                            Case 0
                                AxCWIMAQViewer1.Roi.Color = NationalInstruments.Vision.Rgb32Value.GreenColor
                                AxCWIMAQViewer1.ActiveTool = NationalInstruments.Vision.WindowsForms.ViewerTools.Pan
                            Case 1
                                AxCWIMAQViewer1.Roi.Color = NationalInstruments.Vision.Rgb32Value.BlueColor
                                AxCWIMAQViewer1.ActiveTool = NationalInstruments.Vision.WindowsForms.ViewerTools.Rectangle
                            Case 2
                                AxCWIMAQViewer1.Roi.Color = NationalInstruments.Vision.Rgb32Value.GreenColor
                                AxCWIMAQViewer1.ActiveTool = NationalInstruments.Vision.WindowsForms.ViewerTools.Pan
                        End Select
                    ' Mode 15 gives the same tools and colours as modes 13, 14 and 16.
                    Case 15
                        Select Case TabControl1.SelectedIndex
                            Case 0
                                AxCWIMAQViewer1.Roi.Color = NationalInstruments.Vision.Rgb32Value.GreenColor
                                AxCWIMAQViewer1.ActiveTool = NationalInstruments.Vision.WindowsForms.ViewerTools.Pan
                            Case 1
                                AxCWIMAQViewer1.Roi.Color = NationalInstruments.Vision.Rgb32Value.BlueColor
                                AxCWIMAQViewer1.ActiveTool = NationalInstruments.Vision.WindowsForms.ViewerTools.Rectangle
                            Case 2
                                AxCWIMAQViewer1.Roi.Color = NationalInstruments.Vision.Rgb32Value.GreenColor
                                AxCWIMAQViewer1.ActiveTool = NationalInstruments.Vision.WindowsForms.ViewerTools.Pan
                        End Select

                    ' Same as mode 7.
                    Case 17
                        Select Case TabControl1.SelectedIndex
                            Case 0
                                AxCWIMAQViewer1.Roi.Color = NationalInstruments.Vision.Rgb32Value.GreenColor
                                AxCWIMAQViewer1.ActiveTool = NationalInstruments.Vision.WindowsForms.ViewerTools.Pan
                            Case 1
                                AxCWIMAQViewer1.Roi.Color = NationalInstruments.Vision.Rgb32Value.BlueColor
                                AxCWIMAQViewer1.ActiveTool = NationalInstruments.Vision.WindowsForms.ViewerTools.Rectangle
                            Case 2
                                AxCWIMAQViewer1.Roi.Color = NationalInstruments.Vision.Rgb32Value.GreenColor
                                AxCWIMAQViewer1.ActiveTool = NationalInstruments.Vision.WindowsForms.ViewerTools.Pan
                        End Select

                    ' Mode 18 never offers a drawing tool: every tab gives Pan, and only the
                    ' colour on tab 1 differs.
                    Case 18
                        Select Case TabControl1.SelectedIndex
                            Case 0
                                AxCWIMAQViewer1.Roi.Color = NationalInstruments.Vision.Rgb32Value.GreenColor
                                AxCWIMAQViewer1.ActiveTool = NationalInstruments.Vision.WindowsForms.ViewerTools.Pan
                            Case 1
                                AxCWIMAQViewer1.Roi.Color = NationalInstruments.Vision.Rgb32Value.BlueColor
                                AxCWIMAQViewer1.ActiveTool = NationalInstruments.Vision.WindowsForms.ViewerTools.Pan
                            Case 2
                                AxCWIMAQViewer1.Roi.Color = NationalInstruments.Vision.Rgb32Value.GreenColor
                                AxCWIMAQViewer1.ActiveTool = NationalInstruments.Vision.WindowsForms.ViewerTools.Pan
                        End Select
                    ' Mode 0 ignores the tab index and resets the display. ROI shapes and default
                    ' overlay drawings are removed before the viewer returns to green and Pan, so
                    ' a middle-click in this mode discards any ROI already drawn.
                    Case 0
                        AxCWIMAQViewer1.Roi.Clear()
                        AxCWIMAQViewer1.Image.Overlays.Default.Clear()
                        AxCWIMAQViewer1.Roi.Color = NationalInstruments.Vision.Rgb32Value.GreenColor
                        AxCWIMAQViewer1.ActiveTool = NationalInstruments.Vision.WindowsForms.ViewerTools.Pan
                End Select
        End Select
    End Sub

    ''' <summary>
    ''' Each wheel event scales both axes by the same factor, so the zoom keeps its aspect ratio.
    ''' Example: from 1.0, two steps in give 1.2 and then 1.44, and one step out from 1.44 returns
    ''' to 1.2.
    ''' </summary>
    Private Sub AxCWIMAQViewer2_MouseWheel(sender As Object, e As MouseEventArgs) Handles AxCWIMAQViewer2.MouseWheel
        ' Delta is positive when the wheel turns forward; a zero or negative delta takes the
        ' zoom-out branch.
        If e.Delta > 0 Then
            AxCWIMAQViewer2.ZoomInfo.X *= 1.2
            AxCWIMAQViewer2.ZoomInfo.Y *= 1.2
        Else
            AxCWIMAQViewer2.ZoomInfo.X /= 1.2
            AxCWIMAQViewer2.ZoomInfo.Y /= 1.2
        End If
    End Sub

    ''' <summary>
    ''' After each zoom on the second viewer, this decides whether the image should go back to
    ''' fitted view and sets the tool to match. It compares the width ratio with the height ratio to
    ''' find the axis that limits the fit, which is the first to become smaller than the control as
    ''' the image zooms out.
    ''' </summary>
    Private Sub AxCWIMAQViewer2_ImageZoomed(sender As Object, e As NationalInstruments.Vision.WindowsForms.ImageZoomedEventArgs) Handles AxCWIMAQViewer2.ImageZoomed
        ' Example: a 1000 by 500 image in a 500 by 500 viewer gives 2 against 1, so the width is
        ' checked. The / operator yields a Double in VB, so the ratios are not truncated.
        If AxCWIMAQViewer2.Image.Width / AxCWIMAQViewer2.Width > AxCWIMAQViewer2.Image.Height / AxCWIMAQViewer2.Height Then
            ' Continuing the example, a zoom of 0.4 draws the image 400 pixels wide, which is less
            ' than 500, so ZoomToFit is switched on. At 0.6 the width would be 600 and nothing
            ' changes. This handler only ever sets ZoomToFit to True and never clears it.
            If AxCWIMAQViewer2.ZoomInfo.X * AxCWIMAQViewer2.Image.Width < AxCWIMAQViewer2.Width Then
                AxCWIMAQViewer2.ZoomToFit = True
            End If
        Else
            ' Height is checked when the image is relatively taller than the control, and also
            ' when the two ratios are equal.
            If AxCWIMAQViewer2.ZoomInfo.Y * AxCWIMAQViewer2.Image.Height < AxCWIMAQViewer2.Height Then
                AxCWIMAQViewer2.ZoomToFit = True
            End If
        End If
        ' Fitted view gets Selection and any zoomed view gets Pan, so an enlarged image can be
        ' dragged without a right-click first.
        If AxCWIMAQViewer2.ZoomToFit Then
            AxCWIMAQViewer2.ActiveTool = NationalInstruments.Vision.WindowsForms.ViewerTools.Selection
        Else
            AxCWIMAQViewer2.ActiveTool = NationalInstruments.Vision.WindowsForms.ViewerTools.Pan
        End If
    End Sub

    ''' <summary>
    ''' Works like the first viewer's right-click toggle, but here the middle button does the same
    ''' thing and no ROI tool is ever chosen.
    ''' </summary>
    Private Sub AxCWIMAQViewer2_ImageMouseDown(sender As Object, e As NationalInstruments.Vision.WindowsForms.ImageMouseEventArgs) Handles AxCWIMAQViewer2.ImageMouseDown
        Select Case e.Button
            ' Both buttons share one branch, so on this viewer neither of them can set an ROI
            ' colour or drawing tool.
            Case MouseButtons.Right, MouseButtons.Middle
                If AxCWIMAQViewer2.ZoomToFit Then
                    AxCWIMAQViewer2.ActiveTool = NationalInstruments.Vision.WindowsForms.ViewerTools.Selection
                Else
                    Select Case AxCWIMAQViewer2.ActiveTool
                        Case NationalInstruments.Vision.WindowsForms.ViewerTools.Pan
                            AxCWIMAQViewer2.ActiveTool = NationalInstruments.Vision.WindowsForms.ViewerTools.Selection
                        Case Else
                            AxCWIMAQViewer2.ActiveTool = NationalInstruments.Vision.WindowsForms.ViewerTools.Pan
                    End Select
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Clearing is handed entirely to NiCamera.Clr; the viewers and their ROIs are not touched
    ''' here.
    ''' </summary>
    Private Sub 清屏_Click(sender As Object, e As EventArgs) Handles 清屏.Click
        NiCamera.Clr()
    End Sub

    ''' <summary>
    ''' The new value is read back from NiCamera.ErEN instead of negating Checked, so the Checked
    ''' state always ends up equal to the flag, even if the two had drifted apart before the click.
    ''' </summary>
    Private Sub 二值化_Click(sender As Object, e As EventArgs) Handles 二值化.Click
        NiCamera.ErEN = Not NiCamera.ErEN
        Me.二值化.Checked = NiCamera.ErEN
    End Sub
    ''' <summary>
    ''' Same toggle-and-copy pattern as the handler above, applied to NiCamera.MorphologyEN.
    ''' </summary>
    Private Sub 规整图像_Click(sender As Object, e As EventArgs) Handles 规整图像.Click
        NiCamera.MorphologyEN = Not NiCamera.MorphologyEN
        Me.规整图像.Checked = NiCamera.MorphologyEN
    End Sub

    ''' <summary>
    ''' The ROI on the first viewer is cleared on every click, before the busy check, so it is
    ''' removed even when no trigger is sent.
    ''' </summary>
    Private Sub 触发_Click(sender As Object, e As EventArgs) Handles 触发.Click
        AxCWIMAQViewer1.Roi.Clear()
        ' While CCD_Busy is True the click is dropped, not queued, and a new click is needed once
        ' the flag is False.
        If Not NiCamera.CCD_Busy Then
            NiCamera.SetTrigger(Num)
        End If
    End Sub
End Class
