Imports System.IO

''' <summary>
''' The soft PLC's databases: the I/O remarks, the operation log, the alarms, the alarm log and the
''' production log (SQLite files under AppDataPath), the user file and the recipe control.
''' </summary>
Partial Public Class PLC

    ''' <summary>Registry key of the program's settings (the vendor password of the login).</summary>
    Public Const AppRegister As String = "HKEY_CURRENT_USER\Software\PLCAP"

    Public Shared IO_db As Io_db
    Public Shared LogDb As Log_db
    Public Shared AlarmDb As Alarm_db
    Public Shared AlarmLogDb As AlarmLog_db
    Public Shared ProduceLogDb As ProduceLog_db
    Public Shared Product1 As Product

    ''' <summary>
    ''' Opens the databases (creating absent files, and a backup of the user and recipe files in
    ''' BackDir when it has none) and deletes log entries older than LogSaveDay.
    ''' </summary>
    Public Shared Sub InitData()
        IO_db = New Io_db("Io", 1)
        LogDb = New Log_db("Log", 2)
        AlarmDb = New Alarm_db("Alarm", 3)
        AlarmLogDb = New AlarmLog_db("AlarmLog", 4)
        ProduceLogDb = New ProduceLog_db("ProduceLog", 5)
        LogDb.Del_Overdue()
        AlarmLogDb.Del_Overdue()
        DataFile.Open(JT_dbDataSet.FilePath, JT_dbDataSet.Schema).Dispose()
        DataFile.Open(ProductDataSet.FilePath, ProductDataSet.Schema).Dispose()
        For Each f In {JT_dbDataSet.FileName, Product.Table.Prescription}
            Dim Back = DataFile.LocalPath(BackDir & f)
            If Not File.Exists(Back) Then
                Directory.CreateDirectory(Path.GetDirectoryName(Back))
                File.Copy(DataFile.LocalPath(AppDataPath & f), Back)
            End If
        Next
    End Sub

    ''' <summary>Writes an entry of the operation log of program ProgramNum.</summary>
    Public Shared Sub AddLog(Log As String, ProgramNum As Integer)
        AddLog(Log, CType(ProgramNum, Log_db.LogType))
    End Sub

    Public Shared Sub AddLog(Log As String, Type As Log_db.LogType)
        If LogDb Is Nothing Then LogDb = New Log_db("Log", 2)
        LogDb.AddLog(Type, Log)
    End Sub

    ''' <summary>The card number of the user named UserName, or "" when there is no such user.</summary>
    Public Shared Function FindUserCardID(UserName As String) As String
        For Each Row As DataRow In UserTable().Rows
            If TryCast(Row("loginName"), String) = UserName Then Return If(TryCast(Row("CardID"), String), "")
        Next
        Return ""
    End Function

    ''' <summary>The name of the user with card number CardID, or "" when there is none.</summary>
    Public Shared Function FindCardIDUser(CardID As String) As String
        For Each Row As DataRow In UserTable().Rows
            If TryCast(Row("CardID"), String) = CardID Then Return If(TryCast(Row("loginName"), String), "")
        Next
        Return ""
    End Function

    Private Shared Function UserTable() As JT_dbDataSet.UserDataTable
        Dim Table As New JT_dbDataSet.UserDataTable
        Using Adapter As New JT_dbDataSetTableAdapters.UserTableAdapter
            Adapter.Fill(Table)
        End Using
        Return Table
    End Function

End Class
