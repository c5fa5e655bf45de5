''' <summary>
''' The pages of IOForm: 16 rows a page of bits (ComboBox1, NumericUpDown1), timers/counters
''' (ComboBox3, NumericUpDown3) and words (ComboBox2, NumericUpDown2, the DT_* data types,
''' RadioButton1-4 show modes, NumericUpDown4 decimals), and the axis page (MyComboBox1 card,
''' MyComboBox2 axis). The scan's refresh (PLCForm) reads the row controls and IOFormCheck0;
''' Timer1 reloads the remarks after one was edited. MyButton1 switches forcing on and off.
''' </summary>
Partial Public Class IOForm

    ''' <summary>
    ''' The two arrays are paired by index. ComboBox1's index picks a bit area here and, through
    ''' WordAreas at the same index, the word count that bounds its start, so index 2 gives R and
    ''' WR. Their orders must stay matched.
    ''' </summary>
    Private Shared ReadOnly BitAreas As Bit_Type() = {Bit_Type.X, Bit_Type.Y, Bit_Type.R, Bit_Type.HR, Bit_Type.S, Bit_Type.L, Bit_Type.DT, Bit_Type.LW}
    Private Shared ReadOnly WordAreas As Data_Type() = {Data_Type.WX, Data_Type.WY, Data_Type.WR, Data_Type.WHR, Data_Type.WS, Data_Type.WL, Data_Type.DT, Data_Type.LW}

    ''' <summary>
    ''' These are indices into the combo lists. TCArea 0 is T and 1 is C.
    ''' </summary>
    Private BitArea, WordArea, TCArea As Integer
    Private WordType As DT_Type = DT_Type.U
    Private WordShow As ShowModeEnum = ShowModeEnum.十进制
    ''' <summary>
    ''' SetStart sets this while it changes ranges and values, so the ValueChanged handlers neither
    ''' save a start nor redraw a page halfway.
    ''' </summary>
    Private Filling As Boolean
    ''' <summary>
    ''' This starts False, so every row control is created read-only.
    ''' </summary>
    Private Force As Boolean

    Private Sub IOForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The designer also runs Load; this keeps it from building rows and reading PLC data.
        If DesignMode Then Exit Sub
        ' The arguments give column count and remarks column, and they match the Controls.Add
        ' columns below. Rows start at i + 1 because row 0 is the header.
        Grid(TableLayoutPanel1, 3, 2)
        Grid(TableLayoutPanel9, 5, 3)
        Grid(TableLayoutPanel7, 5, 4)
        For i = 0 To 15
            BitLamp(i) = New PLCLamp1 With {.Name = "BitLamp" & i, .Dock = DockStyle.Fill, .EEnabled = Force}
            Bit_Remarks(i) = RowLabel(ContentAlignment.MiddleLeft)
            TableLayoutPanel1.Controls.Add(BitLamp(i), 0, i + 1)
            TableLayoutPanel1.Controls.Add(Bit_Remarks(i), 2, i + 1)
            ' Each row's UpdateRemarks only raises the reload flag that Timer1 polls.
            AddHandler BitLamp(i).UpdateRemarks, AddressOf RemarksEdited

            DT_(i) = RowLabel(ContentAlignment.MiddleCenter)
            DT_Lamp(i) = New PLCNumInput With {.Name = "DT_Lamp" & i, .Dock = DockStyle.Fill, .EEnabled = Force}
            DT_Remarks(i) = RowLabel(ContentAlignment.MiddleLeft)
            TableLayoutPanel9.Controls.Add(DT_(i), 0, i + 1)
            TableLayoutPanel9.Controls.Add(DT_Lamp(i), 1, i + 1)
            TableLayoutPanel9.Controls.Add(DT_Remarks(i), 3, i + 1)
            AddHandler DT_Lamp(i).UpdateRemarks, AddressOf RemarksEdited

            TC_(i) = New PLCLamp1 With {.Name = "TC_" & i, .Dock = DockStyle.Fill, .EEnabled = Force}
            TCS_Lamp(i) = New PLCNumInput With {.Name = "TCS_Lamp" & i, .Dock = DockStyle.Fill, .EEnabled = Force}
            TCE_Lamp(i) = New PLCNumInput With {.Name = "TCE_Lamp" & i, .Dock = DockStyle.Fill, .EEnabled = Force}
            TC_Remarks(i) = RowLabel(ContentAlignment.MiddleLeft)
            TableLayoutPanel7.Controls.Add(TC_(i), 0, i + 1)
            TableLayoutPanel7.Controls.Add(TCS_Lamp(i), 1, i + 1)
            TableLayoutPanel7.Controls.Add(TCE_Lamp(i), 2, i + 1)
            TableLayoutPanel7.Controls.Add(TC_Remarks(i), 4, i + 1)
            AddHandler TC_(i).UpdateRemarks, AddressOf RemarksEdited
            AddHandler TCS_Lamp(i).UpdateRemarks, AddressOf RemarksEdited
            AddHandler TCE_Lamp(i).UpdateRemarks, AddressOf RemarksEdited
        Next
        ' The areas are the program's own names, so the lists are filled here.
        ComboBox1.Items.Clear()
        For Each a In BitAreas
            ComboBox1.Items.Add(a.ToString)
        Next
        ComboBox2.Items.Clear()
        For Each a In WordAreas
            ComboBox2.Items.Add(a.ToString)
        Next
        ComboBox3.Items.Clear()
        ComboBox3.Items.AddRange({"T", "C"})
        ' These selections raise the change handlers, which fill the pages, so they run only after
        ' the rows above exist.
        DT_U.Checked = True
        RadioButton1.Checked = True
        ComboBox1.SelectedIndex = 0
        ComboBox2.SelectedIndex = 0
        ComboBox3.SelectedIndex = 0
        ' The card list holds 0..CardCount - 1, so a selected index is also the card number used
        ' by MyComboBox1's handler.
        If XTControler.CardCount > 0 Then
            MyComboBox1.Items.Clear()
            For i = 0 To XTControler.CardCount - 1
                MyComboBox1.Items.Add(i)
            Next
            MyComboBox1.SelectedIndex = 0
        Else
            ' With no card the axis page has nothing to show.
            TabControl1.TabPages.Remove(TabPage4)
        End If
        ' The timer starts only after the rows exist, because its refresh uses them.
        Timer1.Start()
    End Sub

    ''' <summary>Header row, then 16 equal rows; the remarks column takes the spare width.</summary>
    Private Sub Grid(Panel As TableLayoutPanel, Columns As Integer, RemarksColumn As Integer)
        Panel.Dock = DockStyle.Fill
        Panel.ColumnCount = Columns
        Panel.RowCount = 17
        Panel.ColumnStyles.Clear()
        For Col As Integer = 0 To Columns - 1
            Panel.ColumnStyles.Add(If(Col = RemarksColumn, New ColumnStyle(SizeType.Percent, 100), New ColumnStyle(SizeType.AutoSize)))
        Next
        Panel.RowStyles.Clear()
        Panel.RowStyles.Add(New RowStyle(SizeType.AutoSize))
        For Row As Integer = 1 To 16
            ' 16 rows of 6.25 percent fill the whole height below the header.
            Panel.RowStyles.Add(New RowStyle(SizeType.Percent, 6.25F))
        Next
        ' Controls already placed in the panel, such as the headers, are stretched to their cells.
        For Each Ctl As Control In Panel.Controls
            Ctl.Dock = DockStyle.Fill
        Next
    End Sub

    Private Shared Function RowLabel(Align As ContentAlignment) As Label
        ' AutoEllipsis cuts a long remark short instead of widening the column.
        Return New Label With {.Dock = DockStyle.Fill, .ForeColor = Color.White, .TextAlign = Align, .AutoEllipsis = True}
    End Function

    Private Shared Function RemarksOf(Type As Bit_Type, Addr As Double) As String
        ' With no IO_db the remark columns show blank.
        If PLC.IO_db Is Nothing Then Return ""
        Return PLC.IO_db.Remarks(Type, Addr)
    End Function

    Private Shared Function RemarksOf(Type As Data_Type, Addr As Integer) As String
        If PLC.IO_db Is Nothing Then Return ""
        Return PLC.IO_db.Remarks(Type, Addr)
    End Function

    ''' <summary>
    ''' Any area not listed, including ones outside WordAreas, falls to LW's length.
    ''' </summary>
    Private Shared Function Words(Area As Data_Type) As Integer
        Select Case Area
            Case Data_Type.WX : Return PLC.WX.Length
            Case Data_Type.WY : Return PLC.WY.Length
            Case Data_Type.WR : Return PLC.WR.Length
            Case Data_Type.WHR : Return PLC.WHR.Length
            Case Data_Type.WS : Return PLC.WS.Length
            Case Data_Type.WL : Return PLC.WL.Length
            Case Data_Type.DT : Return PLC.DT.Length
            Case Else : Return PLC.LW.Length
        End Select
    End Function

    ''' <summary>Words one value of the type takes: 1, 2 (D, L, F) or 4 (DF, ULng, Lng).</summary>
    Private Shared Function TypeWords(Type As DT_Type) As Integer
        Select Case Type
            ' A page of 16 D values therefore spans 32 words, and a page of DF values spans 64.
            Case DT_Type.D, DT_Type.L, DT_Type.F : Return 2
            Case DT_Type.DF, DT_Type.ULng, DT_Type.Lng : Return 4
            Case Else : Return 1
        End Select
    End Function

    ''' <summary>Sets the range and value of a page's start address without raising its page refresh.</summary>
    Private Sub SetStart(Box As NumericUpDown, Bar As VScrollBar, Max As Integer, Value As Integer)
        ' Filling must be set before Maximum changes, since lowering it below the current value
        ' moves Value and raises ValueChanged.
        Filling = True
        ' An area shorter than a page gives a negative maximum. For example, 10 words of U values
        ' give 10 - 16 = -6, so it is held at 0.
        Box.Maximum = Math.Max(Max, 0)
        Bar.Maximum = Math.Max(Max, 0)
        ' A start saved under another area or data type is pulled back into 0..Maximum.
        Box.Value = Math.Min(Math.Max(Value, 0), Box.Maximum)
        Bar.Value = CInt(Box.Value)
        Filling = False
    End Sub

#Region "Bit page"
    Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox1.SelectedIndexChanged
        If ComboBox1.SelectedIndex < 0 Then Exit Sub
        BitArea = ComboBox1.SelectedIndex
        ' A bit page shows one word, so its start may reach the area's last word. NumSave(0, area)
        ' restores the start last used for that area.
        SetStart(NumericUpDown1, VScrollBar1, Words(WordAreas(BitArea)) - 1, NumSave(0, BitArea))
        ShowBits()
    End Sub

    Private Sub NumericUpDown1_ValueChanged(sender As Object, e As EventArgs) Handles NumericUpDown1.ValueChanged
        If Filling Then Exit Sub
        NumSave(0, BitArea) = CInt(NumericUpDown1.Value)
        ' The bar's handler then writes back the same value, which raises no further ValueChanged,
        ' so the two controls don't loop.
        VScrollBar1.Value = CInt(NumericUpDown1.Value)
        ShowBits()
    End Sub

    Private Sub VScrollBar1_ValueChanged(sender As Object, e As EventArgs) Handles VScrollBar1.ValueChanged
        If Not Filling Then NumericUpDown1.Value = VScrollBar1.Value
    End Sub

    ''' <summary>The 16 bits of the chosen word: X12.00 to X12.15.</summary>
    Private Sub ShowBits()
        If BitLamp(0) Is Nothing Then Exit Sub
        Dim Area = BitAreas(BitArea)
        For i = 0 To 15
            ' Bit i is added as i / 100, so start 12 with i = 7 gives 12.07. The rounding drops
            ' binary remainders such as 12.0699999.
            Dim Addr = Math.Round(NumericUpDown1.Value + i / 100, 2)
            BitLamp(i).Type = Area
            BitLamp(i).Addr = Addr
            BitLamp(i).OnShowText = Area.ToString & Format(Addr, 2)
            ' The same text both ways keeps the label fixed whichever state the bit is in.
            BitLamp(i).OffShowText = BitLamp(i).OnShowText
            Bit_Remarks(i).Text = RemarksOf(Area, Addr)
        Next
    End Sub
#End Region

#Region "Word page"
    Private Sub ComboBox2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox2.SelectedIndexChanged
        If ComboBox2.SelectedIndex < 0 Then Exit Sub
        WordArea = ComboBox2.SelectedIndex
        WordPage()
    End Sub

    Private Sub DT_CheckedChanged(sender As Object, e As EventArgs) Handles DT_U.CheckedChanged, DT_S.CheckedChanged, DT_D.CheckedChanged, DT_L.CheckedChanged, DT_F.CheckedChanged, DT_DF.CheckedChanged, DT_ULng.CheckedChanged, DT_Lng.CheckedChanged
        If Not CType(sender, RadioButton).Checked Then Exit Sub
        ' The radio button's position in this array is cast to DT_Type, so the array order must
        ' follow the enum's values; DT_F at position 4 becomes DT_Type value 4.
        WordType = CType(Array.IndexOf({DT_U, DT_S, DT_D, DT_L, DT_F, DT_DF, DT_ULng, DT_Lng}, sender), DT_Type)
        WordPage()
    End Sub

    ''' <summary>RadioButton1-4: decimal, hexadecimal, binary, character.</summary>
    Private Sub RadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton1.CheckedChanged, RadioButton2.CheckedChanged, RadioButton3.CheckedChanged, RadioButton4.CheckedChanged
        If Not CType(sender, RadioButton).Checked Then Exit Sub
        ' In the same way, the position is cast to ShowModeEnum, so RadioButton1-4 must follow its
        ' order.
        WordShow = CType(Array.IndexOf({RadioButton1, RadioButton2, RadioButton3, RadioButton4}, sender), ShowModeEnum)
        ShowWords()
    End Sub

    Private Sub NumericUpDown4_ValueChanged(sender As Object, e As EventArgs) Handles NumericUpDown4.ValueChanged
        ' Decimal places change only the display and limits, not the start address.
        ShowWords()
    End Sub

    Private Sub NumericUpDown2_ValueChanged(sender As Object, e As EventArgs) Handles NumericUpDown2.ValueChanged
        If Filling Then Exit Sub
        NumSave(1, WordArea) = CInt(NumericUpDown2.Value)
        VScrollBar2.Value = CInt(NumericUpDown2.Value)
        ShowWords()
    End Sub

    Private Sub VScrollBar2_ValueChanged(sender As Object, e As EventArgs) Handles VScrollBar2.ValueChanged
        If Not Filling Then NumericUpDown2.Value = VScrollBar2.Value
    End Sub

    ''' <summary>The start address may go as far as leaves room for 16 values of the data type.</summary>
    Private Sub WordPage()
        ' For example, a D page in a 1000-word area may start at most at 1000 - 32 = 968, whose
        ' last value uses words 998 and 999.
        SetStart(NumericUpDown2, VScrollBar2, Words(WordAreas(WordArea)) - 16 * TypeWords(WordType), NumSave(1, WordArea))
        ShowWords()
    End Sub

    ''' <summary>16 values of the data type from the start address; an entry writes the value.</summary>
    Private Sub ShowWords()
        If DT_Lamp(0) Is Nothing Then Exit Sub
        Dim Area = WordAreas(WordArea)
        ' The entries get limits divided by Scale, so U with NumericUpDown4 at 2 allows 0 to
        ' 655.35.
        Dim Scale = 10 ^ NumericUpDown4.Value
        ' Min is left at 0 for the unsigned types. DF falls to the Double range in Case Else.
        Dim Max, Min As Double
        Select Case WordType
            Case DT_Type.U : Max = UShort.MaxValue
            Case DT_Type.S : Max = Short.MaxValue : Min = Short.MinValue
            Case DT_Type.D : Max = UInteger.MaxValue
            Case DT_Type.L : Max = Integer.MaxValue : Min = Integer.MinValue
            Case DT_Type.F : Max = Single.MaxValue : Min = Single.MinValue
            Case DT_Type.ULng : Max = ULong.MaxValue
            Case DT_Type.Lng : Max = Long.MaxValue : Min = Long.MinValue
            Case Else : Max = Double.MaxValue : Min = Double.MinValue
        End Select
        For i = 0 To 15
            ' Addresses step by the type's word size, so D from 10 gives 10, 12, 14 and onward.
            Dim Addr = CInt(NumericUpDown2.Value) + i * TypeWords(WordType)
            DT_(i).Text = Area.ToString & Addr
            With DT_Lamp(i)
                .Type = Area
                .DTType = WordType
                .ShowMode = WordShow
                .DecimalPlaces = NumericUpDown4.Value
                .Addr = Addr
                .MinNum = Min / Scale
                .MaxNum = Max / Scale
            End With
            DT_Remarks(i).Text = RemarksOf(Area, Addr)
        Next
    End Sub
#End Region

#Region "Timer/counter page"
    Private Sub ComboBox3_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox3.SelectedIndexChanged
        If ComboBox3.SelectedIndex < 0 Then Exit Sub
        TCArea = ComboBox3.SelectedIndex
        ' A T or C page holds 16 entries, so the start stops 16 short of the array's length, held
        ' at 0 as in SetStart.
        SetStart(NumericUpDown3, VScrollBar3, If(TCArea = 0, PLC.T.Length, PLC.C.Length) - 16, NumSave(2, TCArea))
        ShowTimers()
    End Sub

    Private Sub NumericUpDown3_ValueChanged(sender As Object, e As EventArgs) Handles NumericUpDown3.ValueChanged
        If Filling Then Exit Sub
        NumSave(2, TCArea) = CInt(NumericUpDown3.Value)
        VScrollBar3.Value = CInt(NumericUpDown3.Value)
        ShowTimers()
    End Sub

    Private Sub VScrollBar3_ValueChanged(sender As Object, e As EventArgs) Handles VScrollBar3.ValueChanged
        If Not Filling Then NumericUpDown3.Value = VScrollBar3.Value
    End Sub

    ''' <summary>16 timers or counters: output lamp, SV and EV entries.</summary>
    Private Sub ShowTimers()
        If TC_(0) Is Nothing Then Exit Sub
        Dim IsT = (TCArea = 0)
        For i = 0 To 15
            Dim Addr = CInt(NumericUpDown3.Value) + i
            TC_(i).Type = If(IsT, Bit_Type.T, Bit_Type.CT)
            TC_(i).Addr = Addr
            TC_(i).OnShowText = If(IsT, "T", "C") & Addr
            TC_(i).OffShowText = TC_(i).OnShowText
            TCS_Lamp(i).Type = If(IsT, Data_Type.T_SV, Data_Type.C_SV)
            TCE_Lamp(i).Type = If(IsT, Data_Type.T_EV, Data_Type.C_EV)
            ' SV and EV share the row's address and the 0..65535 range.
            For Each Box In {TCS_Lamp(i), TCE_Lamp(i)}
                Box.Addr = Addr
                Box.MinNum = 0
                Box.MaxNum = UShort.MaxValue
            Next
            ' The row's remark is looked up under the SV type, so the output lamp and EV entry
            ' share it.
            TC_Remarks(i).Text = RemarksOf(If(IsT, Data_Type.T_SV, Data_Type.C_SV), Addr)
        Next
    End Sub
#End Region

#Region "Axis page"
    Private Sub MyComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles MyComboBox1.SelectedIndexChanged
        If MyComboBox1.SelectedIndex < 0 Then Exit Sub
        ' CardNum is set before IOFormCheck3 is called with the form.
        CardNum = MyComboBox1.SelectedIndex
        PLC.IOFormCheck3(Me)
    End Sub

    Private Sub MyComboBox2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles MyComboBox2.SelectedIndexChanged
        ' Nothing is called while the list has no selection.
        If MyComboBox2.SelectedIndex >= 0 Then PLC.IOFormCheck1(Me)
    End Sub
#End Region

    ''' <summary>Forcing on: a click on a lamp inverts its bit and the entries write; off: the pages only show.</summary>
    Private Sub MyButton1_Click(sender As Object, e As EventArgs) Handles MyButton1.Click
        ' Forcing is shown by a red button, and every row's entry is switched together.
        Force = Not Force
        MyButton1.BackColor = If(Force, Color.Red, SystemColors.Control)
        For i = 0 To 15
            BitLamp(i).EEnabled = Force
            TC_(i).EEnabled = Force
            TCS_Lamp(i).EEnabled = Force
            TCE_Lamp(i).EEnabled = Force
            DT_Lamp(i).EEnabled = Force
        Next
    End Sub

    Private Sub RemarksEdited(sender As Object)
        ' An edit only raises the flag. The reload waits for Timer1, so several edits within one
        ' interval cause a single reload.
        DataUpdate = True
    End Sub

    ''' <summary>After a remark was edited (on any IOForm) the pages show the new remarks.</summary>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        If Not DataUpdate Then Exit Sub
        ' The flag is cleared before the reload, so an edit made while the pages reload raises it
        ' again for the next tick.
        DataUpdate = False
        ShowBits()
        ShowWords()
        ShowTimers()
    End Sub

End Class
