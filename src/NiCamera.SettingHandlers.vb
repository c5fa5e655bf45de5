' Shared 2D geometry helpers, contour smoothing, template-flag loading and the NiCamera
' settings-control handlers. GetPoint builds two equal circles and passes them to Insect, which
' finds their crossing points; Distance and Distance_sqr serve both. Each settings handler copies
' its control's value into InteriorValue, and saves it to the INI file only while Lod is True.
' AutoExposure_Click clears Lod, disables the exposure controls and starts Timer2. Timer2_Tick
' then polls the camera, reads the resulting exposure back into Exposure__, and sets Lod again.
Imports NationalInstruments.Vision
Imports NationalInstruments.Vision.Acquisition.Imaqdx

Partial Public Class NiCamera
    Inherits System.Windows.Forms.UserControl

#Region "定义变量"

#End Region

#Region "公开方法"

    ''' <summary>
    ''' Finds the point that lies |L| away from the midpoint of pos1–pos2, on the perpendicular
    ''' bisector. It does this by intersecting two circles of equal radius centred on pos1 and pos2.
    ''' The sign of L picks the side: L &lt; 0 takes the candidate nearer centerPoint, and L &gt;= 0
    ''' takes the farther one. It returns False when pos1 and pos2 share X and Y, or when Insect
    ''' yields neither one nor two points; point is then left unchanged.
    ''' </summary>
    Public Shared Function GetPoint(pos1 As BaseStructure.XYZPosition, pos2 As BaseStructure.XYZPosition, centerPoint As BaseStructure.XYZPosition, L As Double, ByRef point As BaseStructure.XYZPosition) As Boolean
        Dim vec As New BaseStructure.XYZPosition
        Dim cir1R As Double, dis1 As Double, dis2 As Double
        Dim points As New List(Of BaseStructure.XYZPosition)
        GetPoint = True
        If pos1.X = pos2.X And pos1.Y = pos2.Y Then
            GetPoint = False
            Exit Function
        End If
        vec.X = pos2.X - pos1.X : vec.Y = pos2.Y - pos1.Y
        ' The radius is the hypotenuse of half the chord and L, so both circles cross exactly |L|
        ' from the midpoint. Example: pos1 (0,0), pos2 (4,0), L = 3 gives r = sqrt(2² + 3²) =
        ' sqrt(13). The crossings are then (2,3) and (2,-3).
        cir1R = Math.Sqrt((Math.Sqrt(Math.Pow(vec.X, 2) + Math.Pow(vec.Y, 2)) / 2) ^ 2 + L ^ 2)
        Insect(pos1, cir1R, pos2, cir1R, points)
        ' One crossing happens when the circles touch, as with L = 0, where the result is the
        ' midpoint itself.
        Select Case points.Count
            Case 1
                point = points(0)
            Case 2
                dis1 = Distance(points(0), centerPoint)
                dis2 = Distance(points(1), centerPoint)
                If L < 0 Then
                    If dis1 < dis2 Then
                        point = points(0)
                    Else
                        point = points(1)
                    End If
                Else
                    If dis1 < dis2 Then
                        point = points(1)
                    Else
                        point = points(0)
                    End If
                End If
            Case Else
                GetPoint = False
        End Select
    End Function

    ''' <summary>
    ''' Squared distance over all three axes, including Z. It is used directly where a square root
    ''' is not needed, such as the on-circle checks in Insect.
    ''' </summary>
    Public Shared Function Distance_sqr(ByVal a As BaseStructure.XYZPosition, ByVal b As BaseStructure.XYZPosition) As Double
        Return Math.Pow(a.X - b.X, 2) + Math.Pow(a.Y - b.Y, 2) + Math.Pow(a.Z - b.Z, 2)
    End Function

    Public Shared Function Distance(ByVal a As BaseStructure.XYZPosition, ByVal b As BaseStructure.XYZPosition) As Double
        Return Math.Sqrt(Distance_sqr(a, b))
    End Function

    ''' <summary>
    ''' 两圆交点 OK
    ''' </summary>
    ''' <param name="center1"></param>
    ''' <param name="r1"></param>
    ''' <param name="center2"></param>
    ''' <param name="r2"></param>
    ''' <returns>0:没有交点，1：一个交点，2：两个交点，-1：无穷多交点</returns>
    ''' <remarks></remarks>
    Public Shared Function Insect(ByVal center1 As BaseStructure.XYZPosition, ByVal r1 As Double, ByVal center2 As BaseStructure.XYZPosition, ByVal r2 As Double, ByRef points As List(Of BaseStructure.XYZPosition)) As Integer
        ' Each crossing is written as center1 + r1·(k, p), with k the cosine and p the sine of the
        ' angle from center1. Substituting into circle 2 gives a quadratic in k; p is taken as
        ' positive first and then flipped if the point misses circle 2. The XYZPosition locals are
        ' filled field by field, so only X and Y are set.
        Dim insect2 As BaseStructure.XYZPosition = Nothing
        Dim insect1 As BaseStructure.XYZPosition = Nothing
        Dim d As Double
        Dim k(2) As Double
        Dim p(2) As Double
        Dim a, b1, c, delta, e As Double

        ' Identical circles return -1 before points is cleared, so the caller's list keeps
        ' whatever it held.
        If Double_equals(center1.X, center2.X) And Double_equals(center1.Y, center2.Y) And Double_equals(r1, r2) Then
            Insect = -1
            Exit Function
        End If

        points.Clear()
        d = Distance(center1, center2)

        ' The circles are too far apart, or one lies inside the other, so the result is 0 with an
        ' empty list.
        If d > r1 + r2 Or d < Math.Abs(r1 - r2) Then
            Insect = 0
            Exit Function
        End If

        ' Expanding |center1 + r1(k,p) − center2|² = r2² gives a·k + b1·p = c. Squaring with p² =
        ' 1 − k² gives delta·k² + e·k + f = 0, where f = c² − b1².
        a = 2 * r1 * (center1.X - center2.X)
        b1 = 2 * r1 * (center1.Y - center2.Y)
        c = r2 * r2 - r1 * r1 - Distance_sqr(center1, center2)
        delta = a * a + b1 * b1
        e = -2 * a * c

        ' When tangent, the discriminant is zero, so the single root −e/(2·delta) is used
        ' directly.
        If Double_equals(d, r1 + r2) Or Double_equals(d, Math.Abs(r1 - r2)) Then
            k(0) = -e / delta / 2
            p(0) = Math.Sqrt(1 - k(0) * k(0))
            insect1.X = r1 * k(0) + center1.X
            insect1.Y = r1 * p(0) + center1.Y
            ' Double_equals compares against r2², so the upper point is swapped for its mirror
            ' below center1 when it does not sit on circle 2.
            If Not Double_equals(Distance_sqr(insect1, center2), r2 * r2) Then
                insect1.Y = center1.Y - r1 * p(0)
            End If
            points.Add(insect1)
            Insect = 1
        Else
            ' With the worked GetPoint example, e² equals 4·delta·f, so both roots give k =
            ' 2/sqrt(13), that is X = 2. Both points start as (2,3). The mirror step below then
            ' turns insect2 into (2,-3).
            Dim f As Double = c * c - b1 * b1
            k(0) = (Math.Sqrt(e * e - 4 * delta * f) - e) / delta / 2
            k(1) = (-Math.Sqrt(e * e - 4 * delta * f) - e) / delta / 2
            p(0) = Math.Sqrt(1 - k(0) * k(0))
            p(1) = Math.Sqrt(1 - k(1) * k(1))
            insect1.X = r1 * k(0) + center1.X
            insect2.X = r1 * k(1) + center1.X
            insect1.Y = r1 * p(0) + center1.Y
            insect2.Y = r1 * p(1) + center1.Y
            If Not Double_equals(Distance_sqr(insect1, center2), r2 * r2) Then
                insect1.Y = center1.Y - r1 * p(0)
            End If

            If Not Double_equals(Distance_sqr(insect2, center2), r2 * r2) Then
                insect2.Y = center1.Y - r1 * p(1)
            End If
            ' When both roots give the same point, one Y is mirrored about center1 so the two entries differ.
            If Double_equals(insect1.Y, insect2.Y) And Double_equals(insect1.X, insect2.X) Then
                If insect1.Y > center1.Y Then
                    insect2.Y = 2 * center1.Y - insect2.Y
                Else
                    insect1.Y = 2 * center1.Y - insect1.Y
                End If
            End If
            points.Add(insect1)
            points.Add(insect2)
            Insect = 2
        End If
    End Function

    ''' <summary>
    ''' Plain arithmetic mean of X and Y over all points. Only those two fields are set after
    ''' posCenter.Init().
    ''' </summary>
    Public Shared Function GetContourCenter(pos As List(Of BaseStructure.XYZPosition), ByRef posCenter As BaseStructure.XYZPosition) As Boolean

        Dim sumX As Double = 0, sumY As Double = 0
        ' An empty list returns False with posCenter re-initialised, which also avoids dividing by
        ' zero.
        If pos.Count = 0 Then
            posCenter.Init()
            GetContourCenter = False
            Exit Function
        End If
        For i = 0 To pos.Count - 1
            sumX = sumX + pos(i).X
            sumY = sumY + pos(i).Y
        Next
        posCenter.Init()
        posCenter.X = sumX / pos.Count
        posCenter.Y = sumY / pos.Count
        GetContourCenter = True
    End Function

    ''' <summary>
    ''' 10点平滑
    ''' </summary>
    ''' <param name="In_"></param>
    ''' <param name="Out_"></param>
    ''' <remarks></remarks>
    Public Shared Sub Smooth_10(ByVal In_ As Collections.ObjectModel.Collection(Of NationalInstruments.Vision.PointContour), ByRef Out_ As Collections.ObjectModel.Collection(Of NationalInstruments.Vision.PointContour))

        ' Averages each run of ten points into one. A copy of In_ gets items from index 1 to 30
        ' appended, so the last windows wrap onto the start of the contour, and the caller's
        ' collection is not changed.
        Dim vv1 As Integer
        Dim vv2 As Integer
        Dim vv3 As Integer

        ' Example with 25 points: vv2 = 5, and the loop runs vv3 = 0, 10, 20 for three averages.
        ' The window at 20 uses items 20..24 plus the appended copies of items 1..5. With 20
        ' points, vv2 = 0, yet a third window at 20 still averages only wrapped copies, items
        ' 1..10.
        vv1 = In_.Count
        vv2 = In_.Count Mod 10

        Out_.Clear()
        ' Reading In_.Item(1) needs at least two input points; with fewer, the copy loop throws.
        In_ = New Collections.ObjectModel.Collection(Of NationalInstruments.Vision.PointContour)(New List(Of NationalInstruments.Vision.PointContour)(In_))
        For Count1 = 1 To 30
            In_.Add(In_.Item(Count1))
        Next
        For vv3 = 0 To vv1 - vv2 + 9 Step 10
            Dim temp As New NationalInstruments.Vision.PointContour
            temp.X = (In_.Item(vv3).X + In_.Item(vv3 + 1).X + In_.Item(vv3 + 2).X + In_.Item(vv3 + 3).X + In_.Item(vv3 + 4).X + In_.Item(vv3 + 5).X + In_.Item(vv3 + 6).X + In_.Item(vv3 + 7).X + In_.Item(vv3 + 8).X + In_.Item(vv3 + 9).X) / 10
            temp.Y = (In_.Item(vv3).Y + In_.Item(vv3 + 1).Y + In_.Item(vv3 + 2).Y + In_.Item(vv3 + 3).Y + In_.Item(vv3 + 4).Y + In_.Item(vv3 + 5).Y + In_.Item(vv3 + 6).Y + In_.Item(vv3 + 7).Y + In_.Item(vv3 + 8).Y + In_.Item(vv3 + 9).Y) / 10
            Out_.Add(temp)
        Next
        ' The first averaged point is appended again so Out_ forms a closed contour. Out_ must
        ' already exist, because it is cleared rather than created.
        Out_.Add(Out_.Item(0))
    End Sub

    ''' <summary>
    ''' 装载参数时从配置表读取
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Checked()
        ' For each template index, reads that index's entry from NI.ini under the current product
        ' number's folder. FillImageTemplate(i) is set True only when NI_SetStr returns a pattern,
        ' geometric or feature object.
        Dim str As Object
        Try
            Me.ErCheckBox.Checked = ErEN
            Me.MorphologyCheckBox.Checked = MorphologyEN
            For i = 0 To MB_Count - 1
                ' The INI section is camera plus CameraNum, and the key is the template index as
                ' text.
                str = NI_SetStr(GetINI(camera & Me.CameraNum, CStr(i), "", PLC.AppDataPath & CInt(PLC.DT(PLC.Product1.Addr).S) & "\NI.ini"))
                Select Case True
                    Case TypeOf str Is NI_Pattern
                        FillImageTemplate(i) = True
                    Case TypeOf str Is NI_Geometric
                        FillImageTemplate(i) = True
                    Case TypeOf str Is NI_Feature
                        FillImageTemplate(i) = True
                    Case Else
                        FillImageTemplate(i) = False
                End Select
            Next
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

