' Classifies recipe step text into step kinds, rotates an XY position by quarter turns, and loads
' or creates the dot table file for this instance. DJ_GetType and Pos are shared and pure. ReadXml
' works on instance state: it takes ReadLock, uses UseNum, iDMC and the UpDate flag, and fills
' DJ_dbDataSet.DotTable from a file under AppDataPath\DJ\<product text>\.
Imports PLCAP.Module1

Partial Public Class Dispensing

    ''' <summary>
    ''' Maps a recipe step text to its step kind. Only the keyword (the field before AxisCMDSplit) is matched,
    ''' exactly as written; unknown text gives 无.
    ''' </summary>
    Public Shared Function DJ_GetType(ByVal Str As String) As DJ_Type

        ' While the PLC is not running, every text is reported as 无 without being parsed.
        If PLC.PLCRun = False Then Return DJ_Type.无
        Dim DJ_Array As String() = Split(Str, AxisCMDSplit)

        If DJ_Array.Length > 0 Then
            Select Case DJ_Array(0)
                Case DJ_Init.Par : Return DJ_Type.初始化
                Case DJ_Move.Par : Return DJ_Type.移动
                Case DJ_Start.Par : Return DJ_Type.起始点
                Case DJ_End.Par : Return DJ_Type.结束点
                Case DJ_Line.Par : Return DJ_Type.直线
                Case DJ_GroupLine.Par : Return DJ_Type.组合直线
                Case DJ_Dot.Par : Return DJ_Type.点涂
                Case DJ_Delay.Par : Return DJ_Type.延时
                Case DJ_Actuate.Par : Return DJ_Type.驱动
                Case DJ_Out.Par : Return DJ_Type.输出
                Case DJ_In.Par : Return DJ_Type.输入等待
                Case DJ_AxisWait.Par : Return DJ_Type.轴状态等待
                Case DJ_Arc_Pass.Par : Return DJ_Type.圆弧_三点
                Case DJ_Arc_Cen.Par : Return DJ_Type.圆弧_圆心
                Case DJ_Curve.Par : Return DJ_Type.曲线点
                Case DJ_Curve_End.Par : Return DJ_Type.曲线结束点
                Case DJ_Annular.Par : Return DJ_Type.环形
                Case DJ_AxisRun.Par : Return DJ_Type.轴运行
                Case DJ_AxisStop.Par : Return DJ_Type.轴停止
                Case DJ_Vision1.Par : Return DJ_Type.检测1
                Case DJ_Vision2.Par : Return DJ_Type.检测2
                Case DJ_AOI.Par : Return DJ_Type.视觉检测
                Case DJ_Rotate.Par : Return DJ_Type.旋转
                Case DJ_Altimetry.Par : Return DJ_Type.测高
                ' The name is qualified with Dispensing because the local array DJ_Array declared
                ' above hides the shared member of the same name inside this function.
                Case Dispensing.DJ_Array.Par : Return DJ_Type.阵列
                Case DJ_ArrayEnd.Par : Return DJ_Type.阵列结束
                Case DJ_Action.Par : Return DJ_Type.动作
                Case DJ_OriginPosOffset.Par : Return DJ_Type.偏置基准
                Case Else : Return DJ_Type.无
            End Select
        End If
        Return DJ_Type.无
    End Function
    ''' <summary>
    ''' Rotates a point about the origin, positive angles counter-clockwise; for example (3,4) at
    ''' P90 gives (-4,3), and at P270 or N90 gives (4,-3). The point is first sorted into a
    ''' quadrant, a half axis or the origin, and that class picks the formula.
    ''' </summary>
    Private Shared Function Pos(ByVal Init_Pos As BaseStructure.XYPosition, ByVal Angle As Rotate_Type) As BaseStructure.XYPosition
        Dim XYP As New BaseStructure.XYPosition
        Dim TMP As Arc_Mode
        ' Exactly one of these nine tests holds for any ordinary X and Y, so TMP always gets a
        ' class here.
        If Init_Pos.X > 0# And Init_Pos.Y > 0# Then TMP = Arc_Mode.象限1
        If Init_Pos.X < 0# And Init_Pos.Y > 0# Then TMP = Arc_Mode.象限2
        If Init_Pos.X < 0# And Init_Pos.Y < 0# Then TMP = Arc_Mode.象限3
        If Init_Pos.X > 0# And Init_Pos.Y < 0# Then TMP = Arc_Mode.象限4
        If Init_Pos.X > 0# And Init_Pos.Y = 0# Then TMP = Arc_Mode.X正轴
        If Init_Pos.X < 0# And Init_Pos.Y = 0# Then TMP = Arc_Mode.X负轴
        If Init_Pos.X = 0# And Init_Pos.Y > 0# Then TMP = Arc_Mode.Y正轴
        If Init_Pos.X = 0# And Init_Pos.Y < 0# Then TMP = Arc_Mode.Y负轴
        If Init_Pos.X = 0# And Init_Pos.Y = 0# Then TMP = Arc_Mode.圆心

        Select Case Angle
            Case Rotate_Type._0
                Return Init_Pos
            ' Axis cases are written separately but give the same turn as the quadrant case, e.g.
            ' (5,0) gives (0,5) and (0,5) gives (-5,0).
            Case Rotate_Type.P90, Rotate_Type.N270
                Select Case TMP
                    Case Arc_Mode.圆心
                        Return Init_Pos
                    Case Arc_Mode.X正轴, Arc_Mode.X负轴
                        XYP.X = Init_Pos.Y
                        XYP.Y = Init_Pos.X
                        Return XYP
                    Case Arc_Mode.Y正轴, Arc_Mode.Y负轴
                        XYP.X = -Init_Pos.Y
                        XYP.Y = Init_Pos.X
                        Return XYP
                    Case Arc_Mode.象限1, Arc_Mode.象限2, Arc_Mode.象限3, Arc_Mode.象限4
                        XYP.X = -Init_Pos.Y
                        XYP.Y = Init_Pos.X
                        Return XYP
                End Select
            Case Rotate_Type.P180, Rotate_Type.N180
                Select Case TMP
                    Case Arc_Mode.圆心
                        Return Init_Pos
                    Case Arc_Mode.X正轴, Arc_Mode.X负轴
                        XYP.X = -Init_Pos.X
                        XYP.Y = Init_Pos.Y
                        Return XYP
                    Case Arc_Mode.Y正轴, Arc_Mode.Y负轴
                        XYP.X = Init_Pos.X
                        XYP.Y = -Init_Pos.Y
                        Return XYP
                    Case Arc_Mode.象限1, Arc_Mode.象限2, Arc_Mode.象限3, Arc_Mode.象限4
                        XYP.X = -Init_Pos.X
                        XYP.Y = -Init_Pos.Y
                        Return XYP
                End Select
            ' (5,0) gives (0,-5) and (0,5) gives (5,0), each a quarter turn clockwise.
            Case Rotate_Type.P270, Rotate_Type.N90
                Select Case TMP
                    Case Arc_Mode.圆心
                        Return Init_Pos
                    Case Arc_Mode.X正轴, Arc_Mode.X负轴
                        XYP.X = Init_Pos.Y
                        XYP.Y = -Init_Pos.X
                        Return XYP
                    Case Arc_Mode.Y正轴, Arc_Mode.Y负轴
                        XYP.X = Init_Pos.Y
                        XYP.Y = Init_Pos.X
                        Return XYP
                    Case Arc_Mode.象限1, Arc_Mode.象限2, Arc_Mode.象限3, Arc_Mode.象限4
                        XYP.X = Init_Pos.Y
                        XYP.Y = -Init_Pos.X
                        Return XYP
                End Select
        End Select
        ' Reached only when Angle matches none of the cases above; the result is then a fresh
        ' XYPosition with its default field values.
        Return XYP
    End Function
    ''' <summary>
    ''' Loads DotTable from &lt;iDMC&gt;_&lt;UseNum&gt;.DJ when UpDate or ForceUpdate is set. The
    ''' body runs under ReadLock, so calls from other threads do not interleave file moves and table
    ''' reloads.
    ''' </summary>
    Public Sub ReadXml(Optional ByVal ForceUpdate As Boolean = False)
        Try
            SyncLock ReadLock
                ' For slot 0, a file named <iDMC>.DJ without a slot suffix is renamed to
                ' <iDMC>_0.DJ, so later reads only look for the suffixed name.
                If UseNum = 0 Then
                    If IO.File.Exists(PLC.AppDataPath & "\" & "DJ\" & PLC.DT(PLC.Product1.Addr).S & "\" & iDMC & ".DJ") = True Then
                        ' File.Move throws when the destination already exists, so any older
                        ' slot-0 file is deleted first and the unsuffixed file replaces it.
                        If IO.File.Exists(PLC.AppDataPath & "\" & "DJ\" & PLC.DT(PLC.Product1.Addr).S & "\" & iDMC & "_" & UseNum & ".DJ") = True Then
                            IO.File.Delete(PLC.AppDataPath & "\" & "DJ\" & PLC.DT(PLC.Product1.Addr).S & "\" & iDMC & "_" & UseNum & ".DJ")
                        End If
                        IO.File.Move(PLC.AppDataPath & "\" & "DJ\" & PLC.DT(PLC.Product1.Addr).S & "\" & iDMC & ".DJ", PLC.AppDataPath & "\" & "DJ\" & PLC.DT(PLC.Product1.Addr).S & "\" & iDMC & "_" & UseNum & ".DJ")
                    End If
                End If
                If UpDate = True Or ForceUpdate = True Then
                    If IO.File.Exists(PLC.AppDataPath & "\" & "DJ\" & PLC.DT(PLC.Product1.Addr).S & "\" & iDMC & "_" & UseNum & ".DJ") = True Then
                        DJ_dbDataSet.DotTable.Clear()
                        DJ_dbDataSet.DotTable.ReadXml(PLC.AppDataPath & "\" & "DJ\" & PLC.DT(PLC.Product1.Addr).S & "\" & iDMC & "_" & UseNum & ".DJ")
                    Else
                        ' With no file for this slot, the table is cleared and written out, which
                        ' creates an empty file so later loads find one.
                        DJ_dbDataSet.DotTable.Clear()
                        DJ_dbDataSet.DotTable.WriteXml(PLC.AppDataPath & "\" & "DJ\" & PLC.DT(PLC.Product1.Addr).S & "\" & iDMC & "_" & UseNum & ".DJ")
                    End If
                    ' Cleared only after a successful load or write, so an exception above leaves
                    ' UpDate set and the next call tries again.
                    UpDate = False
                End If
            End SyncLock
        Catch ex As Exception
            ' Any file or XML error is shown to the user and not rethrown, so callers cannot tell
            ' whether the table was loaded.
            MsgBox(ex.ToString)
        End Try
    End Sub
End Class
