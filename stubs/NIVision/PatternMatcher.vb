' Stand-in for the pattern-matching engine of National Instruments Vision for .NET: plain normalised grey-level
' correlation (no rotation or scale), searched coarse to fine on image pyramids halved down to an 8-pixel template.

Namespace NationalInstruments.Vision

    Friend Module PatternMatcher

        Private Class Plane
            Public W As Integer, H As Integer
            Public P As Single()
            Public Function Half() As Plane
                Dim r As New Plane With {.W = W \ 2, .H = H \ 2}
                r.P = New Single(r.W * r.H - 1) {}
                For y = 0 To r.H - 1
                    For x = 0 To r.W - 1
                        Dim i = 2 * y * W + 2 * x
                        r.P(y * r.W + x) = (P(i) + P(i + 1) + P(i + W) + P(i + W + 1)) / 4
                    Next
                Next
                Return r
            End Function
        End Class

        ''' <summary>How many times a template can be halved and stay at least 8 pixels on each side.</summary>
        Public Function Levels(w As Integer, h As Integer) As Integer
            Dim l = 0
            While l < 4 AndAlso (w >> (l + 1)) >= 8 AndAlso (h >> (l + 1)) >= 8
                l += 1
            End While
            Return l
        End Function

        Private Function Crop(image As VisionImage, r As Rectangle) As Plane
            Dim p As New Plane With {.W = r.Width, .H = r.Height, .P = New Single(r.Width * r.Height - 1) {}}
            For y = 0 To r.Height - 1
                Array.Copy(image.Gray, (y + r.Top) * image.Width + r.Left, p.P, y * r.Width, r.Width)
            Next
            Return p
        End Function

        ''' <summary>Correlation coefficient of the template with the image window at (x, y).</summary>
        Private Function Score(img As Plane, tpl As Plane, tplZero As Single(), tplNorm As Double, x As Integer, y As Integer) As Double
            Dim s = 0.0, s2 = 0.0, st = 0.0
            For j = 0 To tpl.H - 1
                Dim row = (y + j) * img.W + x, trow = j * tpl.W
                For i = 0 To tpl.W - 1
                    Dim v As Double = img.P(row + i)
                    s += v : s2 += v * v : st += v * tplZero(trow + i)
                Next
            Next
            Dim n = tpl.W * tpl.H
            Dim var = s2 - s * s / n
            If var <= 0.000001 OrElse tplNorm <= 0.000001 Then Return 0
            Return st / Math.Sqrt(var) / tplNorm
        End Function

        Private Function ZeroMean(tpl As Plane, ByRef norm As Double) As Single()
            Dim mean = tpl.P.Average(Function(v) CDbl(v))
            Dim z(tpl.P.Length - 1) As Single
            norm = 0
            For i = 0 To z.Length - 1
                z(i) = CSng(tpl.P(i) - mean)
                norm += z(i) * z(i)
            Next
            norm = Math.Sqrt(norm)
            Return z
        End Function

        ''' <summary>Top-left corners (image pixels) and scores (0 to 1) of the best matches, best first.</summary>
        Public Function Find(image As VisionImage, region As Rectangle, template As VisionImage, count As Integer, minScore As Double) As List(Of Tuple(Of Integer, Integer, Double))
            Dim found As New List(Of Tuple(Of Integer, Integer, Double))
            If template.Width = 0 OrElse template.Height = 0 OrElse region.Width < template.Width OrElse region.Height < template.Height Then Return found
            Dim lv = Math.Min(Levels(template.Width, template.Height), Levels(region.Width, region.Height))
            Dim imgs As New List(Of Plane) From {Crop(image, region)}
            Dim tpls As New List(Of Plane) From {New Plane With {.W = template.Width, .H = template.Height, .P = template.Gray}}
            For l = 1 To lv
                imgs.Add(imgs(l - 1).Half())
                tpls.Add(tpls(l - 1).Half())
            Next
            Dim norms(lv) As Double, zeros(lv)() As Single
            For l = 0 To lv
                zeros(l) = ZeroMean(tpls(l), norms(l))
            Next

            ' Every position at the coarsest level; the best few (kept apart by half a template) go on.
            Dim top = imgs(lv), tt = tpls(lv)
            Dim cands As New List(Of Tuple(Of Integer, Integer, Double))
            For y = 0 To top.H - tt.H
                For x = 0 To top.W - tt.W
                    cands.Add(Tuple.Create(x, y, Score(top, tt, zeros(lv), norms(lv), x, y)))
                Next
            Next
            cands = Separate(cands, tt.W / 2, tt.H / 2, Math.Max(10, 4 * count))

            ' Each candidate is refined within two pixels at every finer level.
            Dim refined As New List(Of Tuple(Of Integer, Integer, Double))
            For Each c In cands
                Dim cx = c.Item1, cy = c.Item2, cs = c.Item3
                For l = lv - 1 To 0 Step -1
                    Dim im = imgs(l), tp = tpls(l)
                    Dim bx = cx * 2, by = cy * 2
                    cs = Double.MinValue
                    For y = Math.Max(0, by - 2) To Math.Min(im.H - tp.H, by + 2)
                        For x = Math.Max(0, bx - 2) To Math.Min(im.W - tp.W, bx + 2)
                            Dim s = Score(im, tp, zeros(l), norms(l), x, y)
                            If s > cs Then cs = s : cx = x : cy = y
                        Next
                    Next
                Next
                If cs >= minScore AndAlso cs > 0 Then refined.Add(Tuple.Create(cx + region.Left, cy + region.Top, cs))
            Next
            Return Separate(refined, template.Width / 2, template.Height / 2, count)
        End Function

        ''' <summary>The best entries, each at least dx or dy away from every better one kept.</summary>
        Private Function Separate(items As List(Of Tuple(Of Integer, Integer, Double)), dx As Double, dy As Double, count As Integer) As List(Of Tuple(Of Integer, Integer, Double))
            Dim kept As New List(Of Tuple(Of Integer, Integer, Double))
            For Each c In items.OrderByDescending(Function(t) t.Item3)
                If kept.Count >= count Then Exit For
                If kept.All(Function(k) Math.Abs(k.Item1 - c.Item1) >= dx OrElse Math.Abs(k.Item2 - c.Item2) >= dy) Then kept.Add(c)
            Next
            Return kept
        End Function

    End Module

End Namespace
