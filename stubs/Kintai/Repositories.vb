' Stand-in for the maker's in-house Kintai.Repositories library (IRepository, ICodeFirst, FreeSqlRepository):
' one table per entity type, named after it, with a column per public read/write property, in the SQLite
' file the IFreeSql names. Predicates are applied by loading the table and running the compiled expression.
Imports System.Globalization
Imports System.Linq.Expressions
Imports System.Reflection
Imports System.Threading
Imports FreeSql
Imports Kintai.Distributed.ID
Imports Kintai.Entities
Imports Microsoft.Extensions.Logging
Imports Mono.Data.Sqlite

Namespace Kintai.Repositories
    Public Interface IRepository
        Function InsertAsync(Of T As {Entity, New})(entity As T, Optional cancellationToken As CancellationToken = Nothing) As Task
        ' Writes every column of the row whose Id equals entity.Id.
        Function UpdateAsync(Of T As {Entity, New})(entity As T, Optional cancellationToken As CancellationToken = Nothing) As Task
        Function DeleteAsync(Of T As {Entity, New})(predicate As Expression(Of Func(Of T, Boolean)), Optional cancellationToken As CancellationToken = Nothing) As Task
        ' Matching rows ordered by Id (descending when asked), page pageIndex (from 0) of pageSize rows
        ' (all rows when pageSize is 0); Item2 is the number of matching rows before paging.
        Function GetListAsync(Of T As {Entity, New})(predicate As Expression(Of Func(Of T, Boolean)), Optional pageIndex As Integer = 0, Optional pageSize As Integer = 0, Optional descending As Boolean = False, Optional cancellationToken As CancellationToken = Nothing) As Task(Of (List(Of T), Long))
    End Interface

    Public Interface ICodeFirst
        ReadOnly Property CodeFirst As CodeFirstEntities
        ' Creates the table of every added entity type if absent and adds missing columns.
        Function InitDatabaseAsync() As Task
    End Interface

    Public Class CodeFirstEntities
        Friend ReadOnly Types As New List(Of Type)

        Friend Sub New()
        End Sub

        Public Sub AddEntity(Of T As {Entity, New})()
            If Not Types.Contains(GetType(T)) Then Types.Add(GetType(T))
        End Sub
    End Class

    Public Class FreeSqlRepository
        Implements IRepository, ICodeFirst

        Private Const DateFormat As String = "yyyy-MM-dd HH:mm:ss.fffffff"
        Private ReadOnly _db As SqliteFreeSql
        Private ReadOnly _ids As SnowFlakeIDGenerator
        Private ReadOnly _logger As ILogger
        Private ReadOnly _created As New HashSet(Of Type)
        Private ReadOnly _lock As New Object()

        Public Sub New(fsql As IFreeSql, idGenerator As SnowFlakeIDGenerator, logger As ILogger)
            _db = DirectCast(fsql, SqliteFreeSql)
            _ids = idGenerator
            _logger = logger
        End Sub

        Public ReadOnly Property CodeFirst As New CodeFirstEntities() Implements ICodeFirst.CodeFirst

        Public Function InitDatabaseAsync() As Task Implements ICodeFirst.InitDatabaseAsync
            Return Run(Function()
                           For Each t In CodeFirst.Types
                               EnsureTable(t)
                           Next
                           Return 0
                       End Function, Nothing)
        End Function

        Public Function InsertAsync(Of T As {Entity, New})(entity As T, Optional cancellationToken As CancellationToken = Nothing) As Task Implements IRepository.InsertAsync
            Return Run(Function()
                           If entity.Id = 0 Then entity.Id = _ids.NextId()
                           If entity.CreationTime = Nothing Then entity.CreationTime = DateTime.Now
                           Dim cols = Columns(GetType(T))
                           Dim names = String.Join(", ", cols.Select(Function(c) Q(c.Name)))
                           Dim params = String.Join(", ", cols.Select(Function(c, i) "@p" & i))
                           Return Execute(GetType(T), $"INSERT INTO {Q(GetType(T).Name)} ({names}) VALUES ({params})", {cols.Select(Function(c) c.GetValue(entity)).ToArray()})
                       End Function, cancellationToken)
        End Function

        Public Function UpdateAsync(Of T As {Entity, New})(entity As T, Optional cancellationToken As CancellationToken = Nothing) As Task Implements IRepository.UpdateAsync
            Return Run(Function()
                           Dim cols = Columns(GetType(T))
                           Dim sets = String.Join(", ", cols.Select(Function(c, i) $"{Q(c.Name)} = @p{i}"))
                           ' Column 0 is Id.
                           Return Execute(GetType(T), $"UPDATE {Q(GetType(T).Name)} SET {sets} WHERE {Q("Id")} = @p0", {cols.Select(Function(c) c.GetValue(entity)).ToArray()})
                       End Function, cancellationToken)
        End Function

        Public Function DeleteAsync(Of T As {Entity, New})(predicate As Expression(Of Func(Of T, Boolean)), Optional cancellationToken As CancellationToken = Nothing) As Task Implements IRepository.DeleteAsync
            Return Run(Function()
                           Dim rows = Query(predicate, False)
                           Return Execute(GetType(T), $"DELETE FROM {Q(GetType(T).Name)} WHERE {Q("Id")} = @p0", rows.Select(Function(r) New Object() {r.Id}).ToArray())
                       End Function, cancellationToken)
        End Function

        Public Function GetListAsync(Of T As {Entity, New})(predicate As Expression(Of Func(Of T, Boolean)), Optional pageIndex As Integer = 0, Optional pageSize As Integer = 0, Optional descending As Boolean = False, Optional cancellationToken As CancellationToken = Nothing) As Task(Of (List(Of T), Long)) Implements IRepository.GetListAsync
            Return Run(Function()
                           Dim rows = Query(predicate, descending)
                           Dim total As Long = rows.Count
                           If pageSize > 0 Then rows = rows.Skip(pageIndex * pageSize).Take(pageSize).ToList()
                           Return (rows, total)
                       End Function, cancellationToken)
        End Function

        ' Runs the work now, one call at a time, and hands back its result or failure as a finished Task.
        Private Function Run(Of R)(work As Func(Of R), cancellationToken As CancellationToken) As Task(Of R)
            If cancellationToken.IsCancellationRequested Then Return Task.FromCanceled(Of R)(cancellationToken)
            SyncLock _lock
                Try
                    Return Task.FromResult(work())
                Catch ex As Exception
                    _logger?.LogError(ex, "Repository operation failed")
                    Return Task.FromException(Of R)(ex)
                End Try
            End SyncLock
        End Function

        Private Function Query(Of T As {Entity, New})(predicate As Expression(Of Func(Of T, Boolean)), descending As Boolean) As List(Of T)
            Dim test = predicate.Compile()
            Dim cols = Columns(GetType(T))
            Dim rows As New List(Of T)
            EnsureTable(GetType(T))
            Using conn = _db.Open(), cmd = conn.CreateCommand()
                cmd.CommandText = $"SELECT {String.Join(", ", cols.Select(Function(c) Q(c.Name)))} FROM {Q(GetType(T).Name)} ORDER BY {Q("Id")} {If(descending, "DESC", "ASC")}"
                Using reader = cmd.ExecuteReader()
                    While reader.Read()
                        Dim row As New T()
                        For i = 0 To cols.Count - 1
                            Dim v = FromDb(reader.GetValue(i), cols(i).PropertyType)
                            If v IsNot Nothing Then cols(i).SetValue(row, v)
                        Next
                        If Matches(test, row) Then rows.Add(row)
                    End While
                End Using
            End Using
            Return rows
        End Function

        ' As in SQL, a comparison with a missing (Nothing) value does not match instead of failing.
        Private Shared Function Matches(Of T)(test As Func(Of T, Boolean), row As T) As Boolean
            Try
                Return test(row)
            Catch ex As NullReferenceException
                Return False
            End Try
        End Function

        ' Runs the statement once per parameter set, in one transaction; returns the rows affected.
        Private Function Execute(entityType As Type, sql As String, parameterSets As Object()()) As Integer
            EnsureTable(entityType)
            Dim count = 0
            Using conn = _db.Open(), tx = conn.BeginTransaction()
                For Each values In parameterSets
                    Using cmd = conn.CreateCommand()
                        cmd.Transaction = tx
                        cmd.CommandText = sql
                        For i = 0 To values.Length - 1
                            cmd.Parameters.AddWithValue("@p" & i, ToDb(values(i)))
                        Next
                        count += cmd.ExecuteNonQuery()
                    End Using
                Next
                tx.Commit()
            End Using
            Return count
        End Function

        Private Sub EnsureTable(entityType As Type)
            If _created.Contains(entityType) Then Return
            Dim cols = Columns(entityType)
            Dim table = Q(entityType.Name)
            Using conn = _db.Open()
                Using cmd = conn.CreateCommand()
                    cmd.CommandText = $"CREATE TABLE IF NOT EXISTS {table} ({Q("Id")} INTEGER PRIMARY KEY, " &
                        String.Join(", ", cols.Skip(1).Select(Function(c) $"{Q(c.Name)} {SqlType(c.PropertyType)}")) & ")"
                    cmd.ExecuteNonQuery()
                End Using
                Dim existing As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
                Using cmd = conn.CreateCommand()
                    cmd.CommandText = $"PRAGMA table_info({table})"
                    Using reader = cmd.ExecuteReader()
                        While reader.Read()
                            existing.Add(CStr(reader("name")))
                        End While
                    End Using
                End Using
                For Each c In cols.Where(Function(p) Not existing.Contains(p.Name))
                    Using cmd = conn.CreateCommand()
                        cmd.CommandText = $"ALTER TABLE {table} ADD COLUMN {Q(c.Name)} {SqlType(c.PropertyType)}"
                        cmd.ExecuteNonQuery()
                    End Using
                Next
            End Using
            _created.Add(entityType)
        End Sub

        ' Public read/write properties, Id first.
        Private Shared Function Columns(entityType As Type) As List(Of PropertyInfo)
            Return entityType.GetProperties(BindingFlags.Public Or BindingFlags.Instance).
                Where(Function(p) p.CanRead AndAlso p.CanWrite AndAlso p.GetIndexParameters().Length = 0).
                OrderBy(Function(p) If(p.Name = "Id", 0, 1)).ToList()
        End Function

        Private Shared Function Q(name As String) As String
            Return """" & name.Replace("""", """""") & """"
        End Function

        Private Shared Function SqlType(t As Type) As String
            t = If(Nullable.GetUnderlyingType(t), t)
            If t.IsEnum OrElse t Is GetType(Boolean) OrElse t Is GetType(Byte) OrElse t Is GetType(SByte) OrElse t Is GetType(Short) OrElse
               t Is GetType(UShort) OrElse t Is GetType(Integer) OrElse t Is GetType(UInteger) OrElse t Is GetType(Long) Then Return "INTEGER"
            If t Is GetType(Single) Then Return "REAL"
            If t Is GetType(Double) OrElse t Is GetType(Decimal) Then Return "DOUBLE"
            Return "TEXT"
        End Function

        Private Shared Function ToDb(value As Object) As Object
            If value Is Nothing Then Return DBNull.Value
            If TypeOf value Is DateTime Then Return DirectCast(value, DateTime).ToString(DateFormat, CultureInfo.InvariantCulture)
            If TypeOf value Is Boolean Then Return If(DirectCast(value, Boolean), 1L, 0L)
            If value.GetType().IsEnum Then Return Convert.ToInt64(value, CultureInfo.InvariantCulture)
            If TypeOf value Is Decimal Then Return Convert.ToDouble(value, CultureInfo.InvariantCulture)
            Return value
        End Function

        Private Shared Function FromDb(value As Object, t As Type) As Object
            If value Is Nothing OrElse TypeOf value Is DBNull Then Return Nothing
            t = If(Nullable.GetUnderlyingType(t), t)
            If t Is GetType(DateTime) Then Return DateTime.ParseExact(CStr(value), DateFormat, CultureInfo.InvariantCulture)
            If t Is GetType(Boolean) Then Return Convert.ToInt64(value, CultureInfo.InvariantCulture) <> 0
            If t.IsEnum Then Return [Enum].ToObject(t, Convert.ToInt64(value, CultureInfo.InvariantCulture))
            Return Convert.ChangeType(value, t, CultureInfo.InvariantCulture)
        End Function
    End Class
End Namespace
