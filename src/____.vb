''' <summary>
''' Gives one indexer, Item(addr), that reads or writes a number in whichever storage area the Type
''' field selects, so one object stands for one area of many. For the eight word areas, DTType then
''' picks which typed member of the element at addr is used. The T, C, Max, Min, axis and encoder
''' types ignore DTType. Both fields are ReadOnly and set only by the constructor, so another
''' pairing needs another instance. The getter and setter repeat the same two-level dispatch, so a
''' new area or view must be added to both.
''' </summary>
Public Class WordClass
    ''' <summary>
    ''' Drives the outer Select Case in both accessors; a value matching none of its cases reads as
    ''' 0 and is ignored on write.
    ''' </summary>
    Public ReadOnly Type As Data_Type
    ''' <summary>
    ''' Chooses the typed member used on a word-area element; consulted only when Type is one of the
    ''' eight word areas.
    ''' </summary>
    Public ReadOnly DTType As DT_Type
    ''' <summary>
    ''' addr is passed unchanged as the index into the selected area, except for Max and Min where
    ''' it is scaled into a byte offset; no range check is made here, so bounds are left to the
    ''' indexed member.
    ''' </summary>
    Default Public Property Item(ByVal addr As Integer) As Object
        Get
            ' The result is boxed into Object, so the caller gets the runtime type of the chosen
            ' member, or an Integer 0 for any unhandled case.
            Select Case Type
                Case Data_Type.WX
                    Select Case DTType
                        ' All eight views read the same element, so one addr yields different
                        ' numbers depending on DTType.
                        Case DT_Type.U : Return PLC.WX(addr).U
                        Case DT_Type.S : Return PLC.WX(addr).S
                        Case DT_Type.D : Return PLC.WX(addr).D
                        Case DT_Type.L : Return PLC.WX(addr).L
                        Case DT_Type.ULng : Return PLC.WX(addr).ULng
                        Case DT_Type.Lng : Return PLC.WX(addr).Lng
                        Case DT_Type.F : Return PLC.WX(addr).F
                        Case DT_Type.DF : Return PLC.WX(addr).DF
                        ' A DTType outside the eight listed views reads as 0 instead of raising,
                        ' so a bad pairing looks the same as a stored zero.
                        Case Else : Return 0
                    End Select
                ' Same eight-way mapping as the WX case, applied to WY.
                Case Data_Type.WY
                    Select Case DTType
                        Case DT_Type.U : Return PLC.WY(addr).U
                        Case DT_Type.S : Return PLC.WY(addr).S
                        Case DT_Type.D : Return PLC.WY(addr).D
                        Case DT_Type.L : Return PLC.WY(addr).L
                        Case DT_Type.ULng : Return PLC.WY(addr).ULng
                        Case DT_Type.Lng : Return PLC.WY(addr).Lng
                        Case DT_Type.F : Return PLC.WY(addr).F
                        Case DT_Type.DF : Return PLC.WY(addr).DF
                        Case Else : Return 0
                    End Select
                Case Data_Type.WR
                    Select Case DTType
                        Case DT_Type.U : Return PLC.WR(addr).U
                        Case DT_Type.S : Return PLC.WR(addr).S
                        Case DT_Type.D : Return PLC.WR(addr).D
                        Case DT_Type.L : Return PLC.WR(addr).L
                        Case DT_Type.ULng : Return PLC.WR(addr).ULng
                        Case DT_Type.Lng : Return PLC.WR(addr).Lng
                        Case DT_Type.F : Return PLC.WR(addr).F
                        Case DT_Type.DF : Return PLC.WR(addr).DF
                        Case Else : Return 0
                    End Select
                ' WHR, WS, WL, DT and LW below repeat this mapping unchanged, with only the area
                ' name differing.
                Case Data_Type.WHR
                    Select Case DTType
                        Case DT_Type.U : Return PLC.WHR(addr).U
                        Case DT_Type.S : Return PLC.WHR(addr).S
                        Case DT_Type.D : Return PLC.WHR(addr).D
                        Case DT_Type.L : Return PLC.WHR(addr).L
                        Case DT_Type.ULng : Return PLC.WHR(addr).ULng
                        Case DT_Type.Lng : Return PLC.WHR(addr).Lng
                        Case DT_Type.F : Return PLC.WHR(addr).F
                        Case DT_Type.DF : Return PLC.WHR(addr).DF
                        Case Else : Return 0
                    End Select
                Case Data_Type.WS
                    Select Case DTType
                        Case DT_Type.U : Return PLC.WS(addr).U
                        Case DT_Type.S : Return PLC.WS(addr).S
                        Case DT_Type.D : Return PLC.WS(addr).D
                        Case DT_Type.L : Return PLC.WS(addr).L
                        Case DT_Type.ULng : Return PLC.WS(addr).ULng
                        Case DT_Type.Lng : Return PLC.WS(addr).Lng
                        Case DT_Type.F : Return PLC.WS(addr).F
                        Case DT_Type.DF : Return PLC.WS(addr).DF
                        Case Else : Return 0
                    End Select
                Case Data_Type.WL
                    Select Case DTType
                        Case DT_Type.U : Return PLC.WL(addr).U
                        Case DT_Type.S : Return PLC.WL(addr).S
                        Case DT_Type.D : Return PLC.WL(addr).D
                        Case DT_Type.L : Return PLC.WL(addr).L
                        Case DT_Type.ULng : Return PLC.WL(addr).ULng
                        Case DT_Type.Lng : Return PLC.WL(addr).Lng
                        Case DT_Type.F : Return PLC.WL(addr).F
                        Case DT_Type.DF : Return PLC.WL(addr).DF
                        Case Else : Return 0
                    End Select
                Case Data_Type.DT
                    Select Case DTType
                        Case DT_Type.U : Return PLC.DT(addr).U
                        Case DT_Type.S : Return PLC.DT(addr).S
                        Case DT_Type.D : Return PLC.DT(addr).D
                        Case DT_Type.L : Return PLC.DT(addr).L
                        Case DT_Type.ULng : Return PLC.DT(addr).ULng
                        Case DT_Type.Lng : Return PLC.DT(addr).Lng
                        Case DT_Type.F : Return PLC.DT(addr).F
                        Case DT_Type.DF : Return PLC.DT(addr).DF
                        Case Else : Return 0
                    End Select
                Case Data_Type.LW
                    Select Case DTType
                        Case DT_Type.U : Return PLC.LW(addr).U
                        Case DT_Type.S : Return PLC.LW(addr).S
                        Case DT_Type.D : Return PLC.LW(addr).D
                        Case DT_Type.L : Return PLC.LW(addr).L
                        Case DT_Type.ULng : Return PLC.LW(addr).ULng
                        Case DT_Type.Lng : Return PLC.LW(addr).Lng
                        Case DT_Type.F : Return PLC.LW(addr).F
                        Case DT_Type.DF : Return PLC.LW(addr).DF
                        Case Else : Return 0
                    End Select
                ' These cases select a named member of the element at addr directly; DTType has no
                ' effect.
                Case Data_Type.T_SV : Return PLC.T(addr).SV
                Case Data_Type.T_SV1 : Return PLC.T(addr).SV1
                Case Data_Type.T_EV : Return PLC.T(addr).EV
                Case Data_Type.C_SV : Return PLC.C(addr).SV
                Case Data_Type.C_EV : Return PLC.C(addr).EV
                ' Max values sit in SaveBase as consecutive 8-byte doubles from offset &H4EE5C, so
                ' addr 0 reads at &H4EE5C and addr 3 at &H4EE5C + 24 = &H4EE74.
                Case Data_Type.Max : Return PLC.SaveBase.ReadDouble(&H4EE5C + (addr * 8))
                ' Same 8-byte stride from &HCEE54; addr 2 reads at &HCEE54 + 16 = &HCEE64.
                Case Data_Type.Min : Return PLC.SaveBase.ReadDouble(&HCEE54 + (addr * 8))
                ' Axis readings come from XTControler.Card rather than PLC, with addr used as the
                ' axis index.
                Case Data_Type.Axis_Current_Speed
                    Return XTControler.Card.Axis(addr).Current_Speed
                Case Data_Type.Axis_Position
                    Return XTControler.Card.Axis(addr).Position
                Case Data_Type.EncoderPos
                    ' The second argument 1 / 1 evaluates to the Double 1.0; the setter passes the
                    ' same pair of arguments, so both accessors reach EncoderPos the same way.
                    Return XTControler.Card.Encoder(addr).EncoderPos(1, 1 / 1)
                Case Else
                    Return 0
            End Select
        End Get
        Set(value As Object)
            ' Mirrors the getter's dispatch; value arrives as Object, so any conversion to the
            ' member's type happens at the assignment itself.
            Select Case Type
                Case Data_Type.WX
                    ' A DTType outside the eight views matches no case here, so the write does
                    ' nothing.
                    Select Case DTType
                        Case DT_Type.U : PLC.WX(addr).U = value
                        Case DT_Type.S : PLC.WX(addr).S = value
                        Case DT_Type.D : PLC.WX(addr).D = value
                        Case DT_Type.L : PLC.WX(addr).L = value
                        Case DT_Type.ULng : PLC.WX(addr).ULng = value
                        Case DT_Type.Lng : PLC.WX(addr).Lng = value
                        Case DT_Type.F : PLC.WX(addr).F = value
                        Case DT_Type.DF : PLC.WX(addr).DF = value
                    End Select
                Case Data_Type.WY
                    Select Case DTType
                        Case DT_Type.U : PLC.WY(addr).U = value
                        Case DT_Type.S : PLC.WY(addr).S = value
                        Case DT_Type.D : PLC.WY(addr).D = value
                        Case DT_Type.L : PLC.WY(addr).L = value
                        Case DT_Type.ULng : PLC.WY(addr).ULng = value
                        Case DT_Type.Lng : PLC.WY(addr).Lng = value
                        Case DT_Type.F : PLC.WY(addr).F = value
                        Case DT_Type.DF : PLC.WY(addr).DF = value
                    End Select
                Case Data_Type.WR
                    Select Case DTType
                        Case DT_Type.U : PLC.WR(addr).U = value
                        Case DT_Type.S : PLC.WR(addr).S = value
                        Case DT_Type.D : PLC.WR(addr).D = value
                        Case DT_Type.L : PLC.WR(addr).L = value
                        Case DT_Type.ULng : PLC.WR(addr).ULng = value
                        Case DT_Type.Lng : PLC.WR(addr).Lng = value
                        Case DT_Type.F : PLC.WR(addr).F = value
                        Case DT_Type.DF : PLC.WR(addr).DF = value
                    End Select
                Case Data_Type.WHR
                    Select Case DTType
                        Case DT_Type.U : PLC.WHR(addr).U = value
                        Case DT_Type.S : PLC.WHR(addr).S = value
                        Case DT_Type.D : PLC.WHR(addr).D = value
                        Case DT_Type.L : PLC.WHR(addr).L = value
                        Case DT_Type.ULng : PLC.WHR(addr).ULng = value
                        Case DT_Type.Lng : PLC.WHR(addr).Lng = value
                        Case DT_Type.F : PLC.WHR(addr).F = value
                        Case DT_Type.DF : PLC.WHR(addr).DF = value
                    End Select
                Case Data_Type.WS
                    Select Case DTType
                        Case DT_Type.U : PLC.WS(addr).U = value
                        Case DT_Type.S : PLC.WS(addr).S = value
                        Case DT_Type.D : PLC.WS(addr).D = value
                        Case DT_Type.L : PLC.WS(addr).L = value
                        Case DT_Type.ULng : PLC.WS(addr).ULng = value
                        Case DT_Type.Lng : PLC.WS(addr).Lng = value
                        Case DT_Type.F : PLC.WS(addr).F = value
                        Case DT_Type.DF : PLC.WS(addr).DF = value
                    End Select
                Case Data_Type.WL
                    Select Case DTType
                        Case DT_Type.U : PLC.WL(addr).U = value
                        Case DT_Type.S : PLC.WL(addr).S = value
                        Case DT_Type.D : PLC.WL(addr).D = value
                        Case DT_Type.L : PLC.WL(addr).L = value
                        Case DT_Type.ULng : PLC.WL(addr).ULng = value
                        Case DT_Type.Lng : PLC.WL(addr).Lng = value
                        Case DT_Type.F : PLC.WL(addr).F = value
                        Case DT_Type.DF : PLC.WL(addr).DF = value
                    End Select
                Case Data_Type.DT
                    Select Case DTType
                        Case DT_Type.U : PLC.DT(addr).U = value
                        Case DT_Type.S : PLC.DT(addr).S = value
                        Case DT_Type.D : PLC.DT(addr).D = value
                        Case DT_Type.L : PLC.DT(addr).L = value
                        Case DT_Type.ULng : PLC.DT(addr).ULng = value
                        Case DT_Type.Lng : PLC.DT(addr).Lng = value
                        Case DT_Type.F : PLC.DT(addr).F = value
                        Case DT_Type.DF : PLC.DT(addr).DF = value
                    End Select
                Case Data_Type.LW
                    Select Case DTType
                        Case DT_Type.U : PLC.LW(addr).U = value
                        Case DT_Type.S : PLC.LW(addr).S = value
                        Case DT_Type.D : PLC.LW(addr).D = value
                        Case DT_Type.L : PLC.LW(addr).L = value
                        Case DT_Type.ULng : PLC.LW(addr).ULng = value
                        Case DT_Type.Lng : PLC.LW(addr).Lng = value
                        Case DT_Type.F : PLC.LW(addr).F = value
                        Case DT_Type.DF : PLC.LW(addr).DF = value
                    End Select
                ' Written straight to the named member; DTType is ignored, as in the getter.
                Case Data_Type.T_SV : PLC.T(addr).SV = value
                Case Data_Type.T_SV1 : PLC.T(addr).SV1 = value
                Case Data_Type.T_EV : PLC.T(addr).EV = value
                Case Data_Type.C_SV : PLC.C(addr).SV = value
                Case Data_Type.C_EV : PLC.C(addr).EV = value
                Case Data_Type.Max
                    ' CDbl makes the written value a Double at the same &H4EE5C + addr * 8 offset
                    ' the getter reads with ReadDouble, so writing then reading one addr returns
                    ' the stored Double.
                    PLC.SaveBase.Write(&H4EE5C + (addr * 8), CDbl(value))
                Case Data_Type.Min
                    PLC.SaveBase.Write(&HCEE54 + (addr * 8), CDbl(value))

                ' Among the card readings only the encoder is written; Axis_Current_Speed,
                ' Axis_Position and any other unlisted Type match no case and the assignment has
                ' no effect.
                Case Data_Type.EncoderPos : XTControler.Card.Encoder(addr).EncoderPos(1, 1 / 1) = value
            End Select
        End Set
    End Property
    ''' <summary>
    ''' Parameters share the field names, so Me. is needed to reach the ReadOnly fields, which can
    ''' only be assigned here.
    ''' </summary>
    Public Sub New(Type As Data_Type, DTType As DT_Type)
        Me.Type = Type : Me.DTType = DTType
    End Sub
End Class
''' <summary>
''' Reads per-program flag bits from the WR area: Type chooses the flag group and the indexer
''' argument the bit. Each program's words sit ten apart, and PLC.ProgramNum is read again on every
''' access.
''' </summary>
Public Class BitOtherClass
    ''' <summary>
    ''' Fixed by the constructor; its underlying Short value is added as a word offset for the first
    ''' four groups, so the enum order matters.
    ''' </summary>
    Private ReadOnly Type As TypeEnum
    Default Public Property Item(Num As Byte) As Boolean
        Get
            Select Case Type
                Case TypeEnum.Manual, TypeEnum.Auto, TypeEnum.Wait, TypeEnum.ALM_Flag
                    ' Manual, Auto, Wait and ALM_Flag each use one word at 902 + enum value +
                    ' ProgramNum * 10, and Num picks the bit in it; e.g. Wait (2) with ProgramNum
                    ' 3 reads word 934, bit Num.
                    Return PLC.WR(902 + Type + (PLC.ProgramNum * 10))(Num)
                Case TypeEnum.DoorClose
                    ' DoorClose bits run past one word: Num \ 16 steps the word up from 906 and
                    ' Num Mod 16 is the bit, so Num 20 with ProgramNum 1 reads word 906 + 1 + 10 =
                    ' 917, bit 4.
                    Return PLC.WR(906 + (Num \ 16) + (PLC.ProgramNum * 10))(Num Mod 16)
                Case Else
                    ' Any value outside the five named members, reachable only through a cast,
                    ' raises instead of returning False.
                    Throw New ArgumentException("未知标记位")
            End Select
        End Get
        Set(value As Boolean)
            Stop
        End Set
    End Property
    ''' <summary>
    ''' Members 0 to 3 are used as word offsets from 902, so reordering or inserting among them
    ''' changes which word each group reads.
    ''' </summary>
    Enum TypeEnum As Short
        Manual = 0
        Auto
        Wait
        ALM_Flag
        DoorClose
    End Enum
    Sub New(Type As TypeEnum)
        Me.Type = Type
    End Sub
End Class
