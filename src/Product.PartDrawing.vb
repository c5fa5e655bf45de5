' Draws a scaled part preview onto a bitmap, keeps the product list's buttons and search results
' in step with the current record, writes and trims product log entries, and runs timed saving.
' The main record list is bound through PrescriptionBindingSource over ProductDataSet. Search
' results live in ProductDataSet1 behind PrescriptionBindingSource1, and picking a result moves
' the main list by an ID offset. Draw_MK takes all its geometry from the shared DT_Temp array and
' CenPos. AddProductLog inserts through a short-lived dataset, then refills Me.ProductLogDataSet
' and trims it to UserLogSaveNum rows.
Imports System.Data.OleDb
Imports System.Threading
Imports Kintai.Repository

Partial Public Class Product
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' The start and complete handlers for load, save and delete pass the record's No, ProductID,
    ''' Name, LoadTime and SaveTime. The rename and save-as handlers also pass the old and new
    ''' values.
    ''' </summary>
    Public Delegate Function Affirm() As Boolean
    Public Delegate Sub DelCompleteEventHandler(ByVal No As Integer)
    Public Delegate Sub DelStartEventHandler(ByVal No As Integer, ByVal ProductID As String, ByVal Name As String, ByVal LoadTime As String, ByVal SaveTime As String)
    Public Delegate Sub LoadCompleteEventHandler(ByVal No As Integer, ByVal ProductID As String, ByVal Name As String, ByVal LoadTime As String, ByVal SaveTime As String)
    Public Delegate Sub LoadStartEventHandler(ByVal No As Integer, ByVal ProductID As String, ByVal Name As String, ByVal LoadTime As String, ByVal SaveTime As String)
    Public Delegate Sub NameChangeEventHandler(ByVal No As Integer, ByVal OldProductID As String, ByVal OldName As String, ByVal NewProductID As String, ByVal NewName As String)
    Public Delegate Sub SaveAsCompleteEventHandler(ByVal OldNo As Integer, ByVal NewNo As Integer, ByVal OldProductID As String, ByVal NewProductID As String, ByVal Name As String, ByVal LoadTime As String, ByVal SaveTime As String)
    Public Delegate Sub SaveAsStartEventHandler(ByVal OldNo As Integer, ByVal NewNo As Integer)
    Public Delegate Sub SaveCompleteEventHandler(ByVal No As Integer, ByVal ProductID As String, ByVal Name As String, ByVal LoadTime As String, ByVal SaveTime As String)
    Public Delegate Sub SaveStartEventHandler(ByVal No As Integer, ByVal ProductID As String, ByVal Name As String, ByVal LoadTime As String, ByVal SaveTime As String)
    Friend Delegate Sub ProductSaveDelegate()


    ''' <summary>
    ''' Paints onto the caller's bitmap object, because tmpBitmap refers to the same instance. Fills
    ''' are layered in order, so each later colour covers the earlier ones: a black body, green
    ''' bands along its edges, WhiteSmoke rectangles, then yellow rectangles. Rectangle fields are
    ''' Integer, so each scaled Double is rounded when assigned.
    ''' </summary>
    Private Sub Draw_MK(scale As Double, Pos As PointF, ByRef Bitmap As Bitmap)
        Dim tmpBitmap As Bitmap = Bitmap
        Dim tmp_Rectangle As Rectangle
        tmp_Rectangle.X = Pos.X * scale
        tmp_Rectangle.Y = Pos.Y * scale
        ' The body is DT_Temp(0) wide and DT_Temp(2) high. The four green bands are measured from
        ' these edges.
        tmp_Rectangle.Width = DT_Temp(0) * scale
        tmp_Rectangle.Height = DT_Temp(2) * scale
        Using tmp_Brush As New SolidBrush(Color.Black)
            Using tmp_Graphics As Graphics = Graphics.FromImage(tmpBitmap)
                tmp_Graphics.FillRectangle(tmp_Brush, tmp_Rectangle)
            End Using
        End Using
        tmp_Rectangle.X = Pos.X * scale
        tmp_Rectangle.Y = Pos.Y * scale
        tmp_Rectangle.Width = DT_Temp(0) * scale
        tmp_Rectangle.Height = DT_Temp(10) * scale
        ' A band with positive thickness is forced to at least 1 pixel so it stays visible at
        ' small scales. For example, at scale 0.5 a thickness of 1 gives 0.5, which rounds to 0
        ' and is then raised to 1. A zero thickness stays 0, and nothing is drawn.
        If tmp_Rectangle.Width < 1 And DT_Temp(10) > 0 Then tmp_Rectangle.Width = 1
        If tmp_Rectangle.Height < 1 And DT_Temp(10) > 0 Then tmp_Rectangle.Height = 1
        Using tmp_Brush As New SolidBrush(Color.Green)
            Using tmp_Graphics As Graphics = Graphics.FromImage(tmpBitmap)
                tmp_Graphics.FillRectangle(tmp_Brush, tmp_Rectangle)
            End Using
        End Using
        tmp_Rectangle.X = Pos.X * scale
        tmp_Rectangle.Y = Pos.Y * scale
        tmp_Rectangle.Width = DT_Temp(12) * scale
        tmp_Rectangle.Height = DT_Temp(2) * scale
        If tmp_Rectangle.Width < 1 And DT_Temp(12) > 0 Then tmp_Rectangle.Width = 1
        If tmp_Rectangle.Height < 1 And DT_Temp(12) > 0 Then tmp_Rectangle.Height = 1
        Using tmp_Brush As New SolidBrush(Color.Green)
            Using tmp_Graphics As Graphics = Graphics.FromImage(tmpBitmap)
                tmp_Graphics.FillRectangle(tmp_Brush, tmp_Rectangle)
            End Using
        End Using
        tmp_Rectangle.X = Pos.X * scale
        ' The bottom band starts DT_Temp(11) above the body's lower edge, so it ends flush with
        ' that edge.
        tmp_Rectangle.Y = (Pos.Y + DT_Temp(2) - DT_Temp(11)) * scale
        tmp_Rectangle.Width = DT_Temp(0) * scale
        tmp_Rectangle.Height = DT_Temp(11) * scale
        If tmp_Rectangle.Width < 1 And DT_Temp(11) > 0 Then tmp_Rectangle.Width = 1
        If tmp_Rectangle.Height < 1 And DT_Temp(11) > 0 Then tmp_Rectangle.Height = 1
        Using tmp_Brush As New SolidBrush(Color.Green)
            Using tmp_Graphics As Graphics = Graphics.FromImage(tmpBitmap)
                tmp_Graphics.FillRectangle(tmp_Brush, tmp_Rectangle)
            End Using
        End Using
        ' The right band starts DT_Temp(13) left of the body's right edge.
        tmp_Rectangle.X = (Pos.X + DT_Temp(0) - DT_Temp(13)) * scale
        tmp_Rectangle.Y = Pos.Y * scale
        tmp_Rectangle.Width = DT_Temp(13) * scale
        tmp_Rectangle.Height = DT_Temp(2) * scale
        If tmp_Rectangle.Width < 1 And DT_Temp(13) > 0 Then tmp_Rectangle.Width = 1
        If tmp_Rectangle.Height < 1 And DT_Temp(13) > 0 Then tmp_Rectangle.Height = 1
        Using tmp_Brush As New SolidBrush(Color.Green)
            Using tmp_Graphics As Graphics = Graphics.FromImage(tmpBitmap)
                tmp_Graphics.FillRectangle(tmp_Brush, tmp_Rectangle)
            End Using
        End Using
        Dim tmp_PointF As PointF
        ' The WhiteSmoke and yellow shapes are placed relative to Pos plus CenPos, not to the
        ' body's corner.
        tmp_PointF.X = Pos.X + CenPos.X
        tmp_PointF.Y = Pos.Y + CenPos.Y
        If DT_Temp(14) > 0 Then
            ' DT_Temp(14) gives the count, and each entry takes four values: x, y, width and
            ' height. Entry 0 uses indices 15 to 18, and entry 1 uses 19 to 22. These are clamped
            ' to 1 pixel even when their size is zero.
            For I = 0 To DT_Temp(14) - 1
                tmp_Rectangle.X = (tmp_PointF.X + DT_Temp(15 + I * 4)) * scale
                tmp_Rectangle.Y = (tmp_PointF.Y + DT_Temp(16 + I * 4)) * scale
                tmp_Rectangle.Width = DT_Temp(17 + I * 4) * scale
                tmp_Rectangle.Height = DT_Temp(18 + I * 4) * scale
                If tmp_Rectangle.Width < 1 Then tmp_Rectangle.Width = 1
                If tmp_Rectangle.Height < 1 Then tmp_Rectangle.Height = 1
                Using tmp_Brush As New SolidBrush(Color.WhiteSmoke)
                    Using tmp_Graphics As Graphics = Graphics.FromImage(tmpBitmap)
                        tmp_Graphics.FillRectangle(tmp_Brush, tmp_Rectangle)
                    End Using
                End Using
            Next
        End If
        tmp_PointF.X = Pos.X + CenPos.X
        tmp_PointF.Y = Pos.Y + CenPos.Y
        If DT_Temp(55) > 0 Then
            ' DT_Temp(55) gives the count, and each entry takes three values starting at 56: x,
            ' width and height. Every yellow rectangle is raised by DT_Temp(91) and grows taller
            ' by the same amount, so its bottom edge stays put.
            For I = 0 To DT_Temp(55) - 1
                tmp_Rectangle.X = (tmp_PointF.X + DT_Temp(56 + I * 3)) * scale
                tmp_Rectangle.Y = (tmp_PointF.Y - DT_Temp(91)) * scale
                tmp_Rectangle.Width = DT_Temp(57 + I * 3) * scale
                tmp_Rectangle.Height = (DT_Temp(58 + I * 3) + DT_Temp(91)) * scale
                If tmp_Rectangle.Width < 1 Then tmp_Rectangle.Width = 1
                If tmp_Rectangle.Height < 1 Then tmp_Rectangle.Height = 1
                Using tmp_Brush As New SolidBrush(Color.Yellow)
                    Using tmp_Graphics As Graphics = Graphics.FromImage(tmpBitmap)
                        tmp_Graphics.FillRectangle(tmp_Brush, tmp_Rectangle)
                    End Using
                End Using
            Next
        End If
    End Sub

    Private Sub PrescriptionBindingSource_PositionChanged(sender As Object, e As EventArgs) Handles PrescriptionBindingSource.PositionChanged
        ' Position is -1 when the list is empty, so the guard stops Rows(-1) from being read.
        If PrescriptionBindingSource.Position >= 0 Then
            Checked(PrescriptionBindingSource.Position)
            ' 加载 and 删除 are enabled only when the row's Name holds a value other than the text
            ' "False".
            If (Me.ProductDataSet.prescription.Rows(PrescriptionBindingSource.Position)("Name") Is DBNull.Value) OrElse (Me.ProductDataSet.prescription.Rows(PrescriptionBindingSource.Position)("Name") = "False") Then
                加载.EEnabled = False
                删除.EEnabled = False
            Else
                加载.EEnabled = True
                删除.EEnabled = True
            End If
        End If
    End Sub

    Private Sub Product1_SizeChanged(sender As Object, e As EventArgs) Handles Me.SizeChanged
        ' Repeats the Checked call for the current row so it runs again at the new control size.
        If PrescriptionBindingSource.Position >= 0 Then
            Checked(PrescriptionBindingSource.Position)
        End If
    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        '自动存盘
        Save(False)
    End Sub

    Private Sub Timer2_Tick(sender As Object, e As EventArgs) Handles Timer2.Tick
        ' Stopping first makes Timer2 a one-shot delay, so PFUpdate runs once for each Start.
        Timer2.Stop()
        PFUpdate()
    End Sub

    Public Sub AddProductLog(Str As String, ProductID As UShort)
        Dim ProductLogDataSet As New ProductLogDataSet
        Try
            ' When UserCardIDShow is set, the log stores the card ID that PLC.FindUserCardID finds
            ' for the user instead of the name.
            If UserCardIDShow Then
                If PLC.LoginName.Contains("-") Then
                    ' Takes the text between the first "-" and the first "(". For "A-Bob(x)",
                    ' IndexOf gives 1 and 5, so Substring(2, 3) returns "Bob". Without a "(" the
                    ' length is negative, Substring throws, and the Catch handles it, so no row is
                    ' written.
                    Dim LoginName As String = PLC.LoginName.Substring(PLC.LoginName.IndexOf("-") + 1, PLC.LoginName.IndexOf("(") - PLC.LoginName.IndexOf("-") - 1)
                    ProductLogDataSet.ProductLog.Rows.Add(0, Now, Str, PLC.FindUserCardID(LoginName), ProductID)
                Else
                    ProductLogDataSet.ProductLog.Rows.Add(0, Now, Str, PLC.FindUserCardID(PLC.LoginName), ProductID)
                End If
            Else
                If PLC.LoginName.Contains("-") Then
                    Dim LoginName As String = PLC.LoginName.Substring(PLC.LoginName.IndexOf("-") + 1, PLC.LoginName.IndexOf("(") - PLC.LoginName.IndexOf("-") - 1)
                    ProductLogDataSet.ProductLog.Rows.Add(0, Now, Str, LoginName, ProductID)
                Else
                    ProductLogDataSet.ProductLog.Rows.Add(0, Now, Str, PLC.LoginName, ProductID)
                End If
            End If
            ' Inserts the new row. The refill below uses the list position as its filter value,
            ' not ProductID.
            ProductLogTableAdapter.Update(ProductLogDataSet.ProductLog)
            ProductLogTableAdapter.FillBy(Me.ProductLogDataSet.ProductLog, PrescriptionBindingSource.Position)
            If Me.ProductLogDataSet.ProductLog.Rows.Count() > UserLogSaveNum Then
                ' Marks every row from index UserLogSaveNum onward for deletion. For example, with
                ' a limit of 100 and 103 rows, indices 100 to 102 are marked. Delete on a freshly
                ' filled row only flags it, so the rows stay in the collection and the loop's
                ' indexes remain valid until Update removes them from the database.
                For I = UserLogSaveNum To Me.ProductLogDataSet.ProductLog.Rows.Count - 1
                    Me.ProductLogDataSet.ProductLog.Rows(I).Delete()
                Next
                ProductLogTableAdapter.Update(Me.ProductLogDataSet.ProductLog)
            End If
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            ' Errors always go to the console. The full text is shown in a message box only for
            ' Supervisor-level users or higher.
            If PLC.User >= UserType.Supervisor Then MsgBox(ex.ToString)
        Finally
            ' The temporary dataset is released whether or not the insert succeeded.
            ProductLogDataSet.Dispose()
        End Try
    End Sub

    Private Sub ProductLogDataGridView_CellPainting(sender As Object, e As DataGridViewCellPaintingEventArgs) Handles ProductLogDataGridView.CellPainting
        '显示行号
        If e.ColumnIndex < 0 And e.RowIndex >= 0 Then
            ' Draws the normal header background first, then writes the 1-based row number
            ' right-aligned inside a 2-pixel inset. Handled stops the grid from painting over it.
            e.Paint(e.ClipBounds, DataGridViewPaintParts.All)
            Dim rect As Rectangle = e.CellBounds
            rect.Inflate(-2, -2)
            TextRenderer.DrawText(e.Graphics, (e.RowIndex + 1).ToString, e.CellStyle.Font, rect, e.CellStyle.ForeColor, TextFormatFlags.Right Or TextFormatFlags.VerticalCenter)
            e.Handled = True
        End If
    End Sub

    Private Sub PrescriptionBindingSource1_CurrentChanged(sender As Object, e As EventArgs) Handles PrescriptionBindingSource1.CurrentChanged
        ' The guard skips empty results, such as after the search box is cleared, because
        ' Rows(Position) would fail on an empty table.
        If PrescriptionBindingSource1.Position >= 0 And PrescriptionBindingSource1.Count > 0 Then
            ' Maps the search result to the main list by its ID offset from row 0. This
            ' needs ID to be contiguous and in ascending order. If row 0 has 1 and the
            ' match has 5, the position becomes 4.
            PrescriptionBindingSource.Position = ProductDataSet1.prescription.Rows(PrescriptionBindingSource1.Position)("ID") - Me.ProductDataSet.prescription.Rows(0)("ID")
        End If
    End Sub

    Private Sub MyTextBox_5_TextChanged(sender As Object, e As EventArgs) Handles MyTextBox_5.TextChanged
        ' Every keystroke runs the search again.
        FindPrescription()
    End Sub

    Private Sub PrescriptionDataGridView1_Click(sender As Object, e As EventArgs) Handles PrescriptionDataGridView1.Click
        ' This acts only when there is exactly one match. Clicking the only row does not change
        ' the current item, so CurrentChanged would not fire again and the jump is repeated here
        ' with the same ID-offset rule.
        If PrescriptionBindingSource1.Position >= 0 And PrescriptionBindingSource1.Count = 1 Then
            PrescriptionBindingSource.Position = ProductDataSet1.prescription.Rows(PrescriptionBindingSource1.Position)("ID") - Me.ProductDataSet.prescription.Rows(0)("ID")
        End If
    End Sub

    Private Sub FindPrescription()
        If Not MyTextBox_5.Text = "" Then
            ' Fills the separate search table ProductDataSet1, not the main list. An empty box
            ' clears the results so no stale matches stay on screen.
            PrescriptionTableAdapter.FillBy(ProductDataSet1.prescription, MyTextBox_5.Text)
        Else
            ProductDataSet1.prescription.Rows.Clear()
        End If
    End Sub

End Class
