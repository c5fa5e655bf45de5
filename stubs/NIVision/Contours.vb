' Stand-in for National Instruments Vision for .NET (NationalInstruments.Vision): contours (shapes), the
' region of interest that holds them, and the overlay an image carries for display.
Imports System.Collections.ObjectModel
Imports System.Drawing.Drawing2D

Namespace NationalInstruments.Vision

    ''' <summary>Base of every contour; its outline as a path in image pixels serves drawing, masks and bounds.</summary>
    Public MustInherit Class Shape
        Friend MustOverride Function Copy() As Shape
        Friend MustOverride Function Outline() As GraphicsPath
        Friend Overridable ReadOnly Property Closed As Boolean
            Get
                Return True
            End Get
        End Property
        Friend Overridable Sub Move(dx As Double, dy As Double)
        End Sub
    End Class

    Public Class PointContour
        Inherits Shape
        Public Property X As Double
        Public Property Y As Double
        Public Sub New()
        End Sub
        Public Sub New(x As Double, y As Double)
            Me.X = x : Me.Y = y
        End Sub
        Public Sub Initialize(x As Double, y As Double)
            Me.X = x : Me.Y = y
        End Sub
        Friend Overrides Function Copy() As Shape
            Return New PointContour(X, Y)
        End Function
        Friend Overrides Function Outline() As GraphicsPath
            Dim p As New GraphicsPath
            p.AddLine(CSng(X - 3), CSng(Y), CSng(X + 3), CSng(Y))
            p.StartFigure()
            p.AddLine(CSng(X), CSng(Y - 3), CSng(X), CSng(Y + 3))
            Return p
        End Function
        Friend Overrides ReadOnly Property Closed As Boolean
            Get
                Return False
            End Get
        End Property
        Friend Overrides Sub Move(dx As Double, dy As Double)
            X += dx : Y += dy
        End Sub
    End Class

    Public Class LineContour
        Inherits Shape
        Public Property Start As New PointContour
        Public Property [End] As New PointContour
        Public Sub New()
        End Sub
        Public Sub New(start As PointContour, [end] As PointContour)
            Me.Start = New PointContour(start.X, start.Y)
            Me.End = New PointContour([end].X, [end].Y)
        End Sub
        Friend Overrides Function Copy() As Shape
            Return New LineContour(Start, [End])
        End Function
        Friend Overrides Function Outline() As GraphicsPath
            Dim p As New GraphicsPath
            p.AddLine(CSng(Start.X), CSng(Start.Y), CSng([End].X), CSng([End].Y))
            Return p
        End Function
        Friend Overrides ReadOnly Property Closed As Boolean
            Get
                Return False
            End Get
        End Property
        Friend Overrides Sub Move(dx As Double, dy As Double)
            Start.Move(dx, dy) : [End].Move(dx, dy)
        End Sub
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
        Friend Overrides Function Copy() As Shape
            Return New RectangleContour(Left, Top, Width, Height)
        End Function
        Friend Overrides Function Outline() As GraphicsPath
            Dim p As New GraphicsPath
            p.AddRectangle(New RectangleF(CSng(Left), CSng(Top), CSng(Width), CSng(Height)))
            Return p
        End Function
        Friend Overrides Sub Move(dx As Double, dy As Double)
            Left += dx : Top += dy
        End Sub
    End Class

    Public Class RotatedRectangleContour
        Inherits Shape
        Public Property Center As New PointContour
        Public Property Width As Double
        Public Property Height As Double
        ''' <summary>Degrees, counter-clockwise on screen.</summary>
        Public Property Angle As Double
        Friend Overrides Function Copy() As Shape
            Return New RotatedRectangleContour With {.Center = New PointContour(Center.X, Center.Y), .Width = Width, .Height = Height, .Angle = Angle}
        End Function
        Friend Overrides Function Outline() As GraphicsPath
            Dim p As New GraphicsPath
            p.AddRectangle(New RectangleF(CSng(Center.X - Width / 2), CSng(Center.Y - Height / 2), CSng(Width), CSng(Height)))
            Using m As New Matrix
                m.RotateAt(CSng(-Angle), New PointF(CSng(Center.X), CSng(Center.Y)))
                p.Transform(m)
            End Using
            Return p
        End Function
        Friend Overrides Sub Move(dx As Double, dy As Double)
            Center.Move(dx, dy)
        End Sub
    End Class

    Public Class OvalContour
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
        Friend Overrides Function Copy() As Shape
            Return New OvalContour(Left, Top, Width, Height)
        End Function
        Friend Overrides Function Outline() As GraphicsPath
            Dim p As New GraphicsPath
            p.AddEllipse(New RectangleF(CSng(Left), CSng(Top), CSng(Width), CSng(Height)))
            Return p
        End Function
        Friend Overrides Sub Move(dx As Double, dy As Double)
            Left += dx : Top += dy
        End Sub
    End Class

    Public Class AnnulusContour
        Inherits Shape
        Public Property Center As New PointContour
        Public Property InnerRadius As Double
        Public Property OuterRadius As Double
        ''' <summary>Degrees, counter-clockwise on screen from the positive x axis.</summary>
        Public Property StartAngle As Double
        Public Property EndAngle As Double
        Public Sub New()
        End Sub
        Public Sub New(center As PointContour, innerRadius As Double, outerRadius As Double, startAngle As Double, endAngle As Double)
            Me.Center = New PointContour(center.X, center.Y)
            Me.InnerRadius = innerRadius : Me.OuterRadius = outerRadius
            Me.StartAngle = startAngle : Me.EndAngle = endAngle
        End Sub
        Friend Overrides Function Copy() As Shape
            Return New AnnulusContour(Center, InnerRadius, OuterRadius, StartAngle, EndAngle)
        End Function
        Friend Overrides Function Outline() As GraphicsPath
            Dim sweep = EndAngle - StartAngle
            If sweep <= 0 Then sweep += 360
            Dim p As New GraphicsPath
            Dim ro = CSng(Math.Max(OuterRadius, 0.5)), ri = CSng(Math.Max(InnerRadius, 0.5))
            p.AddArc(CSng(Center.X) - ro, CSng(Center.Y) - ro, 2 * ro, 2 * ro, CSng(-StartAngle), CSng(-sweep))
            p.AddArc(CSng(Center.X) - ri, CSng(Center.Y) - ri, 2 * ri, 2 * ri, CSng(-StartAngle - sweep), CSng(sweep))
            p.CloseFigure()
            Return p
        End Function
        Friend Overrides Sub Move(dx As Double, dy As Double)
            Center.Move(dx, dy)
        End Sub
    End Class

    Public Class PolygonContour
        Inherits Shape
        Public Property Points As New Collection(Of PointContour)
        Public Sub New()
        End Sub
        Public Sub New(points As IEnumerable(Of PointContour))
            For Each p In points
                Me.Points.Add(New PointContour(p.X, p.Y))
            Next
        End Sub
        Friend Overrides Function Copy() As Shape
            Return New PolygonContour(Points)
        End Function
        Friend Overrides Function Outline() As GraphicsPath
            Dim p As New GraphicsPath
            If Points.Count > 1 Then p.AddPolygon(Points.Select(Function(q) New PointF(CSng(q.X), CSng(q.Y))).ToArray())
            Return p
        End Function
        Friend Overrides Sub Move(dx As Double, dy As Double)
            For Each p In Points
                p.Move(dx, dy)
            Next
        End Sub
    End Class

    Public Class PolylineContour
        Inherits Shape
        Public Property Points As New Collection(Of PointContour)
        Public Sub New()
        End Sub
        Public Sub New(points As IEnumerable(Of PointContour))
            For Each p In points
                Me.Points.Add(New PointContour(p.X, p.Y))
            Next
        End Sub
        Friend Overrides Function Copy() As Shape
            Return New PolylineContour(Points)
        End Function
        Friend Overrides Function Outline() As GraphicsPath
            Dim p As New GraphicsPath
            If Points.Count > 1 Then p.AddLines(Points.Select(Function(q) New PointF(CSng(q.X), CSng(q.Y))).ToArray())
            Return p
        End Function
        Friend Overrides ReadOnly Property Closed As Boolean
            Get
                Return False
            End Get
        End Property
        Friend Overrides Sub Move(dx As Double, dy As Double)
            For Each p In Points
                p.Move(dx, dy)
            Next
        End Sub
    End Class

    Public Class Contour
        Public Property Shape As Shape
        Public Sub New(shape As Shape)
            Me.Shape = shape
        End Sub
    End Class

    Public Class ContoursChangedEventArgs
        Inherits EventArgs
    End Class

    ''' <summary>A region of interest: an ordered list of contours drawn in one colour.</summary>
    Public Class Roi
        Implements IDisposable
        Private ReadOnly _items As New List(Of Contour)
        Friend Event Changed As EventHandler

        Public Property Color As Rgb32Value = Rgb32Value.GreenColor

        Default Public ReadOnly Property Item(index As Integer) As Contour
            Get
                Return _items(index)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return _items.Count
            End Get
        End Property

        Public Function Add(shape As Shape) As Contour
            Dim c As New Contour(shape)
            _items.Add(c)
            RaiseEvent Changed(Me, EventArgs.Empty)
            Return c
        End Function

        Public Sub Clear()
            _items.Clear()
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub

        Public Function GetBoundingRectangle() As RectangleContour
            If _items.Count = 0 Then Return New RectangleContour()
            Dim r = RectangleF.Empty
            For Each c In _items
                Using p = c.Shape.Outline()
                    Dim b = p.GetBounds()
                    r = If(r.IsEmpty, b, RectangleF.Union(r, b))
                End Using
            Next
            Return New RectangleContour(r.Left, r.Top, r.Width, r.Height)
        End Function

        Friend Sub Touch()
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            _items.Clear()
        End Sub
    End Class

    Public Enum DrawingMode
        DrawValue = 0
        PaintValue = 1
    End Enum

    Public Enum PointSymbolType
        Cross = 0
        Plus = 1
        Dot = 2
    End Enum

    Public Class PointSymbol
        Public Property Type As PointSymbolType
        Public Sub New()
        End Sub
        Public Sub New(type As PointSymbolType)
            Me.Type = type
        End Sub
    End Class

    Public Enum HorizontalTextAlignment
        Left = 0
        Center = 1
        Right = 2
    End Enum

    Public Class TextDecoration
        Public Property Bold As Boolean
    End Class

    Public Class OverlayTextOptions
        Public Property FontSize As Double = 12
        ''' <summary>Degrees, counter-clockwise.</summary>
        Public Property Angle As Double
        Public Property TextDecoration As New TextDecoration
        Public Property HorizontalAlignment As HorizontalTextAlignment = HorizontalTextAlignment.Left
    End Class

    ''' <summary>One thing drawn over the image: a shape (a copy of what was added) or a text.</summary>
    Friend Class OverlayItem
        Public Shape As Shape
        Public Color As Color
        Public Fill As Boolean
        Public Text As String
        Public At As PointF
        Public FontSize As Single
        Public Angle As Single
        Public Bold As Boolean
        Public Align As HorizontalTextAlignment
    End Class

    Public Class Overlay
        Friend ReadOnly Items As New List(Of OverlayItem)
        Friend Version As Integer

        Public Sub Clear()
            SyncLock Items
                Items.Clear()
                Version += 1
            End SyncLock
        End Sub

        Friend Sub CopyFrom(source As Overlay)
            Dim copy As OverlayItem()
            SyncLock source.Items
                copy = source.Items.ToArray()
            End SyncLock
            SyncLock Items
                Items.Clear()
                Items.AddRange(copy)
                Version += 1
            End SyncLock
        End Sub

        Private Sub AddShape(shape As Shape, color As Rgb32Value, mode As DrawingMode)
            SyncLock Items
                Items.Add(New OverlayItem With {.Shape = shape.Copy(), .Color = color.ToColor(), .Fill = mode = DrawingMode.PaintValue})
                Version += 1
            End SyncLock
        End Sub

        Public Sub AddLine(line As LineContour, color As Rgb32Value)
            AddShape(line, color, DrawingMode.DrawValue)
        End Sub
        Public Sub AddRectangle(rectangle As RectangleContour, color As Rgb32Value, Optional mode As DrawingMode = DrawingMode.DrawValue)
            AddShape(rectangle, color, mode)
        End Sub
        Public Sub AddOval(oval As OvalContour, color As Rgb32Value, Optional mode As DrawingMode = DrawingMode.DrawValue)
            AddShape(oval, color, mode)
        End Sub
        Public Sub AddPolygon(polygon As PolygonContour, color As Rgb32Value, Optional mode As DrawingMode = DrawingMode.DrawValue)
            AddShape(polygon, color, mode)
        End Sub
        Public Sub AddPolyline(polyline As PolylineContour, color As Rgb32Value)
            AddShape(polyline, color, DrawingMode.DrawValue)
        End Sub
        ''' <summary>
        ''' The symbol argument is ignored here, so every point is drawn as the same small plus from
        ''' PointContour.Outline, whereas the library draws the chosen symbol.
        ''' </summary>
        Public Sub AddPoints(points As Collection(Of PointContour), color As Rgb32Value, symbol As PointSymbol)
            For Each p In points
                AddShape(p, color, DrawingMode.DrawValue)
            Next
        End Sub
        ''' <summary>
        ''' The symbol argument is ignored here, so point contours in the roi get the same fixed
        ''' plus mark, whereas the library draws points with the given symbol.
        ''' </summary>
        Public Sub AddRoi(roi As Roi, Optional symbol As PointSymbol = Nothing)
            For i = 0 To roi.Count - 1
                AddShape(roi(i).Shape, roi.Color, DrawingMode.DrawValue)
            Next
        End Sub
        Public Sub AddText(text As String, location As PointContour, color As Rgb32Value, options As OverlayTextOptions)
            Dim o = If(options, New OverlayTextOptions)
            SyncLock Items
                Items.Add(New OverlayItem With {.Text = text, .At = New PointF(CSng(location.X), CSng(location.Y)), .Color = color.ToColor(),
                          .FontSize = CSng(Math.Max(1, o.FontSize)), .Angle = CSng(o.Angle), .Bold = o.TextDecoration.Bold, .Align = o.HorizontalAlignment})
                Version += 1
            End SyncLock
        End Sub

        ''' <summary>Draws the items on a graphics already scaled to image pixels.</summary>
        Friend Sub Paint(g As Graphics, penWidth As Single)
            Dim copy As OverlayItem()
            SyncLock Items
                copy = Items.ToArray()
            End SyncLock
            For Each it In copy
                If it.Shape IsNot Nothing Then
                    PaintShape(g, it.Shape, it.Color, it.Fill, penWidth)
                Else
                    Using f As New Font(FontFamily.GenericSansSerif, it.FontSize, If(it.Bold, FontStyle.Bold, FontStyle.Regular), GraphicsUnit.Pixel), b As New SolidBrush(it.Color)
                        Dim st = g.Save()
                        g.TranslateTransform(it.At.X, it.At.Y)
                        g.RotateTransform(-it.Angle)
                        Dim w = g.MeasureString(it.Text, f).Width
                        Dim dx = If(it.Align = HorizontalTextAlignment.Right, -w, If(it.Align = HorizontalTextAlignment.Center, -w / 2, 0))
                        g.DrawString(it.Text, f, b, dx, -it.FontSize)
                        g.Restore(st)
                    End Using
                End If
            Next
        End Sub

        Friend Shared Sub PaintShape(g As Graphics, shape As Shape, color As Color, fill As Boolean, penWidth As Single)
            Using p = shape.Outline(), pen As New Pen(color, penWidth)
                If fill AndAlso shape.Closed Then
                    Using b As New SolidBrush(color)
                        g.FillPath(b, p)
                    End Using
                Else
                    g.DrawPath(pen, p)
                End If
            End Using
        End Sub
    End Class

    Public Class OverlayCollection
        Public ReadOnly Property [Default] As New Overlay
    End Class

End Namespace
