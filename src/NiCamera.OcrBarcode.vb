' Settings structures for three camera inspections: OCR text, 1D barcodes and 2D matrix barcodes.
' Each one saves its fields as a comma-separated line that begins with a tag and continues with
' "key:value" fields, and reads that line back. SetObj splits the line on commas, checks the tag
' and the exact field count, then strips a fixed-length prefix from each field by position. Run
' for OCR and for 1D barcodes grabs a fresh frame, records the search rectangle on the camera,
' reads inside that rectangle, and rebuilds the camera's CCD_Result list before returning OK, NG
' or ERR.
Imports NationalInstruments.Vision
Imports NationalInstruments.Vision.Analysis
Imports HalconDotNet
Partial Public Class NiCamera
    Inherits UserControl
    Partial Public Structure NI_OCRSession


        ''' <summary>
        ''' Parses by position, not by key. Each Remove(0, n) drops a prefix of exactly n
        ''' characters, so "LineNum:3" minus 8 characters leaves "3". The fields must therefore
        ''' arrive in the order GetString writes them. A key that is renamed or changes length
        ''' shifts every value.
        ''' </summary>
        Public Function SetObj(ByVal Str As String) As Boolean

            Dim StrList() As String = Split(Str, ",")

            If StrList.Count > 0 Then

                Select Case StrList(0)

                    Case "ReadTextOptions"

                        ' Only a line with the tag plus exactly 18 fields is accepted. Any other
                        ' count falls through to Return False and leaves every field unchanged. A
                        ' conversion error after this point throws with the earlier fields already
                        ' overwritten.
                        If StrList.Count = 19 Then

                            LineNum = CDbl(StrList(1).Remove(0, 8))

                            AcceptanceLevel = CDbl(StrList(2).Remove(0, 16))
                            ' Goes through CDbl first, so text such as "2.0" also converts to the
                            ' integer 2.
                            Mode = CInt(CDbl(StrList(3).Remove(0, 5)))
                            DarkCharacters = CDbl(StrList(4).Remove(0, 15))


                            ErosionCount = CDbl(StrList(5).Remove(0, 13))
                            MinimumCharSpacing = CDbl(StrList(6).Remove(0, 19))
                            Horizontal = CDbl(StrList(7).Remove(0, 11))
                            Vertical = CDbl(StrList(8).Remove(0, 9))
                            ' The search rectangle and camera settings are assigned straight from
                            ' the text and rely on implicit conversion to the field types.
                            Search_Top = StrList(9).Remove(0, 11)
                            Search_Left = StrList(10).Remove(0, 12)
                            Search_Width = StrList(11).Remove(0, 13)
                            Search_High = StrList(12).Remove(0, 12)

                            Exposure = StrList(13).Remove(0, 9)
                            Gamma = StrList(14).Remove(0, 6)
                            Gain = StrList(15).Remove(0, 5)
                            ErEN = CInt(StrList(16).Remove(0, 5))
                            MorphologyEN = CInt(StrList(17).Remove(0, 13))
                            DefaultEN = CInt(StrList(18).Remove(0, 10))
                            Return True

                        End If

                    Case Else
                        Return False
                End Select

            End If


            Return False
        End Function
        ''' <summary>
        ''' Writes the same tag, key order and prefixes that SetObj strips, so SetObj(GetString())
        ''' restores the fields. The three flags are written through Math.Abs(CInt(...)), which
        ''' turns a Boolean True (-1 in VB) into 1.
        ''' </summary>
        Public Function GetString() As String
            Return "ReadTextOptions," & "LineNum:" & LineNum & "," &
            "AcceptanceLevel:" & AcceptanceLevel & "," & "Mode:" & Mode & "," & "DarkCharacters:" & DarkCharacters & "," &
            "ErosionCount:" & ErosionCount & "," & "MinimumCharSpacing:" & MinimumCharSpacing & "," &
            "Horizontal:" & Horizontal & "," & "Vertical:" & Vertical & "," & "Search_Top:" & Search_Top & "," &
            "Search_Left:" & Search_Left & "," & "Search_Width:" & Search_Width & "," & "Search_High:" & Search_High & "," &
            "Exposure:" & Exposure & "," & "Gamma:" & Gamma & "," & "Gain:" & Gain & "," & "ErEN:" & Math.Abs(CInt(ErEN)) & "," &
            "MorphologyEN:" & Math.Abs(CInt(MorphologyEN)) & "," & "DefaultEN:" & Math.Abs(CInt(DefaultEN))
        End Function
        ''' <summary>
        ''' Reads text in the configured rectangle of a newly grabbed frame and turns each
        ''' recognized character into one XY_Score on Camera.CCD_Result. The return value is OK when
        ''' at least one character was read, NG when none were, and ERR when anything throws.
        ''' </summary>
        Friend Function Run(ByVal Num As Integer, ByRef Camera As NiCamera) As NICamera_ERR

            Dim Result(3) As Double

            Dim i As Integer

            Dim SearchFrameROI As RectangleContour
            Dim Buf As NationalInstruments.Vision.VisionImage = New NationalInstruments.Vision.VisionImage

            Try

                ' A pending template fill for slot Num is cancelled. The flag is cleared and the
                ' stored template image is disposed before the grab.
                If Camera.FillImageTemplate(Num) Then
                    Camera.FillImageTemplate(Num) = False
                    If Camera.ImageTemplate(Num) IsNot Nothing Then
                        Camera.ImageTemplate(Num).Dispose()
                    End If
                End If
                ' Grabs into the local Buf with this setting's erosion and morphology flags. Buf
                ' is disposed in the outer Finally on every path.
                Camera.GrabWith(ErEN, MorphologyEN, Buf)

                SearchFrameROI = New RectangleContour(Search_Left, Search_Top, Search_Width, Search_High)

                ' Appends the rectangle to the camera's SearchFrame collection. Each run adds
                ' another entry, and nothing here removes one.
                Camera.SearchFrame.Add(SearchFrameROI)

                ' The character-set file is chosen by the PLC value at Product1.Addr, giving
                ' AppDataPath\ocr\<value>.ocr.
                Dim OCRfile As String = AppDataPath & "\ocr\" & PLC.DT(Product1.Addr).S & ".ocr"


                Dim Session As OcrSession = New Analysis.OcrSession(OCRfile, CType(0, OcrReadMode))
                Dim TextRoi As Roi = New Roi
                Dim OCRReadTextReport2 As ReadTextReport2 = Nothing
                ' The inner Finally disposes the ROI and the session even when ReadText2 throws.
                ' The exception then reaches the outer Catch.
                Try

                    TextRoi.Add(SearchFrameROI)

                    ' The stored level is scaled by 10 here, and character scores are divided by
                    ' 10 further down, so both stay in one scale. A stored 70 becomes 700, and a
                    ' score of 850 is reported as 85.
                    Session.ReadTextOptions.AcceptanceLevel = AcceptanceLevel * 10
                    Session.ProcessingOptions.Mode = Mode
                    ' A value other than 0 or 1 leaves the session's DarkCharacters setting as it
                    ' was.
                    Select Case DarkCharacters
                        Case 0
                            Session.ProcessingOptions.DarkCharacters = False
                        Case 1
                            Session.ProcessingOptions.DarkCharacters = True
                    End Select

                    Session.ProcessingOptions.ErosionCount = ErosionCount
                    Session.SpacingOptions.MinimumCharSpacing = MinimumCharSpacing

                    OCRReadTextReport2 = Session.ReadText2(Buf, LineNum, TextRoi)

                    Camera.Results = OCRReadTextReport2
                Finally
                    TextRoi.Dispose()
                    Session.Dispose()
                End Try


                ' Reached only after the session is disposed. The report is still used here, after
                ' its session is gone.
                If OCRReadTextReport2.CharacterReports.Count > 0 Then

                    Camera.CCD_Result.Clear()

                    For i = 0 To OCRReadTextReport2.CharacterReports.Count - 1

                        ' Turns pixel coordinates into coordinates relative to the camera origin,
                        ' which are then scaled by Ratio. For example, Left 250 with Org_x 200 and
                        ' Ratio 0.05 gives 2.5.
                        Result(0) = OCRReadTextReport2.CharacterReports.Item(i).CharacterStatistics.BoundingRectangle.Left - Camera.InteriorValue.Org_x
                        Result(1) = OCRReadTextReport2.CharacterReports.Item(i).CharacterStatistics.BoundingRectangle.Top - Camera.InteriorValue.Org_y

                        Camera.CCD_Result.Add(New XY_Score(NI_Type.OCR, Num, Result(0) * Camera.InteriorValue.Ratio, Result(1) * Camera.InteriorValue.Ratio, OCRReadTextReport2.CharacterReports.Item(i).ClassificationScore / 10.0, 0, 1, ""))

                    Next

                    Return NICamera_ERR.OK
                Else
                    ' The list is cleared on NG and ERR too, so results from an earlier run never
                    ' survive a failed one.
                    Camera.CCD_Result.Clear()
                    Return NICamera_ERR.NG
                End If

            Catch ex As Exception
                ' The full exception is shown only when User is 4 or more. Otherwise the failure
                ' surfaces only as ERR.
                If User >= 4 Then MsgBox(ex.ToString)

                Camera.CCD_Result.Clear()

                Return NICamera_ERR.ERR

            Finally
                Buf.Dispose()
            End Try


        End Function

    End Structure

    ''' <summary>
    ''' Settings for a 1D barcode read. It holds the same search rectangle and camera fields as the
    ''' OCR settings, without the text-reading options.
    ''' </summary>
    Public Structure NI_Barcode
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

        Public Function SetObj(ByVal Str As String) As Boolean

            Dim StrList() As String = Split(Str, ",")

            If StrList.Count > 0 Then

                Select Case StrList(0)

                    Case "1D_Barcode_Options"

                        ' Needs the tag plus exactly 10 fields. Any other count returns False
                        ' without touching the fields.
                        If StrList.Count = 11 Then

                            Search_Top = StrList(1).Remove(0, 11)
                            Search_Left = StrList(2).Remove(0, 12)
                            Search_Width = StrList(3).Remove(0, 13)
                            Search_High = StrList(4).Remove(0, 12)

                            Exposure = StrList(5).Remove(0, 9)
                            Gamma = StrList(6).Remove(0, 6)
                            Gain = StrList(7).Remove(0, 5)
                            ' CInt of "1" or "0" gives 1 or 0, which converts to True or False for
                            ' these Boolean fields. GetString writes them back as 1 or 0.
                            ErEN = CInt(StrList(8).Remove(0, 5))
                            MorphologyEN = CInt(StrList(9).Remove(0, 13))
                            DefaultEN = CInt(StrList(10).Remove(0, 10))

                            Return True

                        End If

                    Case Else
                        Return False
                End Select

            End If


            Return False
        End Function
        ''' <summary>
        ''' Writes the tag and fields in SetObj's order. Math.Abs(CInt(True)) writes 1 instead of
        ''' VB's -1.
        ''' </summary>
        Public Function GetString() As String
            Return "1D_Barcode_Options," & "Search_Top:" & Search_Top & "," & "Search_Left:" & Search_Left & "," & "Search_Width:" & Search_Width & "," & "Search_High:" & Search_High & "," &
            "Exposure:" & Exposure & "," & "Gamma:" & Gamma & "," & "Gain:" & Gain & "," & "ErEN:" & Math.Abs(CInt(ErEN)) & "," &
            "MorphologyEN:" & Math.Abs(CInt(MorphologyEN)) & "," & "DefaultEN:" & Math.Abs(CInt(DefaultEN))
        End Function
        ''' <summary>
        ''' Follows the same grab, search-frame and result steps as the OCR Run, but decodes one
        ''' barcode and stores its text in a single XY_Score.
        ''' </summary>
        Friend Function Run(ByVal Num As Integer, ByRef Camera As NiCamera) As NICamera_ERR

            ' This empty report is what remains when ReadBarcode returns early with PLCRun False.
            ' ConfidenceLevel is then checked on it.
            Dim BarcodeReport As NationalInstruments.Vision.Analysis.BarcodeReport = New NationalInstruments.Vision.Analysis.BarcodeReport

            Dim Result(3) As Double

            Dim SearchFrameROI As RectangleContour
            Dim Buf As NationalInstruments.Vision.VisionImage = New NationalInstruments.Vision.VisionImage

            Try
                If Camera.FillImageTemplate(Num) Then
                    Camera.FillImageTemplate(Num) = False
                    If Camera.ImageTemplate(Num) IsNot Nothing Then
                        Camera.ImageTemplate(Num).Dispose()
                    End If
                End If

                Camera.GrabWith(ErEN, MorphologyEN, Buf)

                SearchFrameROI = New RectangleContour(Search_Left, Search_Top, Search_Width, Search_High)

                Camera.SearchFrame.Add(SearchFrameROI)

                Dim type As BarcodeTypes = -1


                ReadBarcode(Buf, SearchFrameROI, type, BarcodeReport)

                Camera.Results = BarcodeReport

                ' Any confidence above zero counts as a read. A zero confidence gives NG and an
                ' empty CCD_Result.
                If BarcodeReport.ConfidenceLevel > 0 Then

                    Camera.CCD_Result.Clear()

                    ' Barcode results carry no position. X and Y are 0, and the decoded text goes
                    ' in the last argument.
                    Camera.CCD_Result.Add(New XY_Score(NI_Type.Barcode, Num, 0, 0, BarcodeReport.ConfidenceLevel, 0, 1, BarcodeReport.Text))

                    Return NICamera_ERR.OK
                Else
                    Camera.CCD_Result.Clear()
                    Return NICamera_ERR.NG


                End If

            Catch ex As Exception
                If User >= 4 Then MsgBox(ex.ToString)

                Camera.CCD_Result.Clear()
                Return NICamera_ERR.ERR

            Finally
                Buf.Dispose()
            End Try


        End Function
        ''' <summary>
        ''' The result is delivered through the ByRef Report. The return value is always 0. When
        ''' PLCRun is False, nothing is read and Report keeps whatever the caller passed in.
        ''' </summary>
        Public Function ReadBarcode(ByRef image As NationalInstruments.Vision.VisionImage, ByRef vaRect As NationalInstruments.Vision.RectangleContour, ByRef Type As NationalInstruments.Vision.Analysis.BarcodeTypes, ByRef Report As NationalInstruments.Vision.Analysis.BarcodeReport) As NationalInstruments.Vision.WindowsForms.PaletteType

            If PLCRun = False Then
                Return 0
            End If
            Dim searchRoi As NationalInstruments.Vision.Roi = New NationalInstruments.Vision.Roi
            Try
                searchRoi.Add(vaRect)

                ' The decode is limited to a temporary ROI holding only vaRect. That ROI is
                ' disposed in the Finally even if the read throws.
                Report = NationalInstruments.Vision.Analysis.Algorithms.ReadBarcode(image, Type, searchRoi, False)

            Finally
                searchRoi.Dispose()
            End Try

            Return 0

        End Function
    End Structure


    '2024-3-30
    Partial Public Structure NI_MatrixBarcode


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

        ' 2023-4-19
        Public Shared CellFill As DataMatrixCellFillMode = -2
        ''' <summary>
        ''' These decoding options, together with CellFill above, are Shared. There is one value per
        ''' process for every NI_MatrixBarcode, and SetObj and GetString neither read nor write
        ''' them.
        ''' </summary>
        Public Shared Ecc As DataMatrixEcc = -2
        Public Shared MirrorMode As DataMatrixMirrorMode = -2
        Public Shared Polarity As DataMatrixPolarity = -2
        Public Shared CellFilterMode As DataMatrixCellFilterMode = -2
        Public Shared CellSampleSize As DataMatrixCellSampleSize = -2
        Public Shared DemodulationMode As DataMatrixDemodulationMode = -2
        Public Shared RotationMode As DataMatrixRotationMode = 0
        Public Shared Rectangle As Boolean = False
        Public Shared ColumnsRows As Integer = 0
        ''' <summary>
        ''' Unlike the Shared options, these five values belong to each instance and are saved in
        ''' the settings line.
        ''' </summary>
        Public Max As Integer
        Public Min As Integer
        Public Threshold As Integer
        Public Integrity As Integer
        Public MaxIterations As Integer


        Public Function SetObj(ByVal Str As String) As Boolean

            Dim StrList() As String = Split(Str, ",")

            If StrList.Count > 0 Then

                Select Case StrList(0)

                    Case "2D_Barcode_Options"

                        ' Needs the tag plus exactly 15 fields. Fields 11 to 15 are read in the
                        ' order Max, Min, Integrity, MaxIterations, Threshold, which GetString
                        ' also uses and which differs from the declaration order.
                        If StrList.Count = 16 Then

                            Search_Top = StrList(1).Remove(0, 11)
                            Search_Left = StrList(2).Remove(0, 12)
                            Search_Width = StrList(3).Remove(0, 13)
                            Search_High = StrList(4).Remove(0, 12)
                            Exposure = StrList(5).Remove(0, 9)
                            Gamma = StrList(6).Remove(0, 6)
                            Gain = StrList(7).Remove(0, 5)

                            ErEN = CInt(StrList(8).Remove(0, 5))
                            MorphologyEN = CInt(StrList(9).Remove(0, 13))
                            DefaultEN = CInt(StrList(10).Remove(0, 10))

                            ' 2024-3-30
                            Max = StrList(11).Remove(0, 4)
                            Min = StrList(12).Remove(0, 4)
                            Integrity = StrList(13).Remove(0, 10)
                            MaxIterations = StrList(14).Remove(0, 14)
                            Threshold = StrList(15).Remove(0, 10)

                            Return True

                        End If

                    Case Else
                        Return False
                End Select

            End If


            Return False
        End Function
        ''' <summary>
        ''' Writes the fields in the order the 16-field check in SetObj expects. The flags are
        ''' written as 0 or 1.
        ''' </summary>
        Public Function GetString() As String

            Return "2D_Barcode_Options," & "Search_Top:" & Search_Top & "," & "Search_Left:" & Search_Left &
            "," & "Search_Width:" & Search_Width & "," & "Search_High:" & Search_High & "," &
            "Exposure:" & Exposure & "," & "Gamma:" & Gamma & "," & "Gain:" & Gain & "," & "ErEN:" & Math.Abs(CInt(ErEN)) & "," &
            "MorphologyEN:" & Math.Abs(CInt(MorphologyEN)) & "," & "DefaultEN:" & Math.Abs(CInt(DefaultEN)) & "," &
            "Max:" & Max & "," & "Min:" & Min & "," &
            "Integrity:" & Integrity & "," & "MaxIterations:" & MaxIterations & "," & "Threshold:" & Threshold


        End Function

    End Structure

End Class
