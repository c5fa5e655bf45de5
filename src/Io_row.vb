' One I/O record as an entity; Io_db, built on Base_db of this type, keeps these rows.
Imports Kintai.Entities
Public Class Io_row
    Inherits Entity

    ''' <summary>
    ''' Stored as Double, so an address may carry a fractional part.
    ''' </summary>
    Public Property Addr As Double

    Public Property Type As String

    Public Property R_CN As String

    Public Property R_EN As String

    Public Property E_CN As String

    Public Property E_EN As String

    Public Property SlaveNum As Integer

    Public Property Pos As Integer


End Class
