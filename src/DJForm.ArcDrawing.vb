' Draws a circular arc through three points onto an image viewer's default overlay. The circle's
' centre and radius are solved from the three points. Each point is then turned into a polar angle
' about that centre, and comparing those angles picks which way round the circle the arc must run
' to pass the middle point. A separate helper compares two values by magnitude.
Imports Vision

Partial Public Class DJForm
    Inherits Form

    Private Shared Sub Image_Arc(ByVal viewer As ImageViewer, StartDot As BaseStructure.XYPosition, PassDot As BaseStructure.XYPosition, EndDot As BaseStructure.XYPosition, Optional ByVal En As Boolean = True)

        Dim Arc As New Vision.ArcContour
        Dim X0 As Double, Y0 As Double, R As Double, Sin As Double, Cos As Double, Tan As Double
        Dim Deg1 As Double, Deg2 As Double, Deg3 As Double, XLen As Double, XLen1 As Double

        ' ea·x + eb·y = ec and ba·x + bb·y = bc are the perpendicular bisectors of Start–Pass and
        ' Start–End, and the point where they cross is the centre.
        Dim ea As Double = StartDot.X - PassDot.X
        Dim eb As Double = StartDot.Y - PassDot.Y
        Dim ba As Double = StartDot.X - EndDot.X
        Dim bb As Double = StartDot.Y - EndDot.Y
        Dim ec As Double = (StartDot.X * StartDot.X - PassDot.X * PassDot.X +
            (StartDot.Y * StartDot.Y - PassDot.Y * PassDot.Y)) / 2.0F
        Dim bc As Double = (StartDot.X * StartDot.X - EndDot.X * EndDot.X +
            (StartDot.Y * StartDot.Y - EndDot.Y * EndDot.Y)) / 2.0F
        ' dea is the negated determinant of that system; if its size is 0.001 or less the points
        ' are collinear or coincide and nothing is drawn.
        Dim dea As Double = eb * ba - ea * bb
        If System.Math.Abs(dea) > 0.001 Then
            ' Cramer's rule, where dividing by -dea restores the true determinant.
            X0 = (bb * ec - eb * bc) / -dea
            Y0 = (ea * bc - ba * ec) / -dea
            R = Math.Sqrt((StartDot.X - X0) * (StartDot.X - X0) + (StartDot.Y - Y0) * (StartDot.Y - Y0))
            Sin = (StartDot.Y - Y0) / R
            Cos = (StartDot.X - X0) / R
            ' Clamping keeps the Acos input inside ±0.99999, so the angle lies between about 0.26°
            ' and 179.74° before the flip below.
            If Cos >= 0.99999 Then Cos = 0.99999
            If Cos <= -0.99999 Then Cos = -0.99999
            Tan = Math.Acos(Cos) / Math.PI * 180
            ' A negative sine puts the point in the lower half, giving an angle in [0, 360)
            ' measured from +X toward +Y.
            If (Sin < 0) Then
                Tan = 360 - Tan
            End If

            Deg1 = Tan
            Sin = (PassDot.Y - Y0) / R
            Cos = (PassDot.X - X0) / R
            If Cos >= 0.99999 Then Cos = 0.99999
            If Cos <= -0.99999 Then Cos = -0.99999
            Tan = Math.Acos(Cos) / Math.PI * 180
            If Sin < 0 Then
                Tan = 360 - Tan
            End If
            Deg2 = Tan

            Sin = (EndDot.Y - Y0) / R
            Cos = (EndDot.X - X0) / R
            If Cos >= 0.99999 Then Cos = 0.99999
            If Cos <= -0.99999 Then Cos = -0.99999
            Tan = Math.Acos(Cos) / Math.PI * 180
            If Sin < 0 Then
                Tan = 360 - Tan
            End If
            Deg3 = Tan

            ' XLen and XLen1 are the increasing-angle sweeps from the start to the end and from
            ' the start to the pass point, each in (0, 360].
            XLen = If(Deg1 >= Deg3, Deg3 - Deg1 + 360, Deg3 - Deg1)
            XLen1 = If(Deg1 >= Deg2, Deg2 - Deg1 + 360, Deg2 - Deg1)
            ' When the end is farther along than the pass point, the pass point lies on the
            ' increasing path, so the arc starts at Deg1. For example, start (10,0), pass (0,10)
            ' and end (-10,0) give centre (0,0), R 10, Deg1≈0.26, Deg2 90 and Deg3≈179.74, so the
            ' arc starts at 0.26° and sweeps 179.48°.
            If XLen > XLen1 Then
                If Deg3 > Deg1 Then
                    Arc.Center.X = X0
                    Arc.Center.Y = Y0
                    Arc.Radius = R
                    Arc.StartAngle = Deg1
                    Arc.SweepAngle = Deg3 - Deg1
                    If (En = True) Then
                        viewer.Image.Overlays.Default.AddArc(Arc, Rgb32Value.RedColor)
                    Else
                        viewer.Image.Overlays.Default.AddArc(Arc, Rgb32Value.WhiteColor)
                    End If

                Else
                    Arc.Center.X = X0
                    Arc.Center.Y = Y0
                    Arc.Radius = R
                    Arc.StartAngle = Deg1
                    ' Adding 360 carries the sweep across 0°, so it equals XLen.
                    Arc.SweepAngle = Deg3 - Deg1 + 360
                    If (En = True) Then
                        viewer.Image.Overlays.Default.AddArc(Arc, Rgb32Value.RedColor)
                    Else
                        viewer.Image.Overlays.Default.AddArc(Arc, Rgb32Value.WhiteColor)
                    End If

                End If
            Else
                ' Otherwise the arc runs from the end's angle up to the start's, which is the path
                ' holding the pass point.
                If (Deg1 > Deg3) Then
                    Arc.Center.X = X0
                    Arc.Center.Y = Y0
                    Arc.Radius = R
                    Arc.StartAngle = Deg3
                    Arc.SweepAngle = Deg1 - Deg3
                    If (En = True) Then
                        viewer.Image.Overlays.Default.AddArc(Arc, Rgb32Value.RedColor)
                    Else
                        viewer.Image.Overlays.Default.AddArc(Arc, Rgb32Value.WhiteColor)
                    End If

                Else
                    Arc.Center.X = X0
                    Arc.Center.Y = Y0
                    Arc.Radius = R
                    Arc.StartAngle = Deg3
                    ' Adding 360 wraps across 0° when the start angle is not above the end angle.
                    Arc.SweepAngle = Deg1 - Deg3 + 360
                    If (En = True) Then
                        viewer.Image.Overlays.Default.AddArc(Arc, Rgb32Value.RedColor)
                    Else
                        viewer.Image.Overlays.Default.AddArc(Arc, Rgb32Value.WhiteColor)
                    End If

                End If

            End If
        End If

    End Sub
    ''' <summary>
    ''' 返回最大值
    ''' </summary>
    Private Function Cmp(ByVal a As Double, ByVal b As Double) As Double

        ' Magnitudes are compared; when a's is at least b's, that magnitude is returned, so a=-3,
        ' b=3 yields 3.
        Dim one As Double = Math.Abs(a)
        Dim two As Double = Math.Abs(b)
        If one >= two Then
            Return one
        Else
            Return b
        End If

    End Function
End Class
