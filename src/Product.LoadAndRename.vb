' Handles a recipe control's Load button, renaming a recipe by double-clicking its name or ID box,
' grid data errors and resizing. Loading passes a chain of guards, then raises OnLoadStart, locks
' the buttons and grid, runs Prescription_load, shows a progress form, writes a log entry and
' raises OnLoadComplete; its Finally block restores the controls whether the load ends early,
' fails or succeeds. Renaming opens a MaskForm filled from the text boxes, validates the result,
' writes it back, logs any change, raises OnNameChange and starts Timer2. Both handlers repeat the
' same steps in two language branches that differ only in some message wording and captions.
Imports System.Windows.Forms.VisualStyles.VisualStyleElement

Partial Public Class Product
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Nothing happens, not even a message, unless PLCRun is true and LoadAffirm is either unset or
    ''' returns True when invoked.
    ''' </summary>
    Private Sub 加载_Click(sender As Object, e As EventArgs) Handles 加载.Click
        If PLCRun Then
            If IsNothing(LoadAffirm) OrElse LoadAffirm.Invoke Then
                Select Case SysLanguage
                    Case Language.LanguageEnum.英文
                        ' This check sits outside the Try, so exiting here skips the Finally and
                        ' leaves the buttons and grid as they were.
                        If Model_ChangeEN = False Then
                            MsgBox("请先在工作台设置!")
                            Exit Sub
                        End If
                        Try
                            ' An Exit Sub inside the Try still runs the Finally, which re-enables
                            ' the controls and recomputes the Load button from the selected row's
                            ' Name.
                            If PrescriptionDataGridView.CurrentCell Is Nothing Then
                                MessageBox.Show("请选中需要加载的配方", "提示")
                                Exit Sub
                            End If
                            ' The row is read from the table's Rows at
                            ' PrescriptionBindingSource.Position, so the grid's current position
                            ' is used as the table row index; a null in column 2 means the recipe
                            ' is treated as not downloaded.
                            If ProductDataSet.prescription.Rows(PrescriptionBindingSource.Position).Item(2) Is System.DBNull.Value Then
                                MessageBox.Show("此配方未下载,不能加载", "提示")
                                Exit Sub
                            End If
                            ' A lone comma in column 2 gets the same "not downloaded" message as a
                            ' null value.
                            If ProductDataSet.prescription.Rows(PrescriptionBindingSource.Position).Item(2) = "," Then
                                MessageBox.Show("此配方未下载,不能加载", "提示")
                                Exit Sub
                            End If
                            ' Style 1 shows OK and Cancel, and only a return of 1 (OK) continues.
                            ' The number shown is Position + 1, so the first row appears as 1.
                            If MsgBox("确定要加载第" & (PrescriptionBindingSource.Position + 1) & "个配方:" & ProductDataSet.prescription.Rows(PrescriptionBindingSource.Position).Item(2) & "吗?" & vbCrLf & "加载后当前参数将被覆盖", 1, "提示") <> 1 Then Exit Sub
                            If ID_EN Then
                                ' CStr on a DBNull ProductID throws, and the Catch then shows the
                                ' exception text instead of the invalid-ID message.
                                If IDChecked(CStr(ProductDataSet.prescription.Rows(PrescriptionBindingSource.Position).Item("ProductID"))) = False Then
                                    MsgBox("当前产品ID不合法!")
                                    Exit Sub
                                Else
                                    ' A duplicate is another row with the same non-null ProductID. The
                                    ' selected row itself is skipped, and the first match aborts
                                    ' before any control or recipe state changes.
                                    For i = 0 To ProductDataSet.prescription.Rows.Count - 1
                                        If ProductDataSet.prescription.Rows(i).Item("ProductID") IsNot DBNull.Value Then
                                            If (PrescriptionBindingSource.Position <> i) AndAlso (ProductDataSet.prescription.Rows(i).Item("ProductID") = ProductDataSet.prescription.Rows(PrescriptionBindingSource.Position).Item("ProductID")) Then
                                                MsgBox("产品ID不能重复,加载失败!", 0, "提示")
                                                Exit Sub
                                            End If
                                        End If
                                    Next
                                End If
                            End If
                            ' OnLoadStart gets position, ID, name, load time and save time, and it
                            ' is raised before any control is locked or recipe data is loaded.
                            OnLoadStart(PrescriptionBindingSource.Position, GetProductID(PrescriptionBindingSource.Position), GetName(PrescriptionBindingSource.Position), GetLoadTime(PrescriptionBindingSource.Position), GetSaveTime(PrescriptionBindingSource.Position))
                            加载.EEnabled = False
                            当前.EEnabled = False
                            新建.EEnabled = False
                            删除.EEnabled = False
                            ' With the buttons and grid disabled, nothing can start another load,
                            ' create, delete or change the row while Prescription_load runs. The
                            ' Finally undoes this.
                            PrescriptionDataGridView.Enabled = False
                            Prescription_load()
                            ' The progress form is created only after Prescription_load returns,
                            ' so it is on screen during logging and OnLoadComplete. Refresh paints
                            ' it immediately, because this handler keeps the UI thread busy.
                            MessgForm = New MessgForm With {.str = "正在写入缓冲区..."}
                            MessgForm.Show()
                            MessgForm.Refresh()
                            ' The log entry uses the same 1-based number as the confirmation
                            ' prompt, plus the row's Name column.
                            AddLog(LoginName & "加载了第" & PrescriptionBindingSource.Position + 1 & "配方:" & ProductDataSet.prescription.Rows(PrescriptionBindingSource.Position).Item("Name") & "。", Log_db.LogType.Program0)
                            ' OnLoadComplete is raised only if every earlier step finished; an
                            ' exception goes to the Catch, and this event is never raised.
                            OnLoadComplete(PrescriptionBindingSource.Position, GetProductID(PrescriptionBindingSource.Position), GetName(PrescriptionBindingSource.Position), GetLoadTime(PrescriptionBindingSource.Position), GetSaveTime(PrescriptionBindingSource.Position))
                        Catch ex As Exception
                            ' Every failure in the checks, the events or Prescription_load ends
                            ' here with the full exception text.
                            MessageBox.Show(ex.ToString)
                        Finally
                            ' Load stays enabled only while the selected row has a non-null,
                            ' non-empty Name; for example, Name "" leaves it disabled. The other
                            ' three buttons and the grid are always re-enabled.
                            If ProductDataSet.prescription.Rows(PrescriptionBindingSource.Position).Item("Name") Is System.DBNull.Value Then
                                加载.EEnabled = False
                            Else
                                加载.EEnabled = ProductDataSet.prescription.Rows(PrescriptionBindingSource.Position).Item("Name") <> ""
                            End If
                            当前.EEnabled = True
                            新建.EEnabled = True
                            删除.EEnabled = True
                            PrescriptionDataGridView.Enabled = True
                            ' The null check covers runs where no progress form has been created.
                            If MessgForm IsNot Nothing Then
                                MessgForm.Close()
                            End If
                        End Try

                    ' Every language other than 英文 takes this branch. It repeats the same guards
                    ' and load sequence, so a change to the load logic has to be made in both
                    ' branches.
                    Case Else
                        If Model_ChangeEN = False Then
                            MsgBox("请先在工作台设置!")
                            Exit Sub
                        End If
                        Try
                            If PrescriptionDataGridView.CurrentCell Is Nothing Then
                                MessageBox.Show("请选中需要加载的配方", "提示")
                                Exit Sub
                            End If
                            If ProductDataSet.prescription.Rows(PrescriptionBindingSource.Position).Item(2) Is System.DBNull.Value Then
                                MessageBox.Show("此配方未下载,不能加载", "提示")
                                Exit Sub
                            End If
                            If ProductDataSet.prescription.Rows(PrescriptionBindingSource.Position).Item(2) = "," Then
                                MessageBox.Show("此配方未下载,不能加载", "提示")
                                Exit Sub
                            End If
                            If MsgBox("确定要加载第" & (PrescriptionBindingSource.Position + 1) & "配方:" & ProductDataSet.prescription.Rows(PrescriptionBindingSource.Position).Item(2) & "吗?" & vbCrLf & "加载后当前参数将被覆盖", 1, "提示") <> 1 Then Exit Sub
                            If ID_EN Then
                                If IDChecked(CStr(ProductDataSet.prescription.Rows(PrescriptionBindingSource.Position).Item("ProductID"))) = False Then
                                    MsgBox("当前产品ID不合法!")
                                    Exit Sub
                                Else
                                    ' This is the same ProductID uniqueness scan as in the 英文
                                    ' branch; only the caption of the message box differs.
                                    For i = 0 To ProductDataSet.prescription.Rows.Count - 1
                                        If ProductDataSet.prescription.Rows(i).Item("ProductID") IsNot DBNull.Value Then
                                            If (PrescriptionBindingSource.Position <> i) AndAlso (ProductDataSet.prescription.Rows(i).Item("ProductID") = ProductDataSet.prescription.Rows(PrescriptionBindingSource.Position).Item("ProductID")) Then
                                                MsgBox("产品ID不能重复,加载失败!", 0, "全局提示")
                                                Exit Sub
                                            End If
                                        End If
                                    Next
                                End If
                            End If
                            OnLoadStart(PrescriptionBindingSource.Position, GetProductID(PrescriptionBindingSource.Position), GetName(PrescriptionBindingSource.Position), GetLoadTime(PrescriptionBindingSource.Position), GetSaveTime(PrescriptionBindingSource.Position))
                            加载.EEnabled = False
                            当前.EEnabled = False
                            新建.EEnabled = False
                            删除.EEnabled = False
                            PrescriptionDataGridView.Enabled = False
                            ' The order here matches the other branch: start event, lock controls,
                            ' load, progress form, log, complete event.
                            Prescription_load()
                            MessgForm = New MessgForm With {.str = "正在写入缓冲区..."}
                            MessgForm.Show()
                            MessgForm.Refresh()
                            AddLog(LoginName & "加载了第" & PrescriptionBindingSource.Position + 1 & "配方:" & ProductDataSet.prescription.Rows(PrescriptionBindingSource.Position).Item("Name") & "。", Log_db.LogType.Program0)
                            OnLoadComplete(PrescriptionBindingSource.Position, GetProductID(PrescriptionBindingSource.Position), GetName(PrescriptionBindingSource.Position), GetLoadTime(PrescriptionBindingSource.Position), GetSaveTime(PrescriptionBindingSource.Position))
                        Catch ex As Exception
                            MessageBox.Show(ex.ToString)
                        Finally
                            If ProductDataSet.prescription.Rows(PrescriptionBindingSource.Position).Item("Name") Is System.DBNull.Value Then
                                加载.EEnabled = False
                            Else
                                加载.EEnabled = ProductDataSet.prescription.Rows(PrescriptionBindingSource.Position).Item("Name") <> ""
                            End If
                            当前.EEnabled = True
                            新建.EEnabled = True
                            删除.EEnabled = True
                            PrescriptionDataGridView.Enabled = True
                            If MessgForm IsNot Nothing Then
                                MessgForm.Close()
                            End If
                        End Try
                End Select
            End If
        End If
    End Sub

    ''' <summary>
    ''' One handler serves double-clicks on both the name box (MyTextBox_1) and the ID box
    ''' (MyTextBox_4). It runs only when ChangeAffirm is unset or returns True, and only then is the
    ''' MaskForm created.
    ''' </summary>
    Private Sub MyTextBox_1_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles MyTextBox_1.MouseDoubleClick, MyTextBox_4.MouseDoubleClick
        If IsNothing(ChangeAffirm) OrElse ChangeAffirm.Invoke Then
            Dim Product_Input = New MaskForm
            Select Case SysLanguage
                Case Language.LanguageEnum.英文
                    Try
                        ' An empty name or a lone comma counts as an empty recipe slot. Leaving
                        ' here still runs the Finally, which disposes the dialog even though it
                        ' was never shown.
                        If (MyTextBox_1.Text.Length = 0) Then
                            Exit Sub
                        End If
                        If MyTextBox_1.Text = "," Then
                            Exit Sub
                        End If
                        Product_Input.Product_Name = MyTextBox_1.Text
                        Product_Input.Product_ID = MyTextBox_4.Text
                        Product_Input.Text = "请输入配方信息 "
                        ' Only the first AndAlso short-circuits, so the And terms all run once OK
                        ' is returned. IDChecked is applied even when ID_EN is off, so a rejected
                        ' ID silently cancels the rename. The comma test sees the name before
                        ' commas are stripped.
                        If Product_Input.ShowDialog = DialogResult.OK AndAlso IDChecked(Product_Input.Product_ID) And (Product_Input.Product_Name.Length > 0) And (Product_Input.Product_Name <> ",") Then
                            If ID_EN Then
                                For i = 0 To ProductDataSet.prescription.Rows.Count - 1
                                    ' The new ID is compared with the ProductID of every other
                                    ' row, skipping null IDs and the row being edited; the first
                                    ' match aborts before any box changes.
                                    If (ProductDataSet.prescription.Rows(i).Item("ProductID") IsNot DBNull.Value) AndAlso ((ProductDataSet.prescription.Rows(i).Item("ProductID") = Product_Input.Product_ID) And (PrescriptionBindingSource.Position <> i)) Then
                                        MsgBox("产品ID不能重复,修改失败!", 0, "提示")
                                        Exit Sub
                                    End If
                                Next
                            End If
                            ' The old values are saved before the boxes are overwritten, so
                            ' OnNameChange can report both the before and the after values.
                            Dim ID_OLD As String = MyTextBox_4.Text
                            Dim Name_OLD As String = MyTextBox_1.Text
                            ' Commas are stripped before comparing, so "A,B" becomes "AB"; if the
                            ' old name was already "AB", no change is logged.
                            Product_Input.Product_Name = Product_Input.Product_Name.Replace(",", "")
                            If ID_EN Then
                                If (MyTextBox_1.Text <> Product_Input.Product_Name) Or MyTextBox_4.Text <> Product_Input.Product_ID Then
                                    ' The row number in this log is the raw 0-based Position, so
                                    ' the first row is logged as 第0, unlike the 1-based load log.
                                    AddProductLog("第" & PrescriptionBindingSource.Position & "产品:" & MyTextBox_1.Text & "更改为" & Product_Input.Product_Name & "," & MyTextBox_4.Text & "更改为" & Product_Input.Product_ID, PrescriptionBindingSource.Position)
                                End If
                                MyTextBox_1.Text = Product_Input.Product_Name
                                MyTextBox_4.Text = Product_Input.Product_ID
                            Else
                                If (MyTextBox_1.Text <> Product_Input.Product_Name) Then
                                    AddProductLog("第" & PrescriptionBindingSource.Position & "产品:" & MyTextBox_1.Text & "更改为" & Product_Input.Product_Name, PrescriptionBindingSource.Position)
                                End If
                                MyTextBox_1.Text = Product_Input.Product_Name
                                ' With ID_EN off, the ID box is cleared no matter what the dialog
                                ' returned, and only name changes are logged.
                                MyTextBox_4.Text = ""
                            End If
                            ' OnNameChange is raised after every accepted dialog, even when the
                            ' name and ID are unchanged, and it reads the new values from the
                            ' boxes that were just updated.
                            OnNameChange(PrescriptionBindingSource.Position, ID_OLD, Name_OLD, MyTextBox_4.Text, MyTextBox_1.Text)
                            ' Timer2 is started after every accepted edit, including ones that
                            ' changed nothing.
                            Timer2.Start()

                        End If

                    Catch
                    Finally
                        ' Disposing in Finally releases the dialog on every path, including
                        ' cancel, the early exits and exceptions the empty Catch swallows.
                        Product_Input.Dispose()
                    End Try
                ' This branch covers every non-英文 language with the same steps; only the caption
                ' of the duplicate-ID message differs.
                Case Else
                    Try
                        If (MyTextBox_1.Text.Length = 0) Then
                            Exit Sub
                        End If
                        If MyTextBox_1.Text = "," Then
                            Exit Sub
                        End If
                        Product_Input.Product_Name = MyTextBox_1.Text
                        Product_Input.Product_ID = MyTextBox_4.Text
                        Product_Input.Text = "请输入配方信息 "
                        If Product_Input.ShowDialog = DialogResult.OK AndAlso IDChecked(Product_Input.Product_ID) And (Product_Input.Product_Name.Length > 0) And (Product_Input.Product_Name <> ",") Then
                            If ID_EN Then
                                For i = 0 To ProductDataSet.prescription.Rows.Count - 1
                                    If (ProductDataSet.prescription.Rows(i).Item("ProductID") IsNot DBNull.Value) AndAlso ((ProductDataSet.prescription.Rows(i).Item("ProductID") = Product_Input.Product_ID) And (PrescriptionBindingSource.Position <> i)) Then
                                        MsgBox("产品ID不能重复,修改失败!", 0, "全局提示")
                                        Exit Sub
                                    End If
                                Next
                            End If
                            Dim ID_OLD As String = MyTextBox_4.Text
                            Dim Name_OLD As String = MyTextBox_1.Text
                            Product_Input.Product_Name = Product_Input.Product_Name.Replace(",", "")
                            If ID_EN Then
                                If (MyTextBox_1.Text <> Product_Input.Product_Name) Or MyTextBox_4.Text <> Product_Input.Product_ID Then
                                    AddProductLog("第" & PrescriptionBindingSource.Position & "产品:" & MyTextBox_1.Text & "更改为" & Product_Input.Product_Name & "," & MyTextBox_4.Text & "更改为" & Product_Input.Product_ID, PrescriptionBindingSource.Position)
                                End If
                                MyTextBox_1.Text = Product_Input.Product_Name
                                MyTextBox_4.Text = Product_Input.Product_ID
                            Else
                                If (MyTextBox_1.Text <> Product_Input.Product_Name) Then
                                    AddProductLog("第" & PrescriptionBindingSource.Position & "产品:" & MyTextBox_1.Text & "更改为" & Product_Input.Product_Name, PrescriptionBindingSource.Position)
                                End If
                                MyTextBox_1.Text = Product_Input.Product_Name
                                MyTextBox_4.Text = ""
                            End If
                            OnNameChange(PrescriptionBindingSource.Position, ID_OLD, Name_OLD, MyTextBox_4.Text, MyTextBox_1.Text)
                            Timer2.Start()

                        End If

                    Catch
                    Finally
                        Product_Input.Dispose()
                    End Try
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Handling DataError replaces the grid's default error dialog with a message box that shows
    ''' only the exception message.
    ''' </summary>
    Private Sub PrescriptionDataGridView_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles PrescriptionDataGridView.DataError
        MessageBox.Show(e.Exception.Message)
    End Sub

    ''' <summary>
    ''' This runs on every resize, so the layout below is reapplied each time the control's size
    ''' changes.
    ''' </summary>
    Private Sub Product_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ' With the right-hand side turned off, the tab control is hidden and TableLayoutPanel2
        ' spans both columns and fills them. Picture_EN is also cleared here.
        If ShowRight_EN = False Then
            TabControl1.Visible = False
            TableLayoutPanel1.SetColumnSpan(TableLayoutPanel2, 2)
            TableLayoutPanel2.Dock = DockStyle.Fill
            Picture_EN = False
        Else
            ' The Count check keeps TabPages(0) from being indexed when the tab control has no
            ' pages.
            If (Picture_EN = False) AndAlso (TabControl1.TabPages.Count > 0) Then
                TabControl1.TabPages(0).Visible = False
            End If
        End If
    End Sub
End Class
