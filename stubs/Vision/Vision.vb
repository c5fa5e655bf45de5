' Stand-in for the maker's in-house "Vision" viewer library (root namespace Vision): the ImageViewer control, its
' image with an overlay, the region of interest and the contour types the dispensing-path editor and the CCD
' teach form use. The viewer paints the image, the overlay and the ROI, zooms, pans, lets the user drag ROI
' points and raises the events the forms handle.
Imports System.Collections.ObjectModel
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging

Namespace Vision

    Public Module Module1
        Public Class Rgb32Value
            Friend ReadOnly Color As Color
            Public Sub New(color As Color)
                Me.Color = color
            End Sub
            Public Shared ReadOnly Property RedColor As New Rgb32Value(Color.Red)
            Public Shared ReadOnly Property GreenColor As New Rgb32Value(Color.Lime)
            Public Shared ReadOnly Property BlueColor As New Rgb32Value(Color.Blue)
            Public Shared ReadOnly Property YellowColor As New Rgb32Value(Color.Yellow)
            Public Shared ReadOnly Property WhiteColor As New Rgb32Value(Color.White)
            Public Shared ReadOnly Property BlackColor As New Rgb32Value(Color.Black)
        End Class
    End Module

    ''' <summary>Base of the contours; the outline is a path in image pixels.</summary>
    Public MustInherit Class Shape
        Friend MustOverride Function Outline() As GraphicsPath
        Friend Overridable ReadOnly Property Kind As Contour.ContourType
            Get
                Return Contour.ContourType.Other
            End Get
        End Property
    End Class

    Public Class PointContour
        Inherits Shape
        Public Enum PointSymbolType
            None = 0
            Plus = 1
            Cross = 2
        End Enum
        Public Property X As Double
        Public Property Y As Double
        ''' <summary>A third coordinate (angle) carried with the point.</summary>
        Public Property C As Double
        Public Property Symbol As PointSymbolType = PointSymbolType.Plus
        Public Sub New()
        End Sub
        Public Sub New(x As Double, y As Double, Optional symbol As PointSymbolType = PointSymbolType.Plus)
            Me.X = x : Me.Y = y : Me.Symbol = symbol
        End Sub
        Public Sub Initialize(x As Double, y As Double)
            Me.X = x : Me.Y = y
        End Sub
        Friend Overrides Function Outline() As GraphicsPath
            Dim p As New GraphicsPath
            If Symbol <> PointSymbolType.None Then
                Dim d = If(Symbol = PointSymbolType.Cross, 3.0F, 0F)
                p.AddLine(CSng(X - 4), CSng(Y - d), CSng(X + 4), CSng(Y + d))
                p.StartFigure()
                p.AddLine(CSng(X + d), CSng(Y - 4), CSng(X - d), CSng(Y + 4))
            End If
            Return p
        End Function
        Friend Overrides ReadOnly Property Kind As Contour.ContourType
            Get
                Return Contour.ContourType.Point
            End Get
        End Property
    End Class

    Public Class LineContour
        Inherits Shape
        Public Property Start As New PointContour
        Public Property [End] As New PointContour
        Public Sub New()
        End Sub
        Public Sub New(start As PointContour, [end] As PointContour)
            Me.Start = start : Me.End = [end]
        End Sub
        Friend Overrides Function Outline() As GraphicsPath
            Dim p As New GraphicsPath
            p.AddLine(CSng(Start.X), CSng(Start.Y), CSng([End].X), CSng([End].Y))
            Return p
        End Function
        Friend Overrides ReadOnly Property Kind As Contour.ContourType
            Get
                Return Contour.ContourType.Line
            End Get
        End Property
    End Class

    Public Class RectangleContour
        Inherits Shape
        Public Property Left As Double
        Public Property Top As Double
        Public Property Width As Double
        Public Property Height As Double
        Public Sub New()
        End Sub
        Public Sub New(left As Double, top As Double, width As Double, height As Double)
            Me.Left = left : Me.Top = top : Me.Width = width : Me.Height = height
        End Sub
        Friend Overrides Function Outline() As GraphicsPath
            Dim p As New GraphicsPath
            p.AddRectangle(New RectangleF(CSng(Left), CSng(Top), CSng(Width), CSng(Height)))
            Return p
        End Function
        Friend Overrides ReadOnly Property Kind As Contour.ContourType
            Get
                Return Contour.ContourType.Rectangle
            End Get
        End Property
    End Class

    Public Class RotatedRectangleContour
        Inherits Shape
        Public Property Center As New PointContour
        Public Property Width As Double
        Public Property Height As Double
        ''' <summary>Degrees, counter-clockwise on screen.</summary>
        Public Property Angle As Double
        Friend Overrides Function Outline() As GraphicsPath
            Dim p As New GraphicsPath
            p.AddRectangle(New RectangleF(CSng(Center.X - Width / 2), CSng(Center.Y - Height / 2), CSng(Width), CSng(Height)))
            Using m As New Matrix
                m.RotateAt(CSng(-Angle), New PointF(CSng(Center.X), CSng(Center.Y)))
                p.Transform(m)
            End Using
            Return p
        End Function
    End Class

    ''' <summary>An ellipse given by its centre and its two radii.</summary>
    Public Class OvalContour
        Inherits Shape
        Public Property Center As New PointContour
        Public Property RadiusX As Double
        Public Property RadiusY As Double
        Public Sub Initialize(centerX As Double, centerY As Double, radiusX As Double, radiusY As Double)
            Center = New PointContour(centerX, centerY)
            Me.RadiusX = radiusX : Me.RadiusY = radiusY
        End Sub
        Friend Overrides Function Outline() As GraphicsPath
            Dim p As New GraphicsPath
            p.AddEllipse(CSng(Center.X - RadiusX), CSng(Center.Y - RadiusY), CSng(2 * RadiusX), CSng(2 * RadiusY))
            Return p
        End Function
    End Class

    Public Class PolylineContour
        Inherits Shape
        Public Property Points As New Collection(Of PointContour)
        Friend Overrides Function Outline() As GraphicsPath
            Dim p As New GraphicsPath
            If Points.Count > 1 Then p.AddLines(Points.Select(Function(q) New PointF(CSng(q.X), CSng(q.Y))).ToArray())
            Return p
        End Function
    End Class

    ''' <summary>A circular arc; angles in degrees, clockwise on screen from the positive x axis.</summary>
    Public Class ArcContour
        Inherits Shape
        Public Property Center As New PointContour
        Public Property Radius As Double
        Public Property StartAngle As Double
        Public Property SweepAngle As Double
        Friend Overrides Function Outline() As GraphicsPath
            Dim p As New GraphicsPath
            Dim r = CSng(Math.Max(Radius, 0.5))
            p.AddArc(CSng(Center.X) - r, CSng(Center.Y) - r, 2 * r, 2 * r, CSng(StartAngle), CSng(SweepAngle))
            Return p
        End Function
    End Class

    Public Class Contour
        Public Enum ContourType
            Point = 0
            Line = 1
            Rectangle = 2
            Other = 3
        End Enum
        Public Enum ContoursChangedAction
            Added = 0
            Removed = 1
            Moved = 2
            ContourGeometryChanged = 3
        End Enum
        Public ReadOnly Property Shape As Shape
        Public ReadOnly Property Type As ContourType
            Get
                Return Shape.Kind
            End Get
        End Property
        Public Sub New(shape As Shape)
            Me.Shape = shape
        End Sub
    End Class

    Public Class Roi
        Friend Event Changed As EventHandler
        ''' <summary>The contours, in the order added.</summary>
        Public ReadOnly Property Item As New List(Of Contour)
        Public ReadOnly Property Count As Integer
            Get
                Return Item.Count
            End Get
        End Property
        Public Sub Add(shape As Shape)
            Item.Add(New Contour(shape))
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub
        Public Sub Clear()
            Item.Clear()
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub
    End Class

    Public Class Overlay
        Public Enum DrawingMode
            Frame = 0
            Fill = 1
        End Enum

        Private ReadOnly _items As New List(Of Tuple(Of Shape, Color, Boolean))
        Friend Version As Integer

        Public Sub Clear()
            SyncLock _items
                _items.Clear()
                Version += 1
            End SyncLock
        End Sub

        Private Sub Add(shape As Shape, color As Rgb32Value, fill As Boolean)
            Dim c = If(color Is Nothing, Drawing.Color.Red, color.Color)
            SyncLock _items
                _items.Add(Tuple.Create(shape, c, fill))
                Version += 1
            End SyncLock
        End Sub

        ' Shapes are kept as paths at the moment they are added, so later changes to the contour do not show.
        Private Sub AddPath(shape As Shape, color As Rgb32Value, fill As Boolean)
            Add(New PathShape(shape.Outline()), color, fill)
        End Sub

        Public Sub AddLine(line As LineContour, color As Rgb32Value)
            AddPath(line, color, False)
        End Sub
        Public Sub AddRectangle(rectangle As RectangleContour, color As Rgb32Value, Optional mode As DrawingMode = DrawingMode.Frame)
            AddPath(rectangle, color, mode = DrawingMode.Fill)
        End Sub
        Public Sub AddRotatedRectangle(rectangle As RotatedRectangleContour, Optional color As Rgb32Value = Nothing)
            AddPath(rectangle, color, False)
        End Sub
        Public Sub AddOval(oval As OvalContour, color As Rgb32Value, Optional mode As DrawingMode = DrawingMode.Frame)
            AddPath(oval, color, mode = DrawingMode.Fill)
        End Sub
        Public Sub AddArc(arc As ArcContour, color As Rgb32Value)
            AddPath(arc, color, False)
        End Sub
        Public Sub AddPolyline(polyline As PolylineContour, color As Rgb32Value)
            AddPath(polyline, color, False)
        End Sub
        Public Sub AddPoint(point As PointContour, color As Rgb32Value, symbol As PointContour.PointSymbolType)
            AddPath(New PointContour(point.X, point.Y, symbol), color, False)
        End Sub

        Friend Sub Paint(g As Graphics, penWidth As Single)
            Dim copy As Tuple(Of Shape, Color, Boolean)()
            SyncLock _items
                copy = _items.ToArray()
            End SyncLock
            For Each it In copy
                PaintShape(g, it.Item1, it.Item2, it.Item3, penWidth)
            Next
        End Sub

        Friend Shared Sub PaintShape(g As Graphics, shape As Shape, color As Color, fill As Boolean, penWidth As Single)
            Using p = shape.Outline(), pen As New Pen(color, penWidth)
                If fill Then
                    Using b As New SolidBrush(color)
                        g.FillPath(b, p)
                    End Using
                Else
                    g.DrawPath(pen, p)
                End If
            End Using
        End Sub

        Private Class PathShape
            Inherits Shape
            Private ReadOnly _path As GraphicsPath
            Public Sub New(path As GraphicsPath)
                _path = path
            End Sub
            Friend Overrides Function Outline() As GraphicsPath
                Return DirectCast(_path.Clone(), GraphicsPath)
            End Function
        End Class
    End Class

    Public Class OverlayCollection
        Public ReadOnly Property [Default] As New Overlay
    End Class

    ''' <summary>Grey pixels as a 2-D array indexed (row, column).</summary>
    Public Class PixelValue2D
        Public Property U8 As Byte(,)
        Public Sub New(u8 As Byte(,))
            Me.U8 = u8
        End Sub
    End Class

    Public Class VisionImage
        Implements IDisposable
        Private _bitmap As New Bitmap(1, 1, PixelFormat.Format32bppArgb)
        Private _width As Integer, _height As Integer
        Friend Version As Integer
        Public ReadOnly Property Overlays As New OverlayCollection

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

        Friend ReadOnly Property Bitmap As Bitmap
            Get
                Return _bitmap
            End Get
        End Property

        Private Sub Replace(bmp As Bitmap, w As Integer, h As Integer)
            Dim old = _bitmap
            _bitmap = bmp
            _width = w : _height = h
            Version += 1
            old.Dispose()
        End Sub

        ''' <summary>Shows a copy of the picture.</summary>
        Public Sub SetImage(image As Bitmap)
            Dim bmp As New Bitmap(image.Width, image.Height, PixelFormat.Format32bppArgb)
            Using g = Graphics.FromImage(bmp)
                g.DrawImage(image, New Rectangle(0, 0, image.Width, image.Height))
            End Using
            Replace(bmp, image.Width, image.Height)
        End Sub

        ''' <summary>A black image of this size.</summary>
        Public Sub SetSize(width As Integer, height As Integer)
            Dim bmp As New Bitmap(Math.Max(1, width), Math.Max(1, height), PixelFormat.Format32bppArgb)
            Using g = Graphics.FromImage(bmp)
                g.Clear(Color.Black)
            End Using
            Replace(bmp, Math.Max(0, width), Math.Max(0, height))
        End Sub

        Public Sub ArrayToImage(array As PixelValue2D)
            SetGray(array.U8)
        End Sub

        Public Sub ArrayToImage(array As NationalInstruments.Vision.PixelValue2D)
            SetGray(array.U8)
        End Sub

        Private Sub SetGray(a As Byte(,))
            Dim h = a.GetLength(0), w = a.GetLength(1)
            Dim bmp As New Bitmap(Math.Max(1, w), Math.Max(1, h), PixelFormat.Format32bppArgb)
            If w > 0 AndAlso h > 0 Then
                Dim data = bmp.LockBits(New Rectangle(0, 0, w, h), ImageLockMode.WriteOnly, PixelFormat.Format32bppArgb)
                Dim row(w - 1) As Integer
                For y = 0 To h - 1
                    For x = 0 To w - 1
                        Dim v As Integer = a(y, x)
                        row(x) = &HFF000000 Or (v << 16) Or (v << 8) Or v
                    Next
                    Runtime.InteropServices.Marshal.Copy(row, 0, data.Scan0 + y * data.Stride, w)
                Next
                bmp.UnlockBits(data)
            End If
            Replace(bmp, w, h)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Replace(New Bitmap(1, 1, PixelFormat.Format32bppArgb), 0, 0)
        End Sub
    End Class

    Public Class ImageViewer
        Inherits Control

        Public Enum ViewerTools
            Undefined = -1
            None = 0
            Pointer = 1
            Selection = 2
            ROI = 3
            Pan = 4
        End Enum

        Private _image As New VisionImage
        Private ReadOnly _roi As New Roi
        Private _zoom As Double = 1
        Private _fit As Boolean
        Private _pan As New PointF(0, 0)
        Private _down As Point?
        Private _panStart As PointF
        Private _dragged As PointContour
        Private ReadOnly _timer As New Timer With {.Interval = 100}
        Private _shown As Tuple(Of Integer, Integer)

        Public Event ImageMouseDown(sender As Object, e As MouseEventArgs)
        Public Event ImageMouseUp(sender As Object, e As MouseEventArgs)
        Public Event RoiChanged(sender As Object, e As Contour.ContoursChangedAction)
        Public Event ImageZoomed(sender As Object, zoom As Double)
        Public Event ZoomToFitChange(sender As Object, zoom As Double)

        Public Property ActiveTool As ViewerTools = ViewerTools.None
        Public Property BorderStyle As BorderStyle = BorderStyle.None
        Public Property LimitMinZoom As Boolean
        Public Property OverlayAutoDel As Boolean
        Public Property ShowImageInfo As Boolean

        Public Sub New()
            DoubleBuffered = True
            AddHandler _roi.Changed, Sub() Invalidate()
            AddHandler _timer.Tick, AddressOf PollImage
            _timer.Start()
        End Sub

        Public ReadOnly Property Image As VisionImage
            Get
                Return _image
            End Get
        End Property

        Public ReadOnly Property Roi As Roi
            Get
                Return _roi
            End Get
        End Property

        ''' <summary>The scale from image to screen pixels; below the fit scale when LimitMinZoom is set it is raised to it.</summary>
        Public Property Zoom As Double
            Get
                Return If(_fit, FitScale(), _zoom)
            End Get
            Set(value As Double)
                If _fit Then _pan = Origin()
                _zoom = If(LimitMinZoom, Math.Max(value, FitScale()), Math.Max(0.01, value))
                If _fit Then
                    _fit = False
                    RaiseEvent ZoomToFitChange(Me, _zoom)
                End If
                Invalidate()
                RaiseEvent ImageZoomed(Me, _zoom)
            End Set
        End Property

        Public Property ZoomToFit As Boolean
            Get
                Return _fit
            End Get
            Set(value As Boolean)
                If value = _fit Then Return
                _fit = value
                If value Then _pan = New PointF(0, 0) Else _zoom = FitScale()
                Invalidate()
                RaiseEvent ZoomToFitChange(Me, Zoom)
                RaiseEvent ImageZoomed(Me, Zoom)
            End Set
        End Property

        Public Sub OnRefreshImage()
            Invalidate()
        End Sub

        Private Function FitScale() As Double
            If _image.Width = 0 OrElse _image.Height = 0 OrElse ClientSize.Width = 0 OrElse ClientSize.Height = 0 Then Return 1
            Return Math.Min(ClientSize.Width / _image.Width, ClientSize.Height / _image.Height)
        End Function

        Private Function Origin() As PointF
            If _fit Then
                Dim z = FitScale()
                Return New PointF(CSng((ClientSize.Width - _image.Width * z) / 2), CSng((ClientSize.Height - _image.Height * z) / 2))
            End If
            Return _pan
        End Function

        Private Function ToImage(p As Point) As PointF
            Dim o = Origin()
            Return New PointF(CSng((p.X - o.X) / Zoom), CSng((p.Y - o.Y) / Zoom))
        End Function

        Private Sub PollImage(sender As Object, e As EventArgs)
            Dim v = Tuple.Create(_image.Version, _image.Overlays.Default.Version)
            If Not v.Equals(_shown) Then
                _shown = v
                Invalidate()
            End If
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Try
                Dim g = e.Graphics
                Dim o = Origin()
                Dim z = CSng(Zoom)
                g.TranslateTransform(o.X, o.Y)
                g.ScaleTransform(z, z)
                g.InterpolationMode = InterpolationMode.NearestNeighbor
                If _image.Width > 0 AndAlso _image.Height > 0 Then g.DrawImage(_image.Bitmap, 0, 0, _image.Width, _image.Height)
                _image.Overlays.Default.Paint(g, 1 / z)
                For Each c In _roi.Item
                    Overlay.PaintShape(g, c.Shape, Color.Lime, False, 1 / z)
                Next
            Catch ex As Exception
            End Try
            If BorderStyle <> BorderStyle.None Then ControlPaint.DrawBorder(e.Graphics, ClientRectangle, Color.Gray, ButtonBorderStyle.Solid)
        End Sub

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            Focus()
            _down = e.Location
            _panStart = Origin()
            _dragged = Nothing
            If ActiveTool <> ViewerTools.Pan AndAlso e.Button = MouseButtons.Left Then
                Dim p = ToImage(e.Location)
                Dim reach = 6 / Zoom
                _dragged = _roi.Item.Select(Function(c) TryCast(c.Shape, PointContour)).
                    Where(Function(q) q IsNot Nothing AndAlso Math.Abs(q.X - p.X) <= reach AndAlso Math.Abs(q.Y - p.Y) <= reach).FirstOrDefault()
            End If
            RaiseEvent ImageMouseDown(Me, e)
        End Sub

        Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            If Not _down.HasValue OrElse e.Button <> MouseButtons.Left Then Return
            If ActiveTool = ViewerTools.Pan Then
                If _fit Then _zoom = FitScale() : _fit = False
                _pan = New PointF(_panStart.X + e.X - _down.Value.X, _panStart.Y + e.Y - _down.Value.Y)
                Invalidate()
            ElseIf _dragged IsNot Nothing Then
                Dim p = ToImage(e.Location)
                _dragged.X = p.X : _dragged.Y = p.Y
                Invalidate()
                RaiseEvent RoiChanged(Me, Contour.ContoursChangedAction.Moved)
                RaiseEvent RoiChanged(Me, Contour.ContoursChangedAction.ContourGeometryChanged)
            End If
        End Sub

        Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
            MyBase.OnMouseUp(e)
            _down = Nothing
            _dragged = Nothing
            RaiseEvent ImageMouseUp(Me, e)
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then _timer.Dispose()
            MyBase.Dispose(disposing)
        End Sub
    End Class

End Namespace
