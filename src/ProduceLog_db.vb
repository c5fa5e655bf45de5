''' <summary>
''' 生产日志
''' </summary>
Public Class ProduceLog_db
    Inherits Base_db(Of ProduceLog_row)

#Region "枚举"

    Public Enum ProduceLogType
        Up
        Down
        Run
        OK
        NG
    End Enum
#End Region

#Region "函数"

    Public Sub New(Name As String, ID As Integer)
        MyBase.New(Name, ID)
    End Sub
    ''' <summary>
    ''' 更新时长
    ''' </summary>
    ''' <param name="Num">数量</param>
    ''' <param name="Type">类型</param>
    Public Sub Update(Num As Long, Type As ProduceLogType)
        ' A zero amount returns early, so no empty hourly row is created.
        If Num = 0 Then Return
        Try
            Dim DateMinTemp As DateTime '时间
            ' Minute is the fractional part of Log_StartHour in minutes; for example, 7.5 gives
            ' 30.
            Dim Minute As Integer = Int((PLC.Log_StartHour - Int(PLC.Log_StartHour)) * 60)
            ' With 30, a call at 10:40 lands in the 10:00 bucket and a call at 10:20 lands in the
            ' 09:00 bucket.
            If Now.Minute >= Minute Then
                DateMinTemp = New DateTime(Now.Year, Now.Month, Now.Day, Now.Hour, 0, 0)
            Else
                ' Before the rollover minute in hour 0, Hour - 1 would be invalid for the
                ' constructor, so the bucket is 23:00 of the previous day.
                If Now.Hour <= 0 Then
                    DateMinTemp = Now.Date.AddHours(-1)
                Else
                    DateMinTemp = New DateTime(Now.Year, Now.Month, Now.Day, Now.Hour - 1, 0, 0)
                End If
            End If

            ' Reads up to 50 rows for this bucket and type; only the earliest one is added to, and
            ' its total is capped at 3600000.
            Dim List_Temp = _repository.GetListAsync(Of ProduceLog_row)(Function(s) s.Date = DateMinTemp AndAlso s.Type = Type, 0, 50).Result.Item1.OrderBy(Function(s) s.Date).ToList
            If List_Temp.Count > 0 Then
                List_Temp(0).Data += Num '日志已存在，更新时间
                If List_Temp(0).Data > 3600000 Then List_Temp(0).Data = 3600000
                _repository.UpdateAsync(List_Temp(0)).Wait()
            Else
                List_Temp.Add(New ProduceLog_row With {
                    .Type = Type,
                    .Date = DateMinTemp,
                    .Data = Num
                })
                _repository.InsertAsync(List_Temp(0)).Wait()
            End If
            PLC.SaveBase.ProduceLogUpdata = True
        Catch ex As Exception
            ' Errors are only written to debug output, so ProduceLogUpdata is not set when a step
            ' fails.
            Debug.WriteLine(ex.ToString)
        End Try
    End Sub
#End Region


End Class

Public Class ProduceLog_row
    Inherits Kintai.Entities.Entity
    Public Property Type As ProduceLog_db.ProduceLogType
    Public Property [Date] As DateTime
    Public Property Data As Long
End Class
