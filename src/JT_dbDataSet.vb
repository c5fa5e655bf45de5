Imports System.ComponentModel

''' <summary>
''' The users of the login (table User) and the user levels (table longin), kept in the SQLite file
''' JT_db.mdb under PLC.AppDataPath.
''' </summary>
Public Class JT_dbDataSet
    Inherits DataSet

    ''' <summary>
    ''' FilePath appends this name directly to PLC.AppDataPath with no separator, so that path must
    ''' end with a folder separator for the file to land inside the folder.
    ''' </summary>
    Friend Const FileName As String = "JT_db.mdb"
    ''' <summary>
    ''' Both adapters pass this script with every Fill and Update call. The IF NOT EXISTS and INSERT
    ''' OR IGNORE clauses mean that running it on an existing file keeps its tables and the three
    ''' level rows, while a new file gets them.
    ''' </summary>
    Friend Const Schema As String =
        "CREATE TABLE IF NOT EXISTS ""User"" (ID INTEGER PRIMARY KEY, loginName TEXT, loginPassword TEXT, loginLeve INTEGER, CardID TEXT);" &
        "CREATE TABLE IF NOT EXISTS longin (ID INTEGER PRIMARY KEY, Type TEXT);" &
        "INSERT OR IGNORE INTO longin (ID, Type) VALUES (0, '操作员'), (1, '调机员'), (2, '管理员');"

    Public ReadOnly Property User As New UserDataTable
    Public ReadOnly Property longin As New longinDataTable

    ''' <summary>
    ''' The tables are added here, so the DataSet holds both from construction. Their column names
    ''' and types match the Schema columns and the adapters' SELECT lists.
    ''' </summary>
    Public Sub New()
        DataSetName = "JT_dbDataSet"
        Tables.Add(User)
        Tables.Add(longin)
    End Sub

    Friend Shared ReadOnly Property FilePath As String
        Get
            Return PLC.AppDataPath & FileName
        End Get
    End Property

    Public Class UserDataTable
        Inherits DataTable
        Public Sub New()
            MyBase.New("User")
            Columns.Add("ID", GetType(Integer))
            Columns.Add("loginName", GetType(String))
            Columns.Add("loginPassword", GetType(String))
            Columns.Add("loginLeve", GetType(Integer))
            Columns.Add("CardID", GetType(String))
        End Sub
    End Class

    Public Class longinDataTable
        Inherits DataTable
        Public Sub New()
            MyBase.New("longin")
            Columns.Add("ID", GetType(Integer))
            Columns.Add("Type", GetType(String))
        End Sub
    End Class
End Class

Namespace JT_dbDataSetTableAdapters

    Public Class UserTableAdapter
        Inherits Component
        ''' <summary>
        ''' Passed straight to DataFile.Fill on every call, and True unless a caller changes it.
        ''' </summary>
        Public Property ClearBeforeFill As Boolean = True

        Public Function Fill(Table As JT_dbDataSet.UserDataTable) As Integer
            ' Rows arrive ordered by ID, and the count comes from DataFile.Fill.
            Return DataFile.Fill(Table, ClearBeforeFill, JT_dbDataSet.FilePath, JT_dbDataSet.Schema, "SELECT ID, loginName, loginPassword, loginLeve, CardID FROM ""User"" ORDER BY ID")
        End Function

        Public Function Update(Table As JT_dbDataSet.UserDataTable) As Integer
            Return DataFile.Update(Table, JT_dbDataSet.FilePath, JT_dbDataSet.Schema, "ID", False)
        End Function
    End Class

    ''' <summary>
    ''' This adapter has only Fill, so the level table is read here but never written back.
    ''' </summary>
    Public Class longinTableAdapter
        Inherits Component
        Public Property ClearBeforeFill As Boolean = True

        Public Function Fill(Table As JT_dbDataSet.longinDataTable) As Integer
            Return DataFile.Fill(Table, ClearBeforeFill, JT_dbDataSet.FilePath, JT_dbDataSet.Schema, "SELECT ID, Type FROM longin ORDER BY ID")
        End Function
    End Class

End Namespace
