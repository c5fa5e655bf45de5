' Reads, writes, runs and edits two kinds of dispensing program step: a single dispense point
' (DJ_Line) and a group line record (DJ_GroupLine). Each step is stored as one tab-separated line
' whose first field is a fixed tag and whose other fields are "Key:value" pairs. ToString writes
' that form and ToObj reads it back. DJ_Line.Run turns the stored point into machine coordinates,
' queues the motion on the Dispensing instance and records the resulting position, velocity and
' tag there for later steps. Data_Update fills the shared edit form's labels and numeric boxes for
' a point step.
Imports HalconDotNet
Imports Modbus.Device
Imports System.Net.Sockets

Imports System.Windows.Forms
Imports DSCom
Imports Modbus

Partial Public Class Dispensing
    Partial Public Structure DJ_Line



        ''' <summary>
        ''' Returns False and leaves the structure untouched when PLC.PLCRun is false or the first
        ''' field is not the "Dispense Point" tag. Otherwise it returns True after parsing the
        ''' remaining fields.
        ''' </summary>
        Public Function ToObj(ByVal Str As String) As Boolean
            Dim str1 As String
            Dim B() As String
            Dim i As Integer

            If PLC.PLCRun Then
                B = Split(Str, vbTab)
                If B.Length > 0 Then
                    str1 = B(0)
                    Select Case str1
                        Case "Dispense Point" '点胶点
                            ' Defaults are reset before parsing, so keys missing from the line
                            ' keep them. For example, "Dispense Point<TAB>X:1.5" gives X=1.5,
                            ' Speed=50 and zeros elsewhere.
                            Me.X = 0
                            Me.Y = 0
                            Me.Z = 0
                            Me.Speed = 50
                            Me.EndVel = 0
                            Me.EndDelay = 0
                            ' Fields are matched by prefix in any order, and unknown fields are
                            ' skipped. If a key repeats, the last one wins. Values go through
                            ' implicit string-to-number conversion, so a non-numeric value raises
                            ' a conversion exception instead of making the method return False.
                            For i = 1 To B.Length - 1
                                Select Case True

                                    Case B(i).StartsWith("X:")
                                        Me.X = B(i).Remove(0, 2)

                                    Case B(i).StartsWith("Y:")
                                        Me.Y = B(i).Remove(0, 2)

                                    Case B(i).StartsWith("Z:")
                                        Me.Z = B(i).Remove(0, 2)

                                    Case B(i).StartsWith("Vel:")
                                        Me.Speed = B(i).Remove(0, 4)

                                    Case B(i).StartsWith("EndVelRatio:")
                                        Me.EndVel = B(i).Remove(0, 12)

                                    Case B(i).StartsWith("EndDelay:")
                                        ' The delay text passes through CDbl and then CUShort, so
                                        ' a fractional value is rounded to the nearest integer. A
                                        ' negative value or one above 65535 raises an overflow
                                        ' exception.
                                        Me.EndDelay = CUShort(CDbl(B(i).Remove(0, 9)))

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
        ''' Writes exactly the keys that ToObj reads. Coordinates use 4 decimals, Speed and EndVel
        ''' use 3, and EndDelay is a plain integer, so a round trip keeps only that precision.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return "Dispense Point" & vbTab _
                & "X:" & Module1.Format(Me.X, 4) & vbTab _
                & "Y:" & Module1.Format(Me.Y, 4) & vbTab _
                & "Z:" & Module1.Format(Me.Z, 4) & vbTab _
                & "Vel:" & Module1.Format(Me.Speed, 3) & vbTab _
                & "EndVelRatio:" & Module1.Format(Me.EndVel, 3) & vbTab _
                & "EndDelay:" & CStr(Me.EndDelay)
        End Function

        ''' <summary>
        ''' i is passed through to the motion buffer calls, and H becomes i + 1 afterwards. Dis is
        ''' updated in place, both through its motion calls and through its Dot, EndDot, Vel, Tag
        ''' and H fields.
        ''' </summary>
        Friend Sub Run(ByVal i As Integer, ByRef Dis As Dispensing)
            Dim Vel As Double
            Dim NewPos As XYPosition = New XYPosition
            Dim NewPos1 As XYPosition = New XYPosition
            Dim NewPos2 As XYPosition = New XYPosition
            Dim AngleR As Double, AngleR1 As Double
            Dim Distant As Double

            ' When an array layout exists, the current array offset from Dis.ArrayX()/ArrayY() is
            ' added to the programmed point. Otherwise the point is used as is.
            If Dis.DJArray.Count > 0 Then
                NewPos.X = Me.X + Dis.ArrayX()
                NewPos.Y = Me.Y + Dis.ArrayY()
            Else
                NewPos.X = Me.X
                NewPos.Y = Me.Y
            End If

            ' NewPos2 is the point rotated by the program rotation angle. Every camera case below
            ' starts from it.
            NewPos2 = Dispensing.Pos(NewPos, Dis.DJRotate.Angle)

            ' The case is chosen by which camera marks are complete. Mark 1 alone applies only its
            ' translation X1_p/Y1_p, and mark 2 alone applies X2_p/Y2_p. Both marks also rotate
            ' the point about mark 1 by CCD_Pos.C. Neither mark applies no camera correction. The
            ' valve offset is added in every case.
            Select Case True
                Case Dis.CCD_Pos.Complete1 And (Not Dis.CCD_Pos.Complete2)
                    Dis.EndDot.X = NewPos2.X + Dis.CCD_Pos.X1_p + Dis.Valve_offset.X
                    Dis.EndDot.Y = NewPos2.Y + Dis.CCD_Pos.Y1_p + Dis.Valve_offset.Y
                Case Dis.CCD_Pos.Complete2 And (Not Dis.CCD_Pos.Complete1)
                    Dis.EndDot.X = NewPos2.X + Dis.CCD_Pos.X2_p + Dis.Valve_offset.X
                    Dis.EndDot.Y = NewPos2.Y + Dis.CCD_Pos.Y2_p + Dis.Valve_offset.Y
                Case Dis.CCD_Pos.Complete1 And Dis.CCD_Pos.Complete2
                    ' This is the vector from mark 1 to the rotated point. The rotation below is
                    ' applied to this vector, not to the absolute position.
                    NewPos1.X = NewPos2.X - Dis.CCD_Pos.X1
                    NewPos1.Y = NewPos2.Y - Dis.CCD_Pos.Y1
                    ' For example, a vector of (3, 4) gives a Distant of 5.
                    Distant = Math.Sqrt((NewPos1.X) ^ 2 + (NewPos1.Y) ^ 2)
                    ' A point lying exactly on mark 1 keeps a zero vector, and Module1.Angle is
                    ' not called with a zero distance.
                    If Distant > 0 Then
                        AngleR1 = Module1.Angle(NewPos1, Distant)
                        ' Angles above π are shifted down by 2π, so 3π/2 becomes −π/2. The cosine
                        ' and sine below are unchanged by this shift.
                        If AngleR1 > Math.PI Then
                            AngleR1 = AngleR1 - 2 * Math.PI
                        End If
                        ' Worked example: a vector of (5, 0) has angle 0. With C = π/2, AngleR is
                        ' π/2, so the vector becomes about (0, 5).
                        AngleR = AngleR1 + Dis.CCD_Pos.C
                        NewPos.X = Distant * Math.Cos(AngleR)
                        NewPos.Y = Distant * Math.Sin(AngleR)
                    Else
                        NewPos.X = 0
                        NewPos.Y = 0
                    End If

                    ' The mark 1 position is added back to undo the subtraction above, then the
                    ' mark 1 translation and the valve offset are added.
                    Dis.EndDot.X = NewPos.X + Dis.CCD_Pos.X1 + Dis.CCD_Pos.X1_p + Dis.Valve_offset.X
                    Dis.EndDot.Y = NewPos.Y + Dis.CCD_Pos.Y1 + Dis.CCD_Pos.Y1_p + Dis.Valve_offset.Y
                Case Else
                    Dis.EndDot.X = NewPos2.X + Dis.Valve_offset.X
                    Dis.EndDot.Y = NewPos2.Y + Dis.Valve_offset.Y
            End Select

            ' Z takes no rotation or camera correction. It is the programmed Z plus ZRevision plus
            ' DisPos_Z.
            Dis.EndDot.Z = Me.Z + Dis.ZRevision + Dis.DisPos_Z

            ' Speed is a percentage of the base velocity. For example, DJINIT.Vel 200 with Speed
            ' 50 gives 100.
            Vel = Dis.DJINIT.Vel / 100 * Me.Speed

            ' The end velocity is EndVel percent of Vel. Continuing the example, EndVel 20 gives
            ' an end velocity of 20, and EndVel 0 gives 0.
            Dis.XT_Conti_Lines(Dis.EndDot, Vel, (Vel * Me.EndVel / 100), i)

            ' A dwell is queued after the line move only when the delay is positive. A zero delay
            ' adds nothing to the buffer.
            If Me.EndDelay > 0 Then
                Dis.XT_BufDelay(Me.EndDelay, i, -1)
            End If

            ' Dot keeps the rotated programmed XY without camera or valve offsets, but takes Z
            ' from EndDot. Vel, Tag and H record this step's state on Dis.
            Dis.Dot.X = NewPos2.X
            Dis.Dot.Y = NewPos2.Y
            Dis.Dot.Z = Dis.EndDot.Z
            Dis.Vel = Vel

            Dis.Tag = DJ_Tag.点胶
            Dis.H = i + 1

        End Sub

        ''' <summary>
        ''' Each call appends a suffix to the form title, so calling it twice on one form appends
        ''' twice. With init True, the fields are reset to the same defaults ToObj uses. With init
        ''' False, the current values are kept and the type combo box is set to CP.
        ''' </summary>
        Friend Sub Data_Update(ByRef Form As DJ_Edit_Form, ByVal init As Boolean)
            Select Case SysLanguage
                Case LanguageEnum.英文
                    Form.Text += ":Dis"
                Case Else
                    Form.Text += ":点胶"
            End Select

            If init Then
                Me.X = 0
                Me.Y = 0
                Me.Z = 0
                Me.Speed = 50
                Me.EndVel = 0
                Me.EndDelay = 0
            Else
                Form.ComboBox1.SelectedIndex = DJ_Type.CP
            End If

            ' The import-position button is shown only when the Dispensing instance allows
            ' importing.
            Form.导入位置1.Visible = Form.Dis.ImportEn

            ' The two language branches differ only in the texts of Label4 to Label6. X, Y and Z
            ' labels are the same in both.
            Select Case SysLanguage
                Case LanguageEnum.中文
                    Form.Label1.Visible = True
                    Form.Label1.Text = "X:"

                    Form.Label2.Visible = True
                    Form.Label2.Text = "Y:"

                    Form.Label3.Visible = True
                    Form.Label3.Text = "Z"

                    Form.Label4.Visible = True
                    Form.Label4.Text = LanguageSet.ChangeSpeed

                    Form.Label5.Visible = True
                    Form.Label5.Text = LanguageSet.ChangeLocalVel

                    Form.Label6.Visible = True
                    Form.Label6.Text = LanguageSet.Delay
                Case Else
                    Form.Label1.Visible = True
                    Form.Label1.Text = "X:"

                    Form.Label2.Visible = True
                    Form.Label2.Text = "Y:"

                    Form.Label3.Visible = True
                    Form.Label3.Text = "Z"


                    Form.Label4.Visible = True
                    Form.Label4.Text = LanguageSet.Speed

                    Form.Label5.Visible = True
                    Form.Label5.Text = "V-Ratio%:"

                    Form.Label6.Visible = True
                    Form.Label6.Text = LanguageSet.Delay3
            End Select

            ' All six Label101 to Label106 are made visible with a position caption, whatever the
            ' language.
            Form.Label101.Visible = True
            Form.Label101.Text = "Dis_Pos:"
            Form.Label102.Visible = True
            Form.Label102.Text = "Dis_Pos:"
            Form.Label103.Visible = True
            Form.Label103.Text = "Dis_Pos:"
            Form.Label104.Visible = True
            Form.Label104.Text = "Dis_Pos:"
            Form.Label105.Visible = True
            Form.Label105.Text = "Dis_Pos:"
            Form.Label106.Visible = True
            Form.Label106.Text = "DisPos:"

            ' The X, Y and Z boxes take their bounds from the machine axis limits on Form.Dis.
            ' Maximum and Minimum are set before Value, and Value passes through Form.Checked with
            ' the control.
            Form.MyNumericUpDown1.Visible = True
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
            ' The speed box allows 0.01 to 100, matching Run's use of Speed as a percentage of the
            ' base velocity.
            Form.MyNumericUpDown4.Maximum = 100
            Form.MyNumericUpDown4.Minimum = 0.01
            Form.MyNumericUpDown4.Value = Form.Checked(Form.MyNumericUpDown4, Me.Speed)

            Form.MyNumericUpDown5.Visible = True
            Form.MyNumericUpDown5.DecimalPlaces = 3
            Form.MyNumericUpDown5.ZShowText = Form.Label5.Text
            ' The end-velocity ratio allows 0 to 100, the percentage applied to Vel in Run.
            Form.MyNumericUpDown5.Maximum = 100
            Form.MyNumericUpDown5.Minimum = 0
            Form.MyNumericUpDown5.Value = Form.Checked(Form.MyNumericUpDown5, Me.EndVel)

            Form.MyNumericUpDown6.Visible = True
            ' The delay box shows whole numbers from 0 to 10000, matching the integer form written
            ' by ToString.
            Form.MyNumericUpDown6.DecimalPlaces = 0
            Form.MyNumericUpDown6.ZShowText = Form.Label11.Text
            Form.MyNumericUpDown6.Maximum = 10000
            Form.MyNumericUpDown6.Minimum = 0
            Form.MyNumericUpDown6.Value = Form.Checked(Form.MyNumericUpDown6, Me.EndDelay)

        End Sub

    End Structure

    Partial Public Structure DJ_GroupLine
        ''' <summary>
        ''' The start and end points of the group line are in program coordinates. ToString writes
        ''' them with 4 decimals.
        ''' </summary>
        Public START_X As Double
        Public START_Y As Double
        Public START_Z As Double
        Public END_X As Double
        Public END_Y As Double
        Public END_Z As Double
        ''' <summary>
        ''' Speed is stored under the key "Vel:", the same key DJ_Line uses.
        ''' </summary>
        Public Speed As Double
        Public ActuateNum As Integer
        Public Value As Double
        Public Extend_F As Double
        Public Extend_R As Double
        Public Shift As Double

        ''' <summary>
        ''' Follows the same rules as DJ_Line.ToObj but expects the "Dispense GroupLine" tag. It
        ''' returns False without changes when the PLC is not running or the tag differs.
        ''' </summary>
        Public Function ToObj(ByVal Str As String) As Boolean
            Dim str1 As String
            Dim B() As String
            Dim i As Integer

            If PLC.PLCRun Then
                B = Split(Str, vbTab)
                If B.Length > 0 Then
                    str1 = B(0)
                    Select Case str1
                        Case "Dispense GroupLine"
                            ' Defaults are reset first, so absent keys leave Speed 50, Value 1,
                            ' both Extend fields 2 and everything else 0.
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

                            ' Prefixes are matched in any order and unknown fields are skipped.
                            ' "START_X:" and "END_X:" cannot collide, because each field must
                            ' begin with its full prefix.
                            For i = 1 To B.Length - 1
                                Select Case True

                                    Case B(i).StartsWith("START_X:")
                                        Me.START_X = B(i).Remove(0, 8)

                                    Case B(i).StartsWith("START_Y:")
                                        Me.START_Y = B(i).Remove(0, 8)

                                    Case B(i).StartsWith("START_Z:")
                                        Me.START_Z = B(i).Remove(0, 8)

                                    Case B(i).StartsWith("END_X:")
                                        Me.END_X = B(i).Remove(0, 6)

                                    Case B(i).StartsWith("END_Y:")
                                        Me.END_Y = B(i).Remove(0, 6)

                                    Case B(i).StartsWith("END_Z:")
                                        Me.END_Z = B(i).Remove(0, 6)

                                    Case B(i).StartsWith("Vel:")
                                        Me.Speed = B(i).Remove(0, 4)

                                    Case B(i).StartsWith("ActuateNum:")
                                        ' ActuateNum is parsed through CDbl, so text such as "3.0"
                                        ' is accepted. A fraction is rounded by CInt, with halves
                                        ' going to the even number.
                                        Me.ActuateNum = CInt(CDbl(B(i).Remove(0, 11)))

                                    Case B(i).StartsWith("Value:")
                                        Me.Value = B(i).Remove(0, 6)

                                    Case B(i).StartsWith("Extend_F:")
                                        Me.Extend_F = B(i).Remove(0, 9)

                                    Case B(i).StartsWith("Extend_R:")
                                        Me.Extend_R = B(i).Remove(0, 9)

                                    Case B(i).StartsWith("Shift:")
                                        Me.Shift = B(i).Remove(0, 6)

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
        ''' Writes every key ToObj reads. Value uses 2 decimals, Speed 3, coordinates and offsets 4,
        ''' and ActuateNum is a plain integer.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return "Dispense GroupLine" & vbTab _
                 & "START_X:" & Module1.Format(Me.START_X, 4) & vbTab _
                 & "START_Y:" & Module1.Format(Me.START_Y, 4) & vbTab _
                 & "START_Z:" & Module1.Format(Me.START_Z, 4) & vbTab _
                 & "END_X:" & Module1.Format(Me.END_X, 4) & vbTab _
                 & "END_Y:" & Module1.Format(Me.END_Y, 4) & vbTab _
                 & "END_Z:" & Module1.Format(Me.END_Z, 4) & vbTab _
                & "Vel:" & Module1.Format(Me.Speed, 3) & vbTab _
                & "ActuateNum:" & CStr(Me.ActuateNum) & vbTab _
                & "Value:" & Module1.Format(Me.Value, 2) & vbTab _
                & "Extend_F:" & Module1.Format(Me.Extend_F, 4) & vbTab _
                & "Extend_R:" & Module1.Format(Me.Extend_R, 4) & vbTab _
                & "Shift:" & Module1.Format(Me.Shift, 4)

        End Function


    End Structure

End Class
