' Handles the camera control's parameter widgets and buttons, and learns templates from images.
' Parameter handlers copy each widget value into a field and, only while Lod is True, persist it
' with SetINI under the section camera & CameraNum. Button handlers trigger a capture, open the
' modal NIForm editor, save or load images, and clear the display, with some of them checked
' against CCD_Busy first. UpdateTemplete can binarize and scale a source image, then learns a
' pattern or geometric template from it or stores tool settings, writing results under the current
' product's folder. SaveAsComplete and LoadComplete respond to a program save-as and a program
' load.
Imports System.Runtime.InteropServices
Imports System.IO
Imports NationalInstruments
Imports NationalInstruments.Vision.Analysis
Imports NationalInstruments.Vision
Imports NationalInstruments.Vision.Common
Partial Public Class NiCamera
    Inherits System.Windows.Forms.UserControl

#Region "内部参数"
    Private Sub Gain_ValueChanged(sender As Object, e As EventArgs) Handles Gain__.ValueChanged
        Try
            ' Gain is written only when the spinner differs from the current Gain and Lod is True,
            ' so it changes only on a real change.
            If Me.Gain <> Me.Gain__.Value And Lod Then
                Me.Gain = Me.Gain__.Value
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub
    Private Sub Rotate_ValueChanged(sender As Object, e As EventArgs) Handles Rotate__.ValueChanged
        Try
            RotateValue = Rotate__.Value
            ' The field updates every time, but the INI write happens only while Lod is True, so
            ' setting the control while Lod is False changes memory without touching ConfigPath.
            If Lod Then SetINI(camera & CameraNum, "RotateValue", Me.RotateValue, ConfigPath)

        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub
    Private Sub OperatorsSelect_SelectedIndexChanged(sender As Object, e As EventArgs) Handles OperatorsSelect.SelectedIndexChanged
        Try
            InteriorValue.OperatorsSelect = OperatorsSelect.SelectedIndex

            ' The selected index, not the item text, is stored under the key
            ' "InteriorValue.OperatorsSelect".
            If Lod Then SetINI(camera & CameraNum, "InteriorValue.OperatorsSelect", InteriorValue.OperatorsSelect, ConfigPath)
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub
    Private Sub OperatorsValue_ValueChanged(sender As Object, e As EventArgs) Handles OperatorsValue.ValueChanged
        Try
            InteriorValue.OperatorsValue = OperatorsValue.Value
            If Lod Then SetINI(camera & CameraNum, "InteriorValue.OperatorsValue", InteriorValue.OperatorsValue, ConfigPath)
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub
#End Region
    Private Sub MyButton3_Click(sender As Object, e As EventArgs) Handles MyButton3.Click
        SaveEN = True
    End Sub

    Private Sub 触发N_Click(sender As Object, e As EventArgs) Handles 触发N.Click
        ' Ignored while CCD_Busy is True; otherwise SetTrigger receives the index of the selected
        ' template number.
        If Not CCD_Busy Then SetTrigger(模板编号.SelectedIndex)
    End Sub

    Private Sub 编辑N_Click(sender As Object, e As EventArgs) Handles 编辑N.Click
        Dim EditForm = New NIForm()
        EditForm.AxCWIMAQViewer1.Attach(Me.ImageViewer1.Image)
        EditForm.NiCamera = Me
        编辑N.EEnabled = False
        EditForm.Num = 模板编号.SelectedIndex
        ' ShowDialog blocks until the editor closes, so the button stays disabled for the whole
        ' edit and Checked runs only after the form is disposed.
        EditForm.ShowDialog()
        EditForm.Dispose()
        编辑N.EEnabled = True
        Checked()
    End Sub

    Private Sub 截图_Click(sender As Object, e As EventArgs) Handles 截图.Click
        Dim FileDialog = New System.Windows.Forms.SaveFileDialog
        Try
            ' When One_Frame is set, GetImage(-1) grabs a frame before the dialog opens, so the
            ' saved file holds that frame.
            If One_Frame Then GetImage(-1)
            FileDialog.Filter = "PNG(*.PNG)|*.PNG|JPG(*.JPG)|*.JPG|BMP(*.BMP)|*.BMP|TIF(*.TIF)|*.TIF"
            FileDialog.DefaultExt = ".PNG"
            FileDialog.InitialDirectory = AppDataPath + "存图\"
            If FileDialog.ShowDialog = DialogResult.OK And FileDialog.FileName <> "" Then
                ' The writer is chosen by the upper-cased extension, so "a.png" and "a.PNG" both
                ' go to WritePngFile; any other extension writes nothing.
                Select Case Path.GetExtension(FileDialog.FileName).ToUpperInvariant()
                    Case ".PNG"
                        ImageViewer1.Image.WritePngFile(FileDialog.FileName)
                    Case ".JPG"
                        ImageViewer1.Image.WriteJpegFile(FileDialog.FileName)
                    Case ".BMP"
                        ImageViewer1.Image.WriteBmpFile(FileDialog.FileName)
                    Case ".TIF"
                        ImageViewer1.Image.WriteTiffFile(FileDialog.FileName)
                End Select
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
        ' Dispose sits after a Try that catches every exception, so the dialog is released on
        ' every path.
        FileDialog.Dispose()
    End Sub

    Private Sub 图片选择_Click(sender As Object, e As EventArgs) Handles 图片选择.Click
        Dim FileDialog = New System.Windows.Forms.OpenFileDialog()
        Try
            FileDialog.Filter = "(*.PNG,*.JPG,*.BMP,*.WMP,*.TIF)|*.PNG;*.JPG;*.BMP;*.WMP;*.TIF"
            FileDialog.InitialDirectory = AppDataPath + "存图\"
            If FileDialog.ShowDialog = DialogResult.OK Then
                ' ImageUpdate is cleared before the file is read and set back to True when the
                ' dialog is cancelled; DrawRedStr then draws over the loaded image.
                ImageUpdate = False
                ImageViewer1.Image.ReadFile(FileDialog.FileName)
                DrawRedStr(ImageViewer1.Image)
            Else
                ImageUpdate = True
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
        FileDialog.Dispose()
    End Sub
    Private Sub 清屏_Click(sender As Object, e As EventArgs) Handles 清屏.Click
        Clr()
    End Sub

    Private Sub ErCheckBox_Click(sender As Object, e As EventArgs) Handles ErCheckBox.Click
        ErEN = ErCheckBox.Checked
    End Sub
    Private Sub MorphologyCheckBox_Click(sender As Object, e As EventArgs) Handles MorphologyCheckBox.Click
        MorphologyEN = MorphologyCheckBox.Checked
    End Sub


    Public Sub Clr()
        ' Does nothing while CCD_Busy or ClrEN is True; ClrEN is set before redrawing, so a
        ' repeated call in between is ignored.
        If CCD_Busy = False And ClrEN = False Then
            ClrEN = True
            DrawRedStr(ImageViewer1.Image)
        End If
    End Sub

    ''' <summary>
    ''' 更新模板
    ''' </summary>
    ''' <param name="Num">模板编号</param>
    ''' <param name="TempleteObj">模板信息</param>
    ''' <param name="Image">原图</param>
    ''' <param name="ErEN">是否进行二值化</param>
    Public Sub UpdateTemplete(Num As UInt16, TempleteObj As Object, Optional Image As NationalInstruments.Vision.VisionImage = Nothing, Optional ErEN As Boolean = False)
        ' True_ is the Select Case test value below, so the first Case whose TypeOf check is True
        ' runs, and it is also compared with ErEN.
        Dim True_ = True
        Dim NI_Pattern0 As NI_Pattern
        Dim NI_Geometric0 As NI_Geometric
        Dim NI_Feature0 As NI_Feature
        Dim NI_EdgeTool0 As NI_EdgeTool
        Dim NI_ExtractContour0 As NI_ExtractContour
        Dim NI_ShapeFind0 As NI_ShapeFind
        Dim NI_FindCircularEdge0 As NI_FindCircularEdge

        Dim ImageBackup As New VisionImage
        Dim Temp(,) As Byte

        Dim PixValue As NationalInstruments.Vision.PixelValue2D
        Try
            If Image IsNot Nothing Then
                ReDim Temp(Image.Height - 1, Image.Width - 1)
                PixValue = Image.ImageToArray()
                ' Temp holds the U8 pixels indexed (row, column), which is why the loops read
                ' Temp(y, x).
                Temp = PixValue.U8
                If True_ = ErEN Then
                    ' An Er.Value of 10 or less is passed to AutoThreshold as the class count for
                    ' entropy thresholding, and the upper limit of the first returned range
                    ' becomes the cutoff; larger values serve directly as a fixed gray-level
                    ' cutoff in the Else branch.
                    If Er.Value <= 10 Then
                        Dim LowResult = Algorithms.AutoThreshold(Image, ImageBackup, Er.Value, ThresholdMethod.Entropy)
                        For x As Integer = 0 To Image.Width - 1
                            For y As Integer = 0 To Image.Height - 1
                                ' Pixels at or above the cutoff are divided by Intensify and
                                ' pixels below are multiplied; with Intensify 2, 200 becomes 100,
                                ' 40 becomes 80, and 2 becomes 0 because 2*2 is at most 5. A
                                ' quotient of 250 or more, or a product over 255, gives 255, and
                                ' an Intensify of 0 or less makes this a plain 255/0 split.
                                If Temp(y, x) >= LowResult(0).Range.Maximum Then
                                    If Intensify.Value > 0 Then
                                        If ((Temp(y, x) / Intensify.Value) >= 250) Then
                                            Temp(y, x) = 255
                                        Else
                                            ' Division gives a fractional result that is rounded
                                            ' when stored back into the Byte, e.g. 201 / 2 = 100.5
                                            ' becomes 100 under VB's round-half-to-even.
                                            Temp(y, x) = (Temp(y, x) / Intensify.Value)
                                        End If
                                    Else
                                        Temp(y, x) = 255
                                    End If
                                Else
                                    If Intensify.Value > 0 Then
                                        If (Temp(y, x) * Intensify.Value <= 5) Then
                                            Temp(y, x) = 0
                                        Else
                                            Temp(y, x) = Math.Min(255, Temp(y, x) * Intensify.Value)
                                        End If
                                    Else
                                        Temp(y, x) = 0
                                    End If
                                End If
                            Next
                        Next
                        LowResult = Nothing
                    Else
                        For x As Integer = 0 To Image.Width - 1
                            For y As Integer = 0 To Image.Height - 1
                                ' Same mapping as the branch above, with Er.Value itself as the
                                ' cutoff.
                                If Temp(y, x) >= Er.Value Then
                                    If Intensify.Value > 0 Then
                                        If ((Temp(y, x) / Intensify.Value) >= 250) Then
                                            Temp(y, x) = 255
                                        Else
                                            Temp(y, x) = (Temp(y, x) / Intensify.Value)
                                        End If
                                    Else
                                        Temp(y, x) = 255
                                    End If
                                Else
                                    If Intensify.Value > 0 Then
                                        If (Temp(y, x) * Intensify.Value <= 5) Then
                                            Temp(y, x) = 0
                                        Else
                                            Temp(y, x) = Math.Min(255, Temp(y, x) * Intensify.Value)
                                        End If
                                    Else
                                        Temp(y, x) = 0
                                    End If
                                End If
                            Next
                        Next
                    End If
                    ' The edited array is written into ImageBackup, replacing the AutoThreshold
                    ' output placed there; the source Image keeps its pixels.
                    PixValue = New PixelValue2D(Temp)
                    ImageBackup.ArrayToImage(PixValue)
                Else
                    ' Without binarization the template is learned from an unchanged copy of the
                    ' source.
                    Algorithms.Copy(Image, ImageBackup)
                End If

            End If
            Select Case True_

                Case TypeOf TempleteObj Is NI_Pattern
                    Dim NI_PatternO As New PointContour
                    ' Learning covers the full 0 to 360 degree rotation range; X_Offset and
                    ' Y_Offset go in as advanced setup values next to a zero-valued option.
                    Dim Option3 As New RotationAngleRange With {.Lower = 0, .Upper = 360}
                    NI_Pattern0 = TempleteObj
                    Dim Option2 As New System.Collections.ObjectModel.Collection(Of PMLearnAdvancedSetupDataOption) From {
                New PMLearnAdvancedSetupDataOption(CType(104, LearnSetupOption), 0),
                New PMLearnAdvancedSetupDataOption(CType(102, LearnSetupOption), NI_Pattern0.X_Offset),
                New PMLearnAdvancedSetupDataOption(CType(103, LearnSetupOption), NI_Pattern0.Y_Offset)
            }
                    ' The template is learned into ImageBackup, then read back by
                    ' GetPatternMatchTemplateInfo to set Level and LevelLimit, which must happen
                    ' before the SetINI below so the saved string contains them.
                    Algorithms.LearnPattern2(ImageBackup, Nothing, NI_Pattern0.Algorithm, Option3, Option2)
                    Dim tem As PatternMatchTemplateInfo = Algorithms.GetPatternMatchTemplateInfo(ImageBackup, Nothing, NI_Pattern0.Algorithm)
                    NI_Pattern0.Level = tem.PyramidMatchInfo.OptimalPyramidLevel
                    NI_Pattern0.LevelLimit = tem.PyramidMatchInfo.MaxPyramidLevel
                    ' Settings go to 存储程序.ini in the folder named by DT(Product1.Addr).S, section
                    ' camera & CameraNum, key Num.
                    SetINI(camera & CameraNum, CStr(Num), NI_GetStr(NI_Pattern0), AppDataPath + "存储程序信息\" + CStr(DT(Product1.Addr).S) + "\存储程序.ini")
                    ' WriteVisionFile keeps the vision information with the image, so the learned
                    ' template is saved in the file; with camera "CCD", CameraNum 1 and Num 3 the
                    ' name is CCD1_3-A.png.
                    ImageBackup.WriteVisionFile(AppDataPath + "存储程序信息\" + CStr(DT(Product1.Addr).S) + "\模板库\" + camera + CameraNum.ToString + "_" + Num.ToString + "-A.png")
                    tem = Nothing
                    Option3 = Nothing
                    Option2 = Nothing
                    ' Marks slot Num as having a saved template image.
                    FillImageTemplate(Num) = True
                Case TypeOf TempleteObj Is NI_Geometric
                    Dim CurveOptions0 As New CurveOptions
                    NI_Geometric0 = TempleteObj
                    With CurveOptions0
                        .ExtractionMode = ExtractionMode.NormalImage
                        .FilterSize = EdgeFilterSize.Normal
                        .MaximumEndPointGap = 10
                        .Threshold = NI_Geometric0.Threshold
                        .MinimumLength = NI_Geometric0.MinLength
                        .RowStepSize = NI_Geometric0.Size
                        .ColumnStepSize = NI_Geometric0.Size
                    End With
                    ' Edge-based learning uses the object's Threshold and MinLength, with Size as
                    ' both row and column step; unlike the pattern case, no INI entry is written
                    ' here, only the template image.
                    Algorithms.LearnGeometricPatternEdgeBased(ImageBackup, New PointContour(NI_Geometric0.X_Offset, NI_Geometric0.Y_Offset), 0, CurveOptions0)
                    ImageBackup.WriteVisionFile(AppDataPath + "存储程序信息\" + CStr(DT(Product1.Addr).S) + "\模板库\" + camera + CameraNum.ToString + "_" + Num.ToString + "-A.png")
                    CurveOptions0 = Nothing
                    FillImageTemplate(Num) = True
                Case TypeOf TempleteObj Is NI_Feature
                    Dim CurveOptions0 As New CurveOptions
                    NI_Feature0 = TempleteObj
                    With CurveOptions0
                        .ExtractionMode = ExtractionMode.NormalImage
                        .FilterSize = EdgeFilterSize.Normal
                        .MaximumEndPointGap = 10
                        .Threshold = NI_Feature0.Threshold
                        .MinimumLength = NI_Feature0.MinLength
                        .RowStepSize = NI_Feature0.Size
                        .ColumnStepSize = NI_Feature0.Size
                    End With
                    ' Feature-based learning takes the same curve settings as the edge-based case
                    ' but no angle argument.
                    Algorithms.LearnGeometricPatternFeatureBased(ImageBackup, New PointContour(NI_Feature0.X_Offset, NI_Feature0.Y_Offset), CurveOptions0)
                    ImageBackup.WriteVisionFile(AppDataPath + "存储程序信息\" + CStr(DT(Product1.Addr).S) + "\模板库\" + camera + CameraNum.ToString + "_" + Num.ToString + "-A.png")
                    CurveOptions0 = Nothing
                    FillImageTemplate(Num) = True
                Case TypeOf TempleteObj Is NI_EdgeTool
                    NI_EdgeTool0 = TempleteObj
                    ' For these tool types nothing is learned from the image; only the settings
                    ' string is saved under key Num.
                    SetINI(camera & CameraNum, CStr(Num), NI_GetStr(NI_EdgeTool0), AppDataPath + "存储程序信息\" + CStr(DT(Product1.Addr).S) + "\存储程序.ini")
                Case TypeOf TempleteObj Is NI_ExtractContour
                    NI_ExtractContour0 = TempleteObj
                    SetINI(camera & CameraNum, CStr(Num), NI_GetStr(NI_ExtractContour0), AppDataPath + "存储程序信息\" + CStr(DT(Product1.Addr).S) + "\存储程序.ini")
                Case TypeOf TempleteObj Is NI_ShapeFind
                    NI_ShapeFind0 = TempleteObj
                    SetINI(camera & CameraNum, CStr(Num), NI_GetStr(NI_ShapeFind0), AppDataPath + "存储程序信息\" + CStr(DT(Product1.Addr).S) + "\存储程序.ini")
                Case TypeOf TempleteObj Is NI_FindCircularEdge
                    NI_FindCircularEdge0 = TempleteObj
                    SetINI(camera & CameraNum, CStr(Num), NI_GetStr(NI_FindCircularEdge0), AppDataPath + "存储程序信息\" + CStr(DT(Product1.Addr).S) + "\存储程序.ini")

            End Select

        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            ' Runs on every path, including after a caught exception, so the working image is
            ' always released.
            ImageBackup.Dispose()
        End Try
    End Sub

    Private Sub SaveAsComplete(OldNo As Integer, NewNo As Integer, OldProductID As String, NewProductID As String, Name As String, LoadTime As String, SaveTime As String)
        ' The target program's template folder is removed first so the copy leaves no earlier
        ' templates behind; if the source has no folder, the target ends up with none.
        If Directory.Exists(AppDataPath + "存储程序信息\" + NewNo.ToString + "\模板库") Then
            DeleteDir(AppDataPath + "存储程序信息\" + NewNo.ToString + "\模板库")
        End If
        If Directory.Exists(AppDataPath + "存储程序信息\" + OldNo.ToString + "\模板库") Then
            CopyDir(AppDataPath + "存储程序信息\" + OldNo.ToString + "\模板库", AppDataPath + "存储程序信息\" + NewNo.ToString + "\模板库")
        End If
    End Sub
    Private Sub LoadComplete(No As Integer, ProductID As String, Name As String, LoadTime As String, SaveTime As String)
        ' Checked runs after a load, as it does after the editor closes.
        Checked()
    End Sub
End Class
