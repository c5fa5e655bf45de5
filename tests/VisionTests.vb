Imports System.Reflection
Imports NationalInstruments.Vision
Imports NationalInstruments.Vision.Analysis
Imports NationalInstruments.Vision.Acquisition.Imaqdx
Imports PLCAP.XTControler

''' <summary>
''' Vision as the start joins it: PLC.Cam(0), a simulation camera on the shipped images (1_mark: a
''' 48×48 mark at (60,50); 2_mark_shifted: the same at (180,130); 3_no_mark), run with the scan,
''' one frame per request; NIForm and CCDForm driven through their handlers.
''' </summary>
Public Class VisionTests
    Implements IDisposable
    Private Const BF = BindingFlags.Instance Or BindingFlags.NonPublic
    Private ReadOnly C As NiCamera
    Private ReadOnly Forms As New List(Of Form)
    Private ReadOnly Product As String

    Public Sub New()
        Program.Start()
        PLC.SetUser(_User.厂商, UserChageMode.Man, "test")
        C = PLC.Cam(0)
        If Not C.Runing Then PLC.RunCameras()
        C.One_Frame = True
        C.ImageUpdate = True
        Product = PLC.AppDataPath & "\" & CStr(PLC.DT(PLC.Product1.Addr).S)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each f In Forms
            Answered(Sub()
                         f.Close()
                         f.Dispose()
                     End Sub, Sub(d) d.DialogResult = DialogResult.Yes)
        Next
    End Sub

    Private Shared Function WaitFor(Cond As Func(Of Boolean)) As Boolean
        Dim Sw = Diagnostics.Stopwatch.StartNew()
        Do
            If Cond() Then Return True
            Application.DoEvents()
            Threading.Thread.Sleep(5)
        Loop While Sw.ElapsedMilliseconds < 5000
        Return False
    End Function

    ''' <summary>Calls a private handler (sender, EventArgs.Empty unless Args) or protected On... method of o.</summary>
    Private Shared Sub Raise(o As Object, Name As String, ParamArray Args As Object())
        o.GetType.GetMethod(Name, BF).Invoke(o, If(Args.Length = 0, {Nothing, EventArgs.Empty}, Args))
    End Sub

    Private Shared Function Mouse(X As Double, Y As Double) As MouseEventArgs
        Return New MouseEventArgs(MouseButtons.Left, 1, CInt(X), CInt(Y), 0)
    End Function

    ''' <summary>Runs Act while a timer hands every modal dialog it opens to Reply.</summary>
    Private Shared Sub Answered(Act As Action, Reply As Action(Of Form))
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick, Sub()
                               Dim d = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(o) o.Visible AndAlso o.Modal)
                               If d Is Nothing Then Return
                               t.Stop()
                               Try : Reply(d) : Catch : d.Close() : End Try ' a failure, not a hang
                               t.Start()
                           End Sub
        t.Start()
        Try
            Act()
        Finally
            t.Dispose()
        End Try
    End Sub

    ''' <summary>Types a file name into Mono's file dialog and presses Open/Save.</summary>
    Private Shared Sub ChooseFile(d As Form, Name As String)
        Dim Dlg = d.GetType.GetField("owner", BF).GetValue(d)
        CType(GetType(FileDialog).GetField("fileNameComboBox", BF).GetValue(Dlg), ComboBox).Text = Name
        GetType(FileDialog).GetMethod("OnClickOpenSaveButton", BF).Invoke(Dlg, {Nothing, EventArgs.Empty})
    End Sub

    ''' <summary>The pixels of an image or of an image file.</summary>
    Private Shared Function Pixels(Img As Object) As Byte()
        Dim v = TryCast(Img, VisionImage)
        If v Is Nothing Then v = New VisionImage : v.ReadFile(CStr(Img))
        Return v.ImageToArray.U8.Cast(Of Byte).ToArray
    End Function

    ''' <summary>Camera Num of brand Type on the shipped images (CAM&lt;Num&gt;), shown on a form that Dispose closes.</summary>
    Private Function Camera(Num As Integer, Type As NiCamera.Type) As NiCamera
        ImaqdxSystem.AddCamera("CAM" & Num, C.TestImage.ToArray)
        Dim B As New NiCamera(Num)
        B.Open(Type, "CAM" & Num)
        Dim Host As New Form
        Host.Controls.Add(B)
        Forms.Add(Host)
        Host.Show()
        Return B
    End Function

    ''' <summary>Opens NIForm on template Num as NiCamera's 编辑N does.</summary>
    Private Function Edit(Num As Integer) As NIForm
        Dim f As New NIForm
        f.AxCWIMAQViewer1.Attach(C.ImageViewer1.Image)
        f.NiCamera = C
        f.Num = Num
        Forms.Add(f)
        f.Show()
        Return f
    End Function

    ''' <summary>Triggers, waits for the worker and returns the ExecuteComplete events.</summary>
    Private Function Trigger(Start As Action) As List(Of Double())
        Dim Got As New List(Of Double())
        Dim h As NiCamera.ExecuteCompleteEventHandler = Sub(n, x, y) Got.Add({n, x, y})
        AddHandler C.ExecuteComplete, h
        Start()
        Assert.True(WaitFor(Function() Not C.Busy))
        RemoveHandler C.ExecuteComplete, h
        Return Got
    End Function

    ''' <summary>One event: template Num at the centre (204,154) of the shifted mark, in machine units.</summary>
    Private Sub AssertShiftedMark(Got As List(Of Double()), Num As Integer)
        Assert.Equal(Num, CInt(Got.Single()(0)))
        Assert.Equal((204 - C.GetOrgX) * C.GetRatio, Got(0)(1), 1)
        Assert.Equal((154 - C.GetOrgY) * C.GetRatio, Got(0)(2), 1)
    End Sub

    <Fact>
    Public Sub SimulationCameraShowsItsImagesInTurnAndSnapshotsLoadAndSave()
        Assert.Equal(3, C.TestImage.Count)
        ' Running free, the camera steps through all its images.
        Dim Seen As New HashSet(Of UInteger)
        C.One_Frame = False
        Try
            Assert.True(WaitFor(Function()
                                    Seen.Add(C.TestImageID)
                                    Return Seen.Count = 3
                                End Function))
        Finally
            C.One_Frame = True
        End Try
        ' One frame per request, in turn and wrapping round.
        C.TestImageID = 1
        Assert.Equal(Pixels(C.TestImage(2)), Pixels(C.GetImage(-1)))
        Assert.Equal(Pixels(C.TestImage(0)), Pixels(C.GetImage(-1)))
        ' 截图 grabs the next frame and saves what is shown; 图片选择 shows a chosen file.
        Dim Snap = PLC.AppDataPath & "snap" & Now.Ticks & ".png"
        Answered(Sub() Raise(C, "截图_Click"), Sub(d) ChooseFile(d, Snap))
        Assert.Equal(Pixels(C.TestImage(1)), Pixels(Snap))
        Try
            Answered(Sub() Raise(C, "图片选择_Click"), Sub(d) ChooseFile(d, C.TestImage(0)))
            Assert.Equal(Pixels(C.TestImage(0)), Pixels(C.ImageViewer1.Image))
            Assert.False(C.ImageUpdate)
        Finally
            C.ImageUpdate = True
        End Try
    End Sub

    <Fact>
    Public Sub TriggerReportsTheLearntMarkOnTheShiftedImageAndNGWithoutIt()
        ' Template 5: the mark cut from the first image and learnt, saved where NIForm saves it.
        Dim Img As New VisionImage, T As New VisionImage
        Img.ReadFile(C.TestImage(0))
        Algorithms.Extract(Img, T, New RectangleContour(60, 50, 48, 48))
        Algorithms.LearnPattern2(T, Nothing, MatchingAlgorithm.MatchGrayValuePyramid, New RotationAngleRange With {.Lower = 0, .Upper = 360}, Nothing)
        IO.Directory.CreateDirectory(Product & "\0")
        T.WriteVisionFile(Product & "\0\5.vis")
        C.FillImageTemplate(5) = True
        Dim Tool As New NiCamera.NI_Pattern With {.MinScore = 80, .SearchNum = 1, .Search_Width = 320, .Search_High = 240, .Level = 2,
                                                  .Algorithm = MatchingAlgorithm.MatchGrayValuePyramid}
        ' The next grab reads 2_mark_shifted; a second trigger while busy is refused.
        C.TestImageID = 0
        Dim Refused As Boolean
        AssertShiftedMark(Trigger(Sub()
                                      Assert.True(C.SetTrigger(5, Tool))
                                      Refused = Not C.SetTrigger(5, Tool)
                                  End Sub), 5)
        Assert.True(Refused)
        Assert.Equal(NiCamera.NICamera_ERR.OK, C.ERR)
        ' 3_no_mark: NG, no result and no event.
        Assert.Empty(Trigger(Sub() C.SetTrigger(5, Tool)))
        Assert.Equal(NiCamera.NICamera_ERR.NG, C.ERR)
        Assert.Empty(C.CCD_Result)
    End Sub

    <Fact>
    Public Sub AttributeEditorWritesTheChosenAttributeToTheSession()
        Dim B = Camera(1, NiCamera.Type.Basler)
        B.TabControl100.SelectedTab = B.相机
        Dim Tree = CType(GetType(NiCamera).GetProperty("tree", BF).GetValue(B), TreeView)
        Dim Attr = Function(Name As String) B.session.Attributes(B.session.Attributes.IndexOf(Name)).GetValue
        Dim Pick = Sub(Name As String) Tree.SelectedNode = Tree.Nodes.Cast(Of TreeNode).First(Function(n) n.Text = Name)
        Pick("Gamma")
        B.numericControl.Value = 2.5D
        Assert.Equal(2.5, CDbl(Attr("Gamma")))
        Pick("TriggerMode")
        B.enumItemsBox.SelectedIndex = 1
        Assert.Equal("On", Attr("TriggerMode").ToString)
        ' A read-only attribute is shown but cannot be edited.
        Pick("DeviceID")
        Assert.True(B.stringControl.ReadOnly)
        ' The gain box writes a Basler's raw gain.
        B.Gain__.Value = 300
        Assert.Equal(300, CInt(Attr("GainRaw")))
    End Sub

    <Fact>
    Public Sub SoftwareTriggerThatFailsThreeTimesGivesNoCompleteImage()
        Dim B = Camera(2, NiCamera.Type.CSRAY)
        B.TriggerMode = True
        B.TriggerSource = NiCamera.TriggerSourceType.Software
        Dim Complete = Function() CBool(GetType(NiCamera).GetProperty("ImageComplete", BF).GetValue(B))
        B.GetImage()
        Assert.True(Complete())
        B.session.Attributes(B.session.Attributes.IndexOf("TriggerSoftware")).Writable = False
        B.GetImage()
        Assert.False(Complete())
    End Sub

    <Fact>
    Public Sub NIFormLearnsATemplateFromAnROISavesItAndReopensWithItAndTriggers()
        C.TestImageID = 2
        C.GetImage(-1)
        Dim f = Edit(1)
        f.Mode.SelectedIndex = 1
        f.AxCWIMAQViewer1.Roi.Add(New RectangleContour(60, 50, 48, 48))
        Answered(Sub() Raise(f, "新建模板_Click"), Sub(d) d.DialogResult = DialogResult.Yes)
        Dim Template = Pixels(f.AxCWIMAQViewer2.Image)
        Assert.Equal(48 * 48, Template.Length)
        f.N3.Value = 70
        Raise(f, "保存_Click")
        Dim Line = Module1.GetINI("相机0", "1", "", Product & "\NI.ini")
        Assert.StartsWith("图形匹配", Line)
        Assert.Contains(vbTab & "MinScore:70" & vbTab, Line)
        Assert.True(IO.File.Exists(Product & "\0\1.vis"))
        f.Close()
        ' Opened again: the pattern tool, its parameters and its template are back.
        Dim g = Edit(1)
        Assert.Equal(1, g.Mode.SelectedIndex)
        Assert.Equal(70D, g.N3.Value)
        Assert.Equal(Template, Pixels(g.AxCWIMAQViewer2.Image))
        C.TestImageID = 0
        AssertShiftedMark(Trigger(Sub() Raise(g, "触发_Click")), 1)
    End Sub

    <Fact>
    Public Sub EditorOpenedFromTheCameraClosesWithItsTimerStoppedAndTheButtonWorksAgain()
        Dim TimerStopped As Boolean
        Answered(Sub() Raise(C, "编辑N_Click"), Sub(d)
                                                   If TypeOf d Is NIForm Then
                                                       ' Its timer, which reads the camera that the closing clears, must not tick on.
                                                       AddHandler d.FormClosed, Sub() TimerStopped = Not DirectCast(d, NIForm).Timer1.Enabled
                                                       d.BeginInvoke(New Action(AddressOf d.Close))
                                                   Else
                                                       d.DialogResult = DialogResult.Yes ' its questions on closing
                                                   End If
                                               End Sub)
        Assert.True(TimerStopped)
        Assert.True(C.编辑N.EEnabled)
    End Sub

    <Fact>
    Public Sub NIFormToolFollowsItsControlsAndTheDrawnROI()
        Dim f = Edit(2)
        f.Mode.SelectedIndex = NiCamera.NI_Type.边缘定位
        f.AxCWIMAQViewer1.Roi.Add(New LineContour(New PointContour(10, 20), New PointContour(110, 25)))
        Raise(f, "AxCWIMAQViewer1_RoiChanged", f.AxCWIMAQViewer1, New ContoursChangedEventArgs)
        f.N10.Value = 35
        f.ER.Checked = True
        Dim Tool = NiCamera.NI_GetStr(GetType(NIForm).GetField("NI_EdgeTool", BF).GetValue(f))
        Assert.StartsWith("边缘定位" & vbTab & "X_Start:10" & vbTab & "Y_Start:20" & vbTab & "X_End:110" & vbTab & "Y_End:25" & vbTab & "MinimumThreshold:35", Tool)
        Assert.Contains("ErEN:1", Tool)
        ' A geometric, straight-edge, QR or PDF417 tool's text reads back as the same tool.
        Dim Geometric As New NiCamera.NI_Geometric With {.MinScore = 70, .Search_High = 40, .MorphologyEN = True}
        Assert.Equal(Geometric, NiCamera.NI_SetStr(NiCamera.NI_GetStr(Geometric)))
        Dim Edge As New NiCamera.NI_FindStraightEdge With {.Threshold = 30, .MorphologyEN = True}
        Assert.Equal(Edge, NiCamera.NI_SetStr(NiCamera.NI_GetStr(Edge)))
        Dim QR As New NiCamera.NI_QRCode With {.EdgeThreshold = 30, .MorphologyEN = True}, QRBack As NiCamera.NI_QRCode
        Assert.True(QRBack.SetObj(QR.GetString) AndAlso QRBack.Equals(QR))
        Dim Pdf As New NiCamera.NI_PDF417Barcode With {.Search_High = 40, .MorphologyEN = True}, PdfBack As NiCamera.NI_PDF417Barcode
        Assert.True(PdfBack.SetObj(Pdf.GetString) AndAlso PdfBack.Equals(Pdf))
    End Sub

    ''' <summary>A manual entry request as the camera's timer serves it: CCDForm, answered by Reply.</summary>
    Private Sub Manual(AxisX As Integer, Reply As Action(Of CCDForm))
        C.Executing("manual", False, -1, AxisX) = True
        Answered(Sub() Raise(C, "Timer1_Tick"), Sub(d) Reply(DirectCast(d, CCDForm)))
        Assert.False(C.Executing())
    End Sub

    <Fact>
    Public Sub CCDFormGivesThePointTimesRatioPlusTheJoggedAxisOffsetAndCancelKeepsERR()
        Dim A = Card.Axis(0)
        Dim P0 As Double
        PLC.WR(906 + PLC.ProgramNum * 10)(0) = True ' safety door 0 closed: the jog buttons need it
        Manual(0, Sub(f)
                      ' Drag the point from the cross by (+10, +5) image pixels (the viewer shows the image at Z), then jog X+
                      ' a little; the live image stops after the release.
                      Dim Z = f.AxCWIMAQViewer1.Zoom
                      Raise(f.AxCWIMAQViewer1, "OnMouseDown", Mouse(f.org_x * Z, f.org_y * Z))
                      Raise(f.AxCWIMAQViewer1, "OnMouseMove", Mouse((f.org_x + 10) * Z, (f.org_y + 5) * Z))
                      Raise(f.AxCWIMAQViewer1, "OnMouseUp", Mouse((f.org_x + 10) * Z, (f.org_y + 5) * Z))
                      P0 = A.Position(True)
                      WaitFor(Function() f.X_F.Enabled)
                      Raise(f.X_F, "OnMouseDown", Mouse(5, 5))
                      WaitFor(Function() A.Position(True) > P0 + 0.2)
                      Raise(f.X_F, "OnMouseUp", Mouse(5, 5))
                      WaitFor(Function() Not A.Busy(True) AndAlso Not f.Timer1.Enabled)
                      f.Button1.PerformClick()
                  End Sub)
        PLC.WR(906 + PLC.ProgramNum * 10)(0) = False
        Assert.Equal(NiCamera.NICamera_ERR.OK, C.ERR)
        Assert.True(A.Position(True) > P0 + 0.2)
        Assert.Equal(10 * C.GetRatio + (A.Position(True) - P0) * 100, C.CCD_Result.Single.X, 6)
        Assert.Equal(5 * C.GetRatio, C.CCD_Result.Single.Y, 6)
        ' Without an axis no axis offset is added; the X box sets the point.
        Manual(-1, Sub(f)
                       f.X.Value = 20
                       f.Button1.PerformClick()
                   End Sub)
        Assert.Equal(20 * C.GetRatio, C.CCD_Result.Single.X, 6)
        ' Cancel: no result, ERR as it was. Its buttons and fields lie inside the window as it is sized to the image.
        C.ERR = NiCamera.NICamera_ERR.NG
        Dim Reachable As Boolean
        Manual(-1, Sub(f)
                       Reachable = {f.Button1, f.Button2, f.Button3, f.X, f.Y, f.C}.All(Function(c) f.ClientRectangle.Contains(f.RectangleToClient(c.RectangleToScreen(c.ClientRectangle))))
                       f.Button2.PerformClick()
                   End Sub)
        Assert.True(Reachable)
        Assert.Empty(C.CCD_Result)
        Assert.Equal(NiCamera.NICamera_ERR.NG, C.ERR)
    End Sub

    <Fact>
    Public Sub OperationPosTurnsAboutPointOneWithTwoPointsAndShiftsWithOne()
        Dim P As New CCDPosition With {.Complete1 = True, .Complete2 = True, .X1 = 10, .Y1 = 0, .C = Math.PI / 2, .X1_p = 1, .Y1_p = 2}
        Dim R As BaseStructure.XYPosition
        Assert.Equal(ResultType.成功, Module2.OperationPos(New BaseStructure.XYPosition With {.X = 13, .Y = 4}, P, R))
        Assert.Equal({7.0, 5.0}, {Math.Round(R.X, 9), Math.Round(R.Y, 9)})
        P.Complete2 = False
        Module2.OperationPos(New BaseStructure.XYPosition With {.X = 13, .Y = 4}, P, R)
        Assert.Equal({14.0, 6.0}, {R.X, R.Y})
    End Sub
End Class
