' Sets up a PLC parameter form and keeps its per-item inputs pointed at the right PLC addresses.
' On load it applies input limits, works out CenPos from the centering flags and Panle's size,
' removes groups for disabled features while narrowing the form, and moves the mark inputs to
' L-type addresses when MarkEx is set. When a count input changes, its handler rebuilds the
' matching combo list and enables or disables the detail inputs. Setting that combo's
' SelectedIndex to 0 lets its selection handler assign the first item's addresses, so selection
' only works after a count handler has filled the list.
Partial Public Class BKForm
    Inherits PLCForm

    Private Sub BKForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Skips all setup in the designer, so the form can render without reading the feature
        ' flags or Panle.
        If DesignMode Then Exit Sub
        PlcNumInput1.MaxNum = Max_L
        PlcNumInput2.MaxNum = Max_W
        '========================这里是取产品中心========================
        Select Case True
            ' Select Case True runs the first case whose flags hold. X comes from Panle.Width and
            ' Y from Panle.Length, so a 200×100 panel with both flags on gives (100, 50).
            Case LRCenPos_EN And UDCenPos_EN
                CenPos.X = Panle.Width / 2
                CenPos.Y = Panle.Length / 2
            Case (Not LRCenPos_EN) And UDCenPos_EN
                CenPos.X = 0
                CenPos.Y = Panle.Length / 2
            Case LRCenPos_EN And (Not UDCenPos_EN)
                CenPos.X = Panle.Width / 2
                ' Without up-down centering, Y sits at Panle.Length when UDNegative_EN is set,
                ' otherwise at 0.
                If UDNegative_EN Then
                    CenPos.Y = Panle.Length
                Else
                    CenPos.Y = 0
                End If
            Case Else
                CenPos.X = 0
                If UDNegative_EN Then
                    CenPos.Y = Panle.Length
                Else
                    CenPos.Y = 0
                End If
        End Select
        '========================界面刷新=======================================================
        If Vision_EN Or Ag_EN Then
            ' If Vision or Ag is enabled, only the disabled group is removed; otherwise the whole
            ' container goes and the form narrows by 165.
            If Not Vision_EN Then TableLayoutPanel1.Controls.Remove(Vision)
            If Not Ag_EN Then TableLayoutPanel1.Controls.Remove(银胶)
        Else
            TableLayoutPanel4.Controls.Remove(TableLayoutPanel1)
            Width = Width - 165
        End If
        If Not IC_EN Then TableLayoutPanel4.Controls.Remove(IC)
        If Not FPC_EN Then TableLayoutPanel4.Controls.Remove(FPC)
        ' ITO is removed only when IC and FPC are both off, and the 338 reduction adds to any
        ' earlier 165.
        If Not IC_EN And Not FPC_EN Then
            TableLayoutPanel4.Controls.Remove(ITO)
            Width = Width - 338
        End If
        ' With MarkEx, the four mark inputs become L-type at addresses 100, 102, 104 and 106, two
        ' apart.
        If Panle.MarkEx Then
            X1.DTType = DT_Type.L 'dt L类型
            Y1.DTType = DT_Type.L 'dt L类型
            X2.DTType = DT_Type.L 'dt L类型
            Y2.DTType = DT_Type.L 'dt L类型
            X1.Addr = 100
            Y1.Addr = 102
            X2.Addr = 104
            Y2.Addr = 106
        End If
    End Sub

    Private Sub MyComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles MyComboBox1.SelectedIndexChanged
        ' Each IC uses four consecutive addresses from 15, and the label shows index + 1, so index
        ' 2 (IC 3) maps to 23–26.
        GroupBox6.Text = "IC  " & MyComboBox1.SelectedIndex + 1
        PlcNumInput9.Addr = MyComboBox1.SelectedIndex * 4 + 15
        PlcNumInput10.Addr = MyComboBox1.SelectedIndex * 4 + 16
        PlcNumInput11.Addr = MyComboBox1.SelectedIndex * 4 + 17
        PlcNumInput12.Addr = MyComboBox1.SelectedIndex * 4 + 18
    End Sub

    Private Sub MyComboBox2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles MyComboBox2.SelectedIndexChanged
        GroupBox7.Text = "FPC  " & MyComboBox2.SelectedIndex + 1
        ' Each FPC uses three addresses from 56, so index 1 maps to 59, 60 and 61.
        PlcNumInput13.Addr = MyComboBox2.SelectedIndex * 3 + 56
        PlcNumInput14.Addr = MyComboBox2.SelectedIndex * 3 + 57
        PlcNumInput15.Addr = MyComboBox2.SelectedIndex * 3 + 58
    End Sub

    Private Sub MyComboBox3_SelectedIndexChanged(sender As Object, e As EventArgs) Handles MyComboBox3.SelectedIndexChanged
        GroupBox8.Text = "银胶  " & MyComboBox3.SelectedIndex + 1
        ' Each 银胶 item uses two addresses from 81, so index 0 maps to 81 and 82.
        PlcNumInput18.Addr = MyComboBox3.SelectedIndex * 2 + 81
        PlcNumInput19.Addr = MyComboBox3.SelectedIndex * 2 + 82
    End Sub

    Private Sub PlcNumInput8_TextChanged(sender As Object, e As EventArgs) Handles PlcNumInput8.TextChanged
        ' Rebuilds the list from Panle.IC_Count. With a zero count the list stays empty and the
        ' inputs are disabled but keep their last addresses.
        MyComboBox1.Items.Clear()
        If Panle.IC_Count > 0 Then
            MyComboBox1.EEnabled = True
            For i As Integer = 1 To Panle.IC_Count
                MyComboBox1.Items.Add(i)
            Next
            MyComboBox1.SelectedIndex = 0
        Else
            MyComboBox1.EEnabled = False
        End If
        If Panle.IC_Count > 0 Then
            PlcNumInput9.EEnabled = True
            PlcNumInput10.EEnabled = True
            PlcNumInput11.EEnabled = True
            PlcNumInput12.EEnabled = True
        Else
            PlcNumInput9.EEnabled = False
            PlcNumInput10.EEnabled = False
            PlcNumInput11.EEnabled = False
            PlcNumInput12.EEnabled = False
        End If
    End Sub

    ''' <summary>
    ''' Runs on PlcNumInput17's text change and applies the same pattern using Panle.FPC_Count.
    ''' </summary>
    Private Sub PlcNumInput15_TextChanged(sender As Object, e As EventArgs) Handles PlcNumInput17.TextChanged
        MyComboBox2.Items.Clear()
        If Panle.FPC_Count > 0 Then
            MyComboBox2.EEnabled = True
            For i As Integer = 1 To Panle.FPC_Count
                MyComboBox2.Items.Add(i)
            Next
            MyComboBox2.SelectedIndex = 0
        Else
            MyComboBox2.EEnabled = False
        End If
        If Panle.FPC_Count > 0 Then
            PlcNumInput13.EEnabled = True
            PlcNumInput15.EEnabled = True
            PlcNumInput14.EEnabled = True
        Else
            PlcNumInput13.EEnabled = False
            PlcNumInput15.EEnabled = False
            PlcNumInput14.EEnabled = False
        End If
    End Sub

    Private Sub PlcNumInput16_TextChanged(sender As Object, e As EventArgs) Handles PlcNumInput16.TextChanged
        MyComboBox3.Items.Clear()
        ' The count comes directly from PLC.DT(80).S rather than from Panle, and it is read twice.
        If PLC.DT(80).S > 0 Then
            MyComboBox3.EEnabled = True
            For i As Integer = 1 To PLC.DT(80).S
                MyComboBox3.Items.Add(i)
            Next
            MyComboBox3.SelectedIndex = 0
        Else
            MyComboBox3.EEnabled = False
        End If
        If PLC.DT(80).S > 0 Then
            PlcNumInput18.EEnabled = True
            PlcNumInput19.EEnabled = True
        Else
            PlcNumInput18.EEnabled = False
            PlcNumInput19.EEnabled = False
        End If
    End Sub

End Class
