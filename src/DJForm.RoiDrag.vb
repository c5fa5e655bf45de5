' Keeps the dispensing-program editor in step with the table of instruction rows and the point
' markers drawn on ImageViewer1. Timer1 polls and sets which toolbar and menu commands are usable,
' based on user level, manual mode, the clipboard fields and the selected row's instruction type.
' Edits to the bound table restart Timer2, whose tick calls Save: it redraws the image, rebuilds
' the point markers for the current row and writes the XML file. RoiChanged works the other way,
' turning dragged point markers back into coordinates inside the current row's instruction text.
' LoadComp is the shared gate: RoiChanged, PositionChanged's rebuild and the timed save only run
' while it is True.
Imports PLCAP.Dispensing
Imports System.ComponentModel
Imports System.Data.OleDb
Imports NationalInstruments
Imports NationalInstruments.Vision.Acquisition.Imaqdx
Imports Vision

Partial Public Class DJForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Polling refresh of command availability. The timer is stopped on entry and restarted as the
    ''' last step, so the next tick is counted from the end of this refresh rather than its start.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        Timer1.Stop()

        ' A non-zero Auto_Type shows the automatic path command; the user and mode checks below
        ' only decide whether it is enabled.
        If Auto_Type <> 0 Then
            自动生成路径.Visible = True
        Else
            自动生成路径.Visible = False
        End If

        恢复ToolStripMenuItem1.Visible = PLC.User >= UserDJ
        恢复.Visible = PLC.User >= UserDJ

        重做ToolStripMenuItem1.Visible = PLC.User >= UserDJ
        重做.Visible = PLC.User >= UserDJ

        恢复.Enabled = 恢复ToolStripMenuItem1.Enabled
        重做.Enabled = 重做ToolStripMenuItem1.Enabled


        修改.Enabled = DotTableDataGridView.SelectedRows.Count > 0
        修改ToolStripMenuItem1.Enabled = DotTableDataGridView.SelectedRows.Count > 0

        ' Three tiers follow. Below UserDJ everything is disabled, including ToolStrip1. At UserDJ
        ' or above but not in manual mode, the editing commands are disabled. Only in manual mode
        ' for the program Dis.ProgramNum are commands enabled, and the row commands also need a
        ' selected row.
        If PLC.User >= UserDJ Then
            ContextMenuStrip1.Enabled = True
            If PLC.Manual(Dis.ProgramNum) Then
                ' Copy-to and copy options become usable once CopyStr holds at least one entry.
                If CopyStr.Count > 0 Then
                    复制到.Enabled = True
                    复制选项.Enabled = True
                End If
                ' Paste and insert-from-clipboard need a PasteStr object; both the toolbar and the
                ' menu versions are switched together.
                If PasteStr IsNot Nothing Then
                    粘贴.Enabled = True
                    粘贴ToolStripMenuItem1.Enabled = True
                    插入剪贴板.Enabled = True
                    插入剪贴板ToolStripMenuItem1.Enabled = True
                End If
                ' In manual mode the image viewer accepts input, so markers can be dragged, and
                ' the batch X/Y/Z/speed edits, import, new and auto path are all allowed.
                ImageViewer1.Enabled = True
                批量修改X轴位置.Enabled = True
                批量修改Y轴位置.Enabled = True
                批量修改Z轴位置.Enabled = True
                批量修改点胶速度.Enabled = True
                导入.Enabled = True
                导入ToolStripMenuItem.Enabled = True
                新建.Enabled = True
                新建ToolStripMenuItem1.Enabled = True
                自动生成路径.Enabled = True
                ' Commands that act on a position in the table (insert, delete, move up or down,
                ' copy, cut) need a selected row. Without one, they and the paste and move-to
                ' items are disabled in the Else branch.
                If DotTableDataGridView.SelectedRows.Count > 0 Then
                    插入新指令.Enabled = True
                    删除.Enabled = True
                    全部删除.Enabled = True
                    上移.Enabled = True
                    下移.Enabled = True
                    复制.Enabled = True
                    剪切.Enabled = True


                    插入ToolStripMenuItem1.Enabled = True
                    删除ToolStripMenuItem1.Enabled = True
                    上移ToolStripMenuItem1.Enabled = True
                    下移ToolStripMenuItem1.Enabled = True
                    复制ToolStripMenuItem1.Enabled = True
                    剪切ToolStripMenuItem1.Enabled = True

                    ' Column 1 of the selected row holds the instruction text. When that cell is
                    ' empty, move-to keeps whatever state it had from an earlier tick.
                    If DotTableDataGridView.SelectedRows(0).Cells(1).Value IsNot Nothing Then
                        ' DJ_SetStr turns the instruction text into a typed instruction object,
                        ' and the Select Case then tests which type it is.
                        Dim newX = DJ_SetStr(DotTableDataGridView.SelectedRows(0).Cells(1).Value)
                        ' Move-to is enabled for each listed instruction type and disabled for any
                        ' other type, for example DJ_Annular, which is not in this list.
                        Select Case True
                            Case TypeOf newX Is DJ_Move
                                移动到.Enabled = True
                                移动到ToolStripMenuItem1.Enabled = True
                            Case TypeOf newX Is DJ_Start
                                移动到.Enabled = True
                                移动到ToolStripMenuItem1.Enabled = True
                            Case TypeOf newX Is DJ_Line
                                移动到.Enabled = True
                                移动到ToolStripMenuItem1.Enabled = True
                            Case TypeOf newX Is DJ_GroupLine
                                移动到.Enabled = True
                                移动到ToolStripMenuItem1.Enabled = True
                            Case TypeOf newX Is DJ_Arc_Pass
                                移动到.Enabled = True
                                移动到ToolStripMenuItem1.Enabled = True
                            Case TypeOf newX Is DJ_Arc_Cen
                                移动到.Enabled = True
                                移动到ToolStripMenuItem1.Enabled = True
                            Case TypeOf newX Is DJ_Dot
                                移动到.Enabled = True
                                移动到ToolStripMenuItem1.Enabled = True
                            Case TypeOf newX Is DJ_Curve
                                移动到.Enabled = True
                                移动到ToolStripMenuItem1.Enabled = True
                            Case TypeOf newX Is DJ_Curve_End
                                移动到.Enabled = True
                                移动到ToolStripMenuItem1.Enabled = True
                            Case TypeOf newX Is DJ_Vision1
                                移动到.Enabled = True
                                移动到ToolStripMenuItem1.Enabled = True
                            Case TypeOf newX Is DJ_Vision2
                                移动到.Enabled = True
                                移动到ToolStripMenuItem1.Enabled = True
                            Case TypeOf newX Is DJ_AOI
                                移动到.Enabled = True
                                移动到ToolStripMenuItem1.Enabled = True
                            Case TypeOf newX Is DJ_Altimetry
                                移动到.Enabled = True
                                移动到ToolStripMenuItem1.Enabled = True
                            Case TypeOf newX Is DJ_AxisRun
                                移动到.Enabled = True
                                移动到ToolStripMenuItem1.Enabled = True
                            Case Else
                                移动到.Enabled = False
                                移动到ToolStripMenuItem1.Enabled = False
                        End Select

                    End If

                Else
                    插入新指令.Enabled = False
                    删除.Enabled = False
                    全部删除.Enabled = False
                    上移.Enabled = False
                    下移.Enabled = False
                    复制.Enabled = False
                    剪切.Enabled = False
                    插入剪贴板.Enabled = False
                    粘贴.Enabled = False
                    移动到.Enabled = False
                    插入ToolStripMenuItem1.Enabled = False
                    删除ToolStripMenuItem1.Enabled = False
                    上移ToolStripMenuItem1.Enabled = False
                    下移ToolStripMenuItem1.Enabled = False
                    复制ToolStripMenuItem1.Enabled = False
                    剪切ToolStripMenuItem1.Enabled = False
                    插入剪贴板ToolStripMenuItem1.Enabled = False
                    粘贴ToolStripMenuItem1.Enabled = False
                    移动到ToolStripMenuItem1.Enabled = False
                End If
            Else
                复制到.Enabled = False
                复制选项.Enabled = False

                ' Outside manual mode the viewer is disabled, so markers cannot be dragged while
                ' the machine is not under manual control.
                ImageViewer1.Enabled = False
                导入.Enabled = False
                新建.Enabled = False
                插入新指令.Enabled = False
                删除.Enabled = False
                全部删除.Enabled = False
                上移.Enabled = False
                下移.Enabled = False

                复制.Enabled = False
                剪切.Enabled = False
                插入剪贴板.Enabled = False
                移动到.Enabled = False
                粘贴.Enabled = False

                导入ToolStripMenuItem.Enabled = False
                新建ToolStripMenuItem1.Enabled = False
                插入ToolStripMenuItem1.Enabled = False
                删除ToolStripMenuItem1.Enabled = False
                上移ToolStripMenuItem1.Enabled = False
                下移ToolStripMenuItem1.Enabled = False
                复制ToolStripMenuItem1.Enabled = False
                剪切ToolStripMenuItem1.Enabled = False
                插入剪贴板ToolStripMenuItem1.Enabled = False
                移动到ToolStripMenuItem1.Enabled = False
                粘贴ToolStripMenuItem1.Enabled = False
                批量修改X轴位置.Enabled = False
                批量修改Y轴位置.Enabled = False
                批量修改Z轴位置.Enabled = False
                批量修改点胶速度.Enabled = False

                自动生成路径.Enabled = False
            End If
        Else
            导入ToolStripMenuItem.Enabled = False
            新建ToolStripMenuItem1.Enabled = False
            插入ToolStripMenuItem1.Enabled = False
            删除ToolStripMenuItem1.Enabled = False
            上移ToolStripMenuItem1.Enabled = False
            下移ToolStripMenuItem1.Enabled = False
            复制ToolStripMenuItem1.Enabled = False
            剪切ToolStripMenuItem1.Enabled = False
            插入剪贴板ToolStripMenuItem1.Enabled = False
            移动到ToolStripMenuItem1.Enabled = False
            粘贴ToolStripMenuItem1.Enabled = False
            ' The whole toolbar is disabled only in the below-UserDJ tier; the other two tiers
            ' leave it enabled and switch single items.
            ToolStrip1.Enabled = False

            ImageViewer1.Enabled = False
            导入.Enabled = False
            新建.Enabled = False
            插入新指令.Enabled = False
            删除.Enabled = False
            全部删除.Enabled = False
            上移.Enabled = False
            下移.Enabled = False

            复制.Enabled = False
            剪切.Enabled = False
            插入剪贴板.Enabled = False
            移动到.Enabled = False
            粘贴.Enabled = False
            批量修改X轴位置.Enabled = False
            批量修改Y轴位置.Enabled = False
            批量修改Z轴位置.Enabled = False
            批量修改点胶速度.Enabled = False

            自动生成路径.Enabled = False
        End If

        ' Called on every tick, after all the Enabled and Visible states above have been assigned.
        IterateThroughControls(Me)

        Timer1.Start()


    End Sub

    ''' <summary>
    ''' Debounced save. DotTableBindingSource_ListChanged stops and restarts Timer2 on each change,
    ''' so this tick fires once, one interval after the last change. The timer is stopped here so it
    ''' does not fire again until the next change.
    ''' </summary>
    Private Sub Timer2_Tick(sender As Object, e As EventArgs) Handles Timer2.Tick
        Timer2.Stop()
        ' The save is skipped while LoadComp is False. LoadComp is cleared for the whole Save
        ' call, so any call to RoiChanged or PositionChanged made during Save finds the gate
        ' closed and skips its work. It is set back to True afterwards.
        If LoadComp Then
            LoadComp = False
            Save()
            LoadComp = True
        End If

    End Sub


    ''' <summary>
    ''' Copies dragged marker positions into the current row's instruction. Each point is converted
    ''' from image pixels to program coordinates by dividing by Multiple and subtracting Origin. For
    ''' example, Shp.X = 250, Multiple = 2.5 and Origin.X = 40 give 250 / 2.5 − 40 = 60. The
    ''' marker's index k decides which field it feeds, so the markers must be in the order AddPoint
    ''' creates them.
    ''' </summary>
    Private Sub RoiChanged()
        Dim newx
        Dim newDJMove As DJ_Move
        Dim newDJStart As DJ_Start
        Dim newDJLine As DJ_Line
        Dim newDJGroupLine As DJ_GroupLine
        Dim newDJDot As DJ_Dot
        Dim newDJArc_Pass As DJ_Arc_Pass
        Dim newDJArc_Cen As DJ_Arc_Cen
        Dim newDJCurve As DJ_Curve
        Dim newDJCurve_End As DJ_Curve_End
        Dim newDJAnnular As DJ_Annular
        Dim newDJVision1 As DJ_Vision1
        Dim newDJVision2 As DJ_Vision2
        Dim newDJAOI As DJ_AOI
        Dim newAltimetry As DJ_Altimetry
        Dim curRow As DataRow = Nothing

        newx = Nothing
        Dim OffsetAngle As Double
        Dim distance As Double

        '======================================================================
        '定义一个和圆心的坐标原点
        Dim org As New XYPosition
        ' Markers are only read back once LoadComp is True; an empty ROI collection leaves the row
        ' untouched.
        If LoadComp Then
            If ImageViewer1.Roi.Count <> 0 Then
                ' Notes and Notes1 bracket the loop, so every write to curRow happens between the
                ' two calls.
                Notes(DotTableDataGridView)
                For k As Integer = 0 To ImageViewer1.Roi.Count - 1
                    ' Only point markers are handled, but k still counts every ROI entry, so the
                    ' indices match positions in the whole ROI collection.
                    If ImageViewer1.Roi.Item(k).Type = Contour.ContourType.Point Then


                        Dim Shp As PointContour = CType(ImageViewer1.Roi.Item(k).Shape, PointContour)
                        ' The current row is read and parsed only for the first marker. Later
                        ' markers update the same instruction object, so multi-point types can
                        ' collect fields over several passes before the text is written.
                        If k = 0 Then
                            curRow = CType(DotTableBindingSource.Current, DataRowView).Row
                            newx = DJ_SetStr(curRow(注释))
                        End If

                        Select Case True
                            Case TypeOf newx Is DJ_Move
                                If newx Is Nothing Then
                                    newDJMove = New DJ_Move
                                Else
                                    newDJMove = CType(newx, DJ_Move)
                                End If

                                ' Single-point instructions take X and Y from the marker and write
                                ' the instruction text back to the row at once.
                                newDJMove.X = (Shp.X / Multiple - Origin.X)
                                newDJMove.Y = (Shp.Y / Multiple - Origin.Y)
                                curRow(注释) = newDJMove.ToString


                            Case TypeOf newx Is DJ_Start
                                If newx Is Nothing Then
                                    newDJStart = New DJ_Start
                                Else
                                    newDJStart = CType(newx, DJ_Start)
                                End If
                                newDJStart.X = (Shp.X / Multiple - Origin.X)
                                newDJStart.Y = (Shp.Y / Multiple - Origin.Y)
                                curRow(注释) = newDJStart.ToString


                            Case TypeOf newx Is DJ_Line
                                If newx Is Nothing Then
                                    newDJLine = New DJ_Line
                                Else
                                    newDJLine = CType(newx, DJ_Line)
                                End If
                                newDJLine.X = (Shp.X / Multiple - Origin.X)
                                newDJLine.Y = (Shp.Y / Multiple - Origin.Y)
                                curRow(注释) = newDJLine.ToString

                            ' A group line needs two markers: index 0 sets the start point and
                            ' index 1 the end point. The row is written only at index 1, so with a
                            ' single marker the row is left unchanged.
                            Case TypeOf newx Is DJ_GroupLine
                                If k = 0 Then
                                    If newx Is Nothing Then
                                        newDJGroupLine = New DJ_GroupLine
                                    Else
                                        newDJGroupLine = CType(newx, DJ_GroupLine)
                                    End If
                                    newDJGroupLine.START_X = Shp.X / Multiple - Origin.X
                                    newDJGroupLine.START_Y = Shp.Y / Multiple - Origin.Y
                                End If

                                If k = 1 Then
                                    newDJGroupLine.END_X = (Shp.X / Multiple - Origin.X)
                                    newDJGroupLine.END_Y = (Shp.Y / Multiple - Origin.Y)
                                    curRow(注释) = newDJGroupLine.ToString
                                End If

                            Case TypeOf newx Is DJ_Dot
                                If newx Is Nothing Then
                                    newDJDot = New DJ_Dot
                                Else
                                    newDJDot = CType(newx, DJ_Dot)
                                End If
                                newDJDot.X = (Shp.X / Multiple - Origin.X)
                                newDJDot.Y = (Shp.Y / Multiple - Origin.Y)
                                curRow(注释) = newDJDot.ToString

                            ' Arc through a pass point: marker 0 is the pass point and marker 1
                            ' the end point. The text is written after the end point is set.
                            Case TypeOf newx Is DJ_Arc_Pass
                                If k = 0 Then
                                    If newx Is Nothing Then
                                        newDJArc_Pass = New DJ_Arc_Pass
                                    Else
                                        newDJArc_Pass = CType(newx, DJ_Arc_Pass)
                                    End If
                                    newDJArc_Pass.Pass_X = (Shp.X / Multiple - Origin.X)
                                    newDJArc_Pass.Pass_Y = (Shp.Y / Multiple - Origin.Y)
                                End If
                                If k = 1 Then
                                    newDJArc_Pass.End_X = (Shp.X / Multiple - Origin.X)
                                    newDJArc_Pass.End_Y = (Shp.Y / Multiple - Origin.Y)
                                    curRow(注释) = newDJArc_Pass.ToString
                                End If

                            ' Arc by centre: marker 0 is the centre and marker 1 the end point,
                            ' following the same write-on-second-marker rule as the other
                            ' two-point types.
                            Case TypeOf newx Is DJ_Arc_Cen
                                If k = 0 Then
                                    If newx Is Nothing Then
                                        newDJArc_Cen = New DJ_Arc_Cen
                                    Else
                                        newDJArc_Cen = CType(newx, DJ_Arc_Cen)
                                    End If
                                    newDJArc_Cen.Cen_X = (Shp.X / Multiple - Origin.X)
                                    newDJArc_Cen.Cen_Y = (Shp.Y / Multiple - Origin.Y)
                                End If
                                If k = 1 Then
                                    newDJArc_Cen.End_X = (Shp.X / Multiple - Origin.X)
                                    newDJArc_Cen.End_Y = (Shp.Y / Multiple - Origin.Y)
                                    curRow(注释) = newDJArc_Cen.ToString
                                End If
                            Case TypeOf newx Is DJ_Curve
                                If newx Is Nothing Then
                                    newDJCurve = New DJ_Curve
                                Else
                                    newDJCurve = CType(newx, DJ_Curve)
                                End If
                                newDJCurve.X = (Shp.X / Multiple - Origin.X)
                                newDJCurve.Y = (Shp.Y / Multiple - Origin.Y)
                                curRow(注释) = newDJCurve.ToString

                            Case TypeOf newx Is DJ_Curve_End
                                If newx Is Nothing Then
                                    newDJCurve_End = New DJ_Curve_End
                                Else
                                    newDJCurve_End = CType(newx, DJ_Curve_End)
                                End If
                                newDJCurve_End.X = (Shp.X / Multiple - Origin.X)
                                newDJCurve_End.Y = (Shp.Y / Multiple - Origin.Y)
                                curRow(注释) = newDJCurve_End.ToString

                            ' An annular instruction uses three markers. Each marker's distance
                            ' from the program origin is a radius: for example, org = (3, 4) gives
                            ' distance 5. The angle from Angle is multiplied by 180/π to give
                            ' degrees. OffsetAngle is reset on each pass, and Angle is only called
                            ' when the distance is above zero, so a marker exactly on the origin
                            ' gives angle 0.
                            Case TypeOf newx Is DJ_Annular
                                OffsetAngle = 0
                                Select Case k
                                    ' Marker 0 sets the offset angle and the main radius.
                                    Case 0
                                        If newx Is Nothing Then
                                            newDJAnnular = New DJ_Annular
                                        Else
                                            newDJAnnular = CType(newx, DJ_Annular)
                                        End If
                                        org.X = (Shp.X / Multiple - Origin.X)
                                        org.Y = (Shp.Y / Multiple - Origin.Y)
                                        distance = Math.Sqrt(Math.Pow(org.X, 2) + Math.Pow(org.Y, 2))
                                        If distance > 0 Then OffsetAngle = Angle(org, distance)
                                        newDJAnnular.OffsetAngle = OffsetAngle * (180 / Math.PI)
                                        newDJAnnular.Radius = distance
                                    ' Marker 1 sets the inner radius. It also sets ImageAngle, but
                                    ' marker 2 overwrites that value.
                                    Case 1
                                        org.X = (Shp.X / Multiple - Origin.X)
                                        org.Y = (Shp.Y / Multiple - Origin.Y)
                                        distance = Math.Sqrt(Math.Pow(org.X, 2) + Math.Pow(org.Y, 2))
                                        If distance > 0 Then OffsetAngle = Angle(org, distance)
                                        newDJAnnular.ImageAngle = OffsetAngle * (180 / Math.PI)
                                        newDJAnnular.InnerRadius = distance
                                    ' Marker 2 sets the outer radius and the final ImageAngle, and
                                    ' only here is the row written. All three markers must be
                                    ' present before the text changes.
                                    Case 2
                                        org.X = (Shp.X / Multiple - Origin.X)
                                        org.Y = (Shp.Y / Multiple - Origin.Y)
                                        distance = Math.Sqrt(Math.Pow(org.X, 2) + Math.Pow(org.Y, 2))
                                        If distance > 0 Then OffsetAngle = Angle(org, distance)
                                        newDJAnnular.ImageAngle = OffsetAngle * (180 / Math.PI)
                                        newDJAnnular.OuterRadius = distance
                                        curRow(注释) = newDJAnnular.ToString
                                End Select


                            Case TypeOf newx Is DJ_Vision1
                                If newx Is Nothing Then
                                    newDJVision1 = New DJ_Vision1
                                Else
                                    newDJVision1 = CType(newx, DJ_Vision1)
                                End If
                                newDJVision1.X = (Shp.X / Multiple - Origin.X)
                                newDJVision1.Y = (Shp.Y / Multiple - Origin.Y)
                                curRow(注释) = newDJVision1.ToString

                            Case TypeOf newx Is DJ_Vision2
                                If newx Is Nothing Then
                                    newDJVision2 = New DJ_Vision2
                                Else
                                    newDJVision2 = CType(newx, DJ_Vision2)
                                End If
                                newDJVision2.X = (Shp.X / Multiple - Origin.X)
                                newDJVision2.Y = (Shp.Y / Multiple - Origin.Y)
                                curRow(注释) = newDJVision2.ToString

                            Case TypeOf newx Is DJ_AOI
                                If newx Is Nothing Then
                                    newDJAOI = New DJ_AOI
                                Else
                                    newDJAOI = CType(newx, DJ_AOI)
                                End If
                                newDJAOI.X = (Shp.X / Multiple - Origin.X)
                                newDJAOI.Y = (Shp.Y / Multiple - Origin.Y)
                                curRow(注释) = newDJAOI.ToString

                            Case TypeOf newx Is DJ_Altimetry
                                If newx Is Nothing Then
                                    newAltimetry = New DJ_Altimetry
                                Else
                                    newAltimetry = CType(newx, DJ_Altimetry)
                                End If
                                newAltimetry.X = (Shp.X / Multiple - Origin.X)
                                newAltimetry.Y = (Shp.Y / Multiple - Origin.Y)

                                ' This type is written through DJ_GetStr rather than its own
                                ' ToString, unlike the other instruction types.
                                curRow(注释) = DJ_GetStr(newAltimetry)

                        End Select
                    End If

                Next
                Notes1(DotTableDataGridView)
            End If
        End If


    End Sub

    ''' <summary>
    ''' Restarting the timer on every change pushes the save back, so a burst of edits produces one
    ''' save.
    ''' </summary>
    Private Sub DotTableBindingSource_ListChanged(sender As Object, _
                        ByVal e As System.ComponentModel.ListChangedEventArgs) Handles DotTableBindingSource.ListChanged
        Timer2.Stop()

        Timer2.Start()
    End Sub

    ''' <summary>
    ''' Commits pending edits and writes the file without redrawing the image or rebuilding the
    ''' markers.
    ''' </summary>
    Private Sub Save1()
        DotTableBindingSource.EndEdit()
        WriteXml()

    End Sub

    ''' <summary>
    ''' Full save. Timer2 is stopped first so a pending timed save cannot run again right after this
    ''' one. EndEdit commits any half-finished cell edit into the data table, so the drawing and the
    ''' file both see it.
    ''' </summary>
    Private Sub Save()
        Timer2.Stop()
        DotTableBindingSource.EndEdit()
        DrawImage(ImageViewer1)


        ' Markers are rebuilt from scratch for the current row. The row count guard matters
        ' because BindingSource.Current is Nothing when the table is empty.
        ImageViewer1.Roi.Clear()
        If DJ_dbDataSet.DotTable.Rows.Count > 0 Then
            Dim newx = DJ_SetStr(CType(DotTableBindingSource.Current, DataRowView)(注释))
            AddPoint(newx)
        End If
        WriteXml()


    End Sub

    ''' <summary>
    ''' Keeps Position in step with the grid's current row. Markers are always cleared, but new ones
    ''' are only added once LoadComp is True.
    ''' </summary>
    Private Sub DotTableBindingSource_PositionChanged(sender As Object, e As EventArgs) Handles DotTableBindingSource.PositionChanged
        Position = DotTableBindingSource.Position
        ImageViewer1.Roi.Clear()

        ' Any exception while parsing the row or adding markers is discarded, which leaves the
        ' viewer with no markers for that row.
        Try
            If LoadComp Then
                If DJ_dbDataSet.DotTable.Rows.Count > 0 Then
                    Dim newx = DJ_SetStr(CType(DotTableBindingSource.Current, DataRowView)(注释))
                    AddPoint(newx)
                End If


            End If
        Catch ex As Exception
        End Try

    End Sub


End Class
