' Keeps the dot table of DJForm editable with a ten-step undo/redo history, fills it from CAD
' results, and saves it to per-product recovery XML and .DJ program files. Each edit made through
' NewRow calls Notes to snapshot the grid before the change into TableData, then Notes1 to
' snapshot it after the change into TableData1, both at slot DeleteCount. Restore replays the
' before-snapshot and moves DeleteCount back; Redo moves it forward and replays the
' after-snapshot. DeleteCount is the shared cursor, with -1 meaning nothing to undo, and the 恢复
' and 重做 menu items are enabled from its position. ReadXml and WriteXml run under Dis.ReadLock,
' and WriteXml copies the same table to every follower head in Dis.FollowDis and sets UpDate on
' each.
Imports System.IO

Partial Public Class DJForm
    Inherits System.Windows.Forms.Form

    Public EditStr As List(Of String) '自定义命令的容器
    ''' <summary>
    ''' Used as the speed of every vision row in CAD_Auto and passed to the edit form in NewRow.
    ''' </summary>
    Public MaxSpeed As Double '最大的开放速度
    ''' <summary>
    ''' In CAD_Auto, Vision_EN adds the mark-point rows, and Adjust_EN also adds the second mark
    ''' with adjustment switched on.
    ''' </summary>
    Public Vision_EN, Adjust_EN As Boolean
    ''' <summary>
    ''' Index of the latest undoable step in TableData/TableData1; -1 means there is none, and Notes
    ''' caps it at 9.
    ''' </summary>
    Private DeleteCount As Integer = -1 '删除标记
    ''' <summary>
    ''' Set to True only for the duration of Notes, Notes1 and a Restore or Redo that passes its
    ''' guard.
    ''' </summary>
    Private DeleteTag As Boolean '删除的指针
    ''' <summary>
    ''' Ten slots each (0 to 9); TableData holds the grid as it was before each edit and TableData1
    ''' as it was after, paired by slot index.
    ''' </summary>
    Private ReadOnly TableData(9), TableData1(9) As Table

    ''' <summary>
    ''' Rebuilds the program from a CAD result list: it empties the bound rows, then appends an init
    ''' row, the optional vision rows and one row per recognised CAD entry. Each row's ID is the row
    ''' count at the moment it is added. Nothing happens at all when Result is empty.
    ''' </summary>
    Private Sub CAD_Auto(ByRef sourceDataTable As DataTable, ByVal Result As List(Of Object))
        Dim DJ_Init_Ptr As Dispensing.DJ_Init
        Dim DJ_Vision_Ptr1 As Dispensing.DJ_Vision1
        Dim DJ_Vision_Ptr2 As Dispensing.DJ_Vision2
        '创建CAD文件检索结果
        If Result.Count > 0 Then
            Dim DJ_Start_Ptr As Dispensing.DJ_Start
            Dim DJ_End_Ptr As Dispensing.DJ_End
            Dim DJ_Actuate_Ptr As Dispensing.DJ_Actuate
            Dim DJ_Curve_Ptr As Dispensing.DJ_Curve
            Dim DJ_Curve_End_Ptr As Dispensing.DJ_Curve_End
            '清空
            For i As Integer = 0 To DotTableBindingSource.Count - 1
                ' Always removes index 0; the loop bound is read once, so this empties the binding
                ' source whatever its starting count.
                DotTableBindingSource.RemoveAt(0)
            Next i
            Save1()
            '添加数据
            '初始化
            DJ_Init_Ptr.Vel = 100
            DJ_Init_Ptr.Altimetry_limit = 1
            DJ_Init_Ptr.CornerRadial = 0
            DJ_Init_Ptr.DataInti = Dispensing.DataInit_Type.不初始化
            ' Header row with fixed defaults: velocity 100, altimetry limit 1, corner radius 0 and
            ' no data initialisation.
            sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, DJ_Init_Ptr.ToString)
            If Vision_EN Then
                Dim DataStr, DataStr1 As String
                '视觉点1
                DJ_Vision_Ptr1.T_Num = 0
                DJ_Vision_Ptr1.X = Panle.Mark_X1
                DJ_Vision_Ptr1.Y = Panle.Mark_Y1
                DJ_Vision_Ptr1.Speed = MaxSpeed
                DJ_Vision_Ptr1.Delay = 100
                DataStr = DJ_Vision_Ptr1.ToString
                sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, DJ_Vision_Ptr1.ToString)
                ' The adjusting second mark is added only with Adjust_EN, but the non-adjusting
                ' one below is added whenever vision is on. With both flags set, the rows are
                ' init, mark 1, mark 2 with Adjust_EN=1 and mark 2 with Adjust_EN=0.
                If Adjust_EN Then
                    '视觉点2
                    DJ_Vision_Ptr2.T_Num = 1
                    DJ_Vision_Ptr2.X = Panle.Mark_X2
                    DJ_Vision_Ptr2.Y = Panle.Mark_Y2
                    DJ_Vision_Ptr2.Adjust_EN = 1
                    DJ_Vision_Ptr2.Speed = MaxSpeed
                    DJ_Vision_Ptr2.Delay = 100
                    DataStr1 = DJ_Vision_Ptr2.ToString
                    sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, DJ_Vision_Ptr2.ToString)
                End If
                '可视点
                DJ_Vision_Ptr2.T_Num = 1
                DJ_Vision_Ptr2.X = Panle.Mark_X2
                DJ_Vision_Ptr2.Y = Panle.Mark_Y2
                DJ_Vision_Ptr2.Adjust_EN = 0
                DJ_Vision_Ptr2.Speed = MaxSpeed
                DJ_Vision_Ptr2.Delay = 100
                DataStr1 = DJ_Vision_Ptr2.ToString
                sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, DJ_Vision_Ptr2.ToString)
            End If
            For i As Integer = 0 To Result.Count - 1
                ' Select Case True takes the first matching type; an entry of any other type is
                ' skipped without adding a row.
                Select Case True
                    Case TypeOf Result(i) Is Dispensing.DJ_Start
                        DJ_Start_Ptr = CType(Result(i), Dispensing.DJ_Start)
                        sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, DJ_Start_Ptr.ToString)
                    Case TypeOf Result(i) Is Dispensing.DJ_End
                        DJ_End_Ptr = CType(Result(i), Dispensing.DJ_End)
                        sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, DJ_End_Ptr.ToString)
                    Case TypeOf Result(i) Is Dispensing.DJ_Actuate
                        DJ_Actuate_Ptr = CType(Result(i), Dispensing.DJ_Actuate)
                        sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, DJ_Actuate_Ptr.ToString)
                    Case TypeOf Result(i) Is Dispensing.DJ_Curve
                        DJ_Curve_Ptr = CType(Result(i), Dispensing.DJ_Curve)
                        sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, DJ_Curve_Ptr.ToString)
                    Case TypeOf Result(i) Is Dispensing.DJ_Curve_End
                        DJ_Curve_End_Ptr = CType(Result(i), Dispensing.DJ_Curve_End)
                        sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, DJ_Curve_End_Ptr.ToString)
                End Select
            Next
        End If
    End Sub

    ''' <summary>
    ''' 导入点胶文件
    ''' </summary>
    Public Sub ReadXml()
        Try
            SyncLock Dis.ReadLock
                ' Renames an un-numbered recovery file to the "&0" name when EditNum is 0, so the
                ' load below finds it. File.Move throws if the numbered file already exists, which
                ' lands in the Catch and skips the load.
                If Dis.EditNum = 0 AndAlso IO.File.Exists(AppDataPath & "\Data\Recovery\" & DT(Product1.Addr).S & "\" & Dis.iDMC & ".xml") Then
                    'File.Move()–>移动文件
                    File.Move(AppDataPath & "\Data\Recovery\" & DT(Product1.Addr).S & "\" & Dis.iDMC & ".xml", AppDataPath & "\Data\Recovery\" & DT(Product1.Addr).S & "\" & Dis.iDMC & "&" & Dis.EditNum & ".xml")
                End If
                ' Loads the saved table if a recovery file exists for this head and edit number;
                ' otherwise it creates one from the current table, so the next call loads it.
                If IO.File.Exists(AppDataPath & "\Data\Recovery\" & DT(Product1.Addr).S & "\" & Dis.iDMC & "&" & Dis.EditNum & ".xml") Then
                    DJ_dbDataSet.DotTable.Clear() '清空表结构
                    DJ_dbDataSet.DotTable.ReadXml(AppDataPath & "\Data\Recovery\" & DT(Product1.Addr).S & "\" & Dis.iDMC & "&" & Dis.EditNum & ".xml")
                Else
                    DJ_dbDataSet.DotTable.WriteXml(AppDataPath & "\Data\Recovery\" & DT(Product1.Addr).S & "\" & Dis.iDMC & "&" & Dis.EditNum & ".xml")
                End If
            End SyncLock
        Catch Ex As Exception
            MsgBox(Ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' 保存现在的点胶文件
    ''' </summary>
    Public Sub WriteXml()
        Try
            SyncLock Dis.ReadLock
                ' Writes the same table twice, to the recovery XML that ReadXml reads back and to
                ' the .DJ program file; both names carry Dis.EditNum, with "&" and "_" as the
                ' respective separators.
                DJ_dbDataSet.DotTable.WriteXml(AppDataPath & "\Data\Recovery\" & DT(Product1.Addr).S & "\" & Dis.iDMC & "&" & Dis.EditNum & ".xml")
                ' The head reloads its program from this file when UpDate is set (Dispensing.ReadXml).
                DJ_dbDataSet.DotTable.WriteXml(AppDataPath & "\DJ\" & DT(Product1.Addr).S & "\" & Dis.iDMC & "_" & Dis.EditNum & ".DJ")
                Dis.UpDate = True
            End SyncLock
            ' Followers receive the leader's table under their own iDMC but with the leader's
            ' EditNum. Each follower's lock is taken and released in turn after the leader's lock
            ' is released, and an exception stops the remaining followers.
            If Dis.FollowDis.Count > 0 Then
                '处理从动协作
                For i As Integer = 0 To Dis.FollowDis.Count - 1
                    SyncLock PLC.Dis(Dis.FollowDis(i)).ReadLock
                        ' A follower's un-numbered recovery file is deleted rather than renamed,
                        ' because its numbered file is overwritten with the leader's table right
                        ' after.
                        If Dis.EditNum = 0 AndAlso IO.File.Exists(AppDataPath & "\Data\Recovery\" & DT(Product1.Addr).S & "\" & PLC.Dis(Dis.FollowDis(i)).iDMC & ".xml") Then
                            IO.File.Delete(AppDataPath & "\Data\Recovery\" & DT(Product1.Addr).S & "\" & PLC.Dis(Dis.FollowDis(i)).iDMC & ".xml")
                        End If
                        DJ_dbDataSet.DotTable.WriteXml(AppDataPath & "\Data\Recovery\" & DT(Product1.Addr).S & "\" & PLC.Dis(Dis.FollowDis(i)).iDMC & "&" & Dis.EditNum & ".xml")
                        DJ_dbDataSet.DotTable.WriteXml(AppDataPath & "\DJ\" & DT(Product1.Addr).S & "\" & PLC.Dis(Dis.FollowDis(i)).iDMC & "_" & Dis.EditNum & ".DJ")
                        PLC.Dis(Dis.FollowDis(i)).UpDate = True
                    End SyncLock
                Next i
            End If
        Catch Ex As Exception
            MsgBox(Ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Takes the before-edit snapshot: it advances DeleteCount and copies each grid row's first two
    ''' cells, as ID and 参数, into TableData(DeleteCount). It must run before the table changes, and
    ''' Notes1 must follow once the change is made.
    ''' </summary>
    Private Sub Notes(ByVal sourceDataTable As DataGridView)
        DeleteTag = True
        ' Room is left here: for example, DeleteCount 2 becomes 3 and slots 3 to 9 are wiped,
        ' which drops any redo steps left behind by earlier undos.
        If DeleteCount < TableData.Count - 1 Then
            DeleteCount += 1
            '清除缓存
            For j As Integer = DeleteCount To TableData.Count - 1
                TableData(j).Rows = Nothing
            Next
            '记录撤回
            If (sourceDataTable.Rows.Count > 0) Then
                ' With an empty grid the slot's Rows stay Nothing, and Restore treats that as an
                ' empty table to return to.
                ReDim TableData(DeleteCount).Rows(sourceDataTable.Rows.Count - 1)
                For i As Integer = 0 To sourceDataTable.Rows.Count - 1
                    TableData(DeleteCount).Rows(i).ID = CInt(sourceDataTable.Rows(i).Cells(0).Value)
                    TableData(DeleteCount).Rows(i).参数 = sourceDataTable.Rows(i).Cells(1).Value
                Next i
            End If
        Else
            ' History is full: shifting both arrays down one slot drops the oldest pair in slot 0,
            ' and the new snapshot goes into slot 9, so at most ten steps can be undone.
            DeleteCount = TableData.Count - 1
            '移动数据
            For j As Integer = 1 To TableData.Count - 1
                TableData(j - 1) = TableData(j)
                TableData1(j - 1) = TableData1(j)
            Next
            '数据最后一个数组清0
            TableData(TableData.Count - 1).Rows = Nothing
            '记录撤回
            If (sourceDataTable.Rows.Count > 0) Then
                ReDim TableData(DeleteCount).Rows(sourceDataTable.Rows.Count - 1)
                For i As Integer = 0 To sourceDataTable.Rows.Count - 1
                    TableData(DeleteCount).Rows(i).ID = CInt(sourceDataTable.Rows(i).Cells(0).Value)
                    TableData(DeleteCount).Rows(i).参数 = sourceDataTable.Rows(i).Cells(1).Value
                Next i
            End If
        End If
        DeleteTag = False
    End Sub
    ''' <summary>
    ''' Takes the after-edit snapshot into TableData1 at the DeleteCount that Notes just set and
    ''' clears the later slots so Redo stops here. It then enables undo and disables redo.
    ''' </summary>
    Private Sub Notes1(ByVal sourceDataTable As DataGridView)
        DeleteTag = True
        If DeleteCount <= TableData1.Count - 1 Then
            For j1 As Integer = DeleteCount To TableData1.Count - 1
                TableData1(j1) = Nothing
            Next
            '记录撤回
            If (sourceDataTable.Rows.Count > 0) Then
                ReDim TableData1(DeleteCount).Rows(sourceDataTable.Rows.Count - 1)
                For i As Integer = 0 To sourceDataTable.Rows.Count - 1
                    TableData1(DeleteCount).Rows(i).ID = CInt(sourceDataTable.Rows(i).Cells(0).Value)
                    TableData1(DeleteCount).Rows(i).参数 = sourceDataTable.Rows(i).Cells(1).Value
                Next i
            End If
        End If
        恢复ToolStripMenuItem1.Enabled = True
        重做ToolStripMenuItem1.Enabled = False
        DeleteTag = False
    End Sub
    ''' <summary>
    ''' Undo: replays TableData(DeleteCount) into the table and then moves DeleteCount back one.
    ''' Existing rows are overwritten in place, and only the difference in row count is removed or
    ''' added.
    ''' </summary>
    Private Sub Restore(ByRef sourceDataTable As DataTable)
        '恢复到必要位置
        If DeleteCount >= 0 Then
            DeleteTag = True
            If (TableData(DeleteCount).Rows IsNot Nothing) Then
                Select Case True
                    ' Example: with 5 current rows and 3 saved, rows 0 to 2 are overwritten, then
                    ' the loop runs for i = 3 and 4 and removes index 3 twice, since each removal
                    ' shifts the next surplus row into that index.
                    Case sourceDataTable.Rows.Count > TableData(DeleteCount).Rows.Count
                        '原来的数量少
                        '修改旧数量数据
                        For i = 0 To TableData(DeleteCount).Rows.Count - 1
                            sourceDataTable.Rows(i)("ID") = TableData(DeleteCount).Rows(i).ID
                            sourceDataTable.Rows(i)("参数") = TableData(DeleteCount).Rows(i).参数
                        Next i
                        '删除多余数量
                        For i = TableData(DeleteCount).Rows.Count To sourceDataTable.Rows.Count - 1
                            DotTableBindingSource.RemoveAt(TableData(DeleteCount).Rows.Count)
                        Next
                    Case sourceDataTable.Rows.Count = TableData(DeleteCount).Rows.Count
                        '无变化
                        '修改旧数量数据
                        For i = 0 To TableData(DeleteCount).Rows.Count - 1
                            sourceDataTable.Rows(i)("ID") = TableData(DeleteCount).Rows(i).ID
                            sourceDataTable.Rows(i)("参数") = TableData(DeleteCount).Rows(i).参数
                        Next i
                    Case sourceDataTable.Rows.Count < TableData(DeleteCount).Rows.Count
                        '原来多
                        Dim Count As Integer = sourceDataTable.Rows.Count
                        '创建缺少数量
                        For i = Count To TableData(DeleteCount).Rows.Count - 1
                            ' Placeholder rows are added first so the overwrite loop below can
                            ' reach every saved index.
                            sourceDataTable.Rows.Add(i, "")
                        Next
                        '修改旧数量数据
                        For i = 0 To TableData(DeleteCount).Rows.Count - 1
                            sourceDataTable.Rows(i)("ID") = TableData(DeleteCount).Rows(i).ID
                            sourceDataTable.Rows(i)("参数") = TableData(DeleteCount).Rows(i).参数
                        Next i
                End Select
            Else
                ' A snapshot with no rows means the table was empty before the edit, so undo
                ' empties it.
                If sourceDataTable.Rows.Count > 0 Then
                    '清空数据
                    For j As Integer = 0 To sourceDataTable.Rows.Count - 1
                        DotTableBindingSource.RemoveAt(0)
                    Next
                End If
            End If
            Save1()
            ' Redo becomes available because TableData1 still holds the step just undone; at -1
            ' there is nothing left to undo.
            DeleteCount -= 1
            重做ToolStripMenuItem1.Enabled = True
            If DeleteCount = -1 Then
                恢复ToolStripMenuItem1.Enabled = False
            End If
            DeleteTag = False
        End If
    End Sub
    ''' <summary>
    ''' Redo: moves DeleteCount forward and replays TableData1 at that slot, using the same
    ''' overwrite, trim and extend scheme as Restore. The guard keeps DeleteCount at 9 or below.
    ''' </summary>
    Private Sub Redo(ByRef sourceDataTable As DataTable)
        If DeleteCount < TableData1.Count - 1 Then
            DeleteTag = True
            DeleteCount += 1
            '定位到指定步骤
            If (TableData1(DeleteCount).Rows IsNot Nothing) Then
                Select Case True
                    Case sourceDataTable.Rows.Count > TableData1(DeleteCount).Rows.Count
                        '原来的数量少
                        '修改旧数量数据
                        For i = 0 To TableData1(DeleteCount).Rows.Count - 1
                            sourceDataTable.Rows(i)("ID") = TableData1(DeleteCount).Rows(i).ID
                            sourceDataTable.Rows(i)("参数") = TableData1(DeleteCount).Rows(i).参数
                        Next i
                        '删除多余数量
                        For i = TableData1(DeleteCount).Rows.Count To sourceDataTable.Rows.Count - 1
                            DotTableBindingSource.RemoveAt(TableData1(DeleteCount).Rows.Count)
                        Next
                    Case sourceDataTable.Rows.Count = TableData1(DeleteCount).Rows.Count
                        '无变化
                        '修改旧数量数据
                        For i = 0 To TableData1(DeleteCount).Rows.Count - 1
                            sourceDataTable.Rows(i)("ID") = TableData1(DeleteCount).Rows(i).ID
                            sourceDataTable.Rows(i)("参数") = TableData1(DeleteCount).Rows(i).参数
                        Next i
                    Case sourceDataTable.Rows.Count < TableData1(DeleteCount).Rows.Count
                        '原来多
                        Dim Count As Integer = sourceDataTable.Rows.Count
                        '创建缺少数量
                        For i = Count To TableData1(DeleteCount).Rows.Count - 1
                            sourceDataTable.Rows.Add(i, "")
                        Next
                        '修改旧数量数据
                        For i = 0 To TableData1(DeleteCount).Rows.Count - 1
                            sourceDataTable.Rows(i)("ID") = TableData1(DeleteCount).Rows(i).ID
                            sourceDataTable.Rows(i)("参数") = TableData1(DeleteCount).Rows(i).参数
                        Next i
                End Select
            Else
                If sourceDataTable.Rows.Count > 0 Then
                    '清空数据
                    For j As Integer = 0 To sourceDataTable.Rows.Count - 1
                        DotTableBindingSource.RemoveAt(0)
                    Next
                End If
            End If
            Save1()
            恢复ToolStripMenuItem1.Enabled = True
            ' OrElse short-circuits, so slot DeleteCount + 1 is read only when DeleteCount is
            ' below 9; redo stays enabled only while that next slot has Rows set.
            If DeleteCount = TableData1.Count - 1 OrElse TableData1(DeleteCount + 1).Rows Is Nothing Then
                重做ToolStripMenuItem1.Enabled = False
            End If
            DeleteTag = False
        End If
    End Sub

    ''' <summary>
    ''' Adds one command row through a modal DJ_Edit_Form in add mode, wrapped in a Notes/Notes1
    ''' pair so the addition is a single undoable step.
    ''' </summary>
    Private Sub NewRow()
        Dim New_Edit_Form As DJ_Edit_Form
        New_Edit_Form = New DJ_Edit_Form
        New_Edit_Form.SetUser(UserDJ)
        New_Edit_Form.Dis = Dis
        New_Edit_Form.Obj = Nothing
        New_Edit_Form.MyOption = DJ_Edit_Form._Option.新增
        New_Edit_Form.MaxSpeed = MaxSpeed
        New_Edit_Form.ComboBox1.Items.Clear()
        ' Nine built-in commands (indices 0 to 8) are listed, English strings for the English UI
        ' and the default list otherwise, followed by the custom commands from EditStr.
        Select Case Language.SysLanguage
            Case Language.LanguageEnum.英文
                '默认的存入
                For i = 0 To 8
                    New_Edit_Form.ComboBox1.Items.Add(Dispensing.CmdStrE(i))
                Next
            Case Else
                '默认的存入
                For i = 0 To 8
                    New_Edit_Form.ComboBox1.Items.Add(Dispensing.CmdStr(i))
                Next
        End Select

        '自定义的存入
        If EditStr.Count > 0 Then
            For i = 0 To EditStr.Count - 1
                New_Edit_Form.ComboBox1.Items.Add(EditStr(i))
            Next i
        End If
        Dim DJ_Str As String
        If New_Edit_Form.ShowDialog() = DialogResult.OK Then
            DJ_Str = Dispensing.DJ_GetStr(New_Edit_Form.Obj)
            ' An empty command string returns before any snapshot, so no undo step is recorded for
            ' a cancelled or blank command.
            If DJ_Str = "" Then
                New_Edit_Form.Dispose()
                Return
            End If
            '记录撤销数据
            Notes(DotTableDataGridView)
            ' The new row's ID is the binding source's count before the add, i.e. the next index;
            ' Notes has already captured the grid without this row.
            DJ_dbDataSet.DotTable.Rows.Add(DotTableBindingSource.Count, DJ_Str)
            Save1()
            '记录撤销数据
            Notes1(DotTableDataGridView)
            ' Selects the newly added last row in the grid.
            DotTableBindingSource.Position = DotTableBindingSource.Count - 1
        End If
        New_Edit_Form.Dispose()
    End Sub

End Class
