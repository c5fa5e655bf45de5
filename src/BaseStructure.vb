Imports System.Runtime.InteropServices

''' <summary>
''' 软元件结构
''' </summary>

Public Module BaseStructure
    ''' <summary>
    ''' Reads Count characters packed two per word from Addr upward. Character ii comes from word
    ''' Addr + ii \ 2: byte 0 for even ii and byte 1 for odd ii. For example, Count 5 reads words
    ''' Addr and Addr + 1 and byte 0 of Addr + 2. Zero bytes become Chr(0) characters and are kept,
    ''' and word indexes are not range-checked.
    ''' </summary>
    Private Function DTString(Addr As UShort, Type As Data_Type, Count As Integer) As String
        ' The result starts empty, so a Count of 0 or less returns an empty string without reading
        ' any word. A Type with no case below also returns an empty string.
        DTString = ""
        ' All eight cases run the same loop and differ only in the area array they read. A change
        ' to the packing must therefore be made in every branch and matched in the writer overload
        ' of the same name, or text will no longer read back as it was written.
        Select Case Type
            Case Data_Type.WX
                ' ii counts characters, not words. ii \ 2 picks the word and ii Mod 2 picks the
                ' byte, so with Addr 10 characters 0 and 1 come from word 10, and characters 2 and
                ' 3 come from word 11.
                For ii As Integer = 0 To Count - 1
                    ' Even positions take byte 0 and odd positions take byte 1, the same mapping
                    ' the writer uses. A string written and then read with the same Addr and Count
                    ' comes back unchanged, apart from any zero padding the writer added.
                    If ii Mod 2 = 0 Then
                        ' Integer division binds tighter than addition, so the index is Addr + (ii
                        ' \ 2). The UShort Addr is widened and the sum is computed as Integer
                        ' before the array is indexed.
                        DTString += Chr(PLC.WX(Addr + ii \ 2).By(0))
                    Else
                        ' An odd ii reads byte 1 of the same word the even ii before it used, so
                        ' each pair of characters comes from one word.
                        DTString += Chr(PLC.WX(Addr + ii \ 2).By(1))
                    End If
                Next
            Case Data_Type.WY
                ' Count 1 reads only byte 0 of word Addr and leaves byte 1 of that word unread.
                For ii As Integer = 0 To Count - 1
                    If ii Mod 2 = 0 Then
                        DTString += Chr(PLC.WY(Addr + ii \ 2).By(0))
                    Else
                        DTString += Chr(PLC.WY(Addr + ii \ 2).By(1))
                    End If
                Next
            Case Data_Type.WR
                ' An odd Count ends on byte 0 of the last word. Count 5 and Count 6 therefore
                ' cover the same three words, Addr to Addr + 2, and differ only in whether byte 1
                ' of the last word is read.
                For ii As Integer = 0 To Count - 1
                    If ii Mod 2 = 0 Then
                        DTString += Chr(PLC.WR(Addr + ii \ 2).By(0))
                    Else
                        DTString += Chr(PLC.WR(Addr + ii \ 2).By(1))
                    End If
                Next
            Case Data_Type.WHR
                ' The string grows by one character per pass, so for a positive Count the returned
                ' length equals Count whatever the bytes contain, including zero bytes.
                For ii As Integer = 0 To Count - 1
                    If ii Mod 2 = 0 Then
                        DTString += Chr(PLC.WHR(Addr + ii \ 2).By(0))
                    Else
                        DTString += Chr(PLC.WHR(Addr + ii \ 2).By(1))
                    End If
                Next
            Case Data_Type.WS
                ' For Count 4 at Addr 20, the passes read word 20 byte 0, word 20 byte 1, word 21
                ' byte 0 and word 21 byte 1, in that order, so the string's order follows the byte
                ' order inside each word.
                For ii As Integer = 0 To Count - 1
                    If ii Mod 2 = 0 Then
                        DTString += Chr(PLC.WS(Addr + ii \ 2).By(0))
                    Else
                        DTString += Chr(PLC.WS(Addr + ii \ 2).By(1))
                    End If
                Next
            Case Data_Type.WL
                ' The loop runs the same way for WL; only the area array read changes.
                For ii As Integer = 0 To Count - 1
                    If ii Mod 2 = 0 Then
                        DTString += Chr(PLC.WL(Addr + ii \ 2).By(0))
                    Else
                        DTString += Chr(PLC.WL(Addr + ii \ 2).By(1))
                    End If
                Next
            Case Data_Type.DT
                ' For DT the words come from PLC.DT, so the byte offsets used further down are
                ' those of the DT area.
                For ii As Integer = 0 To Count - 1
                    If ii Mod 2 = 0 Then
                        DTString += Chr(PLC.DT(Addr + ii \ 2).By(0))
                    Else
                        DTString += Chr(PLC.DT(Addr + ii \ 2).By(1))
                    End If
                Next
            Case Data_Type.LW
                ' The LW branch ends the Select, and no Case Else follows, which is why the
                ' initial empty string is what an unknown Type returns.
                For ii As Integer = 0 To Count - 1
                    If ii Mod 2 = 0 Then
                        DTString += Chr(PLC.LW(Addr + ii \ 2).By(0))
                    Else
                        DTString += Chr(PLC.LW(Addr + ii \ 2).By(1))
                    End If
                Next
        End Select
    End Function
    ''' <summary>
    ''' Joins two consecutive words into one 32-bit value, with word Addr as U(0), the lower half,
    ''' and Addr + 1 as U(1). At the last word of the area the upper half is taken as 0 instead of
    ''' reading past the end.
    ''' </summary>
    Private Function DT32(Addr As UShort, Type As Data_Type) As Bit32_Base
        ' DT32 here is the function's own return variable, a Bit32_Base that starts with all bits
        ' zero. A Type with no case leaves it that way, so D, L and F all read 0 for the caller.
        Select Case Type
            Case Data_Type.WX
                ' U(0) is filled before U(1). Each U setter replaces only its own two bytes, so
                ' swapping the two assignments would not change the result.
                DT32.U(0) = PLC.WX(Addr).U
                ' Length - 1 is the last valid index. For an area of Length 500, words 0 to 498
                ' get a real upper half and word 499 gets 0.
                If Addr < PLC.WX.Length - 1 Then
                    DT32.U(1) = PLC.WX(Addr + 1).U
                Else
                    ' With U(1) at 0 the combined value equals the lone lower word. A last word of
                    ' &HFFFF therefore reads as D 65535 and L 65535, never as a negative L.
                    DT32.U(1) = 0
                End If
            Case Data_Type.WY
                ' This is the same two-word join for WY, bounded by WY's own Length rather than
                ' WX's.
                DT32.U(0) = PLC.WY(Addr).U
                If Addr < PLC.WY.Length - 1 Then
                    DT32.U(1) = PLC.WY(Addr + 1).U
                Else
                    DT32.U(1) = 0
                End If
            Case Data_Type.WR
                ' The WR branch repeats the pattern. Each area is bounded by its own array length,
                ' so the same Addr can be the last word of one area and an inner word of another.
                DT32.U(0) = PLC.WR(Addr).U
                If Addr < PLC.WR.Length - 1 Then
                    DT32.U(1) = PLC.WR(Addr + 1).U
                Else
                    DT32.U(1) = 0
                End If
            Case Data_Type.WHR
                ' Only the upper-half read is guarded. The first read of word Addr is not guarded,
                ' so an Addr at or past Length fails there before any check is made.
                DT32.U(0) = PLC.WHR(Addr).U
                If Addr < PLC.WHR.Length - 1 Then
                    DT32.U(1) = PLC.WHR(Addr + 1).U
                Else
                    DT32.U(1) = 0
                End If
            Case Data_Type.WS
                ' The WS branch follows the same lower-then-upper order as the others.
                DT32.U(0) = PLC.WS(Addr).U
                If Addr < PLC.WS.Length - 1 Then
                    DT32.U(1) = PLC.WS(Addr + 1).U
                Else
                    DT32.U(1) = 0
                End If
            Case Data_Type.WL
                ' For WL, as in every branch, the word at Addr becomes the low 16 bits of the
                ' result.
                DT32.U(0) = PLC.WL(Addr).U
                If Addr < PLC.WL.Length - 1 Then
                    DT32.U(1) = PLC.WL(Addr + 1).U
                Else
                    DT32.U(1) = 0
                End If
            Case Data_Type.DT
                ' Example for DT: word Addr holding 1 and word Addr + 1 holding 2 give D = 2 *
                ' 65536 + 1 = 131073.
                DT32.U(0) = PLC.DT(Addr).U
                If Addr < PLC.DT.Length - 1 Then
                    DT32.U(1) = PLC.DT(Addr + 1).U
                Else
                    DT32.U(1) = 0
                End If
            Case Data_Type.LW
                ' LW follows the same rule. This is the last case, and no Case Else follows, so
                ' the zeroed return value stands for any other Type.
                DT32.U(0) = PLC.LW(Addr).U
                If Addr < PLC.LW.Length - 1 Then
                    DT32.U(1) = PLC.LW(Addr + 1).U
                Else
                    DT32.U(1) = 0
                End If
        End Select
    End Function
    ''' <summary>
    ''' Joins four words, Addr to Addr + 3, into U(0) to U(3) from the lowest. Words beyond the area
    ''' end read as 0. For example, Addr = Length - 2 fills U(0) and U(1) and zeroes U(2) and U(3).
    ''' </summary>
    Private Function DT64(Addr As UShort, Type As Data_Type) As Bit64_Base
        ' The return variable DT64 starts as all zeros, so an unlisted Type yields 0 through every
        ' view: ULng, Lng and DF.
        Select Case Type
            Case Data_Type.WX
                ' The first word is read unconditionally, and only the three higher words are
                ' bounded by the cases below.
                DT64.U(0) = PLC.WX(Addr).U
                ' Select Case compares Addr against values computed at run time from the array
                ' length, and the first matching case wins. With a very short area the earlier
                ' cases take priority.
                Select Case Addr
                    ' At the last word only U(0) is real, so Lng equals that word's unsigned
                    ' value, between 0 and 65535.
                    Case PLC.WX.Length - 1
                        DT64.U(1) = 0
                        DT64.U(2) = 0
                        DT64.U(3) = 0
                    ' With two words left, U(0) and U(1) are real and the upper 32 bits are zero,
                    ' so L(1) and D(1) of the result read 0.
                    Case PLC.WX.Length - 2
                        DT64.U(1) = PLC.WX(Addr + 1).U
                        DT64.U(2) = 0
                        DT64.U(3) = 0
                    ' With three words left, only the top word is zeroed, so Lng holds at most a
                    ' 48-bit value.
                    Case PLC.WX.Length - 3
                        DT64.U(1) = PLC.WX(Addr + 1).U
                        DT64.U(2) = PLC.WX(Addr + 2).U
                        DT64.U(3) = 0
                    ' The first read has already succeeded and the three end cases did not match,
                    ' so Addr is at most Length - 4 here and Addr + 3 is in range.
                    Case Else
                        DT64.U(1) = PLC.WX(Addr + 1).U
                        DT64.U(2) = PLC.WX(Addr + 2).U
                        DT64.U(3) = PLC.WX(Addr + 3).U
                End Select
            Case Data_Type.WY
                ' WY repeats the four-case pattern against WY's own Length.
                DT64.U(0) = PLC.WY(Addr).U
                Select Case Addr
                    Case PLC.WY.Length - 1
                        DT64.U(1) = 0
                        DT64.U(2) = 0
                        DT64.U(3) = 0
                    Case PLC.WY.Length - 2
                        DT64.U(1) = PLC.WY(Addr + 1).U
                        DT64.U(2) = 0
                        DT64.U(3) = 0
                    Case PLC.WY.Length - 3
                        DT64.U(1) = PLC.WY(Addr + 1).U
                        DT64.U(2) = PLC.WY(Addr + 2).U
                        DT64.U(3) = 0
                    Case Else
                        DT64.U(1) = PLC.WY(Addr + 1).U
                        DT64.U(2) = PLC.WY(Addr + 2).U
                        DT64.U(3) = PLC.WY(Addr + 3).U
                End Select
            Case Data_Type.WR
                ' For WR the same truncation applies: a read starting at WR.Length - 2 returns two
                ' real words and two zero words.
                DT64.U(0) = PLC.WR(Addr).U
                Select Case Addr
                    Case PLC.WR.Length - 1
                        DT64.U(1) = 0
                        DT64.U(2) = 0
                        DT64.U(3) = 0
                    Case PLC.WR.Length - 2
                        DT64.U(1) = PLC.WR(Addr + 1).U
                        DT64.U(2) = 0
                        DT64.U(3) = 0
                    Case PLC.WR.Length - 3
                        DT64.U(1) = PLC.WR(Addr + 1).U
                        DT64.U(2) = PLC.WR(Addr + 2).U
                        DT64.U(3) = 0
                    Case Else
                        DT64.U(1) = PLC.WR(Addr + 1).U
                        DT64.U(2) = PLC.WR(Addr + 2).U
                        DT64.U(3) = PLC.WR(Addr + 3).U
                End Select
            Case Data_Type.WHR
                ' The WHR branch has the same shape. Each branch pairs a read of word Addr with
                ' reads of the next three words, so a change to the layout must be repeated in all
                ' eight.
                DT64.U(0) = PLC.WHR(Addr).U
                Select Case Addr
                    Case PLC.WHR.Length - 1
                        DT64.U(1) = 0
                        DT64.U(2) = 0
                        DT64.U(3) = 0
                    Case PLC.WHR.Length - 2
                        DT64.U(1) = PLC.WHR(Addr + 1).U
                        DT64.U(2) = 0
                        DT64.U(3) = 0
                    Case PLC.WHR.Length - 3
                        DT64.U(1) = PLC.WHR(Addr + 1).U
                        DT64.U(2) = PLC.WHR(Addr + 2).U
                        DT64.U(3) = 0
                    Case Else
                        DT64.U(1) = PLC.WHR(Addr + 1).U
                        DT64.U(2) = PLC.WHR(Addr + 2).U
                        DT64.U(3) = PLC.WHR(Addr + 3).U
                End Select
            Case Data_Type.WS
                ' For WS, as elsewhere, U(0) is the lowest word of the 64-bit result.
                DT64.U(0) = PLC.WS(Addr).U
                Select Case Addr
                    Case PLC.WS.Length - 1
                        DT64.U(1) = 0
                        DT64.U(2) = 0
                        DT64.U(3) = 0
                    Case PLC.WS.Length - 2
                        DT64.U(1) = PLC.WS(Addr + 1).U
                        DT64.U(2) = 0
                        DT64.U(3) = 0
                    Case PLC.WS.Length - 3
                        DT64.U(1) = PLC.WS(Addr + 1).U
                        DT64.U(2) = PLC.WS(Addr + 2).U
                        DT64.U(3) = 0
                    Case Else
                        DT64.U(1) = PLC.WS(Addr + 1).U
                        DT64.U(2) = PLC.WS(Addr + 2).U
                        DT64.U(3) = PLC.WS(Addr + 3).U
                End Select
            Case Data_Type.WL
                ' The WL branch follows the same pattern of one unguarded read and up to three
                ' guarded reads.
                DT64.U(0) = PLC.WL(Addr).U
                Select Case Addr
                    Case PLC.WL.Length - 1
                        DT64.U(1) = 0
                        DT64.U(2) = 0
                        DT64.U(3) = 0
                    Case PLC.WL.Length - 2
                        DT64.U(1) = PLC.WL(Addr + 1).U
                        DT64.U(2) = 0
                        DT64.U(3) = 0
                    Case PLC.WL.Length - 3
                        DT64.U(1) = PLC.WL(Addr + 1).U
                        DT64.U(2) = PLC.WL(Addr + 2).U
                        DT64.U(3) = 0
                    Case Else
                        DT64.U(1) = PLC.WL(Addr + 1).U
                        DT64.U(2) = PLC.WL(Addr + 2).U
                        DT64.U(3) = PLC.WL(Addr + 3).U
                End Select
            Case Data_Type.DT
                ' For DT, a truncated read zeroes the top word, which holds a Double's sign and
                ' exponent bits. DF of such a read is therefore a zero or subnormal value rather
                ' than the stored Double.
                DT64.U(0) = PLC.DT(Addr).U
                Select Case Addr
                    Case PLC.DT.Length - 1
                        DT64.U(1) = 0
                        DT64.U(2) = 0
                        DT64.U(3) = 0
                    Case PLC.DT.Length - 2
                        DT64.U(1) = PLC.DT(Addr + 1).U
                        DT64.U(2) = 0
                        DT64.U(3) = 0
                    Case PLC.DT.Length - 3
                        DT64.U(1) = PLC.DT(Addr + 1).U
                        DT64.U(2) = PLC.DT(Addr + 2).U
                        DT64.U(3) = 0
                    Case Else
                        DT64.U(1) = PLC.DT(Addr + 1).U
                        DT64.U(2) = PLC.DT(Addr + 2).U
                        DT64.U(3) = PLC.DT(Addr + 3).U
                End Select
            Case Data_Type.LW
                ' The LW branch is the last case, so the zeroed return value covers every other
                ' Type.
                DT64.U(0) = PLC.LW(Addr).U
                Select Case Addr
                    Case PLC.LW.Length - 1
                        DT64.U(1) = 0
                        DT64.U(2) = 0
                        DT64.U(3) = 0
                    Case PLC.LW.Length - 2
                        DT64.U(1) = PLC.LW(Addr + 1).U
                        DT64.U(2) = 0
                        DT64.U(3) = 0
                    Case PLC.LW.Length - 3
                        DT64.U(1) = PLC.LW(Addr + 1).U
                        DT64.U(2) = PLC.LW(Addr + 2).U
                        DT64.U(3) = 0
                    Case Else
                        DT64.U(1) = PLC.LW(Addr + 1).U
                        DT64.U(2) = PLC.LW(Addr + 2).U
                        DT64.U(3) = PLC.LW(Addr + 3).U
                End Select
        End Select
    End Function
    ''' <summary>
    ''' Writes Count characters using the same byte mapping as the reader. Positions past the end of
    ''' Data are written as 0, so old text is cleared, and characters of Data beyond Count are not
    ''' written. For example, Count 6 with a 3-character Data fills ii 0–2 from Data and ii 3–5 with
    ''' 0, touching words Addr to Addr + 2.
    ''' </summary>
    Private Sub DTString(Addr As UShort, Type As Data_Type, Data As String, Count As Integer)
        ' Unlisted Types write nothing, so such a call leaves SaveBase unchanged.
        Select Case Type
            Case Data_Type.WX
                ' Count, not Data.Length, bounds the loop, so a Count of 0 or less writes nothing,
                ' even when Data is not empty.
                For ii As Integer = 0 To Count - 1
                    ' Data.Length is read on every pass, so Data must not be Nothing when Count is
                    ' positive. With a Count of 0 it is never touched.
                    If ii < Data.Length Then
                        ' Each byte is written through its own By setter, so writing one character
                        ' leaves the other byte of the word as it was until that byte's own pass.
                        If ii Mod 2 = 0 Then
                            ' Asc of Substring(ii) gives the code of character ii alone.
                            PLC.WX(Addr + ii \ 2).By(0) = Asc(Data.Substring(ii))
                        Else
                            ' Asc returns an Integer that is stored into a Byte, so only character
                            ' codes from 0 to 255 fit in one position.
                            PLC.WX(Addr + ii \ 2).By(1) = Asc(Data.Substring(ii))
                        End If
                    Else
                        ' Example: Data "AB" with Count 5 writes A and B to word Addr, then zeros
                        ' to both bytes of Addr + 1 and to byte 0 of Addr + 2, and leaves byte 1
                        ' of Addr + 2 untouched.
                        If ii Mod 2 = 0 Then
                            PLC.WX(Addr + ii \ 2).By(0) = 0
                        Else
                            PLC.WX(Addr + ii \ 2).By(1) = 0
                        End If
                    End If
                Next
            Case Data_Type.WY
                ' This is the same per-character mapping as the WX branch. The reader and writer
                ' must agree on which byte is even, or text written here reads back with the
                ' characters of each pair swapped.
                For ii As Integer = 0 To Count - 1
                    If ii < Data.Length Then
                        If ii Mod 2 = 0 Then
                            PLC.WY(Addr + ii \ 2).By(0) = Asc(Data.Substring(ii))
                        Else
                            PLC.WY(Addr + ii \ 2).By(1) = Asc(Data.Substring(ii))
                        End If
                    Else
                        If ii Mod 2 = 0 Then
                            PLC.WY(Addr + ii \ 2).By(0) = 0
                        Else
                            PLC.WY(Addr + ii \ 2).By(1) = 0
                        End If
                    End If
                Next
            Case Data_Type.WR
                ' With an odd Count, byte 1 of the last word is never touched, so whatever was
                ' stored there survives the write.
                For ii As Integer = 0 To Count - 1
                    If ii < Data.Length Then
                        If ii Mod 2 = 0 Then
                            PLC.WR(Addr + ii \ 2).By(0) = Asc(Data.Substring(ii))
                        Else
                            PLC.WR(Addr + ii \ 2).By(1) = Asc(Data.Substring(ii))
                        End If
                    Else
                        If ii Mod 2 = 0 Then
                            PLC.WR(Addr + ii \ 2).By(0) = 0
                        Else
                            PLC.WR(Addr + ii \ 2).By(1) = 0
                        End If
                    End If
                Next
            Case Data_Type.WHR
                ' Substring(ii) builds the remaining tail of Data on each pass, and Asc uses only
                ' its first character.
                For ii As Integer = 0 To Count - 1
                    If ii < Data.Length Then
                        If ii Mod 2 = 0 Then
                            PLC.WHR(Addr + ii \ 2).By(0) = Asc(Data.Substring(ii))
                        Else
                            PLC.WHR(Addr + ii \ 2).By(1) = Asc(Data.Substring(ii))
                        End If
                    Else
                        If ii Mod 2 = 0 Then
                            PLC.WHR(Addr + ii \ 2).By(0) = 0
                        Else
                            PLC.WHR(Addr + ii \ 2).By(1) = 0
                        End If
                    End If
                Next
            Case Data_Type.WS
                ' WS uses the same loop. The choice between a data byte and a zero byte depends
                ' only on ii compared with Data.Length.
                For ii As Integer = 0 To Count - 1
                    If ii < Data.Length Then
                        If ii Mod 2 = 0 Then
                            PLC.WS(Addr + ii \ 2).By(0) = Asc(Data.Substring(ii))
                        Else
                            PLC.WS(Addr + ii \ 2).By(1) = Asc(Data.Substring(ii))
                        End If
                    Else
                        If ii Mod 2 = 0 Then
                            PLC.WS(Addr + ii \ 2).By(0) = 0
                        Else
                            PLC.WS(Addr + ii \ 2).By(1) = 0
                        End If
                    End If
                Next
            Case Data_Type.WL
                ' A Data longer than Count is cut short: "ABCDEF" with Count 4 stores A and B in
                ' word Addr and C and D in word Addr + 1, and E and F are not written.
                For ii As Integer = 0 To Count - 1
                    If ii < Data.Length Then
                        If ii Mod 2 = 0 Then
                            PLC.WL(Addr + ii \ 2).By(0) = Asc(Data.Substring(ii))
                        Else
                            PLC.WL(Addr + ii \ 2).By(1) = Asc(Data.Substring(ii))
                        End If
                    Else
                        If ii Mod 2 = 0 Then
                            PLC.WL(Addr + ii \ 2).By(0) = 0
                        Else
                            PLC.WL(Addr + ii \ 2).By(1) = 0
                        End If
                    End If
                Next
            Case Data_Type.DT
                ' For DT each character lands at byte offset 5024 + 2 * (Addr + ii \ 2) + (ii Mod
                ' 2), through the By setter of the word.
                For ii As Integer = 0 To Count - 1
                    If ii < Data.Length Then
                        If ii Mod 2 = 0 Then
                            PLC.DT(Addr + ii \ 2).By(0) = Asc(Data.Substring(ii))
                        Else
                            PLC.DT(Addr + ii \ 2).By(1) = Asc(Data.Substring(ii))
                        End If
                    Else
                        If ii Mod 2 = 0 Then
                            PLC.DT(Addr + ii \ 2).By(0) = 0
                        Else
                            PLC.DT(Addr + ii \ 2).By(1) = 0
                        End If
                    End If
                Next
            Case Data_Type.LW
                ' The LW branch closes the Select, and no Case Else follows, so an unknown Type
                ' leaves every area as it was.
                For ii As Integer = 0 To Count - 1
                    If ii < Data.Length Then
                        If ii Mod 2 = 0 Then
                            PLC.LW(Addr + ii \ 2).By(0) = Asc(Data.Substring(ii))
                        Else
                            PLC.LW(Addr + ii \ 2).By(1) = Asc(Data.Substring(ii))
                        End If
                    Else
                        If ii Mod 2 = 0 Then
                            PLC.LW(Addr + ii \ 2).By(0) = 0
                        Else
                            PLC.LW(Addr + ii \ 2).By(1) = 0
                        End If
                    End If
                Next
        End Select
    End Sub
    ''' <summary>
    ''' Splits the value into a lower word at Addr and an upper word at Addr + 1. At the last word
    ''' of the area only the lower word is stored, and the upper word is dropped without error.
    ''' </summary>
    Private Sub DT32(Addr As UShort, Data As UInteger, Type As Data_Type)
        ' Bit32 is a fresh local that starts at zero, and each case fills it before use, so
        ' nothing carries over between calls.
        Dim Bit32 As Bit32_Base
        Select Case Type
            Case Data_Type.WX
                ' Assigning D also sets L, because the two fields share offset 0. U(0) and U(1)
                ' then read the two halves of those same four bytes.
                Bit32.D = Data
                ' The lower word is written even at the last word of the area, so a value that
                ' does not fit still changes word Addr.
                PLC.WX(Addr).U = Bit32.U(0)
                If Addr < PLC.WX.Length - 1 Then
                    ' Example: Data 70000 is &H11170, so word Addr gets &H1170, which is 4464, and
                    ' Addr + 1 gets 1.
                    PLC.WX(Addr + 1).U = Bit32.U(1)
                End If
            Case Data_Type.WY
                Bit32.D = Data
                ' The WY branch follows the same order: the lower word first, then the guarded
                ' upper word.
                PLC.WY(Addr).U = Bit32.U(0)
                If Addr < PLC.WY.Length - 1 Then
                    PLC.WY(Addr + 1).U = Bit32.U(1)
                End If
            Case Data_Type.WR
                Bit32.D = Data
                ' WR is written the same way. Only the array and its Length differ from the WX
                ' branch.
                PLC.WR(Addr).U = Bit32.U(0)
                If Addr < PLC.WR.Length - 1 Then
                    PLC.WR(Addr + 1).U = Bit32.U(1)
                End If
            Case Data_Type.WHR
                Bit32.D = Data
                ' For WHR the value is split again inside the branch, because each case sets
                ' Bit32.D itself.
                PLC.WHR(Addr).U = Bit32.U(0)
                If Addr < PLC.WHR.Length - 1 Then
                    PLC.WHR(Addr + 1).U = Bit32.U(1)
                End If
            Case Data_Type.WS
                Bit32.D = Data
                PLC.WS(Addr).U = Bit32.U(0)
                If Addr < PLC.WS.Length - 1 Then
                    PLC.WS(Addr + 1).U = Bit32.U(1)
                End If
            Case Data_Type.WL
                Bit32.D = Data
                PLC.WL(Addr).U = Bit32.U(0)
                If Addr < PLC.WL.Length - 1 Then
                    PLC.WL(Addr + 1).U = Bit32.U(1)
                End If
            Case Data_Type.DT
                Bit32.D = Data
                ' For DT, writing 131073 puts 1 at Addr and 2 at Addr + 1, which the reader joins
                ' back into 131073.
                PLC.DT(Addr).U = Bit32.U(0)
                If Addr < PLC.DT.Length - 1 Then
                    PLC.DT(Addr + 1).U = Bit32.U(1)
                End If
            Case Data_Type.LW
                Bit32.D = Data
                ' The LW branch is the last case, so an unlisted Type writes no word at all.
                PLC.LW(Addr).U = Bit32.U(0)
                If Addr < PLC.LW.Length - 1 Then
                    PLC.LW(Addr + 1).U = Bit32.U(1)
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Same layout as the UInteger overload, using the two's-complement bits of the Integer.
    ''' </summary>
    Private Sub DT32(Addr As UShort, Data As Integer, Type As Data_Type)
        Dim Bit32 As Bit32_Base
        Select Case Type
            Case Data_Type.WX
                ' L takes the Integer's bits unchanged. -1 fills both words with &HFFFF, and -2
                ' gives &HFFFE at Addr and &HFFFF at Addr + 1.
                Bit32.L = Data
                PLC.WX(Addr).U = Bit32.U(0)
                ' A negative value written at the last word keeps only its low word, so reading it
                ' back through L gives a positive number: -2 returns 65534.
                If Addr < PLC.WX.Length - 1 Then
                    PLC.WX(Addr + 1).U = Bit32.U(1)
                End If
            Case Data_Type.WY
                Bit32.L = Data
                PLC.WY(Addr).U = Bit32.U(0)
                If Addr < PLC.WY.Length - 1 Then
                    PLC.WY(Addr + 1).U = Bit32.U(1)
                End If
            Case Data_Type.WR
                Bit32.L = Data
                ' The WR branch uses the same signed split, and the reader's L view restores the
                ' sign only when both words were stored.
                PLC.WR(Addr).U = Bit32.U(0)
                If Addr < PLC.WR.Length - 1 Then
                    PLC.WR(Addr + 1).U = Bit32.U(1)
                End If
            Case Data_Type.WHR
                Bit32.L = Data
                PLC.WHR(Addr).U = Bit32.U(0)
                If Addr < PLC.WHR.Length - 1 Then
                    PLC.WHR(Addr + 1).U = Bit32.U(1)
                End If
            Case Data_Type.WS
                Bit32.L = Data
                PLC.WS(Addr).U = Bit32.U(0)
                If Addr < PLC.WS.Length - 1 Then
                    PLC.WS(Addr + 1).U = Bit32.U(1)
                End If
            Case Data_Type.WL
                Bit32.L = Data
                PLC.WL(Addr).U = Bit32.U(0)
                If Addr < PLC.WL.Length - 1 Then
                    PLC.WL(Addr + 1).U = Bit32.U(1)
                End If
            Case Data_Type.DT
                Bit32.L = Data
                ' For DT the words are the same ones the UInteger overload would write for the
                ' equal bit pattern, so D and L reads of them agree bit for bit.
                PLC.DT(Addr).U = Bit32.U(0)
                If Addr < PLC.DT.Length - 1 Then
                    PLC.DT(Addr + 1).U = Bit32.U(1)
                End If
            Case Data_Type.LW
                Bit32.L = Data
                PLC.LW(Addr).U = Bit32.U(0)
                If Addr < PLC.LW.Length - 1 Then
                    PLC.LW(Addr + 1).U = Bit32.U(1)
                End If
        End Select
    End Sub
    ''' <summary>
    ''' The Single is stored by its bit pattern, not converted to a number. For example, 1.0 is
    ''' &amp;H3F800000, which puts 0 at Addr and &amp;H3F80 at Addr + 1.
    ''' </summary>
    Private Sub DT32(Addr As UShort, Data As Single, Type As Data_Type)
        Dim Bit32 As Bit32_Base
        Select Case Type
            Case Data_Type.WX
                ' The F setter turns the Single's four bytes into L. For example, -2.5 is
                ' &HC0200000, so Addr gets 0 and Addr + 1 gets &HC020.
                Bit32.F = Data
                PLC.WX(Addr).U = Bit32.U(0)
                ' At the last word only the low half of the bit pattern is kept. For a value such
                ' as 2.0, which is &H40000000, that half is 0, so only a zero word is stored.
                If Addr < PLC.WX.Length - 1 Then
                    PLC.WX(Addr + 1).U = Bit32.U(1)
                End If
            Case Data_Type.WY
                Bit32.F = Data
                PLC.WY(Addr).U = Bit32.U(0)
                If Addr < PLC.WY.Length - 1 Then
                    PLC.WY(Addr + 1).U = Bit32.U(1)
                End If
            Case Data_Type.WR
                Bit32.F = Data
                PLC.WR(Addr).U = Bit32.U(0)
                If Addr < PLC.WR.Length - 1 Then
                    PLC.WR(Addr + 1).U = Bit32.U(1)
                End If
            Case Data_Type.WHR
                Bit32.F = Data
                PLC.WHR(Addr).U = Bit32.U(0)
                If Addr < PLC.WHR.Length - 1 Then
                    PLC.WHR(Addr + 1).U = Bit32.U(1)
                End If
            Case Data_Type.WS
                Bit32.F = Data
                PLC.WS(Addr).U = Bit32.U(0)
                If Addr < PLC.WS.Length - 1 Then
                    PLC.WS(Addr + 1).U = Bit32.U(1)
                End If
            Case Data_Type.WL
                Bit32.F = Data
                PLC.WL(Addr).U = Bit32.U(0)
                If Addr < PLC.WL.Length - 1 Then
                    PLC.WL(Addr + 1).U = Bit32.U(1)
                End If
            Case Data_Type.DT
                Bit32.F = Data
                ' The DT branch writes the Single's low word at Addr, as every branch does, so the
                ' F view of DT32 reads it back from the same pair.
                PLC.DT(Addr).U = Bit32.U(0)
                If Addr < PLC.DT.Length - 1 Then
                    PLC.DT(Addr + 1).U = Bit32.U(1)
                End If
            Case Data_Type.LW
                Bit32.F = Data
                PLC.LW(Addr).U = Bit32.U(0)
                If Addr < PLC.LW.Length - 1 Then
                    PLC.LW(Addr + 1).U = Bit32.U(1)
                End If
        End Select
    End Sub
    ''' <summary>
    ''' The Double's 8 bytes go into four words from Addr upward. Near the area end only the words
    ''' that fit are written, so Addr = Length - 1 stores U(0) only.
    ''' </summary>
    Private Sub DT64(Addr As UShort, Data As Double, Type As Data_Type)
        ' Bit64 starts zeroed and is overwritten whole by DF, so all four U words come from the
        ' Double.
        Dim Bit64 As Bit64_Base
        Select Case Type
            Case Data_Type.WX
                ' The DF setter copies the Double's bits into Lng, which U(0) to U(3) then slice
                ' two bytes at a time from the lowest. 1.0 is &H3FF0000000000000, so U(0) to U(2)
                ' are 0 and U(3) is &H3FF0.
                Bit64.DF = Data
                PLC.WX(Addr).U = Bit64.U(0)
                Select Case Addr
                    ' This case has an empty body. For 1.0 at the last word, only U(0), which is
                    ' 0, is written.
                    Case PLC.WX.Length - 1
                    ' With two words left, U(1) is written as well, and U(2) and U(3) are dropped.
                    Case PLC.WX.Length - 2
                        PLC.WX(Addr + 1).U = Bit64.U(1)
                    Case PLC.WX.Length - 3
                        PLC.WX(Addr + 1).U = Bit64.U(1)
                        PLC.WX(Addr + 2).U = Bit64.U(2)
                    ' Addr is at most Length - 4 here, so all three writes are in range.
                    Case Else
                        PLC.WX(Addr + 1).U = Bit64.U(1)
                        PLC.WX(Addr + 2).U = Bit64.U(2)
                        PLC.WX(Addr + 3).U = Bit64.U(3)
                End Select
            Case Data_Type.WY
                Bit64.DF = Data
                PLC.WY(Addr).U = Bit64.U(0)
                Select Case Addr
                    Case PLC.WY.Length - 1
                    Case PLC.WY.Length - 2
                        PLC.WY(Addr + 1).U = Bit64.U(1)
                    Case PLC.WY.Length - 3
                        PLC.WY(Addr + 1).U = Bit64.U(1)
                        PLC.WY(Addr + 2).U = Bit64.U(2)
                    Case Else
                        PLC.WY(Addr + 1).U = Bit64.U(1)
                        PLC.WY(Addr + 2).U = Bit64.U(2)
                        PLC.WY(Addr + 3).U = Bit64.U(3)
                End Select
            Case Data_Type.WR
                Bit64.DF = Data
                ' The WR branch uses the same truncation cases. A Double written near the end
                ' loses its top words, which hold the sign and exponent.
                PLC.WR(Addr).U = Bit64.U(0)
                Select Case Addr
                    Case PLC.WR.Length - 1
                    Case PLC.WR.Length - 2
                        PLC.WR(Addr + 1).U = Bit64.U(1)
                    Case PLC.WR.Length - 3
                        PLC.WR(Addr + 1).U = Bit64.U(1)
                        PLC.WR(Addr + 2).U = Bit64.U(2)
                    Case Else
                        PLC.WR(Addr + 1).U = Bit64.U(1)
                        PLC.WR(Addr + 2).U = Bit64.U(2)
                        PLC.WR(Addr + 3).U = Bit64.U(3)
                End Select
            Case Data_Type.WHR
                Bit64.DF = Data
                PLC.WHR(Addr).U = Bit64.U(0)
                Select Case Addr
                    Case PLC.WHR.Length - 1
                    Case PLC.WHR.Length - 2
                        PLC.WHR(Addr + 1).U = Bit64.U(1)
                    Case PLC.WHR.Length - 3
                        PLC.WHR(Addr + 1).U = Bit64.U(1)
                        PLC.WHR(Addr + 2).U = Bit64.U(2)
                    Case Else
                        PLC.WHR(Addr + 1).U = Bit64.U(1)
                        PLC.WHR(Addr + 2).U = Bit64.U(2)
                        PLC.WHR(Addr + 3).U = Bit64.U(3)
                End Select
            Case Data_Type.WS
                Bit64.DF = Data
                PLC.WS(Addr).U = Bit64.U(0)
                Select Case Addr
                    Case PLC.WS.Length - 1
                    Case PLC.WS.Length - 2
                        PLC.WS(Addr + 1).U = Bit64.U(1)
                    Case PLC.WS.Length - 3
                        PLC.WS(Addr + 1).U = Bit64.U(1)
                        PLC.WS(Addr + 2).U = Bit64.U(2)
                    Case Else
                        PLC.WS(Addr + 1).U = Bit64.U(1)
                        PLC.WS(Addr + 2).U = Bit64.U(2)
                        PLC.WS(Addr + 3).U = Bit64.U(3)
                End Select
            Case Data_Type.WL
                Bit64.DF = Data
                PLC.WL(Addr).U = Bit64.U(0)
                Select Case Addr
                    Case PLC.WL.Length - 1
                    Case PLC.WL.Length - 2
                        PLC.WL(Addr + 1).U = Bit64.U(1)
                    Case PLC.WL.Length - 3
                        PLC.WL(Addr + 1).U = Bit64.U(1)
                        PLC.WL(Addr + 2).U = Bit64.U(2)
                    Case Else
                        PLC.WL(Addr + 1).U = Bit64.U(1)
                        PLC.WL(Addr + 2).U = Bit64.U(2)
                        PLC.WL(Addr + 3).U = Bit64.U(3)
                End Select
            Case Data_Type.DT
                Bit64.DF = Data
                ' For DT, a full write at word 10 fills words 10 to 13, which start at byte offset
                ' 5044.
                PLC.DT(Addr).U = Bit64.U(0)
                Select Case Addr
                    Case PLC.DT.Length - 1
                    Case PLC.DT.Length - 2
                        PLC.DT(Addr + 1).U = Bit64.U(1)
                    Case PLC.DT.Length - 3
                        PLC.DT(Addr + 1).U = Bit64.U(1)
                        PLC.DT(Addr + 2).U = Bit64.U(2)
                    Case Else
                        PLC.DT(Addr + 1).U = Bit64.U(1)
                        PLC.DT(Addr + 2).U = Bit64.U(2)
                        PLC.DT(Addr + 3).U = Bit64.U(3)
                End Select
            Case Data_Type.LW
                Bit64.DF = Data
                PLC.LW(Addr).U = Bit64.U(0)
                Select Case Addr
                    Case PLC.LW.Length - 1
                    Case PLC.LW.Length - 2
                        PLC.LW(Addr + 1).U = Bit64.U(1)
                    Case PLC.LW.Length - 3
                        PLC.LW(Addr + 1).U = Bit64.U(1)
                        PLC.LW(Addr + 2).U = Bit64.U(2)
                    Case Else
                        PLC.LW(Addr + 1).U = Bit64.U(1)
                        PLC.LW(Addr + 2).U = Bit64.U(2)
                        PLC.LW(Addr + 3).U = Bit64.U(3)
                End Select
        End Select
    End Sub
    ''' <summary>
    ''' Same four-word layout and end-of-area truncation as the Double overload, using the bits of
    ''' the Long.
    ''' </summary>
    Private Sub DT64(Addr As UShort, Data As Long, Type As Data_Type)
        Dim Bit64 As Bit64_Base
        Select Case Type
            Case Data_Type.WX
                ' Lng holds the value directly. 65537, which is &H10001, splits into U(0) = 1 and
                ' U(1) = 1, with zeros in U(2) and U(3).
                Bit64.Lng = Data
                ' The lower word is written first and unconditionally, as in the Double overload.
                PLC.WX(Addr).U = Bit64.U(0)
                Select Case Addr
                    Case PLC.WX.Length - 1
                    Case PLC.WX.Length - 2
                        PLC.WX(Addr + 1).U = Bit64.U(1)
                    Case PLC.WX.Length - 3
                        PLC.WX(Addr + 1).U = Bit64.U(1)
                        PLC.WX(Addr + 2).U = Bit64.U(2)
                    Case Else
                        PLC.WX(Addr + 1).U = Bit64.U(1)
                        PLC.WX(Addr + 2).U = Bit64.U(2)
                        PLC.WX(Addr + 3).U = Bit64.U(3)
                End Select
            Case Data_Type.WY
                Bit64.Lng = Data
                PLC.WY(Addr).U = Bit64.U(0)
                Select Case Addr
                    Case PLC.WY.Length - 1
                    Case PLC.WY.Length - 2
                        PLC.WY(Addr + 1).U = Bit64.U(1)
                    Case PLC.WY.Length - 3
                        PLC.WY(Addr + 1).U = Bit64.U(1)
                        PLC.WY(Addr + 2).U = Bit64.U(2)
                    Case Else
                        PLC.WY(Addr + 1).U = Bit64.U(1)
                        PLC.WY(Addr + 2).U = Bit64.U(2)
                        PLC.WY(Addr + 3).U = Bit64.U(3)
                End Select
            Case Data_Type.WR
                Bit64.Lng = Data
                ' For WR, -1 writes &HFFFF to every word that fits, so a truncated write at Length
                ' - 2 stores two &HFFFF words.
                PLC.WR(Addr).U = Bit64.U(0)
                Select Case Addr
                    Case PLC.WR.Length - 1
                    Case PLC.WR.Length - 2
                        PLC.WR(Addr + 1).U = Bit64.U(1)
                    Case PLC.WR.Length - 3
                        PLC.WR(Addr + 1).U = Bit64.U(1)
                        PLC.WR(Addr + 2).U = Bit64.U(2)
                    Case Else
                        PLC.WR(Addr + 1).U = Bit64.U(1)
                        PLC.WR(Addr + 2).U = Bit64.U(2)
                        PLC.WR(Addr + 3).U = Bit64.U(3)
                End Select
            Case Data_Type.WHR
                Bit64.Lng = Data
                PLC.WHR(Addr).U = Bit64.U(0)
                Select Case Addr
                    Case PLC.WHR.Length - 1
                    Case PLC.WHR.Length - 2
                        PLC.WHR(Addr + 1).U = Bit64.U(1)
                    Case PLC.WHR.Length - 3
                        PLC.WHR(Addr + 1).U = Bit64.U(1)
                        PLC.WHR(Addr + 2).U = Bit64.U(2)
                    Case Else
                        PLC.WHR(Addr + 1).U = Bit64.U(1)
                        PLC.WHR(Addr + 2).U = Bit64.U(2)
                        PLC.WHR(Addr + 3).U = Bit64.U(3)
                End Select
            Case Data_Type.WS
                Bit64.Lng = Data
                PLC.WS(Addr).U = Bit64.U(0)
                Select Case Addr
                    Case PLC.WS.Length - 1
                    Case PLC.WS.Length - 2
                        PLC.WS(Addr + 1).U = Bit64.U(1)
                    Case PLC.WS.Length - 3
                        PLC.WS(Addr + 1).U = Bit64.U(1)
                        PLC.WS(Addr + 2).U = Bit64.U(2)
                    Case Else
                        PLC.WS(Addr + 1).U = Bit64.U(1)
                        PLC.WS(Addr + 2).U = Bit64.U(2)
                        PLC.WS(Addr + 3).U = Bit64.U(3)
                End Select
            Case Data_Type.WL
                Bit64.Lng = Data
                PLC.WL(Addr).U = Bit64.U(0)
                Select Case Addr
                    Case PLC.WL.Length - 1
                    Case PLC.WL.Length - 2
                        PLC.WL(Addr + 1).U = Bit64.U(1)
                    Case PLC.WL.Length - 3
                        PLC.WL(Addr + 1).U = Bit64.U(1)
                        PLC.WL(Addr + 2).U = Bit64.U(2)
                    Case Else
                        PLC.WL(Addr + 1).U = Bit64.U(1)
                        PLC.WL(Addr + 2).U = Bit64.U(2)
                        PLC.WL(Addr + 3).U = Bit64.U(3)
                End Select
            Case Data_Type.DT
                Bit64.Lng = Data
                ' The DT branch follows the same four cases. Lng read back through DT64 restores
                ' the value only when all four words were written.
                PLC.DT(Addr).U = Bit64.U(0)
                Select Case Addr
                    Case PLC.DT.Length - 1
                    Case PLC.DT.Length - 2
                        PLC.DT(Addr + 1).U = Bit64.U(1)
                    Case PLC.DT.Length - 3
                        PLC.DT(Addr + 1).U = Bit64.U(1)
                        PLC.DT(Addr + 2).U = Bit64.U(2)
                    Case Else
                        PLC.DT(Addr + 1).U = Bit64.U(1)
                        PLC.DT(Addr + 2).U = Bit64.U(2)
                        PLC.DT(Addr + 3).U = Bit64.U(3)
                End Select
            Case Data_Type.LW
                Bit64.Lng = Data
                PLC.LW(Addr).U = Bit64.U(0)
                Select Case Addr
                    Case PLC.LW.Length - 1
                    Case PLC.LW.Length - 2
                        PLC.LW(Addr + 1).U = Bit64.U(1)
                    Case PLC.LW.Length - 3
                        PLC.LW(Addr + 1).U = Bit64.U(1)
                        PLC.LW(Addr + 2).U = Bit64.U(2)
                    Case Else
                        PLC.LW(Addr + 1).U = Bit64.U(1)
                        PLC.LW(Addr + 2).U = Bit64.U(2)
                        PLC.LW(Addr + 3).U = Bit64.U(3)
                End Select
        End Select
    End Sub
    ''' <summary>
    ''' Same four-word layout and end-of-area truncation, using the bits of the ULong.
    ''' </summary>
    Private Sub DT64(Addr As UShort, Data As ULong, Type As Data_Type)
        Dim Bit64 As Bit64_Base
        Select Case Type
            Case Data_Type.WX
                ' ULng shares Lng's bytes, so &HFFFFFFFFFFFFFFFF writes &HFFFF to all four words,
                ' just as Long -1 does.
                Bit64.ULng = Data
                ' As in the other overloads, the word at Addr receives the lowest 16 bits.
                PLC.WX(Addr).U = Bit64.U(0)
                Select Case Addr
                    Case PLC.WX.Length - 1
                    Case PLC.WX.Length - 2
                        PLC.WX(Addr + 1).U = Bit64.U(1)
                    Case PLC.WX.Length - 3
                        PLC.WX(Addr + 1).U = Bit64.U(1)
                        PLC.WX(Addr + 2).U = Bit64.U(2)
                    Case Else
                        PLC.WX(Addr + 1).U = Bit64.U(1)
                        PLC.WX(Addr + 2).U = Bit64.U(2)
                        PLC.WX(Addr + 3).U = Bit64.U(3)
                End Select
            Case Data_Type.WY
                Bit64.ULng = Data
                PLC.WY(Addr).U = Bit64.U(0)
                Select Case Addr
                    Case PLC.WY.Length - 1
                    Case PLC.WY.Length - 2
                        PLC.WY(Addr + 1).U = Bit64.U(1)
                    Case PLC.WY.Length - 3
                        PLC.WY(Addr + 1).U = Bit64.U(1)
                        PLC.WY(Addr + 2).U = Bit64.U(2)
                    Case Else
                        PLC.WY(Addr + 1).U = Bit64.U(1)
                        PLC.WY(Addr + 2).U = Bit64.U(2)
                        PLC.WY(Addr + 3).U = Bit64.U(3)
                End Select
            Case Data_Type.WR
                Bit64.ULng = Data
                PLC.WR(Addr).U = Bit64.U(0)
                Select Case Addr
                    Case PLC.WR.Length - 1
                    Case PLC.WR.Length - 2
                        PLC.WR(Addr + 1).U = Bit64.U(1)
                    Case PLC.WR.Length - 3
                        PLC.WR(Addr + 1).U = Bit64.U(1)
                        PLC.WR(Addr + 2).U = Bit64.U(2)
                    Case Else
                        PLC.WR(Addr + 1).U = Bit64.U(1)
                        PLC.WR(Addr + 2).U = Bit64.U(2)
                        PLC.WR(Addr + 3).U = Bit64.U(3)
                End Select
            Case Data_Type.WHR
                Bit64.ULng = Data
                PLC.WHR(Addr).U = Bit64.U(0)
                Select Case Addr
                    Case PLC.WHR.Length - 1
                    Case PLC.WHR.Length - 2
                        PLC.WHR(Addr + 1).U = Bit64.U(1)
                    Case PLC.WHR.Length - 3
                        PLC.WHR(Addr + 1).U = Bit64.U(1)
                        PLC.WHR(Addr + 2).U = Bit64.U(2)
                    Case Else
                        PLC.WHR(Addr + 1).U = Bit64.U(1)
                        PLC.WHR(Addr + 2).U = Bit64.U(2)
                        PLC.WHR(Addr + 3).U = Bit64.U(3)
                End Select
            Case Data_Type.WS
                Bit64.ULng = Data
                PLC.WS(Addr).U = Bit64.U(0)
                Select Case Addr
                    Case PLC.WS.Length - 1
                    Case PLC.WS.Length - 2
                        PLC.WS(Addr + 1).U = Bit64.U(1)
                    Case PLC.WS.Length - 3
                        PLC.WS(Addr + 1).U = Bit64.U(1)
                        PLC.WS(Addr + 2).U = Bit64.U(2)
                    Case Else
                        PLC.WS(Addr + 1).U = Bit64.U(1)
                        PLC.WS(Addr + 2).U = Bit64.U(2)
                        PLC.WS(Addr + 3).U = Bit64.U(3)
                End Select
            Case Data_Type.WL
                Bit64.ULng = Data
                PLC.WL(Addr).U = Bit64.U(0)
                Select Case Addr
                    Case PLC.WL.Length - 1
                    Case PLC.WL.Length - 2
                        PLC.WL(Addr + 1).U = Bit64.U(1)
                    Case PLC.WL.Length - 3
                        PLC.WL(Addr + 1).U = Bit64.U(1)
                        PLC.WL(Addr + 2).U = Bit64.U(2)
                    Case Else
                        PLC.WL(Addr + 1).U = Bit64.U(1)
                        PLC.WL(Addr + 2).U = Bit64.U(2)
                        PLC.WL(Addr + 3).U = Bit64.U(3)
                End Select
            Case Data_Type.DT
                Bit64.ULng = Data
                ' For DT, a ULong of 65536 puts 0 at Addr and 1 at Addr + 1 and zeroes the next
                ' two words.
                PLC.DT(Addr).U = Bit64.U(0)
                Select Case Addr
                    Case PLC.DT.Length - 1
                    Case PLC.DT.Length - 2
                        PLC.DT(Addr + 1).U = Bit64.U(1)
                    Case PLC.DT.Length - 3
                        PLC.DT(Addr + 1).U = Bit64.U(1)
                        PLC.DT(Addr + 2).U = Bit64.U(2)
                    Case Else
                        PLC.DT(Addr + 1).U = Bit64.U(1)
                        PLC.DT(Addr + 2).U = Bit64.U(2)
                        PLC.DT(Addr + 3).U = Bit64.U(3)
                End Select
            Case Data_Type.LW
                Bit64.ULng = Data
                PLC.LW(Addr).U = Bit64.U(0)
                Select Case Addr
                    Case PLC.LW.Length - 1
                    Case PLC.LW.Length - 2
                        PLC.LW(Addr + 1).U = Bit64.U(1)
                    Case PLC.LW.Length - 3
                        PLC.LW(Addr + 1).U = Bit64.U(1)
                        PLC.LW(Addr + 2).U = Bit64.U(2)
                    Case Else
                        PLC.LW(Addr + 1).U = Bit64.U(1)
                        PLC.LW(Addr + 2).U = Bit64.U(2)
                        PLC.LW(Addr + 3).U = Bit64.U(3)
                End Select
        End Select
    End Sub
    ''' <summary>
    ''' A view of one 16-bit word in one area of SaveBase. The byte offset is the area start plus
    ''' Num * 2, so DT word 10 is at 5024 + 20 = 5044. Num and Type are Friend, so only this
    ''' assembly chooses the word. A Type outside the listed areas reads as False, 0 or Nothing and
    ''' writes nothing.
    ''' </summary>
    Public Structure Bit16_
        ''' <summary>
        ''' Num is the word number within the area. Every accessor multiplies it by 2, because
        ''' SaveBase is addressed in bytes.
        ''' </summary>
        Friend Num As UShort
        ''' <summary>
        ''' Type selects both the area start used in the byte offset and the area array whose length
        ''' the multi-word helpers check.
        ''' </summary>
        Friend Type As Data_Type
        ''' <summary>
        ''' As the default property, an item written as word(No) reads or writes bit No of this
        ''' word. The byte offset and No go to SaveBase together.
        ''' </summary>
        Default Public Property B(No As Byte) As Boolean
            Get
                Select Case Type
                    Case Data_Type.WX
                        ' WX starts at byte 0. WX Num 250 computes offset 500, the byte where WY
                        ' word 0 starts, so WX words 0 to 249 lie below WY.
                        Return PLC.SaveBase.ReadBoolean(0 + Num * 2, No)
                    Case Data_Type.WY
                        ' WY starts at 500, and WY words 0 to 249 end before WR's start at 1000.
                        Return PLC.SaveBase.ReadBoolean(500 + Num * 2, No)
                    Case Data_Type.WR
                        ' WR starts at 1000, and WR words 0 to 999 end before WHR's start at 3000.
                        Return PLC.SaveBase.ReadBoolean(1000 + Num * 2, No)
                    Case Data_Type.WHR
                        ' WHR starts at 3000, and WHR words 0 to 249 end before WS's start at
                        ' 3500.
                        Return PLC.SaveBase.ReadBoolean(3000 + Num * 2, No)
                    Case Data_Type.WS
                        ' WS starts at 3500, and WS words 0 to 249 end before WL's start at 4000.
                        Return PLC.SaveBase.ReadBoolean(3500 + Num * 2, No)
                    Case Data_Type.WL
                        ' WL starts at 4000, and WL words 0 to 511 end before DT's start at 5024.
                        Return PLC.SaveBase.ReadBoolean(4000 + Num * 2, No)
                    Case Data_Type.DT
                        ' DT starts at 5024, and DT words 0 to 65534 end before LW's start.
                        Return PLC.SaveBase.ReadBoolean(5024 + Num * 2, No)
                    Case Data_Type.LW
                        ' LW starts at 136094, which equals 5024 + 65535 * 2, so DT word 65535
                        ' would compute the same offset as LW word 0.
                        Return PLC.SaveBase.ReadBoolean(136094 + Num * 2, No)
                    Case Else
                        ' An unlisted Type reads as False rather than failing.
                        Return False
                End Select
            End Get
            Set(value As Boolean)
                ' The setter's offsets mirror the getter's exactly, so an area start changed in
                ' one accessor must be changed in every getter and setter of this structure.
                Select Case Type
                    Case Data_Type.WX
                        PLC.SaveBase.Write(0 + Num * 2, No, value)
                    Case Data_Type.WY
                        PLC.SaveBase.Write(500 + Num * 2, No, value)
                    Case Data_Type.WR
                        PLC.SaveBase.Write(1000 + Num * 2, No, value)
                    Case Data_Type.WHR
                        PLC.SaveBase.Write(3000 + Num * 2, No, value)
                    Case Data_Type.WS
                        PLC.SaveBase.Write(3500 + Num * 2, No, value)
                    Case Data_Type.WL
                        PLC.SaveBase.Write(4000 + Num * 2, No, value)
                    Case Data_Type.DT
                        PLC.SaveBase.Write(5024 + Num * 2, No, value)
                    Case Data_Type.LW
                        ' LW words 0 to 65534 end before byte 267164, where the first timer's
                        ' bytes begin.
                        PLC.SaveBase.Write(136094 + Num * 2, No, value)
                End Select
            End Set
        End Property
        ''' <summary>
        ''' The byte offset is the word's offset plus No, so No must be 0 or 1 to stay in this word.
        ''' No 2 reaches byte 0 of word Num + 1.
        ''' </summary>
        Public Property By(No As Byte) As Byte
            Get
                ' By uses the same area starts as B, with No added after the word offset.
                Select Case Type
                    Case Data_Type.WX
                        Return PLC.SaveBase.ReadByte(0 + Num * 2 + No)
                    Case Data_Type.WY
                        Return PLC.SaveBase.ReadByte(500 + Num * 2 + No)
                    Case Data_Type.WR
                        Return PLC.SaveBase.ReadByte(1000 + Num * 2 + No)
                    Case Data_Type.WHR
                        Return PLC.SaveBase.ReadByte(3000 + Num * 2 + No)
                    Case Data_Type.WS
                        Return PLC.SaveBase.ReadByte(3500 + Num * 2 + No)
                    Case Data_Type.WL
                        Return PLC.SaveBase.ReadByte(4000 + Num * 2 + No)
                    Case Data_Type.DT
                        ' DT word 10, byte 1, is at 5024 + 20 + 1 = 5045.
                        Return PLC.SaveBase.ReadByte(5024 + Num * 2 + No)
                    Case Data_Type.LW
                        Return PLC.SaveBase.ReadByte(136094 + Num * 2 + No)
                    Case Else
                        ' An unlisted Type reads as byte 0.
                        Return 0
                End Select
            End Get
            Set(value As Byte)
                ' As with the other setters, an unlisted Type falls through and writes nothing.
                Select Case Type
                    Case Data_Type.WX
                        PLC.SaveBase.Write(0 + Num * 2 + No, value)
                    Case Data_Type.WY
                        PLC.SaveBase.Write(500 + Num * 2 + No, value)
                    Case Data_Type.WR
                        PLC.SaveBase.Write(1000 + Num * 2 + No, value)
                    Case Data_Type.WHR
                        PLC.SaveBase.Write(3000 + Num * 2 + No, value)
                    Case Data_Type.WS
                        PLC.SaveBase.Write(3500 + Num * 2 + No, value)
                    Case Data_Type.WL
                        PLC.SaveBase.Write(4000 + Num * 2 + No, value)
                    Case Data_Type.DT
                        PLC.SaveBase.Write(5024 + Num * 2 + No, value)
                    Case Data_Type.LW
                        PLC.SaveBase.Write(136094 + Num * 2 + No, value)
                End Select
            End Set
        End Property
        ''' <summary>
        ''' Type here is the DT_Type argument, which shadows the field. The value is re-encoded with
        ''' BitConverter instead of copied raw: 4 bytes from L for DT32, DI and SL, 8 bytes from Lng
        ''' for DT64, DLi and LL, and otherwise the 2 bytes of S.
        ''' </summary>
        Public ReadOnly Property Bytes(Type As DT_Type) As Byte()
            Get
                ' The field Type still decides which area L, Lng and S read from, because those
                ' property getters see the field and not this argument.
                Select Case Type
                    Case DT_Type.DT32, DT_Type.DI, DT_Type.SL
                        ' L goes through DT32 for words Num and Num + 1, so the four bytes come
                        ' back in BitConverter order, with the lowest word first on a
                        ' little-endian machine.
                        Return BitConverter.GetBytes(L)
                    Case DT_Type.DT64, DT_Type.DLi, DT_Type.LL
                        ' Lng reads four words through DT64, so near the end of an area the
                        ' missing upper words appear as zero bytes.
                        Return BitConverter.GetBytes(Lng)
                    Case Else
                        ' Any other DT_Type returns the two bytes of the single word.
                        Return BitConverter.GetBytes(S)
                End Select
            End Get
        End Property
        ''' <summary>
        ''' Reads Count raw bytes from this word's offset, which by default is one word. The setter
        ''' writes every byte of value and does not use Count.
        ''' </summary>
        Public Property Bytes(Optional Count As Integer = 2) As Byte()
            Get
                ' Count goes straight to ReadBytes, so Count 4 reads words Num and Num + 1
                ' together, and an odd Count ends halfway through a word.
                Select Case Type
                    Case Data_Type.WX
                        Return PLC.SaveBase.ReadBytes(0 + Num * 2, Count)
                    Case Data_Type.WY
                        Return PLC.SaveBase.ReadBytes(500 + Num * 2, Count)
                    Case Data_Type.WR
                        Return PLC.SaveBase.ReadBytes(1000 + Num * 2, Count)
                    Case Data_Type.WHR
                        Return PLC.SaveBase.ReadBytes(3000 + Num * 2, Count)
                    Case Data_Type.WS
                        Return PLC.SaveBase.ReadBytes(3500 + Num * 2, Count)
                    Case Data_Type.WL
                        Return PLC.SaveBase.ReadBytes(4000 + Num * 2, Count)
                    Case Data_Type.DT
                        Return PLC.SaveBase.ReadBytes(5024 + Num * 2, Count)
                    Case Data_Type.LW
                        Return PLC.SaveBase.ReadBytes(136094 + Num * 2, Count)
                    Case Else
                        ' The result is Nothing, not an empty array, for an unlisted Type, so a
                        ' caller must check it before using Length.
                        Return Nothing
                End Select
            End Get
            Set(value As Byte())
                ' The number of bytes written comes from the length of value. A 6-byte array
                ' overwrites words Num to Num + 2.
                Select Case Type
                    Case Data_Type.WX
                        PLC.SaveBase.Write(0 + Num * 2, value)
                    Case Data_Type.WY
                        PLC.SaveBase.Write(500 + Num * 2, value)
                    Case Data_Type.WR
                        PLC.SaveBase.Write(1000 + Num * 2, value)
                    Case Data_Type.WHR
                        PLC.SaveBase.Write(3000 + Num * 2, value)
                    Case Data_Type.WS
                        PLC.SaveBase.Write(3500 + Num * 2, value)
                    Case Data_Type.WL
                        PLC.SaveBase.Write(4000 + Num * 2, value)
                    Case Data_Type.DT
                        PLC.SaveBase.Write(5024 + Num * 2, value)
                    Case Data_Type.LW
                        PLC.SaveBase.Write(136094 + Num * 2, value)
                End Select
            End Set
        End Property
        ''' <summary>
        ''' Count is in characters and spans (Count + 1) \ 2 words from Num. For example, Count 7
        ''' uses 4 words.
        ''' </summary>
        Public Property Strings(Count As Integer) As String
            Get
                ' Num and the field Type go to the module's reader, which does the packing byte by
                ' byte.
                Return DTString(Num, Type, Count)
            End Get
            Set(value As String)
                ' Count passes through unchanged. Strings(4) = "AB" zeroes word Num + 1, while
                ' Strings(2) = "AB" writes only word Num.
                DTString(Num, Type, value, Count)
            End Set
        End Property
        Public Property [Char](No As Byte) As Char
            Get
                ' Unlike Strings, this reads through SaveBase.ReadChar at the byte offset of the
                ' word plus No.
                Select Case Type
                    Case Data_Type.WX
                        Return PLC.SaveBase.ReadChar(0 + Num * 2 + No)
                    Case Data_Type.WY
                        Return PLC.SaveBase.ReadChar(500 + Num * 2 + No)
                    Case Data_Type.WR
                        Return PLC.SaveBase.ReadChar(1000 + Num * 2 + No)
                    Case Data_Type.WHR
                        Return PLC.SaveBase.ReadChar(3000 + Num * 2 + No)
                    Case Data_Type.WS
                        Return PLC.SaveBase.ReadChar(3500 + Num * 2 + No)
                    Case Data_Type.WL
                        Return PLC.SaveBase.ReadChar(4000 + Num * 2 + No)
                    Case Data_Type.DT
                        Return PLC.SaveBase.ReadChar(5024 + Num * 2 + No)
                    Case Data_Type.LW
                        Return PLC.SaveBase.ReadChar(136094 + Num * 2 + No)
                    Case Else
                        ' An unlisted Type returns the empty string converted to Char.
                        Return ""
                End Select
            End Get
            Set(value As Char)
                Select Case Type
                    Case Data_Type.WX
                        PLC.SaveBase.Write(0 + Num * 2 + No, value)
                    Case Data_Type.WY
                        PLC.SaveBase.Write(500 + Num * 2 + No, value)
                    Case Data_Type.WR
                        PLC.SaveBase.Write(1000 + Num * 2 + No, value)
                    Case Data_Type.WHR
                        PLC.SaveBase.Write(3000 + Num * 2 + No, value)
                    Case Data_Type.WS
                        PLC.SaveBase.Write(3500 + Num * 2 + No, value)
                    Case Data_Type.WL
                        PLC.SaveBase.Write(4000 + Num * 2 + No, value)
                    Case Data_Type.DT
                        PLC.SaveBase.Write(5024 + Num * 2 + No, value)
                    Case Data_Type.LW
                        PLC.SaveBase.Write(136094 + Num * 2 + No, value)
                End Select
            End Set
        End Property
        Public Property U As UShort
            Get
                ' Reads the whole word unsigned, from 0 to 65535.
                Select Case Type
                    Case Data_Type.WX
                        Return PLC.SaveBase.ReadUInt16(0 + Num * 2)
                    Case Data_Type.WY
                        Return PLC.SaveBase.ReadUInt16(500 + Num * 2)
                    Case Data_Type.WR
                        Return PLC.SaveBase.ReadUInt16(1000 + Num * 2)
                    Case Data_Type.WHR
                        Return PLC.SaveBase.ReadUInt16(3000 + Num * 2)
                    Case Data_Type.WS
                        Return PLC.SaveBase.ReadUInt16(3500 + Num * 2)
                    Case Data_Type.WL
                        Return PLC.SaveBase.ReadUInt16(4000 + Num * 2)
                    Case Data_Type.DT
                        Return PLC.SaveBase.ReadUInt16(5024 + Num * 2)
                    Case Data_Type.LW
                        Return PLC.SaveBase.ReadUInt16(136094 + Num * 2)
                    Case Else
                        ' Nothing for a UShort is 0, so an unlisted Type reads as 0.
                        Return Nothing
                End Select
            End Get
            Set(value As UShort)
                Select Case Type
                    Case Data_Type.WX
                        PLC.SaveBase.Write(0 + Num * 2, value)
                    Case Data_Type.WY
                        PLC.SaveBase.Write(500 + Num * 2, value)
                    Case Data_Type.WR
                        PLC.SaveBase.Write(1000 + Num * 2, value)
                    Case Data_Type.WHR
                        PLC.SaveBase.Write(3000 + Num * 2, value)
                    Case Data_Type.WS
                        PLC.SaveBase.Write(3500 + Num * 2, value)
                    Case Data_Type.WL
                        PLC.SaveBase.Write(4000 + Num * 2, value)
                    Case Data_Type.DT
                        PLC.SaveBase.Write(5024 + Num * 2, value)
                    Case Data_Type.LW
                        PLC.SaveBase.Write(136094 + Num * 2, value)
                End Select
            End Set
        End Property
        Public Property S As Short
            Get
                ' Reads the same two bytes as U but signed, so a word of &HFFFF is -1 here and
                ' 65535 through U.
                Select Case Type
                    Case Data_Type.WX
                        Return PLC.SaveBase.ReadInt16(0 + Num * 2)
                    Case Data_Type.WY
                        Return PLC.SaveBase.ReadInt16(500 + Num * 2)
                    Case Data_Type.WR
                        Return PLC.SaveBase.ReadInt16(1000 + Num * 2)
                    Case Data_Type.WHR
                        Return PLC.SaveBase.ReadInt16(3000 + Num * 2)
                    Case Data_Type.WS
                        Return PLC.SaveBase.ReadInt16(3500 + Num * 2)
                    Case Data_Type.WL
                        Return PLC.SaveBase.ReadInt16(4000 + Num * 2)
                    Case Data_Type.DT
                        Return PLC.SaveBase.ReadInt16(5024 + Num * 2)
                    Case Data_Type.LW
                        Return PLC.SaveBase.ReadInt16(136094 + Num * 2)
                    Case Else
                        ' Nothing for a Short is 0, so an unlisted Type reads as 0.
                        Return Nothing
                End Select
            End Get
            Set(value As Short)
                ' Writing a negative Short stores its two's-complement bits: -1 stores &HFFFF,
                ' which U then reads as 65535.
                Select Case Type
                    Case Data_Type.WX
                        PLC.SaveBase.Write(0 + Num * 2, value)
                    Case Data_Type.WY
                        PLC.SaveBase.Write(500 + Num * 2, value)
                    Case Data_Type.WR
                        PLC.SaveBase.Write(1000 + Num * 2, value)
                    Case Data_Type.WHR
                        PLC.SaveBase.Write(3000 + Num * 2, value)
                    Case Data_Type.WS
                        PLC.SaveBase.Write(3500 + Num * 2, value)
                    Case Data_Type.WL
                        PLC.SaveBase.Write(4000 + Num * 2, value)
                    Case Data_Type.DT
                        PLC.SaveBase.Write(5024 + Num * 2, value)
                    Case Data_Type.LW
                        PLC.SaveBase.Write(136094 + Num * 2, value)
                End Select
            End Set
        End Property
        ''' <summary>
        ''' D, L and F span words Num and Num + 1, and ULng, Lng and DF span Num to Num + 3. Writing
        ''' one of them overwrites the following words. The setter overload is chosen by the type of
        ''' value.
        ''' </summary>
        Public Property D As UInteger
            Get
                ' Each read builds a Bit32_Base from two word reads and returns the requested
                ' view, so D, L and F of the same word pair agree bit for bit.
                Return DT32(Num, Type).D
            End Get
            Set(value As UInteger)
                ' value is a UInteger, which selects the DT32 overload that stores through
                ' Bit32.D.
                DT32(Num, value, Type)
            End Set
        End Property
        Public Property L As Integer
            Get
                ' L reads the same two words as D, signed: a pair of &HFFFF words is -1 here and
                ' 4294967295 through D.
                Return DT32(Num, Type).L
            End Get
            Set(value As Integer)
                ' The Integer overload is chosen here, so negative values are stored as their
                ' two's-complement words.
                DT32(Num, value, Type)
            End Set
        End Property
        Public Property F As Single
            Get
                ' F is read from the same two words as D, so a pair written through D reads back
                ' here as a Single bit pattern.
                Return DT32(Num, Type).F
            End Get
            Set(value As Single)
                ' The Single overload is chosen, which stores the bit pattern, not a rounded
                ' integer.
                DT32(Num, value, Type)
            End Set
        End Property
        Public Property ULng As ULong
            Get
                ' ULng reads up to four words, zeroing those past the area end.
                Return DT64(Num, Type).ULng
            End Get
            Set(value As ULong)
                ' The ULong overload is chosen. It overwrites words Num to Num + 3, or as many of
                ' them as fit.
                DT64(Num, value, Type)
            End Set
        End Property
        Public Property Lng As Long
            Get
                ' Lng reads the same four words as ULng, signed.
                Return DT64(Num, Type).Lng
            End Get
            Set(value As Long)
                ' The Long overload is chosen, so -1 fills every word that fits with &HFFFF.
                DT64(Num, value, Type)
            End Set
        End Property
        Public Property DF As Double
            Get
                ' DF reinterprets the four words as a Double bit pattern.
                Return DT64(Num, Type).DF
            End Get
            Set(value As Double)
                ' The Double overload is chosen, so the Double's 8 bytes are spread over up to
                ' four words.
                DT64(Num, value, Type)
            End Set
        End Property
    End Structure
    ''' <summary>
    ''' S and U share the same two bytes, so U is S reinterpreted: S = -1 reads as U = 65535.
    ''' </summary>
    <StructLayoutAttribute(LayoutKind.Explicit)>
    Public Structure Bit16_Base
        <FieldOffsetAttribute(0)> Public S As Short
        <FieldOffsetAttribute(0)> Public U As UShort
        Default Public Property B(No As Byte) As Boolean
            Get
                ' No And 15 wraps the bit number, so No 17 tests bit 1. The setter's Short shift
                ' is masked to 4 bits by the language, so it wraps the same way.
                Return (S And (1 << (No And 15))) <> 0
            End Get
            Set(value As Boolean)
                If value Then
                    ' CShort(1) << 15 is -32768, so setting bit 15 on 0 makes S = -32768 and U =
                    ' 32768.
                    S = S Or (CShort(1) << No)
                Else
                    ' Xor -1 inverts the mask, so And clears bit No alone. For bit 0 the mask is
                    ' -2, and S = 7 becomes 6.
                    S = S And ((CShort(1) << No) Xor -1)
                End If
            End Set
        End Property
        Public Property By(No As Byte) As Byte
            Get
                ' Bytes come in BitConverter's byte order, so on little-endian machines By(0) is
                ' the low byte. No must be 0 or 1.
                Return BitConverter.GetBytes(S)(No)
            End Get
            Set(value As Byte)
                ' The setter rebuilds the whole word from its bytes, so the other byte is kept.
                Dim t = BitConverter.GetBytes(S)
                t(No) = value
                ' ToInt16 reads the two bytes back in the order GetBytes produced them, so the
                ' round trip is exact and only byte No changes.
                S = BitConverter.ToInt16(t, 0)
            End Set
        End Property
        Public ReadOnly Property Bytes As Byte()
            Get
                ' GetBytes returns a new two-byte array on each call, so changing the array does
                ' not change S.
                Return BitConverter.GetBytes(S)
            End Get
        End Property
        Public Property [Char](No As Byte) As Char
            Get
                ' Chr and Asc map between a byte and a character through the ANSI code page for
                ' codes above 127.
                Return Chr(BitConverter.GetBytes(S)(No))
            End Get
            Set(value As Char)
                Dim t = BitConverter.GetBytes(S)
                ' Asc stores the character's code into a single byte, so codes above 255 do not
                ' fit.
                t(No) = Asc(value)
                S = BitConverter.ToInt16(t, 0)
            End Set
        End Property
    End Structure
    ''' <summary>
    ''' L and D share the same four bytes. U(0) is the lower word and U(1) the upper word, which is
    ''' the order DT32 relies on when it puts U(0) at Addr. For example, D = &amp;H12345678 gives
    ''' U(0) = &amp;H5678 and U(1) = &amp;H1234.
    ''' </summary>
    <StructLayoutAttribute(LayoutKind.Explicit)>
    Public Structure Bit32_Base
        <FieldOffsetAttribute(0)> Public L As Integer
        <FieldOffsetAttribute(0)> Public D As UInteger
        Default Public Property B(No As Byte) As Boolean
            Get
                ' The Integer shift count is masked to 5 bits, so No 33 addresses bit 1.
                Return (L And (1 << (No))) <> 0
            End Get
            Set(value As Boolean)
                If value Then
                    ' 1 << 31 is the sign bit, so setting bit 31 on 0 makes L = Integer.MinValue
                    ' and D = &H80000000.
                    L = L Or (1 << (No))
                Else
                    ' The inverted mask has every bit set except bit No, so And clears that bit
                    ' alone.
                    L = L And ((1 << (No)) Xor -1)
                End If
            End Set
        End Property
        Public Property By(No As Byte) As Byte
            Get
                ' No 0 to 3 picks one of the four bytes, and any higher No is outside the array
                ' that GetBytes returns.
                Return BitConverter.GetBytes(L)(No)
            End Get
            Set(value As Byte)
                Dim t = BitConverter.GetBytes(L)
                t(No) = value
                ' Only byte No changes, and the other three bytes keep their values.
                L = BitConverter.ToInt32(t, 0)
            End Set
        End Property
        Public ReadOnly Property Bytes As Byte()
            Get
                ' Returns a new four-byte copy, lowest byte first on a little-endian machine.
                Return BitConverter.GetBytes(L)
            End Get
        End Property
        Public Property [Char](No As Byte) As Char
            Get
                ' Chr turns the chosen byte into a character, so one of the four bytes is read as
                ' a single-byte code.
                Return Chr(BitConverter.GetBytes(L)(No))
            End Get
            Set(value As Char)
                Dim t = BitConverter.GetBytes(L)
                t(No) = Asc(value)
                L = BitConverter.ToInt32(t, 0)
            End Set
        End Property
        ''' <summary>
        ''' No selects a 16-bit half and must be 0 or 1; a higher No makes BitConverter throw.
        ''' </summary>
        Public Property S(No As Byte) As Short
            Get
                Return BitConverter.ToInt16(BitConverter.GetBytes(L), No * 2)
            End Get
            Set(value As Short)
                Dim t = BitConverter.GetBytes(L)
                Dim v = BitConverter.GetBytes(value)
                ' Only bytes No * 2 and No * 2 + 1 are replaced, so S(1) = -1 on L = 5 gives
                ' &HFFFF0005.
                t(No * 2) = v(0)
                t(No * 2 + 1) = v(1)
                L = BitConverter.ToInt32(t, 0)
            End Set
        End Property
        Public Property U(No As Byte) As UShort
            Get
                ' U(No) reads the same half as S(No), unsigned. On L = -1, S(0) is -1 and U(0) is
                ' 65535.
                Return BitConverter.ToUInt16(BitConverter.GetBytes(L), No * 2)
            End Get
            Set(value As UShort)
                Dim t = BitConverter.GetBytes(L)
                Dim v = BitConverter.GetBytes(value)
                ' The two halves are independent, which lets DT32 fill U(0) and U(1) in separate
                ' statements and lets the writers read them separately.
                t(No * 2) = v(0)
                t(No * 2 + 1) = v(1)
                L = BitConverter.ToInt32(t, 0)
            End Set
        End Property
        ''' <summary>
        ''' The bits of L are reinterpreted as a Single with no numeric conversion.
        ''' </summary>
        Public Property F As Single
            Get
                ' F is computed from L on every read, and the overlay has no Single field.
                Return BitConverter.ToSingle(BitConverter.GetBytes(L), 0)
            End Get
            Set(value As Single)
                ' Setting F replaces all 32 bits of L and D.
                L = BitConverter.ToInt32(BitConverter.GetBytes(value), 0)
            End Set
        End Property
    End Structure
    ''' <summary>
    ''' Lng and ULng share the same eight bytes. U(No) and S(No) take No 0 to 3 from the lowest
    ''' word, and L, D and F take No 0 or 1 for the lower or upper half. Bit numbers in B wrap
    ''' modulo 64.
    ''' </summary>
    <StructLayoutAttribute(LayoutKind.Explicit)>
    Public Structure Bit64_Base
        <FieldOffsetAttribute(0)> Public Lng As Long
        <FieldOffsetAttribute(0)> Public ULng As ULong
        Default Public Property B(No As Byte) As Boolean
            Get
                ' 1L makes the shift 64-bit, so bit 40 can be tested. A shift of Integer 1 would
                ' wrap at 32.
                Return (Lng And (1L << (No))) <> 0
            End Get
            Set(value As Boolean)
                If value Then
                    Lng = Lng Or (1L << (No))
                Else
                    ' Xor -1L inverts the 64-bit mask, so only bit No is cleared.
                    Lng = Lng And ((1L << (No)) Xor -1L)
                End If
            End Set
        End Property
        Public Property By(No As Byte) As Byte
            Get
                ' No 0 to 7 selects one byte, lowest first on a little-endian machine, and any
                ' higher No is outside the array.
                Return BitConverter.GetBytes(Lng)(No)
            End Get
            Set(value As Byte)
                Dim t = BitConverter.GetBytes(Lng)
                t(No) = value
                ' Only byte No changes. The other seven bytes are rebuilt unchanged from the
                ' array.
                Lng = BitConverter.ToInt64(t, 0)
            End Set
        End Property
        Public ReadOnly Property Bytes As Byte()
            Get
                Return BitConverter.GetBytes(Lng)
            End Get
        End Property
        Public Property [Char](No As Byte) As Char
            Get
                ' Chr reads the chosen byte as a single-byte character code.
                Return Chr(BitConverter.GetBytes(Lng)(No))
            End Get
            Set(value As Char)
                Dim t = BitConverter.GetBytes(Lng)
                t(No) = Asc(value)
                Lng = BitConverter.ToInt64(t, 0)
            End Set
        End Property
        Public Property S(No As Byte) As Short
            Get
                ' S(No) takes bytes No * 2 and No * 2 + 1. S(3) is the top word, so on Lng = -1
                ' every S(No) is -1.
                Return BitConverter.ToInt16(BitConverter.GetBytes(Lng), No * 2)
            End Get
            Set(value As Short)
                Dim t = BitConverter.GetBytes(Lng)
                Dim v = BitConverter.GetBytes(value)
                t(No * 2) = v(0)
                t(No * 2 + 1) = v(1)
                Lng = BitConverter.ToInt64(t, 0)
            End Set
        End Property
        Public Property U(No As Byte) As UShort
            Get
                ' The DT64 reader sets U(0) to U(3) one at a time through this property. No must
                ' be 0 to 3.
                Return BitConverter.ToUInt16(BitConverter.GetBytes(Lng), No * 2)
            End Get
            Set(value As UShort)
                Dim t = BitConverter.GetBytes(Lng)
                Dim v = BitConverter.GetBytes(value)
                t(No * 2) = v(0)
                t(No * 2 + 1) = v(1)
                ' Each call rewrites only two bytes, so the four U writes in DT64 build the value
                ' in any order.
                Lng = BitConverter.ToInt64(t, 0)
            End Set
        End Property
        Public Property L(No As Byte) As Integer
            Get
                ' L(No) starts at byte No * 4, so L(1) is the upper 32 bits: Lng = &H100000002
                ' gives L(0) = 2 and L(1) = 1.
                Return BitConverter.ToInt32(BitConverter.GetBytes(Lng), No * 4)
            End Get
            Set(value As Integer)
                Dim t = BitConverter.GetBytes(Lng)
                Dim v = BitConverter.GetBytes(value)
                ' The four bytes are copied one by one, leaving the other half of Lng untouched.
                t(No * 4) = v(0)
                t(No * 4 + 1) = v(1)
                t(No * 4 + 2) = v(2)
                t(No * 4 + 3) = v(3)
                Lng = BitConverter.ToInt64(t, 0)
            End Set
        End Property
        Public Property D(No As Byte) As UInteger
            Get
                ' D(No) reads the same half as L(No), unsigned, so on Lng = -1 each half is
                ' 4294967295.
                Return BitConverter.ToUInt32(BitConverter.GetBytes(Lng), No * 4)
            End Get
            Set(value As UInteger)
                Dim t = BitConverter.GetBytes(Lng)
                Dim v = BitConverter.GetBytes(value)
                t(No * 4) = v(0)
                t(No * 4 + 1) = v(1)
                t(No * 4 + 2) = v(2)
                t(No * 4 + 3) = v(3)
                Lng = BitConverter.ToInt64(t, 0)
            End Set
        End Property
        Public Property F(No As Byte) As Single
            Get
                ' F(No) reads a Single from either half. The two halves are separate 32-bit
                ' patterns, not parts of one Double.
                Return BitConverter.ToSingle(BitConverter.GetBytes(Lng), No * 4)
            End Get
            Set(value As Single)
                Dim t = BitConverter.GetBytes(Lng)
                Dim v = BitConverter.GetBytes(value)
                t(No * 4) = v(0)
                t(No * 4 + 1) = v(1)
                t(No * 4 + 2) = v(2)
                t(No * 4 + 3) = v(3)
                Lng = BitConverter.ToInt64(t, 0)
            End Set
        End Property
        ''' <summary>
        ''' The bits of Lng are reinterpreted as a Double with no numeric conversion.
        ''' </summary>
        Public Property DF As Double
            Get
                ' DF is computed from Lng on every read, so DF of a value set through ULng shows
                ' the same bits as a Double.
                Return BitConverter.ToDouble(BitConverter.GetBytes(Lng), 0)
            End Get
            Set(value As Double)
                ' Setting DF replaces all 64 bits of Lng and ULng.
                Lng = BitConverter.ToInt64(BitConverter.GetBytes(value), 0)
            End Set
        End Property
    End Structure
    ''' <summary>
    ''' A channel-bit address held as a Double. The integer part is the channel and the two decimal
    ''' digits are the bit, with 16 bits per channel. So 12.05 is channel 12, bit 5, and its linear
    ''' number is 12 * 16 + 5 = 197.
    ''' </summary>
    Public Structure CHData
        ''' <summary>
        ''' A default instance holds 0, which is channel 0, bit 0. After a set through Addr the
        ''' value is kept in normalised form.
        ''' </summary>
        Private MyCAddr As Double
        Public ReadOnly Property CH As UShort
            Get
                ' A hundredths part of 16 or more carries into the channel, so 12.17 gives CH 13.
                ' The \ operator first rounds its Double operand to a whole number, which absorbs
                ' float error such as 0.17 * 100 coming out as 16.999999999999993.
                Return Int(MyCAddr) + (MyCAddr - Int(MyCAddr)) * 100 \ 16
            End Get
        End Property
        Public ReadOnly Property No As UShort
            Get
                ' CInt rounds rather than truncates. For 12.17 the bit is 17 Mod 16 = 1, which
                ' matches CH 13.
                Return CInt((MyCAddr - Int(MyCAddr)) * 100) Mod 16
            End Get
        End Property
        ''' <summary>
        ''' Reading Addr returns the normalised value held in MyCAddr, not the raw value that was
        ''' assigned.
        ''' </summary>
        Public Property Addr As Double
            Get
                Return MyCAddr
            End Get
            Set(value As Double)
                ' The raw value must be stored first, because CH and No both read MyCAddr. The
                ' next line then rewrites it in normalised form, so 12.17 is kept as 13.01.
                MyCAddr = value
                MyCAddr = CH + No * 0.01
            End Set
        End Property
        ''' <summary>
        ''' The constructor goes through the Addr setter, so a CHData built from 12.17 already holds
        ''' 13.01.
        ''' </summary>
        Public Sub New(Value As Double)
            Addr = Value
        End Sub
        ''' <summary>
        ''' Counts the bits between two addresses: 12.05 to 13.01 gives 209 - 197 = 12. The count is
        ''' unsigned, so EndAddr should not come before StartAddr.
        ''' </summary>
        Public Shared Function Interval(StartAddr As Double, EndAddr As Double) As UShort
            Return Addr_To_No(EndAddr) - Addr_To_No(StartAddr)
        End Function
        ''' <summary>
        ''' The inverse of Addr_To_No: 197 gives 197 \ 16 + (197 Mod 16) * 0.01 = 12.05.
        ''' </summary>
        Public Shared Function No_To_Addr(No As Integer) As Double
            ' For any No of 0 or more, No Mod 16 is 0 to 15, so the result's bit digits are
            ' already normalised.
            Return No \ 16 + (No Mod 16) * 0.01
        End Function
        ''' <summary>
        ''' A bit digit of 16 or more still maps to the right linear number: 12.17 gives 12 * 16 +
        ''' 17 = 209, the same as 13.01. Converting to UShort rounds the fractional product.
        ''' </summary>
        Public Shared Function Addr_To_No(Addr As Double) As UShort
            Return Int(Addr) * 16 + (Addr - Int(Addr)) * 100
        End Function
        ''' <summary>
        ''' Each unit adds one bit, carrying past bit 15 into the channel. For example, 12.14 plus 3
        ''' gives 13.01.
        ''' </summary>
        Public Sub Add(Optional Value As UShort = 1)
            ' CInt widens the UShort before the addition, so the sum is computed as Integer. 12.15
            ' plus 1 is 207 + 1 = 208, which becomes 13.00.
            Addr = No_To_Addr(CInt(Addr_To_No(Addr)) + Value)
        End Sub
        Public Sub Dec(Optional Value As UShort = 1)
            ' Dec mirrors Add: 13.01 minus 3 is 209 - 3 = 206, which gives 12.14.
            Addr = No_To_Addr(CInt(Addr_To_No(Addr)) - Value)
        End Sub
        ''' <summary>
        ''' Works on a local copy, so the address passed in is left unchanged. The returned value is
        ''' normalised.
        ''' </summary>
        Public Shared Function Add(Addr As Double, No As UShort) As Double
            ' Building a CHData normalises Addr before the count is taken, so 12.17 and 13.01 give
            ' the same result.
            Dim t As CHData = New CHData(Addr)
            t.Add(No)
            Return t.Addr
        End Function
        Public Shared Function Dec(Addr As Double, No As UShort) As Double
            ' Dec works on a local copy in the same way as the shared Add.
            Dim t As CHData = New CHData(Addr)
            t.Dec(No)
            Return t.Addr
        End Function
    End Structure
    ''' <summary>
    ''' Each timer owns 8 bytes at 267164 + Num * 8: the Start byte at +0, the Out byte at +1, and
    ''' the SV, SV1 and EV words at +2, +4 and +6. Timer 3 therefore starts at 267188. TimeT, Type,
    ''' Dir, UseCount and Useing are plain fields and are not kept in SaveBase. The events are
    ''' Shared, so one handler sees every timer and receives a copy of the structure.
    ''' </summary>
    Public Structure Time
        ''' <summary>
        ''' TimeT accumulates the milliseconds passed to Ex while Start is True and is reset to 0 on
        ''' each tick or Tim call while Start is False.
        ''' </summary>
        Friend TimeT As Double
        Public Shared Event TimeStart(sender As Time)
        Public Shared Event TimeComplete(sender As Time)
        Private _Num As UShort
        ''' <summary>
        ''' Type chooses the unit that Ex divides TimeT by, so SV and EV are counted in that unit.
        ''' </summary>
        Public Type As TIM_Type
        ''' <summary>
        ''' Dir picks the mode in Ex: _Sub counts EV down from SV, _Add counts it up to SV, and
        ''' _OnOff cycles through SV + SV1.
        ''' </summary>
        Public Dir As Dir
        Public Property Num As UShort
            Get
                Return _Num
            End Get
            Friend Set(value As UShort)
                ' The setter is Friend, and every SaveBase offset in this structure depends on
                ' this number.
                _Num = value
            End Set
        End Property
        ''' <summary>
        ''' Any nonzero byte reads as True. The setter writes only when the value changes, so
        ''' TimeStart fires only on a False-to-True change and repeated calls with Start True do not
        ''' restart the timer.
        ''' </summary>
        Public Property Start As Boolean
            Get
                Return PLC.SaveBase.ReadByte(267164 + Num * 8)
            End Get
            Set(value As Boolean)
                If Start <> value Then
                    ' CByte(True) is 255 in Visual Basic, so a running timer's Start byte holds
                    ' 255, not 1.
                    PLC.SaveBase.Write(267164 + Num * 8, CByte(value))
                    ' The event receives Me, which for a structure is a copy taken at this moment,
                    ' so a handler's changes to its plain fields do not reach this timer.
                    If value Then RaiseEvent TimeStart(Me)
                End If
            End Set
        End Property
        ''' <summary>
        ''' Written only on a change, so TimeComplete fires once per False-to-True transition.
        ''' </summary>
        Public Property Out As Boolean
            Get
                Return PLC.SaveBase.ReadByte(267165 + Num * 8)
            End Get
            Set(value As Boolean)
                If Out <> value Then
                    ' Out is stored the same way as Start, as 255 for True and 0 for False.
                    PLC.SaveBase.Write(267165 + Num * 8, CByte(value))
                    If value Then RaiseEvent TimeComplete(Me)
                End If
            End Set
        End Property
        Public Property SV As UShort
            Get
                Return PLC.SaveBase.ReadUInt16(267166 + Num * 8)
            End Get
            Set(value As UShort)
                ' SV is in the timer's counting unit, not in milliseconds: with _100ms, SV 50
                ' means 5 seconds.
                PLC.SaveBase.Write(267166 + Num * 8, value)
            End Set
        End Property
        Public Property SV1 As UShort
            Get
                Return PLC.SaveBase.ReadUInt16(267168 + Num * 8)
            End Get
            Set(value As UShort)
                ' Of the three modes, only _OnOff uses SV1, as the length of the on phase.
                PLC.SaveBase.Write(267168 + Num * 8, value)
            End Set
        End Property
        Public Property EV As UShort
            Get
                Return PLC.SaveBase.ReadUInt16(267170 + Num * 8)
            End Get
            Set(value As UShort)
                ' For each of the three modes, Ex assigns EV on every tick while Useing is True,
                ' so a value written here lasts only until the next tick.
                PLC.SaveBase.Write(267170 + Num * 8, value)
            End Set
        End Property
        ''' <summary>
        ''' This is the default property, so timer(No) addresses bit No of SV.
        ''' </summary>
        Default Public Property SV_B(No As Byte) As Boolean
            Get
                Return PLC.SaveBase.ReadBoolean(267166 + Num * 8, No)
            End Get
            Set(value As Boolean)
                ' Setting one bit of SV changes the preset that Ex compares against on its next
                ' tick.
                PLC.SaveBase.Write(267166 + Num * 8, No, value)
            End Set
        End Property
        Public Property SV1_B(No As Byte) As Boolean
            Get
                Return PLC.SaveBase.ReadBoolean(267168 + Num * 8, No)
            End Get
            Set(value As Boolean)
                PLC.SaveBase.Write(267168 + Num * 8, No, value)
            End Set
        End Property
        Public Property EV_B(No As Byte) As Boolean
            Get
                Return PLC.SaveBase.ReadBoolean(267170 + Num * 8, No)
            End Get
            Set(value As Boolean)
                PLC.SaveBase.Write(267170 + Num * 8, No, value)
            End Set
        End Property
        ''' <summary>
        ''' UseCount grows by one on each Tim or Tim1 call made while PLCRun is set.
        ''' </summary>
        Friend UseCount As UShort
        ''' <summary>
        ''' Useing is set by Tim and Tim1, and no code in this module clears it.
        ''' </summary>
        Friend Useing As Boolean
        ''' <summary>
        ''' Does nothing unless PLCRun is set. Numbers from InternalTimStart upward are refused
        ''' unless Tim_Internal is set. This call only records the settings; counting happens in Ex.
        ''' Setting Useing here is what makes Ex process this timer.
        ''' </summary>
        Public Sub Tim(Start As Boolean, SV As UShort, Optional Type As TIM_Type = TIM_Type._10ms, Optional Dir As Dir = Dir._Sub)
            ' When PLCRun is False the call returns without touching any state, including EV and
            ' Out.
            If PLCRun Then
                ' And evaluates both sides, and the check runs before any field changes, so a
                ' refused number leaves the timer as it was.
                If Num >= InternalTimStart And Not Tim_Internal Then
                    Throw New ArgumentException("Timer元件编号（" & Num & "）超出了有效范围(1-" & (InternalTimStart - 1) & ")")
                End If
                Useing = True
                UseCount += 1
                ' Type, Dir and SV are set before Start, so the copy passed to a TimeStart handler
                ' already carries the new settings.
                Me.Type = Type
                Me.Dir = Dir
                Me.SV = SV
                ' The value goes through the Start setter, so passing True on every scan raises
                ' TimeStart only on the first such call.
                Me.Start = Start
                ' The reset is applied at once, so the cleared EV and Out are visible before the
                ' next Ex tick.
                If Not Me.Start Then
                    ' A stopped timer's EV is reset to its starting point: SV for a countdown and
                    ' 0 for counting up or cycling.
                    Select Case Me.Dir
                        Case Dir._Sub
                            EV = Me.SV
                        Case Dir._Add, Dir._OnOff
                            EV = 0
                    End Select
                    TimeT = 0
                    Out = False
                End If
            End If
        End Sub
        ''' <summary>
        ''' Pulse timer: Dir is forced to _OnOff, so Ex keeps Out off for SV units and then on for
        ''' SV1 units, repeating.
        ''' </summary>
        Public Sub Tim1(Start As Boolean, SV As UShort, SV1 As UShort, Optional Type As TIM_Type = TIM_Type._10ms)
            If PLCRun Then
                If Num >= InternalTimStart And Not Tim_Internal Then
                    Throw New ArgumentException("Timer元件编号（" & Num & "）超出了有效范围(1-" & (InternalTimStart - 1) & ")")
                End If
                Useing = True
                UseCount += 1
                Me.Type = Type
                ' Dir is forced here whatever an earlier Tim call on the same number set.
                Me.Dir = Module1.Dir._OnOff
                Me.SV = SV
                ' SV1 is stored before Start for the same reason as SV, so the event's copy and
                ' the next Ex tick both see it.
                Me.SV1 = SV1
                Me.Start = Start
                If Not Me.Start Then
                    ' Dir was just forced to _OnOff, so only the last case can match and EV
                    ' becomes 0.
                    Select Case Me.Dir
                        Case Dir._Sub
                            EV = Me.SV
                        Case Dir._Add, Dir._OnOff
                            EV = 0
                    End Select
                    TimeT = 0
                    Out = False
                End If
            End If
        End Sub
        ''' <summary>
        ''' Advances one timer by one tick, where Interval is the milliseconds elapsed since the
        ''' previous call. Timers never set up by Tim or Tim1 still have Useing False and are
        ''' skipped.
        ''' </summary>
        Friend Sub Ex(Interval As Integer)
            If Useing Then
                ' EV is clamped first in case SV was lowered since the last tick. For _OnOff the
                ' bound is the whole cycle, SV + SV1.
                Select Case Dir
                    Case Dir._OnOff
                        ' Example: SV 50, SV1 20 and EV 90 clamp EV to 70.
                        If EV > SV + SV1 Then
                            EV = SV + SV1
                        End If
                    Case Else
                        If EV > SV Then
                            EV = SV
                        End If
                End Select
                ' Start is read from SaveBase on every tick, so writing the Start byte by any path
                ' also starts or stops the timer.
                If Start Then
                    ' This local Integer hides the structure name Time inside the block and holds
                    ' the whole units elapsed.
                    Dim Time As Integer
                    ' A Type with no case leaves Time at 0, so the timer does not advance.
                    Select Case Type
                        Case TIM_Type._10ms
                            ' Int truncates, so only whole elapsed units are counted.
                            ' With the 10ms unit, TimeT 15 gives 1 and TimeT 25 gives 2.
                            Time = CInt(Int(TimeT / 10))
                        Case TIM_Type._100ms
                            ' With the 100ms unit, TimeT 950 gives 9.
                            Time = CInt(Int(TimeT / 100))
                        Case TIM_Type._1s
                            ' With the 1s unit, TimeT 2999 gives 2.
                            Time = CInt(Int(TimeT / 1000))
                        Case TIM_Type._1min
                            ' With the 1min unit, TimeT 119999 gives 1.
                            Time = CInt(Int(TimeT / 60000))
                        Case TIM_Type._1h
                            ' With the 1h unit, each unit is 3600000 milliseconds.
                            Time = CInt(Int(TimeT / 3600000))
                    End Select
                    Select Case Dir
                        Case Dir._Sub
                            ' SV - Time is computed as Integer, so elapsed time beyond SV goes
                            ' negative here and EV is held at 0. After that, Out stays True until
                            ' Start goes False, because this branch never clears it.
                            If SV - Time > 0 Then
                                ' Example: SV 100 with the 10ms unit and TimeT 250 gives Time 25
                                ' and EV 75.
                                EV = SV - Time
                            Else
                                EV = 0
                            End If
                            ' With SV 0, the first tick already gives EV 0, so Out turns on at
                            ' once.
                            If EV = 0 Then Out = True
                        Case Dir._Add
                            If Time < SV Then
                                ' EV follows the elapsed units until it reaches SV and then stays
                                ' at SV. With SV 0, Out turns on at the first tick.
                                EV = Time
                            Else
                                EV = SV
                            End If
                            ' Out latches True once SV is reached. Only a False Start clears it.
                            If EV >= SV Then Out = True
                        Case Dir._OnOff
                            ' Example with SV 50 and SV1 20: Time 0–49 gives Out False, 50–69
                            ' gives Out True, and 70 starts the cycle again at 0. SV + SV1 must be
                            ' nonzero, or Mod divides by zero.
                            EV = Time Mod (SV + SV1)
                            ' With SV 0 and a nonzero SV1, EV >= 0 holds on every tick, so Out
                            ' stays True.
                            If EV >= SV Then
                                Out = True
                            Else
                                Out = False
                            End If
                    End Select
                    ' Interval is added after the evaluation, so each tick uses the time
                    ' accumulated up to the previous tick. The first tick after starting always
                    ' sees Time 0.
                    TimeT += Interval
                Else
                    ' While Start is False the reset is reapplied on every tick, so EV, TimeT and
                    ' Out cannot drift.
                    Select Case Dir
                        Case Dir._Sub
                            ' The reset values match those in Tim and Tim1, so stopping by either
                            ' path leaves the same EV.
                            EV = SV
                        Case Dir._Add, Dir._OnOff
                            EV = 0
                    End Select
                    TimeT = 0
                    Out = False
                End If
            End If
        End Sub
    End Structure
    ''' <summary>
    ''' Each counter owns 6 bytes at 299164 + Num * 6: the Out byte at +0, SV at +2 and EV at +4.
    ''' Counter 2 therefore starts at 299176. CounterComplete is Shared across all counters.
    ''' </summary>
    Public Structure Counter
        ''' <summary>
        ''' CT raises this event directly, and only in the call in which EV reaches its target.
        ''' </summary>
        Public Shared Event CounterComplete(sender As Counter)
        Private _Num As UShort
        ''' <summary>
        ''' Dir is a plain field that CT overwrites on every call.
        ''' </summary>
        Public Dir As Dir
        Public Property Num As UShort
            Get
                Return _Num
            End Get
            Friend Set(value As UShort)
                _Num = value
            End Set
        End Property
        ''' <summary>
        ''' No event is raised here; CT raises CounterComplete itself.
        ''' </summary>
        Public Property Out As Boolean
            Get
                Return PLC.SaveBase.ReadByte(299164 + Num * 6)
            End Get
            Set(value As Boolean)
                If Out <> value Then
                    ' CByte(True) is 255, so a set Out byte holds 255.
                    PLC.SaveBase.Write(299164 + Num * 6, CByte(value))
                End If
            End Set
        End Property
        Public Property SV As UShort
            Get
                Return PLC.SaveBase.ReadUInt16(299166 + Num * 6)
            End Get
            Set(value As UShort)
                ' CT writes SV only when it is given a nonzero SV.
                PLC.SaveBase.Write(299166 + Num * 6, value)
            End Set
        End Property
        Public Property EV As UShort
            Get
                Return PLC.SaveBase.ReadUInt16(299168 + Num * 6)
            End Get
            Set(value As UShort)
                ' CT moves EV by one per qualifying call and reloads it on Rst.
                PLC.SaveBase.Write(299168 + Num * 6, value)
            End Set
        End Property
        Default Public Property SV_B(No As Byte) As Boolean
            Get
                Return PLC.SaveBase.ReadBoolean(299166 + Num * 6, No)
            End Get
            Set(value As Boolean)
                ' As the default property, counter(No) writes bit No of the preset.
                PLC.SaveBase.Write(299166 + Num * 6, No, value)
            End Set
        End Property
        Public Property EV_B(No As Byte) As Boolean
            Get
                Return PLC.SaveBase.ReadBoolean(299168 + Num * 6, No)
            End Get
            Set(value As Boolean)
                PLC.SaveBase.Write(299168 + Num * 6, No, value)
            End Set
        End Property
        Friend UseCount As UShort
        Friend Useing As Boolean
        ''' <summary>
        ''' Does nothing unless PLCRun is set. Numbers from InternalCtStart upward are refused
        ''' unless CT_Internal is set. Only _Sub and _Add count; any other Dir neither counts nor
        ''' reloads EV on Rst.
        ''' </summary>
        Public Sub CT(Start As Boolean, Rst As Boolean, Optional SV As UShort = 0, Optional Dir As Dir = Dir._Sub)
            ' Outside PLCRun nothing changes, including the count.
            If PLCRun Then
                ' The range check comes first, so a refused number changes nothing.
                If Num >= InternalCtStart And Not CT_Internal Then
                    Throw New ArgumentException("Counter元件编号（" & Num & "）超出了有效范围(1-" & (InternalCtStart - 1) & ")")
                End If
                Useing = True
                UseCount += 1
                Me.Dir = Dir
                ' An SV of 0, which is the default, keeps the stored preset. A preset can
                ' therefore be set once and left out on later calls.
                If SV > 0 Then Me.SV = SV
                ' EV is clamped to the preset before counting, so lowering SV cannot leave EV
                ' beyond it.
                If EV > Me.SV Then EV = Me.SV

                ' DF is called on every CT call, even when Start is False. Counting happens only
                ' in a call where its result v is True.
                Dim v = DF(Start)
                ' With Start False only the Else branch runs, so v has no effect in that call.
                If Start Then
                    Select Case Me.Dir
                        Case Dir._Sub
                            ' Counts EV down towards 0, and only when v is True and Rst is False.
                            ' The event is raised in the call where EV becomes 0. Once EV is
                            ' already 0, Out is just held True without raising it again.
                            If EV > 0 Then
                                ' Example: with SV 3, counting down from EV 3 takes three calls
                                ' with v True to reach 0, and the third call raises the event.
                                If v And Not Rst Then EV -= 1
                                If EV = 0 Then
                                    Out = True
                                    RaiseEvent CounterComplete(Me)
                                End If
                            Else
                                Out = True
                            End If
                        Case Dir._Add
                            ' Counts up towards SV. With SV 0, Out becomes True at once and no
                            ' event is raised.
                            If EV < Me.SV Then
                                ' Example: with SV 2, counting up from 0 raises the event on the
                                ' second qualifying call.
                                If v And Not Rst Then EV += 1
                                If EV = Me.SV Then
                                    Out = True
                                    RaiseEvent CounterComplete(Me)
                                End If
                            Else
                                Out = True
                            End If
                    End Select
                Else
                    ' Clears Out but keeps EV, so counting resumes from the same value when Start
                    ' returns.
                    Out = False
                End If
                ' Applied last, so it overrides an Out set earlier in the same call. EV is
                ' reloaded for the direction: 0 when counting up and SV when counting down.
                If Rst Then
                    ' Me.Dir is the Dir passed to this call, so Rst reloads EV for the current
                    ' direction.
                    If Me.Dir = Dir._Add Then EV = 0
                    If Me.Dir = Dir._Sub Then EV = Me.SV
                    Out = False
                End If
            End If
        End Sub
    End Structure
    ''' <summary>
    ''' X and Y are each held in their own LockDouble; Tim is a plain field.
    ''' </summary>
    Public Structure UV_Type
        Private X1 As LockDouble
        Private Y1 As LockDouble
        Public Property X As Double
            Get
                ' Each property reads or writes the wrapper's Value, so X and Y are accessed in
                ' separate calls.
                Return X1.Value
            End Get
            Set(value As Double)
                X1.Value = value
            End Set
        End Property
        Public Property Y As Double
            Get
                Return Y1.Value
            End Get
            Set(value As Double)
                Y1.Value = value
            End Set
        End Property
        Private Tim1 As Integer
        Public Property Tim As Integer
            Get
                Return Tim1
            End Get
            Set(value As Integer)
                Tim1 = value
            End Set
        End Property
    End Structure
    Public Structure ArcPass
        Private r1 As LockDouble
        ''' <summary>
        ''' The direction is kept as a Short, so Arc_Dir values must fit in a Short.
        ''' </summary>
        Private Arc_Dir1 As Short
        ''' <summary>
        ''' middle is a public field, so callers change it in place through the structure variable.
        ''' </summary>
        Public middle As XYPosition
        Public Property R As Double
            Get
                ' R is read through the LockDouble's Value on every access.
                Return r1.Value
            End Get
            Set(value As Double)
                r1.Value = value
            End Set
        End Property
        ''' <summary>
        ''' The direction is stored as a Short and converted to and from Arc_Dir on each access.
        ''' </summary>
        Public Property Arc_Dir As Arc_Dir
            Get
                Return Arc_Dir1
            End Get
            Set(value As Arc_Dir)
                Arc_Dir1 = value
            End Set
        End Property
    End Structure
    ''' <summary>
    ''' Each axis is a separate LockDouble, and they are read one after another. ToArray returns the
    ''' axes in declaration order.
    ''' </summary>
    Public Structure XYPosition
        Private X1 As LockDouble
        Private Y1 As LockDouble
        Public Property X As Double
            Get
                Return X1.Value
            End Get
            Set(value As Double)
                X1.Value = value
            End Set
        End Property
        Public Property Y As Double
            Get
                Return Y1.Value
            End Get
            Set(value As Double)
                Y1.Value = value
            End Set
        End Property
        ''' <summary>
        ''' The constructor goes through the property setters, so each axis is stored in its
        ''' LockDouble.
        ''' </summary>
        Public Sub New(X As Double, Y As Double)
            Me.X = X
            Me.Y = Y
        End Sub
        ''' <summary>
        ''' Init writes 0 through each setter, the same path the constructor uses.
        ''' </summary>
        Public Sub Init()
            X = 0
            Y = 0
        End Sub
        Public Function ToArray() As Double()
            ' The array is built at the time of the call, so later changes to X or Y do not alter
            ' it.
            Return {X, Y}
        End Function
    End Structure
    Public Structure XZPosition
        Private X1 As LockDouble
        Private Z1 As LockDouble
        Public Property X As Double
            Get
                Return X1.Value
            End Get
            Set(value As Double)
                X1.Value = value
            End Set
        End Property
        Public Property Z As Double
            Get
                Return Z1.Value
            End Get
            Set(value As Double)
                Z1.Value = value
            End Set
        End Property
        ''' <summary>
        ''' X is set first, then Z, each through its own setter.
        ''' </summary>
        Public Sub New(X As Double, Z As Double)
            Me.X = X
            Me.Z = Z
        End Sub
        Public Sub Init()
            X = 0
            Z = 0
        End Sub
        Public Function ToArray() As Double()
            ' Returns X first, then Z.
            Return {X, Z}
        End Function
    End Structure
    Public Structure YZPosition
        Private Y1 As LockDouble
        Private Z1 As LockDouble
        Public Property Y As Double
            Get
                Return Y1.Value
            End Get
            Set(value As Double)
                Y1.Value = value
            End Set
        End Property
        Public Property Z As Double
            Get
                Return Z1.Value
            End Get
            Set(value As Double)
                Z1.Value = value
            End Set
        End Property
        ''' <summary>
        ''' Each axis goes through its own setter, as in the other position structures.
        ''' </summary>
        Public Sub New(Y As Double, Z As Double)
            Me.Y = Y
            Me.Z = Z
        End Sub
        Public Sub Init()
            Y = 0
            Z = 0
        End Sub
        Public Function ToArray() As Double()
            ' Returns Y first, then Z.
            Return {Y, Z}
        End Function
    End Structure
    Public Structure XYZPosition
        Private X1 As LockDouble
        Private Y1 As LockDouble
        Private Z1 As LockDouble
        Public Property X As Double
            Get
                Return X1.Value
            End Get
            Set(value As Double)
                X1.Value = value
            End Set
        End Property
        Public Property Y As Double
            Get
                Return Y1.Value
            End Get
            Set(value As Double)
                Y1.Value = value
            End Set
        End Property
        Public Property Z As Double
            Get
                Return Z1.Value
            End Get
            Set(value As Double)
                Z1.Value = value
            End Set
        End Property
        ''' <summary>
        ''' The three setters run in order, X, Y and then Z.
        ''' </summary>
        Public Sub New(X As Double, Y As Double, Z As Double)
            Me.X = X
            Me.Y = Y
            Me.Z = Z
        End Sub
        Public Sub Init()
            X = 0
            Y = 0
            Z = 0
        End Sub
        Public Function ToArray() As Double()
            ' Returns the three axes in declaration order: X, Y, Z.
            Return {X, Y, Z}
        End Function
    End Structure
    Public Structure CXZPosition
        Private C1 As LockDouble
        Private X1 As LockDouble
        Private Z1 As LockDouble
        Public Property C As Double
            Get
                Return C1.Value
            End Get
            Set(value As Double)
                C1.Value = value
            End Set
        End Property
        Public Property X As Double
            Get
                Return X1.Value
            End Get
            Set(value As Double)
                X1.Value = value
            End Set
        End Property
        Public Property Z As Double
            Get
                Return Z1.Value
            End Get
            Set(value As Double)
                Z1.Value = value
            End Set
        End Property
        ''' <summary>
        ''' C leads here, matching the order of the fields.
        ''' </summary>
        Public Sub New(C As Double, X As Double, Z As Double)
            Me.C = C
            Me.X = X
            Me.Z = Z
        End Sub
        Public Sub Init()
            C = 0
            X = 0
            Z = 0
        End Sub
        Public Function ToArray() As Double()
            ' C is first in the array, followed by X and Z.
            Return {C, X, Z}
        End Function
    End Structure
    Public Structure XYZCPosition
        Private X1 As LockDouble
        Private Y1 As LockDouble
        Private Z1 As LockDouble
        Private C1 As LockDouble
        Public Property X As Double
            Get
                Return X1.Value
            End Get
            Set(value As Double)
                X1.Value = value
            End Set
        End Property
        Public Property Y As Double
            Get
                Return Y1.Value
            End Get
            Set(value As Double)
                Y1.Value = value
            End Set
        End Property
        Public Property Z As Double
            Get
                Return Z1.Value
            End Get
            Set(value As Double)
                Z1.Value = value
            End Set
        End Property
        Public Property C As Double
            Get
                Return C1.Value
            End Get
            Set(value As Double)
                C1.Value = value
            End Set
        End Property
        ''' <summary>
        ''' C comes last, after the three linear axes, matching the constructor's parameter order.
        ''' </summary>
        Public Sub New(X As Double, Y As Double, Z As Double, C As Double)
            Me.X = X
            Me.Y = Y
            Me.Z = Z
            Me.C = C
        End Sub
        Public Sub Init()
            X = 0
            Y = 0
            Z = 0
            C = 0
        End Sub
        Public Function ToArray() As Double()
            ' Returns X, Y, Z and C, in that order.
            Return {X, Y, Z, C}
        End Function
    End Structure
    Public Structure ABCPosition
        Private A1 As LockDouble
        Private B1 As LockDouble
        Private C1 As LockDouble
        Public Property A As Double
            Get
                Return A1.Value
            End Get
            Set(value As Double)
                A1.Value = value
            End Set
        End Property
        Public Property B As Double
            Get
                Return B1.Value
            End Get
            Set(value As Double)
                B1.Value = value
            End Set
        End Property
        Public Property C As Double
            Get
                Return C1.Value
            End Get
            Set(value As Double)
                C1.Value = value
            End Set
        End Property
        Public Sub New(A As Double, B As Double, C As Double)
            Me.A = A
            Me.B = B
            Me.C = C
        End Sub
        Public Sub Init()
            A = 0
            B = 0
            C = 0
        End Sub
        Public Function ToArray() As Double()
            ' Returns A, B and C, in that order.
            Return {A, B, C}
        End Function
    End Structure
    ''' <summary>
    ''' Of the position structures in this module, only XYCPosition carries Serializable.
    ''' </summary>
    <Serializable>
    Public Structure XYCPosition
        Private X1 As LockDouble
        Private Y1 As LockDouble
        Private C1 As LockDouble
        Public Property X As Double
            Get
                Return X1.Value
            End Get
            Set(value As Double)
                X1.Value = value
            End Set
        End Property
        Public Property Y As Double
            Get
                Return Y1.Value
            End Get
            Set(value As Double)
                Y1.Value = value
            End Set
        End Property
        Public Property C As Double
            Get
                Return C1.Value
            End Get
            Set(value As Double)
                C1.Value = value
            End Set
        End Property
        Public Sub New(X As Double, Y As Double, C As Double)
            Me.X = X
            Me.Y = Y
            Me.C = C
        End Sub
        Public Sub Init()
            X = 0
            Y = 0
            C = 0
        End Sub
        Public Function ToArray() As Double()
            ' Returns X, Y and C, in that order.
            Return {X, Y, C}
        End Function
    End Structure
    ''' <summary>
    ''' Parallel arrays hold Count points, and Num selects the current point. An index argument of
    ''' -1, the default, means the current point. A default instance has Nothing arrays; only the
    ''' Count constructor creates them.
    ''' </summary>
    Public Structure XnYnZnPosition
        ''' <summary>
        ''' The arrays are public, so callers may index them directly, without going through Num.
        ''' </summary>
        Public My_X() As LockDouble
        Public My_Y() As LockDouble
        Public My_Z() As LockDouble
        Public My_Str() As LockString
        Public My_StrE() As LockString
        ''' <summary>
        ''' Num is the current point used when an accessor receives a negative index, and it is not
        ''' checked against Count.
        ''' </summary>
        Public Num As Integer
        Public Sub New(Count As Integer)
            ' ReDim to Count - 1 gives Count elements, and Count 0 gives empty arrays.
            ReDim My_X(Count - 1)
            ReDim My_Y(Count - 1)
            ReDim My_Z(Count - 1)
            ReDim My_Str(Count - 1)
            ReDim My_StrE(Count - 1)
            ' Every element is created here so that later .Value access has an object to work on.
            For ii As Integer = 0 To Count - 1
                My_X(ii) = New LockDouble
                My_Y(ii) = New LockDouble
                My_Z(ii) = New LockDouble
                My_Str(ii) = New LockString
                My_StrE(ii) = New LockString
            Next
            ' The current point starts at the first one.
            Num = 0
        End Sub
        ''' <summary>
        ''' Zeroes the coordinates and Num but leaves Str and StrE as they are.
        ''' </summary>
        Public Sub Init()
            ' Init needs the arrays from the Count constructor. On a default instance My_X is
            ' Nothing and reading its Length fails.
            For ii As Integer = 0 To My_X.Length - 1
                My_X(ii).Value = 0
                My_Y(ii).Value = 0
                My_Z(ii).Value = 0
            Next
            Num = 0
        End Sub
        ''' <summary>
        ''' The output is interleaved, with point ii at 3 * ii to 3 * ii + 2. For example, 2 points
        ''' give 6 values.
        ''' </summary>
        Public Function ToArray() As Double()
            ' With 0 points the upper bound is -1, and an empty array is returned.
            Dim Data(My_X.Length * 3 - 1) As Double
            For ii As Integer = 0 To My_X.Length - 1
                Data(0 + ii * 3) = My_X(ii).Value
                Data(1 + ii * 3) = My_Y(ii).Value
                Data(2 + ii * 3) = My_Z(ii).Value
            Next
            Return Data
        End Function
        ''' <summary>
        ''' Puts the current point's X, Y and Z at indexes 0, 3 and 6 and leaves every other entry
        ''' 0. ArrayCount must be at least 7.
        ''' </summary>
        Public Function GetData(ArrayCount As Integer) As Double()
            Dim Data(ArrayCount - 1) As Double
            ' GetData has no Num argument, so the field Num picks the point, and callers set Num
            ' first.
            Data(0) = My_X(Num).Value
            Data(3) = My_Y(Num).Value
            Data(6) = My_Z(Num).Value
            Return Data
        End Function
        Public Function Count() As Integer
            ' Count is taken from My_X alone. All five arrays have that length when the
            ' constructor builds them.
            Return My_X.Length
        End Function
        Public Property X(Optional Num As Integer = -1) As Double
            Get
                ' Any negative index falls back to the current point, not only the default -1.
                If Num >= 0 Then
                    Return My_X(Num).Value
                Else
                    ' Me.Num is the field, while the bare Num in this property is the argument.
                    Return My_X(Me.Num).Value
                End If
            End Get
            Set(value As Double)
                If Num >= 0 Then
                    My_X(Num).Value = value
                Else
                    My_X(Me.Num).Value = value
                End If
            End Set
        End Property
        Public Property Y(Optional Num As Integer = -1) As Double
            Get
                If Num >= 0 Then
                    Return My_Y(Num).Value
                Else
                    Return My_Y(Me.Num).Value
                End If
            End Get
            Set(value As Double)
                If Num >= 0 Then
                    My_Y(Num).Value = value
                Else
                    My_Y(Me.Num).Value = value
                End If
            End Set
        End Property
        Public Property Z(Optional Num As Integer = -1) As Double
            Get
                If Num >= 0 Then
                    Return My_Z(Num).Value
                Else
                    Return My_Z(Me.Num).Value
                End If
            End Get
            Set(value As Double)
                If Num >= 0 Then
                    My_Z(Num).Value = value
                Else
                    My_Z(Me.Num).Value = value
                End If
            End Set
        End Property
        Public Property Str(Optional Num As Integer = -1) As String
            Get
                ' Str follows the same index rule, with LockString values.
                If Num >= 0 Then
                    Return My_Str(Num).Value
                Else
                    Return My_Str(Me.Num).Value
                End If
            End Get
            Set(value As String)
                If Num >= 0 Then
                    My_Str(Num).Value = value
                Else
                    My_Str(Me.Num).Value = value
                End If
            End Set
        End Property
        Public Property StrE(Optional Num As Integer = -1) As String
            Get
                ' StrE uses the same rule, indexing My_StrE.
                If Num >= 0 Then
                    Return My_StrE(Num).Value
                Else
                    Return My_StrE(Me.Num).Value
                End If
            End Get
            Set(value As String)
                If Num >= 0 Then
                    My_StrE(Num).Value = value
                Else
                    My_StrE(Me.Num).Value = value
                End If
            End Set
        End Property
    End Structure
    Public Structure XYZCAPosition
        Private X1 As LockDouble
        Private Y1 As LockDouble
        Private Z1 As LockDouble
        Private C1 As LockDouble
        Private A1 As LockDouble
        Public Property X As Double
            Get
                Return X1.Value
            End Get
            Set(value As Double)
                X1.Value = value
            End Set
        End Property
        Public Property Y As Double
            Get
                Return Y1.Value
            End Get
            Set(value As Double)
                Y1.Value = value
            End Set
        End Property
        Public Property Z As Double
            Get
                Return Z1.Value
            End Get
            Set(value As Double)
                Z1.Value = value
            End Set
        End Property
        Public Property C As Double
            Get
                Return C1.Value
            End Get
            Set(value As Double)
                C1.Value = value
            End Set
        End Property
        Public Property A As Double
            Get
                Return A1.Value
            End Get
            Set(value As Double)
                A1.Value = value
            End Set
        End Property
        ''' <summary>
        ''' The setters run in parameter order, X, Y, Z, C and then A.
        ''' </summary>
        Public Sub New(X As Double, Y As Double, Z As Double, C As Double, A As Double)
            Me.X = X
            Me.Y = Y
            Me.Z = Z
            Me.C = C
            Me.A = A
        End Sub
        Public Sub Init()
            X = 0
            Y = 0
            Z = 0
            C = 0
            A = 0
        End Sub
        Public Function ToArray() As Double()
            ' Returns the values in declaration order: X, Y, Z, C, A.
            Return {X, Y, Z, C, A}
        End Function
        ''' <summary>
        ''' The order is C, A, X, Y, Z, which differs from ToArray's X, Y, Z, C, A.
        ''' </summary>
        Public Function ToArray5() As Double()
            Dim Pos(4) As Double
            Pos(0) = C
            Pos(1) = A
            Pos(2) = X
            Pos(3) = Y
            Pos(4) = Z
            Return Pos
        End Function
    End Structure
    Public Structure XYZ_XpYpZpCp_Position
        Private X1 As LockDouble
        Private Y1 As LockDouble
        Private Z1 As LockDouble
        Private Xp1 As LockDouble
        Private Yp1 As LockDouble
        Private Zp1 As LockDouble
        Private Cp1 As LockDouble
        Private Str1 As LockString
        Private OK1 As Boolean
        ''' <summary>
        ''' Str and OK are not set here and keep their defaults; Init resets them along with the
        ''' axes.
        ''' </summary>
        Public Sub New(X As Double, Y As Double, Z As Double, Xp As Double, Yp As Double, Zp As Double, Cp As Double)
            ' Each value goes through its property setter and into its LockDouble.
            Me.X = X
            Me.Y = Y
            Me.Z = Z
            Me.Xp = Xp
            Me.Yp = Yp
            Me.Zp = Zp
            Me.Cp = Cp
        End Sub
        Public Sub Init()
            X = 0
            Y = 0
            Z = 0
            Xp = 0
            Yp = 0
            Zp = 0
            Cp = 0
            ' Str is reset through its setter, and so through the LockString, like the axes.
            Str = ""
            OK = False
        End Sub
        Public Property X As Double
            Get
                Return X1.Value
            End Get
            Set(value As Double)
                X1.Value = value
            End Set
        End Property
        Public Property Y As Double
            Get
                Return Y1.Value
            End Get
            Set(value As Double)
                Y1.Value = value
            End Set
        End Property
        Public Property Z As Double
            Get
                Return Z1.Value
            End Get
            Set(value As Double)
                Z1.Value = value
            End Set
        End Property
        Public Property Xp As Double
            Get
                Return Xp1.Value
            End Get
            Set(value As Double)
                Xp1.Value = value
            End Set
        End Property
        Public Property Yp As Double
            Get
                Return Yp1.Value
            End Get
            Set(value As Double)
                Yp1.Value = value
            End Set
        End Property
        Public Property Zp As Double
            Get
                Return Zp1.Value
            End Get
            Set(value As Double)
                Zp1.Value = value
            End Set
        End Property
        Public Property Cp As Double
            Get
                Return Cp1.Value
            End Get
            Set(value As Double)
                Cp1.Value = value
            End Set
        End Property
        Public Property Str As String
            Get
                ' Str is held in a LockString, unlike OK.
                Return Str1.Value
            End Get
            Set(value As String)
                Str1.Value = value
            End Set
        End Property
        ''' <summary>
        ''' OK is a plain Boolean, unlike the other members, which are held in LockDouble or
        ''' LockString.
        ''' </summary>
        Public Property OK As Boolean
            Get
                Return OK1
            End Get
            Set(value As Boolean)
                OK1 = value
            End Set
        End Property
    End Structure
End Module
