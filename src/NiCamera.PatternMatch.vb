' Runs template matching for one camera tool and turns each match into a calibrated result. Run
' grabs an image, loads the cached template image and, for algorithm 0, a HALCON shape model from
' a folder per product and camera. It then matches inside the search rectangle and fills
' Camera.CCD_Result with XY_Score entries. Algorithm 0 goes through FindShapeModel, which crops
' the image, converts it with NiImage2HObject and maps HALCON results back into PatternMatchReport
' objects; other algorithms go through IVA_MatchPattern. NI_Geometric holds geometric-matching
' settings and converts them to and from a tab-separated line of label:value tokens.
Imports BaseStructure
Imports Halcon_toVi
Imports HalconDotNet
Imports System.IO
Imports NationalInstruments.Vision.Analysis
Imports NationalInstruments.Vision
Imports NationalInstruments.Vision.Acquisition.Imaqdx
Imports PLCAP.Vision_Assistant.Image_Processing
Imports System.Drawing
Imports System.Runtime.InteropServices
Partial Class NiCamera
    Inherits System.Windows.Forms.UserControl
    Partial Structure NI_Pattern
        ''' <summary>
        ''' Returns OK when at least one match is found, NG when none is found, and ERR on any
        ''' exception. CCD_Result is cleared on every path before it is refilled, so results from an
        ''' earlier run never remain. Camera.SearchFrame gains one rectangle per call and is not
        ''' cleared here.
        ''' </summary>
        Friend Function Run(Num As Integer, ByRef Camera As NiCamera) As NICamera_ERR
            Dim SearchRect As New NationalInstruments.Vision.Roi
            Dim Re As RectangleContour
            Dim XYScore(3) As Double
            Dim Val As TemplateInfo_MatchPattern
            Dim Model As New VisionImage '定义一个VisionImage对象
            Dim re1 As Collections.ObjectModel.Collection(Of PatternMatchReport)
            Dim err As NICamera_ERR
            Dim ModelID As New HTuple()
            Try
                ' The same contour goes to Camera.SearchFrame, to the SearchRect ROI used by
                ' IVA_MatchPattern, and to FindShapeModel, which crops to it.
                Re = New RectangleContour(Search_Left, Search_Top, Search_Width, Search_High)
                Camera.SearchFrame.Add(Re)
                SearchRect.Add(Re)
                ' Model receives the grabbed image, with the ErEN and MorphologyEN flags passed
                ' through to the grab.
                Camera.GrabWith(Me.ErEN, Me.MorphologyEN, Model)
                ' The path is AppDataPath, then the product string, then the camera number folder,
                ' then Num with an extension. For example, camera 1, Num 3 and algorithm 0 give a
                ' name ending in "\1\3.bmp"; any other algorithm gives "\1\3.vis".
                Val.TemplateFile = PLC.AppDataPath & "" & PLC.DT(PLC.Product1.Addr).S & "\" & Camera.CameraNum & "\" & Num & If(Algorithm = CType(0, MatchingAlgorithm), ".bmp", ".vis")
                ' The template image is cached in Camera.ImageTemplate(Num). It is reloaded only
                ' when the fill flag is set or nothing is cached, and the flag is reset so later
                ' calls reuse the cached image.
                If Camera.FillImageTemplate(Num) Or Camera.ImageTemplate(Num) Is Nothing Then
                    Camera.FillImageTemplate(Num) = False
                    If Camera.ImageTemplate(Num) IsNot Nothing Then
                        ' The old image is disposed before it is replaced, so its image memory is
                        ' released.
                        Camera.ImageTemplate(Num).Dispose()
                    End If
                    Camera.ImageTemplate(Num) = New VisionImage(ImageType.U8, 7)
                    '打开参考图像
                    Camera.ImageTemplate(Num).ReadVisionFile(Val.TemplateFile)
                End If
                ' MinScore is scaled by 10. For example, 60 becomes 600, which the IVA path
                ' receives as is; the shape path divides it by 1000 to get 0.6.
                Val.MinMatchScore = MinScore * 10
                Val.NumMatchesRequested = SearchNum
                Val.OffsetX = X_Offset
                Val.OffsetY = Y_Offset
                Val.SubpixelVal = SubPixelAccuracy
                Val.Level = Level
                ' The pyramid level is capped at 10. A negative level becomes 0 for algorithm 0
                ' and 2 for algorithms 2 and 3; any other algorithm keeps the negative value.
                Select Case Val.Level
                    Case Is < 0
                        Select Case Algorithm
                            Case CType(0, MatchingAlgorithm)
                                Val.Level = 0
                            Case CType(2, MatchingAlgorithm), CType(3, MatchingAlgorithm)
                                Val.Level = 2
                        End Select
                    Case Is > 10
                        Val.Level = 10
                End Select
                ' The angle window is symmetric and never narrower than ±5 degrees. For example, a
                ' range of 3 gives -5..5, and 20 gives -20..20; the second element of each pair is
                ' 0.
                If RotationAngleRange > 5 Then
                    Val.minAngleVals = {-RotationAngleRange, 0F}
                    Val.maxAngleVals = {RotationAngleRange, 0F}
                Else
                    Val.minAngleVals = {-5, 0F}
                    Val.maxAngleVals = {5, 0F}
                End If
                Select Case Algorithm
                    Case CType(0, MatchingAlgorithm)
                        ' The .shm model shares the folder and number of the template image. The
                        ' Boolean that ReadModel returns is not checked here.
                        ReadModel(PLC.AppDataPath & "" & PLC.DT(PLC.Product1.Addr).S & "\" & Camera.CameraNum & "\" & Num & ".shm", ModelID)
                        ' The start angle is the minimum, and the extent is max minus min: ±20
                        ' gives start -20 and extent 40. Scale is searched from 0.8 to 1.2.
                        re1 = FindShapeModel(Model, Camera.ImageTemplate(Num), ModelID,
                                             Val.OffsetX, Val.OffsetY,
                                             Val.Level, Val.minAngleVals(0), Val.maxAngleVals(0) - Val.minAngleVals(0),
                                             0.8, 1.2,
                                             Val.MinMatchScore / 1000, Val.NumMatchesRequested, Re)
                    Case Else
                        re1 = IVA_MatchPattern(Model, Camera.ImageTemplate(Num),
                                               Algorithm, Val.Level, Val.SubpixelVal, Val.minAngleVals, Val.maxAngleVals,
                                               Val.NumMatchesRequested, Val.MinMatchScore,
                                               SearchRect, X_Offset, Y_Offset, 0)
                End Select
                Camera.Results = re1
                If re1.Count > 0 Then
                    Camera.CCD_Result.Clear()
                    ' Rotations above 180 become 360 minus the angle, and all others are negated.
                    ' For example, 350 becomes 10 and 10 becomes -10.
                    For i01 As Integer = 0 To re1.Count - 1 Step 1
                        If re1(i01).Rotation > 180 Then
                            re1(i01).Rotation = 360 - re1(i01).Rotation
                        Else
                            re1(i01).Rotation = -re1(i01).Rotation
                        End If
                        ' The position is taken relative to the calibration origin and then
                        ' multiplied by Ratio. The score is divided by 10, so a shape score of 850
                        ' becomes 85.
                        XYScore(0) = re1(i01).Position.X - Camera.InteriorValue.Org_x
                        XYScore(1) = re1(i01).Position.Y - Camera.InteriorValue.Org_y
                        XYScore(2) = re1(i01).Rotation
                        XYScore(3) = re1(i01).Scale
                        Camera.CCD_Result.Add(New XY_Score(NI_Type.Model, Num,
                                                           XYScore(0) * Camera.InteriorValue.Ratio,
                                                           XYScore(1) * Camera.InteriorValue.Ratio,
                                                           re1(i01).Score / 10,
                                                           XYScore(2), XYScore(3), ""))
                    Next i01
                    err = NICamera_ERR.OK
                Else
                    Camera.CCD_Result.Clear()
                    err = NICamera_ERR.NG
                End If
            Catch ex As Exception
                ' The full exception text is shown only to users at technician level or above.
                If PLC.User >= UserType.技术员 Then
                    MsgBox(ex.ToString)
                End If
                Camera.CCD_Result.Clear()
                err = NICamera_ERR.ERR
            Finally
                ' The shape model is cleared only for algorithm 0, because only that branch reads
                ' one into ModelID.
                If Algorithm = CType(0, MatchingAlgorithm) Then
                    HOperatorSet.ClearShapeModel(ModelID)
                End If
                ' Both images and the ROI are disposed on every exit path, including after an
                ' exception.
                Model.Dispose()
                SearchRect.Dispose()
            End Try
            Return err
        End Function
        ''' <summary>
        ''' Image is replaced in place by its crop to vaRect, so the caller's grabbed image is
        ''' cropped. Matches come back in full-image coordinates, with degrees, a score times 1000,
        ''' the scale, and four corner points. On an exception, the matches collected so far are
        ''' returned, which may be none. The angle parameters are Integer, so fractional degrees are
        ''' rounded when passed in.
        ''' </summary>
        Public Function FindShapeModel(ByRef Image As VisionImage, ByRef ModelImage As VisionImage, ByRef m_outmodel As HTuple,
                                       Model_X As Integer, Model_Y As Integer,
                                       m_numlevels As Integer, m_AngleStart As Integer, m_AngleRange As Integer,
                                       minScale As Double, maxScale As Double,
                                       m_minscre As Double, m_nummatch As Integer,
                                       vaRect As RectangleContour) As Collections.ObjectModel.Collection(Of PatternMatchReport)
            Dim row As New HTuple(), col As New HTuple(), angle As New HTuple(), score As New HTuple(), scalee As New HTuple()
            Dim model_row As New HTuple(), model_col As New HTuple(), model_angle As New HTuple(), model_score As New HTuple(), model_size As New HTuple()
            Dim datas As New Collections.ObjectModel.Collection(Of PatternMatchReport)
            Dim hImage As New HObject
            Try
                Algorithms.Extract(Image, Image, vaRect)
                hImage = NiImage2HObject(Image)
                ' HALCON's arguments are the start angle and extent in radians, the scale bounds,
                ' the minimum score, the number of matches, a maximum overlap of 0.5,
                ' least-squares subpixel refinement, the pyramid levels and a greediness of 0.9.
                HOperatorSet.FindScaledShapeModel(hImage, m_outmodel,
                                     (CType(m_AngleStart, HTuple)).TupleRad(), (CType(m_AngleRange, HTuple)).TupleRad(),
                                     CType(minScale, HTuple), CType(maxScale, HTuple),
                                     CType(m_minscre, HTuple), CType(m_nummatch, HTuple),
                                     CType(0.5, HTuple), CType("least_squares", HTuple), m_numlevels, CType(0.9, HTuple), row, col, angle, scalee, score)
                If row.TupleLength() > 0 Then
                    For i01 As Integer = 0 To row.TupleLength() - 1 Step 1
                        Dim data As New PatternMatchReport
                        ' HALCON's column is X and its row is Y. Adding the crop's Left and Top
                        ' moves each match back into the coordinates of the uncropped image.
                        data.Position.X = col(i01).D() + vaRect.Left
                        data.Position.Y = row(i01).D() + vaRect.Top
                        ' The angle in radians is converted to degrees, and the score from 0..1 is
                        ' scaled to 0..1000, which Run later divides by 10.
                        data.Rotation = angle(i01).D() * (180 / Math.PI)
                        data.Score = score(i01).D() * 1000
                        data.Scale = scalee(i01).D
                        ' Each corner offset is half the template size from its centre, shifted by
                        ' the model offset. The corners run top-left, top-right, bottom-right,
                        ' bottom-left. For a 100x80 template with zero offset, they are (-50,-40),
                        ' (50,-40), (50,40) and (-50,40).
                        For Corner = 0 To 3
                            Dim vachildProcess01 As New XYPosition
                            Dim vachildProcess02 As New XYPosition
                            Dim vachildProcess03 As New XYPosition
                            Select Case Corner
                                Case 0  ' point 1
                                    vachildProcess01.X = (0 - ModelImage.Width) / 2 - Model_X
                                    vachildProcess01.Y = (0 - ModelImage.Height) / 2 - Model_Y
                                Case 1  ' point 2
                                    vachildProcess01.X = (ModelImage.Width) / 2 - Model_X
                                    vachildProcess01.Y = (0 - ModelImage.Height) / 2 - Model_Y
                                Case 2  ' point 3
                                    vachildProcess01.X = (ModelImage.Width) / 2 - Model_X
                                    vachildProcess01.Y = (ModelImage.Height) / 2 - Model_Y
                                Case 3  ' point 4
                                    vachildProcess01.X = (0 - ModelImage.Width) / 2 - Model_X
                                    vachildProcess01.Y = (ModelImage.Height) / 2 - Model_Y
                            End Select
                            ' The offset and the negated match angle in radians go to
                            ' OperationPos. Its third output is added to the match position to
                            ' give the corner.
                            OperationPos(vachildProcess01, vachildProcess02, -angle(i01).D(), vachildProcess03)
                            data.Corners.Add(New PointContour(data.Position.X + vachildProcess03.X, data.Position.Y + vachildProcess03.Y))
                        Next
                        datas.Add(data)
                    Next i01
                End If
                Return datas
            Catch ex As Exception
                Return datas
            Finally
                ' The HALCON image is disposed whether the search succeeds or fails.
                If Not IsNothing(hImage) Then
                    hImage.Dispose()
                End If
            End Try
        End Function
        ''' <summary>
        ''' Builds an 8-bit, single-channel HALCON image from the U8 pixel array of an NI image. A
        ''' clone is returned because both intermediate objects are disposed in Finally. On failure,
        ''' a clone of the still-empty object is returned instead of an exception.
        ''' </summary>
        Public Shared Function NiImage2HObject(Image As VisionImage) As HObject
            Dim xxx1 As New HObject
            Dim _HImage As New HObject
            ' The pixel array is pinned until Finally, so it stays in place while GenImage1 reads it.
            Dim Pinned As GCHandle
            Try
                ' Only the U8 pixel array is read, so the source image is expected to be 8-bit
                ' grayscale.
                Pinned = GCHandle.Alloc(Image.ImageToArray.U8, GCHandleType.Pinned)
                Dim val2 As IntPtr = Pinned.AddrOfPinnedObject
                HOperatorSet.GenImage1(xxx1, "byte", CType(Image.Width, HTuple), CType(Image.Height, HTuple), val2)
                _HImage = New HImage(xxx1)
                Return _HImage.Clone
            Catch ex As Exception
                Return _HImage.Clone
            Finally
                If Pinned.IsAllocated Then Pinned.Free()
                If Not IsNothing(xxx1) Then
                    xxx1.Dispose()
                End If
                If Not IsNothing(_HImage) Then
                    _HImage.Dispose()
                End If
            End Try
        End Function
        ''' <summary>
        ''' Any HALCON error is turned into a False result instead of an exception.
        ''' </summary>
        Public Shared Function WriteModel(modelID As HTuple, Path As String) As Boolean
            Try
                HOperatorSet.WriteShapeModel(modelID, Path)
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function
        ''' <summary>
        ''' On success, modelID receives a model handle that the caller must free with
        ''' ClearShapeModel, as Run does. On failure, False is returned and no exception escapes.
        ''' </summary>
        Public Shared Function ReadModel(Path As String, ByRef modelID As HTuple) As Boolean
            Try
                HOperatorSet.ReadShapeModel(CType(Path, HTuple), modelID)
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function
    End Structure
    Partial Structure NI_Geometric
        ''' <summary>
        ''' The declaration order differs from the text layout; GetString and SetObj alone fix the
        ''' order of fields in the text.
        ''' </summary>
        Public X_Offset As Integer
        Public Y_Offset As Integer
        Public MinScore As Integer
        Public SearchNum As Integer
        Public RotationAngleRange As Integer
        Public ScaleRange As Integer
        Public Threshold As Integer
        Public MinLength As Integer
        Public Size As Integer
        Public Contrast As Geometric_Contrast
        Public Strategy As Geometric_Strategy
        Public SubPixelAccuracy As Boolean
        Public Search_Top As Integer
        Public Search_Left As Integer
        Public Search_Width As Integer
        Public Search_High As Integer
        Public Exposure As Double
        Public Gamma As Double
        Public Gain As Integer
        Public ErEN As Boolean
        Public MorphologyEN As Boolean
        Public DefaultEN As Boolean
        Public Function GetString() As String
            ' Each field is written as its "Label:" followed by its value, after the tool's name
            ' and separated by tabs, in the order that SetObj reads them by position.
            ' Booleans are written as 0 or 1, because CInt(True) is -1.
            Return "几何匹配" & vbTab & "X_Offset:" & X_Offset &
                vbTab & "Y_Offset:" & Y_Offset &
                vbTab & "MinScore:" & MinScore &
                vbTab & "RotationAngleRange:" & RotationAngleRange &
                vbTab & "ScaleRange:" & ScaleRange &
                vbTab & "SearchNum:" & SearchNum &
                vbTab & "Threshold:" & Threshold &
                vbTab & "Size:" & Size &
                vbTab & "MinLength:" & MinLength &
                vbTab & "Contrast:" & Contrast &
                vbTab & "Strategy:" & Strategy &
                vbTab & "SubPixelAccuracy:" & Math.Abs(CInt(SubPixelAccuracy)) &
                vbTab & "Search_Top:" & Search_Top &
                vbTab & "Search_Left:" & Search_Left &
                vbTab & "Search_Width:" & Search_Width &
                vbTab & "Search_High:" & Search_High &
                vbTab & "Exposure:" & Exposure &
                vbTab & "Gamma:" & Gamma &
                vbTab & "Gain:" & Gain &
                vbTab & "ErEN:" & Math.Abs(CInt(ErEN)) &
                vbTab & "MorphologyEN:" & Math.Abs(CInt(MorphologyEN)) &
                vbTab & "DefaultEN:" & Math.Abs(CInt(DefaultEN))
        End Function
        ''' <returns>返回是否成功</returns>
        Public Function SetObj(Str As String) As Boolean
            ' The text is split on tabs, so a doubled tab adds an empty token and changes the
            ' count.
            Dim Datas() As String = Split(Str, vbTab)
            If Datas.Count > 0 Then
                Select Case Datas(0)
                    Case "几何匹配"
                        ' A valid line has 23 tokens: the tool name plus 22 fields. Any other
                        ' count returns False and leaves every field unchanged.
                        If Datas.Count = 23 Then
                            ' Each label is dropped by its character count, not by matching the
                            ' text; for example, "X_Offset:" is 9 characters. A label of a
                            ' different length would shift every parsed value. CDbl into an
                            ' Integer field rounds to the nearest integer.
                            X_Offset = CDbl(Datas(1).Remove(0, 9))
                            Y_Offset = CDbl(Datas(2).Remove(0, 9))
                            MinScore = CDbl(Datas(3).Remove(0, 9))
                            RotationAngleRange = CDbl(Datas(4).Remove(0, 19))
                            ScaleRange = CDbl(Datas(5).Remove(0, 11))
                            SearchNum = CDbl(Datas(6).Remove(0, 10))
                            Threshold = CDbl(Datas(7).Remove(0, 10))
                            Size = CDbl(Datas(8).Remove(0, 5))
                            MinLength = CDbl(Datas(9).Remove(0, 10))
                            Contrast = CDbl(Datas(10).Remove(0, 9))
                            Strategy = CDbl(Datas(11).Remove(0, 9))
                            ' A nonzero number becomes True and 0 becomes False, which matches the
                            ' 0 or 1 that GetString writes.
                            SubPixelAccuracy = CDbl(Datas(12).Remove(0, 17))
                            Search_Top = CInt(Datas(13).Remove(0, 11))
                            Search_Left = CInt(Datas(14).Remove(0, 12))
                            Search_Width = CInt(Datas(15).Remove(0, 13))
                            Search_High = CInt(Datas(16).Remove(0, 12))
                            Exposure = CDbl(Datas(17).Remove(0, 9))
                            Gamma = CDbl(Datas(18).Remove(0, 6))
                            Gain = CInt(Datas(19).Remove(0, 5))
                            ' CInt of "1" assigned to a Boolean gives True, and "0" gives False.
                            ErEN = CInt(Datas(20).Remove(0, 5))
                            MorphologyEN = CInt(Datas(21).Remove(0, 13))
                            DefaultEN = CInt(Datas(22).Remove(0, 10))
                            Return True
                        End If
                End Select
            End If
            ' False covers an empty string, an unknown tool name or a wrong token count. A
            ' non-numeric value instead raises an exception out of SetObj, after the earlier
            ' fields have already been assigned.
            Return False
        End Function
    End Structure

End Class
