''' <summary>The operation log, alarms, production log and I/O remarks, through the databases the start opens.</summary>
Public Class DataTests
    Public Sub New()
        ' Opens the databases used below. The tests share them, so each test clears or counts
        ' relative to what is already stored.
        Program.Start()
    End Sub

    <Fact>
    Public Sub OperationLogWritesFindsNewestFirstAndPurgesOverdue()
        ' Clears the Program3 entries so the search below sees only this test's two.
        PLC.LogDb.DelAll(Log_db.LogType.Program3)
        ' Type 3 and LogType.Program3 land in the same log, since the search by Program3 finds
        ' both entries.
        PLC.AddLog("first entry", 3)
        ' The pause gives the two entries distinct creation times, so the newest-first order is
        ' decided.
        Threading.Thread.Sleep(20)
        PLC.AddLog("second entry", Log_db.LogType.Program3)
        Dim Found = PLC.LogDb.Find(Log_db.LogType.Program3, Now.AddMinutes(-1), Now.AddMinutes(1), "entry")
        Assert.Equal({"second entry", "first entry"}, Found.Select(Function(r) r.Log).ToArray)
        ' An entry one day past LogSaveDay goes, one a day inside it stays.
        Dim Old = Found(1)
        ' Back-dated through the repository: this entry one day past LogSaveDay, the other one day
        ' inside it.
        Old.CreationTime = Now.AddDays(-PLC.LogSaveDay - 1)
        PLC.LogDb._repository.UpdateAsync(Old).Wait()
        Found(0).CreationTime = Now.AddDays(-PLC.LogSaveDay + 1)
        PLC.LogDb._repository.UpdateAsync(Found(0)).Wait()
        PLC.LogDb.Del_Overdue()
        ' The year-long window with empty search text finds every Program3 entry that was kept.
        Assert.Equal({"second entry"}, PLC.LogDb.Find(Log_db.LogType.Program3, Now.AddDays(-365), Now.AddMinutes(1), "").Select(Function(r) r.Log).ToArray)
    End Sub

    <Fact>
    Public Sub AlarmIsStoredOnceUntilReset()
        Dim Addr = 77.05
        PLC.AlarmLogDb.Add(New AlarmLog_row With {.Addr = Addr, .Trigger = True, .Alarm = "门未关 test", .AlarmE = "Door open"})
        ' The same address while still triggered is not stored again, so only one row exists.
        PLC.AlarmLogDb.Add(New AlarmLog_row With {.Addr = Addr, .Trigger = True, .Alarm = "门未关 test", .AlarmE = "Door open"})
        Assert.Single(PLC.AlarmLogDb.Find(Now.AddMinutes(-1), Now.AddMinutes(1), "Door open"))
        ' Updata resets the alarm at that address. After that, the same alarm is stored as a new
        ' row.
        PLC.AlarmLogDb.Updata(Now, Addr)
        PLC.AlarmLogDb.Add(New AlarmLog_row With {.Addr = Addr, .Trigger = True, .Alarm = "门未关 test", .AlarmE = "Door open"})
        Dim Rows = PLC.AlarmLogDb.Find(Now.AddMinutes(-1), Now.AddMinutes(1), "门未关")
        Assert.Equal(2, Rows.Count)
        Assert.Single(Rows, Function(r) Not r.Trigger)
        ' Nothing in these tests falls in the window two to three days back.
        Assert.Empty(PLC.AlarmLogDb.Find(Now.AddDays(-3), Now.AddDays(-2), ""))
        PLC.AlarmDb._repository.InsertAsync(New Alarm_row With {.Addr = 12.03}).Wait()
        Assert.All(PLC.AlarmDb.Find(12.03), Sub(r) Assert.Equal(12.03, r.Addr))
        Assert.NotEmpty(PLC.AlarmDb.Find(12.03))
    End Sub

    <Fact>
    Public Sub AlarmAndOperationLogSearchesReturnEveryMatchPastFifty()
        Dim From = Now.AddMinutes(-1)
        For i = 1 To 51
            ' 51 entries, one more than fifty, show that neither search stops at fifty.
            PLC.AlarmLogDb.Add(New AlarmLog_row With {.Addr = 78.0, .Trigger = False, .Alarm = "气压低 page", .AlarmE = "Low air page"})
        Next
        Assert.Equal(51, PLC.AlarmLogDb.Find(From, Now.AddMinutes(1), "Low air page").Count)
        PLC.LogDb.DelAll(Log_db.LogType.Program4)
        For i = 1 To 51
            PLC.AddLog("entry " & i, Log_db.LogType.Program4)
        Next
        Assert.Equal(51, PLC.LogDb.Find(Log_db.LogType.Program4, From, Now.AddMinutes(1), "").Count)
    End Sub

    <Fact>
    Public Sub ProductionLogAddsCountsOfATypeInTheHour()
        ' The NG total before the updates is the baseline, since earlier runs may have left rows.
        Dim Before = PLC.ProduceLogDb._repository.GetListAsync(Of ProduceLog_row)(Function(r) r.Type = ProduceLog_db.ProduceLogType.NG).Result.Item1.Sum(Function(r) r.Data)
        PLC.ProduceLogDb.Update(10, ProduceLog_db.ProduceLogType.NG)
        PLC.ProduceLogDb.Update(15, ProduceLog_db.ProduceLogType.NG)
        PLC.ProduceLogDb.Update(0, ProduceLog_db.ProduceLogType.NG)
        Dim Rows = PLC.ProduceLogDb._repository.GetListAsync(Of ProduceLog_row)(Function(r) r.Type = ProduceLog_db.ProduceLogType.NG).Result.Item1
        ' 10 + 15 + 0 adds 25. The distinct-date check shows one row per date for the type, so
        ' updates in the same hour add to one row.
        Assert.Equal(Before + 25, Rows.Sum(Function(r) r.Data))
        Assert.Equal(Rows.Select(Function(r) r.Date).Distinct.Count, Rows.Count)
    End Sub

    <Fact>
    Public Sub IORemarksInsertThenUpdateInTheCurrentLanguage()
        PLC.IO_db.Update(Bit_Type.X, 3.04, "急停", "急停按钮")
        ' A second update at the same address replaces the remark and the explanation rather than
        ' adding a row.
        PLC.IO_db.Update(Bit_Type.X, 3.04, "急停2", "急停按钮2")
        Assert.Equal("急停2", PLC.IO_db.Remarks(Bit_Type.X, 3.04))
        Assert.Equal("急停按钮2", PLC.IO_db.Explain(Bit_Type.X, 3.04))
        Assert.Single(PLC.IO_db._repository.GetListAsync(Of Io_row)(Function(r) r.Addr = 3.04 AndAlso r.Type = "X").Result.Item1)
        PLC.IO_db.Update(Bit_Type.DT, 500, "速度", "点胶速度")
        Assert.Equal("速度", PLC.IO_db.Remarks(Bit_Type.DT, 500))
        ' Bit_Type.DT and Data_Type.DT reach the same row.
        Assert.Equal("点胶速度", PLC.IO_db.Explain(Data_Type.DT, 500))
        Dim Row = PLC.IO_db._repository.GetListAsync(Of Io_row)(Function(r) r.Addr = 500 AndAlso r.Type = "DT").Result.Item1.Single
        ' Only the current language's columns are written, so R_EN stays empty or Nothing.
        Assert.Equal("", If(Row.R_EN, ""))
    End Sub
End Class
