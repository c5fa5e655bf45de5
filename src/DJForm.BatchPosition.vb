' Handles DJForm's toolbar and context-menu actions. These cover zooming and tool choice on
' ImageViewer1, editing the DotTable command rows, a press-and-hold PLC output, importing through
' a CADForm dialog, and batch changes to X, Y or Z coordinates. The editing handlers forward to
' shared helpers. The batch handlers open a BatchChangeForm that returns a row range and a value,
' then parse, change and rewrite the text in column 1 of each row of DotTableDataGridView. Every
' bulk change is wrapped by Notes before and Notes1 after, in that order, around the rows being
' altered. Dis supplies the program number and the values handed to the dialogs.
Imports PLCAP.Dispensing

Partial Public Class DJForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    ''' <summary>
    ''' Column declared WithEvents here so the form can bind the DotTable parameter text; the batch
    ''' handlers read and write cell index 1 of each grid row.
    ''' </summary>
    Friend WithEvents 参数DataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    ''' <summary>
    ''' Toolbar button that starts the batch X shift; a matching Y button follows.
    ''' </summary>
    Friend WithEvents 批量修改X轴位置 As System.Windows.Forms.ToolStripButton
    Friend WithEvents 批量修改Y轴位置 As System.Windows.Forms.ToolStripButton

    '点胶参数
    Public Dis As Dispensing
    '选择
    Public Position As Integer

    ''' <summary>
    ''' Index passed to PLC.X by the move-to handlers; it is held True only while the button is
    ''' pressed.
    ''' </summary>
    Public Go_Addr As Double

    Private Sub 放大_Click(sender As System.Object, e As System.EventArgs) Handles 放大.Click
        ' Each click raises the viewer zoom by a fixed 0.1; with zoom 1.0, two clicks give 1.2.
        ImageViewer1.Zoom += 0.1
    End Sub

    Private Sub 缩小_Click(sender As System.Object, e As System.EventArgs) Handles 缩小.Click
        ImageViewer1.Zoom -= 0.1
    End Sub

    Private Sub 移动_Click(sender As System.Object, e As System.EventArgs) Handles 移动.Click
        ' Switches the viewer to panning and keeps the two tool buttons mutually exclusive by
        ' checking this one and unchecking the selection button.
        ImageViewer1.ActiveTool = Vision.ImageViewer.ViewerTools.Pan
        移动.Checked = True
        选择.Checked = False
    End Sub

    Private Sub 选择_Click(sender As System.Object, e As System.EventArgs) Handles 选择.Click
        ' Mirror of the pan handler: selection becomes the active tool and only its button stays
        ' checked.
        ImageViewer1.ActiveTool = Vision.ImageViewer.ViewerTools.Selection
        选择.Checked = True
        移动.Checked = False
    End Sub

    Private Sub 自适应_Click(sender As System.Object, e As System.EventArgs) Handles 自适应.Click
        ' ZoomToFit is flipped and then set False, so the property always ends False after a
        ' click.
        ImageViewer1.ZoomToFit = Not ImageViewer1.ZoomToFit
        ImageViewer1.ZoomToFit = False
    End Sub

    Private Sub 原画_Click(sender As System.Object, e As System.EventArgs) Handles 原画.Click
        ' Resets the viewer to a zoom factor of 1, undoing any accumulated 0.1 steps.
        ImageViewer1.Zoom = 1
    End Sub

    Private Sub 重做ToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles 重做ToolStripMenuItem1.Click, 重做.Click
        ' Redo on the DotTable runs only when PLC.Manual returns True for the program number held
        ' in Dis; otherwise the click does nothing.
        If PLC.Manual(Dis.ProgramNum) Then
            Redo(DJ_dbDataSet.DotTable)
        End If
    End Sub

    Private Sub 恢复ToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles 恢复ToolStripMenuItem1.Click, 恢复.Click
        ' Same PLC.Manual check as redo guards Restore, so neither history action runs unless that
        ' call allows it.
        If PLC.Manual(Dis.ProgramNum) Then
            Restore(DJ_dbDataSet.DotTable)
        End If
    End Sub

    Private Sub 新建ToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles 新建ToolStripMenuItem1.Click, 新建.Click
        NewRow()
    End Sub

    Private Sub 插入ToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles 插入ToolStripMenuItem1.Click, 插入新指令.Click
        InsertNewRow()
    End Sub

    Private Sub 插入剪贴板行ToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles 插入剪贴板ToolStripMenuItem1.Click, 插入剪贴板.Click
        Insert()
    End Sub

    Private Sub 修改ToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles 修改ToolStripMenuItem1.Click, 修改.Click
        Edit()
    End Sub

    Private Sub 删除ToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles 删除ToolStripMenuItem1.Click, 删除.Click
        Del()
    End Sub

    Private Sub 全部删除_Click(sender As System.Object, e As System.EventArgs) Handles 全部删除.Click
        AllDel()
    End Sub

    Private Sub 上移ToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles 上移ToolStripMenuItem1.Click, 上移.Click
        ' After MoveUp, the binding position steps back one row so the current row follows the
        ' moved command. It is clamped at 0, so on the first row the position stays put.
        MoveUp()
        If DotTableBindingSource.Position > 0 Then
            DotTableBindingSource.Position -= 1
        End If
    End Sub

    Private Sub 下移ToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles 下移ToolStripMenuItem1.Click, 下移.Click
        ' Mirror of move-up: the position advances one row unless it is already on the last index,
        ' Count - 1.
        MoveDown()
        If DotTableBindingSource.Position < DotTableBindingSource.Count - 1 Then
            DotTableBindingSource.Position += 1
        End If
    End Sub

    Private Sub 复制ToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles 复制ToolStripMenuItem1.Click, 复制.Click
        Copy()
    End Sub

    Private Sub 剪切ToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles 剪切ToolStripMenuItem1.Click, 剪切.Click
        Cut()
    End Sub

    Private Sub 粘贴ToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles 粘贴ToolStripMenuItem1.Click, 粘贴.Click
        Paste()
    End Sub

    Private Sub 移动到_MouseDown(sender As System.Object, e As System.EventArgs) Handles 移动到ToolStripMenuItem1.MouseDown, 移动到.MouseDown
        ' Pressing either move-to control sets the PLC input at Go_Addr, and it stays set for as
        ' long as the button is held.
        PLC.X(Go_Addr) = True
    End Sub

    ''' <summary>
    ''' Clears the same input on release and also on mouse leave, so dragging off the button before
    ''' releasing still resets it.
    ''' </summary>
    Private Sub 移动到_MouseLeave1(sender As System.Object, e As System.EventArgs) Handles 移动到ToolStripMenuItem1.MouseLeave, 移动到ToolStripMenuItem1.MouseUp, 移动到.MouseLeave, 移动到.MouseUp
        PLC.X(Go_Addr) = False
    End Sub

    Private Sub 导入ToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles 导入ToolStripMenuItem.Click, 导入.Click
        ' The dialog is created outside the Try so the Finally block can always dispose it,
        ' whether import succeeds, is cancelled or throws.
        Dim CAD = New CADForm
        Try
            ' The dialog receives its Num and wait position from Dis before it is shown.
            CAD.Num = Dis.iDMC
            CAD.WaitPos = Dis.WaitPos_Z
            If CAD.ShowDialog = DialogResult.OK Then
                '顺序载入
                Notes(DotTableDataGridView)
                CAD_Auto(DJ_dbDataSet.DotTable, CAD.Result)
                Notes1(DotTableDataGridView)
                Select Case SysLanguage
                    Case LanguageEnum.英文
                        MsgBox("上游导入成功!", , "提示!")
                    Case Else
                        MsgBox("上游导入成功!", , "提示!")
                End Select
            End If
        Catch ex As Exception
            Select Case SysLanguage
                Case LanguageEnum.英文
                    MsgBox(ex.ToString, , "导入失败!")
                Case Else
                    MsgBox(ex.ToString, , "导入失败!")
            End Select
        Finally
            CAD.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Adds one offset to every X coordinate in a user-chosen row range; the Y handler is identical
    ''' except that it changes Y fields.
    ''' </summary>
    Private Sub 批量修改X轴位置_Click(sender As System.Object, e As System.EventArgs) Handles 批量修改X轴位置.Click
        Dim L_START As DJ_Start
        Dim L_LINE As DJ_Line
        Dim L_GroupLine As DJ_GroupLine
        Dim L_Arc_Pass As DJ_Arc_Pass
        Dim L_Arc_Cen As DJ_Arc_Cen
        Dim L_Dot As DJ_Dot
        Dim L_Curve As DJ_Curve
        Dim L_Curve_End As DJ_Curve_End
        ' With an empty table the dialog is never opened; Max is Count - 1, so the dialog is
        ' bounded by the last valid row index.
        If DotTableBindingSource.Count > 0 Then
            Dim Change As New BatchChangeForm
            Change.MeOption = BatchChangeForm._Option.X轴位置
            Change.Dis = Dis
            Change.Max = DotTableBindingSource.Count - 1
            If Change.ShowDialog = DialogResult.OK Then
                Notes(DotTableDataGridView)
                ' The range is inclusive at both ends, so SartDot 2 and EndDot 4 visit rows 2, 3
                ' and 4.
                For i = Change.SartDot To Change.EndDot
                    ' DJ_GetType picks the command kind from the cell text. Kinds not listed
                    ' below, and rows whose ToObj returns False, are left unchanged.
                    Select Case DJ_GetType(DotTableDataGridView.Rows(i).Cells(1).Value)
                        Case DJ_Type.起始点
                            ' ToObj parses the cell text into the local value and reports success;
                            ' only then is the field shifted and ToString written back to the same
                            ' cell.
                            If L_START.ToObj(DotTableDataGridView.Rows(i).Cells(1).Value) Then
                                ' The offset is added, not assigned: with X = 10 and Value = 1.5,
                                ' the row becomes 11.5.
                                L_START.X += Change.Value
                                DotTableDataGridView.Rows(i).Cells(1).Value = L_START.ToString
                            End If
                        Case DJ_Type.直线
                            If L_LINE.ToObj(DotTableDataGridView.Rows(i).Cells(1).Value) Then
                                L_LINE.X += Change.Value
                                DotTableDataGridView.Rows(i).Cells(1).Value = L_LINE.ToString
                            End If
                        Case DJ_Type.组合直线
                            ' A group line carries both ends in one row, so START_X and END_X move
                            ' together and the segment keeps its length.
                            If L_GroupLine.ToObj(DotTableDataGridView.Rows(i).Cells(1).Value) Then
                                L_GroupLine.START_X += Change.Value
                                L_GroupLine.END_X += Change.Value
                                DotTableDataGridView.Rows(i).Cells(1).Value = L_GroupLine.ToString
                            End If
                        Case DJ_Type.圆弧_三点
                            ' For a three-point arc, the pass point and end point are shifted; the
                            ' row holds no separate start coordinate to shift.
                            If L_Arc_Pass.ToObj(DotTableDataGridView.Rows(i).Cells(1).Value) Then
                                L_Arc_Pass.Pass_X += Change.Value
                                L_Arc_Pass.End_X += Change.Value
                                DotTableDataGridView.Rows(i).Cells(1).Value = L_Arc_Pass.ToString
                            End If
                        Case DJ_Type.圆弧_圆心
                            If L_Arc_Cen.ToObj(DotTableDataGridView.Rows(i).Cells(1).Value) Then
                                ' The centre and end of a centre-defined arc shift by the same
                                ' amount, which keeps the radius unchanged.
                                L_Arc_Cen.Cen_X += Change.Value
                                L_Arc_Cen.End_X += Change.Value
                                DotTableDataGridView.Rows(i).Cells(1).Value = L_Arc_Cen.ToString
                            End If
                        Case DJ_Type.点涂
                            If L_Dot.ToObj(DotTableDataGridView.Rows(i).Cells(1).Value) Then
                                L_Dot.X += Change.Value
                                DotTableDataGridView.Rows(i).Cells(1).Value = L_Dot.ToString
                            End If
                        Case DJ_Type.曲线点
                            If L_Curve.ToObj(DotTableDataGridView.Rows(i).Cells(1).Value) Then
                                L_Curve.X += Change.Value
                                DotTableDataGridView.Rows(i).Cells(1).Value = L_Curve.ToString
                            End If
                        Case DJ_Type.曲线结束点
                            If L_Curve_End.ToObj(DotTableDataGridView.Rows(i).Cells(1).Value) Then
                                L_Curve_End.X += Change.Value
                                DotTableDataGridView.Rows(i).Cells(1).Value = L_Curve_End.ToString
                            End If
                    End Select
                Next
                ' Notes1 closes the Notes call made before the loop; it runs only when the dialog
                ' returned OK.
                Notes1(DotTableDataGridView)
                Select Case SysLanguage
                    Case LanguageEnum.英文
                        MsgBox("X轴位置修改成功!", , "提示!")
                    Case Else
                        MsgBox("X轴位置修改成功!", , "提示!")
                End Select
            End If
            ' Dispose runs whether or not the dialog was confirmed, but only inside the non-empty
            ' branch where the dialog was created.
            Change.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Same flow as the X batch handler, but the offset is added to each Y field.
    ''' </summary>
    Private Sub 批量修改Y轴位置_Click(sender As System.Object, e As System.EventArgs) Handles 批量修改Y轴位置.Click
        Dim L_START As DJ_Start
        Dim L_LINE As DJ_Line
        Dim L_GroupLine As DJ_GroupLine
        Dim L_Arc_Pass As DJ_Arc_Pass
        Dim L_Arc_Cen As DJ_Arc_Cen
        Dim L_Dot As DJ_Dot
        Dim L_Curve As DJ_Curve
        Dim L_Curve_End As DJ_Curve_End
        If DotTableBindingSource.Count > 0 Then
            Dim Change As New BatchChangeForm
            Change.MeOption = BatchChangeForm._Option.Y轴位置
            Change.Dis = Dis
            Change.Max = DotTableBindingSource.Count - 1
            If Change.ShowDialog = DialogResult.OK Then
                Notes(DotTableDataGridView)
                For i = Change.SartDot To Change.EndDot
                    Select Case DJ_GetType(DotTableDataGridView.Rows(i).Cells(1).Value)
                        Case DJ_Type.起始点
                            If L_START.ToObj(DotTableDataGridView.Rows(i).Cells(1).Value) Then
                                L_START.Y += Change.Value
                                DotTableDataGridView.Rows(i).Cells(1).Value = L_START.ToString
                            End If
                        Case DJ_Type.直线
                            If L_LINE.ToObj(DotTableDataGridView.Rows(i).Cells(1).Value) Then
                                L_LINE.Y += Change.Value
                                DotTableDataGridView.Rows(i).Cells(1).Value = L_LINE.ToString
                            End If
                        Case DJ_Type.组合直线
                            If L_GroupLine.ToObj(DotTableDataGridView.Rows(i).Cells(1).Value) Then
                                ' As with X, both ends of a group line move so the segment is
                                ' translated rather than stretched.
                                L_GroupLine.START_Y += Change.Value
                                L_GroupLine.END_Y += Change.Value
                                DotTableDataGridView.Rows(i).Cells(1).Value = L_GroupLine.ToString
                            End If
                        Case DJ_Type.圆弧_三点
                            If L_Arc_Pass.ToObj(DotTableDataGridView.Rows(i).Cells(1).Value) Then
                                L_Arc_Pass.Pass_Y += Change.Value
                                L_Arc_Pass.End_Y += Change.Value
                                DotTableDataGridView.Rows(i).Cells(1).Value = L_Arc_Pass.ToString
                            End If
                        Case DJ_Type.圆弧_圆心
                            If L_Arc_Cen.ToObj(DotTableDataGridView.Rows(i).Cells(1).Value) Then
                                ' Centre and end Y move together, keeping the arc's shape for the
                                ' rows changed.
                                L_Arc_Cen.Cen_Y += Change.Value
                                L_Arc_Cen.End_Y += Change.Value
                                DotTableDataGridView.Rows(i).Cells(1).Value = L_Arc_Cen.ToString
                            End If
                        Case DJ_Type.点涂
                            If L_Dot.ToObj(DotTableDataGridView.Rows(i).Cells(1).Value) Then
                                L_Dot.Y += Change.Value
                                DotTableDataGridView.Rows(i).Cells(1).Value = L_Dot.ToString
                            End If
                        Case DJ_Type.曲线点
                            If L_Curve.ToObj(DotTableDataGridView.Rows(i).Cells(1).Value) Then
                                L_Curve.Y += Change.Value
                                DotTableDataGridView.Rows(i).Cells(1).Value = L_Curve.ToString
                            End If
                        Case DJ_Type.曲线结束点
                            If L_Curve_End.ToObj(DotTableDataGridView.Rows(i).Cells(1).Value) Then
                                L_Curve_End.Y += Change.Value
                                DotTableDataGridView.Rows(i).Cells(1).Value = L_Curve_End.ToString
                            End If
                    End Select
                Next
                Notes1(DotTableDataGridView)
                Select Case SysLanguage
                    Case LanguageEnum.英文
                        MsgBox("Y轴位置修改成功!", , "提示!")
                    Case Else
                        MsgBox("Y轴位置修改成功!", , "提示!")
                End Select
            End If
            Change.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Unlike X and Y, Z is assigned, not offset: every matching field in the range is set to
    ''' Change.Value.
    ''' </summary>
    Private Sub 批量修改Z轴位置_Click(sender As System.Object, e As System.EventArgs) Handles 批量修改Z轴位置.Click
        Dim L_START As DJ_Start
        Dim L_LINE As DJ_Line
        Dim L_GroupLine As DJ_GroupLine
        Dim L_Arc_Pass As DJ_Arc_Pass
        Dim L_Arc_Cen As DJ_Arc_Cen
        Dim L_Dot As DJ_Dot
        Dim L_Curve As DJ_Curve
        Dim L_Curve_End As DJ_Curve_End
        If DotTableBindingSource.Count > 0 Then
            Dim Change As New BatchChangeForm
            Change.MeOption = BatchChangeForm._Option.Z轴位置
            Change.Dis = Dis
            Change.Max = DotTableBindingSource.Count - 1
            If Change.ShowDialog = DialogResult.OK Then
                Notes(DotTableDataGridView)
                For i = Change.SartDot To Change.EndDot
                    Select Case DJ_GetType(DotTableDataGridView.Rows(i).Cells(1).Value)
                        Case DJ_Type.起始点
                            If L_START.ToObj(DotTableDataGridView.Rows(i).Cells(1).Value) Then
                                ' With Value = 5, a start point at Z = 12 becomes 5, not 17.
                                L_START.Z = Change.Value
                                DotTableDataGridView.Rows(i).Cells(1).Value = L_START.ToString
                            End If
                        Case DJ_Type.直线
                            If L_LINE.ToObj(DotTableDataGridView.Rows(i).Cells(1).Value) Then
                                L_LINE.Z = Change.Value
                                DotTableDataGridView.Rows(i).Cells(1).Value = L_LINE.ToString
                            End If
                        Case DJ_Type.组合直线
                            If L_GroupLine.ToObj(DotTableDataGridView.Rows(i).Cells(1).Value) Then
                                ' Both ends of a group line get the same Z, so after this the
                                ' segment is level at the chosen height.
                                L_GroupLine.START_Z = Change.Value
                                L_GroupLine.END_Z = Change.Value
                                DotTableDataGridView.Rows(i).Cells(1).Value = L_GroupLine.ToString
                            End If
                        Case DJ_Type.圆弧_三点
                            If L_Arc_Pass.ToObj(DotTableDataGridView.Rows(i).Cells(1).Value) Then
                                ' For a three-point arc, the pass and end points both take the new
                                ' Z.
                                L_Arc_Pass.Pass_Z = Change.Value
                                L_Arc_Pass.End_Z = Change.Value
                                DotTableDataGridView.Rows(i).Cells(1).Value = L_Arc_Pass.ToString
                            End If
                        Case DJ_Type.圆弧_圆心
                            If L_Arc_Cen.ToObj(DotTableDataGridView.Rows(i).Cells(1).Value) Then
                                ' For a centre-defined arc only End_Z is set; no centre Z field is
                                ' touched here.
                                L_Arc_Cen.End_Z = Change.Value
                                DotTableDataGridView.Rows(i).Cells(1).Value = L_Arc_Cen.ToString
                            End If
                        Case DJ_Type.点涂
                            If L_Dot.ToObj(DotTableDataGridView.Rows(i).Cells(1).Value) Then
                                L_Dot.Z = Change.Value
                                DotTableDataGridView.Rows(i).Cells(1).Value = L_Dot.ToString
                            End If
                        Case DJ_Type.曲线点
                            If L_Curve.ToObj(DotTableDataGridView.Rows(i).Cells(1).Value) Then
                                L_Curve.Z = Change.Value
                                DotTableDataGridView.Rows(i).Cells(1).Value = L_Curve.ToString
                            End If
                        Case DJ_Type.曲线结束点
                            If L_Curve_End.ToObj(DotTableDataGridView.Rows(i).Cells(1).Value) Then
                                L_Curve_End.Z = Change.Value
                                DotTableDataGridView.Rows(i).Cells(1).Value = L_Curve_End.ToString
                            End If
                    End Select
                Next
                ' Notes1 pairs with the Notes call before the loop, so the Z change is bracketed
                ' the same way as the X and Y changes.
                Notes1(DotTableDataGridView)
                Select Case SysLanguage
                    Case LanguageEnum.英文
                        MsgBox("Z轴位置修改成功!", , "提示!")
                    Case Else
                        MsgBox("Z轴位置修改成功!", , "提示!")
                End Select
            End If
            ' Disposed after the dialog closes, on both the OK and cancel paths of the non-empty
            ' branch.
            Change.Dispose()
        End If
    End Sub
End Class
