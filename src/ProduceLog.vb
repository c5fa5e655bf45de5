''' <summary>
''' The production log of one day (from the shift start PLC.Log_StartHour): per hour the Up, Down
''' and Run times in minutes and the OK and NG counts that ProduceLog_db stores, with the day's
''' totals. It reloads when the day changes and when ProduceLog_db reports new data.
''' </summary>
Public Class ProduceLog
    Inherits UserControl

    Private ReadOnly Day As New DateTimePicker With {.Dock = DockStyle.Top, .Format = DateTimePickerFormat.Short}
    Private ReadOnly Grid As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False, .AllowUserToDeleteRows = False,
        .RowHeadersVisible = False, .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill, .SelectionMode = DataGridViewSelectionMode.FullRowSelect}
    Private WithEvents Poll As New Timer With {.Interval = 1000}

    Public Sub New()
        Grid.Columns.Add("Time", "Time")
        For Each Name As String In [Enum].GetNames(GetType(ProduceLog_db.ProduceLogType))
            Grid.Columns.Add(Name, Name)
        Next
        Controls.Add(Grid)
        Controls.Add(Day)
        AddHandler Day.ValueChanged, Sub() LoadDay()
    End Sub

    Protected Overrides Sub OnLoad(e As EventArgs)
        MyBase.OnLoad(e)
        If DesignMode Then Return
        Day.Value = Now.AddHours(-PLC.Log_StartHour).Date
        LoadDay()
        Poll.Start()
    End Sub

    Private Sub Poll_Tick(sender As Object, e As EventArgs) Handles Poll.Tick
        If PLC.SaveBase IsNot Nothing AndAlso PLC.SaveBase.ProduceLogUpdata Then
            PLC.SaveBase.ProduceLogUpdata = False
            LoadDay()
        End If
    End Sub

    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing Then Poll.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    ''' <summary>Fills the grid with the 24 hours of the chosen day and a total row.</summary>
    Public Sub LoadDay()
        Dim Minute As Integer = Int((PLC.Log_StartHour - Int(PLC.Log_StartHour)) * 60)
        Dim Start As Date = Day.Value.Date.AddHours(Int(PLC.Log_StartHour))
        Dim Last As Date = Start.AddHours(24)
        Dim Rows As New List(Of ProduceLog_row)
        If PLC.ProduceLogDb IsNot Nothing Then
            Rows = PLC.ProduceLogDb._repository.GetListAsync(Of ProduceLog_row)(Function(s) s.Date >= Start AndAlso s.Date < Last, 0, 0).Result.Item1
        End If
        Dim Types = CType([Enum].GetValues(GetType(ProduceLog_db.ProduceLogType)), ProduceLog_db.ProduceLogType())
        Dim Total(Types.Length - 1) As Long
        Grid.Rows.Clear()
        For h = 0 To 23
            Dim Hour = Start.AddHours(h)
            Dim Cells As New List(Of Object) From {Hour.AddMinutes(Minute).ToString("HH:mm") & "-" & Hour.AddMinutes(Minute + 60).ToString("HH:mm")}
            For i = 0 To Types.Length - 1
                Dim t = Types(i)
                Dim Sum = Rows.Where(Function(r) r.Date = Hour AndAlso r.Type = t).Sum(Function(r) r.Data)
                Total(i) += Sum
                Cells.Add(CellValue(t, Sum))
            Next
            Grid.Rows.Add(Cells.ToArray)
        Next
        Dim TotalCells As New List(Of Object) From {"Total"}
        For i = 0 To Types.Length - 1
            TotalCells.Add(CellValue(Types(i), Total(i)))
        Next
        Grid.Rows.Add(TotalCells.ToArray)
    End Sub

    ''' <summary>Up, Down and Run are stored in ms and shown in minutes; OK and NG are counts.</summary>
    Private Shared Function CellValue(Type As ProduceLog_db.ProduceLogType, Value As Long) As String
        Select Case Type
            Case ProduceLog_db.ProduceLogType.OK, ProduceLog_db.ProduceLogType.NG
                Return Value.ToString
            Case Else
                Return (Value / 60000).ToString("0.0")
        End Select
    End Function

End Class
