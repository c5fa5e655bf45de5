' Stand-in for the FreeSql ORM (FreeSqlBuilder, IFreeSql, DataType): here it only names the SQLite file
' (through Mono.Data.Sqlite); the Kintai repository stand-in does the table work.
Imports System.IO
Imports Mono.Data.Sqlite

Public Interface IFreeSql
End Interface

Namespace FreeSql
    Public Enum DataType
        Sqlite
    End Enum

    Public Class FreeSqlBuilder
        Private _connectionString As String

        Public Function UseConnectionString(dataType As DataType, connectionString As String, Optional providerType As Type = Nothing) As FreeSqlBuilder
            _connectionString = connectionString
            Return Me
        End Function

        Public Function Build() As IFreeSql
            Return New SqliteFreeSql(_connectionString)
        End Function
    End Class

    Friend Class SqliteFreeSql
        Implements IFreeSql
        Private ReadOnly _connectionString As String

        Public Sub New(connectionString As String)
            ' The code builds "Data Source=<dir>\<name>.db"; on Linux the backslashes become folders.
            Dim b As New SqliteConnectionStringBuilder(connectionString)
            If Path.DirectorySeparatorChar = "/"c Then b.DataSource = b.DataSource.Replace("\"c, "/"c)
            _connectionString = b.ToString()
        End Sub

        Public Function Open() As SqliteConnection
            Dim conn As New SqliteConnection(_connectionString)
            conn.Open()
            Return conn
        End Function
    End Class
End Namespace
