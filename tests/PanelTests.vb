Imports System.Drawing
Imports System.Reflection

''' <summary>The panel screens (BKForm, BKForm1, BKForm3), About, PropertyForm, the language switch and the resources, opened as MainForm opens them.</summary>
Public Class PanelTests
    ''' <summary>
    ''' Runs before each test, since xUnit makes a new instance per test. Program.Start returns at
    ''' once after its first call. The user is then set and every panel feature count and ITO margin
    ''' is zeroed with a 100 by 100 size, so each test starts from the same panel whatever the last
    ''' one left.
    ''' </summary>
    Public Sub New()
        Program.Start()
        PLC.SetUser(_User.厂商, UserChageMode.Man, "t")
        Panle.IC_Count = 0 : Panle.FPC_Count = 0
        Panle.ITO_U = 0 : Panle.ITO_D = 0 : Panle.ITO_L = 0 : Panle.ITO_R = 0
        Panle.Width = 100 : Panle.Length = 100
    End Sub

    ''' <summary>
    ''' Polls Cond for up to 3000 ms. Unlike WaitFor in MotionTests, it pumps the message queue
    ''' between 5 ms sleeps, so form timers and queued UI events run on this thread while it waits.
    ''' </summary>
    Private Shared Function Until(Cond As Func(Of Boolean)) As Boolean
        Dim Sw = Diagnostics.Stopwatch.StartNew()
        Do Until Cond() OrElse Sw.ElapsedMilliseconds > 3000 : Application.DoEvents() : Threading.Thread.Sleep(5) : Loop
        ' Cond is checked once more, so a condition that turns true right at the deadline still
        ' passes.
        Return Cond()
    End Function
    ''' <summary>Acts on the next shown form of type T, as Program.Answer does.</summary>
    Private Shared Sub Answer(Of T As Form)(Act As Action(Of T))
        ' The cast cannot fail, because the Found function has already matched the form's type.
        Program.Answer(Function(f) TypeOf f Is T, Sub(f) Act(CType(f, T)))
    End Sub
    ''' <summary>Clicks the box and types Value and OK on its keypad.</summary>
    Private Shared Sub Enter(f As Form, Box As String, Value As String)
        ' Armed before the click below, because the keypad that click opens is answered from
        ' Program.Answer's timer while it is shown. Value "600" clicks the buttons 6, 0, 0 and
        ' then OK, each found by its text inside the keypad's first control.
        Answer(Of KeyPads.NumKeyPad)(Sub(p) Array.ForEach(Value.Select(Function(c) CStr(c)).Append("OK").ToArray, Sub(k) p.Controls(0).Controls.OfType(Of Button).First(Function(b) b.Text = k).PerformClick()))
        ' OnMouseDown is not public on PLCNumInput, so it is called by reflection. It acts as a
        ' left single click at (2, 2) on the first control named Box anywhere in f's control tree.
        GetType(PLCNumInput).GetMethod("OnMouseDown", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(f.Controls.Find(Box, True)(0), {New MouseEventArgs(MouseButtons.Left, 1, 2, 2, 0)})
    End Sub
    ''' <summary>Shows f, enters width 600 and length 200, and checks the DT words.</summary>
    Private Shared Sub SizePanel(f As Form)
        f.Show()
        Enter(f, "PlcNumInput1", "600")
        Enter(f, "PlcNumInput2", "200")
        ' The entered sizes land in the DT long words scaled by 100: 600 reads 60000 and 200 reads
        ' 20000.
        Assert.Equal(60000, PLC.DT(0).L)
        Assert.Equal(20000, PLC.DT(2).L)
    End Sub
    ''' <summary>Width over height of the panel drawn in the preview, counted along its middle row and column.</summary>
    Private Shared Function Drawn(p As PictureBox) As Double
        Dim b = CType(p.Image, Bitmap)
        ' Counts fully opaque pixels along the middle row and the middle column. A 600 by 200
        ' panel should give about 600/200 = 3, which is why the tests accept 2.8 to 3.2.
        Return Enumerable.Range(0, b.Width).Count(Function(x) b.GetPixel(x, b.Height \ 2).A = 255) / Enumerable.Range(0, b.Height).Count(Function(y) b.GetPixel(b.Width \ 2, y).A = 255)
    End Function

    Private Shared Sub Click(m As MainForm, Text As String)
        ' Searches only one level below each top menu. First throws if no item has exactly this
        ' text.
        m.MainMenuStrip.Items.Cast(Of ToolStripMenuItem).SelectMany(Function(i) i.DropDownItems.Cast(Of ToolStripItem)).First(Function(i) i.Text = Text).PerformClick()
    End Sub

    <Fact>
    Public Sub OnAFreshMachineThePanelScreensAndTheEditorOpenFromTheMainWindow()
        Panle.Width = 0 : Panle.Length = 0
        WithMainForm(Sub(m)
                         For Each Item In {"面板参数", "面板参数1", "面板参数3"}
                             Click(m, Item)
                         Next
                         ' Last picks the most recently opened form of each type, the one this
                         ' click just opened.
                         Dim Bk = Application.OpenForms.OfType(Of BKForm).Last
                         Assert.True(Application.OpenForms.OfType(Of BKForm1).Last.Visible AndAlso Application.OpenForms.OfType(Of BKForm3).Last.Visible)
                         ' Every group of 面板参数 is there, and the size entered (within its 200 limits) draws the preview.
                         Assert.DoesNotContain(Nothing, {Bk.Vision.Parent, Bk.银胶.Parent, Bk.IC.Parent, Bk.FPC.Parent, Bk.ITO.Parent})
                         Enter(Bk, "PlcNumInput1", "150")
                         Enter(Bk, "PlcNumInput2", "50")
                         ' 150 entered reads 15000, by the same scale of 100 as in SizePanel.
                         Assert.Equal(15000, PLC.DT(0).L)
                         Assert.True(Until(Function() Bk.PictureBox1.Image IsNot Nothing))
                         ' The size is zeroed again so the editor opens on a fresh machine too.
                         Panle.Width = 0 : Panle.Length = 0
                         Click(m, "点胶程序 " & PLC.Dis(0).Name)
                         Assert.True(Application.OpenForms.OfType(Of DJForm).Last.Timer1.Enabled)
                     End Sub)
    End Sub

    <Fact>
    Public Sub TheMainWindowComesUpInTheLanguageStored()
        ' Written before WithMainForm builds the window, so the new MainForm reads English from
        ' the saved memory as it would after a restart.
        PLC.SaveBase.Write(SaveBase.Language_No, CByte(Language.LanguageEnum.英文)) ' chosen before a restart
        WithMainForm(Sub(m)
                         Try
                             Assert.Equal("Load", PLC.Product1.加载.Text)
                         Finally
                             ' Chinese is stored back and applied to the window, so later tests
                             ' see Chinese labels.
                             PLC.SaveBase.Write(SaveBase.Language_No, CByte(Language.LanguageEnum.中文))
                             Language.SetLanguage(m)
                         End Try
                     End Sub)
    End Sub

    <Fact>
    Public Sub BKFormWithCentredOriginLimitsXToHalfTheWidth()
        ' With UDCenPos_EN the origin is centred, so a 600 by 200 panel gives X limits of -300 to
        ' 300 and Y limits of -100 to 100. The full width of 600 stays the limit of PlcNumInput14.
        Dim f As New BKForm With {.Max_L = 1300, .Max_W = 1300, .UDCenPos_EN = True}
        Try
            SizePanel(f)
            ' The limits follow the entries through UI events, so they are polled. The message
            ' shows the ranges reached if they never settle.
            Assert.True(Until(Function() f.X1.MaxNum = 300 AndAlso f.Y1.MinNum = -100), $"X1 {f.X1.MinNum}..{f.X1.MaxNum}, Y1 {f.Y1.MinNum}..{f.Y1.MaxNum}")
            Assert.Equal({-300.0, 300, -100, 100, 600}, {f.X1.MinNum, f.PlcNumInput9.MaxNum, f.Y2.MinNum, f.PlcNumInput10.MaxNum, f.PlcNumInput14.MaxNum})
            Assert.InRange(Drawn(f.PictureBox1), 2.8, 3.2)
        Finally
            f.Close()
        End Try
    End Sub

    <Fact>
    Public Sub BKForm1WithCornerOriginBelowLimitsXToTheWidthAndYToMinusTheLength()
        ' With default maxima, a corner origin below gives X from 0 to 600 and Y from -200 to 0.
        Dim f As New BKForm1
        Try
            SizePanel(f)
            Assert.True(Until(Function() f.XL1.MaxNum = 600 AndAlso f.YD2.MinNum = -200), $"XL1 {f.XL1.MinNum}..{f.XL1.MaxNum}, YD2 {f.YD2.MinNum}..{f.YD2.MaxNum}")
            Assert.Equal({0.0, 0, -200}, {f.XR2.MinNum, f.YU1.MaxNum, f.YL1.MinNum})
            Assert.InRange(Drawn(f.PictureBox1), 2.8, 3.2)
        Finally
            f.Close()
        End Try
    End Sub

    <Fact>
    Public Sub BKForm3WithCentredXAndTopOriginLimitsYToTheLength()
        ' X is centred at ±300 while Y runs from 0 down from the top to the length of 200.
        Dim f As New BKForm3 With {.Max_L = 1300, .Max_W = 1300}
        Try
            SizePanel(f)
            Assert.True(Until(Function() f.X2.MinNum = -300 AndAlso f.Y1.MaxNum = 200), $"X2 {f.X2.MinNum}..{f.X2.MaxNum}, Y1 {f.Y1.MinNum}..{f.Y1.MaxNum}")
            Assert.Equal({300.0, 0}, {f.X1.MaxNum, f.Y2.MinNum})
            Assert.InRange(Drawn(f.PictureBox1), 2.8, 3.2)
        Finally
            f.Close()
        End Try
    End Sub

    <Fact>
    Public Sub AboutShowsTheVersionAndPropertyFormEditsItsObject()
        Dim Shown As String = Nothing
        ' Armed before ShowDialog, which blocks until the timer's answer reads the build text and
        ' closes the dialog.
        Answer(Of About)(Sub(a)
                             Shown = a.ApplicationBuild.Text
                             a.Close()
                         End Sub)
        Using a As New About : a.ShowDialog() : End Using
        Assert.Equal(MainForm.VersionStr(), Shown)
        ' The grid commits the typed text into the object's property.
        Dim D = PLC.Dis(0)
        D.X_Offset = 0
        Answer(Of PropertyForm)(Sub(p)
                                    Dim Root = p.PropertyGrid1.SelectedGridItem
                                    ' The selected item may sit deep in the grid, so the walk
                                    ' climbs to the root before searching.
                                    Do While Root.Parent IsNot Nothing : Root = Root.Parent : Loop
                                    ' Looks at each category's children and then the category
                                    ' itself, one level down, for the X_Offset row.
                                    Dim Item = Root.GridItems.Cast(Of GridItem).SelectMany(Function(c) c.GridItems.Cast(Of GridItem).Append(c)).First(Function(g) g.Label = "X_Offset")
                                    ' SetValue is found on the item's runtime type. It takes text,
                                    ' so the grid converts "1.5" into the property's type, as a
                                    ' typed entry would.
                                    Item.GetType.GetMethod("SetValue").Invoke(Item, {"1.5", Nothing})
                                    p.Close()
                                End Sub)
        Using p As New PropertyForm : p.SetObj(D) : p.ShowDialog() : End Using
        Assert.Equal(1.5, D.X_Offset)
        ' Without an object it closes as it loads.
        Dim Empty As New PropertyForm
        Empty.Show()
        ' Loading with no object set closes the form, so it is already hidden right after Show.
        Assert.False(Empty.Visible)
        Empty.Dispose()
    End Sub

    <Fact>
    Public Sub LanguageSwitchRelabelsTheOpenScreenAndTheCodesTexts()
        Dim f As New BKForm With {.Ag_EN = True}
        f.Show()
        ' The English text expected for 银胶 comes from BKForm's own en-US resources.
        Dim Res As New ComponentModel.ComponentResourceManager(GetType(BKForm))
        Dim Delay As New Dispensing.DJ_Delay, Edit As New DJ_Edit_Form
        Try
            MainForm.ChooseLanguage(Language.LanguageEnum.英文)
            Assert.Equal(Language.LanguageEnum.英文, Language.SysLanguage)
            Assert.Equal(Res.GetString("银胶.Text", New Globalization.CultureInfo("en-US")), f.银胶.Text)
            ' Data_Update relabels the editor with this step's texts in the current language.
            Delay.Data_Update(Edit, True)
            Assert.Equal("Delay", Edit.Label1.Text)
            MainForm.ChooseLanguage(Language.LanguageEnum.中文)
            Assert.Equal("银胶", f.银胶.Text)
            Delay.Data_Update(Edit, True)
            Assert.Equal("延时时间", Edit.Label1.Text)
            ' The ring step's type row is labelled as the type, its threshold row as the threshold.
            Edit.Dis = PLC.Dis(0)
            Dim Ring As New Dispensing.DJ_Annular
            Ring.Data_Update(Edit, True)
            Assert.EndsWith("圆半径：", Edit.Text)
            Assert.Equal("跑边类型", Edit.MyNumericUpDown5.ZShowText)
            Assert.Equal("阀值", Edit.MyNumericUpDown6.ZShowText)
        Finally
            MainForm.ChooseLanguage(Language.LanguageEnum.中文)
            f.Close()
            Edit.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub EveryResourceTheCodeUsesLoads()
        Dim Props = GetType(Global.PLCAP.My.Resources.Resources).GetProperties(BindingFlags.Static Or BindingFlags.NonPublic Or BindingFlags.Public)
        ' Loads turns a throw into False, so every failing resource is listed by name instead of
        ' stopping at the first one.
        Dim Bad = Props.Where(Function(p) p.Name <> "ResourceManager" AndAlso p.Name <> "Culture" AndAlso Not Loads(p)).Select(Function(p) p.Name)
        Assert.Empty(Bad)
        ' The homing command names Dispensing lists come from them.
        Assert.DoesNotContain("", Dispensing.CmdStr.Take(18).Concat(Dispensing.CmdStrE.Take(18)))
    End Sub
    Private Shared Function Loads(p As PropertyInfo) As Boolean
        Try : Return p.GetValue(Nothing) IsNot Nothing : Catch : Return False : End Try
    End Function
End Class
