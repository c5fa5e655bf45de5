' Defines two settings blocks nested in NiCamera: one reads a VeriCode mark from a grabbed image,
' and the other runs up to six other stored inspections and merges their results. Each block saves
' to and loads from a comma-separated line of label#value fields with SetObj and GetString, and
' the first field names the channel. VeriCode's Run grabs an image, can mask it with a shape-find
' template, and passes the search rectangle to ReadVeriCode. It then turns the decoded corners
' into a position, angle and score in Camera.CCD_Result. Multi's Run calls Camera.Execute for
' slots T0 to T5 in that order, keeps the results sorted by score, and leaves Camera.Results and
' Camera.SearchFrame from the best-scoring run.
Option Explicit On
Imports System.IO
Imports System.Collections.ObjectModel
Imports NationalInstruments.Vision
Imports NationalInstruments.Vision.Acquisition
Imports NationalInstruments.Vision.Analysis
Imports NationalInstruments.Vision.WindowsForms

Partial Public Class NiCamera
    Inherits UserControl

#Region "VeriCode"
    ''' <summary>
    ''' Settings for one VeriCode read: decoder polarity, width and size, an optional template slot
    ''' for masking, the search rectangle in image pixels, and grab and filter switches.
    ''' </summary>
    Public Structure NI_VeriCode
        Public LightType As VeriCodeLightType  'S1 明暗
        Public Width As Integer         'S1 宽度
        ''' <summary>
        ''' Exponent rather than a count: ReadVeriCode passes 2 ^ (Cell + 1) to the decoder, so Cell
        ''' = 3 configures 16.
        ''' </summary>
        Public Cell As Integer  'S1 单元个数
        ''' <summary>
        ''' Index of the stored shape-find setting used to mask the image before reading; a negative
        ''' value skips masking.
        ''' </summary>
        Public GrabNum As Integer
        Public Search_Top As Integer        'S1 上
        Public Search_Left As Integer  'S1 左
        Public Search_Width As Integer       'S1 宽度
        Public Search_High As Integer       'S1 高度
        Public Exposure As Double
        Public Gamma As Double
        Public Gain As Integer
        Public ErEN As Boolean
        Public MorphologyEN As Boolean
        Public DefaultEN As Boolean

        ''' <summary>
        ''' Returns True only for a line whose first field is the VeriCode channel tag and which has
        ''' exactly 15 fields. Any other line returns False and leaves the fields unchanged. A
        ''' matching line with a non-numeric value or a field shorter than its label throws from
        ''' CInt, CDbl or Remove instead of returning False.
        ''' </summary>
        Public Function SetObj(ByVal Str As String) As Boolean
            Dim str3 As String = "通道#VeriCode"
            Dim strArray As String() = Strings.Split(Str, ",")
            If strArray.Count > 0 Then
                Select Case strArray(0)
                    Case str3
                        If strArray.Count = 15 Then
                            ' Each Remove count equals the character length of the label GetString
                            ' writes, so "宽度#40" minus 3 characters leaves "40". If a label
                            ' changes, its count here must change with it.
                            Me.LightType = CType(CInt(strArray(1).Remove(0, 4)), VeriCodeLightType)
                            Me.Width = CInt(strArray(2).Remove(0, 3))
                            Me.Cell = CInt(strArray(3).Remove(0, 4))
                            Me.GrabNum = CInt(strArray(4).Remove(0, 5))
                            Me.Search_Top = CInt(strArray(5).Remove(0, 4))
                            Me.Search_Left = CInt(strArray(6).Remove(0, 4))
                            Me.Search_Width = CInt(strArray(7).Remove(0, 4))
                            Me.Search_High = CInt(strArray(8).Remove(0, 4))
                            Me.Exposure = CDbl(strArray(9).Remove(0, 3))
                            Me.Gamma = CDbl(strArray(10).Remove(0, 3))
                            Me.Gain = CInt(strArray(11).Remove(0, 3))
                            ' The three switches are stored as 0 or 1, and CInt("1") converts to
                            ' True when assigned to a Boolean.
                            Me.ErEN = CInt(strArray(12).Remove(0, 7))
                            Me.MorphologyEN = CInt(strArray(13).Remove(0, 8))
                            Me.DefaultEN = CInt(strArray(14).Remove(0, 3))
                            Return True
                        Else
                            Return False
                        End If
                    Case Else
                        Return False
                End Select
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' Builds the 15-field line that SetObj parses, with the fields in the same order and the
        ''' same labels.
        ''' </summary>
        Public Function GetString() As String
            Dim str As String = "通道#VeriCode,"
            str = str & "D明暗#" & Me.LightType & ","
            str = str & "宽度#" & Width & ","
            str = str & "码大小#" & Cell & ","
            str = str & "拍照位置#" & GrabNum & ","
            str = str & "搜索上#" & Search_Top & ","
            str = str & "搜索左#" & Search_Left & ","
            str = str & "搜索宽#" & Search_Width & ","
            str = str & "搜索高#" & Search_High & ","
            str = str & "曝光#" & Exposure & ","
            str = str & "伽马#" & Gamma & ","
            str = str & "增益#" & Gain & ","
            ' CInt(True) is -1 in VB, so Math.Abs writes 1 for on and 0 for off, which SetObj
            ' reads back to the same Boolean.
            str = str & "开启腐蚀算法#" & Math.Abs(CInt(ErEN)) & ","
            str = str & "开启形态学算法#" & Math.Abs(CInt(MorphologyEN)) & ","
            str = str & "默认#" & Math.Abs(CInt(DefaultEN))
            Return str
        End Function
        ''' <summary>
        ''' Grabs a fresh image, reads the code inside the search rectangle, and on success replaces
        ''' Camera.CCD_Result with one entry holding the scaled centre, angle and quality score. It
        ''' returns OK when text was decoded, NG when none was, and ERR on any exception, and
        ''' CCD_Result is cleared in each of these cases.
        ''' </summary>
        Friend Function Run(ByVal Num As Integer, ByRef Camera As NiCamera) As NiCamera.NICamera_ERR
            Dim NewSearchFrame As RectangleContour
            Dim report As New VeriCodeReport
            Dim XY(3) As Double

            Dim im As New VisionImage
            Try
                ' A pending template image for this slot is released before grabbing, and its flag
                ' is reset so it is not used again.
                If Camera.FillImageTemplate(Num) Then
                    Camera.FillImageTemplate(Num) = False
                    If Camera.ImageTemplate(Num) IsNot Nothing Then Camera.ImageTemplate(Num).Dispose()
                End If
                ' ErEN and MorphologyEN choose which filters GrabWith applies to the new image.
                Camera.GrabWith(ErEN, MorphologyEN, im)
                ' The rectangle is also added to Camera.SearchFrame so the caller can see the area
                ' that was searched.
                NewSearchFrame = New RectangleContour(Me.Search_Left, CDbl(Me.Search_Top), CDbl(Me.Search_Width), CDbl(Me.Search_High))
                Camera.SearchFrame.Add(NewSearchFrame)
                If GrabNum >= 0 Then
                    ' The only difference between the branches is the last argument to
                    ' Mask_From_ShapeFind, which is True for dark-type codes.
                    If LightType = VeriCodeLightType.Dark Then
                        Camera.Mask_From_ShapeFind(im, CType(Camera.GetTemplateInfo(GrabNum), NI_ShapeFind), False, False, True)
                    Else
                        Camera.Mask_From_ShapeFind(im, CType(Camera.GetTemplateInfo(GrabNum), NI_ShapeFind), False, False, False)
                    End If
                End If
                ' ReadVeriCode fills report in place; Msg stays empty when nothing was decoded.
                ReadVeriCode(im, NewSearchFrame, report)
                Camera.Results = report
                If report.Msg.Length > 0 Then
                    Camera.CCD_Result.Clear()
                    ' The centre is the midpoint of the diagonal from corner 0 to corner 2,
                    ' shifted by the camera origin. For example, corners at x = 100 and x = 140
                    ' with GetOrgX = 20 give 100.
                    XY(0) = (report.Corners.Item(0).X + report.Corners.Item(2).X) / 2 - Camera.GetOrgX
                    XY(1) = (report.Corners.Item(0).Y + report.Corners.Item(2).Y) / 2 - Camera.GetOrgY

                    ' The orientation comes from the edge running from corner 0 to corner 1,
                    ' converted from radians to degrees.
                    XY(2) = Angle(New XYPosition(report.Corners.Item(1).X - report.Corners.Item(0).X, report.Corners.Item(1).Y - report.Corners.Item(0).Y)) * (180 / Math.PI)
                    ' Folds the angle into the range -180 to 180, so 270 becomes -90.
                    If XY(2) > 180 Then XY(2) = XY(2) - 360
                    ' X and Y are scaled by InteriorValue.Ratio. The score is (1000 - CodeQuality)
                    ' / 10, so a quality factor of 200 gives 80.
                    Camera.CCD_Result.Add(New XY_Score(NI_Type.VeriCode, Num, XY(0) * Camera.InteriorValue.Ratio, XY(1) * Camera.InteriorValue.Ratio, (1000 - report.CodeQuality) / 10, XY(2), 1, report.Msg))
                    Return NICamera_ERR.OK
                Else
                    Camera.CCD_Result.Clear()
                    Return NICamera_ERR.NG
                End If
            Catch ex As Exception
                ' The exception text is shown only to users at Equipment level or higher; everyone
                ' else just gets ERR.
                If PLC.User >= UserEnum.Equipment Then
                    MsgBox(ex.ToString)
                End If
                Camera.CCD_Result.Clear()
                Return NICamera_ERR.ERR
            Finally
                ' The grabbed image belongs to this call and is disposed on every path.
                im.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Copies the rectangle out of image, passes its pixels to the VericodeHelper decoder, and
        ''' writes the text, quality and four corners (in full-image coordinates) into Report. It
        ''' always returns 0, and exceptions are swallowed, so the caller judges success only by
        ''' Report.Msg.
        ''' </summary>
        Function ReadVeriCode(ByRef image As VisionImage, ByRef vaRect As RectangleContour, ByRef Report As VeriCodeReport) As PaletteType
            Dim ErrorMsg As String
            Dim Corners As New Collection(Of PointContour)
            Dim TestImage As New VisionImage
            Dim NewImage As New MemoryStream
            Dim O(7) As Integer
            Dim RoiGroup As New Roi
            Dim Bmp As Bitmap = Nothing
            ' While the PLC is not running this returns before Report is reset, so Report keeps
            ' whatever values it held before the call.
            If PLC.PLCRun = False Then Return 0
            Try
                ' Reset so that a failed decode leaves an empty message, no corners and zero
                ' quality.
                Report.Msg = ""
                Report.Corners = New Collection(Of PointContour)
                Report.CodeQuality = 0
                RoiGroup.Add(vaRect)
                ' Extract copies only the ROI into TestImage, so all decoder coordinates below are
                ' relative to the rectangle's top-left corner.
                Analysis.Algorithms.Extract(image, TestImage, RoiGroup)
                ' The extracted region is written to a BMP file and loaded back as a GDI+ Bitmap,
                ' which gives the decoder a raw pixel pointer.
                TestImage.WriteBmpFile(NewImage.ToString())
                Bmp = New Bitmap(NewImage.ToString())
                Dim Rect As New System.Drawing.Rectangle(0, 0, Bmp.Width, Bmp.Height)
                Dim Data As System.Drawing.Imaging.BitmapData = Bmp.LockBits(Rect, System.Drawing.Imaging.ImageLockMode.ReadWrite, System.Drawing.Imaging.PixelFormat.Format8bppIndexed)
                ' The decoder is configured with the code's polarity, width and size, plus the
                ' exact size of the extracted bitmap.
                VericodeHelper.VericodeRead.Config(0, Me.LightType, Me.Width, CInt(2 ^ (Me.Cell + 1)), Bmp.Width, Bmp.Height)
                ' Scan0 is valid only while the bits stay locked, so Read must run before
                ' UnlockBits.
                VericodeHelper.VericodeRead.Read(Data.Scan0, Bmp.Width, Bmp.Height, Report.Msg)
                If Report.Msg.Length > 0 Then
                    ' A message whose first character is NUL is treated as no result, and no
                    ' corners or quality are added.
                    If Asc(Report.Msg.Substring(0, 1)) > 0 Then
                        Report.CodeQuality = VericodeHelper.VericodeRead.GetCodeQualityFactor()
                        VericodeHelper.VericodeRead.GetCorner(O)
                        ' The decoder's y axis runs from the opposite edge, so y is flipped with
                        ' Height - y - 1 and then offset by the rectangle. For example, with a
                        ' height of 100 and O(3) = 10 the row is 89 + Top. The order O2, O0, O4,
                        ' O6 sets which point Run uses as corners 0 to 3.
                        Report.Corners.Add(New PointContour(O(2) + vaRect.Left, (Bmp.Height - O(3) - 1) + vaRect.Top))
                        Report.Corners.Add(New PointContour(O(0) + vaRect.Left, (Bmp.Height - O(1) - 1) + vaRect.Top))
                        Report.Corners.Add(New PointContour(O(4) + vaRect.Left, (Bmp.Height - O(5) - 1) + vaRect.Top))
                        Report.Corners.Add(New PointContour(O(6) + vaRect.Left, (Bmp.Height - O(7) - 1) + vaRect.Top))
                    End If
                End If

                ' Unlock before Dispose; the Finally block disposes again, which also covers the
                ' exception path.
                Bmp.UnlockBits(Data)
                Bmp.Dispose()
                Return 0
            Catch ex As Exception
                Return 0
            Finally
                If Bmp IsNot Nothing Then Bmp.Dispose()
                RoiGroup.Dispose()
                TestImage.Dispose()
                NewImage.Dispose()
            End Try
        End Function
    End Structure


