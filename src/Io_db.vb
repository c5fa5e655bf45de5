Imports Kintai.Repository

Partial Public Class Io_db
    Inherits Base_db(Of Io_row)

    Public Sub New(Name As String, ID As Integer)
        MyBase.New(Name, ID)
    End Sub

    ''' <summary>
    ''' Omitted descriptions are stored as empty strings, not Nothing.
    ''' </summary>
    Public Sub Add(Addr As Double, Type As String, Optional R_CN As String = "", Optional R_EN As String = "", Optional E_CN As String = "", Optional E_EN As String = "")
        Dim row As New Io_row
        With row
            .Addr = Addr
            .Type = Type
            .R_CN = R_CN
            .R_EN = R_EN
            .E_CN = E_CN
            .E_EN = E_EN
            ' The insert is waited on, so Add returns only after the row is stored.
            _repository.InsertAsync(Of Io_row)(row, Nothing).GetAwaiter().GetResult()
        End With
    End Sub

End Class
