Imports System.IO
Imports Mono.Data.Sqlite

''' <summary>
''' The SQLite files behind the DataSets (JT_db.mdb, the recipe file): each open creates the file and
''' its tables when absent; Fill reads rows into a DataTable and Update writes its changes back.
''' </summary>
Friend Module DataFile

    ''' <summary>The code's backslash paths as paths of this system.</summary>
    Public Function LocalPath(FilePath As String) As String
        Return If(Path.DirectorySeparatorChar = "/"c, FilePath.Replace("\"c, "/"c), FilePath)
    End Function

    Public Function Open(FilePath As String, Schema As String) As SqliteConnection
        FilePath = LocalPath(FilePath)
        Directory.CreateDirectory(Path.GetDirectoryName(FilePath))
        Dim Conn As New SqliteConnection("Data Source=" & FilePath)
        Conn.Open()
        Using Cmd = Conn.CreateCommand()
            Cmd.CommandText = Schema
            Cmd.ExecuteNonQuery()
        End Using
        Return Conn
    End Function

    ''' <summary>Runs Sql with the values as @p0, @p1 … and adds the rows read to Table.</summary>
    Public Function Fill(Table As DataTable, ClearBeforeFill As Boolean, FilePath As String, Schema As String, Sql As String, ParamArray Values() As Object) As Integer
        Using Conn = Open(FilePath, Schema), Cmd = Conn.CreateCommand()
            Cmd.CommandText = Sql
            For i = 0 To Values.Length - 1
                Cmd.Parameters.AddWithValue("@p" & i, If(Values(i), DBNull.Value))
            Next
            If ClearBeforeFill Then Table.Clear()
            Using Da As New SqliteDataAdapter(Cmd)
                Return Da.Fill(Table)
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Writes the added, changed and deleted rows of Table to the table of the same name, matched
    ''' on the Key column. With KeyFromDb the key of an added row is given by the file.
    ''' </summary>
    Public Function Update(Table As DataTable, FilePath As String, Schema As String, Key As String, KeyFromDb As Boolean) As Integer
        If Table.GetChanges() Is Nothing Then Return 0
        Dim Cols = Table.Columns.Cast(Of DataColumn).Where(Function(c) Not (KeyFromDb AndAlso c.ColumnName = Key)).ToList
        Dim Names = String.Join(", ", Cols.Select(Function(c) """" & c.ColumnName & """"))
        Dim Params = String.Join(", ", Cols.Select(Function(c, i) "@p" & i))
        Dim Sets = String.Join(", ", Cols.Select(Function(c, i) """" & c.ColumnName & """ = @p" & i))
        Dim NewKeys As New List(Of KeyValuePair(Of DataRow, Long))
        Dim Count = 0
        Using Conn = Open(FilePath, Schema), Tx = Conn.BeginTransaction()
            For Each Row As DataRow In Table.Rows
                If Row.RowState = DataRowState.Unchanged Then Continue For
                Using Cmd = Conn.CreateCommand()
                    Cmd.Transaction = Tx
                    Select Case Row.RowState
                        Case DataRowState.Added
                            Cmd.CommandText = $"INSERT INTO ""{Table.TableName}"" ({Names}) VALUES ({Params})"
                        Case DataRowState.Modified
                            Cmd.CommandText = $"UPDATE ""{Table.TableName}"" SET {Sets} WHERE ""{Key}"" = @key"
                        Case DataRowState.Deleted
                            Cmd.CommandText = $"DELETE FROM ""{Table.TableName}"" WHERE ""{Key}"" = @key"
                    End Select
                    If Row.RowState <> DataRowState.Deleted Then
                        For i = 0 To Cols.Count - 1
                            Cmd.Parameters.AddWithValue("@p" & i, Row(Cols(i)))
                        Next
                    End If
                    If Row.RowState <> DataRowState.Added Then Cmd.Parameters.AddWithValue("@key", Row(Key, DataRowVersion.Original))
                    Count += Cmd.ExecuteNonQuery()
                    If KeyFromDb AndAlso Row.RowState = DataRowState.Added Then
                        Cmd.Parameters.Clear()
                        Cmd.CommandText = "SELECT last_insert_rowid()"
                        NewKeys.Add(New KeyValuePair(Of DataRow, Long)(Row, CLng(Cmd.ExecuteScalar())))
                    End If
                End Using
            Next
            Tx.Commit()
        End Using
        For Each k In NewKeys
            k.Key(Key) = k.Value
        Next
        Table.AcceptChanges()
        Return Count
    End Function

End Module
