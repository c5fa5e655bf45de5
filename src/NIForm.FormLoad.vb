' Prepares the camera program page when it loads, closing it at once if the PLC is not running;
' otherwise it registers the page with the PLC, sets a language-dependent title, clears the
' viewer's regions and overlays, scales the N20 to N23 limits to the sensor size and starts the
' timer.
Imports KT_Viewer
Imports NationalInstruments.Vision
Imports NationalInstruments.Vision.WindowsForms
Imports NationalInstruments.Vision.Acquisition.Imaqdx
Imports TrajectoryAlgorithms
Imports Kintai.Repository
Imports Kintai.Core

Partial Public Class NIForm
    Inherits PLCForm

    Private Sub NIForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' Returning right after Close skips the rest of the setup, so the timer never starts
            ' on a closing form.
            If PLC.PLCRun = False Then
                Me.Close()
                Return
            End If
            PLC.SetManualNum(Me, NiCamera.ProgramNum)

            Select Case Language.SysLanguage
                Case Language.LanguageEnum.英文
                    Me.Text = "Camera" + CStr(Me.NiCamera.CameraNum) + " Program " + CStr(Me.Num) + " Page"
                Case Else
                    Me.Text = "色选相机" + CStr(Me.NiCamera.CameraNum) + "程序" + CStr(Me.Num) + "页面"
            End Select
            AxCWIMAQViewer1.Roi.Clear()
            AxCWIMAQViewer1.Image.Overlays.Default.Clear()

            ' A sensor 1280 pixels wide gives N20 a range from -2560 to 2560.
            N20.Maximum = NiCamera.CCD_Width * 2
            N20.Minimum = -NiCamera.CCD_Width * 2
            N21.Maximum = NiCamera.CCD_Height * 2
            N21.Minimum = -NiCamera.CCD_Height * 2
            ' N22 and N23 get only a new maximum here, so their minimum stays as it was.
            N22.Maximum = NiCamera.CCD_Width * 2
            N23.Maximum = NiCamera.CCD_Height * 2
            Lod = True
            Checked()
            ' Any other language leaves the tool label text unchanged.
            Select Case Language.SysLanguage
                Case Language.LanguageEnum.中文
                    ToolLabel.Text = "当前操作工具  " & AxCWIMAQViewer1.ActiveTool.ToString
                Case Language.LanguageEnum.英文
                    ToolLabel.Text = "The current operating tool " & AxCWIMAQViewer1.ActiveTool.ToString
            End Select

            ' The timer starts last, so it runs only after every earlier step has succeeded.
            Timer1.Start()
        Catch ex As Exception
            ' ex.ToString includes the stack trace, and the form closes after the message is
            ' dismissed.
            Select Case Language.SysLanguage
                Case Language.LanguageEnum.英文
                    MsgBox(ex.ToString, vbOKOnly, "wrong")
                Case Else
                    MsgBox(ex.ToString, vbOKOnly, "错误")
            End Select
            Me.Close()
        End Try
    End Sub

End Class
