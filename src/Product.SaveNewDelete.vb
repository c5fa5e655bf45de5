' Handles saving, importing and clearing rows of ProductDataSet.prescription, where a row index
' selects a prescription. Save1 writes the row at PLC.DT(Addr).S, NewProduct fills row Num with
' supplied data, and Del resets row Num. Each of them first raises a start event, then shows a
' MessgForm progress window and locks the grid or buttons while rows change. Each then logs the
' change and raises a completion event. Save1 pauses the Timer1 auto-save while it runs, and
' NewProduct and Del clear the ProductLog rows and start Timer2 after changing a row.
Imports System.Threading
Imports Kintai
Imports System.IO
Imports Kintai.DSComm
Imports Kintai.App
Imports Kintai.Repository
Partial Public Class Product
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Stores the values returned by Prescription_SaveDT and Prescription_SaveHR, along with the
    ''' current time, in the row indexed by PLC.DT(Addr).S. Saveing stays True for the whole call.
    ''' </summary>
    Public Sub Save1()
        Saveing = True
        Try
            ' Timer1 is stopped so an auto-save tick cannot start during this save, and the
            ' Finally block restarts it.
            Timer1.Stop()

            ' Both branches run the same steps, and only the progress and log text differ.
            Select Case SysLanguage
                Case Language.LanguageEnum.英文
                    AddProductLog("处方" + (PLC.DT(Addr).S + 1).ToString + "参数保存", PLC.DT(Addr).S)
                    OnSaveStart(PLC.DT(Addr).S, GetProductID, GetName(), GetLoadTime(), GetSaveTime())
                    MessgForm = New MessgForm
                    MessgForm.str = "Save prescription parameter"
                    MessgForm.Show()
                    MessgForm.Refresh()
                    ' The grid is locked so the selection cannot change while the row is being
                    ' written.
                    PrescriptionDataGridView.Enabled = False
                    ProductDataSet.prescription.Rows(PLC.DT(Addr).S).Item("DT_Data") = Prescription_SaveDT()
                    ProductDataSet.prescription.Rows(PLC.DT(Addr).S).Item("HR_Data") = Prescription_SaveHR()
                    ProductDataSet.prescription.Rows(PLC.DT(Addr).S).Item("SaveDate") = Now
                    ' PFUpdate1 runs only after all three columns have been assigned.
                    PFUpdate1()
                    PrescriptionDataGridView.Enabled = True
                    AddLog(Str(PLC.DT(Addr).S + 1) + "处方参数保存完成", Log_db.LogType.Program0)
                    OnSaveComplete(PLC.DT(Addr).S, GetProductID, GetName(), GetLoadTime(), GetSaveTime())
                Case Else
                    AddProductLog("处方" + (PLC.DT(Addr).S + 1).ToString + " Parameter save", PLC.DT(Addr).S)
                    OnSaveStart(PLC.DT(Addr).S, GetProductID, GetName(), GetLoadTime(), GetSaveTime())
                    MessgForm = New MessgForm
                    MessgForm.str = "处方参数保存中"
                    MessgForm.Show()
                    MessgForm.Refresh()
                    PrescriptionDataGridView.Enabled = False
                    ProductDataSet.prescription.Rows(PLC.DT(Addr).S).Item("DT_Data") = Prescription_SaveDT()
                    ProductDataSet.prescription.Rows(PLC.DT(Addr).S).Item("HR_Data") = Prescription_SaveHR()
                    ProductDataSet.prescription.Rows(PLC.DT(Addr).S).Item("SaveDate") = Now
                    PFUpdate1()
                    PrescriptionDataGridView.Enabled = True
                    AddLog(Str(PLC.DT(Addr).S + 1) + "处方参数保存完成", Log_db.LogType.Program0)
                    OnSaveComplete(PLC.DT(Addr).S, GetProductID, GetName(), GetLoadTime(), GetSaveTime())
            End Select
        Catch ex As Exception
            ' The exception is shown and not rethrown, so the Finally block still resets the
            ' state.
            MessageBox.Show(ex.ToString)
        Finally
            ' These steps run on success and on failure, so Saveing is cleared and the progress
            ' window closes.
            Saveing = False
            If MessgForm IsNot Nothing Then MessgForm.Close()
            If AutoSave_EN Then
                ' AutoSave_Delay is in seconds, so a value of 30 gives an interval of 30000 ms.
                Timer1.Interval = AutoSave_Delay * 1000
                Timer1.Start()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Copies imported data into row Num. If any check fails, the method returns with nothing
    ''' written, but the Finally block still runs.
    ''' </summary>
    Public Sub NewProduct(ByVal Num As Integer, ByVal Product_Name As String, ByVal Product_ID As String, ByVal DT_Data As String, ByVal HR_Data As String, ByVal SaveDate As Date)
        Try
            ' And evaluates every operand, so Product_Name must not be Nothing. Any failed check
            ' leaves the row unchanged.
            If IDChecked(Product_ID) And Product_Name.Length > 0 And Product_Name <> EmptyName Then
                ' When ID_EN is set, any row that already holds Product_ID blocks the import,
                ' including row Num itself.
                If ID_EN Then
                    For i = 0 To ProductDataSet.prescription.Rows.Count - 1
                        ' Rows whose ProductID is null are skipped before the comparison.
                        If ProductDataSet.prescription.Rows(i).Item("ProductID") IsNot DBNull.Value Then
                            If ProductDataSet.prescription.Rows(i).Item("ProductID") = Product_ID Then
                                Exit Sub
                            End If
                        End If
                    Next
                End If
                ' Name and ProductID are written only once every check has passed.
                ProductDataSet.prescription.Rows(Num).Item("Name") = Product_Name
                ProductDataSet.prescription.Rows(Num).Item("ProductID") = Product_ID
            Else
                Exit Sub
            End If
            OnSaveAsStart(PLC.DT(Addr).S, Num)
            MessgForm = New MessgForm
            MessgForm.str = "处方导入中"
            MessgForm.Show()
            MessgForm.Refresh()
            加载.EEnabled = False
            当前.EEnabled = False
            新建.EEnabled = False
            删除.EEnabled = False
            PrescriptionDataGridView.Enabled = False
            ProductDataSet.prescription.Rows(Num).Item("DT_Data") = DT_Data
            ProductDataSet.prescription.Rows(Num).Item("HR_Data") = HR_Data
            ProductDataSet.prescription.Rows(Num).Item("SaveDate") = SaveDate
            ' The log rows are fetched for the grid's selected position and then all of them are
            ' deleted.
            ProductLogTableAdapter.FillBy(Me.ProductLogDataSet.ProductLog, PrescriptionBindingSource.Position)
            If ProductLogDataSet.ProductLog.Rows.Count > 0 Then
                For i = 0 To ProductLogDataSet.ProductLog.Rows.Count - 1
                    ' Delete only marks the fetched rows, so the indexes stay valid during the
                    ' loop, and Update sends the deletions.
                    ProductLogDataSet.ProductLog.Rows(i).Delete()
                Next
                ProductLogTableAdapter.Update(Me.ProductLogDataSet.ProductLog)
            End If
            Timer2.Start()
            Checked(PrescriptionBindingSource.Position)
            ' An absent TEMP folder is skipped, so the logs and OnSaveAsComplete still follow.
            DeleteDir(Application.StartupPath + "\TEMP\" & Num)
            ' The current row's TEMP folder replaces the target's. For example, if the current row
            ' is 3 and Num is 7, TEMP\7 is deleted and then TEMP\3 is copied into it.
            If IO.Directory.Exists(Application.StartupPath + "\TEMP\" & PLC.DT(Addr).S) Then CopyDir(Application.StartupPath + "\TEMP\" & PLC.DT(Addr).S, Application.StartupPath + "\TEMP\" & Num)
            AddProductLog("处方" + (Num + 1).ToString + "参数导入完成", Num)
            AddLog(LoginName + "处方" + (Num + 1).ToString + "参数保存完成", Log_db.LogType.Program0)
            ' The event receives the source and target indexes and the product IDs of both rows.
            OnSaveAsComplete(PLC.DT(Addr).S, Num, GetProductID(PLC.DT(Addr).S), GetProductID(Num), GetName(Num), GetLoadTime(Num), GetSaveTime(Num))
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        Finally
            ' 加载 is enabled only when the selected row has a Name that is neither null nor empty.
            ' The other buttons and the grid are unlocked in every case.
            If ProductDataSet.prescription.Rows(PrescriptionBindingSource.Position).Item("Name") Is DBNull.Value Then
                加载.EEnabled = False
            Else
                加载.EEnabled = (ProductDataSet.prescription.Rows(PrescriptionBindingSource.Position).Item("Name") <> "")
            End If
            当前.EEnabled = True
            新建.EEnabled = True
            删除.EEnabled = True
            PrescriptionDataGridView.Enabled = True
            If MessgForm IsNot Nothing Then MessgForm.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Resets row Num to an empty prescription.
    ''' </summary>
    Public Sub Del(ByVal Num As Integer)
        Try
            ' Only indexes from 0 to 999 are accepted.
            If Num < 0 OrElse Num > 999 Then Exit Sub
            ' A row whose column 2 is null or equals EmptyName counts as already empty and is left
            ' as it is.
            If ProductDataSet.prescription.Rows(Num).Item(2) Is DBNull.Value Then Exit Sub
            If ProductDataSet.prescription.Rows(Num).Item(2) = EmptyName Then Exit Sub
            ' The row indexed by PLC.DT(Addr).S cannot be deleted.
            If Num = PLC.DT(Addr).S Then Exit Sub
            OnDelStart(Num, GetProductID(Num), GetName(Num), GetLoadTime(Num), GetSaveTime(Num))
            MessgForm = New MessgForm
            MessgForm.str = "处方删除中"
            MessgForm.Show()
            MessgForm.Refresh()
            加载.EEnabled = False
            当前.EEnabled = False
            新建.EEnabled = False
            删除.EEnabled = False
            ' Name becomes EmptyName, which is the marker the checks above use to treat a row as
            ' empty.
            ProductDataSet.prescription.Rows(Num).Item("Name") = EmptyName
            ProductDataSet.prescription.Rows(Num).Item("ProductID") = ""
            ProductDataSet.prescription.Rows(Num).Item("DT_Data") = ""
            ProductDataSet.prescription.Rows(Num).Item("HR_Data") = ""
            ProductDataSet.prescription.Rows(Num).Item("Saveer") = ""
            ProductDataSet.prescription.Rows(Num).Item("Loader") = ""
            ProductDataSet.prescription.Rows(Num).Item("LoadTime") = ""
            ProductDataSet.prescription.Rows(Num).Item("ExtData1") = ""
            ProductDataSet.prescription.Rows(Num).Item("ExtData2") = ""
            ProductDataSet.prescription.Rows(Num).Item("ExtData3") = ""
            ProductDataSet.prescription.Rows(Num).Item("ExtData4") = ""
            ProductDataSet.prescription.Rows(Num).Item("ExtData5") = ""
            ProductDataSet.prescription.Rows(Num).Item("SaveDate") = DBNull.Value
            ' LoadTime is assigned twice, and the final value is DBNull.
            ProductDataSet.prescription.Rows(Num).Item("LoadTime") = DBNull.Value
            ' As in NewProduct, the log rows for the selected grid position are deleted.
            ProductLogTableAdapter.FillBy(Me.ProductLogDataSet.ProductLog, PrescriptionBindingSource.Position)
            If ProductLogDataSet.ProductLog.Rows.Count > 0 Then
                For i = 0 To ProductLogDataSet.ProductLog.Rows.Count - 1
                    ProductLogDataSet.ProductLog.Rows(i).Delete()
                Next
                ProductLogTableAdapter.Update(Me.ProductLogDataSet.ProductLog)
            End If
            Timer2.Start()
            AddProductLog("处方" + (Num + 1).ToString + "参数已删除", Num)
            AddLog(LoginName + "处方" + (Num + 1).ToString + " " & ProductDataSet.prescription.Rows(Num).Item("Name") & "已删除", Log_db.LogType.Program0)
            Checked(PrescriptionBindingSource.Position)
            OnDelComplete(Num)
            加载.EEnabled = False
            当前.EEnabled = True
            新建.EEnabled = True
            删除.EEnabled = False
            PrescriptionDataGridView.Enabled = True
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        Finally
            ' Only the progress window is closed here.
            If MessgForm IsNot Nothing Then MessgForm.Close()
        End Try
    End Sub

End Class
