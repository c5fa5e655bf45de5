' Shows the camera's vision results in ListView1, releases the current raw result object, and gets
' a description string from a tool object. ListView1Refresh reads the CCD_Result list. It picks
' the column headers from the first entry's Type and lays out each row from that row's own Type.
' ResultsClear tests the runtime type of the shared Results object, empties the collections inside
' it, and then drops the reference. NI_GetStr is Shared and uses no instance state: it dispatches
' on the argument's runtime type to that tool's GetString.
Imports Common
Imports NationalInstruments
Imports NationalInstruments.Vision
Imports NationalInstruments.Vision.Acquisition
Imports NationalInstruments.Vision.Acquisition.Imaqdx
Imports NationalInstruments.Vision.Analysis
Imports NationalInstruments.Vision.WindowsForms
Imports NationalInstruments.Vision.Common
Imports System.Collections.ObjectModel
Imports System.Text
Imports PLCAP.NiCamera.NI_Barcode
Imports PLCAP.NiCamera.NI_Clamp
Imports PLCAP.NiCamera.NI_EdgeTool
Imports PLCAP.NiCamera.NI_ExtractContour
Imports PLCAP.NiCamera.NI_Feature
Imports PLCAP.NiCamera.NI_FindCircularEdge
Imports PLCAP.NiCamera.NI_FindStraightEdge
Imports PLCAP.NiCamera.NI_Geometric
Imports PLCAP.NiCamera.NI_MatrixBarcode
Imports PLCAP.NiCamera.NI_OCRSession
Imports PLCAP.NiCamera.NI_Pattern
Imports PLCAP.NiCamera.NI_ShapeFind

Partial Public Class NiCamera
    Inherits System.Windows.Forms.UserControl

