' Stand-in for the ITO path-generation library (TrajectoryAlgorithms.ITOAlgorithms). A plain
' replacement, not the original algorithm: DJ_ITO fills each ITO border strip of the product
' (top, right, bottom, left) with parallel lines no wider apart than DotMaxWidth, laid out
' back and forth, and cuts them where they cross a chip rectangle grown by its spares. Every
' straight piece is returned as its own run (isStart and isEnd both True).
' Coordinates: X grows to the right, Y grows upward; a top-left point is the highest, leftmost corner.
Imports System.Numerics

Namespace TrajectoryAlgorithms
    Public Class ITOAlgorithms
        Public Class Product
            Public Property Width As Single
            Public Property Length As Single
            Public Property WidthOfTop As Single
            Public Property WidthOfLeft As Single
            Public Property WidthOfRight As Single
            Public Property WidthOfBottom As Single
            Public Property TopLeftPoint As Vector2
        End Class

        Public Structure Rect
            Public topLeftPoint As Vector2
            Public width As Single
            Public length As Single
        End Structure

        Public Structure Segment
            Public Start As Vector2
            Public [End] As Vector2
            Public isStart As Boolean
            Public isEnd As Boolean
        End Structure

        ' spare holds the margins kept from the upper and lower edge of each strip ({Up, Down});
        ' leftRightSpare is kept from the left and right edges; the chip spares grow each rectangle.
        Public Shared Function DJ_ITO(product As Product, rects As List(Of Rect), spare As Double(), leftRightSpare As Double, icUpDownSpare As Double, icLeftRightSpare As Double, dotMaxWidth As Double, dotMaxWidthFailover As Double) As List(Of Segment)
            Dim result As New List(Of Segment)
            Dim up = If(spare IsNot Nothing AndAlso spare.Length > 0, spare(0), 0)
            Dim down = If(spare IsNot Nothing AndAlso spare.Length > 1, spare(1), 0)
            Dim left As Double = product.TopLeftPoint.X, top As Double = product.TopLeftPoint.Y
            Dim right = left + product.Width, bottom = top - product.Length
            ' Keep-out areas as {x0, x1, y0, y1}.
            Dim keepOut = If(rects, New List(Of Rect)).Select(Function(r) New Double() {
                r.topLeftPoint.X - icLeftRightSpare, r.topLeftPoint.X + r.width + icLeftRightSpare,
                r.topLeftPoint.Y - r.length - icUpDownSpare, r.topLeftPoint.Y + icUpDownSpare}).ToList()
            Dim lr = leftRightSpare, m = dotMaxWidth, f = dotMaxWidthFailover
            If product.WidthOfTop > 0 Then Fill(result, True, top - product.WidthOfTop + down, top - up, left + lr, right - lr, keepOut, m, f)
            If product.WidthOfRight > 0 Then Fill(result, False, right - product.WidthOfRight + lr, right - lr, bottom + product.WidthOfBottom + down, top - product.WidthOfTop - up, keepOut, m, f)
            If product.WidthOfBottom > 0 Then Fill(result, True, bottom + down, bottom + product.WidthOfBottom - up, left + lr, right - lr, keepOut, m, f)
            If product.WidthOfLeft > 0 Then Fill(result, False, left + lr, left + product.WidthOfLeft - lr, bottom + product.WidthOfBottom + down, top - product.WidthOfTop - up, keepOut, m, f)
            Return result
        End Function

        ' Lines run along one axis (X when horizontal) and are spread across the band on the other.
        Private Shared Sub Fill(result As List(Of Segment), horizontal As Boolean, acrossLo As Double, acrossHi As Double, alongLo As Double, alongHi As Double, keepOut As List(Of Double()), dotMaxWidth As Double, failover As Double)
            Dim band = acrossHi - acrossLo
            If band < 0 OrElse alongHi <= alongLo Then Return
            Dim n = If(dotMaxWidth <= 0 OrElse band <= dotMaxWidth + failover, 1, CInt(Math.Ceiling(band / dotMaxWidth)))
            For i = 0 To n - 1
                Dim across = acrossLo + band * (2 * i + 1) / (2 * n)
                Dim pieces As New List(Of Double()) From {New Double() {alongLo, alongHi}}
                For Each k In keepOut
                    Dim aLo = If(horizontal, k(0), k(2)), aHi = If(horizontal, k(1), k(3))
                    Dim cLo = If(horizontal, k(2), k(0)), cHi = If(horizontal, k(3), k(1))
                    If across < cLo OrElse across > cHi Then Continue For
                    Dim cut As New List(Of Double())
                    For Each p In pieces
                        If p(0) < aLo Then cut.Add(New Double() {p(0), Math.Min(p(1), aLo)})
                        If p(1) > aHi Then cut.Add(New Double() {Math.Max(p(0), aHi), p(1)})
                    Next
                    pieces = cut
                Next
                Dim forward = (i Mod 2 = 0)
                If Not forward Then pieces.Reverse()
                For Each p In pieces
                    If p(1) <= p(0) Then Continue For
                    Dim a = If(forward, p(0), p(1)), b = If(forward, p(1), p(0))
                    result.Add(New Segment With {.Start = Point(horizontal, a, across), .End = Point(horizontal, b, across), .isStart = True, .isEnd = True})
                Next
            Next
        End Sub

        Private Shared Function Point(horizontal As Boolean, along As Double, across As Double) As Vector2
            Return If(horizontal, New Vector2(CSng(along), CSng(across)), New Vector2(CSng(across), CSng(along)))
        End Function
    End Class
End Namespace
