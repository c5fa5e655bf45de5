' Handles creating a new template on request and keeps the form's controls in step with camera and
' PLC state on a repeating timer. The Lod flag decides whether a change of position in the
' moulding-board binding re-runs Checked, and template creation turns it off while it works.
Imports NationalInstruments.Vision.Acquisition
Imports KT_Viewer
Imports Kintai
Imports Kintai.Result

Partial Public Class NIForm
    Inherits PLCForm

    Private Sub MouldingBoardBindingSource_PositionChanged(sender As Object, e As EventArgs)
        ' Checked runs here only while Lod is True, so position changes raised during template
        ' creation are ignored.
        If Lod Then Checked()
    End Sub


    Private Sub 新建模板_Click(sender As Object, e As EventArgs) Handles 新建模板.Click
        '新建一个定位对象
        Select Case Language.SysLanguage
            Case Language.LanguageEnum.英文 '英文
                If MessageBox.Show(SRM.NewModelCurrentStation, SRM.Tips, MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                    ' Lod is cleared before GetTemplete so binding moves it causes do not trigger
                    ' Checked; Checked then runs once before Lod is restored.
                    Lod = False
                    Call GetTemplete()
                    Checked()
                    Lod = True
                End If
            Case Else '中文
                If MessageBox.Show(SRM.NewModelCurrentStation, SRM.Tips, MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                    Lod = False
                    Call GetTemplete()
                    Checked()
                    Lod = True
                End If
        End Select
    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        ' Stopping at the start and restarting at the end counts the next interval from when this
        ' refresh finishes.
        Timer1.Stop()
        Select Case Mode.SelectedIndex

            Case 1, 2, 3
                新建模板.EEnabled = TabControl1.SelectedIndex = 0 And AxCWIMAQViewer1.Roi.Count > 0
            Case Else
                新建模板.EEnabled = False
        End Select

        触发.Enabled = PLC.Manual(NiCamera.ProgramNum)
        ' The trigger button and both viewers are usable only while the PLC reports manual mode
        ' for this camera's program.
        AxCWIMAQViewer1.Enabled = PLC.Manual(NiCamera.ProgramNum)
        AxCWIMAQViewer2.Enabled = PLC.Manual(NiCamera.ProgramNum)
        二值化.Checked = NiCamera.ErEN
        规整图像.Checked = NiCamera.MorphologyEN
        Timer1.Start()
    End Sub

End Class
