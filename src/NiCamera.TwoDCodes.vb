' Reads Data Matrix, QR and PDF417 codes from a freshly grabbed camera image with the NI Vision
' library and turns each hit into a position, an angle and decoded text for the owning NiCamera.
' Each code structure's Run clears any pending template image, grabs into a local image and
' registers its search rectangle on the camera. It then calls its own Read helper, which wraps the
' rectangle in a temporary Roi, runs the library reader and disposes the Roi. Run stores the raw
' report on Camera.Results and rebuilds Camera.CCD_Result, returning OK, NG when nothing is found,
' or ERR on any exception. The QR and PDF417 structures also save and restore their settings as
' one tab-separated line through GetString and SetObj.
Imports System.Collections.ObjectModel
Imports System.Drawing.Image
Imports NationalInstruments.Vision
Imports NationalInstruments.Vision.Acquisition.Imaqdx
Imports NationalInstruments.Vision.Analysis
Imports NationalInstruments.Vision.WindowsForms
Partial Public Class NiCamera
    Inherits System.Windows.Forms.UserControl
    Partial Public Structure NI_MatrixBarcode
        Friend Function Run(ByVal Num As Integer, ByRef Camera As NiCamera) As NICamera_ERR
            Dim dataMatrixDescriptionOptions1 As New DataMatrixDescriptionOptions()
            Dim dataMatrixSearchOptions1 As New DataMatrixSearchOptions()
            Dim dataMatrixSizeOptions1 As New DataMatrixSizeOptions()
            Dim dataMatrixReport As New DataMatrixReport()
            Dim matrixResults(3) As Double
            Dim searchRoi As RectangleContour
            Dim image As New VisionImage
            Try
                ' A pending template request for this slot is cancelled and its stored image
                ' disposed before grabbing, so the flag is turned off even when no template image
                ' exists.
                If Camera.FillImageTemplate(Num) Then
                    Camera.FillImageTemplate(Num) = False
                    If Not Camera.ImageTemplate(Num) Is Nothing Then
                        Camera.ImageTemplate(Num).Dispose()
                    End If
                End If
                ' The grab fills the local image, applying the ErEN and MorphologyEN switches. The
                ' image is disposed in Finally on every path, including errors.
                Camera.GrabWith(ErEN, MorphologyEN, image)
                ' RectangleContour takes left, top, width and height in that order. So
                ' Search_Left=100, Search_Top=50, Search_Width=200 and Search_High=80 cover x 100
                ' to 300 and y 50 to 130.
                searchRoi = New RectangleContour(Search_Left, Search_Top, Search_Width, Search_High)
                ' The rectangle is kept on the camera's SearchFrame whether or not a code is
                ' found.
                Camera.SearchFrame.Add(searchRoi)
                ' AspectRatio and QuietZoneWidth are fixed at 0 here, while the other description
                ' and size options come from this structure's settings.
                dataMatrixDescriptionOptions1.AspectRatio = 0
                dataMatrixDescriptionOptions1.CellFill = CellFill
                ' Rows and Columns both take ColumnsRows, so the described grid always has equal
                ' row and column counts.
                dataMatrixDescriptionOptions1.Columns = ColumnsRows
                dataMatrixDescriptionOptions1.Ecc = Ecc
                dataMatrixDescriptionOptions1.MinimumBorderIntegrity = Integrity
                dataMatrixDescriptionOptions1.MirrorMode = MirrorMode
                dataMatrixDescriptionOptions1.Polarity = Polarity
                dataMatrixDescriptionOptions1.Rectangle = Rectangle
                dataMatrixDescriptionOptions1.Rows = ColumnsRows
                dataMatrixSizeOptions1.MaximumSize = Max
                dataMatrixSizeOptions1.MinimumSize = Min
                dataMatrixSizeOptions1.QuietZoneWidth = 0
                dataMatrixSearchOptions1.CellFilterMode = CellFilterMode
                dataMatrixSearchOptions1.CellSampleSize = CellSampleSize
                dataMatrixSearchOptions1.DemodulationMode = DemodulationMode
                dataMatrixSearchOptions1.EdgeThreshold = Threshold
                ' Search vector width and skew tolerance are fixed values rather than stored
                ' settings.
                dataMatrixSearchOptions1.InitialSearchVectorWidth = 5
                dataMatrixSearchOptions1.MaximumIterations = MaxIterations
                dataMatrixSearchOptions1.RotationMode = RotationMode
                dataMatrixSearchOptions1.SkewDegreesAllowed = 5
                dataMatrixSearchOptions1.SkipLocation = False
                ' Five advanced processing entries, each with value 0, are passed to the reader.
                ' advancedoptionList2 below is a second reference to this same collection.
                Dim advancedoptionList1 As New System.Collections.ObjectModel.Collection(Of DataMatrixAdvancedOptions)
                advancedoptionList1.Add(New DataMatrixAdvancedOptions(DataMatrixAdvancedProcessing.Opening, 0))
                advancedoptionList1.Add(New DataMatrixAdvancedOptions(DataMatrixAdvancedProcessing.VariableAmbiguity, 0))
                advancedoptionList1.Add(New DataMatrixAdvancedOptions(DataMatrixAdvancedProcessing.Scanning, 0))
                advancedoptionList1.Add(New DataMatrixAdvancedOptions(DataMatrixAdvancedProcessing.Perspective, 0))
                advancedoptionList1.Add(New DataMatrixAdvancedOptions(DataMatrixAdvancedProcessing.ExpandSize, 0))
                Dim advancedoptionList2 As System.Collections.ObjectModel.Collection(Of DataMatrixAdvancedOptions) = advancedoptionList1
                ' Grading mode 0 is passed explicitly. The PaletteType result is always Nothing
                ' and is not read afterwards.
                Dim Mode_0 As DataMatrixGradingMode = 0
                Dim PT As PaletteType = ReadDataMatrixBarcode(image, searchRoi, _
                    dataMatrixSearchOptions1, _
                    dataMatrixDescriptionOptions1, _
                    dataMatrixSizeOptions1, _
                    advancedoptionList2, _
                    dataMatrixReport, Mode_0)

                ' The raw report is stored on the camera before the Found check, so Camera.Results
                ' reflects the last attempt even when it fails.
                Camera.Results = dataMatrixReport
                If dataMatrixReport.Found Then
                    Camera.CCD_Result.Clear()
                    ' The centre is the midpoint of the diagonal between corners 0 and 2, shifted
                    ' by the camera origin. For example, corners (10,20) and (30,60) with origin
                    ' (5,5) give (15,35) before scaling by Ratio.
                    matrixResults(0) = (dataMatrixReport.Corners(0).X + dataMatrixReport.Corners(2).X) / 2 - Camera.GetOrgX
                    matrixResults(1) = (dataMatrixReport.Corners(0).Y + dataMatrixReport.Corners(2).Y) / 2 - Camera.GetOrgY
                    ' The angle is that of the edge running from corner 0 to corner 1, converted
                    ' from radians to degrees.
                    matrixResults(2) = Camera.Angle(New BaseStructure.XYPosition(dataMatrixReport.Corners(1).X - dataMatrixReport.Corners(0).X, dataMatrixReport.Corners(1).Y - dataMatrixReport.Corners(0).Y)) * (180 / Math.PI)
                    ' Values above 180 are moved into the negative range, so 270 becomes -90,
                    ' while 180 itself stays.
                    If matrixResults(2) > 180 Then matrixResults(2) -= 360
                    ' Only the position is scaled by InteriorValue.Ratio, not the angle. After a
                    ' find, CCD_Result holds this single entry.
                    Camera.CCD_Result.Add(New XY_Score(NI_Type.NI_Matrix, Num, matrixResults(0) * Camera.InteriorValue.Ratio, matrixResults(1) * Camera.InteriorValue.Ratio, 100, matrixResults(2), 1, dataMatrixReport.StringData))
                    Return NICamera_ERR.OK
                Else
                    Camera.CCD_Result.Clear()
                    Return NICamera_ERR.NG
                End If
            Catch ex As Exception
                ' The full exception text is shown only to users at technician level or higher.
                ' Every user still gets ERR and an empty result list.
                If User >= Class_User.User_Technician Then
                    MsgBox(ex.ToString)
                End If
                Camera.CCD_Result.Clear()
                Return NICamera_ERR.ERR
            Finally
                image.Dispose()
            End Try
        End Function
        ''' <summary>
        ''' Returns without touching Report when PLCRun is false, so the caller keeps the report it
        ''' created. Otherwise it wraps the rectangle in a temporary Roi, reads with
        ''' ReadDataMatrixBarcode4 and disposes the Roi even if the read throws.
        ''' </summary>
        Public Function ReadDataMatrixBarcode(ByRef image As VisionImage, ByRef vaRect As RectangleContour, ByRef vaSearchOptions As DataMatrixSearchOptions, ByRef vaDescriptionOptions As DataMatrixDescriptionOptions, ByRef vaSizeOptions As DataMatrixSizeOptions, ByRef advancedOptions As Collection(Of DataMatrixAdvancedOptions), ByRef Report As DataMatrixReport, Optional ByRef Mode As DataMatrixGradingMode = 0) As PaletteType
            If Not PLCRun Then Return Nothing
            Dim vaRoi As New Roi
            Try
                vaRoi.Add(vaRect)
                Report = Algorithms.ReadDataMatrixBarcode4(image, vaRoi, Mode, vaDescriptionOptions, vaSizeOptions, vaSearchOptions, advancedOptions)
            Finally
                vaRoi.Dispose()
            End Try
            ' The three option arguments are ByRef, so clearing them here leaves the caller's
            ' variables set to Nothing after a read. Run does not use them again.
            vaDescriptionOptions = Nothing
            vaSizeOptions = Nothing
            vaSearchOptions = Nothing
            Return Nothing
        End Function
    End Structure
    ''' <summary>
    ''' Holds the QR reader settings, the search rectangle and the capture parameters. Their order
    ''' matches the tab-separated line used by GetString and SetObj.
    ''' </summary>
    Public Structure NI_QRCode
        Public Dimensions As QRDimension
        Public Polarity As QRPolarity
        Public ModelType As QRModelType
        Public EdgeThreshold As Integer
        Public Search_Top As Integer
        Public Search_Left As Integer
        Public Search_Width As Integer
        Public Search_High As Integer
        Public Exposure As Double
        Public Gamma As Double
        Public Gain As Integer
        Public ErEN, MorphologyEN, DefaultEN As Boolean
        ''' <summary>
        ''' Parses a line produced by GetString. The first tab field must be the NI_QRCode tag and
        ''' there must be exactly 15 fields; otherwise it returns False and leaves the fields
        ''' unchanged. Each field loses a fixed-length label prefix, so Gain:12 minus its 5
        ''' characters gives 12. A field that is too short or not numeric throws instead of
        ''' returning False, and fields assigned before it keep their new values.
        ''' </summary>
        Public Function SetObj(ByVal [Str] As String) As Boolean
            Dim TMP() As String = Split([Str], vbTab)
            If TMP.Count > 0 Then
                Select Case TMP(0)
                    Case "NI_QRCode"
                        If TMP.Count = 15 Then
                            Dimensions = CInt(TMP(1).Remove(0, 11))
                            Polarity = CInt(TMP(2).Remove(0, 9))
                            ModelType = CInt(TMP(3).Remove(0, 10))
                            ' EdgeThreshold relies on implicit String to Integer conversion rather
                            ' than CInt, so bad text still throws.
                            EdgeThreshold = TMP(4).Remove(0, 14)
                            Search_Top = CInt(TMP(5).Remove(0, 11))
                            Search_Left = CInt(TMP(6).Remove(0, 12))
                            Search_Width = CInt(TMP(7).Remove(0, 13))
                            Search_High = CInt(TMP(8).Remove(0, 12))
                            Exposure = CDbl(TMP(9).Remove(0, 9))
                            Gamma = CDbl(TMP(10).Remove(0, 6))
                            Gain = CInt(TMP(11).Remove(0, 5))
                            ' The flags are stored as 0 or 1, but any nonzero number converts to
                            ' True.
                            ErEN = CInt(TMP(12).Remove(0, 5))
                            MorphologyEN = CInt(TMP(13).Remove(0, 13))
                            DefaultEN = CInt(TMP(14).Remove(0, 10))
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
        ''' Writes the tag and the labels that SetObj cuts off, in the order it reads them.
        ''' </summary>
        Public Function GetString() As String
            ' Flags go through Math.Abs because CInt(True) is -1 in Visual Basic, so they are
            ' written as 1 or 0. Numbers are formatted with the current culture, matching the CDbl
            ' and CInt parsing in SetObj.
            Return "NI_QRCode" & vbTab &
            "Dimensions:" & Dimensions & vbTab &
            "Polarity:" & Polarity & vbTab &
            "ModelType:" & ModelType & vbTab &
            "EdgeThreshold:" & EdgeThreshold & vbTab &
            "Search_Top:" & Search_Top & vbTab &
            "Search_Left:" & Search_Left & vbTab &
            "Search_Width:" & Search_Width & vbTab &
            "Search_High:" & Search_High & vbTab &
            "Exposure:" & Exposure & vbTab &
            "Gamma:" & Gamma & vbTab &
            "Gain:" & Gain & vbTab &
            "ErEN:" & Math.Abs(CInt(ErEN)) & vbTab &
            "MorphologyEN:" & Math.Abs(CInt(MorphologyEN)) & vbTab &
            "DefaultEN:" & Math.Abs(CInt(DefaultEN))
        End Function
        ''' <summary>
        ''' Follows the same steps as the Data Matrix Run. The differences are that it reads with
        ''' ReadQRCode and decodes the report's raw bytes as the result text.
        ''' </summary>
        Friend Function Run(ByVal Num As Integer, ByRef Camera As NiCamera) As NICamera_ERR
            Dim qrReport As New QRReport()
            Dim qrResults(3) As Double
            Dim searchRoi As RectangleContour
            Dim image As New VisionImage
            Try
                If Camera.FillImageTemplate(Num) Then
                    Camera.FillImageTemplate(Num) = False
                    If Not Camera.ImageTemplate(Num) Is Nothing Then
                        Camera.ImageTemplate(Num).Dispose()
                    End If
                End If
                Camera.GrabWith(ErEN, MorphologyEN, image)
                searchRoi = New RectangleContour(Search_Left, Search_Top, Search_Width, Search_High)
                Camera.SearchFrame.Add(searchRoi)

                Dim PT As PaletteType = ReadQRCode(image, searchRoi, qrReport)
                Camera.Results = qrReport
                If qrReport.Found Then
                    Camera.CCD_Result.Clear()
                    qrResults(0) = (qrReport.Corners(0).X + qrReport.Corners(2).X) / 2 - Camera.GetOrgX
                    qrResults(1) = (qrReport.Corners(0).Y + qrReport.Corners(2).Y) / 2 - Camera.GetOrgY
                    qrResults(2) = Camera.Angle(New BaseStructure.XYPosition(qrReport.Corners(1).X - qrReport.Corners(0).X, qrReport.Corners(1).Y - qrReport.Corners(0).Y)) * (180 / Math.PI)
                    If qrResults(2) > 180 Then qrResults(2) -= 360
                    ' ASCIIEncoding turns any byte above 127 into a question mark, so non-ASCII
                    ' payloads are not reproduced exactly.
                    Dim sectheader As New System.Text.ASCIIEncoding
                    Camera.CCD_Result.Add(New XY_Score(NI_Type.NI_QR, Num, qrResults(0) * Camera.InteriorValue.Ratio, qrResults(1) * Camera.InteriorValue.Ratio, 100, qrResults(2), 1, sectheader.GetString(qrReport.GetData)))

                    Return NICamera_ERR.OK
                Else
                    Camera.CCD_Result.Clear()
                    Return NICamera_ERR.NG
                End If
            Catch ex As Exception
                If User >= Class_User.User_Technician Then
                    MsgBox(ex.ToString)
                End If
                Camera.CCD_Result.Clear()
                Return NICamera_ERR.ERR
            Finally
                image.Dispose()
            End Try
        End Function
        ''' <summary>
        ''' Builds the reader options from Dimensions, ModelType, Polarity and EdgeThreshold.
        ''' Mirror, cell filter, cell sample and demodulation are left automatic, with unlimited
        ''' rotation, 5 degrees of skew and fixed size limits of 3 and 15. As with Data Matrix,
        ''' nothing is read and Report is left alone while PLCRun is false.
        ''' </summary>
        Public Function ReadQRCode(ByRef image As VisionImage, ByRef vaRect As RectangleContour, ByRef Report As QRReport) As PaletteType
            If Not PLCRun Then Return Nothing
            Dim vaRoi As New Roi
            vaRoi.Add(vaRect)

            Dim qrDescriptionOptions As New QRDescriptionOptions With {.Dimensions = Dimensions, .MirrorMode = QRMirrorMode.Automatic, .ModelType = ModelType, .Polarity = Polarity}
            Dim qrSizeOptions As New QRSizeOptions(3, 15)
            Dim qrSearchOptions As New QRSearchOptions With {.CellFilterMode = QRCellFilterMode.Automatic, .CellSampleSize = QRCellSampleSize.Automatic, .DemodulationMode = QRDemodulationMode.Automatic, .EdgeThreshold = EdgeThreshold, .RotationMode = QRRotationMode.Unlimited, .SkewDegreesAllowed = 5, .SkipLocation = False}
            Try
                Report = Algorithms.ReadQRCode(image, vaRoi, qrDescriptionOptions, qrSizeOptions, qrSearchOptions)
            Finally
                vaRoi.Dispose()
            End Try
            Return Nothing
        End Function
    End Structure
    ''' <summary>
    ''' Holds only the search rectangle and capture parameters, because the PDF417 reader below is
    ''' called with no further settings.
    ''' </summary>
    Public Structure NI_PDF417Barcode
        Public Search_Top As Integer
        Public Search_Left As Integer
        Public Search_Width As Integer
        Public Search_High As Integer
        Public Exposure As Double
        Public Gamma As Double
        Public Gain As Integer
        Public ErEN, MorphologyEN, DefaultEN As Boolean
        ''' <summary>
        ''' Uses the same format and failure behaviour as the QR SetObj, but with the NI_PDF417 tag
        ''' and exactly 11 fields.
        ''' </summary>
        Public Function SetObj(ByVal [Str] As String) As Boolean
            Dim TMP() As String = Split([Str], vbTab)
            If TMP.Count > 0 Then
                Select Case TMP(0)
                    Case "NI_PDF417"
                        If TMP.Count = 11 Then
                            Search_Top = CInt(TMP(1).Remove(0, 11))
                            Search_Left = CInt(TMP(2).Remove(0, 12))
                            Search_Width = CInt(TMP(3).Remove(0, 13))
                            Search_High = CInt(TMP(4).Remove(0, 12))
                            Exposure = CDbl(TMP(5).Remove(0, 9))
                            Gamma = CDbl(TMP(6).Remove(0, 6))
                            Gain = CInt(TMP(7).Remove(0, 5))
                            ErEN = CInt(TMP(8).Remove(0, 5))
                            MorphologyEN = CInt(TMP(9).Remove(0, 13))
                            DefaultEN = CInt(TMP(10).Remove(0, 10))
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
        ''' Like the QR version, this writes the tag and the labels that SetObj cuts off.
        ''' </summary>
        Public Function GetString() As String
            Return "NI_PDF417" & vbTab &
            "Search_Top:" & Search_Top & vbTab &
            "Search_Left:" & Search_Left & vbTab &
            "Search_Width:" & Search_Width & vbTab &
            "Search_High:" & Search_High & vbTab &
            "Exposure:" & Exposure & vbTab &
            "Gamma:" & Gamma & vbTab &
            "Gain:" & Gain & vbTab &
            "ErEN:" & Math.Abs(CInt(ErEN)) & vbTab &
            "MorphologyEN:" & Math.Abs(CInt(MorphologyEN)) & vbTab &
            "DefaultEN:" & Math.Abs(CInt(DefaultEN))
        End Function
        ''' <summary>
        ''' Unlike the other two readers, this one can report several codes from one image.
        ''' </summary>
        Friend Function Run(ByVal Num As Integer, ByRef Camera As NiCamera) As NICamera_ERR
            Dim brReport As New Collection(Of Pdf417Report)
            Dim brResults(3) As Double
            Dim searchRoi As RectangleContour
            Dim image As New VisionImage
            Dim I As Integer
            Try
                If Camera.FillImageTemplate(Num) Then
                    Camera.FillImageTemplate(Num) = False
                    If Not Camera.ImageTemplate(Num) Is Nothing Then
                        Camera.ImageTemplate(Num).Dispose()
                    End If
                End If
                Camera.GrabWith(ErEN, MorphologyEN, image)
                searchRoi = New RectangleContour(Search_Left, Search_Top, Search_Width, Search_High)
                Camera.SearchFrame.Add(searchRoi)

                ' If the reader is skipped because PLCRun is false, brReport stays the empty
                ' collection created above, so Run returns NG.
                Dim pt As PaletteType = ReadPDF417Barcode(image, searchRoi, brReport)
                Camera.Results = brReport
                ' A find means at least one symbol. CCD_Result gets one entry per symbol in report
                ' order, each with its own centre and angle computed as for Data Matrix, reusing
                ' brResults for each symbol.
                If brReport.Count > 0 Then
                    Camera.CCD_Result.Clear()
                    For I = 0 To brReport.Count - 1
                        brResults(0) = (brReport(I).Corners(0).X + brReport(I).Corners(2).X) / 2 - Camera.GetOrgX
                        brResults(1) = (brReport(I).Corners(0).Y + brReport(I).Corners(2).Y) / 2 - Camera.GetOrgY
                        brResults(2) = Camera.Angle(New BaseStructure.XYPosition(brReport(I).Corners(1).X - brReport(I).Corners(0).X, brReport(I).Corners(1).Y - brReport(I).Corners(0).Y)) * (180 / Math.PI)
                        If brResults(2) > 180 Then brResults(2) -= 360
                        Camera.CCD_Result.Add(New XY_Score(NI_Type.NI_PDF417, Num, brResults(0) * Camera.InteriorValue.Ratio, brResults(1) * Camera.InteriorValue.Ratio, 100, brResults(2), 1, brReport(I).StringData))
                    Next
                    Return NICamera_ERR.OK
                Else
                    Camera.CCD_Result.Clear()
                    Return NICamera_ERR.NG
                End If
            Catch ex As Exception
                If User >= Class_User.User_Technician Then
                    MsgBox(ex.ToString)
                End If
                Camera.CCD_Result.Clear()
                Return NICamera_ERR.ERR
            Finally
                image.Dispose()
            End Try
        End Function
        ''' <summary>
        ''' Replaces Report with the collection returned by the library's normal search mode. The
        ''' rectangle is wrapped in a Roi that is disposed once the read ends, even if it throws.
        ''' </summary>
        Public Function ReadPDF417Barcode(ByRef image As VisionImage, ByRef vaRect As RectangleContour, ByRef Report As Collection(Of Pdf417Report)) As PaletteType
            If Not PLCRun Then Return Nothing
            Dim vaRoi As New Roi
            vaRoi.Add(vaRect)
            Try
                Report = Algorithms.ReadPdf417Barcode(image, vaRoi, Pdf417SearchMode.Normal)
            Finally
                vaRoi.Dispose()
            End Try
            Return Nothing
        End Function
    End Structure
End Class
