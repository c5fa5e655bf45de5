Imports System.Reflection

''' <summary>The I/O monitor (IOForm) and the axis settings screen (XTDMCForm), opened and driven as the operator does, with the scan refreshing them.</summary>
Public Class ScreenTests
    Implements IDisposable
    Public Sub New()
        Program.Start()
        PLC.SetUser(_User.景泰, UserChageMode.Man, "t")
        PLC.WR(902).B(0) = True ' manual mode of program 0
        PLC.WR(906).B(0) = True ' door 0 closed
    End Sub
    ''' <summary>
    ''' xUnit disposes each test's instance, so the manual-mode and door bits set in the constructor
    ''' are cleared after every test.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        PLC.WR(902).B(0) = False
        PLC.WR(906).B(0) = False
    End Sub

    ''' <summary>Lets the form's refresh run until Cond holds.</summary>
    Private Shared Function Until(Cond As Func(Of Boolean), Optional Ms As Integer = 3000) As Boolean
        Dim Sw = Diagnostics.Stopwatch.StartNew()
        ' Pumping messages lets the forms' timers refresh while the loop waits; the condition is
        ' read once more on return, so one that turns true at the deadline still passes.
        Do Until Cond() OrElse Sw.ElapsedMilliseconds > Ms : Application.DoEvents() : Threading.Thread.Sleep(5) : Loop
        Return Cond()
    End Function
    Private Shared Function Rows(Of T)(f As IOForm, Name As String) As T()
        ' Reads a private array field of IOForm by name; a wrong name makes GetField return
        ' Nothing, which ends in a NullReferenceException.
        Return CType(GetType(IOForm).GetField(Name, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(f), T())
    End Function
    Private Shared Sub Raise(c As Control, Handler As String)
        ' Calls a protected mouse handler such as OnMouseClick directly, with a single left click
        ' at (2,2).
        c.GetType.GetMethod(Handler, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(c, {New MouseEventArgs(MouseButtons.Left, 1, 2, 2, 0)})
    End Sub
    ''' <summary>Types Keys on the numeric keypad once it opens.</summary>
    Private Shared Sub Keys(ParamArray K As String())
        ' The keypad is shown modally by the call that follows, and that call returns only when
        ' the keypad closes; a WinForms timer still ticks inside that modal loop, so Keys must be
        ' called before the action that opens the pad.
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick, Sub()
                               Dim Pad = Application.OpenForms.OfType(Of KeyPads.NumKeyPad).FirstOrDefault(Function(o) o.Visible)
                               If Pad Is Nothing Then Return
                               ' The timer is disposed before typing so the keys are sent only
                               ' once.
                               t.Dispose()
                               Try
                                   ' Each key is found by its caption among the buttons of the
                                   ' pad's first child; a missing caption makes First throw.
                                   For Each s In K : Pad.Controls(0).Controls.OfType(Of Button).First(Function(b) b.Text = s).PerformClick() : Next
                               Catch
                                   Pad.Close() ' a failure, not a hang
                               End Try
                           End Sub
        t.Start()
    End Sub

    <Fact>
    Public Sub IOFormBitPageShowsTheChosenBitsAndForcesThemOnlyWhenForcingIsOn()
        ' The remark for R200.03 is stored before the form opens, so the form can show it.
        PLC.IO_db.Update(Bit_Type.R, 200.03, "夹紧", "")
        Dim f As New IOForm
        f.Show()
        Try
            f.ComboBox1.SelectedIndex = 2 ' R
            ' From start 200 the page covers R200.00 to R200.15, so lamp 15 is R200.15 and row 3
            ' is R200.03.
            f.NumericUpDown1.Value = 200
            Dim Lamps = Rows(Of PLCLamp1)(f, "BitLamp")
            Assert.Equal(200.15, Lamps(15).Addr)
            Assert.Equal("夹紧", Rows(Of Label)(f, "Bit_Remarks")(3).Text)
            PLC.R(200.03) = True
            ' A set bit shows red and a clear bit shows green.
            Assert.True(Until(Function() Lamps(3).BackColor = Drawing.Color.Red AndAlso Lamps(4).BackColor = Drawing.Color.Green))
            ' Forcing off: a click leaves the bit.
            Raise(Lamps(4), "OnMouseClick")
            Assert.False(PLC.R(200.04))
            Assert.True(Until(Function() f.MyButton1.Enabled))
            ' Once forcing is on, a click toggles the bit: R200.04 is set and R200.03, set
            ' earlier, is cleared.
            f.MyButton1.PerformClick()
            Raise(Lamps(4), "OnMouseClick")
            Assert.True(PLC.R(200.04))
            Raise(Lamps(3), "OnMouseClick")
            Assert.False(PLC.R(200.03))
        Finally
            f.Close()
            ' R200.03 was already cleared by the click; R200.04 is cleared here so both end off.
            PLC.R(200.04) = False
        End Try
    End Sub

    <Fact>
    Public Sub IOFormTimerPageShowsAndEntersSetAndElapsedValues()
        Dim f As New IOForm
        f.Show()
        Try
            f.ComboBox3.SelectedIndex = 1 ' C
            f.NumericUpDown3.Value = 2000
            ' With start 2000, index 3 of the set-value and elapsed-value rows is C2003.
            Dim SV = Rows(Of PLCNumInput)(f, "TCS_Lamp"), EV = Rows(Of PLCNumInput)(f, "TCE_Lamp")
            PLC.C(2003).SV = 50
            PLC.C(2003).EV = 7
            Assert.True(Until(Function() SV(3).Text = "50" AndAlso EV(3).Text = "7"))
            f.MyButton1.PerformClick()
            ' The keys are queued before the mouse-down opens the keypad; 8, 0 and OK enter 80 as
            ' the new set value.
            Keys("8", "0", "OK")
            Raise(SV(3), "OnMouseDown")
            Assert.Equal(80US, PLC.C(2003).SV)
            ' Timers: each area keeps its own start address.
            f.ComboBox3.SelectedIndex = 0
            ' Switching to T shows 0, not the 2000 chosen for C.
            Assert.Equal(0D, f.NumericUpDown3.Value)
            f.NumericUpDown3.Value = 2000
            PLC.T(2003).EV = 12
            Assert.True(Until(Function() EV(3).Text = "12"))
        Finally
            f.Close()
        End Try
    End Sub

    <Fact>
    Public Sub IOFormWordPageShowsWordsInTheChosenTypeAndAnEntryWritesIt()
        Dim f As New IOForm
        f.Show()
        Try
            f.ComboBox2.SelectedIndex = 6 ' DT
            f.NumericUpDown2.Value = 3000
            ' A long takes two words a row, and with NumericUpDown4 at 2 values show two decimals,
            ' so row 1 is DT3002 and the raw 70000 reads 700.00.
            f.DT_L.Checked = True
            f.NumericUpDown4.Value = 2
            Dim Words = Rows(Of PLCNumInput)(f, "DT_Lamp")
            Assert.Equal("DT3002", Rows(Of Label)(f, "DT_")(1).Text)
            PLC.DT(3002).L = 70000
            Assert.True(Until(Function() Words(1).Text = "700.00"))
            f.MyButton1.PerformClick()
            ' Entering 3.5 with two decimals writes the raw value 350.
            Keys("3", ".", "5", "OK")
            Raise(Words(1), "OnMouseDown")
            Assert.Equal(350, PLC.DT(3002).L)
            Assert.Null(PLC.NumKeyPad.Owner) ' the shared keypad must not hold on to a screen that may close
            ' A double takes four words a row.
            f.DT_DF.Checked = True
            PLC.DT(3004).DF = 2.5
            ' At four words a row, row 1 starts at DT3004.
            Assert.Equal("DT3004", Rows(Of Label)(f, "DT_")(1).Text)
            Assert.True(Until(Function() Words(1).Text = "2.50"))
        Finally
            f.Close()
        End Try
    End Sub

    <Fact>
    Public Sub IOFormAxisPageFollowsTheAxisAsTheScanReadsIt()
        Dim A = XTControler.Card.Axis(2)
        Dim f As New IOForm
        f.Show()
        Try
            f.TabControl1.SelectedTab = f.TabPage4
            f.MyComboBox2.SelectedIndex = 2
            Assert.Equal(A.Remarks, f.Remarks.Text)
            Assert.Equal("1000.000", f.Units.Text) ' MOTOR 10000 / SCREW 10
            Assert.True(XTControler.XT_PMove(A, 50, 3.25, 1000))
            ' The wait passes only when the move has ended and both the position and the target
            ' end position show 3.25.
            Assert.True(Until(Function() Not A.Busy AndAlso f.Position.Text.Contains("3.25") AndAlso f.TargetEndPos.Text.Contains("3.25")))
            ' The simulated home input and the enable output are switched on so the form's Home
            ' and Enable boxes must follow; both are reset in Finally.
            XT_MotionControler_Client_Lib.XT_Controler.SetInput(A.Home.ID, 1)
            A.AxisEnable.Out = True
            Assert.True(Until(Function() f.Home.Checked AndAlso f.Enable.Checked))
        Finally
            XT_MotionControler_Client_Lib.XT_Controler.SetInput(A.Home.ID, 0)
            A.AxisEnable.Out = False
            f.Close()
        End Try
    End Sub

    <Fact>
    Public Sub XTDMCFormSettingsReachTheAxisAndComeBackFromTheConfiguration()
        Dim f As New XTDMCForm
        f.Show()
        Dim A = XTControler.Card.Axis(3)
        f.ComboBox1.SelectedIndex = 3
        Assert.Equal(CDec(A.PPR), f.PPR.Value)
        Assert.Equal("R", f.Remarks.Text)
        ' Boxes and Combos line up with Shown and Wanted by index: the first ten entries are box
        ' values, and entries 10 to 14 are combo indexes.
        Dim Boxes = {f.PPR, f.Max_Vel, f.Acc, f.JOG_Fast, f.JOG_Slow, f.Home_Vel, f.Home_Acc, f.Home_Pos, f.RLimit_U, f.RLimit_D}
        Dim Combos = {f.Home_Mode, f.ALM_Polarity, f.EL_P_Polarity, f.Home_Polarity, f.Enable_Polarity}
        ' The old control values are kept so Finally can write them back through the same
        ' controls.
        Dim OldB = Boxes.Select(Function(b) b.Value).ToArray, OldC = Combos.Select(Function(c) c.SelectedIndex).ToArray
        Dim Shown = Function() New Double() {A.PPR, A.Max_Vel, A.Acc, A.JOG_Fast, A.JOG_Slow, A.Home_Vel, A.Home_Acc, A.Home_Pos, A.RLimit_UP, A.RLimit_Down, A.Home_Mode, A.ALM.Type, A.EL_P.Type, A.Home.Type, A.AxisEnable.Type}
        Dim Wanted = {20000, 150, 1500, 60, 6, 25, 600, 1.5, 300, -10, 3, 2, 2, 2, 0}
        Try
            For i = 0 To Boxes.Length - 1 : Boxes(i).Value = CDec(Wanted(i)) : Next
            For i = 0 To Combos.Length - 1 : Combos(i).SelectedIndex = CInt(Wanted(10 + i)) : Next
            ' Setting the controls alone must change the axis.
            Assert.Equal(Wanted, Shown())
            ' A new start reads the settings back from section AXIS#3.
            A.PPR = 0 : A.Max_Vel = 0 : A.Acc = 1 : A.JOG_Fast = 0 : A.JOG_Slow = 0 : A.Home_Vel = 0 : A.Home_Acc = 0 : A.Home_Pos = 0 : A.RLimit_UP = 0 : A.RLimit_Down = 0 : A.Home_Mode = 0 : A.ALM.Type = 1 : A.EL_P.Type = 0 : A.Home.Type = 0 : A.AxisEnable.Type = 1
            For Each k In {"AXIS", "MOTOR", "JOG_FAST_V", "JOG_LOW_V", "HOME_FAST_VEL", "HOME_OFFSET", "AXIS_UPPER_LIMIT", "AXIS_LOWER_LIMIT", "HOME_MODE", "SER_ERR_TYPE", "ELMODE_AXIS", "HOME_TYPE", "ENABLE_TYPE"}
                A.ReadConfig(k)
            Next
            Assert.Equal(Wanted, Shown())
            ' Choosing the axis again shows them; the fill itself writes nothing.
            f.ComboBox1.SelectedIndex = 0
            f.ComboBox1.SelectedIndex = 3
            ' Selecting another axis and then axis 3 again refills the boxes from the axis.
            Assert.Equal(20000D, f.PPR.Value)
            Assert.Equal(-10D, f.RLimit_D.Value)
        Finally
            For i = 0 To Boxes.Length - 1 : Boxes(i).Value = OldB(i) : Next
            For i = 0 To Combos.Length - 1 : Combos(i).SelectedIndex = OldC(i) : Next
            A.ReadConfig("ELMODE_AXIS") ' EL_N shares the key
            f.Close()
        End Try
    End Sub

    <Fact>
    Public Sub XTDMCFormEnablesStopsZeroesAndHomesTheAxis()
        Dim f As New XTDMCForm
        f.Show()
        Dim A = XTControler.Card.Axis(3)
        f.ComboBox1.SelectedIndex = 3
        Try
            ' Enable becomes usable only after the form's refresh, so the test waits for it.
            Assert.True(Until(Function() f.Enable.Enabled))
            f.Enable.PerformClick()
            Assert.True(A.AxisEnable.Out)
            Assert.True(Until(Function() f.Enable.Checked))
            ' Jog with the form's + button, then stop.
            Raise(f.PlcButton2, "OnMouseDown")
            ' Busy shows that the jog has started, and Stop_ must be usable while it runs.
            Assert.True(Until(Function() f.Busy.Checked AndAlso f.Stop_.Enabled))
            f.Stop_.PerformClick() ' with the + button still held
            Assert.True(Until(Function() Not f.Busy.Checked AndAlso Not A.Busy(True)))
            ' Two readings 50 ms apart match, so the axis has stopped, and a nonzero position
            ' shows the jog moved it.
            Dim P = A.Position(True)
            Threading.Thread.Sleep(50)
            Assert.Equal(P, A.Position(True))
            Assert.NotEqual(0.0, P)
            ' The + button is released only after these checks, so the stop alone ended the
            ' motion.
            Raise(f.PlcButton2, "OnMouseUp")
            Assert.True(Until(Function() f.ZERO.Enabled))
            f.ZERO.PerformClick()
            ' The position text is the heading, the value with three decimals, a space and the
            ' unit, so zeroing shows 0.000.
            Assert.True(Until(Function() f.Position.Text = f.Position.Headlinet & "0.000 " & A.Unit))
            Assert.Equal(0.0, A.Position(True), 3)
            ' Home_OK is cleared first so the later check proves homing set it; homing gets up to
            ' ten seconds.
            A.Home_OK = False
            f.回零.PerformClick()
            Assert.True(Until(Function() f.Homeing.Checked))
            Assert.True(Until(Function() f.Home_OK.Checked AndAlso Not f.Homeing.Checked, 10000))
        Finally
            Raise(f.PlcButton2, "OnMouseUp") ' a jog left running breaks later moves
            ' Homing and enable are reset so the axis is left idle.
            A.Homeing = False
            A.AxisEnable.Out = False
            f.Close()
        End Try
    End Sub
End Class
