' Lets a user at Programmer permission or higher right-click the numeric control to edit the
' remark and explanation stored in PLC.IO_db for the control's Type and Addr. A modal
' RemarksEditForm is pre-filled from the database and titled by data type. Only when the dialog
' returns OK are the edits saved through RemarksUpdate and OnUpdateRemarks raised.
Imports CustomControl

Partial Public Class PLCNumInput1
    Inherits NumericUpDown

    Private Sub PLCNumInput1_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseDown
        ' The check compares PermissionEnum values as numbers, so any level ranked at or above
        ' Programmer passes. Lower users get no editor on any button.
        If PLC.User >= PLC.PermissionEnum.Programmer Then
            If e.Button = MouseButtons.Right Then
                Dim myedit As New RemarksEditForm
                ' The form is filled before the Select, so it holds the current text even for a
                ' Type no case handles. Such a Type never shows the dialog and simply disposes the
                ' form.
                myedit.Remarks = PLC.IO_db.Remarks(Type, Addr)
                myedit.Explain = PLC.IO_db.Explain(Type, Addr)

                Select Case Type
                    Case Data_Type.WX
                        ' "D3" pads an integer address to at least three digits: 5 becomes "005",
                        ' and 1234 stays "1234" rather than being cut.
                        myedit.Text = "编辑辅助继电器 " + Format(Addr, "D3")
                        ' In a one-line If, both statements after Then belong to the condition.
                        ' OnUpdateRemarks therefore fires only after RemarksUpdate, and only on
                        ' OK.
                        If myedit.ShowDialog = Windows.Forms.DialogResult.OK Then RemarksUpdate(myedit.Remarks, myedit.Explain) : OnUpdateRemarks(Me)
                    Case Data_Type.WY
                        myedit.Text = "编辑输出继电器 " + Format(Addr, "D3")
                        If myedit.ShowDialog = Windows.Forms.DialogResult.OK Then RemarksUpdate(myedit.Remarks, myedit.Explain) : OnUpdateRemarks(Me)
                    Case Data_Type.WR
                        myedit.Text = "编辑内部继电器 " + Format(Addr, "D3")
                        If myedit.ShowDialog = Windows.Forms.DialogResult.OK Then RemarksUpdate(myedit.Remarks, myedit.Explain) : OnUpdateRemarks(Me)
                    Case Data_Type.WHR
                        myedit.Text = "编辑保持继电器 " + Format(Addr, "D3")
                        If myedit.ShowDialog = Windows.Forms.DialogResult.OK Then RemarksUpdate(myedit.Remarks, myedit.Explain) : OnUpdateRemarks(Me)
                    Case Data_Type.WS
                        myedit.Text = "编辑步进继电器 " + Format(Addr, "D3")
                        If myedit.ShowDialog = Windows.Forms.DialogResult.OK Then RemarksUpdate(myedit.Remarks, myedit.Explain) : OnUpdateRemarks(Me)
                    Case Data_Type.T_SV
                        myedit.Text = "编辑定时器预设 " + Format(Addr, "D3")
                        If myedit.ShowDialog = Windows.Forms.DialogResult.OK Then RemarksUpdate(myedit.Remarks, myedit.Explain) : OnUpdateRemarks(Me)
                    Case Data_Type.T_EV
                        myedit.Text = "编辑定时器数据 " + Format(Addr, "D3")
                        If myedit.ShowDialog = Windows.Forms.DialogResult.OK Then RemarksUpdate(myedit.Remarks, myedit.Explain) : OnUpdateRemarks(Me)
                    Case Data_Type.C_SV
                        myedit.Text = "编辑计数器预设 " + Format(Addr, "D3")
                        If myedit.ShowDialog = Windows.Forms.DialogResult.OK Then RemarksUpdate(myedit.Remarks, myedit.Explain) : OnUpdateRemarks(Me)
                    Case Data_Type.C_EV
                        myedit.Text = "编辑计数器数据 " + Format(Addr, "D3")
                        If myedit.ShowDialog = Windows.Forms.DialogResult.OK Then RemarksUpdate(myedit.Remarks, myedit.Explain) : OnUpdateRemarks(Me)
                    Case Data_Type.DT
                        ' DT addresses are padded to four digits instead, so 12 shows as "0012".
                        myedit.Text = "编辑数据寄存器 " + Format(Addr, "D4")
                        If myedit.ShowDialog = Windows.Forms.DialogResult.OK Then RemarksUpdate(myedit.Remarks, myedit.Explain) : OnUpdateRemarks(Me)
                    Case Data_Type.WL
                        myedit.Text = "编辑连接继电器 " + Format(Addr, "D3")
                        If myedit.ShowDialog = Windows.Forms.DialogResult.OK Then RemarksUpdate(myedit.Remarks, myedit.Explain) : OnUpdateRemarks(Me)
                    Case Data_Type.LW
                        myedit.Text = "编辑链接寄存器 " + Format(Addr, "D3")
                        If myedit.ShowDialog = Windows.Forms.DialogResult.OK Then RemarksUpdate(myedit.Remarks, myedit.Explain) : OnUpdateRemarks(Me)
                End Select

                ' A form shown with ShowDialog is not disposed when it closes, so it is released
                ' here after its values have been read.
                myedit.Dispose()

            End If
        End If
    End Sub

End Class
