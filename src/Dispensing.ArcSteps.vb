' Edits and runs two kinds of dispensing step that share the Dispensing object.
' DJ_Arc_Pass.Data_Update sets up the shared edit form for a pass-point arc step: it sets the
' title, defaults or combo selection, labels in the current language, and numeric inputs bounded
' by the machine limits. DJ_Arc_Cen stores a centre-defined arc: ToObj reads a tab-separated line
' of prefixed fields and ToString writes one back. Run maps the centre and end point into machine
' coordinates, queues a helical move and an optional delay, then leaves EndDot, Dot, Vel, Tag and
' H on the Dispensing object for the steps that follow.
Imports System.Windows.Forms
Imports PLCAP.BaseStructure
Imports NationalInstruments.Vision.Common
Imports System.IO.Ports
Imports Kintai.Trajectory
Imports NationalInstruments.Vision.Acquisition.Imaqdx

Partial Public Class Dispensing
    Partial Public Structure DJ_Arc_Pass





        ''' <summary>
        ''' Called when the edit form opens. Init True means a new step and loads default field
        ''' values. Init False means an existing step, and only the step-type combo is selected. The
        ''' labels and inputs are then filled from this structure's fields either way.
        ''' </summary>
        Friend Sub Data_Update(ByRef Form As DJ_Edit_Form, ByVal init As Boolean)
            Select Case SysLanguage
                Case LanguageEnum.英文
                    ' The suffix is appended, not assigned, so Form.Text must already hold only
                    ' the base title; each further call would add the suffix again.
                    Form.Text = Form.Text & "Multi-Point Arc(Perpendicular to Plate)"
                Case Else
                    Form.Text = Form.Text & "多点成弧（垂直于板）"
            End Select

            If init Then
                Me.Pass_X = 0
                Me.Pass_Y = 0

                ' Pass_Z starts at 1 while every other coordinate starts at 0. Speed 50 is the
                ' same default that DJ_Arc_Cen.ToObj uses.
                Me.Pass_Z = 1
                Me.End_X = 0
                Me.End_Y = 0
                Me.End_Z = 0

                Me.Speed = 50
                Me.EndVel = 0
                Me.EndDelay = 0
            Else
                Select Case SysLanguage
                    Case LanguageEnum.英文
                        ' If the command string is not among the combo items, IndexOf returns -1
                        ' and the combo is left with no selection.
                        Form.ComboBox1.SelectedIndex = Form.ComboBox1.Items.IndexOf(CmdStrE(DJ_Tag.MDot_Line_Arc_90))
                    Case Else
                        Form.ComboBox1.SelectedIndex = Form.ComboBox1.Items.IndexOf(CmdStr(DJ_Tag.MDot_Line_Arc_90))
                End Select
            End If

            ' The two import-position buttons show only when the Dispensing object has ImportEn
            ' set.
            Form.导入位置1.Visible = Form.Dis.ImportEn
            Form.导入位置2.Visible = Form.Dis.ImportEn
            Select Case SysLanguage
                Case LanguageEnum.英文
                    Form.Label1.Visible = True
                    Form.Label1.Text = "Pass X"
                    Form.Label2.Visible = True
                    Form.Label2.Text = "Pass Y"
                    Form.Label3.Visible = True
                    Form.Label3.Text = "Pass Z"
                    Form.Label4.Visible = True
                    Form.Label4.Text = "Speed Coefficient"
                    Form.Label5.Visible = True
                    Form.Label5.Text = "End Velocity Percentage"
                    Form.Label7.Visible = True
                    Form.Label7.Text = "End X"
                    Form.Label8.Visible = True
                    Form.Label8.Text = "End Y"
                    Form.Label9.Visible = True
                    Form.Label9.Text = "End Z"
                    Form.Label10.Visible = True
                    Form.Label10.Text = "End Delay Time"

                Case Else
                    Form.Label1.Visible = True
                    Form.Label1.Text = "通过点X"
                    Form.Label2.Visible = True
                    Form.Label2.Text = "通过点Y"
                    Form.Label3.Visible = True
                    Form.Label3.Text = "通过点Z"
                    Form.Label4.Visible = True
                    Form.Label4.Text = "点胶速度系数"
                    Form.Label5.Visible = True
                    Form.Label5.Text = "终点速度百分比"
                    Form.Label7.Visible = True
                    Form.Label7.Text = "终点X"
                    Form.Label8.Visible = True
                    Form.Label8.Text = "终点Y"
                    Form.Label9.Visible = True
                    Form.Label9.Text = "终点Z"
                    Form.Label10.Visible = True
                    Form.Label10.Text = "停止延时时间"
            End Select
            ' These are the unit labels beside the inputs. Input 6 and its labels are not touched
            ' by this method, so they keep whatever state the form already had.
            Form.Label101.Visible = True
            Form.Label101.Text = ""

            Form.Label102.Visible = True
            Form.Label102.Text = ""

            Form.Label103.Visible = True
            Form.Label103.Text = ""
            Form.Label104.Visible = True
            Form.Label104.Text = "mm"
            Form.Label105.Visible = True
            Form.Label105.Text = "mm"
            Form.Label107.Visible = True
            Form.Label107.Text = ""

            Form.Label108.Visible = True
            Form.Label108.Text = ""

            Form.Label109.Visible = True
            Form.Label109.Text = ""
            Form.Label110.Visible = True
            Form.Label110.Text = "ms"
            ' Each input gets its label text as ZShowText, so the label texts above must be set
            ' first. Maximum and Minimum are set before Value so Form.Checked sees the final
            ' limits. X, Y and Z use the Dis travel limits for that axis.
            Form.MyNumericUpDown1.Visible = True
            Form.MyNumericUpDown1.DecimalPlaces = 4
            Form.MyNumericUpDown1.ZShowText = Form.Label1.Text
            Form.MyNumericUpDown1.Maximum = Form.Dis.X_Max
            Form.MyNumericUpDown1.Minimum = Form.Dis.X_Min
            Form.MyNumericUpDown1.Value = Form.Checked(Form.MyNumericUpDown1, Me.Pass_X)

            Form.MyNumericUpDown2.Visible = True
            Form.MyNumericUpDown2.DecimalPlaces = 4
            Form.MyNumericUpDown2.ZShowText = Form.Label2.Text
            Form.MyNumericUpDown2.Maximum = Form.Dis.Y_Max
            Form.MyNumericUpDown2.Minimum = Form.Dis.Y_Min
            Form.MyNumericUpDown2.Value = Form.Checked(Form.MyNumericUpDown2, Me.Pass_Y)

            Form.MyNumericUpDown3.Visible = True
            Form.MyNumericUpDown3.DecimalPlaces = 4
            Form.MyNumericUpDown3.ZShowText = Form.Label3.Text
            Form.MyNumericUpDown3.Maximum = Form.Dis.Z_Max
            Form.MyNumericUpDown3.Minimum = Form.Dis.Z_Min
            Form.MyNumericUpDown3.Value = Form.Checked(Form.MyNumericUpDown3, Me.Pass_Z)

            Form.MyNumericUpDown4.Visible = True
            Form.MyNumericUpDown4.DecimalPlaces = 3
            Form.MyNumericUpDown4.ZShowText = Form.Label4.Text
            ' The speed coefficient is a percentage of Dis.DJINIT.Vel (see Run). The minimum of
            ' 0.01 keeps the commanded speed above zero.
            Form.MyNumericUpDown4.Maximum = 100
            Form.MyNumericUpDown4.Minimum = 0.01
            Form.MyNumericUpDown4.Value = Form.Checked(Form.MyNumericUpDown4, Me.Speed)

            Form.MyNumericUpDown5.Visible = True
            Form.MyNumericUpDown5.DecimalPlaces = 3
            Form.MyNumericUpDown5.ZShowText = Form.Label5.Text
            ' The end velocity is a percentage of the step speed, so 0 asks the move to end at
            ' rest.
            Form.MyNumericUpDown5.Maximum = 100
            Form.MyNumericUpDown5.Minimum = 0
            Form.MyNumericUpDown5.Value = Form.Checked(Form.MyNumericUpDown5, Me.EndVel)


            Form.MyNumericUpDown7.Visible = True
            Form.MyNumericUpDown7.DecimalPlaces = 4
            Form.MyNumericUpDown7.ZShowText = Form.Label7.Text
            Form.MyNumericUpDown7.Maximum = Form.Dis.X_Max
            Form.MyNumericUpDown7.Minimum = Form.Dis.X_Min
            Form.MyNumericUpDown7.Value = Form.Checked(Form.MyNumericUpDown7, Me.End_X)

            Form.MyNumericUpDown8.Visible = True
            Form.MyNumericUpDown8.DecimalPlaces = 4
            Form.MyNumericUpDown8.ZShowText = Form.Label8.Text
            Form.MyNumericUpDown8.Maximum = Form.Dis.Y_Max
            Form.MyNumericUpDown8.Minimum = Form.Dis.Y_Min
            Form.MyNumericUpDown8.Value = Form.Checked(Form.MyNumericUpDown8, Me.End_Y)

            Form.MyNumericUpDown9.Visible = True
            Form.MyNumericUpDown9.DecimalPlaces = 4
            Form.MyNumericUpDown9.ZShowText = Form.Label9.Text
            Form.MyNumericUpDown9.Maximum = Form.Dis.Z_Max
            Form.MyNumericUpDown9.Minimum = Form.Dis.Z_Min
            Form.MyNumericUpDown9.Value = Form.Checked(Form.MyNumericUpDown9, Me.End_Z)


            Form.MyNumericUpDown10.Visible = True
            Form.MyNumericUpDown10.DecimalPlaces = 0
            Form.MyNumericUpDown10.ZShowText = Form.Label10.Text
            ' The delay is whole milliseconds from 0 to 10000, which fits in the UShort EndDelay
            ' of DJ_Arc_Cen.
            Form.MyNumericUpDown10.Maximum = 10000
            Form.MyNumericUpDown10.Minimum = 0
            Form.MyNumericUpDown10.Value = Form.Checked(Form.MyNumericUpDown10, Me.EndDelay)


        End Sub
    End Structure
    Partial Public Structure DJ_Arc_Cen
        ''' <summary>
        ''' 圆心X
        ''' </summary>
        Public Cen_X As Double
        ''' <summary>
        ''' 圆心Y
        ''' </summary>
        Public Cen_Y As Double
        ''' <summary>
        ''' 方向
        ''' </summary>
        Public Dir As Arc_Dir
        ''' <summary>
        ''' 终点X（mm）
        ''' </summary>
        Public End_X As Double
        ''' <summary>
        ''' 终点Y（mm）
        ''' </summary>
        Public End_Y As Double

        ''' <summary>
        ''' 终点Z（mm）
        ''' </summary>
        Public End_Z As Double


        ''' <summary>
        ''' 速度
        ''' </summary>
        Public Speed As Double
        ''' <summary>
        ''' 终点速度百分比
        ''' </summary>
        Public EndVel As Double
        ''' <summary>
        ''' 停止延长时间，单位：毫秒
        ''' </summary>
        Public EndDelay As UShort
        ''' <summary>
        ''' 圈数
        ''' </summary>
        Public Circle As Short
        ''' <summary>
        ''' 转化为结构体
        ''' </summary>
        ''' <param name="Str">原始点胶数据</param>
        Public Overloads Function ToObj(ByVal Str As String) As Boolean
            ' When the PLC is not running, this returns False before the line is read and leaves
            ' every field as it was.
            If PLC.PLCRun = False Then Return False
            Dim A() As String
            A = Split(Str, vbTab)
            Dim i As Integer


            If A.Length > 0 Then
                Select Case A(0)
                    Case DJ_Tag.DJ_Arc_Cen
                        ' On a matching tag, all fields are reset first. A line without some field
                        ' then gets the default (Dir = Arc_Dir.顺时针, Speed 50, the rest 0) rather
                        ' than a stale value.
                        Me.Cen_X = 0
                        Me.Cen_Y = 0
                        Me.Dir = Arc_Dir.顺时针
                        Me.End_X = 0
                        Me.End_Y = 0
                        Me.End_Z = 0

                        Me.Speed = 50
                        Me.EndVel = 0
                        Me.EndDelay = 0
                        Me.Circle = 0
                        ' Fields after the tag can come in any order. Unknown fields are skipped,
                        ' and a repeated prefix overwrites the earlier value. Select Case True
                        ' takes the first prefix that matches, so a prefix that begins another
                        ' must be tested after it.
                        For i = 1 To A.Length - 1
                            Select Case True
                                Case A(i).StartsWith(DJE_Cen_X)
                                    ' Remove(0, n) strips a fixed count of characters, so each n
                                    ' must equal the length of its prefix constant. With a
                                    ' 6-character prefix followed by "12.5000", "12.5000" is left
                                    ' and is converted to Double. Text that is not numeric throws
                                    ' on conversion.
                                    Me.Cen_X = A(i).Remove(0, 6)
                                Case A(i).StartsWith(DJE_Cen_Y)
                                    Me.Cen_Y = A(i).Remove(0, 6)
                                Case A(i).StartsWith(DJE_Dir)
                                    Me.Dir = A(i).Remove(0, 4)
                                Case A(i).StartsWith(DJE_End_X)
                                    Me.End_X = A(i).Remove(0, 6)
                                Case A(i).StartsWith(DJE_End_Y)
                                    Me.End_Y = A(i).Remove(0, 6)
                                Case A(i).StartsWith(DJE_End_Z)
                                    Me.End_Z = A(i).Remove(0, 6)
                                Case A(i).StartsWith(DJE_Speed)
                                    Me.Speed = A(i).Remove(0, 6)
                                Case A(i).StartsWith(DJE_EndVel)
                                    Me.EndVel = A(i).Remove(0, 7)
                                Case A(i).StartsWith(DJE_EndDelay)
                                    ' EndDelay is a UShort and Circle is a Short, so negative
                                    ' values, values above their range, or non-integer text throw
                                    ' instead of being clamped.
                                    Me.EndDelay = A(i).Remove(0, 9)
                                Case A(i).StartsWith(DJE_Circle)
                                    Me.Circle = A(i).Remove(0, 7)
                            End Select
                        Next
                        ' Returns True once the tag matches, even if none of the fields were
                        ' present.
                        Return True
                    Case Else
                        Return False
                End Select
            Else
                Return False
            End If

        End Function
        ''' <summary>
        ''' 转化为字符
        ''' </summary>
        Public Overrides Function ToString() As String
            ' Fields are joined with tabs after their prefixes. ToObj matches by prefix, so the
            ' field order here does not affect reading back.
            Return Replace(DJ_Tag.DJ_Arc_Cen & "|" & DJE_Cen_X & Format(Cen_X, 4) & "|" & DJE_Cen_Y & Format(Cen_Y, 4) & "|" & DJE_Dir & Dir & "|" & DJE_End_X & Format(End_X, 4) & "|" & DJE_End_Y & Format(End_Y, 4) & "|" & DJE_End_Z & Format(End_Z, 4) & "|" & DJE_Speed & Format(Speed, 3) & "|" & DJE_EndVel & Format(EndVel, 3) & "|" & DJE_EndDelay & EndDelay & "|" & DJE_Circle & Circle, "|", vbTab)
        End Function


        ''' <summary>
        ''' i is this step's index; it is passed to the queued motion and delay and becomes H = i +
        ''' 1 afterwards. The centre and end each get the array offset, then Pos with
        ''' Dis.DJRotate.Angle, then the camera correction and the valve offset.
        ''' </summary>
        Friend Sub Run(ByVal i As Integer, ByRef Dis As Dispensing)

            Dim vMax As Double
            Dim Off As New BaseStructure.XYPosition

            Dim len, An, pAn As Double
            Dim N_Temp1 As XYPosition = New XYPosition
            Dim O_Temp As XYPosition = New XYPosition

            ' The array offset applies only while DJArray has entries, so a single part uses the
            ' stored coordinates as they are.
            If Dis.DJArray.Count > 0 Then
                O_Temp.X = Cen_X + Dis.ArrayX
                O_Temp.Y = Cen_Y + Dis.ArrayY
            Else
                O_Temp.X = Cen_X
                O_Temp.Y = Cen_Y
            End If

            ' Temp1 keeps the transformed centre, which frees O_Temp for reuse with the end point.
            Dim Temp1 As XYPosition = Pos(O_Temp, Dis.DJRotate.Angle)
            If Dis.DJArray.Count > 0 Then
                O_Temp.X = End_X + Dis.ArrayX
                O_Temp.Y = End_Y + Dis.ArrayY
            Else
                O_Temp.X = End_X
                O_Temp.Y = End_Y

            End If

            Dim Temp2 As XYPosition = Pos(O_Temp, Dis.DJRotate.Angle)

            ' Only mark 1 found: shift by X1_p/Y1_p. Only mark 2 found: shift by X2_p/Y2_p. Both
            ' found: rotate about (X1, Y1) by CCD_Pos.C, then shift by X1_p/Y1_p. Neither found:
            ' no camera correction. The valve offset is added in all four cases.
            Select Case True
                Case Dis.CCD_Pos.Complete1 And Not Dis.CCD_Pos.Complete2
                    Temp1.X = Temp1.X + Dis.CCD_Pos.X1_p + Dis.Valve_offset.X
                    Temp1.Y = Temp1.Y + Dis.CCD_Pos.Y1_p + Dis.Valve_offset.Y
                    Dis.EndDot.X = Temp2.X + Dis.CCD_Pos.X1_p + Dis.Valve_offset.X
                    Dis.EndDot.Y = Temp2.Y + Dis.CCD_Pos.Y1_p + Dis.Valve_offset.Y
                Case Dis.CCD_Pos.Complete2 And Not Dis.CCD_Pos.Complete1
                    Temp1.X = Temp1.X + Dis.CCD_Pos.X2_p + Dis.Valve_offset.X
                    Temp1.Y = Temp1.Y + Dis.CCD_Pos.Y2_p + Dis.Valve_offset.Y
                    Dis.EndDot.X = Temp2.X + Dis.CCD_Pos.X2_p + Dis.Valve_offset.X
                    Dis.EndDot.Y = Temp2.Y + Dis.CCD_Pos.Y2_p + Dis.Valve_offset.Y
                Case Dis.CCD_Pos.Complete1 And Dis.CCD_Pos.Complete2
                    Off.X = Temp1.X - Dis.CCD_Pos.X1
                    Off.Y = Temp1.Y - Dis.CCD_Pos.Y1
                    ' The point is turned into polar form about mark 1. If Off = (3, 4), len = 5;
                    ' if Angle gives 0.9273 and C = 0.1, then pAn = 1.0273 and the new offset is
                    ' about (2.58, 4.28). Wrapping An above π by -2π leaves cos and sin unchanged.
                    len = Math.Sqrt(Off.X ^ 2 + Off.Y ^ 2)

                    If len > 0 Then
                        An = Angle(Off, len)

                        If An > Math.PI Then An = An - 2 * Math.PI
                        pAn = An + Dis.CCD_Pos.C
                        N_Temp1.X = len * Math.Cos(pAn)
                        N_Temp1.Y = len * Math.Sin(pAn)
                    Else
                        ' A point sitting on mark 1 stays there under any rotation, so Angle is
                        ' not called for a zero length.
                        N_Temp1.X = 0
                        N_Temp1.Y = 0
                    End If
                    Temp1.X = N_Temp1.X + Dis.CCD_Pos.X1 + Dis.CCD_Pos.X1_p + Dis.Valve_offset.X
                    Temp1.Y = N_Temp1.Y + Dis.CCD_Pos.Y1 + Dis.CCD_Pos.Y1_p + Dis.Valve_offset.Y

                    ' The end point gets the same rotation about mark 1, reusing Off and N_Temp1.
                    ' The centre is already stored in Temp1 by this point.
                    Off.X = Temp2.X - Dis.CCD_Pos.X1
                    Off.Y = Temp2.Y - Dis.CCD_Pos.Y1
                    len = Math.Sqrt(Off.X ^ 2 + Off.Y ^ 2)

                    If len > 0 Then
                        An = Angle(Off, len)

                        If An > Math.PI Then An = An - 2 * Math.PI
                        pAn = An + Dis.CCD_Pos.C
                        N_Temp1.X = len * Math.Cos(pAn)
                        N_Temp1.Y = len * Math.Sin(pAn)
                    Else
                        N_Temp1.X = 0
                        N_Temp1.Y = 0
                    End If
                    Dis.EndDot.X = N_Temp1.X + Dis.CCD_Pos.X1 + Dis.CCD_Pos.X1_p + Dis.Valve_offset.X
                    Dis.EndDot.Y = N_Temp1.Y + Dis.CCD_Pos.Y1 + Dis.CCD_Pos.Y1_p + Dis.Valve_offset.Y
                Case Else
                    Temp1.X = Temp1.X + Dis.Valve_offset.X
                    Temp1.Y = Temp1.Y + Dis.Valve_offset.Y
                    Dis.EndDot.X = Temp2.X + Dis.Valve_offset.X
                    Dis.EndDot.Y = Temp2.Y + Dis.Valve_offset.Y
            End Select
            ' Z gets no rotation or camera correction, only ZRevision and the dispensing height
            ' DisPos_Z.
            Dis.EndDot.Z = End_Z + Dis.ZRevision + Dis.DisPos_Z
            ' For example, DJINIT.Vel 200 with Speed 50 gives vMax 100. EndVel 20 then passes 100
            ' × 20 / 100 = 20 as the end speed.
            vMax = Dis.DJINIT.Vel / 100 * Me.Speed

            ' The helix is given by the corrected centre and end point, the direction and the
            ' number of turns. The start is whatever position the previous step left.
            Dis.XT_Conti_Helix_Center(Temp1, Dis.EndDot, vMax, Me.Dir, Me.Circle, vMax * Me.EndVel / 100, i)

            ' A delay is queued only when EndDelay is above zero. It comes after the move, so the
            ' dwell happens at the end point.
            If Me.EndDelay > 0 Then

                Dis.XT_BufDelay(Me.EndDelay, i, -1)

            End If
            ' Dot takes the rotated end point without camera or valve offsets, while its Z is the
            ' corrected EndDot.Z. EndDot keeps the fully corrected XY.
            Dis.Dot.X = Temp2.X
            Dis.Dot.Y = Temp2.Y
            Dis.Dot.Z = Dis.EndDot.Z
            Dis.Vel = vMax

            ' Tag and H record the step kind and the next index for whatever runs after this step.
            Dis.Tag = DJ_Tag.点胶
            Dis.H = i + 1
        End Sub

    End Structure


End Class
