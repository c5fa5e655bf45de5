' Draws a preview of a dispensing program onto the overlay of a Vision.ImageViewer. DrawImage
' first paints the panel background: a black field, blue edge bands, white IC rectangles and
' yellow FPC rectangles. If Conti_Checked passes, it parses column 1 of every DotTableDataGridView
' row with DJ_SetStr and walks the resulting steps in order. A pen position (SPos) and a dispense
' flag (Lay_Value) carry from step to step, so lines, arcs and curves start where the previous
' step ended and turn red while the flag is on. DJ_Array and DJ_ArrayEnd rows form loops that are
' built only when a DJ_Init row is reached; the walk jumps back to an array's row for every grid
' cell, keeping state in the shared DJ_Array and DJ_ArrayEnd lists and in ArrayTempX and
' ArrayTempY.
Imports PLCAP.Dispensing
Imports Vision

Partial Public Class DJForm
    Inherits Form

    '画图
    Private Sub DrawImage(ByVal viewer As Vision.ImageViewer)
        Dim Degree1 As Double, Degree2 As Double
        ' Index into the DJ_Array list for the array whose row was visited last. DJ_Init resets it
        ' to 0.
        Dim ArrayClassNum As UInt16
        Dim ErrStr As String = ""
        Dim i As Integer
        ' Dispense flag. DJ_Actuate sets it, and line, pass-arc, centre-arc and curve-end steps
        ' read it to pick red (on) or white (off). DJ_End, DJ_GroupLine, DJ_Dot and DJ_Annular
        ' turn it off.
        Dim Lay_Value As Boolean
        ' Scratch offset shared by the group-line extensions and the annular markers. Every use
        ' writes both X and Y before reading them.
        Dim XYOffset As New BaseStructure.XYPosition '偏距
        '定义涂胶时的相关实例
        Dim Dot As DJ_Dot, Line As DJ_Line, GroupLine As DJ_GroupLine, Arc_Pass As DJ_Arc_Pass, Arc_Cen As DJ_Arc_Cen, Curve As DJ_Curve, Curve_END As DJ_Curve_End
        Dim Start As DJ_Start
        Dim Annular As DJ_Annular
        Dim Vision1 As DJ_Vision1, Vision2 As DJ_Vision2, AOI As DJ_AOI
        Dim Altimetry As DJ_Altimetry
        '定义要使用的点
        Dim P1 As New BaseStructure.XYPosition
        Dim P2 As New BaseStructure.XYPosition
        Dim P3 As New BaseStructure.XYPosition
        Dim P4 As New BaseStructure.XYPosition
        Dim Bit(,) As Byte, MaxX As Integer, MaxY As Integer
        MaxX = Panle.Width * SimulationImageScale
        MaxY = L * SimulationImageScale
        ReDim Bit(MaxX, MaxY)
        Dim Degree As Double

        Dim Len As Double, Len2 As Double, Len3 As Double
        ' Current pen position in program units. It includes ArrayX()/ArrayY() but not jz or the
        ' scale, and start, line, group-line, dot, arc, curve and annular steps move it so the
        ' next segment begins there.
        Dim SPos As New BaseStructure.XYPosition
        '顶层轮廓 和在下一行中更新的中间轮廓
        Dim contourP As New PolylineContour
        Dim contourR As New PolylineContour
        ' Empties the per-array offset arrays (upper bound -1) so offsets from an earlier call are
        ' dropped. DJ_Init resizes them once the arrays are known.
        ReDim ArrayTempX(-1)
        ReDim ArrayTempY(-1)
        ' These lists live outside this method. They are emptied here and again in Finally, so
        ' each drawing starts and ends with no loop state.
        DJ_Array.Clear()
        DJ_ArrayEnd.Clear()

        Try
            ' Removes earlier overlays, then fills the whole image black. Later fills are painted
            ' on top in call order.
            viewer.Image.Overlays.Default.Clear()
            Dim Pageregion As RectangleContour
            Pageregion = New RectangleContour(0, 0, viewer.Image.Width, viewer.Image.Height)
            viewer.Image.Overlays.Default.AddRectangle(Pageregion, Rgb32Value.BlackColor, Overlay.DrawingMode.Fill)

            ' Blue bands along the top, bottom, left and right edges, each ITO_U/ITO_D/ITO_L/ITO_R
            ' units thick times the scale. The bottom and right bands are placed by subtracting
            ' their thickness from the image height and width.
            Pageregion = New RectangleContour(0, 0, viewer.Image.Width, Panle.ITO_U * SimulationImageScale)
            viewer.Image.Overlays.Default.AddRectangle(Pageregion, Rgb32Value.BlueColor, Overlay.DrawingMode.Fill)
            Pageregion = New RectangleContour(0, viewer.Image.Height - Panle.ITO_D * SimulationImageScale, viewer.Image.Width, Panle.ITO_D * SimulationImageScale)
            viewer.Image.Overlays.Default.AddRectangle(Pageregion, Rgb32Value.BlueColor, Overlay.DrawingMode.Fill)
            Pageregion = New RectangleContour(0, 0, Panle.ITO_L * SimulationImageScale, viewer.Image.Height)
            viewer.Image.Overlays.Default.AddRectangle(Pageregion, Rgb32Value.BlueColor, Overlay.DrawingMode.Fill)
            Pageregion = New RectangleContour(viewer.Image.Width - Panle.ITO_R * SimulationImageScale, 0, Panle.ITO_R * SimulationImageScale, viewer.Image.Height)
            viewer.Image.Overlays.Default.AddRectangle(Pageregion, Rgb32Value.BlueColor, Overlay.DrawingMode.Fill)

            ' IC rectangles are shifted by jz like program points. They appear only when IC_EN is
            ' set and IC_Count is positive.
            If IC_EN And Panle.IC_Count > 0 Then
                For i = 0 To Panle.IC_Count - 1
                    Pageregion = New RectangleContour((Panle.IC_X(i) + jz.X) * SimulationImageScale, (Panle.IC_Y(i) + jz.Y) * SimulationImageScale, Panle.IC_Width(i) * SimulationImageScale, Panle.IC_Height(i) * SimulationImageScale)
                    viewer.Image.Overlays.Default.AddRectangle(Pageregion, Rgb32Value.WhiteColor, Overlay.DrawingMode.Fill)
                Next
            End If
            If FPC_EN And Panle.FPC_Count > 0 Then
                For i = 0 To Panle.FPC_Count - 1
                    ' FPC rectangles start above the image at -FPC_Length and are FPC_ITOWidth +
                    ' FPC_Length tall, so only FPC_ITOWidth shows. For example, FPC_Length 5,
                    ' FPC_ITOWidth 2 and scale 10 give y = -50, height 70 and 20 visible pixels. X
                    ' is shifted by jz; Y is not.
                    Pageregion = New RectangleContour((Panle.FPC_X(i) + jz.X) * SimulationImageScale, -Panle.FPC_Length * SimulationImageScale, Panle.FPC_Width(i) * SimulationImageScale, (Panle.FPC_ITOWidth(i) + Panle.FPC_Length) * SimulationImageScale)
                    viewer.Image.Overlays.Default.AddRectangle(Pageregion, Rgb32Value.YellowColor, Overlay.DrawingMode.Fill)
                Next
            End If
            ' The program is drawn only when Conti_Checked returns True; otherwise the ErrStr it
            ' filled goes to Status. The success text is set before the walk begins.
            If Conti_Checked(False, ErrStr) = True Then
                Select Case SysLanguage
                    Case LanguageEnum.英文
                        Status.Text = "Draw Complete"
                    Case Else
                        Status.Text = "绘制完成"
                End Select

                ' Untyped array, so its elements are Object and the Select Case below dispatches
                ' on runtime type. With no grid rows the upper bound is -1 and both loops are
                ' skipped.
                Dim DJMODE(DotTableDataGridView.Rows.Count - 1)
                '获取模式
                For i = 0 To DotTableDataGridView.Rows.Count - 1
                    ' The row index becomes the step index that DJ_ArrayEnd jumps use.
                    DJMODE(i) = DJ_SetStr(DotTableDataGridView.Rows(i).Cells(1).Value)
                Next
                ' Main walk. DJ_ArrayEnd steps reassign the counter i to jump back, and For...Next
                ' then adds 1, so execution resumes at the DJ_Array row itself. The upper bound is
                ' fixed when the loop starts.
                For i = 0 To DJMODE.Count - 1
                    ' Select Case True runs the first case whose TypeOf test holds. Step types not
                    ' listed are skipped without drawing.
                    Select Case True
                        Case TypeOf DJMODE(i) Is DJ_Init
                            ' DJ_Init rebuilds all array bookkeeping from the whole program, not
                            ' only the rows after i. Both scans start at row 1, so a row 0 entry
                            ' is never collected.
                            ArrayClassNum = 0
                            DJ_Array.Clear()
                            DJ_ArrayEnd.Clear()
                            contourP.Points.Clear()
                            ReDim ArrayTempX(-1)
                            ReDim ArrayTempY(-1)
                            ' First pass records every DJ_ArrayEnd together with its row number in
                            ' PosNum, so the next pass can pair starts and ends by Num.
                            For j = 1 To DJMODE.Count - 1
                                If TypeOf DJMODE(j) Is DJ_ArrayEnd Then '群集
                                    Dim _DJ_ArrayEnd As DJ_ArrayEnd = DJMODE(j)
                                    _DJ_ArrayEnd.PosNum = j
                                    DJ_ArrayEnd.Add(_DJ_ArrayEnd)
                                End If
                            Next
                            ' Second pass registers each DJ_Array. EndPosNum takes the row of the
                            ' first DJ_ArrayEnd with the same Num, and PosNum takes the array's
                            ' own row. ArrayClass becomes its index in the list, because Count is
                            ' read just before Add.
                            For j = 1 To DJMODE.Count - 1
                                If TypeOf DJMODE(j) Is DJ_Array Then '群集
                                    Dim _DJ_Array As DJ_Array = DJMODE(j)
                                    If DJ_ArrayEnd.Count > 0 Then
                                        For e = 0 To DJ_ArrayEnd.Count - 1
                                            If DJ_ArrayEnd(e).Num = _DJ_Array.Num Then
                                                _DJ_Array.EndPosNum = DJ_ArrayEnd(e).PosNum
                                                Exit For
                                            End If
                                        Next
                                    End If
                                    _DJ_Array.PosNum = j
                                    ' X_Count and Y_Count become the highest column and row index.
                                    ' For example, a 3 by 2 grid stores 2 and 1, and the
                                    ' serpentine offsets and loop tests below compare against
                                    ' these values.
                                    _DJ_Array.X_Count -= 1
                                    _DJ_Array.Y_Count -= 1
                                    _DJ_Array.ArrayClass = DJ_Array.Count
                                    _DJ_Array.ListClass = New List(Of UInt16)
                                    DJ_Array.Add(_DJ_Array)
                                End If
                            Next
                            If DJ_Array.Count > 0 Then
                                ReDim ArrayTempX(DJ_Array.Count - 1)
                                ReDim ArrayTempY(DJ_Array.Count - 1)
                                ' ListClass of array j collects every other array k that encloses
                                ' it: k starts before j and ends after j's end, and j's end comes
                                ' after k's start. The two k loops run the same test on lower and
                                ' higher indices, so every k other than j is checked. Rows A 2..20
                                ' and B 5..10 give B the index of A, while A's list stays empty.
                                For j = 0 To DJ_Array.Count - 1
                                    If j > 0 Then
                                        For k = 0 To j - 1
                                            If DJ_Array(j).PosNum > DJ_Array(k).PosNum And DJ_Array(j).EndPosNum > DJ_Array(k).PosNum And DJ_Array(j).EndPosNum < DJ_Array(k).EndPosNum Then
                                                DJ_Array(j).ListClass.Add(k)
                                            End If
                                        Next
                                    End If
                                    If j < DJ_Array.Count - 1 Then
                                        For k = j + 1 To DJ_Array.Count - 1
                                            If DJ_Array(j).PosNum > DJ_Array(k).PosNum And DJ_Array(j).EndPosNum > DJ_Array(k).PosNum And DJ_Array(j).EndPosNum < DJ_Array(k).EndPosNum Then
                                                DJ_Array(j).ListClass.Add(k)
                                            End If
                                        Next
                                    End If
                                Next
                            End If
                        Case TypeOf DJMODE(i) Is DJ_Start
                            ' Start moves the pen without drawing, shifted by the current array
                            ' offsets.
                            Start = DJMODE(i)
                            SPos.X = Start.X + ArrayX()
                            SPos.Y = Start.Y + ArrayY()
                        Case TypeOf DJMODE(i) Is DJ_End
                            Lay_Value = False
                        Case TypeOf DJMODE(i) Is DJ_Line '直线
                            Dim ln As New LineContour
                            Dim ln2 As New LineContour
                            Line = DJMODE(i)
                            ' The line runs from the pen to the target, and each end adds jz then
                            ' multiplies by the scale. For example, SPos.X 10, jz.X 2 and scale 5
                            ' give 60 px.
                            P1.X = (SPos.X + jz.X) * SimulationImageScale
                            P1.Y = (SPos.Y + jz.Y) * SimulationImageScale
                            P2.X = (Line.X + ArrayX() + jz.X) * SimulationImageScale
                            P2.Y = (Line.Y + ArrayY() + jz.Y) * SimulationImageScale
                            ln.Start.Initialize(P1.X, P1.Y)
                            ln.End.Initialize(P2.X, P2.Y)
                            If Lay_Value = True Then
                                viewer.Image.Overlays.Default.AddLine(ln, Rgb32Value.RedColor)
                            Else
                                viewer.Image.Overlays.Default.AddLine(ln, Rgb32Value.WhiteColor)
                            End If
                            ln2.Start.Initialize(P1.X, P1.Y)
                            ln2.End.Initialize(P2.X, P2.Y)
                            ' The pen moves to the line's end in program units, without jz or
                            ' scale.
                            SPos.X = Line.X + ArrayX()
                            SPos.Y = Line.Y + ArrayY()
                        Case TypeOf DJMODE(i) Is DJ_GroupLine '多段线
                            Dim ln As New LineContour
                            Dim ln2 As New LineContour
                            Dim ln3 As New LineContour
                            GroupLine = DJMODE(i)
                            ' Extend_F draws a white lead-in beyond START. P1 is the vector from
                            ' END to START; its length grows by Extend_F, and the offset is added
                            ' to END. Taking Degree as that vector's direction, per the inline
                            ' note, START (0,0), END (10,0) and Extend_F 2 give length 12 and
                            ' offset (-12,0), so the lead-in runs from (-2,0) to START.
                            If Math.Abs(GroupLine.Extend_F) > 0 Then
                                P1.X = GroupLine.START_X - GroupLine.END_X
                                P1.Y = GroupLine.START_Y - GroupLine.END_Y
                                Len = Math.Sqrt(Math.Pow(P1.X, 2) + Math.Pow(P1.Y, 2))
                                If Len > 0 Then
                                    Degree = Angle(P1, Len) '线段与正轴之间的夹角
                                    ' Angles above π drop by 2π, so 3π/2 becomes -π/2. Cos and sin
                                    ' give the same values either way.
                                    If Degree > Math.PI Then
                                        Degree = Degree - (Math.PI * 2)
                                    End If
                                    Len = Len + GroupLine.Extend_F
                                    ' CLng(x*1000)/1000 rounds to three decimals, with halves
                                    ' going to even. For example, 12.34567 becomes 12.346.
                                    XYOffset.X = CLng(Len * Math.Cos(Degree) * 1000) / 1000
                                    XYOffset.Y = CLng(Len * Math.Sin(Degree) * 1000) / 1000
                                Else
                                    XYOffset.X = 0
                                    XYOffset.Y = 0
                                End If
                                P1.X = (GroupLine.END_X + ArrayX() + XYOffset.X + jz.X) * SimulationImageScale
                                P1.Y = (GroupLine.END_Y + ArrayY() + XYOffset.Y + jz.Y) * SimulationImageScale
                                P2.X = (GroupLine.START_X + ArrayX() + jz.X) * SimulationImageScale
                                P2.Y = (GroupLine.START_Y + ArrayY() + jz.Y) * SimulationImageScale
                                ln.Start.Initialize(P1.X, P1.Y)
                                ln.End.Initialize(P2.X, P2.Y)
                                viewer.Image.Overlays.Default.AddLine(ln, Rgb32Value.WhiteColor)
                            End If

                            ' The segment itself is red when GroupLine.Value is positive. Unlike
                            ' DJ_Line, it ignores both SPos and Lay_Value.
                            P1.X = (GroupLine.START_X + ArrayX() + jz.X) * SimulationImageScale
                            P1.Y = (GroupLine.START_Y + ArrayY() + jz.Y) * SimulationImageScale
                            P2.X = (GroupLine.END_X + ArrayX() + jz.X) * SimulationImageScale
                            P2.Y = (GroupLine.END_Y + ArrayY() + jz.Y) * SimulationImageScale
                            ln2.Start.Initialize(P1.X, P1.Y)
                            ln2.End.Initialize(P2.X, P2.Y)
                            If GroupLine.Value > 0 Then
                                viewer.Image.Overlays.Default.AddLine(ln2, Rgb32Value.RedColor)
                            Else
                                viewer.Image.Overlays.Default.AddLine(ln2, Rgb32Value.WhiteColor)
                            End If
                            ' Extend_R mirrors the lead-in on the far side. The vector now runs
                            ' from START to END, so START plus the offset lands Extend_R beyond
                            ' END, and the white tail is drawn back to END. The pen then stops at
                            ' that extended point; without Extend_R it stops at END.
                            If Math.Abs(GroupLine.Extend_R) > 0 Then
                                P1.X = GroupLine.END_X - GroupLine.START_X
                                P1.Y = GroupLine.END_Y - GroupLine.START_Y
                                Len = Math.Sqrt(Math.Pow(P1.X, 2) + Math.Pow(P1.Y, 2))
                                If Len > 0 Then
                                    Degree = Angle(P1, Len) '线段与正轴之间的夹角
                                    If Degree > Math.PI Then
                                        Degree = Degree - (Math.PI * 2)
                                    End If
                                    Len = Len + GroupLine.Extend_R
                                    XYOffset.X = CLng(Len * Math.Cos(Degree) * 1000) / 1000
                                    XYOffset.Y = CLng(Len * Math.Sin(Degree) * 1000) / 1000
                                Else
                                    XYOffset.X = 0
                                    XYOffset.Y = 0
                                End If
                                P1.X = (GroupLine.START_X + ArrayX() + XYOffset.X + jz.X) * SimulationImageScale
                                P1.Y = (GroupLine.START_Y + ArrayY() + XYOffset.Y + jz.Y) * SimulationImageScale
                                P2.X = (GroupLine.END_X + ArrayX() + jz.X) * SimulationImageScale
                                P2.Y = (GroupLine.END_Y + ArrayY() + jz.Y) * SimulationImageScale
                                ln3.Start.Initialize(P1.X, P1.Y)
                                ln3.End.Initialize(P2.X, P2.Y)
                                viewer.Image.Overlays.Default.AddLine(ln3, Rgb32Value.WhiteColor)
                                SPos.X = GroupLine.START_X + ArrayX() + XYOffset.X
                                SPos.Y = GroupLine.START_Y + ArrayY() + XYOffset.Y
                            Else
                                SPos.X = GroupLine.END_X + ArrayX()
                                SPos.Y = GroupLine.END_Y + ArrayY()
                            End If
                            ' After a group line the flag is off, so following lines and arcs stay
                            ' white until another DJ_Actuate.
                            Lay_Value = False
                        Case TypeOf DJMODE(i) Is DJ_Dot
                            Dim ov As New OvalContour
                            Dot = DJMODE(i)
                            Lay_Value = False
                            P1.X = (Dot.X + ArrayX() + jz.X) * SimulationImageScale
                            P1.Y = (Dot.Y + ArrayY() + jz.Y) * SimulationImageScale
                            ' Dots are 5-by-5 filled markers, red when Dot.Value is positive. The
                            ' flag is cleared and plays no part in the colour.
                            ov.Initialize(P1.X, P1.Y, 5, 5)
                            If Dot.Value > 0 Then
                                viewer.Image.Overlays.Default.AddOval(ov, Rgb32Value.RedColor, Overlay.DrawingMode.Fill)
                            Else
                                viewer.Image.Overlays.Default.AddOval(ov, Rgb32Value.WhiteColor, Overlay.DrawingMode.Fill)
                            End If
                            SPos.X = Dot.X + ArrayX()
                            SPos.Y = Dot.Y + ArrayY()
                        Case TypeOf DJMODE(i) Is DJ_Actuate
                            ' DJ_Actuate only changes the flag; nothing is drawn.
                            Lay_Value = CType(DJMODE(i), DJ_Actuate).Value
                        Case TypeOf DJMODE(i) Is DJ_Arc_Pass
                            Arc_Pass = DJMODE(i)
                            ' Three-point arc from the pen position through Pass to End, converted
                            ' to pixels before Image_Arc gets them with the flag for colour.
                            P1.X = (SPos.X + jz.X) * SimulationImageScale
                            P1.Y = (SPos.Y + jz.Y) * SimulationImageScale
                            P2.X = (Arc_Pass.Pass_X + ArrayX() + jz.X) * SimulationImageScale
                            P2.Y = (Arc_Pass.Pass_Y + ArrayY() + jz.Y) * SimulationImageScale
                            P3.X = (Arc_Pass.End_X + ArrayX() + jz.X) * SimulationImageScale
                            P3.Y = (Arc_Pass.End_Y + ArrayY() + jz.Y) * SimulationImageScale
                            Image_Arc(viewer, P1, P2, P3, Lay_Value)
                            SPos.X = Arc_Pass.End_X + ArrayX()
                            SPos.Y = Arc_Pass.End_Y + ArrayY()
                        Case TypeOf DJMODE(i) Is DJ_Arc_Cen
                            Arc_Cen = DJMODE(i)
                            ' Centre arc: P1 is the start, P2 the end and P3 the centre, all in
                            ' pixels. Len2 and Len3 are the start and end radii; Degree1 and
                            ' Degree2 are their angles, computed only for a non-zero radius.
                            P1.X = (SPos.X + jz.X) * SimulationImageScale
                            P1.Y = (SPos.Y + jz.Y) * SimulationImageScale
                            P2.X = (Arc_Cen.End_X + ArrayX() + jz.X) * SimulationImageScale
                            P2.Y = (Arc_Cen.End_Y + ArrayY() + jz.Y) * SimulationImageScale
                            P3.X = (Arc_Cen.Cen_X + ArrayX() + jz.X) * SimulationImageScale
                            P3.Y = (Arc_Cen.Cen_Y + ArrayY() + jz.Y) * SimulationImageScale
                            P4.X = P1.X - P3.X
                            P4.Y = P1.Y - P3.Y
                            Len2 = Math.Sqrt(Math.Pow(P4.X, 2) + Math.Pow(P4.Y, 2))
                            If Len2 > 0 Then
                                Degree1 = Angle(P4, Len2) '起点与正轴之间的夹角
                                If Degree1 > Math.PI Then
                                    Degree1 = Degree1 - (Math.PI * 2)
                                End If
                            End If
                            P4.X = P2.X - P3.X
                            P4.Y = P2.Y - P3.Y
                            Len3 = Math.Sqrt(Math.Pow(P4.X, 2) + Math.Pow(P4.Y, 2))
                            If Len3 > 0 Then
                                Degree2 = Angle(P4, Len3) '终点与正轴之间的夹角
                                If Degree2 > Math.PI Then
                                    Degree2 = Degree2 - (Math.PI * 2)
                                End If
                            End If
                            ' The arc is sampled as a spiral: the radius changes linearly between
                            ' the two end radii while the angle advances in 0.01-radian steps.
                            ' Arc_Cen.Circle adds that many full turns.
                            Dim contour As New PolylineContour
                            Select Case Arc_Cen.Dir
                                ' Dir 0 sweeps the angle upward from the start angle to the end
                                ' angle. When the end angle is not above the start, 2π is added to
                                ' keep the sweep positive.
                                Case 0
                                    Select Case True
                                        Case (Degree2 > Degree1)
                                            ' The radius is Len2 at iv = Degree1 and Len3 at the
                                            ' end of the span. Degree1 0, Degree2 π/2 and Circle 0
                                            ' give iv = 0, 0.01 ... 1.57, which is 158 points. The
                                            ' last sample can fall short of Degree2 by less than
                                            ' 0.01.
                                            For iv = Degree1 To Degree2 + (2 * Math.PI * Arc_Cen.Circle) Step 0.01
                                                P4.X = ((Len2 - ((Len2 - Len3) / (Degree2 - Degree1 + (2 * Math.PI * Arc_Cen.Circle)) * (iv - Degree1))) * Math.Cos(iv)) + P3.X
                                                P4.Y = ((Len2 - ((Len2 - Len3) / (Degree2 - Degree1 + (2 * Math.PI * Arc_Cen.Circle)) * (iv - Degree1))) * Math.Sin(iv)) + P3.Y
                                                contour.Points.Add(New PointContour(P4.X, P4.Y, PointContour.PointSymbolType.Plus))
                                            Next
                                        Case (Degree2 <= Degree1)
                                            ' Degree1 π/2 and Degree2 0 give a span of 3π/2, so
                                            ' the sweep goes the long way round, from π/2 up to
                                            ' 2π.
                                            For iv = Degree1 To Degree2 + (2 * Math.PI) + (2 * Math.PI * Arc_Cen.Circle) Step 0.01
                                                P4.X = ((Len2 - ((Len2 - Len3) / (Degree2 + (2 * Math.PI) - Degree1 + (2 * Math.PI * Arc_Cen.Circle)) * (iv - Degree1))) * Math.Cos(iv)) + P3.X
                                                P4.Y = ((Len2 - ((Len2 - Len3) / (Degree2 + (2 * Math.PI) - Degree1 + (2 * Math.PI * Arc_Cen.Circle)) * (iv - Degree1))) * Math.Sin(iv)) + P3.Y
                                                contour.Points.Add(New PointContour(P4.X, P4.Y, PointContour.PointSymbolType.Plus))
                                            Next
                                    End Select
                                    If Lay_Value = True Then
                                        viewer.Image.Overlays.Default.AddPolyline(contour, Rgb32Value.RedColor)
                                    Else
                                        viewer.Image.Overlays.Default.AddPolyline(contour, Rgb32Value.WhiteColor)
                                    End If
                                    contour.Points.Clear()
                                    contour = Nothing
                                ' Any other Dir samples upward from the end angle to the start
                                ' angle, which traces the opposite rotation between the same two
                                ' points. The formula gives radius Len3 at iv = Degree2 and Len2
                                ' at the end of the span.
                                Case Else
                                    Select Case True
                                        Case (Degree2 < Degree1)
                                            For iv = Degree2 To Degree1 + (2 * Math.PI * Arc_Cen.Circle) Step 0.01
                                                P4.X = ((Len2 + ((Len2 - Len3) / (Degree1 - Degree2 + (2 * Math.PI * Arc_Cen.Circle)) * (iv - Degree2)) - (Len2 - Len3)) * Math.Cos(iv)) + P3.X
                                                P4.Y = ((Len2 + ((Len2 - Len3) / (Degree1 - Degree2 + (2 * Math.PI * Arc_Cen.Circle)) * (iv - Degree2)) - (Len2 - Len3)) * Math.Sin(iv)) + P3.Y
                                                contour.Points.Add(New PointContour(P4.X, P4.Y, PointContour.PointSymbolType.Plus))
                                            Next
                                        Case (Degree2 >= Degree1)
                                            For iv = Degree2 To Degree1 + (2 * Math.PI) + (2 * Math.PI * Arc_Cen.Circle) Step 0.01
                                                P4.X = ((Len2 + ((Len2 - Len3) / (Degree1 + (2 * Math.PI) - Degree2 + (2 * Math.PI * Arc_Cen.Circle)) * (iv - Degree2)) - (Len2 - Len3)) * Math.Cos(iv)) + P3.X
                                                P4.Y = ((Len2 + ((Len2 - Len3) / (Degree1 + (2 * Math.PI) - Degree2 + (2 * Math.PI * Arc_Cen.Circle)) * (iv - Degree2)) - (Len2 - Len3)) * Math.Sin(iv)) + P3.Y
                                                contour.Points.Add(New PointContour(P4.X, P4.Y, PointContour.PointSymbolType.Plus))
                                            Next
                                    End Select
                                    If Lay_Value = True Then
                                        viewer.Image.Overlays.Default.AddPolyline(contour, Rgb32Value.RedColor)
                                    Else
                                        viewer.Image.Overlays.Default.AddPolyline(contour, Rgb32Value.WhiteColor)
                                    End If
                                    contour.Points.Clear()
                                    contour = Nothing
                            End Select
                            ' The pen moves to the arc's end in program units.
                            SPos.X = Arc_Cen.End_X + ArrayX()
                            SPos.Y = Arc_Cen.End_Y + ArrayY()
                        Case TypeOf DJMODE(i) Is DJ_Curve
                            Curve = DJMODE(i)
                            ' The first point of a new curve is the pen position, so the polyline
                            ' starts where the previous step ended. Later DJ_Curve steps only
                            ' append.
                            If contourP.Points.Count = 0 Then contourP.Points.Add(New PointContour((SPos.X + jz.X) * SimulationImageScale, (SPos.Y + jz.Y) * SimulationImageScale, PointContour.PointSymbolType.Plus))
                            contourP.Points.Add(New PointContour((Curve.X + ArrayX() + jz.X) * SimulationImageScale, (Curve.Y + ArrayY() + jz.Y) * SimulationImageScale, PointContour.PointSymbolType.Plus))

                            SPos.X = Curve.X + ArrayX()
                            SPos.Y = Curve.Y + ArrayY()
                        Case TypeOf DJMODE(i) Is DJ_Curve_End
                            Curve_END = DJMODE(i)
                            ' DJ_Curve_End appends the final point and draws everything collected
                            ' in the flag's colour. With no preceding DJ_Curve it still draws a
                            ' two-point polyline from the pen position.
                            If contourP.Points.Count = 0 Then contourP.Points.Add(New PointContour((SPos.X + jz.X) * SimulationImageScale, (SPos.Y + jz.Y) * SimulationImageScale, PointContour.PointSymbolType.Plus))
                            contourP.Points.Add(New PointContour((Curve_END.X + ArrayX() + jz.X) * SimulationImageScale, (Curve_END.Y + ArrayY() + jz.Y) * SimulationImageScale, PointContour.PointSymbolType.Plus))
                            If Lay_Value = True Then
                                viewer.Image.Overlays.Default.AddPolyline(contourP, Rgb32Value.RedColor)
                            Else
                                viewer.Image.Overlays.Default.AddPolyline(contourP, Rgb32Value.WhiteColor)
                            End If
                            ' The drawn points are copied into contourR before contourP is
                            ' cleared, so the next DJ_Curve begins a new polyline.
                            contourR.Points.Clear()
                            For k = 0 To contourP.Points.Count - 1
                                contourR.Points.Add(contourP.Points(k))
                            Next
                            contourP.Points.Clear()
                            SPos.X = Curve_END.X + ArrayX()
                            SPos.Y = Curve_END.Y + ArrayY()
                        Case TypeOf DJMODE(i) Is DJ_Annular
                            Dim ln As New LineContour
                            Dim ov As New OvalContour
                            Dim rect As New RotatedRectangleContour
                            Annular = DJMODE(i)
                            Lay_Value = False
                            ' Annular drawing ignores SPos and ArrayX/ArrayY and places everything
                            ' relative to (jz.X, jz.Y) scaled. It draws InnerRadius in green,
                            ' Radius in white and OuterRadius in blue, then a green marker at that
                            ' centre.
                            ov.Initialize(jz.X * SimulationImageScale, jz.Y * SimulationImageScale, Annular.InnerRadius * SimulationImageScale, Annular.InnerRadius * SimulationImageScale)
                            viewer.Image.Overlays.Default.AddOval(ov, Rgb32Value.GreenColor, Overlay.DrawingMode.Frame) '内圈
                            ov.Initialize(jz.X * SimulationImageScale, jz.Y * SimulationImageScale, Annular.Radius * SimulationImageScale, Annular.Radius * SimulationImageScale)
                            viewer.Image.Overlays.Default.AddOval(ov, Rgb32Value.WhiteColor, Overlay.DrawingMode.Frame)
                            ov.Initialize(jz.X * SimulationImageScale, jz.Y * SimulationImageScale, Annular.OuterRadius * SimulationImageScale, Annular.OuterRadius * SimulationImageScale)
                            viewer.Image.Overlays.Default.AddOval(ov, Rgb32Value.BlueColor, Overlay.DrawingMode.Frame)
                            P1.X = (jz.X * SimulationImageScale)
                            P1.Y = (jz.Y * SimulationImageScale)
                            ov.Initialize(P1.X, P1.Y, 5, 5)
                            viewer.Image.Overlays.Default.AddOval(ov, Rgb32Value.GreenColor, Overlay.DrawingMode.Fill)
                            Len2 = Annular.InnerRadius
                            If Len2 > 0 Then
                                ' 57.29577951308232 is 180/π and converts degrees to radians.
                                ' ImageAngle 90 gives π/2, so the yellow marker sits at offset (0,
                                ' InnerRadius).
                                Degree = Annular.ImageAngle / 57.29577951308232
                                XYOffset.X = CLng(Len2 * Math.Cos(Degree) * 1000) / 1000
                                XYOffset.Y = CLng(Len2 * Math.Sin(Degree) * 1000) / 1000
                            Else
                                XYOffset.X = 0
                                XYOffset.Y = 0
                            End If
                            P1.X = (XYOffset.X + jz.X) * SimulationImageScale
                            P1.Y = (XYOffset.Y + jz.Y) * SimulationImageScale
                            ov.Initialize(P1.X, P1.Y, 5, 5)
                            viewer.Image.Overlays.Default.AddOval(ov, Rgb32Value.YellowColor, Overlay.DrawingMode.Fill)
                            ' Blue marker at OuterRadius along ImageAngle. P1 keeps this point as
                            ' the start of the blue line drawn to the centre below.
                            Len2 = Annular.OuterRadius
                            If Len2 > 0 Then
                                Degree = Annular.ImageAngle / 57.29577951308232
                                XYOffset.X = CLng(Len2 * Math.Cos(Degree) * 1000) / 1000
                                XYOffset.Y = CLng(Len2 * Math.Sin(Degree) * 1000) / 1000
                            Else
                                XYOffset.X = 0
                                XYOffset.Y = 0
                            End If
                            P1.X = (XYOffset.X + jz.X) * SimulationImageScale
                            P1.Y = (XYOffset.Y + jz.Y) * SimulationImageScale
                            ov.Initialize(P1.X, P1.Y, 5, 5)
                            viewer.Image.Overlays.Default.AddOval(ov, Rgb32Value.BlueColor, Overlay.DrawingMode.Fill)

                            P2.X = jz.X * SimulationImageScale
                            P2.Y = jz.Y * SimulationImageScale
                            ln.Start.Initialize(P1.X, P1.Y)
                            ln.End.Initialize(P2.X, P2.Y)
                            viewer.Image.Overlays.Default.AddLine(ln, Rgb32Value.BlueColor)

                            ' Rotated rectangle centred halfway out along ImageAngle,
                            ' InnerRadius*2 wide and OuterRadius long, at -ImageAngle - 90
                            ' degrees.
                            Len2 = Annular.OuterRadius / 2
                            If Len2 > 0 Then
                                Degree = Annular.ImageAngle / 57.29577951308232
                                XYOffset.X = CLng(Len2 * Math.Cos(Degree) * 1000) / 1000
                                XYOffset.Y = CLng(Len2 * Math.Sin(Degree) * 1000) / 1000
                            Else
                                XYOffset.X = 0
                                XYOffset.Y = 0
                            End If
                            rect.Center.X = (XYOffset.X + jz.X) * SimulationImageScale
                            rect.Center.Y = (XYOffset.Y + jz.Y) * SimulationImageScale
                            rect.Width = Annular.InnerRadius * 2 * SimulationImageScale
                            rect.Height = Annular.OuterRadius * SimulationImageScale
                            rect.Angle = -Annular.ImageAngle - 90
                            viewer.Image.Overlays.Default.AddRotatedRectangle(rect)

                            ' Annular.Count elements are spaced 2π/Count apart, starting at
                            ' OffsetAngle; with Count 0 the loops do not run. Count 4 and
                            ' OffsetAngle 45 place them at 45, 135, 225 and 315 degrees on the
                            ' Radius circle.
                            Select Case Annular.Type
                                Case Annular_Type.点
                                    For j = 0 To Annular.Count - 1
                                        P1.X = (Annular.Radius * Math.Cos((2 * Math.PI / Annular.Count * j) + (Annular.OffsetAngle / 57.29577951308232)) + jz.X) * SimulationImageScale
                                        P1.Y = (Annular.Radius * Math.Sin((2 * Math.PI / Annular.Count * j) + (Annular.OffsetAngle / 57.29577951308232)) + jz.Y) * SimulationImageScale
                                        ov.Initialize(P1.X, P1.Y, 5, 5)
                                        If Annular.Value > 0 Then
                                            viewer.Image.Overlays.Default.AddOval(ov, Rgb32Value.RedColor, Overlay.DrawingMode.Fill)
                                        Else
                                            viewer.Image.Overlays.Default.AddOval(ov, Rgb32Value.WhiteColor, Overlay.DrawingMode.Fill)
                                        End If
                                        ' The pen ends at the last element's position, computed
                                        ' from the circle alone without jz, ArrayX or scale.
                                        If j = Annular.Count - 1 Then
                                            SPos.X = Annular.Radius * Math.Cos((2 * Math.PI / Annular.Count * j) + (Annular.OffsetAngle / 57.29577951308232))
                                            SPos.Y = Annular.Radius * Math.Sin((2 * Math.PI / Annular.Count * j) + (Annular.OffsetAngle / 57.29577951308232))
                                        End If
                                    Next
                                Case Annular_Type.圆弧
                                    ' Each arc runs from Angle degrees before the element's angle,
                                    ' through that angle, to Angle degrees after it. Image_Arc
                                    ' receives these as three points.
                                    For j = 0 To Annular.Count - 1
                                        P1.X = (Annular.Radius * Math.Cos((2 * Math.PI / Annular.Count * j) + (Annular.OffsetAngle / 57.29577951308232) - (Annular.Angle / 57.29577951308232)) + jz.X) * SimulationImageScale
                                        P1.Y = (Annular.Radius * Math.Sin((2 * Math.PI / Annular.Count * j) + (Annular.OffsetAngle / 57.29577951308232) - (Annular.Angle / 57.29577951308232)) + jz.Y) * SimulationImageScale
                                        P2.X = (Annular.Radius * Math.Cos((2 * Math.PI / Annular.Count * j) + (Annular.OffsetAngle / 57.29577951308232)) + jz.X) * SimulationImageScale
                                        P2.Y = (Annular.Radius * Math.Sin((2 * Math.PI / Annular.Count * j) + (Annular.OffsetAngle / 57.29577951308232)) + jz.Y) * SimulationImageScale
                                        P3.X = (Annular.Radius * Math.Cos((2 * Math.PI / Annular.Count * j) + (Annular.OffsetAngle / 57.29577951308232) + (Annular.Angle / 57.29577951308232)) + jz.X) * SimulationImageScale
                                        P3.Y = (Annular.Radius * Math.Sin((2 * Math.PI / Annular.Count * j) + (Annular.OffsetAngle / 57.29577951308232) + (Annular.Angle / 57.29577951308232)) + jz.Y) * SimulationImageScale
                                        Image_Arc(viewer, P1, P2, P3, Annular.Value > 0)
                                        If j = Annular.Count - 1 Then
                                            SPos.X = Annular.Radius * Math.Cos((2 * Math.PI / Annular.Count * j) + (Annular.OffsetAngle / 57.29577951308232) + (Annular.Angle / 57.29577951308232))
                                            SPos.Y = Annular.Radius * Math.Sin((2 * Math.PI / Annular.Count * j) + (Annular.OffsetAngle / 57.29577951308232) + (Annular.Angle / 57.29577951308232))
                                        End If
                                    Next
                                Case Annular_Type.直线
                                    ' Straight variant: a chord between the same two end angles,
                                    ' with no middle point.
                                    For j = 0 To Annular.Count - 1
                                        P1.X = (Annular.Radius * Math.Cos((2 * Math.PI / Annular.Count * j) + (Annular.OffsetAngle / 57.29577951308232) - (Annular.Angle / 57.29577951308232)) + jz.X) * SimulationImageScale
                                        P1.Y = (Annular.Radius * Math.Sin((2 * Math.PI / Annular.Count * j) + (Annular.OffsetAngle / 57.29577951308232) - (Annular.Angle / 57.29577951308232)) + jz.Y) * SimulationImageScale
                                        P2.X = (Annular.Radius * Math.Cos((2 * Math.PI / Annular.Count * j) + (Annular.OffsetAngle / 57.29577951308232) + (Annular.Angle / 57.29577951308232)) + jz.X) * SimulationImageScale
                                        P2.Y = (Annular.Radius * Math.Sin((2 * Math.PI / Annular.Count * j) + (Annular.OffsetAngle / 57.29577951308232) + (Annular.Angle / 57.29577951308232)) + jz.Y) * SimulationImageScale
                                        ln.Start.Initialize(P1.X, P1.Y)
                                        ln.End.Initialize(P2.X, P2.Y)
                                        If Annular.Value > 0 Then
                                            viewer.Image.Overlays.Default.AddLine(ln, Rgb32Value.RedColor)
                                        Else
                                            viewer.Image.Overlays.Default.AddLine(ln, Rgb32Value.WhiteColor)
                                        End If
                                        If j = Annular.Count - 1 Then
                                            SPos.X = Annular.Radius * Math.Cos((2 * Math.PI / Annular.Count * j) + (Annular.OffsetAngle / 57.29577951308232) + (Annular.Angle / 57.29577951308232))
                                            SPos.Y = Annular.Radius * Math.Sin((2 * Math.PI / Annular.Count * j) + (Annular.OffsetAngle / 57.29577951308232) + (Annular.Angle / 57.29577951308232))
                                        End If
                                    Next
                            End Select
                        Case TypeOf DJMODE(i) Is DJ_Vision1
                            ' Vision, AOI and altimetry steps only mark their position with a
                            ' white plus. They neither move the pen nor touch the flag.
                            Dim pl As New PointContour
                            Vision1 = DJMODE(i)
                            pl.X = (Vision1.X + ArrayX() + jz.X) * SimulationImageScale
                            pl.Y = (Vision1.Y + ArrayY() + jz.Y) * SimulationImageScale
                            viewer.Image.Overlays.Default.AddPoint(pl, Rgb32Value.WhiteColor, PointContour.PointSymbolType.Plus)
                        Case TypeOf DJMODE(i) Is DJ_Vision2
                            Dim pl As New PointContour
                            Vision2 = DJMODE(i)
                            pl.X = (Vision2.X + ArrayX() + jz.X) * SimulationImageScale
                            pl.Y = (Vision2.Y + ArrayY() + jz.Y) * SimulationImageScale
                            viewer.Image.Overlays.Default.AddPoint(pl, Rgb32Value.WhiteColor, PointContour.PointSymbolType.Plus)
                        Case TypeOf DJMODE(i) Is DJ_AOI
                            Dim pl As New PointContour
                            AOI = DJMODE(i)
                            pl.X = (AOI.X + ArrayX() + jz.X) * SimulationImageScale
                            pl.Y = (AOI.Y + ArrayY() + jz.Y) * SimulationImageScale
                            viewer.Image.Overlays.Default.AddPoint(pl, Rgb32Value.WhiteColor, PointContour.PointSymbolType.Plus)
                        Case TypeOf DJMODE(i) Is DJ_Altimetry
                            Dim pl As New PointContour
                            Altimetry = DJMODE(i)
                            pl.X = (Altimetry.X + ArrayX() + jz.X) * SimulationImageScale
                            pl.Y = (Altimetry.Y + ArrayY() + jz.Y) * SimulationImageScale
                            viewer.Image.Overlays.Default.AddPoint(pl, Rgb32Value.WhiteColor, PointContour.PointSymbolType.Plus)
                        Case TypeOf DJMODE(i) Is DJ_Array '数组
                            ' Reached again on every loop pass. The entry with the same Num
                            ' supplies ArrayClass, which indexes the DJ_Array list for the current
                            ' column (Array_List) and row (Array_Line).
                            Dim ArrayPoint As DJ_Array = DJMODE(i)
                            For m = 0 To DJ_Array.Count - 1
                                If DJ_Array(m).Num = ArrayPoint.Num Then
                                    ArrayClassNum = DJ_Array(m).ArrayClass
                                    Exit For
                                End If
                            Next
                            Select Case ArrayPoint.Mode
                                ' Mode 0 runs rows as a serpentine: even rows go forward and odd
                                ' rows go backward. With X_Offset 10 and X_Count 2 (3 columns),
                                ' row 1 yields X 20, 10, 0 for columns 0, 1, 2, and Y is Y_Offset
                                ' times the row.
                                Case 0 'X轴优先
                                    If DJ_Array(ArrayClassNum).Array_Line Mod 2 = 0 Then
                                        ArrayTempX(ArrayPoint.Num) = DJ_Array(ArrayClassNum).X_Offset * DJ_Array(ArrayClassNum).Array_List
                                    Else
                                        ArrayTempX(ArrayPoint.Num) = DJ_Array(ArrayClassNum).X_Offset * (DJ_Array(ArrayClassNum).X_Count - DJ_Array(ArrayClassNum).Array_List)
                                    End If
                                    ArrayTempY(ArrayPoint.Num) = DJ_Array(ArrayClassNum).Y_Offset * DJ_Array(ArrayClassNum).Array_Line
                                ' Mode 1 is the same serpentine with the axes swapped: X follows
                                ' the column, and Y reverses on odd columns.
                                Case 1 'Y轴优先
                                    ArrayTempX(ArrayPoint.Num) = DJ_Array(ArrayClassNum).X_Offset * DJ_Array(ArrayClassNum).Array_List
                                    If DJ_Array(ArrayClassNum).Array_List Mod 2 = 0 Then
                                        ArrayTempY(ArrayPoint.Num) = DJ_Array(ArrayClassNum).Y_Offset * DJ_Array(ArrayClassNum).Array_Line
                                    Else
                                        ArrayTempY(ArrayPoint.Num) = DJ_Array(ArrayClassNum).Y_Offset * (DJ_Array(ArrayClassNum).Y_Count - DJ_Array(ArrayClassNum).Array_Line)
                                    End If
                            End Select
                        Case TypeOf DJMODE(i) Is DJ_ArrayEnd
                            Dim ArrayEndPoint As DJ_ArrayEnd = DJMODE(i)
                            ' Finds the array with the same Num and advances its counters. Setting
                            ' i to PosNum - 1 makes the loop's Next land on the DJ_Array row,
                            ' which repeats the block with new offsets.
                            For j = 0 To DJ_Array.Count - 1
                                If DJ_Array(j).Num = ArrayEndPoint.Num Then
                                    Dim ArrayPoint As DJ_Array = DJ_Array(j)
                                    Select Case ArrayPoint.Mode
                                        Case 0 'X轴优先
                                            ' Mode 0 advances the column first, then the row, so a
                                            ' 3 by 2 grid (X_Count 2, Y_Count 1) runs the block 6
                                            ' times. After the last cell both counters return to
                                            ' 0, this Num's offsets go back to 0, and the walk
                                            ' continues past the DJ_ArrayEnd.
                                            If ArrayPoint.Array_List < ArrayPoint.X_Count Then
                                                ArrayPoint.Array_List += 1
                                                i = ArrayPoint.PosNum - 1
                                            Else
                                                ArrayPoint.Array_List = 0
                                                If ArrayPoint.Array_Line < ArrayPoint.Y_Count Then
                                                    ArrayPoint.Array_Line += 1
                                                    i = ArrayPoint.PosNum - 1
                                                Else
                                                    ArrayPoint.Array_Line = 0
                                                    ArrayTempX(ArrayPoint.Num) = 0
                                                    ArrayTempY(ArrayPoint.Num) = 0
                                                End If
                                            End If
                                            ' Storing the updated entry back into slot j keeps the
                                            ' counters for the next visit to this DJ_ArrayEnd.
                                            DJ_Array(j) = ArrayPoint
                                            Exit For
                                        Case 1 'Y轴优先
                                            ' Mode 1 advances the row first, then the column, and
                                            ' resets everything the same way after the last cell.
                                            If ArrayPoint.Array_Line < ArrayPoint.Y_Count Then '行
                                                ArrayPoint.Array_Line += 1
                                                i = ArrayPoint.PosNum - 1
                                            Else
                                                ArrayPoint.Array_Line = 0
                                                If ArrayPoint.Array_List < ArrayPoint.X_Count Then
                                                    ArrayPoint.Array_List += 1
                                                    i = ArrayPoint.PosNum - 1
                                                Else
                                                    ArrayPoint.Array_List = 0
                                                    ArrayTempX(ArrayPoint.Num) = 0
                                                    ArrayTempY(ArrayPoint.Num) = 0
                                                End If
                                            End If
                                            DJ_Array(j) = ArrayPoint
                                            Exit For
                                    End Select
                                End If
                            Next
                    End Select
                Next
            Else
                ' When the check fails, no program step is drawn; only the background stays.
                Status.Text = ErrStr
            End If
        Catch ex As Exception
            ' Any exception stops the walk and is shown in full in a message box. Overlays already
            ' added stay visible.
            MsgBox(ex.ToString())
        Finally
            ' The loop lists are emptied even after an error, so a later call starts with empty
            ' lists.
            DJ_Array.Clear()
            DJ_ArrayEnd.Clear()
        End Try
    End Sub

End Class
