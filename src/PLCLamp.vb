' A RadioButton that works as a lamp for one PLC bit: it shows the bit's state, lets the operator
' flip it, and stores remarks for it. Each call to Read looks up the bit chosen by Type and Addr
' in the shared PLC stores, applies Reverse, and sets Checked and Enabled. A left click flips the
' raw bit in those same stores and logs the change. A right press by a user at level 3 or above
' opens RemarksEditForm, loaded from PLC.IO_db; on OK, RemarksUpdate saves the text for the
' current language and UpdateRemarks is raised. Because Checked only follows Read, a click shows
' up on the lamp only at the next Read.
Imports System.ComponentModel
Imports Kintai.Repositories
Imports FreeSql.Internal

''' <summary>
''' Inheriting RadioButton gives the round indicator. The constructor turns off AutoCheck, so
''' Checked changes only when Read sets it, never on a click.
''' </summary>
Public Class PLCLamp
    Inherits RadioButton
    ''' <summary>
    ''' Address as a Double. Bit types X, Y, R, HR, S and L key their remarks on two decimals of it;
    ''' DT, LW, T and C types key on its integer part.
    ''' </summary>
    Private Myaddr As Double
    ''' <summary>
    ''' Selects which store Read, the click handler and the remarks code use. The Axis_JOG types are
    ''' read only: the click handler, the right-press editor and RemarksUpdate have no case for
    ''' them.
    ''' </summary>
    Private MyType As Bit_Type
    ''' <summary>
    ''' Minimum user level. Read compares the global User against it with &gt;=, and the result
    ''' feeds into Enabled.
    ''' </summary>
    Private MyUser As _User
    ''' <summary>
    ''' When True, the displayed state is the bit XOR True. The click handler ignores it and flips
    ''' the raw bit.
    ''' </summary>
    Private MyReverse As Boolean
    ''' <summary>
    ''' External enable. It is ANDed into Enabled in Read and also checked directly in the click
    ''' handler.
    ''' </summary>
    Private MyEnabled As Boolean
    ''' <summary>
    ''' Manual-mode flag, exposed through the Manual property.
    ''' </summary>
    Dim man As Boolean
    ''' <summary>
    ''' Index into PLC.Manual, used by Read on every pass.
    ''' </summary>
    Private MyManualNum As Integer

    ''' <summary>
    ''' Raised with this lamp as sender after the remarks dialog is confirmed with OK, so listeners
    ''' can refresh their displayed remarks.
    ''' </summary>
    Event UpdateRemarks(sender As Object)

    ''' <summary>
    ''' Private wrapper so the event is raised from one place; MouseDown calls it after
    ''' RemarksUpdate.
    ''' </summary>
    Private Sub OnUpdateRemarks(sender As Object)
        RaiseEvent UpdateRemarks(sender)
    End Sub

    ''' <summary>
    ''' Defaults: type R, address 0, user level 厂商, externally enabled, not manual.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Myaddr = 0
        MyType = Bit_Type.R
        MyUser = _User.厂商
        MyReverse = False
        MyEnabled = True
        man = False
        MyManualNum = 0
        '去掉自动选中
        AutoCheck = False
        '避免anchor对定位的干扰
        Anchor = AnchorStyles.None
        '去除focus边框
        TabStop = False
    End Sub
    ''' <summary>
    ''' When True, Read enables the lamp only while PLC.Manual(ManualNum) is True. When False, that
    ''' term does not restrict Enabled.
    ''' </summary>
    <Category("PLC"), Browsable(True), Description("手动状态下运行")> Public Property Manual As Boolean
        Set(value As Boolean)
            man = value
        End Set
        Get
            Return man
        End Get
    End Property
    ''' <summary>
    ''' VB's Or does not short-circuit, so Read evaluates PLC.Manual(ManualNum) even when Manual is
    ''' False. This value is therefore used as an index on every Read, whatever Manual is set to.
    ''' </summary>
    <Category("PLC"), Browsable(True), Description("手动编号")> Public Property ManualNum As Integer
        Set(value As Integer)
            MyManualNum = value
        End Set
        Get
            Return MyManualNum
        End Get
    End Property

    ''' <summary>
    ''' Affects only what the lamp shows in Read. For example, with Reverse True and the bit False,
    ''' the lamp is checked.
    ''' </summary>
    <Category("PLC"), Browsable(True), Description("状态取反")>
    Public Property Reverse As Boolean
        Set(value As Boolean)
            MyReverse = value
        End Set
        Get
            Return MyReverse
        End Get
    End Property
    ''' <summary>
    ''' Addr is checked by BitAddrChecked against the type stored when Addr is set. Changing Type
    ''' later does not re-check an address that is already stored, so set Type before Addr.
    ''' </summary>
    <Category("PLC"), Browsable(True), Description("软元件类型")>
    Public Property Type As Bit_Type
        Set(value As Bit_Type)
            MyType = value
        End Set
        Get
            Return MyType
        End Get
    End Property

    ''' <summary>
    ''' Governs Enabled in Read only. The right-press editor uses the fixed level 3 instead of this
    ''' value.
    ''' </summary>
    <Category("PLC"), Browsable(True), Description("操作用户")>
    Public Property UserNum As _User
        Set(value As _User)
            MyUser = value
        End Set
        Get
            Return MyUser
        End Get
    End Property


    ''' <summary>
    ''' The setter passes the value through BitAddrChecked together with the current MyType and
    ''' stores the result. The getter returns the stored value unchanged. VB names are
    ''' case-insensitive, so every addr in this class is this property.
    ''' </summary>
    <Category("PLC"), Browsable(True), Description("地址")>
    Public Property Addr() As Double
        Set(value As Double)
            Myaddr = BitAddrChecked(value, MyType)
        End Set
        Get
            Return Myaddr
        End Get
    End Property

    ''' <summary>
    ''' Stored as-is. Read ANDs it into Enabled, and the click handler requires it to be True before
    ''' it toggles anything.
    ''' </summary>
    <Category("PLC"), Browsable(True), Description("外部控制")>
    Public Property EEnabled() As Boolean
        Set(value As Boolean)
            MyEnabled = value
        End Set
        Get
            Return MyEnabled
        End Get
    End Property


    ''' <summary>
    ''' Refreshes Enabled and Checked from the PLC stores. When PLCRun is False it does nothing, so
    ''' the lamp keeps its last Checked and Enabled values.
    ''' </summary>
    Sub Read()
        Dim val As Boolean
        ' Enabled is the AND of three terms. For example, with Manual True and PLC.Manual(2) False
        ' at ManualNum 2, the lamp is disabled whatever the user level. With Manual False, only
        ' MyEnabled and User >= MyUser decide.
        If PLCRun Then
            '控制是否可按
            Enabled = (PLC.Manual(MyManualNum) Or Not man) And MyEnabled And User >= MyUser
            ' A type with no case here leaves val False, so the lamp shows
            ' unchecked. Every case XORs the bit with Reverse: bit True with Reverse True
            ' shows unchecked.
            Select Case MyType
                ' X reads through the field Myaddr while the other cases read through the Addr
                ' property. Both give the same stored value.
                Case Bit_Type.X
                    If X(Myaddr) Xor MyReverse Then
                        val = True
                    Else
                        val = False
                    End If
                Case Bit_Type.Y
                    ' Each branch just computes the bit XOR MyReverse; the If/Else only copies
                    ' that Boolean into val.
                    If Y(addr) Xor MyReverse Then
                        val = True
                    Else
                        val = False
                    End If
                Case Bit_Type.R
                    If R(addr) Xor MyReverse Then
                        val = True
                    Else
                        val = False
                    End If
                Case Bit_Type.HR
                    If HR(addr) Xor MyReverse Then
                        val = True
                    Else
                        val = False
                    End If

                Case Bit_Type.S
                    If S(addr) Xor MyReverse Then
                        val = True
                    Else
                        val = False
                    End If

                Case Bit_Type.DT
                    If DT_B(addr) Xor MyReverse Then
                        val = True
                    Else
                        val = False
                    End If

                ' Timers and counters (T, CT) expose the state through the element's Out member.
                ' The TS, TS1, TE, CS and CE variants read separate Boolean stores instead.
                Case Bit_Type.T
                    If T(addr).Out Xor MyReverse Then
                        val = True
                    Else
                        val = False
                    End If
                Case Bit_Type.TS
                    If T_SV_Bit(addr) Xor MyReverse Then
                        val = True
                    Else
                        val = False
                    End If
                Case Bit_Type.TS1
                    If T_SV1_Bit(addr) Xor MyReverse Then
                        val = True
                    Else
                        val = False
                    End If
                Case Bit_Type.TE
                    If T_EV_Bit(addr) Xor MyReverse Then
                        val = True
                    Else
                        val = False
                    End If
                Case Bit_Type.CT
                    If C(addr).Out Xor MyReverse Then
                        val = True
                    Else
                        val = False
                    End If
                Case Bit_Type.CS
                    If C_SV_Bit(addr) Xor MyReverse Then
                        val = True
                    Else
                        val = False
                    End If
                Case Bit_Type.CE
                    If C_EV_Bit(addr) Xor MyReverse Then
                        val = True
                    Else
                        val = False
                    End If
                Case Bit_Type.L
                    If L(addr) Xor MyReverse Then
                        val = True
                    Else
                        val = False
                    End If
                Case Bit_Type.LW
                    If LW_B(addr) Xor MyReverse Then
                        val = True
                    Else
                        val = False
                    End If

                ' The jog types appear only here. Clicking them or pressing the right button on
                ' them changes nothing.
                Case Bit_Type.Axis_JOG_P
                    If JOG_P(Addr) Xor MyReverse Then
                        val = True
                    Else
                        val = False
                    End If
                Case Bit_Type.Axis_JOG_N
                    If JOG_N(Addr) Xor MyReverse Then
                        val = True
                    Else
                        val = False
                    End If

            End Select
            ' Checked is assigned only when it differs from val, so a Read that finds no change
            ' does not touch the control.
            If Checked Xor val Then Checked = val
        End If
    End Sub

    ''' <summary>
    ''' Handles MouseClick. User level and manual mode are enforced only through Enabled from
    ''' Read, because a disabled control receives no mouse clicks. Only the left button toggles;
    ''' the right click that opens the editor leaves the bit as it is.
    ''' </summary>
    Private Sub PLCLamp_Click(sender As Object, e As MouseEventArgs) Handles Me.MouseClick
        ' Enabled is only refreshed while PLCRun is True. This EEnabled check still blocks
        ' toggling when Read has not run.
        If EEnabled AndAlso e.Button = MouseButtons.Left Then
            Select Case MyType
                Case Bit_Type.X
                    ' The log text is built before the write, so Not X(addr) there is exactly the
                    ' value written next. Moving AddLog after the assignment would make the two
                    ' values in the message swap.
                    AddLog(LoginName & "点击PLC设备" & Name & "X " & Addr & "原状态" & X(addr).ToString & "新状态" & (Not X(addr)).ToString, ProgramNum)
                    X(addr) = Not X(addr)
                Case Bit_Type.Y
                    AddLog(LoginName & "点击PLC设备" & Name & "Y " & Addr & "原状态" & Y(addr).ToString & "新状态" & (Not Y(addr)).ToString, ProgramNum)
                    Y(addr) = Not Y(addr)
                Case Bit_Type.R
                    AddLog(LoginName & "点击PLC设备" & Name & "R " & Addr & "原状态" & R(addr).ToString & "新状态" & (Not R(addr)).ToString, ProgramNum)
                    R(addr) = Not R(addr)
                Case Bit_Type.HR
                    AddLog(LoginName & "点击PLC设备" & Name & "HR " & Addr & "原状态" & HR(addr).ToString & "新状态" & (Not HR(addr)).ToString, ProgramNum)
                    HR(addr) = Not HR(addr)
                Case Bit_Type.S
                    AddLog(LoginName & "点击PLC设备" & Name & "S " & Addr & "原状态" & S(addr).ToString & "新状态" & (Not S(addr)).ToString, ProgramNum)
                    S(addr) = Not S(addr)
                Case Bit_Type.L
                    AddLog(LoginName & "点击PLC设备" & Name & "L " & Addr & "原状态" & L(addr).ToString & "新状态" & (Not L(addr)).ToString, ProgramNum)
                    L(addr) = Not L(addr)
                Case Bit_Type.DT
                    AddLog(LoginName & "点击PLC设备" & Name & "DT_B " & Addr & "原状态" & DT_B(addr).ToString & "新状态" & (Not DT_B(addr)).ToString, ProgramNum)
                    DT_B(addr) = Not DT_B(addr)
                Case Bit_Type.LW
                    AddLog(LoginName & "点击PLC设备" & Name & "LW " & Addr & "原状态" & LW_B(addr).ToString & "新状态" & (Not LW_B(addr)).ToString, ProgramNum)
                    LW_B(addr) = Not LW_B(addr)
                ' Flips Out directly on the timer element; the TS, TS1 and TE cases below flip
                ' their own Boolean stores instead.
                Case Bit_Type.T
                    '触点
                    AddLog(LoginName & "点击PLC设备" & Name & "T " & Addr & "原状态" & T(addr).Out.ToString & "新状态" & (Not T(addr).Out).ToString, ProgramNum)
                    T(addr).Out = Not T(addr).Out
                Case Bit_Type.TS
                    '触点
                    AddLog(LoginName & "点击PLC设备" & Name & "T Coil " & Addr & "原状态" & T_SV_Bit(addr).ToString & "新状态" & (Not T_SV_Bit(addr)).ToString, ProgramNum)
                    T_SV_Bit(addr) = Not T_SV_Bit(addr)
                Case Bit_Type.TS1
                    '触点
                    AddLog(LoginName & "点击PLC设备" & Name & "T Coil " & Addr & "原状态" & T_SV1_Bit(addr).ToString & "新状态" & (Not T_SV1_Bit(addr)).ToString, ProgramNum)
                    T_SV1_Bit(addr) = Not T_SV1_Bit(addr)
                ' Like TS and TS1, the log label here is "T Coil". The stores differ, but log
                ' lines for these three types look alike apart from their values.
                Case Bit_Type.TE
                    '线圈
                    AddLog(LoginName & "点击PLC设备" & Name & "T Coil " & Addr & "原状态" & T_EV_Bit(addr).ToString & "新状态" & (Not T_EV_Bit(addr)).ToString, ProgramNum)
                    T_EV_Bit(addr) = Not T_EV_Bit(addr)
                Case Bit_Type.CT
                    '触点
                    AddLog(LoginName & "点击PLC设备" & Name & "C " & Addr & "原状态" & C(addr).Out.ToString & "新状态" & (Not C(addr).Out).ToString, ProgramNum)
                    C(addr).Out = Not C(addr).Out
                Case Bit_Type.CS
                    '线圈
                    AddLog(LoginName & "点击PLC设备" & Name & "C Coil " & Addr & "原状态" & C_SV_Bit(addr).ToString & "新状态" & (Not C_SV_Bit(addr)).ToString, ProgramNum)
                    C_SV_Bit(addr) = Not C_SV_Bit(addr)
                Case Bit_Type.CE
                    AddLog(LoginName & "点击PLC设备" & Name & "C Coil " & Addr & "原状态" & C_EV_Bit(addr).ToString & "新状态" & (Not C_EV_Bit(addr)).ToString, ProgramNum)
                    C_EV_Bit(addr) = Not C_EV_Bit(addr)
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Opens the remarks editor on a right press. This uses MouseDown rather than MouseClick, so
    ''' the left-button toggle and the editor never share a handler.
    ''' </summary>
    Private Sub PLCLamp_MouseDown(sender As Object, e As MouseEventArgs) Handles Me.MouseDown
        ' A fixed user-level threshold of 3, separate from UserNum. The handler receives mouse
        ' events only while the lamp is enabled, so Read's Enabled also applies here.
        If User >= 3 Then
            If e.Button = MouseButtons.Right Then
                Select Case MyType
                    Case Bit_Type.X
                        ' The form is loaded with the remarks and explanation that PLC.IO_db
                        ' returns for this type and address before it is shown.
                        Dim ree = New RemarksEditForm()
                        ree.Remarks = PLC.IO_db.Remarks(Type, Addr)
                        ree.Explain = PLC.IO_db.Explain(Type, Addr)
                        ree.Text = MyType.ToString & Module1.Format(Addr, 2) & ":  备注说明编辑"
                        ' RemarksUpdate catches and shows its own exceptions, so OnUpdateRemarks
                        ' runs after every OK, even when the save raised an error.
                        If ree.ShowDialog = DialogResult.OK Then
                            RemarksUpdate(ree.Remarks, ree.Explain)
                            '事件
                            OnUpdateRemarks(Me)
                        End If
                        ' A form shown with ShowDialog is hidden, not disposed, when it closes, so
                        ' it is disposed explicitly here after its values have been read.
                        ree.Dispose()
                    Case Bit_Type.Y
                        Dim ree = New RemarksEditForm()
                        ree.Remarks = PLC.IO_db.Remarks(Type, Addr)
                        ree.Explain = PLC.IO_db.Explain(Type, Addr)
                        ree.Text = MyType.ToString & Module1.Format(Addr, 2) & ":  备注说明编辑"
                        If ree.ShowDialog = DialogResult.OK Then
                            RemarksUpdate(ree.Remarks, ree.Explain)
                            '事件
                            OnUpdateRemarks(Me)
                        End If
                        ree.Dispose()
                    Case Bit_Type.R
                        Dim ree = New RemarksEditForm()
                        ree.Remarks = PLC.IO_db.Remarks(Type, Addr)
                        ree.Explain = PLC.IO_db.Explain(Type, Addr)
                        ree.Text = MyType.ToString & Module1.Format(Addr, 2) & ":  备注说明编辑"
                        If ree.ShowDialog = DialogResult.OK Then
                            RemarksUpdate(ree.Remarks, ree.Explain)
                            '事件
                            OnUpdateRemarks(Me)
                        End If
                        ree.Dispose()
                    Case Bit_Type.HR
                        Dim ree = New RemarksEditForm()
                        ree.Remarks = PLC.IO_db.Remarks(Type, Addr)
                        ree.Explain = PLC.IO_db.Explain(Type, Addr)
                        ree.Text = MyType.ToString & Module1.Format(Addr, 2) & ":  备注说明编辑"
                        If ree.ShowDialog = DialogResult.OK Then
                            RemarksUpdate(ree.Remarks, ree.Explain)
                            '事件
                            OnUpdateRemarks(Me)
                        End If
                        ree.Dispose()
                    Case Bit_Type.S
                        Dim ree = New RemarksEditForm()
                        ree.Remarks = PLC.IO_db.Remarks(Type, Addr)
                        ree.Explain = PLC.IO_db.Explain(Type, Addr)
                        ree.Text = MyType.ToString & Module1.Format(Addr, 2) & ":  备注说明编辑"
                        If ree.ShowDialog = DialogResult.OK Then
                            RemarksUpdate(ree.Remarks, ree.Explain)
                            '事件
                            OnUpdateRemarks(Me)
                        End If
                        ree.Dispose()
                    Case Bit_Type.L
                        Dim ree = New RemarksEditForm()
                        ree.Remarks = PLC.IO_db.Remarks(Type, Addr)
                        ree.Explain = PLC.IO_db.Explain(Type, Addr)
                        ree.Text = MyType.ToString & Module1.Format(Addr, 2) & ":  备注说明编辑"
                        If ree.ShowDialog = DialogResult.OK Then
                            RemarksUpdate(ree.Remarks, ree.Explain)
                            '事件
                            OnUpdateRemarks(Me)
                        End If
                        ree.Dispose()
                    Case Bit_Type.DT
                        Dim ree = New RemarksEditForm()
                        ree.Remarks = PLC.IO_db.Remarks(Type, Addr)
                        ree.Explain = PLC.IO_db.Explain(Type, Addr)
                        ree.Text = MyType.ToString & Module1.Format(Addr, 2) & ":  备注说明编辑"
                        If ree.ShowDialog = DialogResult.OK Then
                            RemarksUpdate(ree.Remarks, ree.Explain)
                            '事件
                            OnUpdateRemarks(Me)
                        End If
                        ree.Dispose()
                    Case Bit_Type.LW
                        Dim ree = New RemarksEditForm()
                        ree.Remarks = PLC.IO_db.Remarks(Type, Addr)
                        ree.Explain = PLC.IO_db.Explain(Type, Addr)
                        ree.Text = MyType.ToString & Module1.Format(Addr, 2) & ":  备注说明编辑"
                        If ree.ShowDialog = DialogResult.OK Then
                            RemarksUpdate(ree.Remarks, ree.Explain)
                            '事件
                            OnUpdateRemarks(Me)
                        End If
                        ree.Dispose()
                    ' All four timer types share one editor case, and the title always shows T,
                    ' because RemarksUpdate stores their remarks under the single type T.
                    Case Bit_Type.T, Bit_Type.TS, Bit_Type.TS1, Bit_Type.TE
                        '触点
                        Dim ree = New RemarksEditForm()
                        ree.Remarks = PLC.IO_db.Remarks(Type, Addr)
                        ree.Explain = PLC.IO_db.Explain(Type, Addr)
                        ' Module1.Format(Addr, 2) builds the address part of the title; its output
                        ' format is defined by that module.
                        ree.Text = Bit_Type.T.ToString & Module1.Format(Addr, 2) & ":  备注说明编辑"
                        If ree.ShowDialog = DialogResult.OK Then
                            RemarksUpdate(ree.Remarks, ree.Explain)
                            '事件
                            OnUpdateRemarks(Me)
                        End If
                        ree.Dispose()
                    Case Bit_Type.CT, Bit_Type.CS, Bit_Type.CE
                        '触点
                        Dim ree = New RemarksEditForm()
                        ree.Remarks = PLC.IO_db.Remarks(Type, Addr)
                        ree.Explain = PLC.IO_db.Explain(Type, Addr)
                        ree.Text = Bit_Type.CT.ToString & Module1.Format(Addr, 2) & ":  备注说明编辑"
                        If ree.ShowDialog = DialogResult.OK Then
                            RemarksUpdate(ree.Remarks, ree.Explain)
                            '事件
                            OnUpdateRemarks(Me)
                        End If
                        ree.Dispose()
                    ' The Axis_JOG types have no remarks editor, so a right press on them does
                    ' nothing.
                    Case Else

                End Select
            End If
        End If
    End Sub

    '更新到IO_db数据库
    Friend Sub RemarksUpdate(Remarks As String, Explain As String)
        ' Writes only the current language's remark and explanation for this lamp's key. An
        ' existing row keeps the other language's text; a new row gets empty strings for it. Any
        ' failure, including the AggregateException from Result or Wait, is shown in a message box
        ' and goes no further.
        Try
            Select Case MyType
                Case Bit_Type.X
                    ' Bit types key on two decimals, so a stored address like 10.149999 matches a
                    ' row with Addr 10.15.
                    Dim keyAddr = Math.Round(Addr, 2)
                    ' Fetches up to 50 rows with exactly this address and type, then takes the
                    ' first. Every matching row has the same Addr, so OrderBy does not pick a
                    ' particular one. Result blocks the UI thread until the query finishes.
                    Dim q As List(Of Io_row) = PLC.IO_db._repository.GetListAsync(Of Io_row)(Function(s) s.Addr = keyAddr AndAlso s.Type = Bit_Type.X.ToString, 0, 50).Result.Item1.OrderBy(Function(s) s.Addr).ToList
                    ' Only 英文 writes the _EN columns. Every other language value falls through to
                    ' Case Else and writes the _CN columns.
                    Select Case SysLanguage
                        Case LanguageEnum.英文
                            If q.Count > 0 Then
                                q(0).R_EN = Remarks
                                q(0).E_EN = Explain
                                ' Wait makes the update finish before the handler returns and the
                                ' UpdateRemarks event is raised.
                                PLC.IO_db._repository.UpdateAsync(q(0)).Wait()
                            Else
                                ' In every branch the arguments after the type follow the order
                                ' Chinese remark, English remark, Chinese explanation, English
                                ' explanation. Here the text goes in the English slots, and the
                                ' Chinese ones are left empty.
                                PLC.IO_db.Add(keyAddr, Bit_Type.X.ToString, "", Remarks, "", Explain)
                            End If
                        ' Any language other than 英文, including ones added later, lands here and
                        ' is stored as Chinese.
                        Case Else
                            If q.Count > 0 Then
                                q(0).R_CN = Remarks
                                q(0).E_CN = Explain
                                PLC.IO_db._repository.UpdateAsync(q(0)).Wait()
                            Else
                                PLC.IO_db.Add(keyAddr, Bit_Type.X.ToString, Remarks, "", Explain, "")
                            End If
                    End Select
                Case Bit_Type.Y
                    Dim keyAddr = Math.Round(Addr, 2)
                    Dim q As List(Of Io_row) = PLC.IO_db._repository.GetListAsync(Of Io_row)(Function(s) s.Addr = keyAddr AndAlso s.Type = Bit_Type.Y.ToString, 0, 50).Result.Item1.OrderBy(Function(s) s.Addr).ToList
                    Select Case SysLanguage
                        Case LanguageEnum.英文
                            If q.Count > 0 Then
                                q(0).R_EN = Remarks
                                q(0).E_EN = Explain
                                PLC.IO_db._repository.UpdateAsync(q(0)).Wait()
                            Else
                                PLC.IO_db.Add(keyAddr, Bit_Type.Y.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If q.Count > 0 Then
                                q(0).R_CN = Remarks
                                q(0).E_CN = Explain
                                PLC.IO_db._repository.UpdateAsync(q(0)).Wait()
                            Else
                                PLC.IO_db.Add(keyAddr, Bit_Type.Y.ToString, Remarks, "", Explain, "")
                            End If
                    End Select
                Case Bit_Type.R
                    Dim keyAddr = Math.Round(Addr, 2)
                    Dim q As List(Of Io_row) = PLC.IO_db._repository.GetListAsync(Of Io_row)(Function(s) s.Addr = keyAddr AndAlso s.Type = Bit_Type.R.ToString, 0, 50).Result.Item1.OrderBy(Function(s) s.Addr).ToList
                    Select Case SysLanguage
                        Case LanguageEnum.英文
                            If q.Count > 0 Then
                                q(0).R_EN = Remarks
                                q(0).E_EN = Explain
                                PLC.IO_db._repository.UpdateAsync(q(0)).Wait()
                            Else
                                PLC.IO_db.Add(keyAddr, Bit_Type.R.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If q.Count > 0 Then
                                q(0).R_CN = Remarks
                                q(0).E_CN = Explain
                                PLC.IO_db._repository.UpdateAsync(q(0)).Wait()
                            Else
                                PLC.IO_db.Add(keyAddr, Bit_Type.R.ToString, Remarks, "", Explain, "")
                            End If
                    End Select
                Case Bit_Type.HR
                    Dim keyAddr = Math.Round(Addr, 2)
                    Dim q As List(Of Io_row) = PLC.IO_db._repository.GetListAsync(Of Io_row)(Function(s) s.Addr = keyAddr AndAlso s.Type = Bit_Type.HR.ToString, 0, 50).Result.Item1.OrderBy(Function(s) s.Addr).ToList
                    Select Case SysLanguage
                        Case LanguageEnum.英文
                            If q.Count > 0 Then
                                q(0).R_EN = Remarks
                                q(0).E_EN = Explain
                                PLC.IO_db._repository.UpdateAsync(q(0)).Wait()
                            Else
                                PLC.IO_db.Add(keyAddr, Bit_Type.HR.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If q.Count > 0 Then
                                q(0).R_CN = Remarks
                                q(0).E_CN = Explain
                                PLC.IO_db._repository.UpdateAsync(q(0)).Wait()
                            Else
                                PLC.IO_db.Add(keyAddr, Bit_Type.HR.ToString, Remarks, "", Explain, "")
                            End If
                    End Select
                Case Bit_Type.S
                    Dim keyAddr = Math.Round(Addr, 2)
                    Dim q As List(Of Io_row) = PLC.IO_db._repository.GetListAsync(Of Io_row)(Function(s) s.Addr = keyAddr AndAlso s.Type = Bit_Type.S.ToString, 0, 50).Result.Item1.OrderBy(Function(s) s.Addr).ToList
                    Select Case SysLanguage
                        Case LanguageEnum.英文
                            If q.Count > 0 Then
                                q(0).R_EN = Remarks
                                q(0).E_EN = Explain
                                PLC.IO_db._repository.UpdateAsync(q(0)).Wait()
                            Else
                                PLC.IO_db.Add(keyAddr, Bit_Type.S.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If q.Count > 0 Then
                                q(0).R_CN = Remarks
                                q(0).E_CN = Explain
                                PLC.IO_db._repository.UpdateAsync(q(0)).Wait()
                            Else
                                PLC.IO_db.Add(keyAddr, Bit_Type.S.ToString, Remarks, "", Explain, "")
                            End If
                    End Select
                Case Bit_Type.L
                    Dim keyAddr = Math.Round(Addr, 2)
                    Dim q As List(Of Io_row) = PLC.IO_db._repository.GetListAsync(Of Io_row)(Function(s) s.Addr = keyAddr AndAlso s.Type = Bit_Type.L.ToString, 0, 50).Result.Item1.OrderBy(Function(s) s.Addr).ToList
                    Select Case SysLanguage
                        Case LanguageEnum.英文
                            If q.Count > 0 Then
                                q(0).R_EN = Remarks
                                q(0).E_EN = Explain
                                PLC.IO_db._repository.UpdateAsync(q(0)).Wait()
                            Else
                                PLC.IO_db.Add(keyAddr, Bit_Type.L.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If q.Count > 0 Then
                                q(0).R_CN = Remarks
                                q(0).E_CN = Explain
                                PLC.IO_db._repository.UpdateAsync(q(0)).Wait()
                            Else
                                PLC.IO_db.Add(keyAddr, Bit_Type.L.ToString, Remarks, "", Explain, "")
                            End If
                    End Select

                Case Bit_Type.DT
                    ' DT and LW key on the integer part. For example, 12.05 and 12.15 both use key
                    ' 12, so every bit of that word shares one remarks row.
                    Dim keyAddr = Int(Addr)
                    Dim q As List(Of Io_row) = PLC.IO_db._repository.GetListAsync(Of Io_row)(Function(s) s.Addr = keyAddr AndAlso s.Type = Bit_Type.DT.ToString, 0, 50).Result.Item1.OrderBy(Function(s) s.Addr).ToList
                    Select Case SysLanguage
                        Case LanguageEnum.英文
                            If q.Count > 0 Then
                                q(0).R_EN = Remarks
                                q(0).E_EN = Explain
                                PLC.IO_db._repository.UpdateAsync(q(0)).Wait()
                            Else
                                PLC.IO_db.Add(keyAddr, Bit_Type.DT.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If q.Count > 0 Then
                                q(0).R_CN = Remarks
                                q(0).E_CN = Explain
                                PLC.IO_db._repository.UpdateAsync(q(0)).Wait()
                            Else
                                PLC.IO_db.Add(keyAddr, Bit_Type.DT.ToString, Remarks, "", Explain, "")
                            End If
                    End Select
                Case Bit_Type.LW
                    Dim keyAddr = Int(Addr)
                    Dim q As List(Of Io_row) = PLC.IO_db._repository.GetListAsync(Of Io_row)(Function(s) s.Addr = keyAddr AndAlso s.Type = Bit_Type.LW.ToString, 0, 50).Result.Item1.OrderBy(Function(s) s.Addr).ToList
                    Select Case SysLanguage
                        Case LanguageEnum.英文
                            If q.Count > 0 Then
                                q(0).R_EN = Remarks
                                q(0).E_EN = Explain
                                PLC.IO_db._repository.UpdateAsync(q(0)).Wait()
                            Else
                                PLC.IO_db.Add(keyAddr, Bit_Type.LW.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If q.Count > 0 Then
                                q(0).R_CN = Remarks
                                q(0).E_CN = Explain
                                PLC.IO_db._repository.UpdateAsync(q(0)).Wait()
                            Else
                                PLC.IO_db.Add(keyAddr, Bit_Type.LW.ToString, Remarks, "", Explain, "")
                            End If
                    End Select

                ' T, TS, TS1 and TE all read and write the single row stored under type T.
                Case Bit_Type.T, Bit_Type.TS, Bit_Type.TS1, Bit_Type.TE
                    '触点
                    Dim keyAddr = Int(Addr)
                    ' TS, TS1 and TE are stored under T at the integer address, so their remarks
                    ' are the same row as the timer's own.
                    Dim q As List(Of Io_row) = PLC.IO_db._repository.GetListAsync(Of Io_row)(Function(s) s.Addr = keyAddr AndAlso s.Type = Bit_Type.T.ToString, 0, 50).Result.Item1.OrderBy(Function(s) s.Addr).ToList
                    Select Case SysLanguage
                        Case LanguageEnum.英文
                            If q.Count > 0 Then
                                q(0).R_EN = Remarks
                                q(0).E_EN = Explain
                                PLC.IO_db._repository.UpdateAsync(q(0)).Wait()
                            Else
                                PLC.IO_db.Add(keyAddr, Bit_Type.T.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If q.Count > 0 Then
                                q(0).R_CN = Remarks
                                q(0).E_CN = Explain
                                PLC.IO_db._repository.UpdateAsync(q(0)).Wait()
                            Else
                                PLC.IO_db.Add(keyAddr, Bit_Type.T.ToString, Remarks, "", Explain, "")
                            End If
                    End Select

                Case Bit_Type.CT, Bit_Type.CS, Bit_Type.CE
                    '触点
                    Dim keyAddr = Int(Addr)
                    ' CS and CE likewise share the CT row at the integer address.
                    Dim q As List(Of Io_row) = PLC.IO_db._repository.GetListAsync(Of Io_row)(Function(s) s.Addr = keyAddr AndAlso s.Type = Bit_Type.CT.ToString, 0, 50).Result.Item1.OrderBy(Function(s) s.Addr).ToList
                    Select Case SysLanguage
                        Case LanguageEnum.英文
                            If q.Count > 0 Then
                                q(0).R_EN = Remarks
                                q(0).E_EN = Explain
                                PLC.IO_db._repository.UpdateAsync(q(0)).Wait()
                            Else
                                PLC.IO_db.Add(keyAddr, Bit_Type.CT.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If q.Count > 0 Then
                                q(0).R_CN = Remarks
                                q(0).E_CN = Explain
                                PLC.IO_db._repository.UpdateAsync(q(0)).Wait()
                            Else
                                PLC.IO_db.Add(keyAddr, Bit_Type.CT.ToString, Remarks, "", Explain, "")
                            End If
                    End Select
            End Select

        Catch ex As Exception
            ' Shows the full exception text, including the stack trace. The handler then
            ' continues, and the remarks editor still raises UpdateRemarks.
            MsgBox(ex.ToString)
        End Try
    End Sub


End Class
