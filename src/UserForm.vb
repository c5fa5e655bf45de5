' Shows the user records, adds new ones and deletes them, but only while the PLC is running. Any
' change to the bound list or the password control is written straight back to the database
' through the table adapter, so no separate save step is needed. Deleting a row marks it deleted,
' the binding source reports this as a list change, and that change triggers the database update.
Imports KT_Viewer

Public Class UserForm

    Public Shared User As Module1._User = _User.管理员
    Private Sub UserForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Me.DesignMode = False Then
            ' Closing here, before the fills, means the database is not read when PLC.PLCRun is
            ' false.
            If PLC.PLCRun = False Then
                Me.Close()
                Exit Sub
            End If
            password.UserNum = User
            LonginTableAdapter.Fill(JT_dbDataSet.longin)
            UserTableAdapter.Fill(JT_dbDataSet.User)
        End If
    End Sub

    Private Sub 新增_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 新增.Click
        Dim addForm As New NewUserForm
        新增.Enabled = False
        If addForm.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            UserTableAdapter.Fill(JT_dbDataSet.User)
        End If
        新增.Enabled = True
        addForm.Dispose()
    End Sub

    Private Sub 删除_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 删除.Click
        删除.Enabled = False
        Select Case SysLanguage
            Case Language.LanguageEnum.英文
                ' Position is -1 when the binding source holds no rows, so this check stops
                ' Rows(-1) from throwing.
                If Me.UserBindingSource.Position < 0 Then
                    MsgBox("There is no data.", , "Tip")
                    删除.Enabled = True
                    Exit Sub
                End If
                If MsgBox("Whether delete the current user? ", vbOKCancel, "Tip") = vbOK Then
                    ' The log text is built before Delete because a deleted row's Item(1) can no
                    ' longer be read.
                    AddLog(LoginName & "ÓÃ»§Éè¶¨_É¾³ý£º" & JT_dbDataSet.User.Rows(Me.UserBindingSource.Position).Item(1), Log_db.LogType.Program0)
                    JT_dbDataSet.User.Rows(Me.UserBindingSource.Position).Delete()
                End If
            Case Else
                If Me.UserBindingSource.Position < 0 Then
                    MsgBox("Ã»ÓÐËøÖ¶Êý¾Ý", , "ÌáÊ¾")
                    删除.Enabled = True
                    Exit Sub
                End If
                If MsgBox("Êé¹æÄ£¿éÊÇ·ñÒªÉ¾³ýµ±Ç°ÓÃ»§£¿", vbOKCancel, "ÌáÊ¾") = vbOK Then
                    AddLog(LoginName & "ÓÃ»§Éè¶¨_É¾³ý£º" & JT_dbDataSet.User.Rows(Me.UserBindingSource.Position).Item(1), Log_db.LogType.Program0)
                    JT_dbDataSet.User.Rows(Me.UserBindingSource.Position).Delete()
                End If
        End Select
        删除.Enabled = True

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub UserBindingSource_ListChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ListChangedEventArgs) Handles UserBindingSource.ListChanged
        ' EndEdit commits any pending edit so that Update sends every added, changed and deleted
        ' row to the database.
        UserBindingSource.EndEdit()
        UserTableAdapter.Update(JT_dbDataSet.User)
    End Sub

    Private Sub password_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles password.TextChanged
        ' Password edits are saved the same way as list changes.
        UserBindingSource.EndEdit()
        UserTableAdapter.Update(JT_dbDataSet.User)
    End Sub
End Class
