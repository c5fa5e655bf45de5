' Holds two vision-step records of the Dispensing class. DJ_Vision1 loads its fields into the
' DJ_Edit_Form editor, and DJ_Vision2 converts itself to and from a delimited text line and
' executes the step. Run in DJ_Vision2 reads and writes shared state on the Dispensing instance
' passed in. It turns the step's X/Y into a target in CCD_Pos and may correct it about
' RotateCenPos. It then queues three buffered lines plus a delay, calls XT_Run, and finally stores
' the reached point in Dot and sets Tag and H.
Imports LeadshineLib
Imports XKRS

Partial Public Class Dispensing
	Partial Structure DJ_Vision1
        Public X, Y, Z, Speed As Double
        Public Delay, T_Num As UShort
        ''' <summary>
        ''' Copies this step into the shared editor form. When init is True the fields are first
        ''' reset to defaults: Speed 300, Delay 100, T_Num 0, X and Y 0, and Z at the dispenser's
        ''' wait height. Otherwise the command combo box is pointed at entry 19 of CmdStrE or
        ''' CmdStr, depending on language. Each numeric control then gets its label text, precision
        ''' and limits before its value is set through Form.Checked.
        ''' </summary>
        Friend Sub Data_Update(ByRef Form As DJ_Edit_Form, ByVal init As Boolean)
            If Language.SysLanguage = Language.LanguageEnum.英文 Then
                Form.Text += strLangChi(130708)
            Else
                Form.Text += strLangChi(130752)
            End If
            Form.导入位置1.Visible = Form.Dis.ImportEn
            If init Then
                Speed = 300
                Delay = 100
                T_Num = 0
                X = 0
                Y = 0
                Z = Form.Dis.WaitPos_Z
            Else
                If Language.SysLanguage = Language.LanguageEnum.英文 Then
                    Form.ComboBox1.SelectedIndex = Form.ComboBox1.Items.IndexOf(CmdStrE(19))
                Else
                    Form.ComboBox1.SelectedIndex = Form.ComboBox1.Items.IndexOf(CmdStr(19))
                End If
            End If
            ' Both language branches set the same labels; only Label1, Label10 and Label11 take
            ' different strLangChi entries.
            If Language.SysLanguage = Language.LanguageEnum.英文 Then
                Form.Label1.Visible = True
                Form.Label1.Text = strLangChi(130768)
                Form.Label7.Visible = True
                Form.Label7.Text = strLangChi(6060)
                Form.Label8.Visible = True
                Form.Label8.Text = strLangChi(6098)
                Form.Label9.Visible = True
                Form.Label9.Text = strLangChi(95248)
                Form.Label10.Visible = True
                Form.Label10.Text = strLangChi(88078)
                Form.Label11.Visible = True
                Form.Label11.Text = strLangChi(45074)
                Form.Label107.Visible = True
                Form.Label107.Text = strLangChi(78708)
                Form.Label108.Visible = True
                Form.Label108.Text = strLangChi(78708)
                Form.Label109.Visible = True
                Form.Label109.Text = strLangChi(78708)
                Form.Label110.Visible = True
                Form.Label110.Text = strLangChi(102252)
                Form.Label111.Visible = True
                Form.Label111.Text = strLangChi(13820)
            Else
                Form.Label1.Visible = True
                Form.Label1.Text = strLangChi(15072)
                Form.Label7.Visible = True
                Form.Label7.Text = strLangChi(6060)
                Form.Label8.Visible = True
                Form.Label8.Text = strLangChi(6098)
                Form.Label9.Visible = True
                Form.Label9.Text = strLangChi(95248)
                Form.Label10.Visible = True
                Form.Label10.Text = strLangChi(96704)
                Form.Label11.Visible = True
                Form.Label11.Text = strLangChi(44772)
                Form.Label107.Visible = True
                Form.Label107.Text = strLangChi(78708)
                Form.Label108.Visible = True
                Form.Label108.Text = strLangChi(78708)
                Form.Label109.Visible = True
                Form.Label109.Text = strLangChi(78708)
                Form.Label110.Visible = True
                Form.Label110.Text = strLangChi(102252)
                Form.Label111.Visible = True
                Form.Label111.Text = strLangChi(13820)
            End If

            Form.MyNumericUpDown1.Visible = True
            Form.MyNumericUpDown1.DecimalPlaces = 0
            Form.MyNumericUpDown1.ZShowText = Form.Label1.Text
            ' The template number is limited to 0 through the camera's MB_Count minus 1, so with
            ' MB_Count 3 the allowed values are 0, 1 and 2.
            Form.MyNumericUpDown1.Maximum = Form.Dis.Camera.MB_Count - 1
            Form.MyNumericUpDown1.Minimum = 0
            Form.MyNumericUpDown1.Value = Form.Checked(Form.MyNumericUpDown1, T_Num)

            Form.MyNumericUpDown7.Visible = True
            Form.MyNumericUpDown7.DecimalPlaces = 4
            Form.MyNumericUpDown7.ZShowText = Form.Label7.Text
            ' X, Y and Z are bounded by the dispenser's axis limits and shown with four decimals.
            Form.MyNumericUpDown7.Maximum = Form.Dis.X_Max
            Form.MyNumericUpDown7.Minimum = Form.Dis.X_Min
            Form.MyNumericUpDown7.Value = Form.Checked(Form.MyNumericUpDown7, X)

            Form.MyNumericUpDown8.Visible = True
            Form.MyNumericUpDown8.DecimalPlaces = 4
            Form.MyNumericUpDown8.ZShowText = Form.Label8.Text
            Form.MyNumericUpDown8.Maximum = Form.Dis.Y_Max
            Form.MyNumericUpDown8.Minimum = Form.Dis.Y_Min
            Form.MyNumericUpDown8.Value = Form.Checked(Form.MyNumericUpDown8, Y)

            Form.MyNumericUpDown9.Visible = True
            Form.MyNumericUpDown9.DecimalPlaces = 4
            Form.MyNumericUpDown9.ZShowText = Form.Label9.Text
            Form.MyNumericUpDown9.Maximum = Form.Dis.Z_Max
            Form.MyNumericUpDown9.Minimum = Form.Dis.Z_Min
            Form.MyNumericUpDown9.Value = Form.Checked(Form.MyNumericUpDown9, Z)

            Form.MyNumericUpDown10.Visible = True
            Form.MyNumericUpDown10.DecimalPlaces = 3
            Form.MyNumericUpDown10.ZShowText = Form.Label10.Text
            ' Speed ranges from 1 up to the form's MaxSpeed, with three decimals.
            Form.MyNumericUpDown10.Maximum = Form.MaxSpeed
            Form.MyNumericUpDown10.Minimum = 1
            Form.MyNumericUpDown10.Value = Form.Checked(Form.MyNumericUpDown10, Speed)

            Form.MyNumericUpDown11.Visible = True
            Form.MyNumericUpDown11.DecimalPlaces = 0
            Form.MyNumericUpDown11.ZShowText = Form.Label11.Text
            ' Delay is whole-numbered and capped at 1000 in the editor, well inside the UShort
            ' field's range.
            Form.MyNumericUpDown11.Maximum = 1000
            Form.MyNumericUpDown11.Minimum = 0
            Form.MyNumericUpDown11.Value = Form.Checked(Form.MyNumericUpDown11, Delay)

        End Sub
    End Structure

    Partial Structure DJ_Vision2
        Public X, Y, Z, Speed As Double
        Public Delay, T_Num As UShort
        ''' <summary>
        ''' Adjust_EN is read and written only by ToObj and ToString; Run does not consult it.
        ''' </summary>
        Public Adjust_EN As UShort
        Public Function ToObj(ByVal Str As String) As Boolean
            ' Parsing is refused while the PLC is not running, and the fields then keep their
            ' previous values.
            If PLC.PLCRun = False Then Return False
            ' The first token must equal a fixed keyword. Only then are the fields reset and the
            ' remaining tokens applied, so a rejected line also leaves the fields untouched.
            Dim strs = Split(Str, strLangChi(12530))
            If strs.Length > 0 Then
                If strs(0) = strLangChi(45298) Then
                    X = 0
                    Y = 0
                    Z = 0
                    ' Keys absent from the line keep these defaults: Speed 300 and everything else
                    ' 0. Delay here defaults to 0, not the 100 used by Data_Update in DJ_Vision1.
                    Speed = 300
                    Delay = 0
                    T_Num = 0
                    Adjust_EN = 0
                    For i = 1 To strs.Length - 1
                        ' Each token is matched by prefix in case order, and the first match wins.
                        ' The fixed Remove counts of 2, 6 or 10 characters must equal the length
                        ' of the matching prefix. A token matching no prefix is skipped, and a
                        ' repeated key overwrites the earlier value.
                        Select Case True
                            Case strs(i).StartsWith(strLangChi(13992))
                                X = CDbl(strs(i).Remove(0, 2))
                            Case strs(i).StartsWith(strLangChi(14000))
                                Y = CDbl(strs(i).Remove(0, 2))
                            Case strs(i).StartsWith(strLangChi(125410))
                                Z = CDbl(strs(i).Remove(0, 2))
                            Case strs(i).StartsWith(strLangChi(125418))
                                Speed = CDbl(strs(i).Remove(0, 6))
                            Case strs(i).StartsWith(strLangChi(127472))
                                ' CDbl throws on non-numeric text, and CUShort throws for values
                                ' below 0 or above 65535. Fractional values are rounded, so 12.6
                                ' becomes 13.
                                Delay = CUShort(CDbl(strs(i).Remove(0, 6)))
                            Case strs(i).StartsWith(strLangChi(130650))
                                T_Num = CUShort(CDbl(strs(i).Remove(0, 6)))
                            Case strs(i).StartsWith(strLangChi(130782))
                                Adjust_EN = CUShort(CDbl(strs(i).Remove(0, 10)))
                        End Select
                    Next

                    Return True
                End If
            End If

            Return False
        End Function

        ''' <summary>
        ''' Emits every field ToObj reads, each preceded by a strLangChi label. X, Y and Z go
        ''' through Format with 4 and Speed with 3, while the UShort fields are written with CStr.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return strLangChi(130806) & Format(X, 4) & strLangChi(120408) & Format(Y, 4) & strLangChi(125506) & Format(Z, 4) & strLangChi(125516) & Format(Speed, 3) & strLangChi(129690) & CStr(Delay) & strLangChi(130690) & CStr(T_Num) & strLangChi(130830) & CStr(Adjust_EN)
        End Function
        ''' <summary>
        ''' Queues and runs the motion for this step, passing i to every XT call and setting Dis.H
        ''' to i plus 1 at the end.
        ''' </summary>
        Friend Sub Run(ByVal i As Integer, ByRef Dis As Dispensing)
            ' dot_complete is fixed at True, so the later branch depends only on whether
            ' CCD_Pos.Complete1 is True.
            Dim dot_complete = True
            Dim vel As Double
            Dim movePos As New BaseStructure.XYZPosition
            Dim p1, p2, p3 As New BaseStructure.XYPosition
            Dim C2, Cv, C As Double
            ' When Dis.DJArray has entries, the step's X/Y is shifted by the current ArrayX and
            ' ArrayY values before Pos is applied with DJRotate.Angle.
            If Dis.DJArray.Count > 0 Then
                p1.X = X + Dis.ArrayX()
                p1.Y = Y + Dis.ArrayY()
            Else
                p1.X = X
                p1.Y = Y
            End If
            ' X2/Y2 receive Pos of p1 for the rotation angle. The same uncorrected value is
            ' written back at the end of Run.
            Dis.CCD_Pos.X2 = Pos(p1, Dis.DJRotate.Angle).X
            Dis.CCD_Pos.Y2 = Pos(p1, Dis.DJRotate.Angle).Y

            ' When Adjust_Complete is set, the target plus the stored X2_p/Y2_p offset is taken
            ' relative to RotateCenPos. That vector is given as length Cv and angle C2 from Angle,
            ' then rebuilt as p3 with the same length at angle C2 minus CCD_Pos.C.
            If Dis.Adjust_Complete Then
                p2.X = Dis.CCD_Pos.X2 + Dis.CCD_Pos.X2_p - Dis.RotateCenPos.X
                p2.Y = Dis.CCD_Pos.Y2 + Dis.CCD_Pos.Y2_p - Dis.RotateCenPos.Y
                Cv = Math.Sqrt(Math.Pow(p2.X, 2) + Math.Pow(p2.Y, 2))
                ' A target exactly on the rotation centre has zero length, so Angle is not called
                ' and p3 stays at the centre.
                If Cv > 0 Then
                    C2 = Angle(p2, Cv)
                    ' Angles above pi are shifted down by 2 pi before CCD_Pos.C is subtracted; for
                    ' example 3/2 pi becomes -pi/2.
                    If C2 > Math.PI Then
                        C2 -= Math.PI * 2
                    End If
                    C = C2 - Dis.CCD_Pos.C
                    p3.X = Cv * Math.Cos(C)
                    p3.Y = Cv * Math.Sin(C)
                Else
                    p3.X = 0
                    p3.Y = 0
                End If

                ' The two offset updates reduce to X2_p = p3.X + RotateCenPos.X minus the old X2,
                ' the distance the correction moved the target. If the old X2 is 10 and p3.X plus
                ' RotateCenPos.X is 7, X2_p ends at -3 whatever it held before. These updates must
                ' run before X2/Y2 are overwritten.
                Dis.CCD_Pos.X2_p += p3.X + Dis.RotateCenPos.X - Dis.CCD_Pos.X2 - Dis.CCD_Pos.X2_p
                Dis.CCD_Pos.Y2_p += p3.Y + Dis.RotateCenPos.Y - Dis.CCD_Pos.Y2 - Dis.CCD_Pos.Y2_p
                Dis.CCD_Pos.X2 = p3.X + Dis.RotateCenPos.X
                Dis.CCD_Pos.Y2 = p3.Y + Dis.RotateCenPos.Y
            End If
            ' Complete2 is cleared on every run, whether or not the correction above was applied.
            Dis.CCD_Pos.Complete2 = False

            ' When CCD_Pos.Complete1 is True, the 点胶, 测高 and AOI starting points include the
            ' X1_p/Y1_p offset; otherwise those offsets are left out. In both branches 初始 uses the
            ' current X/Y axis positions minus OriginPos1, and 检测 uses Dot unchanged.
            If dot_complete = Dis.CCD_Pos.Complete1 Then
                Select Case Dis.Tag
                    Case DJ_Tag.初始
                        movePos.X = Dis.AxisX(0).Position - Dis.OriginPos1.X
                        movePos.Y = Dis.AxisY(0).Position - Dis.OriginPos1.Y
                    Case DJ_Tag.点胶
                        movePos.X = Dis.Dot.X + Dis.CCD_Pos.X1_p + Dis.Valve_offset.X
                        movePos.Y = Dis.Dot.Y + Dis.CCD_Pos.Y1_p + Dis.Valve_offset.Y
                    Case DJ_Tag.检测
                        movePos.X = Dis.Dot.X
                        movePos.Y = Dis.Dot.Y
                    Case DJ_Tag.测高
                        movePos.X = Dis.Dot.X + Dis.CCD_Pos.X1_p + Dis.Altimetry_offset.X
                        movePos.Y = Dis.Dot.Y + Dis.CCD_Pos.Y1_p + Dis.Altimetry_offset.Y
                    Case DJ_Tag.AOI
                        movePos.X = Dis.Dot.X + Dis.CCD_Pos.X1_p
                        movePos.Y = Dis.Dot.Y + Dis.CCD_Pos.Y1_p
                End Select
            Else
                Select Case Dis.Tag
                    Case DJ_Tag.初始
                        movePos.X = Dis.AxisX(0).Position - Dis.OriginPos1.X
                        movePos.Y = Dis.AxisY(0).Position - Dis.OriginPos1.Y
                    Case DJ_Tag.点胶
                        movePos.X = Dis.Dot.X + Dis.Valve_offset.X
                        movePos.Y = Dis.Dot.Y + Dis.Valve_offset.Y
                    Case DJ_Tag.检测
                        movePos.X = Dis.Dot.X
                        movePos.Y = Dis.Dot.Y
                    Case DJ_Tag.测高
                        movePos.X = Dis.Dot.X + Dis.Altimetry_offset.X
                        movePos.Y = Dis.Dot.Y + Dis.Altimetry_offset.Y
                    Case DJ_Tag.AOI
                        movePos.X = Dis.Dot.X
                        movePos.Y = Dis.Dot.Y
                End Select
            End If
            ' Approach speed is the Z axis's DotMaxVel entry at index DotCount() minus 1, so index
            ' 4 when DotCount returns 5. The first line goes to movePos at the wait height.
            vel = Dis.AxisZ(0).DotMaxVel(Dis.AxisZ(0).DotCount() - 1)
            movePos.Z = Dis.WaitPos_Z
            Dis.XT_Conti_Lines(movePos, vel, 0, i)
            Dis.EndDot.X = Dis.CCD_Pos.X2
            Dis.EndDot.Y = Dis.CCD_Pos.Y2
            Dis.EndDot.Z = Dis.WaitPos_Z
            ' The horizontal move to the corrected target, still at the wait height, uses the
            ' step's own Speed.
            vel = Speed
            Dis.XT_Conti_Lines(Dis.EndDot, vel, 0, i)

            vel = Dis.AxisZ(0).DotMaxVel(Dis.AxisZ(0).DotCount() - 1)
            ' The last line lowers Z to the step's height at the Z axis velocity. Delay is then
            ' buffered before XT_Run is called, so the three lines and the delay are queued in
            ' this order.
            Dis.EndDot.Z = Z
            Dis.XT_Conti_Lines(Dis.EndDot, vel, 0, i)
            Dis.XT_BufDelay(Delay, i, -1)
            Dis.XT_Run()
            ' Dot records the corrected point just reached, and X2/Y2 return to the uncorrected
            ' value from p1. Tag becomes 检测, which makes the next Run of this structure take its
            ' first target from Dot without an offset.
            Dis.Dot.X = Dis.CCD_Pos.X2
            Dis.Dot.Y = Dis.CCD_Pos.Y2
            Dis.Dot.Z = Dis.EndDot.Z
            Dis.CCD_Pos.X2 = Pos(p1, Dis.DJRotate.Angle).X
            Dis.CCD_Pos.Y2 = Pos(p1, Dis.DJRotate.Angle).Y
            Dis.Tag = DJ_Tag.检测
            Dis.H = i + 1

        End Sub
    End Structure
End Class
