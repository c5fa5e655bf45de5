Imports System.IO
Imports Microsoft.Win32

Public Class LoginForm
    ''' <summary>
    ''' Shared across all LoginForm instances and copied into 用户管理.UserNum on each load, so whatever
    ''' value it holds when the form opens decides that control's setting.
    ''' </summary>
    Public Shared User As _User = _User.管理员

    Private Sub LoginForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        If Me.DesignMode Then Exit Sub
        '判断是否登录打开
        If PLC.PLCRun = False Then
            Me.Close()
            Exit Sub
        End If
        Me.用户管理.UserNum = User
        '防止数据库损坏
        Try
            Me.UserTableAdapter.Fill(Me.Db_jtDataSet.User)
        Catch ex As Exception
            File.Copy(PLC.BackDir & "JT_db.mdb", PLC.AppDataPath & "JT_db.mdb", True)
            Me.UserTableAdapter.Fill(Me.Db_jtDataSet.User)
        End Try
        Me.LonginTableAdapter.Fill(Me.Db_jtDataSet.longin)

        Me.PasswordTextBox.Text = ""
        ' Called last so the list is built from the freshly filled User table.
        FillUsers()
    End Sub

    ''' <summary>
    ''' Lists the stored users, then the two built-in accounts, and selects the first.
    ''' </summary>
    Private Sub FillUsers()
        Me.UserComboBox.Items.Clear()
        If Me.Db_jtDataSet.User.Rows.Count > 0 Then
            For i As Integer = 0 To Me.Db_jtDataSet.User.Rows.Count - 1
                ' Stored users are added first and in row order, so combo index i equals User row
                ' i; OK_Click's Case Else depends on this to find the password row.
                Me.UserComboBox.Items.Add(Me.Db_jtDataSet.User.Rows(i).Item("loginName"))
            Next
        End If
        ' The two built-in accounts are always appended after the stored users, so the list never
        ' has fewer than two items.
        Select Case Language.SysLanguage
            Case Language.LanguageEnum.英文
                Me.UserComboBox.Items.Add("Manufacture")
                Me.UserComboBox.Items.Add("Debugger")
            Case Else
                Me.UserComboBox.Items.Add("厂商")
                Me.UserComboBox.Items.Add("调机员")
        End Select

        ' Safe on an empty table because the built-in entries exist; setting the index also raises
        ' SelectedIndexChanged, which clears the password box.
        Me.UserComboBox.SelectedIndex = 0
    End Sub

    Private Sub OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK.Click
        Dim str As String
        Dim s As String = Me.UserComboBox.Text
        Select Case s
            Case "厂商", "厂家", "Vendor", "Manufacture"
                ' A missing registry value or key yields an empty string, and that empty result
                ' triggers the seeding below.
                str = CStr(Registry.GetValue(AppRegister, "厂家", ""))
                ' On first use the password is written to the registry, so later changes to the
                ' stored value take effect without code changes.
                If str = "" Then
                    str = "<DEFAULT_PASSWORD>"
                    Registry.SetValue(AppRegister, "厂家", str)
                End If
                If Me.PasswordTextBox.Text = str Then
                    PLC.SetUser(_User.管理员, UserChageMode.Man, "")
                    Me.Close()
                Else
                    Select Case Language.SysLanguage
                        Case Language.LanguageEnum.英文
                            MessageBox.Show("Wrong password.", "Warning")
                        Case Else
                            MessageBox.Show("输入密码不对", "警告")
                    End Select

                End If
            Case "调机员", "软件开发", "Program", "Debugger"
                '密码
                str = ReverseString(FormatInt(Now.Hour, 2)) & ReverseString(FormatInt(Now.Day, 2)) & ReverseString(FormatInt(Now.Month, 2)) & ReverseString(FormatInt((Now.Year Mod 100), 2))
                If Me.PasswordTextBox.Text = str Then
                    PLC.SetUser(_User.厂商, UserChageMode.Man, "")
                    Me.Close()
                Else
                    Select Case Language.SysLanguage
                        Case Language.LanguageEnum.英文
                            MessageBox.Show("Wrong password.", "Warning")
                        Case Else
                            MessageBox.Show("输入密码不对", "警告")
                    End Select
                End If
            Case "景泰", "维护", "服务", "Service"
                ' Same time-based formula as the Debugger case, but success sets _User.景泰 instead
                ' of _User.厂商.
                str = ReverseString(FormatInt(Now.Hour, 2)) & ReverseString(FormatInt(Now.Day, 2)) & ReverseString(FormatInt(Now.Month, 2)) & ReverseString(FormatInt((Now.Year Mod 100), 2))
                If Me.PasswordTextBox.Text = str Then
                    PLC.SetUser(_User.景泰, UserChageMode.Man, "")
                    Me.Close()
                Else
                    Select Case Language.SysLanguage
                        Case Language.LanguageEnum.英文
                            MessageBox.Show("Wrong password.", "Warning")
                        Case Else
                            MessageBox.Show("输入密码不对", "警告")
                    End Select
                End If
            ' An empty name falls into this case, so no password is checked and the guest level
            ' _User.来宾 is set.
            Case "", "来宾", "loginName", "Guest", "User"
                PLC.SetUser(_User.来宾, UserChageMode.Man, "")
                Me.Close()
            Case Else
                ' SelectedIndex is -1 when the typed text matches no list entry, which leads to
                ' the select-user message instead of a row lookup.
                If Me.UserComboBox.SelectedIndex >= 0 Then
                    If Me.PasswordTextBox.Text = Me.Db_jtDataSet.User.Rows(Me.UserComboBox.SelectedIndex).Item("loginPassword") Then
                        ' loginLeve 0, 1 and 2 map to increasing levels; any other value falls
                        ' back to _User.操作员.
                        Select Case Me.Db_jtDataSet.User.Rows(Me.UserComboBox.SelectedIndex).Item("loginLeve")
                            Case 0
                                PLC.SetUser(_User.操作员, UserChageMode.Man, Me.UserComboBox.Text)
                            Case 1
                                PLC.SetUser(_User.调机员, UserChageMode.Man, Me.UserComboBox.Text)
                            Case 2
                                PLC.SetUser(_User.管理员, UserChageMode.Man, Me.UserComboBox.Text)
                            Case Else
                                PLC.SetUser(_User.操作员, UserChageMode.Man, Me.UserComboBox.Text)
                        End Select
                        Me.Close()
                    Else
                        Select Case Language.SysLanguage
                            Case Language.LanguageEnum.英文
                                MessageBox.Show("Wrong password.", "Warning")
                            Case Else
                                MessageBox.Show("输入密码不对", "警告")
                        End Select

                    End If
                Else
                    Select Case Language.SysLanguage
                        Case Language.LanguageEnum.英文
                            MessageBox.Show("请选择用户." & vbCrLf & "Please select user.", "Warning")

                        Case Else
                            MessageBox.Show("请选择用户.", "警告")
                    End Select
                End If
        End Select
    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub userComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UserComboBox.SelectedIndexChanged
        ' Clearing on every selection change stops a password typed for one user from being
        ' submitted for another.
        Me.PasswordTextBox.Text = ""
        Me.PasswordTextBox.Focus()
    End Sub


    Private Sub PasswordTextBox_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PasswordTextBox.Click
        ' NumKeyPad is a shared dialog, so its caption, range and password mode are set before
        ' each use and reset afterwards so later callers do not inherit password mode.
        PLC.NumKeyPad.Float_Num = 0
        Select Case Language.SysLanguage
            Case Language.LanguageEnum.英文
                PLC.NumKeyPad.Text = "PassWord"
            Case Else
                PLC.NumKeyPad.Text = "密码"
        End Select
        PLC.NumKeyPad.MAX = 99999999.0
        PLC.NumKeyPad.MIN = 0.0
        PLC.NumKeyPad.Password = True
        If PLC.NumKeyPad.ShowDialog() = DialogResult.OK Then
            ' The text box changes only when the keypad returns OK; cancelling keeps the previous
            ' entry.
            Me.PasswordTextBox.Text = PLC.NumKeyPad.StrOutput
        End If
        PLC.NumKeyPad.Text = ""
        PLC.NumKeyPad.Password = False
    End Sub

    Private Sub 用户管理_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles 用户管理.Click
        Dim fm As New UserForm
        ' The button stays disabled while UserForm is open and is re-enabled afterwards whatever
        ' the dialog result.
        Me.用户管理.EEnabled = False
        PLC.AddLog(PLC.LoginName & "操作用户管理", Log_db.LogType.Program0)
        If fm.ShowDialog = DialogResult.OK Then
            ' Users are reloaded only on OK, so the combo list and row indices match the edited
            ' table again.
            Me.UserTableAdapter.Fill(Me.Db_jtDataSet.User)
            FillUsers()
        End If
        Me.用户管理.EEnabled = True
        fm.Dispose()
    End Sub

    Private Sub LoginForm_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' All data components are disposed when the form closes, so the form cannot be shown again
        ' after closing.
        Me.Db_jtDataSet.Dispose()     'dataset  实现了idisposable
        Me.LonginBindingSource.Dispose() 'bindingsource实现了idisposable
        Me.LonginTableAdapter.Dispose()
        Me.UserTableAdapter.Dispose()
    End Sub

End Class
