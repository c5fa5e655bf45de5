' Implements the right-click commands for a command list, plus the form's load and close handling
' for its image viewer. The list's rows live in DotTable of DJ_dbDataSet and are shown through
' DotTableBindingSource and DotTableDataGridView. Every method that changes rows brackets the
' change with Notes and Notes1 and saves with Save1. Each uses the binding source's Position as an
' index into DotTable.Rows, so the two must list rows in the same order. PasteStr is the clipboard
' that Copy and Cut fill and Insert and Paste read, and the ID column is renumbered to match row
' indices after inserts and deletes. Load needs a running PLC and an assigned Dis and CopyStr, and
' it sets LoadComp and starts Timer1 only after the image is drawn.
Imports Vision

Partial Public Class DJForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Scale from panel units to image pixels; DJForm_Load computes it from the panel's longer side
    ''' and applies it to both image dimensions.
    ''' </summary>
    Private te As Double
    ''' <summary>
    ''' Disposed in DJForm_FormClosed together with the viewer's image, so it cannot be used after
    ''' the form closes.
    ''' </summary>
    Public ImageBuffer As VisionImage
    ''' <summary>
    ''' Supplies the image height in DJForm_Load (L times te), while te itself is derived from
    ''' Panle.Width and Panle.Length.
    ''' </summary>
    Public L As Double
    ''' <summary>
    ''' Each value packs a row and a column as row*100+column. DJForm_Load reads Count and unpacks
    ''' every entry into 复制选项, so the list must be assigned before the form loads.
    ''' </summary>
    Public CopyStr As List(Of UInt32)
    ''' <summary>
    ''' Single-entry clipboard holding one row's 参数 text. It stays Nothing until the first Copy or
    ''' Cut.
    ''' </summary>
    Private PasteStr As String
