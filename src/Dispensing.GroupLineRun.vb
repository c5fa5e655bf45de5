' Queues a lead-in move and a dispensing line on the motion controller, then sets up valve
' triggers along that line. Run builds the start and end points from the structure's fields. It
' adds the array offset when Dis.DJArray has entries and rotates each point through Dis.Pos. Each
' end is pushed out along the line by the extension and shift values, then corrected by the camera
' results in Dis.CCD_Pos and by Dis.Valve_offset. Both points go to Dis.XT_Conti_Lines, the start
' at the first axis's dot speed and the end at process speed, and then the valve triggers are
' registered. The final point, speed, tag and index are left in Dis for later steps.
Imports XT_MotionControlerExtend_Client_Lib

Partial Public Class Dispensing

    Partial Structure DJ_GroupLine

        ''' <summary>
        ''' i is the path index passed to each XT_Conti_Lines call, and Dis.H is set to i + 1 at the
        ''' end. Dis is ByRef because EndDot, Dot, Vel, Tag, H, Value and ValveNum are written back
        ''' to it.
        ''' </summary>
        Friend Sub Run(ByVal i As Integer, ByRef Dis As Dispensing)
            Dim delta_D As Double

            Dim LineAngle As Double

            delta_D = 0
            LineAngle = 0

            Dim GUJI As Double

            ' Buchang and GUJI are scratch values, reused for each vector and its length below.
            Dim Buchang As BaseStructure.XYPosition = New BaseStructure.XYPosition


            Dim PP_End As BaseStructure.XYPosition
            Dim PP_0 As BaseStructure.XYPosition
            Dim OffsetPos As BaseStructure.XYPosition

            PP_0 = New BaseStructure.XYPosition
            PP_End = New BaseStructure.XYPosition
            OffsetPos = New BaseStructure.XYPosition
            ' The array offset is added before rotation, so each copy of the line is rotated by
            ' Dis.DJRotate.Angle along with its offset.
            If Dis.DJArray.Count > 0 Then
                PP_0.X = START_X + Dis.ArrayX()
                PP_0.Y = START_Y + Dis.ArrayY()
            Else
                PP_0.X = START_X
                PP_0.Y = START_Y
            End If
            PP_0 = Dis.Pos(PP_0, Dis.DJRotate.Angle)


            If Dis.DJArray.Count > 0 Then
                PP_End.X = END_X + Dis.ArrayX()
                PP_End.Y = END_Y + Dis.ArrayY()
            Else
                PP_End.X = END_X
                PP_End.Y = END_Y
            End If
            PP_End = Dis.Pos(PP_End, Dis.DJRotate.Angle)


            ' Buchang points from the end point back to the start point, so the lead-in point is
            ' measured from PP_End.
            Buchang.X = PP_0.X - PP_End.X
            Buchang.Y = PP_0.Y - PP_End.Y

            GUJI = Math.Sqrt((Buchang.X) ^ 2 + (Buchang.Y) ^ 2)

            ' When start and end coincide, the offset stays zero and Angle is never called with a
            ' zero length. A length-zero line still queues both moves.
            If GUJI > 0 Then

                LineAngle = Angle(Buchang, GUJI)
                ' Angles above pi are wrapped by subtracting 2*pi. Because cos and sin have a
                ' period of 2*pi, this leaves the offset unchanged.
                If LineAngle > Math.PI Then
                    LineAngle = LineAngle - 2 * Math.PI
                End If


                ' The offset length is the line length plus Extend_F minus Shift. For example, a
                ' length of 10 with Extend_F = 2 and Shift = 0.5 gives 11.5, so the lead-in point
                ' lies 1.5 past PP_0 along the end-to-start direction.
                GUJI = GUJI + Extend_F - Shift

                OffsetPos.X = GUJI * Math.Cos(LineAngle)
                OffsetPos.Y = GUJI * Math.Sin(LineAngle)
            Else
                OffsetPos.X = 0
                OffsetPos.Y = 0
            End If


            Dim Dot_X As Double
            Dim Dot_Y As Double

            ' Dot_X and Dot_Y hold the lead-in point before any camera or valve correction.
            Dot_X = PP_End.X + OffsetPos.X
            Dot_Y = PP_End.Y + OffsetPos.Y

            ' Select Case True runs the first case whose condition is true. One camera result adds
            ' that camera's X_p/Y_p offset. Both results rotate the point instead. With neither,
            ' only the valve offset is added.
            Select Case True
                Case Dis.CCD_Pos.Complete1 And Not Dis.CCD_Pos.Complete2


                    Dis.EndDot.X = Dot_X + Dis.CCD_Pos.X1_p + Dis.Valve_offset.X
                    Dis.EndDot.Y = Dot_Y + Dis.CCD_Pos.Y1_p + Dis.Valve_offset.Y


                Case Dis.CCD_Pos.Complete2 And Not Dis.CCD_Pos.Complete1

                    Dis.EndDot.X = Dot_X + Dis.CCD_Pos.X2_p + Dis.Valve_offset.X
                    Dis.EndDot.Y = Dot_Y + Dis.CCD_Pos.Y2_p + Dis.Valve_offset.Y
                Case Dis.CCD_Pos.Complete1 And Dis.CCD_Pos.Complete2



                    ' With both camera results present, the point is rotated about (X1, Y1). The
                    ' code takes the point's radius and angle from that center, adds CCD_Pos.C to
                    ' the angle, and rebuilds the point.
                    Buchang.X = Dot_X - Dis.CCD_Pos.X1
                    Buchang.Y = Dot_Y - Dis.CCD_Pos.Y1

                    GUJI = Math.Sqrt((Buchang.X) ^ 2 + (Buchang.Y) ^ 2)

                    If GUJI > 0 Then
                        delta_D = Angle(Buchang, GUJI)

                        If delta_D > Math.PI Then
                            delta_D = delta_D - 2 * Math.PI
                        End If

                        LineAngle = delta_D + Dis.CCD_Pos.C
                        OffsetPos.X = GUJI * Math.Cos(LineAngle)
                        OffsetPos.Y = GUJI * Math.Sin(LineAngle)
                    Else
                        OffsetPos.X = 0
                        OffsetPos.Y = 0
                    End If

                    ' The rotated point is moved back to the center (X1, Y1) and then shifted by
                    ' camera 1's X1_p/Y1_p and the valve offset. Camera 2's offsets are not used
                    ' in this case.
                    Dis.EndDot.X = OffsetPos.X + Dis.CCD_Pos.X1 + Dis.CCD_Pos.X1_p + Dis.Valve_offset.X
                    Dis.EndDot.Y = OffsetPos.Y + Dis.CCD_Pos.Y1 + Dis.CCD_Pos.Y1_p + Dis.Valve_offset.Y
                Case Else
                    Dis.EndDot.X = Dot_X + Dis.Valve_offset.X
                    Dis.EndDot.Y = Dot_Y + Dis.Valve_offset.Y


            End Select

            ' Z is the line's start height plus Dis.ZRevision and Dis.DisPos_Z. The same
            ' corrections are applied to END_Z below.
            Dis.EndDot.Z = START_Z + Dis.ZRevision + Dis.DisPos_Z
            Dim vel As Double
            ' The lead-in move uses DotMaxVel(0) of the first X axis rather than the line's
            ' process speed.
            vel = Dis.AxisX(0).DotMaxVel(0)

            Dis.XT_Conti_Lines(Dis.EndDot, vel, 0, i)

            ' This vector is the reverse of the first one, from start to end. The end point is
            ' therefore measured from PP_0.
            Buchang.X = PP_End.X - PP_0.X
            Buchang.Y = PP_End.Y - PP_0.Y


            GUJI = Math.Sqrt((Buchang.X) ^ 2 + (Buchang.Y) ^ 2)

            If GUJI > 0 Then
                LineAngle = Angle(Buchang, GUJI)
                If LineAngle > Math.PI Then
                    LineAngle = LineAngle - 2 * Math.PI
                End If


                ' The end is pushed out by Extend_R plus Shift. With the lead-in point's minus
                ' Shift, this moves both ends the same distance Shift along the line.
                GUJI = GUJI + Extend_R + Shift

                OffsetPos.X = GUJI * Math.Cos(LineAngle)
                OffsetPos.Y = GUJI * Math.Sin(LineAngle)
            Else
                OffsetPos.X = 0
                OffsetPos.Y = 0
            End If
            ' Dot_X and Dot_Y now hold the uncorrected end point, and they are later copied to
            ' Dis.Dot.
            Dot_X = PP_0.X + OffsetPos.X
            Dot_Y = PP_0.Y + OffsetPos.Y

            ' This applies the same camera and valve correction as for the lead-in point, now to
            ' the end point.
            Select Case True
                Case Dis.CCD_Pos.Complete1 And Not Dis.CCD_Pos.Complete2


                    Dis.EndDot.X = Dot_X + Dis.CCD_Pos.X1_p + Dis.Valve_offset.X
                    Dis.EndDot.Y = Dot_Y + Dis.CCD_Pos.Y1_p + Dis.Valve_offset.Y


                Case Dis.CCD_Pos.Complete2 And Not Dis.CCD_Pos.Complete1

                    Dis.EndDot.X = Dot_X + Dis.CCD_Pos.X2_p + Dis.Valve_offset.X
                    Dis.EndDot.Y = Dot_Y + Dis.CCD_Pos.Y2_p + Dis.Valve_offset.Y
                Case Dis.CCD_Pos.Complete1 And Dis.CCD_Pos.Complete2

                    Buchang.X = Dot_X - Dis.CCD_Pos.X1
                    Buchang.Y = Dot_Y - Dis.CCD_Pos.Y1

                    GUJI = Math.Sqrt((Buchang.X) ^ 2 + (Buchang.Y) ^ 2)


                    If GUJI > 0 Then
                        delta_D = Angle(Buchang, GUJI)

                        If delta_D > Math.PI Then
                            delta_D = delta_D - 2 * Math.PI
                        End If
                        LineAngle = delta_D + Dis.CCD_Pos.C

                        OffsetPos.X = GUJI * Math.Cos(LineAngle)
                        OffsetPos.Y = GUJI * Math.Sin(LineAngle)
                    Else
                        OffsetPos.X = 0
                        OffsetPos.Y = 0
                    End If
                    Dis.EndDot.X = OffsetPos.X + Dis.CCD_Pos.X1 + Dis.CCD_Pos.X1_p + Dis.Valve_offset.X
                    Dis.EndDot.Y = OffsetPos.Y + Dis.CCD_Pos.Y1 + Dis.CCD_Pos.Y1_p + Dis.Valve_offset.Y
                Case Else
                    Dis.EndDot.X = Dot_X + Dis.Valve_offset.X
                    Dis.EndDot.Y = Dot_Y + Dis.Valve_offset.Y


            End Select

            ' Speed is a percentage of Dis.DJINIT.Vel. For example, Vel 200 with Speed 50 gives
            ' 100. This value is also used in the valve frequency check and stored in Dis.Vel.
            vel = Dis.DJINIT.Vel / 100 * Speed

            Dis.EndDot.Z = END_Z + Dis.ZRevision + Dis.DisPos_Z
            Dis.XT_Conti_Lines(Dis.EndDot, vel, 0, i)

            ' Triggers are set only when ValveEN is true and Value is positive. The positive check
            ' also keeps the distance-valve division by Value from failing.
            If Dis.ValveEN Then '点胶阀禁用
                If Value > 0 Then
                    Dis.Value = Value
                    ' A negative ActuateNum programs every valve in Dis.Valve. Otherwise only the
                    ' valve at index ActuateNum is programmed.
                    If ActuateNum < 0 Then
                        For Vi = 0 To Dis.Valve.Count - 1
                            Select Case True

                                Case TypeOf Dis.Valve(Vi) Is XT_Y_Unit
                                    With CType(Dis.Valve(Vi), XT_Y_Unit)
                                        ' The output is switched on at distance Extend_F with
                                        ' second argument 0 and off at Extend_R with second
                                        ' argument 1. Each trigger is delayed by Valve_Time_Offset
                                        ' divided by 1000.
                                        XT_Controler.Curve_Set_Cur_Trig_Output(Dis.iDMC, 0, Extend_F, Dis.Valve_Time_Offset / 1000, .ID, 1)
                                        XT_Controler.Curve_Set_Cur_Trig_Output(Dis.iDMC, 1, Extend_R, Dis.Valve_Time_Offset / 1000, .ID, 0)
                                    End With
                                Case TypeOf Dis.Valve(Vi) Is AxisValve
                                    With CType(Dis.Valve(Vi), AxisValve)
                                        ' The valve-axis speed is DispensingVel scaled by Value
                                        ' percent, capped at .Axis(False). For example, 50 at
                                        ' Value 80 gives 40, and a cap of 30 would use 30.
                                        ' Deceleration is set to 20 times the acceleration.
                                        If .DispensingVel * Value / 100 > .Axis(False) Then
                                            XT_Controler.Set_Cur_Trig_Axis_Run(Dis.iDMC, 0, Extend_F, Dis.Axis_Time_Offset / 1000, .Axis.ID, .Axis(False), .Axis.Acc(False), .Axis.Acc(False) * 20, .Height, 0)
                                        Else
                                            XT_Controler.Set_Cur_Trig_Axis_Run(Dis.iDMC, 0, Extend_F, Dis.Axis_Time_Offset / 1000, .Axis.ID, .DispensingVel * Value / 100, .Axis.Acc(False), .Axis.Acc(False) * 20, .Height, 0)
                                        End If

                                        ' A stop trigger at Extend_R ends the valve-axis motion
                                        ' started above.
                                        XT_Controler.Set_Cur_Trig_Axis_Stop(Dis.iDMC, 1, Extend_R, Dis.Axis_Time_Offset / 1000, .Axis.ID)
                                    End With
                                Case TypeOf Dis.Valve(Vi) Is DistanceValve
                                    Dis.ValveNum = Vi
                                    Dim DistR As Double
                                    Dim LengH As Double
                                    Dim W As Integer

                                    ' DistR is the curve length between points pnPoint_ID - 1 and
                                    ' pnPoint_ID, minus both extensions, so it is the length left
                                    ' for dots.
                                    DistR = XT_Controler.Curve_Get_LengthPos(Dis.iDMC, Dis.pnPoint_ID) - XT_Controler.Curve_Get_LengthPos(Dis.iDMC, Dis.pnPoint_ID - 1) - Extend_F - Extend_R
                                    With CType(Dis.Valve(Dis.ValveNum), DistanceValve)

                                        ' Assigning to an Integer rounds to nearest, with ties to
                                        ' even. For example, DistR 10 and Value 4 gives 2.5, so W
                                        ' = 2.
                                        W = DistR / Value
                                        ' LengH is the dot pitch, and Math.Max keeps the divisor
                                        ' at least 1. With DistR 10 and W 2, LengH is 5.
                                        LengH = DistR / Math.Max(W, 1)
                                        ' Segments shorter than 0.2 get no dots. This also skips
                                        ' negative DistR, which occurs when the extensions exceed
                                        ' the segment.
                                        If DistR >= 0.2 Then
                                            ' Path speed divided by pitch gives the dot rate.
                                            ' Above fFreq_Max a message box is shown, but the
                                            ' triggers are still set.
                                            If vel / LengH > .fFreq_Max Then
                                                MsgBox("要求速度" & vel & "超阀的最大速度" & LengH & "," & .fFreq_Max)
                                            End If
                                            ' For W of 0 or 1, a single dot is made: either on at
                                            ' Extend_F and off half a pitch later, or as a pulse
                                            ' of fWidth divided by 1000.
                                            If W <= 1 Then
                                                If .fWidth = 0 Then
                                                    XT_Controler.Curve_Set_Cur_Trig_Output(Dis.iDMC, 0, Extend_F, Dis.Valve_Time_Offset / 1000, .Out.ID, 1)
                                                    XT_Controler.Curve_Set_Cur_Trig_Output(Dis.iDMC, 0, Extend_F + LengH / 2, Dis.Valve_Time_Offset / 1000, .Out.ID, 0)
                                                Else
                                                    XT_Controler.Curve_Set_Trig_Output_Pulse(Dis.iDMC, Dis.pnPoint_ID - 1, Extend_F, Dis.Valve_Time_Offset / 1000, .Out.ID, 1, .fWidth / 1000)
                                                End If
                                            Else
                                                ' Di runs from 0 to W inclusive, giving W + 1 dots.
                                                ' With W 2 and pitch 5 they fall at Extend_F + 0, 5
                                                ' and 10, so the last one lands at the far end of
                                                ' DistR.
                                                For Di = 0 To W
                                                    If .fWidth = 0 Then
                                                        XT_Controler.Curve_Set_Cur_Trig_Output(Dis.iDMC, 0, LengH * Di + Extend_F, Dis.Valve_Time_Offset / 1000, .Out.ID, 1)
                                                        XT_Controler.Curve_Set_Cur_Trig_Output(Dis.iDMC, 0, LengH * Di + Extend_F + LengH / 2, Dis.Valve_Time_Offset / 1000, .Out.ID, 0)
                                                    Else
                                                        XT_Controler.Curve_Set_Trig_Output_Pulse(Dis.iDMC, Dis.pnPoint_ID - 1, LengH * Di + Extend_F, Dis.Valve_Time_Offset / 1000, .Out.ID, 1, .fWidth / 1000)
                                                    End If
                                                Next
                                            End If
                                        End If
                                    End With

                            End Select

                        Next
                    Else
                        Select Case True
                            Case TypeOf Dis.Valve(ActuateNum) Is XT_Y_Unit

                                With CType(Dis.Valve(ActuateNum), XT_Y_Unit)
                                    XT_Controler.Curve_Set_Cur_Trig_Output(Dis.iDMC, 0, Extend_F, Dis.Valve_Time_Offset / 1000, .ID, 1)
                                    XT_Controler.Curve_Set_Cur_Trig_Output(Dis.iDMC, 1, Extend_R, Dis.Valve_Time_Offset / 1000, .ID, 0)
                                End With
                            Case TypeOf Dis.Valve(ActuateNum) Is AxisValve

                                With CType(Dis.Valve(ActuateNum), AxisValve)

                                    If .DispensingVel * Value / 100 > .Axis(False) Then
                                        XT_Controler.Set_Cur_Trig_Axis_Run(Dis.iDMC, 0, Extend_F, Dis.Axis_Time_Offset / 1000, .Axis.ID, .Axis(False), .Axis.Acc(False), .Axis.Acc(False) * 20, .Height, 0)
                                    Else
                                        XT_Controler.Set_Cur_Trig_Axis_Run(Dis.iDMC, 0, Extend_F, Dis.Axis_Time_Offset / 1000, .Axis.ID, .DispensingVel * Value / 100, .Axis.Acc(False), .Axis.Acc(False) * 20, .Height, 0)
                                    End If

                                    XT_Controler.Set_Cur_Trig_Axis_Stop(Dis.iDMC, 1, Extend_R, Dis.Axis_Time_Offset / 1000, .Axis.ID)
                                End With

                            Case TypeOf Dis.Valve(ActuateNum) Is DistanceValve

                                ' ValveNum records which distance valve was programmed. The loop
                                ' above sets it to the last distance valve it meets.
                                Dis.ValveNum = ActuateNum

                                Dim DistR As Double
                                Dim LengH As Double
                                Dim W As Integer
                                DistR = XT_Controler.Curve_Get_LengthPos(Dis.iDMC, Dis.pnPoint_ID) - XT_Controler.Curve_Get_LengthPos(Dis.iDMC, Dis.pnPoint_ID - 1) - Extend_F - Extend_R
                                With CType(Dis.Valve(Dis.ValveNum), DistanceValve)
                                    W = DistR / Value
                                    LengH = DistR / Math.Max(W, 1)
                                    If DistR >= 0.2 Then
                                        If vel / LengH > .fFreq_Max Then
                                            MsgBox("要求速度" & vel & "超阀的最大速度" & LengH & "," & .fFreq_Max)
                                        End If
                                        If W <= 1 Then

                                            If .fWidth = 0 Then
                                                ' In this single-valve path, a lone dot is centred
                                                ' at DistR/2 + Extend_F. The all-valves loop places
                                                ' its lone dot at Extend_F.
                                                XT_Controler.Curve_Set_Cur_Trig_Output(Dis.iDMC, 0, DistR / 2 + Extend_F, Dis.Valve_Time_Offset / 1000, .Out.ID, 1)
                                                XT_Controler.Curve_Set_Cur_Trig_Output(Dis.iDMC, 0, DistR / 2 + Extend_F + LengH / 2, Dis.Valve_Time_Offset / 1000, .Out.ID, 0)
                                            Else
                                                XT_Controler.Curve_Set_Trig_Output_Pulse(Dis.iDMC, Dis.pnPoint_ID - 1, Extend_F, Dis.Valve_Time_Offset / 1000, .Out.ID, 1, .fWidth / 1000)
                                            End If

                                        Else
                                            For Di = 0 To W

                                                If .fWidth = 0 Then
                                                    XT_Controler.Curve_Set_Cur_Trig_Output(Dis.iDMC, 0, LengH * Di + Extend_F, Dis.Valve_Time_Offset / 1000, .Out.ID, 1)
                                                    XT_Controler.Curve_Set_Cur_Trig_Output(Dis.iDMC, 0, LengH * Di + Extend_F + LengH / 2, Dis.Valve_Time_Offset / 1000, .Out.ID, 0)
                                                Else
                                                    XT_Controler.Curve_Set_Trig_Output_Pulse(Dis.iDMC, Dis.pnPoint_ID - 1, LengH * Di + Extend_F, Dis.Valve_Time_Offset / 1000, .Out.ID, 1, .fWidth / 1000)
                                                End If
                                            Next
                                        End If
                                    End If
                                End With

                        End Select

                    End If


                End If
            End If
            ' Dis.Dot keeps the end point before camera and valve correction, while its Z comes
            ' from the corrected EndDot.
            Dis.Dot.X = Dot_X
            Dis.Dot.Y = Dot_Y
            Dis.Dot.Z = Dis.EndDot.Z
            Dis.Vel = vel
            ' The dispensing tag and the next index i + 1 are handed to Dis for whatever step
            ' follows this line.
            Dis.Tag = DJ_Tag.点胶
            Dis.H = i + 1

        End Sub

    End Structure

End Class
