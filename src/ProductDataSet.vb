Imports System.ComponentModel

''' <summary>
''' The recipes (table prescription, one row per recipe slot), kept in the SQLite file
''' Product.Table.Prescription under PLC.AppDataPath.
''' </summary>
Public Class ProductDataSet
    Inherits DataSet

    ''' <summary>
    ''' Both tables are created here if missing. Every adapter call in this file and in the log
    ''' adapter passes this schema, so the recipe table and the log table always live in the same
    ''' SQLite file. The prescription columns match prescriptionDataTable by name and kind, and
    ''' SaveDate DATETIME maps to its Date column.
    ''' </summary>
    Friend Const Schema As String =
        "CREATE TABLE IF NOT EXISTS prescription (ID INTEGER PRIMARY KEY, ProductID TEXT, Name TEXT, DT_Data TEXT, HR_Data TEXT, Saveer TEXT, Loader TEXT, " &
        "ExtData1 TEXT, ExtData2 TEXT, ExtData3 TEXT, ExtData4 TEXT, ExtData5 TEXT, PW1 TEXT, SaveDate DATETIME, LoadTime TEXT, PW2 TEXT);" &
        "CREATE TABLE IF NOT EXISTS ProductLog (ID INTEGER PRIMARY KEY AUTOINCREMENT, Timer DATETIME, Text TEXT, User TEXT, ProductID INTEGER);"

    Public ReadOnly Property prescription As New prescriptionDataTable

    Public Sub New()
        DataSetName = "ProductDataSet"
        Tables.Add(prescription)
    End Sub

    Friend Shared ReadOnly Property FilePath As String
        Get
            ' The two parts are joined as they are, with no separator added between them.
            Return PLC.AppDataPath & Product.Table.Prescription
        End Get
    End Property

    Public Class prescriptionDataTable
        Inherits DataTable
        Public Sub New()
            MyBase.New("prescription")
            ' ID is the slot number. It is an Integer here, matching INTEGER PRIMARY KEY, while
            ' the log table uses Long for its own ID.
            Columns.Add("ID", GetType(Integer))
            For Each Name As String In {"ProductID", "Name", "DT_Data", "HR_Data", "Saveer", "Loader", "ExtData1", "ExtData2", "ExtData3", "ExtData4", "ExtData5", "PW1"}
                Columns.Add(Name, GetType(String))
            Next
            Columns.Add("SaveDate", GetType(Date))
            Columns.Add("LoadTime", GetType(String))
            Columns.Add("PW2", GetType(String))
        End Sub
    End Class
End Class

Namespace ProductDataSetTableAdapters

    Public Class prescriptionTableAdapter
        Inherits Component
        Public Property ClearBeforeFill As Boolean = True

        Public Function Fill(Table As ProductDataSet.prescriptionDataTable) As Integer
            ' Ordering by ID keeps the rows in slot order. ClearBeforeFill decides whether rows
            ' already in Table are dropped first.
            Return DataFile.Fill(Table, ClearBeforeFill, ProductDataSet.FilePath, ProductDataSet.Schema, "SELECT * FROM prescription ORDER BY ID")
        End Function

        ''' <summary>The recipes whose name or product ID contains Text.</summary>
        Public Function FillBy(Table As ProductDataSet.prescriptionDataTable, Text As String) As Integer
            ' Text is wrapped as "%Text%", so "A1" matches any Name or ProductID containing A1,
            ' and an empty Text matches every non-null value. @p1 leaves out rows whose Name
            ' equals Product.EmptyName, so unused slots are not listed.
            Return DataFile.Fill(Table, ClearBeforeFill, ProductDataSet.FilePath, ProductDataSet.Schema,
                                 "SELECT * FROM prescription WHERE Name <> @p1 AND (Name LIKE @p0 OR ProductID LIKE @p0) ORDER BY ID", "%" & Text & "%", Product.EmptyName)
        End Function

        Public Function Update(Table As ProductDataSet.prescriptionDataTable) As Integer
            ' Rows are matched to the file by the ID column, and this adapter passes False where
            ' the log adapter passes True.
            Return DataFile.Update(Table, ProductDataSet.FilePath, ProductDataSet.Schema, "ID", False)
        End Function
    End Class

End Namespace
