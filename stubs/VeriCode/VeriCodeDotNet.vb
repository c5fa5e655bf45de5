' Stand-in for the VeriCode .NET reader library (VeriCodeDotNet, Veritec VeriCode 2-D symbols). It keeps the
' configuration it is given and reads no symbol: Read returns an empty message, quality 0 and zero corners.
Imports System.Runtime.InteropServices

Namespace VeriCodeDotNet

    Public Enum VeriCodeLightType
        Dark = 0
        Light = 1
    End Enum

    Public NotInheritable Class VericodeHelper
        Private Sub New()
        End Sub

        Public NotInheritable Class VericodeRead
            Private Shared _light As VeriCodeLightType
            Private Shared _symbolWidth As Integer, _cellSize As Integer, _imageWidth As Integer, _imageHeight As Integer
            Private Sub New()
            End Sub

            Public Shared Sub Config(mode As Integer, lightType As VeriCodeLightType, symbolWidth As Integer, cellSize As Integer, imageWidth As Integer, imageHeight As Integer)
                _light = lightType
                _symbolWidth = symbolWidth : _cellSize = cellSize
                _imageWidth = imageWidth : _imageHeight = imageHeight
            End Sub

            ''' <summary>Reads the 8-bit image at the pointer; no symbol is found, so the message is empty. Returns its length.</summary>
            Public Shared Function Read(image As IntPtr, width As Integer, height As Integer, ByRef message As String) As Integer
                If image = IntPtr.Zero OrElse width <= 0 OrElse height <= 0 Then Throw New ArgumentException("No image to read.")
                message = ""
                Return 0
            End Function

            Public Shared Function GetCodeQualityFactor() As Integer
                Return 0
            End Function

            ''' <summary>Corner coordinates x0, y0 … x3, y3 of the last symbol read (none: all 0).</summary>
            Public Shared Sub GetCorner(corners As Integer())
                Array.Clear(corners, 0, Math.Min(8, corners.Length))
            End Sub
        End Class
    End Class

End Namespace
