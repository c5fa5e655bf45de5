' Builds and runs the motion for one dot-dispensing step, and fills the edit form for that step.
' Run takes the step's X/Y (plus any array offset, passed through Pos with the DJRotate angle) as
' a target. It adds camera-correction and tool offsets chosen by which CCD results are complete.
' It then queues travel at the wait height, descent, a timed valve open and close, and a lift
' through XT_Conti_Lines and XT_BufDelay, and calls XT_Run. Run reads the previous step's Dis.Dot
' and Dis.Tag to rebuild where the head starts, and writes them back for the next step.
' Data_Update sets defaults or keeps stored values, then labels, bounds and loads the twelve
' numeric inputs.
Imports System.Timers
Imports System.Math
Imports NationalInstruments.Vision._IMAQ
Imports NationalInstruments.Vision.Analysis
Imports NationalInstruments.Vision.Common
Imports HalconDotNet
Imports VeriCodeDotNet
Imports DSComm
Imports System.Data.Common


Partial Public Class Dispensing
    Partial Public Structure DJ_Dot

        ''' <summary>
        ''' Queues one complete dot cycle under index i, which is passed to every XT call. Dis is
        ''' shared state: its Dot, Tag, EndDot, Vel and H carry the previous step's end into this
        ''' one, and this step's end into the next.
        ''' </summary>
        Friend Sub Run(ByVal i As Integer, ByRef Dis As Dispensing)
            Dim A As BaseStructure.XYZPosition
            Dim B, D As BaseStructure.XYPosition
            Dim Vel, Dist, Ang, RotAng As Double
            Dim End_Dot, Dot_D As BaseStructure.XYPosition
            ' The valve is shut first so no glue flows while travelling from the previous point;
            ' with ValveEN False every valve output in this method is skipped.
            If Dis.ValveEN Then
                Dis.XT_Output_Valve(0, ActuateNum)  '关闭出胶开关
            End If
            ' When an array layout exists, the current ArrayX/ArrayY offset shifts the step's
            ' coordinates, e.g. X=5, ArrayX=20 gives Dot_D.X=25; with an empty DJArray, X and Y
            ' are used directly.
            If Dis.DJArray.Count > 0 Then               '图纸排版
                Dot_D.X = X + Dis.ArrayX
                Dot_D.Y = Y + Dis.ArrayY
            Else
                Dot_D.X = X
                Dot_D.Y = Y
            End If
            ' End_Dot is the target in program coordinates before any camera or tool offset; it is
            ' also what ends up in Dis.Dot, so the next step can apply offsets to it again.
            End_Dot = Pos(Dot_D, Dis.DJRotate.Angle)             '找到待点胶的位置
            ' Select Case True takes the first case that holds: only the CCD1 result, only the
            ' CCD2 result, both (rotation correction), or neither (no camera correction). Each
            ' branch yields A, where the head starts, and EndDot, where it dispenses.
            Select Case True
                Case Dis.CCD_Pos.Complete1 And Not Dis.CCD_Pos.Complete2
                    ' A is rebuilt from Dis.Dot according to the tag left by the step that ran
                    ' before, since Dis.Dot is a raw coordinate and each tag implies a different
                    ' tool offset: 初始 uses the live axis position relative to OriginPos1, 点胶 adds
                    ' the valve offset, 测高 the altimetry offset, AOI only the camera shift, 检测
                    ' nothing.
                    Select Case (Dis.Tag)
                        Case DJ_Tag.初始
                            A.X = Dis.AxisX(0).Position - Dis.OriginPos1.X
                            A.Y = Dis.AxisY(0).Position - Dis.OriginPos1.Y
                        Case DJ_Tag.点胶
                            A.X = Dis.Dot.X + Dis.CCD_Pos.X1_p + Dis.Valve_offset.X
                            A.Y = Dis.Dot.Y + Dis.CCD_Pos.Y1_p + Dis.Valve_offset.Y
                        Case DJ_Tag.检测
                            A.X = Dis.Dot.X
                            A.Y = Dis.Dot.Y
                        Case DJ_Tag.测高
                            A.X = Dis.Dot.X + Dis.CCD_Pos.X1_p + Dis.Altimetry_offset.X
                            A.Y = Dis.Dot.Y + Dis.CCD_Pos.Y1_p + Dis.Altimetry_offset.Y
                        Case DJ_Tag.AOI
                            A.X = Dis.Dot.X + Dis.CCD_Pos.X1_p
                            A.Y = Dis.Dot.Y + Dis.CCD_Pos.Y1_p
                    End Select
                    ' The dispensing point gets the CCD1 shift plus the valve offset, the same sum
                    ' used for A under a 点胶 tag.
                    Dis.EndDot.X = End_Dot.X + Dis.CCD_Pos.X1_p + Dis.Valve_offset.X
                    Dis.EndDot.Y = End_Dot.Y + Dis.CCD_Pos.Y1_p + Dis.Valve_offset.Y
                ' Same as the branch above, but with the CCD2 shift X2_p/Y2_p.
                Case Dis.CCD_Pos.Complete2 And Not Dis.CCD_Pos.Complete1
                    Select Case (Dis.Tag)
                        Case DJ_Tag.初始
                            A.X = Dis.AxisX(0).Position - Dis.OriginPos1.X
                            A.Y = Dis.AxisY(0).Position - Dis.OriginPos1.Y
                        Case DJ_Tag.点胶
                            A.X = Dis.Dot.X + Dis.CCD_Pos.X2_p + Dis.Valve_offset.X
                            A.Y = Dis.Dot.Y + Dis.CCD_Pos.Y2_p + Dis.Valve_offset.Y
                        Case DJ_Tag.检测
                            A.X = Dis.Dot.X
                            A.Y = Dis.Dot.Y
                        Case DJ_Tag.测高
                            A.X = Dis.Dot.X + Dis.CCD_Pos.X2_p + Dis.Altimetry_offset.X
                            A.Y = Dis.Dot.Y + Dis.CCD_Pos.Y2_p + Dis.Altimetry_offset.Y
                        Case DJ_Tag.AOI
                            A.X = Dis.Dot.X + Dis.CCD_Pos.X2_p
                            A.Y = Dis.Dot.Y + Dis.CCD_Pos.Y2_p
                    End Select
                    Dis.EndDot.X = End_Dot.X + Dis.CCD_Pos.X2_p + Dis.Valve_offset.X
                    Dis.EndDot.Y = End_Dot.Y + Dis.CCD_Pos.Y2_p + Dis.Valve_offset.Y
                ' With both results, the correction rotates by CCD_Pos.C about the CCD1 point
                ' (X1,Y1), then adds the X1_p/Y1_p shift; the CCD2 shift is not used in this
                ' branch.
                Case Dis.CCD_Pos.Complete1 And Dis.CCD_Pos.Complete2
                    ' D is the previous dot relative to the rotation centre; going to polar form,
                    ' adding C and going back rotates it. e.g. D=(10,0), C=0.1 rad: Dist=10,
                    ' Ang=0, B=(9.950, 0.998).
                    D.X = Dis.Dot.X - Dis.CCD_Pos.X1            '添加CCD1数据
                    D.Y = Dis.Dot.Y - Dis.CCD_Pos.Y1
                    Dist = Sqrt(D.X ^ 2 + D.Y ^ 2)
                    ' A zero distance means the point is the centre itself, so Angle is not called
                    ' and B stays at the centre.
                    If Dist > 0 Then
                        Ang = Angle(D, Dist)
                        ' Angles above PI are shifted down by one full turn; Cos and Sin give the
                        ' same B either way.
                        If Ang > PI Then
                            Ang = Ang - PI * 2
                        End If
                        RotAng = Ang + Dis.CCD_Pos.C
                        B.X = Dist * Cos(RotAng)
                        B.Y = Dist * Sin(RotAng)
                    Else
                        B.X = 0
                        B.Y = 0
                    End If
                    Select Case (Dis.Tag)
                        Case DJ_Tag.初始
                            A.X = Dis.AxisX(0).Position - Dis.OriginPos1.X
                            A.Y = Dis.AxisY(0).Position - Dis.OriginPos1.Y
                        Case DJ_Tag.点胶
                            A.X = B.X + Dis.CCD_Pos.X1 + Dis.CCD_Pos.X1_p + Dis.Valve_offset.X
                            A.Y = B.Y + Dis.CCD_Pos.Y1 + Dis.CCD_Pos.Y1_p + Dis.Valve_offset.Y
                        Case DJ_Tag.检测
                            A.X = Dis.Dot.X
                            A.Y = Dis.Dot.Y
                        Case DJ_Tag.测高
                            A.X = B.X + Dis.CCD_Pos.X1 + Dis.CCD_Pos.X1_p + Dis.Altimetry_offset.X
                            A.Y = B.Y + Dis.CCD_Pos.Y1 + Dis.CCD_Pos.Y1_p + Dis.Altimetry_offset.Y
                        Case DJ_Tag.AOI
                            A.X = B.X + Dis.CCD_Pos.X1 + Dis.CCD_Pos.X1_p
                            A.Y = B.Y + Dis.CCD_Pos.Y1 + Dis.CCD_Pos.Y1_p
                    End Select
                    ' The target End_Dot is rotated about the same centre by the same C, so the
                    ' start and end points share one correction.
                    D.X = End_Dot.X - Dis.CCD_Pos.X1
                    D.Y = End_Dot.Y - Dis.CCD_Pos.Y1
                    Dist = Sqrt(D.X ^ 2 + D.Y ^ 2)
                    If Dist > 0 Then
                        Ang = Angle(D, Dist)
                        If Ang > PI Then
                            Ang = Ang - PI * 2
                        End If
                        RotAng = Ang + Dis.CCD_Pos.C      '偏差转角
                        B.X = Dist * Cos(RotAng)           '偏差点位坐标
                        B.Y = Dist * Sin(RotAng)
                    Else
                        B.X = 0
                        B.Y = 0
                    End If
                    Dis.EndDot.X = B.X + Dis.CCD_Pos.X1 + Dis.CCD_Pos.X1_p + Dis.Valve_offset.X
                    Dis.EndDot.Y = B.Y + Dis.CCD_Pos.Y1 + Dis.CCD_Pos.Y1_p + Dis.Valve_offset.Y
                ' No completed CCD result: only the valve or altimetry offsets apply.
                Case Else
                    Select Case (Dis.Tag)
                        Case DJ_Tag.初始
                            A.X = Dis.AxisX(0).Position - Dis.OriginPos1.X
                            A.Y = Dis.AxisY(0).Position - Dis.OriginPos1.Y
                        Case DJ_Tag.点胶
                            A.X = Dis.Dot.X + Dis.Valve_offset.X
                            A.Y = Dis.Dot.Y + Dis.Valve_offset.Y
                        Case DJ_Tag.检测
                            A.X = Dis.Dot.X
                            A.Y = Dis.Dot.Y
                        Case DJ_Tag.测高
                            A.X = Dis.Dot.X + Dis.Altimetry_offset.X
                            A.Y = Dis.Dot.Y + Dis.Altimetry_offset.Y
                        Case DJ_Tag.AOI
                            A.X = Dis.Dot.X
                            A.Y = Dis.Dot.Y
                    End Select
                    Dis.EndDot.X = End_Dot.X + Dis.Valve_offset.X
                    Dis.EndDot.Y = End_Dot.Y + Dis.Valve_offset.Y
            End Select
            ' The start point A and the target are first set at the wait height, so travel happens
            ' at WaitPos and only the later move descends.
            Dis.EndDot.Z = WaitPos
            ' First segment goes to the start point A at travel speed; the second goes across to
            ' above the target at the step's own Speed.
            Vel = Dis.TravelVel()
            A.Z = WaitPos
            Dis.XT_Conti_Lines(A, Vel, 0, i)
            Vel = Speed
            Dis.XT_Conti_Lines(Dis.EndDot, Vel, 0, i)
            ' Descent to the dispensing height, Z plus ZRevision and DisPos_Z, at travel speed.
            Vel = Dis.TravelVel()
            Dis.EndDot.Z = Z + Dis.ZRevision + Dis.DisPos_Z
            Dis.XT_Conti_Lines(Dis.EndDot, Vel, 0, i)
            ' Delays are queued between segments in this order: ON_Delay after descent, valve
            ' open, Time held, valve closed, Up_Delay before the lift.
            Dis.XT_BufDelay(ON_Delay, i, -1)             '下降过程延时
            ' Value is both the valve output level and a switch: 0 keeps the valve shut for the
            ' whole dot. Dis.Value keeps the level that was used.
            If Dis.ValveEN And Value > 0 Then   '延时结束后进行开阀操作
                Dis.Value = Value                            '速度设置
                Dis.XT_Output_Valve(Value, ActuateNum)       '出胶开关打开
            End If
            Dis.XT_BufDelay(Time, i, -1)                 '点胶时间
            If Dis.ValveEN Then                         '关闭出胶开关
                Dis.XT_Output_Valve(0, ActuateNum)
            End If
            Dis.XT_BufDelay(Up_Delay, i, -1)
            ' With Slow_L set and a Z axis present, the lift is split into a move of -Slow_L in Z
            ' at Slow speed, then the rest to WaitPos at the Z axis DotMaxVel(0). Without a Z axis
            ' the target is sent again unchanged at travel speed, and Z stays at the dispensing
            ' height.
            If Slow_L > 0 Then                          '处理减速点和慢速点
                If Dis.AxisZ.Count > 0 Then
                    Dis.EndDot.Z -= Slow_L
                    Vel = Slow
                    Dis.XT_Conti_Lines(Dis.EndDot, Vel, Vel, i)
                    Vel = Dis.AxisZ(0).DotMaxVel(0)
                    Dis.EndDot.Z = WaitPos
                    Dis.XT_Conti_Lines(Dis.EndDot, Vel, 0, i)
                Else
                    Vel = Dis.TravelVel()
                    Dis.XT_Conti_Lines(Dis.EndDot, Vel, 0, i)
                End If
            Else
                ' Slow_L of 0 gives a single lift to the wait height at travel speed.
                Vel = Dis.TravelVel()
                Dis.EndDot.Z = WaitPos
                Dis.XT_Conti_Lines(Dis.EndDot, Vel, 0, i)
            End If

            ' XT_Run is called once, after the whole sequence above has been queued.
            Dis.XT_Run()
            ' Dis.Dot keeps the raw target without offsets, and Tag becomes 点胶, so the next step
            ' starts from this dot plus the valve offset. Storing EndDot here instead would add
            ' the offsets twice.
            Dis.Dot.X = End_Dot.X
            Dis.Dot.Y = End_Dot.Y
            Dis.Dot.Z = Dis.EndDot.Z
            Dis.Vel = Vel
            Dis.Tag = DJ_Tag.点胶
            ' H is left one past this step's index i.
            Dis.H = i + 1
        End Sub
        ''' <summary>
        ''' Prepares the edit form for a dot step. It tags the title by language, fills defaults
        ''' when init is True, then sets labels, ranges and values for the twelve inputs from this
        ''' step's fields.
        ''' </summary>
        Friend Sub Data_Update(ByRef Form As DJ_Edit_Form, ByVal init As Boolean)
            Select Case Language.SysLanguage
                Case Language.LanguageEnum.英文
                    Form.Text += "_Dot"
                Case Else
                    Form.Text += "_点胶"
            End Select
            ' Defaults for a new step: Speed 300, valve level 1, Time 100 ms, Slow 10, no split
            ' lift (Slow_L 0), no extra delays, all coordinates 0.
            If init Then
                X = 0
                Y = 0
                Z = 0
                Speed = 300
                ActuateNum = 0
                Value = 1
                WaitPos = 0
                Slow = 10
                Slow_L = 0
                ON_Delay = 0
                Time = 100
                Up_Delay = 0
            Else
                ' Editing an existing step keeps the stored fields and sets ComboBox1 to entry 6.
                Form.ComboBox1.SelectedIndex = 6
            End If
            Form.导入位置1.Visible = Form.Dis.ImportEn
            ' The label texts must be set before the inputs below, since each input's ZShowText
            ' copies its label.
            Select Case Language.SysLanguage
                Case Language.LanguageEnum.英文
                    Form.Label1.Visible = True
                    Form.Label1.Text = "相对X轴坐标"
                    Form.Label2.Visible = True
                    Form.Label2.Text = "相对Y轴坐标"
                    Form.Label3.Visible = True
                    Form.Label3.Text = "绝对Z轴坐标"
                    Form.Label4.Visible = True
                    Form.Label4.Text = "Dot Moving speed"
                    Form.Label5.Visible = True
                    Form.Label5.Text = "Size of Dispensing Needle(Microns)"
                    Form.Label6.Visible = True
                    Form.Label6.Text = "Start delay"
                    Form.Label7.Visible = True
                    Form.Label7.Text = "wait position of Z axis"
                    Form.Label8.Visible = True
                    Form.Label8.Text = "Up ramp speed"
                    Form.Label9.Visible = True
                    Form.Label9.Text = "Down ramp height"
                    Form.Label10.Visible = True
                    Form.Label10.Text = "Time starting glue(ms)"
                    Form.Label11.Visible = True
                    Form.Label11.Text = "Time stopping glue(ms)"
                    Form.Label12.Visible = True
                    Form.Label12.Text = "Rise delay(ms)"
                    Form.Label101.Visible = True
                    Form.Label101.Text = "角度"
                    Form.Label102.Visible = True
                    Form.Label102.Text = "角度"
                    Form.Label103.Visible = True
                    Form.Label103.Text = "角度"
                    Form.Label104.Visible = True
                    Form.Label104.Text = "自动旋转"
                    Form.Label105.Visible = True
                    Form.Label105.Text = "Auto Z compensation length"
                    Form.Label106.Visible = True
                    Form.Label106.Text = "是否包含相机视差"
                    Form.Label107.Visible = True
                    Form.Label107.Text = "角度"
                    Form.Label108.Visible = True
                    Form.Label108.Text = "自动旋转"
                    Form.Label109.Visible = True
                    Form.Label109.Text = "角度"
                    Form.Label110.Visible = True
                    Form.Label110.Text = "速度"
                    Form.Label111.Visible = True
                    Form.Label111.Text = "速度"
                    Form.Label112.Visible = True
                    Form.Label112.Text = "速度"
                Case Else
                    Form.Label1.Visible = True
                    Form.Label1.Text = "相对X轴坐标"
                    Form.Label2.Visible = True
                    Form.Label2.Text = "相对Y轴坐标"
                    Form.Label3.Visible = True
                    Form.Label3.Text = "绝对Z轴坐标"
                    Form.Label4.Visible = True
                    Form.Label4.Text = "点胶移动速度"
                    Form.Label5.Visible = True
                    Form.Label5.Text = "点胶针号（微米)"
                    Form.Label6.Visible = True
                    Form.Label6.Text = "起始延时"
                    Form.Label7.Visible = True
                    Form.Label7.Text = "Z轴等待点"
                    Form.Label8.Visible = True
                    Form.Label8.Text = "上升斜坡速度"
                    Form.Label9.Visible = True
                    Form.Label9.Text = "下降斜坡高度"
                    Form.Label10.Visible = True
                    Form.Label10.Text = "出胶延时(ms)"
                    Form.Label11.Visible = True
                    Form.Label11.Text = "停胶延时(ms)"
                    Form.Label12.Visible = True
                    Form.Label12.Text = "抬起延时(ms)"
                    Form.Label101.Visible = True
                    Form.Label101.Text = "角度"
                    Form.Label102.Visible = True
                    Form.Label102.Text = "角度"
                    Form.Label103.Visible = True
                    Form.Label103.Text = "角度"
                    Form.Label104.Visible = True
                    Form.Label104.Text = "自动旋转"
                    Form.Label105.Visible = True
                    Form.Label105.Text = "自动点动补偿权重"
                    Form.Label106.Visible = True
                    Form.Label106.Text = "是否包含相机视差"
                    Form.Label107.Visible = True
                    Form.Label107.Text = "角度"
                    Form.Label108.Visible = True
                    Form.Label108.Text = "自动旋转"
                    Form.Label109.Visible = True
                    Form.Label109.Text = "角度"
                    Form.Label110.Visible = True
                    Form.Label110.Text = "速度"
                    Form.Label111.Visible = True
                    Form.Label111.Text = "速度"
                    Form.Label112.Visible = True
                    Form.Label112.Text = "速度"
            End Select
            ' For each input the limits are set before Value, and each Value is passed through
            ' Form.Checked with the stored field.
            Form.MyNumericUpDown1.Visible = True
            Form.MyNumericUpDown1.DecimalPlaces = 4
            Form.MyNumericUpDown1.ZShowText = Form.Label1.Text
            ' X, Y and Z are bounded by the machine limits held in Dis.
            Form.MyNumericUpDown1.Maximum = Form.Dis.X_Max
            Form.MyNumericUpDown1.Minimum = Form.Dis.X_Min
            Form.MyNumericUpDown1.Value = Form.Checked(Form.MyNumericUpDown1, X)
            Form.MyNumericUpDown2.Visible = True
            Form.MyNumericUpDown2.DecimalPlaces = 4
            Form.MyNumericUpDown2.ZShowText = Form.Label2.Text
            Form.MyNumericUpDown2.Maximum = Form.Dis.Y_Max
            Form.MyNumericUpDown2.Minimum = Form.Dis.Y_Min
            Form.MyNumericUpDown2.Value = Form.Checked(Form.MyNumericUpDown2, Y)
            Form.MyNumericUpDown3.Visible = True
            Form.MyNumericUpDown3.DecimalPlaces = 4
            Form.MyNumericUpDown3.ZShowText = Form.Label3.Text
            Form.MyNumericUpDown3.Maximum = Form.Dis.Z_Max
            Form.MyNumericUpDown3.Minimum = Form.Dis.Z_Min
            Form.MyNumericUpDown3.Value = Form.Checked(Form.MyNumericUpDown3, Z)
            Form.MyNumericUpDown4.Visible = True
            Form.MyNumericUpDown4.DecimalPlaces = 3
            Form.MyNumericUpDown4.ZShowText = Form.Label4.Text
            Form.MyNumericUpDown4.Maximum = Form.MaxSpeed
            Form.MyNumericUpDown4.Minimum = 0.01D
            Form.MyNumericUpDown4.Value = Form.Checked(Form.MyNumericUpDown4, Speed)
            Form.MyNumericUpDown5.Visible = True
            Form.MyNumericUpDown5.DecimalPlaces = 0
            Form.MyNumericUpDown5.ZShowText = Form.Label5.Text
            ' ActuateNum ranges from -1 to the last Valve index; with no valves the maximum is -1.
            Form.MyNumericUpDown5.Maximum = Form.Dis.Valve.Count - 1
            Form.MyNumericUpDown5.Minimum = -1
            Form.MyNumericUpDown5.Value = Form.Checked(Form.MyNumericUpDown5, ActuateNum)
            Form.MyNumericUpDown6.Visible = True
            Form.MyNumericUpDown6.DecimalPlaces = 2
            Form.MyNumericUpDown6.ZShowText = Form.Label6.Text
            Form.MyNumericUpDown6.Maximum = 100
            Form.MyNumericUpDown6.Minimum = 0
            ' Value is bounded 0 to 100; in Run, 0 means the valve is never opened.
            Form.MyNumericUpDown6.Value = Form.Checked(Form.MyNumericUpDown6, Value)
            Form.MyNumericUpDown7.Visible = True
            Form.MyNumericUpDown7.DecimalPlaces = 4
            Form.MyNumericUpDown7.ZShowText = Form.Label7.Text
            Form.MyNumericUpDown7.Maximum = Form.Dis.Z_Max
            Form.MyNumericUpDown7.Minimum = Form.Dis.Z_Min
            Form.MyNumericUpDown7.Value = Form.Checked(Form.MyNumericUpDown7, WaitPos)
            Form.MyNumericUpDown8.Visible = True
            Form.MyNumericUpDown8.DecimalPlaces = 3
            Form.MyNumericUpDown8.ZShowText = Form.Label8.Text
            Form.MyNumericUpDown8.Maximum = 100
            ' Slow has a minimum of 0.01, so the slow part of the lift in Run never gets zero
            ' speed.
            Form.MyNumericUpDown8.Minimum = 0.01D
            Form.MyNumericUpDown8.Value = Form.Checked(Form.MyNumericUpDown8, Slow)
            Form.MyNumericUpDown9.Visible = True
            Form.MyNumericUpDown9.DecimalPlaces = 4
            Form.MyNumericUpDown9.ZShowText = Form.Label9.Text
            ' Slow_L goes up to 30; 0 turns off the two-stage lift in Run.
            Form.MyNumericUpDown9.Maximum = 30
            Form.MyNumericUpDown9.Minimum = 0
            Form.MyNumericUpDown9.Value = Form.Checked(Form.MyNumericUpDown9, Slow_L)
            Form.MyNumericUpDown10.Visible = True
            Form.MyNumericUpDown10.DecimalPlaces = 0
            Form.MyNumericUpDown10.ZShowText = Form.Label10.Text
            ' The three delays are whole numbers from 0 to 10000, queued by XT_BufDelay in Run.
            Form.MyNumericUpDown10.Maximum = 10000
            Form.MyNumericUpDown10.Minimum = 0
            Form.MyNumericUpDown10.Value = Form.Checked(Form.MyNumericUpDown10, ON_Delay)
            Form.MyNumericUpDown11.Visible = True
            Form.MyNumericUpDown11.DecimalPlaces = 0
            Form.MyNumericUpDown11.ZShowText = Form.Label11.Text
            Form.MyNumericUpDown11.Maximum = 10000
            Form.MyNumericUpDown11.Minimum = 0
            Form.MyNumericUpDown11.Value = Form.Checked(Form.MyNumericUpDown11, Time)
            Form.MyNumericUpDown12.Visible = True
            Form.MyNumericUpDown12.DecimalPlaces = 0
            Form.MyNumericUpDown12.ZShowText = Form.Label12.Text
            Form.MyNumericUpDown12.Maximum = 10000
            Form.MyNumericUpDown12.Minimum = 0
            Form.MyNumericUpDown12.Value = Form.Checked(Form.MyNumericUpDown12, Up_Delay)
        End Sub
    End Structure
    Partial Public Structure DJ_Delay
        ''' <summary>
        ''' Int16 limits Delay to the range -32768 to 32767.
        ''' </summary>
        Public Delay As Int16
    End Structure
End Class
