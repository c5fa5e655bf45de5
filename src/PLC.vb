' Builds the display text for one stored value, chosen by three arguments. Type picks the source:
' one of eight word arrays (WX, WY, WR, WHR, WS, DT, WL, LW), the SV or EV member of the T or C
' arrays, an axis reading from XTControler.Card, or a double read from SaveBase at a fixed offset.
' DtType picks which member of a word entry is read and how many neighbouring words feed character
' mode. ShowMode picks binary, decimal, hexadecimal or character output. The code only reads these
' shared stores and never writes them. Every result then passes through one last step that
' replaces each "-" with a fullwidth minus.
Imports System.IO.Ports
Imports NationalInstruments.Vision.Acquisition.Imaqdx
Imports NationalInstruments.Vision.Common
Imports HalconDotNet
Imports NationalInstruments.Vision
Imports KTFun

Partial Public Class PLC

    ''' <summary>
    ''' Returns text for the entry at index Addr. The result comes from nested Select Case blocks:
    ''' Type, then ShowMode, then DtType. Each innermost branch assigns StrReturn once. Any
    ''' combination that no branch lists leaves the initial fallback text in place, and the caller
    ''' gets that text instead of an exception. DecimalPlaces has two uses. It scales integer
    ''' members before decimal formatting, and it is also the second argument to Format. Addr is
    ''' used directly as an array index, except in the axis cases, where only Addr Mod 100 matters.
    ''' </summary>
    Public Shared Function DataShowText([Type] As Module1.Data_Type, ShowMode As Module1.ShowModeEnum, DtType As Module1.DT_Type, DecimalPlaces As Integer, Addr As Integer) As String
        ' The fallback text "行情错误" is returned unchanged in several cases: a Type outside the
        ' listed cases, a ShowMode or DtType value that no inner Case names, and 字符 mode for the
        ' timer and counter cases. Code that compares the result against this literal depends on
        ' it staying identical.
        Dim StrReturn = "行情错误"
        ' Holds a copy of the result during the minus-replacement pass at the end; it is not used
        ' inside the branches.
        Dim tmp1 As String
        ' The outer dispatch. The eight word-array blocks share one layout: four ShowMode cases,
        ' each switching on DtType. A change to one array's formatting usually has to be repeated
        ' in the other seven blocks to keep the display consistent.
        Select Case [Type]
            ' Entries of WX expose several members: U, S, D, L, F, DF, ULng, Lng and a two-element
            ' Char. DtType decides which member is read in the numeric modes. In character mode it
            ' decides how many consecutive entries are joined.
            Case Data_Type.WX
                Select Case ShowMode
                    ' Binary mode hands the selected member to Module1.DEC_to_BIN. The text
                    ' format, including its width and its handling of negative values, comes
                    ' entirely from that helper.
                    Case Module1.ShowModeEnum.二进制
                        Select Case DtType
                            Case DT_Type.U
                                StrReturn = Module1.DEC_to_BIN(WX(Addr).U)
                            Case DT_Type.S
                                StrReturn = Module1.DEC_to_BIN(WX(Addr).S)
                            Case DT_Type.D
                                StrReturn = Module1.DEC_to_BIN(WX(Addr).D)
                            Case DT_Type.L
                                StrReturn = Module1.DEC_to_BIN(WX(Addr).L)
                            ' The F case reads the L member, not F. The binary text for F
                            ' therefore comes from the same member as the L case, and the
                            ' hexadecimal branch below makes the same choice.
                            Case DT_Type.F
                                StrReturn = Module1.DEC_to_BIN(WX(Addr).L)
                            ' DF likewise reads the Lng member, so DF and Lng give identical
                            ' binary text for the same entry.
                            Case DT_Type.DF
                                StrReturn = Module1.DEC_to_BIN(WX(Addr).Lng)
                            Case DT_Type.ULng
                                StrReturn = Module1.DEC_to_BIN(WX(Addr).ULng)
                            Case DT_Type.Lng
                                StrReturn = Module1.DEC_to_BIN(WX(Addr).Lng)
                        End Select
                    ' Decimal mode divides the integer members by 10 ^ DecimalPlaces before
                    ' formatting, so a stored integer is shown with an implied decimal point. For
                    ' example, U = 1234 with DecimalPlaces = 2 gives 12.34. DecimalPlaces = 0
                    ' divides by 1 and leaves the value as is, and a negative DecimalPlaces
                    ' multiplies instead (-1 turns 1234 into 12340).
                    Case Module1.ShowModeEnum.十进制
                        Select Case DtType
                            Case DT_Type.U
                                ' The `/` operator produces a Double even from integer members, so
                                ' the scaled value keeps its fraction before it reaches Format.
                                StrReturn = Format(WX(Addr).U / 10 ^ DecimalPlaces, DecimalPlaces)
                            Case DT_Type.S
                                ' A negative S value stays negative after scaling. For S = -250
                                ' and DecimalPlaces = 1, the quotient is -25, and the final loop
                                ' replaces its minus sign.
                                StrReturn = Format(WX(Addr).S / 10 ^ DecimalPlaces, DecimalPlaces)
                            Case DT_Type.D
                                StrReturn = Format(WX(Addr).D / 10 ^ DecimalPlaces, DecimalPlaces)
                            Case DT_Type.L
                                StrReturn = Format(WX(Addr).L / 10 ^ DecimalPlaces, DecimalPlaces)
                            ' F and DF are passed to Format without the 10 ^ DecimalPlaces
                            ' division, so only the integer members get the implied decimal point.
                            Case DT_Type.F
                                StrReturn = Format(WX(Addr).F, DecimalPlaces)
                            Case DT_Type.DF
                                StrReturn = Format(WX(Addr).DF, DecimalPlaces)
                            Case DT_Type.ULng
                                ' ULng and Lng follow the same scaling rule as the 16- and 32-bit
                                ' cases. For example, ULng = 500000 with DecimalPlaces = 3 gives
                                ' 500 before formatting.
                                StrReturn = Format(WX(Addr).ULng / 10 ^ DecimalPlaces, DecimalPlaces)
                            Case DT_Type.Lng
                                StrReturn = Format(WX(Addr).Lng / 10 ^ DecimalPlaces, DecimalPlaces)
                        End Select
                    ' Hexadecimal mode uses the VB Hex function on the same members the binary
                    ' branch uses. L and F share one Case and read L; Lng and DF share one and
                    ' read Lng.
                    Case Module1.ShowModeEnum.十六进制
                        Select Case DtType
                            Case DT_Type.U
                                ' Hex never emits a "-" sign, so hexadecimal text always passes
                                ' through the final minus-replacement loop unchanged.
                                StrReturn = Hex(WX(Addr).U)
                            Case DT_Type.S
                                StrReturn = Hex(WX(Addr).S)
                            Case DT_Type.D
                                StrReturn = Hex(WX(Addr).D)
                            Case DT_Type.L, DT_Type.F
                                StrReturn = Hex(WX(Addr).L)
                            Case DT_Type.ULng
                                StrReturn = Hex(WX(Addr).ULng)
                            Case DT_Type.Lng, DT_Type.DF
                                StrReturn = Hex(WX(Addr).Lng)
                        End Select
                    ' Character mode builds text from the two-element Char member of each entry,
                    ' always taking Char(1) before Char(0). When several entries are involved, the
                    ' highest index comes first and Addr itself comes last.
                    Case Module1.ShowModeEnum.字符
                        Select Case DtType
                            ' The U and S cases each read a single entry. With Char(1) = "A" and
                            ' Char(0) = "B", the result is "AB".
                            Case DT_Type.U
                                StrReturn = WX(Addr).Char(1) & WX(Addr).Char(0)
                            Case DT_Type.S
                                StrReturn = WX(Addr).Char(1) & WX(Addr).Char(0)
                            ' The D, L and F cases join two entries when a next one exists. For
                            ' Addr = 10 the order is WX(11).Char(1), WX(11).Char(0),
                            ' WX(10).Char(1), WX(10).Char(0). At the last index, Addr = WX.Length
                            ' - 1, only WX(Addr) is read, so no index past the end is touched.
                            Case DT_Type.D
                                If Addr < WX.Length - 1 Then StrReturn = WX(Addr + 1).Char(1) & WX(Addr + 1).Char(0) & WX(Addr).Char(1) & WX(Addr).Char(0) Else StrReturn = WX(Addr).Char(1) & WX(Addr).Char(0)
                            ' The L case uses the same two-entry rule and the same end-of-array
                            ' guard as D.
                            Case DT_Type.L
                                If Addr < WX.Length - 1 Then StrReturn = WX(Addr + 1).Char(1) & WX(Addr + 1).Char(0) & WX(Addr).Char(1) & WX(Addr).Char(0) Else StrReturn = WX(Addr).Char(1) & WX(Addr).Char(0)
                            ' F also reads two entries in this mode, even though its numeric modes
                            ' go through L or F.
                            Case DT_Type.F
                                If Addr < WX.Length - 1 Then StrReturn = WX(Addr + 1).Char(1) & WX(Addr + 1).Char(0) & WX(Addr).Char(1) & WX(Addr).Char(0) Else StrReturn = WX(Addr).Char(1) & WX(Addr).Char(0)
                            ' The four-entry cases compare Addr with the last three indexes. At
                            ' Length-1, Length-2 and Length-3 they read one, two or three entries.
                            ' For example, with Length = 100 and Addr = 98, the Length-2 case
                            ' joins entries 99 and 98. Every other Addr falls to Case Else, which
                            ' reads Addr through Addr+3, so that case needs Addr between 0 and
                            ' Length-4.
                            Case DT_Type.DF
                                Select Case Addr
                                    Case WX.Length - 1
                                        StrReturn = WX(Addr).Char(1) & WX(Addr).Char(0)
                                    Case WX.Length - 2
                                        StrReturn = WX(Addr + 1).Char(1) & WX(Addr + 1).Char(0) & WX(Addr).Char(1) & WX(Addr).Char(0)
                                    Case WX.Length - 3
                                        StrReturn = WX(Addr + 2).Char(1) & WX(Addr + 2).Char(0) & WX(Addr + 1).Char(1) & WX(Addr + 1).Char(0) & WX(Addr).Char(1) & WX(Addr).Char(0)
                                    Case Else
                                        ' Eight characters in total, highest entry first. For Addr
                                        ' = 0 the order is entries 3, 2, 1, 0, each contributing
                                        ' Char(1) then Char(0).
                                        StrReturn = WX(Addr + 3).Char(1) & WX(Addr + 3).Char(0) & WX(Addr + 2).Char(1) & WX(Addr + 2).Char(0) & WX(Addr + 1).Char(1) & WX(Addr + 1).Char(0) & WX(Addr).Char(1) & WX(Addr).Char(0)
                                End Select
                            ' ULng uses exactly the same four-entry clamping as DF, so near the
                            ' end of WX both produce the same shortened text.
                            Case DT_Type.ULng
                                Select Case Addr
                                    Case WX.Length - 1
                                        StrReturn = WX(Addr).Char(1) & WX(Addr).Char(0)
                                    Case WX.Length - 2
                                        StrReturn = WX(Addr + 1).Char(1) & WX(Addr + 1).Char(0) & WX(Addr).Char(1) & WX(Addr).Char(0)
                                    Case WX.Length - 3
                                        StrReturn = WX(Addr + 2).Char(1) & WX(Addr + 2).Char(0) & WX(Addr + 1).Char(1) & WX(Addr + 1).Char(0) & WX(Addr).Char(1) & WX(Addr).Char(0)
                                    Case Else
                                        StrReturn = WX(Addr + 3).Char(1) & WX(Addr + 3).Char(0) & WX(Addr + 2).Char(1) & WX(Addr + 2).Char(0) & WX(Addr + 1).Char(1) & WX(Addr + 1).Char(0) & WX(Addr).Char(1) & WX(Addr).Char(0)
                                End Select
                            ' Lng repeats the same clamping. For Addr = Length-3 it joins three
                            ' entries: Addr+2, Addr+1, Addr.
                            Case DT_Type.Lng
                                Select Case Addr
                                    Case WX.Length - 1
                                        StrReturn = WX(Addr).Char(1) & WX(Addr).Char(0)
                                    Case WX.Length - 2
                                        StrReturn = WX(Addr + 1).Char(1) & WX(Addr + 1).Char(0) & WX(Addr).Char(1) & WX(Addr).Char(0)
                                    Case WX.Length - 3
                                        StrReturn = WX(Addr + 2).Char(1) & WX(Addr + 2).Char(0) & WX(Addr + 1).Char(1) & WX(Addr + 1).Char(0) & WX(Addr).Char(1) & WX(Addr).Char(0)
                                    Case Else
                                        StrReturn = WX(Addr + 3).Char(1) & WX(Addr + 3).Char(0) & WX(Addr + 2).Char(1) & WX(Addr + 2).Char(0) & WX(Addr + 1).Char(1) & WX(Addr + 1).Char(0) & WX(Addr).Char(1) & WX(Addr).Char(0)
                                End Select
                        End Select
                End Select
            ' The WY block mirrors WX with WY substituted throughout. Its hexadecimal branch lists
            ' every DtType as a separate Case instead of grouping them, but F still reads L and DF
            ' still reads Lng, so its output matches the other arrays.
            Case Data_Type.WY
                Select Case ShowMode
                    Case Module1.ShowModeEnum.二进制
                        Select Case DtType
                            Case DT_Type.U
                                ' As with WX, the binary text comes from Module1.DEC_to_BIN,
                                ' applied to the member of WY that DtType selects.
                                StrReturn = Module1.DEC_to_BIN(WY(Addr).U)
                            Case DT_Type.S
                                StrReturn = Module1.DEC_to_BIN(WY(Addr).S)
                            Case DT_Type.D
                                StrReturn = Module1.DEC_to_BIN(WY(Addr).D)
                            Case DT_Type.L
                                StrReturn = Module1.DEC_to_BIN(WY(Addr).L)
                            Case DT_Type.F
                                ' As in every array block, F reads the L member in binary mode.
                                StrReturn = Module1.DEC_to_BIN(WY(Addr).L)
                            Case DT_Type.DF
                                StrReturn = Module1.DEC_to_BIN(WY(Addr).Lng)
                            Case DT_Type.ULng
                                StrReturn = Module1.DEC_to_BIN(WY(Addr).ULng)
                            Case DT_Type.Lng
                                StrReturn = Module1.DEC_to_BIN(WY(Addr).Lng)
                        End Select
                    Case Module1.ShowModeEnum.十进制
                        Select Case DtType
                            Case DT_Type.U
                                ' For example, a WY entry with U = 75 and DecimalPlaces = 1 is
                                ' scaled to 7.5 before Format is applied.
                                StrReturn = Format(WY(Addr).U / 10 ^ DecimalPlaces, DecimalPlaces)
                            Case DT_Type.S
                                StrReturn = Format(WY(Addr).S / 10 ^ DecimalPlaces, DecimalPlaces)
                            Case DT_Type.D
                                StrReturn = Format(WY(Addr).D / 10 ^ DecimalPlaces, DecimalPlaces)
                            Case DT_Type.L
                                StrReturn = Format(WY(Addr).L / 10 ^ DecimalPlaces, DecimalPlaces)
                            Case DT_Type.F
                                ' For the float members, DecimalPlaces reaches Format only; there
                                ' is no scaling.
                                StrReturn = Format(WY(Addr).F, DecimalPlaces)
                            Case DT_Type.DF
                                StrReturn = Format(WY(Addr).DF, DecimalPlaces)
                            Case DT_Type.ULng
                                StrReturn = Format(WY(Addr).ULng / 10 ^ DecimalPlaces, DecimalPlaces)
                            Case DT_Type.Lng
                                StrReturn = Format(WY(Addr).Lng / 10 ^ DecimalPlaces, DecimalPlaces)
                        End Select
                    Case Module1.ShowModeEnum.十六进制
                        Select Case DtType
                            Case DT_Type.U
                                StrReturn = Hex(WY(Addr).U)
                            Case DT_Type.S
                                StrReturn = Hex(WY(Addr).S)
                            Case DT_Type.D
                                StrReturn = Hex(WY(Addr).D)
                            Case DT_Type.L
                                StrReturn = Hex(WY(Addr).L)
                            ' This separate F case still reads L, which keeps hexadecimal text for
                            ' F identical to the L case.
                            Case DT_Type.F
                                StrReturn = Hex(WY(Addr).L)
                            ' This separate DF case reads Lng, the same member as the Lng case
                            ' below.
                            Case DT_Type.DF
                                StrReturn = Hex(WY(Addr).Lng)
                            Case DT_Type.ULng
                                StrReturn = Hex(WY(Addr).ULng)
                            Case DT_Type.Lng
                                StrReturn = Hex(WY(Addr).Lng)
                        End Select
                    ' Same character layout as WX: Char(1) before Char(0), higher index first.
                    Case Module1.ShowModeEnum.字符
                        Select Case DtType
                            Case DT_Type.U
                                StrReturn = WY(Addr).Char(1) & WY(Addr).Char(0)
                            Case DT_Type.S
                                StrReturn = WY(Addr).Char(1) & WY(Addr).Char(0)
                            Case DT_Type.D
                                ' The two-entry join is guarded against WY.Length - 1, so the last
                                ' entry of WY yields only its own two characters.
                                If Addr < WY.Length - 1 Then StrReturn = WY(Addr + 1).Char(1) & WY(Addr + 1).Char(0) & WY(Addr).Char(1) & WY(Addr).Char(0) Else StrReturn = WY(Addr).Char(1) & WY(Addr).Char(0)
                            Case DT_Type.L
                                If Addr < WY.Length - 1 Then StrReturn = WY(Addr + 1).Char(1) & WY(Addr + 1).Char(0) & WY(Addr).Char(1) & WY(Addr).Char(0) Else StrReturn = WY(Addr).Char(1) & WY(Addr).Char(0)
                            Case DT_Type.F
                                If Addr < WY.Length - 1 Then StrReturn = WY(Addr + 1).Char(1) & WY(Addr + 1).Char(0) & WY(Addr).Char(1) & WY(Addr).Char(0) Else StrReturn = WY(Addr).Char(1) & WY(Addr).Char(0)
                            Case DT_Type.DF
                                ' Four-entry clamping against WY.Length. Addr = WY.Length - 3
                                ' yields six characters from three entries.
                                Select Case Addr
                                    Case WY.Length - 1
                                        StrReturn = WY(Addr).Char(1) & WY(Addr).Char(0)
                                    Case WY.Length - 2
                                        StrReturn = WY(Addr + 1).Char(1) & WY(Addr + 1).Char(0) & WY(Addr).Char(1) & WY(Addr).Char(0)
                                    Case WY.Length - 3
                                        StrReturn = WY(Addr + 2).Char(1) & WY(Addr + 2).Char(0) & WY(Addr + 1).Char(1) & WY(Addr + 1).Char(0) & WY(Addr).Char(1) & WY(Addr).Char(0)
                                    Case Else
                                        StrReturn = WY(Addr + 3).Char(1) & WY(Addr + 3).Char(0) & WY(Addr + 2).Char(1) & WY(Addr + 2).Char(0) & WY(Addr + 1).Char(1) & WY(Addr + 1).Char(0) & WY(Addr).Char(1) & WY(Addr).Char(0)
                                End Select
                            Case DT_Type.ULng
                                Select Case Addr
                                    Case WY.Length - 1
                                        StrReturn = WY(Addr).Char(1) & WY(Addr).Char(0)
                                    Case WY.Length - 2
                                        StrReturn = WY(Addr + 1).Char(1) & WY(Addr + 1).Char(0) & WY(Addr).Char(1) & WY(Addr).Char(0)
                                    Case WY.Length - 3
                                        StrReturn = WY(Addr + 2).Char(1) & WY(Addr + 2).Char(0) & WY(Addr + 1).Char(1) & WY(Addr + 1).Char(0) & WY(Addr).Char(1) & WY(Addr).Char(0)
                                    Case Else
                                        StrReturn = WY(Addr + 3).Char(1) & WY(Addr + 3).Char(0) & WY(Addr + 2).Char(1) & WY(Addr + 2).Char(0) & WY(Addr + 1).Char(1) & WY(Addr + 1).Char(0) & WY(Addr).Char(1) & WY(Addr).Char(0)
                                End Select
                            Case DT_Type.Lng
                                Select Case Addr
                                    Case WY.Length - 1
                                        StrReturn = WY(Addr).Char(1) & WY(Addr).Char(0)
                                    Case WY.Length - 2
                                        StrReturn = WY(Addr + 1).Char(1) & WY(Addr + 1).Char(0) & WY(Addr).Char(1) & WY(Addr).Char(0)
                                    Case WY.Length - 3
                                        StrReturn = WY(Addr + 2).Char(1) & WY(Addr + 2).Char(0) & WY(Addr + 1).Char(1) & WY(Addr + 1).Char(0) & WY(Addr).Char(1) & WY(Addr).Char(0)
                                    Case Else
                                        StrReturn = WY(Addr + 3).Char(1) & WY(Addr + 3).Char(0) & WY(Addr + 2).Char(1) & WY(Addr + 2).Char(0) & WY(Addr + 1).Char(1) & WY(Addr + 1).Char(0) & WY(Addr).Char(1) & WY(Addr).Char(0)
                                End Select
                        End Select
                End Select

            ' The WR block follows the WX layout with WR as the source, including the grouped
            ' hexadecimal cases.
            Case Data_Type.WR
                Select Case ShowMode
                    Case Module1.ShowModeEnum.二进制
                        Select Case DtType
                            Case DT_Type.U
                                StrReturn = Module1.DEC_to_BIN(WR(Addr).U)
                            Case DT_Type.S
                                StrReturn = Module1.DEC_to_BIN(WR(Addr).S)
                            Case DT_Type.D
                                ' D in binary mode reads the D member of WR directly, as in the
                                ' other blocks.
                                StrReturn = Module1.DEC_to_BIN(WR(Addr).D)
                            Case DT_Type.L
                                StrReturn = Module1.DEC_to_BIN(WR(Addr).L)
                            Case DT_Type.F
                                StrReturn = Module1.DEC_to_BIN(WR(Addr).L)
                            Case DT_Type.DF
                                StrReturn = Module1.DEC_to_BIN(WR(Addr).Lng)
                            Case DT_Type.ULng
                                StrReturn = Module1.DEC_to_BIN(WR(Addr).ULng)
                            Case DT_Type.Lng
                                StrReturn = Module1.DEC_to_BIN(WR(Addr).Lng)
                        End Select
                    Case Module1.ShowModeEnum.十进制
                        Select Case DtType
                            Case DT_Type.U
                                ' For example, WR entry U = 3000 with DecimalPlaces = 3 is scaled
                                ' to 3 before formatting.
                                StrReturn = Format(WR(Addr).U / 10 ^ DecimalPlaces, DecimalPlaces)
                            Case DT_Type.S
                                StrReturn = Format(WR(Addr).S / 10 ^ DecimalPlaces, DecimalPlaces)
                            Case DT_Type.D
                                StrReturn = Format(WR(Addr).D / 10 ^ DecimalPlaces, DecimalPlaces)
                            Case DT_Type.L
                                StrReturn = Format(WR(Addr).L / 10 ^ DecimalPlaces, DecimalPlaces)
                            Case DT_Type.F
                                StrReturn = Format(WR(Addr).F, DecimalPlaces)
                            Case DT_Type.DF
                                StrReturn = Format(WR(Addr).DF, DecimalPlaces)
                            Case DT_Type.ULng
                                StrReturn = Format(WR(Addr).ULng / 10 ^ DecimalPlaces, DecimalPlaces)
                            Case DT_Type.Lng
                                StrReturn = Format(WR(Addr).Lng / 10 ^ DecimalPlaces, DecimalPlaces)
                        End Select
                    Case Module1.ShowModeEnum.十六进制
                        Select Case DtType
                            Case DT_Type.U
                                StrReturn = Hex(WR(Addr).U)
                            Case DT_Type.S
                                StrReturn = Hex(WR(Addr).S)
                            Case DT_Type.D
                                StrReturn = Hex(WR(Addr).D)
                            ' L and F share this case and both read WR(Addr).L.
                            Case DT_Type.L, DT_Type.F
                                StrReturn = Hex(WR(Addr).L)
                            Case DT_Type.ULng
                                StrReturn = Hex(WR(Addr).ULng)
                            ' Lng and DF share this case and both read WR(Addr).Lng.
                            Case DT_Type.Lng, DT_Type.DF
                                StrReturn = Hex(WR(Addr).Lng)
                        End Select
                    Case Module1.ShowModeEnum.字符
                        Select Case DtType
                            Case DT_Type.U
                                StrReturn = WR(Addr).Char(1) & WR(Addr).Char(0)
                            Case DT_Type.S
                                StrReturn = WR(Addr).Char(1) & WR(Addr).Char(0)
                            Case DT_Type.D
                                ' The two-entry character join for WR. At Addr = WR.Length - 1 the
                                ' Else part returns only that entry's characters.
                                If Addr < WR.Length - 1 Then StrReturn = WR(Addr + 1).Char(1) & WR(Addr + 1).Char(0) & WR(Addr).Char(1) & WR(Addr).Char(0) Else StrReturn = WR(Addr).Char(1) & WR(Addr).Char(0)
                            Case DT_Type.L
                                If Addr < WR.Length - 1 Then StrReturn = WR(Addr + 1).Char(1) & WR(Addr + 1).Char(0) & WR(Addr).Char(1) & WR(Addr).Char(0) Else StrReturn = WR(Addr).Char(1) & WR(Addr).Char(0)
                            Case DT_Type.F
                                If Addr < WR.Length - 1 Then StrReturn = WR(Addr + 1).Char(1) & WR(Addr + 1).Char(0) & WR(Addr).Char(1) & WR(Addr).Char(0) Else StrReturn = WR(Addr).Char(1) & WR(Addr).Char(0)
                            Case DT_Type.DF
                                ' Four-entry clamping for WR. Only indexes up to WR.Length - 4
                                ' give the full eight characters.
                                Select Case Addr
                                    Case WR.Length - 1
                                        StrReturn = WR(Addr).Char(1) & WR(Addr).Char(0)
                                    Case WR.Length - 2
                                        StrReturn = WR(Addr + 1).Char(1) & WR(Addr + 1).Char(0) & WR(Addr).Char(1) & WR(Addr).Char(0)
                                    Case WR.Length - 3
                                        StrReturn = WR(Addr + 2).Char(1) & WR(Addr + 2).Char(0) & WR(Addr + 1).Char(1) & WR(Addr + 1).Char(0) & WR(Addr).Char(1) & WR(Addr).Char(0)
                                    Case Else
                                        StrReturn = WR(Addr + 3).Char(1) & WR(Addr + 3).Char(0) & WR(Addr + 2).Char(1) & WR(Addr + 2).Char(0) & WR(Addr + 1).Char(1) & WR(Addr + 1).Char(0) & WR(Addr).Char(1) & WR(Addr).Char(0)
                                End Select
                            Case DT_Type.ULng
                                Select Case Addr
                                    Case WR.Length - 1
                                        StrReturn = WR(Addr).Char(1) & WR(Addr).Char(0)
                                    Case WR.Length - 2
                                        StrReturn = WR(Addr + 1).Char(1) & WR(Addr + 1).Char(0) & WR(Addr).Char(1) & WR(Addr).Char(0)
                                    Case WR.Length - 3
                                        StrReturn = WR(Addr + 2).Char(1) & WR(Addr + 2).Char(0) & WR(Addr + 1).Char(1) & WR(Addr + 1).Char(0) & WR(Addr).Char(1) & WR(Addr).Char(0)
                                    Case Else
                                        StrReturn = WR(Addr + 3).Char(1) & WR(Addr + 3).Char(0) & WR(Addr + 2).Char(1) & WR(Addr + 2).Char(0) & WR(Addr + 1).Char(1) & WR(Addr + 1).Char(0) & WR(Addr).Char(1) & WR(Addr).Char(0)
                                End Select
                            Case DT_Type.Lng
                                Select Case Addr
                                    Case WR.Length - 1
                                        StrReturn = WR(Addr).Char(1) & WR(Addr).Char(0)
                                    Case WR.Length - 2
                                        StrReturn = WR(Addr + 1).Char(1) & WR(Addr + 1).Char(0) & WR(Addr).Char(1) & WR(Addr).Char(0)
                                    Case WR.Length - 3
                                        StrReturn = WR(Addr + 2).Char(1) & WR(Addr + 2).Char(0) & WR(Addr + 1).Char(1) & WR(Addr + 1).Char(0) & WR(Addr).Char(1) & WR(Addr).Char(0)
                                    Case Else
                                        StrReturn = WR(Addr + 3).Char(1) & WR(Addr + 3).Char(0) & WR(Addr + 2).Char(1) & WR(Addr + 2).Char(0) & WR(Addr + 1).Char(1) & WR(Addr + 1).Char(0) & WR(Addr).Char(1) & WR(Addr).Char(0)
                                End Select
                        End Select
                End Select

            ' The WHR block has the same structure with WHR as the source.
            Case Data_Type.WHR
                Select Case ShowMode
                    Case Module1.ShowModeEnum.二进制
                        Select Case DtType
                            Case DT_Type.U
                                StrReturn = Module1.DEC_to_BIN(WHR(Addr).U)
                            Case DT_Type.S
                                StrReturn = Module1.DEC_to_BIN(WHR(Addr).S)
                            Case DT_Type.D
                                StrReturn = Module1.DEC_to_BIN(WHR(Addr).D)
                            Case DT_Type.L
                                StrReturn = Module1.DEC_to_BIN(WHR(Addr).L)
                            Case DT_Type.F
                                StrReturn = Module1.DEC_to_BIN(WHR(Addr).L)
                            Case DT_Type.DF
                                StrReturn = Module1.DEC_to_BIN(WHR(Addr).Lng)
                            Case DT_Type.ULng
                                StrReturn = Module1.DEC_to_BIN(WHR(Addr).ULng)
                            Case DT_Type.Lng
                                StrReturn = Module1.DEC_to_BIN(WHR(Addr).Lng)
                        End Select
                    Case Module1.ShowModeEnum.十进制
                        Select Case DtType
                            Case DT_Type.U
                                ' Decimal scaling is the same as in the other blocks. For example,
                                ' U = 5 with DecimalPlaces = 2 gives 0.05.
                                StrReturn = Format(WHR(Addr).U / 10 ^ DecimalPlaces, DecimalPlaces)
                            Case DT_Type.S
                                StrReturn = Format(WHR(Addr).S / 10 ^ DecimalPlaces, DecimalPlaces)
                            Case DT_Type.D
                                StrReturn = Format(WHR(Addr).D / 10 ^ DecimalPlaces, DecimalPlaces)
                            Case DT_Type.L
                                StrReturn = Format(WHR(Addr).L / 10 ^ DecimalPlaces, DecimalPlaces)
                            Case DT_Type.F
                                StrReturn = Format(WHR(Addr).F, DecimalPlaces)
                            Case DT_Type.DF
                                StrReturn = Format(WHR(Addr).DF, DecimalPlaces)
                            Case DT_Type.ULng
                                StrReturn = Format(WHR(Addr).ULng / 10 ^ DecimalPlaces, DecimalPlaces)
                            Case DT_Type.Lng
                                StrReturn = Format(WHR(Addr).Lng / 10 ^ DecimalPlaces, DecimalPlaces)
                        End Select
                    Case Module1.ShowModeEnum.十六进制
                        Select Case DtType
                            Case DT_Type.U
                                StrReturn = Hex(WHR(Addr).U)
                            Case DT_Type.S
                                StrReturn = Hex(WHR(Addr).S)
                            Case DT_Type.D
                                StrReturn = Hex(WHR(Addr).D)
                            ' Grouped hexadecimal cases: F shows the L member and DF shows the Lng
                            ' member.
                            Case DT_Type.L, DT_Type.F
                                StrReturn = Hex(WHR(Addr).L)
                            Case DT_Type.ULng
                                StrReturn = Hex(WHR(Addr).ULng)
                            Case DT_Type.Lng, DT_Type.DF
                                StrReturn = Hex(WHR(Addr).Lng)
                        End Select
                    Case Module1.ShowModeEnum.字符
                        Select Case DtType
                            Case DT_Type.U
                                StrReturn = WHR(Addr).Char(1) & WHR(Addr).Char(0)
                            Case DT_Type.S
                                StrReturn = WHR(Addr).Char(1) & WHR(Addr).Char(0)
                            Case DT_Type.D
                                ' Two entries are joined unless Addr is the last index of WHR.
                                If Addr < WHR.Length - 1 Then StrReturn = WHR(Addr + 1).Char(1) & WHR(Addr + 1).Char(0) & WHR(Addr).Char(1) & WHR(Addr).Char(0) Else StrReturn = WHR(Addr).Char(1) & WHR(Addr).Char(0)
                            Case DT_Type.L
                                If Addr < WHR.Length - 1 Then StrReturn = WHR(Addr + 1).Char(1) & WHR(Addr + 1).Char(0) & WHR(Addr).Char(1) & WHR(Addr).Char(0) Else StrReturn = WHR(Addr).Char(1) & WHR(Addr).Char(0)
                            Case DT_Type.F
                                If Addr < WHR.Length - 1 Then StrReturn = WHR(Addr + 1).Char(1) & WHR(Addr + 1).Char(0) & WHR(Addr).Char(1) & WHR(Addr).Char(0) Else StrReturn = WHR(Addr).Char(1) & WHR(Addr).Char(0)
                            Case DT_Type.DF
                                ' Clamped four-entry join for WHR. The three Case values follow
                                ' WHR.Length, so they shift if the array is resized.
                                Select Case Addr
                                    Case WHR.Length - 1
                                        StrReturn = WHR(Addr).Char(1) & WHR(Addr).Char(0)
                                    Case WHR.Length - 2
                                        StrReturn = WHR(Addr + 1).Char(1) & WHR(Addr + 1).Char(0) & WHR(Addr).Char(1) & WHR(Addr).Char(0)
                                    Case WHR.Length - 3
                                        StrReturn = WHR(Addr + 2).Char(1) & WHR(Addr + 2).Char(0) & WHR(Addr + 1).Char(1) & WHR(Addr + 1).Char(0) & WHR(Addr).Char(1) & WHR(Addr).Char(0)
                                    Case Else
                                        StrReturn = WHR(Addr + 3).Char(1) & WHR(Addr + 3).Char(0) & WHR(Addr + 2).Char(1) & WHR(Addr + 2).Char(0) & WHR(Addr + 1).Char(1) & WHR(Addr + 1).Char(0) & WHR(Addr).Char(1) & WHR(Addr).Char(0)
                                End Select
                            Case DT_Type.ULng
                                Select Case Addr
                                    Case WHR.Length - 1
                                        StrReturn = WHR(Addr).Char(1) & WHR(Addr).Char(0)
                                    Case WHR.Length - 2
                                        StrReturn = WHR(Addr + 1).Char(1) & WHR(Addr + 1).Char(0) & WHR(Addr).Char(1) & WHR(Addr).Char(0)
                                    Case WHR.Length - 3
                                        StrReturn = WHR(Addr + 2).Char(1) & WHR(Addr + 2).Char(0) & WHR(Addr + 1).Char(1) & WHR(Addr + 1).Char(0) & WHR(Addr).Char(1) & WHR(Addr).Char(0)
                                    Case Else
                                        StrReturn = WHR(Addr + 3).Char(1) & WHR(Addr + 3).Char(0) & WHR(Addr + 2).Char(1) & WHR(Addr + 2).Char(0) & WHR(Addr + 1).Char(1) & WHR(Addr + 1).Char(0) & WHR(Addr).Char(1) & WHR(Addr).Char(0)
                                End Select
                            Case DT_Type.Lng
                                Select Case Addr
                                    Case WHR.Length - 1
                                        StrReturn = WHR(Addr).Char(1) & WHR(Addr).Char(0)
                                    Case WHR.Length - 2
                                        StrReturn = WHR(Addr + 1).Char(1) & WHR(Addr + 1).Char(0) & WHR(Addr).Char(1) & WHR(Addr).Char(0)
                                    Case WHR.Length - 3
                                        StrReturn = WHR(Addr + 2).Char(1) & WHR(Addr + 2).Char(0) & WHR(Addr + 1).Char(1) & WHR(Addr + 1).Char(0) & WHR(Addr).Char(1) & WHR(Addr).Char(0)
                                    Case Else
                                        StrReturn = WHR(Addr + 3).Char(1) & WHR(Addr + 3).Char(0) & WHR(Addr + 2).Char(1) & WHR(Addr + 2).Char(0) & WHR(Addr + 1).Char(1) & WHR(Addr + 1).Char(0) & WHR(Addr).Char(1) & WHR(Addr).Char(0)
                                End Select
                        End Select
                End Select

            ' The WS block repeats the layout with WS as the source array.
            Case Data_Type.WS
                Select Case ShowMode
                    Case Module1.ShowModeEnum.二进制
                        Select Case DtType
                            Case DT_Type.U
                                StrReturn = Module1.DEC_to_BIN(WS(Addr).U)
                            Case DT_Type.S
                                StrReturn = Module1.DEC_to_BIN(WS(Addr).S)
                            Case DT_Type.D
                                StrReturn = Module1.DEC_to_BIN(WS(Addr).D)
                            Case DT_Type.L
                                StrReturn = Module1.DEC_to_BIN(WS(Addr).L)
                            Case DT_Type.F
                                StrReturn = Module1.DEC_to_BIN(WS(Addr).L)
                            Case DT_Type.DF
                                StrReturn = Module1.DEC_to_BIN(WS(Addr).Lng)
                            Case DT_Type.ULng
                                StrReturn = Module1.DEC_to_BIN(WS(Addr).ULng)
                            Case DT_Type.Lng
                                StrReturn = Module1.DEC_to_BIN(WS(Addr).Lng)
                        End Select
                    Case Module1.ShowModeEnum.十进制
                        Select Case DtType
                            Case DT_Type.U
                                StrReturn = Format(WS(Addr).U / 10 ^ DecimalPlaces, DecimalPlaces)
                            Case DT_Type.S
                                ' Signed S is scaled the same way. For example, S = -7 with
                                ' DecimalPlaces = 0 gives -7, whose minus the final loop converts.
                                StrReturn = Format(WS(Addr).S / 10 ^ DecimalPlaces, DecimalPlaces)
                            Case DT_Type.D
                                StrReturn = Format(WS(Addr).D / 10 ^ DecimalPlaces, DecimalPlaces)
                            Case DT_Type.L
                                StrReturn = Format(WS(Addr).L / 10 ^ DecimalPlaces, DecimalPlaces)
                            Case DT_Type.F
                                StrReturn = Format(WS(Addr).F, DecimalPlaces)
                            Case DT_Type.DF
                                StrReturn = Format(WS(Addr).DF, DecimalPlaces)
                            Case DT_Type.ULng
                                StrReturn = Format(WS(Addr).ULng / 10 ^ DecimalPlaces, DecimalPlaces)
                            Case DT_Type.Lng
                                StrReturn = Format(WS(Addr).Lng / 10 ^ DecimalPlaces, DecimalPlaces)
                        End Select
                    Case Module1.ShowModeEnum.十六进制
                        Select Case DtType
                            Case DT_Type.U
                                StrReturn = Hex(WS(Addr).U)
                            Case DT_Type.S
                                StrReturn = Hex(WS(Addr).S)
                            Case DT_Type.D
                                StrReturn = Hex(WS(Addr).D)
                            ' The hexadecimal grouping matches WX, WR and WHR.
                            Case DT_Type.L, DT_Type.F
                                StrReturn = Hex(WS(Addr).L)
                            Case DT_Type.ULng
                                StrReturn = Hex(WS(Addr).ULng)
                            Case DT_Type.Lng, DT_Type.DF
                                StrReturn = Hex(WS(Addr).Lng)
                        End Select
                    Case Module1.ShowModeEnum.字符
                        Select Case DtType
                            Case DT_Type.U
                                StrReturn = WS(Addr).Char(1) & WS(Addr).Char(0)
                            Case DT_Type.S
                                StrReturn = WS(Addr).Char(1) & WS(Addr).Char(0)
                            Case DT_Type.D
                                ' Two-entry character join for WS, guarded at the last index.
                                If Addr < WS.Length - 1 Then StrReturn = WS(Addr + 1).Char(1) & WS(Addr + 1).Char(0) & WS(Addr).Char(1) & WS(Addr).Char(0) Else StrReturn = WS(Addr).Char(1) & WS(Addr).Char(0)
                            Case DT_Type.L
                                If Addr < WS.Length - 1 Then StrReturn = WS(Addr + 1).Char(1) & WS(Addr + 1).Char(0) & WS(Addr).Char(1) & WS(Addr).Char(0) Else StrReturn = WS(Addr).Char(1) & WS(Addr).Char(0)
                            Case DT_Type.F
                                If Addr < WS.Length - 1 Then StrReturn = WS(Addr + 1).Char(1) & WS(Addr + 1).Char(0) & WS(Addr).Char(1) & WS(Addr).Char(0) Else StrReturn = WS(Addr).Char(1) & WS(Addr).Char(0)
                            Case DT_Type.DF
                                ' Four-entry join for WS, shortened to one, two or three entries
                                ' near the end of the array.
                                Select Case Addr
                                    Case WS.Length - 1
                                        StrReturn = WS(Addr).Char(1) & WS(Addr).Char(0)
                                    Case WS.Length - 2
                                        StrReturn = WS(Addr + 1).Char(1) & WS(Addr + 1).Char(0) & WS(Addr).Char(1) & WS(Addr).Char(0)
                                    Case WS.Length - 3
                                        StrReturn = WS(Addr + 2).Char(1) & WS(Addr + 2).Char(0) & WS(Addr + 1).Char(1) & WS(Addr + 1).Char(0) & WS(Addr).Char(1) & WS(Addr).Char(0)
                                    Case Else
                                        StrReturn = WS(Addr + 3).Char(1) & WS(Addr + 3).Char(0) & WS(Addr + 2).Char(1) & WS(Addr + 2).Char(0) & WS(Addr + 1).Char(1) & WS(Addr + 1).Char(0) & WS(Addr).Char(1) & WS(Addr).Char(0)
                                End Select
                            Case DT_Type.ULng
                                Select Case Addr
                                    Case WS.Length - 1
                                        StrReturn = WS(Addr).Char(1) & WS(Addr).Char(0)
                                    Case WS.Length - 2
                                        StrReturn = WS(Addr + 1).Char(1) & WS(Addr + 1).Char(0) & WS(Addr).Char(1) & WS(Addr).Char(0)
                                    Case WS.Length - 3
                                        StrReturn = WS(Addr + 2).Char(1) & WS(Addr + 2).Char(0) & WS(Addr + 1).Char(1) & WS(Addr + 1).Char(0) & WS(Addr).Char(1) & WS(Addr).Char(0)
                                    Case Else
                                        StrReturn = WS(Addr + 3).Char(1) & WS(Addr + 3).Char(0) & WS(Addr + 2).Char(1) & WS(Addr + 2).Char(0) & WS(Addr + 1).Char(1) & WS(Addr + 1).Char(0) & WS(Addr).Char(1) & WS(Addr).Char(0)
                                End Select
                            Case DT_Type.Lng
                                Select Case Addr
                                    Case WS.Length - 1
                                        StrReturn = WS(Addr).Char(1) & WS(Addr).Char(0)
                                    Case WS.Length - 2
                                        StrReturn = WS(Addr + 1).Char(1) & WS(Addr + 1).Char(0) & WS(Addr).Char(1) & WS(Addr).Char(0)
                                    Case WS.Length - 3
                                        StrReturn = WS(Addr + 2).Char(1) & WS(Addr + 2).Char(0) & WS(Addr + 1).Char(1) & WS(Addr + 1).Char(0) & WS(Addr).Char(1) & WS(Addr).Char(0)
                                    Case Else
                                        StrReturn = WS(Addr + 3).Char(1) & WS(Addr + 3).Char(0) & WS(Addr + 2).Char(1) & WS(Addr + 2).Char(0) & WS(Addr + 1).Char(1) & WS(Addr + 1).Char(0) & WS(Addr).Char(1) & WS(Addr).Char(0)
                                End Select
                        End Select
                End Select

            ' Data_Type.DT selects the array DT. DT_Type is a different enum that picks the member
            ' within an entry.
            Case Data_Type.DT
                Select Case ShowMode
                    Case Module1.ShowModeEnum.二进制
                        Select Case DtType
                            Case DT_Type.U
                                ' Binary text for DT entries, read through the U member here and
                                ' the other members in the following cases.
                                StrReturn = Module1.DEC_to_BIN(DT(Addr).U)
                            Case DT_Type.S
                                StrReturn = Module1.DEC_to_BIN(DT(Addr).S)
                            Case DT_Type.D
                                StrReturn = Module1.DEC_to_BIN(DT(Addr).D)
                            Case DT_Type.L
                                StrReturn = Module1.DEC_to_BIN(DT(Addr).L)
                            Case DT_Type.F
                                StrReturn = Module1.DEC_to_BIN(DT(Addr).L)
                            Case DT_Type.DF
                                StrReturn = Module1.DEC_to_BIN(DT(Addr).Lng)
                            Case DT_Type.ULng
                                StrReturn = Module1.DEC_to_BIN(DT(Addr).ULng)
                            Case DT_Type.Lng
                                StrReturn = Module1.DEC_to_BIN(DT(Addr).Lng)
                        End Select
                    Case Module1.ShowModeEnum.十进制
                        Select Case DtType
                            Case DT_Type.U
                                ' For example, DT entry U = 100 with DecimalPlaces = 2 gives 1
                                ' before formatting.
                                StrReturn = Format(DT(Addr).U / 10 ^ DecimalPlaces, DecimalPlaces)
                            Case DT_Type.S
                                StrReturn = Format(DT(Addr).S / 10 ^ DecimalPlaces, DecimalPlaces)
                            Case DT_Type.D
                                StrReturn = Format(DT(Addr).D / 10 ^ DecimalPlaces, DecimalPlaces)
                            Case DT_Type.L
                                StrReturn = Format(DT(Addr).L / 10 ^ DecimalPlaces, DecimalPlaces)
                            Case DT_Type.F
                                StrReturn = Format(DT(Addr).F, DecimalPlaces)
                            Case DT_Type.DF
                                StrReturn = Format(DT(Addr).DF, DecimalPlaces)
                            Case DT_Type.ULng
                                StrReturn = Format(DT(Addr).ULng / 10 ^ DecimalPlaces, DecimalPlaces)
                            Case DT_Type.Lng
                                StrReturn = Format(DT(Addr).Lng / 10 ^ DecimalPlaces, DecimalPlaces)
                        End Select
                    Case Module1.ShowModeEnum.十六进制
                        Select Case DtType
                            Case DT_Type.U
                                StrReturn = Hex(DT(Addr).U)
                            Case DT_Type.S
                                StrReturn = Hex(DT(Addr).S)
                            Case DT_Type.D
                                StrReturn = Hex(DT(Addr).D)
                            ' F reads the L member of DT, and DF (below) reads Lng, as in the
                            ' other blocks.
                            Case DT_Type.L, DT_Type.F
                                StrReturn = Hex(DT(Addr).L)
                            Case DT_Type.ULng
                                StrReturn = Hex(DT(Addr).ULng)
                            Case DT_Type.Lng, DT_Type.DF
                                StrReturn = Hex(DT(Addr).Lng)
                        End Select
                    Case Module1.ShowModeEnum.字符
                        Select Case DtType
                            Case DT_Type.U
                                StrReturn = DT(Addr).Char(1) & DT(Addr).Char(0)
                            Case DT_Type.S
                                StrReturn = DT(Addr).Char(1) & DT(Addr).Char(0)
                            Case DT_Type.D
                                ' Joins DT(Addr + 1) and DT(Addr) unless Addr is the final index
                                ' of DT.
                                If Addr < DT.Length - 1 Then StrReturn = DT(Addr + 1).Char(1) & DT(Addr + 1).Char(0) & DT(Addr).Char(1) & DT(Addr).Char(0) Else StrReturn = DT(Addr).Char(1) & DT(Addr).Char(0)
                            Case DT_Type.L
                                If Addr < DT.Length - 1 Then StrReturn = DT(Addr + 1).Char(1) & DT(Addr + 1).Char(0) & DT(Addr).Char(1) & DT(Addr).Char(0) Else StrReturn = DT(Addr).Char(1) & DT(Addr).Char(0)
                            Case DT_Type.F
                                If Addr < DT.Length - 1 Then StrReturn = DT(Addr + 1).Char(1) & DT(Addr + 1).Char(0) & DT(Addr).Char(1) & DT(Addr).Char(0) Else StrReturn = DT(Addr).Char(1) & DT(Addr).Char(0)
                            Case DT_Type.DF
                                ' Four-entry clamping for DT, against DT.Length.
                                Select Case Addr
                                    Case DT.Length - 1
                                        StrReturn = DT(Addr).Char(1) & DT(Addr).Char(0)
                                    Case DT.Length - 2
                                        StrReturn = DT(Addr + 1).Char(1) & DT(Addr + 1).Char(0) & DT(Addr).Char(1) & DT(Addr).Char(0)
                                    Case DT.Length - 3
                                        StrReturn = DT(Addr + 2).Char(1) & DT(Addr + 2).Char(0) & DT(Addr + 1).Char(1) & DT(Addr + 1).Char(0) & DT(Addr).Char(1) & DT(Addr).Char(0)
                                    Case Else
                                        StrReturn = DT(Addr + 3).Char(1) & DT(Addr + 3).Char(0) & DT(Addr + 2).Char(1) & DT(Addr + 2).Char(0) & DT(Addr + 1).Char(1) & DT(Addr + 1).Char(0) & DT(Addr).Char(1) & DT(Addr).Char(0)
                                End Select
                            Case DT_Type.ULng
                                Select Case Addr
                                    Case DT.Length - 1
                                        StrReturn = DT(Addr).Char(1) & DT(Addr).Char(0)
                                    Case DT.Length - 2
                                        StrReturn = DT(Addr + 1).Char(1) & DT(Addr + 1).Char(0) & DT(Addr).Char(1) & DT(Addr).Char(0)
                                    Case DT.Length - 3
                                        StrReturn = DT(Addr + 2).Char(1) & DT(Addr + 2).Char(0) & DT(Addr + 1).Char(1) & DT(Addr + 1).Char(0) & DT(Addr).Char(1) & DT(Addr).Char(0)
                                    Case Else
                                        StrReturn = DT(Addr + 3).Char(1) & DT(Addr + 3).Char(0) & DT(Addr + 2).Char(1) & DT(Addr + 2).Char(0) & DT(Addr + 1).Char(1) & DT(Addr + 1).Char(0) & DT(Addr).Char(1) & DT(Addr).Char(0)
                                End Select
                            Case DT_Type.Lng
                                Select Case Addr
                                    Case DT.Length - 1
                                        StrReturn = DT(Addr).Char(1) & DT(Addr).Char(0)
                                    Case DT.Length - 2
                                        StrReturn = DT(Addr + 1).Char(1) & DT(Addr + 1).Char(0) & DT(Addr).Char(1) & DT(Addr).Char(0)
                                    Case DT.Length - 3
                                        StrReturn = DT(Addr + 2).Char(1) & DT(Addr + 2).Char(0) & DT(Addr + 1).Char(1) & DT(Addr + 1).Char(0) & DT(Addr).Char(1) & DT(Addr).Char(0)
                                    Case Else
                                        StrReturn = DT(Addr + 3).Char(1) & DT(Addr + 3).Char(0) & DT(Addr + 2).Char(1) & DT(Addr + 2).Char(0) & DT(Addr + 1).Char(1) & DT(Addr + 1).Char(0) & DT(Addr).Char(1) & DT(Addr).Char(0)
                                End Select
                        End Select
                End Select

            ' The WL block repeats the same four-mode layout over WL.
            Case Data_Type.WL
                Select Case ShowMode
                    Case Module1.ShowModeEnum.二进制
                        Select Case DtType
                            Case DT_Type.U
                                StrReturn = Module1.DEC_to_BIN(WL(Addr).U)
                            Case DT_Type.S
                                StrReturn = Module1.DEC_to_BIN(WL(Addr).S)
                            Case DT_Type.D
                                StrReturn = Module1.DEC_to_BIN(WL(Addr).D)
                            Case DT_Type.L
                                StrReturn = Module1.DEC_to_BIN(WL(Addr).L)
                            Case DT_Type.F
                                StrReturn = Module1.DEC_to_BIN(WL(Addr).L)
                            Case DT_Type.DF
                                StrReturn = Module1.DEC_to_BIN(WL(Addr).Lng)
                            Case DT_Type.ULng
                                StrReturn = Module1.DEC_to_BIN(WL(Addr).ULng)
                            Case DT_Type.Lng
                                StrReturn = Module1.DEC_to_BIN(WL(Addr).Lng)
                        End Select
                    Case Module1.ShowModeEnum.十进制
                        Select Case DtType
                            Case DT_Type.U
                                ' For example, WL entry U = 42 with DecimalPlaces = 1 is scaled to
                                ' 4.2.
                                StrReturn = Format(WL(Addr).U / 10 ^ DecimalPlaces, DecimalPlaces)
                            Case DT_Type.S
                                StrReturn = Format(WL(Addr).S / 10 ^ DecimalPlaces, DecimalPlaces)
                            Case DT_Type.D
                                StrReturn = Format(WL(Addr).D / 10 ^ DecimalPlaces, DecimalPlaces)
                            Case DT_Type.L
                                StrReturn = Format(WL(Addr).L / 10 ^ DecimalPlaces, DecimalPlaces)
                            Case DT_Type.F
                                StrReturn = Format(WL(Addr).F, DecimalPlaces)
                            Case DT_Type.DF
                                StrReturn = Format(WL(Addr).DF, DecimalPlaces)
                            Case DT_Type.ULng
                                StrReturn = Format(WL(Addr).ULng / 10 ^ DecimalPlaces, DecimalPlaces)
                            Case DT_Type.Lng
                                StrReturn = Format(WL(Addr).Lng / 10 ^ DecimalPlaces, DecimalPlaces)
                        End Select
                    Case Module1.ShowModeEnum.十六进制
                        Select Case DtType
                            Case DT_Type.U
                                StrReturn = Hex(WL(Addr).U)
                            Case DT_Type.S
                                StrReturn = Hex(WL(Addr).S)
                            Case DT_Type.D
                                StrReturn = Hex(WL(Addr).D)
                            ' The hexadecimal grouping is the same as in the other blocks.
                            Case DT_Type.L, DT_Type.F
                                StrReturn = Hex(WL(Addr).L)
                            Case DT_Type.ULng
                                StrReturn = Hex(WL(Addr).ULng)
                            Case DT_Type.Lng, DT_Type.DF
                                StrReturn = Hex(WL(Addr).Lng)
                        End Select
                    Case Module1.ShowModeEnum.字符
                        Select Case DtType
                            Case DT_Type.U
                                StrReturn = WL(Addr).Char(1) & WL(Addr).Char(0)
                            Case DT_Type.S
                                StrReturn = WL(Addr).Char(1) & WL(Addr).Char(0)
                            Case DT_Type.D
                                ' Two-entry character join for WL, with the same last-index guard.
                                If Addr < WL.Length - 1 Then StrReturn = WL(Addr + 1).Char(1) & WL(Addr + 1).Char(0) & WL(Addr).Char(1) & WL(Addr).Char(0) Else StrReturn = WL(Addr).Char(1) & WL(Addr).Char(0)
                            Case DT_Type.L
                                If Addr < WL.Length - 1 Then StrReturn = WL(Addr + 1).Char(1) & WL(Addr + 1).Char(0) & WL(Addr).Char(1) & WL(Addr).Char(0) Else StrReturn = WL(Addr).Char(1) & WL(Addr).Char(0)
                            Case DT_Type.F
                                If Addr < WL.Length - 1 Then StrReturn = WL(Addr + 1).Char(1) & WL(Addr + 1).Char(0) & WL(Addr).Char(1) & WL(Addr).Char(0) Else StrReturn = WL(Addr).Char(1) & WL(Addr).Char(0)
                            Case DT_Type.DF
                                ' Four-entry character join for WL, shortened near WL.Length.
                                Select Case Addr
                                    Case WL.Length - 1
                                        StrReturn = WL(Addr).Char(1) & WL(Addr).Char(0)
                                    Case WL.Length - 2
                                        StrReturn = WL(Addr + 1).Char(1) & WL(Addr + 1).Char(0) & WL(Addr).Char(1) & WL(Addr).Char(0)
                                    Case WL.Length - 3
                                        StrReturn = WL(Addr + 2).Char(1) & WL(Addr + 2).Char(0) & WL(Addr + 1).Char(1) & WL(Addr + 1).Char(0) & WL(Addr).Char(1) & WL(Addr).Char(0)
                                    Case Else
                                        StrReturn = WL(Addr + 3).Char(1) & WL(Addr + 3).Char(0) & WL(Addr + 2).Char(1) & WL(Addr + 2).Char(0) & WL(Addr + 1).Char(1) & WL(Addr + 1).Char(0) & WL(Addr).Char(1) & WL(Addr).Char(0)
                                End Select
                            Case DT_Type.ULng
                                Select Case Addr
                                    Case WL.Length - 1
                                        StrReturn = WL(Addr).Char(1) & WL(Addr).Char(0)
                                    Case WL.Length - 2
                                        StrReturn = WL(Addr + 1).Char(1) & WL(Addr + 1).Char(0) & WL(Addr).Char(1) & WL(Addr).Char(0)
                                    Case WL.Length - 3
                                        StrReturn = WL(Addr + 2).Char(1) & WL(Addr + 2).Char(0) & WL(Addr + 1).Char(1) & WL(Addr + 1).Char(0) & WL(Addr).Char(1) & WL(Addr).Char(0)
                                    Case Else
                                        StrReturn = WL(Addr + 3).Char(1) & WL(Addr + 3).Char(0) & WL(Addr + 2).Char(1) & WL(Addr + 2).Char(0) & WL(Addr + 1).Char(1) & WL(Addr + 1).Char(0) & WL(Addr).Char(1) & WL(Addr).Char(0)
                                End Select
                            Case DT_Type.Lng
                                Select Case Addr
                                    Case WL.Length - 1
                                        StrReturn = WL(Addr).Char(1) & WL(Addr).Char(0)
                                    Case WL.Length - 2
                                        StrReturn = WL(Addr + 1).Char(1) & WL(Addr + 1).Char(0) & WL(Addr).Char(1) & WL(Addr).Char(0)
                                    Case WL.Length - 3
                                        StrReturn = WL(Addr + 2).Char(1) & WL(Addr + 2).Char(0) & WL(Addr + 1).Char(1) & WL(Addr + 1).Char(0) & WL(Addr).Char(1) & WL(Addr).Char(0)
                                    Case Else
                                        StrReturn = WL(Addr + 3).Char(1) & WL(Addr + 3).Char(0) & WL(Addr + 2).Char(1) & WL(Addr + 2).Char(0) & WL(Addr + 1).Char(1) & WL(Addr + 1).Char(0) & WL(Addr).Char(1) & WL(Addr).Char(0)
                                End Select
                        End Select
                End Select

            ' The LW block is the last word-array block and follows the same layout with LW as the
            ' source.
            Case Data_Type.LW
                Select Case ShowMode
                    Case Module1.ShowModeEnum.二进制
                        Select Case DtType
                            Case DT_Type.U
                                StrReturn = Module1.DEC_to_BIN(LW(Addr).U)
                            Case DT_Type.S
                                StrReturn = Module1.DEC_to_BIN(LW(Addr).S)
                            Case DT_Type.D
                                StrReturn = Module1.DEC_to_BIN(LW(Addr).D)
                            Case DT_Type.L
                                StrReturn = Module1.DEC_to_BIN(LW(Addr).L)
                            Case DT_Type.F
                                StrReturn = Module1.DEC_to_BIN(LW(Addr).L)
                            Case DT_Type.DF
                                StrReturn = Module1.DEC_to_BIN(LW(Addr).Lng)
                            Case DT_Type.ULng
                                StrReturn = Module1.DEC_to_BIN(LW(Addr).ULng)
                            Case DT_Type.Lng
                                StrReturn = Module1.DEC_to_BIN(LW(Addr).Lng)
                        End Select
                    Case Module1.ShowModeEnum.十进制
                        Select Case DtType
                            Case DT_Type.U
                                ' For example, LW entry U = 999 with DecimalPlaces = 0 is divided
                                ' by 1 and stays 999.
                                StrReturn = Format(LW(Addr).U / 10 ^ DecimalPlaces, DecimalPlaces)
                            Case DT_Type.S
                                StrReturn = Format(LW(Addr).S / 10 ^ DecimalPlaces, DecimalPlaces)
                            Case DT_Type.D
                                StrReturn = Format(LW(Addr).D / 10 ^ DecimalPlaces, DecimalPlaces)
                            Case DT_Type.L
                                StrReturn = Format(LW(Addr).L / 10 ^ DecimalPlaces, DecimalPlaces)
                            Case DT_Type.F
                                StrReturn = Format(LW(Addr).F, DecimalPlaces)
                            Case DT_Type.DF
                                StrReturn = Format(LW(Addr).DF, DecimalPlaces)
                            Case DT_Type.ULng
                                StrReturn = Format(LW(Addr).ULng / 10 ^ DecimalPlaces, DecimalPlaces)
                            Case DT_Type.Lng
                                StrReturn = Format(LW(Addr).Lng / 10 ^ DecimalPlaces, DecimalPlaces)
                        End Select
                    Case Module1.ShowModeEnum.十六进制
                        Select Case DtType
                            Case DT_Type.U
                                StrReturn = Hex(LW(Addr).U)
                            Case DT_Type.S
                                StrReturn = Hex(LW(Addr).S)
                            Case DT_Type.D
                                StrReturn = Hex(LW(Addr).D)
                            ' F and L share this case and both read the L member of LW.
                            Case DT_Type.L, DT_Type.F
                                StrReturn = Hex(LW(Addr).L)
                            Case DT_Type.ULng
                                StrReturn = Hex(LW(Addr).ULng)
                            Case DT_Type.Lng, DT_Type.DF
                                StrReturn = Hex(LW(Addr).Lng)
                        End Select
                    Case Module1.ShowModeEnum.字符
                        Select Case DtType
                            Case DT_Type.U
                                StrReturn = LW(Addr).Char(1) & LW(Addr).Char(0)
                            Case DT_Type.S
                                StrReturn = LW(Addr).Char(1) & LW(Addr).Char(0)
                            Case DT_Type.D
                                ' Joins LW(Addr + 1) and LW(Addr), or only LW(Addr) at the last
                                ' index.
                                If Addr < LW.Length - 1 Then StrReturn = LW(Addr + 1).Char(1) & LW(Addr + 1).Char(0) & LW(Addr).Char(1) & LW(Addr).Char(0) Else StrReturn = LW(Addr).Char(1) & LW(Addr).Char(0)
                            Case DT_Type.L
                                If Addr < LW.Length - 1 Then StrReturn = LW(Addr + 1).Char(1) & LW(Addr + 1).Char(0) & LW(Addr).Char(1) & LW(Addr).Char(0) Else StrReturn = LW(Addr).Char(1) & LW(Addr).Char(0)
                            Case DT_Type.F
                                If Addr < LW.Length - 1 Then StrReturn = LW(Addr + 1).Char(1) & LW(Addr + 1).Char(0) & LW(Addr).Char(1) & LW(Addr).Char(0) Else StrReturn = LW(Addr).Char(1) & LW(Addr).Char(0)
                            Case DT_Type.DF
                                ' Four-entry clamping for LW. Case Else reads up to LW(Addr + 3).
                                Select Case Addr
                                    Case LW.Length - 1
                                        StrReturn = LW(Addr).Char(1) & LW(Addr).Char(0)
                                    Case LW.Length - 2
                                        StrReturn = LW(Addr + 1).Char(1) & LW(Addr + 1).Char(0) & LW(Addr).Char(1) & LW(Addr).Char(0)
                                    Case LW.Length - 3
                                        StrReturn = LW(Addr + 2).Char(1) & LW(Addr + 2).Char(0) & LW(Addr + 1).Char(1) & LW(Addr + 1).Char(0) & LW(Addr).Char(1) & LW(Addr).Char(0)
                                    Case Else
                                        StrReturn = LW(Addr + 3).Char(1) & LW(Addr + 3).Char(0) & LW(Addr + 2).Char(1) & LW(Addr + 2).Char(0) & LW(Addr + 1).Char(1) & LW(Addr + 1).Char(0) & LW(Addr).Char(1) & LW(Addr).Char(0)
                                End Select
                            Case DT_Type.ULng
                                Select Case Addr
                                    Case LW.Length - 1
                                        StrReturn = LW(Addr).Char(1) & LW(Addr).Char(0)
                                    Case LW.Length - 2
                                        StrReturn = LW(Addr + 1).Char(1) & LW(Addr + 1).Char(0) & LW(Addr).Char(1) & LW(Addr).Char(0)
                                    Case LW.Length - 3
                                        StrReturn = LW(Addr + 2).Char(1) & LW(Addr + 2).Char(0) & LW(Addr + 1).Char(1) & LW(Addr + 1).Char(0) & LW(Addr).Char(1) & LW(Addr).Char(0)
                                    Case Else
                                        StrReturn = LW(Addr + 3).Char(1) & LW(Addr + 3).Char(0) & LW(Addr + 2).Char(1) & LW(Addr + 2).Char(0) & LW(Addr + 1).Char(1) & LW(Addr + 1).Char(0) & LW(Addr).Char(1) & LW(Addr).Char(0)
                                End Select
                            Case DT_Type.Lng
                                Select Case Addr
                                    Case LW.Length - 1
                                        StrReturn = LW(Addr).Char(1) & LW(Addr).Char(0)
                                    Case LW.Length - 2
                                        StrReturn = LW(Addr + 1).Char(1) & LW(Addr + 1).Char(0) & LW(Addr).Char(1) & LW(Addr).Char(0)
                                    Case LW.Length - 3
                                        StrReturn = LW(Addr + 2).Char(1) & LW(Addr + 2).Char(0) & LW(Addr + 1).Char(1) & LW(Addr + 1).Char(0) & LW(Addr).Char(1) & LW(Addr).Char(0)
                                    Case Else
                                        StrReturn = LW(Addr + 3).Char(1) & LW(Addr + 3).Char(0) & LW(Addr + 2).Char(1) & LW(Addr + 2).Char(0) & LW(Addr + 1).Char(1) & LW(Addr + 1).Char(0) & LW(Addr).Char(1) & LW(Addr).Char(0)
                                End Select
                        End Select
                End Select

            ' The timer and counter cases read one member, SV or EV, and ignore DtType entirely.
            ' Their 字符 case is empty, so character mode returns the fallback text.
            Case Data_Type.T_SV
                Select Case ShowMode
                    Case Module1.ShowModeEnum.字符
                    Case Module1.ShowModeEnum.二进制
                        StrReturn = Module1.DEC_to_BIN(T(Addr).SV)
                    Case Module1.ShowModeEnum.十进制
                        ' SV is scaled like the integer word members. For example, SV = 150 with
                        ' DecimalPlaces = 1 gives 15.
                        StrReturn = Format(T(Addr).SV / 10 ^ DecimalPlaces, DecimalPlaces)
                    Case Module1.ShowModeEnum.十六进制
                        StrReturn = Hex(T(Addr).SV)
                End Select

            ' Same four-mode handling as T_SV, reading the EV member of T(Addr).
            Case Data_Type.T_EV
                Select Case ShowMode
                    Case Module1.ShowModeEnum.字符
                    Case Module1.ShowModeEnum.二进制
                        StrReturn = Module1.DEC_to_BIN(T(Addr).EV)
                    Case Module1.ShowModeEnum.十进制
                        ' EV = 37 with DecimalPlaces = 2 gives 0.37 before formatting.
                        StrReturn = Format(T(Addr).EV / 10 ^ DecimalPlaces, DecimalPlaces)
                    Case Module1.ShowModeEnum.十六进制
                        StrReturn = Hex(T(Addr).EV)
                End Select

            ' Counter setting: the same handling as T_SV, applied to C(Addr).SV.
            Case Data_Type.C_SV
                Select Case ShowMode
                    Case Module1.ShowModeEnum.字符
                    Case Module1.ShowModeEnum.二进制
                        StrReturn = Module1.DEC_to_BIN(C(Addr).SV)
                    Case Module1.ShowModeEnum.十进制
                        StrReturn = Format(C(Addr).SV / 10 ^ DecimalPlaces, DecimalPlaces)
                    Case Module1.ShowModeEnum.十六进制
                        StrReturn = Hex(C(Addr).SV)
                End Select

            ' Counter EV: the same handling as T_EV, applied to C(Addr).EV.
            Case Data_Type.C_EV
                Select Case ShowMode
                    Case Module1.ShowModeEnum.字符
                    Case Module1.ShowModeEnum.二进制
                        StrReturn = Module1.DEC_to_BIN(C(Addr).EV)
                    Case Module1.ShowModeEnum.十进制
                        StrReturn = Format(C(Addr).EV / 10 ^ DecimalPlaces, DecimalPlaces)
                    Case Module1.ShowModeEnum.十六进制
                        StrReturn = Hex(C(Addr).EV)
                End Select

            ' The axis cases ignore ShowMode and DtType and apply no 10 ^ DecimalPlaces scaling.
            ' Only Addr Mod 100 picks the axis, so Addr = 205 and Addr = 5 both read axis 5.
            Case Data_Type.Axis_Position
                ' Position is called with False. The reading is passed straight to Format with
                ' DecimalPlaces.
                StrReturn = Format(XTControler.Card.Axis(Addr Mod 100).Position(False), DecimalPlaces)
            Case Data_Type.EncoderPos
                ' EncoderPos is read from the same axis index, Addr Mod 100.
                StrReturn = Format(XTControler.Card.Axis(Addr Mod 100).EncoderPos, DecimalPlaces)
            Case Data_Type.Axis_Current_Speed
                ' Current_Speed is formatted the same way as the other axis readings.
                StrReturn = Format(XTControler.Card.Axis(Addr Mod 100).Current_Speed, DecimalPlaces)
            ' Reads a double from SaveBase at offset 323164 + Addr * 8, one Double-sized step per
            ' index. For example, Addr = 3 reads at 323188. There is no scaling.
            Case Data_Type.Max
                StrReturn = Format(SaveBase.ReadDouble(323164 + Addr * 8), DecimalPlaces)
            Case Data_Type.Min
                ' Same scheme with base 847444. For example, Addr = 0 reads at 847444 and Addr = 2
                ' at 847460.
                StrReturn = Format(SaveBase.ReadDouble(847444 + Addr * 8), DecimalPlaces)
            ' Any other Type leaves StrReturn at the fallback text.
            Case Else

        End Select
        ' Clears both builders before the replacement pass; tmp2 collects the rebuilt text.
        tmp1 = "" : Dim tmp2 As String = ""
        ' Only text containing "-" is rebuilt; anything else is returned as is below.
        If StrReturn.Contains("-") Then
            tmp1 = CStr(StrReturn)
            ' Walks the text one character at a time and copies each character into tmp2, swapping
            ' only "-".
            For i As Integer = 0 To tmp1.Length - 1
                If Not tmp1.Substring(i, 1) = "-" Then
                    tmp2 = tmp2 & tmp1.Substring(i, 1)
                Else
                    ' ChrW(65293) is U+FF0D, the fullwidth hyphen-minus. For example, "-12.34"
                    ' becomes "－12.34". Every "-" in the text is replaced, including any that
                    ' appear in character-mode output.
                    tmp2 = tmp2 & ChrW(65293)
                End If
            Next
            ' Returns the rebuilt text, which has the same length as the original with each "-"
            ' replaced.
            Return tmp2
        Else
            ' Text without "-" returns unchanged, including hexadecimal output and the fallback
            ' text.
            Return StrReturn
        End If
    End Function

End Class
