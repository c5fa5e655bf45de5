''' <summary>
''' The dispensing program: table DotTable, one row per step (ID = row number, 参数 = the step text
''' of Dispensing.DJ_GetStr). It is kept as XML (DotTable.ReadXml/WriteXml), so there is no
''' table adapter.
''' </summary>
<System.ComponentModel.DesignerCategory("code")>
Public Class DJ_dbDataSet
    Inherits DataSet

    ''' <summary>
    ''' Created with the DataSet and added to Tables in New, so the DataSet holds this one table.
    ''' </summary>
    Private ReadOnly MyDotTable As New DotTableDataTable

    Public Sub New()
        DataSetName = "DJ_dbDataSet"
        Tables.Add(MyDotTable)
    End Sub

    Public ReadOnly Property DotTable As DotTableDataTable
        Get
            Return MyDotTable
        End Get
    End Property

    <System.ComponentModel.DesignerCategory("code")>
    Public Class DotTableDataTable
        Inherits DataTable

        Public Sub New()
            TableName = "DotTable"
            ' Each row of a dispensing program has an integer ID and a text column 参数.
            Columns.Add("ID", GetType(Integer))
            Columns.Add("参数", GetType(String))
        End Sub

        ''' <summary>
        ''' The cast always succeeds because NewRowFromBuilder creates DotTableRow rows.
        ''' </summary>
        Public Shadows Function NewRow() As DotTableRow
            Return CType(MyBase.NewRow(), DotTableRow)
        End Function

        ''' <summary>
        ''' Every row this table creates, including rows added by ReadXml, is a DotTableRow.
        ''' </summary>
        Protected Overrides Function NewRowFromBuilder(builder As DataRowBuilder) As DataRow
            Return New DotTableRow(builder)
        End Function

        Protected Overrides Function GetRowType() As System.Type
            Return GetType(DotTableRow)
        End Function

        ''' <summary>
        ''' Called by DataTable when it makes a copy of the table, such as in Clone and Copy, so the
        ''' copy keeps this typed class.
        ''' </summary>
        Protected Overrides Function CreateInstance() As DataTable
            Return New DotTableDataTable
        End Function
    End Class

    Public Class DotTableRow
        Inherits DataRow

        Friend Sub New(builder As DataRowBuilder)
            MyBase.New(builder)
        End Sub

        Public Property ID As Integer
            Get
                Return CInt(Me("ID"))
            End Get
            Set(value As Integer)
                Me("ID") = value
            End Set
        End Property

        Public Property 参数 As String
            Get
                ' A null 参数 reads as an empty string, so callers never receive DBNull.
                If IsDBNull(Me("参数")) Then Return ""
                Return CStr(Me("参数"))
            End Get
            Set(value As String)
                Me("参数") = value
            End Set
        End Property
    End Class
End Class