#End Region
#Region "Multi"
    ''' <summary>
    ''' Lists up to six other stored inspections to run in turn on the current camera state. Each T
    ''' field is a template slot index, and a negative value disables that slot.
    ''' </summary>
    Public Structure NI_Multi
        ''' <summary>
        ''' Stored as Int16 while SetObj converts through CDbl, so a value is rounded to a whole
        ''' number, and a value outside the Int16 range throws OverflowException.
        ''' </summary>
        Public T0 As Int16
        Public T1 As Int16
        Public T2 As Int16
        Public T3 As Int16
        Public T4 As Int16
        Public T5 As Int16
        ''' <summary>
        ''' Accepts only a line with the multi channel tag and exactly 7 fields. Each field loses
        ''' its 3-character "Tn#" label before conversion.
        ''' </summary>
        Public Function SetObj(ByVal Str As String) As Boolean
            Dim str3 As String = "通道#多个"
            Dim strArray As String() = Strings.Split(Str, ",")
            If strArray.Count > 0 Then
                Select Case strArray(0)
                    Case str3
                        If strArray.Count = 7 Then
                            Me.T0 = CDbl(strArray(1).Remove(0, 3))
                            Me.T1 = CDbl(strArray(2).Remove(0, 3))
                            Me.T2 = CDbl(strArray(3).Remove(0, 3))
                            Me.T3 = CDbl(strArray(4).Remove(0, 3))
                            Me.T4 = CDbl(strArray(5).Remove(0, 3))
                            Me.T5 = CDbl(strArray(6).Remove(0, 3))
                            Return True
                        Else
                            Return False
                        End If
                    Case Else
                        Return False
                End Select
            Else
                Return False
            End If
        End Function
        ''' <summary>
        ''' Writes the 7-field line that SetObj reads back, with the slots in order T0 to T5.
        ''' </summary>
        Public Function GetString() As String
            Dim str As String = "通道#多个,"
            str = str & "T0#" & Me.T0 & ","
            str = str & "T1#" & Me.T1 & ","
            str = str & "T2#" & Me.T2 & ","
            str = str & "T3#" & Me.T3 & ","
            str = str & "T4#" & Me.T4 & ","
            str = str & "T5#" & Me.T5
            Return str
        End Function

        ''' <summary>
        ''' Records the current first result as the running best: its score, Camera.Results, and the
        ''' first search frame if one exists.
        ''' </summary>
        Private Shared Sub TakeFirst(ByVal Camera As NiCamera, ByRef Max As Double, ByRef Res As Object, ByVal SF As Roi)
            Max = Camera.CCD_Result(0).Score
            Res = Camera.Results
            SF.Clear()
            If Camera.SearchFrame.Count > 0 Then
                SF.Add(Camera.SearchFrame.Item(0).Shape)
            End If
        End Sub

        ''' <summary>
        ''' Runs each valid slot through Camera.Execute and inserts each OK result into T, highest
        ''' score first. The best run's Results and search frame are kept and restored onto the
        ''' camera at the end. CCD_Result is rebuilt from T with type set to the multi channel, and
        ''' the original type is kept in MultiType. It returns OK if any slot succeeded, NG if none
        ''' did, and ERR on an exception.
        ''' </summary>
        Friend Function Run(ByVal Num As Integer, ByRef Camera As NiCamera) As NiCamera.NICamera_ERR
            Dim T As New List(Of XY_Score)
            Dim Max As Double
            Dim Res As Object = Nothing
            Dim SF As New Roi
            Dim BOK As Boolean
            Try
                Camera.CCD_Result.Clear()
                ' The caller's ImageUpdate value is saved here and restored in Finally, even if a
                ' slot throws.
                BOK = Camera.ImageUpdate
                ' A slot is skipped when it is negative, points back to this slot, has no stored
                ' setting, or is itself a multi setting, so one multi setting never calls another.
                If Not (T0 < 0 OrElse T0 = Num OrElse IsNothing(Camera.GetTemplateInfo(T0)) OrElse TypeOf (Camera.GetTemplateInfo(T0)) Is NiCamera.NI_Multi) Then
                    If Camera.Execute(T0, True) = NICamera_ERR.OK Then
                        Max = Camera.CCD_Result(0).Score
                        T.Add(Camera.CCD_Result(0))
                        Res = Camera.Results
                        SF.Clear()
                        If Camera.SearchFrame.Count > 0 Then
                            SF.Add(Camera.SearchFrame.Item(0).Shape)
                        End If
                    End If
                    ' After each slot has run, ImageUpdate is switched off and NI_Template is
                    ' cleared before the next slot is called.
                    Camera.ImageUpdate = False
                    Camera.NI_Template = Nothing
                End If
                If Not (T1 < 0 OrElse T1 = Num OrElse IsNothing(Camera.GetTemplateInfo(T1)) OrElse TypeOf (Camera.GetTemplateInfo(T1)) Is NiCamera.NI_Multi) Then
                    If Camera.Execute(T1, True) = NICamera_ERR.OK Then
                        ' When T0 produced nothing, the first successful later slot becomes the
                        ' running best here and is then added by the Else branch below.
                        If T.Count = 0 Then TakeFirst(Camera, Max, Res, SF)
                        If T.Count > 0 Then
                            ' Insertion sort into descending order; the loop runs to T.Count so a
                            ' new lowest score is appended at the end. Equal scores go in front of
                            ' existing ones. For example, inserting 80 into [90, 70] gives [90,
                            ' 80, 70], and the best stays 90 because 80 is not greater.
                            For i = 0 To T.Count
                                If i = T.Count Then
                                    T.Add(Camera.CCD_Result(0))
                                    Exit For
                                ElseIf Camera.CCD_Result(0).Score >= T(i).Score Then
                                    T.Insert(i, Camera.CCD_Result(0))
                                    ' The best is replaced only by a strictly higher score, so on
                                    ' a tie the earlier slot's Results and frame are kept.
                                    If Camera.CCD_Result(0).Score > Max Then
                                        Max = Camera.CCD_Result(0).Score
                                        Res = Camera.Results
                                        SF.Clear()
                                        If Camera.SearchFrame.Count > 0 Then
                                            SF.Add(Camera.SearchFrame.Item(0).Shape)
                                        End If
                                    End If
                                    Exit For
                                End If
                            Next
                        Else
                            T.Add(Camera.CCD_Result(0))
                        End If
                    End If
                    Camera.ImageUpdate = False
                    Camera.NI_Template = Nothing
                End If
                If Not (T2 < 0 OrElse T2 = Num OrElse IsNothing(Camera.GetTemplateInfo(T2)) OrElse TypeOf (Camera.GetTemplateInfo(T2)) Is NiCamera.NI_Multi) Then
                    If Camera.Execute(T2, True) = NICamera_ERR.OK Then
                        If T.Count = 0 Then TakeFirst(Camera, Max, Res, SF)
                        If T.Count > 0 Then
                            For i = 0 To T.Count
                                If i = T.Count Then
                                    T.Add(Camera.CCD_Result(0))
                                    Exit For
                                ElseIf Camera.CCD_Result(0).Score >= T(i).Score Then
                                    T.Insert(i, Camera.CCD_Result(0))
                                    If Camera.CCD_Result(0).Score > Max Then
                                        Max = Camera.CCD_Result(0).Score
                                        Res = Camera.Results
                                        SF.Clear()
                                        If Camera.SearchFrame.Count > 0 Then
                                            SF.Add(Camera.SearchFrame.Item(0).Shape)
                                        End If
                                    End If
                                    Exit For
                                End If
                            Next
                        Else
                            T.Add(Camera.CCD_Result(0))
                        End If
                    End If
                    Camera.ImageUpdate = False
                    Camera.NI_Template = Nothing
                End If
                If Not (T3 < 0 OrElse T3 = Num OrElse IsNothing(Camera.GetTemplateInfo(T3)) OrElse TypeOf (Camera.GetTemplateInfo(T3)) Is NiCamera.NI_Multi) Then
                    If Camera.Execute(T3, True) = NICamera_ERR.OK Then
                        If T.Count = 0 Then TakeFirst(Camera, Max, Res, SF)
                        If T.Count > 0 Then
                            For i = 0 To T.Count
                                If i = T.Count Then
                                    T.Add(Camera.CCD_Result(0))
                                    Exit For
                                ElseIf Camera.CCD_Result(0).Score >= T(i).Score Then
                                    T.Insert(i, Camera.CCD_Result(0))
                                    If Camera.CCD_Result(0).Score > Max Then
                                        Max = Camera.CCD_Result(0).Score
                                        Res = Camera.Results
                                        SF.Clear()
                                        If Camera.SearchFrame.Count > 0 Then
                                            SF.Add(Camera.SearchFrame.Item(0).Shape)
                                        End If
                                    End If
                                    Exit For
                                End If
                            Next
                        Else
                            T.Add(Camera.CCD_Result(0))
                        End If
                    End If
                    Camera.ImageUpdate = False
                    Camera.NI_Template = Nothing
                End If
                If Not (T4 < 0 OrElse T4 = Num OrElse IsNothing(Camera.GetTemplateInfo(T4)) OrElse TypeOf (Camera.GetTemplateInfo(T4)) Is NiCamera.NI_Multi) Then
                    If Camera.Execute(T4, True) = NICamera_ERR.OK Then
                        If T.Count = 0 Then TakeFirst(Camera, Max, Res, SF)
                        If T.Count > 0 Then
                            For i = 0 To T.Count
                                If i = T.Count Then
                                    T.Add(Camera.CCD_Result(0))
                                    Exit For
                                ElseIf Camera.CCD_Result(0).Score >= T(i).Score Then
                                    T.Insert(i, Camera.CCD_Result(0))
                                    If Camera.CCD_Result(0).Score > Max Then
                                        Max = Camera.CCD_Result(0).Score
                                        Res = Camera.Results
                                        SF.Clear()
                                        If Camera.SearchFrame.Count > 0 Then
                                            SF.Add(Camera.SearchFrame.Item(0).Shape)
                                        End If
                                    End If
                                    Exit For
                                End If
                            Next
                        Else
                            T.Add(Camera.CCD_Result(0))
                        End If
                    End If
                    Camera.ImageUpdate = False
                    Camera.NI_Template = Nothing
                End If
                If Not (T5 < 0 OrElse T5 = Num OrElse IsNothing(Camera.GetTemplateInfo(T5)) OrElse TypeOf (Camera.GetTemplateInfo(T5)) Is NiCamera.NI_Multi) Then
                    If Camera.Execute(T5, True) = NICamera_ERR.OK Then
                        If T.Count = 0 Then TakeFirst(Camera, Max, Res, SF)
                        If T.Count > 0 Then
                            For i = 0 To T.Count
                                If i = T.Count Then
                                    T.Add(Camera.CCD_Result(0))
                                    Exit For
                                ElseIf Camera.CCD_Result(0).Score >= T(i).Score Then
                                    T.Insert(i, Camera.CCD_Result(0))
                                    If Camera.CCD_Result(0).Score > Max Then
                                        Max = Camera.CCD_Result(0).Score
                                        Res = Camera.Results
                                        SF.Clear()
                                        If Camera.SearchFrame.Count > 0 Then
                                            SF.Add(Camera.SearchFrame.Item(0).Shape)
                                        End If
                                    End If
                                    Exit For
                                End If
                            Next
                        Else
                            T.Add(Camera.CCD_Result(0))
                        End If
                    End If
                    Camera.ImageUpdate = False
                    Camera.NI_Template = Nothing
                End If
                ' Res stays Nothing if no slot succeeded, so Camera.Results is then cleared as
                ' well.
                Camera.Results = Res
                ' Search frames added by every slot's run are discarded, and only the best run's
                ' frame is kept.
                Camera.SearchFrame.Clear()
                If SF.Count > 0 Then
                    Camera.SearchFrame.Add(SF.Item(0).Shape)
                End If
                Camera.CCD_Result.Clear()
                ' T is already sorted, so CCD_Result(0) is the highest-scoring entry.
                For i = 0 To T.Count - 1
                    Dim R As New XY_Score With {.X = T.Item(i).X, .Y = T.Item(i).Y, .Type = NI_Type.多个, .MultiType = T.Item(i).Type, .Score = T.Item(i).Score, .Template = T.Item(i).Template}
                    Camera.CCD_Result.Add(R)
                    R = Nothing
                Next
                If Camera.CCD_Result.Count > 0 Then Return NICamera_ERR.OK
                Return NICamera_ERR.NG
            Catch ex As Exception
                If PLC.User >= UserEnum.Equipment Then
                    MsgBox(ex.ToString)
                End If
                Return NICamera_ERR.ERR
            Finally
                ' Restoring the saved flag undoes the resets made after each slot, so the caller
                ' sees ImageUpdate unchanged.
                Camera.ImageUpdate = BOK
            End Try
        End Function


    End Structure
#End Region
End Class
