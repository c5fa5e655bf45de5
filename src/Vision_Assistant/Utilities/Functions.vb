Imports NationalInstruments.Vision

Namespace Vision_Assistant.Utilities
''' <summary>
''' Helpers of the Vision Assistant steps: a pixel value fitting an image type, and the offset of a
''' pattern match turned by the match's rotation.
''' </summary>
Public NotInheritable Class Functions
    Private Sub New()
    End Sub

    ''' <summary>Grey images take the first value; colour images take the first three as red, green and blue.</summary>
    Public Shared Function IVA_SetPixelValue(ByVal type As ImageType, ByVal value1 As Double, ByVal value2 As Double, ByVal value3 As Double, ByVal value4 As Double) As PixelValue
        Select Case type
            Case ImageType.Rgb32, ImageType.Hsl, ImageType.RgbU64
                Return New PixelValue(New Rgb32Value(CInt(value1), CInt(value2), CInt(value3)))
            Case Else
                Return New PixelValue(value1)
        End Select
    End Function

    ''' <summary>The offset (x, y) turned by angle degrees, with y growing downward.</summary>
    Public Shared Function IVA_ComputePMOffset(ByVal x As Double, ByVal y As Double, ByVal angle As Double) As PointContour
        Dim a As Double = angle * Math.PI / 180
        Return New PointContour(x * Math.Cos(a) + y * Math.Sin(a), -x * Math.Sin(a) + y * Math.Cos(a))
    End Function
End Class
End Namespace