#Region "CCD显示"
    ''' <summary>
    ''' Rebuilds the whole list from CCD_Result on every call instead of updating rows, so it must
    ''' run again after CCD_Result changes. Any exception is caught and shown in a message box, so a
    ''' failure leaves the list partly filled.
    ''' </summary>
    Private Sub ListView1Refresh()
        ' Sets ListView appearance. 
        Dim a As Double = Me.Width / 640.0

        Try
            ' Both items and columns are cleared because the column set depends on the first
            ' result's Type, and that Type can differ from one refresh to the next.
            ListView1.Items.Clear() '清空，重新刷新内容
            ListView1.Columns.Clear()
            If CCD_Result.Count > 0 Then
                ListView1.GridLines = True
                For i = 0 To CCD_Result.Count - 1
                    ' Headers are added only once, from entry 0. Rows for later entries still
                    ' follow their own Type in the Select below, so the header layout is set
                    ' entirely by the first result.
                    If i = 0 Then
                        Select Case CCD_Result(i).Type
                            Case NI_Type.识别字符, NI_Type.读取条形码,
                                 NI_Type.读取DM, NI_Type.读取QR, NI_Type.读取PDF417, NI_Type.读取VeriCode
                                ' In every layout the fixed columns add up to 30·a less than the
                                ' amount subtracted for the last column. Here 20+50+5·75 = 445
                                ' against 475, which leaves a 30·a margin. At a = 1 and a 640-wide
                                ' ListView, the 结果 column gets 640 − 475 = 165 pixels.
                                ListView1.Columns.Add("", CInt(20 * a), HorizontalAlignment.Left)
                                ListView1.Columns.Add("ID", CInt(50 * a), HorizontalAlignment.Left)
                                ListView1.Columns.Add("X", CInt(75 * a), HorizontalAlignment.Left)
                                ListView1.Columns.Add("Y", CInt(75 * a), HorizontalAlignment.Left)
                                ListView1.Columns.Add("得分", CInt(75 * a), HorizontalAlignment.Left)
                                ListView1.Columns.Add("类型", CInt(75 * a), HorizontalAlignment.Left)
                                ListView1.Columns.Add("模板", CInt(75 * a), HorizontalAlignment.Left)
                                ListView1.Columns.Add("结果", CInt(ListView1.Width - 475 * a), HorizontalAlignment.Left)
                            Case NI_Type.边缘定位, NI_Type.边缘轮廓
                                ' Fixed widths are 20+50+3·75 = 295, and the 模板 column gets the
                                ' ListView width minus 325·a.
                                ListView1.Columns.Add("", CInt(20 * a), HorizontalAlignment.Left)
                                ListView1.Columns.Add("ID", CInt(50 * a), HorizontalAlignment.Left)
                                ListView1.Columns.Add("X", CInt(75 * a), HorizontalAlignment.Left)
                                ListView1.Columns.Add("Y", CInt(75 * a), HorizontalAlignment.Left)
                                ListView1.Columns.Add("类型", CInt(75 * a), HorizontalAlignment.Left)
                                ListView1.Columns.Add("模板", CInt(ListView1.Width - 325 * a), HorizontalAlignment.Left)
                            Case NI_Type.形状查找
                                ' Fixed widths are 20+50+4·75 = 370, and 模板 takes the ListView
                                ' width minus 400·a. The 宽度检测 and 多个 layouts below use the same
                                ' arithmetic.
                                ListView1.Columns.Add("", CInt(20 * a), HorizontalAlignment.Left)
                                ListView1.Columns.Add("ID", CInt(50 * a), HorizontalAlignment.Left)
                                ListView1.Columns.Add("X", CInt(75 * a), HorizontalAlignment.Left)
                                ListView1.Columns.Add("Y", CInt(75 * a), HorizontalAlignment.Left)
                                ListView1.Columns.Add("得分", CInt(75 * a), HorizontalAlignment.Left)
                                ListView1.Columns.Add("类型", CInt(75 * a), HorizontalAlignment.Left)
                                ListView1.Columns.Add("模板", CInt(ListView1.Width - 400 * a), HorizontalAlignment.Left)
                            Case NI_Type.宽度检测
                                ListView1.Columns.Add("", CInt(20 * a), HorizontalAlignment.Left)
                                ListView1.Columns.Add("ID", CInt(50 * a), HorizontalAlignment.Left)
                                ListView1.Columns.Add("X", CInt(75 * a), HorizontalAlignment.Left)
                                ListView1.Columns.Add("Y", CInt(75 * a), HorizontalAlignment.Left)
                                ListView1.Columns.Add("宽度", CInt(75 * a), HorizontalAlignment.Left)
                                ListView1.Columns.Add("类型", CInt(75 * a), HorizontalAlignment.Left)
                                ListView1.Columns.Add("模板", CInt(ListView1.Width - 400 * a), HorizontalAlignment.Left)
                            Case NI_Type.寻找圆
                                ' Fixed widths are 20+50+5·75 = 445, and the last column gets the
                                ' width minus 475·a.
                                ListView1.Columns.Add("", CInt(20 * a), HorizontalAlignment.Left)
                                ListView1.Columns.Add("ID", CInt(50 * a), HorizontalAlignment.Left)
                                ListView1.Columns.Add("X", CInt(75 * a), HorizontalAlignment.Left)
                                ListView1.Columns.Add("Y", CInt(75 * a), HorizontalAlignment.Left)
                                ListView1.Columns.Add("直径", CInt(75 * a), HorizontalAlignment.Left)
                                ListView1.Columns.Add("圆度", CInt(75 * a), HorizontalAlignment.Left)
                                ListView1.Columns.Add("类型", CInt(75 * a), HorizontalAlignment.Left)
                                ListView1.Columns.Add("模板", CInt(ListView1.Width - 475 * a), HorizontalAlignment.Left)
                            Case NI_Type.多个
                                ListView1.Columns.Add("", CInt(20 * a), HorizontalAlignment.Left)
                                ListView1.Columns.Add("ID", CInt(50 * a), HorizontalAlignment.Left)
                                ListView1.Columns.Add("X", CInt(75 * a), HorizontalAlignment.Left)
                                ListView1.Columns.Add("Y", CInt(75 * a), HorizontalAlignment.Left)
                                ListView1.Columns.Add("得分", CInt(75 * a), HorizontalAlignment.Left)
                                ListView1.Columns.Add("类型", CInt(75 * a), HorizontalAlignment.Left)
                                ListView1.Columns.Add("模板", CInt(ListView1.Width - 400 * a), HorizontalAlignment.Left)
                            Case Else
                                ' The default layout has the most columns. Fixed widths are
                                ' 20+50+6·75 = 520, so at a = 1 on a 640-wide list the 模板 column
                                ' is 640 − 550 = 90 pixels.
                                ListView1.Columns.Add("", CInt(20 * a), HorizontalAlignment.Left)
                                ListView1.Columns.Add("ID", CInt(50 * a), HorizontalAlignment.Left)
                                ListView1.Columns.Add("X", CInt(75 * a), HorizontalAlignment.Left)
                                ListView1.Columns.Add("Y", CInt(75 * a), HorizontalAlignment.Left)
                                ListView1.Columns.Add("角度", CInt(75 * a), HorizontalAlignment.Left)
                                ListView1.Columns.Add("得分", CInt(75 * a), HorizontalAlignment.Left)
                                ListView1.Columns.Add("尺寸", CInt(75 * a), HorizontalAlignment.Left)
                                ListView1.Columns.Add("类型", CInt(75 * a), HorizontalAlignment.Left)
                                ListView1.Columns.Add("模板", CInt(ListView1.Width - 550 * a), HorizontalAlignment.Left)
                        End Select

                    End If
                    ' A new ListViewItem already holds one subitem, its own Text, left empty here;
                    ' it fills the narrow unnamed first column. Each later Add therefore lands one
                    ' column to the right.
                    Dim Item0 = New ListViewItem
                    ' The ID is Items.Count before this row is added, so rows are numbered from 0
                    ' in display order, not by any field of the result.
                    Item0.SubItems.Add(ListView1.Items.Count)
                    Select Case CCD_Result(i).Type
                        Case NI_Type.识别字符, NI_Type.读取条形码,
                             NI_Type.读取DM, NI_Type.读取QR, NI_Type.读取PDF417, NI_Type.读取VeriCode

                            ' Symbol and OCR rows carry position, Score, Template, Type and, last,
                            ' the decoded text in Str.
                            Item0.SubItems.Add(Format(CCD_Result(i).X, 3))
                            Item0.SubItems.Add(Format(CCD_Result(i).Y, 3))
                            Item0.SubItems.Add(Format(CCD_Result(i).Score, 3))
                            Item0.SubItems.Add(CCD_Result(i).Template.ToString)
                            Item0.SubItems.Add(CCD_Result(i).Type.ToString)
                            Item0.SubItems.Add(CCD_Result(i).Str)
                        Case NI_Type.边缘定位, NI_Type.边缘轮廓
                            ' Edge rows carry only the position plus Template and Type, four
                            ' values for the four columns after ID.
                            Item0.SubItems.Add(Format(CCD_Result(i).X, 3))
                            Item0.SubItems.Add(Format(CCD_Result(i).Y, 3))
                            Item0.SubItems.Add(CCD_Result(i).Template.ToString)
                            Item0.SubItems.Add(CCD_Result(i).Type.ToString)
                        Case NI_Type.形状查找
                            ' Shape rows add Score after the position.
                            Item0.SubItems.Add(Format(CCD_Result(i).X, 3))
                            Item0.SubItems.Add(Format(CCD_Result(i).Y, 3))
                            Item0.SubItems.Add(Format(CCD_Result(i).Score, 3))
                            Item0.SubItems.Add(CCD_Result(i).Template.ToString)
                            Item0.SubItems.Add(CCD_Result(i).Type.ToString)
                        Case NI_Type.宽度检测
                            ' The value written under the third value column here is Score; no
                            ' width field is read.
                            Item0.SubItems.Add(Format(CCD_Result(i).X, 3))
                            Item0.SubItems.Add(Format(CCD_Result(i).Y, 3))
                            Item0.SubItems.Add(Format(CCD_Result(i).Score, 3))
                            Item0.SubItems.Add(CCD_Result(i).Template.ToString)
                            Item0.SubItems.Add(CCD_Result(i).Type.ToString)
                        ' Circle rows put Diameter and Roundness between the position and
                        ' Template/Type.
                        Case NI_Type.寻找圆
                            Item0.SubItems.Add(Format(CCD_Result(i).X, 3))
                            Item0.SubItems.Add(Format(CCD_Result(i).Y, 3))
                            Item0.SubItems.Add(Format(CCD_Result(i).Diameter, 3))
                            Item0.SubItems.Add(Format(CCD_Result(i).Roundness, 3))
                            Item0.SubItems.Add(CCD_Result(i).Template.ToString)
                            Item0.SubItems.Add(CCD_Result(i).Type.ToString)
                        Case NI_Type.多个
                            ' For 多个 the last column shows MultiType instead of Type, so the row
                            ' names the sub-tool's kind.
                            Item0.SubItems.Add(Format(CCD_Result(i).X, 3))
                            Item0.SubItems.Add(Format(CCD_Result(i).Y, 3))
                            Item0.SubItems.Add(Format(CCD_Result(i).Score, 3))
                            Item0.SubItems.Add(CCD_Result(i).Template.ToString)
                            Item0.SubItems.Add(CCD_Result(i).MultiType.ToString)
                        Case Else
                            ' The default row writes X, Y, Angle, Score and Scale, in the same
                            ' order as the 角度, 得分 and 尺寸 headers.
                            Item0.SubItems.Add(Format(CCD_Result(i).X, 3))
                            Item0.SubItems.Add(Format(CCD_Result(i).Y, 3))
                            Item0.SubItems.Add(Format(CCD_Result(i).Angle, 3))
                            Item0.SubItems.Add(Format(CCD_Result(i).Score, 3))
                            Item0.SubItems.Add(Format(CCD_Result(i).Scale, 3))
                            Item0.SubItems.Add(CCD_Result(i).Template.ToString)
                            Item0.SubItems.Add(CCD_Result(i).Type.ToString)
                    End Select

                    ' The row is added only after all its subitems are built, so Items.Count at
                    ' the next ID step has gone up by exactly one.
                    ListView1.Items.Add(Item0)
                Next
            Else
                ' With no results the columns stay cleared and grid lines are turned off, so the
                ' list shows as blank.
                ListView1.GridLines = False
            End If
        Catch EX As Exception
            MsgBox(EX.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Empties the inner collections of whatever report object Results holds, then sets Results to
    ''' Nothing. Select Case True runs the first Case whose TypeOf test holds. If Results is Nothing
    ''' or of an unlisted type, no case matches, and only the final assignment runs. Because the
    ''' collections are emptied in place, any other reference to the same report object also sees
    ''' them empty.
    ''' </summary>
    Private Sub ResultsClear()
        Select Case True
            ' The pattern-matching and both geometric-matching variants are plain collections of
            ' matches, so one Clear empties each.
            Case TypeOf Results Is Collection(Of Analysis.PatternMatchReport)
                DirectCast(Results, Collection(Of Analysis.PatternMatchReport)).Clear()
            Case TypeOf Results Is Collection(Of Analysis.GeometricEdgeBasedPatternMatch)
                DirectCast(Results, Collection(Of Analysis.GeometricEdgeBasedPatternMatch)).Clear()
            Case TypeOf Results Is Collection(Of Analysis.GeometricFeatureBasedPatternMatch)
                DirectCast(Results, Collection(Of Analysis.GeometricFeatureBasedPatternMatch)).Clear()
            ' Only the Edges collection of an edge report is emptied.
            Case TypeOf Results Is Analysis.EdgeReport
                DirectCast(Results, Analysis.EdgeReport).Edges.Clear()
            Case TypeOf Results Is Analysis.ExtractContourReport
                ' A contour report holds two point lists, and both are cleared.
                With DirectCast(Results, Analysis.ExtractContourReport)
                    .ContourPoints.Clear()
                    .SourcePoints.Clear()
                End With
            ' A clamp result keeps its edge data in vaRakeReport, so its first-edge, last-edge and
            ' search-line collections are cleared there.
            Case TypeOf Results Is ClampReport
                With CType(Results, ClampReport)
                    .vaRakeReport.FirstEdges.Clear()
                    .vaRakeReport.LastEdges.Clear()
                    .vaRakeReport.SearchLines.Clear()
                End With
            ' The circle, ellipse, rectangle and line searches each give a collection of matches
            ' that is cleared whole.
            Case TypeOf Results Is Collection(Of Analysis.CircleMatch)
                DirectCast(Results, Collection(Of Analysis.CircleMatch)).Clear()
            Case TypeOf Results Is Collection(Of Analysis.EllipseMatch)
                DirectCast(Results, Collection(Of Analysis.EllipseMatch)).Clear()
            Case TypeOf Results Is Collection(Of Analysis.RectangleMatch)
                DirectCast(Results, Collection(Of Analysis.RectangleMatch)).Clear()
            Case TypeOf Results Is Collection(Of Analysis.LineMatch)
                DirectCast(Results, Collection(Of Analysis.LineMatch)).Clear()
            Case TypeOf Results Is Analysis.StraightEdgeReport
                ' A straight-edge report holds search lines and found edges, and both are cleared.
                With DirectCast(Results, Analysis.StraightEdgeReport)
                    .SearchLines.Clear()
                    .StraightEdges.Clear()
                End With
            ' A circular-edge report matches this Case, but nothing inside it is cleared; it is
            ' released only by the assignment at the end.
            Case TypeOf Results Is Analysis.FindCircularEdgeReport

            ' The two crossover result types differ in layout. One holds line matches directly;
            ' the other wraps a straight-edge report whose lines and edges are cleared.
            Case TypeOf Results Is CrossoverResults
                CType(Results, CrossoverResults).vaLineMatches.Clear()
            Case TypeOf Results Is CrossoverResults1
                With CType(Results, CrossoverResults1)
                    .EdgeReport.SearchLines.Clear()
                    .EdgeReport.StraightEdges.Clear()
                End With
            ' OCR results are cleared by emptying the per-character reports.
            Case TypeOf Results Is Analysis.ReadTextReport2
                DirectCast(Results, Analysis.ReadTextReport2).CharacterReports.Clear()
            ' A barcode report matches, but nothing in it is cleared before the reference is
            ' dropped.
            Case TypeOf Results Is Analysis.BarcodeReport

            ' Data Matrix, QR and VeriCode reports have only their corner points cleared here.
            Case TypeOf Results Is Analysis.DataMatrixReport
                DirectCast(Results, Analysis.DataMatrixReport).Corners.Clear()
            Case TypeOf Results Is Analysis.QRReport
                DirectCast(Results, Analysis.QRReport).Corners.Clear()
            ' PDF417 results come as a collection of reports, so the whole collection is cleared.
            Case TypeOf Results Is Collection(Of Analysis.Pdf417Report)
                DirectCast(Results, Collection(Of Analysis.Pdf417Report)).Clear()
            Case TypeOf Results Is VeriCodeReport
                CType(Results, VeriCodeReport).Corners.Clear()
        End Select

        ' Runs on every path, so after this call Results is always Nothing.
        Results = Nothing
    End Sub
