''' <summary>
''' Holds one alarm occurrence: trigger and reset times, its names, its active flag, Addr and its
''' code.
''' </summary>
Public Class AlarmLog_row
    Inherits Kintai.Entities.Entity
    '觸發時間
    Public Property TriggerDate As Date
    '重置時間
    Public Property ResetDate As Date
    '報警名稱
    Public Property Alarm As String
    '英文報警名稱
    Public Property AlarmE As String
    '是否觸發
    Public Property Trigger As Boolean
    ''' <summary>
    ''' Key that Add and Updata match on, together with Trigger = True.
    ''' </summary>
    Public Property Addr As Double
    '報警代碼
    Public Property ALCD As Integer
End Class