#Region "右键功能"
    ''' <summary>
    ''' Opens the edit dialog in insert mode with no object, turns the dialog's result into a
    ''' parameter string with Dispensing.DJ_GetStr, and inserts it at the current Position. An empty
    ''' string inserts nothing, though Notes and Notes1 still run.
    ''' </summary>
    Private Sub InsertNewRow()
        Dim SF As New DJ_Edit_Form
        SF.SetUser(UserDJ)
        SF.Dis = Dis
        SF.Obj = Nothing
        SF.MyOption = DJ_Edit_Form._Option.插入 '创建新项目
        SF.MaxSpeed = MaxSpeed
        SF.ComboBox1.Items.Clear()
        ' The dropdown always starts with the first nine built-in command names in the current
        ' language, followed by every entry of EditStr.
        Select Case Language.SysLanguage
            Case Language.LanguageEnum.英文
                For i = 0 To 8
                    SF.ComboBox1.Items.Add(Dispensing.CmdStrE(i))
                Next
            Case Else
                For i = 0 To 8
                    SF.ComboBox1.Items.Add(Dispensing.CmdStr(i))
                Next
        End Select
        If EditStr.Count > 0 Then
            For i = 0 To EditStr.Count - 1
                SF.ComboBox1.Items.Add(EditStr(i))
            Next
        End If
        If SF.ShowDialog() = DialogResult.OK Then
            Dim s As String = Dispensing.DJ_GetStr(SF.Obj)
            Notes(DotTableDataGridView)
            If s <> "" Then
                ' The new row takes the current Position as its ID and is inserted at that index,
                ' so it lands above the previously current row.
                Dim M As DJ_dbDataSet.DotTableRow = DJ_dbDataSet.DotTable.NewRow
                M.ID = DotTableBindingSource.Position
                M.参数 = s
                ' Rows from Position onward are first parked at 10000+i and saved, so none of them
                ' holds the new row's ID or each other's while the table shifts.
                For i = DotTableBindingSource.Position To DotTableBindingSource.Count - 1
                    DJ_dbDataSet.DotTable.Rows(i)("ID") = 10000 + i
                Next
                Save1()
                ' Example: Position 2 with rows 0 to 4. Rows 2 to 4 are saved as 10002 to 10004,
                ' the new row goes in at index 2 with ID 2, and the following loop rewrites IDs
                ' from Position to the end so each equals its row index again.
                DJ_dbDataSet.DotTable.Rows.InsertAt(M, DotTableBindingSource.Position)
                For i = DotTableBindingSource.Position To DotTableBindingSource.Count - 1
                    DJ_dbDataSet.DotTable.Rows(i)("ID") = i
                Next
                Save1()
            End If
            Notes1(DotTableDataGridView)
        End If
    End Sub
    ''' <summary>
    ''' Same two-phase insertion as InsertNewRow, but with the clipboard text. If nothing has been
    ''' copied yet, no row is added, though Notes and Notes1 still run.
    ''' </summary>
    Private Sub Insert()
        Notes(DotTableDataGridView)
        If PasteStr IsNot Nothing Then
            Dim M As DJ_dbDataSet.DotTableRow = DJ_dbDataSet.DotTable.NewRow
            M.ID = DotTableBindingSource.Position
            M.参数 = PasteStr
            For i = DotTableBindingSource.Position To DotTableBindingSource.Count - 1
                DJ_dbDataSet.DotTable.Rows(i)("ID") = 10000 + i
            Next
            Save1()
            DJ_dbDataSet.DotTable.Rows.InsertAt(M, DotTableBindingSource.Position)
            For i = DotTableBindingSource.Position To DotTableBindingSource.Count - 1
                DJ_dbDataSet.DotTable.Rows(i)("ID") = i
            Next
            Save1()
        End If
        Notes1(DotTableDataGridView)
    End Sub
    ''' <summary>
    ''' Copies only the first selected row, and only its second cell (the 参数 text). It then enables
    ''' the paste and insert-from-clipboard items that DJForm_Load disables at start.
    ''' </summary>
    Private Sub Copy()
        If DotTableDataGridView.SelectedRows.Count > 0 Then
            PasteStr = CStr(DotTableDataGridView.SelectedRows(0).Cells(1).Value)
            粘贴ToolStripMenuItem1.Enabled = True
            粘贴.Enabled = True
            插入剪贴板ToolStripMenuItem1.Enabled = True
            插入剪贴板.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' Both language branches do the same work and differ only in the prompt text. The clipboard
    ''' text is taken from the first selected grid row, while the row removed is the one at the
    ''' binding source's Position.
    ''' </summary>
    Private Sub Cut()
        If Language.SysLanguage = Language.LanguageEnum.英文 Then
            If [MsgBox]("Whether delete the commands file,yon may can't restore." + vbCrLf + "Whether delete?", MsgBoxStyle.OkCancel, "Delete?") = MsgBoxResult.Ok Then
                If DotTableDataGridView.SelectedRows.Count > 0 Then
                    Notes(DotTableDataGridView)
                    PasteStr = CStr(DotTableDataGridView.SelectedRows(0).Cells(1).Value)
                    DotTableBindingSource.RemoveAt(DotTableBindingSource.Position)
                    Save1()
                    Notes1(DotTableDataGridView)
                    粘贴ToolStripMenuItem1.Enabled = True
                    粘贴.Enabled = True
                    插入剪贴板ToolStripMenuItem1.Enabled = True
                    插入剪贴板.Enabled = True
                    ' After a removal, rows from Position onward sit one index higher than their
                    ' ID cell (cell 0), so that cell is rewritten through the grid and saved
                    ' again. Example: removing index 1 of rows 0 to 3 leaves old rows 2 and 3 at
                    ' indices 1 and 2, which then get IDs 1 and 2.
                    If DotTableBindingSource.Count > 0 Then
                        For i = DotTableBindingSource.Position To DotTableBindingSource.Count - 1
                            DotTableDataGridView.Rows(i).Cells(0).Value = i
                        Next
                    End If
                    Save1()
                    Notes1(DotTableDataGridView)
                End If
            End If
        Else
            If [MsgBox]("是否删除指令文件，还原需要重新编辑指令，是否继续？", MsgBoxStyle.OkCancel, "删除确认？") = MsgBoxResult.Ok Then
                If DotTableDataGridView.SelectedRows.Count > 0 Then
                    Notes(DotTableDataGridView)
                    PasteStr = CStr(DotTableDataGridView.SelectedRows(0).Cells(1).Value)
                    DotTableBindingSource.RemoveAt(DotTableBindingSource.Position)
                    Save1()
                    Notes1(DotTableDataGridView)
                    粘贴ToolStripMenuItem1.Enabled = True
                    粘贴.Enabled = True
                    插入剪贴板ToolStripMenuItem1.Enabled = True
                    插入剪贴板.Enabled = True
                    If DotTableBindingSource.Count > 0 Then
                        For i = DotTableBindingSource.Position To DotTableBindingSource.Count - 1
                            DotTableDataGridView.Rows(i).Cells(0).Value = i
                        Next
                    End If
                    Save1()
                    Notes1(DotTableDataGridView)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Overwrites the current row's 参数 with the clipboard text instead of inserting. Only on an
    ''' empty list is a new row added, with ID equal to Count, which is 0 there. Rows.Add passes the
    ''' ID first and the text second, so it depends on the table's column order.
    ''' </summary>
    Private Sub Paste()
        If PasteStr IsNot Nothing Then
            If DotTableBindingSource.Count > 0 Then
                Notes(DotTableDataGridView)
                DJ_dbDataSet.DotTable.Rows(DotTableBindingSource.Position).Item("参数") = PasteStr
                Save1()
                Notes1(DotTableDataGridView)
            Else
                Notes(DotTableDataGridView)
                DJ_dbDataSet.DotTable.Rows.Add(DotTableBindingSource.Count, PasteStr)
                Save1()
                Notes1(DotTableDataGridView)
            End If
        End If
    End Sub
    ''' <summary>
    ''' With one selected row, the current row is removed. With several, comparing the ID cells of
    ''' the last and first entries of SelectedRows chooses between removing at Position and removing
    ''' at Position minus the selection count minus one, once per selected row. With no row
    ''' selected, nothing is removed, but the renumbering and both saves still run.
    ''' </summary>
    Private Sub Del()
        If Language.SysLanguage = Language.LanguageEnum.英文 Then
            If [MsgBox]("Whether delete the commands file,yon may can't restore." + vbCrLf + "Whether delete?", MsgBoxStyle.OkCancel, "Delete?") = MsgBoxResult.Ok Then
                If DotTableBindingSource.Count > 0 Then
                    Notes(DotTableDataGridView)
                    Select Case DotTableDataGridView.SelectedRows.Count
                        Case 1
                            DotTableBindingSource.RemoveAt(DotTableBindingSource.Position)
                        Case Is > 1
                            ' Example: Position 3 with three selected rows whose last entry has
                            ' the higher ID. Index 3 is removed three times, each removal pulling
                            ' the next row up into the same index, which deletes the rows that had
                            ' IDs 3, 4 and 5.
                            If CInt(DotTableDataGridView.SelectedRows(DotTableDataGridView.SelectedRows.Count - 1).Cells(0).Value) > CInt(DotTableDataGridView.SelectedRows(0).Cells(0).Value) Then
                                For i = 0 To DotTableDataGridView.SelectedRows.Count - 1
                                    DotTableBindingSource.RemoveAt(DotTableBindingSource.Position)
                                Next
                            Else
                                For i = 0 To DotTableDataGridView.SelectedRows.Count - 1
                                    DotTableBindingSource.RemoveAt(DotTableBindingSource.Position - DotTableDataGridView.SelectedRows.Count - 1)
                                Next
                            End If

                    End Select
                    Save1()
                    ' Same renumbering of cell 0 from Position onward as in Cut, skipped when the
                    ' list is now empty.
                    If DotTableBindingSource.Count > 0 Then
                        For i = DotTableBindingSource.Position To DotTableBindingSource.Count - 1
                            DotTableDataGridView.Rows(i).Cells(0).Value = i
                        Next
                    End If
                    Save1()
                    Notes1(DotTableDataGridView)
                End If
            End If
        Else
            If [MsgBox]("是否删除指令文件，还原需要重新编辑指令，是否继续？", MsgBoxStyle.OkCancel, "删除确认？") = MsgBoxResult.Ok Then
                If DotTableBindingSource.Count > 0 Then
                    Notes(DotTableDataGridView)
                    Select Case DotTableDataGridView.SelectedRows.Count
                        Case 1
                            DotTableBindingSource.RemoveAt(DotTableBindingSource.Position)
                        Case Is > 1
                            If CInt(DotTableDataGridView.SelectedRows(DotTableDataGridView.SelectedRows.Count - 1).Cells(0).Value) > CInt(DotTableDataGridView.SelectedRows(0).Cells(0).Value) Then
                                For i = 0 To DotTableDataGridView.SelectedRows.Count - 1
                                    DotTableBindingSource.RemoveAt(DotTableBindingSource.Position)
                                Next
                            Else
                                For i = 0 To DotTableDataGridView.SelectedRows.Count - 1
                                    DotTableBindingSource.RemoveAt(DotTableBindingSource.Position - DotTableDataGridView.SelectedRows.Count - 1)
                                Next
                            End If
                    End Select
                    Save1()
                    If DotTableBindingSource.Count > 0 Then
                        For i = DotTableBindingSource.Position To DotTableBindingSource.Count - 1
                            DotTableDataGridView.Rows(i).Cells(0).Value = i
                        Next
                    End If
                    Save1()
                    Notes1(DotTableDataGridView)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' The loop bound is taken once at the start, so removing index 0 that many times empties the
    ''' list. An empty list skips Notes, Save1 and Notes1 entirely.
    ''' </summary>
    Private Sub AllDel()
        If Language.SysLanguage = Language.LanguageEnum.英文 Then
            If [MsgBox]("Whether delete all commands file,yon may can't restore." + vbCrLf + "Whether delete?", MsgBoxStyle.OkCancel, "Delete?") = MsgBoxResult.Ok Then
                If DotTableBindingSource.Count > 0 Then
                    Notes(DotTableDataGridView)
                    For i = 0 To DotTableBindingSource.Count - 1
                        DotTableBindingSource.RemoveAt(0)
                    Next
                    Save1()
                    Notes1(DotTableDataGridView)
                End If
            End If
        Else
            If [MsgBox]("是否删除所有指令文件，还原需要重新编辑指令，是否继续？", MsgBoxStyle.OkCancel, "删除确认？") = MsgBoxResult.Ok Then
                If DotTableBindingSource.Count > 0 Then
                    Notes(DotTableDataGridView)
                    For i = 0 To DotTableBindingSource.Count - 1
                        DotTableBindingSource.RemoveAt(0)
                    Next
                    Save1()
                    Notes1(DotTableDataGridView)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Swaps only the 参数 values of the current row and the one above, so the IDs stay in index
    ''' order. Position itself does not change, so the current index now holds the other command.
    ''' The first row cannot move up.
    ''' </summary>
    Private Sub MoveUp()
        If DotTableBindingSource.Count = 0 Then Return
        If DotTableBindingSource.Position = 0 Then Return

        Notes(DotTableDataGridView)
        Dim Title As String = CStr(DJ_dbDataSet.DotTable.Rows(DotTableBindingSource.Position).Item("参数"))
        DJ_dbDataSet.DotTable.Rows(DotTableBindingSource.Position).Item("参数") = DJ_dbDataSet.DotTable.Rows(DotTableBindingSource.Position - 1).Item("参数")
        DJ_dbDataSet.DotTable.Rows(DotTableBindingSource.Position - 1).Item("参数") = Title
        Save1()
        Notes1(DotTableDataGridView)
    End Sub
    ''' <summary>
    ''' Mirror of MoveUp using the row below; the last row cannot move down.
    ''' </summary>
    Private Sub MoveDown()
        If DotTableBindingSource.Count = 0 Then Return
        If DotTableBindingSource.Position = DotTableBindingSource.Count - 1 Then Return

        Notes(DotTableDataGridView)
        Dim Title As String = CStr(DJ_dbDataSet.DotTable.Rows(DotTableBindingSource.Position).Item("参数"))
        DJ_dbDataSet.DotTable.Rows(DotTableBindingSource.Position).Item("参数") = DJ_dbDataSet.DotTable.Rows(DotTableBindingSource.Position + 1).Item("参数")
        DJ_dbDataSet.DotTable.Rows(DotTableBindingSource.Position + 1).Item("参数") = Title
        Save1()
        Notes1(DotTableDataGridView)
    End Sub
    ''' <summary>
    ''' Loads the current row's text into the dialog as an object via Dispensing.DJ_SetStr and opens
    ''' it in modify mode with the same dropdown as InsertNewRow. A cancelled dialog or an empty
    ''' result leaves the row untouched, and the dialog is disposed on every path.
    ''' </summary>
    Private Sub Edit()
        If DotTableDataGridView.Rows.Count <= 0 Then Return
        Dim SF As New DJ_Edit_Form
        SF.SetUser(UserDJ)
        SF.Obj = Dispensing.DJ_SetStr(CStr(DJ_dbDataSet.DotTable.Rows(DotTableBindingSource.Position).Item("参数")))
        SF.Dis = Dis
        SF.MyOption = DJ_Edit_Form._Option.修改 '更改项目
        SF.MaxSpeed = MaxSpeed
        SF.ComboBox1.Items.Clear()
        Select Case Language.SysLanguage
            Case Language.LanguageEnum.英文
                For i = 0 To 8
                    SF.ComboBox1.Items.Add(Dispensing.CmdStrE(i))
                Next
            Case Else
                For i = 0 To 8
                    SF.ComboBox1.Items.Add(Dispensing.CmdStr(i))
                Next
        End Select
        If EditStr.Count > 0 Then
            For i = 0 To EditStr.Count - 1
                SF.ComboBox1.Items.Add(EditStr(i))
            Next
        End If
        If SF.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Dim s As String = Dispensing.DJ_GetStr(SF.Obj)
            If s = "" Then
                SF.Dispose()
                Exit Sub
            End If
            Notes(DotTableDataGridView)
            DJ_dbDataSet.DotTable.Rows(DotTableBindingSource.Position).Item("参数") = s
            Save1()
            Notes1(DotTableDataGridView)
        End If
        SF.Dispose()
    End Sub
