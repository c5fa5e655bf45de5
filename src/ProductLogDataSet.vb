Imports System.ComponentModel

''' <summary>
''' The change log of each recipe slot (table ProductLog), kept in the recipe file beside the
''' prescription table.
''' </summary>
Public Class ProductLogDataSet
    Inherits DataSet

    ''' <summary>
    ''' This instance is added to Tables in the constructor, and ProductLogTableAdapter fills and
    ''' saves it.
    ''' </summary>
    Public ReadOnly Property ProductLog As New ProductLogDataTable

    Public Sub New()
        DataSetName = "ProductLogDataSet"
        Tables.Add(ProductLog)
    End Sub

    Public Class ProductLogDataTable
        Inherits DataTable
        Public Sub New()
            MyBase.New("ProductLog")
            ' ID is Long because the file declares it INTEGER PRIMARY KEY AUTOINCREMENT, which
            ' SQLite stores as a 64-bit value.
            Columns.Add("ID", GetType(Long))
            Columns.Add("Timer", GetType(Date))
            Columns.Add("Text", GetType(String))
            Columns.Add("User", GetType(String))
            ' ProductID holds the prescription ID of the slot the entry belongs to.
            Columns.Add("ProductID", GetType(Integer))
        End Sub
    End Class
End Class

Namespace ProductLogDataSetTableAdapters

    Public Class ProductLogTableAdapter
        Inherits Component
        Public Property ClearBeforeFill As Boolean = True

        ''' <summary>The log of one recipe slot, newest first.</summary>
        Public Function FillBy(Table As ProductLogDataSet.ProductLogDataTable, ProductID As Integer) As Integer
            ' The file path and schema are the recipe file's own, so reading a log also creates
            ' the prescription table if it is missing. Entries with the same Timer still come out
            ' newest first, because the AUTOINCREMENT ID grows with each insert.
            Return DataFile.Fill(Table, ClearBeforeFill, ProductDataSet.FilePath, ProductDataSet.Schema,
                                 "SELECT ID, Timer, Text, User, ProductID FROM ProductLog WHERE ProductID = @p0 ORDER BY Timer DESC, ID DESC", ProductID)
        End Function

        Public Function Update(Table As ProductLogDataSet.ProductLogDataTable) As Integer
            ' True here versus False in the prescription adapter is the only difference between
            ' the two Update calls.
            Return DataFile.Update(Table, ProductDataSet.FilePath, ProductDataSet.Schema, "ID", True)
        End Function
    End Class

End Namespace