#End Region

    ''' <summary>
    ''' Returns the GetString text of a tool object, picked by runtime type. Cases are tested top to
    ''' bottom, and the first matching TypeOf wins. Each assignment from Object to the typed local
    ''' is an implicit narrowing conversion; it succeeds because the TypeOf test just before has
    ''' matched.
    ''' </summary>
    Public Shared Function NI_GetStr(ByVal Obj As Object) As String

        Select Case True
            Case TypeOf Obj Is NI_Pattern
                Dim Temp As NI_Pattern = Obj
                Return Temp.GetString
            Case TypeOf Obj Is NI_Geometric
                Dim Temp As NI_Geometric = Obj
                Return Temp.GetString
            Case TypeOf Obj Is NI_Feature
                Dim Temp As NI_Feature = Obj
                Return Temp.GetString
            Case TypeOf Obj Is NI_EdgeTool
                Dim Temp As NI_EdgeTool = Obj
                Return Temp.GetString
            Case TypeOf Obj Is NI_ExtractContour
                Dim Temp As NI_ExtractContour = Obj
                Return Temp.GetString
            Case TypeOf Obj Is NI_Clamp
                Dim Temp As NI_Clamp = Obj
                Return Temp.GetString
            Case TypeOf Obj Is NI_ShapeFind
                Dim Temp As NI_ShapeFind = Obj
                Return Temp.GetString
            Case TypeOf Obj Is NI_FindStraightEdge
                Dim Temp As NI_FindStraightEdge = Obj
                Return Temp.GetString
            Case TypeOf Obj Is NI_FindCircularEdge
                Dim Temp As NI_FindCircularEdge = Obj
                Return Temp.GetString
            Case TypeOf Obj Is NI_LineCrossover
                Dim Temp As NI_LineCrossover = Obj
                Return Temp.GetString
            Case TypeOf Obj Is NI_LineCrossover1
                Dim Temp As NI_LineCrossover1 = Obj
                Return Temp.GetString
            Case TypeOf Obj Is NI_OCRSession
                Dim Temp As NI_OCRSession = Obj
                Return Temp.GetString
            Case TypeOf Obj Is NI_Barcode
                Dim Temp As NI_Barcode = Obj
                Return Temp.GetString
            Case TypeOf Obj Is NI_MatrixBarcode
                Dim Temp As NI_MatrixBarcode = Obj
                Return Temp.GetString
            Case TypeOf Obj Is NI_QRCode
                Dim Temp As NI_QRCode = Obj
                Return Temp.GetString
            Case TypeOf Obj Is NI_PDF417Barcode
                Dim Temp As NI_PDF417Barcode = Obj
                Return Temp.GetString
            Case TypeOf Obj Is NI_VeriCode
                Dim Temp As NI_VeriCode = Obj
                Return Temp.GetString
        End Select

        ' Reached when Obj is Nothing or of a type no Case lists, because TypeOf is False for
        ' Nothing. Callers get an empty string instead of an exception.
        Return ""
    End Function

End Class
