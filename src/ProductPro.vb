' Deletes the selected product slot from the prescription grid after a series of checks, with
' separate English and Chinese message text depending on SysLanguage. The delete clears the slot's
' fields in place instead of removing the DataRow. It raises OnDelStart before anything changes
' and OnDelComplete at the end. In between it removes that position's ProductLog rows through
' ProductLogTableAdapter and writes a product log entry and a program log entry. The buttons are
' disabled while the work runs, and a MessgForm notice is shown until the Finally block closes it.
Partial Public Class Product
    Inherits System.Windows.Forms.UserControl

    Private Sub 删除_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 删除.Click
        ' Only the English language value gets English messages; every other value falls to Case
        ' Else, which runs the same steps with Chinese text.
        Select Case SysLanguage
            Case LanguageEnum.英文

                Try
                    ' When a DeleteAffirm callback is set, a False result cancels the delete
                    ' before any check or change is made.
                    If Not IsNothing(DeleteAffirm) Then
                        Dim Affirm = DeleteAffirm.Invoke()
                        If Not Affirm Then Return
                    End If
                    ' The DBNull test must come before the string comparisons below, so those
                    ' comparisons only ever see a real value in the row's column at index 2.
                    If Me.ProductDataSet.prescription.Rows(PrescriptionBindingSource.Position)(2) Is DBNull.Value Then
                        MessageBox.Show("This column is empty, please check!", "error")
                        Return
                    End If
                    ' "False" is the same marker this method later writes into Name when it clears
                    ' a slot, so a value of "False" at index 2 is treated like an empty column and
                    ' refused.
                    If Me.ProductDataSet.prescription.Rows(PrescriptionBindingSource.Position)(2) = "False" Then
                        MessageBox.Show("This column is empty, please check!", "error")
                        Return
                    End If
                    ' When the grid position equals DT(Addr).S, the message says the product is in
                    ' production and the delete is refused.
                    If PrescriptionBindingSource.Position = DT(Addr).S Then
                        MessageBox.Show("Product is being produced, delete operation is impossible!", "提示")
                        Return
                    ElseIf Me.ProductDataSet.prescription.Rows(PrescriptionBindingSource.Position)(2) = "" Then
                        MessageBox.Show("This column is empty, please check!", "error")
                        Return
                    Else
                        '确认是否删除
                        If MsgBox("Make sure whether to delete the current record: " & Me.ProductDataSet.prescription.Rows(PrescriptionBindingSource.Position)("ProductID") & " ?", vbOKCancel, "error") = vbOK Then

                            ' OnDelStart runs before the row is cleared, so the Get* helpers still
                            ' return the product's old ID, name and load and save times.
                            OnDelStart(PrescriptionBindingSource.Position, GetProductID((PrescriptionBindingSource.Position)), GetName((PrescriptionBindingSource.Position)), GetLoadTime((PrescriptionBindingSource.Position)),
                                       GetSaveTime((PrescriptionBindingSource.Position)))
                            ' Refresh paints the notice straight away, because the rest of the
                            ' work runs on the UI thread without pumping messages.
                            MessgForm = New MessgForm
                            MessgForm.str = ("正在删除产品,请稍等...")
                            MessgForm.Show()
                            MessgForm.Refresh()

                            加载.EEnabled = False
                            当前.EEnabled = False
                            新建.EEnabled = False
                            删除.EEnabled = False

                            ' The slot is emptied rather than deleted, so grid positions stay
                            ' stable and later rows keep their index.
                            Me.ProductDataSet.prescription.Rows(PrescriptionBindingSource.Position)("Name") = "False"

                            Me.ProductDataSet.prescription.Rows(PrescriptionBindingSource.Position)("ProductID") = ""
                            Me.ProductDataSet.prescription.Rows(PrescriptionBindingSource.Position)("DT_Data") = ""
                            Me.ProductDataSet.prescription.Rows(PrescriptionBindingSource.Position)("HR_Data") = ""
                            Me.ProductDataSet.prescription.Rows(PrescriptionBindingSource.Position)("Saveer") = ""
                            Me.ProductDataSet.prescription.Rows(PrescriptionBindingSource.Position)("Loader") = ""
                            Me.ProductDataSet.prescription.Rows(PrescriptionBindingSource.Position)("ExtData1") = ""
                            Me.ProductDataSet.prescription.Rows(PrescriptionBindingSource.Position)("ExtData2") = ""
                            Me.ProductDataSet.prescription.Rows(PrescriptionBindingSource.Position)("ExtData3") = ""
                            Me.ProductDataSet.prescription.Rows(PrescriptionBindingSource.Position)("ExtData4") = ""
                            Me.ProductDataSet.prescription.Rows(PrescriptionBindingSource.Position)("ExtData5") = ""
                            Me.ProductDataSet.prescription.Rows(PrescriptionBindingSource.Position)("PW1") = ""
                            ' LoadTime and SaveDate take DBNull instead of an empty string, which
                            ' leaves the date columns without a value.
                            Me.ProductDataSet.prescription.Rows(PrescriptionBindingSource.Position)("LoadTime") = System.DBNull.Value
                            Me.ProductDataSet.prescription.Rows(PrescriptionBindingSource.Position)("SaveDate") = System.DBNull.Value
                            ' FillBy loads only the ProductLog rows for this position number, so
                            ' other slots' history is untouched.
                            Me.ProductLogTableAdapter.FillBy(Me.ProductLogDataSet.ProductLog, PrescriptionBindingSource.Position)
                            If Me.ProductLogDataSet.ProductLog.Rows.Count > 0 Then
                                ' Delete on rows loaded from the database only marks them as
                                ' Deleted and keeps them in Rows, so the index loop from 0 to
                                ' Count-1 visits every row. For example, with 3 rows the loop
                                ' marks indices 0, 1 and 2, and Update then sends three deletes.
                                For i As Integer = 0 To Me.ProductLogDataSet.ProductLog.Rows.Count - 1
                                    Me.ProductLogDataSet.ProductLog.Rows(i).Delete()
                                Next
                                ' Update is called only when rows were loaded, and it pushes the
                                ' marked deletions to the database.
                                Me.ProductLogTableAdapter.Update(Me.ProductLogDataSet.ProductLog)
                            End If

                            Timer2.Start()
                            ' The new entry is added after the old log rows were removed, so it is
                            ' the one this position keeps. Position + 1 gives a 1-based number, so
                            ' grid position 4 is logged as product 5.
                            AddProductLog("删除产品：" + CStr(PrescriptionBindingSource.Position + 1) + "成功", (PrescriptionBindingSource.Position))
                            ' Name was set to "False" above, so this log line contains "False" and
                            ' not the product's former name.
                            AddLog(LoginName + "删除第" + CStr(PrescriptionBindingSource.Position + 1) + "个产品，" &
                                                    Me.ProductDataSet.prescription.Rows(PrescriptionBindingSource.Position)("Name") & "成功", Log_db.LogType.Program0)

                            ' Checked and OnDelComplete receive the same position that was
                            ' cleared, after all data and log changes are done.
                            Checked(PrescriptionBindingSource.Position)
                            OnDelComplete(PrescriptionBindingSource.Position)

                            加载.EEnabled = False
                            当前.EEnabled = True
                            新建.EEnabled = True
                            删除.EEnabled = False
                            ' Load and Delete stay disabled because the selected slot is now
                            ' empty; Current and New are enabled again.
                            PrescriptionDataGridView.Enabled = True
                        End If
                    End If
                Catch ex As Exception
                    ' Any failure shows the full exception text, and any fields already cleared on
                    ' the row stay cleared.
                    MessageBox.Show(ex.ToString)
                Finally
                    ' Finally closes the notice on success, on failure and after an early Return,
                    ' as long as the field holds a form.
                    If MessgForm IsNot Nothing Then
                        MessgForm.Close()
                    End If
                End Try
            ' This branch repeats the English steps one for one, so a change to one branch needs
            ' the same change in the other.
            Case Else
                Try
                    If Not IsNothing(DeleteAffirm) Then
                        Dim Affirm = DeleteAffirm.Invoke()
                        If Not Affirm Then Return
                    End If
                    ' As in the English branch, the null test must stay ahead of the "False" and
                    ' empty-string comparisons.
                    If Me.ProductDataSet.prescription.Rows(PrescriptionBindingSource.Position)(2) Is DBNull.Value Then
                        MessageBox.Show("列为空，请检查！", "提示")
                        Return
                    End If
                    If Me.ProductDataSet.prescription.Rows(PrescriptionBindingSource.Position)(2) = "False" Then
                        MessageBox.Show("列为空，请检查！", "提示")
                        Return
                    End If
                    If PrescriptionBindingSource.Position = DT(Addr).S Then
                        MessageBox.Show("产品正在生产中，不可进行删除操作！", "提示")
                        Return
                    ElseIf Me.ProductDataSet.prescription.Rows(PrescriptionBindingSource.Position)(2) = "" Then
                        MessageBox.Show("列为空，请检查！", "提示")
                        Return
                    Else
                        '确认是否删除
                        If MsgBox("确定是否要删除当前产品:" & Me.ProductDataSet.prescription.Rows(PrescriptionBindingSource.Position)("ProductID") & " ?", vbOKCancel, "提示") = vbOK Then

                            ' The old values are read here, before the clearing below, just as in
                            ' the English branch.
                            OnDelStart(PrescriptionBindingSource.Position, GetProductID((PrescriptionBindingSource.Position)), GetName((PrescriptionBindingSource.Position)), GetLoadTime((PrescriptionBindingSource.Position)),
                                       GetSaveTime((PrescriptionBindingSource.Position)))
                            MessgForm = New MessgForm
                            MessgForm.str = ("正在删除产品,请稍等...")
                            MessgForm.Show()
                            MessgForm.Refresh()

                            加载.EEnabled = False
                            当前.EEnabled = False
                            新建.EEnabled = False
                            删除.EEnabled = False

                            Me.ProductDataSet.prescription.Rows(PrescriptionBindingSource.Position)("Name") = "False"

                            Me.ProductDataSet.prescription.Rows(PrescriptionBindingSource.Position)("ProductID") = ""
                            Me.ProductDataSet.prescription.Rows(PrescriptionBindingSource.Position)("DT_Data") = ""
                            Me.ProductDataSet.prescription.Rows(PrescriptionBindingSource.Position)("HR_Data") = ""
                            Me.ProductDataSet.prescription.Rows(PrescriptionBindingSource.Position)("Saveer") = ""
                            Me.ProductDataSet.prescription.Rows(PrescriptionBindingSource.Position)("Loader") = ""
                            Me.ProductDataSet.prescription.Rows(PrescriptionBindingSource.Position)("ExtData1") = ""
                            Me.ProductDataSet.prescription.Rows(PrescriptionBindingSource.Position)("ExtData2") = ""
                            Me.ProductDataSet.prescription.Rows(PrescriptionBindingSource.Position)("ExtData3") = ""
                            Me.ProductDataSet.prescription.Rows(PrescriptionBindingSource.Position)("ExtData4") = ""
                            Me.ProductDataSet.prescription.Rows(PrescriptionBindingSource.Position)("ExtData5") = ""
                            Me.ProductDataSet.prescription.Rows(PrescriptionBindingSource.Position)("PW1") = ""
                            Me.ProductDataSet.prescription.Rows(PrescriptionBindingSource.Position)("LoadTime") = System.DBNull.Value
                            Me.ProductDataSet.prescription.Rows(PrescriptionBindingSource.Position)("SaveDate") = System.DBNull.Value
                            ' The ProductLog rows for this position are loaded, marked as Deleted
                            ' and written back the same way as in the English branch.
                            Me.ProductLogTableAdapter.FillBy(Me.ProductLogDataSet.ProductLog, PrescriptionBindingSource.Position)
                            If Me.ProductLogDataSet.ProductLog.Rows.Count > 0 Then
                                For i As Integer = 0 To Me.ProductLogDataSet.ProductLog.Rows.Count - 1
                                    Me.ProductLogDataSet.ProductLog.Rows(i).Delete()
                                Next
                                Me.ProductLogTableAdapter.Update(Me.ProductLogDataSet.ProductLog)
                            End If

                            Timer2.Start()
                            AddProductLog("删除产品：" + CStr(PrescriptionBindingSource.Position + 1) + "成功", (PrescriptionBindingSource.Position))
                            AddLog(LoginName + "删除第" + CStr(PrescriptionBindingSource.Position + 1) + "个产品，" &
                                                    Me.ProductDataSet.prescription.Rows(PrescriptionBindingSource.Position)("Name") & "成功", Log_db.LogType.Program0)

                            Checked(PrescriptionBindingSource.Position)
                            OnDelComplete(PrescriptionBindingSource.Position)

                            加载.EEnabled = False
                            当前.EEnabled = True
                            新建.EEnabled = True
                            删除.EEnabled = False
                            ' The final button states match the English branch: only Current and
                            ' New are enabled again.
                            PrescriptionDataGridView.Enabled = True
                        End If
                    End If
                Catch ex As Exception
                    MessageBox.Show(ex.ToString)
                Finally
                    ' The notice form is closed whichever way the Try block ends.
                    If MessgForm IsNot Nothing Then
                        MessgForm.Close()
                    End If
                End Try
        End Select
    End Sub
End Class
