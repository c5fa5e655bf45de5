' Stand-in for National Instruments Vision for .NET, Windows Forms part (NationalInstruments.Vision.WindowsForms):
' the ImageViewer control. It paints its image with the image's overlay and its region of interest, zooms,
' pans, lets the user draw an ROI contour with the active tool and raises the events the program handles.

Namespace NationalInstruments.Vision.WindowsForms

    <Flags>
    Public Enum ViewerTools
        None = 0
        Selection = 1
        Point = 2
        Line = 4
        Rectangle = 8
        Oval = 16
        Polygon = 32
        Freehand = 64
        Annulus = 128
        ZoomIn = 256
        ZoomOut = 512
        Pan = 1024
        Polyline = 2048
        FreehandLine = 4096
        RotatedRectangle = 8192
    End Enum

    Public Enum PaletteType
        Gray = 0
        Grayscale = 0
        Binary = 1
        Gradient = 2
        Rainbow = 3
        Temperature = 4
        User = 5
    End Enum

    Public Class ImageMouseEventArgs
        Inherits EventArgs
        Public ReadOnly Property Point As PointContour
        Public ReadOnly Property Button As MouseButtons
        Public Sub New(point As PointContour, button As MouseButtons)
            Me.Point = point
            Me.Button = button
        End Sub
    End Class

    Public Class ImageZoomedEventArgs
        Inherits EventArgs
    End Class

    ''' <summary>The zoom factors; changing one zooms the viewer.</summary>
    Public Class ZoomInfo
        Private ReadOnly _owner As ImageViewer
        Private _x As Double = 1, _y As Double = 1
        Friend Sub New(owner As ImageViewer)
            _owner = owner
        End Sub
        Public Property X As Double
            Get
                Return _x
            End Get
            Set(value As Double)
                _x = value
                _owner.ZoomSet()
            End Set
        End Property
        Public Property Y As Double
            Get
                Return _y
            End Get
            Set(value As Double)
                _y = value
                _owner.ZoomSet()
            End Set
        End Property
        Friend Sub Fit(z As Double)
            _x = z : _y = z
        End Sub
    End Class

    Public Class ImageViewer
        Inherits Control

        Private _image As New VisionImage
        Private ReadOnly _roi As New Roi
        Private _tool As ViewerTools = ViewerTools.Selection
        Private _fit As Boolean
        Private _pan As New PointF(0, 0)
        Private _down As Point?
        Private _drag As Shape
        Private _moved As Shape
        Private _panStart As PointF
        Private ReadOnly _timer As New Timer With {.Interval = 100}
        Private _shown As Tuple(Of VisionImage, Integer, Integer)

        Public Event ImageMouseDown(sender As Object, e As ImageMouseEventArgs)
        Public Event ImageMouseMove(sender As Object, e As ImageMouseEventArgs)
        Public Event ImageMouseUp(sender As Object, e As ImageMouseEventArgs)
        Public Event ImageZoomed(sender As Object, e As ImageZoomedEventArgs)
        Public Event RoiChanged(sender As Object, e As ContoursChangedEventArgs)
        Public Event ActiveToolChanged(sender As Object, e As EventArgs)

        Public ReadOnly Property ZoomInfo As ZoomInfo
        ''' <summary>
        ''' ToolsShown is only stored in this stub, which has no toolbar, whereas the NI viewer
        ''' shows the tools named here on its toolbar.
        ''' </summary>
        Public Property ToolsShown As ViewerTools = ViewerTools.Selection Or ViewerTools.Pan
        Public Property BorderStyle As BorderStyle = BorderStyle.None

        Public Sub New()
            ZoomInfo = New ZoomInfo(Me)
            DoubleBuffered = True
            BackColor = Color.Black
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

        ''' <summary>Shows another image object; changes made to it show here.</summary>
        Public Sub Attach(image As VisionImage)
            _image = If(image, New VisionImage)
            RefreshImage()
        End Sub

        Public Sub RefreshImage()
            If _fit Then ZoomInfo.Fit(FitScale())
            Invalidate()
        End Sub

        Public Property ActiveTool As ViewerTools
            Get
                Return _tool
            End Get
            Set(value As ViewerTools)
                If value = _tool Then Return
                _tool = value
                RaiseEvent ActiveToolChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property ZoomToFit As Boolean
            Get
                Return _fit
            End Get
            Set(value As Boolean)
                If value = _fit Then Return
                _fit = value
                If value Then
                    _pan = New PointF(0, 0)
                    ZoomInfo.Fit(FitScale())
                    RaiseEvent ImageZoomed(Me, New ImageZoomedEventArgs)
                End If
                Invalidate()
            End Set
        End Property

        Friend Sub ZoomSet()
            If _fit Then _pan = Origin()
            _fit = False
            Invalidate()
            RaiseEvent ImageZoomed(Me, New ImageZoomedEventArgs)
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

        Private Function ToImage(p As Point) As PointContour
            Dim o = Origin()
            Return New PointContour((p.X - o.X) / ZoomInfo.X, (p.Y - o.Y) / ZoomInfo.Y)
        End Function

        ''' <summary>The image mouse events come only while the pointer is over the image.</summary>
        Private Function OnImage(p As PointContour) As Boolean
            Return p.X >= 0 AndAlso p.Y >= 0 AndAlso p.X < _image.Width AndAlso p.Y < _image.Height
        End Function

        Private Sub PollImage(sender As Object, e As EventArgs)
            Dim v = Tuple.Create(_image, _image.Version, _image.Overlays.Default.Version)
            If Not v.Equals(_shown) Then
                _shown = v
                RefreshImage()
            End If
        End Sub

        Protected Overrides Sub OnResize(e As EventArgs)
            MyBase.OnResize(e)
            RefreshImage()
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Try
                Dim g = e.Graphics
                If _fit Then ZoomInfo.Fit(FitScale())
                Dim o = Origin()
                g.TranslateTransform(o.X, o.Y)
                g.ScaleTransform(CSng(ZoomInfo.X), CSng(ZoomInfo.Y))
                g.InterpolationMode = Drawing2D.InterpolationMode.NearestNeighbor
                If _image.Width > 0 AndAlso _image.Height > 0 Then
                    Using bmp = _image.ToBitmap()
                        g.DrawImage(bmp, 0, 0, _image.Width, _image.Height)
                    End Using
                End If
                Dim pw = CSng(1 / Math.Max(0.01, ZoomInfo.X))
                _image.Overlays.Default.Paint(g, pw)
                For i = 0 To _roi.Count - 1
                    Overlay.PaintShape(g, _roi(i).Shape, _roi.Color.ToColor(), False, pw)
                Next
                If _drag IsNot Nothing Then Overlay.PaintShape(g, _drag, _roi.Color.ToColor(), False, pw)
            Catch ex As Exception
            End Try
            If BorderStyle <> BorderStyle.None Then ControlPaint.DrawBorder(e.Graphics, ClientRectangle, Color.Gray, ButtonBorderStyle.Solid)
        End Sub

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            Focus()
            _down = e.Location
            _panStart = Origin()
            _moved = Nothing
            Dim p = ToImage(e.Location)
            If _tool = ViewerTools.Selection Then
                ' The last contour whose outline box (widened by a few screen pixels) holds the point.
                Dim reach = CSng(4 / Math.Max(0.01, ZoomInfo.X))
                For i = _roi.Count - 1 To 0 Step -1
                    Using o = _roi(i).Shape.Outline()
                        Dim b = o.GetBounds()
                        b.Inflate(reach, reach)
                        If b.Contains(CSng(p.X), CSng(p.Y)) Then _moved = _roi(i).Shape : Exit For
                    End Using
                Next
            End If
            If OnImage(p) Then RaiseEvent ImageMouseDown(Me, New ImageMouseEventArgs(p, e.Button))
        End Sub

        Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            Dim p = ToImage(e.Location)
            If _down.HasValue AndAlso e.Button = MouseButtons.Left Then
                Dim a = ToImage(_down.Value)
                Select Case _tool
                    Case ViewerTools.Pan
                        _fit = False
                        _pan = New PointF(_panStart.X + e.X - _down.Value.X, _panStart.Y + e.Y - _down.Value.Y)
                    Case ViewerTools.Selection
                        If _moved IsNot Nothing Then
                            _moved.Move(p.X - a.X, p.Y - a.Y)
                            _down = e.Location
                            _roi.Touch()
                            RaiseEvent RoiChanged(Me, New ContoursChangedEventArgs)
                        End If
                    Case Else
                        _drag = DrawnShape(a, p)
                End Select
                Invalidate()
            End If
            If OnImage(p) Then RaiseEvent ImageMouseMove(Me, New ImageMouseEventArgs(p, e.Button))
        End Sub

        Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
            MyBase.OnMouseUp(e)
            Dim p = ToImage(e.Location)
            If _down.HasValue AndAlso e.Button = MouseButtons.Left Then
                Dim s = If(_tool = ViewerTools.Point, p, _drag)
                If s IsNot Nothing Then
                    _roi.Add(s)
                    RaiseEvent RoiChanged(Me, New ContoursChangedEventArgs)
                End If
            End If
            _drag = Nothing
            _down = Nothing
            Invalidate()
            If OnImage(p) Then RaiseEvent ImageMouseUp(Me, New ImageMouseEventArgs(p, e.Button))
        End Sub

        ''' <summary>The contour the active tool makes from a drag between two image points.</summary>
        Private Function DrawnShape(a As PointContour, b As PointContour) As Shape
            Dim l = Math.Min(a.X, b.X), t = Math.Min(a.Y, b.Y), w = Math.Abs(b.X - a.X), h = Math.Abs(b.Y - a.Y)
            Select Case _tool
                Case ViewerTools.Line : Return New LineContour(a, b)
                Case ViewerTools.Rectangle : Return New RectangleContour(l, t, w, h)
                Case ViewerTools.Oval : Return New OvalContour(l, t, w, h)
                Case ViewerTools.RotatedRectangle : Return New RotatedRectangleContour With {.Center = New PointContour(l + w / 2, t + h / 2), .Width = w, .Height = h}
                Case ViewerTools.Annulus
                    Dim r = Math.Sqrt(w * w + h * h)
                    Return New AnnulusContour(a, r / 2, r, 0, 360)
                ' The polygon, freehand, polyline and freehand-line tools make no contour here,
                ' and neither do the zoom tools, so dragging or clicking with them adds nothing
                ' and zooms nothing. The NI viewer lets the user draw these shapes and zoom by
                ' clicking.
                Case Else : Return Nothing
            End Select
        End Function

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then _timer.Dispose()
            MyBase.Dispose(disposing)
        End Sub
    End Class

End Namespace
