' Runs the camera's work loop: a one-millisecond PLC_Timer tick saves camera settings when asked,
' runs a triggered inspection, and refreshes the live image, while Timer1 reloads templates when
' the product changes and serves manual coordinate entry. SetTrigger stores the request and sets
' Busy last, the tick consumes it and clears Busy, and results flow through CCD_Result to
' OnExecuteComplete. With QueueEn set, inspections across processes are serialized by the named
' mutex "LightControl". SplicerImage joins this camera's crop with a partner camera's crop into
' one buffer.
Imports System.Threading
Imports NationalInstruments.Vision.Acquisition.Imaqdx
Imports NationalInstruments.Vision
Imports NationalInstruments.Vision.WindowsForms
Imports DSComm

Partial Public Class NiCamera : Inherits UserControl
    ''' <summary>
    ''' Overwrites ImageBuffer with two crops joined together: this image's SplicerArea and the
    ''' current frame of SplicerCamera(0) cut to that camera's own SplicerArea.
    ''' </summary>
    Private Sub SplicerImage(ByVal ImageBuffer As NationalInstruments.Vision.VisionImage)
        ' Arrays have an upper bound of Count, so slot 0 holds this camera and slot N holds
        ' SplicerCamera(N - 1).
        Dim W(SplicerCamera.Count), H(SplicerCamera.Count) As Integer '宽,高
        Dim TempImage(SplicerCamera.Count)(,) As Byte
        Try
            TempImage(0) = ImageBuffer.ImageToArray(SplicerArea).U8
            W(0) = TempImage(0).GetLength(0)
            H(0) = TempImage(0).GetLength(1)
            ' GetImage(-1) is called on each partner camera, so each one's latest frame is used.
            For N = 1 To SplicerCamera.Count
                TempImage(N) = SplicerCamera(N - 1).GetImage(-1).ImageToArray(SplicerCamera(N - 1).SplicerArea).U8
                W(N) = TempImage(N).GetLength(0)
                H(N) = TempImage(N).GetLength(1)
            Next
            Dim ImageSplicer(,) As Byte
            Select Case SplicerMode
                Case MultiCameraType.上下
                    ' 上下 joins along the first dimension. For example, sizes 100x50 and 80x50 give
                    ' 180x50. The second image must have at least H(0) entries in its second
                    ' dimension. If it has fewer, or if SplicerCamera is empty, the exception goes
                    ' to the Catch.
                    ReDim ImageSplicer(W(0) + W(1) - 1, H(0) - 1)
                    For I = 0 To ImageSplicer.GetLength(0) - 1
                        For J = 0 To ImageSplicer.GetLength(1) - 1
                            If I < W(0) Then
                                ImageSplicer(I, J) = TempImage(0)(I, J)
                            Else
                                ' Rows past W(0) are read from the second image, shifted back by
                                ' W(0).
                                ImageSplicer(I, J) = TempImage(1)(I - W(0), J)
                            End If
                        Next
                    Next
                    ImageBuffer.ArrayToImage(New PixelValue2D(ImageSplicer))
                    Exit Select
                Case MultiCameraType.左右
                    ' 左右 joins along the second dimension instead. The width comes from the first
                    ' image, so the second image needs at least W(0) rows.
                    ReDim ImageSplicer(W(0) - 1, H(0) + H(1) - 1)
                    For I = 0 To ImageSplicer.GetLength(0) - 1
                        For J = 0 To ImageSplicer.GetLength(1) - 1
                            If J < H(0) Then
                                ImageSplicer(I, J) = TempImage(0)(I, J)
                            Else
                                ImageSplicer(I, J) = TempImage(1)(I, J - H(0))
                            End If
                        Next
                    Next

                    ImageBuffer.ArrayToImage(New PixelValue2D(ImageSplicer))
                    Exit Select
            End Select
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            ' The exception always goes to the console, but the dialog only appears for users at
            ' or above the 开发员 level.
            If PLC.User >= PLC.LoginLevel.开发员 Then
                MsgBox(ex.ToString, , "錯誤")
            End If

        End Try
    End Sub
    ''' <summary>
    ''' Accepts a trigger only when idle. Busy is set after T_Num and NI_Template are stored, so the
    ''' work tick never sees a half-written request. ERR reads Busy until Execute replaces it.
    ''' </summary>
    Public Function SetTrigger(ByVal Num As Integer, ByVal TemplateData As Object) As Boolean
        If Busy Then Return False
        ERR = NICamera_ERR.Busy
        T_Num = Num
        NI_Template = TemplateData
        Busy = True
        Return True
    End Function
    ''' <summary>
    ''' Same as the other overload, but clears NI_Template so no template is passed on.
    ''' </summary>
    Public Function SetTrigger(ByVal Num As Integer) As Boolean
        If Busy Then Return False
        ERR = NICamera_ERR.Busy
        NI_Template = Nothing
        T_Num = Num
        Busy = True
        Return True
    End Function
    ''' <summary>
    ''' Does nothing unless the PLC is running. Assigning DoWork attaches BackgroundWorker_DoWork
    ''' through its Handles clause.
    ''' </summary>
    Public Sub Run()
        If PLC.PLCRun Then
            Timer1.Start()
            DoWork = New PLC_Timer(ShowStr, 1)
            DoWork.Start()
        End If
    End Sub
    ''' <summary>
    ''' Runs on each DoWork tick, in this order: pending save, pending trigger, live image refresh.
    ''' </summary>
    Private Sub BackgroundWorker_DoWork(ByVal Name As String, ByVal Interval As Integer) Handles DoWork.Tick
        Try
            ' SaveEN is a one-shot flag. It is cleared even when no session exists, in which case
            ' the save is dropped silently.
            If SaveEN = True Then
                SaveEN = False
                If IsNothing(session) Then
                Else
                    session.Acquisition.Unconfigure()
                    ' Acquisition is unconfigured first, and the attributes are then written to
                    ' Model\<ModelName>\<CameraName>.ini under AppDataPath.
                    session.Attributes.WriteAttributesToFile(PLC.AppDataPath & "Model\" & ModelName & "\" & CameraName & ".ini")
                    Select Case SysLanguage
                        Case LanguageEnum.英文
                            MsgBox("Save Finish", , "Reminder")
                        Case Else
                            MsgBox("保存成功", , "提示")
                    End Select

                End If
            End If

            If Busy Then
                Try
                    If InteriorValue.QueueEn Then
                        If Lock Is Nothing Then
                            ' Lock is opened or created only once and then reused. Every camera
                            ' using the name "LightControl" shares one system-wide mutex.
                            If Not Mutex.TryOpenExisting("LightControl", Lock) Then
                                Lock = New Mutex(False, "LightControl")
                            End If
                        End If
                        ' This call blocks until no other holder is running an inspection. The
                        ' Finally block releases the mutex on every path.
                        Lock.WaitOne()
                    End If

                    If CameraERR = False Then
                        '-----------------------------------事件开始---------------------------------------
                        ResultsClear()
                        FindCircularLine.Clear()
                        FindCircularPoint.Clear()
                        FindCircularWidth.Clear()
                        CCD_Result.Clear()
                        ImageViewer1.Roi.Clear()
                        Me.FindForm()?.Invoke(ListView1RefreshWork)
                        St.Start()
                        ' Execute is retried up to Cycle times, stopping at OK or EN_Invalid. For
                        ' example, with Cycle = 3 and two failures followed by OK, Execute runs
                        ' three times. With Cycle = 0, Execute never runs and ERR stays Busy.
                        For Item = 0 To Cycle - 1
                            ERR = Execute(T_Num, False)
                            If ERR = NICamera_ERR.OK Or ERR = NICamera_ERR.EN_Invalid Then
                                Exit For
                            End If
                        Next

                        If CCD_Result.Count > 0 Then
                            For S2 = 0 To CCD_Result.Count - 1
                                ' The transforms apply in a fixed order to every result: swap XY,
                                ' then flip X, then flip Y.
                                If Me.InterchangeXY Then
                                    Me.CCD_Result(S2).InterchangeXY()
                                End If
                                If Me.ReverseX Then
                                    Me.CCD_Result(S2).ReverseX()
                                End If
                                If Me.ReverseY Then
                                    Me.CCD_Result(S2).ReverseY()
                                End If
                            Next
                            ' Only the first transformed result is reported.
                            OnExecuteComplete(T_Num, Me.CCD_Result(0).X, Me.CCD_Result(0).Y)
                        End If

                        St.Stop()
                        NIRunTime = St.ElapsedMilliseconds()

                        St.Reset()
                        DrawRedStr(ImageViewer1.Image)
                        Me.FindForm()?.Invoke(ListView1RefreshWork)
                    End If
                Catch ex As Exception

                    Select Case SysLanguage
                        Case LanguageEnum.英文
                            MessageBox.Show(ex.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Case Else
                            MessageBox.Show(ex.ToString, "錯誤", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Select

                Finally
                    If InteriorValue.QueueEn Then
                        Lock.ReleaseMutex()
                    End If
                End Try


                ' Busy is cleared after the inner handler and Finally have run, so a failed
                ' inspection still lets the next SetTrigger through.
                Busy = False
            End If
            ' Live frames are pulled only when the camera has no error, single-frame mode is off
            ' and ImageUpdate is on.
            If CameraERR = False Then
                If One_Frame = False Then
                    If ImageUpdate = True And CameraERR = False Then
                        GetImage(-1)
                    End If
                End If
            End If

        Catch exx As Exception
            ' An error outside the inspection stops PLC.PLCRun, which makes Run do nothing on
            ' later calls.
            PLC.PLCRun = False
            Select Case SysLanguage
                Case LanguageEnum.英文
                    MessageBox.Show(exx.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Case Else
                    MessageBox.Show(exx.ToString, "錯誤", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Select

        End Try
    End Sub

#Region "M端设置的调试数据"
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        ' The timer is stopped while the handler runs and restarted in Finally, so ticks cannot
        ' stack up while the modal dialog below is open.
        Timer1.Stop()
        Try
            ' Templates are reloaded only when the product string read from the PLC changes.
            If Add <> PLC.DT(PLC.Product1.Addr).S Then
                Add = PLC.DT(PLC.Product1.Addr).S
                For Item = 0 To MB_Count - 1
                    If Not ImageTemplate(Item) Is Nothing Then
                        ImageTemplate(Item).Dispose()
                    End If
                    ' Each slot gets a fresh U8 image with a border of 7. The old image is
                    ' disposed first to release it.
                    ImageTemplate(Item) = New VisionImage(ImageType.U8, 7)
                    Dim OK As Object
                    ' The section key is camera & CameraNum and the value key is the slot index,
                    ' read from <product>\NI.ini. Only a Pattern, Geometric or Feature setting
                    ' loads <product>\<CameraNum>\<Item>.vis. Any other setting leaves the image
                    ' empty.
                    OK = NI_SetStr(GetINI(camera & CameraNum, CStr(Item), "", PLC.AppDataPath & PLC.DT(PLC.Product1.Addr).S & "\NI.ini"))
                    If TypeOf OK Is NI_Pattern Then
                        ImageTemplate(Item).ReadVisionFile(PLC.AppDataPath & PLC.DT(PLC.Product1.Addr).S & "\" & CameraNum & "\" & Item & ".vis")
                    ElseIf TypeOf OK Is NI_Geometric Then
                        ImageTemplate(Item).ReadVisionFile(PLC.AppDataPath & PLC.DT(PLC.Product1.Addr).S & "\" & CameraNum & "\" & Item & ".vis")
                    ElseIf TypeOf OK Is NI_Feature Then
                        ImageTemplate(Item).ReadVisionFile(PLC.AppDataPath & PLC.DT(PLC.Product1.Addr).S & "\" & CameraNum & "\" & Item & ".vis")
                    End If

                Next
                Checked()

            End If

            Me.ErCheckBox.Checked = Me.ErEN    '检查是否要启用图像判定
            ' The manual-entry dialog opens only when Executing reports a pending request.
            If Me.Executing(Nothing, True, -1, -1, -1, False, False) = True Then
                If Me.Man_Str Is Nothing Then
                    Select Case SysLanguage
                        Case LanguageEnum.英文
                            CCDForm.Str = ShowStr & ":Right click on the camera interface to manual input coordinates"
                        Case Else
                            CCDForm.Str = ShowStr & ":相机界面右键手动输入坐标"
                    End Select

                Else
                    Select Case SysLanguage
                        Case LanguageEnum.英文
                            CCDForm.Str = Me.Man_Str
                        Case Else
                            CCDForm.Str = Me.Man_Str
                    End Select
                End If
                CCDForm.org_x = Me.InteriorValue.Org_x
                CCDForm.org_y = Me.InteriorValue.Org_y
                CCDForm.AxisX = Me.Man_AxisX
                CCDForm.AxisY = Me.Man_AxisY
                CCDForm.AxisX_Negate = Me.Man_AxisX_Negate
                CCDForm.AxisY_Negate = Me.Man_AxisY_Negate
                CCDForm.Template = Me.Man_Template
                CCDForm.CameraNum = CameraNum
                Me.Clr()
                ' Man_GetImage chooses between a fresh frame from PLC.Cam and the image already in
                ' the viewer.
                If Me.Man_GetImage = True Then
                    CCDForm.AxCWIMAQViewer1.Image.ArrayToImage(New PixelValue2D(PLC.Cam(CameraNum).GetImage(-1).ImageToArray.U8))
                Else
                    CCDForm.AxCWIMAQViewer1.Image.ArrayToImage(New PixelValue2D(ImageViewer1.Image.ImageToArray.U8))
                End If

                If CCDForm.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                    ERR = NICamera_ERR.OK
                    Me.CCD_Result.Clear()
                    ' The position is scaled from pixels by Ratio and offset by the axis position
                    ' times 100. For example, Pos.X = 10, Ratio = 0.5 and Axis_Pos.X = 2 give X =
                    ' 5 + 200 = 205. The score is fixed at 100.
                    Me.CCD_Result.Add(New XY_Score(NI_Type.Pattern, 255, CCDForm.Pos.X * InteriorValue.Ratio + CCDForm.Axis_Pos.X * 100, CCDForm.Pos.Y * InteriorValue.Ratio + CCDForm.Axis_Pos.Y * 100, 100, CCDForm.Pos.C, 1, "Man"))   '2020/03/20
                    If Me.InterchangeXY = True Then
                        Me.CCD_Result(0).InterchangeXY()
                    End If
                    If Me.ReverseX = True Then
                        Me.CCD_Result(0).ReverseX()
                    End If
                    If Me.ReverseY = True Then
                        Me.CCD_Result(0).ReverseY()
                    End If
                Else
                    ' Cancelling leaves no result, while ERR keeps its previous value.
                    Me.CCD_Result.Clear()
                End If
                DrawRedStr(ImageViewer1.Image)
                ' Clearing the request keeps the next tick from reopening the dialog.
                Me.Executing(Nothing, True, -1, -1, -1, False, False) = False
            End If

        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            Timer1.Start()
        End Try
    End Sub

#End Region

#Region "变量"
#End Region
    '--------------------------------属性---------------------------------------
    '----------------------画面显示相关----------------------

    '-----------------------End------------------------------

End Class
