' Lets the user pick a point on a camera image as an offset from a fixed origin (org_x, org_y) and
' returns it in Pos when the form closes with OK or No. A draggable point ROI and the X/Y/C
' numeric controls are kept in step both ways, and Pos is refreshed from the controls. When
' Template is 0 or more, the form subscribes to the camera's ExecuteComplete event, and its result
' moves the point through the controls. When AxisX/AxisY are set, jog buttons drive the axes, and
' a pair of timers streams live images while a jog button is held and briefly after it is
' released.
Imports Vision

Public Class CCDForm
    Inherits PLCForm
    Public Pos As BaseStructure.XYCPosition
    Public Axis_Pos As BaseStructure.XYPosition
    Public org_x As Integer
    Public org_y As Integer
    Public A As Integer
    Public Str As String
    Public CameraNum As Integer = 0
    Public Template As Integer = -1
    Public AxisX As Integer = -1 '移动的轴X
    Public AxisY As Integer = -1
    Public AxisX_Pos As Double = 0 '移动的轴X 的位置
    Public AxisY_Pos As Double = 0
    ''' <summary>
    ''' When True, X_F is rewired to JOG_N labelled "X-" and X_R to JOG_P labelled "X+"; when False,
    ''' the buttons keep whatever they were set to before Load.
    ''' </summary>
    Public AxisX_Negate As Boolean = False '轴X是否反转
    Public AxisY_Negate As Boolean = False

    ''' <summary>
    ''' While True, Timer1 keeps rescheduling itself to stream images; Timer2 clears it.
    ''' </summary>
    Private ImageUpdata As Boolean

    Private Sub CCDForm_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        CCDFormCheck0(Me)
        If Template >= 0 Then
            ' Mirrors the AddHandler in Load under the same Template test, so the camera does not
            ' keep calling into a closed form.
            RemoveHandler Cam(CameraNum).ExecuteComplete, AddressOf ExecuteComplete
        End If
    End Sub
    Public Function SetImage(ByVal image As Bitmap) As Boolean
        If image IsNot Nothing Then
            AxCWIMAQViewer1.Image.SetImage(image)
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Camera coordinates are divided by GetRatio before display; e.g. X=200 with a ratio of 2
    ''' gives 100. Setting X/Y raises X_ValueChanged, which moves the ROI point to match.
    ''' </summary>
    Private Sub ExecuteComplete(ByVal TemplateNum As Integer, ByVal X As Double, ByVal Y As Double)
        If Template >= 0 Then
            '在ui线程上执行UI控件的更新
            If Me.X.InvokeRequired Then
                Me.X.Invoke(Sub() Me.X.Value = X / Cam(CameraNum).GetRatio())
            Else
                Me.X.Value = X / Cam(CameraNum).GetRatio()
            End If
            If Me.Y.InvokeRequired Then
                Me.Y.Invoke(Sub() Me.Y.Value = Y / Cam(CameraNum).GetRatio())
            Else
                Me.Y.Value = Y / Cam(CameraNum).GetRatio()
            End If
        End If
    End Sub

    Private Sub CCDForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            '改变窗体大小
            AxCWIMAQViewer1.Size = New Size(AxCWIMAQViewer1.Width, AxCWIMAQViewer1.Width * AxCWIMAQViewer1.Image.Height / AxCWIMAQViewer1.Image.Width)
            ' Grows the form by however much the viewer height now exceeds 480; the 512 above adds
            ' 32.
            Me.Size = New Size(Me.Width, Me.Height + AxCWIMAQViewer1.Size.Height - 480)

            CCDFormCheck1(Me)
            If Template >= 0 Then
                AddHandler Cam(CameraNum).ExecuteComplete, AddressOf ExecuteComplete
                Button3.Visible = True
            Else
                Button3.Visible = False
            End If
            If AxisX >= 0 Then
                X_F.Visible = True
                X_R.Visible = True

                X_F.RAddr = AxisX
                X_F.WAddr = AxisX
                X_R.RAddr = AxisX
                X_R.WAddr = AxisX
                If AxisX_Negate Then

                    X_F.OffShowText = "X-"
                    X_F.OnShowText = "X-"
                    X_F.RType = Bit_Type.Axis_JOG_N
                    X_F.WType = Bit_Type.Axis_JOG_N
                    X_R.OffShowText = "X+"
                    X_R.OnShowText = "X+"
                    X_R.RType = Bit_Type.Axis_JOG_P
                    X_R.WType = Bit_Type.Axis_JOG_P
                End If
            Else

                X_F.Visible = False
                X_R.Visible = False
            End If
            If AxisY >= 0 Then
                Y_F.Visible = True
                Y_R.Visible = True

                Y_F.RAddr = AxisY
                Y_F.WAddr = AxisY
                Y_R.RAddr = AxisY
                Y_R.WAddr = AxisY
                If AxisY_Negate Then

                    Y_F.OffShowText = "Y-"
                    Y_F.OnShowText = "Y-"
                    Y_F.RType = Bit_Type.Axis_JOG_N
                    Y_F.WType = Bit_Type.Axis_JOG_N
                    Y_R.OffShowText = "Y+"
                    Y_R.OnShowText = "Y+"
                    Y_R.RType = Bit_Type.Axis_JOG_P
                    Y_R.WType = Bit_Type.Axis_JOG_P
                End If

            Else

                Y_F.Visible = False
                Y_R.Visible = False
            End If
            Me.Text = Str
            '设置工具
            AxCWIMAQViewer1.ActiveTool = ImageViewer.ViewerTools.ROI
            选择.Checked = True
            掌形.Checked = False


            'Set max range
            X.Maximum = AxCWIMAQViewer1.Image.Width - org_x - 1
            X.Minimum = -1 * (org_x)
            Y.Maximum = AxCWIMAQViewer1.Image.Height - org_y - 1
            Y.Minimum = -1 * (org_y)
            '设置偏移设置
            Dim LayPoint As New PointContour
            LayPoint.X = org_x
            LayPoint.Y = org_y
            LayPoint.C = 0
            LayPoint.symbol = PointContour.PointSymbolType.Plus
            Pos.X = 0
            Pos.Y = 0
            Pos.C = 0
            Axis_Pos = New BaseStructure.XYPosition
            ' This raises X_ValueChanged before the ROI list is cleared, so Pos is reset through
            ' the handler as well.
            X.Value = 0
            Y.Value = 0
            AxCWIMAQViewer1.Image.Overlays.Default.Clear()
            '画参考线

            AxCWIMAQViewer1.Image.Overlays.Default.AddLine( _
                                New LineContour(New PointContour(0, LayPoint.Y, PointContour.PointSymbolType.None), New _
                                                PointContour(AxCWIMAQViewer1.Image.Width, LayPoint.Y, PointContour.PointSymbolType.None)), _
                                                                    Vision.Module1.Rgb32Value.YellowColor)
            AxCWIMAQViewer1.Image.Overlays.Default.AddLine( _
                                New LineContour(New PointContour(LayPoint.X, 0, PointContour.PointSymbolType.None), New _
                                                PointContour(LayPoint.X, AxCWIMAQViewer1.Image.Height, PointContour.PointSymbolType.None)), _
                                                                                  Vision.Module1.Rgb32Value.YellowColor)
            AxCWIMAQViewer1.Roi.Clear()
            AxCWIMAQViewer1.Roi.Add(LayPoint)

            Me.StartPosition = FormStartPosition.CenterScreen
        Catch ex As Exception
            MsgBox(ex.ToString)
            Me.Close()
        End Try

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.DialogResult = Windows.Forms.DialogResult.No
    End Sub
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        If Template >= 0 Then
            Cam(CameraNum).SetTrigger(Template)
        End If
    End Sub

    ''' <summary>
    ''' Set while a drag of the point is in progress; it defers syncing until mouse-up and blocks
    ''' the controls from writing back into the ROI meanwhile.
    ''' </summary>
    Private RoiMove As Boolean

    Private Sub AxCWIMAQViewer1_ImageMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles AxCWIMAQViewer1.ImageMouseUp
        If RoiMove Then
            ' RoiChanged runs while RoiMove is still True, so the value changes it causes do not
            ' push back into the ROI; a clamped value therefore leaves the dragged point where it
            ' is.
            RoiChanged()
            RoiMove = False
        End If
    End Sub

    ''' <summary>
    ''' Only a Moved action is recorded; the controls are synced once when the drag ends instead of
    ''' on every move.
    ''' </summary>
    Private Sub AxCWIMAQViewer1_RoiChanged(ByVal sender As Object, ByVal e As Vision.Contour.ContoursChangedAction) Handles AxCWIMAQViewer1.RoiChanged
        If AxCWIMAQViewer1.Roi.Count > 0 Then
            Select Case e
                Case Contour.ContoursChangedAction.Moved
                    RoiMove = True
            End Select
        End If

    End Sub

    Private Sub X_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles X.ValueChanged, Y.ValueChanged, C.ValueChanged
        ' Only writes coordinates that differ, converting offsets back to pixels; e.g. org_x 320
        ' and X=10 gives Roi.X=330.
        If AxCWIMAQViewer1.Roi.Item.Count > 0 AndAlso RoiMove = False AndAlso TypeOf AxCWIMAQViewer1.Roi.Item(0).Shape Is PointContour Then

            Dim Roi As PointContour = AxCWIMAQViewer1.Roi.Item(0).Shape
            If Roi.X - org_x <> X.Value Then
                Roi.X = (X.Value + org_x)
            End If
            If Roi.Y - org_y <> Y.Value Then
                Roi.Y = (Y.Value + org_y)
            End If
            If Roi.C <> C.Value Then
                Roi.C = C.Value
            End If
            AxCWIMAQViewer1.OnRefreshImage()
        End If
        ' Pos follows the controls even when there is no point ROI to update.
        Pos.X = X.Value
        Pos.Y = Y.Value
        Pos.C = C.Value
    End Sub

    Private Sub RoiChanged()
        If AxCWIMAQViewer1.Roi.Item.Count > 0 AndAlso TypeOf AxCWIMAQViewer1.Roi.Item(0).Shape Is PointContour Then

            Dim Roi As PointContour = AxCWIMAQViewer1.Roi.Item(0).Shape
            ' Converts pixel position to an offset and clamps it to the control range; e.g. Roi.X
            ' 700, org_x 320, width 640 gives 380, shown as 319.
            Dim x1 As Single = Roi.X - org_x

            If x1 > X.Maximum Then
                X.Value = X.Maximum
            ElseIf x1 < X.Minimum Then
                X.Value = X.Minimum
            ElseIf X.Value <> Roi.X - org_x Then
                X.Value = (Roi.X - org_x)
            End If
            Dim y1 As Single = Roi.Y - org_y
            If y1 > Y.Maximum Then
                Y.Value = Y.Maximum
            ElseIf y1 < Y.Minimum Then
                Y.Value = Y.Minimum
            ElseIf Y.Value <> Roi.Y - org_y Then
                Y.Value = (Roi.Y - org_y)
            End If
        End If
    End Sub

    Private Sub AxCWIMAQViewer1_ImageZoomed(ByVal sender As Object, ByVal zoom As Double) Handles AxCWIMAQViewer1.ImageZoomed
        自适应.Checked = AxCWIMAQViewer1.ZoomToFit
        If AxCWIMAQViewer1.Zoom = 1 Then
            原画.Checked = True
        Else
            原画.Checked = False
        End If
    End Sub

    Private Sub 放大_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 放大.Click
        ' 1.1 and 0.9 are not inverses: one step in then one out leaves the zoom at 0.99 of where
        ' it started.
        AxCWIMAQViewer1.Zoom *= 1.1
    End Sub

    Private Sub 缩小_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 缩小.Click
        AxCWIMAQViewer1.Zoom *= 0.9
    End Sub

    Private Sub 自适应_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 自适应.Click
        AxCWIMAQViewer1.ZoomToFit = True
    End Sub

    Private Sub 原画_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 原画.Click
        AxCWIMAQViewer1.Zoom = 1
    End Sub

    Private Sub 选择_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 选择.Click
        AxCWIMAQViewer1.ActiveTool = ImageViewer.ViewerTools.ROI
        选择.Checked = True
        掌形.Checked = False
    End Sub

    Private Sub 掌形_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 掌形.Click
        AxCWIMAQViewer1.ActiveTool = ImageViewer.ViewerTools.Pan
        选择.Checked = False
        掌形.Checked = True
    End Sub

    ''' <summary>
    ''' Right button switches to panning and middle button to ROI selection, keeping the menu checks
    ''' in step.
    ''' </summary>
    Private Sub AxCWIMAQViewer1_ImageMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles AxCWIMAQViewer1.ImageMouseDown
        Select Case e.Button
            Case Windows.Forms.MouseButtons.Right
                AxCWIMAQViewer1.ActiveTool = ImageViewer.ViewerTools.Pan
                掌形.Checked = True
                选择.Checked = False

            Case Windows.Forms.MouseButtons.Middle
                AxCWIMAQViewer1.ActiveTool = ImageViewer.ViewerTools.ROI
                选择.Checked = True
                掌形.Checked = False
        End Select
    End Sub

    Private Sub X_F_MouseDown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles X_F.MouseDown, X_R.MouseDown, Y_F.MouseDown, Y_R.MouseDown
        ' Stopping Timer2 cancels a pending stop from an earlier release, so a quick re-press
        ' keeps the stream alive.
        Timer2.Stop()
        ImageUpdata = True
        Timer1.Start()
    End Sub

    Private Sub X_F_MouseUp(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles X_F.MouseUp, X_R.MouseUp, Y_F.MouseUp, Y_R.MouseUp
        ' Streaming continues until Timer2 ticks, so images keep updating for one Timer2 interval
        ' after release.
        Timer2.Start()

    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' Stopping first means the next interval is counted from the end of this grab, not its
        ' start.
        Timer1.Stop()
        ' Copies the camera's 8-bit pixel array into the viewer image; overlays and ROI stay in
        ' place.
        Me.AxCWIMAQViewer1.Image.ArrayToImage(New PixelValue2D(Cam(Me.CameraNum).GetImage(-1).ImageToArray().U8))
        Pos.X = X.Value
        Pos.Y = Y.Value
        Pos.C = C.Value
        ' Reschedules only while ImageUpdata holds, so after Timer2 clears it one more frame is
        ' grabbed at most.
        If ImageUpdata Then Timer1.Start()
    End Sub

    Private Sub Timer2_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer2.Tick
        ' Runs once per release and clears the flag that keeps Timer1 streaming.
        Timer2.Stop()
        ImageUpdata = False
    End Sub
End Class
