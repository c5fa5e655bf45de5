' Builds and runs the start and stop steps of a dispensing track, and holds the data fields of a
' straight-line step. DJ_Start.Run works out where the head currently is from the previous step's
' DJ_Tag and the CCD calibration state, and queues a move there. It then queues an XY travel at
' the step speed to the rotated, offset start point, a Z descent and a buffered delay. DJ_End.Run
' buffers a valve output and a lift delay, then moves Z to the waiting height, optionally through
' a slow segment first. Both Run methods read and write the shared Dispensing fields Dot, EndDot,
' Vel, Tag and H, so each step begins where the last one ended and H points at the next step
' index. The Data_Update methods fill the shared edit form in English or Chinese, and DJ_End's
' ToObj and ToString read and write a tab-separated text line.
Imports System.Math
Imports System.Runtime.InteropServices
Imports Kintai.CSV

Imports PLCAP.Thread_Priority
Imports System.Windows.Forms
Partial Public Class Dispensing
    ''' <summary>
    ''' 直线点胶
    ''' </summary>
    Partial Public Structure DJ_Start
        ''' <summary>
        ''' X, Y and Z give the programmed start point, labelled in mm on the edit form, and Speed
        ''' is the XY travel speed in mm/s.
        ''' </summary>
        Public X, Y, Z, Speed As Double
        ''' <summary>
        ''' 主轴阀开延时
        ''' </summary>
        ''' <remarks></remarks>
        Public Start_Delay As UShort
        ''' <summary>
        ''' i is the step index passed to every buffered motion call. When the method finishes,
        ''' Dis.H is i + 1.
        ''' </summary>
        Friend Sub Run(ByVal i As Integer, ByRef Dis As Dispensing)
            Dim Vel As Double
            Dim EndDot_1 As XYZPosition

            Dim pos_1 As New XYPosition
            Dim pos_2 As New XYPosition
            Dim alpha, alpha_p, L As Double
            Dim EndDot, EndDot1 As XYPosition


            ' When DJArray has entries, the programmed point is shifted by the offsets that ArrayX
            ' and ArrayY return.
            If Dis.DJArray.Count > 0 Then
                EndDot.X = X + Dis.ArrayX()
                EndDot.Y = Y + Dis.ArrayY()
            Else
                EndDot.X = X
                EndDot.Y = Y
            End If

            ' EndDot1 is the target after Pos applies DJRotate.Angle. It is stored back into
            ' Dis.Dot at the end without any CCD or valve offsets, so Dot stays in the program
            ' frame.
            EndDot1 = Pos(EndDot, Dis.DJRotate.Angle)

            ' Select Case True takes the first case whose condition holds, and this sorts by which
            ' calibration points are complete: only the first, only the second, both, or neither.
            Select Case True
                Case Dis.CCD_Pos.Complete1 And Not Dis.CCD_Pos.Complete2 '一个点校正起始位置
                    ' EndDot_1 rebuilds the head's current machine position from how the previous
                    ' step placed it. DJ_Tag.初始 reads the live axis positions minus OriginPos1.
                    ' DJ_Tag.点胶 adds the CCD shift and Valve_offset to Dot. DJ_Tag.测高 adds the
                    ' shift and Altimetry_offset. DJ_Tag.AOI adds only the shift, and DJ_Tag.检测
                    ' uses Dot unchanged. Any other tag assigns nothing.
                    Select Case Dis.Tag
                        Case DJ_Tag.初始
                            EndDot_1.X = Dis.AxisX(0).Position(False) - Dis.OriginPos1.X
                            EndDot_1.Y = Dis.AxisY(0).Position(False) - Dis.OriginPos1.Y
                        Case DJ_Tag.点胶
                            EndDot_1.X = Dis.Dot.X + Dis.CCD_Pos.X1_p + Dis.Valve_offset.X
                            EndDot_1.Y = Dis.Dot.Y + Dis.CCD_Pos.Y1_p + Dis.Valve_offset.Y
                        Case DJ_Tag.检测
                            EndDot_1.X = Dis.Dot.X
                            EndDot_1.Y = Dis.Dot.Y
                        Case DJ_Tag.测高
                            EndDot_1.X = Dis.Dot.X + Dis.CCD_Pos.X1_p + Dis.Altimetry_offset.X
                            EndDot_1.Y = Dis.Dot.Y + Dis.CCD_Pos.Y1_p + Dis.Altimetry_offset.Y
                        Case DJ_Tag.AOI
                            EndDot_1.X = Dis.Dot.X + Dis.CCD_Pos.X1_p
                            EndDot_1.Y = Dis.Dot.Y + Dis.CCD_Pos.Y1_p
                        Case Else
                    End Select
                    ' The new target gets the same first-point shift plus Valve_offset, matching
                    ' how a DJ_Tag.点胶 position is rebuilt on the next call.
                    Dis.EndDot.X = EndDot1.X + Dis.CCD_Pos.X1_p + Dis.Valve_offset.X
                    Dis.EndDot.Y = EndDot1.Y + Dis.CCD_Pos.Y1_p + Dis.Valve_offset.Y
                ' This branch matches the one above, but it uses the second calibration point's
                ' shift, X2_p and Y2_p.
                Case Dis.CCD_Pos.Complete2 And Not Dis.CCD_Pos.Complete1 '一个点校正起始位置
                    Select Case Dis.Tag
                        Case DJ_Tag.初始
                            EndDot_1.X = Dis.AxisX(0).Position(False) - Dis.OriginPos1.X
                            EndDot_1.Y = Dis.AxisY(0).Position(False) - Dis.OriginPos1.Y
                        Case DJ_Tag.点胶
                            EndDot_1.X = Dis.Dot.X + Dis.CCD_Pos.X2_p + Dis.Valve_offset.X
                            EndDot_1.Y = Dis.Dot.Y + Dis.CCD_Pos.Y2_p + Dis.Valve_offset.Y
                        Case DJ_Tag.检测
                            EndDot_1.X = Dis.Dot.X
                            EndDot_1.Y = Dis.Dot.Y
                        Case DJ_Tag.测高
                            EndDot_1.X = Dis.Dot.X + Dis.CCD_Pos.X2_p + Dis.Altimetry_offset.X
                            EndDot_1.Y = Dis.Dot.Y + Dis.CCD_Pos.Y2_p + Dis.Altimetry_offset.Y
                        Case DJ_Tag.AOI
                            EndDot_1.X = Dis.Dot.X + Dis.CCD_Pos.X2_p
                            EndDot_1.Y = Dis.Dot.Y + Dis.CCD_Pos.Y2_p
                        Case Else
                    End Select
                    Dis.EndDot.X = EndDot1.X + Dis.CCD_Pos.X2_p + Dis.Valve_offset.X
                    Dis.EndDot.Y = EndDot1.Y + Dis.CCD_Pos.Y2_p + Dis.Valve_offset.Y
                ' With both points calibrated, each position is rotated by CCD_Pos.C about the
                ' first calibration point (X1, Y1) before the shift and tool offsets are added.
                Case Dis.CCD_Pos.Complete1 And Dis.CCD_Pos.Complete2 '两个点校正起始位置

                    ' pos_2 is the vector from the pivot (X1, Y1) to the current Dot.
                    pos_2.X = Dis.Dot.X - Dis.CCD_Pos.X1
                    pos_2.Y = Dis.Dot.Y - Dis.CCD_Pos.Y1

                    L = Sqrt(pos_2.X ^ 2 + pos_2.Y ^ 2)

                    ' A zero length means the point lies on the pivot. The rotated offset is then
                    ' set to zero directly rather than calling Angle with L = 0.
                    If L > 0 Then
                        alpha = Angle(pos_2, L)
                        ' Angles above PI are wrapped down by 2·PI, so 3π/2 becomes −π/2, before C
                        ' is added.
                        If alpha > PI Then alpha = alpha - 2 * PI

                        alpha_p = alpha + Dis.CCD_Pos.C
                        ' Example: pos_2 = (3, 0) gives L = 3. If Angle yields 0 and C = π/2, then
                        ' alpha_p = π/2 and pos_1 ≈ (0, 3), the same offset turned a quarter turn.
                        pos_1.X = L * Cos(alpha_p)
                        pos_1.Y = L * Sin(alpha_p)
                    Else
                        pos_1.X = 0
                        pos_1.Y = 0
                    End If

                    Select Case Dis.Tag
                        Case DJ_Tag.初始
                            EndDot_1.X = Dis.AxisX(0).Position(False) - Dis.OriginPos1.X
                            EndDot_1.Y = Dis.AxisY(0).Position(False) - Dis.OriginPos1.Y
                        Case DJ_Tag.点胶
                            ' The rotated offset is added back to the pivot, and then the
                            ' first-point shift and the tool offset for the tag are added.
                            EndDot_1.X = pos_1.X + Dis.CCD_Pos.X1 + Dis.CCD_Pos.X1_p + Dis.Valve_offset.X
                            EndDot_1.Y = pos_1.Y + Dis.CCD_Pos.Y1 + Dis.CCD_Pos.Y1_p + Dis.Valve_offset.Y
                        Case DJ_Tag.检测
                            EndDot_1.X = Dis.Dot.X
                            EndDot_1.Y = Dis.Dot.Y
                        Case DJ_Tag.测高
                            EndDot_1.X = pos_1.X + Dis.CCD_Pos.X1 + Dis.CCD_Pos.X1_p + Dis.Altimetry_offset.X
                            EndDot_1.Y = pos_1.Y + Dis.CCD_Pos.Y1 + Dis.CCD_Pos.Y1_p + Dis.Altimetry_offset.Y
                        Case DJ_Tag.AOI
                            EndDot_1.X = pos_1.X + Dis.CCD_Pos.X1 + Dis.CCD_Pos.X1_p
                            EndDot_1.Y = pos_1.Y + Dis.CCD_Pos.Y1 + Dis.CCD_Pos.Y1_p
                        Case Else
                    End Select

                    ' The destination EndDot1 gets the same rotation about (X1, Y1), so the move's
                    ' start and end are in one calibrated frame.
                    pos_2.X = EndDot1.X - Dis.CCD_Pos.X1
                    pos_2.Y = EndDot1.Y - Dis.CCD_Pos.Y1

                    L = Sqrt(pos_2.X ^ 2 + pos_2.Y ^ 2)
                    If L > 0 Then
                        alpha = Angle(pos_2, L)
                        If alpha > PI Then alpha = alpha - 2 * PI

                        alpha_p = alpha + Dis.CCD_Pos.C
                        pos_1.X = L * Cos(alpha_p)
                        pos_1.Y = L * Sin(alpha_p)
                    Else
                        pos_1.X = 0
                        pos_1.Y = 0
                    End If

                    Dis.EndDot.X = pos_1.X + Dis.CCD_Pos.X1 + Dis.CCD_Pos.X1_p + Dis.Valve_offset.X
                    Dis.EndDot.Y = pos_1.Y + Dis.CCD_Pos.Y1 + Dis.CCD_Pos.Y1_p + Dis.Valve_offset.Y


                ' With no calibration, only the tool offset for each tag applies, with no CCD
                ' shift.
                Case Else
                    '未校正起始位置
                    Select Case Dis.Tag
                        Case DJ_Tag.初始
                            EndDot_1.X = Dis.AxisX(0).Position(False) - Dis.OriginPos1.X
                            EndDot_1.Y = Dis.AxisY(0).Position(False) - Dis.OriginPos1.Y
                        Case DJ_Tag.点胶
                            EndDot_1.X = Dis.Dot.X + Dis.Valve_offset.X
                            EndDot_1.Y = Dis.Dot.Y + Dis.Valve_offset.Y
                        Case DJ_Tag.检测
                            EndDot_1.X = Dis.Dot.X
                            EndDot_1.Y = Dis.Dot.Y
                        Case DJ_Tag.测高
                            EndDot_1.X = Dis.Dot.X + Dis.Altimetry_offset.X
                            EndDot_1.Y = Dis.Dot.Y + Dis.Altimetry_offset.Y
                        Case DJ_Tag.AOI
                            EndDot_1.X = Dis.Dot.X
                            EndDot_1.Y = Dis.Dot.Y
                        Case Else
                    End Select

                    Dis.EndDot.X = EndDot1.X + Dis.Valve_offset.X
                    Dis.EndDot.Y = EndDot1.Y + Dis.Valve_offset.Y


            End Select


            ' The rebuilt start point and the new target both keep the current Z. The XY travel
            ' therefore happens at the previous height, and the descent is a separate segment.
            EndDot_1.Z = Dis.Dot.Z

            Dis.EndDot.Z = Dis.Dot.Z
            Dis.EndVel = 0

            ' The resync move is queued under Curve_Param(False) and run on its own by XT_Run.
            ' Curve_Param(True) is set only afterwards, for the travel segment.
            Dis.Curve_Param(False)

            ' Moves that are not programmed use the first Z axis's DotMaxVel(0), or the first X
            ' axis's when the machine has no Z axis.
            If Dis.AxisZ.Count > 0 Then
                Vel = Dis.AxisZ(0).DotMaxVel(0)

            Else
                Vel = Dis.AxisX(0).DotMaxVel(0)

            End If

            ' The first segment returns to the rebuilt current position, ending at velocity 0, and
            ' it runs before the travel is queued.
            Dis.XT_Conti_Lines(EndDot_1, Vel, 0, i)
            Dis.XT_Run()

            Dis.Curve_Param(True)

            ' The travel to the target uses the step's own Speed and stays at the old Z.
            Vel = Me.Speed

            Dis.XT_Conti_Lines(Dis.EndDot, Vel, 0, i)

            If Dis.AxisZ.Count > 0 Then
                Vel = Dis.AxisZ(0).DotMaxVel(0)

            Else
                Vel = Dis.AxisX(0).DotMaxVel(0)

            End If

            ' The descent target is the programmed Z plus ZRevision and DisPos_Z. The travel, the
            ' descent and a Start_Delay-ms buffered delay are all executed by the XT_Run below.
            Dis.EndDot.Z = Z + Dis.ZRevision + Dis.DisPos_Z

            Dis.XT_Conti_Lines(Dis.EndDot, Vel, 0, i)

            Dis.XT_BufDelay(Start_Delay, i, -1)

            Dis.XT_Run()

            ' Tag becomes DJ_Tag.点胶, so the next step's rebuild adds the CCD shift and
            ' Valve_offset back onto this program-frame Dot. Dis.Vel keeps the maximum Z or X
            ' velocity last used, not Speed.
            Dis.Dot.X = EndDot1.X
            Dis.Dot.Y = EndDot1.Y
            Dis.Dot.Z = Dis.EndDot.Z
            Dis.Vel = Vel
            Dis.Tag = DJ_Tag.点胶
            Dis.H = i + 1
        End Sub
        ''' <summary>
        ''' Sets up the shared edit form for this step. When init is set it resets the fields to
        ''' defaults (X, Y, Z 0, Speed 300, Start_Delay 50); otherwise it selects combo entry 2. It
        ''' then binds five labelled inputs to the fields.
        ''' </summary>
        Friend Sub Data_Update(ByRef Form As DJ_Edit_Form, ByVal init As Boolean)
            Select Case SysLanguage
                Case LanguageEnum.英文
                    Form.Text = Form.Text + "-Dispensing Tarck"
                Case Else
                    Form.Text = Form.Text + "-直线点胶轨迹"
            End Select

            If init Then
                Me.X = 0
                Me.Y = 0
                Me.Z = 0
                Me.Speed = 300
                Me.Start_Delay = 50
            Else
                Form.ComboBox1.SelectedIndex = 2
            End If

            ' The import button is shown only when Dis.ImportEn is set.
            Form.导入位置1.Visible = Form.Dis.ImportEn
            Select Case SysLanguage
                Case LanguageEnum.英文
                    Form.Label1.Visible = True
                    Form.Label1.Text = "X-Coordinate:"
                    Form.Label2.Visible = True
                    Form.Label2.Text = "Y-Coordinate:"
                    Form.Label3.Visible = True
                    Form.Label3.Text = "Z-Coordinate:"
                    Form.Label4.Visible = True
                    Form.Label4.Text = "Moving Speed:"
                    Form.Label5.Visible = True
                    Form.Label5.Text = "Valve Delay:"
                Case Else
                    Form.Label1.Visible = True
                    Form.Label1.Text = "X坐标:"
                    Form.Label2.Visible = True
                    Form.Label2.Text = "Y坐标:"
                    Form.Label3.Visible = True
                    Form.Label3.Text = "Z坐标:"
                    Form.Label4.Visible = True
                    Form.Label4.Text = "移动速度:"
                    Form.Label5.Visible = True
                    Form.Label5.Text = "阀延时:"
            End Select

            Form.Label101.Visible = True
            Form.Label101.Text = "mm"
            Form.Label102.Visible = True
            Form.Label102.Text = "mm"
            Form.Label103.Visible = True
            Form.Label103.Text = "mm"
            Form.Label104.Visible = True
            Form.Label104.Text = "mm/s"
            Form.Label105.Visible = True
            Form.Label105.Text = "ms"

            '设置数值
            Form.MyNumericUpDown1.Visible = True
            ' Each coordinate input is bounded by the Dis travel limits for its axis and shows 4
            ' decimals. Its value is passed through Form.Checked with the control before it is
            ' assigned.
            Form.MyNumericUpDown1.DecimalPlaces = 4
            Form.MyNumericUpDown1.ZShowText = Form.Label1.Text
            Form.MyNumericUpDown1.Maximum = Form.Dis.X_Max
            Form.MyNumericUpDown1.Minimum = Form.Dis.X_Min
            Form.MyNumericUpDown1.Value = Form.Checked(Form.MyNumericUpDown1, Me.X)

            Form.MyNumericUpDown2.Visible = True
            Form.MyNumericUpDown2.DecimalPlaces = 4
            Form.MyNumericUpDown2.ZShowText = Form.Label2.Text
            Form.MyNumericUpDown2.Maximum = Form.Dis.Y_Max
            Form.MyNumericUpDown2.Minimum = Form.Dis.Y_Min
            Form.MyNumericUpDown2.Value = Form.Checked(Form.MyNumericUpDown2, Me.Y)

            Form.MyNumericUpDown3.Visible = True
            Form.MyNumericUpDown3.DecimalPlaces = 4
            Form.MyNumericUpDown3.ZShowText = Form.Label3.Text
            Form.MyNumericUpDown3.Maximum = Form.Dis.Z_Max
            Form.MyNumericUpDown3.Minimum = Form.Dis.Z_Min
            Form.MyNumericUpDown3.Value = Form.Checked(Form.MyNumericUpDown3, Me.Z)

            Form.MyNumericUpDown4.Visible = True
            Form.MyNumericUpDown4.DecimalPlaces = 3
            Form.MyNumericUpDown4.ZShowText = Form.Label4.Text
            Form.MyNumericUpDown4.Maximum = Form.MaxSpeed
            ' Speed can range from 1 mm/s up to Form.MaxSpeed, so a zero travel speed cannot be
            ' entered here.
            Form.MyNumericUpDown4.Minimum = 1
            Form.MyNumericUpDown4.Value = Form.Checked(Form.MyNumericUpDown4, Me.Speed)

            Form.MyNumericUpDown5.Visible = True
            Form.MyNumericUpDown5.DecimalPlaces = 0
            Form.MyNumericUpDown5.ZShowText = Form.Label5.Text
            ' The delay is held to 0–10000 ms, which is within the UShort range of Start_Delay.
            Form.MyNumericUpDown5.Maximum = 10000
            Form.MyNumericUpDown5.Minimum = 0
            Form.MyNumericUpDown5.Value = Form.Checked(Form.MyNumericUpDown5, Me.Start_Delay)


        End Sub

    End Structure
    ''' <summary>
    ''' 点胶停止
    ''' </summary>
    Public Structure DJ_End
        ''' <summary>
        ''' 起始位置     mm
        ''' </summary>
        ''' <remarks></remarks>
        Public WaitPos As Double
        ''' <summary>
        ''' Z下降速度   mm/s
        ''' </summary>
        ''' <remarks></remarks>
        Public Slow As Double
        ''' <summary>
        ''' 停止距离   mm
        ''' </summary>
        ''' <remarks></remarks>
        Public Slow_L As Double
        ''' <summary>
        '''在万向抬升后的等待时间 mS
        ''' </summary>
        ''' <remarks></remarks>
        Public Up_Delay As UShort
        ''' <summary>
        ''' Returns False when PLCRun is False or the first tab field is not 点胶停止. Otherwise it
        ''' resets the fields to the Data_Update defaults and matches every later field by its
        ''' prefix, in any order. Unknown fields are ignored, and fields that are absent keep their
        ''' default.
        ''' </summary>
        Public Function ToObj(ByVal Str As String) As Boolean
            If PLCRun = False Then Return False
            Dim ss() As String = Split(Str, vbTab)

            If ss.Length > 0 Then
                Select Case ss(0)
                    Case "点胶停止"
                        WaitPos = 0
                        Slow = 10
                        Slow_L = 0
                        Up_Delay = 0

                        For mode As Integer = 1 To ss.Length - 1
                            Select Case True
                                Case ss(mode).StartsWith("起始高度:")
                                    ' Each prefix is four characters plus a colon, so Remove(0, 5)
                                    ' leaves only the number. For example, 下降速度:12.5 sets Slow to
                                    ' 12.5. CDbl throws if the remainder is not numeric.
                                    WaitPos = CDbl(ss(mode).Remove(0, 5))
                                Case ss(mode).StartsWith("下降速度:")
                                    Slow = CDbl(ss(mode).Remove(0, 5))
                                Case ss(mode).StartsWith("停止距离:")
                                    Slow_L = CDbl(ss(mode).Remove(0, 5))
                                Case ss(mode).StartsWith("抬升延时:")
                                    ' The Double is converted to UShort, which rounds it to a
                                    ' whole number. A negative value or one above 65535 raises an
                                    ' overflow.
                                    Up_Delay = CDbl(ss(mode).Remove(0, 5))
                            End Select
                        Next
                        Return True
                End Select

                Return False
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' Writes the 点胶停止 header, field labels and tab separators that ToObj matches.
        ''' </summary>
        Public Overrides Function ToString() As String
            Dim Str As String
            Str = "点胶停止" & vbTab & "起始高度:" & Format(WaitPos, 4) & vbTab & _
                   "下降速度:" & Format(Slow, 3) & vbTab & "停止距离:" & Format(Slow_L, 4) & vbTab & _
                   "抬升延时:" & Up_Delay

            Return Str
        End Function
        ''' <summary>
        ''' When ValveEN is set, a valve output of 0 is buffered, followed by Up_Delay ms of delay.
        ''' XT_Run executes both before any Z move is queued.
        ''' </summary>
        Friend Sub Run(ByVal i As Integer, ByRef Dis As Dispensing)
            If Dis.ValveEN Then
                Dis.XT_Output_Valve(0, -1)

            End If
            Dis.XT_BufDelay(Up_Delay, i, -1)
            Dis.EndVel = 0
            Dis.XT_Run()
            Dim Vel As Double
            Dis.Curve_Param(False)
            ' Example: EndDot.Z = 5, Slow_L = 0.5, Slow = 10 and WaitPos = 0 give a segment to Z
            ' 4.5 at 10 mm/s, then a segment to Z 0 at the Z axis's DotMaxVel(0). Both segments
            ' pass Vel as the end velocity.
            If Slow_L > 0 Then
                If Dis.AxisZ.Count > 0 Then

                    Dis.EndDot.Z = (Dis.EndDot.Z - Slow_L)
                    Vel = Slow
                    Dis.XT_Conti_Lines(Dis.EndDot, Vel, Vel, i)
                    Dis.EndDot.Z = WaitPos
                    Vel = Dis.AxisZ(0).DotMaxVel(0)
                    Dis.XT_Conti_Lines(Dis.EndDot, Vel, Vel, i)
                Else
                    Vel = Dis.TravelVel()
                    Dis.XT_Conti_Lines(Dis.EndDot, Vel, Vel, i)
                End If
            Else
                ' When Slow_L is 0 or less, the slow segment is skipped: one move goes straight to
                ' WaitPos at TravelVel and ends at velocity 0.
                Dis.EndDot.Z = WaitPos
                Vel = Dis.TravelVel()
                Dis.XT_Conti_Lines(Dis.EndDot, Vel, 0, i)
            End If
            Dis.XT_Run()

            ' Only Z is updated in Dot, so the XY that DJ_Start stored carries into the next
            ' step's rebuild.
            Dis.Dot.Z = Dis.EndDot.Z
            Dis.Vel = Vel
            Dis.Tag = DJ_Tag.点胶

            Dis.H = i + 1
        End Sub
        ''' <summary>
        ''' Uses the same form setup as DJ_Start, but selects combo entry 3 and binds four inputs.
        ''' Its defaults are the same ones ToObj resets to.
        ''' </summary>
        Friend Sub Data_Update(ByRef Form As DJ_Edit_Form, ByVal init As Boolean)
            Select Case SysLanguage
                Case LanguageEnum.英文
                    Form.Text = Form.Text + "-Dispensing Stop"
                Case Else
                    Form.Text = Form.Text + "-点胶停止"
            End Select
            If init Then
                Me.WaitPos = 0
                Me.Slow = 10
                Me.Slow_L = 0
                Me.Up_Delay = 0
            Else
                Form.ComboBox1.SelectedIndex = 3
            End If

            Select Case SysLanguage
                Case LanguageEnum.英文
                    Form.Label1.Visible = True
                    Form.Label1.Text = "Wait Z Pos:"
                    Form.Label2.Visible = True
                    Form.Label2.Text = "Z Stop Speed:"
                    Form.Label3.Visible = True
                    Form.Label3.Text = "Stop Position:"
                    Form.Label4.Visible = True
                    Form.Label4.Text = "Open Delay:"
                Case Else

                    Form.Label1.Visible = True
                    Form.Label1.Text = "等待高度:"

                    Form.Label2.Visible = True
                    Form.Label2.Text = "下降速度:"

                    Form.Label3.Visible = True
                    Form.Label3.Text = "停止位置:"

                    Form.Label4.Visible = True
                    Form.Label4.Text = "万向延时:"

            End Select


            Form.Label101.Visible = True
            Form.Label101.Text = "mm"
            Form.Label102.Visible = True
            Form.Label102.Text = "mm/s"
            Form.Label103.Visible = True
            Form.Label103.Text = "mm"
            Form.Label104.Visible = True
            Form.Label104.Text = "ms"
            '设置数值
            Form.MyNumericUpDown1.Visible = True
            Form.MyNumericUpDown1.DecimalPlaces = 4
            Form.MyNumericUpDown1.ZShowText = Form.Label1.Text
            Form.MyNumericUpDown1.Maximum = Form.Dis.Z_Max
            Form.MyNumericUpDown1.Minimum = Form.Dis.Z_Min
            Form.MyNumericUpDown1.Value = Form.Checked(Form.MyNumericUpDown1, Me.WaitPos)

            Form.MyNumericUpDown2.Visible = True
            Form.MyNumericUpDown2.DecimalPlaces = 3
            Form.MyNumericUpDown2.ZShowText = Form.Label2.Text
            ' Slow is held to 0.01–300 mm/s, so a zero descent speed cannot be entered.
            Form.MyNumericUpDown2.Maximum = 300
            Form.MyNumericUpDown2.Minimum = 0.01D
            Form.MyNumericUpDown2.Value = Form.Checked(Form.MyNumericUpDown2, Me.Slow)

            Form.MyNumericUpDown3.Visible = True
            Form.MyNumericUpDown3.DecimalPlaces = 4
            Form.MyNumericUpDown3.ZShowText = Form.Label3.Text
            ' Slow_L is limited to 0–10 mm, and 0 selects the single-move path in Run.
            Form.MyNumericUpDown3.Maximum = 10
            Form.MyNumericUpDown3.Minimum = 0
            Form.MyNumericUpDown3.Value = Form.Checked(Form.MyNumericUpDown3, Me.Slow_L)

            Form.MyNumericUpDown4.Visible = True
            Form.MyNumericUpDown4.DecimalPlaces = 0
            Form.MyNumericUpDown4.ZShowText = Form.Label4.Text
            Form.MyNumericUpDown4.Maximum = 10000
            Form.MyNumericUpDown4.Minimum = 0
            Form.MyNumericUpDown4.Value = Form.Checked(Form.MyNumericUpDown4, Me.Up_Delay)


        End Sub
    End Structure
#Region "直线"

    ''' <summary>
    ''' 直线
    ''' </summary>
    Partial Public Structure DJ_Line
        ''' <summary>
        ''' These are the coordinates of a line step, stored as Double next to its Speed, EndVel and
        ''' EndDelay.
        ''' </summary>
        Public X, Y, Z As Double
        ''' <summary>
        ''' 速度 mm/s
        ''' </summary>
        ''' <remarks></remarks>
        Public Speed As Double
        ''' <summary>
        ''' 终点速度
        ''' </summary>
        ''' <remarks></remarks>
        Public EndVel As Double
        ''' <summary>延时
        ''' 
        ''' </summary>
        ''' <remarks></remarks>
        Public EndDelay As UShort
    End Structure

#End Region

End Class
