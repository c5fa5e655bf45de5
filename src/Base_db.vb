' Each subclass gets its own SQLite file at DirPath & Name & ".db", with a FreeSql repository
' built once in the constructor and shared by every later call. The constructors set Name, ID and
' DirPath before Init runs, because Init reads them to create the folder, the ID generator and the
' schema for T. Every operation blocks on the async repository call. The four Find functions load
' all rows and sort them in memory.
Imports Kintai.Distributed.ID
Imports Kintai.Entities
Imports Kintai.Logging
Imports Kintai.Repositories
Imports FreeSql

Public MustInherit Class Base_db(Of T As {New, Kintai.Entities.Entity})
    Public _repository As Kintai.Repositories.IRepository
    Public ReadOnly Property Name As String
    ''' <summary>
    ''' Name is appended with no separator, so a DirPath passed to the constructor must end with
    ''' one.
    ''' </summary>
    Public ReadOnly Property DirPath As String = PLC.AppDataPath & "\"
    Public ReadOnly Property ID As Integer

    Public Sub New(Name As String, ID As Integer)
        _Name = Name
        _ID = ID
        Init()
    End Sub

    Public Sub New(Name As String, ID As Integer, DirPath As String)
        _Name = Name
        _ID = ID
        _DirPath = DirPath
        Init()
    End Sub

    Private Sub Init()
        Dim FilePath As String = DirPath & Name & ".db"
        Dim dir = System.IO.Path.GetDirectoryName(DataFile.LocalPath(FilePath))
        If Not System.IO.Directory.Exists(dir) Then
            System.IO.Directory.CreateDirectory(dir)
        End If
        ' CByte throws OverflowException when ID is outside 0 to 255, so ID must fit in a byte.
        Dim IdGen = New SnowFlakeIDGenerator(CByte(ID), 0, 1, 2, 41, 1612227600000L)
        ' 建立 FreeSql
        Dim fsql As IFreeSql = New FreeSqlBuilder().UseConnectionString(DataType.Sqlite, $"Data Source={FilePath}", Nothing).Build()
        ' 建立 Repository
        Dim logger = LoggerFactory.Instance.CreateLogger(Of FreeSqlRepository)()
        _repository = New FreeSqlRepository(fsql, IdGen, logger)
        ' The entity is registered before InitDatabaseAsync, so the schema for T is created; Wait
        ' makes the constructor block until that is done.
        CType(_repository, ICodeFirst).CodeFirst.AddEntity(Of T)()
        CType(_repository, ICodeFirst).InitDatabaseAsync().Wait()
    End Sub

    Public Sub Add(Row As T)
        _repository.InsertAsync(Row, Nothing).Wait()
    End Sub

    Public Sub Updata(Row As T)
        _repository.UpdateAsync(Row, Nothing).Wait()
    End Sub

    Public Function Find_ID_OrderBy() As List(Of T)
        ' Offset 0 with Integer.MaxValue as the count fetches every row, and Item1 holds the list.
        Dim Rows As List(Of T) = _repository.GetListAsync(Of T)(Function(s) True, 0, Integer.MaxValue, False, Nothing).Result.Item1
        Return Rows.OrderBy(Function(s) s.Id).ToList
    End Function

    Public Function Find_ID_OrderByDescending() As List(Of T)
        Dim Rows As List(Of T) = _repository.GetListAsync(Of T)(Function(s) True, 0, Integer.MaxValue, False, Nothing).Result.Item1
        Return Rows.OrderByDescending(Function(s) s.Id).ToList
    End Function

    Public Function Find_Time_OrderBy() As List(Of T)
        Dim Rows As List(Of T) = _repository.GetListAsync(Of T)(Function(s) True, 0, Integer.MaxValue, False, Nothing).Result.Item1
        Return Rows.OrderBy(Function(s) s.CreationTime).ToList
    End Function

    Public Function Find_Time_OrderByDescending() As List(Of T)
        Dim Rows As List(Of T) = _repository.GetListAsync(Of T)(Function(s) True, 0, Integer.MaxValue, False, Nothing).Result.Item1
        Return Rows.OrderByDescending(Function(s) s.CreationTime).ToList
    End Function


    Public Sub Del(Row As T)
        ' Only Row.Id is compared, so any row with that Id is removed, whatever its other values.
        _repository.DeleteAsync(Of T)(Function(s) s.Id = Row.Id, Nothing).Wait()
    End Sub

    Public Sub DelAll()
        _repository.DeleteAsync(Of T)(Function(s) True, Nothing).Wait()
    End Sub

End Class
