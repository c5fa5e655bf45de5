''' <summary>
''' Exposes the panel's geometry as shared Double properties, each of which reads or writes one
''' element of PLC.DT on every access and keeps no copy of its own. PLC.DT is therefore the only
''' state, and a change made on either side shows up at once on the other. Lengths are stored in
''' PLC.DT multiplied by 100 and divided by 100 on the way out, while counts and mode values pass
''' through unscaled. Indexed properties for IC, FPC and AG entries find their element from a base
''' index plus a fixed stride per entry. Draw_MK reads these properties back to paint the panel
''' body, its four ITO edge strips, its ICs and its FPCs onto a bitmap.
''' </summary>
Public Class Panle
    ''' <summary>
    ''' Width uses element 0 and Length uses element 2, both through L, while Thickness and
    ''' DownThickness use elements 4 and 5 through S. No property here addresses element 1 or 3. For
    ''' example, setting Width to 12.34 stores 1234 in PLC.DT(0).L, and reading it back gives 1234 /
    ''' 100 = 12.34.
    ''' </summary>
    Public Shared Property Width As Double
        Get
            Return PLC.DT(0).L / 100
        End Get
        Set(value As Double)
            PLC.DT(0).L = value * 100
        End Set
    End Property
    Public Shared Property Length As Double
        Get
            Return PLC.DT(2).L / 100
        End Get
        Set(value As Double)
            PLC.DT(2).L = value * 100
        End Set
    End Property
    ''' <summary>
    ''' 厚度(TFT屏最大画幅外扩后的厚度)
    ''' </summary>
    Public Shared Property Thickness As Double
        Get
            Return PLC.DT(4).S / 100
        End Get
        Set(value As Double)
            PLC.DT(4).S = value * 100
        End Set
    End Property
    Public Shared Property DownThickness As Double
        Get
            Return PLC.DT(5).S / 100
        End Get
        Set(value As Double)
            PLC.DT(5).S = value * 100
        End Set
    End Property
    ''' <summary>
    ''' U  D 都一样
    ''' </summary>
    Public Shared MarkEx As Boolean

    ''' <summary>
    ''' MarkEx picks which block of PLC.DT the four mark coordinates use. When True they use
    ''' elements 100, 102, 104 and 106 through L, and when False elements 6 to 9 through S. MarkEx
    ''' is read on every access, so flipping it switches all four coordinates at once, and no values
    ''' are copied between the two blocks.
    ''' </summary>
    Public Shared Property Mark_X1 As Double
        Get
            If MarkEx Then
                Return PLC.DT(100).L / 100
            Else
                Return PLC.DT(6).S / 100
            End If

        End Get
        Set(value As Double)
            If MarkEx Then
                PLC.DT(100).L = value * 100
            Else
                PLC.DT(6).S = value * 100
            End If
        End Set
    End Property
    Public Shared Property Mark_Y1 As Double
        Get
            If MarkEx Then
                Return PLC.DT(102).L / 100
            Else
                Return PLC.DT(7).S / 100
            End If
        End Get
        Set(value As Double)
            If MarkEx Then
                PLC.DT(102).L = value * 100
            Else
                PLC.DT(7).S = value * 100
            End If
        End Set
    End Property
    Public Shared Property Mark_X2 As Double
        Get
            If MarkEx Then
                Return PLC.DT(104).L / 100
            Else
                Return PLC.DT(8).S / 100
            End If

        End Get
        Set(value As Double)
            If MarkEx Then
                PLC.DT(104).L = value * 100
            Else
                PLC.DT(8).S = value * 100
            End If

        End Set
    End Property
    Public Shared Property Mark_Y2 As Double
        Get
            If MarkEx Then
                Return PLC.DT(106).L / 100
            Else
                Return PLC.DT(9).S / 100
            End If

        End Get
        Set(value As Double)
            If MarkEx Then
                PLC.DT(106).L = value * 100
            Else
                PLC.DT(9).S = value * 100
            End If


        End Set
    End Property
    Public Shared Property ITO_U As Double
        Get
            Return PLC.DT(10).S / 100
        End Get
        Set(value As Double)
            PLC.DT(10).S = value * 100
        End Set
    End Property
    Public Shared Property ITO_D As Double
        Get
            Return PLC.DT(11).S / 100
        End Get
        Set(value As Double)
            PLC.DT(11).S = value * 100
        End Set
    End Property
    Public Shared Property ITO_L As Double
        Get
            Return PLC.DT(12).S / 100
        End Get
        Set(value As Double)
            PLC.DT(12).S = value * 100
        End Set
    End Property
    Public Shared Property ITO_R As Double
        Get
            Return PLC.DT(13).S / 100
        End Get
        Set(value As Double)
            PLC.DT(13).S = value * 100
        End Set
    End Property
    ''' <summary>
    ''' IC相关
    ''' </summary>
    Public Shared Property IC_Count As Short
        Get
            Return PLC.DT(14).S
        End Get
        Set(value As Short)
            PLC.DT(14).S = value
        End Set
    End Property
    ''' <summary>
    ''' Each IC entry takes four consecutive elements starting at 15, in the order X, Y, Width,
    ''' Height. Entry 0 uses 15 to 18, entry 1 uses 19 to 22, and entry 9 uses 51 to 54. Entry 10
    ''' would start at 55, the element FPC_Count uses.
    ''' </summary>
    Public Shared Property IC_X(ByVal Num As UShort) As Double
        Get
            Return PLC.DT(15 + Num * 4).S / 100
        End Get
        Set(value As Double)
            PLC.DT(15 + Num * 4).S = value * 100
        End Set
    End Property
    Public Shared Property IC_Y(ByVal Num As UShort) As Double
        Get
            Return PLC.DT(16 + Num * 4).S / 100
        End Get
        Set(value As Double)
            PLC.DT(16 + Num * 4).S = value * 100
        End Set
    End Property
    Public Shared Property IC_Width(ByVal Num As UShort) As Double
        Get
            Return PLC.DT(17 + Num * 4).S / 100
        End Get
        Set(value As Double)
            PLC.DT(17 + Num * 4).S = value * 100
        End Set
    End Property
    Public Shared Property IC_Height(ByVal Num As UShort) As Double
        Get
            Return PLC.DT(18 + Num * 4).S / 100
        End Get
        Set(value As Double)
            PLC.DT(18 + Num * 4).S = value * 100
        End Set
    End Property


    Public Shared Property FPC_Count As Short
        Get
            Return PLC.DT(55).S
        End Get
        Set(value As Short)
            PLC.DT(55).S = value
        End Set
    End Property
    ''' <summary>
    ''' A single FPC_Length in element 91 applies to every FPC entry. Draw_MK extends each FPC
    ''' upward by this amount from the centre point.
    ''' </summary>
    Public Shared Property FPC_Length As Double
        Get
            Return PLC.DT(91).S / 100
        End Get
        Set(value As Double)
            PLC.DT(91).S = value * 100
        End Set
    End Property

    ''' <summary>
    ''' Each FPC entry takes three elements starting at 56, in the order X, Width, ITOWidth. Entry 0
    ''' uses 56 to 58 and entry 7 uses 77 to 79. Entry 8 would start at 80, the element AG_Count
    ''' uses.
    ''' </summary>
    Public Shared Property FPC_X(ByVal Num As UShort) As Double
        Get
            Return PLC.DT(56 + Num * 3).S / 100
        End Get
        Set(value As Double)
            PLC.DT(56 + Num * 3).S = value * 100
        End Set
    End Property
    Public Shared Property FPC_Width(ByVal Num As UShort) As Double
        Get
            Return PLC.DT(57 + Num * 3).S / 100
        End Get
        Set(value As Double)
            PLC.DT(57 + Num * 3).S = value * 100
        End Set
    End Property
    Public Shared Property FPC_ITOWidth(ByVal Num As UShort) As Double
        Get
            Return PLC.DT(58 + Num * 3).S / 100
        End Get
        Set(value As Double)
            PLC.DT(58 + Num * 3).S = value * 100
        End Set
    End Property

    Public Shared Property AG_Count As Short
        Get
            Return PLC.DT(80).S
        End Get
        Set(value As Short)
            PLC.DT(80).S = value
        End Set
    End Property
    ''' <summary>
    ''' AG entries take two elements starting at 81, X then Y. Entry 4 uses 89 and 90, and entry 5
    ''' would reach 91, the element FPC_Length uses.
    ''' </summary>
    Public Shared Property AG_X(ByVal Num As UShort) As Double
        Get
            Return PLC.DT(81 + Num * 2).S / 100
        End Get
        Set(value As Double)
            PLC.DT(81 + Num * 2).S = value * 100
        End Set
    End Property
    Public Shared Property AG_Y(ByVal Num As UShort) As Double
        Get
            Return PLC.DT(82 + Num * 2).S / 100
        End Get
        Set(value As Double)
            PLC.DT(82 + Num * 2).S = value * 100
        End Set
    End Property


    ''' <summary>
    ''' The three mode properties keep their value unscaled in the U member of elements 97, 98 and
    ''' 99. Each access converts between that member and the Module1 enum type.
    ''' </summary>
    Public Shared Property AG_Mode As Module1.AG_Mode
        Get
            Return PLC.DT(97).U
        End Get
        Set(value As Module1.AG_Mode)
            PLC.DT(97).U = value
        End Set
    End Property
    Public Shared Property IC_Mode As Module1.ICFPC_Mode
        Get
            Return PLC.DT(98).U
        End Get
        Set(value As Module1.ICFPC_Mode)
            PLC.DT(98).U = value
        End Set
    End Property
    Public Shared Property FPC_Mode As Module1.ICFPC_Mode
        Get
            Return PLC.DT(99).U
        End Get
        Set(value As Module1.ICFPC_Mode)
            PLC.DT(99).U = value
        End Set
    End Property

    ''' <summary>
    ''' Paints the panel at Pos onto Bitmap, multiplying every position and size given in panel
    ''' units by scale to get pixels. Fills run in the order body, ITO strips, ICs, FPCs, so each
    ''' later fill covers whatever lies beneath it. Each fill opens and disposes its own Graphics on
    ''' Bitmap. Rectangle fields are Integer, so every scaled Double is rounded on assignment: Pos.X
    ''' 10.3 at scale 2 gives 20.6, which is stored as 21.
    ''' </summary>
    Public Shared Sub Draw_MK(ByVal scale As Double, ByVal Pos As PointF, ByVal CenPos As BaseStructure.XYPosition, ByRef Bitmap As Bitmap, Optional ByVal State As UnitObject.PanelState = UnitObject.PanelState.有)

        Dim Rect As Rectangle
        Dim pt As PointF

        ' Only states that compare greater than PanelState.无 draw anything; for 无 or lower the
        ' bitmap is left untouched. A state above 无 that no Case below lists gets no body fill but
        ' still gets its ITO, IC and FPC marks.
        If State > UnitObject.PanelState.无 Then    'OK NG

            Rect.X = Pos.X * scale
            Rect.Y = Pos.Y * scale
            Rect.Width = Width * scale
            Rect.Height = Length * scale
            ' The body colour follows the state: black for 有, royal blue for any of the four 检测完成
            ' states, powder blue for the six 完成 and 固化完成 glue states, red for NG and orange for
            ' OK.
            Select Case State
                Case UnitObject.PanelState.有
                    Using brush As New SolidBrush(Color.Black)
                        Using g As Graphics = Graphics.FromImage(Bitmap)
                            g.FillRectangle(brush, Rect)
                        End Using
                    End Using
                Case UnitObject.PanelState.检测完成, UnitObject.PanelState.背胶检测完成, UnitObject.PanelState.银胶检测完成, UnitObject.PanelState.正胶检测完成
                    Using brush As New SolidBrush(Color.RoyalBlue)
                        Using g As Graphics = Graphics.FromImage(Bitmap)
                            g.FillRectangle(brush, Rect)
                        End Using
                    End Using
                Case UnitObject.PanelState.背胶完成, UnitObject.PanelState.背胶固化完成, UnitObject.PanelState.银胶完成, UnitObject.PanelState.银胶固化完成, UnitObject.PanelState.正胶完成, UnitObject.PanelState.正胶固化完成
                    Using brush As New SolidBrush(Color.PowderBlue)
                        Using g As Graphics = Graphics.FromImage(Bitmap)
                            g.FillRectangle(brush, Rect)
                        End Using
                    End Using
                Case UnitObject.PanelState.NG
                    Using brush As New SolidBrush(Color.Red)
                        Using g As Graphics = Graphics.FromImage(Bitmap)
                            g.FillRectangle(brush, Rect)
                        End Using
                    End Using
                Case UnitObject.PanelState.OK
                    Using brush As New SolidBrush(Color.Orange)
                        Using g As Graphics = Graphics.FromImage(Bitmap)
                            g.FillRectangle(brush, Rect)
                        End Using
                    End Using
            End Select
            'ITO U
            Rect.X = Pos.X * scale
            Rect.Y = Pos.Y * scale
            Rect.Width = Width * scale
            Rect.Height = ITO_U * scale
            ' The 1-pixel minimum applies only when ITO_U is positive. A strip thinner than a
            ' pixel therefore stays visible, while an ITO_U of zero leaves a zero-height rectangle
            ' that fills nothing. The other three strips follow the same rule with their own ITO
            ' value.
            If Rect.Width < 1 And ITO_U > 0 Then
                Rect.Width = 1
            End If
            If Rect.Height < 1 And ITO_U > 0 Then
                Rect.Height = 1
            End If
            Using brush As New SolidBrush(Color.Green)
                Using g As Graphics = Graphics.FromImage(Bitmap)
                    g.FillRectangle(brush, Rect)
                End Using
            End Using
            'ITO L
            Rect.X = Pos.X * scale
            Rect.Y = Pos.Y * scale
            ' The left strip is anchored at the panel's left edge and spans the full Length, so it
            ' overlaps the top strip in the corner.
            Rect.Width = ITO_L * scale
            Rect.Height = Length * scale
            If Rect.Width < 1 And ITO_L > 0 Then
                Rect.Width = 1
            End If
            If Rect.Height < 1 And ITO_L > 0 Then
                Rect.Height = 1
            End If
            Using brush As New SolidBrush(Color.Green)
                Using g As Graphics = Graphics.FromImage(Bitmap)
                    g.FillRectangle(brush, Rect)
                End Using
            End Using
            'ITO D
            Rect.X = Pos.X * scale
            ' The bottom strip is placed so that it ends at the panel's lower edge. With Pos.Y 10,
            ' Length 50 and ITO_D 3 it starts at 57 and covers 57 to 60 before scaling.
            Rect.Y = (Pos.Y + Length - ITO_D) * scale
            Rect.Width = Width * scale
            Rect.Height = ITO_D * scale
            If Rect.Width < 1 And ITO_D > 0 Then
                Rect.Width = 1
            End If
            If Rect.Height < 1 And ITO_D > 0 Then
                Rect.Height = 1
            End If
            Using brush As New SolidBrush(Color.Green)
                Using g As Graphics = Graphics.FromImage(Bitmap)
                    g.FillRectangle(brush, Rect)
                End Using
            End Using
            'ITO R
            Rect.X = (Pos.X + Width - ITO_R) * scale
            ' The right strip starts ITO_R in from the right edge, mirroring the bottom strip. For
            ' example, Pos.X 10, Width 40 and ITO_R 2 give an X of 48 before scaling.
            Rect.Y = Pos.Y * scale
            Rect.Width = ITO_R * scale
            Rect.Height = Length * scale
            If Rect.Width < 1 And ITO_R > 0 Then
                Rect.Width = 1
            End If
            If Rect.Height < 1 And ITO_R > 0 Then
                Rect.Height = 1
            End If
            Using brush As New SolidBrush(Color.Green)
                Using g As Graphics = Graphics.FromImage(Bitmap)
                    g.FillRectangle(brush, Rect)
                End Using
            End Using
            'IC
            pt.X = Pos.X + CenPos.X
            ' IC and FPC positions are offsets from pt, which is the panel position shifted by
            ' CenPos, not offsets from the panel's top-left corner.
            pt.Y = Pos.Y + CenPos.Y
            If IC_Count > 0 Then
                ' Entry i reads elements 15 + 4 * i to 18 + 4 * i of PLC.DT through the indexed IC
                ' properties, so IC_Count decides how far into PLC.DT the loop reaches.
                For i As Integer = 0 To IC_Count - 1
                    Rect.X = (pt.X + IC_X(i)) * scale
                    Rect.Y = (pt.Y + IC_Y(i)) * scale
                    Rect.Width = IC_Width(i) * scale
                    Rect.Height = IC_Height(i) * scale
                    ' Unlike the ITO strips, ICs get the 1-pixel minimum unconditionally. An entry
                    ' with zero or negative size therefore still draws as at least one pixel.
                    If Rect.Width < 1 Then
                        Rect.Width = 1
                    End If
                    If Rect.Height < 1 Then
                        Rect.Height = 1
                    End If
                    Using brush As New SolidBrush(Color.WhiteSmoke)
                        Using g As Graphics = Graphics.FromImage(Bitmap)
                            g.FillRectangle(brush, Rect)
                        End Using
                    End Using
                Next
            End If
            'FPC
            pt.X = Pos.X + CenPos.X
            pt.Y = Pos.Y + CenPos.Y
            If FPC_Count > 0 Then
                For i As Integer = 0 To FPC_Count - 1
                    Rect.X = (pt.X + FPC_X(i)) * scale
                    ' Each FPC rectangle starts FPC_Length above pt.Y and reaches FPC_ITOWidth
                    ' below it. With pt.Y 25, FPC_Length 5 and FPC_ITOWidth 2 it spans 20 to 27
                    ' before scaling, a height of 7.
                    Rect.Y = (pt.Y - FPC_Length) * scale
                    Rect.Width = FPC_Width(i) * scale
                    Rect.Height = (FPC_ITOWidth(i) + FPC_Length) * scale
                    ' As with ICs, the 1-pixel minimum is unconditional, so an FPC entry with zero
                    ' size still leaves a single yellow pixel.
                    If Rect.Width < 1 Then
                        Rect.Width = 1
                    End If
                    If Rect.Height < 1 Then
                        Rect.Height = 1
                    End If
                    Using brush As New SolidBrush(Color.Yellow)
                        Using g As Graphics = Graphics.FromImage(Bitmap)
                            g.FillRectangle(brush, Rect)
                        End Using
                    End Using
                Next
            End If
        End If
    End Sub

End Class
