' Holds two records from the dispensing program: a glue line that fills a shared edit form, and a
' dot that turns itself to and from a tab-separated text line. DJ_GroupLine.Data_Update adds to
' the form title and, on request, resets its own fields to defaults. It then picks label texts by
' SysLanguage and sets up twelve numeric inputs, taking their captions from the form's labels,
' their limits from the form and Form.Dis, and their values from the record. The label pass must
' run first, because each input copies its caption from the matching label. DJ_Dot.ToString writes
' the same keys that DJ_Dot.ToObj reads back, so one dot can be saved as text and restored.
Partial Public Class Dispensing
    Partial Public Structure DJ_GroupLine

        ''' <summary>
        ''' With init True the fields are first reset to defaults (for example Speed 50, Value 1,
        ''' both extensions 2), so a new line starts from those numbers; with init False the stored
        ''' values are shown and ComboBox1 is set to index 5. The title is appended with &amp;=, so
        ''' each call adds to whatever Form.Text already holds.
        ''' </summary>
        Friend Sub Data_Update(ByRef Form As DJ_Edit_Form, ByVal init As Boolean)
            ' Both branches append the same text.
            Select Case SysLanguage
                Case LanguageEnum.英文
                    Form.Text &= "点胶线"
                Case Else
                    Form.Text &= "点胶线"
            End Select
            '数据交互
            If init Then
                ' Writing into Me changes this structure instance itself, so the inputs set up
                ' further down read these defaults.
                Me.START_X = 0
                Me.START_Y = 0
                Me.START_Z = 0
                Me.END_X = 0
                Me.END_Y = 0
                Me.END_Z = 0
                Me.Speed = 50
                Me.ActuateNum = 0
                Me.Value = 1
                Me.Extend_F = 2
                Me.Extend_R = 2
                Me.Shift = 0
            Else

                Form.ComboBox1.SelectedIndex = 5
            End If

            ' Both import buttons follow the single Form.Dis.ImportEn flag together.
            Form.导入位置1.Visible = Form.Dis.ImportEn
            Form.导入位置2.Visible = Form.Dis.ImportEn
            ' Both branches show all twelve captions and twelve unit labels. They differ only in
            ' Label5, Label6, Label10, Label11 and Label105: the 英文 branch names the valve number,
            ' interval time and start and end delays, and the other branch names the station
            ' number, glue amount and front and rear extensions.
            Select Case SysLanguage
                Case LanguageEnum.英文
                    Form.Label1.Visible = True
                    Form.Label1.Text = "起始位置X"
                    Form.Label2.Visible = True
                    Form.Label2.Text = "起始位置Y"
                    Form.Label3.Visible = True
                    Form.Label3.Text = "起始位置Z"
                    Form.Label4.Visible = True
                    Form.Label4.Text = "移动速度"
                    Form.Label5.Visible = True
                    Form.Label5.Text = "点胶阀编号"
                    Form.Label6.Visible = True
                    Form.Label6.Text = "点胶间隔时间(ms)"


                    Form.Label7.Visible = True
                    Form.Label7.Text = "终点位置X"
                    Form.Label8.Visible = True
                    Form.Label8.Text = "终点位置Y"
                    Form.Label9.Visible = True
                    Form.Label9.Text = "终点位置Z"

                    Form.Label10.Visible = True
                    Form.Label10.Text = "胶筒起始延时(ms)"
                    Form.Label11.Visible = True
                    Form.Label11.Text = "胶筒终点延时(ms)"
                    Form.Label12.Visible = True
                    Form.Label12.Text = "偏移量"

                    Form.Label101.Visible = True
                    Form.Label101.Text = "mm"
                    Form.Label102.Visible = True
                    Form.Label102.Text = "mm"
                    Form.Label103.Visible = True
                    Form.Label103.Text = "mm"
                    Form.Label104.Visible = True
                    Form.Label104.Text = "mm/s"
                    Form.Label105.Visible = True
                    Form.Label105.Text = "胶量(0-1)"


                    Form.Label106.Visible = True
                    Form.Label106.Text = "mm/s"
                    Form.Label107.Visible = True
                    Form.Label107.Text = "mm"
                    Form.Label108.Visible = True
                    Form.Label108.Text = "mm"
                    Form.Label109.Visible = True
                    Form.Label109.Text = "mm"
                    Form.Label110.Visible = True
                    Form.Label110.Text = "mm"
                    Form.Label111.Visible = True
                    Form.Label111.Text = "mm"
                    Form.Label112.Visible = True
                    Form.Label112.Text = "mm"
                Case Else
                    Form.Label1.Visible = True
                    Form.Label1.Text = "起始位置X"
                    Form.Label2.Visible = True
                    Form.Label2.Text = "起始位置Y"
                    Form.Label3.Visible = True
                    Form.Label3.Text = "起始位置Z"
                    Form.Label4.Visible = True
                    Form.Label4.Text = "移动速度"
                    Form.Label5.Visible = True
                    Form.Label5.Text = "工位加工号"
                    Form.Label6.Visible = True
                    Form.Label6.Text = "胶量(0-1)"

                    Form.Label7.Visible = True
                    Form.Label7.Text = "终点位置X"
                    Form.Label8.Visible = True
                    Form.Label8.Text = "终点位置Y"
                    Form.Label9.Visible = True
                    Form.Label9.Text = "终点位置Z"

                    Form.Label10.Visible = True
                    Form.Label10.Text = "胶筒前延伸量"
                    Form.Label11.Visible = True
                    Form.Label11.Text = "胶筒后延伸量"
                    Form.Label12.Visible = True
                    Form.Label12.Text = "偏移量"

                    Form.Label101.Visible = True
                    Form.Label101.Text = "mm"
                    Form.Label102.Visible = True
                    Form.Label102.Text = "mm"
                    Form.Label103.Visible = True
                    Form.Label103.Text = "mm"
                    Form.Label104.Visible = True
                    Form.Label104.Text = "mm/s"
                    Form.Label105.Visible = True
                    Form.Label105.Text = "工位编号"

                    Form.Label106.Visible = True
                    Form.Label106.Text = "mm/s"
                    Form.Label107.Visible = True
                    Form.Label107.Text = "mm"
                    Form.Label108.Visible = True
                    Form.Label108.Text = "mm"
                    Form.Label109.Visible = True
                    Form.Label109.Text = "mm"
                    Form.Label110.Visible = True
                    Form.Label110.Text = "mm"
                    Form.Label111.Visible = True
                    Form.Label111.Text = "mm"
                    Form.Label112.Visible = True
                    Form.Label112.Text = "mm"
            End Select

            '起始位置X
            Form.MyNumericUpDown1.Visible = True
            ' Each input follows the same order. Its caption comes from the label set above, its
            ' limits are assigned, and only then is the value passed through Form.Checked, so that
            ' call already sees this field's limits on the control.
            Form.MyNumericUpDown1.DecimalPlaces = 4
            Form.MyNumericUpDown1.ZShowText = Form.Label1.Text
            ' X limits come from Form.Dis and are shared with the end X input below.
            Form.MyNumericUpDown1.Maximum = Form.Dis.X_Max
            Form.MyNumericUpDown1.Minimum = Form.Dis.X_Min
            Form.MyNumericUpDown1.Value = Form.Checked(Form.MyNumericUpDown1, Me.START_X)


            '起始位置Y
            Form.MyNumericUpDown2.Visible = True
            Form.MyNumericUpDown2.DecimalPlaces = 4
            Form.MyNumericUpDown2.ZShowText = Form.Label2.Text
            Form.MyNumericUpDown2.Maximum = Form.Dis.Y_Max
            Form.MyNumericUpDown2.Minimum = Form.Dis.Y_Min
            Form.MyNumericUpDown2.Value = Form.Checked(Form.MyNumericUpDown2, Me.START_Y)

            '起始位置Z
            Form.MyNumericUpDown3.Visible = True
            Form.MyNumericUpDown3.DecimalPlaces = 4
            Form.MyNumericUpDown3.ZShowText = Form.Label3.Text
            Form.MyNumericUpDown3.Maximum = Form.Dis.Z_Max
            Form.MyNumericUpDown3.Minimum = Form.Dis.Z_Min
            Form.MyNumericUpDown3.Value = Form.Checked(Form.MyNumericUpDown3, Me.START_Z)

            '移动速度
            Form.MyNumericUpDown4.Visible = True
            Form.MyNumericUpDown4.DecimalPlaces = 3
            Form.MyNumericUpDown4.ZShowText = Form.Label4.Text
            Form.MyNumericUpDown4.Maximum = 100
            ' Speed may range from 0.01 to 100 with three decimals; the init default of 50 lies
            ' inside that range.
            Form.MyNumericUpDown4.Minimum = 0.01
            Form.MyNumericUpDown4.Value = Form.Checked(Form.MyNumericUpDown4, Me.Speed)

            '工位编号
            Form.MyNumericUpDown5.Visible = True
            Form.MyNumericUpDown5.DecimalPlaces = 0
            Form.MyNumericUpDown5.ZShowText = Form.Label5.Text
            ' Valve numbers run from -1 up to the last index of Form.Dis.Valve. With 4 valves the
            ' range is -1 to 3, and with no valves both limits are -1.
            Form.MyNumericUpDown5.Maximum = CInt(Form.Dis.Valve.Count) - 1
            Form.MyNumericUpDown5.Minimum = -1
            Form.MyNumericUpDown5.Value = Form.Checked(Form.MyNumericUpDown5, Me.ActuateNum)

            '胶量
            Form.MyNumericUpDown6.Visible = True
            Form.MyNumericUpDown6.DecimalPlaces = 2
            Form.MyNumericUpDown6.ZShowText = Form.Label6.Text
            ' This input allows 0 to 100 with two decimals, while the default set on init is 1.
            Form.MyNumericUpDown6.Maximum = 100
            Form.MyNumericUpDown6.Minimum = 0
            Form.MyNumericUpDown6.Value = Form.Checked(Form.MyNumericUpDown6, Me.Value)
            '终点位置X
            Form.MyNumericUpDown7.Visible = True
            Form.MyNumericUpDown7.DecimalPlaces = 4
            Form.MyNumericUpDown7.ZShowText = Form.Label7.Text
            Form.MyNumericUpDown7.Maximum = Form.Dis.X_Max
            Form.MyNumericUpDown7.Minimum = Form.Dis.X_Min
            Form.MyNumericUpDown7.Value = Form.Checked(Form.MyNumericUpDown7, Me.END_X)

            '终点位置Y
            Form.MyNumericUpDown8.Visible = True
            Form.MyNumericUpDown8.DecimalPlaces = 4
            Form.MyNumericUpDown8.ZShowText = Form.Label8.Text
            Form.MyNumericUpDown8.Maximum = Form.Dis.Y_Max
            Form.MyNumericUpDown8.Minimum = Form.Dis.Y_Min
            Form.MyNumericUpDown8.Value = Form.Checked(Form.MyNumericUpDown8, Me.END_Y)

            '终点位置Z
            Form.MyNumericUpDown9.Visible = True
            Form.MyNumericUpDown9.DecimalPlaces = 4
            Form.MyNumericUpDown9.ZShowText = Form.Label9.Text
            Form.MyNumericUpDown9.Maximum = Form.Dis.Z_Max
            Form.MyNumericUpDown9.Minimum = Form.Dis.Z_Min
            Form.MyNumericUpDown9.Value = Form.Checked(Form.MyNumericUpDown9, Me.END_Z)

            '胶筒前延伸距离 或 胶筒起始延时(ms)
            Form.MyNumericUpDown10.Visible = True
            Form.MyNumericUpDown10.DecimalPlaces = 4
            Form.MyNumericUpDown10.ZShowText = Form.Label10.Text
            ' This uses the same 0 to 200 range and four decimals as the rear extension input; the
            ' field default is 2.
            Form.MyNumericUpDown10.Maximum = 200
            Form.MyNumericUpDown10.Minimum = 0
            Form.MyNumericUpDown10.Value = Form.Checked(Form.MyNumericUpDown10, Me.Extend_F)

            '胶筒后延伸距离 或 胶筒终点延时(ms)
            Form.MyNumericUpDown11.Visible = True
            Form.MyNumericUpDown11.DecimalPlaces = 4
            Form.MyNumericUpDown11.ZShowText = Form.Label11.Text
            Form.MyNumericUpDown11.Maximum = 200
            Form.MyNumericUpDown11.Minimum = 0
            Form.MyNumericUpDown11.Value = Form.Checked(Form.MyNumericUpDown11, Me.Extend_R)
            '偏移量
            Form.MyNumericUpDown12.Visible = True
            Form.MyNumericUpDown12.DecimalPlaces = 4
            Form.MyNumericUpDown12.ZShowText = Form.Label12.Text
            Form.MyNumericUpDown12.Maximum = 20
            ' Shift is symmetric, from -20 to 20 with four decimals, and starts at 0 on init.
            Form.MyNumericUpDown12.Minimum = -20
            Form.MyNumericUpDown12.Value = Form.Checked(Form.MyNumericUpDown12, Me.Shift)
        End Sub
    End Structure
    Partial Public Structure DJ_Dot
        Dim X, Y, Z As Double
        Dim Speed As Double
        Dim ActuateNum As Integer
        Dim Value As Double

        Dim WaitPos As Double
        Dim Slow As Double
        Dim Slow_L As Double

        ''' <summary>
        ''' The three timing fields are UShort, so ToObj's Double results are rounded to whole
        ''' numbers and must lie within 0 to 65535.
        ''' </summary>
        Dim ON_Delay As UShort
        Dim Time As UShort
        Dim Up_Delay As UShort
        ''' <summary>
        ''' This parses text such as "DotObj<Tab>X=1.5<Tab>Time=100" into the fields. It returns False and
        ''' leaves every field untouched when PLCRun is False or when the first item is not exactly
        ''' "DotObj".
        ''' </summary>
        Public Function ToObj(ByVal Str As String) As Boolean
            If PLCRun = False Then Return False
            ' Splitting an empty string gives a single empty item, which fails the header match
            ' and returns False.
            Dim Strs As String() = [Split](Str, vbTab)
            If Strs.Length > 0 Then
                Select Case Strs(0)
                    Case "DotObj"
                        ' A matched header resets every field before the key loop, so keys missing
                        ' from the text take these defaults rather than the values held before the
                        ' call. For example, a line with only Time=100 ends with Speed 300 and
                        ' Slow 10.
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

                        ' Items are read left to right, and a repeated key overwrites the earlier
                        ' one; items with no known prefix are skipped. The prefixes do not clash:
                        ' Slow_L=2 fails the Slow= test at its fifth character and lands on the
                        ' Slow_L case.
                        For j = 1 To Strs.Length - 1
                            Select Case True
                                Case Strs(j).StartsWith("X=")
                                    ' Remove(0, 2) strips the key and its '=' so CDbl sees only
                                    ' the number. Text that CDbl cannot read throws, after the
                                    ' defaults and any earlier keys have already been written.
                                    X = CDbl(Strs(j).Remove(0, 2))
                                Case Strs(j).StartsWith("Y=")
                                    Y = CDbl(Strs(j).Remove(0, 2))
                                Case Strs(j).StartsWith("Z=")
                                    Z = CDbl(Strs(j).Remove(0, 2))
                                Case Strs(j).StartsWith("Speed=")
                                    Speed = CDbl(Strs(j).Remove(0, 6))
                                Case Strs(j).StartsWith("ActuateNum=")
                                    ' ActuateNum is Integer, so the Double from CDbl is rounded on
                                    ' assignment; ActuateNum=2.5 gives 2 by round-half-to-even.
                                    ActuateNum = CDbl(Strs(j).Remove(0, 11))
                                Case Strs(j).StartsWith("Value=")
                                    Value = CDbl(Strs(j).Remove(0, 6))

                                Case Strs(j).StartsWith("WaitPos=")
                                    WaitPos = CDbl(Strs(j).Remove(0, 8))
                                Case Strs(j).StartsWith("Slow=")
                                    Slow = CDbl(Strs(j).Remove(0, 5))
                                Case Strs(j).StartsWith("Slow_L=")
                                    Slow_L = CDbl(Strs(j).Remove(0, 7))


                                Case Strs(j).StartsWith("ON_Delay=")
                                    ' The offsets 9, 5 and 9 match the lengths of 'ON_Delay=',
                                    ' 'Time=' and 'Up_Delay='. Time=100.5 stores 100, and a
                                    ' negative value or one above 65535 overflows the UShort.
                                    ON_Delay = CDbl(Strs(j).Remove(0, 9))
                                Case Strs(j).StartsWith("Time=")
                                    Time = CDbl(Strs(j).Remove(0, 5))
                                Case Strs(j).StartsWith("Up_Delay=")
                                    Up_Delay = CDbl(Strs(j).Remove(0, 9))

                            End Select
                        Next
                        ' True is returned whenever the header is DotObj, even when no keys follow
                        ' it.
                        Return True
                    Case Else
                        Return False
                End Select
            End If
            Return False
        End Function
        Public Overrides Function ToString() As String
            ' Every field is joined as key=value with commas, and then each comma becomes a tab,
            ' giving the DotObj line that ToObj reads. The twelve keys match ToObj's twelve cases,
            ' and ActuateNum and the three UShort timings are written without Format.
            Return Replace("DotObj," & "X=" & Format(X, 4) & ",Y=" & Format(Y, 4) & ",Z=" & Format(Z, 4) & ",Speed=" & Format(Speed, 2) & ",ActuateNum=" & ActuateNum & ",Value=" & Format(Value, 2) & ",WaitPos=" & Format(WaitPos, 4) & ",Slow=" & Format(Slow, 3) & ",Slow_L=" & Format(Slow_L, 4) & ",ON_Delay=" & ON_Delay & ",Time=" & Time & ",Up_Delay=" & Up_Delay, ",", vbTab)
        End Function
    End Structure
End Class
