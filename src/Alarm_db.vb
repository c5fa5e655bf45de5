' Reads alarm definition rows through the inherited repository, waiting on each query, and returns
' them ordered by Addr.
Imports Kintai.Repositories
Public Class Alarm_db
    Inherits Base_db(Of Alarm_row)
    Sub New(Name As String, ID As Integer)
        MyBase.New(Name, ID)
    End Sub
    Public Function Find() As List(Of Alarm_row)
        Dim Rtn As List(Of Alarm_row)
        Rtn = Me._repository.GetListAsync(Of Alarm_row)(Function(s) True, 0, Integer.MaxValue, False, Nothing).Result.Item1.OrderBy(Function(s) s.Addr).ToList
        Return Rtn
    End Function
    Public Function Find(Addr As Double) As List(Of Alarm_row)
        Dim Rtn As List(Of Alarm_row)
        ' Fetches at most 50 matching rows, and the Addr ordering is applied only after that cap.
        Rtn = Me._repository.GetListAsync(Of Alarm_row)(Function(s) s.Addr = Addr, 0, 50, False, Nothing).Result.Item1.OrderBy(Function(s) s.Addr).ToList
        Return Rtn
    End Function
End Class
