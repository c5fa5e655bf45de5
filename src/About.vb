' About dialog that on load shows the application version, appends the version of a library
' assembly found beside the executable, and swaps the picture for English; clicking the link
' launches a web address.
Imports System.IO
Imports System.Reflection
Public Class About
    Inherits PLCForm
    Private Sub LinkLabel1_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Try
            VisitLink()
        Catch ex As Exception
            MessageBox.Show("操作失敗")
        End Try
    End Sub
    Public Sub VisitLink()
        LinkLabel1.LinkVisited = True
        ' Any exception thrown here reaches the click handler's catch, which reports it in a
        ' message box.
        System.Diagnostics.Process.Start("www.vallarel.cn", "exZs0f0r")
    End Sub
    Private Sub About_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ApplicationBuild.Text = MainForm.VersionStr()
        Dim strpath As String = Application.StartupPath + "\ALSARIX.NI.PLC.dll"
        ' The DLL is tried first and the EXE only when the DLL is absent; if neither exists, the
        ' label keeps its original text.
        If File.Exists(strpath) Then
            Dim v As Version = Assembly.LoadFrom(strpath).GetName().Version
            PlcLibBuild.Text += v.ToString()
        Else
            strpath = Application.StartupPath + "\ALSARIX.NI.PLC.exe"
            If File.Exists(strpath) Then
                Dim v As Version = Assembly.LoadFrom(strpath).GetName().Version
                PlcLibBuild.Text += v.ToString()
            End If
        End If
        If Language.SysLanguage = Language.LanguageEnum.英文 Then
            PictureBox1.Image = My.Resources.景泰1
        End If
    End Sub
End Class
