' Defines three schedule commands nested in Dispensing: a direct input wait, a wait for an axis
' state, and a three-point arc move. Each Run either calls the controller at once (when Ext is
' set) or appends the step to the buffered motion list through Dis with the row number i. It then
' sets Dis.H to i + 1 so the scheduler moves on to the next row. Data_Update fills the shared
' DJ_Edit_Form controls for the command. ToObj and ToString convert a command to and from
' tab-separated "prefix：value" fields. The arc's Run also writes its corrected end point into
' Dis.EndDot and Dis.Dot, where later steps can read it.
Imports PLCAP.Base
Imports PLCAP.BaseStructure
Imports System.Math
Imports Kintai.Repository
Partial Public Class Dispensing


    ''' <summary>
    ''' 直接輸入口
    ''' </summary>
    Partial Public Structure DJ_In
        ''' <summary>
        ''' 執行排程指令
        ''' </summary>
        ''' <param name="i">排程行號</param>
        ''' <param name="Dis">參數物件</param>
        Friend Sub Run(i As Integer, ByRef Dis As Dispensing, Ext As Boolean)
            ' Ext chooses direct controller calls; otherwise the input check is queued with the
            ' schedule row so it runs in order with the other buffered steps.
            If Ext Then

                ' Four cases: the raw call follows the wanted level for NO inputs and is inverted
                ' for NC inputs. For example, ON_Off = 0 on an NC input calls TILLIO. If ON_Off is
                ' neither 0 nor 1, or the type is neither NO nor NC, no case matches and nothing
                ' is sent.
                Select Case True
                    Case ((ON_Off = 0) And (Dis.XIn(InNum).Type = XTControler.Unit_Type.NO))
                        Call XT_MotionControler_Client_Lib.XT_Controler.TILLIO_NEG(Dis.iDMC, Dis.XIn(InNum).ID)
                    Case ((ON_Off = 0) And (Dis.XIn(InNum).Type = XTControler.Unit_Type.NC))
                        Call XT_MotionControler_Client_Lib.XT_Controler.TILLIO(Dis.iDMC, Dis.XIn(InNum).ID)
                    Case ((ON_Off = 1) And (Dis.XIn(InNum).Type = XTControler.Unit_Type.NO))
                        Call XT_MotionControler_Client_Lib.XT_Controler.TILLIO(Dis.iDMC, Dis.XIn(InNum).ID)
                    Case ((ON_Off = 1) And (Dis.XIn(InNum).Type = XTControler.Unit_Type.NC))
                        Call XT_MotionControler_Client_Lib.XT_Controler.TILLIO_NEG(Dis.iDMC, Dis.XIn(InNum).ID)
                End Select
            Else
                ' Only ON_Off = 1 waits for True; every other value, not just 0, waits for False.
                If ON_Off = 1 Then
                    Call Dis.XT_Input_IO(Dis.XIn(InNum).ID, True, i, -1)
                Else
                    Call Dis.XT_Input_IO(Dis.XIn(InNum).ID, False, i, -1)
                End If
            End If
            ' Advancing H hands control to the next schedule row; without it the same row would
            ' run again.
            Dis.H = i + 1
        End Sub
        ''' <summary>
        ''' Appends the command name to the form title, sets or restores the fields, then shows and
        ''' bounds the two numeric editors.
        ''' </summary>
        Friend Sub Data_Update(ByRef Form As DJ_Edit_Form, init As Boolean)
            '編輯介面初始化
            Select Case SysLanguage
                Case LanguageEnum.英文
                    Form.Text = (Form.Text & " Single point output")
                Case Else
                    Form.Text = (Form.Text & "直接輸入口")
            End Select
            ' A new command starts on input 0 waiting for the on state; an existing command keeps
            ' its values and selects entry 10 of the command list instead.
            If init Then
                Me.InNum = 0
                Me.ON_Off = 1
            Else
                Select Case SysLanguage
                    Case LanguageEnum.英文
                        Form.ComboBox1.SelectedIndex = Form.ComboBox1.Items.IndexOf(CmdStrE(10))
                    Case Else
                        Form.ComboBox1.SelectedIndex = Form.ComboBox1.Items.IndexOf(CmdStr(10))
                End Select

            End If
            Select Case SysLanguage
                Case LanguageEnum.英文
                    With Form
                        .Label1.Visible = True
                        .Label1.Text = "Input interface"
                        .Label2.Visible = True
                        .Label2.Text = "Close/Open"
                        .Label102.Visible = True
                        .Label102.Text = "Logic Delay"
                    End With
                Case Else
                    With Form
                        .Label1.Visible = True
                        .Label1.Text = "输入接口"
                        .Label2.Visible = True
                        .Label2.Text = "关/开"
                        .Label102.Visible = True
                        .Label102.Text = "延时逻辑"
                    End With
            End Select
            With Form
                .MyNumericUpDown1.Visible = True
                .MyNumericUpDown1.DecimalPlaces = 0
                .MyNumericUpDown1.ZShowText = .Label1.Text
                ' The range is 0 to XIn.Count - 1, so every index the editor can produce is valid
                ' for Dis.XIn(InNum) in Run.
                .MyNumericUpDown1.Maximum = Form.Dis.XIn.Count - 1
                .MyNumericUpDown1.Minimum = 0
                ' The stored value goes through Form.Checked before it is assigned to the control.
                .MyNumericUpDown1.Value = .Checked(.MyNumericUpDown1, Me.InNum)
                .MyNumericUpDown2.Visible = True
                .MyNumericUpDown2.DecimalPlaces = 0
                .MyNumericUpDown2.ZShowText = .Label2.Text
                .MyNumericUpDown2.Maximum = 1
                .MyNumericUpDown2.Minimum = 0
                .MyNumericUpDown2.Value = .Checked(.MyNumericUpDown2, Me.ON_Off)
            End With
        End Sub
    End Structure
    ''' <summary>
    ''' 等待軸指定狀態指令
    ''' </summary>
    Public Structure DJ_AxisWait
        ''' <summary>
        ''' Num indexes Dis.AxisExt; the editor limits State to 0 or 1.
        ''' </summary>
        Public Num As UShort '軸編號
        Public State As UShort '軸狀態
        ''' <summary>
        ''' 屬性代碼解析
        ''' </summary>
        ''' <param name="Str">屬性代碼</param>
        ''' <returns></returns>
        Public Function ToObj(Str As String) As Boolean

            ' When the PLC is not running, parsing stops here and leaves the fields unchanged.
            If Not PLC.PLCRun Then Return False
            Dim s() As String = Split(Str, vbTab)
            If s.Length > 0 Then
                ' The first tab field names the command; any other name returns False so another
                ' command type can try the line.
                Select Case s(0)
                    Case "等待轴到位"
                        ' Both fields are reset first, so a field missing from the line ends up as
                        ' 0.
                        Me.Num = 0
                        Me.State = 0
                        For i As Integer = 1 To s.Length - 1
                            Select Case True
                                Case s(i).StartsWith("完整轴号：")
                                    ' Remove(0, 5) strips the five-character prefix. The remainder
                                    ' is converted implicitly to UShort, so a non-numeric or
                                    ' negative value throws instead of returning False.
                                    Me.Num = s(i).Remove(0, 5)
                                Case s(i).StartsWith("到位状态：")
                                    Me.State = s(i).Remove(0, 5)
                            End Select
                        Next
                        Return True
                    Case Else
                        Return False
                End Select
            Else
                Return False
            End If
        End Function
        ''' <summary>
        ''' 列印
        ''' </summary>
        ''' <returns></returns>
        Public Overrides Function ToString() As String
            ' The fields are written State first, but ToObj matches them by prefix, so the order
            ' does not affect parsing.
            Return "等待轴到位" & vbTab & "到位状态：" & Me.State & vbTab & "完整轴号：" & Me.Num
        End Function
        ''' <summary>
        ''' 執行排程指令
        ''' </summary>
        ''' <param name="i">排程行號</param>
        ''' <param name="Dis">參數物件</param>
        Friend Sub Run(i As Integer, ByRef Dis As Dispensing, Ext As Boolean)
            ' Ext calls TILLSTOP on the axis controller ID at once; the buffered path queues a
            ' wait for that axis to reach State, tagged with row i.
            If Ext Then
                Call XT_MotionControler_Client_Lib.XT_Controler.TILLSTOP(Dis.iDMC, Dis.AxisExt(Me.Num).ID)
            Else
                Call XT_MotionControlerExtend_Client_Lib.XT_Controler.Append_Wait_Axis_State(Dis.iDMC, Dis.AxisExt(Me.Num).ID, Me.State, i, -1)
            End If

            Dis.H = i + 1
        End Sub

        Friend Sub Data_Update(ByRef Form As DJ_Edit_Form, init As Boolean)
            '編輯介面初始化
            Select Case SysLanguage
                Case LanguageEnum.英文
                    Form.Text = (Form.Text & " Wait for the axis to reach the state")
                Case Else
                    Form.Text = (Form.Text & "等待轴到位")
            End Select
            ' A new command defaults to axis 0, state 0; an existing one selects entry 11 of the
            ' command list.
            If init Then
                Me.State = 0
                Me.Num = 0
            Else
                Select Case SysLanguage
                    Case LanguageEnum.英文
                        Form.ComboBox1.SelectedIndex = Form.ComboBox1.Items.IndexOf(CmdStrE(11))
                    Case Else
                        Form.ComboBox1.SelectedIndex = Form.ComboBox1.Items.IndexOf(CmdStr(11))

                End Select
            End If
            Select Case SysLanguage
                Case LanguageEnum.英文
                    With Form
                        .Label1.Visible = True
                        .Label1.Text = "Input state"
                        .Label2.Visible = True
                        .Label2.Text = "Axis No"
                        .Label101.Visible = True
                        .Label101.Text = "Partial axis number"
                    End With
                Case Else

                    With Form
                        .Label1.Visible = True
                        .Label1.Text = "输入状态"
                        .Label2.Visible = True
                        .Label2.Text = "轴编号"
                        .Label101.Visible = True
                        .Label101.Text = "部分轴号"
                    End With
            End Select
            With Form
                .MyNumericUpDown1.Visible = True
                .MyNumericUpDown1.DecimalPlaces = 0
                .MyNumericUpDown1.ZShowText = .Label1.Text
                ' Editor 1 holds State (0 or 1) and editor 2 holds Num. This is the reverse of
                ' DJ_In, where editor 1 is the index.
                .MyNumericUpDown1.Maximum = 1
                .MyNumericUpDown1.Minimum = 0
                .MyNumericUpDown1.Value = .Checked(.MyNumericUpDown1, Me.State)
                .MyNumericUpDown2.Visible = True
                .MyNumericUpDown2.DecimalPlaces = 0
                .MyNumericUpDown2.ZShowText = .Label2.Text
                ' Capping at AxisExt.Count - 1 keeps Dis.AxisExt(Me.Num) in range when Run
                ' executes.
                .MyNumericUpDown2.Maximum = Form.Dis.AxisExt.Count - 1
                .MyNumericUpDown2.Minimum = 0
                .MyNumericUpDown2.Value = .Checked(.MyNumericUpDown2, Me.Num)
            End With
        End Sub
    End Structure
    ''' <summary>
    ''' 圆弧插补指令
    ''' </summary>
    Partial Public Structure DJ_Arc_Pass
        ''' <summary>
        ''' Pass_* is the intermediate point the arc goes through; End_* is where it stops.
        ''' </summary>
        Public Pass_X As Double '通過點
        Public Pass_Y As Double '通過點
        Public Pass_Z As Double '通過點
        Public End_X As Double '終點
        Public End_Y As Double '終點
        Public End_Z As Double '終點
        ''' <summary>
        ''' Speed is a percentage of Dis.DJINIT.Vel, and EndVel is a percentage of the resulting
        ''' speed (see Run).
        ''' </summary>
        Public Speed As Double '動作速度
        Public EndVel As Double '终点速度
        ''' <summary>
        ''' EndDelay is a buffered pause after the arc; 0 adds no pause.
        ''' </summary>
        Public EndDelay As UShort '等待延時
        ''' <summary>
        ''' 屬性代碼解析
        ''' </summary>
        ''' <param name="Str">屬性代碼</param>
        ''' <returns></returns>
        Public Function ToObj(Str As String) As Boolean

            If Not PLC.PLCRun Then Return False
            Dim s() As String = Split(Str, vbTab)
            If s.Length > 0 Then
                Select Case s(0)
                    Case "圆弧"
                        ' Defaults used for any field the line leaves out: pass point (1, 1, 0),
                        ' end point at the origin, speed 50, no end speed, no delay.
                        Me.Pass_X = 1
                        Me.Pass_Y = 1
                        Me.Pass_Z = 0
                        Me.End_X = 0
                        Me.End_Y = 0
                        Me.End_Z = 0
                        Me.Speed = 50
                        Me.EndVel = 0
                        Me.EndDelay = 0
                        For i As Integer = 1 To s.Length - 1
                            Select Case True
                                ' These prefixes are five characters long, including the
                                ' full-width colon, which matches Remove(0, 5). The values convert
                                ' implicitly to Double.
                                Case s(i).StartsWith("间隙点X：")
                                    Me.Pass_X = s(i).Remove(0, 5)
                                Case s(i).StartsWith("间隙点Y：")
                                    Me.Pass_Y = s(i).Remove(0, 5)
                                Case s(i).StartsWith("间隙点Z：")
                                    Me.Pass_Z = s(i).Remove(0, 5)
                                ' The end-point prefixes are four characters long, so four are
                                ' removed.
                                Case s(i).StartsWith("终点X：")
                                    Me.End_X = s(i).Remove(0, 4)
                                Case s(i).StartsWith("终点Y：")
                                    Me.End_Y = s(i).Remove(0, 4)
                                Case s(i).StartsWith("终点Z：")
                                    Me.End_Z = s(i).Remove(0, 4)
                                Case s(i).StartsWith("速度：")
                                    Me.Speed = s(i).Remove(0, 3)
                                Case s(i).StartsWith("终点速度：")
                                    Me.EndVel = s(i).Remove(0, 5)
                                Case s(i).StartsWith("时间间隔：")
                                    Me.EndDelay = s(i).Remove(0, 5)
                            End Select
                        Next
                        Return True
                    Case Else
                        Return False
                End Select
            Else
                Return False
            End If
        End Function
        ''' <summary>
        ''' 列印
        ''' </summary>
        ''' <returns></returns>
        Public Overrides Function ToString() As String
            ' The text is built with full-width commas, and every comma is then replaced by a tab.
            ' This gives the tab-separated form that ToObj splits on.
            Return Replace("圆弧，间隙点X：" & Format(Me.Pass_X, 4) & "，间隙点Y：" & Format(Me.Pass_Y, 4) & "，间隙点Z：" & Format(Me.Pass_Z, 4) &
                "，终点X：" & Format(Me.End_X, 4) & "，终点Y：" & Format(Me.End_Y, 4) & "，终点Z：" & Format(Me.End_Z, 4) &
                "，速度：" & Format(Me.Speed, 3) &
                "，终点速度：" & Format(Me.EndVel, 3) &
                "，时间间隔：" & Me.EndDelay, "，", vbTab)
        End Function
        ''' <summary>
        ''' 執行排程指令
        ''' </summary>
        ''' <param name="i">排程行號</param>
        ''' <param name="Dis">參數物件</param>
        Friend Sub Run(i As Integer, ByRef Dis As Dispensing)
            Dim V As Double
            Dim Arc_Pos As New XYZPosition
            Dim CCD_Dot As New XYPosition
            Dim Tem_Dot1 As New XYPosition
            Dim Sita As Double
            Dim Sita2 As Double
            Dim L As Double
            Dim P_Dot1 As New XYPosition
            Dim P_Dot2 As New XYPosition
            Dim P_Dot3 As New XYPosition
            With Dis
                ' When an array pattern is active, the current array offset is added to the XY of
                ' the pass point. Z never gets this offset.
                If .DJArray.Count > 0 Then
                    P_Dot1.X = Me.Pass_X + .ArrayX
                    P_Dot1.Y = Me.Pass_Y + .ArrayY
                Else
                    P_Dot1.X = Me.Pass_X
                    P_Dot1.Y = Me.Pass_Y
                End If
                ' Both points go through Pos with the program rotation angle before any CCD
                ' correction. The same step is repeated for the end point below.
                P_Dot2 = Pos(P_Dot1, Dis.DJRotate.Angle)
                If .DJArray.Count > 0 Then
                    P_Dot1.X = Me.End_X + .ArrayX
                    P_Dot1.Y = Me.End_Y + .ArrayY
                Else
                    P_Dot1.X = Me.End_X
                    P_Dot1.Y = Me.End_Y
                End If
                P_Dot3 = Pos(P_Dot1, .DJRotate.Angle)
                ' The case is chosen by which CCD results are complete. Only the first adds
                ' X1_p/Y1_p, only the second adds X2_p/Y2_p, both apply a rotation plus the first
                ' offsets, and neither applies just the valve offset. Z is handled the same way in
                ' all four cases.
                Select Case True
                    Case (.CCD_Pos.Complete1 And Not .CCD_Pos.Complete2)
                        Arc_Pos.X = P_Dot2.X + .CCD_Pos.X1_p + .Valve_offset.X
                        Arc_Pos.Y = P_Dot2.Y + .CCD_Pos.Y1_p + .Valve_offset.Y
                        Arc_Pos.Z = Me.Pass_Z + .ZRevision + .DisPos_Z
                        .EndDot.X = P_Dot3.X + .CCD_Pos.X1_p + .Valve_offset.X
                        .EndDot.Y = P_Dot3.Y + .CCD_Pos.Y1_p + .Valve_offset.Y
                        .EndDot.Z = Me.End_Z + .ZRevision + .DisPos_Z
                    Case (.CCD_Pos.Complete2 And Not .CCD_Pos.Complete1)
                        Arc_Pos.X = P_Dot2.X + .CCD_Pos.X2_p + .Valve_offset.X
                        Arc_Pos.Y = P_Dot2.Y + .CCD_Pos.Y2_p + .Valve_offset.Y
                        Arc_Pos.Z = Me.Pass_Z + .ZRevision + .DisPos_Z
                        .EndDot.X = P_Dot3.X + .CCD_Pos.X2_p + .Valve_offset.X
                        .EndDot.Y = P_Dot3.Y + .CCD_Pos.Y2_p + .Valve_offset.Y
                        .EndDot.Z = Me.End_Z + .ZRevision + .DisPos_Z
                    ' With both marks found, each point is rotated by CCD_Pos.C about (X1, Y1).
                    ' The vector from the centre is turned into a length and an angle, C is added
                    ' to the angle, and the point is rebuilt.
                    Case (.CCD_Pos.Complete1 And .CCD_Pos.Complete2)
                        Tem_Dot1.X = P_Dot2.X - .CCD_Pos.X1
                        Tem_Dot1.Y = P_Dot2.Y - .CCD_Pos.Y1
                        L = Sqrt(Tem_Dot1.X ^ 2 + Tem_Dot1.Y ^ 2) 'Radius1 半径
                        If L > 0 Then
                            Sita = Angle(Tem_Dot1, L)
                            ' Angles above PI are wrapped down by 2*PI, so 3*PI/2 becomes -PI/2
                            ' before C is added. Cos and Sin give the same result either way.
                            If Sita > PI Then
                                Sita -= PI * 2
                            End If
                            Sita2 = Sita + .CCD_Pos.C
                            ' Example: with L = 10, Sita = 0 and C = PI/2, CCD_Dot comes out at
                            ' about (0, 10).
                            CCD_Dot.X = L * Cos(Sita2)
                            CCD_Dot.Y = L * Sin(Sita2)
                        Else
                            ' A point on the rotation centre has no defined angle, so it stays at
                            ' the centre.
                            CCD_Dot.X = 0
                            CCD_Dot.Y = 0
                        End If
                        ' The centre is added back after rotating, then the first CCD offset and
                        ' the valve offset are added.
                        Arc_Pos.X = CCD_Dot.X + .CCD_Pos.X1 + .CCD_Pos.X1_p + .Valve_offset.X
                        Arc_Pos.Y = CCD_Dot.Y + .CCD_Pos.Y1 + .CCD_Pos.Y1_p + .Valve_offset.Y
                        Arc_Pos.Z = Me.Pass_Z + .ZRevision + .DisPos_Z
                        Tem_Dot1.X = P_Dot3.X - .CCD_Pos.X1
                        Tem_Dot1.Y = P_Dot3.Y - .CCD_Pos.Y1
                        L = Sqrt(Tem_Dot1.X ^ 2 + Tem_Dot1.Y ^ 2) 'Radius1 半径
                        If L > 0 Then
                            Sita = Angle(Tem_Dot1, L)
                            If Sita > PI Then
                                Sita -= PI * 2
                            End If
                            Sita2 = Sita + .CCD_Pos.C
                            CCD_Dot.X = L * Cos(Sita2)
                            CCD_Dot.Y = L * Sin(Sita2)
                        Else
                            CCD_Dot.X = 0
                            CCD_Dot.Y = 0
                        End If
                        .EndDot.X = CCD_Dot.X + .CCD_Pos.X1 + .CCD_Pos.X1_p + .Valve_offset.X
                        .EndDot.Y = CCD_Dot.Y + .CCD_Pos.Y1 + .CCD_Pos.Y1_p + .Valve_offset.Y
                        .EndDot.Z = Me.End_Z + .ZRevision + .DisPos_Z
                    ' Without CCD data only the valve offset is applied to XY.
                    Case Else
                        Arc_Pos.X = P_Dot2.X + .Valve_offset.X
                        Arc_Pos.Y = P_Dot2.Y + .Valve_offset.Y
                        Arc_Pos.Z = Me.Pass_Z + .ZRevision + .DisPos_Z
                        .EndDot.X = P_Dot3.X + .Valve_offset.X
                        .EndDot.Y = P_Dot3.Y + .Valve_offset.Y
                        .EndDot.Z = Me.End_Z + .ZRevision + .DisPos_Z
                End Select
            End With
            ' Example: DJINIT.Vel = 200 and Speed = 50 give V = 100; with EndVel = 20 the arc ends
            ' at 20.
            V = Dis.DJINIT.Vel / 100 * Me.Speed
            ' The arc runs from the current position through Arc_Pos to Dis.EndDot, which must be
            ' filled in above before this call.
            Call Dis.XT_Conti_Helix_Pass(Arc_Pos, Dis.EndDot, V, V * Me.EndVel / 100, i)
            ' The pause is queued only when EndDelay is positive, on the same row as the arc.
            If Me.EndDelay > 0 Then
                Call Dis.XT_BufDelay(Me.EndDelay, i, -1)
            End If
            ' Dot keeps the XY of the end point before the CCD and valve offsets, but its Z
            ' includes the Z corrections taken from EndDot.
            Dis.Dot.X = P_Dot3.X
            Dis.Dot.Y = P_Dot3.Y
            Dis.Dot.Z = Dis.EndDot.Z
            Dis.Vel = V
            ' The tag and speed are stored on Dis for the steps that follow, and H moves the
            ' schedule to the next row.
            Dis.Tag = DJ_Tag.点胶
            Dis.H = i + 1
        End Sub

    End Structure
End Class
