' Turns vision measurements of two reference points into placement corrections. OperationAngle
' derives the rotation between the nominal and measured point pairs and stores it in the
' CCDPosition. OperationCenPos averages the per-point offsets, or rewrites them about a rotation
' centre. The OperationPos overloads rotate a taught position by an angle and add an offset. Each
' function first checks PLCRun; when it is false, the function returns ResultType.无权限 without
' touching Result. The CCDPosition value is the shared state: C written by OperationAngle and the
' offsets rewritten by OperationCenPos are what the CCDPosition-based OperationPos overloads read.
Imports BaseStructure
Imports KtLog
Imports NationalInstruments
Imports NLog.Fluent
Imports System.Collections.Concurrent
Imports System.ComponentModel.Design
Imports PLCAP.Module1

Module Module2

    ''' <summary>
    ''' 计算放置位置坐标
    ''' </summary>
    ''' <param name="Pos">标定的位置坐标</param>
    ''' <param name="CCD_Pos">两点坐标和补偿值</param>
    ''' <returns></returns>
    Public Function OperationPos(Pos As XYPosition, CCD_Pos As CCDPosition, ByRef Result As XYPosition) As ResultType
        ' Every public function opens with this gate, and on the early exit a ByRef Result keeps
        ' whatever the caller passed in.
        If Not PLCRun Then
            OperationPos = ResultType.无权限
            ExIt Function
        End If
        Dim o1 As New XYPosition
        Dim ppp As New XYPosition
        Dim RCpos As New XYPosition
        ' Select Case True takes the first true branch. The rotation path runs only when both
        ' points were measured, one measured point gives a pure shift by that point's offset, and
        ' neither returns Pos unchanged.
        Select Case True
            Case CCD_Pos.Complete1 And CCD_Pos.Complete2
                ppp.X = (Pos.X - CCD_Pos.X1)
                ppp.Y = (Pos.Y - CCD_Pos.Y1)
                ' r is the distance of Pos from the first reference point; for example ppp=(6,8)
                ' gives r=10. The rotation keeps this radius and changes only the direction.
                Dim r As Double = Math.Sqrt(ppp.X ^ 2 + ppp.Y ^ 2)
                Dim a1 As Double
                If r > 0 Then
                    a1 = Angle(ppp, r)
                    ' Angles above π are shifted down by 2π so that a1 is at most π before C is
                    ' added.
                    If a1 > Math.PI Then a1 -= Math.PI * 2  '小于π
                    Dim Angle1 As Double = a1 + CCD_Pos.C
                    RCpos.X = r * Math.Cos(Angle1)
                    RCpos.Y = r * Math.Sin(Angle1)
                Else
                    ' When Pos sits exactly on the first point there is no direction to rotate, so
                    ' the result collapses to X1+X1_p, Y1+Y1_p.
                    RCpos.X = 0
                    RCpos.Y = 0
                End If
                ' The rotated vector is re-anchored at the first point and then shifted by that
                ' point's measured offset.
                o1.X = RCpos.X + CCD_Pos.X1 + CCD_Pos.X1_p
                o1.Y = RCpos.Y + CCD_Pos.Y1 + CCD_Pos.Y1_p

                Result = o1
                Return ResultType.成功

            Case CCD_Pos.Complete1 And Not CCD_Pos.Complete2
                o1.X = Pos.X + CCD_Pos.X1_p
                o1.Y = Pos.Y + CCD_Pos.Y1_p
                Result = o1
                Return ResultType.成功
            Case Not CCD_Pos.Complete1 And CCD_Pos.Complete2
                o1.X = Pos.X + CCD_Pos.X2_p
                o1.Y = Pos.Y + CCD_Pos.Y2_p
                Result = o1
                Return ResultType.成功

            Case Else
                Result = Pos
                Return ResultType.成功
        End Select

    End Function

    ''' <summary>
    ''' Same geometry as the XYPosition overload, but the result also carries C copied from CCD_Pos
    ''' in every branch, so the caller receives the rotation alongside the position.
    ''' </summary>
    Public Function OperationPos(Pos As XYPosition, CCD_Pos As CCDPosition, ByRef Result As XYCPosition) As ResultType
        If Not PLCRun Then
            OperationPos = ResultType.无权限
            Exit Function
        End If

        Dim o1 As New XYCPosition
        Dim ppp As New XYPosition
        Dim RCpos As New XYPosition
        Select Case True
            Case CCD_Pos.Complete1 And CCD_Pos.Complete2
                ppp.X = (Pos.X - CCD_Pos.X1)
                ppp.Y = (Pos.Y - CCD_Pos.Y1)
                Dim r As Double = Math.Sqrt(ppp.X ^ 2 + ppp.Y ^ 2)
                Dim a1 As Double
                If r > 0 Then
                    a1 = Angle(ppp, r)
                    If a1 > Math.PI Then a1 -= Math.PI * 2  '小于π
                    Dim Angle1 As Double = a1 + CCD_Pos.C
                    o1.C = CCD_Pos.C
                    RCpos.X = r * Math.Cos(Angle1)
                    RCpos.Y = r * Math.Sin(Angle1)
                Else
                    o1.C = CCD_Pos.C
                    RCpos.X = 0
                    RCpos.Y = 0
                End If
                o1.X = RCpos.X + CCD_Pos.X1 + CCD_Pos.X1_p
                o1.Y = RCpos.Y + CCD_Pos.Y1 + CCD_Pos.Y1_p

                Result = o1
                Return ResultType.成功

            Case CCD_Pos.Complete1 And Not CCD_Pos.Complete2
                o1.X = Pos.X + CCD_Pos.X1_p
                o1.Y = Pos.Y + CCD_Pos.Y1_p
                o1.C = CCD_Pos.C
                Result = o1
                Return ResultType.成功
            Case Not CCD_Pos.Complete1 And CCD_Pos.Complete2
                o1.X = Pos.X + CCD_Pos.X2_p
                o1.Y = Pos.Y + CCD_Pos.Y2_p
                o1.C = CCD_Pos.C
                Result = o1
                Return ResultType.成功

            Case Else
                ' Unlike the other branches, this one writes the fields into the caller's Result
                ' one by one instead of replacing it with o1.
                Result.X = Pos.X
                Result.Y = Pos.Y
                Result.C = CCD_Pos.C
                Return ResultType.成功
        End Select

    End Function

    ''' <summary>
    ''' 计算角度
    ''' </summary>
    ''' <param name="CCD_Pos"></param>
    ''' <returns></returns>
    Public Function OperationAngle(ByRef CCD_Pos As CCDPosition, Optional L_Deviation As Double = 0.5, Optional C_Deviation As Double = 3.0) As ResultType
        If Not PLCRun Then
            OperationAngle = ResultType.无权限
            Exit Function
        End If

        ' r1 and a1 describe the nominal vector from point 1 to point 2; coincident nominal points
        ' give no direction, hence 同一位置.
        Dim ppp As New XYPosition
        ppp.X = CCD_Pos.X2 - CCD_Pos.X1
        ppp.Y = CCD_Pos.Y2 - CCD_Pos.Y1
        Dim r1, r2 As Double
        Dim a1, a2 As Double
        r1 = Math.Sqrt(ppp.X ^ 2 + ppp.Y ^ 2)
        If r1 = 0 Then Return ResultType.同一位置
        a1 = Angle(ppp, r1)

        ' This second vector joins the offset-corrected points. Its length must match r1 within
        ' L_Deviation (default 0.5), otherwise the measurement is rejected before any angle is
        ' stored.
        ppp.X = CCD_Pos.X2 + CCD_Pos.X2_p - (CCD_Pos.X1 + CCD_Pos.X1_p)
        ppp.Y = CCD_Pos.Y2 + CCD_Pos.Y2_p - (CCD_Pos.Y1 + CCD_Pos.Y1_p)

        r2 = Math.Sqrt(ppp.X ^ 2 + ppp.Y ^ 2)
        If Math.Abs(r2 - r1) > L_Deviation Then
            Return ResultType.距离偏差过大
        End If
        a2 = Angle(ppp, r2) - a1
        ' VB Mod on Double keeps the sign of the dividend, so a2 lands in (-2π, 2π); the two
        ' checks below fold it into [-π, π]. For example, a difference of 6.109 rad becomes about
        ' -0.174 rad.
        a2 = a2 Mod (Math.PI * 2)
        If a2 > Math.PI Then  '小于π
            a2 -= Math.PI * 2
        End If
        If a2 < -Math.PI Then
            a2 += Math.PI * 2
        End If
        ' CCD_Pos.C is assigned only when the angle passes the C_Deviation check, so a rejected
        ' angle leaves the previous C in place for later OperationPos calls.
        If Math.Abs(PLC.R_To_A(a2)) > C_Deviation Then '判断角度阈值
            Return ResultType.角度偏差过大
        Else
            CCD_Pos.C = a2
            Return ResultType.成功
        End If
    End Function

    ''' <summary>
    ''' 计算中心补偿
    ''' </summary>
    ''' <param name="CCD_Pos"></param>
    ''' <returns></returns>
    Public Function OperationCenPos(ByRef CCD_Pos As CCDPosition, ByRef Result As XYPosition) As ResultType
        If Not PLCRun Then
            OperationCenPos = ResultType.无权限
            Exit Function
        End If
        Dim ppp As New XYPosition
        ' The centre offset is the mean of the two point offsets; for example X1_p=2 and X2_p=4
        ' give 3.
        ppp.X = (CCD_Pos.X1_p + CCD_Pos.X2_p) / 2
        ppp.Y = (CCD_Pos.Y1_p + CCD_Pos.Y2_p) / 2
        Result = ppp
        Return ResultType.成功
    End Function

    ''' <summary>
    ''' Rotates each compensated point about RotateCenPos by -C and rewrites that point's offset so
    ''' that point plus offset lands on the rotated position; CCD_Pos is changed in place.
    ''' </summary>
    Public Function OperationCenPos(ByRef CCD_Pos As CCDPosition, RotateCenPos As XYPosition, ByRef Result As XYPosition) As ResultType
        If Not PLCRun Then
            OperationCenPos = ResultType.无权限
            Exit Function
        End If
        Dim ppp, RCpos As New XYPosition
        ppp.X = (CCD_Pos.X1 + CCD_Pos.X1_p) - RotateCenPos.X
        ppp.Y = (CCD_Pos.Y1 + CCD_Pos.Y1_p) - RotateCenPos.Y
        Dim r, a1 As Double
        r = Math.Sqrt(ppp.X ^ 2 + ppp.Y ^ 2)
        If r > 0 Then
            a1 = Angle(ppp, r)
            If a1 > Math.PI Then a1 -= Math.PI * 2  '小于π
            ' Subtracting C turns the point opposite to the way OperationPos does, which adds C.
            Dim Angle1 As Double = a1 - CCD_Pos.C
            RCpos.X = r * Math.Cos(Angle1)
            RCpos.Y = r * Math.Sin(Angle1)
        Else
            Return ResultType.同一位置
        End If
        CCD_Pos.X1_p = RCpos.X + RotateCenPos.X - CCD_Pos.X1
        CCD_Pos.Y1_p = RCpos.Y + RotateCenPos.Y - CCD_Pos.Y1

        ppp.X = (CCD_Pos.X2 + CCD_Pos.X2_p) - RotateCenPos.X
        ppp.Y = (CCD_Pos.Y2 + CCD_Pos.Y2_p) - RotateCenPos.Y
        r = Math.Sqrt(ppp.X ^ 2 + ppp.Y ^ 2)
        If r > 0 Then
            a1 = Angle(ppp, r)
            If a1 > Math.PI Then a1 -= Math.PI * 2  '小于π
            Dim Angle1 As Double = a1 - CCD_Pos.C
            RCpos.X = r * Math.Cos(Angle1)
            RCpos.Y = r * Math.Sin(Angle1)
        Else
            ' If the second point coincides with the centre, the function returns here after X1_p
            ' and Y1_p have already been overwritten.
            Return ResultType.同一位置
        End If
        CCD_Pos.X2_p = RCpos.X + RotateCenPos.X - CCD_Pos.X2
        CCD_Pos.Y2_p = RCpos.Y + RotateCenPos.Y - CCD_Pos.Y2

        Dim ppp1 As New XYPosition
        ' The returned centre offset is the mean of the rewritten offsets, computed as in the
        ' one-argument overload.
        ppp1.X = (CCD_Pos.X1_p + CCD_Pos.X2_p) / 2
        ppp1.Y = (CCD_Pos.Y1_p + CCD_Pos.Y2_p) / 2
        Result = ppp1
        Return ResultType.成功
    End Function


    ''' <summary>
    ''' 计算放置位置坐标
    ''' </summary>
    ''' <param name="Pos">标定的位置坐标</param>
    ''' <param name="StandardPos">标准坐标</param>
    ''' <param name="DeviationAngle">角度补偿量</param>
    ''' <param name="Result">参考坐标系的补偿位置</param>
    ''' <returns></returns>
    Public Function OperationPos(Pos As XYPosition, StandardPos As XYPosition, DeviationAngle As Double, ByRef Result As XYPosition) As ResultType
        If Not PLCRun Then
            OperationPos = ResultType.无权限
            Exit Function
        End If
        Dim o1 As New XYPosition
        Dim ppp As New XYPosition
        Dim RCpos As New XYPosition
        ' Rotates Pos about StandardPos by DeviationAngle with no added offset; a Pos equal to
        ' StandardPos returns StandardPos itself.
        ppp.X = (Pos.X - StandardPos.X)
        ppp.Y = (Pos.Y - StandardPos.Y)
        Dim r As Double = Math.Sqrt(ppp.X ^ 2 + ppp.Y ^ 2)
        Dim a1 As Double
        If r > 0 Then
            a1 = Angle(ppp, r)
            If a1 > Math.PI Then a1 -= Math.PI * 2

            Dim Angle1 As Double = a1 + DeviationAngle
            RCpos.X = r * Math.Cos(Angle1)
            RCpos.Y = r * Math.Sin(Angle1)
        Else
            RCpos.X = 0
            RCpos.Y = 0
        End If

        o1.X = RCpos.X + StandardPos.X
        o1.Y = RCpos.Y + StandardPos.Y
        Result = o1
        Return ResultType.成功
    End Function

    Public Function OperationPos(Pos As XYPosition, StandardPos As XYPosition, DeviationAngle As Double, ByRef Result As XYCPosition) As ResultType
        If Not PLCRun Then
            OperationPos = ResultType.无权限
            Exit Function
        End If
        ' Same rotation as the XYPosition overload above; the C field of the result is never
        ' assigned in this overload.
        Dim o1 As New XYCPosition
        Dim ppp As New XYPosition
        Dim RCpos As New XYPosition
        ppp.X = (Pos.X - StandardPos.X)
        ppp.Y = (Pos.Y - StandardPos.Y)
        Dim r As Double = Math.Sqrt(ppp.X ^ 2 + ppp.Y ^ 2)
        Dim a1 As Double
        If r > 0 Then
            a1 = Angle(ppp, r)
            If a1 > Math.PI Then a1 -= Math.PI * 2

            Dim Angle1 As Double = a1 + DeviationAngle
            RCpos.X = r * Math.Cos(Angle1)
            RCpos.Y = r * Math.Sin(Angle1)
        Else
            RCpos.X = 0
            RCpos.Y = 0
        End If

        o1.X = RCpos.X + StandardPos.X
        o1.Y = RCpos.Y + StandardPos.Y
        Result = o1
        Return ResultType.成功
    End Function
End Module
