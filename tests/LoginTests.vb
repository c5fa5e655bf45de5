Imports System.Data
Imports System.Reflection
Imports Microsoft.Win32

''' <summary>
''' Answers the dialogs the code opens while Act runs, from a timer that ticks in their message loops:
''' a message box is noted and answered OK; any other dialog goes to OnForm (what it throws is noted, and the dialog closed).
''' </summary>
Public Module Dialogs
    ''' <summary>
    ''' Act runs on this thread. The WinForms timer ticks inside the message loop of any modal
    ''' dialog Act opens, so dialogs are handled while Act is blocked. Seen makes sure each form is
    ''' handled only once, even though the timer keeps ticking.
    ''' </summary>
    Public Function Run(Act As Action, Optional OnForm As Action(Of Form) = Nothing) As List(Of String)
        Dim Said As New List(Of String), Seen As New HashSet(Of Form)
        Using t As New Timer With {.Interval = 30}
            AddHandler t.Tick, Sub()
                                   ' ToList takes a snapshot, so the forms closed or opened below
                                   ' do not disturb the enumeration.
                                   For Each f In Application.OpenForms.Cast(Of Form).Where(Function(o) o.Modal AndAlso Seen.Add(o)).ToList
                                       If f.GetType.Name = "MessageBoxForm" Then
                                           ' The box's text is read through reflection from its
                                           ' private msgbox_text field. Setting DialogResult then
                                           ' closes the modal box.
                                           Said.Add(CStr(f.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
                                           f.DialogResult = DialogResult.OK
                                       Else
                                           ' OnForm is queued on the dialog's thread, so it runs
                                           ' after this tick handler returns rather than inside
                                           ' it.
                                           f.BeginInvoke(Sub()
                                                             Try
                                                                 OnForm(f)
                                                             Catch ex As Exception
                                                                 ' If no OnForm was given, invoking Nothing throws.
                                                                 ' That message is noted in the same way and the
                                                                 ' dialog is closed.
                                                                 Said.Add(ex.Message)
                                                                 f.Close()
                                                             End Try
                                                         End Sub)
                                       End If
                                   Next
                               End Sub
            t.Start()
            Act()
        End Using
        ' The texts are returned in the order the dialogs were seen. An empty list means nothing
        ' was shown.
        Return Said
    End Function
End Module

''' <summary>Logging in and managing users through LoginForm, UserForm and NewUserForm, as the program opens them.</summary>
Public Class LoginTests
    Public Sub New()
        Program.Start()
        ' Each test starts as 操作员 with login name "op", which is the state the refusal test
        ' expects to remain.
        PLC.SetUser(_User.操作员, UserChageMode.Man, "op")
    End Sub

    ''' <summary>Opens LoginForm, picks (or types) the user, enters the password and presses OK; gives the messages shown.</summary>
    Private Shared Function LogIn(Name As String, Password As String) As List(Of String)
        Using f As New LoginForm
            f.Show()
            ' A name that is not in the list gives index -1, and the name is then typed into the
            ' box; the guest case types an empty name.
            Dim i = f.UserComboBox.Items.IndexOf(Name)
            f.UserComboBox.SelectedIndex = i
            If i < 0 Then f.UserComboBox.Text = Name
            f.PasswordTextBox.Text = Password
            Try
                ' OK is pressed inside Dialogs.Run so that any message box is answered and its
                ' text returned.
                Return Dialogs.Run(AddressOf f.OK.PerformClick)
            Finally
                f.Close() ' a PLCForm leaves the scan only when closed
            End Try
        End Using
    End Function

    Private Shared Sub Store(Name As String, Password As String, Level As Integer)
        Dim Ds As New JT_dbDataSet, Ta As New JT_dbDataSetTableAdapters.UserTableAdapter
        Ta.Fill(Ds.User)
        ' The new ID is the largest existing ID plus 1, or 100 when the table is empty. The card
        ' number is "card-" followed by the name, which the taken-card case in the add-user test
        ' relies on.
        Ds.User.Rows.Add(Ds.User.Rows.Cast(Of DataRow).Select(Function(r) CInt(r("ID"))).DefaultIfEmpty(99).Max + 1, Name, Password, Level, "card-" & Name)
        Ta.Update(Ds.User)
    End Sub

    Private Shared Function OpenUserForm(Name As String) As UserForm
        Dim u As New UserForm
        u.Show()
        ' Find gives the row index whose loginName equals Name, and moving the binding there makes
        ' the form edit that user.
        u.UserBindingSource.Position = u.UserBindingSource.Find("loginName", Name)
        Return u
    End Function

    Private Shared Function ClockPassword() As String
        ' Hour, day, month and two-digit year are each formatted as two digits, reversed and
        ' joined. For example, hour 9 becomes "90" and day 25 becomes "52".
        Return String.Concat({Now.Hour, Now.Day, Now.Month, Now.Year Mod 100}.Select(Function(n) StrReverse(n.ToString("00"))))
    End Function

    <Fact>
    Public Sub VendorLogsInWithTheStoredOrTheDefaultPassword()
        ' With an empty 厂家 value the vendor login takes the default password. With 2468 stored, it
        ' takes that instead.
        Registry.SetValue(PLC.AppRegister, "厂家", "")
        Assert.Empty(LogIn("厂商", "<DEFAULT_PASSWORD>"))
        Assert.Equal(_User.管理员, PLC.User)
        PLC.SetUser(_User.操作员, UserChageMode.Man, "op")
        Registry.SetValue(PLC.AppRegister, "厂家", "2468")
        Assert.Empty(LogIn("厂商", "2468"))
        Assert.Equal(_User.管理员, PLC.User)
    End Sub

    <Fact>
    Public Sub DebuggerAndServiceLogInWithTheClockPassword()
        Assert.Empty(LogIn("调机员", ClockPassword))
        Assert.Equal(_User.厂商, PLC.User)
        Assert.Empty(LogIn("Service", ClockPassword))
        Assert.Equal(_User.景泰, PLC.User)
    End Sub

    <Fact>
    Public Sub GuestLogsInWithoutAPassword()
        Assert.Empty(LogIn("", ""))
        Assert.Equal(_User.来宾, PLC.User)
    End Sub

    <Fact>
    Public Sub StoredUsersLogInAtTheirLevel()
        ' The stored level number Lv indexes this array, so 0, 1 and 2 log in as 操作员, 调机员 and 管理员.
        Dim Levels = {_User.操作员, _User.调机员, _User.管理员}
        For Lv = 0 To 2
            Store("level" & Lv, "5" & Lv, Lv)
            Assert.Empty(LogIn("level" & Lv, "5" & Lv))
            Assert.Equal(Levels(Lv), PLC.User)
            Assert.Equal("level" & Lv, PLC.LoginName)
        Next
    End Sub

    <Fact>
    Public Sub AWrongPasswordOrNoUserIsRefusedAndTheLevelStays()
        Store("refused", "1234", 2)
        For Each Name In {"厂商", "调机员", "Service", "refused"}
            Assert.Equal({"输入密码不对"}, LogIn(Name, "9"))
            Assert.Equal(_User.操作员, PLC.User)
        Next
        Assert.Equal({"请选择用户."}, LogIn("nobody", "9"))
        Assert.Equal("op", PLC.LoginName)
    End Sub

    <Fact>
    Public Sub AUserAddedThroughUserManagementLogsIn()
        Dim Said As List(Of String), SameScreen As _User
        Using Login As New LoginForm
            Login.Show()
            ' 用户管理 opens UserForm modally. OnForm presses 新增, which opens NewUserForm; that dialog
            ' comes back through the first branch, and then Button1 is pressed on UserForm.
            Dialogs.Run(AddressOf Login.用户管理.PerformClick,
                        Sub(f)
                            If TypeOf f Is NewUserForm Then
                                Dim n = DirectCast(f, NewUserForm)
                                n.用户.Text = "added" : n.卡号.Text = "C-added" : n.输入密码.Text = "77" : n.再次输入.Text = "77" : n.权限.SelectedValue = 1
                                n.OK.PerformClick()
                            Else
                                DirectCast(f, UserForm).新增.PerformClick()
                                DirectCast(f, UserForm).Button1.PerformClick()
                            End If
                        End Sub)
            ' The list follows the change, so the user logs in on the same screen too.
            Login.UserComboBox.SelectedIndex = Login.UserComboBox.Items.IndexOf("added")
            Login.PasswordTextBox.Text = "77"
            Said = Dialogs.Run(AddressOf Login.OK.PerformClick)
            SameScreen = PLC.User
            Login.Close()
        End Using
        Assert.Equal("C-added", PLC.FindUserCardID("added"))
        Assert.Empty(Said)
        Assert.Equal(_User.调机员, SameScreen)
        Assert.Empty(LogIn("added", "77"))
        Assert.Equal(_User.调机员, PLC.User)
    End Sub

    <Fact>
    Public Sub AddingAUserRefusesMissingFieldsAMismatchedPasswordAndATakenNameOrCard()
        Store("taken", "1", 0)
        Dim f As New NewUserForm
        Try
            f.Show()
            ' Each case holds the name, card, password and confirmation texts together with the
            ' one message expected. A taken name and a taken card both report the entered text in
            ' the same 已经存在 message.
            For Each c In {({"", "C9", "1", "1"}, "请添加新用户名"), ({"u9", "", "1", "1"}, "请刷卡或者输入卡号"), ({"u9", "C9", "", ""}, "请输入密码"),
                           ({"u9", "C9", "1", "2"}, "输入密码与确认密码不匹配"), ({"taken", "C9", "1", "1"}, "用户名 taken 已经存在"), ({"u9", "card-taken", "1", "1"}, "用户名 card-taken 已经存在")}
                f.用户.Text = c.Item1(0) : f.卡号.Text = c.Item1(1) : f.输入密码.Text = c.Item1(2) : f.再次输入.Text = c.Item1(3)
                Assert.Equal({c.Item2}, Dialogs.Run(AddressOf f.OK.PerformClick))
            Next
        Finally
            f.Close() ' a PLCForm leaves the scan only when closed
        End Try
        ' No case saved u9, and card-taken still belongs to its first owner.
        Assert.Equal("", PLC.FindUserCardID("u9"))
        Assert.Equal("taken", PLC.FindCardIDUser("card-taken"))
    End Sub

    <Fact>
    Public Sub UserManagementChangesAPassword()
        Store("changer", "11", 0)
        ' Disposing the form after Button1 does not undo the change: afterwards only the new
        ' password logs in.
        Using u = OpenUserForm("changer")
            u.password.Text = "22"
            u.Button1.PerformClick()
        End Using
        Assert.Equal({"输入密码不对"}, LogIn("changer", "11"))
        Assert.Empty(LogIn("changer", "22"))
    End Sub

    <Fact>
    Public Sub UserManagementDeletesAUser()
        Store("leaver", "1", 0)
        Dim u = OpenUserForm("leaver")
        Try
            ' Deleting shows exactly one message box, which Dialogs.Run answers OK. The user's
            ' card lookup is empty afterwards.
            Assert.Single(Dialogs.Run(AddressOf u.删除.PerformClick))
        Finally
            u.Close()
        End Try
        Assert.Equal("", PLC.FindUserCardID("leaver"))
    End Sub
End Class
