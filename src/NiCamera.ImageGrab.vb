' Produces the control's current frame and hands it to callers. GetImage takes a frame from an
' Imaqdx session, or in simulation from a list of test image files, into ImageBuffer. It runs the
' frame through a fixed chain of optional corrections and copies the result into ImageViewer1's
' image, which it returns. GrabWith wraps GetImage: it temporarily swaps the ErEN and MorphologyEN
' fields that GetImage reads, and copies each result into a caller's image. GetImage holds
' ImageLock for its whole run and reports through the ImageComplete field whether a processed
' frame arrived, which GrabWith polls to decide whether to try again.
Imports System
Imports NationalInstruments.Vision
Imports NationalInstruments.Vision.Acquisition
Imports NationalInstruments.Vision.Acquisition.Imaqdx
Imports PLCAP.Vision_Assistant
Imports System.Collections.ObjectModel
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Threading
Imports Kintai
Imports NationalInstruments.Vision.Analysis

Partial Public Class NiCamera
    Inherits UserControl

    ''' <summary>
    ''' Grabs into Target with a tool's own erosion and morphology switches. Up to five grabs are
    ''' tried, stopping at the first complete image; otherwise the fifth copy is kept. The camera's
    ''' own switches are put back afterwards, also when a grab throws.
    ''' </summary>
    Friend Sub GrabWith(ByVal ErEN As Boolean, ByVal MorphologyEN As Boolean, ByVal Target As VisionImage)
        ' The old values are saved because GetImage reads these fields, not parameters. The
        ' parameters share the fields' names, so Me. is what reaches the fields here.
        Dim OldErEN As Boolean = Me.ErEN
        Dim OldMorphologyEN As Boolean = Me.MorphologyEN
        Me.ErEN = ErEN
        Me.MorphologyEN = MorphologyEN
        ' Try/Finally restores the saved switches even when GetImage or the copy throws, so later
        ' plain GetImage calls see the camera's own settings again.
        Try
            For i = 0 To 4
                ' GetImage always returns ImageViewer1.Image, which the next call overwrites, so
                ' each result is copied into Target straight away. If no pass sets ImageComplete,
                ' Target ends up holding the fifth pass's copy.
                Algorithms.Copy(GetImage(), Target)
                ' ImageComplete comes from GetImage. It is True after a full processing run, or at
                ' once when ImageUpdate is False, so in that case the loop runs only one pass.
                If ImageComplete Then Exit For
            Next
        Finally
            Me.ErEN = OldErEN
            Me.MorphologyEN = OldMorphologyEN
        End Try
    End Sub

    ''' <summary>
    ''' ImageAt is read only on the line-trigger path, where a value of 0 or more picks a buffer by
    ''' index through GetImageAt. The default of -1 falls through to GetLastImage instead.
    ''' </summary>
    Public Function GetImage(Optional ByVal ImageAt As Integer = -1) As VisionImage
        ' i counts failed software-trigger attempts and starts at 0 on every call.
        Dim i As Integer
        Dim pValue As UInt32
        ' ImageLock is held for the entire call, so concurrent callers are served one after
        ' another and never interleave writes to ImageBuffer or the viewer image.
        SyncLock ImageLock
            Try
                ' Cleared first, so every early return and the Catch path leave it False unless a
                ' path sets it to True on purpose.
                ImageComplete = False
                Select Case CameraType
                    Case 0 To 4
                        If ImageUpdate Then
                            ' If the session's AcquisitionInProgress attribute reads False,
                            ' acquisition is started. The loop below then keeps calling
                            ' StartAcquisition every 10 ms until the attribute reads True, with no
                            ' limit on attempts.
                            If Not CBool(session.Attributes.Item(session.Attributes.IndexOf((CameraAttributes.AcquisitionInProgress))).GetValue()) Then StartAcquisition()
                            While Not CBool(session.Attributes.Item(session.Attributes.IndexOf((CameraAttributes.AcquisitionInProgress))).GetValue())
                                Thread.Sleep(10)
                                StartAcquisition()
                            End While
                            ' Select Case True runs only the first case whose condition holds, so
                            ' the order matters: untriggered first, then software trigger, then
                            ' line trigger with an index, then line trigger without one. If
                            ' TriggerMode is True and TriggerSource matches neither source, no
                            ' frame is read and the steps below work on ImageBuffer as it already
                            ' stands.
                            Select Case True
                                Case Not TriggerMode
                                    ' In free-running mode one blocking Grab fills ImageBuffer and
                                    ' pValue receives the buffer number. Acquisition is stopped
                                    ' afterwards, so the next call restarts it through the loop
                                    ' above.
                                    session.Grab(ImageBuffer, True, pValue)
                                    ActualBufferNumber = pValue
                                    BufferCount = 0
                                    StopAcquisition()
                                Case TriggerMode And TriggerSource = TriggerSourceType.Software
' Software trigger gets at most three attempts, 1 ms apart. A failed trigger and a failed
' GetNextImage each count as one attempt. After the third failure the viewer's image is returned
' as it is, with ImageComplete left False.
nextSW:
                                    If (ExecuteTrigger()) Then
                                        Try
                                            session.Acquisition.GetNextImage(ImageBuffer, pValue)
                                            ActualBufferNumber = pValue
                                            BufferCount = 0
                                            ' Exit Select leaves the trigger selection holding a
                                            ' fresh frame, skipping the retry code and going on to
                                            ' the processing steps.
                                            Exit Select
                                        Catch ex As Exception
                                            i += 1
                                        End Try
                                    Else
                                        i += 1
                                    End If
                                    ' For example: the trigger fails (i=1), then GetNextImage
                                    ' throws (i=2), then the trigger fails again (i=3), so control
                                    ' falls through to the return below.
                                    If i < 3 Then
                                        Thread.Sleep(1)
                                        GoTo nextSW
                                    End If
                                    Return ImageViewer1.Image
                                Case ImageAt >= 0 And TriggerMode And TriggerSource = TriggerSourceType.Line
                                    ' BufferCount records the requested index on this path; every
                                    ' other acquisition path sets it to 0.
                                    session.Acquisition.GetImageAt(ImageBuffer, ImageAt, pValue)
                                    ActualBufferNumber = pValue
                                    BufferCount = ImageAt
                                Case TriggerMode And TriggerSource = TriggerSourceType.Line
                                    session.Acquisition.GetLastImage(ImageBuffer, pValue)
                                    BufferCount = 0
                                    ActualBufferNumber = pValue
                            End Select
                            ' Only ReverseMode values 0 through 4 call Symmetry; -1, or 5 and
                            ' above, leave the frame unflipped. The flip happens before
                            ' SplicerImage receives the buffer.
                            If ReverseMode > -1 And ReverseMode < 5 Then
                                Image_Processing.Symmetry(ImageBuffer, ReverseMode)
                            End If
                            If SplicerCamera.Count > 0 Then
                                SplicerImage(ImageBuffer)
                            End If
                        Else
                            ' Without ImageUpdate nothing is acquired or processed. The viewer's
                            ' current image is returned unchanged and counted as complete.
                            ImageComplete = True
                            Return ImageViewer1.Image
                        End If
                        ErrMsg = ""
                        If ErEN Then
                            ' Below 10, Er.Value is passed to AutoThreshold with the entropy
                            ' method, and the maximum of the first returned range becomes the
                            ' lower bound. At 10 or more, Er.Value is the bound itself; for
                            ' example, 120 gives the range 120 to 255.
                            If Er.Value < 10 Then
                                Dim imgMask As New VisionImage
                                Dim mThresholdData As Collection(Of ThresholdData)
                                ' AutoThreshold writes into the temporary imgMask and leaves
                                ' ImageBuffer as it is. Only the returned ranges are used, and the
                                ' mask is disposed right after.
                                mThresholdData = Analysis.Algorithms.AutoThreshold(ImageBuffer, imgMask, Er.Value, ThresholdMethod.Entropy)
                                ' Works in place on ImageBuffer, with True and Intensify.Value as
                                ' the replace arguments for the range from the chosen bound to
                                ' 255.
                                Analysis.Algorithms.Threshold(ImageBuffer, ImageBuffer,
                                                              New Range(mThresholdData(0).Range.Maximum, 255),
                                                              True,
                                                              Intensify.Value)
                                imgMask.Dispose()
                            Else
                                Analysis.Algorithms.Threshold(ImageBuffer, ImageBuffer,
                                                              New Range(Er.Value, 255),
                                                              True,
                                                              Intensify.Value)
                            End If
                        End If
                        ' Uses the interior morphology mode and size, with Iterance passed as the
                        ' last argument, and runs only when MorphologyEN is set (GrabWith may have
                        ' swapped it).
                        If MorphologyEN Then
                            Image_Processing.GrayMorphology(ImageBuffer, InteriorValue.MorphologyMode, InteriorValue.MorphologySize, Iterance)
                        End If
                        ' The values 128, 45 and 1 are treated as the no-change setting. If any
                        ' one of them differs, the transform runs with all three; for example,
                        ' Brightness 128, Contrast 50 and Gamma 1 still runs it.
                        If BCG.Brightness <> 128 Or BCG.Contrast <> 45 Or BCG.Gamma <> 1 Then
                            Image_Processing.BcgTransform(ImageBuffer, BCG.Brightness, BCG.Contrast, BCG.Gamma)
                        End If
                        ' Rotates by the negated RotateValue. The third argument is 1 for angles
                        ' from -45 to 45 and 0 outside that span; for example, 30 gives -30 with
                        ' 1, and 90 gives -90 with 0.
                        If RotateValue <> 0 Then
                            If RotateValue >= -45 AndAlso RotateValue <= 45 Then
                                Image_Processing.Rotate(ImageBuffer, -RotateValue, 1, InterpolationMethod.Bilinear)
                            Else
                                Image_Processing.Rotate(ImageBuffer, -RotateValue, 0, InterpolationMethod.Bilinear)
                            End If
                        End If
                        ' DrawRedStr draws on ImageBuffer before the operator step, so the
                        ' selected operator also acts on whatever it drew.
                        DrawRedStr(ImageBuffer)
                        ' Applies at most one point operator, chosen by OperatorsSelect. Each case
                        ' combines every pixel with a constant built from OperatorsValue for the
                        ' buffer's current type and writes the result back in place. Any other
                        ' selection skips this step.
                        Select Case InteriorValue.OperatorsSelect
                            Case OperatorsType.A1
                                Dim opValue As PixelValue = Utilities.Functions.IVA_SetPixelValue(ImageBuffer.Type, InteriorValue.OperatorsValue, 0, 0, 0)
                                Analysis.Algorithms.Add(ImageBuffer, opValue, ImageBuffer)
                                opValue = New PixelValue
                            Case OperatorsType.A2
                                Dim opValue As PixelValue = Utilities.Functions.IVA_SetPixelValue(ImageBuffer.Type, InteriorValue.OperatorsValue, 0, 0, 0)
                                Analysis.Algorithms.Subtract(ImageBuffer, opValue, ImageBuffer)
                                opValue = New PixelValue
                            Case OperatorsType.A3
                                Dim opValue As PixelValue = Utilities.Functions.IVA_SetPixelValue(ImageBuffer.Type, InteriorValue.OperatorsValue, 0, 0, 0)
                                Analysis.Algorithms.Multiply(ImageBuffer, opValue, ImageBuffer)
                                opValue = New PixelValue
                            Case OperatorsType.A4
                                Dim opValue As PixelValue = Utilities.Functions.IVA_SetPixelValue(ImageBuffer.Type, InteriorValue.OperatorsValue, 0, 0, 0)
                                Analysis.Algorithms.Divide(ImageBuffer, opValue, ImageBuffer)
                                opValue = New PixelValue
                            Case OperatorsType.A5
                                Dim opValue As PixelValue = Utilities.Functions.IVA_SetPixelValue(ImageBuffer.Type, InteriorValue.OperatorsValue, 0, 0, 0)
                                Analysis.Algorithms.Modulo(ImageBuffer, opValue, ImageBuffer)
                                opValue = New PixelValue
                            Case OperatorsType.A6
                                Dim opValue As PixelValue = Utilities.Functions.IVA_SetPixelValue(ImageBuffer.Type, InteriorValue.OperatorsValue, 0, 0, 0)
                                Analysis.Algorithms.AbsoluteDifference(ImageBuffer, opValue, ImageBuffer)
                                opValue = New PixelValue
                            Case OperatorsType.LG1
                                Dim opValue As PixelValue = Utilities.Functions.IVA_SetPixelValue(ImageBuffer.Type, InteriorValue.OperatorsValue, 0, 0, 0)
                                Analysis.Algorithms.And(ImageBuffer, opValue, ImageBuffer)
                                opValue = New PixelValue
                            Case OperatorsType.LG2
                                Dim opValue As PixelValue = Utilities.Functions.IVA_SetPixelValue(ImageBuffer.Type, InteriorValue.OperatorsValue, 0, 0, 0)
                                Analysis.Algorithms.Nand(ImageBuffer, opValue, ImageBuffer)
                                opValue = New PixelValue
                            Case OperatorsType.LG3
                                Dim opValue As PixelValue = Utilities.Functions.IVA_SetPixelValue(ImageBuffer.Type, InteriorValue.OperatorsValue, 0, 0, 0)
                                Analysis.Algorithms.Or(ImageBuffer, opValue, ImageBuffer)
                                opValue = New PixelValue
                            Case OperatorsType.LG4
                                Dim opValue As PixelValue = Utilities.Functions.IVA_SetPixelValue(ImageBuffer.Type, InteriorValue.OperatorsValue, 0, 0, 0)
                                Analysis.Algorithms.Nor(ImageBuffer, opValue, ImageBuffer)
                                opValue = New PixelValue
                            Case OperatorsType.LG5
                                Dim opValue As PixelValue = Utilities.Functions.IVA_SetPixelValue(ImageBuffer.Type, InteriorValue.OperatorsValue, 0, 0, 0)
                                Analysis.Algorithms.Xor(ImageBuffer, opValue, ImageBuffer)
                            Case OperatorsType.LG6
                                Dim opValue As PixelValue = Utilities.Functions.IVA_SetPixelValue(ImageBuffer.Type, InteriorValue.OperatorsValue, 0, 0, 0)
                                Analysis.Algorithms.Xnor(ImageBuffer, opValue, ImageBuffer)
                                opValue = New PixelValue
                            Case OperatorsType.LG7
                                Dim opValue As PixelValue = Utilities.Functions.IVA_SetPixelValue(ImageBuffer.Type, InteriorValue.OperatorsValue, 0, 0, 0)
                                Analysis.Algorithms.LogicalDifference(ImageBuffer, opValue, ImageBuffer)
                                opValue = New PixelValue
                            Case OperatorsType.M1
                                Dim opValue As PixelValue = Utilities.Functions.IVA_SetPixelValue(ImageBuffer.Type, InteriorValue.OperatorsValue, 0, 0, 0)
                                Analysis.Algorithms.Average(ImageBuffer, opValue, ImageBuffer)
                                opValue = New PixelValue
                            Case OperatorsType.M2
                                Dim opValue As PixelValue = Utilities.Functions.IVA_SetPixelValue(ImageBuffer.Type, InteriorValue.OperatorsValue, 0, 0, 0)
                                Analysis.Algorithms.Min(ImageBuffer, opValue, ImageBuffer)
                                opValue = New PixelValue
                            Case OperatorsType.M3
                                Dim opValue As PixelValue = Utilities.Functions.IVA_SetPixelValue(ImageBuffer.Type, InteriorValue.OperatorsValue, 0, 0, 0)
                                Analysis.Algorithms.Max(ImageBuffer, opValue, ImageBuffer)
                                opValue = New PixelValue
                            Case OperatorsType.C1
                                Dim opValue As PixelValue = Utilities.Functions.IVA_SetPixelValue(ImageBuffer.Type, InteriorValue.OperatorsValue, 0, 0, 0)
                                ' The C cases use Compare with a Clear function against the same
                                ' constant, so the pixels that meet the named relation are
                                ' cleared.
                                Analysis.Algorithms.Compare(ImageBuffer, opValue, ImageBuffer, ComparisonFunction.ClearLess)
                                opValue = New PixelValue
                            Case OperatorsType.C2
                                Dim opValue As PixelValue = Utilities.Functions.IVA_SetPixelValue(ImageBuffer.Type, InteriorValue.OperatorsValue, 0, 0, 0)
                                Analysis.Algorithms.Compare(ImageBuffer, opValue, ImageBuffer, ComparisonFunction.ClearLessOrEqual)
                                opValue = New PixelValue
                            Case OperatorsType.C3
                                Dim opValue As PixelValue = Utilities.Functions.IVA_SetPixelValue(ImageBuffer.Type, InteriorValue.OperatorsValue, 0, 0, 0)
                                Analysis.Algorithms.Compare(ImageBuffer, opValue, ImageBuffer, ComparisonFunction.ClearEqual)
                                opValue = New PixelValue
                            Case OperatorsType.C4
                                Dim opValue As PixelValue = Utilities.Functions.IVA_SetPixelValue(ImageBuffer.Type, InteriorValue.OperatorsValue, 0, 0, 0)
                                Analysis.Algorithms.Compare(ImageBuffer, opValue, ImageBuffer, ComparisonFunction.ClearGreaterOrEqual)
                                opValue = New PixelValue
                            Case OperatorsType.C5
                                Dim opValue As PixelValue = Utilities.Functions.IVA_SetPixelValue(ImageBuffer.Type, InteriorValue.OperatorsValue, 0, 0, 0)
                                Analysis.Algorithms.Compare(ImageBuffer, opValue, ImageBuffer, ComparisonFunction.ClearGreater)
                                opValue = New PixelValue
                        End Select
                        ' The viewer always receives an 8-bit image: any other buffer type is
                        ' converted to U8 before the copy.
                        If ImageBuffer.Type <> ImageType.U8 Then ImageBuffer.Type = ImageType.U8
                        ' This copy is how the result reaches both the display and the caller,
                        ' since this same viewer image is what the function returns.
                        Analysis.Algorithms.Copy(ImageBuffer, ImageViewer1.Image)
                        ImageComplete = True
                        Return ImageViewer1.Image
                    Case NiCamera.Type.Simulation
                        ' With CameraERR set, the simulation shows a black CCD_Width by CCD_Height
                        ' frame instead of a test file, with DrawRedStr drawn on it. ImageComplete
                        ' stays False on this path.
                        If CameraERR Then '测试图像
                            ImageBuffer.SetSize(CCD_Width, CCD_Height)
                            Dim iArray As PixelValue2D = ImageBuffer.ImageToArray
                            ' Each pixel is zeroed through a 2-D U8 array, indexed by row Y and
                            ' column X, and the array is then written back to the image.
                            For Y As Integer = 0 To iArray.U8.GetLength(0) - 1
                                For X As Integer = 0 To iArray.U8.GetLength(1) - 1
                                    iArray.U8(Y, X) = 0
                                Next
                            Next
                            ImageBuffer.ArrayToImage(iArray)
                            iArray = Nothing
                            DrawRedStr(ImageBuffer)
                            Analysis.Algorithms.Copy(ImageBuffer, ImageViewer1.Image)
                            Return ImageViewer1.Image
                        End If

                        If ImageUpdate Then
                            ' Each update moves to the next test file and wraps at the end. With
                            ' three files and TestImageID at 2, the index becomes 3 and is reset
                            ' to 0.
                            TestImageID += 1
                            If TestImageID >= TestImage.Count Then TestImageID = 0
                            ImageBuffer.ReadFile(TestImage(TestImageID))
                        Else
                            ' Without ImageUpdate the current file is read again, so unlike the
                            ' camera path the processing chain below still runs and the result
                            ' counts as complete.
                            ImageBuffer.ReadFile(TestImage(TestImageID))
                        End If
                        ' The simulation path has no ReverseMode flip; splicing is applied as on
                        ' the camera path.
                        If SplicerCamera.Count > 0 Then
                            SplicerImage(ImageBuffer)
                        End If
                        ' From here the steps repeat the camera path's chain in the same order:
                        ' threshold, morphology, brightness/contrast/gamma, rotation, DrawRedStr,
                        ' point operator, U8 conversion and the copy to the viewer.
                        ErrMsg = ""
                        If ErEN Then
                            If Er.Value < 10 Then
                                Dim imgMask As New VisionImage
                                Dim mThresholdData As Collection(Of ThresholdData)
                                mThresholdData = Analysis.Algorithms.AutoThreshold(ImageBuffer, imgMask, Er.Value, ThresholdMethod.Entropy)
                                Analysis.Algorithms.Threshold(ImageBuffer, ImageBuffer,
                                                        New Range(mThresholdData(0).Range.Maximum, 255),
                                                        True,
                                                        Intensify.Value)
                                imgMask.Dispose()
                            Else
                                Analysis.Algorithms.Threshold(ImageBuffer, ImageBuffer,
                                                            New Range(Er.Value, 255),
                                                            True,
                                                            Intensify.Value)
                            End If
                        End If
                        If MorphologyEN Then
                            Image_Processing.GrayMorphology(ImageBuffer, InteriorValue.MorphologyMode, InteriorValue.MorphologySize, Iterance)
                        End If
                        If BCG.Brightness <> 128 Or BCG.Contrast <> 45 Or BCG.Gamma <> 1 Then
                            Image_Processing.BcgTransform(ImageBuffer, BCG.Brightness, BCG.Contrast, BCG.Gamma)
                        End If
                        If RotateValue <> 0 Then
                            If RotateValue >= -45 AndAlso RotateValue <= 45 Then
                                Image_Processing.Rotate(ImageBuffer, -RotateValue, 1, InterpolationMethod.Bilinear)
                            Else
                                Image_Processing.Rotate(ImageBuffer, -RotateValue, 0, InterpolationMethod.Bilinear)
                            End If
                        End If
                        DrawRedStr(ImageBuffer)
                        ' This is the same operator table as in the camera path, so a change to
                        ' one must also be made in the other.
                        Select Case InteriorValue.OperatorsSelect
                            Case OperatorsType.A1
                                Dim opValue As PixelValue = Utilities.Functions.IVA_SetPixelValue(ImageBuffer.Type, InteriorValue.OperatorsValue, 0, 0, 0)
                                Analysis.Algorithms.Add(ImageBuffer, opValue, ImageBuffer)
                                opValue = New PixelValue
                            Case OperatorsType.A2
                                Dim opValue As PixelValue = Utilities.Functions.IVA_SetPixelValue(ImageBuffer.Type, InteriorValue.OperatorsValue, 0, 0, 0)
                                Analysis.Algorithms.Subtract(ImageBuffer, opValue, ImageBuffer)
                                opValue = New PixelValue
                            Case OperatorsType.A3
                                Dim opValue As PixelValue = Utilities.Functions.IVA_SetPixelValue(ImageBuffer.Type, InteriorValue.OperatorsValue, 0, 0, 0)
                                Analysis.Algorithms.Multiply(ImageBuffer, opValue, ImageBuffer)
                                opValue = New PixelValue
                            Case OperatorsType.A4
                                Dim opValue As PixelValue = Utilities.Functions.IVA_SetPixelValue(ImageBuffer.Type, InteriorValue.OperatorsValue, 0, 0, 0)
                                Analysis.Algorithms.Divide(ImageBuffer, opValue, ImageBuffer)
                                opValue = New PixelValue
                            Case OperatorsType.A5
                                Dim opValue As PixelValue = Utilities.Functions.IVA_SetPixelValue(ImageBuffer.Type, InteriorValue.OperatorsValue, 0, 0, 0)
                                Analysis.Algorithms.Modulo(ImageBuffer, opValue, ImageBuffer)
                                opValue = New PixelValue
                            Case OperatorsType.A6
                                Dim opValue As PixelValue = Utilities.Functions.IVA_SetPixelValue(ImageBuffer.Type, InteriorValue.OperatorsValue, 0, 0, 0)
                                Analysis.Algorithms.AbsoluteDifference(ImageBuffer, opValue, ImageBuffer)
                                opValue = New PixelValue
                            Case OperatorsType.LG1
                                Dim opValue As PixelValue = Utilities.Functions.IVA_SetPixelValue(ImageBuffer.Type, InteriorValue.OperatorsValue, 0, 0, 0)
                                Analysis.Algorithms.And(ImageBuffer, opValue, ImageBuffer)
                                opValue = New PixelValue
                            Case OperatorsType.LG2
                                Dim opValue As PixelValue = Utilities.Functions.IVA_SetPixelValue(ImageBuffer.Type, InteriorValue.OperatorsValue, 0, 0, 0)
                                Analysis.Algorithms.Nand(ImageBuffer, opValue, ImageBuffer)
                                opValue = New PixelValue
                            Case OperatorsType.LG3
                                Dim opValue As PixelValue = Utilities.Functions.IVA_SetPixelValue(ImageBuffer.Type, InteriorValue.OperatorsValue, 0, 0, 0)
                                Analysis.Algorithms.Or(ImageBuffer, opValue, ImageBuffer)
                                opValue = New PixelValue
                            Case OperatorsType.LG4
                                Dim opValue As PixelValue = Utilities.Functions.IVA_SetPixelValue(ImageBuffer.Type, InteriorValue.OperatorsValue, 0, 0, 0)
                                Analysis.Algorithms.Nor(ImageBuffer, opValue, ImageBuffer)
                                opValue = New PixelValue
                            Case OperatorsType.LG5
                                Dim opValue As PixelValue = Utilities.Functions.IVA_SetPixelValue(ImageBuffer.Type, InteriorValue.OperatorsValue, 0, 0, 0)
                                Analysis.Algorithms.Xor(ImageBuffer, opValue, ImageBuffer)
                            Case OperatorsType.LG6
                                Dim opValue As PixelValue = Utilities.Functions.IVA_SetPixelValue(ImageBuffer.Type, InteriorValue.OperatorsValue, 0, 0, 0)
                                Analysis.Algorithms.Xnor(ImageBuffer, opValue, ImageBuffer)
                                opValue = New PixelValue
                            Case OperatorsType.LG7
                                Dim opValue As PixelValue = Utilities.Functions.IVA_SetPixelValue(ImageBuffer.Type, InteriorValue.OperatorsValue, 0, 0, 0)
                                Analysis.Algorithms.LogicalDifference(ImageBuffer, opValue, ImageBuffer)
                                opValue = New PixelValue
                            Case OperatorsType.M1
                                Dim opValue As PixelValue = Utilities.Functions.IVA_SetPixelValue(ImageBuffer.Type, InteriorValue.OperatorsValue, 0, 0, 0)
                                Analysis.Algorithms.Average(ImageBuffer, opValue, ImageBuffer)
                                opValue = New PixelValue
                            Case OperatorsType.M2
                                Dim opValue As PixelValue = Utilities.Functions.IVA_SetPixelValue(ImageBuffer.Type, InteriorValue.OperatorsValue, 0, 0, 0)
                                Analysis.Algorithms.Min(ImageBuffer, opValue, ImageBuffer)
                                opValue = New PixelValue
                            Case OperatorsType.M3
                                Dim opValue As PixelValue = Utilities.Functions.IVA_SetPixelValue(ImageBuffer.Type, InteriorValue.OperatorsValue, 0, 0, 0)
                                Analysis.Algorithms.Max(ImageBuffer, opValue, ImageBuffer)
                                opValue = New PixelValue
                            Case OperatorsType.C1
                                Dim opValue As PixelValue = Utilities.Functions.IVA_SetPixelValue(ImageBuffer.Type, InteriorValue.OperatorsValue, 0, 0, 0)
                                Analysis.Algorithms.Compare(ImageBuffer, opValue, ImageBuffer, ComparisonFunction.ClearLess)
                                opValue = New PixelValue
                            Case OperatorsType.C2
                                Dim opValue As PixelValue = Utilities.Functions.IVA_SetPixelValue(ImageBuffer.Type, InteriorValue.OperatorsValue, 0, 0, 0)
                                Analysis.Algorithms.Compare(ImageBuffer, opValue, ImageBuffer, ComparisonFunction.ClearLessOrEqual)
                                opValue = New PixelValue
                            Case OperatorsType.C3
                                Dim opValue As PixelValue = Utilities.Functions.IVA_SetPixelValue(ImageBuffer.Type, InteriorValue.OperatorsValue, 0, 0, 0)
                                Analysis.Algorithms.Compare(ImageBuffer, opValue, ImageBuffer, ComparisonFunction.ClearEqual)
                                opValue = New PixelValue
                            Case OperatorsType.C4
                                Dim opValue As PixelValue = Utilities.Functions.IVA_SetPixelValue(ImageBuffer.Type, InteriorValue.OperatorsValue, 0, 0, 0)
                                Analysis.Algorithms.Compare(ImageBuffer, opValue, ImageBuffer, ComparisonFunction.ClearGreaterOrEqual)
                                opValue = New PixelValue
                            Case OperatorsType.C5
                                Dim opValue As PixelValue = Utilities.Functions.IVA_SetPixelValue(ImageBuffer.Type, InteriorValue.OperatorsValue, 0, 0, 0)
                                Analysis.Algorithms.Compare(ImageBuffer, opValue, ImageBuffer, ComparisonFunction.ClearGreater)
                                opValue = New PixelValue
                        End Select
                        If ImageBuffer.Type <> ImageType.U8 Then ImageBuffer.Type = ImageType.U8
                        Analysis.Algorithms.Copy(ImageBuffer, ImageViewer1.Image)
                        ' The result is marked complete only after the copy into the viewer has
                        ' succeeded; an exception before this point leads to the black frame in
                        ' Catch.
                        ImageComplete = True
                        Return ImageViewer1.Image
                    ' Camera types outside 0 to 4 that are not the simulation type get the same
                    ' black frame as the CameraERR test pattern, with ImageComplete left False.
                    Case Else
                        ImageBuffer.SetSize(CCD_Width, CCD_Height)
                        Dim iArray As PixelValue2D = ImageBuffer.ImageToArray
                        For Y As Integer = 0 To iArray.U8.GetLength(0) - 1
                            For X As Integer = 0 To iArray.U8.GetLength(1) - 1
                                iArray.U8(Y, X) = 0
                            Next
                        Next
                        ImageBuffer.ArrayToImage(iArray)
                        iArray = Nothing
                        DrawRedStr(ImageBuffer)
                        Analysis.Algorithms.Copy(ImageBuffer, ImageViewer1.Image)
                        Return ImageViewer1.Image
                End Select
            Catch ex As Exception
                ' Any exception from acquisition or processing ends here. ImageBuffer is reset to
                ' a black CCD_Width by CCD_Height frame, which then replaces the viewer image.
                ImageBuffer.SetSize(CCD_Width, CCD_Height)
                Dim iArray As PixelValue2D = ImageBuffer.ImageToArray
                For Y As Integer = 0 To iArray.U8.GetLength(0) - 1
                    For X As Integer = 0 To iArray.U8.GetLength(1) - 1
                        iArray.U8(Y, X) = 0
                    Next
                Next
                ImageBuffer.ArrayToImage(iArray)
                ' The message is compared against localized text from LNG.Lookup. Only a match
                ' with entry 10791 passes 1 as DisplayError's second argument; every other message
                ' passes 0.
                Select Case ex.Message
                    Case LNG.Lookup(10768)
                        Me.DisplayError(ex.Message, 0)
                    Case LNG.Lookup(10791)
                        Me.DisplayError(ex.Message, 1)
                    Case Else
                        Me.DisplayError(ex.Message, 0)
                End Select
                ' DrawRedStr marks the black frame before it is copied to the viewer.
                ' ImageComplete stays False, so GrabWith keeps retrying until its five passes are
                ' used up.
                DrawRedStr(ImageBuffer)
                Analysis.Algorithms.Copy(ImageBuffer, ImageViewer1.Image)
                Return ImageViewer1.Image
            End Try
        End SyncLock
    End Function

End Class