#End Region

#Region "设置方法"

    Private Sub MorphologySize_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles MorphologySize.ValueChanged
        Try
            Select Case True
                ' Forces an odd size of at least 3. Example: 1 or 2 becomes 3, 4 becomes 5, and 7
                ' stays 7.
                Case MorphologySize.Value < 3
                    MorphologySize.Value = 3
                Case Not CBool(MorphologySize.Value Mod 2)
                    MorphologySize.Value += 1
            End Select
            InteriorValue.MorphologySize = CInt(MorphologySize.Value)
            ' While Lod is False, InteriorValue still updates but nothing is written to the INI
            ' file. This lets values be loaded into the controls without re-saving them.
            If Lod Then
                SetINI("Image_Position" & CameraNum, "MorphologySize", MorphologySize.Value, PLC.ConfigPath)
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub MorphologyMode_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles MorphologyMode.SelectedIndexChanged
        Try
            ' The combo box index is cast straight to Analysis.MorphologyMethod, so the item order
            ' must match that enum.
            InteriorValue.MorphologyMode = CType(MorphologyMode.SelectedIndex, Analysis.MorphologyMethod)
            If Lod Then
                SetINI("Image_Position" & CameraNum, "MorphologyMode", MorphologyMode.SelectedIndex, PLC.ConfigPath)
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Er_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Er.ValueChanged
        Try
            InteriorValue.Er = CInt(Er.Value)
            If Lod Then
                SetINI("Image_Position" & CameraNum, "ER", Er.Value, PLC.ConfigPath)
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Intensify_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Intensify.ValueChanged
        Try
            InteriorValue.Intensify = CInt(Intensify.Value)
            If Lod Then
                SetINI("Image_Position" & CameraNum, "Intensify", Intensify.Value, PLC.ConfigPath)
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Ratio_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Ratio.ValueChanged
        Try
            InteriorValue.Ratio = CDbl(Ratio.Value)
            If Lod Then
                SetINI("Image_Position" & CameraNum, "Ratio", Ratio.Value, PLC.ConfigPath)
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Org_x_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles org_x.ValueChanged
        Try
            InteriorValue.Org_x = CInt(org_x.Value)
            If Lod Then
                SetINI("Image_Position" & CameraNum, "Org_X", org_x.Value, PLC.ConfigPath)
                ' The overlay is redrawn on the current viewer image right after an origin change
                ' is saved.
                DrawRedStr(ImageViewer1.Image)
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Org_y_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles org_y.ValueChanged
        Try
            InteriorValue.Org_y = CInt(org_y.Value)
            If Lod Then
                SetINI("Image_Position" & CameraNum, "Org_Y", org_y.Value, PLC.ConfigPath)
                DrawRedStr(ImageViewer1.Image)
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub QueueEn_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles QueueEn.ValueChanged
        Try
            ' Waits, pumping UI messages, until Busy clears, so QueueEn does not change while Busy
            ' is set.
            While Busy
                System.Windows.Forms.Application.DoEvents()
            End While
            InteriorValue.QueueEn = CInt(QueueEn.Value)
            If Lod Then
                SetINI("Image_Position" & CameraNum, "QueueEn", QueueEn.Value, PLC.ConfigPath)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Switches the camera's ExposureAuto attribute to one of its supported enum entries and locks
    ''' the exposure controls. Timer2 then finishes the sequence. Basler, MindVision and Hikvision
    ''' use supported-value index 1; CSRAY and Daheng use index 2. Other camera types do nothing.
    ''' </summary>
    Private Sub AutoExposure_Click(sender As Object, e As EventArgs) Handles AutoExposure.Click
        Try
            If Lod Then
                Select Case CameraType
                    Case Type.Basler
                        If session.Attributes(session.Attributes.IndexOf("ExposureAuto")).Writable Then
                            Dim val = CType(session.Attributes(session.Attributes.IndexOf("ExposureAuto")), ImaqdxEnumAttribute).GetSupportedValues()
                            ' Lod is cleared first so that Timer2 writing Exposure__.Value later
                            ' does not flow back through Exposure_ValueChanged.
                            Lod = False : AutoExposure.EEnabled = False
                            Exposure__.EEnabled = False
                            session.Attributes(session.Attributes.IndexOf("ExposureAuto")).SetValue(val(1))
                            Timer2.Start()
                        End If
                    Case Type.MindVision, Type.Hikvision
                        If session.Attributes(session.Attributes.IndexOf("ExposureAuto")).Writable Then
                            Dim val = CType(session.Attributes(session.Attributes.IndexOf("ExposureAuto")), ImaqdxEnumAttribute).GetSupportedValues()
                            Lod = False : AutoExposure.EEnabled = False
                            Exposure__.EEnabled = False
                            session.Attributes(session.Attributes.IndexOf("ExposureAuto")).SetValue(val(1))
                            ' For these two types, Timer2 turns auto exposure off on its first
                            ' tick, so this interval sets how long auto exposure runs.
                            Timer2.Interval = 1000
                            Timer2.Start()
                        End If
                    Case Type.CSRAY, Type.Daheng_Imavision
                        If session.Attributes(session.Attributes.IndexOf("ExposureAuto")).Writable Then
                            Dim val = CType(session.Attributes(session.Attributes.IndexOf("ExposureAuto")), ImaqdxEnumAttribute).GetSupportedValues()
                            Lod = False : AutoExposure.EEnabled = False
                            Exposure__.EEnabled = False
                            session.Attributes(session.Attributes.IndexOf("ExposureAuto")).SetValue(val(2))
                            Timer2.Start()
                        End If
                End Select
            End If
        Catch ex As Exception
            ' Messages containing this error code are sent to DisplayError with True; all others
            ' with False. In both cases the controls and Lod are restored.
            If ex.Message.Contains("0xbfff0003") Then
                DisplayError(ex.Message, True)
            Else
                DisplayError(ex.Message, False)
            End If
            Lod = True
            AutoExposure.EEnabled = True
            Exposure__.EEnabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Completes an auto exposure started by AutoExposure_Click. Every stop path, including errors,
    ''' re-enables both controls and sets Lod back to True.
    ''' </summary>
    Private Sub Timer2_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Timer2.Tick
        Try
            Select Case CameraType
                Case Type.Basler
                    ' Waits until the camera reports ExposureAuto at enum value 0, then copies
                    ' ExposureTimeAbs divided by 1000 into the control.
                    If session.Attributes(session.Attributes.IndexOf("ExposureAuto")).Readable AndAlso CType(session.Attributes(session.Attributes.IndexOf("ExposureAuto")).GetValue(), ImaqdxEnumAttributeItem).Value = 0 Then
                        Timer2.Stop()
                        ' Lod is still False here, so this assignment does not reach the Exposure
                        ' property.
                        Exposure__.Value = CInt(session.Attributes(session.Attributes.IndexOf("ExposureTimeAbs")).GetValue()) / 1000
                        AutoExposure.EEnabled = True
                        Exposure__.EEnabled = True
                        Lod = True
                    End If
                Case Type.MindVision, Type.Hikvision
                    ' Does not wait for the camera: it forces supported value 0 on the first tick
                    ' it can write, then reads ExposureTime.
                    If session.Attributes(session.Attributes.IndexOf("ExposureAuto")).Writable Then
                        Dim val = CType(session.Attributes(session.Attributes.IndexOf("ExposureAuto")), ImaqdxEnumAttribute).GetSupportedValues()
                        session.Attributes(session.Attributes.IndexOf("ExposureAuto")).SetValue(val(0))
                        Timer2.Stop()
                        Exposure__.Value = CInt(session.Attributes(session.Attributes.IndexOf("ExposureTime")).GetValue()) / 1000
                        AutoExposure.EEnabled = True
                        Exposure__.EEnabled = True
                        Lod = True
                    End If
                Case Type.CSRAY, Type.Daheng_Imavision
                    ' Same polling as Basler, but the result is read from ExposureTime instead of
                    ' ExposureTimeAbs.
                    If session.Attributes(session.Attributes.IndexOf("ExposureAuto")).Readable AndAlso CType(session.Attributes(session.Attributes.IndexOf("ExposureAuto")).GetValue(), ImaqdxEnumAttributeItem).Value = 0 Then
                        Timer2.Stop()
                        Exposure__.Value = CInt(session.Attributes(session.Attributes.IndexOf("ExposureTime")).GetValue()) / 1000
                        AutoExposure.EEnabled = True
                        Exposure__.EEnabled = True
                        Lod = True
                    End If
            End Select
        Catch ex As Exception
            Timer2.Stop()
            If ex.Message.Contains("0xbfff0003") Then
                DisplayError(ex.Message, True)
            Else
                DisplayError(ex.Message, False)
            End If
            AutoExposure.EEnabled = True
            Exposure__.EEnabled = True
            Lod = True
        End Try
    End Sub

    Private Sub Exposure_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Exposure__.ValueChanged
        Try
            ' Assigns the property only on a real change and only while Lod is True. This keeps
            ' values pushed into the control by loading or by Timer2 from being applied again.
            If Exposure <> CDbl(Exposure__.Value) And Lod Then
                Exposure = CDbl(Exposure__.Value)
            End If
        Catch ex As Exception
            If ex.Message.Contains("0xbfff0003") Then
                DisplayError(ex.Message, True)
            Else
                DisplayError(ex.Message, False)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Puts Gamma__ back to a fixed value per camera type, which then goes through
    ''' Gamma_ValueChanged. CSRAY and Daheng are left unchanged.
    ''' </summary>
    Private Sub MyButton1_Click(sender As Object, e As EventArgs) Handles MyButton1.Click
        Try
            If Lod Then
                Select Case CameraType
                    Case Type.Basler
                        Gamma__.Value = 0.25
                    Case Type.MindVision
                        Gamma__.Value = 100
                    Case Type.Hikvision
                        Gamma__.Value = 1.00
                End Select
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    Private Sub 镜像_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles 镜像.SelectedIndexChanged
        Try
            ' Index 0 becomes −1 and each later item is one higher. With no selection,
            ' SelectedIndex −1 becomes −2.
            ReverseMode = 镜像.SelectedIndex - 1
            If Lod Then
                SetINI("Image_Position" & CameraNum, "FXJX", ReverseMode, PLC.ConfigPath)
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    Private Sub Gamma_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Gamma__.ValueChanged
        Try
            ' Same guard as exposure: only a changed value while Lod is True reaches the Gamma
            ' property.
            If Gamma <> CDbl(Gamma__.Value) And Lod Then
                Gamma = CDbl(Gamma__.Value)
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    Private Sub MyButton2_Click(sender As Object, e As EventArgs) Handles MyButton2.Click
        Try
            If Lod Then
                ' Resets gain to the lowest value the control allows; the change takes effect
                ' through the control's own value handler.
                Gain__.Value = Gain__.Minimum
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

#End Region

End Class
