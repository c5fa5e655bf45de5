' Wraps NI Vision calls for the camera control: a math lookup applied to an image in place, a
' histogram limited to a rectangle through a mask image, and an overlay routine that clears the
' default overlay and draws report points as yellow polylines while PLC.PLCRun is true.
Imports NationalInstruments.Vision
Imports NationalInstruments.Vision.Acquisition.Imaqdx
Imports NationalInstruments.Vision.Analysis
Imports NationalInstruments.Vision.WindowsForms

Partial Public Class NiCamera
    Inherits System.Windows.Forms.UserControl

#Region "影像算術"
    Public Sub ImageCurves(ByRef image As NationalInstruments.Vision.VisionImage, ByVal curveOptions As NationalInstruments.Vision.Analysis.CurveOptions)
        Dim report As Collections.ObjectModel.Collection(Of CurveReport) = New Collections.ObjectModel.Collection(Of CurveReport)
        If PLC.PLCRun Then
            image.Overlays.Default.Clear()
            For i As Integer = 0 To report.Count - 1
                Dim lines As PolylineContour = New PolylineContour(report(i).Points)
                image.Overlays.Default.AddPolyline(lines, Rgb32Value.YellowColor)
            Next
        End If
    End Sub

    Public Function MathLookup(ByRef image As VisionImage, Mode As MathLookupOperator, parameter As Double) As PaletteType
        ' Passing the same image as source and destination makes the lookup overwrite the caller's
        ' pixels.
        Algorithms.MathLookup(image, image, Mode, parameter)
        Return PaletteType.Gray
    End Function
#End Region

#Region "顏色統計"
    Public Shared Function Histogram_GrayMask(ByVal image As VisionImage, ByVal vaRect As RectangleContour) As HistogramReport
        Dim roi As Roi = New Roi()
        roi.Add(vaRect)
        ' The Using block disposes the mask when the function returns, after the histogram has
        ' been computed.
        Using maskImage = New VisionImage(ImageType.U8, 7)
            Dim maskValue As PixelValue = New PixelValue(255.0F)
            Dim range As Range = New Range(0.0, 0.0)
            ' Pixels inside the rectangle become 255 in the mask, and the passed image serves as
            ' the template for the mask.
            Algorithms.RoiToMask(maskImage, roi, maskValue, image)
            Dim tempReport As HistogramReport = Algorithms.Histogram(image, 256, range, maskImage)
            Return tempReport
        End Using
    End Function
#End Region


End Class
