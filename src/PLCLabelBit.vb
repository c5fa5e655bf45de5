' Shows one PLC bit device as a WinForms label, together with its stored remark or explanation
' text, and lets higher-level users edit that text. A periodic caller is expected to call Read.
' Read recomputes Enabled from the manual-mode flag, the external-control flag and the current
' user level, and on the first call loads the label text through Init. A right-click by a user at
' or above 工程师 opens RemarksEditForm for the device. Confirmed edits are written to PLC.IO_db's
' repository by RemarksUpdate, then the UpdateRemarks event is raised and Init reloads the text.
Imports System.ComponentModel
Imports Microsoft.VisualBasic.CompilerServices
Imports System.Windows.Forms

Public Class PLCLabelBit
    : Inherits Label
    ''' <summary>
    ''' Chooses which stored text Init puts in the label: 说明 loads the Explain text and 注释 loads the
    ''' Remarks text.
    ''' </summary>
    Dim MyShow As Show_Type = Show_Type.说明
    ''' <summary>
    ''' Device address, kept as a Double so bit addresses can carry a fractional part. It is only
    ''' assigned through the Addr setter, which passes the value through PLC.BitAddrChecked.
    ''' </summary>
    Dim Myaddr As Double = 0
    ''' <summary>
    ''' Minimum PLC.User level that Read requires before the label can be enabled.
    ''' </summary>
    Dim MyUser As _User = _User.操作员
    ''' <summary>
    ''' Device type. It selects the branch in MouseDown and RemarksUpdate, and it is also the type
    ''' that the Addr setter checks an address against.
    ''' </summary>
    Dim MyType As Bit_Type = Bit_Type.R
    ''' <summary>
    ''' When True, Read enables the label only while PLC.Manual(MyManualNum) is True. When False,
    ''' the manual state is ignored.
    ''' </summary>
    Dim man As Boolean = False
    ''' <summary>
    ''' Index passed to PLC.Manual in Read. It matters for enabling only when man is True.
    ''' </summary>
    Dim MyManualNum As Integer = 0
    ''' <summary>
    ''' External enable flag that Read ANDs into Enabled. False keeps the label disabled whatever
    ''' the user level or manual state.
    ''' </summary>
    Dim MyEnabled As Boolean = True
    ''' <summary>
    ''' False until Init has run once, so Read loads the text only on its first pass while the PLC
    ''' is running. Changing ShowSelect, Type or Addr later does not reset this flag.
    ''' </summary>
    Dim InitComplete As Boolean
    ''' <summary>
    ''' 更新注释事件
    ''' </summary>
    Public Event UpdateRemarks(ByVal sender As Object)
    ''' <summary>
    ''' 更新注释事件触发
    ''' </summary>
    ''' <param name="sender"></param>
    Private Sub OnUpdateRemarks(ByVal sender As Object)
        ' Raised only from MouseDown, after the dialog returns OK and RemarksUpdate has run, with
        ' this label as sender.
        RaiseEvent UpdateRemarks(sender)
    End Sub

    <Browsable(True), Description("显示选择"), Category("PLC")>
    Public Property ShowSelect() As Show_Type
        Get
            Return MyShow
        End Get
        Set(ByVal value As Show_Type)
            MyShow = value
        End Set
    End Property
    <Browsable(True), Description("地址"), Category("PLC")>
    Public Property Addr() As Double
        Get
            Return Myaddr
        End Get
        Set(ByVal value As Double)
            ' MyType is read at the moment of assignment, so the address is checked against
            ' whatever Type is set then. Setting Type after Addr does not re-check the stored
            ' address.
            Myaddr = PLC.BitAddrChecked(value, MyType)
        End Set
    End Property
    <Browsable(True), Description("操作用户"), Category("PLC")>
    Public Property UserNum() As _User
        Get
            Return MyUser
        End Get
        Set(ByVal value As _User)
            MyUser = value
        End Set
    End Property
    <Browsable(True), Description("软元件类型"), Category("PLC")>
    Public Property Type() As Bit_Type
        Get
            Return MyType
        End Get
        Set(ByVal value As Bit_Type)
            MyType = value
        End Set
    End Property
    ''' <summary>
    ''' Stored in man. Read uses it to decide whether PLC.Manual(ManualNum) gates the Enabled state.
    ''' </summary>
    <Browsable(True), Description("手动状态下运行"), Category("PLC")>
    Public Property Manual() As Boolean
        Get
            Return man
        End Get
        Set(ByVal value As Boolean)
            man = value
        End Set
    End Property
    ''' <summary>
    ''' Stored in MyManualNum and used as the argument to PLC.Manual in Read.
    ''' </summary>
    <Browsable(True), Description("手动编号"), Category("PLC")>
    Public Property ManualNum() As Integer
        Get
            Return MyManualNum
        End Get
        Set(ByVal value As Integer)
            MyManualNum = value
        End Set
    End Property
    ''' <summary>
    ''' Stored in MyEnabled and ANDed into Enabled by Read, alongside the manual and user-level
    ''' checks.
    ''' </summary>
    <Browsable(True), Description("外部控制"), Category("PLC")>
    Public Property EEnabled() As Boolean
        Get
            Return MyEnabled
        End Get
        Set(ByVal value As Boolean)
            MyEnabled = value
        End Set
    End Property
    ''' <summary>
    ''' Intended for repeated calls. While PLC.PLCRun is False, nothing changes: neither Enabled nor
    ''' the text is touched.
    ''' </summary>
    Public Sub Read()
        If Not PLC.PLCRun Then Exit Sub
        ' VB's And/Or do not short-circuit, so PLC.Manual(ManualNum) is evaluated even when man is
        ' False. Example: with man=False, MyEnabled=True and PLC.User at least MyUser, the result
        ' is True. With man=True and PLC.Manual(ManualNum)=False, the result is False.
        Enabled = (PLC.Manual(ManualNum) Or Not man) And MyEnabled And PLC.User >= MyUser
        ' The text is loaded here only once. Afterwards only MouseDown calls Init again, to
        ' refresh the text after an edit.
        If InitComplete = False Then Init()
    End Sub
    ''' <summary>
    ''' 初始化
    ''' </summary>
    Friend Sub Init()
        ' Any ShowSelect value other than the two cases below leaves Text unchanged, but
        ' InitComplete is still set.
        Select Case ShowSelect
            Case Show_Type.说明
                Text = PLC.IO_db.Explain(Type, Addr)
            Case Show_Type.注释
                Text = PLC.IO_db.Remarks(Type, Addr)
        End Select
        ' Marks loading as done so that Read stops calling Init on later passes.
        InitComplete = True
    End Sub

    ''' <summary>
    ''' Edits the text of the device shown by this label. It works only for a right-click by a user
    ''' whose level is at least 工程师.
    ''' </summary>
    Private Sub PLCLabelBit_MouseDown(sender As Object, e As MouseEventArgs) Handles Me.MouseDown
        If PLC.User >= _User.工程师 AndAlso e.Button = MouseButtons.Right Then
            Select Case Type
                ' This case intentionally does nothing, so these types get no dialog. Any type not
                ' listed in this Select (for example CS or CE) also gets no dialog.
                Case Bit_Type.DT, Bit_Type.LW, Bit_Type.TS, Bit_Type.TS1, Bit_Type.TE '不能编辑 
                Case Bit_Type.X
                    ' Each branch fills the dialog with the current Remarks and Explain text for
                    ' this type and address, so the user edits the existing values rather than
                    ' blank fields.
                    With New RemarksEditForm()
                        .Remarks = PLC.IO_db.Remarks(Type, Addr)
                        .Explain = PLC.IO_db.Explain(Type, Addr)
                        ' The caption is built from the type name, the formatted address and the
                        ' 注释编辑 suffix.
                        .Text = Type.ToString & Format(Addr, 2) & "注释编辑"
                        ' Only OK persists the edit. The order is fixed: write through
                        ' RemarksUpdate first, then raise UpdateRemarks, so listeners read the new
                        ' values.
                        If .ShowDialog = DialogResult.OK Then
                            RemarksUpdate(.Remarks, .Explain)
                            OnUpdateRemarks(Me)
                        End If
                        ' The form is disposed explicitly because ShowDialog does not dispose it
                        ' when it closes.
                        .Dispose()
                    End With
                    ' Runs whether or not the user pressed OK, so the label text is always re-read
                    ' from IO_db after the dialog closes.
                    Init()
                Case Bit_Type.Y
                    With New RemarksEditForm()
                        .Remarks = PLC.IO_db.Remarks(Type, Addr)
                        .Explain = PLC.IO_db.Explain(Type, Addr)
                        .Text = Type.ToString & Format(Addr, 2) & "注释编辑"
                        If .ShowDialog = DialogResult.OK Then
                            RemarksUpdate(.Remarks, .Explain)
                            OnUpdateRemarks(Me)
                        End If
                        .Dispose()
                    End With
                    Init()

                Case Bit_Type.R
                    With New RemarksEditForm()
                        .Remarks = PLC.IO_db.Remarks(Type, Addr)
                        .Explain = PLC.IO_db.Explain(Type, Addr)
                        .Text = Type.ToString & Format(Addr, 2) & "注释编辑"
                        If .ShowDialog = DialogResult.OK Then
                            RemarksUpdate(.Remarks, .Explain)
                            OnUpdateRemarks(Me)
                        End If
                        .Dispose()
                    End With
                    Init()
                Case Bit_Type.HR
                    With New RemarksEditForm()
                        .Remarks = PLC.IO_db.Remarks(Type, Addr)
                        .Explain = PLC.IO_db.Explain(Type, Addr)
                        .Text = Type.ToString & Format(Addr, 2) & "注释编辑"
                        If .ShowDialog = DialogResult.OK Then
                            RemarksUpdate(.Remarks, .Explain)
                            OnUpdateRemarks(Me)
                        End If
                        .Dispose()
                    End With
                    Init()
                Case Bit_Type.S
                    With New RemarksEditForm()
                        .Remarks = PLC.IO_db.Remarks(Type, Addr)
                        .Explain = PLC.IO_db.Explain(Type, Addr)
                        .Text = Type.ToString & Format(Addr, 2) & "注释编辑"
                        If .ShowDialog = DialogResult.OK Then
                            RemarksUpdate(.Remarks, .Explain)
                            OnUpdateRemarks(Me)
                        End If
                        .Dispose()
                    End With
                    Init()
                Case Bit_Type.T
                    With New RemarksEditForm()
                        .Remarks = PLC.IO_db.Remarks(Type, Addr)
                        .Explain = PLC.IO_db.Explain(Type, Addr)
                        ' T and CT captions use the integer part padded to three digits. For
                        ' example, Addr 7.6 gives Int 7 and the caption "T007注释编辑".
                        .Text = Type.ToString & Strings.Format(Int(Addr), "000") & "注释编辑"
                        If .ShowDialog = DialogResult.OK Then
                            RemarksUpdate(.Remarks, .Explain)
                            OnUpdateRemarks(Me)
                        End If
                        .Dispose()
                    End With
                    Init()
                Case Bit_Type.CT
                    With New RemarksEditForm()
                        .Remarks = PLC.IO_db.Remarks(Type, Addr)
                        .Explain = PLC.IO_db.Explain(Type, Addr)
                        .Text = Type.ToString & Strings.Format(Int(Addr), "000") & "注释编辑"
                        If .ShowDialog = DialogResult.OK Then
                            RemarksUpdate(.Remarks, .Explain)
                            OnUpdateRemarks(Me)
                        End If
                        .Dispose()
                    End With
                    Init()
                Case Bit_Type.L
                    With New RemarksEditForm()
                        .Remarks = PLC.IO_db.Remarks(Type, Addr)
                        .Explain = PLC.IO_db.Explain(Type, Addr)
                        .Text = Type.ToString & Format(Addr, 2) & "注释编辑"
                        If .ShowDialog = DialogResult.OK Then
                            RemarksUpdate(.Remarks, .Explain)
                            OnUpdateRemarks(Me)
                        End If
                        .Dispose()
                    End With
                    Init()
            End Select
        End If
    End Sub
    ''' <summary>
    ''' 更新注释
    ''' </summary>
    Friend Sub RemarksUpdate(ByVal Remarks As String, ByVal Explain As String)
        ' Any failure shows the full exception text in a message box and is swallowed, so callers
        ' such as MouseDown still raise UpdateRemarks afterwards.
        Try
            Select Case Type
                Case Bit_Type.X
                    ' Bit-style types (X, Y, R, HR, S, L) are keyed by the address rounded to 2
                    ' decimals. The row's Addr must equal this rounded value exactly. For example,
                    ' 10.07 stays 10.07.
                    Dim adr As Double = Math.Round(Addr, 2)
                    ' Matches rows on the rounded address and the type name string. The rows are
                    ' ordered by Addr and only the first is updated. Blocking on .Result runs the
                    ' query synchronously on the calling thread, and any failure reaches the Catch
                    ' below.
                    Dim qry = PLC.IO_db._repository.GetListAsync(Of Io_row)(Function(s) s.Addr = adr AndAlso s.Type = Bit_Type.X.ToString, 0, 50, False, Nothing).Result.Item1.OrderBy(Function(s) s.Addr).ToList
                    ' The English setting writes the _EN fields. Every other language writes the
                    ' _CN fields, so the other language's text in an existing row is kept.
                    Select Case SysLanguage
                        Case LanguageEnum.英文
                            If qry.Count > 0 Then
                                qry(0).R_EN = Remarks
                                qry(0).E_EN = Explain
                                ' Wait blocks until the update finishes, so Init, which MouseDown
                                ' calls next, reads the stored text.
                                PLC.IO_db._repository.UpdateAsync(qry(0), Nothing).Wait()
                            Else
                                ' Add receives the Chinese remark, English remark, Chinese explain
                                ' and English explain in that order. The English branch therefore
                                ' fills the 4th and 6th text arguments and leaves the others
                                ' empty.
                                PLC.IO_db.Add(adr, Bit_Type.X.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If qry.Count > 0 Then
                                qry(0).R_CN = Remarks '替换输入的注释
                                qry(0).E_CN = Explain '替换说明
                                PLC.IO_db._repository.UpdateAsync(qry(0), Nothing).Wait()
                            Else
                                ' The non-English branch mirrors the English one: Remarks and
                                ' Explain go in the 3rd and 5th arguments, and the English slots
                                ' are left empty.
                                PLC.IO_db.Add(adr, Bit_Type.X.ToString, Remarks, "", Explain, "")
                            End If
                    End Select
                Case Bit_Type.Y
                    Dim adr As Double = Math.Round(Addr, 2)
                    Dim qry = PLC.IO_db._repository.GetListAsync(Of Io_row)(Function(s) s.Addr = adr AndAlso s.Type = Bit_Type.Y.ToString, 0, 50, False, Nothing).Result.Item1.OrderBy(Function(s) s.Addr).ToList
                    Select Case SysLanguage
                        Case LanguageEnum.英文
                            If qry.Count > 0 Then
                                qry(0).R_EN = Remarks '替换输入的注释
                                qry(0).E_EN = Explain '替换说明
                                PLC.IO_db._repository.UpdateAsync(qry(0), Nothing).Wait()
                            Else
                                PLC.IO_db.Add(adr, Bit_Type.Y.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If qry.Count > 0 Then
                                qry(0).R_CN = Remarks '替换输入的注释
                                qry(0).E_CN = Explain '替换说明
                                PLC.IO_db._repository.UpdateAsync(qry(0), Nothing).Wait()
                            Else
                                PLC.IO_db.Add(adr, Bit_Type.Y.ToString, Remarks, "", Explain, "")
                            End If
                    End Select
                Case Bit_Type.R
                    Dim adr As Double = Math.Round(Addr, 2)
                    Dim qry = PLC.IO_db._repository.GetListAsync(Of Io_row)(Function(s) s.Addr = adr AndAlso s.Type = Bit_Type.R.ToString, 0, 50, False, Nothing).Result.Item1.OrderBy(Function(s) s.Addr).ToList
                    Select Case SysLanguage
                        Case LanguageEnum.英文
                            If qry.Count > 0 Then
                                qry(0).R_EN = Remarks
                                qry(0).E_EN = Explain
                                PLC.IO_db._repository.UpdateAsync(qry(0), Nothing).Wait()
                            Else
                                PLC.IO_db.Add(adr, Bit_Type.R.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If qry.Count > 0 Then
                                qry(0).R_CN = Remarks '替换输入的注释
                                qry(0).E_CN = Explain '替换说明
                                PLC.IO_db._repository.UpdateAsync(qry(0), Nothing).Wait()
                            Else
                                PLC.IO_db.Add(adr, Bit_Type.R.ToString, Remarks, "", Explain, "")
                            End If
                    End Select
                Case Bit_Type.HR
                    Dim adr As Double = Math.Round(Addr, 2)
                    Dim qry = PLC.IO_db._repository.GetListAsync(Of Io_row)(Function(s) s.Addr = adr AndAlso s.Type = Bit_Type.HR.ToString, 0, 50, False, Nothing).Result.Item1.OrderBy(Function(s) s.Addr).ToList
                    Select Case SysLanguage
                        Case LanguageEnum.英文
                            If qry.Count > 0 Then
                                qry(0).R_EN = Remarks '替换输入的注释
                                qry(0).E_EN = Explain '替换说明
                                PLC.IO_db._repository.UpdateAsync(qry(0), Nothing).Wait()
                            Else
                                PLC.IO_db.Add(adr, Bit_Type.HR.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If qry.Count > 0 Then
                                qry(0).R_CN = Remarks '替换输入的注释
                                qry(0).E_CN = Explain '替换说明
                                PLC.IO_db._repository.UpdateAsync(qry(0), Nothing).Wait()
                            Else
                                PLC.IO_db.Add(adr, Bit_Type.HR.ToString, Remarks, "", Explain, "")
                            End If
                    End Select
                Case Bit_Type.S
                    Dim adr As Double = Math.Round(Addr, 2)
                    Dim qry = PLC.IO_db._repository.GetListAsync(Of Io_row)(Function(s) s.Addr = adr AndAlso s.Type = Bit_Type.S.ToString, 0, 50, False, Nothing).Result.Item1.OrderBy(Function(s) s.Addr).ToList
                    Select Case SysLanguage
                        Case LanguageEnum.英文
                            If qry.Count > 0 Then
                                qry(0).R_EN = Remarks '替换输入的注释
                                qry(0).E_EN = Explain '替换说明
                                PLC.IO_db._repository.UpdateAsync(qry(0), Nothing).Wait()
                            Else
                                PLC.IO_db.Add(adr, Bit_Type.S.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If qry.Count > 0 Then
                                qry(0).R_CN = Remarks '替换输入的注释
                                qry(0).E_CN = Explain '替换说明
                                PLC.IO_db._repository.UpdateAsync(qry(0), Nothing).Wait()
                            Else
                                PLC.IO_db.Add(adr, Bit_Type.S.ToString, Remarks, "", Explain, "")
                            End If
                    End Select
                Case Bit_Type.L
                    Dim adr As Double = Math.Round(Addr, 2)
                    Dim qry = PLC.IO_db._repository.GetListAsync(Of Io_row)(Function(s) s.Addr = adr AndAlso s.Type = Bit_Type.L.ToString, 0, 50, False, Nothing).Result.Item1.OrderBy(Function(s) s.Addr).ToList
                    Select Case SysLanguage
                        Case LanguageEnum.英文
                            If qry.Count > 0 Then
                                qry(0).R_EN = Remarks '替换输入的注释
                                qry(0).E_EN = Explain '替换说明
                                PLC.IO_db._repository.UpdateAsync(qry(0), Nothing).Wait()
                            Else
                                PLC.IO_db.Add(adr, Bit_Type.L.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If qry.Count > 0 Then
                                qry(0).R_CN = Remarks '替换输入的注释
                                qry(0).E_CN = Explain '替换说明
                                PLC.IO_db._repository.UpdateAsync(qry(0), Nothing).Wait()
                            Else
                                PLC.IO_db.Add(adr, Bit_Type.L.ToString, Remarks, "", Explain, "")
                            End If
                    End Select

                Case Bit_Type.DT
                    ' Word and timer/counter types are keyed by the integer part of the address
                    ' instead of a rounded one. For example, 12.9 becomes 12.
                    Dim adr As Double = Int(Addr)
                    Dim qry = PLC.IO_db._repository.GetListAsync(Of Io_row)(Function(s) s.Addr = adr AndAlso s.Type = Bit_Type.DT.ToString, 0, 50, False, Nothing).Result.Item1.OrderBy(Function(s) s.Addr).ToList
                    Select Case SysLanguage
                        Case LanguageEnum.英文
                            If qry.Count > 0 Then
                                qry(0).R_EN = Remarks '替换输入的注释
                                qry(0).E_EN = Explain '替换说明
                                PLC.IO_db._repository.UpdateAsync(qry(0), Nothing).Wait()
                            Else
                                PLC.IO_db.Add(adr, Bit_Type.DT.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If qry.Count > 0 Then
                                qry(0).R_CN = Remarks '替换输入的注释
                                qry(0).E_CN = Explain '替换说明
                                PLC.IO_db._repository.UpdateAsync(qry(0), Nothing).Wait()
                            Else
                                PLC.IO_db.Add(adr, Bit_Type.DT.ToString, Remarks, "", Explain, "")
                            End If
                    End Select
                Case Bit_Type.LW
                    Dim adr As Double = Int(Addr)
                    Dim qry = PLC.IO_db._repository.GetListAsync(Of Io_row)(Function(s) s.Addr = adr AndAlso s.Type = Bit_Type.LW.ToString, 0, 50, False, Nothing).Result.Item1.OrderBy(Function(s) s.Addr).ToList
                    Select Case SysLanguage
                        Case LanguageEnum.英文
                            If qry.Count > 0 Then
                                qry(0).R_EN = Remarks '替换输入的注释
                                qry(0).E_EN = Explain '替换说明
                                PLC.IO_db._repository.UpdateAsync(qry(0), Nothing).Wait()
                            Else
                                PLC.IO_db.Add(adr, Bit_Type.LW.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If qry.Count > 0 Then
                                qry(0).R_CN = Remarks '替换输入的注释
                                qry(0).E_CN = Explain '替换说明
                                PLC.IO_db._repository.UpdateAsync(qry(0), Nothing).Wait()
                            Else
                                PLC.IO_db.Add(adr, Bit_Type.LW.ToString, Remarks, "", Explain, "")
                            End If
                    End Select
                ' TS and TE share the T rows: both the lookup and any new row use the type string
                ' of T, not the label's own type.
                Case Bit_Type.T, Bit_Type.TS, Bit_Type.TE
                    Dim adr As Double = Int(Addr)
                    ' Because of this shared key, a T label and a TS or TE label at the same
                    ' integer address read and write the same row.
                    Dim qry = PLC.IO_db._repository.GetListAsync(Of Io_row)(Function(s) s.Addr = adr AndAlso s.Type = Bit_Type.T.ToString, 0, 50, False, Nothing).Result.Item1.OrderBy(Function(s) s.Addr).ToList
                    Select Case SysLanguage
                        Case LanguageEnum.英文
                            If qry.Count > 0 Then
                                qry(0).R_EN = Remarks '替换输入的注释
                                qry(0).E_EN = Explain '替换说明
                                PLC.IO_db._repository.UpdateAsync(qry(0), Nothing).Wait()
                            Else
                                PLC.IO_db.Add(adr, Bit_Type.T.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If qry.Count > 0 Then
                                qry(0).R_CN = Remarks '替换输入的注释
                                qry(0).E_CN = Explain '替换说明
                                PLC.IO_db._repository.UpdateAsync(qry(0), Nothing).Wait()
                            Else
                                PLC.IO_db.Add(adr, Bit_Type.T.ToString, Remarks, "", Explain, "")
                            End If
                    End Select
                ' CS and CE likewise share the CT rows, with the type string of CT used for both
                ' the lookup and Add.
                Case Bit_Type.CT, Bit_Type.CS, Bit_Type.CE
                    Dim adr As Double = Int(Addr)
                    Dim qry = PLC.IO_db._repository.GetListAsync(Of Io_row)(Function(s) s.Addr = adr AndAlso s.Type = Bit_Type.CT.ToString, 0, 50, False, Nothing).Result.Item1.OrderBy(Function(s) s.Addr).ToList
                    Select Case SysLanguage
                        Case LanguageEnum.英文
                            If qry.Count > 0 Then
                                qry(0).R_EN = Remarks '替换输入的注释
                                qry(0).E_EN = Explain '替换说明
                                PLC.IO_db._repository.UpdateAsync(qry(0), Nothing).Wait()
                            Else
                                PLC.IO_db.Add(adr, Bit_Type.CT.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If qry.Count > 0 Then
                                qry(0).R_CN = Remarks '替换输入的注释
                                qry(0).E_CN = Explain '替换说明
                                PLC.IO_db._repository.UpdateAsync(qry(0), Nothing).Wait()
                            Else
                                PLC.IO_db.Add(adr, Bit_Type.CT.ToString, Remarks, "", Explain, "")
                            End If
                    End Select
            End Select
        Catch ex As Exception
            ' Shows ex.ToString, which includes the stack trace. Exceptions from .Result or .Wait
            ' arrive wrapped in an AggregateException.
            MsgBox(ex.ToString)
        End Try

    End Sub


    ''' <summary>
    ''' Values for ShowSelect, read by Init: 说明 shows the Explain text and 注释 shows the Remarks
    ''' text.
    ''' </summary>
    Enum Show_Type
        说明
        注释
    End Enum


End Class
