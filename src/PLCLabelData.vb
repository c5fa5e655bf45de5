' A WinForms label tied to one PLC data address. It shows either the explanation or the remark
' stored for that address in PLC.IO_db, and it enables itself from the PLC run state, manual mode,
' an external flag and the user level. The host is expected to call Read repeatedly, and the first
' Read while the PLC runs calls Init once to load the text. A middle-click by a user of level 3 or
' higher opens RemarksEditForm filled from the database. On OK, RemarksUpdate writes the edited
' strings into the matching Io_row for the current language, or adds a row, and then UpdateRemarks
' is raised. RemarksUpdate does not touch Me.Text.
Imports System.ComponentModel

Public Class PLCLabelData
    Inherits Label
    ''' <summary>
    ''' Selects which stored string Init puts into Text: 说明 loads PLC.IO_db.Explain and 注释 loads
    ''' PLC.IO_db.Remarks.
    ''' </summary>
    Enum Show_Type
        说明
        注释
    End Enum
    Private MyShow As Show_Type
    ''' <summary>
    ''' Every value set through Addr has passed PLC.DataAddrChecked with the type current at that
    ''' moment. The constructor assigns 0 directly, without that check.
    ''' </summary>
    Private Myaddr As UInt16
    Private MyUser As _User
    ''' <summary>
    ''' Setting Type does not recheck Myaddr, so the address keeps whatever check was made against
    ''' the earlier type. The order in which Type and Addr are set therefore matters.
    ''' </summary>
    Private MyType As Data_Type
    ''' <summary>
    ''' When True, Read enables the label only while PLC.Manual(MyManualNum) is True. When False,
    ''' manual state is ignored.
    ''' </summary>
    Private man As Boolean
    Private MyManualNum As Integer
    ''' <summary>
    ''' An external on/off switch that Read ANDs into Enabled. It is separate from Control.Enabled,
    ''' which Read overwrites on every pass.
    ''' </summary>
    Private MyEnabled As Boolean
    ''' <summary>
    ''' Starts False and is set only by Init. It makes Read load the text once instead of hitting
    ''' the database on every pass.
    ''' </summary>
    Private InitComplete As Boolean
    ''' <summary>
    ''' Raised by the middle-click handler after the edit dialog returned OK and RemarksUpdate ran,
    ''' with this label as sender. RemarksUpdate catches its own exceptions, so the event fires even
    ''' when saving failed.
    ''' </summary>
    Event UpdateRemarks(ByVal sender As Object)
    ''' <summary>
    ''' Defaults: show the explanation, address 0, the 操作员 user level, the DT data type, no manual
    ''' gating, manual number 0, externally enabled.
    ''' </summary>
    Public Sub New()
        MyShow = Show_Type.说明
        Myaddr = 0
        MyUser = _User.操作员
        MyType = Data_Type.DT
        man = False
        MyManualNum = 0
        MyEnabled = True
    End Sub

    ''' <summary>
    ''' The attributes place every PLC property under the "PLC" category of the designer property
    ''' grid.
    ''' </summary>
    <Category("PLC"), Description("显示选择"), Browsable(True)> Public Property ShowSelect() As Show_Type
        Get
            Return MyShow
        End Get
        Set(ByVal value As Show_Type)
            MyShow = value
        End Set
    End Property

    <Category("PLC"), Description("地址"), Browsable(True)> Public Property Addr() As UInt16
        Get
            Return Myaddr
        End Get
        Set(ByVal value As UInt16)
            ' The stored address is whatever PLC.DataAddrChecked returns for this value and the
            ' current MyType, which may differ from the value assigned.
            Myaddr = PLC.DataAddrChecked(value, MyType)
        End Set
    End Property

    <Category("PLC"), Description("操作用户"), Browsable(True)> Public Property UserNum() As _User
        Get
            Return MyUser
        End Get
        Set(ByVal value As _User)
            MyUser = value
        End Set
    End Property

    <Category("PLC"), Description("类型"), Browsable(True)> Property Type() As Data_Type
        Get
            Return MyType
        End Get
        Set(ByVal value As Data_Type)
            MyType = value
        End Set
    End Property

    <Category("PLC"), Description("手动状态下运行"), Browsable(True)> Property Manual() As Boolean
        Get
            Return man
        End Get
        Set(ByVal value As Boolean)
            man = value
        End Set
    End Property

    ''' <summary>
    ''' The index passed to PLC.Manual in Read. It has an effect only when Manual is True.
    ''' </summary>
    <Category("PLC"), Description("手动编号"), Browsable(True)> Property ManualNum() As Integer
        Get
            Return MyManualNum
        End Get
        Set(ByVal value As Integer)
            MyManualNum = value
        End Set
    End Property

    <Category("PLC"), Description("外部控制"), Browsable(True)> Property EEnabled() As Boolean
        Get
            Return MyEnabled
        End Get
        Set(ByVal value As Boolean)
            MyEnabled = value
        End Set
    End Property

    ''' <summary>
    ''' Nothing happens while PLC.PLCRun is False, so Enabled and Text keep their previous values
    ''' until the PLC runs.
    ''' </summary>
    Public Sub Read()
        If PLC.PLCRun Then
            ' For example, with man False, MyEnabled True, PLC.User 2 and MyUser 1, the label is
            ' enabled. With man True and PLC.Manual(n) False, it is disabled whatever the user
            ' level. VB Or and And do not short-circuit, so PLC.Manual(MyManualNum) is evaluated
            ' even when man is False.
            Me.Enabled = (PLC.Manual(MyManualNum) Or man = False) And MyEnabled = True And PLC.User >= MyUser
            ' Text is loaded only on the first running pass. Later database changes reach Text
            ' only if Init is called again.
            If InitComplete = False Then
                Init()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Can be called directly to reload Text. It reads with the current Type and Addr, so it should
    ''' run after both are set.
    ''' </summary>
    Friend Sub Init()
        ' A ShowSelect value outside the two cases leaves Text unchanged, but InitComplete is
        ' still set.
        Select Case ShowSelect
            Case Show_Type.说明
                Me.Text = PLC.IO_db.Explain(Type, Addr)
            Case Show_Type.注释
                Me.Text = PLC.IO_db.Remarks(Type, Addr)
        End Select
        InitComplete = True
    End Sub
    ''' <summary>
    ''' The editor opens only for a middle-button press by a user whose PLC.User level is at least
    ''' 3. Any other press does nothing here.
    ''' </summary>
    Private Sub PLCLabelData_MouseDown(sender As Object, e As MouseEventArgs) Handles Me.MouseDown
        If PLC.User >= 3 AndAlso e.Button = Windows.Forms.MouseButtons.Middle Then

            ' The dialog is filled with the stored strings for this Type and Addr, not with the
            ' label's current Text.
            Dim editForm As RemarksEditForm = New RemarksEditForm
            editForm.Remarks = PLC.IO_db.Remarks(Type, Addr)
            editForm.Explain = PLC.IO_db.Explain(Type, Addr)
            ' Every branch runs the same dialog-and-save steps, and only the title prefix differs.
            ' A Data_Type not listed here shows no dialog, but the form is still disposed.
            Select Case Type
                Case Data_Type.WX
                    ' Format pads the address to at least two digits, so X address 5 gives the
                    ' title prefix "I05".
                    editForm.Text = "I" & Format(Addr, "00") & "†数据"
                    If editForm.ShowDialog = Windows.Forms.DialogResult.OK Then
                        RemarksUpdate(editForm.Remarks, editForm.Explain)
                        RaiseEvent UpdateRemarks(Me)
                    End If
                Case Data_Type.WY
                    editForm.Text = "Q" & Format(Addr, "00") & "†数据"
                    If editForm.ShowDialog = Windows.Forms.DialogResult.OK Then
                        RemarksUpdate(editForm.Remarks, editForm.Explain)
                        RaiseEvent UpdateRemarks(Me)
                    End If
                Case Data_Type.WR
                    editForm.Text = "R" & Format(Addr, "00") & "†数据"
                    If editForm.ShowDialog = Windows.Forms.DialogResult.OK Then
                        RemarksUpdate(editForm.Remarks, editForm.Explain)
                        RaiseEvent UpdateRemarks(Me)
                    End If
                Case Data_Type.WHR
                    editForm.Text = "HR" & Format(Addr, "00") & "†数据"
                    If editForm.ShowDialog = Windows.Forms.DialogResult.OK Then
                        RemarksUpdate(editForm.Remarks, editForm.Explain)
                        RaiseEvent UpdateRemarks(Me)
                    End If
                Case Data_Type.WS
                    editForm.Text = "S" & Format(Addr, "00") & "†数据"
                    If editForm.ShowDialog = Windows.Forms.DialogResult.OK Then
                        RemarksUpdate(editForm.Remarks, editForm.Explain)
                        RaiseEvent UpdateRemarks(Me)
                    End If
                ' T_SV, T_SV1 and T_EV all use the "T" prefix, matching RemarksUpdate, which
                ' stores all three under one "T" row.
                Case Data_Type.T_SV, Data_Type.T_SV1
                    editForm.Text = "T" & Format(Addr, "00") & "†数据"
                    If editForm.ShowDialog = Windows.Forms.DialogResult.OK Then
                        RemarksUpdate(editForm.Remarks, editForm.Explain)
                        RaiseEvent UpdateRemarks(Me)
                    End If
                Case Data_Type.T_EV
                    editForm.Text = "T" & Format(Addr, "00") & "†数据"
                    If editForm.ShowDialog = Windows.Forms.DialogResult.OK Then
                        RemarksUpdate(editForm.Remarks, editForm.Explain)
                        RaiseEvent UpdateRemarks(Me)
                    End If
                ' C_SV and C_EV both use the "C" prefix, while RemarksUpdate looks them up under
                ' the row type "CT".
                Case Data_Type.C_SV
                    editForm.Text = "C" & Format(Addr, "00") & "†数据"
                    If editForm.ShowDialog = Windows.Forms.DialogResult.OK Then
                        RemarksUpdate(editForm.Remarks, editForm.Explain)
                        RaiseEvent UpdateRemarks(Me)
                    End If
                Case Data_Type.C_EV
                    editForm.Text = "C" & Format(Addr, "00") & "†数据"
                    If editForm.ShowDialog = Windows.Forms.DialogResult.OK Then
                        RemarksUpdate(editForm.Remarks, editForm.Explain)
                        RaiseEvent UpdateRemarks(Me)
                    End If
                Case Data_Type.DT
                    ' DT pads to four digits instead of two, so address 5 becomes "DT0005".
                    editForm.Text = "DT" & Format(Addr, "0000") & "†数据"
                    If editForm.ShowDialog = Windows.Forms.DialogResult.OK Then
                        RemarksUpdate(editForm.Remarks, editForm.Explain)
                        RaiseEvent UpdateRemarks(Me)
                    End If
                Case Data_Type.WL
                    editForm.Text = "L" & Format(Addr, "00") & "†数据"
                    If editForm.ShowDialog = Windows.Forms.DialogResult.OK Then
                        RemarksUpdate(editForm.Remarks, editForm.Explain)
                        RaiseEvent UpdateRemarks(Me)
                    End If
                Case Data_Type.LW
                    editForm.Text = "LW" & Format(Addr, "00") & "†数据"
                    If editForm.ShowDialog = Windows.Forms.DialogResult.OK Then
                        RemarksUpdate(editForm.Remarks, editForm.Explain)
                        RaiseEvent UpdateRemarks(Me)
                    End If
            End Select
            ' Runs for every Type, including the ones without a case, because it sits outside the
            ' Select.
            editForm.Dispose()
        End If
    End Sub
    ''' <summary>
    ''' Maps the label's Data_Type to the type string used in Io_row and looks up rows with that
    ''' Addr and type. The first row found is updated in place for the current language, and when
    ''' none exists a new row is added through PLC.IO_db.Add. Each repository call is made
    ''' synchronous with .Result or .Wait, so the calling thread blocks until the database answers.
    ''' </summary>
    Friend Sub RemarksUpdate(Remarks As String, Explain As String)
        Try
            Select Case Type
                Case Data_Type.WX
                    ' The address is copied to a local before the lambda captures it. The X, Y, R,
                    ' HR, S and L branches keep it as UInt16, while DT, LW, T and CT convert it
                    ' with Int.
                    Dim rd As UInt16 = Addr
                    ' Item1 of the awaited result holds the matching rows. Every row shares the
                    ' same Addr, and LINQ OrderBy is stable, so the sort keeps the repository's
                    ' order and ios(0) is the first row it returned.
                    Dim ios = PLC.IO_db._repository.GetListAsync(Of Io_row)(Function(a) a.Addr = rd AndAlso a.Type = "X", 0, 50, False, Nothing).Result.Item1.OrderBy(Function(s) s.Addr).ToList
                    ' Only LanguageEnum.英文 writes the English columns R_EN and E_EN. Every other
                    ' language value writes R_CN and E_CN.
                    Select Case SysLanguage
                        Case LanguageEnum.英文
                            If ios.Count > 0 Then
                                ios(0).R_EN = Remarks
                                ios(0).E_EN = Explain
                                ' Only the current language's two fields are changed. The other
                                ' language's remark and explanation stay as loaded.
                                PLC.IO_db._repository.UpdateAsync(ios(0), Nothing).Wait()
                            Else
                                ' In the English case the strings go into Add's fourth and sixth
                                ' arguments, and in the Chinese case into the third and fifth,
                                ' mirroring the R_/E_ field pairs updated above. The unused
                                ' language gets empty strings.
                                PLC.IO_db.Add(rd, Bit_Type.X.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If ios.Count > 0 Then
                                ios(0).R_CN = Remarks
                                ios(0).E_CN = Explain
                                PLC.IO_db._repository.UpdateAsync(ios(0), Nothing).Wait()
                            Else
                                PLC.IO_db.Add(rd, Bit_Type.X.ToString, Remarks, "", Explain, "")
                            End If
                    End Select
                Case Data_Type.WY
                    Dim rd As UInt16 = Addr
                    Dim ios = PLC.IO_db._repository.GetListAsync(Of Io_row)(Function(a) a.Addr = rd AndAlso a.Type = "Y", 0, 50, False, Nothing).Result.Item1.OrderBy(Function(s) s.Addr).ToList
                    Select Case SysLanguage
                        Case LanguageEnum.英文
                            If ios.Count > 0 Then
                                ios(0).R_EN = Remarks
                                ios(0).E_EN = Explain
                                PLC.IO_db._repository.UpdateAsync(ios(0), Nothing).Wait()
                            Else
                                PLC.IO_db.Add(rd, Bit_Type.Y.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If ios.Count > 0 Then
                                ios(0).R_CN = Remarks
                                ios(0).E_CN = Explain
                                PLC.IO_db._repository.UpdateAsync(ios(0), Nothing).Wait()
                            Else
                                PLC.IO_db.Add(rd, Bit_Type.Y.ToString, Remarks, "", Explain, "")
                            End If
                    End Select
                Case Data_Type.WR
                    Dim rd As UInt16 = Addr
                    Dim ios = PLC.IO_db._repository.GetListAsync(Of Io_row)(Function(a) a.Addr = rd AndAlso a.Type = "R", 0, 50, False, Nothing).Result.Item1.OrderBy(Function(s) s.Addr).ToList
                    Select Case SysLanguage
                        Case LanguageEnum.英文
                            If ios.Count > 0 Then
                                ios(0).R_EN = Remarks
                                ios(0).E_EN = Explain
                                PLC.IO_db._repository.UpdateAsync(ios(0), Nothing).Wait()
                            Else
                                PLC.IO_db.Add(rd, Bit_Type.R.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If ios.Count > 0 Then
                                ios(0).R_CN = Remarks
                                ios(0).E_CN = Explain
                                PLC.IO_db._repository.UpdateAsync(ios(0), Nothing).Wait()
                            Else
                                PLC.IO_db.Add(rd, Bit_Type.R.ToString, Remarks, "", Explain, "")
                            End If
                    End Select
                Case Data_Type.WHR
                    Dim rd As UInt16 = Addr
                    Dim ios = PLC.IO_db._repository.GetListAsync(Of Io_row)(Function(a) a.Addr = rd AndAlso a.Type = "HR", 0, 50, False, Nothing).Result.Item1.OrderBy(Function(s) s.Addr).ToList
                    Select Case SysLanguage
                        Case LanguageEnum.英文
                            If ios.Count > 0 Then
                                ios(0).R_EN = Remarks
                                ios(0).E_EN = Explain
                                PLC.IO_db._repository.UpdateAsync(ios(0), Nothing).Wait()
                            Else
                                PLC.IO_db.Add(rd, Bit_Type.HR.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If ios.Count > 0 Then
                                ios(0).R_CN = Remarks
                                ios(0).E_CN = Explain
                                PLC.IO_db._repository.UpdateAsync(ios(0), Nothing).Wait()
                            Else
                                PLC.IO_db.Add(rd, Bit_Type.HR.ToString, Remarks, "", Explain, "")
                            End If
                    End Select
                Case Data_Type.WS
                    Dim rd As UInt16 = Addr
                    Dim ios = PLC.IO_db._repository.GetListAsync(Of Io_row)(Function(a) a.Addr = rd AndAlso a.Type = "S", 0, 50, False, Nothing).Result.Item1.OrderBy(Function(s) s.Addr).ToList
                    Select Case SysLanguage
                        Case LanguageEnum.英文
                            If ios.Count > 0 Then
                                ios(0).R_EN = Remarks
                                ios(0).E_EN = Explain
                                PLC.IO_db._repository.UpdateAsync(ios(0), Nothing).Wait()
                            Else
                                PLC.IO_db.Add(rd, Bit_Type.S.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If ios.Count > 0 Then
                                ios(0).R_CN = Remarks
                                ios(0).E_CN = Explain
                                PLC.IO_db._repository.UpdateAsync(ios(0), Nothing).Wait()
                            Else
                                PLC.IO_db.Add(rd, Bit_Type.S.ToString, Remarks, "", Explain, "")
                            End If
                    End Select
                Case Data_Type.WL
                    Dim rd As UInt16 = Addr
                    Dim ios = PLC.IO_db._repository.GetListAsync(Of Io_row)(Function(a) a.Addr = rd AndAlso a.Type = "L", 0, 50, False, Nothing).Result.Item1.OrderBy(Function(s) s.Addr).ToList
                    Select Case SysLanguage
                        Case LanguageEnum.英文
                            If ios.Count > 0 Then
                                ios(0).R_EN = Remarks
                                ios(0).E_EN = Explain
                                PLC.IO_db._repository.UpdateAsync(ios(0), Nothing).Wait()
                            Else
                                PLC.IO_db.Add(rd, Bit_Type.L.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If ios.Count > 0 Then
                                ios(0).R_CN = Remarks
                                ios(0).E_CN = Explain
                                PLC.IO_db._repository.UpdateAsync(ios(0), Nothing).Wait()
                            Else
                                PLC.IO_db.Add(rd, Bit_Type.L.ToString, Remarks, "", Explain, "")
                            End If
                    End Select
                Case Data_Type.DT
                    ' Int of a UInt16 returns the same whole number, so the query still matches on
                    ' the numeric address.
                    Dim rd As Integer = Int(Addr)
                    Dim ios = PLC.IO_db._repository.GetListAsync(Of Io_row)(Function(a) a.Addr = rd AndAlso a.Type = "DT", 0, 50, False, Nothing).Result.Item1.OrderBy(Function(s) s.Addr).ToList
                    Select Case SysLanguage
                        Case LanguageEnum.英文
                            If ios.Count > 0 Then
                                ios(0).R_EN = Remarks
                                ios(0).E_EN = Explain
                                PLC.IO_db._repository.UpdateAsync(ios(0), Nothing).Wait()
                            Else
                                PLC.IO_db.Add(rd, Bit_Type.DT.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If ios.Count > 0 Then
                                ios(0).R_CN = Remarks
                                ios(0).E_CN = Explain
                                PLC.IO_db._repository.UpdateAsync(ios(0), Nothing).Wait()
                            Else
                                PLC.IO_db.Add(rd, Bit_Type.DT.ToString, Remarks, "", Explain, "")
                            End If
                    End Select
                Case Data_Type.LW
                    Dim rd As Integer = Int(Addr)
                    Dim ios = PLC.IO_db._repository.GetListAsync(Of Io_row)(Function(a) a.Addr = rd AndAlso a.Type = "LW", 0, 50, False, Nothing).Result.Item1.OrderBy(Function(s) s.Addr).ToList
                    Select Case SysLanguage
                        Case LanguageEnum.英文
                            If ios.Count > 0 Then
                                ios(0).R_EN = Remarks
                                ios(0).E_EN = Explain
                                PLC.IO_db._repository.UpdateAsync(ios(0), Nothing).Wait()
                            Else
                                PLC.IO_db.Add(rd, Bit_Type.LW.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If ios.Count > 0 Then
                                ios(0).R_CN = Remarks
                                ios(0).E_CN = Explain
                                PLC.IO_db._repository.UpdateAsync(ios(0), Nothing).Wait()
                            Else
                                PLC.IO_db.Add(rd, Bit_Type.LW.ToString, Remarks, "", Explain, "")
                            End If
                    End Select
                ' All three timer data types share the "T" rows, so a remark edited from a T_SV
                ' label also changes what T_EV and T_SV1 labels at the same address load.
                Case Data_Type.T_SV, Data_Type.T_SV1, Data_Type.T_EV
                    Dim rd As Integer = Int(Addr)
                    Dim ios = PLC.IO_db._repository.GetListAsync(Of Io_row)(Function(a) a.Addr = rd AndAlso a.Type = "T", 0, 50, False, Nothing).Result.Item1.OrderBy(Function(s) s.Addr).ToList
                    Select Case SysLanguage
                        Case LanguageEnum.英文
                            If ios.Count > 0 Then
                                ios(0).R_EN = Remarks
                                ios(0).E_EN = Explain
                                PLC.IO_db._repository.UpdateAsync(ios(0), Nothing).Wait()
                            Else
                                PLC.IO_db.Add(rd, Bit_Type.T.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If ios.Count > 0 Then
                                ios(0).R_CN = Remarks
                                ios(0).E_CN = Explain
                                PLC.IO_db._repository.UpdateAsync(ios(0), Nothing).Wait()
                            Else
                                PLC.IO_db.Add(rd, Bit_Type.T.ToString, Remarks, "", Explain, "")
                            End If
                    End Select
                ' Both counter data types share rows of type "CT".
                Case Data_Type.C_SV, Data_Type.C_EV
                    Dim rd As Integer = Int(Addr)
                    Dim ios = PLC.IO_db._repository.GetListAsync(Of Io_row)(Function(a) a.Addr = rd AndAlso a.Type = "CT", 0, 50, False, Nothing).Result.Item1.OrderBy(Function(s) s.Addr).ToList
                    Select Case SysLanguage
                        Case LanguageEnum.英文
                            If ios.Count > 0 Then
                                ios(0).R_EN = Remarks
                                ios(0).E_EN = Explain
                                PLC.IO_db._repository.UpdateAsync(ios(0), Nothing).Wait()
                            Else
                                PLC.IO_db.Add(rd, Bit_Type.CT.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If ios.Count > 0 Then
                                ios(0).R_CN = Remarks
                                ios(0).E_CN = Explain
                                PLC.IO_db._repository.UpdateAsync(ios(0), Nothing).Wait()
                            Else
                                PLC.IO_db.Add(rd, Bit_Type.CT.ToString, Remarks, "", Explain, "")
                            End If
                    End Select
            End Select
        Catch ex As Exception
            ' Any failure in the lookup, update, Add or the blocking waits is only shown in a
            ' message box with the full exception text. It is not rethrown, so the caller
            ' continues and still raises UpdateRemarks.
            MsgBox(ex.ToString)
        End Try
    End Sub
End Class
