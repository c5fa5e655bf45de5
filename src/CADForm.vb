Imports System.IO

''' <summary>
''' Imports the paths of a DXF drawing (LINE, LWPOLYLINE and POLYLINE entities, X and Y in mm) as
''' dispensing steps: every path gives Start, valve on, Curve points, Curve_End, valve off, End.
''' Result holds the steps; Num is the table (iDMC) and WaitPos its wait height.
''' </summary>
Public Class CADForm
    Inherits Form

    ''' <summary>
    ''' WaitPos is copied into the End step of every path.
    ''' </summary>
    Public Num As Integer
    Public WaitPos As Double
    ''' <summary>
    ''' Result is cleared on each OK press. If reading fails partway, it may still hold the steps
    ''' added before the error, but the dialog then does not return OK.
    ''' </summary>
    Public ReadOnly Result As New List(Of Object)

    Private ReadOnly FileBox As New TextBox With {.Width = 320}
    Private WithEvents Browse As New Button With {.Text = "...", .AutoSize = True}
    ''' <summary>
    ''' The one Z height and the one speed are applied to every point of every path.
    ''' </summary>
    Private ReadOnly ZBox As New NumericUpDown With {.DecimalPlaces = 4, .Minimum = -1000, .Maximum = 1000, .Width = 160}
    Private ReadOnly SpeedBox As New NumericUpDown With {.DecimalPlaces = 3, .Minimum = 1, .Maximum = 1000, .Value = 100, .Width = 160}
    Private WithEvents OK_Button As New Button With {.Text = "OK", .AutoSize = True}

    Public Sub New()
        Dim T As New TableLayoutPanel With {.Dock = DockStyle.Fill, .ColumnCount = 3, .AutoSize = True}
        T.Controls.Add(New Label With {.Text = "DXF", .AutoSize = True, .Anchor = AnchorStyles.Left}, 0, 0)
        T.Controls.Add(FileBox, 1, 0)
        T.Controls.Add(Browse, 2, 0)
        T.Controls.Add(New Label With {.Text = "Z(mm)", .AutoSize = True, .Anchor = AnchorStyles.Left}, 0, 1)
        T.Controls.Add(ZBox, 1, 1)
        T.Controls.Add(New Label With {.Text = "速度(%)", .AutoSize = True, .Anchor = AnchorStyles.Left}, 0, 2)
        T.Controls.Add(SpeedBox, 1, 2)
        Dim Cancel As New Button With {.Text = "Cancel", .AutoSize = True, .DialogResult = DialogResult.Cancel}
        Dim B As New FlowLayoutPanel With {.AutoSize = True}
        B.Controls.AddRange({OK_Button, Cancel})
        T.Controls.Add(B, 1, 3)
        Controls.Add(T)
        Text = "CAD"
        AutoSize = True
        AutoSizeMode = AutoSizeMode.GrowAndShrink
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        CancelButton = Cancel
    End Sub

    Private Sub Browse_Click(sender As Object, e As EventArgs) Handles Browse.Click
        Using D As New OpenFileDialog With {.Filter = "DXF|*.dxf|*.*|*.*"}
            If D.ShowDialog(Me) = DialogResult.OK Then FileBox.Text = D.FileName
        End Using
    End Sub

    ''' <summary>
    ''' Errors such as a missing or unreadable file show their message, and the dialog stays open
    ''' for another try.
    ''' </summary>
    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click
        Try
            Result.Clear()
            For Each P In ReadPaths(FileBox.Text)
                AddPath(P)
            Next
            DialogResult = DialogResult.OK
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub AddPath(P As List(Of PointF))
        ' Empty or one-point paths give no steps. A three-point path gives six: Start, valve on,
        ' one Curve, Curve_End, valve off and End. A two-point LINE gives five, with no Curve.
        If P.Count < 2 Then Exit Sub
        Dim Z As Double = ZBox.Value, V As Double = SpeedBox.Value
        Dim S As New Dispensing.DJ_Start With {.X = P(0).X, .Y = P(0).Y, .Z = Z, .Speed = V, .Start_Delay = 50}
        Result.Add(S)
        Result.Add(New Dispensing.DJ_Actuate With {.Num = -1, .Value = 100, .Mode = 1})
        For k = 1 To P.Count - 2
            Result.Add(New Dispensing.DJ_Curve With {.X = P(k).X, .Y = P(k).Y, .Z = Z, .Speed = V})
        Next
        Result.Add(New Dispensing.DJ_Curve_End With {.X = P(P.Count - 1).X, .Y = P(P.Count - 1).Y, .Z = Z, .Speed = V, .Mode = CurveMoveMode.停止})
        Result.Add(New Dispensing.DJ_Actuate With {.Num = -1, .Value = 0, .Mode = 1})
        Result.Add(New Dispensing.DJ_End With {.WaitPos = WaitPos, .Slow = 10})
    End Sub

    ''' <summary>The paths of a DXF file: its group code / value pairs, read entity by entity.</summary>
    Public Shared Function ReadPaths(FileName As String) As List(Of List(Of PointF))
        Dim Paths As New List(Of List(Of PointF))
        Dim L = File.ReadAllLines(FileName)
        Dim Path As List(Of PointF) = Nothing
        Dim Entity As String = "", InVertex As Boolean
        Dim X As Single
        ' Lines are read in pairs: a group code, then its value. Stopping at Length - 2 makes sure
        ' k + 1 exists, so an odd trailing line is ignored. Val turns a non-numeric code into 0.
        For k = 0 To L.Length - 2 Step 2
            Dim V As String = L(k + 1).Trim
            Select Case CInt(Val(L(k)))
                Case 0
                    ' VERTEX and SEQEND belong to the current POLYLINE, so they leave Entity in
                    ' place. SEQEND ends that path by dropping Path.
                    Select Case V
                        Case "VERTEX" : InVertex = True
                        Case "SEQEND" : Path = Nothing
                        Case Else
                            Entity = V
                            InVertex = False
                            Path = Nothing
                            ' The path is added to Paths at once, even if no points follow. Every
                            ' other entity type sets Path to Nothing, so its coordinates are
                            ' skipped.
                            If V = "LINE" OrElse V = "LWPOLYLINE" OrElse V = "POLYLINE" Then
                                Path = New List(Of PointF)
                                Paths.Add(Path)
                            End If
                    End Select
                ' The X value is held until the matching Y code arrives, and that code completes
                ' the point. LINE gives two points, 10/20 for the start and 11/21 for the end.
                Case 10, 11
                    X = CSng(Val(V))
                Case 20, 21
                    ' A POLYLINE's own header coordinates come before any VERTEX, so only its
                    ' vertex points are kept. Other codes, such as Z values, are ignored.
                    If Path IsNot Nothing AndAlso (Entity <> "POLYLINE" OrElse InVertex) Then Path.Add(New PointF(X, CSng(Val(V))))
            End Select
        Next
        Return Paths
    End Function
End Class
