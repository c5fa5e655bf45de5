Imports System.Reflection
Imports PLCAP.Dispensing

''' <summary>
''' The program editor on PLC.Dis(0), set up as its opener sets it, driven through its handlers;
''' its dialogs (DJ_Edit_Form, BatchChangeForm, CADForm, message boxes) answered as the operator does.
''' </summary>
Public Class DJFormTests
    Implements IDisposable
    ''' <summary>
    ''' The dispensing head every test drives: head 0, as the start or PLC.InitDispensing created
    ''' it.
    ''' </summary>
    Private ReadOnly D As Dispensing
    ''' <summary>
    ''' Recovery is the XML file the editor loads when it opens, and that tests read back to see
    ''' what it saved. DotData is the folder a copied program is written to.
    ''' </summary>
    Private ReadOnly Recovery, DotData As String
    ''' <summary>
    ''' The editor under test. Press, Sel, Steps and Lines all work on the form opened last, and
    ''' Dispose closes it if a test left it open.
    ''' </summary>
    Private F As DJForm

    Public Sub New()
        Program.Start()
        ' The start made them; again when another test has set up the motion controller anew.
        If PLC.Dis.Length = 0 OrElse PLC.Dis(0).AxisX(0) IsNot XTControler.Card.Axis(0) Then PLC.InitDispensing()
        ' D is taken only after the re-initialisation above, so it is the head bound to the
        ' current controller's axes.
        D = PLC.Dis(0)
        ' Manual mode of the program (PLC.Manual reads WR902 of the running PLC program).
        PLC.WR(902 + PLC.ProgramNum * 10).B(D.ProgramNum) = True
        ' A 100 by 100 panel is set before each test, because one test changes it to 150 by 50.
        Panle.Width = 100
        Panle.Length = 100
        ' The editor's file (Data\Recovery) and the copy-to folder (DotData) of recipe 0.
        Dim S = PLC.DT(PLC.Product1.Addr).S
        ' The file name joins the head's iDMC and EditNum with "&". It sits under a folder named
        ' by the product string read from the recipe.
        Recovery = PLC.AppDataPath & "\Data\Recovery\" & S & "\" & D.iDMC & "&" & D.EditNum & ".xml"
        DotData = PLC.AppDataPath & "\DotData\" & S & "\0\"
        ' The path is built with backslashes; turning them into slashes lets GetDirectoryName find
        ' the folder part where "/" is the separator.
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(Recovery.Replace("\", "/")))
        IO.Directory.CreateDirectory(DotData)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If F IsNot Nothing Then F.Close()
    End Sub

    ''' <summary>Saves the steps as the editor's file and opens the editor on it.</summary>
    Private Sub Open(ParamArray Steps As Object())
        ' The file has to exist before the form opens, because the editor loads its list from it.
        Write(Steps)
        Reopen()
    End Sub
    Private Sub Write(ParamArray Steps As Object())
        Dim T As New DJ_dbDataSet
        For Each S In Steps
            ' Each row gets the current row count as its ID, so IDs run 0, 1, 2 in step order. The
            ' step itself is stored as the string DJ_GetStr makes of it.
            T.DotTable.Rows.Add(T.DotTable.Rows.Count, DJ_GetStr(S))
        Next
        T.DotTable.WriteXml(Recovery)
    End Sub

    Private Sub Reopen()
        ' EditStr holds the names of the 19 DJ_Type values from 9 to 27. CopyStr has the single
        ' entry 5, which the copy test targets.
        F = New DJForm With {.Dis = D, .EditStr = Enumerable.Range(9, 19).Select(Function(i) CType(i, DJ_Type).ToString).ToList,
                             .CopyStr = New List(Of UInteger) From {5}, .MaxSpeed = 500, .UserDJ = _User.来宾, .L = 100, .ImageBuffer = New Vision.VisionImage,
                             .OperationAddr = 1000, .Go_Addr = 230} ' the main window's words for head 0, past the recipe's panel size
        ' Shown modeless, so the handlers run on the test thread while the form is live.
        F.Show()
    End Sub

    Private Shared Function All(c As Control) As IEnumerable(Of Control)
        ' Depth first: each control comes before its own children, so the order follows the
        ' dialog's control tree.
        Return c.Controls.Cast(Of Control).SelectMany(Function(x) {x}.Concat(All(x)))
    End Function

    ''' <summary>Calls a handler of the editor; Fill answers its dialog, message boxes get Answer.</summary>
    Private Sub Press(Handler As String, Optional Fill As Action(Of Form) = Nothing, Optional Answer As DialogResult = DialogResult.OK)
        ' The timer ticks inside the modal loop that the handler's dialog starts. That is how a
        ' dialog gets answered while Invoke is still blocked.
        Dim t As New Timer With {.Interval = 30}
        AddHandler t.Tick, Sub()
                               ' The last visible modal form is the innermost dialog. If none is
                               ' open yet, the tick does nothing and the next tick tries again.
                               Dim Dlg = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(o) o.Visible AndAlso o.Modal)
                               If Dlg Is Nothing Then Return
                               ' Message boxes are recognised by type name and given Answer, which
                               ' ends their modal loop.
                               If Dlg.GetType.Name = "MessageBoxForm" Then
                                   Dlg.DialogResult = Answer
                               ElseIf Fill IsNot Nothing Then
                                   ' Fill runs again on every tick while the dialog stays open, so
                                   ' it has to confirm or close the dialog.
                                   Try : Fill(Dlg) : Catch : Dlg.Close() : End Try ' a failure, not a hang
                               End If
                           End Sub
        t.Start()
        Try
            ' The handler must be a non-public instance method taking a sender and event args; it
            ' receives Nothing as the sender.
            GetType(DJForm).GetMethod(Handler, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(F, {Nothing, EventArgs.Empty})
        Finally
            ' Disposed even when the handler throws, so the timer cannot answer a dialog opened by
            ' a later call.
            t.Dispose()
        End Try
    End Sub

    ''' <summary>Picks the step type in the edit dialog (Type -1: keeps it), enters the first values and confirms.</summary>
    Private Shared Function Edit(Type As DJ_Type, ParamArray Values As Decimal()) As Action(Of Form)
        Return Sub(f)
                   With DirectCast(f, DJ_Edit_Form)
                       ' The combo's index is used as the DJ_Type value, so the combo's item order
                       ' must match the enum.
                       If Type <> DJ_Type.无 Then .ComboBox1.SelectedIndex = Type
                       Dim Boxes = {.MyNumericUpDown1, .MyNumericUpDown2, .MyNumericUpDown3}
                       ' Values fill the first boxes in order, and boxes past them keep their
                       ' values. A fourth value would throw, and Press turns that into closing the
                       ' dialog.
                       For k = 0 To Values.Length - 1
                           Boxes(k).Value = Values(k)
                       Next
                       .AcceptButton.PerformClick()
                   End With
               End Sub
    End Function

    ''' <summary>Rows Start..End and the value in the batch dialog.</summary>
    Private Shared Function Batch(Start As Integer, [End] As Integer, Value As Decimal) As Action(Of Form)
        Return Sub(f)
                   ' The first three NumericUpDown controls in tree order are taken as start row,
                   ' end row and value.
                   Dim Boxes = All(f).OfType(Of NumericUpDown).ToArray
                   Boxes(0).Value = Start : Boxes(1).Value = [End] : Boxes(2).Value = Value
                   f.AcceptButton.PerformClick()
               End Sub
    End Function

    Private Sub Sel(Row As Integer)
        ' Both the binding position and the grid selection are set, so a handler reading either
        ' one sees the same row.
        F.DotTableBindingSource.Position = Row
        F.DotTableDataGridView.Rows(Row).Selected = True
    End Sub

    Private Function Steps() As String()
        Return F.DJ_dbDataSet.DotTable.Rows.Cast(Of DJ_dbDataSet.DotTableRow).Select(Function(r) r.参数).ToArray
    End Function

    Private Function Lines() As DJ_Line()
        ' CType fails for a step that is not a DJ_Line, so Lines is only used on lists made of
        ' line steps.
        Return Steps.Select(Function(s) CType(DJ_SetStr(s), DJ_Line)).ToArray
    End Function

    Private Shared Function L(X As Double) As DJ_Line
        ' Speed 50 is the value the batch test expects on the rows it leaves untouched.
        Return New DJ_Line With {.X = X, .Speed = 50}
    End Function

    <Fact>
    Public Sub AddInsertAndEditGoThroughTheEditDialog()
        Open()
        Press("新建ToolStripMenuItem_Click", Edit(DJ_Type.直线, 10, 5))
        Press("新建ToolStripMenuItem_Click", Edit(DJ_Type.结束点, 3))
        ' Row 1 is the end point, so the insert puts the delay before it, giving 直线, 延时, 结束点.
        Sel(1)
        Press("插入ToolStripMenuItem_Click", Edit(DJ_Type.延时, 20))
        Sel(0)
        ' Type 无 keeps the line, and only the first box (X) is entered, so Y stays 5.
        Press("修改ToolStripMenuItem_Click", Edit(DJ_Type.无, 12))
        Assert.Equal(New Integer() {DJ_Type.直线, DJ_Type.延时, DJ_Type.结束点}, Steps.Select(Function(s) CInt(DJ_GetType(s))))
        Dim Line = CType(DJ_SetStr(Steps(0)), DJ_Line)
        Assert.Equal({12.0, 5.0}, {Line.X, Line.Y})
        Assert.Equal(20, CInt(CType(DJ_SetStr(Steps(1)), DJ_Delay).Delay))
        Assert.Equal(3.0, CType(DJ_SetStr(Steps(2)), DJ_End).WaitPos)
        ' Rows are numbered in order, the grid shows the list and the editor's file holds it.
        Assert.Equal({0, 1, 2}, F.DJ_dbDataSet.DotTable.Rows.Cast(Of DJ_dbDataSet.DotTableRow).Select(Function(r) r.ID))
        Assert.Equal(Steps, F.DotTableDataGridView.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(1).Value)))
        Dim Saved As New DJ_dbDataSet
        Saved.DotTable.ReadXml(Recovery)
        Assert.Equal(Steps, Saved.DotTable.Rows.Cast(Of DJ_dbDataSet.DotTableRow).Select(Function(r) r.参数))
    End Sub

    <Fact>
    Public Sub DeleteAndMoveReorderTheListAndUndoRestoresIt()
        Open(L(1), L(2), L(3))
        Sel(1)
        ' Deleting X=2 from 1, 2, 3 leaves 1, 3 and renumbers the IDs to 0, 1.
        Press("删除ToolStripMenuItem_Click")
        Assert.Equal({1.0, 3.0}, Lines.Select(Function(x) x.X))
        Assert.Equal({0, 1}, F.DJ_dbDataSet.DotTable.Rows.Cast(Of DJ_dbDataSet.DotTableRow).Select(Function(r) r.ID))
        Sel(0)
        Press("下移ToolStripMenuItem_Click")
        Assert.Equal({3.0, 1.0}, Lines.Select(Function(x) x.X))
        ' Undo steps back one change at a time: first the move, then the delete.
        Press("恢复ToolStripMenuItem_Click")
        Assert.Equal({1.0, 3.0}, Lines.Select(Function(x) x.X))
        Press("恢复ToolStripMenuItem_Click")
        Assert.Equal({1.0, 2.0, 3.0}, Lines.Select(Function(x) x.X))
        ' Nothing is left to undo.
        Press("恢复ToolStripMenuItem_Click")
        Assert.Equal({1.0, 2.0, 3.0}, Lines.Select(Function(x) x.X))
    End Sub

    <Fact>
    Public Sub UndoAndRedoPastAFullUndoListGiveTheListBack()
        Open()
        For k = 1 To 11
            Press("新建ToolStripMenuItem_Click", Edit(DJ_Type.直线, k))
        Next
        ' After eleven additions, two undos remove the last two, leaving X 1 to 9.
        Press("恢复ToolStripMenuItem_Click")
        Press("恢复ToolStripMenuItem_Click")
        Assert.Equal({1.0, 2, 3, 4, 5, 6, 7, 8, 9}, Lines.Select(Function(x) x.X))
        Press("重做ToolStripMenuItem_Click")
        Press("重做ToolStripMenuItem_Click")
        Assert.Equal(Enumerable.Range(1, 11).Select(Function(k) CDbl(k)), Lines.Select(Function(x) x.X))
        ' The editor's file holds the list redo gave back.
        Dim Saved As New DJ_dbDataSet
        Saved.DotTable.ReadXml(Recovery)
        Assert.Equal(Steps, Saved.DotTable.Rows.Cast(Of DJ_dbDataSet.DotTableRow).Select(Function(r) r.参数))
    End Sub

    <Fact>
    Public Sub BatchChangesShiftXAndSetTheSpeedOfTheChosenRows()
        Open(L(10), L(10), L(10), L(10), L(10), L(10))
        ' Rows count from 0 and both ends are included, so rows 2 to 4 shift from 10 by -2.5 to
        ' 7.5. The speed batch below sets rows 1 and 2 to 30 rather than shifting them.
        Press("批量修改X轴位置_Click", Batch(2, 4, -2.5D))
        Assert.Equal({10, 10, 7.5, 7.5, 7.5, 10}, Lines.Select(Function(x) x.X))
        Press("批量修改点胶速度_Click", Batch(1, 2, 30))
        Assert.Equal({50.0, 30, 30, 50, 50, 50}, Lines.Select(Function(x) x.Speed))
    End Sub

    <Fact>
    Public Sub CopiedMovedProgramIsSavedAndOpensAgain()
        Open(L(1), L(2))
        ' Copy to program 5 of table 0 (CopyStr entry 5: shown as 0-5).
        Press("复制到_Click", Answer:=DialogResult.Yes)
        Dim Copy As New DJ_dbDataSet
        Copy.DotTable.ReadXml(DotData & "5.dd0")
        Assert.Equal(Steps, Copy.DotTable.Rows.Cast(Of DJ_dbDataSet.DotTableRow).Select(Function(r) r.参数))
        Sel(1)
        ' Nothing saves by hand here: reopening reads only the editor's file, so the order 2, 1
        ' shows the editor wrote the file on the move.
        Press("上移ToolStripMenuItem_Click")
        F.Close()
        Reopen()
        Assert.Equal({2.0, 1.0}, Lines.Select(Function(x) x.X))
    End Sub

    <Fact>
    Public Sub TheHeadRunsTheProgramTheEditorSaved()
        Open()
        Press("新建ToolStripMenuItem_Click", Edit(DJ_Type.初始化))
        Press("新建ToolStripMenuItem_Click", Edit(DJ_Type.起始点, 4, 6))
        Press("新建ToolStripMenuItem_Click", Edit(DJ_Type.直线, 14, 6))
        Press("新建ToolStripMenuItem_Click", Edit(DJ_Type.结束点))
        ' The editor is closed first. The head then runs from the list it loads itself, which
        ' holds the four rows as saved.
        F.Close()
        For i = 0 To 2
            ' The axes are marked homed and given a nonzero dot speed limit, so that the run can
            ' start.
            XTControler.Card.Axis(i).Home_OK = True
            XTControler.Card.Axis(i).DotMaxVel(0) = 200
        Next
        D.ALM_Code = DJ_ALM.正常
        Assert.True(D.Run(New CCDPosition, New BaseStructure.XYPosition, True, True, Nothing))
        Assert.Equal(4, D.DJ_dbDataSet.DotTable.Rows.Count)
        Dim Sw = Diagnostics.Stopwatch.StartNew()
        ' Waits at most 10 s for the head to finish. The asserts then check that it ended without
        ' an alarm at the line's end point (14, 6).
        Do While D.Busy AndAlso Sw.ElapsedMilliseconds < 10000 : Threading.Thread.Sleep(5) : Loop
        Assert.Equal(DJ_ALM.正常, D.ALM_Code)
        Assert.Equal(14, XTControler.Card.Axis(0).Position(True), 3)
        Assert.Equal(6, XTControler.Card.Axis(1).Position(True), 3)
    End Sub

    <Fact>
    Public Sub TheMainWindowsEditorPreviewsAStepAtItsOwnAddresses()
        ' A panel size different from the constructor's 100 by 100 shows that the recipe words
        ' keep it.
        Panle.Width = 150 : Panle.Length = 50
        Write(New DJ_Move With {.X = 12.5, .Y = 7.25, .Z = 3}, New DJ_Move With {.X = 22.5, .Y = 17.25, .Z = 3})
        ' A snapshot of the first 200 recipe words, compared after the editor opens to show it
        ' changed none of them.
        Dim Recipe = Enumerable.Range(0, 200).Select(Function(i) PLC.DT(i).U).ToArray
        WithMainForm(Sub(m)
                         m.OpenDJForm(0)
                         F = Application.OpenForms.OfType(Of DJForm).Last
                         Sel(1)
                         ' The panel size and the rest of the recipe stay; the preview is at the head's own words.
                         Assert.Equal(Recipe, Enumerable.Range(0, 200).Select(Function(i) PLC.DT(i).U))
                         ' Selecting the second move previews it in hundredths: X 22.5 as 2250, Y
                         ' 17.25 as 1725 and Z 3 as 300. Each is a two-word value, at
                         ' OperationAddr+1, +3 and +5.
                         Assert.Equal({4, 2250, 1725, 300}, {PLC.DT(F.OperationAddr).S, PLC.DT(F.OperationAddr + 1).L, PLC.DT(F.OperationAddr + 3).L, PLC.DT(F.OperationAddr + 5).L})
                         ' 移动到 holds its input through the scans, which rewrite the motion I/O's inputs.
                         Press("移动到_MouseDown")
                         ' The pause lets several scans pass, so the bit has to survive their
                         ' rewrite of the inputs.
                         Threading.Thread.Sleep(200)
                         Assert.True(PLC.X(F.Go_Addr))
                         Press("移动到_MouseLeave1")
                         Assert.False(PLC.X(F.Go_Addr))
                     End Sub)
        ' Cleared so that Dispose does not close this form again.
        F = Nothing
    End Sub

    <Fact>
    Public Sub CadImportReplacesTheListWithTheDrawingsPath()
        Open(L(1))
        Dim Dxf = IO.Path.Combine(Application.StartupPath, "path.dxf")
        ' A DXF with one LWPOLYLINE whose 10/20 group codes give three vertices: (1,2), (4,2) and
        ' (4,6).
        IO.File.WriteAllLines(Dxf, {"0", "LWPOLYLINE", "10", "1", "20", "2", "10", "4", "20", "2", "10", "4", "20", "6", "0", "EOF"})
        Press("导入ToolStripMenuItem_Click", Sub(f)
                                               All(f).OfType(Of TextBox).First.Text = Dxf
                                               All(f).OfType(Of Button).First(Function(b) b.Text = "OK").PerformClick()
                                           End Sub)
        ' The single line step is replaced. The start point is the first vertex, a curve point the
        ' second and the curve end the third, wrapped in init, drive and end steps.
        Assert.Equal(New Integer() {DJ_Type.初始化, DJ_Type.起始点, DJ_Type.驱动, DJ_Type.曲线点, DJ_Type.曲线结束点, DJ_Type.驱动, DJ_Type.结束点},
                     Steps.Select(Function(s) CInt(DJ_GetType(s))))
        Dim P = CType(DJ_SetStr(Steps(1)), DJ_Start), C = CType(DJ_SetStr(Steps(3)), DJ_Curve), E = CType(DJ_SetStr(Steps(4)), DJ_Curve_End)
        Assert.Equal({1.0, 2, 4, 2, 4, 6}, {P.X, P.Y, C.X, C.Y, E.X, E.Y})
    End Sub
End Class
