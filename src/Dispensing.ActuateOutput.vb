' Defines four step records held by Dispensing: DJ_Delay, DJ_Actuate, DJ_Out and DJ_In. Each
' record's ToObj reads a tab-separated line whose first field is its tag and whose later fields
' are key:value pairs, and ToString writes that same layout back. While PLC.PLCRun is False, ToObj
' does no parsing. The delay, valve and output records also have Run, which acts on the Dispensing
' instance passed in and then stores the next step index in its H field. Their Data_Update fills
' the shared DJ_Edit_Form with captions, unit labels, ranges and the current field values.
Partial Public Class Dispensing
    Partial Public Structure DJ_Delay
        ''' <summary>
        ''' This parses a line such as "DJ_Delay<Tab>Delay:500" back into the step. It returns False for
        ''' any other tag, or while PLC.PLCRun is False, and leaves the fields unchanged in those
        ''' cases.
        ''' </summary>
        Public Function ToObj(ByVal Str As String) As Boolean
            If PLC.PLCRun = False Then Return False
            ' Fields are separated by tabs only. The first field is the tag, and the rest are
            ' key:value pairs in any order; pairs with an unknown key are skipped.
            Dim S() = Split(Str, vbTab)
            If S.Length > 0 Then
                Select Case S(0)
                    Case "DJ_Delay"
                        ' Delay is reset before scanning, so a line without a Delay: field parses
                        ' as 0. If the key appears twice, the last one wins.
                        Delay = 0
                        For i As Integer = 1 To S.Length - 1
                            Select Case True
                                Case S(i).StartsWith("Delay:")
                                    ' Remove(0, 6) strips the six characters of "Delay:", and the
                                    ' rest is converted implicitly. So "Delay:500" gives 500,
                                    ' while non-numeric text throws instead of making ToObj return
                                    ' False.
                                    Delay = S(i).Remove(0, 6)
                            End Select
                        Next
                        Return True
                    Case Else
                        Return False
                End Select
            End If
            Return False
        End Function

        ''' <summary>
        ''' This writes the form that ToObj reads; for example, Delay 500 gives
        ''' "DJ_Delay<Tab>Delay:500".
        ''' </summary>
        Public Overrides Function ToString() As String
            Dim str As String
            str = "DJ_Delay" & vbTab & "Delay:" & CStr(Delay)
            Return str
        End Function

        Friend Sub Run(ByVal i As Integer, ByRef Dis As Dispensing, ByVal Ext As Boolean)
            ' When Ext is True, the wait goes straight to the controller named by Dis.iDMC through
            ' TILLTIME. Otherwise the delay is passed to Dis.XT_BufDelay together with the step
            ' index i and -1.
            If Ext = True Then
                XT_MotionControler_Client_Lib.XT_Controler.TILLTIME(Dis.iDMC, Delay)
            Else
                Dis.XT_BufDelay(Delay, i, -1)
            End If
            ' Each Run in this file ends by storing i + 1 in Dis.H, the index of the step after
            ' this one.
            Dis.H = i + 1
        End Sub


        Friend Sub Data_Update(ByRef Form As DJ_Edit_Form, ByVal init As Boolean)
            Select Case SysLanguage
                Case LanguageEnum.英文
                    Form.Text += "单元：延时"
                Case Else
                    Form.Text += "单元：延时"
            End Select
            ' When init is True the step is new, so Delay starts at 0. When it is False the step
            ' already exists, and ComboBox1 is moved to entry 7 to show its type.
            If init = True Then
                Delay = 0
            Else
                Form.ComboBox1.SelectedIndex = 7
            End If
            Select Case SysLanguage
                Case LanguageEnum.英文
                    Form.Label1.Visible = True
                    Form.Label1.Text = "Delay"
                Case Else
                    Form.Label1.Visible = True
                    Form.Label1.Text = "延时时间"
            End Select
            Form.Label101.Visible = True
            Form.Label101.Text = "ms"

            Form.MyNumericUpDown1.Visible = True
            Form.MyNumericUpDown1.DecimalPlaces = 0
            Form.MyNumericUpDown1.ZShowText = Form.Label1.Text
            ' The spin box accepts whole numbers from 0 to 99999999, shown next to the ms label
            ' set on Label101.
            Form.MyNumericUpDown1.Maximum = 99999999
            Form.MyNumericUpDown1.Minimum = 0
            ' The stored Delay is passed through Form.Checked, and the result becomes the
            ' control's starting value.
            Form.MyNumericUpDown1.Value = Form.Checked(Form.MyNumericUpDown1, Delay)

        End Sub

    End Structure
    ''' <summary>
    ''' Holds one valve step: which valve (Num), the output amount (Value), Mode, and the Distance
    ''' recorded when a DistanceValve opens or closes.
    ''' </summary>
    Public Structure DJ_Actuate
        ''' <summary>
        ''' Index into Dis.Valve. Run treats any negative value as every entry of Dis.Valve, and the
        ''' editor offers -1 for that.
        ''' </summary>
        Public Num As Short
        ''' <summary>
        ''' Run opens valves when this is above 0 and closes them when it is 0 or less. The editor
        ''' limits it to 0 through 100 with two decimals, labelled %.
        ''' </summary>
        Public Value As Double
        ''' <summary>
        ''' ToObj defaults Mode to 1 when the key is missing, and the editor allows only 0 or 1.
        ''' </summary>
        Public Mode As Integer
        ''' <summary>
        ''' Run copies this into a DistanceValve as StartDistance when the valve opens and as
        ''' EndDistance when it closes. The editor allows 0 to 10000 with four decimals.
        ''' </summary>
        Public Distance As Double
        ''' <summary>
        ''' 枪号 all=-1
        ''' </summary>
        ''' <param name="Str"></param>
        ''' <returns></returns>
        Public Function ToObj(ByVal Str As String) As Boolean
            If PLC.PLCRun = False Then Return False
            Dim S() = Split(Str, vbTab)
            If S.Length > 0 Then
                Select Case S(0)
                    Case "DJ_Actuate"
                        ' Defaults for missing keys are Num 0, Value 0, Mode 1 and Distance 0. For
                        ' example, "DJ_Actuate<Tab>Num:-1<Tab>Value:50" gives Num -1, Value 50,
                        ' Mode 1 and Distance 0.
                        Num = 0
                        Value = 0
                        Mode = 1
                        Distance = 0
                        For i As Integer = 1 To S.Length - 1
                            Select Case True
                                Case S(i).StartsWith("Num:")
                                    ' The prefix lengths 4, 6, 5 and 9 match "Num:", "Value:",
                                    ' "Mode:" and "Distance:". Each remainder is converted
                                    ' implicitly to the field's type, so text that does not
                                    ' convert throws.
                                    Num = S(i).Remove(0, 4)
                                Case S(i).StartsWith("Value:")
                                    Value = S(i).Remove(0, 6)
                                Case S(i).StartsWith("Mode:")
                                    Mode = S(i).Remove(0, 5)
                                Case S(i).StartsWith("Distance:")
                                    Distance = S(i).Remove(0, 9)
                            End Select
                        Next
                        Return True
                    Case Else
                        Return False
                End Select
            End If
            Return False
        End Function

        Public Overrides Function ToString() As String
            Dim str As String
            ' The line is built with commas, and every comma is then replaced by a tab, giving the
            ' tab-separated layout that ToObj reads. Mode is appended without formatting.
            str = Replace("DJ_Actuate" & ",Num:" & CStr(Num) & ",Value:" & Format(Value, 2) & ",Mode:" & Mode & ",Distance:" & Format(Distance, 4), ",", vbTab)
            Return str
        End Function

        Friend Sub Run(ByVal i As Integer, ByRef Dis As Dispensing)
            '设置阀输出值  
            If Dis.ValveEN Then
                ' Num and Value are copied into Dis first, and the open-or-close test below reads
                ' the copied Dis.Value.
                Dis.ValveNum = Num
                Dis.Value = Value
                '设置阀状态
                If Dis.Value > 0 Then
                    '开阀
                    If Num >= 0 Then
                        Select Case True
                            ' Only DistanceValve entries are tracked here. A valve of any other
                            ' type falls through the Select unchanged.
                            Case TypeOf (Dis.Valve(Num)) Is DistanceValve
                                With CType(Dis.Valve(Num), DistanceValve)
                                    ' A valve that is already open keeps its first start, so two
                                    ' open steps in a row do not move it. Otherwise the current
                                    ' Dis.pnPoint_ID and this step's Distance mark where
                                    ' dispensing begins.
                                    If .Open = False Then
                                        .Open = True
                                        .Value = Value
                                        .StartPoint = Dis.pnPoint_ID
                                        .StartDistance = Distance
                                    End If
                                End With
                        End Select
                    Else
                        ' Applies the same opening rule to every DistanceValve in Dis.Valve, in
                        ' index order.
                        For nm As Integer = 0 To Dis.Valve.Count - 1
                            Select Case True
                                Case TypeOf (Dis.Valve(nm)) Is DistanceValve
                                    With CType(Dis.Valve(nm), DistanceValve)
                                        If .Open = False Then
                                            .Open = True
                                            .Value = Value
                                            .StartPoint = Dis.pnPoint_ID
                                            .StartDistance = Distance
                                        End If
                                    End With
                            End Select
                        Next
                    End If

                Else
                    '关阀  
                    If Num >= 0 Then
                        Select Case True
                            Case TypeOf (Dis.Valve(Num)) Is DistanceValve
                                With CType(Dis.Valve(Num), DistanceValve)
                                    ' Closing acts only on an open valve. The end point, end
                                    ' distance and current Dis.Vel are set first, because
                                    ' DistanceValveExecute is called with the valve while those
                                    ' values are in place.
                                    If .Open = True Then
                                        .EdnPoint = Dis.pnPoint_ID
                                        .EndDistance = Distance
                                        .Vel = Dis.Vel
                                        Dis.DistanceValveExecute(CType(Dis.Valve(Num), DistanceValve))
                                        ' Only after the execute call is the valve marked closed,
                                        ' with StartPoint, EdnPoint, StartDistance, Value and Vel
                                        ' set back to 0 so the next opening starts fresh.
                                        .Open = False
                                        .StartPoint = 0
                                        .EdnPoint = 0
                                        .StartDistance = 0
                                        .Value = 0
                                        .Vel = 0
                                    End If
                                End With
                        End Select
                    Else
                        ' Closes every open DistanceValve the same way, with one
                        ' DistanceValveExecute call per valve in index order.
                        For nm As Integer = 0 To Dis.Valve.Count - 1
                            Select Case True
                                Case TypeOf (Dis.Valve(nm)) Is DistanceValve
                                    With CType(Dis.Valve(nm), DistanceValve)
                                        If .Open = True Then
                                            .EdnPoint = Dis.pnPoint_ID
                                            .EndDistance = Distance
                                            .Vel = Dis.Vel
                                            Dis.DistanceValveExecute(CType(Dis.Valve(nm), DistanceValve))
                                            .Open = False
                                            .StartPoint = 0
                                            .EdnPoint = 0
                                            .StartDistance = 0
                                            .Value = 0
                                            .Vel = 0
                                        End If
                                    End With
                            End Select
                        Next
                    End If
                End If
                ' While Dis.ValveEN is True, this runs for every valve step after the
                ' DistanceValve bookkeeping. It runs whether valves opened, closed, or were not
                ' DistanceValve at all.
                Dis.XT_Output_Valve(Me)
            End If
            Dis.H = i + 1
        End Sub

        Friend Sub Data_Update(ByRef Form As DJ_Edit_Form, ByVal init As Boolean)
            Select Case SysLanguage
                Case LanguageEnum.英文
                    Form.Text += "单元：设置阀输出值"
                Case Else
                    Form.Text += "单元：设置阀输出值"
            End Select
            ' A new step starts as valve 0, Value 1, Mode 1 and Distance 0. An existing step
            ' instead selects entry 8 of ComboBox1.
            If init = True Then
                Num = 0
                Value = 1
                Mode = 1
                Distance = 0
            Else
                Form.ComboBox1.SelectedIndex = 8
            End If
            Select Case SysLanguage
                Case LanguageEnum.英文
                    Form.Label1.Visible = True
                    Form.Label1.Text = "Valve number"
                    Form.Label2.Visible = True
                    Form.Label2.Text = "Proportional"
                    Form.Label3.Visible = True
                    Form.Label3.Text = "Mode"
                    Form.Label4.Visible = True
                    Form.Label4.Text = "Distance"
                    Form.Label101.Visible = True
                    Form.Label101.Text = "%"
                    Form.Label102.Visible = True
                    Form.Label102.Text = "ms"
                    Form.Label103.Visible = True
                    Form.Label103.Text = "um"
                    Form.Label104.Visible = True
                    Form.Label104.Text = "mm"
                Case Else
                    Form.Label1.Visible = True
                    Form.Label1.Text = "阀号"
                    Form.Label2.Visible = True
                    Form.Label2.Text = "比例"
                    Form.Label3.Visible = True
                    Form.Label3.Text = "模式"
                    Form.Label4.Visible = True
                    Form.Label4.Text = "阀移动距离"
                    Form.Label101.Visible = True
                    Form.Label101.Text = "%"
                    Form.Label102.Visible = True
                    Form.Label102.Text = "ms"
                    Form.Label103.Visible = True
                    Form.Label103.Text = "um"
                    Form.Label104.Visible = True
                    Form.Label104.Text = "mm"
            End Select

            Form.MyNumericUpDown1.Visible = True
            Form.MyNumericUpDown1.DecimalPlaces = 0
            Form.MyNumericUpDown1.ZShowText = Form.Label1.Text
            ' The valve number runs from -1 to the last index of Form.Dis.Valve, so the all-valves
            ' choice is offered alongside each single valve.
            Form.MyNumericUpDown1.Maximum = Form.Dis.Valve.Count - 1
            Form.MyNumericUpDown1.Minimum = -1
            Form.MyNumericUpDown1.Value = Form.Checked(Form.MyNumericUpDown1, Num)

            Form.MyNumericUpDown2.Visible = True
            Form.MyNumericUpDown2.DecimalPlaces = 2
            Form.MyNumericUpDown2.ZShowText = Form.Label2.Text
            Form.MyNumericUpDown2.Maximum = 100
            Form.MyNumericUpDown2.Minimum = 0
            Form.MyNumericUpDown2.Value = Form.Checked(Form.MyNumericUpDown2, Value)

            Form.MyNumericUpDown3.Visible = True
            Form.MyNumericUpDown3.DecimalPlaces = 0
            Form.MyNumericUpDown3.ZShowText = Form.Label3.Text
            Form.MyNumericUpDown3.Maximum = 1
            Form.MyNumericUpDown3.Minimum = 0
            Form.MyNumericUpDown3.Value = Form.Checked(Form.MyNumericUpDown3, Mode)

            Form.MyNumericUpDown4.Visible = True
            Form.MyNumericUpDown4.DecimalPlaces = 4
            Form.MyNumericUpDown4.ZShowText = Form.Label4.Text
            Form.MyNumericUpDown4.Maximum = 10000
            Form.MyNumericUpDown4.Minimum = 0
            Form.MyNumericUpDown4.Value = Form.Checked(Form.MyNumericUpDown4, Distance)
        End Sub

    End Structure
    ''' <summary>
    ''' Holds one output-port step. Its serialized tag is "DJ_OutPut", not the structure name, and
    ''' ToObj matches only that tag.
    ''' </summary>
    Public Structure DJ_Out
        ''' <summary>
        ''' Num and State are UInt16, so a negative number in the parsed text throws during
        ''' conversion.
        ''' </summary>
        Public Num As UInt16
        Public State As UInt16
        Public Mode As Int32
        Public Distance As Double

        Public Function ToObj(ByVal Str As String) As Boolean
            If PLC.PLCRun = False Then Return False
            Dim S() = Split(Str, vbTab)
            If S.Length > 0 Then
                Select Case S(0)
                    Case "DJ_OutPut"
                        ' Missing keys default to Num 0, State 1, Mode 1 and Distance 0. Later
                        ' duplicates of a key overwrite earlier ones.
                        Num = 0
                        State = 1
                        Mode = 1
                        Distance = 0
                        For i As Integer = 1 To S.Length - 1
                            Select Case True
                                Case S(i).StartsWith("Num:")
                                    ' The prefix lengths 4, 6, 5 and 9 strip "Num:", "State:",
                                    ' "Mode:" and "Distance:" before implicit conversion.
                                    Num = S(i).Remove(0, 4)
                                Case S(i).StartsWith("State:")
                                    State = S(i).Remove(0, 6)
                                Case S(i).StartsWith("Mode:")
                                    Mode = S(i).Remove(0, 5)
                                Case S(i).StartsWith("Distance:")
                                    Distance = S(i).Remove(0, 9)
                            End Select
                        Next
                        Return True
                    Case Else
                        Return False
                End Select
            End If
            Return False
        End Function

        Public Overrides Function ToString() As String
            Dim str As String
            ' Uses the same comma-then-tab construction as DJ_Actuate, with Num and State written
            ' through CStr and Distance through Format.
            str = Replace("DJ_OutPut" & ",Num:" & CStr(Num) & ",State:" & CStr(State) & ",Mode:" & Mode & ",Distance:" & Format(Distance, 4), ",", vbTab)
            Return str
        End Function


        Friend Sub Run(ByVal i As Integer, ByRef Dis As Dispensing)
            ' All output work is left to Dis.XT_Output_Out with this step. The step then advances
            ' Dis.H like the others.
            Dis.XT_Output_Out(Me)
            Dis.H = i + 1
        End Sub
        Friend Sub Data_Update(ByRef Form As DJ_Edit_Form, ByVal init As Boolean)
            Select Case SysLanguage
                Case LanguageEnum.英文
                    Form.Text += "单元：输出端口"
                Case Else
                    Form.Text += "单元：输出端口"
            End Select
            If init = True Then
                Num = 0
                State = 1
                Mode = 1
                Distance = 0
            Else
                Select Case SysLanguage
                    Case LanguageEnum.英文
                        ' The combo entry is found by its text, CmdStrE(9) or CmdStr(9) for the
                        ' active language, rather than by a fixed index as in the delay and valve
                        ' steps.
                        Form.ComboBox1.SelectedIndex = Form.ComboBox1.Items.IndexOf(CmdStrE(9))
                    Case Else
                        Form.ComboBox1.SelectedIndex = Form.ComboBox1.Items.IndexOf(CmdStr(9))
                End Select
            End If
            Select Case SysLanguage
                Case LanguageEnum.英文
                    Form.Label1.Visible = True
                    Form.Label1.Text = "Output number"
                    Form.Label2.Visible = True
                    Form.Label2.Text = "ON/OFF"
                    Form.Label3.Visible = True
                    Form.Label3.Text = "Mode"
                    Form.Label4.Visible = True
                    Form.Label4.Text = "Distance"
                    Form.Label103.Visible = True
                    Form.Label103.Text = "um"
                    Form.Label104.Visible = True
                    Form.Label104.Text = "mm"
                Case Else
                    Form.Label1.Visible = True
                    Form.Label1.Text = "端口号"
                    Form.Label2.Visible = True
                    Form.Label2.Text = "端口状态"
                    Form.Label3.Visible = True
                    Form.Label3.Text = "模式"
                    Form.Label4.Visible = True
                    Form.Label4.Text = "移动距离"
                    Form.Label103.Visible = True
                    Form.Label103.Text = "um"
                    Form.Label104.Visible = True
                    Form.Label104.Text = "mm"
            End Select

            Form.MyNumericUpDown1.Visible = True
            Form.MyNumericUpDown1.DecimalPlaces = 0
            Form.MyNumericUpDown1.ZShowText = Form.Label1.Text
            ' Port numbers are limited to the indices of Form.Dis.YOut. The minimum is 0, because
            ' an unsigned Num cannot select all ports.
            Form.MyNumericUpDown1.Maximum = Form.Dis.YOut.Count - 1
            Form.MyNumericUpDown1.Minimum = 0
            Form.MyNumericUpDown1.Value = Form.Checked(Form.MyNumericUpDown1, Num)

            Form.MyNumericUpDown2.Visible = True
            Form.MyNumericUpDown2.DecimalPlaces = 0
            Form.MyNumericUpDown2.ZShowText = Form.Label2.Text
            ' State is edited as 0 or 1 with no decimals, matching the ON/OFF caption set on
            ' Label2.
            Form.MyNumericUpDown2.Maximum = 1
            Form.MyNumericUpDown2.Minimum = 0
            Form.MyNumericUpDown2.Value = Form.Checked(Form.MyNumericUpDown2, State)

            Form.MyNumericUpDown3.Visible = True
            Form.MyNumericUpDown3.DecimalPlaces = 0
            Form.MyNumericUpDown3.ZShowText = Form.Label3.Text
            Form.MyNumericUpDown3.Maximum = 1
            Form.MyNumericUpDown3.Minimum = 0
            Form.MyNumericUpDown3.Value = Form.Checked(Form.MyNumericUpDown3, Mode)

            Form.MyNumericUpDown4.Visible = True
            Form.MyNumericUpDown4.DecimalPlaces = 4
            Form.MyNumericUpDown4.ZShowText = Form.Label4.Text
            Form.MyNumericUpDown4.Maximum = 10000
            Form.MyNumericUpDown4.Minimum = 0
            Form.MyNumericUpDown4.Value = Form.Checked(Form.MyNumericUpDown4, Distance)
        End Sub

    End Structure
    Partial Public Structure DJ_In
        ''' <summary>
        ''' Index of the input; ToObj reads it from the InNum: field.
        ''' </summary>
        Public InNum As UInt16
        ''' <summary>
        ''' ToObj reads this from the ON_Off: field and sets it to 1 when that field is missing.
        ''' </summary>
        Public ON_Off As UInt16
        ''' <summary>
        ''' This parses "DJ_Input<Tab>InNum:n<Tab>ON_Off:s". When a key is absent, InNum defaults to 0 and
        ''' ON_Off to 1. A negative value throws, because both fields are UInt16.
        ''' </summary>
        Public Function ToObj(ByVal Str As String) As Boolean
            If PLC.PLCRun = False Then Return False
            Dim S() = Split(Str, vbTab)
            If S.Length > 0 Then
                Select Case S(0)
                    Case "DJ_Input"
                        InNum = 0
                        ON_Off = 1
                        For i As Integer = 1 To S.Length - 1
                            Select Case True
                                Case S(i).StartsWith("InNum:")
                                    ' Prefix lengths 6 and 7 strip "InNum:" and "ON_Off:" before
                                    ' implicit conversion to UInt16.
                                    InNum = S(i).Remove(0, 6)
                                Case S(i).StartsWith("ON_Off:")
                                    ON_Off = S(i).Remove(0, 7)
                            End Select
                        Next
                        Return True
                    Case Else
                        Return False
                End Select
            End If
            Return False
        End Function

        Public Overrides Function ToString() As String
            Dim str As String
            ' Written directly with tabs in the key order ToObj reads. For example, InNum 2 and
            ' ON_Off 0 give "DJ_Input<Tab>InNum:2<Tab>ON_Off:0".
            str = "DJ_Input" & vbTab & "InNum:" & CStr(InNum) & vbTab & "ON_Off:" & CStr(ON_Off)
            Return str
        End Function
    End Structure
End Class
