Imports System.IO
Imports System.Reflection

''' <summary>Recipes through the Product control that the start makes (PLC.Product1, hosted here as MainForm hosts it) and the production log through ProduceLogForm.</summary>
Public Class RecipeTests
    ''' <summary>
    ''' The recipe control taken from the running program; every test in the class drives this same
    ''' control, and slots filled by one test stay filled for the others.
    ''' </summary>
    Private ReadOnly P As Product

    ''' <summary>
    ''' PerformClick on the control's buttons only fires when they can be selected, which needs a
    ''' shown form, so the control is put on a new shown form unless it already sits on one.
    ''' </summary>
    Public Sub New()
        Program.Start()
        P = PLC.Product1
        If P.FindForm Is Nothing Then
            Dim Host As New Form
            Host.Controls.Add(P)
            Host.Show()
        End If
        ' An administrator named chef is signed in here; the Loader column and the change log
        ' expect that name.
        PLC.SetUser(_User.管理员, UserChageMode.Man, "chef")
    End Sub

    ''' <summary>Selects slot Num and presses 新建, answering MaskForm with Id and Name; gives the messages shown.</summary>
    Private Function NewRecipe(Num As Integer, Id As String, Name As String) As List(Of String)
        ' The binding position picks the slot that 新建 acts on; slots are zero-based row indexes.
        P.PrescriptionBindingSource.Position = Num
        Return Dialogs.Run(AddressOf P.新建.PerformClick, Sub(f) Answer(f, Id, Name))
    End Function

    Private Shared Sub Answer(f As Form, Id As String, Name As String)
        ' DirectCast throws if the dialog is not a MaskForm, so an unexpected dialog fails the
        ' test.
        Dim m = DirectCast(f, MaskForm)
        m.Product_ID = Id
        m.Product_Name = Name
        ' Setting DialogResult closes the modal dialog and reports OK to the code that opened it.
        m.DialogResult = DialogResult.OK
    End Sub

    <Fact>
    Public Sub NewRecipeTakesItsIdAndNameAndIsStored()
        ' No message means the recipe was accepted.
        Assert.Empty(NewRecipe(10, "10", "Alpha"))
        Assert.Equal({"10", "Alpha"}, {P.GetProductID(10), P.GetName(10)})
        Dim Stored As New ProductDataSet
        ' The row is re-read from the database, with messages pumped between reads, until it shows
        ' the new name or three seconds pass; the asserts below fail if it never arrives.
        Dim Until = Now.AddSeconds(3)
        Do
            Application.DoEvents()
            Call New ProductDataSetTableAdapters.prescriptionTableAdapter().Fill(Stored.prescription)
        Loop Until Stored.prescription.Rows(10)("Name").Equals("Alpha") OrElse Now > Until
        Assert.Equal("10", Stored.prescription.Rows(10)("ProductID"))
        Assert.Equal("Alpha", Stored.prescription.Rows(10)("Name"))
    End Sub

    <Fact>
    Public Sub NewRecipeRefusesAnEmptyNameATakenIdOrAFullSlot()
        ' Slot 13 is filled first so that ID 13 is taken and slot 13 is occupied for the refusals
        ' below.
        NewRecipe(13, "13", "Gamma")
        Assert.Equal({"名称或产品ID不合法!"}, NewRecipe(12, "12", ""))
        Assert.Equal({"产品ID不能重复!"}, NewRecipe(12, "13", "Beta"))
        Assert.Equal(Product.EmptyName, P.GetName(12))
        Assert.Equal({"此位置已有配方,请选择空位置!"}, NewRecipe(13, "14", "Delta"))
        Assert.Equal({"13", "Gamma"}, {P.GetProductID(13), P.GetName(13)})
    End Sub

    <Fact>
    Public Sub LoadMakesARecipeCurrentAndTellsTheSubscribers()
        Dim Current = PLC.DT(P.Addr).S
        ' DT150 holds 321 while recipe 20 is created and is then cleared, so only the load can
        ' bring 321 back, as checked at the end.
        PLC.DT(150).S = 321
        NewRecipe(20, "20", "Loaded")
        PLC.DT(150).S = 0
        Dim Got As String = Nothing
        ' The flags are cleared first so the assert after loading proves that the load set every
        ' one.
        For Each d In PLC.Dis
            d.UpDate = False
        Next
        ' Slot, ID and name are concatenated: 20, "20" and "Loaded" give "2020Loaded".
        Dim Handler As Product.LoadCompleteEventHandler = Sub(No, Id, Name, LoadTime, SaveTime) Got = No & Id & Name
        AddHandler P.LoadComplete, Handler
        P.PrescriptionBindingSource.Position = 20
        Dim Said = Dialogs.Run(AddressOf P.加载.PerformClick)
        RemoveHandler P.LoadComplete, Handler
        ' The prompt counts slots from one, so slot 20 appears as 第21.
        Assert.StartsWith("确定要加载第21配方:Loaded吗?", Said.Single)
        Assert.Equal("2020Loaded", Got)
        Assert.All(PLC.Dis, Sub(d) Assert.True(d.UpDate))
        ' The word at Addr holds the current slot number; it is restored before the remaining
        ' asserts.
        Assert.Equal(20S, PLC.DT(P.Addr).S)
        PLC.DT(P.Addr).S = Current
        Assert.Equal(321S, PLC.DT(150).S)
        Assert.Equal("chef", P.ProductDataSet.prescription.Rows(20)("Loader"))
    End Sub

    <Fact>
    Public Sub SaveAsCopiesThePresentParametersIntoANewRecipe()
        Dim Current = PLC.DT(P.Addr).S
        ' DT151 gets a value that the new recipe must copy.
        PLC.DT(151).S = 77
        Dim Got As String = Nothing
        Dim Handler As Product.SaveAsCompleteEventHandler = Sub(OldNo, NewNo, OldId, NewId, Name, LoadTime, SaveTime) Got = OldNo & ">" & NewNo & NewId & Name
        AddHandler P.SaveAsComplete, Handler
        NewRecipe(30, "30", "Copy")
        RemoveHandler P.SaveAsComplete, Handler
        ' Creating a recipe raises SaveAsComplete with the current slot as the old number and 30
        ' as the new one.
        Assert.Equal(Current & ">30" & "30Copy", Got)
        ' GetDT gives the recipe's words comma-separated, so field 151 is DT151.
        Assert.Equal("77", P.GetDT(30).Split(","c)(151))
        Assert.Equal(Current, PLC.DT(P.Addr).S)
    End Sub

    <Fact>
    Public Sub DeleteEmptiesARecipeButRefusesTheCurrentOne()
        NewRecipe(40, "40", "Gone")
        NewRecipe(41, "41", "Running")
        Dim Current = PLC.DT(P.Addr).S
        ' Making slot 41 current puts it in production, and the delete refuses it.
        PLC.DT(P.Addr).S = 41
        P.PrescriptionBindingSource.Position = 41
        Assert.Equal({"产品正在生产中，不可进行删除操作！"}, Dialogs.Run(AddressOf P.删除.PerformClick))
        Assert.Equal("Running", P.GetName(41))
        P.PrescriptionBindingSource.Position = 40
        ' Slot 40 is not current, so the delete asks for confirmation and then resets it to
        ' EmptyName and an empty ID.
        Assert.Equal({"确定是否要删除当前产品:40 ?"}, Dialogs.Run(AddressOf P.删除.PerformClick))
        PLC.DT(P.Addr).S = Current
        Assert.Equal({Product.EmptyName, ""}, {P.GetName(40), P.GetProductID(40)})
        ' A slot whose name is null is selected with load and delete off.
        P.ProductDataSet.prescription.Rows(42)("Name") = DBNull.Value
        P.PrescriptionBindingSource.Position = 42
        Assert.False(P.加载.EEnabled OrElse P.删除.EEnabled)
        P.ProductDataSet.prescription.Rows(42)("Name") = Product.EmptyName
    End Sub

    <Fact>
    Public Sub ExportWritesTheDTWordsToTheChosenFolder()
        Dim Dir = Path.Combine(Path.GetTempPath, "export-" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(Dir)
        PLC.DT(160).U = &H1234US
        PLC.DT(161).U = 5
        Dim Ok As Boolean
        Dim Said = Dialogs.Run(Sub() Ok = P.ExportData(160, 2, False),
                               Sub(f)
                                   ' The dialog form keeps its FolderBrowserDialog in a private
                                   ' field named owner; setting SelectedPath there picks the
                                   ' folder as the operator would.
                                   DirectCast(f.GetType.GetField("owner", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f), FolderBrowserDialog).SelectedPath = Dir
                                   f.DialogResult = DialogResult.OK
                               End Sub)
        Assert.True(Ok)
        Assert.Equal({"导出成功！"}, Said)
        ' Each word is written low byte first: &H1234 becomes 34 12, and 5 becomes 05 00.
        Assert.Equal(New Byte() {&H34, &H12, 5, 0}, File.ReadAllBytes(Path.Combine(Dir, "基恩士数据.bin")))
        Directory.Delete(Dir, True)
    End Sub

    <Fact>
    Public Sub ChangeLogRecordsEachChangeWithTimeAndUser()
        NewRecipe(50, "50", "Logged")
        ' The edit is made by a second user so the log shows which user made each entry.
        PLC.SetUser(_User.管理员, UserChageMode.Man, "sous")
        P.PrescriptionBindingSource.Position = 50
        ' A double-click on the first text box opens the edit dialog, which is answered with ID 51
        ' and name Renamed; the protected handler is called through reflection.
        Dialogs.Run(Sub() GetType(Control).GetMethod("OnMouseDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(P.MyTextBox_1, {New MouseEventArgs(MouseButtons.Left, 2, 1, 1, 0)}),
                    Sub(f) Answer(f, "51", "Renamed"))
        Dim Log As New ProductLogDataSet
        Call New ProductLogDataSetTableAdapters.ProductLogTableAdapter().FillBy(Log.ProductLog, 50)
        ' The rename by sous and the creation by chef are both logged, in this order.
        Assert.Equal({"第50产品:Logged更改为Renamed,50更改为51", "处方51参数导入完成"}, Log.ProductLog.Rows.Cast(Of Data.DataRow).Select(Function(r) r("Text")).ToArray)
        Assert.Equal({"sous", "chef"}, Log.ProductLog.Rows.Cast(Of Data.DataRow).Select(Function(r) r("User")).ToArray)
        Assert.All(Log.ProductLog.Rows.Cast(Of Data.DataRow), Sub(r) Assert.InRange(CDate(r("Timer")), Now.AddMinutes(-1), Now))
    End Sub

    <Fact>
    Public Sub ProductionLogShowsTheCountsProduceLogDbHolds()
        Dim f As New ProduceLogForm
        Try
            f.Show()
            Dim Grid = f.ProduceLog.Controls.OfType(Of DataGridView).Single
            Dim Total = Function() CLng(Grid.Rows(24).Cells("OK").Value)
            ' The expected total is the sum of all OK records; Result waits for the async query,
            ' and Item1 holds the rows.
            Dim Stored = PLC.ProduceLogDb._repository.GetListAsync(Of ProduceLog_row)(Function(r) r.Type = ProduceLog_db.ProduceLogType.OK).Result.Item1
            Assert.Equal(Stored.Sum(Function(r) r.Data), Total())
            Dim Before = Total()
            ' Adding 7 OK must reach the grid through the form's refresh within three seconds.
            PLC.ProduceLogDb.Update(7, ProduceLog_db.ProduceLogType.OK)
            Dim Until = Now.AddSeconds(3)
            Do While Total() = Before AndAlso Now < Until
                Application.DoEvents()
            Loop
            Assert.Equal(Before + 7, Total())
        Finally
            f.Close() ' a PLCForm leaves the scan only when closed
        End Try
    End Sub
End Class