#End Region

#Region "点胶全屏显示器"
    ''' <summary>
    ''' True only from the end of a completed DJForm_Load until the form closes.
    ''' </summary>
    Private LoadComp As Boolean
    ''' <summary>
    ''' Stops the timer first. It then clears the viewer's ROI and the image's overlays before
    ''' disposing that image, the viewer and ImageBuffer.
    ''' </summary>
    Private Sub DJForm_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Timer1.Stop()
        Dis = Nothing
        LoadComp = False
        ImageViewer1.Roi.Clear()
        ImageViewer1.Image.Overlays.Default.Clear()
        ImageViewer1.Image.Dispose()
        ImageViewer1.Dispose()
        ImageBuffer.Dispose()
    End Sub
    ''' <summary>
    ''' Does nothing in the designer. If the PLC is not running, the form closes before any setup.
    ''' Otherwise Dis must already be set, since its ProgramNum is passed to PLC.SetManualNum first.
    ''' </summary>
    Private Sub DJForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        If Not DesignMode Then
            If PLC.PLCRun = False Then

                Me.Close()
                Exit Sub
            End If
            PLC.SetManualNum(Me, Dis.ProgramNum)
            DotTableDataGridView.Focus()
            LoadComp = False
            ' The viewer starts zoomed to fit with the pointer tool. The paste,
            ' insert-from-clipboard, undo and redo entries start disabled, and a Copy or Cut
            ' re-enables the paste and insert ones.
            ImageViewer1.ZoomToFit = True
            自适应.Checked = True
            ImageViewer1.ActiveTool = ImageViewer.ViewerTools.Pointer
            选择.Checked = True
            移动.Checked = False
            粘贴ToolStripMenuItem1.Enabled = False
            粘贴.Enabled = False
            插入剪贴板ToolStripMenuItem1.Enabled = False
            插入剪贴板.Enabled = False
            恢复ToolStripMenuItem1.Enabled = False
            重做ToolStripMenuItem1.Enabled = False
            ' Each packed value is shown as row-column, and the first option is preselected.
            ' Example: 1203 gives 12 from the integer division and 3 from Mod, shown as 12-3.
            If CopyStr.Count > 0 Then
                复制到.Visible = True
                复制选项.Visible = True
                复制选项.Items.Clear()
                For i = 0 To CopyStr.Count - 1
                    复制选项.Items.Add("以行列排序＿" + CType(CopyStr(i) \ 100, String) + "-" + CType(CopyStr(i) Mod 100, String))
                Next
                复制选项.SelectedIndex = 0
            Else
                复制到.Visible = False
                复制选项.Visible = False
            End If
            ImageViewer1.Roi.Clear()


            ' The table is read before Position is set to the first row and before the image is
            ' sized and drawn from it.
            ReadXml()

            If DotTableBindingSource.Count > 0 Then
                DotTableBindingSource.Position = 0
            End If
            ' te maps the longer panel side to 1000 pixels. Example: Width 400 and Length 200 give
            ' te = 2.5, so the image is 1000 wide. With no panel size te stays as it is.
            If Me.Panle.Width > Me.Panle.Length Then
                te = 1000 / Me.Panle.Width
            ElseIf Me.Panle.Length > 0 Then
                te = 1000 / Me.Panle.Length
            End If

            ' Example: Width 400, L 200 and te 2.5 give a 1000 by 500 image.
            ImageViewer1.Image.SetSize(CInt(Me.Panle.Width * te), CInt(Me.L * te))

            DrawImage(ImageViewer1)

            ' LoadComp is set and the timer started only once the image has been sized and drawn.
            LoadComp = True
            Timer1.Start()
        End If
    End Sub
#End Region

End Class
