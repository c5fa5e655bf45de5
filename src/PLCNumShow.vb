' A read-only text box that shows one PLC value and lets higher-level users edit the remark stored
' for that value's address. Read gets its text from PLC.DataShowText using the current Type,
' ShowMode, DTType, DecimalPlaces and Addr, so these properties together pick both the register
' and how it is rendered. Type constrains DTType, ShowMode can reset DecimalPlaces to 0, and Addr
' is checked against whatever Type is set at that moment. A right click opens RemarksEditForm. On
' OK, RemarksUpdate writes the text into the IO_db repository row for the matching bit type and
' address, and then UpdateRemarks is raised.
Imports System.ComponentModel
Imports Kintai.Repositories

Public Class PLCNumShow
    Inherits TextBox
    ''' <summary>
    ''' Pads addresses to three digits in dialog titles, so address 7 shows as 007. Every titled
    ''' register type uses it except DT.
    ''' </summary>
    Private Const g_wFormat As String = "000"
    ''' <summary>
    ''' Four-digit padding used only for DT titles, so DT address 12 becomes DT0012.
    ''' </summary>
    Private Const g_wMFormat As String = "0000"
    ''' <summary>
    ''' Holds the address as returned by DataAddrChecked. Only the Addr setter assigns it.
    ''' </summary>
    Private Myaddr As Integer = 0
    ''' <summary>
    ''' Decimal places passed to DataShowText. The HEX and binary show modes force it to 0.
    ''' </summary>
    Private MyDecimalPlaces As UShort = 2
    ''' <summary>
    ''' The defaults pair DT with unsigned, which is the same DTType the Type setter forces for DT.
    ''' </summary>
    Private MyType As Data_Type = Data_Type.DT
    Private MyDtType As DT_Type = DT_Type.U
    Private MyShowMode As ShowModeEnum = ShowModeEnum.十进制
    Private MyUser As _User  '定义操作等级
    ''' <summary>
    ''' Raised after a remark edit is confirmed, with this control as sender, so listeners can
    ''' refresh anything that shows remarks.
    ''' </summary>
    Public Event UpdateRemarks(ByVal sender As Object) '定义事件
    Private Sub OnUpdateRemarks(ByVal sender As Object)
        RaiseEvent UpdateRemarks(sender)
    End Sub
    ''' <summary>
    ''' Makes the box display-only: it is read-only and skipped by Tab. Its value changes only
    ''' through Read, and remarks change only through the right-click dialog.
    ''' </summary>
    Sub New()
        MyBase.New()
        TextAlign = HorizontalAlignment.Center
        BorderStyle = BorderStyle.FixedSingle
        TextAlign = HorizontalAlignment.Center
        Me.ReadOnly = True
        TabStop = False

    End Sub
    ''' <summary>
    ''' 显示模式：默认为十进制
    ''' </summary>
    <Browsable(True), Description("显示模式"), Category("PLC")>
    Public Property ShowMode As ShowModeEnum
        Get
            Return MyShowMode
        End Get
        Set(value As ShowModeEnum)
            ' The field is written directly, so the shown text is not reformatted until the next
            ' Read.
            MyShowMode = value
            ' Hex and binary output have no fractional part, so decimal places drop to 0.
            ' Switching back to decimal does not restore the earlier count, so DecimalPlaces must
            ' then be set again.
            Select Case value
                Case ShowModeEnum.HEX, ShowModeEnum.二进制
                    MyDecimalPlaces = 0
                Case Else

            End Select
        End Set
    End Property
    ''' <summary>
    ''' 显示内容的起始地址
    ''' </summary>
    <Browsable(True), Description("地址"), Category("PLC")>
    Public Property Addr As Integer
        Get
            Return Myaddr
        End Get
        Set(value As Integer)
            ' The check uses the Type in effect right now, and a later Type change does not
            ' recheck an address already stored. When both change, set Type before Addr.
            Myaddr = DataAddrChecked(value, MyType)

        End Set
    End Property
    ''' <summary>
    ''' 允许操作的用户等级
    ''' </summary>
    <Browsable(True), Description("操作用户"), Category("PLC")>
    Public Property UserNum As _User
        Get
            Return MyUser
        End Get
        Set(ByVal value As _User)
            MyUser = value
        End Set
    End Property
    ''' <summary>
    ''' 小数点：一般情况下，0或2
    ''' </summary>
    <Browsable(True), Description("小数点"), Category("PLC")>
    Public Property DecimalPlaces As UShort
        Get
            Return MyDecimalPlaces
        End Get
        Set(value As UShort)
            MyDecimalPlaces = value
            ' Replaces the shown text with zero formatted for the new place count, so the box
            ' shows a placeholder at the new precision until Read replaces it.
            MyBase.Text = Format(0, MyDecimalPlaces)
        End Set
    End Property
    ''' <summary>
    ''' 数据类型
    ''' </summary>
    ''' <remarks>选择DT类型时，将自动把DT_Type设置为U</remarks>
    <Browsable(True), Description("类型"), Category("PLC")>
    Public Property Type As Data_Type
        Get
            Return MyType
        End Get
        Set(value As Data_Type)
            MyType = value
            ' Timer, counter and DT registers fall back to unsigned, and Max, Min, axis and
            ' encoder values fall back to DF. Any other type keeps the current DTType. Example:
            ' switching Type to Axis_Position sets DTType to DF even if it was U.
            Select Case MyType
                Case Data_Type.DT, Data_Type.C_SV, Data_Type.C_EV, Data_Type.T_SV, Data_Type.T_EV
                    MyDtType = DT_Type.U
                Case Data_Type.Max, Data_Type.Min, Data_Type.Axis_Current_Speed, Data_Type.Axis_Position, Data_Type.Axis_Encoder, Data_Type.EncoderPos
                    MyDtType = DT_Type.DF
            End Select
        End Set
    End Property
    '当前显示的数据类型：有符号还是无符号，一般建议设置默认显示无符号类型
    ''' <summary>
    ''' DT寄存器中显示的数据类型：有符号或无符号
    ''' </summary>
    ''' <remarks>定时器（T）等类型的寄存器默认为无符号</remarks>
    <Browsable(True), Description("数据类型"), Category("PLC")>
    Public Property DTType As DT_Type
        Get
            Return MyDtType
        End Get
        Set(value As DT_Type)
            ' Timer and counter types pin the value to U, and Max, Min, axis and encoder types pin
            ' it to DF, ignoring the assigned value. DT is not pinned here, so after Type is set
            ' to DT, a later DTType assignment still takes effect.
            Select Case MyType
                Case Data_Type.T_SV, Data_Type.T_EV, Data_Type.C_SV, Data_Type.C_EV
                    MyDtType = DT_Type.U
                Case Data_Type.Max, Data_Type.Min, Data_Type.EncoderPos, Data_Type.Axis_Position, Data_Type.Axis_Encoder, Data_Type.Axis_Current_Speed
                    MyDtType = DT_Type.DF
                Case Else
                    MyDtType = value
            End Select
        End Set
    End Property
    ''' <summary>
    ''' Refreshes the box from the PLC. While PLCRun is False it returns at once, leaving the last
    ''' text and the Enabled state unchanged.
    ''' </summary>
    Public Sub Read()
        If PLCRun = False Then Exit Sub
        ' Enabled shows whether the current User level is at least UserNum. It is re-evaluated on
        ' each call, so a change of User takes effect at the next Read.
        Enabled = (User >= MyUser)
        Dim t As String = PLC.DataShowText(Type, ShowMode, DTType, DecimalPlaces, Addr)
        ' Writes only when the text differs, so repeated calls with an unchanged value do not
        ' raise TextChanged or repaint the box.
        If MyBase.Text <> t Then
            MyBase.Text = t
        End If
    End Sub
    ''' <summary>
    ''' A right click by a user at level 设备负责人 or above opens the remark editor for this register.
    ''' Lower levels and other buttons do nothing.
    ''' </summary>
    Private Sub PLCNumShow_MouseDown(sender As Object, e As MouseEventArgs) Handles Me.MouseDown
        If User < _User.设备负责人 Then Exit Sub
        If e.Button = MouseButtons.Right Then
            ' The dialog is prefilled with the stored remark and explanation for the current Type
            ' and Addr, so pressing OK with no edits writes the same text back.
            Dim r As New RemarksEditForm
            r.Remarks = PLC.IO_db.Remarks(Type, Addr)
            r.Explain = PLC.IO_db.Explain(Type, Addr)
            ' Only the types listed below get a title and a dialog. For any other type the form is
            ' created, never shown, and disposed. Example: WX at address 5 gets STR_Remark, then
            ' 005, then STR_PLCAddr.
            Select Case Type
                Case Data_Type.WX
                    r.Text = My.Resources.STR_Remark & Format(Addr, g_wFormat) & My.Resources.STR_PLCAddr
                    ' RemarksUpdate runs before the event, so UpdateRemarks handlers see the
                    ' stored text. Because RemarksUpdate catches its own errors, the event is
                    ' raised even when the write failed.
                    If r.ShowDialog = DialogResult.OK Then RemarksUpdate(r.Remarks, r.Explain) : OnUpdateRemarks(Me)
                Case Data_Type.WY
                    r.Text = My.Resources.STR_Remark & Format(Addr, g_wFormat) & My.Resources.STR_PLCAddr
                    If r.ShowDialog = DialogResult.OK Then RemarksUpdate(r.Remarks, r.Explain) : OnUpdateRemarks(Me)
                Case Data_Type.WR
                    r.Text = My.Resources.STR_Remark & Format(Addr, g_wFormat) & My.Resources.STR_PLCAddr
                    If r.ShowDialog = DialogResult.OK Then RemarksUpdate(r.Remarks, r.Explain) : OnUpdateRemarks(Me)
                Case Data_Type.WHR
                    r.Text = My.Resources.STR_Remark & Format(Addr, g_wFormat) & My.Resources.STR_PLCAddr
                    If r.ShowDialog = DialogResult.OK Then RemarksUpdate(r.Remarks, r.Explain) : OnUpdateRemarks(Me)
                Case Data_Type.WS
                    r.Text = My.Resources.STR_Remark & Format(Addr, g_wFormat) & My.Resources.STR_PLCAddr
                    If r.ShowDialog = DialogResult.OK Then RemarksUpdate(r.Remarks, r.Explain) : OnUpdateRemarks(Me)

                Case Data_Type.T_SV
                    ' Timer types put a T before the padded address, for example T003 for address
                    ' 3.
                    r.Text = My.Resources.STR_Remark & "T" & Format(Addr, g_wFormat) & My.Resources.STR_PLCAddr
                    If r.ShowDialog = DialogResult.OK Then RemarksUpdate(r.Remarks, r.Explain) : OnUpdateRemarks(Me)
                Case Data_Type.T_EV
                    r.Text = My.Resources.STR_Remark & "T" & Format(Addr, g_wFormat) & My.Resources.STR_PLCAddr
                    If r.ShowDialog = DialogResult.OK Then RemarksUpdate(r.Remarks, r.Explain) : OnUpdateRemarks(Me)
                Case Data_Type.C_SV
                    ' Counter types put a C before the padded address in the same way.
                    r.Text = My.Resources.STR_Remark & "C" & Format(Addr, g_wFormat) & My.Resources.STR_PLCAddr
                    If r.ShowDialog = DialogResult.OK Then RemarksUpdate(r.Remarks, r.Explain) : OnUpdateRemarks(Me)
                Case Data_Type.C_EV
                    r.Text = My.Resources.STR_Remark & "C" & Format(Addr, g_wFormat) & My.Resources.STR_PLCAddr
                    If r.ShowDialog = DialogResult.OK Then RemarksUpdate(r.Remarks, r.Explain) : OnUpdateRemarks(Me)

                Case Data_Type.DT
                    ' DT titles use the four-digit format and leave out the STR_Remark prefix.
                    r.Text = "DT" & Format(Addr, g_wMFormat) & My.Resources.STR_PLCAddr
                    If r.ShowDialog = DialogResult.OK Then RemarksUpdate(r.Remarks, r.Explain) : OnUpdateRemarks(Me)
                Case Data_Type.WL
                    r.Text = My.Resources.STR_Remark & Format(Addr, g_wFormat) & My.Resources.STR_PLCAddr
                    If r.ShowDialog = DialogResult.OK Then RemarksUpdate(r.Remarks, r.Explain) : OnUpdateRemarks(Me)
                Case Data_Type.LW
                    ' LW titles put LW before the three-digit address and also leave out
                    ' STR_Remark.
                    r.Text = "LW" & Format(Addr, g_wFormat) & My.Resources.STR_PLCAddr
                    If r.ShowDialog = DialogResult.OK Then RemarksUpdate(r.Remarks, r.Explain) : OnUpdateRemarks(Me)
            End Select
            ' Reached for every type, whether or not the dialog was shown.
            r.Dispose()
        End If

    End Sub
    ''' <summary>
    ''' Saves remark and explanation text for the current register into the IO_db repository, in the
    ''' column pair of the current SysLanguage. Each Data_Type maps to one Bit_Type string: WX to X,
    ''' WY to Y, WR to R, WHR to HR, WS to S, WL to L, DT to DT, LW to LW, the three timer types to
    ''' T and the two counter types to CT. Unlisted types write nothing. Every branch then follows
    ''' the same update-or-insert steps.
    ''' </summary>
    Friend Sub RemarksUpdate(Remarks As String, Explain As String)
        Try
            Select Case Type
                Case Data_Type.WX
                    Dim X As Integer = CInt(Addr)
                    ' Blocks on the async query through Result to fetch rows whose Addr and Type
                    ' string both match, passing 0 and 50 as the remaining arguments. Item1 of the
                    ' returned tuple holds the rows.
                    Dim x_list = PLC.IO_db._repository.GetListAsync(Of Io_row)(Function(s) s.Addr = X AndAlso s.Type = Bit_Type.X.ToString, 0, 50).Result.Item1
                    ' When several rows match, only the first one after ordering is updated, and
                    ' the rest stay as they were.
                    Dim sortedList = x_list.OrderBy(Function(s) s.Addr).ToList
                    ' English writes the _EN columns, and every other language writes the _CN
                    ' columns. The other language's text on an existing row is therefore kept.
                    Select Case SysLanguage
                        Case LanguageEnum.英文
                            If sortedList.Count > 0 Then
                                sortedList(0).R_EN = Remarks
                                sortedList(0).E_EN = Explain
                                ' Wait blocks until the repository update finishes, so control
                                ' returns to the caller only after the write has completed.
                                PLC.IO_db._repository.UpdateAsync(sortedList(0)).Wait()
                            Else
                                ' When no row exists, a new one is added with the English text in
                                ' the second and fourth text arguments and empty strings in the
                                ' Chinese positions. This mirrors the Chinese branch below.
                                PLC.IO_db.Add(X, Bit_Type.X.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If sortedList.Count > 0 Then
                                sortedList(0).R_CN = Remarks
                                sortedList(0).E_CN = Explain
                                PLC.IO_db._repository.UpdateAsync(sortedList(0)).Wait()
                            Else
                                ' The Chinese insert puts the text in the first and third text
                                ' arguments and leaves the English ones empty.
                                PLC.IO_db.Add(X, Bit_Type.X.ToString, Remarks, "", Explain, "")
                            End If

                    End Select

                ' Same steps as the WX branch, keyed on the Y type string.
                Case Data_Type.WY
                    Dim X As Integer = CInt(Addr)
                    Dim x_list = PLC.IO_db._repository.GetListAsync(Of Io_row)(Function(s) s.Addr = X AndAlso s.Type = Bit_Type.Y.ToString, 0, 50).Result.Item1
                    Dim sortedList = x_list.OrderBy(Function(s) s.Addr).ToList
                    Select Case SysLanguage
                        Case LanguageEnum.英文
                            If sortedList.Count > 0 Then
                                sortedList(0).R_EN = Remarks
                                sortedList(0).E_EN = Explain
                                PLC.IO_db._repository.UpdateAsync(sortedList(0)).Wait()
                            Else
                                PLC.IO_db.Add(X, Bit_Type.Y.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If sortedList.Count > 0 Then
                                sortedList(0).R_CN = Remarks
                                sortedList(0).E_CN = Explain
                                PLC.IO_db._repository.UpdateAsync(sortedList(0)).Wait()
                            Else
                                PLC.IO_db.Add(X, Bit_Type.Y.ToString, Remarks, "", Explain, "")
                            End If

                    End Select

                Case Data_Type.WR
                    Dim X As Integer = CInt(Addr)
                    Dim x_list = PLC.IO_db._repository.GetListAsync(Of Io_row)(Function(s) s.Addr = X AndAlso s.Type = Bit_Type.R.ToString, 0, 50).Result.Item1
                    Dim sortedList = x_list.OrderBy(Function(s) s.Addr).ToList
                    Select Case SysLanguage
                        Case LanguageEnum.英文
                            If sortedList.Count > 0 Then
                                sortedList(0).R_EN = Remarks
                                sortedList(0).E_EN = Explain
                                PLC.IO_db._repository.UpdateAsync(sortedList(0)).Wait()
                            Else
                                PLC.IO_db.Add(X, Bit_Type.R.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If sortedList.Count > 0 Then
                                sortedList(0).R_CN = Remarks
                                sortedList(0).E_CN = Explain
                                PLC.IO_db._repository.UpdateAsync(sortedList(0)).Wait()
                            Else
                                PLC.IO_db.Add(X, Bit_Type.R.ToString, Remarks, "", Explain, "")
                            End If

                    End Select

                ' WHR registers are stored under the HR type string, not WHR.
                Case Data_Type.WHR
                    Dim X As Integer = CInt(Addr)
                    Dim x_list = PLC.IO_db._repository.GetListAsync(Of Io_row)(Function(s) s.Addr = X AndAlso s.Type = Bit_Type.HR.ToString, 0, 50).Result.Item1
                    Dim sortedList = x_list.OrderBy(Function(s) s.Addr).ToList
                    Select Case SysLanguage
                        Case LanguageEnum.英文
                            If sortedList.Count > 0 Then
                                sortedList(0).R_EN = Remarks
                                sortedList(0).E_EN = Explain
                                PLC.IO_db._repository.UpdateAsync(sortedList(0)).Wait()
                            Else
                                PLC.IO_db.Add(X, Bit_Type.HR.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If sortedList.Count > 0 Then
                                sortedList(0).R_CN = Remarks
                                sortedList(0).E_CN = Explain
                                PLC.IO_db._repository.UpdateAsync(sortedList(0)).Wait()
                            Else
                                PLC.IO_db.Add(X, Bit_Type.HR.ToString, Remarks, "", Explain, "")
                            End If

                    End Select

                Case Data_Type.WS
                    Dim X As Integer = CInt(Addr)
                    Dim x_list = PLC.IO_db._repository.GetListAsync(Of Io_row)(Function(s) s.Addr = X AndAlso s.Type = Bit_Type.S.ToString, 0, 50).Result.Item1
                    Dim sortedList = x_list.OrderBy(Function(s) s.Addr).ToList
                    Select Case SysLanguage
                        Case LanguageEnum.英文
                            If sortedList.Count > 0 Then
                                sortedList(0).R_EN = Remarks
                                sortedList(0).E_EN = Explain
                                PLC.IO_db._repository.UpdateAsync(sortedList(0)).Wait()
                            Else
                                PLC.IO_db.Add(X, Bit_Type.S.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If sortedList.Count > 0 Then
                                sortedList(0).R_CN = Remarks
                                sortedList(0).E_CN = Explain
                                PLC.IO_db._repository.UpdateAsync(sortedList(0)).Wait()
                            Else
                                PLC.IO_db.Add(X, Bit_Type.S.ToString, Remarks, "", Explain, "")
                            End If

                    End Select

                Case Data_Type.WL
                    Dim X As Integer = CInt(Addr)
                    Dim x_list = PLC.IO_db._repository.GetListAsync(Of Io_row)(Function(s) s.Addr = X AndAlso s.Type = Bit_Type.L.ToString, 0, 50).Result.Item1
                    Dim sortedList = x_list.OrderBy(Function(s) s.Addr).ToList
                    Select Case SysLanguage
                        Case LanguageEnum.英文
                            If sortedList.Count > 0 Then
                                sortedList(0).R_EN = Remarks
                                sortedList(0).E_EN = Explain
                                PLC.IO_db._repository.UpdateAsync(sortedList(0)).Wait()
                            Else
                                PLC.IO_db.Add(X, Bit_Type.L.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If sortedList.Count > 0 Then
                                sortedList(0).R_CN = Remarks
                                sortedList(0).E_CN = Explain
                                PLC.IO_db._repository.UpdateAsync(sortedList(0)).Wait()
                            Else
                                PLC.IO_db.Add(X, Bit_Type.L.ToString, Remarks, "", Explain, "")
                            End If

                    End Select

                ' DT rows are keyed by the address as it is. Int on an Integer gives the same
                ' value that CInt gives in the branches above.
                Case Data_Type.DT
                    Dim X As Integer = Int(Addr)
                    Dim x_list = PLC.IO_db._repository.GetListAsync(Of Io_row)(Function(s) s.Addr = X AndAlso s.Type = Bit_Type.DT.ToString, 0, 50).Result.Item1
                    Dim sortedList = x_list.OrderBy(Function(s) s.Addr).ToList
                    Select Case SysLanguage
                        Case LanguageEnum.英文
                            If sortedList.Count > 0 Then
                                sortedList(0).R_EN = Remarks
                                sortedList(0).E_EN = Explain
                                PLC.IO_db._repository.UpdateAsync(sortedList(0)).Wait()
                            Else
                                PLC.IO_db.Add(X, Bit_Type.DT.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If sortedList.Count > 0 Then
                                sortedList(0).R_CN = Remarks
                                sortedList(0).E_CN = Explain
                                PLC.IO_db._repository.UpdateAsync(sortedList(0)).Wait()
                            Else
                                PLC.IO_db.Add(X, Bit_Type.DT.ToString, Remarks, "", Explain, "")
                            End If

                    End Select

                ' LW rows use the LW type string with the same update-or-insert steps.
                Case Data_Type.LW
                    Dim X As Integer = Int(Addr)
                    Dim x_list = PLC.IO_db._repository.GetListAsync(Of Io_row)(Function(s) s.Addr = X AndAlso s.Type = Bit_Type.LW.ToString, 0, 50).Result.Item1
                    Dim sortedList = x_list.OrderBy(Function(s) s.Addr).ToList
                    Select Case SysLanguage
                        Case LanguageEnum.英文
                            If sortedList.Count > 0 Then
                                sortedList(0).R_EN = Remarks
                                sortedList(0).E_EN = Explain
                                PLC.IO_db._repository.UpdateAsync(sortedList(0)).Wait()
                            Else
                                PLC.IO_db.Add(X, Bit_Type.LW.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If sortedList.Count > 0 Then
                                sortedList(0).R_CN = Remarks
                                sortedList(0).E_CN = Explain
                                PLC.IO_db._repository.UpdateAsync(sortedList(0)).Wait()
                            Else
                                PLC.IO_db.Add(X, Bit_Type.LW.ToString, Remarks, "", Explain, "")
                            End If

                    End Select

                ' Set and elapsed timer values, including T_SV1, share one T row per address, so a
                ' remark edited from either one shows on both.
                Case Data_Type.T_SV, Data_Type.T_SV1, Data_Type.T_EV
                    Dim X As Integer = Int(Addr)
                    Dim x_list = PLC.IO_db._repository.GetListAsync(Of Io_row)(Function(s) s.Addr = X AndAlso s.Type = Bit_Type.T.ToString, 0, 50).Result.Item1
                    Dim sortedList = x_list.OrderBy(Function(s) s.Addr).ToList
                    Select Case SysLanguage
                        Case LanguageEnum.英文
                            If sortedList.Count > 0 Then
                                sortedList(0).R_EN = Remarks
                                sortedList(0).E_EN = Explain
                                PLC.IO_db._repository.UpdateAsync(sortedList(0)).Wait()
                            Else
                                PLC.IO_db.Add(X, Bit_Type.T.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If sortedList.Count > 0 Then
                                sortedList(0).R_CN = Remarks
                                sortedList(0).E_CN = Explain
                                PLC.IO_db._repository.UpdateAsync(sortedList(0)).Wait()
                            Else
                                PLC.IO_db.Add(X, Bit_Type.T.ToString, Remarks, "", Explain, "")
                            End If

                    End Select

                ' Counter set and elapsed values likewise share one CT row per address.
                Case Data_Type.C_SV, Data_Type.C_EV
                    Dim X As Integer = Int(Addr)
                    Dim x_list = PLC.IO_db._repository.GetListAsync(Of Io_row)(Function(s) s.Addr = X AndAlso s.Type = Bit_Type.CT.ToString, 0, 50).Result.Item1
                    Dim sortedList = x_list.OrderBy(Function(s) s.Addr).ToList
                    Select Case SysLanguage
                        Case LanguageEnum.英文
                            If sortedList.Count > 0 Then
                                sortedList(0).R_EN = Remarks
                                sortedList(0).E_EN = Explain
                                PLC.IO_db._repository.UpdateAsync(sortedList(0)).Wait()
                            Else
                                PLC.IO_db.Add(X, Bit_Type.CT.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If sortedList.Count > 0 Then
                                sortedList(0).R_CN = Remarks
                                sortedList(0).E_CN = Explain
                                PLC.IO_db._repository.UpdateAsync(sortedList(0)).Wait()
                            Else
                                PLC.IO_db.Add(X, Bit_Type.CT.ToString, Remarks, "", Explain, "")
                            End If

                    End Select


            End Select
        Catch ex As Exception
            ' Any failure, including one wrapped by Result or Wait, is shown in a message box with
            ' the full exception text and is not rethrown. The caller therefore continues and
            ' raises UpdateRemarks.
            MsgBox(ex.ToString)
        End Try

    End Sub

End Class
