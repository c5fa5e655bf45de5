' Adds text parsing, text output, editing and motion behaviour to command structures nested in
' Dispensing. Each ToObj parses a comma-separated line whose first token names the command type
' and whose other tokens are Key=value pairs, and ToString writes the same keys back, so a saved
' line goes through both unchanged in meaning. Each Data_Update fills the shared DJ_Edit_Form: it
' either resets the fields to defaults or selects the command's combo index, then relabels and
' bounds the numeric inputs for that command. DJ_Move.Run turns a stored point into a machine
' target using array offsets, the rotation angle, CCD_Pos corrections and the valve offset. It
' then queues a line move on Dis and leaves the position, speed, tag and next index there for the
' following command.
Option Strict Off
Option Explicit On

Imports Basic.Parameter
Imports System.Windows.Forms
Imports Basic

Partial Public Class Dispensing

    Partial Public Structure DJ_Init
        '属性窗口
        Friend Sub Data_Update(ByRef Form As DJ_Edit_Form, ByVal init As Boolean)
            ' Appends a language-dependent suffix to whatever title the form already has.
            Select Case SysLanguage
                Case LanguageEnum.英文
                    Form.Text = Form.Text & "(Initialization)"
                Case Else
                    Form.Text = Form.Text & "(初始化)"
            End Select

            ' With init True the fields get defaults: velocity 100, limit 1, corner radial 0 and
            ' no data init, and the inputs below then show them. Otherwise the existing values are
            ' kept and the type combo is set to index 0, the slot this command uses.
            If init Then
                Vel = 100 '速度
                Altimetry_limit = 1 '高度
                CornerRadial = 0 '拐角半径
                DataInti = Dispensing.DataInit_Type.不初始化
            Else
                Form.ComboBox1.SelectedIndex = 0
            End If
            Select Case SysLanguage
                Case LanguageEnum.英文
                    Form.Label1.Visible = True
                    Form.Label1.Text = "Velocity(mm/s)"
                    Form.Label2.Visible = True
                    Form.Label2.Text = "HeightLimit(mm)"
                    Form.Label3.Visible = True
                    Form.Label3.Text = "CornerRadial(mm)"
                    ' The fourth label and input, for DataInti, are shown only when Dis has a
                    ' camera, but the value is still loaded into the input either way.
                    Form.Label4.Visible = Form.Dis.Camera IsNot Nothing
                    Form.Label4.Text = "DataInit"
                Case Else
                    Form.Label1.Visible = True
                    Form.Label1.Text = "速度(mm/s)"
                    Form.Label2.Visible = True
                    Form.Label2.Text = "胶阀延时(ms)"
                    Form.Label3.Visible = True
                    Form.Label3.Text = "任务加减速"
                    Form.Label4.Visible = Form.Dis.Camera IsNot Nothing
                    Form.Label4.Text = "上一命令记忆"
            End Select
            Form.Label101.Visible = True
            Form.Label101.Text = "但QC模式下无效"
            Form.Label102.Visible = True
            Form.Label102.Text = "前间隙胶阀延时"
            Form.Label103.Visible = True
            Form.Label103.Text = "前间隙胶阀延时"
            Form.Label104.Visible = Form.Dis.Camera IsNot Nothing
            Form.Label104.Text = "0:不初始化/1:删除上一命令"

            Form.MyNumericUpDown1.Visible = True
            Form.MyNumericUpDown1.DecimalPlaces = 3
            Form.MyNumericUpDown1.ZShowText = Form.Label1.Text
            Form.MyNumericUpDown1.Maximum = Form.MaxSpeed
            Form.MyNumericUpDown1.Minimum = 1
            ' Minimum and Maximum are set before Value on every input, so each value is applied
            ' against its new range. Velocity runs from 1 to the form's MaxSpeed.
            Form.MyNumericUpDown1.Value = Form.Checked(Form.MyNumericUpDown1, Vel)

            Form.MyNumericUpDown2.Visible = True
            Form.MyNumericUpDown2.DecimalPlaces = 3
            Form.MyNumericUpDown2.ZShowText = Form.Label2.Text
            Form.MyNumericUpDown2.Maximum = 10
            Form.MyNumericUpDown2.Minimum = 0
            Form.MyNumericUpDown2.Value = Form.Checked(Form.MyNumericUpDown2, Altimetry_limit)

            Form.MyNumericUpDown3.Visible = True
            Form.MyNumericUpDown3.DecimalPlaces = 4
            Form.MyNumericUpDown3.ZShowText = Form.Label3.Text
            Form.MyNumericUpDown3.Maximum = 20
            Form.MyNumericUpDown3.Minimum = 0
            Form.MyNumericUpDown3.Value = Form.Checked(Form.MyNumericUpDown3, CornerRadial)

            Form.MyNumericUpDown4.Visible = Form.Dis.Camera IsNot Nothing
            Form.MyNumericUpDown4.DecimalPlaces = 0
            Form.MyNumericUpDown4.ZShowText = Form.Label4.Text
            Form.MyNumericUpDown4.Maximum = 1
            Form.MyNumericUpDown4.Minimum = 0
            ' The 0..1 range with no decimals matches the two-entry legend in Label104.
            Form.MyNumericUpDown4.Value = Form.Checked(Form.MyNumericUpDown4, DataInti)

        End Sub
    End Structure

    ''' <summary>
    ''' Line-move command. X/Y/Z are in mm and Speed is in mm/s, going by the form labels. EndVel is
    ''' a percentage of Speed at the end of the segment and EndDelay is in ms. Mode 0 is inspection,
    ''' and any other value is dispensing, which adds the valve offset.
    ''' </summary>
    Public Structure DJ_Move
        Dim X As Double
        Dim Y As Double
        Dim Z As Double
        Dim Speed As Double  '移动速度
        Dim EndVel As Double '末尾速度
        Dim EndDelay As UInt16 '延时
        Dim Mode As UInt16
        '解析输入字符串转换为结构体
        Public Function ToObj(ByVal Str As String) As Boolean
            ' Parsing is refused while PLC.PLCRun is False, and the fields are left untouched.
            ' True is returned only when the first comma-separated token equals DJ_ComandStr.
            If PLC.PLCRun = False Then
                Return False
            End If
            Dim PMS() As String = Split(Str, Comma)
            If PMS.Length > 0 Then
                Select Case PMS(0)
                    Case Dispensing.DJ_ComandStr
                        ' All fields are reset before parsing, so a key missing from the line
                        ' takes its default (Speed 50, everything else 0) rather than a previous
                        ' value.
                        X = 0
                        Y = 0
                        Z = 0
                        Speed = 50
                        EndVel = 0
                        EndDelay = 0
                        Mode = 0
                        ' Tokens are matched by prefix, the first matching case wins, unrecognised
                        ' tokens are skipped, and a repeated key overwrites the earlier value.
                        ' CDbl throws on non-numeric text, so a malformed value ends the parse
                        ' with an exception instead of False.
                        For i = 1 To PMS.Length - 1
                            Select Case True
                                Case PMS(i).StartsWith("X=")
                                    X = CDbl(PMS(i).Remove(0, 2))
                                Case PMS(i).StartsWith("Y=")
                                    Y = CDbl(PMS(i).Remove(0, 2))
                                Case PMS(i).StartsWith("Z=")
                                    Z = CDbl(PMS(i).Remove(0, 2))
                                Case PMS(i).StartsWith("Speed=")
                                    Speed = CDbl(PMS(i).Remove(0, 6))
                                Case PMS(i).StartsWith("EndVel=")
                                    EndVel = CDbl(PMS(i).Remove(0, 7))
                                Case PMS(i).StartsWith("EndDelay=")
                                    ' EndDelay and Mode are UInt16, so the Double from CDbl is
                                    ' narrowed implicitly under Option Strict Off. Fractions are
                                    ' rounded to whole numbers, and values outside 0..65535 cannot
                                    ' be stored.
                                    EndDelay = CDbl(PMS(i).Remove(0, 9))
                                Case PMS(i).StartsWith("Mode=")
                                    Mode = CDbl(PMS(i).Remove(0, 5))
                            End Select
                        Next
                        Return True
                End Select
            End If
            Return False
        End Function

        '转换为字符串
        Overrides Function ToString() As String
            ' Writes the same header and keys that ToObj reads: X, Y and Z go through Format with
            ' 4, the speeds with 3, and the two UInt16 fields as plain integers.
            Dim Str As String
            Str = Dispensing.DJ_ComandStr & Comma & "X=" & Format(X, 4) & Comma & "Y=" & Format(Y, 4) & Comma & "Z=" & Format(Z, 4)
            Str = Str & Comma & "Speed=" & Format(Speed, 3)
            Str = Str & Comma & "EndVel=" & Format(EndVel, 3)
            Str = Str & Comma & "EndDelay=" & EndDelay
            Str = Str & Comma & "Mode=" & Mode
            Return Str
        End Function
        ''' <summary>
        ''' Computes the machine target for command index i and queues a line move on Dis. On
        ''' return, Dis.H holds i + 1.
        ''' </summary>
        Friend Sub Run(ByVal i As Integer, ByRef Dis As Dispensing)
            Dim Vel As Double
            Dim B As XYPosition : B = Nothing
            Dim NewDot As XYPosition : NewDot = Nothing
            Dim Temp As XYPosition = Nothing
            Dim L As Double
            Dim AngleAB As Double
            Dim C As Double

            ' When an array is defined, the offsets from Dis.ArrayX and Dis.ArrayY are added
            ' before rotation, so every array copy shares one stored point.
            If Dis.DJArray.Count > 0 Then
                Temp.X = X + Dis.ArrayX()
                Temp.Y = Y + Dis.ArrayY()
            Else
                Temp.X = X
                Temp.Y = Y
            End If
            ' Dot is the offset point passed through Pos with the DJRotate angle, and every later
            ' correction starts from it.
            Dim Dot As XYPosition = Pos(Temp, Dis.DJRotate.Angle)
            Select Case Mode
                Case 0 '检测
                    ' Only mark 1 complete adds X1_p/Y1_p, and only mark 2 adds X2_p/Y2_p. Both
                    ' complete rotates Dot about (X1, Y1) by CCD_Pos.C, then adds X1_p/Y1_p.
                    ' Neither leaves Dot as is.
                    Select Case True
                        Case Dis.CCD_Pos.Complete1 = True And Dis.CCD_Pos.Complete2 = False
                            Dis.EndDot.X = Dot.X + Dis.CCD_Pos.X1_p
                            Dis.EndDot.Y = Dot.Y + Dis.CCD_Pos.Y1_p
                        Case Dis.CCD_Pos.Complete2 = True And Dis.CCD_Pos.Complete1 = False
                            Dis.EndDot.X = Dot.X + Dis.CCD_Pos.X2_p
                            Dis.EndDot.Y = Dot.Y + Dis.CCD_Pos.Y2_p
                        Case Dis.CCD_Pos.Complete1 = True And Dis.CCD_Pos.Complete2 = True
                            ' B is Dot relative to (X1, Y1), and the point is rebuilt at the same
                            ' distance L but at angle AngleAB + C. Example: Dot (11, 0), X1 10, Y1
                            ' 0 and C π/2 give B (1, 0) and L 1. If Angle returns 0 for that
                            ' direction, NewDot is (0, 1) and EndDot is (10, 1) plus X1_p/Y1_p.
                            B.X = Dot.X - Dis.CCD_Pos.X1
                            B.Y = Dot.Y - Dis.CCD_Pos.Y1
                            L = Math.Sqrt(B.X ^ 2 + B.Y ^ 2)
                            ' Zero length means Dot lies exactly on (X1, Y1). Angle is skipped and
                            ' NewDot stays at the origin, so EndDot becomes (X1, Y1) plus the
                            ' shift.
                            If L > 0 Then
                                AngleAB = Angle(B, L)
                                ' Angles above π are moved down by 2π. Since Cos and Sin repeat
                                ' every 2π, NewDot comes out the same either way.
                                If AngleAB > Math.PI Then
                                    AngleAB = AngleAB - Math.PI * 2
                                End If
                                C = AngleAB + Dis.CCD_Pos.C
                                NewDot.X = L * Math.Cos(C)
                                NewDot.Y = L * Math.Sin(C)
                            Else
                                NewDot.X = 0
                                NewDot.Y = 0
                            End If
                            Dis.EndDot.X = NewDot.X + Dis.CCD_Pos.X1 + Dis.CCD_Pos.X1_p
                            Dis.EndDot.Y = NewDot.Y + Dis.CCD_Pos.Y1 + Dis.CCD_Pos.Y1_p
                        Case Else
                            Dis.EndDot.X = Dot.X
                            Dis.EndDot.Y = Dot.Y
                    End Select
                Case Else

                    ' Same four cases as inspection mode, but Valve_offset is added to every
                    ' result.
                    Select Case True
                        Case Dis.CCD_Pos.Complete1 = True And Dis.CCD_Pos.Complete2 = False
                            Dis.EndDot.X = Dot.X + Dis.CCD_Pos.X1_p + Dis.Valve_offset.X
                            Dis.EndDot.Y = Dot.Y + Dis.CCD_Pos.Y1_p + Dis.Valve_offset.Y
                        Case Dis.CCD_Pos.Complete2 = True And Dis.CCD_Pos.Complete1 = False
                            Dis.EndDot.X = Dot.X + Dis.CCD_Pos.X2_p + Dis.Valve_offset.X
                            Dis.EndDot.Y = Dot.Y + Dis.CCD_Pos.Y2_p + Dis.Valve_offset.Y
                        Case Dis.CCD_Pos.Complete1 = True And Dis.CCD_Pos.Complete2 = True
                            B.X = Dot.X - Dis.CCD_Pos.X1
                            B.Y = Dot.Y - Dis.CCD_Pos.Y1
                            L = Math.Sqrt(B.X ^ 2 + B.Y ^ 2)
                            If L > 0 Then
                                AngleAB = Angle(B, L)
                                If AngleAB > Math.PI Then
                                    AngleAB = AngleAB - Math.PI * 2
                                End If
                                C = AngleAB + Dis.CCD_Pos.C
                                NewDot.X = L * Math.Cos(C)
                                NewDot.Y = L * Math.Sin(C)
                            Else
                                NewDot.X = 0
                                NewDot.Y = 0
                            End If
                            Dis.EndDot.X = NewDot.X + Dis.CCD_Pos.X1 + Dis.CCD_Pos.X1_p + Dis.Valve_offset.X
                            Dis.EndDot.Y = NewDot.Y + Dis.CCD_Pos.Y1 + Dis.CCD_Pos.Y1_p + Dis.Valve_offset.Y
                        Case Else
                            Dis.EndDot.X = Dot.X + Dis.Valve_offset.X
                            Dis.EndDot.Y = Dot.Y + Dis.Valve_offset.Y
                    End Select

            End Select
            ' Z gets no array, rotation, camera or valve correction.
            Dis.EndDot.Z = Z
            Vel = Speed
            Dis.Curve_Param(False) '曲线参数
            ' End velocity is a percentage of Speed: Speed 50 with EndVel 20 gives 50 * 20 / 100 =
            ' 10 at the segment end.
            Dis.XT_Conti_Lines(Dis.EndDot, Vel, Vel * EndVel / 100, i) '添加直线
            ' EndDelay is tested first: a delay is queued and then the buffer is run, whatever
            ' EndVel is. Without a delay, the buffer runs only when the move ends at zero speed.
            ' With EndVel above zero and no delay, XT_Run is not called here and the segment stays
            ' queued.
            Select Case True
                Case EndDelay > 0
                    Dis.XT_BufDelay(EndDelay, i, -1) '间隙Delay
                    Dis.XT_Run()
                Case EndVel = 0
                    Dis.XT_Run()
            End Select

            ' Dis.Dot keeps the rotated point before camera and valve corrections, with Z from the
            ' target, while Dis.EndDot keeps the corrected target.
            Dis.Dot.X = Dot.X
            Dis.Dot.Y = Dot.Y
            Dis.Dot.Z = Dis.EndDot.Z
            Dis.Vel = Vel
            '指示标记
            Select Case Mode
                ' The tag follows the same Mode split as the position: 0 marks inspection,
                ' anything else dispensing.
                Case 0
                    Dis.Tag = DJ_Tag.检测
                Case Else
                    Dis.Tag = DJ_Tag.点胶
            End Select
            Dis.H = i + 1
        End Sub
        '属性窗口
        Friend Sub Data_Update(ByRef Form As DJ_Edit_Form, ByVal init As Boolean)
            ' Title suffix is appended as in DJ_Init.
            Select Case SysLanguage
                Case LanguageEnum.英文
                    Form.Text = Form.Text & "(Move)"
                Case Else
                    Form.Text = Form.Text & "(搬动)"
            End Select

            ' These defaults match the ones ToObj sets before parsing, so a new command and a
            ' parsed line with no keys hold the same values. Otherwise combo index 1 is selected
            ' for this command type.
            If init Then
                X = 0
                Y = 0
                Z = 0
                Speed = 50
                EndVel = 0
                EndDelay = 0
                Mode = 0
            Else
                Form.ComboBox1.SelectedIndex = 1
            End If
            ' The import-position control is shown only when Dis.ImportEn is set.
            Form.导入位置1.Visible = Form.Dis.ImportEn
            Select Case SysLanguage
                Case LanguageEnum.英文
                    Form.Label1.Visible = True
                    Form.Label1.Text = "X(mm)"
                    Form.Label2.Visible = True
                    Form.Label2.Text = "Y(mm)"
                    Form.Label3.Visible = True
                    Form.Label3.Text = "Z(mm)"
                    Form.Label4.Visible = True
                    Form.Label4.Text = "Speed(mm/s)"
                    Form.Label5.Visible = True
                    Form.Label5.Text = "End Velocity(%)"
                    Form.Label6.Visible = True
                    Form.Label6.Text = "End Glue Delay(ms)"
                    Form.Label7.Visible = True
                    Form.Label7.Text = "Mode"
                    Form.Label107.Visible = True
                    Form.Label107.Text = "0:inspection/1:Dispensin"
                Case Else
                    Form.Label1.Visible = True
                    Form.Label1.Text = "X(mm)"
                    Form.Label2.Visible = True
                    Form.Label2.Text = "Y(mm)"
                    Form.Label3.Visible = True
                    Form.Label3.Text = "Z(mm)"
                    Form.Label4.Visible = True
                    Form.Label4.Text = "速度(mm/s)"
                    Form.Label5.Visible = True
                    Form.Label5.Text = "末速(%)"
                    Form.Label6.Visible = True
                    Form.Label6.Text = "胶阀延时(ms)"
                    Form.Label7.Visible = True
                    Form.Label7.Text = "模式"
                    Form.Label107.Visible = True
                    Form.Label107.Text = "0:检测/1:点胶"
            End Select
            Form.Label101.Visible = True
            Form.Label101.Text = "前间隙胶阀延时"
            Form.Label102.Visible = True
            Form.Label102.Text = "前间隙胶阀延时"
            Form.Label103.Visible = True
            Form.Label103.Text = "前间隙胶阀延时"
            Form.Label104.Visible = True
            Form.Label104.Text = "但QC模式下无效"
            Form.Label105.Visible = True
            Form.Label105.Text = "来自Trans"
            Form.Label106.Visible = True
            Form.Label106.Text = "最近"

            Form.MyNumericUpDown1.Visible = True
            Form.MyNumericUpDown1.DecimalPlaces = 4
            Form.MyNumericUpDown1.ZShowText = Form.Label1.Text
            ' The X, Y and Z inputs are bounded by the axis limits held on Dis.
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
            Form.MyNumericUpDown4.Minimum = 1
            Form.MyNumericUpDown4.Value = Form.Checked(Form.MyNumericUpDown4, Speed)

            Form.MyNumericUpDown5.Visible = True
            Form.MyNumericUpDown5.DecimalPlaces = 3
            Form.MyNumericUpDown5.ZShowText = Form.Label5.Text
            ' The 0..100 range fits the percentage that Run divides by 100.
            Form.MyNumericUpDown5.Maximum = 100
            Form.MyNumericUpDown5.Minimum = 0
            Form.MyNumericUpDown5.Value = Form.Checked(Form.MyNumericUpDown5, EndVel)

            Form.MyNumericUpDown6.Visible = True
            Form.MyNumericUpDown6.DecimalPlaces = 0
            Form.MyNumericUpDown6.ZShowText = Form.Label6.Text
            ' A delay of 0..10000 in whole numbers fits the UInt16 EndDelay.
            Form.MyNumericUpDown6.Maximum = 10000
            Form.MyNumericUpDown6.Minimum = 0
            Form.MyNumericUpDown6.Value = Form.Checked(Form.MyNumericUpDown6, EndDelay)

            Form.MyNumericUpDown7.Visible = True
            Form.MyNumericUpDown7.DecimalPlaces = 0
            Form.MyNumericUpDown7.ZShowText = Form.Label7.Text
            ' Mode is limited to 0 or 1, matching the legend in Label107, although Run treats any
            ' non-zero value as dispensing.
            Form.MyNumericUpDown7.Maximum = 1
            Form.MyNumericUpDown7.Minimum = 0
            Form.MyNumericUpDown7.Value = Form.Checked(Form.MyNumericUpDown7, Mode)

        End Sub
    End Structure

    Partial Public Structure DJ_Start
        '解析输入字符串转换为结构体
        Function ToObj(ByVal Str As String) As Boolean
            ' Follows DJ_Move.ToObj: parsing is refused while PLCRun is False, and True is
            ' returned only for the DJ_Start_Str header.
            If PLC.PLCRun = False Then
                Return False
            End If
            Dim PMS() As String = Split(Str, Comma)
            If PMS.Length > 0 Then
                Select Case PMS(0)
                    Case Dispensing.DJ_Start_Str
                        ' Fields are reset first (position 0, Speed 300, Start_Delay 50), so
                        ' missing keys keep these values.
                        X = 0
                        Y = 0
                        Z = 0
                        Speed = 300
                        Start_Delay = 50
                        For i = 1 To PMS.Length - 1
                            Select Case True
                                Case PMS(i).StartsWith("X=")
                                    X = CDbl(PMS(i).Remove(0, 2))
                                Case PMS(i).StartsWith("Y=")
                                    Y = CDbl(PMS(i).Remove(0, 2))
                                Case PMS(i).StartsWith("Z=")
                                    Z = CDbl(PMS(i).Remove(0, 2))
                                Case PMS(i).StartsWith("Speed=")
                                    Speed = CDbl(PMS(i).Remove(0, 6))
                                ' The prefix length of 12 matches "Start_Delay=". A non-numeric
                                ' value makes CDbl throw.
                                Case PMS(i).StartsWith("Start_Delay=")
                                    Start_Delay = CDbl(PMS(i).Remove(0, 12))
                            End Select
                        Next
                        Return True
                End Select
            End If
            Return False
        End Function
        '转换为字符串
        Overrides Function ToString() As String
            Dim Str As String
            ' Emits the keys that ToObj reads back, with Start_Delay written without Format.
            Str = Dispensing.DJ_Start_Str & Comma & "X=" & Format(X, 4) & Comma & "Y=" & Format(Y, 4) & Comma & "Z=" & Format(Z, 4)
            Str = Str & Comma & "Speed=" & Format(Speed, 3)
            Str = Str & Comma & "Start_Delay=" & Start_Delay
            Return Str
        End Function

    End Structure

End Class
