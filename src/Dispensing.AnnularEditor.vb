' Two command records inside Dispensing. DJ_Annular holds the settings for an annular dispensing
' step, a point pattern plus a circle, and Data_Update loads them into an edit form: it either
' resets them to defaults taken from the Y travel range or selects entry 16 in the command list,
' then labels twelve numeric inputs and fills them from the fields. DJ_AxisRun describes one
' extension-axis move. ToString writes it as tab-separated tagged text, ToObj reads that text
' back, and Run sends the move to the controller, then moves the caller's command index forward.
Imports XT_MotionControlerExtend_Client_Lib

Partial Public Class Dispensing
    Partial Public Structure DJ_Annular
        '***画点
        Public ImageAngle As Double '图像角度
        Public InnerRadius As Double '内半径
        Public OuterRadius As Double '外半径
        Public Speed As Double '速度
        Public Value As Double '阀值
        Public Type As Annular_Type '跑边类型
        '**********画圆
        Public Count As UInt16
        Public Radius As Double
        Public OffsetAngle As Double '查找偏移角度
        Public Angle As Double
        ''' <summary>
        ''' Delay and Time are edited in inputs 11 and 12 as whole numbers from 0 to 10000, shown
        ''' with the "打开延时" and "关闭延时" labels, and both default to 50.
        ''' </summary>
        Public Delay As UInt16
        Public Time As UInt16
        ''' <summary>
        ''' When init is True, every field is overwritten with defaults. When it is False, the
        ''' existing fields are kept and only the command combo box is synced. Both paths then
        ''' relabel and reload the same twelve inputs, so the form shows the field values either
        ''' way.
        ''' </summary>
        Friend Sub Data_Update(ByRef Form As DJ_Edit_Form, init As Boolean)
            If Language.SysLanguage <> Language.LanguageEnum.英文 Then
                Form.Text += "  圆半径："
            Else
                Form.Text += "  Circle Radius:"
            End If
            '***画点
            If init = True Then
                ImageAngle = 0
                ' Defaults scale with the Y travel less 200 in the ratio 1:3:2 for inner radius,
                ' outer radius and circle radius. For example, Y_Max - Y_Min = 500 gives 300, so
                ' InnerRadius = 50, OuterRadius = 150 and Radius = 100.
                InnerRadius = (Form.Dis.Y_Max - Form.Dis.Y_Min - 200) / 6
                OuterRadius = (Form.Dis.Y_Max - Form.Dis.Y_Min - 200) / 2
                Speed = 300
                Value = 1
                Type = Annular_Type.点
                Count = 4
                '************画圆
                Radius = (Form.Dis.Y_Max - Form.Dis.Y_Min - 200) / 3
                OffsetAngle = 0 '查找偏移角度
                Angle = 0
                Delay = 50
                Time = 50
            Else
                If Language.SysLanguage = Language.LanguageEnum.英文 Then
                    ' IndexOf returns -1 when entry 16 is not in the list, and assigning -1 to
                    ' SelectedIndex leaves the combo box with no selection.
                    Form.ComboBox1.SelectedIndex = Form.ComboBox1.Items.IndexOf(CmdStrE(16))
                Else
                    Form.ComboBox1.SelectedIndex = Form.ComboBox1.Items.IndexOf(CmdStr(16))
                End If
            End If
            ' Labels 1 to 12 name the twelve inputs, and labels 101 to 112 show units beside them.
            ' The label text must be set before the input block below, because each input copies
            ' its label text into ZShowText.
            If Language.SysLanguage <> Language.LanguageEnum.英文 Then
                Form.Label1.Visible = True
                Form.Label1.Text = "图像角度"
                Form.Label2.Visible = True
                Form.Label2.Text = "内半径"
                Form.Label3.Visible = True
                Form.Label3.Text = "外半径"
                Form.Label4.Visible = True
                Form.Label4.Text = "速度"
                Form.Label5.Visible = True
                Form.Label5.Text = "跑边类型"
                Form.Label6.Visible = True
                Form.Label6.Text = "阀值"
                Form.Label7.Visible = True
                Form.Label7.Text = "点数"
                Form.Label8.Visible = True
                Form.Label8.Text = "半径"
                Form.Label9.Visible = True
                Form.Label9.Text = "偏移角度"
                Form.Label10.Visible = True
                Form.Label10.Text = "本体角度"
                Form.Label11.Visible = True
                Form.Label11.Text = "打开延时"
                Form.Label12.Visible = True
                Form.Label12.Text = "关闭延时"
                Form.Label101.Visible = True
                Form.Label101.Text = "mm/s"
                Form.Label102.Visible = True
                Form.Label102.Text = "mm"
                Form.Label103.Visible = True
                Form.Label103.Text = "mm"
                Form.Label104.Visible = True
                Form.Label104.Text = "mm/s  纠偏速度："
                Form.Label105.Visible = True
                Form.Label105.Text = "Y扩展轴："
                Form.Label106.Visible = True
                Form.Label106.Text = "mm/s"
                Form.Label107.Visible = True
                Form.Label107.Text = "mm"
                Form.Label108.Visible = True
                Form.Label108.Text = "mm"
                Form.Label109.Visible = True
                Form.Label109.Text = "mm/s"
                Form.Label110.Visible = True
                Form.Label110.Text = "mm/s"
                Form.Label111.Visible = True
                Form.Label111.Text = "ms"
                Form.Label112.Visible = True
                Form.Label112.Text = "mm/s 纠偏速度："
            Else
                Form.Label1.Visible = True
                Form.Label1.Text = "Image Angle"
                Form.Label2.Visible = True
                Form.Label2.Text = "Inner Radius"
                Form.Label3.Visible = True
                Form.Label3.Text = "Outer Radius"
                Form.Label4.Visible = True
                Form.Label4.Text = "Speed"
                Form.Label5.Visible = True
                Form.Label5.Text = "Ran Edge Type"
                Form.Label6.Visible = True
                Form.Label6.Text = "Threshold" '阀值
                Form.Label7.Visible = True
                Form.Label7.Text = "Count"
                Form.Label8.Visible = True
                Form.Label8.Text = "Radius"
                Form.Label9.Visible = True
                Form.Label9.Text = "Offset Angle"
                Form.Label10.Visible = True
                Form.Label10.Text = "Angle"
                Form.Label11.Visible = True
                Form.Label11.Text = "Delay"
                Form.Label12.Visible = True
                Form.Label12.Text = "Open"
                Form.Label101.Visible = True
                Form.Label101.Text = "mm/s"
                Form.Label102.Visible = True
                Form.Label102.Text = "mm"
                Form.Label103.Visible = True
                Form.Label103.Text = "mm"
                Form.Label104.Visible = True
                Form.Label104.Text = "mm/s  纠偏速度："
                Form.Label105.Visible = True
                Form.Label105.Text = "Y External Axis:"
                Form.Label106.Visible = True
                Form.Label106.Text = "mm/s"
                Form.Label107.Visible = True
                Form.Label107.Text = "mm"
                Form.Label108.Visible = True
                Form.Label108.Text = "mm"
                Form.Label109.Visible = True
                Form.Label109.Text = "mm/s"
                Form.Label110.Visible = True
                Form.Label110.Text = "mm/s"
                Form.Label111.Visible = True
                Form.Label111.Text = "ms"
                Form.Label112.Visible = True
                Form.Label112.Text = "mm/s corrective Speed:" '纠偏速度
            End If
            '***画点参数
            Form.MyNumericUpDown1.Visible = True
            Form.MyNumericUpDown1.DecimalPlaces = 4
            Form.MyNumericUpDown1.ZShowText = Form.Label1.Text
            Form.MyNumericUpDown1.Maximum = 360
            Form.MyNumericUpDown1.Minimum = 0
            ' Maximum and Minimum are assigned before Value in every block, so the value is set
            ' against the new bounds rather than whatever range the input held for a previous
            ' command type.
            Form.MyNumericUpDown1.Value = Form.Checked(Form.MyNumericUpDown1, ImageAngle)

            Form.MyNumericUpDown2.Visible = True
            Form.MyNumericUpDown2.DecimalPlaces = 4
            Form.MyNumericUpDown2.ZShowText = Form.Label2.Text
            ' The inner and outer radius limits are half the X travel, while their defaults come
            ' from the Y travel. For example, X_Max - X_Min = 400 caps both at 200.
            Form.MyNumericUpDown2.Maximum = (Form.Dis.X_Max - Form.Dis.X_Min) / 2
            Form.MyNumericUpDown2.Minimum = 0
            Form.MyNumericUpDown2.Value = Form.Checked(Form.MyNumericUpDown2, InnerRadius)

            Form.MyNumericUpDown3.Visible = True
            Form.MyNumericUpDown3.DecimalPlaces = 4
            Form.MyNumericUpDown3.ZShowText = Form.Label3.Text
            Form.MyNumericUpDown3.Maximum = (Form.Dis.X_Max - Form.Dis.X_Min) / 2
            Form.MyNumericUpDown3.Minimum = 0
            Form.MyNumericUpDown3.Value = Form.Checked(Form.MyNumericUpDown3, OuterRadius)

            Form.MyNumericUpDown4.Visible = True
            Form.MyNumericUpDown4.DecimalPlaces = 3
            Form.MyNumericUpDown4.ZShowText = Form.Label4.Text
            ' Speed keeps three decimals and runs from 0.01 up to the form's MaxSpeed, so zero
            ' cannot be entered.
            Form.MyNumericUpDown4.Maximum = Form.MaxSpeed
            Form.MyNumericUpDown4.Minimum = 0.01D
            Form.MyNumericUpDown4.Value = Form.Checked(Form.MyNumericUpDown4, Speed)

            Form.MyNumericUpDown5.Visible = True
            Form.MyNumericUpDown5.DecimalPlaces = 0
            Form.MyNumericUpDown5.ZShowText = Form.Label5.Text
            ' The edge type is edited as a whole number from 0 to 2 and passed through Checked as
            ' the Annular_Type value.
            Form.MyNumericUpDown5.Maximum = 2
            Form.MyNumericUpDown5.Minimum = 0
            Form.MyNumericUpDown5.Value = Form.Checked(Form.MyNumericUpDown5, Type)

            Form.MyNumericUpDown6.Visible = True
            Form.MyNumericUpDown6.DecimalPlaces = 0
            Form.MyNumericUpDown6.ZShowText = Form.Label6.Text
            ' The threshold is limited to 0 or 1.
            Form.MyNumericUpDown6.Maximum = 1
            Form.MyNumericUpDown6.Minimum = 0
            Form.MyNumericUpDown6.Value = Form.Checked(Form.MyNumericUpDown6, Value)

            Form.MyNumericUpDown7.Visible = True
            Form.MyNumericUpDown7.DecimalPlaces = 0
            Form.MyNumericUpDown7.ZShowText = Form.Label7.Text
            Form.MyNumericUpDown7.Maximum = 8
            Form.MyNumericUpDown7.Minimum = 1
            Form.MyNumericUpDown7.Value = Form.Checked(Form.MyNumericUpDown7, Count)
            '************画圆
            Form.MyNumericUpDown8.Visible = True
            Form.MyNumericUpDown8.DecimalPlaces = 4
            Form.MyNumericUpDown8.ZShowText = Form.Label8.Text
            ' The circle radius limit is half of X_Max itself, not half the X range, and its
            ' minimum of 0.1 keeps the radius above zero.
            Form.MyNumericUpDown8.Maximum = Form.Dis.X_Max / 2
            Form.MyNumericUpDown8.Minimum = 0.1D
            Form.MyNumericUpDown8.Value = Form.Checked(Form.MyNumericUpDown8, Radius)

            Form.MyNumericUpDown9.Visible = True
            Form.MyNumericUpDown9.DecimalPlaces = 4
            Form.MyNumericUpDown9.ZShowText = Form.Label9.Text
            Form.MyNumericUpDown9.Maximum = 360
            Form.MyNumericUpDown9.Minimum = 0
            Form.MyNumericUpDown9.Value = Form.Checked(Form.MyNumericUpDown9, OffsetAngle)

            Form.MyNumericUpDown10.Visible = True
            Form.MyNumericUpDown10.DecimalPlaces = 4
            Form.MyNumericUpDown10.ZShowText = Form.Label10.Text
            ' The body angle range is 0 to 90, while the image and offset angles above allow 0 to
            ' 360.
            Form.MyNumericUpDown10.Maximum = 90
            Form.MyNumericUpDown10.Minimum = 0
            Form.MyNumericUpDown10.Value = Form.Checked(Form.MyNumericUpDown10, Angle)

            Form.MyNumericUpDown11.Visible = True
            Form.MyNumericUpDown11.DecimalPlaces = 0
            Form.MyNumericUpDown11.ZShowText = Form.Label11.Text
            Form.MyNumericUpDown11.Maximum = 10000
            Form.MyNumericUpDown11.Minimum = 0
            Form.MyNumericUpDown11.Value = Form.Checked(Form.MyNumericUpDown11, Delay)

            Form.MyNumericUpDown12.Visible = True
            Form.MyNumericUpDown12.DecimalPlaces = 0
            Form.MyNumericUpDown12.ZShowText = Form.Label12.Text
            Form.MyNumericUpDown12.Maximum = 10000
            Form.MyNumericUpDown12.Minimum = 0
            Form.MyNumericUpDown12.Value = Form.Checked(Form.MyNumericUpDown12, Time)

        End Sub
    End Structure
    Partial Public Structure DJ_AxisRun
        Public Num As Short '扩展轴序号
        ''' <summary>
        ''' Run passes Mode to the point move and uses it to choose the trigger's last argument: 1
        ''' for relative and 0 for absolute.
        ''' </summary>
        Public Mode As ExtAxisMode '相对：0  绝对：1
        Public Distance As Double '距离
        Public Speed As Double '速度 //前一句命令的速度
        Public Acc As Double '加速度 //前一句命令的加速度
        ''' <summary>
        ''' Only the value 1 makes Run append a wait for the axis. Any other value skips the wait.
        ''' </summary>
        Public WaitStop As Short '0：不等待 1：等待
        ''' <summary>
        ''' Parses text in the form written by ToString. Fields are separated by tabs, and the first
        ''' field must be "扩展轴命令". Returns False and leaves all fields unchanged when PLC.PLCRun is
        ''' False or the first field does not match.
        ''' </summary>
        Public Function ToObj(ByVal Str As String) As Boolean
            If PLC.PLCRun = True Then
                Dim aa() As String = Split(Str, vbTab)
                ' VB's Split returns at least one element, even for an empty string, so this test
                ' always passes. An empty input then fails the tag match below and returns False.
                If aa.Length > 0 Then
                    Select Case aa(0)
                        Case "扩展轴命令"
                            ' Fields are reset before the tags are read, so any missing tag takes
                            ' these values. For example, "扩展轴命令⇥号2⇥速度50" gives Num 2 and Speed 50,
                            ' with relative mode, distance 0, Acc 5000 and no wait.
                            Num = 0
                            Mode = ExtAxisMode.相对
                            Distance = 0
                            Speed = 10
                            Acc = 5000
                            WaitStop = 0
                            For i As Integer = 1 To aa.Length - 1
                                ' Select Case True runs the first tag whose prefix matches, and
                                ' each Remove count equals that tag's length in characters. Fields
                                ' with unknown tags are ignored.
                                Select Case True
                                    Case aa(i).StartsWith("号")
                                        ' Text after a tag is converted implicitly or through
                                        ' CDbl, so non-numeric text throws instead of returning
                                        ' False.
                                        Num = CDbl(aa(i).Remove(0, 1))
                                    Case aa(i).StartsWith("模式")
                                        Mode = CDbl(aa(i).Remove(0, 2))
                                    Case aa(i).StartsWith("运动距离")
                                        Distance = aa(i).Remove(0, 4)
                                    Case aa(i).StartsWith("速度")
                                        Speed = aa(i).Remove(0, 2)
                                    Case aa(i).StartsWith("加速度")
                                        Acc = aa(i).Remove(0, 3)
                                    Case aa(i).StartsWith("等待完成")
                                        WaitStop = CDbl(aa(i).Remove(0, 4))
                                End Select
                            Next
                            Return True
                        Case Else
                            Return False
                    End Select
                Else
                    Return False
                End If
            Else
                Return False
            End If
        End Function
        ''' <summary>
        ''' Distance, Speed and Acc go through Module1.Format with 2 as the second argument. The tag
        ''' order here is the order ToObj checks, although ToObj does not depend on it.
        ''' </summary>
        Public Overrides Function ToString() As String
            ' Produces the tab-separated text that ToObj reads back. Mode and WaitStop are written
            ' as whole numbers.
            Return "扩展轴命令" & vbTab & "号" & CInt(Num) & vbTab & "模式" & CUInt(Mode) & vbTab & "运动距离" & Module1.Format(Distance, 2) & vbTab & "速度" & Module1.Format(Speed, 2) & vbTab & "加速度" & Module1.Format(Acc, 2) & vbTab & "等待完成" & CInt(WaitStop)
        End Function
        ''' <summary>
        ''' i is the caller's index for this command. It is passed to the wait call, and Dis.H is
        ''' set to i + 1 when the method finishes.
        ''' </summary>
        Friend Sub Run(i As Integer, ByRef Dis As Dispensing)
            ' When the controller holds no curve points, the move is issued at once as a point
            ' move. That branch uses the axis's own Acc and does not cap Speed. Otherwise the move
            ' is attached to the current curve as a triggered axis run.
            If XT_Controler.Get_Curve_Point_Count(Dis.iDMC) = 0 Then
                XTControler.XT_PMove(Dis.AxisExt(Num), Speed, Distance, Dis.AxisExt(Num).Acc, Mode, -1)
            Else
                Select Case Mode
                    Case ExtAxisMode.相对 '0：相对运行
                        ' The commanded speed is capped at the axis's configured Speed. For
                        ' example, a command speed of 80 on an axis set to 50 runs at 50. The
                        ' command's Acc and 20 times Acc are passed alongside it, and
                        ' Axis_Time_Offset is passed divided by 1000.
                        If Speed > Dis.AxisExt(Num).Speed Then
                            XT_Controler.Set_Cur_Trig_Axis_Run(Dis.iDMC, 1, 0, Dis.Axis_Time_Offset / 1000, Dis.AxisExt(Num).ID, Dis.AxisExt(Num).Speed, Acc, Acc * 20, Distance, 1)
                        Else
                            XT_Controler.Set_Cur_Trig_Axis_Run(Dis.iDMC, 1, 0, Dis.Axis_Time_Offset / 1000, Dis.AxisExt(Num).ID, Speed, Acc, Acc * 20, Distance, 1)
                        End If
                    ' The absolute branch matches the relative one except for its last argument, 0
                    ' instead of 1.
                    Case ExtAxisMode.绝对 '1：绝对运行
                        If Speed > Dis.AxisExt(Num).Speed Then
                            XT_Controler.Set_Cur_Trig_Axis_Run(Dis.iDMC, 1, 0, Dis.Axis_Time_Offset / 1000, Dis.AxisExt(Num).ID, Dis.AxisExt(Num).Speed, Acc, Acc * 20, Distance, 0)
                        Else
                            XT_Controler.Set_Cur_Trig_Axis_Run(Dis.iDMC, 1, 0, Dis.Axis_Time_Offset / 1000, Dis.AxisExt(Num).ID, Speed, Acc, Acc * 20, Distance, 0)
                        End If
                End Select
            End If
            If WaitStop = 1 Then
                ' The wait is appended after the move has been issued, so it follows that move in
                ' the controller's command stream. It is tagged with index i.
                XT_Controler.Append_Wait_Axis_State(Dis.iDMC, Dis.AxisExt(Num).ID, 0, i, -1)
            End If
            ' Dis.H is set whether or not a wait was added, so the caller always moves on to the
            ' next command.
            Dis.H = i + 1
        End Sub
    End Structure
End Class
