' Computes plane geometry for arcs, angles and line contours, and holds a structure of
' lock-guarded settings. GetCenter finds the circle through three points by crossing two chord
' bisectors, then asks Get_Arc_Dir which way the arc turns from the first point through the second
' to the third. The Angle overloads give a point's polar angle in [0, 2π) or the direction between
' two points in (-π, π], and the two-point forms hand off to the point-and-length form. Every
' geometry method except Length first checks PLC.PLCRun and, when it is not set, returns False, 0,
' 顺时针 or an unfilled point.
Option Strict Off
Option Explicit On
Imports System.Math
Imports System.Drawing
Imports System.Threading
Imports NationalInstruments.Vision.Acquisition
Imports NationalInstruments.Vision
Imports NationalInstruments
Imports NationalInstruments.Vision.Analysis

Imports VeriCodeDotNet
Imports VecCode

Imports System.Runtime.InteropServices

Partial Public Class NiCamera
    Inherits UserControl

    ''' <summary>
    ''' Holds Num, Width and Angle together; the constructor copies its three arguments into the
    ''' fields of the same names.
    ''' </summary>
    Structure CircularWidth
        Public Num As Integer
        Public Width As Double
        Public Angle As Double
        Public Sub New(Num As Integer, Width As Double, Angle As Double)

            Me.Num = Num
            Me.Width = Width
            Me.Angle = Angle
        End Sub
    End Structure

    ''' <summary>
    ''' Finds the centre and radius of the circle through p1, p2 and p3 by crossing the
    ''' perpendicular bisectors of p1p2 and p2p3, and writes middle, Arc_Dir and R into Out. Out is
    ''' not written on any path that returns False. Example: p1=(1,0), p2=(0,1), p3=(-1,0) give K1=1
    ''' and K2=-1, centre (0,0), R=1, and Get_Arc_Dir returns 逆时针.
    ''' </summary>
    Public Shared Function GetCenter(ByVal p1 As BaseStructure.XYPosition, ByVal p2 As BaseStructure.XYPosition, ByVal p3 As BaseStructure.XYPosition, ByRef Out As BaseStructure.ArcPass) As Boolean

        If PLC.PLCRun Then
            Dim middlep1p2 As New BaseStructure.XYPosition   '介点
            Dim middlep2p3 As New BaseStructure.XYPosition   '介点

            ' Each bisector passes through the midpoint of its chord, so these midpoints anchor
            ' both bisector lines.
            middlep1p2.X = (p1.X + p2.X) / 2
            middlep1p2.Y = (p1.Y + p2.Y) / 2

            middlep2p3.X = (p2.X + p3.X) / 2
            middlep2p3.Y = (p2.Y + p3.Y) / 2


            Dim K1 As Double, K2 As Double
            ' A Y difference of at most 0.0005 rounds to zero here, so the chord counts as
            ' horizontal. Its bisector is then the vertical line through the midpoint, and its
            ' slope cannot be formed.
            If Math.Round((p2.Y - p1.Y) * 1000) = 0 Then '避免K1=0,否则K1分母为0
                If Math.Round((p3.Y - p2.Y) * 1000) = 0 Then
                    ' If both chords are horizontal, the three points are collinear or repeated
                    ' and no circle passes through them.
                    Return False
                Else
                    ' K2 is the negative reciprocal of the p2p3 chord slope, which is the slope of
                    ' its bisector; the centre lies on the vertical bisector x = middlep1p2.X.
                    K2 = -1 * (p3.X - p2.X) / (p3.Y - p2.Y)
                    Out.middle.X = middlep1p2.X
                    Out.middle.Y = K2 * (Out.middle.X - middlep2p3.X) + middlep2p3.Y

                    Out.Arc_Dir = Get_Arc_Dir(p1, p2, p3, Out.middle)

                    ' The radius is measured to p1; p2 and p3 lie at the same distance within the
                    ' rounding tolerance used above.
                    Out.R = Math.Sqrt((p1.X - Out.middle.X) ^ 2 + (p1.Y - Out.middle.Y) ^ 2)
                    Return True
                End If
            Else
                K1 = -1 * (p2.X - p1.X) / (p2.Y - p1.Y)
                ' This is the mirror case: p2p3 is horizontal, so the centre lies on the vertical
                ' line through its midpoint and on the p1p2 bisector.
                If (Math.Round(((p3.Y - p2.Y) * 1000)) = 0) Then
                    Out.middle.X = middlep2p3.X
                    Out.middle.Y = K1 * (Out.middle.X - middlep1p2.X) + middlep1p2.Y

                    Out.Arc_Dir = Get_Arc_Dir(p1, p2, p3, Out.middle)

                    Out.R = Math.Sqrt((p1.X - Out.middle.X) ^ 2 + (p1.Y - Out.middle.Y) ^ 2)
                    Return True
                Else
                    K2 = -1 * (p3.X - p2.X) / (p3.Y - p2.Y)
                    ' Bisector slopes that match to three decimals after CLng rounding mean
                    ' parallel bisectors, that is, collinear points. This test also keeps K1 - K2
                    ' away from zero in the division below.
                    If (CLng(K1 * 1000) = CLng(K2 * 1000)) Then
                        Return False
                    Else
                        ' Solving K1(x - m1.X) + m1.Y = K2(x - m2.X) + m2.Y for x gives this
                        ' expression, and Y then follows from the first bisector.
                        Out.middle.X = (middlep2p3.Y - middlep1p2.Y + K1 * middlep1p2.X - K2 * middlep2p3.X) / (K1 - K2)
                        Out.middle.Y = K1 * (Out.middle.X - middlep1p2.X) + middlep1p2.Y

                        Out.Arc_Dir = Get_Arc_Dir(p1, p2, p3, Out.middle)

                        Out.R = Math.Sqrt((p1.X - Out.middle.X) ^ 2 + (p1.Y - Out.middle.Y) ^ 2)

                        Return True

                    End If
                End If

            End If
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Uses the same construction as the XYPosition overload; only X and Y of each point are read,
    ''' so Z has no effect on the centre or radius.
    ''' </summary>
    Public Shared Function GetCenter(ByVal p1 As BaseStructure.XYZPosition, ByVal p2 As BaseStructure.XYZPosition, ByVal p3 As BaseStructure.XYZPosition, ByRef Out As BaseStructure.ArcPass) As Boolean
        If PLC.PLCRun Then
            Dim middlep1p2 As New BaseStructure.XYPosition   '介点
            Dim middlep2p3 As New BaseStructure.XYPosition   '介点

            middlep1p2.X = (p1.X + p2.X) / 2
            middlep1p2.Y = (p1.Y + p2.Y) / 2

            middlep2p3.X = (p2.X + p3.X) / 2
            middlep2p3.Y = (p2.Y + p3.Y) / 2


            Dim K1 As Double, K2 As Double
            If Math.Round((p2.Y - p1.Y) * 1000) = 0 Then '避免K1=0,否则K1分母为0
                If Math.Round((p3.Y - p2.Y) * 1000) = 0 Then
                    Return False
                Else
                    K2 = -1 * (p3.X - p2.X) / (p3.Y - p2.Y)
                    Out.middle.X = middlep1p2.X
                    Out.middle.Y = K2 * (Out.middle.X - middlep2p3.X) + middlep2p3.Y

                    Out.Arc_Dir = Get_Arc_Dir(p1, p2, p3, Out.middle)

                    Out.R = Math.Sqrt((p1.X - Out.middle.X) ^ 2 + (p1.Y - Out.middle.Y) ^ 2)
                    Return True
                End If
            Else
                K1 = -1 * (p2.X - p1.X) / (p2.Y - p1.Y)
                If (Math.Round(((p3.Y - p2.Y) * 1000)) = 0) Then
                    Out.middle.X = middlep2p3.X
                    Out.middle.Y = K1 * (Out.middle.X - middlep1p2.X) + middlep1p2.Y

                    Out.Arc_Dir = Get_Arc_Dir(p1, p2, p3, Out.middle)

                    Out.R = Math.Sqrt((p1.X - Out.middle.X) ^ 2 + (p1.Y - Out.middle.Y) ^ 2)
                    Return True
                Else
                    K2 = -1 * (p3.X - p2.X) / (p3.Y - p2.Y)
                    If (CLng(K1 * 1000) = CLng(K2 * 1000)) Then
                        Return False
                    Else
                        Out.middle.X = (middlep2p3.Y - middlep1p2.Y + K1 * middlep1p2.X - K2 * middlep2p3.X) / (K1 - K2)
                        Out.middle.Y = K1 * (Out.middle.X - middlep1p2.X) + middlep1p2.Y

                        Out.Arc_Dir = Get_Arc_Dir(p1, p2, p3, Out.middle)

                        Out.R = Math.Sqrt((p1.X - Out.middle.X) ^ 2 + (p1.Y - Out.middle.Y) ^ 2)

                        Return True

                    End If
                End If

            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Decides the turning sense of the arc from StartDot through PassDot to EndDot about CenPos.
    ''' All points are first shifted so that CenPos is the origin, then PassDot is compared against
    ''' the chord from StartDot to EndDot.
    ''' </summary>
    Public Shared Function Get_Arc_Dir(ByVal StartDot As BaseStructure.XYPosition, ByVal PassDot As BaseStructure.XYPosition, ByVal EndDot As BaseStructure.XYPosition, ByVal CenPos As BaseStructure.XYPosition) As Arc_Dir
        If PLC.PLCRun Then
            Dim StartDot1 As New BaseStructure.XYPosition
            Dim PassDot1 As New BaseStructure.XYPosition
            Dim EndDot1 As New BaseStructure.XYPosition
            Dim b As Double
            StartDot1.X = StartDot.X - CenPos.X
            StartDot1.Y = StartDot.Y - CenPos.Y
            PassDot1.X = PassDot.X - CenPos.X
            PassDot1.Y = PassDot.Y - CenPos.Y
            EndDot1.X = EndDot.X - CenPos.X
            EndDot1.Y = EndDot.Y - CenPos.Y
            ' b is the Y of the start–end chord at PassDot's X. It is only read when the two X
            ' values differ; with equal X the division yields a non-finite Double that the later
            ' branches ignore.
            b = (EndDot1.Y - StartDot1.Y) / (EndDot1.X - StartDot1.X) * PassDot1.X + (EndDot1.X * StartDot1.Y - StartDot1.X * EndDot1.Y) / (EndDot1.X - StartDot1.X)

            ' When the chord runs toward smaller X, a pass point below the chord (b greater than
            ' its Y) gives 顺时针; the next branch flips this for a chord toward larger X. Example:
            ' start (1,0), pass (0,1) and end (-1,0) give b=0, which is below 1, so the result is
            ' 逆时针.
            If StartDot1.X > EndDot1.X Then
                If b > PassDot1.Y Then
                    Return Arc_Dir.顺时针
                Else
                    Return Arc_Dir.逆时针
                End If
            ElseIf StartDot1.X < EndDot1.X Then
                If b > PassDot1.Y Then
                    Return Arc_Dir.逆时针
                Else
                    Return Arc_Dir.顺时针
                End If
            ElseIf StartDot1.Y > EndDot1.Y Then
                If PassDot1.X > StartDot1.X Then  '这年里的X。在中心坐标上
                    Return Arc_Dir.顺时针
                Else
                    Return Arc_Dir.逆时针
                End If
            Else
                If PassDot1.X > StartDot1.X Then  '这里的X在中心坐标上
                    Return Arc_Dir.逆时针
                Else
                    Return Arc_Dir.顺时针
                End If

            End If
        Else
            ' When PLC.PLCRun is not set, the result falls back to 顺时针 without looking at the
            ' points.
            Return Arc_Dir.顺时针
        End If
    End Function
    ''' <summary>
    ''' Applies the same test to 3-D points; Z is ignored and the centre is a 2-D position.
    ''' </summary>
    Public Shared Function Get_Arc_Dir(ByVal StartDot As BaseStructure.XYZPosition, ByVal PassDot As BaseStructure.XYZPosition, ByVal EndDot As BaseStructure.XYZPosition, ByVal CenPos As BaseStructure.XYPosition) As Arc_Dir
        If PLC.PLCRun Then
            Dim StartDot1 As New BaseStructure.XYPosition
            Dim PassDot1 As New BaseStructure.XYPosition
            Dim EndDot1 As New BaseStructure.XYPosition
            Dim b As Double
            StartDot1.X = StartDot.X - CenPos.X
            StartDot1.Y = StartDot.Y - CenPos.Y
            PassDot1.X = PassDot.X - CenPos.X
            PassDot1.Y = PassDot.Y - CenPos.Y
            EndDot1.X = EndDot.X - CenPos.X
            EndDot1.Y = EndDot.Y - CenPos.Y
            b = (EndDot1.Y - StartDot1.Y) / (EndDot1.X - StartDot1.X) * PassDot1.X + (EndDot1.X * StartDot1.Y - StartDot1.X * EndDot1.Y) / (EndDot1.X - StartDot1.X)

            If StartDot1.X > EndDot1.X Then
                If b > PassDot1.Y Then
                    Return Arc_Dir.顺时针
                Else
                    Return Arc_Dir.逆时针
                End If
            ElseIf StartDot1.X < EndDot1.X Then
                If b > PassDot1.Y Then
                    Return Arc_Dir.逆时针
                Else
                    Return Arc_Dir.顺时针
                End If
            ElseIf StartDot1.Y > EndDot1.Y Then
                If PassDot1.X > StartDot1.X Then  '这年里的X。在中心坐标上
                    Return Arc_Dir.顺时针
                Else
                    Return Arc_Dir.逆时针
                End If
            Else
                If PassDot1.X > StartDot1.X Then  '这里的X在中心坐标上
                    Return Arc_Dir.逆时针
                Else
                    Return Arc_Dir.顺时针
                End If

            End If
        Else
            Return Arc_Dir.顺时针
        End If
    End Function


    ''' <summary>
    ''' Returns the polar angle of P about the origin in [0, 2π). It sorts P into a quadrant or
    ''' axis, takes Asin of Y over the radius, and adjusts the result per quadrant. Example:
    ''' P=(-1,-1) has R=√2 and Asin(-0.7071)=-π/4, so 象限3 gives π + π/4 = 5π/4. The origin maps to
    ''' 0.
    ''' </summary>
    Public Shared Function Angle(ByVal P As BaseStructure.XYPosition) As Double
        Dim Arc_Mode As Arc_Mode
        If PLC.PLCRun Then
            ' The nine If tests are disjoint, so at most one assignment fires for any finite
            ' point.
            If P.X > 0 And P.Y > 0 Then Arc_Mode = Arc_Mode.象限1
            If P.X < 0 And P.Y > 0 Then Arc_Mode = Arc_Mode.象限2
            If P.X < 0 And P.Y < 0 Then Arc_Mode = Arc_Mode.象限3
            If P.X > 0 And P.Y < 0 Then Arc_Mode = Arc_Mode.象限4

            If P.X > 0 And P.Y = 0 Then Arc_Mode = Arc_Mode.X正轴
            If P.X < 0 And P.Y = 0 Then Arc_Mode = Arc_Mode.X负轴
            If P.X = 0 And P.Y > 0 Then Arc_Mode = Arc_Mode.Y正轴
            If P.X = 0 And P.Y < 0 Then Arc_Mode = Arc_Mode.Y负轴
            If P.X = 0 And P.Y = 0 Then Arc_Mode = Arc_Mode.圆心

            ' R is never zero in the quadrant cases, since at least one coordinate is non-zero
            ' there.
            Dim R As Double = Math.Sqrt(Math.Pow(P.X, 2) + Math.Pow(P.Y, 2))
            Select Case Arc_Mode
                Case Arc_Mode.象限1
                    Return Math.Asin(P.Y / R)
                Case Arc_Mode.象限2
                    Return PI - Math.Asin(P.Y / R)
                Case Arc_Mode.象限3
                    Return PI + Math.Abs(Math.Asin(P.Y / R))
                Case Arc_Mode.象限4
                    Return PI * 2 - Math.Abs(Math.Asin(P.Y / R))
                Case Arc_Mode.X正轴, Arc_Mode.圆心
                    Return 0
                Case Arc_Mode.X负轴
                    Return PI
                Case Arc_Mode.Y正轴
                    Return PI / 2
                Case Arc_Mode.Y负轴
                    Return PI * 3 / 2
                Case Else
                    Return 0
            End Select
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' Works like Angle(P), but the caller supplies the radius L. L must be the distance of P from
    ''' the origin; otherwise P.Y / L is not the sine of the angle, and Asin of a ratio beyond ±1
    ''' returns NaN.
    ''' </summary>
    Public Shared Function Angle(ByVal P As BaseStructure.XYPosition, ByVal L As Double) As Double  '点相对于中心圆的极坐标 方向
        Dim Arc_Mode As Arc_Mode
        If PLC.PLCRun Then
            If P.X > 0 And P.Y > 0 Then Arc_Mode = Arc_Mode.象限1
            If P.X < 0 And P.Y > 0 Then Arc_Mode = Arc_Mode.象限2
            If P.X < 0 And P.Y < 0 Then Arc_Mode = Arc_Mode.象限3
            If P.X > 0 And P.Y < 0 Then Arc_Mode = Arc_Mode.象限4

            If P.X > 0 And P.Y = 0 Then Arc_Mode = Arc_Mode.X正轴
            If P.X < 0 And P.Y = 0 Then Arc_Mode = Arc_Mode.X负轴
            If P.X = 0 And P.Y > 0 Then Arc_Mode = Arc_Mode.Y正轴
            If P.X = 0 And P.Y < 0 Then Arc_Mode = Arc_Mode.Y负轴
            If P.X = 0 And P.Y = 0 Then Arc_Mode = Arc_Mode.圆心

            Select Case Arc_Mode
                Case Arc_Mode.象限1
                    Return Asin(P.Y / L)
                Case Arc_Mode.象限2
                    Return PI - Asin(P.Y / L)
                Case Arc_Mode.象限3
                    Return PI + Abs(Asin(P.Y / L))
                Case Arc_Mode.象限4
                    Return PI * 2 - Abs(Asin(P.Y / L))
                Case Arc_Mode.X正轴, Arc_Mode.圆心
                    Return 0
                Case Arc_Mode.X负轴
                    Return PI
                Case Arc_Mode.Y正轴
                    Return PI / 2
                Case Arc_Mode.Y负轴
                    Return PI * 3 / 2
                Case Else
                    Return 0
            End Select
        Else
            Return 0
        End If
    End Function  '点相对于中心圆的极坐标 方向
    ''' <summary>
    ''' Gives the direction of the line from P1 to P2, measured from the positive X axis and folded
    ''' into (-π, π]. Example: P1=(0,0) and P2=(0,-2) give 3π/2 from Angle(P, R), which the fold
    ''' turns into -π/2.
    ''' </summary>
    Public Shared Function Angle(ByVal P1 As BaseStructure.XYPosition, ByVal P2 As BaseStructure.XYPosition) As Double  '两点直线相对于水平线夹角
        Dim P As New BaseStructure.XYPosition
        If PLC.PLCRun Then
            P.X = P2.X - P1.X
            P.Y = P2.Y - P1.Y

            Dim R As Double = Math.Sqrt(Math.Pow(P.X, 2) + Math.Pow(P.Y, 2))

            ' Coincident points have no direction, so the result is 0.
            If R = 0 Then Return 0

            Dim D As Double = Angle(P, R)

            ' Angles up to and including π are kept, so a direction along negative X comes out as
            ' π, not -π.
            If D > PI Then D -= 2 * PI

            Return D
        Else
            Return 0
        End If

    End Function  '两点直线相对于水平线夹角
    ''' <summary>
    ''' Works like the two-XYPosition overload. The difference is stored in an XYPosition, so the
    ''' XYPosition form of Angle(P, L) does the classification.
    ''' </summary>
    Public Shared Function Angle(ByVal P1 As PointF, ByVal P2 As BaseStructure.XYPosition) As Double
        Dim P As New BaseStructure.XYPosition
        If PLC.PLCRun Then
            P.X = P2.X - P1.X
            P.Y = P2.Y - P1.Y

            Dim R As Double = Math.Sqrt(Math.Pow(P.X, 2) + Math.Pow(P.Y, 2))

            If R = 0 Then Return 0

            Dim D As Double = Angle(P, R)

            If D > PI Then D -= 2 * PI

            Return D
        Else
            Return 0
        End If

    End Function
    ''' <summary>
    ''' This is the PointF form of Angle(P): a polar angle in [0, 2π), with the origin giving 0. The
    ''' Single coordinates are widened to Double for Pow and Asin.
    ''' </summary>
    Public Shared Function Angle(ByVal P As PointF) As Double
        Dim Arc_Mode As Arc_Mode
        If PLC.PLCRun Then
            If P.X > 0 And P.Y > 0 Then Arc_Mode = Arc_Mode.象限1
            If P.X < 0 And P.Y > 0 Then Arc_Mode = Arc_Mode.象限2
            If P.X < 0 And P.Y < 0 Then Arc_Mode = Arc_Mode.象限3
            If P.X > 0 And P.Y < 0 Then Arc_Mode = Arc_Mode.象限4

            If P.X > 0 And P.Y = 0 Then Arc_Mode = Arc_Mode.X正轴
            If P.X < 0 And P.Y = 0 Then Arc_Mode = Arc_Mode.X负轴
            If P.X = 0 And P.Y > 0 Then Arc_Mode = Arc_Mode.Y正轴
            If P.X = 0 And P.Y < 0 Then Arc_Mode = Arc_Mode.Y负轴
            If P.X = 0 And P.Y = 0 Then Arc_Mode = Arc_Mode.圆心

            Dim R As Double = Math.Sqrt(Math.Pow(P.X, 2) + Math.Pow(P.Y, 2))
            Select Case Arc_Mode
                Case Arc_Mode.象限1
                    Return Math.Asin(P.Y / R)
                Case Arc_Mode.象限2
                    Return PI - Math.Asin(P.Y / R)
                Case Arc_Mode.象限3
                    Return PI + Math.Abs(Math.Asin(P.Y / R))
                Case Arc_Mode.象限4
                    Return PI * 2 - Math.Abs(Math.Asin(P.Y / R))
                Case Arc_Mode.X正轴, Arc_Mode.圆心
                    Return 0
                Case Arc_Mode.X负轴
                    Return PI
                Case Arc_Mode.Y正轴
                    Return PI / 2
                Case Arc_Mode.Y负轴
                    Return PI * 3 / 2
                Case Else
                    Return 0
            End Select
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' This is the PointF form of Angle(P, L), with the same rule that L must be P's distance from
    ''' the origin.
    ''' </summary>
    Public Shared Function Angle(ByVal P As PointF, ByVal L As Double) As Double  '点相对于中心圆的极坐标 方向
        Dim Arc_Mode As Arc_Mode
        If PLC.PLCRun Then
            If P.X > 0 And P.Y > 0 Then Arc_Mode = Arc_Mode.象限1
            If P.X < 0 And P.Y > 0 Then Arc_Mode = Arc_Mode.象限2
            If P.X < 0 And P.Y < 0 Then Arc_Mode = Arc_Mode.象限3
            If P.X > 0 And P.Y < 0 Then Arc_Mode = Arc_Mode.象限4

            If P.X > 0 And P.Y = 0 Then Arc_Mode = Arc_Mode.X正轴
            If P.X < 0 And P.Y = 0 Then Arc_Mode = Arc_Mode.X负轴
            If P.X = 0 And P.Y > 0 Then Arc_Mode = Arc_Mode.Y正轴
            If P.X = 0 And P.Y < 0 Then Arc_Mode = Arc_Mode.Y负轴
            If P.X = 0 And P.Y = 0 Then Arc_Mode = Arc_Mode.圆心

            Select Case Arc_Mode
                Case Arc_Mode.象限1
                    Return Asin(P.Y / L)
                Case Arc_Mode.象限2
                    Return PI - Asin(P.Y / L)
                Case Arc_Mode.象限3
                    Return PI + Abs(Asin(P.Y / L))
                Case Arc_Mode.象限4
                    Return PI * 2 - Abs(Asin(P.Y / L))
                Case Arc_Mode.X正轴, Arc_Mode.圆心
                    Return 0
                Case Arc_Mode.X负轴
                    Return PI
                Case Arc_Mode.Y正轴
                    Return PI / 2
                Case Arc_Mode.Y负轴
                    Return PI * 3 / 2
                Case Else
                    Return 0
            End Select
        Else
            Return 0
        End If
    End Function  '点相对于中心圆的极坐标 方向
    ''' <summary>
    ''' Both points are PointF; their difference goes into an XYPosition, so the XYPosition form of
    ''' Angle(P, L) is called with the computed length.
    ''' </summary>
    Public Shared Function Angle(ByVal P1 As PointF, ByVal P2 As PointF) As Double
        Dim P As New BaseStructure.XYPosition
        If PLC.PLCRun Then
            P.X = P2.X - P1.X
            P.Y = P2.Y - P1.Y

            Dim R As Double = Math.Sqrt(Math.Pow(P.X, 2) + Math.Pow(P.Y, 2))

            If R = 0 Then Return 0

            Dim D As Double = Angle(P, R)

            If D > PI Then D -= 2 * PI

            Return D
        Else
            Return 0
        End If

    End Function

    ''' <summary>
    ''' Finds the two centres of circles of radius r that pass through p1 and p2. (x, y) is half the
    ''' chord p1→p2 turned 90° anticlockwise, and d is its squared length. Scaling it by √(r² -
    ''' d)/√d gives the offset from the chord midpoint to each centre, with Cen1 on the turned side
    ''' and Cen2 opposite. Example: p1=(0,0), p2=(2,0) and r=√2 give x=0, y=1, d=1 and a factor of
    ''' 1, so Cen1=(1,1) and Cen2=(1,-1).
    ''' </summary>
    Public Shared Function Center(ByVal p1 As BaseStructure.XYPosition, ByVal p2 As BaseStructure.XYPosition, ByVal r As Double, ByRef Cen1 As BaseStructure.XYPosition, ByRef Cen2 As BaseStructure.XYPosition) As Boolean
        Dim x As Double = 0.5 * (p1.Y - p2.Y)
        Dim y As Double = 0.5 * (p2.X - p1.X)
        Dim d As Double = x * x + y * y
        If PLC.PLCRun Then
            ' Coincident points (squared half-chord below 1e-7), or a radius shorter than half the
            ' chord, leave no circle, and Cen1 and Cen2 are not written. When r equals half the
            ' chord, both centres fall on the midpoint.
            If (d < 0.0000001) Or (r * r < d) Then Return False

            d = Math.Sqrt(r * r - d) / Sqrt(d)
            x *= d
            y *= d


            Cen1.X = 0.5 * (p1.X + p2.X) + x
            Cen1.Y = 0.5 * (p1.Y + p2.Y) + y

            Cen2.X = 0.5 * (p1.X + p2.X) - x
            Cen2.Y = 0.5 * (p1.Y + p2.Y) - y

            Return True
        Else
            Return False
        End If


    End Function

    ''' <summary>
    ''' This is the XYZ form of Center; only X and Y are read, and the centres are 2-D.
    ''' </summary>
    Public Shared Function Center(ByVal p1 As BaseStructure.XYZPosition, ByVal p2 As BaseStructure.XYZPosition, ByVal r As Double, ByRef Cen1 As BaseStructure.XYPosition, ByRef Cen2 As BaseStructure.XYPosition) As Boolean
        Dim x As Double = 0.5 * (p1.Y - p2.Y)
        Dim y As Double = 0.5 * (p2.X - p1.X)
        Dim d As Double = x * x + y * y
        If PLC.PLCRun Then

            If (d < 0.0000001) Or (r * r < d) Then Return False
            d = Math.Sqrt(r * r - d) / Sqrt(d)
            x *= d
            y *= d

            Cen1.X = 0.5 * (p1.X + p2.X) + x
            Cen1.Y = 0.5 * (p1.Y + p2.Y) + y

            Cen2.X = 0.5 * (p1.X + p2.X) - x
            Cen2.Y = 0.5 * (p1.Y + p2.Y) - y

            Return True
        Else
            Return False
        End If

    End Function

    ' 计算两条直线的交点坐标
    Public Shared Function FindIntersectionPoint(ByVal Line1 As LineContour, ByVal Line2 As LineContour) As PointContour

        ' This new point is returned unfilled when PLC.PLCRun is not set.
        Dim p As New PointContour

        If PLC.PLCRun Then

            ' Each line is written as a·x + b·y + c = 0, with a = ΔY and b = -ΔX, and c chosen so
            ' that the start point satisfies it. Both lines are treated as infinite, so the
            ' crossing may lie outside either contour.
            Dim ya As Double = Line1.End.Y - Line1.Start.Y
            Dim yb As Double = Line1.Start.X - Line1.End.X
            Dim yc As Double = -ya * Line1.Start.X - yb * Line1.Start.Y

            Dim za As Double = Line2.End.Y - Line2.Start.Y
            Dim zb As Double = Line2.Start.X - Line2.End.X
            Dim zc As Double = -za * Line2.Start.X - zb * Line2.Start.Y

            ' This is Cramer's rule: D is the coefficient determinant, and solving a·x + b·y = -c
            ' gives x = -Dx/D and y = -Dy/D. Example: lines (0,0)-(2,2) and (0,2)-(2,0) give D=-8,
            ' Dx=8 and Dy=8, so the crossing is (1,1).
            Dim D As Double = ya * zb - za * yb
            Dim Dx As Double = yc * zb - zc * yb
            Dim Dy As Double = ya * zc - za * yc
            ' Parallel and coincident lines have no single crossing, and in both cases Line1.Start
            ' is returned.
            If Abs(D) < 0.00000001 Then                                                      '若行列式的值为零，即D=0
                '（再分两种情况：(1):Dx,Dy不全为零；(2)Dx=Dy=0,则两直线重合）

                Return Line1.Start
            Else                                                                 '若行列式的值为D(D≠0)有
                p.X = -1 * (Dx / D)
                p.Y = -1 * (Dy / D)
                Return p
            End If

        Else
            Return p
        End If

    End Function

    ' 计算两条直线的所形成的角度
    Public Shared Function IncludedAngle(ByVal Line1 As LineContour, ByVal Line2 As LineContour) As Double

        If PLC.PLCRun Then
            ' Each line's inclination is Atan of its slope, in [-π/2, π/2]. For a vertical line
            ' the Double division gives ±Infinity, which Atan turns into ±π/2.
            Dim b As Double = System.Math.Atan((Line1.End.Y - Line1.Start.Y) / (Line1.End.X - Line1.Start.X))
            ' The absolute difference is at most π, so Mod PI only turns exactly π into 0, and the
            ' result lies in [0, π). Example: slopes 1 and -1 give |−π/4 − π/4| = π/2.
            Return Math.Abs(System.Math.Atan((Line2.End.Y - Line2.Start.Y) / (Line2.End.X - Line2.Start.X)) - b) Mod PI

        Else
            Return 0.0

        End If

    End Function

    ' 计算直线的长度
    Public Shared Function Length(ByVal Line As LineContour) As Double

        ' Returns the Euclidean distance between the contour's start and end points; unlike the
        ' other methods here, it does not check PLC.PLCRun.
        Return Math.Sqrt((Math.Pow(Line.End.X - Line.Start.X, 2) + Math.Pow(Line.End.Y - Line.Start.Y, 2)))

    End Function

    Friend Partial Structure InteriorType
        ''' <summary>
        ''' Each value is kept in a private _Temp field guarded by its own SpinLock in the matching
        ''' _sl field, and the properties touch the field only after calling Enter on that lock.
        ''' </summary>
        Private org_x_Temp As Integer
        Private org_x_sl As SpinLock
        Public Property Org_x As Integer

            Get
                ' lockTaken tells Finally whether Enter actually acquired the lock, so Exit is
                ' called only when the lock is held.
                Dim lockTaken As Boolean = False
                Try
                    org_x_sl.Enter(lockTaken)
                    Return org_x_Temp
                Catch ex As Exception
                    ' A failure is written to the console, and the getter still returns the field,
                    ' read without the lock if Enter failed.
                    Console.WriteLine(ex.ToString)
                    Return org_x_Temp
                Finally
                    If lockTaken Then org_x_sl.Exit()
                End Try
            End Get
            Set(value As Integer)
                Dim lockTaken As Boolean = False
                Try
                    org_x_sl.Enter(lockTaken)
                    org_x_Temp = value
                Catch ex As Exception
                    ' If Enter throws, the assignment is skipped and the error is only written to
                    ' the console.
                    Console.WriteLine(ex.ToString)
                Finally
                    If lockTaken Then org_x_sl.Exit()
                End Try
            End Set
        End Property
        Private org_y_Temp As Integer
        Private org_y_sl As SpinLock
        ''' <summary>
        ''' Uses the same lock pattern as Org_x with a separate lock, so Org_x and Org_y do not
        ''' contend with each other.
        ''' </summary>
        Public Property Org_y As Integer

            Get
                Dim lockTaken As Boolean = False
                Try
                    org_y_sl.Enter(lockTaken)
                    Return org_y_Temp
                Catch ex As Exception
                    Console.WriteLine(ex.ToString)
                    Return org_y_Temp
                Finally
                    If lockTaken Then org_y_sl.Exit()
                End Try
            End Get
            Set(value As Integer)
                Dim lockTaken As Boolean = False
                Try
                    org_y_sl.Enter(lockTaken)
                    org_y_Temp = value
                Catch ex As Exception
                    Console.WriteLine(ex.ToString)
                Finally
                    If lockTaken Then org_y_sl.Exit()
                End Try
            End Set
        End Property


        ''' <summary>
        ''' These pairs follow the same scheme as Org_x and Org_y: a _Temp value field plus an _sl
        ''' SpinLock dedicated to it.
        ''' </summary>
        Private Ratio_Temp As Double
        Private Ratio_sl As SpinLock
        Private Er_Temp As Integer
        Private Er_sl As SpinLock
        Private Intensify_Temp As Integer
        Private Intensify_sl As SpinLock

        Private MorphologySize_Temp As Integer
        Private MorphologySize_sl As SpinLock
        Private MorphologyMode_Temp As MorphologyMethod
        Private MorphologyMode_sl As SpinLock
        Private Exposure_Temp As Double
        Private Exposure_sl As SpinLock
        Private Gamma_Temp As Double
        Private Gamma_sl As SpinLock
        Private Gain_Temp As Integer
        Private Gain_sl As SpinLock
        Private OperatorsSelect_Temp As OperatorsType
        Private OperatorsSelect_sl As SpinLock
        Private OperatorsValue_Temp As Integer
        Private OperatorsValue_sl As SpinLock
        Private QueueEn_Temp As Integer
        Private QueueEn_sl As SpinLock
    End Structure

End Class
