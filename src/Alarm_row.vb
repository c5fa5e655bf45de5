''' <summary>
''' 警報資料表
''' </summary>
Public Class Alarm_row
    Inherits Kintai.Entities.Entity
    ''' <summary>
    ''' Id and CreationTime come from Entity, which lets Base_db sort these rows by either.
    ''' </summary>
    Public Property Addr As Double
    Public Property Alarm As String
    Public Property AlarmE As String
    Public Property Remarks As String
    Public Property RsetAddr As Double
    Public Property ALCD As Integer
    Public Property UnitID As Integer
End Class
