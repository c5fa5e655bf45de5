Imports System.Math

''' <summary>
''' The step types DJ_GetStr/DJ_SetStr dispatch that had no declaration, the keyword (Par) of
''' every step, and the text constants the step parsers use. A step's text is its Par followed by
''' "Key:Value" fields, separated by AxisCMDSplit.
''' </summary>
Partial Public Class Dispensing
    ''' <summary>
    ''' Fields of a step text are joined and split on a tab, so no field value may itself contain a
    ''' tab.
    ''' </summary>
    Public Const AxisCMDSplit As String = vbTab
    Public Const Comma As String = AxisCMDSplit
    Public Const DJ_ComandStr As String = "DJ_Move"
    Public Const DJ_Start_Str As String = "DJ_Start"
    Public Const DJE_Cen_X As String = "Cen_X="
    Public Const DJE_Cen_Y As String = "Cen_Y="
    Public Const DJE_Dir As String = "Dir="
    Public Const DJE_End_X As String = "End_X="
    Public Const DJE_End_Y As String = "End_Y="
    Public Const DJE_End_Z As String = "End_Z="
    Public Const DJE_Speed As String = "Speed="
    Public Const DJE_EndVel As String = "EndVel="
    Public Const DJE_EndDelay As String = "EndDelay="
    Public Const DJE_Circle As String = "Circle="

    ''' <summary>Hidden-string lookup left by the obfuscator: decodes nothing.</summary>
    Private Shared Function strLangChi(Id As Integer) As String
        Return ""
    End Function

    Private NotInheritable Class LanguageSet
        Public Const ChangeSpeed As String = "速度(%):"
        Public Const ChangeLocalVel As String = "末速(%):"
        Public Const Delay As String = "延时(ms):"
        Public Const Speed As String = "Speed(%):"
        Public Const Delay3 As String = "Delay(ms):"
    End Class

    ''' <summary>Splits a step text and checks its keyword; Nothing when the keyword differs.</summary>
    Private Shared Function Fields(Str As String, Par As String) As String()
        ' Every ToObj goes through here. While PLC.PLCRun is False, each ToObj returns False and
        ' leaves the step unchanged, whatever the text is; a Nothing text also gives Nothing.
        If PLC.PLCRun = False OrElse Str Is Nothing Then Return Nothing
        Dim S() As String = Split(Str, AxisCMDSplit)
        ' The keyword must match the first field exactly, case included, so each ToObj rejects the
        ' text of any other step type.
        If S.Length = 0 OrElse S(0) <> Par Then Return Nothing
        Return S
    End Function

    ''' <summary>The value of field Key ("Key:Value") in S, or DefaultValue when it is absent.</summary>
    Private Shared Function Field(S() As String, Key As String, DefaultValue As Double) As Double
        ' The loop starts at 1 to skip the keyword. The colon appended to Key keeps "X" from
        ' matching "X_Count:" or "X_Offset:". If a key appears twice, the first one wins. A value
        ' that is not a number makes CDbl throw, so the calling ToObj fails with an exception
        ' rather than returning False.
        For i = 1 To S.Length - 1
            If S(i).StartsWith(Key & ":") Then Return CDbl(S(i).Substring(Key.Length + 1))
        Next
        Return DefaultValue
    End Function

    ''' <summary>
    ''' The program point X, Y with the array offset and the rotation (returned in Dot), then the
    ''' camera correction, as DJ_Move and DJ_Line compute it.
    ''' </summary>
    Private Function CorrectPos(X As Double, Y As Double, ByRef Dot As XYPosition) As XYPosition
        ' Array offsets are added only when at least one DJ_Array is defined. Dot receives the
        ' rotated point before camera correction, which steps store in Dis.Dot so CurrentPos can
        ' redo the correction later. The return value is the corrected machine target.
        Dim P As XYPosition
        P.X = X : P.Y = Y
        If DJArray.Count > 0 Then
            P.X += ArrayX()
            P.Y += ArrayY()
        End If
        Dot = Pos(P, DJRotate.Angle)
        Return CameraPos(Dot)
    End Function

    ''' <summary>The camera correction of a rotated program point (one mark: shift; two marks: turn about mark 1).</summary>
    Private Function CameraPos(Dot As XYPosition) As XYPosition
        Dim P As XYPosition, B As XYPosition
        ' With only one mark found, the point is just shifted by that mark's correction (X1_p/Y1_p
        ' or X2_p/Y2_p); with neither, Dot comes back unchanged.
        Select Case True
            Case CCD_Pos.Complete1 And Not CCD_Pos.Complete2
                P.X = Dot.X + CCD_Pos.X1_p
                P.Y = Dot.Y + CCD_Pos.Y1_p
            Case CCD_Pos.Complete2 And Not CCD_Pos.Complete1
                P.X = Dot.X + CCD_Pos.X2_p
                P.Y = Dot.Y + CCD_Pos.Y2_p
            Case CCD_Pos.Complete1 And CCD_Pos.Complete2
                ' With two marks, B is the point relative to mark 1 and L is its distance. The
                ' result is mark 1 plus its correction, plus a vector of the same length L turned
                ' by CCD_Pos.C (radians, since it is added to A inside Cos/Sin). A point lying on
                ' mark 1 (L = 0) skips Angle and lands on the corrected mark itself.
                B.X = Dot.X - CCD_Pos.X1
                B.Y = Dot.Y - CCD_Pos.Y1
                Dim L As Double = Sqrt(B.X ^ 2 + B.Y ^ 2)
                P.X = CCD_Pos.X1 + CCD_Pos.X1_p
                P.Y = CCD_Pos.Y1 + CCD_Pos.Y1_p
                If L > 0 Then
                    Dim A As Double = Angle(B, L)
                    ' Brings A down by one turn when it is above π, e.g. 3π/2 becomes −π/2.
                    If A > PI Then A -= 2 * PI
                    P.X += L * Cos(A + CCD_Pos.C)
                    P.Y += L * Sin(A + CCD_Pos.C)
                End If
            Case Else
                P = Dot
        End Select
        Return P
    End Function

    ''' <summary>Where the head stands after the previous step, rebuilt from Dot and Tag, at WaitPos_Z.</summary>
    Private Function CurrentPos() As XYZPosition
        ' Dot holds the rotated program point of the last step, not a machine position. The camera
        ' correction and the offset of the tool that worked there (valve for 点胶, height sensor for
        ' 测高, none for AOI) are applied again here. For 初始 the live axis positions minus
        ' OriginPos1 are used instead. Z is always WaitPos_Z, so MoveTo's first segment to this
        ' point is a straight lift.
        Dim P As XYZPosition
        Dim C As XYPosition = CameraPos(New XYPosition(Dot.X, Dot.Y))
        Select Case Tag
            Case DJ_Tag.初始
                P.X = AxisX(0).Position(False) - OriginPos1.X
                P.Y = AxisY(0).Position(False) - OriginPos1.Y
            Case DJ_Tag.点胶
                P.X = C.X + Valve_offset.X
                P.Y = C.Y + Valve_offset.Y
            Case DJ_Tag.测高
                P.X = C.X + Altimetry_offset.X
                P.Y = C.Y + Altimetry_offset.Y
            Case DJ_Tag.AOI
                P.X = C.X
                P.Y = C.Y
            ' Other tags, such as 检测 set by DJ_Vision1, take Dot unchanged, matching DJ_Vision1,
            ' which moves to its uncorrected point.
            Case Else
                P.X = Dot.X
                P.Y = Dot.Y
        End Select
        P.Z = WaitPos_Z
        Return P
    End Function

    ''' <summary>Z travel speed of the table (the X axis speed when there is no Z axis).</summary>
    Private Function TravelVel() As Double
        ' Only axis 0 of each list is read. This speed serves both the lift and lower segments of
        ' MoveTo and the whole move of DJ_Altimetry.
        If AxisZ.Count > 0 Then Return AxisZ(0).DotMaxVel(0) Else Return AxisX(0).DotMaxVel(0)
    End Function

    ''' <summary>
    ''' Lifts to WaitPos_Z, travels to P at Speed and lowers to Z, then waits Delay and runs the
    ''' queue to its end, as the vision steps do.
    ''' </summary>
    Private Sub MoveTo(P As XYPosition, Z As Double, Speed As Double, Delay As UShort, i As Integer)
        ' The move is queued as three straight segments: lift at the current XY, travel at
        ' WaitPos_Z to P at Speed, then lower to Z at TravelVel; the dwell follows. Nothing moves
        ' until XT_Run, and WaitFinish blocks until the queue is done, so callers find the head at
        ' P, Z on return.
        Curve_Param(False)
        XT_Conti_Lines(CurrentPos(), TravelVel(), 0, i)
        ' EndDot is shared state: the steps copy EndDot.Z into Dot.Z after MoveTo, and DJ_Annular
        ' passes EndDot as the start point of its circle.
        EndDot.X = P.X
        EndDot.Y = P.Y
        EndDot.Z = WaitPos_Z
        XT_Conti_Lines(EndDot, Speed, 0, i)
        EndDot.Z = Z
        XT_Conti_Lines(EndDot, TravelVel(), 0, i)
        XT_BufDelay(Delay, i, -1)
        XT_Run()
        WaitFinish()
    End Sub

    ''' <summary>Waits until the controller has run every queued segment of this table.</summary>
    Private Sub WaitFinish()
        ' Polls every 1 ms. The loop also ends as soon as MyBusy turns False, so a stop releases a
        ' waiting step even if the controller never reports that it has finished.
        While MyBusy AndAlso XT_MotionControlerExtend_Client_Lib.XT_Controler.Check_Finish(iDMC) <> 1
            Threading.Thread.Sleep(1)
        End While
    End Sub

    ''' <summary>Calls every work entry of List with (iDMC, Num, Data, CCD_Num); False when one failed.</summary>
    Private Function RunWork(List As List(Of Work_Class), Num As Integer, Data As Integer) As Boolean
        ' Each entry's Flag is set to 执行 before its call. A work that leaves the flag unchanged
        ' counts as 成功, and one that sets 失败 stops the loop, so later entries are not called. An
        ' entry with no Work delegate counts as success, and an empty list returns True.
        For Each W In List
            W.Flag = State.执行
            If W.Work IsNot Nothing Then W.Work.Invoke(iDMC, Num, Data, CCD_Num)
            If W.Flag = State.失败 Then Return False
            If W.Flag = State.执行 Then W.Flag = State.成功
        Next
        Return True
    End Function

#Region "Keywords of the existing steps"
    Partial Public Structure DJ_Init
        Public Const Par As String = "Dispensing_ForInit"
    End Structure
    Partial Public Structure DJ_Move
        Public Const Par As String = DJ_ComandStr
    End Structure
    Partial Public Structure DJ_Start
        Public Const Par As String = DJ_Start_Str
    End Structure
    Partial Public Structure DJ_End
        Public Const Par As String = "点胶停止"
    End Structure
    Partial Public Structure DJ_Line
        Public Const Par As String = "Dispense Point"
    End Structure
    Partial Public Structure DJ_GroupLine
        Public Const Par As String = "Dispense GroupLine"
    End Structure
    Partial Public Structure DJ_Dot
        Public Const Par As String = "DotObj"
    End Structure
    Partial Public Structure DJ_Delay
        Public Const Par As String = "DJ_Delay"
    End Structure
    Partial Public Structure DJ_Actuate
        Public Const Par As String = "DJ_Actuate"
    End Structure
    Partial Public Structure DJ_Out
        Public Const Par As String = "DJ_OutPut"
        Public Const Par2 As String = "DJ_Out"
    End Structure
    Partial Public Structure DJ_In
        Public Const Par As String = "DJ_Input"
        Public Const Par2 As String = "DJ_In"
    End Structure
    Partial Public Structure DJ_AxisWait
        Public Const Par As String = "等待轴到位"
    End Structure
    Partial Public Structure DJ_Arc_Pass
        Public Const Par As String = "圆弧"
    End Structure
    Partial Public Structure DJ_Arc_Cen
        ''' <summary>
        ''' This is Shared ReadOnly rather than Const because CStr of an enum member is not a
        ''' constant expression. CStr gives the enum's numeric value as text, so this keyword is a
        ''' number, not a name.
        ''' </summary>
        Public Shared ReadOnly Par As String = CStr(DJ_Tag.DJ_Arc_Cen)
    End Structure
    Partial Public Structure DJ_AxisRun
        Public Const Par As String = "扩展轴命令"
    End Structure
    Partial Public Structure DJ_Vision2
        Public Const Par As String = "DJ_Vision2"
    End Structure

    Partial Public Structure DJ_Annular
        Public Const Par As String = "DJ_Annular"
        Public Function ToObj(ByVal Str As String) As Boolean
            ' Missing fields take the defaults given here, e.g. Speed 300, Count 4, Delay and Time
            ' 50. Type is read as the enum's integer, with 点 as the default.
            Dim S = Fields(Str, Par)
            If S Is Nothing Then Return False
            ImageAngle = Field(S, "ImageAngle", 0)
            InnerRadius = Field(S, "InnerRadius", 0)
            OuterRadius = Field(S, "OuterRadius", 0)
            Speed = Field(S, "Speed", 300)
            Value = Field(S, "Value", 1)
            Type = CInt(Field(S, "Type", Annular_Type.点))
            Count = Field(S, "Count", 4)
            Radius = Field(S, "Radius", 0)
            OffsetAngle = Field(S, "OffsetAngle", 0)
            Angle = Field(S, "Angle", 0)
            Delay = Field(S, "Delay", 50)
            Time = Field(S, "Time", 50)
            Return True
        End Function
        Public Overrides Function ToString() As String
            Return Join({Par, "ImageAngle:" & Format(ImageAngle, 4), "InnerRadius:" & Format(InnerRadius, 4), "OuterRadius:" & Format(OuterRadius, 4),
                         "Speed:" & Format(Speed, 3), "Value:" & Format(Value, 2), "Type:" & CInt(Type), "Count:" & Count, "Radius:" & Format(Radius, 4),
                         "OffsetAngle:" & Format(OffsetAngle, 4), "Angle:" & Format(Angle, 4), "Delay:" & Delay, "Time:" & Time}, AxisCMDSplit)
        End Function
        ''' <summary>
        ''' Dispenses Count dots (Type 点) or one full circle (other types) of Radius about the
        ''' program origin, starting at Angle + OffsetAngle (degrees); each dot dwells Time ms.
        ''' </summary>
        Friend Sub Run(i As Integer, ByRef Dis As Dispensing)
            Dim Cen As XYPosition
            ' Cen is the program origin after array offset and rotation. The corrected return
            ' value is not used, because each point Q is built around Cen first and corrected
            ' afterwards.
            Dis.CorrectPos(0, 0, Cen)
            ' Only the 点 type uses Count, clamped to at least 1; other types make a single pass.
            ' Dot k sits at Angle + OffsetAngle + 360·k/N degrees, so Count 4, Angle 0 and
            ' OffsetAngle 45 give 45°, 135°, 225° and 315°.
            Dim N As Integer = If(Type = Annular_Type.点, Math.Max(1, CInt(Count)), 1)
            For k = 0 To N - 1
                Dim A As Double = (Angle + OffsetAngle + 360.0 * k / N) * PI / 180
                Dim Q As New XYPosition(Cen.X + Radius * Cos(A), Cen.Y + Radius * Sin(A))
                ' Q stays in the rotated program frame. Only P, its camera-corrected copy plus the
                ' valve offset, is sent to the motors.
                Dim P As XYPosition = Dis.CameraPos(Q)
                P.X += Dis.Valve_offset.X
                P.Y += Dis.Valve_offset.Y
                ' MoveTo runs its queue and waits, so the valve opens only after the head has
                ' lowered to DisPos_Z + ZRevision and Delay has passed.
                Dis.MoveTo(P, Dis.DisPos_Z + Dis.ZRevision, Speed, Delay, i)
                If Dis.ValveEN Then Dis.XT_Output_Valve(Value, -1)
                If Type <> Annular_Type.点 Then
                    Dim C As XYPosition = Dis.CameraPos(Cen)
                    C.X += Dis.Valve_offset.X
                    C.Y += Dis.Valve_offset.Y
                    ' For a circle, the centre gets the same camera correction and valve offset as
                    ' the start point, and the helix starts from EndDot, where MoveTo left the
                    ' head.
                    Dis.XT_Conti_Helix_Center(C, Dis.EndDot, Speed, Arc_Dir.逆时针, 1, 0, i)
                End If
                ' Dwell, valve off, then run and wait: the valve stays open through any circle
                ' motion plus Time ms before it closes.
                Dis.XT_BufDelay(Time, i, -1)
                If Dis.ValveEN Then Dis.XT_Output_Valve(0, -1)
                Dis.XT_Run()
                Dis.WaitFinish()
                ' Dot takes the uncorrected Q and Tag takes 点胶, so CurrentPos at the next step
                ' reapplies the camera correction and valve offset to find the head.
                Dis.Dot.X = Q.X
                Dis.Dot.Y = Q.Y
                Dis.Dot.Z = Dis.EndDot.Z
                Dis.Tag = DJ_Tag.点胶
            Next
            Dis.Vel = Speed
            Dis.H = i + 1
        End Sub
    End Structure

    Partial Structure DJ_Vision1
        Public Const Par As String = "DJ_Vision1"
        Public Function ToObj(ByVal Str As String) As Boolean
            Dim S = Fields(Str, Par)
            If S Is Nothing Then Return False
            X = Field(S, "X", 0)
            Y = Field(S, "Y", 0)
            Z = Field(S, "Z", 0)
            Speed = Field(S, "Speed", 300)
            Delay = Field(S, "Delay", 100)
            T_Num = Field(S, "T_Num", 0)
            Return True
        End Function
        Public Overrides Function ToString() As String
            Return Join({Par, "X:" & Format(X, 4), "Y:" & Format(Y, 4), "Z:" & Format(Z, 4), "Speed:" & Format(Speed, 3), "Delay:" & Delay, "T_Num:" & T_Num}, AxisCMDSplit)
        End Function
        ''' <summary>
        ''' Moves the camera over mark 1, as DJ_Vision2 does for mark 2: CCD_Pos.X1/Y1 get the
        ''' rotated program point and Complete1 waits for the camera's result.
        ''' </summary>
        Friend Sub Run(i As Integer, ByRef Dis As Dispensing)
            Dim P As XYPosition
            ' Only the ByRef rotated point P is kept; the camera-corrected return value is
            ' dropped, so the camera goes to the program point without mark correction. X1/Y1
            ' record this point, which CameraPos uses as the pivot once both marks are found.
            ' Clearing Complete1 turns off the mark-1 correction for the following steps.
            Dis.CorrectPos(X, Y, P)
            Dis.CCD_Pos.Complete1 = False
            Dis.CCD_Pos.X1 = P.X
            Dis.CCD_Pos.Y1 = P.Y
            Dis.MoveTo(P, Z, Speed, Delay, i)
            ' CCD_Num is passed as the fourth argument of every RunWork call.
            Dis.CCD_Num = T_Num
            Dis.Dot.X = P.X
            Dis.Dot.Y = P.Y
            Dis.Dot.Z = Dis.EndDot.Z
            Dis.Vel = Speed
            Dis.Tag = DJ_Tag.检测
            Dis.H = i + 1
        End Sub
    End Structure

    Partial Public Structure DJ_OriginPosOffset
        Public Const Par As String = "DJ_OriginPosOffset"
        Public Function ToObj(ByVal Str As String) As Boolean
            Dim S = Fields(Str, Par)
            If S Is Nothing Then Return False
            X = Field(S, "X", 0)
            Y = Field(S, "Y", 0)
            Z = Field(S, "Z", 0)
            Mode = Field(S, "Mode", 0)
            Return True
        End Function
        Public Overrides Function ToString() As String
            Return Join({Par, "X:" & Format(X, 4), "Y:" & Format(Y, 4), "Z:" & Format(Z, 4), "Mode:" & Mode}, AxisCMDSplit)
        End Function
        ''' <summary>Mode 0 adds the offset to the current one, mode 1 replaces it.</summary>
        Friend Sub Run(i As Integer, ByRef Dis As Dispensing)
            ' Mode 0 adds, so two such steps with X 1 and X 2 give 3. Any other Mode overwrites
            ' all three axes, including those given as 0.
            If Mode = 0 Then
                Dis.DJOriginPosOffset.X += X
                Dis.DJOriginPosOffset.Y += Y
                Dis.DJOriginPosOffset.Z += Z
            Else
                Dis.DJOriginPosOffset.X = X
                Dis.DJOriginPosOffset.Y = Y
                Dis.DJOriginPosOffset.Z = Z
            End If
            Dis.H = i + 1
        End Sub
    End Structure
#End Region

#Region "Steps"
    ''' <summary>阵列: repeats the rows up to the DJ_ArrayEnd of the same Num on an X_Count by Y_Count grid.</summary>
    Public Structure DJ_Array
        Public Const Par As String = "DJ_Array"
        Public Num As UShort
        ''' <summary>0: X first, 1: Y first (both serpentine).</summary>
        Public Mode As UShort
        Public X_Count As Integer
        Public Y_Count As Integer
        Public X_Offset As Double
        Public Y_Offset As Double
        ''' <summary>
        ''' PosNum, EndPosNum, ArrayClass, ListClass and the Array_Line/Array_List counters are not
        ''' part of the step text: ToObj leaves them as they are and ToString omits them. ArrayClass
        ''' selects the slot of ArrayTempX/ArrayTempY that this array writes.
        ''' </summary>
        Public PosNum As UShort
        Public EndPosNum As UShort
        Public ArrayClass As UShort
        Public ListClass As List(Of UShort)
        ''' <summary>
        ''' Array_Line counts rows and Array_List counts columns: Run multiplies Array_List by
        ''' X_Offset and Array_Line by Y_Offset.
        ''' </summary>
        Public Array_Line As Integer
        Public Array_List As Integer

        Public Function ToObj(ByVal Str As String) As Boolean
            Dim S = Fields(Str, Par)
            If S Is Nothing Then Return False
            ' Num and Mode are UShort, so the Double from Field is narrowed on assignment; a
            ' negative or too large value throws OverflowException.
            Num = Field(S, "Num", 0)
            Mode = Field(S, "Mode", 0)
            X_Count = Field(S, "X_Count", 1)
            Y_Count = Field(S, "Y_Count", 1)
            X_Offset = Field(S, "X_Offset", 0)
            Y_Offset = Field(S, "Y_Offset", 0)
            Return True
        End Function
        Public Overrides Function ToString() As String
            Return Join({Par, "Num:" & Num, "Mode:" & Mode, "X_Count:" & X_Count, "Y_Count:" & Y_Count, "X_Offset:" & Format(X_Offset, 4), "Y_Offset:" & Format(Y_Offset, 4)}, AxisCMDSplit)
        End Function
        ''' <summary>Sets this array's offset for the current cell, as DJForm.DrawImage does.</summary>
        Friend Sub Run(i As Integer, ByRef Dis As Dispensing)
            ' The counters are read from the entry in Dis.DJArray with the same Num, not from this
            ' copy, because only those entries are advanced by DJ_ArrayEnd. Only the first match
            ' is used.
            For Each A In Dis.DJArray
                If A.Num = Num Then
                    Select Case A.Mode
                        Case 0
                            ' In mode 0, X counts down from the far end on odd rows. For example,
                            ' X_Offset 10, X_Count 3, Array_Line 1 and Array_List 1 give X =
                            ' 10·(3−1) = 20 and Y = Y_Offset·1. Mode 1 does the same with the
                            ' roles of X and Y swapped.
                            If A.Array_Line Mod 2 = 0 Then
                                Dis.ArrayTempX(A.ArrayClass) = A.X_Offset * A.Array_List
                            Else
                                Dis.ArrayTempX(A.ArrayClass) = A.X_Offset * (A.X_Count - A.Array_List)
                            End If
                            Dis.ArrayTempY(A.ArrayClass) = A.Y_Offset * A.Array_Line
                        Case Else
                            Dis.ArrayTempX(A.ArrayClass) = A.X_Offset * A.Array_List
                            If A.Array_List Mod 2 = 0 Then
                                Dis.ArrayTempY(A.ArrayClass) = A.Y_Offset * A.Array_Line
                            Else
                                Dis.ArrayTempY(A.ArrayClass) = A.Y_Offset * (A.Y_Count - A.Array_Line)
                            End If
                    End Select
                    Exit For
                End If
            Next
            Dis.H = i + 1
        End Sub
    End Structure

    ''' <summary>阵列结束: advances the array of the same Num and jumps back to its DJ_Array row until every cell is done.</summary>
    Public Structure DJ_ArrayEnd
        Public Const Par As String = "DJ_ArrayEnd"
        Public Num As UShort
        Public PosNum As UShort

        Public Function ToObj(ByVal Str As String) As Boolean
            Dim S = Fields(Str, Par)
            If S Is Nothing Then Return False
            Num = Field(S, "Num", 0)
            Return True
        End Function
        Public Overrides Function ToString() As String
            Return Join({Par, "Num:" & Num}, AxisCMDSplit)
        End Function
        Friend Sub Run(i As Integer, ByRef Dis As Dispensing)
            ' H is set first so that the program continues after this step when no array has this
            ' Num, or once every counter has wrapped.
            Dis.H = i + 1
            For j = 0 To Dis.DJArray.Count - 1
                ' DJArray holds structures, so A is a copy; the changed counters take effect only
                ' through the write-back to DJArray(j) below.
                Dim A As DJ_Array = Dis.DJArray(j)
                If A.Num <> Num Then Continue For
                ' Inner is the fast counter (columns in mode 0, rows otherwise). Each call
                ' advances it; past InnerMax it wraps and the slow counter advances, and both
                ' cases jump back to PosNum. For example, in mode 0 with X_Count 2 and Y_Count 1,
                ' starting from (0,0), (Array_List, Array_Line) runs (1,0), (2,0), (0,1), (1,1),
                ' (2,1). Both then return to 0, the temp offsets are cleared and H stays at i + 1.
                Dim Inner As Integer = If(A.Mode = 0, A.Array_List, A.Array_Line)
                Dim InnerMax As Integer = If(A.Mode = 0, A.X_Count, A.Y_Count)
                Dim Outer As Integer = If(A.Mode = 0, A.Array_Line, A.Array_List)
                Dim OuterMax As Integer = If(A.Mode = 0, A.Y_Count, A.X_Count)
                If Inner < InnerMax Then
                    Inner += 1
                    Dis.H = A.PosNum
                Else
                    Inner = 0
                    If Outer < OuterMax Then
                        Outer += 1
                        Dis.H = A.PosNum
                    Else
                        Outer = 0
                        Dis.ArrayTempX(A.ArrayClass) = 0
                        Dis.ArrayTempY(A.ArrayClass) = 0
                    End If
                End If
                If A.Mode = 0 Then
                    A.Array_List = Inner : A.Array_Line = Outer
                Else
                    A.Array_Line = Inner : A.Array_List = Outer
                End If
                Dis.DJArray(j) = A
                Exit For
            Next
        End Sub
    End Structure

    ''' <summary>旋转: turns the following program points by Angle about the program origin.</summary>
    Public Structure DJ_Rotate
        Public Const Par As String = "DJ_Rotate"
        Public Angle As Rotate_Type

        Public Function ToObj(ByVal Str As String) As Boolean
            Dim S = Fields(Str, Par)
            If S Is Nothing Then Return False
            ' The angle is read through CShort and stored as Rotate_Type; ToString writes the
            ' integer back.
            Angle = CShort(Field(S, "Angle", 0))
            Return True
        End Function
        Public Overrides Function ToString() As String
            Return Join({Par, "Angle:" & CShort(Angle)}, AxisCMDSplit)
        End Function
        Friend Sub Run(i As Integer, ByRef Dis As Dispensing)
            ' The whole step is kept, and CorrectPos reads DJRotate.Angle for every later point
            ' until another DJ_Rotate replaces it.
            Dis.DJRotate = Me
            Dis.H = i + 1
        End Sub
    End Structure

    ''' <summary>曲线点: one point of a free curve, queued when its DJ_Curve_End runs.</summary>
    Public Structure DJ_Curve
        Public Const Par As String = "DJ_Curve"
        Public X, Y, Z As Double
        ''' <summary>Percent of the DJ_Init speed, as for DJ_Line.</summary>
        Public Speed As Double

        Public Function ToObj(ByVal Str As String) As Boolean
            Dim S = Fields(Str, Par)
            If S Is Nothing Then Return False
            X = Field(S, "X", 0)
            Y = Field(S, "Y", 0)
            Z = Field(S, "Z", 0)
            Speed = Field(S, "Speed", 50)
            Return True
        End Function
        Public Function ToObj(ByVal Obj As Object) As Boolean
            Return ToObj(CStr(Obj))
        End Function
        Public Overrides Function ToString() As String
            Return Join({Par, "X:" & Format(X, 4), "Y:" & Format(Y, 4), "Z:" & Format(Z, 4), "Speed:" & Format(Speed, 3)}, AxisCMDSplit)
        End Function
        Friend Sub Run(i As Integer, ByRef Dis As Dispensing)
            ' Nothing moves yet: the point is corrected and stored in CurveDot/CurveDotVel until
            ' DJ_Curve_End queues the whole list.
            Dis.AddCurveDot(X, Y, Z, Speed)
            Dis.H = i + 1
        End Sub
    End Structure

    ''' <summary>曲线结束点: last point of a free curve; queues the curve, ending at rest in mode 停止.</summary>
    Public Structure DJ_Curve_End
        Public Const Par As String = "DJ_Curve_End"
        Public X, Y, Z As Double
        Public Speed As Double
        Public Mode As CurveMoveMode

        Public Function ToObj(ByVal Str As String) As Boolean
            Dim S = Fields(Str, Par)
            If S Is Nothing Then Return False
            X = Field(S, "X", 0)
            Y = Field(S, "Y", 0)
            Z = Field(S, "Z", 0)
            Speed = Field(S, "Speed", 50)
            Mode = CInt(Field(S, "Mode", CurveMoveMode.停止))
            Return True
        End Function
        Public Function ToObj(ByVal Obj As Object) As Boolean
            Return ToObj(CStr(Obj))
        End Function
        Public Overrides Function ToString() As String
            Return Join({Par, "X:" & Format(X, 4), "Y:" & Format(Y, 4), "Z:" & Format(Z, 4), "Speed:" & Format(Speed, 3), "Mode:" & CInt(Mode)}, AxisCMDSplit)
        End Function
        Friend Sub Run(i As Integer, ByRef Dis As Dispensing)
            Dis.AddCurveDot(X, Y, Z, Speed)
            ' V is the speed of this end point, the last one added. In mode 停止 the curve ends at
            ' speed 0 and is started here. In any other mode it ends at V and stays queued without
            ' XT_Run, until a later step that runs the queue starts it, such as MoveTo or
            ' DJ_Action.
            Dim V As Double = Dis.CurveDotVel(Dis.CurveDotVel.Count - 1)
            Dim EndVel As Double = If(Mode = CurveMoveMode.停止, 0, V)
            Dis.Curve_Param(False)
            Dis.XT_Conti_Curve(Dis.CurveDot, Dis.CurveDotVel.ToArray, EndVel, i)
            If Mode = CurveMoveMode.停止 Then Dis.XT_Run()
            ' Clearing both lists makes the next DJ_Curve start a new curve.
            Dis.CurveDot.Clear()
            Dis.CurveDotVel.Clear()
            Dis.Vel = V
            Dis.Tag = DJ_Tag.点胶
            Dis.H = i + 1
        End Sub
    End Structure

    ''' <summary>轴停止: stops every extension axis, at once or at the current point of the queued path.</summary>
    Public Structure DJ_AxisStop
        Public Const Par As String = "DJ_AxisStop"

        Public Function ToObj(ByVal Str As String) As Boolean
            Return Fields(Str, Par) IsNot Nothing
        End Function
        Public Overrides Function ToString() As String
            Return Par
        End Function
        Friend Sub Run(i As Integer, ByRef Dis As Dispensing)
            For Each A In Dis.AxisExt
                ' With no curve points left in the controller's queue, the axis is stopped at
                ' once. Otherwise the stop is registered as a trigger on the running path, with
                ' Axis_Time_Offset divided by 1000 as its time shift.
                If XT_MotionControlerExtend_Client_Lib.XT_Controler.Get_Curve_Point_Count(Dis.iDMC) = 0 Then
                    XTControler.XT_Thread_Stop(A)
                Else
                    XT_MotionControlerExtend_Client_Lib.XT_Controler.Set_Cur_Trig_Axis_Stop(Dis.iDMC, 1, 0, Dis.Axis_Time_Offset / 1000, A.ID)
                End If
            Next
            Dis.H = i + 1
        End Sub
    End Structure

    ''' <summary>视觉检测: moves the camera to X, Y, Z and, with EN set, calls the AOI work with tool T_Num.</summary>
    Public Structure DJ_AOI
        Public Const Par As String = "DJ_AOI"
        Public X, Y, Z, Speed As Double
        Public EN As UShort
        Public Delay, T_Num As UShort

        Public Function ToObj(ByVal Str As String) As Boolean
            Dim S = Fields(Str, Par)
            If S Is Nothing Then Return False
            X = Field(S, "X", 0)
            Y = Field(S, "Y", 0)
            Z = Field(S, "Z", 0)
            Speed = Field(S, "Speed", 300)
            EN = Field(S, "EN", 1)
            Delay = Field(S, "Delay", 100)
            T_Num = Field(S, "T_Num", 0)
            Return True
        End Function
        Public Overrides Function ToString() As String
            Return Join({Par, "X:" & Format(X, 4), "Y:" & Format(Y, 4), "Z:" & Format(Z, 4), "Speed:" & Format(Speed, 3), "EN:" & EN, "Delay:" & Delay, "T_Num:" & T_Num}, AxisCMDSplit)
        End Function
        Friend Sub Run(i As Integer, ByRef Dis As Dispensing)
            Dim D As XYPosition
            ' D, the rotated point, goes into Dot with Tag AOI, so CurrentPos reapplies only the
            ' camera correction. P, with that correction, is where the camera is sent.
            Dim P As XYPosition = Dis.CorrectPos(X, Y, D)
            Dis.MoveTo(P, Z, Speed, Delay, i)
            Dis.Dot.X = D.X
            Dis.Dot.Y = D.Y
            Dis.Dot.Z = Dis.EndDot.Z
            Dis.Vel = Speed
            Dis.Tag = DJ_Tag.AOI
            ' AOI_Simulation skips the work but keeps the move. RunWork receives the step index as
            ' Num and T_Num as Data. On failure ALM_Code is set and the exception leaves H
            ' unchanged.
            If EN <> 0 AndAlso Not Dis.AOI_Simulation AndAlso Not Dis.RunWork(Dis.AOI, i, T_Num) Then
                Dis.ALM_Code = DJ_ALM.检测失败
                Throw New ArgumentException("AOI " & CStr(i))
            End If
            Dis.H = i + 1
        End Sub
    End Structure

    ''' <summary>测高: moves the height sensor over X, Y and takes the measured Altimetry as the Z correction.</summary>
    Public Structure DJ_Altimetry
        Public Const Par As String = "DJ_Altimetry"
        Public X, Y As Double

        Public Function ToObj(ByVal Str As String) As Boolean
            Dim S = Fields(Str, Par)
            If S Is Nothing Then Return False
            X = Field(S, "X", 0)
            Y = Field(S, "Y", 0)
            Return True
        End Function
        Public Overrides Function ToString() As String
            Return Join({Par, "X:" & Format(X, 4), "Y:" & Format(Y, 4)}, AxisCMDSplit)
        End Function
        Friend Sub Run(i As Integer, ByRef Dis As Dispensing)
            Dim D As XYPosition
            Dim P As XYPosition = Dis.CorrectPos(X, Y, D)
            ' The sensor offset is added after the camera correction. The head stays at WaitPos_Z,
            ' so the sensor reads from travel height, with no delay and at TravelVel.
            P.X += Dis.Altimetry_offset.X
            P.Y += Dis.Altimetry_offset.Y
            Dis.MoveTo(P, Dis.WaitPos_Z, Dis.TravelVel(), 0, i)
            ' Altimetry is read only after MoveTo has waited for the move to end. The value goes
            ' into ZRevision before the limit check, so an out-of-range reading remains there when
            ' the exception is thrown. With Altimetry_limit 0.5, a reading of −0.7 fails and 0.3
            ' passes. ZRevision is added to the dispensing Z of DJ_Annular and of every later
            ' curve point.
            Dis.ZRevision = Dis.Altimetry
            Dis.Dot.X = D.X
            Dis.Dot.Y = D.Y
            Dis.Dot.Z = Dis.EndDot.Z
            Dis.Tag = DJ_Tag.测高
            If Abs(Dis.ZRevision) > Dis.DJINIT.Altimetry_limit Then
                Dis.ALM_Code = DJ_ALM.测高失败
                Throw New ArgumentException("Altimetry " & CStr(i))
            End If
            Dis.H = i + 1
        End Sub
    End Structure

    ''' <summary>动作: runs the queued path to its end, then calls the Action work with EN and Data.</summary>
    Public Structure DJ_Action
        Public Const Par As String = "DJ_Action"
        Public EN As Integer
        Public Data As Integer

        Public Function ToObj(ByVal Str As String) As Boolean
            Dim S = Fields(Str, Par)
            If S Is Nothing Then Return False
            EN = Field(S, "EN", 0)
            Data = Field(S, "Data", 0)
            Return True
        End Function
        Public Overrides Function ToString() As String
            Return Join({Par, "EN:" & EN, "Data:" & Data}, AxisCMDSplit)
        End Function
        Friend Sub Run(i As Integer, ByRef Dis As Dispensing)
            ' The queue is run and waited on first, so the Action work is called only after every
            ' queued motion has finished, including a curve left queued by DJ_Curve_End.
            Dis.XT_Run()
            Dis.WaitFinish()
            ' EN is passed as RunWork's Num.
            If Not Dis.RunWork(Dis.Action, EN, Data) Then
                Dis.ALM_Code = DJ_ALM.外部程序失败
                Throw New ArgumentException("Action " & CStr(i))
            End If
            Dis.H = i + 1
        End Sub
    End Structure
#End Region

    ''' <summary>Adds one corrected curve point (valve offset, Z correction) and its speed.</summary>
    Private Sub AddCurveDot(X As Double, Y As Double, Z As Double, Speed As Double)
        Dim D As XYPosition
        ' Z becomes absolute as program Z + ZRevision + DisPos_Z. The speed is Speed percent of
        ' DJINIT.Vel, so 50 with DJINIT.Vel 200 gives 100.
        Dim P As XYPosition = CorrectPos(X, Y, D)
        Dim Q As XYZPosition
        Q.X = P.X + Valve_offset.X
        Q.Y = P.Y + Valve_offset.Y
        Q.Z = Z + ZRevision + DisPos_Z
        CurveDot.Add(Q)
        CurveDotVel.Add(DJINIT.Vel / 100 * Speed)
        ' Dot and EndDot follow each point, so the step after the curve lifts from the last curve
        ' point.
        Dot.X = D.X
        Dot.Y = D.Y
        Dot.Z = Q.Z
        EndDot = Q
    End Sub
End Class
