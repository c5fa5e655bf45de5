' Stand-in for National Instruments Vision for .NET (NationalInstruments.Vision): the image with its
' pixels, type and size, pixel values and colours, and file reading and writing through System.Drawing.
' A "vision file" is a PNG; a learnt pattern template travels with it as a text line after the PNG data.
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Runtime.InteropServices

Namespace NationalInstruments.Vision

    Public Enum ImageType
        U8 = 0
        I16 = 1
        [Single] = 2
        Complex = 3
        Rgb32 = 4
        Hsl = 5
        RgbU64 = 6
        U16 = 7
    End Enum

    <Flags>
    Public Enum VisionInfoTypes
        None = 0
        PatternMatching = 1
        CompositePattern = 2
    End Enum

    Public Enum ColorMode
        Rgb = 0
        Hsl = 1
    End Enum

    Public Class Range
        Public Property Minimum As Double
        Public Property Maximum As Double
        Public Sub New()
        End Sub
        Public Sub New(minimum As Double, maximum As Double)
            Me.Minimum = minimum
            Me.Maximum = maximum
        End Sub
    End Class

    Public Class Rgb32Value
        Public Property Red As Integer
        Public Property Green As Integer
        Public Property Blue As Integer
        Public Property Alpha As Integer
        Public Sub New()
        End Sub
        Public Sub New(red As Integer, green As Integer, blue As Integer)
            Me.Red = red : Me.Green = green : Me.Blue = blue
        End Sub
        Public Sub New(color As Color)
            Me.New(color.R, color.G, color.B)
        End Sub
        Public Shared ReadOnly Property RedColor As New Rgb32Value(255, 0, 0)
        Public Shared ReadOnly Property GreenColor As New Rgb32Value(0, 255, 0)
        Public Shared ReadOnly Property BlueColor As New Rgb32Value(0, 0, 255)
        Public Shared ReadOnly Property YellowColor As New Rgb32Value(255, 255, 0)
        Public Shared ReadOnly Property WhiteColor As New Rgb32Value(255, 255, 255)
        Public Shared ReadOnly Property BlackColor As New Rgb32Value(0, 0, 0)
        Friend Function ToColor() As Color
            Return Color.FromArgb(Red And 255, Green And 255, Blue And 255)
        End Function
    End Class

    Public Class RgbU64Value
        Public Property Red As Integer
        Public Property Green As Integer
        Public Property Blue As Integer
    End Class

    Public Class PixelValue
        Public Property Grayscale As Double
        Public Property Rgb32 As New Rgb32Value
        Public Property RgbU64 As New RgbU64Value
        Public Sub New()
        End Sub
        Public Sub New(grayscale As Double)
            Me.Grayscale = grayscale
        End Sub
        Public Sub New(rgb32 As Rgb32Value)
            Me.Rgb32 = rgb32
            Grayscale = (rgb32.Red + rgb32.Green + rgb32.Blue) / 3
        End Sub
    End Class

    ''' <summary>Pixels as a 2-D array indexed (row, column).</summary>
    Public Class PixelValue2D
        Public Property U8 As Byte(,)
        Public Sub New()
        End Sub
        Public Sub New(u8 As Byte(,))
            Me.U8 = u8
        End Sub
    End Class

    Public Class CoordinatesReport
        Public Property Points As New System.Collections.ObjectModel.Collection(Of PointContour)
    End Class

    ''' <summary>What LearnPattern2 leaves in the image: the template origin offset and the algorithm.</summary>
    Friend Class PatternTemplate
        Public Algorithm As Integer
        Public OffsetX As Double
        Public OffsetY As Double
        Public Function Clone() As PatternTemplate
            Return DirectCast(MemberwiseClone(), PatternTemplate)
        End Function
    End Class

    Public Class VisionImage
        Implements IDisposable

        Private _type As ImageType
        Private _width As Integer
        Private _height As Integer
        ' Grey value of every pixel, row by row; colour images also keep their packed RGB.
        Friend Gray As Single() = New Single() {}
        Friend Argb As Integer()
        Friend Template As PatternTemplate
        ' Counts changes, so a viewer knows when to repaint.
        Friend Version As Integer

        Friend Sub Touch()
            Threading.Interlocked.Increment(Version)
        End Sub

        Public ReadOnly Property Overlays As New OverlayCollection
        Public Property BorderWidth As Integer

        Public Sub New()
            Me.New(ImageType.U8, 3)
        End Sub
        Public Sub New(type As ImageType)
            Me.New(type, 3)
        End Sub
        Public Sub New(type As ImageType, borderSize As Integer)
            _type = type
            BorderWidth = borderSize
            If IsColor(type) Then Argb = New Integer() {}
        End Sub

        Public ReadOnly Property Width As Integer
            Get
                Return _width
            End Get
        End Property

        Public ReadOnly Property Height As Integer
            Get
                Return _height
            End Get
        End Property

        ''' <summary>Setting the type converts the pixels to it.</summary>
        Public Property Type As ImageType
            Get
                Return _type
            End Get
            Set(value As ImageType)
                If IsColor(value) AndAlso Argb Is Nothing Then
                    Argb = New Integer(Gray.Length - 1) {}
                    For i = 0 To Gray.Length - 1
                        Dim g = CInt(Math.Max(0, Math.Min(255, Gray(i))))
                        Argb(i) = &HFF000000 Or (g << 16) Or (g << 8) Or g
                    Next
                ElseIf Not IsColor(value) Then
                    Argb = Nothing
                    If value = ImageType.U8 Then
                        For i = 0 To Gray.Length - 1
                            Gray(i) = CSng(Math.Max(0, Math.Min(255, Math.Round(Gray(i)))))
                        Next
                    End If
                End If
                _type = value
                Touch()
            End Set
        End Property

        Public ReadOnly Property InfoTypes As VisionInfoTypes
            Get
                Return If(Template Is Nothing, VisionInfoTypes.None, VisionInfoTypes.PatternMatching)
            End Get
        End Property

        Friend Shared Function IsColor(t As ImageType) As Boolean
            Return t = ImageType.Rgb32 OrElse t = ImageType.Hsl OrElse t = ImageType.RgbU64
        End Function

        Public Sub SetSize(width As Integer, height As Integer)
            _width = Math.Max(0, width)
            _height = Math.Max(0, height)
            Gray = New Single(_width * _height - 1) {}
            If Argb IsNot Nothing Then Argb = New Integer(_width * _height - 1) {}
            Touch()
        End Sub

        ''' <summary>Copies pixels, type, template and overlay from another image.</summary>
        Friend Sub CopyFrom(source As VisionImage)
            If source Is Me Then Return
            _type = source._type
            _width = source._width
            _height = source._height
            Gray = DirectCast(source.Gray.Clone(), Single())
            Argb = If(source.Argb Is Nothing, Nothing, DirectCast(source.Argb.Clone(), Integer()))
            Template = If(source.Template Is Nothing, Nothing, source.Template.Clone())
            Overlays.Default.CopyFrom(source.Overlays.Default)
            Touch()
        End Sub

        ''' <summary>Sets the size and grey pixels, turning a colour image grey.</summary>
        Friend Sub SetGray(width As Integer, height As Integer, pixels As Single())
            _width = width
            _height = height
            Gray = pixels
            If IsColor(_type) Then _type = ImageType.U8
            Argb = Nothing
            Touch()
        End Sub

        Friend Function GrayAt(x As Integer, y As Integer) As Single
            Return Gray(y * _width + x)
        End Function

        ''' <summary>Stores a value the way the image type holds it.</summary>
        Friend Function Fit(v As Double) As Single
            Select Case _type
                Case ImageType.U8 : Return CSng(Math.Max(0, Math.Min(255, Math.Round(v))))
                Case ImageType.I16 : Return CSng(Math.Max(-32768, Math.Min(32767, Math.Round(v))))
                Case ImageType.U16 : Return CSng(Math.Max(0, Math.Min(65535, Math.Round(v))))
                Case Else : Return CSng(v)
            End Select
        End Function

        ''' <summary>
        ''' This stub always fills only U8, rounding and clamping each grey value to 0 to 255
        ''' whatever the image type. NI Vision instead fills the PixelValue2D member that matches
        ''' the image type, such as I16, Single or Rgb32.
        ''' </summary>
        Public Function ImageToArray() As PixelValue2D
            Return ImageToArray(New RectangleContour(0, 0, _width, _height))
        End Function

        Public Function ImageToArray(rectangle As RectangleContour) As PixelValue2D
            Dim x0 = CInt(Math.Max(0, rectangle.Left)), y0 = CInt(Math.Max(0, rectangle.Top))
            Dim w = CInt(Math.Min(_width - x0, rectangle.Width)), h = CInt(Math.Min(_height - y0, rectangle.Height))
            If w < 0 Then w = 0
            If h < 0 Then h = 0
            Dim a(h - 1, w - 1) As Byte
            For y = 0 To h - 1
                For x = 0 To w - 1
                    a(y, x) = CByte(Math.Max(0, Math.Min(255, Math.Round(Gray((y + y0) * _width + x + x0)))))
                Next
            Next
            Return New PixelValue2D(a)
        End Function

        ''' <summary>
        ''' This stub reads only the U8 array and always leaves a U8 image. NI Vision instead takes
        ''' the array member that matches the image's type and keeps that type.
        ''' </summary>
        Public Sub ArrayToImage(array As PixelValue2D)
            Dim a = array.U8
            Dim h = a.GetLength(0), w = a.GetLength(1)
            Dim g(w * h - 1) As Single
            For y = 0 To h - 1
                For x = 0 To w - 1
                    g(y * w + x) = a(y, x)
                Next
            Next
            SetGray(w, h, g)
            _type = ImageType.U8
        End Sub

        Public Function GetPixel(point As PointContour) As PixelValue
            Dim x = CInt(Math.Floor(point.X)), y = CInt(Math.Floor(point.Y))
            If x < 0 OrElse y < 0 OrElse x >= _width OrElse y >= _height Then Throw New ArgumentOutOfRangeException(NameOf(point))
            Dim p As New PixelValue(Gray(y * _width + x))
            If Argb IsNot Nothing Then
                Dim c = Argb(y * _width + x)
                p.Rgb32 = New Rgb32Value((c >> 16) And 255, (c >> 8) And 255, c And 255)
                p.RgbU64 = New RgbU64Value With {.Red = p.Rgb32.Red, .Green = p.Rgb32.Green, .Blue = p.Rgb32.Blue}
            End If
            Return p
        End Function

        ' ---- files ----

        Private Const TemplateMark As String = "NIVISION-TEMPLATE "

        Public Sub ReadFile(fileName As String)
            Dim bytes = File.ReadAllBytes(fileName)
            Dim info = SplitTemplate(bytes)
            Using ms As New MemoryStream(bytes, 0, info.Item1), bmp As New Bitmap(ms)
                FromBitmap(bmp)
            End Using
            Template = info.Item2
        End Sub

        Public Sub ReadVisionFile(fileName As String)
            ReadFile(fileName)
        End Sub

        Public Sub WriteFile(fileName As String)
            WriteImage(fileName, FormatOf(fileName), False)
        End Sub
        Public Sub WriteBmpFile(fileName As String)
            WriteImage(fileName, ImageFormat.Bmp, False)
        End Sub
        Public Sub WritePngFile(fileName As String)
            WriteImage(fileName, ImageFormat.Png, False)
        End Sub
        Public Sub WriteJpegFile(fileName As String)
            WriteImage(fileName, ImageFormat.Jpeg, False)
        End Sub
        Public Sub WriteTiffFile(fileName As String)
            WriteImage(fileName, ImageFormat.Tiff, False)
        End Sub
        ''' <summary>Writes a PNG that keeps the learnt pattern template, whatever the extension.</summary>
        Public Sub WriteVisionFile(fileName As String)
            WriteImage(fileName, ImageFormat.Png, True)
        End Sub

        Private Shared Function FormatOf(fileName As String) As ImageFormat
            Select Case Path.GetExtension(fileName).ToLowerInvariant()
                Case ".bmp" : Return ImageFormat.Bmp
                Case ".jpg", ".jpeg" : Return ImageFormat.Jpeg
                Case ".tif", ".tiff" : Return ImageFormat.Tiff
                Case Else : Return ImageFormat.Png
            End Select
        End Function

        Private Sub WriteImage(fileName As String, format As ImageFormat, withTemplate As Boolean)
            Using bmp = ToBitmap(), ms As New MemoryStream
                bmp.Save(ms, format)
                If withTemplate AndAlso Template IsNot Nothing Then
                    Dim line = String.Format(Globalization.CultureInfo.InvariantCulture, "{0}{1} {2} {3}" & vbLf, TemplateMark, Template.Algorithm, Template.OffsetX, Template.OffsetY)
                    Dim b = Text.Encoding.ASCII.GetBytes(line)
                    ms.Write(b, 0, b.Length)
                End If
                File.WriteAllBytes(fileName, ms.ToArray())
            End Using
        End Sub

        Private Shared Function SplitTemplate(bytes As Byte()) As Tuple(Of Integer, PatternTemplate)
            Dim tail = Text.Encoding.ASCII.GetString(bytes, Math.Max(0, bytes.Length - 200), Math.Min(200, bytes.Length))
            Dim k = tail.LastIndexOf(TemplateMark, StringComparison.Ordinal)
            If k < 0 Then Return Tuple.Create(bytes.Length, CType(Nothing, PatternTemplate))
            Dim f = tail.Substring(k + TemplateMark.Length).Trim().Split(" "c)
            Dim inv = Globalization.CultureInfo.InvariantCulture
            Dim t As New PatternTemplate With {.Algorithm = Integer.Parse(f(0), inv), .OffsetX = Double.Parse(f(1), inv), .OffsetY = Double.Parse(f(2), inv)}
            Return Tuple.Create(bytes.Length - (tail.Length - k), t)
        End Function

        Friend Function ToBitmap() As Bitmap
            Dim bmp As New Bitmap(Math.Max(1, _width), Math.Max(1, _height), PixelFormat.Format32bppArgb)
            If _width = 0 OrElse _height = 0 Then Return bmp
            Dim data = bmp.LockBits(New Rectangle(0, 0, _width, _height), ImageLockMode.WriteOnly, PixelFormat.Format32bppArgb)
            Dim row(_width - 1) As Integer
            For y = 0 To _height - 1
                For x = 0 To _width - 1
                    If Argb IsNot Nothing Then
                        row(x) = Argb(y * _width + x) Or &HFF000000
                    Else
                        Dim g = CInt(Math.Max(0, Math.Min(255, Gray(y * _width + x))))
                        row(x) = &HFF000000 Or (g << 16) Or (g << 8) Or g
                    End If
                Next
                Marshal.Copy(row, 0, data.Scan0 + y * data.Stride, _width)
            Next
            bmp.UnlockBits(data)
            Return bmp
        End Function

        ''' <summary>Loads a picture; a picture whose pixels are all grey becomes U8, any other Rgb32.</summary>
        Friend Sub FromBitmap(source As Image)
            Dim w = source.Width, h = source.Height
            Dim px(w * h - 1) As Integer
            Using bmp As New Bitmap(w, h, PixelFormat.Format32bppArgb)
                Using g = Graphics.FromImage(bmp)
                    g.DrawImage(source, New Rectangle(0, 0, w, h))
                End Using
                Dim data = bmp.LockBits(New Rectangle(0, 0, w, h), ImageLockMode.ReadOnly, PixelFormat.Format32bppArgb)
                For y = 0 To h - 1
                    Marshal.Copy(data.Scan0 + y * data.Stride, px, y * w, w)
                Next
                bmp.UnlockBits(data)
            End Using
            Dim grey = True
            Dim g2(w * h - 1) As Single
            For i = 0 To px.Length - 1
                Dim r = (px(i) >> 16) And 255, gr = (px(i) >> 8) And 255, b = px(i) And 255
                If r <> gr OrElse gr <> b Then grey = False
                g2(i) = CSng((r + gr + b) / 3.0)
            Next
            _width = w
            _height = h
            Gray = g2
            If grey Then
                _type = ImageType.U8
                Argb = Nothing
            Else
                _type = ImageType.Rgb32
                Argb = px
            End If
            Touch()
        End Sub

        ''' <summary>
        ''' This stub only empties the pixel arrays and sets the size to zero, and the object can
        ''' still be used afterwards. NI Vision's Dispose releases the image's native memory.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            Gray = New Single() {}
            Argb = If(Argb Is Nothing, Nothing, New Integer() {})
            _width = 0
            _height = 0
            Touch()
        End Sub
    End Class

End Namespace
