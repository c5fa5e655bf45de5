''' <summary>
''' Stores text log entries tagged with a LogType, and deletes or searches them through the
''' inherited _repository. Each repository call is waited on synchronously, so every method blocks
''' until the store finishes and failures reach the caller as exceptions. Age-based cleanup and
''' date-range search both rely on each row's CreationTime from the base entity.
''' </summary>
Public Class Log_db
    Inherits Base_db(Of Log_row)

    Public Enum LogType
        Program0
        Program1
        Program2
        Program3
        Program4
        Program5
        Program6
        Program7
        Program8
        Program9
        PLC
    End Enum

#Region "结构及枚举"

#End Region

#Region "函数"
    Public Sub New(Name As String, ID As Integer)
        MyBase.New(Name, ID)
    End Sub

    Public Sub AddLog(Type As LogType, Log As String)
        _repository.InsertAsync(New Log_row With {
            .Type = Type,
            .Log = Log
        }).Wait()
    End Sub

    Public Sub Del_Overdue()
        ' A LogSaveDay of zero or less keeps every entry; for example, 7 deletes rows created at
        ' or before this moment seven days ago.
        If PLC.LogSaveDay > 0 Then
            Dim SysDay As DateTime = DateTime.Now.AddDays(-PLC.LogSaveDay)
            _repository.DeleteAsync(Of Log_row)(Function(x) x.CreationTime <= SysDay).Wait()
        End If
    End Sub

    ''' <summary>
    ''' 删除指定类型日志
    ''' </summary>
    ''' <param name="Type">日志类型</param>
    Public Sub DelAll(Type As LogType)
        _repository.DeleteAsync(Of Log_row)(Function(x) x.Type = Type).Wait()
    End Sub

    ''' <summary>
    ''' Both date bounds are inclusive, and an empty Keyword drops the text filter. Every matching
    ''' row is read and returned newest first.
    ''' </summary>
    Public Function Find(Type As LogType, date1 As DateTime, date2 As DateTime, Keyword As String) As List(Of Log_row)
        ' Keyword must not be Nothing, since its Length is read; sorting happens in memory after
        ' the whole match set has been fetched.
        Return If(
            Keyword.Length > 0,
            _repository.GetListAsync(Of Log_row)(Function(s) s.CreationTime >= date1 AndAlso s.CreationTime <= date2 AndAlso s.Type = Type AndAlso s.Log.Contains(Keyword), 0, Integer.MaxValue).Result.Item1.OrderByDescending(Function(s) s.CreationTime),
            _repository.GetListAsync(Of Log_row)(Function(s) s.CreationTime >= date1 AndAlso s.CreationTime <= date2 AndAlso s.Type = Type, 0, Integer.MaxValue).Result.Item1.OrderByDescending(Function(s) s.CreationTime)
        ).ToList
    End Function
#End Region

End Class

Public Class Log_row
    Inherits Kintai.Entities.Entity
    Public Property Type As Log_db.LogType
    Public Property Log As String
End Class
