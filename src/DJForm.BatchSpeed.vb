' Batch edits and keyboard shortcuts for the dispensing program table DJ_dbDataSet.DotTable, shown
' in DotTableDataGridView. Both bulk edits call Notes on the grid before changing rows and Notes1
' after. Each bulk edit then reports completion in English or the other system language. Every
' shortcut checks the Enabled state of its matching form control first, so a command disabled
' there cannot be reached from the keyboard either.
Imports Language

Partial Public Class DJForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Passed unchanged to Auto as its second argument when the auto-generate button is confirmed.
    ''' </summary>
    Public Auto_Type As Type
    ''' <summary>
    ''' Minimum user level that User must reach before any grid keyboard shortcut is handled.
    ''' </summary>
    Public UserDJ As Module1._User

    Private Sub 自动生成路径_Click(sender As Object, e As EventArgs) Handles 自动生成路径.Click
        ' Both branches run the same steps; only the prompt, caption and completion strings depend
        ' on the language.
        Select Case Language.SysLanguage
            Case LanguageEnum.英文
                ' A result of 1 is MsgBoxResult.Ok, so Cancel leaves the table and the saved data
                ' untouched.
                If MsgBox(C_Init_frmDJ_002_MsgBoxClick_004_X, MsgBoxStyle.OkCancel, C_Init_F_ModbusTCP_004_X) = 1 Then
                    Dim table As DataTable
                    Notes(DotTableDataGridView)
                    table = DJ_dbDataSet.DotTable
                    Auto(table, Auto_Type)
                    ' Called after Auto has changed the table and before Notes1, so it sees the
                    ' generated rows.
                    WriteXml()
                    Notes1(DotTableDataGridView)
                    MsgBox(C_Init_frmDJ_002_MsgBoxClick_004_X1, 0, C_Init_F_ModbusTCP_004_X1)
                End If
            Case Else
                ' Same confirm-generate-save sequence as the English branch, with the other
                ' language's strings.
                If MsgBox(C_Init_frmDJ_002_MsgBoxClick_004_Z, MsgBoxStyle.OkCancel, C_Init_F_ModbusTCP_004_Z) = 1 Then
                    Dim table As DataTable
                    Notes(DotTableDataGridView)
                    table = DJ_dbDataSet.DotTable
                    Auto(table, Auto_Type)
                    WriteXml()
                    Notes1(DotTableDataGridView)
                    MsgBox(C_Init_frmDJ_002_MsgBoxClick_004_Z1, 0, C_Init_F_ModbusTCP_004_Z1)
                End If
        End Select

    End Sub

    Private Sub 批量修改点胶速度_Click(sender As Object, e As EventArgs) Handles 批量修改点胶速度.Click
        ' An empty program has no row range to choose from, so the dialog is never opened.
        If DotTableBindingSource.Count <= 0 Then Exit Sub
        Dim batchForm As New BatchChangeForm
        batchForm.MeOption = BatchChangeForm._Option.速度
        batchForm.Dis = Dis
        ' Max is the last valid row index, so 5 rows give 4; this bounds the range the dialog can
        ' return.
        batchForm.Max = DotTableBindingSource.Count - 1
        ' A result of 1 is DialogResult.OK; any other result skips all edits but still reaches
        ' Dispose.
        If batchForm.ShowDialog = 1 Then
            Notes(DotTableDataGridView)
            ' The range is inclusive at both ends, so SartDot 2 and EndDot 4 update rows 2, 3 and
            ' 4.
            For i As Integer = batchForm.SartDot To batchForm.EndDot
                ' Column 1 holds the instruction text. Each case parses it into its own type,
                ' overwrites Speed and writes the re-serialized text back. Rows of any other type,
                ' or whose text ToObj rejects, keep their original text.
                Select Case Dispensing.DJ_GetType(DotTableDataGridView.Rows(i).Cells(1).Value)
                    Case Dispensing.DJ_Type.直线
                        Dim obj As New Dispensing.DJ_Line
                        If obj.ToObj(DotTableDataGridView.Rows(i).Cells(1).Value) Then
                            obj.Speed = batchForm.Value
                            DotTableDataGridView.Rows(i).Cells(1).Value = obj.ToString
                        End If
                    Case Dispensing.DJ_Type.组合直线
                        Dim obj As New Dispensing.DJ_GroupLine
                        If obj.ToObj(DotTableDataGridView.Rows(i).Cells(1).Value) Then
                            obj.Speed = batchForm.Value
                            DotTableDataGridView.Rows(i).Cells(1).Value = obj.ToString
                        End If
                    Case Dispensing.DJ_Type.圆弧_三点
                        Dim obj As New Dispensing.DJ_Arc_Pass
                        If obj.ToObj(DotTableDataGridView.Rows(i).Cells(1).Value) Then
                            obj.Speed = batchForm.Value
                            DotTableDataGridView.Rows(i).Cells(1).Value = obj.ToString
                        End If
                    Case Dispensing.DJ_Type.圆弧_圆心
                        Dim obj As New Dispensing.DJ_Arc_Cen
                        If obj.ToObj(DotTableDataGridView.Rows(i).Cells(1).Value) Then
                            obj.Speed = batchForm.Value
                            DotTableDataGridView.Rows(i).Cells(1).Value = obj.ToString
                        End If
                    Case Dispensing.DJ_Type.曲线点
                        Dim obj As New Dispensing.DJ_Curve
                        If obj.ToObj(DotTableDataGridView.Rows(i).Cells(1).Value) Then
                            obj.Speed = batchForm.Value
                            DotTableDataGridView.Rows(i).Cells(1).Value = obj.ToString
                        End If
                    Case Dispensing.DJ_Type.曲线结束点
                        Dim obj As New Dispensing.DJ_Curve_End
                        If obj.ToObj(DotTableDataGridView.Rows(i).Cells(1).Value) Then
                            obj.Speed = batchForm.Value
                            DotTableDataGridView.Rows(i).Cells(1).Value = obj.ToString
                        End If
                End Select
            Next
            Notes1(DotTableDataGridView)
            Select Case Language.SysLanguage
                Case LanguageEnum.英文
                    MsgBox(C_Init_frmDJ_002_批量修改速度_Click_004_X, 0, C_Init_F_ModbusTCP_004_X1)
                Case Else
                    MsgBox(C_Init_frmDJ_002_批量修改速度_Click_004_Z, 0, C_Init_F_ModbusTCP_004_Z1)
            End Select
        End If
        ' Reached whether or not the dialog was confirmed, so the dialog is released in both
        ' cases.
        batchForm.Dispose()
    End Sub

    Private Sub DotTableDataGridView_KeyDown(sender As Object, e As KeyEventArgs) Handles DotTableDataGridView.KeyDown
        ' Editing shortcuts need both the user level and Manual to be true for the current program
        ' number.
        If User >= UserDJ And Manual(Dis.ProgramNum) Then
            ' Ctrl and Shift are tested independently, so Ctrl+Shift+Up still reaches the move-up
            ' branch below.
            If (e.Modifiers And Keys.Control) = Keys.Control Then
                Select Case CType(e.KeyCode, Windows.Forms.Keys)
                    Case Keys.N
                        If 新建.Enabled Then NewRow()
                    Case Keys.I
                        If 插入新指令.Enabled Then InsertNewRow()
                    Case Keys.X
                        If 剪切.Enabled Then Cut()
                    Case Keys.C
                        If 复制.Enabled Then Copy()
                    Case Keys.V
                        If 粘贴.Enabled Then Paste()
                    Case Keys.Z
                        If 插入剪贴板.Enabled Then Insert()
                    Case Keys.U
                        If 恢复.Enabled Then Restore(DJ_dbDataSet.DotTable)
                    Case Keys.R
                        If 重做.Enabled Then Redo(DJ_dbDataSet.DotTable)
                End Select
            End If

            If (e.Modifiers And Keys.Shift) = Keys.Shift Then
                Select Case CType(e.KeyCode, Windows.Forms.Keys)
                    Case Keys.Up
                        If 上移.Enabled Then MoveUp()
                    Case Keys.Down
                        If 下移.Enabled Then MoveDown()
                End Select
            End If
            ' Delete is checked without regard to modifiers, so Shift+Delete or Ctrl+Delete also
            ' deletes.
            If e.KeyCode = Keys.Delete Then
                If 删除.Enabled Then Del()
            End If
        End If
        ' Enter opens editing on user level alone, even when Manual is false for the current
        ' program.
        If User >= UserDJ Then
            If e.KeyCode = Keys.Enter Then
                If 修改.Enabled Then Edit()
            End If
        End If

    End Sub
End Class
