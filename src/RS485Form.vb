' Monitoring and tuning screen for RS485 stations reached through PLC.RS485: one tab for
' temperature-style controllers and one for electronic scales. Load closes the form unless the PLC
' runs, the port is open and at least one station exists, then fills the selectors and starts
' Timer1. Each tick reads the selected controller by Addr1 and the selected scale by Addr2 and
' repaints the labels. The click handlers get a value from NumKeyPad and write it to the station
' in Addr. The selector and tab handlers keep Addr, Addr1, Addr2 and DTC_Panel in step.
Imports PLCAP.PLC
Imports PLCAP.RS485

Public Class RS485Form
    ''' <summary>
    ''' One-based station number passed to every Write_Data and Write_Data_Bit call. Both selectors
    ''' and the tab handler overwrite it, so writes go to whichever station was set last.
    ''' </summary>
    Private Addr As Byte
    ''' <summary>
    ''' Zero-based index of the selected controller, used for every read from PLC.RS485 and for
    ''' DTC_Str.
    ''' </summary>
    Private Addr1 As Byte
    ''' <summary>
    ''' Zero-based index of the selected scale, used for ST03D_Weight and ST03D_Str.
    ''' </summary>
    Private Addr2 As Byte
    ''' <summary>
    ''' Base DT address of the scale block: each scale owns four consecutive addresses starting at
    ''' ST03D_Addr + index * 4.
    ''' </summary>
    Public ST03D_Addr As Integer
    ''' <summary>
    ''' Copied into the four numeric inputs during Load, so it must be set before the form is shown.
    ''' </summary>
    Public User As _User = _User.调机员
    ''' <summary>
    ''' Keypad limits for the setpoint only. The other fields use fixed limits in their handlers.
    ''' </summary>
    Public SV_Max As Integer = 100
    Public SV_Min As Integer = 0
    ''' <summary>
    ''' Offset subtracted from the scaled current reading. A raw 125 with CT = 0.5 shows "电流:12.0A".
    ''' </summary>
    Public CT As Double = 0
    ''' <summary>
    ''' Optional names indexed by Addr1, so when set it needs at least DTC_Count entries. When
    ''' Nothing, the title shows the station number.
    ''' </summary>
    Public DTC_Str() As String
    Public ST03D_Str() As String

    ''' <summary>
    ''' Stays False until Load has finished. Keypad and tab handlers do nothing before then, so
    ''' events raised while Load fills selectors and removes tabs are ignored.
    ''' </summary>
    Dim EN As Boolean
    ''' <summary>
    ''' Clears the shared DTC_Panel flag that Load and the tab handler set while a controller is on
    ''' screen.
    ''' </summary>
    Private Sub DTC_Form_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        DTC_Panel = False
    End Sub
    ''' <summary>
    ''' The checks run in order and each closes the form and leaves early. No selector is filled or
    ''' timer started unless the PLC runs, the port is open and at least one device exists.
    ''' </summary>
    Private Sub DTE10P_Form_Load(sender As Object, e As EventArgs) Handles Me.Load

        If DesignMode Then
            Exit Sub
        End If

        If PLCRun = False Then
            Me.Close()
            Exit Sub
        End If
        If PLC.RS485.IsOpen = False Then
            Me.Close()
            Exit Sub
        End If

        If DTC_Count = 0 And ST03D_Count = 0 Then
            Me.Close()
            Exit Sub
        End If

        ' Access level for the four scale inputs.
        PlcNumInput1.UserNum = User
        PlcNumInput2.UserNum = User
        PlcNumInput3.UserNum = User
        PlcNumInput4.UserNum = User


        ' Offers station numbers 1..DTC_Count. Setting SelectedIndex to 0 raises
        ' 编号_SelectedIndexChanged, which fills Addr1, Addr, DTC_Panel_Addr and the title.
        If DTC_Count > 0 Then
            DTC_Panel = True
            编号.Items.Clear()
            For i = 1 To DTC_Count
                编号.Items.Add(i)
            Next
            编号.SelectedIndex = 0
        Else
            ' With no controllers the scale tab becomes index 0. That is why the tab handler picks
            ' its case by device counts rather than by tab index alone.
            TabControl1.Controls.Remove(TabPage1)
        End If

        ' Same as above for scales. Setting SelectedIndex raises 编号1_SelectedIndexChanged, which
        ' sets the four input addresses.
        If ST03D_Count > 0 Then
            For i = 1 To ST03D_Count
                编号1.Items.Add(i)
            Next
            编号1.SelectedIndex = 0
        Else
            TabControl1.Controls.Remove(TabPage2)
        End If

        ' Opens on the first remaining tab.
        TabControl1.SelectedIndex = 0

        ' Polling starts before EN is set, but the first tick only reads, so order is not critical
        ' here.
        Timer1.Start()
        EN = True
    End Sub

    ''' <summary>
    ''' The timer is stopped for the whole refresh so a slow serial read cannot cause overlapping
    ''' ticks. It is restarted at the end and in the Catch so polling resumes after an error.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        Try
            Timer1.Stop()
            ' Controller lamps use a bright colour when the bit is on and a dark shade of the same
            ' hue when it is off.
            If DTC_Count > 0 Then

                If PLC.RS485.RUN(Addr1) Then
                    Run.BackColor = Color.Lime
                Else
                    Run.BackColor = Color.Green
                End If

                If PLC.RS485.AT(Addr1) Then
                    AT.BackColor = Color.Orange
                Else
                    AT.BackColor = Color.SaddleBrown
                End If

                If PLC.RS485.Out1(Addr1) Then
                    Out1.BackColor = Color.Yellow
                Else
                    Out1.BackColor = Color.Olive
                End If

                If PLC.RS485.Out2(Addr1) Then
                    ALM1.BackColor = Color.Red
                Else
                    ALM1.BackColor = Color.Maroon
                End If

                电流.Text = "电流:" + Format(PLC.RS485.CT_Current(Addr1) / 10 - CT, "0.0") + "A"

                ' InputType above 12 shows registers as they are. Otherwise values are in tenths
                ' and divided by 10, so a raw 253 shows as 25.3.
                If PLC.RS485.InputType > 12 Then '浮点显示
                    ' These PV codes are shown as text in red instead of a reading. Any other
                    ' value is treated as a measurement.
                    Select Case PLC.RS485.PV(Addr1)
                        Case 32770
                            PV.Text = "Error_C"
                            PV.ForeColor = Color.Red
                        Case 32771
                            PV.Text = "Error_H"
                            PV.ForeColor = Color.Red
                        Case 32772
                            PV.Text = "Error_D"
                            PV.ForeColor = Color.Red
                        Case 32774
                            PV.Text = "Error_BL"
                            PV.ForeColor = Color.Red
                        Case 32775
                            PV.Text = "Probe_A"
                            PV.ForeColor = Color.Red
                        Case Else
                            PV.Text = PLC.RS485.PV(Addr1)

                            Select Case True
                                ' Compared in raw units, so the same test works in both display
                                ' modes. With SV 2000 and ALM_U 50, PV 2051 turns red; with ALM_D
                                ' 30, PV 1969 turns lime; anything between stays white.
                                Case PLC.RS485.PV(Addr1) > PLC.RS485.SV(Addr1) + PLC.RS485.ALM_U(Addr1)
                                    PV.ForeColor = Color.Red
                                Case PLC.RS485.PV(Addr1) < PLC.RS485.SV(Addr1) - PLC.RS485.ALM_D(Addr1)
                                    PV.ForeColor = Color.Lime
                                Case Else
                                    PV.ForeColor = Color.White
                            End Select


                    End Select
                    SV.Text = PLC.RS485.SV(Addr1)

                    OUT.Text = PLC.RS485.OUT_Value(Addr1)
                    OUT_U.Text = PLC.RS485.OUT_Max(Addr1)
                    OUT_D.Text = PLC.RS485.OUT_Min(Addr1)
                    温度误差.Text = PLC.RS485.补偿值(Addr1)
                    ALM_U.Text = PLC.RS485.ALM_U(Addr1)
                    ALM_D.Text = PLC.RS485.ALM_D(Addr1)
                Else '定点显示
                    ' Same code table as the branch above, but readings are shown with one
                    ' decimal.
                    Select Case PLC.RS485.PV(Addr1)
                        Case 32770
                            PV.Text = "Error_C"
                            PV.ForeColor = Color.Red
                        Case 32771
                            PV.Text = "Error_H"
                            PV.ForeColor = Color.Red
                        Case 32772
                            PV.Text = "Error_D"
                            PV.ForeColor = Color.Red
                        Case 32774
                            PV.Text = "Error_BL"
                            PV.ForeColor = Color.Red
                        Case 32775
                            PV.Text = "Probe_A"
                            PV.ForeColor = Color.Red
                        Case Else
                            PV.Text = Format(PLC.RS485.PV(Addr1) / 10, "0.0")

                            Select Case True
                                Case PLC.RS485.PV(Addr1) > PLC.RS485.SV(Addr1) + PLC.RS485.ALM_U(Addr1)
                                    PV.ForeColor = Color.Red
                                Case PLC.RS485.PV(Addr1) < PLC.RS485.SV(Addr1) - PLC.RS485.ALM_D(Addr1)
                                    PV.ForeColor = Color.Lime
                                Case Else
                                    PV.ForeColor = Color.White
                            End Select


                    End Select

                    ' Every register on this tab is shown in tenths here, so 1005 on OUT_Max
                    ' appears as 100.5.
                    SV.Text = Format(PLC.RS485.SV(Addr1) / 10, "0.0")
                    OUT.Text = Format(PLC.RS485.OUT_Value(Addr1) / 10, "0.0")
                    OUT_U.Text = Format(PLC.RS485.OUT_Max(Addr1) / 10, "0.0")
                    OUT_D.Text = Format(PLC.RS485.OUT_Min(Addr1) / 10, "0.0")

                    温度误差.Text = Format(PLC.RS485.补偿值(Addr1) / 10, "0.0")
                    ALM_U.Text = Format(PLC.RS485.ALM_U(Addr1) / 10, "0.0")
                    ALM_D.Text = Format(PLC.RS485.ALM_D(Addr1) / 10, "0.0")
                End If
            End If

            ' Scale tab: shows the weight of the station at Addr2, then calls
            ' IterateThroughControls on the whole form.
            If ST03D_Count > 0 Then

                PV1.Text = PLC.RS485.ST03D_Weight(Addr2)
                IterateThroughControls(Me)
            End If


            Timer1.Start()
        Catch ex As Exception
            ' Shown on every failing tick. Timer1.Start follows the modal box, so no further tick
            ' runs until it is dismissed.
            MsgBox(ex.ToString, MsgBoxStyle.OkOnly, "")
            Timer1.Start()
        End Try
    End Sub

    ''' <summary>
    ''' Decimal places follow the display mode: none for InputType above 12, one otherwise. In
    ''' fixed-point mode the entry is multiplied by 10, so 25.5 is written to &amp;H1001 as 255.
    ''' </summary>
    Private Sub SV_Click(sender As Object, e As EventArgs) Handles SV.Click
        Try
            If EN Then
                If PLC.RS485.InputType > 12 Then
                    NumKeyPad.Float_Num = 0
                Else
                    NumKeyPad.Float_Num = 1
                End If
                NumKeyPad.MAX = SV_Max
                NumKeyPad.MIN = SV_Min

                If NumKeyPad.ShowDialog() = DialogResult.OK Then
                    Dim num As Double = NumKeyPad.NumOutput
                    If PLC.RS485.InputType > 12 Then
                        PLC.RS485.Write_Data(Addr, &H1001, num)
                    Else
                        PLC.RS485.Write_Data(Addr, &H1001, num * 10)
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Upper output limit, entered as 0..100 and written to &amp;H1037 with the same ×10 rule as
    ''' the setpoint.
    ''' </summary>
    Private Sub OUT_U_Click(sender As Object, e As EventArgs) Handles OUT_U.Click
        Try

            If EN Then
                If PLC.RS485.InputType > 12 Then
                    NumKeyPad.Float_Num = 0
                Else
                    NumKeyPad.Float_Num = 1
                End If
                NumKeyPad.MAX = 100
                NumKeyPad.MIN = 0

                If NumKeyPad.ShowDialog() = DialogResult.OK Then
                    Dim num As Double = NumKeyPad.NumOutput
                    If PLC.RS485.InputType > 12 Then
                        PLC.RS485.Write_Data(Addr, &H1037, num)
                    Else
                        PLC.RS485.Write_Data(Addr, &H1037, num * 10)
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Lower output limit, 0..100, written to &amp;H1038 with the ×10 rule in fixed-point mode.
    ''' </summary>
    Private Sub OUT_D_Click(sender As Object, e As EventArgs) Handles OUT_D.Click
        Try
            If EN Then
                If PLC.RS485.InputType > 12 Then
                    NumKeyPad.Float_Num = 0
                Else
                    NumKeyPad.Float_Num = 1
                End If
                NumKeyPad.MAX = 100
                NumKeyPad.MIN = 0

                If NumKeyPad.ShowDialog() = DialogResult.OK Then
                    Dim num As Double = NumKeyPad.NumOutput
                    If PLC.RS485.InputType > 12 Then
                        PLC.RS485.Write_Data(Addr, &H1038, num)
                    Else
                        PLC.RS485.Write_Data(Addr, &H1038, num * 10)
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Compensation accepts −20..20. In fixed-point mode −1.5 is written to &amp;H1016 as −15.
    ''' </summary>
    Private Sub 温度误差_Click(sender As Object, e As EventArgs) Handles 温度误差.Click
        Try
            If EN Then
                If PLC.RS485.InputType > 12 Then
                    '浮点显示
                    NumKeyPad.Float_Num = 0
                Else
                    NumKeyPad.Float_Num = 1
                End If

                NumKeyPad.MAX = 20
                NumKeyPad.MIN = -20

                If NumKeyPad.ShowDialog() = DialogResult.OK Then
                    Dim num As Double = NumKeyPad.NumOutput

                    If PLC.RS485.InputType > 12 Then '浮点显示
                        PLC.RS485.Write_Data(Addr, &H1016, num)

                    Else
                        PLC.RS485.Write_Data(Addr, &H1016, num * 10)
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Upper alarm band, 0..20, written to &amp;H1024. The timer uses it as the distance above SV
    ''' that turns PV red.
    ''' </summary>
    Private Sub ALM_U_Click(sender As Object, e As EventArgs) Handles ALM_U.Click
        Try
            If EN Then
                If PLC.RS485.InputType > 12 Then '浮点显示
                    NumKeyPad.Float_Num = 0
                Else
                    NumKeyPad.Float_Num = 1
                End If

                NumKeyPad.MAX = 20
                NumKeyPad.MIN = 0

                If NumKeyPad.ShowDialog() = DialogResult.OK Then
                    Dim num As Double = NumKeyPad.NumOutput


                    If PLC.RS485.InputType > 12 Then '浮点显示
                        PLC.RS485.Write_Data(Addr, &H1024, num)
                    Else
                        PLC.RS485.Write_Data(Addr, &H1024, num * 10)
                    End If

                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Lower alarm band, 0..20, written to &amp;H1025. The timer uses it as the distance below SV
    ''' that turns PV lime.
    ''' </summary>
    Private Sub ALM_D_Click(sender As Object, e As EventArgs) Handles ALM_D.Click
        Try
            If EN Then
                If PLC.RS485.InputType > 12 Then '浮点显示
                    NumKeyPad.Float_Num = 0
                Else
                    NumKeyPad.Float_Num = 1
                End If

                NumKeyPad.MAX = 20
                NumKeyPad.MIN = 0

                If NumKeyPad.ShowDialog() = DialogResult.OK Then
                    Dim num As Double = NumKeyPad.NumOutput
                    If PLC.RS485.InputType > 12 Then '浮点显示
                        PLC.RS485.Write_Data(Addr, &H1025, num)
                    Else
                        PLC.RS485.Write_Data(Addr, &H1025, num * 10)
                    End If

                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Toggles bit &amp;H813 against the last read state of the AT lamp. The read uses Addr1 and
    ''' the write uses Addr.
    ''' </summary>
    Private Sub AT_DoubleClick(sender As Object, e As EventArgs) Handles AT.DoubleClick
        If PLC.RS485.AT(Addr1) Then
            PLC.RS485.Write_Data_Bit(Addr, &H813, Bit_OnOff.To_Off)
        Else
            PLC.RS485.Write_Data_Bit(Addr, &H813, Bit_OnOff.To_On)
        End If
    End Sub

    ''' <summary>
    ''' Toggles bit &amp;H814 the same way, using the RUN state read for Addr1.
    ''' </summary>
    Private Sub Run_DoubleClick(sender As Object, e As EventArgs) Handles Run.DoubleClick
        If PLC.RS485.RUN(Addr1) Then
            PLC.RS485.Write_Data_Bit(Addr, &H814, Bit_OnOff.To_Off)
        Else
            PLC.RS485.Write_Data_Bit(Addr, &H814, Bit_OnOff.To_On)
        End If
    End Sub

    ''' <summary>
    ''' Index 2 gives Addr1 = 2 for reads and Addr = 3 for writes and DTC_Panel_Addr.
    ''' </summary>
    Private Sub 编号_SelectedIndexChanged(sender As Object, e As EventArgs) Handles 编号.SelectedIndexChanged
        Addr1 = 编号.SelectedIndex
        Addr = Addr1 + 1
        DTC_Panel_Addr = Addr
        Me.Text = "RS485监视画面 -" & Addr
        ' The title set just above is replaced here by the name or the number.
        If DTC_Str IsNot Nothing Then
            Me.Text = "RS485监视画面 -" + DTC_Str(Addr1)
        Else
            Me.Text = "RS485监视画面 -" & Addr
        End If
    End Sub

    ''' <summary>
    ''' Rebinds the four inputs to the chosen scale's block. With ST03D_Addr = 100 and index 2 they
    ''' use 108, 109, 110 and 111.
    ''' </summary>
    Private Sub 编号1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles 编号1.SelectedIndexChanged
        Addr2 = 编号1.SelectedIndex
        Addr = Addr2 + 1
        If ST03D_Str IsNot Nothing Then
            Me.Text = "电子秤#" & ST03D_Str(Addr2)
        Else
            Me.Text = "电子秤#" & Addr
        End If

        PlcNumInput1.Addr = ST03D_Addr + 编号1.SelectedIndex * 4
        PlcNumInput2.Addr = ST03D_Addr + 编号1.SelectedIndex * 4 + 1
        PlcNumInput3.Addr = ST03D_Addr + 编号1.SelectedIndex * 4 + 2
        PlcNumInput4.Addr = ST03D_Addr + 编号1.SelectedIndex * 4 + 3
    End Sub

    ''' <summary>
    ''' Rebuilds selection state for the tab now shown, forcing index 0 if nothing is selected.
    ''' Exceptions here are swallowed, so a failure leaves the previous addresses in place.
    ''' </summary>
    Private Sub TabControl1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TabControl1.SelectedIndexChanged
        Try
            If EN Then

                Select Case True
                    ' Only controllers remain, so whichever tab index is reported, the controller
                    ' page is showing.
                    Case DTC_Count > 0 And ST03D_Count = 0
                        If 编号.SelectedIndex < 0 Then 编号.SelectedIndex = 0
                        Addr1 = 编号.SelectedIndex
                        Addr = Addr1 + 1
                        DTC_Panel = True
                        DTC_Panel_Addr = Addr
                        Me.Text = "RS485监视画面 -" & If(DTC_Str IsNot Nothing, DTC_Str(Addr1), Addr.ToString())
                    ' Only scales remain. DTC_Panel is cleared because no controller is on screen.
                    Case DTC_Count = 0 And ST03D_Count > 0

                        If 编号1.SelectedIndex < 0 Then 编号1.SelectedIndex = 0
                        Addr2 = 编号1.SelectedIndex
                        Addr = Addr2 + 1
                        DTC_Panel = False
                        Me.Text = "电子秤#" & If(ST03D_Str IsNot Nothing, ST03D_Str(Addr2), Addr.ToString())

                        PlcNumInput1.Addr = ST03D_Addr + 编号1.SelectedIndex * 4
                        PlcNumInput2.Addr = ST03D_Addr + 编号1.SelectedIndex * 4 + 1
                        PlcNumInput3.Addr = ST03D_Addr + 编号1.SelectedIndex * 4 + 2
                        PlcNumInput4.Addr = ST03D_Addr + 编号1.SelectedIndex * 4 + 3
                    ' Both tabs exist, so index 0 is the controller tab and 1 is the scale tab.
                    Case DTC_Count > 0 And ST03D_Count > 0
                        Select Case TabControl1.SelectedIndex
                            Case 0
                                If 编号.SelectedIndex < 0 Then 编号.SelectedIndex = 0
                                Addr1 = 编号.SelectedIndex
                                Addr = Addr1 + 1
                                DTC_Panel = True
                                DTC_Panel_Addr = Addr
                                Me.Text = "RS485监视画面 -" & If(DTC_Str IsNot Nothing, DTC_Str(Addr1), Addr.ToString())

                            Case 1
                                If 编号1.SelectedIndex < 0 Then 编号1.SelectedIndex = 0
                                Addr2 = 编号1.SelectedIndex
                                Addr = Addr2 + 1
                                DTC_Panel = False
                                Me.Text = "电子秤#" & If(ST03D_Str IsNot Nothing, ST03D_Str(Addr2), Addr.ToString())

                                PlcNumInput1.Addr = ST03D_Addr + 编号1.SelectedIndex * 4
                                PlcNumInput2.Addr = ST03D_Addr + 编号1.SelectedIndex * 4 + 1
                                PlcNumInput3.Addr = ST03D_Addr + 编号1.SelectedIndex * 4 + 2
                                PlcNumInput4.Addr = ST03D_Addr + 编号1.SelectedIndex * 4 + 3


                        End Select
                End Select
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Caps input 2 at input 1's current DT value.
    ''' </summary>
    Private Sub PlcNumInput1_TextChanged(sender As Object, e As EventArgs) Handles PlcNumInput1.TextChanged
        PlcNumInput2.MaxNum = DT(PlcNumInput1.Addr).S
    End Sub

    ''' <summary>
    ''' Floors input 1 at input 2's current DT value. Together with the handler above, input 2
    ''' cannot be set above input 1.
    ''' </summary>
    Private Sub PlcNumInput2_TextChanged(sender As Object, e As EventArgs) Handles PlcNumInput2.TextChanged
        PlcNumInput1.MinNum = DT(PlcNumInput2.Addr).S
    End Sub
End Class
