''' <summary>
''' Collects a new user's name, card number, password and permission, checks them, and then adds a
''' row to the User table and saves it. Load fills the User and longin tables, and OK_Click relies
''' on that filled User table to choose a free ID. Load closes the form at once when PLCRun is
''' False. OK sets DialogResult.OK and closes only after the update call. Cancel closes with
''' DialogResult.Cancel.
''' </summary>
Public Class NewUserForm
    Private Const Cause As String = "Notice"
    Private Const 注意 As String = "注意"

    Private Sub NewUserForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If DesignMode Then Exit Sub
        If PLCRun = False Then Me.Close() : Exit Sub
        Me.UserTableAdapter.Fill(Me.JT_dbDataSet.User)
        Me.LonginTableAdapter.Fill(Me.JT_dbDataSet.longin)
    End Sub

    Private Sub OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK.Click

        Dim udid As Integer
        ' The checks run in a fixed order. The first one that fails shows a message in the current
        ' system language and leaves the form open with no data changed.
        If 用户.Text = "" Then
            Select Case Language.SysLanguage
                Case Language.LanguageEnum.英文
                    MsgBox("Please Input User Name", , Cause)
                Case Else
                    MsgBox("请添加新用户名", , 注意)
            End Select
            Exit Sub
        End If

        If 卡号.Text = "" Then
            Select Case Language.SysLanguage
                Case Language.LanguageEnum.英文
                    MsgBox("Please scan the card or enter the card number", , Cause)
                Case Else
                    MsgBox("请刷卡或者输入卡号", , 注意)
            End Select
            Exit Sub
        End If


        If 输入密码.Text = "" Then
            Select Case Language.SysLanguage
                Case Language.LanguageEnum.英文
                    MsgBox("Please Input New Password", , Cause)
                Case Else
                    MsgBox("请输入密码", , 注意)
            End Select
            Exit Sub
        End If
        If 输入密码.Text <> 再次输入.Text Then
            Select Case Language.SysLanguage
                Case Language.LanguageEnum.英文
                    MsgBox("Password confim", , Cause)
                Case Else
                    MsgBox("输入密码与确认密码不匹配", , 注意)
            End Select

            Exit Sub
        End If




        ' A non-empty result from either lookup rejects the entry, so each name and each card
        ' number can belong to only one user.
        If PLC.FindUserCardID(用户.Text) <> "" Then
            Select Case Language.SysLanguage
                Case Language.LanguageEnum.英文
                    MsgBox("User name " + 用户.Text + " is already exist", , Cause)
                Case Else
                    MsgBox("用户名 " + 用户.Text + " 已经存在", , 注意)
            End Select
            Exit Sub
        End If

        If PLC.FindCardIDUser(卡号.Text) <> "" Then
            Select Case Language.SysLanguage
                Case Language.LanguageEnum.英文
                    MsgBox("User name " + 卡号.Text + " is already exist", , Cause)
                Case Else
                    MsgBox("用户名 " + 卡号.Text + " 已经存在", , 注意)
            End Select
            Exit Sub
        End If
        ' udid starts at 0 and walks the rows in their stored order, rising while each ID equals
        ' the candidate. For example, IDs 0, 1, 3 give 2; IDs 0, 1, 2 give 3; an empty table gives
        ' 0.
        For i = 0 To Me.JT_dbDataSet.User.Rows.Count - 1 Step 1
            If Me.JT_dbDataSet.User.Rows(i)("ID") = udid Then
                udid += 1
            Else
                Exit For
            End If
        Next
        ' The values fill the columns by position: ID, name, password, permission value, card.
        Me.JT_dbDataSet.User.Rows.Add(udid, 用户.Text, 输入密码.Text, 权限.SelectedValue, 卡号.Text)
        PLC.AddLog(PLC.LoginName + " 添加用户 " + 用户.Text + " 卡号 " + 卡号.Text + " 类型 " + 权限.Text, Log_db.LogType.Program0)
        ' EndEdit commits pending binding edits so that Update writes the added row to the
        ' database.
        Me.UserBindingSource.EndEdit()
        Me.UserTableAdapter.Update(Me.JT_dbDataSet.User)

        Me.DialogResult = DialogResult.OK

        Me.Close()
    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click

        Me.DialogResult = DialogResult.Cancel
        Me.Close()

    End Sub


End Class
