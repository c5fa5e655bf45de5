''' <summary>
''' Shows and edits values for one 站号 and 编号 pair held in PLC.ST06D. Load closes the form when the
''' PLC is not running or there are no entries, then fills 站号 with 1 to Count and selects the first.
''' Each selection change re-points the four PlcNumInput controls at that pair's PLC addresses.
''' Timer1 keeps refreshing the labels, and MyButton1 writes a bit after the user confirms.
''' </summary>
Public Class ST06DForm

    Public Show_Addr As Integer = 550
    Public User As _User = _User.调机员
    Private Sub ST06DForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Me.DesignMode Then Exit Sub
        ' Closing here ends Load before the controls are set up or Timer1 is started.
        If PLC.PLCRun = False Then
            Me.Close()
            Exit Sub
        End If
        If ST06D.Count = 0 Then
            Me.Close()
            Exit Sub
        End If


        PlcNumInput1.UserNum = Me.User
        PlcNumInput2.UserNum = Me.User
        PlcNumInput3.UserNum = Me.User
        PlcNumInput4.UserNum = Me.User

        MyButton1.UserNum = Me.User

        ' With one entry the list is disabled but still filled, so index 0 stays valid for the
        ' handlers below.
        If ST06D.Count = 1 Then
            站号.Enabled = False
        End If

        站号.Items.Clear()

        For i As Integer = 1 To ST06D.Count
            站号.Items.Add(i)
        Next

        站号.SelectedIndex = 0
        ' Started only after 站号 has a selection, so the first tick reads valid indices.
        Timer1.Start()
    End Sub
    Private Sub 站号_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 站号.SelectedIndexChanged
        ' Setting SelectedIndex to a value it already has raises no event, so the handler is
        ' called directly to still recompute addresses for the new 站号.
        If 编号.SelectedIndex = 0 Then
            编号1_SelectedIndexChanged(编号, EventArgs.Empty)
        Else
            编号.SelectedIndex = 0
        End If
    End Sub
    Private Sub 编号1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 编号.SelectedIndexChanged
        ' Each 站号 takes a 24-address block and each 编号 four addresses within it; for 站号 index 1
        ' and 编号 index 2 the inputs get 550+8+24 = 582 up to 585.
        PlcNumInput1.Addr = Show_Addr + 编号.SelectedIndex * 4 + 站号.SelectedIndex * 24
        PlcNumInput2.Addr = Show_Addr + 编号.SelectedIndex * 4 + 站号.SelectedIndex * 24 + 1
        PlcNumInput3.Addr = Show_Addr + 编号.SelectedIndex * 4 + 站号.SelectedIndex * 24 + 2
        PlcNumInput4.Addr = Show_Addr + 编号.SelectedIndex * 4 + 站号.SelectedIndex * 24 + 3

        PlcNumInput1.DecimalPlaces = PLC.ST06D(站号.SelectedIndex).DecimalPlaces(编号.SelectedIndex)
        PlcNumInput2.DecimalPlaces = PLC.ST06D(站号.SelectedIndex).DecimalPlaces(编号.SelectedIndex)
        PlcNumInput3.DecimalPlaces = PLC.ST06D(站号.SelectedIndex).DecimalPlaces(编号.SelectedIndex)

        Me.Text = "模拟量数据 站号:" & (站号.SelectedIndex + 1) & " 编号:" & (编号.SelectedIndex + 1)
    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        Try
            ' Stopping the timer first stops new ticks from piling up while an error box is open;
            ' Finally restarts it on both paths.
            Timer1.Stop()
            Select Case SysLanguage
                Case LanguageEnum.英文
                    Label2.Text = "ST04Run:" & PLC.ST06D(站号.SelectedIndex).RunTime & "H"
                Case Else
                    Label2.Text = "ST04运行:" & PLC.ST06D(站号.SelectedIndex).RunTime & "H"
            End Select
            Label3.Text = PLC.ST06D(站号.SelectedIndex).Remarks(编号.SelectedIndex)
            Label30.Text = PLC.ST06D(站号.SelectedIndex).unit(编号.SelectedIndex)
            Label22.Text = PLC.ST06D(站号.SelectedIndex).unit(编号.SelectedIndex)
            Label24.Text = PLC.ST06D(站号.SelectedIndex).unit(编号.SelectedIndex)
            Label25.Text = PLC.ST06D(站号.SelectedIndex).unit(编号.SelectedIndex)
            ' Weight is formatted with the same DecimalPlaces value given to the inputs.
            PV.Text = Format(PLC.ST06D(站号.SelectedIndex).Weight(编号.SelectedIndex), PLC.ST06D(站号.SelectedIndex).DecimalPlaces(编号.SelectedIndex))
        Catch ex As Exception
            Select Case SysLanguage
                Case LanguageEnum.英文
                    MsgBox(ex.ToString, , "错误")
                Case Else
                    MsgBox(ex.ToString, , "错误")
            End Select
        Finally
            Timer1.Start()
        End Try
    End Sub

    Private Sub MyButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyButton1.Click
        Select Case SysLanguage
            Case LanguageEnum.英文
                If MsgBox("Are you sure you want to clear the historical minimum", MsgBoxStyle.OkCancel, "Message") = MsgBoxResult.Ok Then
                    ' The bit number is 11 plus the 编号 index, so 编号 index 0 targets bit 11; a
                    ' False result shows the failure box.
                    If PLC.ST06D(站号.SelectedIndex).WriteBit(站号.SelectedIndex, 11 + 编号.SelectedIndex, ST06D.EnType.valid, 100) = False Then
                        MsgBox("Operation failed ", , "error")
                    End If
                End If

            Case Else
                If MsgBox("确认清除历史最小值吗？", MsgBoxStyle.OkCancel, "提示") = MsgBoxResult.Ok Then
                    If PLC.ST06D(站号.SelectedIndex).WriteBit(站号.SelectedIndex, 11 + 编号.SelectedIndex, ST06D.EnType.valid, 100) = False Then
                        MsgBox("清除动作执行失败了 ", , "错误")
                    End If
                End If
        End Select

    End Sub
End Class
