' Turns tab-separated tool description strings into NI tool objects or NI_Type values, and builds
' an offset contour from a closed contour's points. Both parsers read only the first tab field,
' which is a Chinese tool keyword. The offset path runs as follows: CalIndentationContour takes
' the centroid, wraps the list so that chords can cross the seam, and passes one chord every 10
' points to GetPoint. GetPoint intersects two equal circles through Insect and keeps the candidate
' chosen by the sign of the distance and the distance to the centroid. Both CalIndentationContour
' overloads append wrap-around points to the caller's own list.
Imports System.Collections.ObjectModel
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports BaseStructure
Imports HalconDotNet
Imports NationalInstruments.Vision
Imports VeriCodeDotNet
Partial Public Class NiCamera
    Inherits UserControl


    ''' <summary>
    ''' Picks the tool class from the first tab field and hands the whole string, keyword included,
    ''' to that object's SetObj. It returns the object only when SetObj reports True, and Nothing
    ''' for a failed parse or an unrecognised keyword. The function declares no return type, so
    ''' callers get an Object and must cast it.
    ''' </summary>
    Public Shared Function NI_SetStr(ByVal Str As String)
        Dim strArray As String() = Strings.Split(Str, vbTab)
        If strArray.Count > 0 Then
            Select Case strArray(0)
                Case "图形匹配"
                    Dim obj As New NI_Pattern
                    If obj.SetObj(Str) = True Then
                
                        Return obj
                    Else
                        Return Nothing
                    End If
                Case "几何匹配"
                    Dim obj As New NI_Geometric
                    If obj.SetObj(Str) = True Then
                
                        Return obj
                    Else
                        Return Nothing
                    End If
                Case "特征匹配"
                    Dim obj As New NI_Feature
                    If obj.SetObj(Str) = True Then
                
                        Return obj
                    Else
                        Return Nothing
                    End If
                Case "边缘定位"
                    Dim obj As New NI_EdgeTool
                    If obj.SetObj(Str) = True Then
                
                        Return obj
                    Else
                        Return Nothing
                    End If
                Case "边缘轮廓"
                    Dim obj As New NI_ExtractContour
                    If obj.SetObj(Str) = True Then
                
                        Return obj
                    Else
                        Return Nothing
                    End If
                Case "宽度检测"
                    Dim obj As New NI_Clamp
                    If obj.SetObj(Str) = True Then
                
                        Return obj
                    Else
                        Return Nothing
                    End If
            
                Case "形状查找"
                    Dim obj As New NI_ShapeFind
                    If obj.SetObj(Str) = True Then
                        Return obj
                    Else
                        Return Nothing
                    End If
                Case "寻找直线"
                    Dim obj As New NI_FindStraightEdge
                    If obj.SetObj(Str) = True Then
                        Return obj
                    Else
                        Return Nothing
                    End If
                Case "寻找圆"
                    Dim obj As New NI_FindCircularEdge
                    ' DotR is given an empty list before SetObj runs, so the parse starts from a
                    ' non-null list.
                    obj.DotR = New List(Of Double)
                    If obj.SetObj(Str) = True Then
                        Return obj
                    Else
                        Return Nothing
                    End If
                Case "直线交点"
                    Dim obj As New NI_LineCrossover
                    If obj.SetObj(Str) = True Then
                        Return obj
                    Else
                        Return Nothing
                    End If
                Case "直线交点1"
                    Dim obj As New NI_LineCrossover1
                    If obj.SetObj(Str) = True Then
                        Return obj
                    Else
                        Return Nothing
                    End If
                Case "识别字符"
                    Dim obj As New NI_OCRSession
                    If obj.SetObj(Str) = True Then
                        Return obj
                    Else
                        Return Nothing
                    End If
                Case "读取条形码"
                    Dim obj As New NI_Barcode
                    If obj.SetObj(Str) = True Then
                        Return obj
                    Else
                        Return Nothing
                    End If
                Case "读取DM"
                    Dim obj As New NI_MatrixBarcode
                    If obj.SetObj(Str) = True Then
                        Return obj
                    Else
                        Return Nothing
                    End If
                Case "读取QR"
                    Dim obj As New NI_QRCode
                    If obj.SetObj(Str) = True Then
                        Return obj
                    Else
                        Return Nothing
                    End If
                Case "读取PDF417"
                    Dim obj As New NI_PDF417Barcode
                    If obj.SetObj(Str) = True Then
                        Return obj
                    Else
                        Return Nothing
                    End If
                Case "读取VeriCode"
                    Dim obj As New NI_VeriCode
                    If obj.SetObj(Str) = True Then
                        Return obj
                    Else
                        Return Nothing
                    End If
                Case "多个"
                    Dim obj As New NI_Multi
                    If obj.SetObj(Str) = True Then
                        Return obj
                    Else
                        Return Nothing
                    End If
                Case Else
                    Return Nothing
            End Select
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Uses the same keyword table as NI_SetStr but only classifies the string, without building or
    ''' validating an object. Any other keyword maps to NI_Type.无.
    ''' </summary>
    Public Shared Function DJ_GetType(ByVal Str As String) As NI_Type
        Dim strArray As String() = Strings.Split(Str, vbTab)
        If strArray.Count > 0 Then
            Select Case strArray(0)
                Case "图形匹配"
                    Return NI_Type.图形匹配
                Case "几何匹配"
                    Return NI_Type.几何匹配
                Case "特征匹配"
                    Return NI_Type.特征匹配
                Case "边缘定位"
                    Return NI_Type.边缘定位
                Case "边缘轮廓"
                    Return NI_Type.边缘轮廓
                Case "宽度检测"
                    Return NI_Type.宽度检测
                Case "形状查找"
                    Return NI_Type.形状查找
                Case "寻找直线"
                    Return NI_Type.寻找直线
                Case "寻找圆"
                    Return NI_Type.寻找圆
                Case "直线交点"
                    Return NI_Type.直线交点
                Case "直线交点1"
                    Return NI_Type.直线交点1
                Case "识别字符"
                    Return NI_Type.识别字符
                Case "读取条形码"
                    Return NI_Type.读取条形码
                Case "读取DM"
                    Return NI_Type.读取DM
                Case "读取QR"
                    Return NI_Type.读取QR
                Case "读取PDF417"
                    Return NI_Type.读取PDF417
                Case "读取VeriCode"
                    Return NI_Type.读取VeriCode
                Case "多个"
                    Return NI_Type.多个

                Case Else
                    Return NI_Type.无
            End Select
        Else
            Return NI_Type.无
        End If
    End Function

    ''' <summary>
    ''' Offsets a closed contour by distance. Each output point comes from a chord between two
    ''' 11-point moving averages that are 20 indices apart, so single-point noise is smoothed out
    ''' before the perpendicular offset is taken.
    ''' </summary>
    Public Shared Function CalIndentationContour(pos As Collection(Of PointContour),
    distance As Double, ByRef indentationList As Collection(Of PointContour)) As Boolean
        Dim a As New PointContour
        Dim b As New PointContour
        Dim centerPos As New PointContour
        Dim indentationPoint As PointContour
        ' n is read before the wrap-around points are appended, so the loop bound and the centroid
        ' cover only the original points.
        Dim n As Int32 = pos.Count
        Dim tmp As Int32 = pos.Count Mod 10
        Try

            ' Fewer than 50 points returns False, and in that case neither list is touched.
            If pos.Count < 50 Then Return False
            indentationList.Clear()   '清空压边点集

            ' The centroid is computed before the list is extended, so the appended copies do not
            ' weight the centre.
            GetContourCenter(pos, centerPos)   '求取圆心
            ' Appends pos(1) to pos(31), which makes index n+k the same point as original index
            ' k+1. The largest index read later is i+25 ≤ n+24, so the reads stay inside the
            ' extended list.
            For tmpint As Integer = 1 To 31
                pos.Add(pos(tmpint))
            Next

            ' One chord per 10 points, centred at i = 5, 15, and so on. For example, n = 50 gives
            ' i = 5, 15, 25, 35 and 45, so at most five offset points.
            For i As Int32 = 5 To n - 1 Step 10
                indentationPoint = New PointContour

                ' a is the mean of the 11 points centred on i.
                a.X = (pos(i - 5).X + pos(i - 4).X + pos(i - 3).X + pos(i - 2).X + pos(i - 1).X + pos(i + 0).X + pos(i + 1).X + pos(i + 2).X + pos(i + 3).X + pos(i + 4).X + pos(i + 5).X) / 11
                a.Y = (pos(i - 5).Y + pos(i - 4).Y + pos(i - 3).Y + pos(i - 2).Y + pos(i - 1).Y + pos(i + 0).Y + pos(i + 1).Y + pos(i + 2).Y + pos(i + 3).Y + pos(i + 4).Y + pos(i + 5).Y) / 11

                ' b is the mean of the 11 points centred on i+20. At i = 45 with n = 50 this reads
                ' pos(60) to pos(70), which are wrapped copies of original points 11 to 21.
                b.X = (pos(i + 15).X + pos(i + 16).X + pos(i + 17).X + pos(i + 18).X + pos(i + 19).X + pos(i + 20).X + pos(i + 21).X + pos(i + 22).X + pos(i + 23).X + pos(i + 24).X + pos(i + 25).X) / 11
                b.Y = (pos(i + 15).Y + pos(i + 16).Y + pos(i + 17).Y + pos(i + 18).Y + pos(i + 19).Y + pos(i + 20).Y + pos(i + 21).Y + pos(i + 22).Y + pos(i + 23).Y + pos(i + 24).Y + pos(i + 25).Y) / 11

                ' A chord whose two averages coincide yields no point, so that step is skipped.
                If GetPoint(a, b, centerPos, distance, indentationPoint) = True Then
                    indentationList.Add(indentationPoint)
                End If
            Next
            ' Repeats the first point to close the polyline. If no point was produced, indexing
            ' item 0 throws, and the Catch returns False.
            indentationList.Add(indentationList(0))
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Finds a point on the perpendicular bisector of pos1–pos2, |L| away from the chord midpoint.
    ''' The sign of L picks the side: negative goes toward centerPoint and positive goes away from
    ''' it. The function returns False when the ends coincide or no usable intersection exists.
    ''' </summary>
    Public Shared Function GetPoint(pos1 As PointContour, pos2 As PointContour, centerPoint As PointContour, L As Double, ByRef point As PointContour) As Boolean
        Dim pos As New PointContour
        Dim R2 As Double
        Dim r3 As Double
        Dim r4 As Double
        Dim pointList As New Collection(Of PointContour)
        If pos1.X = pos2.X And pos1.Y = pos2.Y Then
            Return False
        Else
            pos.X = pos2.X - pos1.X
            pos.Y = pos2.Y - pos1.Y
            ' Circles of radius sqrt((d/2)² + L²) around both ends meet exactly on the bisector,
            ' at distance |L| from the midpoint. For example, ends (0,0) and (10,0) with L = 5
            ' give R2 ≈ 7.07, and the circles meet at (5,5) and (5,−5).
            R2 = Math.Sqrt(Math.Pow((Math.Sqrt(Math.Pow(pos.X, 2) + Math.Pow(pos.Y, 2))) / 2, 2) + Math.Pow(L, 2))
            Insect(pos1, R2, pos2, R2, pointList)
            ' When L = 0 the circles only touch, at the midpoint, so the single-point case returns
            ' the midpoint itself.
            Select Case pointList.Count
                Case 1
                    point = pointList(0)
                    Return True
                Case 2
                    r3 = Distance(pointList(0), centerPoint)
                    r4 = Distance(pointList(1), centerPoint)
                    ' In the example, with the centre at (5,−20), the candidate (5,−5) is nearer
                    ' at 15 and (5,5) is farther at 25. A negative L keeps (5,−5), and a positive
                    ' L keeps (5,5).
                    If L < 0 Then
                        If r3 < r4 Then
                            point = pointList(0)
                        Else
                            point = pointList(1)
                        End If
                    Else

                        If r3 < r4 Then
                            point = pointList(1)
                        Else
                            point = pointList(0)
                        End If
                    End If
                    Return True

            End Select
            ' Any other count (none, or the −1 case where Insect leaves the list empty) gives
            ' False, and point is not assigned.
            Return False
        End If


    End Function
    ''' <summary>
    ''' The tolerance is absolute, not relative to the size of a or b.
    ''' </summary>
    Public Shared Function Double_equals(a As Double, b As Double) As Boolean
        Dim epsilon As Double = 0.000000001
        Return Math.Abs(a - b) < epsilon
    End Function
    Public Shared Function Distance_sqr(a As PointContour, b As PointContour) As Double
        Return Math.Pow((a.X - b.X), 2) + Math.Pow((a.Y - b.Y), 2)
    End Function
    Public Shared Function Distance(a As PointContour, b As PointContour) As Double
        Return Math.Sqrt(Distance_sqr(a, b))
    End Function

    ''' <summary>
    ''' Intersects two circles, writes the points into points, and returns how many it found. It
    ''' returns −1 for identical circles and 0 when the circles are disjoint or one lies inside the
    ''' other.
    ''' </summary>
    Public Shared Function Insect(center1 As PointContour, r1 As Double, center2 As PointContour, r2 As Double, ByRef points As Collection(Of PointContour)) As Int32
        Dim p1, p2 As New PointContour
        Dim dis, A, B, C, mm, nn, oo As Double
        Dim z(2) As Double
        Dim m(2) As Double

        ' For identical circles, points is returned without being cleared.
        If (Double_equals(center1.X, center2.X) And Double_equals(center1.Y, center2.Y) And Double_equals(r1, r2)) Then
            Return -1 '两圆重合，无数个交点
        Else
            points.Clear()
            dis = Distance(center1, center2)
            If ((dis > (r1 + r2)) Or (dis < Math.Abs(r1 - r2))) Then
                Return 0
            End If
            ' Writing a point of circle 1 as center1 + r1·(cos, sin) and requiring its distance to
            ' center2 to be r2 gives A·cos + B·sin = C.
            A = 2.0 * r1 * (center1.X - center2.X)
            B = 2.0 * r1 * (center1.Y - center2.Y)
            C = r2 * r2 - r1 * r1 - Distance_sqr(center1, center2)
            ' Replacing sin² with 1 − cos² turns this into mm·cos² + nn·cos + oo = 0, a quadratic
            ' in cos.
            mm = A * A + B * B
            nn = -2.0 * A * C
            ' Tangent circles give a double root, so z(0) = −nn/(2·mm) is the cosine of the single
            ' contact point.
            If (Double_equals(dis, r1 + r2) Or Double_equals(dis, Math.Abs(r1 - r2))) Then
                z(0) = -nn / mm / 2.0
                m(0) = Math.Sqrt(1 - z(0) * z(0))
                p1.X = (r1 * z(0)) + center1.X
                p1.Y = (r1 * m(0)) + center1.Y
                ' The square root only gives the positive sine. If that point is not on circle 2,
                ' the lower point is taken instead.
                If (Not Double_equals(Distance_sqr(p1, center2), r2 * r2)) Then p1.Y = center1.Y - r1 * m(0)
                points.Add(p1)
                Return 1
            Else
                ' Two distinct cosines give the two intersection points. Each point's sine sign is
                ' then chosen in the same way as for the tangent case.
                oo = C * C - B * B
                z(0) = (-nn + Math.Sqrt(nn * nn - 4 * mm * oo)) / mm / 2.0
                z(1) = (-nn - Math.Sqrt(nn * nn - 4 * mm * oo)) / mm / 2.0
                m(0) = Math.Sqrt(1 - z(0) * z(0))
                m(1) = Math.Sqrt(1 - z(1) * z(1))
                p1.X = r1 * z(0) + center1.X
                p2.X = r1 * z(1) + center1.X
                p1.Y = (r1 * m(0)) + center1.Y
                p2.Y = (r1 * m(1)) + center1.Y
                If (Not Double_equals(Distance_sqr(p1, center2), r2 * r2)) Then p1.Y = center1.Y - r1 * m(0)
                If (Not Double_equals(Distance_sqr(p2, center2), r2 * r2)) Then p2.Y = center1.Y - r1 * m(1)
                ' If the sign checks leave both points identical, one of them is mirrored across
                ' center1's horizontal line so that the two returned points differ.
                If (Double_equals(p1.Y, p2.Y) And Double_equals(p1.X, p2.X)) Then
                    If (p1.Y > center1.Y) Then p2.Y = 2.0 * center1.Y - p2.Y Else p1.Y = 2.0 * center1.Y - p1.Y
                End If
                points.Add(p1)
                points.Add(p2)
                Return 2
            End If
        End If
    End Function

    ''' <summary>
    ''' The centre is the arithmetic mean of all the points. For an empty list, posCenter is set to
    ''' a new default point and the function returns vbFalse, which converts to False.
    ''' </summary>
    Public Shared Function GetContourCenter(pos As Collection(Of PointContour), ByRef posCenter As PointContour) As Boolean
        Dim x As Double = 0
        Dim y As Double = 0
        If pos.Count = 0 Then
            posCenter = New PointContour
            Return vbFalse
        End If
        For i As Int32 = 0 To pos.Count - 1
            x += pos(i).X
            y += pos(i).Y
        Next
        posCenter = New PointContour With {
            .X = x / pos.Count,
            .Y = y / pos.Count
        }
        Return True
    End Function

    ''' <summary>
    ''' Offsets a contour given as XYZPosition points. Unlike the PointContour overload, it uses raw
    ''' end points 19 indices apart without averaging, and it does not close the result with a
    ''' repeated first point.
    ''' </summary>
    Public Shared Function CalIndentationContour(pos As List(Of BaseStructure.XYZPosition),
   distance As Double, ByRef indentationList As List(Of BaseStructure.XYZPosition)) As Boolean
        Dim centerPos As New BaseStructure.XYZPosition
        Dim indentationPoint As New BaseStructure.XYZPosition()

        Dim number As New Integer


        number = 10

        Try

            ' A contour with fewer than 50 points is rejected before indentationList is cleared.
            If pos.Count < 50 Then
                Return False
            End If
            indentationList.Clear() '清空压边点集
            ' Appends pos(0) to pos(19) to the caller's list, so index n+k repeats original point
            ' k.
            For tmpint As Integer = 0 To 19
                pos.Add(pos(tmpint))
            Next
            GetContourCenter(pos, centerPos) '求取圆心
            ' With n = 50, the list now holds 70 points and i runs 0, 10, … 60. At i = 40 the
            ' chord joins pos(40) and pos(59), where pos(59) is the wrapped copy of original point
            ' 9.
            For i As Integer = 0 To pos.Count - 1 Step number
                '求点
                If pos.Count - 1 - i < 20 Then
                    ' For i ≥ n the end index is shifted down by n. For example, with n = 50, i =
                    ' 50 pairs pos(50) with pos(19), and i = 60 pairs pos(60) with pos(29).
                    If (GetPoint(pos(i), pos(i + 19 - (pos.Count - 20)), centerPos, distance, indentationPoint) = True) Then
                        indentationList.Add(indentationPoint)
                    End If
                Else
                    If (GetPoint(pos(i), pos(i + 19), centerPos, distance, indentationPoint) = True) Then
                        indentationList.Add(indentationPoint)
                    End If
                End If

            Next

            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function
End Class
