''' <summary>
''' Shows and edits four PLC values for one chosen ST-03D station, and keeps that station's live
''' readings on screen. On load the form closes itself unless the PLC is running and at least one
''' station exists. Otherwise it fills the station list and selects the first station. Each
''' selection points the inputs at that station's addresses, and a timer then refreshes the run
''' time, description, units and weight.
''' </summary>
Public Class ST03DForm
    ''' <summary>
    ''' Base PLC address of the first station; each station takes a block of four consecutive
    ''' addresses from here.
    ''' </summary>
    Public Show_Addr As Integer = 550
    Public User As Module1._User = Module1._User.调机员

    Private Sub ST03DForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        If Not Me.DesignMode Then
            If PLC.PLCRun = False Then
                Me.Close()
                Exit Sub
            End If
            If ST03D.Count = 0 Then
                Me.Close()
                Exit Sub
            End If

            PlcNumInput1.UserNum = User
            PlcNumInput2.UserNum = User
            PlcNumInput3.UserNum = User
            PlcNumInput4.UserNum = User
            If ST03D.Count = 1 Then 站号.Enabled = False '只有一个分站就不能选择
            站号.Items.Clear()
            For i = 1 To ST03D.Count
                站号.Items.Add(i)
            Next
            站号.SelectedIndex = 0
            Timer1.Start()
        End If
    End Sub

    Private Sub 站号_SelectedIndexChanged(sender As Object, e As EventArgs) Handles 站号.SelectedIndexChanged
        ' Index times four picks the station's block; for example, station 2 has index 1, so its
        ' inputs use addresses 554 to 557.
        PlcNumInput1.Addr = Show_Addr + 站号.SelectedIndex * 4 + 0
        PlcNumInput2.Addr = Show_Addr + 站号.SelectedIndex * 4 + 1
        PlcNumInput3.Addr = Show_Addr + 站号.SelectedIndex * 4 + 2
        PlcNumInput4.Addr = Show_Addr + 站号.SelectedIndex * 4 + 3

        PlcNumInput1.DecimalPlaces = PLC.ST03D(站号.SelectedIndex).DecimalPlaces
        PlcNumInput2.DecimalPlaces = PLC.ST03D(站号.SelectedIndex).DecimalPlaces
        PlcNumInput3.DecimalPlaces = PLC.ST03D(站号.SelectedIndex).DecimalPlaces
        Me.Text = "ST-03D设置界面  站号:" & 站号.SelectedIndex + 1
    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        Try
            ' Stopping the timer during the update keeps ticks from piling up while an error box
            ' is open; Finally restarts it, even after an error.
            Timer1.Stop()

            Select Case Language.SysLanguage
                Case Language.LanguageEnum.英文
                    Label2.Text = "Run Time: " & CStr(PLC.ST03D(站号.SelectedIndex).RunTime) & " Ms"
                    Label3.Text = "Description: " & PLC.ST03D(站号.SelectedIndex).Remarks
                Case Else
                    Label2.Text = "运行时间: " & CStr(PLC.ST03D(站号.SelectedIndex).RunTime) & " Ms"
                    Label3.Text = "描述: " & PLC.ST03D(站号.SelectedIndex).Remarks
            End Select
            Label30.Text = PLC.ST03D(站号.SelectedIndex).unit
            Label22.Text = PLC.ST03D(站号.SelectedIndex).unit
            Label24.Text = PLC.ST03D(站号.SelectedIndex).unit
            Label25.Text = PLC.ST03D(站号.SelectedIndex).unit
            PV.Text = Module1.Format(PLC.ST03D(站号.SelectedIndex).Weight, PLC.ST03D(站号.SelectedIndex).DecimalPlaces)
        Catch ex As Exception
            MsgBox(ex.ToString, , "错误")
        Finally
            Timer1.Start()
        End Try
    End Sub
End Class
