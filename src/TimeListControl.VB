Public Class TimeListControl
    Private MyTimeList As New List(Of TimeListType)
    Dim Remarks As String
    Dim Count As Integer
    Public Structure TimeListType
        Dim Name As String
        Dim Time As Long
    End Structure
    Public Structure msTime
        Dim h As Integer
        Dim m As Integer
        Dim s As Integer
        Dim ms As Integer
    End Structure
    Public Delegate Sub Dg(Maximum As Integer, Minimum As Integer, Value As Integer, ByRef obj As TrackBar)
    Public Delegate Sub Dg1(Maximum As Integer, Minimum As Integer, Value As Integer, ByRef obj As NumericUpDown)
    Public Sub Draw(TimeList As List(Of TimeListType))
        Try
            If IsNothing(Me.FindForm) Then Exit Sub
            If CheckBox1.Checked Then
                Dim TrackDg As New Dg(AddressOf SetValue)
                Dim NumDg As New Dg1(AddressOf SetValue1)
                MyTimeList.Clear()
                MyTimeList.AddRange(TimeList)
                Count = MyTimeList.Count
                If Count = 0 Then
                    Me.FindForm.Invoke(NumDg, 0, 0, 0, NumericUpDown1)
                    Me.FindForm.Invoke(TrackDg, 0, 0, 0, TrackBar1)
                Else
                    Me.FindForm.Invoke(NumDg, TimeList.Count - 1, 0, 0, NumericUpDown1)
                    Me.FindForm.Invoke(TrackDg, TimeList.Count - 1, 0, TimeList.Count - 1, TrackBar1)
                End If
                If Not PictureBox1.InvokeRequired Then
                    TimeListDraw()
                Else
                    Me.FindForm.Invoke(New PLC.Work(AddressOf TimeListDraw))
                End If
            End If
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            If User >= 4 Then
                MsgBox(ex.ToString)
            End If
        End Try
    End Sub
    Private Sub TimeListDraw()
        If Not PictureBox1.Image Is Nothing Then
            PictureBox1.Image.Dispose()
            PictureBox1.Image = Nothing
        End If
    End Sub
    Sub New(ByVal Remarks As String)
        ' 此為設計工具所需的呼叫。
        InitializeComponent()
        ' 在 InitializeComponent() 呼叫之後加入任何初始設定。
        Me.Remarks = Remarks
    End Sub
    Private Sub MeResize(sender As Object, e As EventArgs) Handles MyBase.Resize
        If Not PictureBox1.InvokeRequired Then
            TimeListDraw()
        Else
            Me.FindForm.Invoke(New PLC.Work(AddressOf TimeListDraw))
        End If
    End Sub
    Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox1.CheckedChanged
        TrackBar1.Enabled = Not CheckBox1.Checked
        NumericUpDown1.Enabled = Not CheckBox1.Checked
        If CheckBox1.Checked Then
            If Not PictureBox1.InvokeRequired Then
                TimeListDraw()
            Else
                Me.FindForm.Invoke(New PLC.Work(AddressOf TimeListDraw))
            End If
        End If
    End Sub
    Private Sub TrackBar1_ValueChanged(sender As Object, e As EventArgs) Handles TrackBar1.ValueChanged, NumericUpDown1.ValueChanged
        NumericUpDown1.Maximum = TrackBar1.Value
        TrackBar1.Minimum = NumericUpDown1.Value
        If NumericUpDown1.Value >= MyTimeList.Count Then
            NumericUpDown1.Value = 0
        End If
        If TrackBar1.Value >= MyTimeList.Count Then
            TrackBar1.Value = MyTimeList.Count - 1
        End If
        If MyTimeList.Count > 0 Then
            Dim uuu As New List(Of TimeListType)
            For ui = NumericUpDown1.Value To TrackBar1.Value
                uuu.Add(MyTimeList(ui))
            Next
            If TrackBar1.Enabled Then
                If Not PictureBox1.InvokeRequired Then
                    TimeListDraw()
                Else
                    Me.FindForm.Invoke(New PLC.Work(AddressOf TimeListDraw))
                End If
            End If
        End If
    End Sub
    Public Sub SetValue(Maximum As Integer, Minimum As Integer, Value As Integer, ByRef obj As TrackBar)
        obj.Maximum = Maximum
        obj.Minimum = Minimum
        obj.Value = Value
    End Sub
    Public Sub SetValue1(Maximum As Integer, Minimum As Integer, Value As Integer, ByRef obj As NumericUpDown)
        obj.Maximum = Maximum
        obj.Minimum = Minimum
        obj.Value = Value
    End Sub
End Class
