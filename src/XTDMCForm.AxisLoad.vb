' Lets the operator inspect one motion-card axis at a time by copying that axis's stored settings
' into the form's controls. On load it checks that a card is present, titles the window with the
' card's version strings, lists one combo entry per axis and starts Timer1. Choosing an axis sets
' the shared index Z, which the other steps read, and then refills every control from that axis.
' MyLoad is false while controls are being filled and becomes true only after the selection
' handler finishes. Closing the form sets it back to false.
Partial Public Class XTDMCForm
    Inherits PLCAP.PLCForm

    Private Sub LTDMCForm_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed

        MyLoad = False

    End Sub
    Private Sub LTDMCForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Skips all card access when the form is hosted by the designer.
        If Not Me.DesignMode Then
            ' With no card, no Card member is read; Exit Sub is needed because Close does not end
            ' this method.
            If (XTControler.CardCount <= 0) Then
                MsgBox("Not detected card,Monitoring prohibited!", 0, "Msg")
                Me.Close()
                Exit Sub
            End If

            MyLoad = False
            ' Only the English enum value gets the English title; any other language gets the
            ' Chinese one.
            Select Case (Language.SysLanguage)
                Case Language.LanguageEnum.英文
                    Me.Text = "Card Server Version:" & XTControler.Card.ServerVersion & " Slaver Version:" & XTControler.Card.SlaverVersion
                Case Else
                    Me.Text = "控制卡服务版本:" & XTControler.Card.ServerVersion & " 从站版本:" & XTControler.Card.SlaverVersion
            End Select

            ' Entries are the integers 0 to AxisCount-1, so an item's index equals its axis
            ' number. For example, AxisCount 4 gives 0,1,2,3.
            ComboBox1.Items.Clear()
            For I As Integer = 0 To XTControler.Card.AxisCount - 1
                ComboBox1.Items.Add(I)
            Next
            ' Moving the selection from -1 to 0 raises SelectedIndexChanged, which loads axis 0
            ' and sets Z before the lines below. This needs AxisCount of at least 1.
            ComboBox1.SelectedIndex = 0

            ' Links the two jog controls so slow cannot go above the fast speed and fast cannot go
            ' below the slow speed.
            JOG_Slow.Maximum = XTControler.Card.Axis(Z).JOG_Fast
            JOG_Fast.Minimum = XTControler.Card.Axis(Z).JOG_Slow
            ' The timer starts only after the first axis has been loaded.
            Timer1.Start()
        End If

    End Sub


    Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox1.SelectedIndexChanged
        MyLoad = False
        ' Every Axis(Z) read below depends on this index.
        Z = ComboBox1.SelectedIndex
        PLC.SetManualNum(Me, XTControler.Card.Axis(Z).ProgramNum)

        ' Both buttons read and write at the axis number itself as their address.
        PlcButton1.RAddr = Z
        PlcButton1.WAddr = Z
        PlcButton2.RAddr = Z
        PlcButton2.WAddr = Z
        ' Each assignment has its own Try, so one failing value only shows its message and the
        ' remaining fields still load.
        Try
            ' Bounds are set before the values at the end so the new axis's jog speeds fit. For
            ' example, fast 100 and slow 10 give slow a maximum of 100 and fast a minimum of 10.
            JOG_Slow.Maximum = XTControler.Card.Axis(Z).JOG_Fast
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try

        Try
            JOG_Fast.Minimum = XTControler.Card.Axis(Z).JOG_Slow
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try


        Try
            ' The down control is capped by the up limit and the up control is floored by the down
            ' limit.
            RLimit_D.Maximum = XTControler.Card.Axis(Z).RLimit_UP
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try

        Try
            RLimit_U.Minimum = XTControler.Card.Axis(Z).RLimit_Down
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try

        Try
            ' A unit that matches none of the first three UnitStr entries leaves the previous
            ' selection in place.
            Select Case XTControler.Card.Axis(Z).Unit
                Case XTControler.UnitStr(0)
                    Unit.SelectedIndex = 0
                Case XTControler.UnitStr(1)
                    Unit.SelectedIndex = 1
                Case XTControler.UnitStr(2)
                    Unit.SelectedIndex = 2
            End Select

        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try

        Try
            Remarks.Text = XTControler.Card.Axis(Z).Remarks
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try

        Try
            Rotation.Checked = XTControler.Card.Axis(Z).Rotation
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try

        Try
            PPR.Value = XTControler.Card.Axis(Z).PPR
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try

        Try
            TurnDistance.Value = XTControler.Card.Axis(Z).TurnDistance
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try

        Try
            Max_Vel.Value = XTControler.Card.Axis(Z).Max_Vel
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try

        Try
            Acc.Value = XTControler.Card.Axis(Z).Acc
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try

        Try
            RLimit_U.Value = XTControler.Card.Axis(Z).RLimit_UP
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try

        Try
            RLimit_D.Value = XTControler.Card.Axis(Z).RLimit_Down
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try

        Try
            JOG_Fast.Value = XTControler.Card.Axis(Z).JOG_Fast
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try

        Try
            JOG_Slow.Value = XTControler.Card.Axis(Z).JOG_Slow
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try


        Try
            Home_Vel.Value = XTControler.Card.Axis(Z).Home_Vel
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try

        Try
            Home_Acc.Value = XTControler.Card.Axis(Z).Home_Acc
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try

        Try
            ' The stored home mode number is used directly as the list index.
            Home_Mode.SelectedIndex = XTControler.Card.Axis(Z).Home_Mode
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try

        Try
            Home_Pos.Value = XTControler.Card.Axis(Z).Home_Pos
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try

        Try
            ' Each polarity Type is used as the combo index in the same way.
            RDY_Polarity.SelectedIndex = XTControler.Card.Axis(Z).RDY.Type
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try

        Try
            INP_Polarity.SelectedIndex = XTControler.Card.Axis(Z).INP.Type
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try

        Try
            ALM_Polarity.SelectedIndex = XTControler.Card.Axis(Z).ALM.Type
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try

        Try
            EL_P_Polarity.SelectedIndex = XTControler.Card.Axis(Z).EL_P.Type
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try

        Try
            EL_N_Polarity.SelectedIndex = XTControler.Card.Axis(Z).EL_N.Type
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try

        Try
            Home_Polarity.SelectedIndex = XTControler.Card.Axis(Z).Home.Type
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try

        Try
            Enable_Polarity.SelectedIndex = XTControler.Card.Axis(Z).AxisEnable.Type
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
        ' Set true only once every field has been tried, even if some of them failed.
        MyLoad = True

    End Sub


End Class
