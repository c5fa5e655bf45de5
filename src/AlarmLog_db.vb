' Logs alarm episodes through the inherited repository and waits on every async call with Result
' or Wait. Add inserts a row only when no row with the same Addr is still triggered. Updata later
' clears Trigger and sets ResetDate on those rows, so one Add and one Updata bracket an episode.
' Find lists rows in a creation-time window, newest first, and Del_Overdue prunes old rows.
Imports Kintai.Repositories
Public Class AlarmLog_db
    Inherits Base_db(Of AlarmLog_row)
    Sub New(Name As String, ID As Integer)
        MyBase.New(Name, ID)
    End Sub
    Public Sub Add(Alarm As AlarmLog_row)
        Dim AdA = Alarm.Addr
        ' Only whether any triggered row exists matters, so at most 50 are fetched.
        If Me._repository.GetListAsync(Of AlarmLog_row)(Function(s) s.Trigger = True AndAlso s.Addr = AdA, 0, 50, False, Nothing).Result.Item1.ToList.Count = 0 Then
            Me._repository.InsertAsync(Of AlarmLog_row)(Alarm, Nothing).Wait()
        End If
    End Sub
    Public Sub Del_Overdue()    '刪除超時的資料
        If PLC.LogSaveDay <= 0 Then Return
        ' With LogSaveDay 30, rows created 30 or more days before now are deleted; zero or less
        ' keeps everything.
        Dim cd = Date.Now.AddDays(-PLC.LogSaveDay)
        Me._repository.DeleteAsync(Of AlarmLog_row)((Function(s) s.CreationTime <= cd), Nothing).Wait()
    End Sub
    Public Function Find(date1 As Date, date2 As Date, Keyword As String) As List(Of AlarmLog_row)
        Dim Rtn As List(Of AlarmLog_row)
        If Keyword.Length > 0 Then
            Rtn = Me._repository.GetListAsync(Of AlarmLog_row)(Function(s) s.CreationTime >= date1 AndAlso s.CreationTime <= date2 AndAlso (s.Alarm.Contains(Keyword) OrElse s.AlarmE.Contains(Keyword)), 0, Integer.MaxValue, False, Nothing).Result.Item1.OrderByDescending(Function(s) s.CreationTime).ToList
        Else
            Rtn = Me._repository.GetListAsync(Of AlarmLog_row)(Function(s) s.CreationTime >= date1 AndAlso s.CreationTime <= date2, 0, Integer.MaxValue, False, Nothing).Result.Item1.OrderByDescending(Function(s) s.CreationTime).ToList
        End If
        Return Rtn
    End Function
    Public Sub Updata(ResetDate As Date, Addr As Double)
        Dim rows = Me._repository.GetListAsync(Of AlarmLog_row)(Function(s) s.Trigger = True AndAlso s.Addr = Addr, 0, 50, False, Nothing).Result.Item1.ToList
        If rows.Count > 0 Then
            For t As Integer = 0 To rows.Count - 1
                rows(t).ResetDate = ResetDate
                rows(t).Trigger = False
                Me._repository.UpdateAsync(Of AlarmLog_row)(rows(t), Nothing).Wait()
            Next
        End If
    End Sub
End Class
