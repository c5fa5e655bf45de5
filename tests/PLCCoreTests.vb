<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>Starts the program once as its start does; the licence is refused there, so the tests then run the scan behind the check.</summary>
Public Module Program
    Private Started As Boolean
    Public StartRanScan As Boolean
    ''' <summary>What the items of 画面 and 帮助 threw, opened and closed from the main window with the licence refused.</summary>
    Public RefusedScreens As New List(Of String)
    Public Sub Start()
        If Started Then Return
        Started = True
        Application.SetUnhandledExceptionMode(UnhandledExceptionMode.ThrowException)
        MainForm.Start()
        StartRanScan = PLC.PLCRun
        OpenEveryScreen()
        Dog.DogCheck.EN_DoWork.Stop()
        PLC.Run()
    End Sub
    ''' <summary>The main window as the application makes it after the start; its pages are given back and its screens closed after Act.</summary>
    Public Sub WithMainForm(Act As Action(Of MainForm))
        Dim m As New MainForm
        Try
            Act(m)
        Finally
            For Each f In Application.OpenForms.Cast(Of Form).Where(Function(o) o.Owner Is m).ToList : f.Close() : Next
            For Each Page As TabPage In m.Controls.OfType(Of TabControl).Single.TabPages : Page.Controls.Clear() : Next
            m.Dispose()
        End Try
    End Sub
    ''' <summary>Answers the next modal dialog Found picks out (within 10 s), from a timer that ticks while it is shown; a failing answer closes it.</summary>
    Public Sub Answer(Found As Func(Of Form, Boolean), Act As Action(Of Form))
        Dim t As New Timer With {.Interval = 50}, Deadline = Now.AddSeconds(10)
        AddHandler t.Tick, Sub()
                               Dim f = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(o) o.Visible AndAlso Found(o))
                               If f Is Nothing Then
                                   If Now > Deadline Then t.Dispose()
                                   Return
                               End If
                               t.Dispose()
                               Try : Act(f) : Catch : f.Close() : End Try
                           End Sub
        t.Start()
    End Sub
    Private Sub OpenEveryScreen()
        Dim Thrown As Threading.ThreadExceptionEventHandler = Sub(s, e) RefusedScreens.Add(e.Exception.ToString)
        AddHandler Application.ThreadException, Thrown
        Dim Closer As New Timer With {.Interval = 100}
        ' A dialog is closed, then hidden, so that a close that throws still ends it.
        AddHandler Closer.Tick, Sub()
                                    For Each f In Application.OpenForms.Cast(Of Form).Where(Function(o) o.Modal).ToList : f.Close() : f.Hide() : Next
                                End Sub
        Closer.Start()
        WithMainForm(Sub(m)
                         m.Show()
                         For Each Item In {"画面", "帮助"}.SelectMany(Function(t) m.MainMenuStrip.Items.Cast(Of ToolStripMenuItem).First(Function(i) i.Text = t).DropDownItems.Cast(Of ToolStripItem)).ToList
                             Try
                                 m.Activate()
                                 Item.PerformClick()
                                 Application.DoEvents()
                                 Application.OpenForms.Cast(Of Form).Where(Function(f) f IsNot m).ToList.ForEach(Sub(f) f.Close())
                             Catch ex As Exception
                                 RefusedScreens.Add(Item.Text & ": " & ex.GetType.Name)
                             End Try
                         Next
                     End Sub)
        Closer.Dispose()
        RemoveHandler Application.ThreadException, Thrown
    End Sub
End Module

Public Class PLCCoreTests
    Public Sub New()
        Program.Start()
    End Sub

    <Fact>
    Public Sub DTWordReadsBackThroughSaveBaseAndSurvivesARestart()
        PLC.DT(10).U = 1234
        Assert.Equal(1234US, PLC.SaveBase.ReadUInt16(SaveBase.DT_No + 20))
        PLC.SaveBase.Save()
        PLC.DT(10).U = 999
        PLC.Run_Stop()
        Threading.Thread.Sleep(100)
        PLC.SaveBase.CloseAll()
        PLC.SaveBase = New SaveBase()
        PLC.Run()
        Assert.Equal(1234US, PLC.DT(10).U)
    End Sub

    <Fact>
    Public Sub SharedMemoryImageReadsBackAsItsPixels()
        Dim m As New SharedMemory
        m.Open("ImageTest", 64)
        Try
            Assert.True(m.Write(0, New Byte(,) {{0, 10, 20}, {30, 40, 255}}))
            Dim b = m.ReadBitmap(0)
            Assert.Equal({3, 2}, {b.Width, b.Height})
            Assert.Equal(40, b.GetPixel(1, 1).R)
        Finally
            m.Close()
        End Try
    End Sub

    <Fact>
    Public Sub InstructionLibrary()
        ' The scan ticks every timer and restarts the edge slots, so it is held off meanwhile.
        SyncLock PLC.MainSl
            ' A timer's output comes once its set value has run down in scans.
            PLC.T(1).Tim(True, 5, TIM_Type._10ms, Module1.Dir._Sub)
            For i = 1 To 5
                Assert.False(PLC.T(1).Out)
                PLC.T(1).Ex(10)
            Next
            PLC.T(1).Ex(10)
            Assert.True(PLC.T(1).Out)
            PLC.T(1).Tim(False, 5)
            Assert.False(PLC.T(1).Out)
            ' A counter counts rising edges to its set value.
            PLC.C(2).EV = 0
            For i = 1 To 3
                PLC.CT(False, False, 2, 3, Module1.Dir._Add)
                PLC.CT(True, False, 2, 3, Module1.Dir._Add)
            Next
            Assert.True(PLC.C(2).Out)
        End SyncLock
        ' A rising edge is seen once.
        Dim temp As Boolean
        Assert.True(PLC.DF(True, temp))
        Assert.False(PLC.DF(True, temp))
        ' KEEP holds until reset.
        Dim out As Boolean
        PLC.KEEP(True, False, out)
        PLC.KEEP(False, False, out)
        Assert.True(out)
        PLC.KEEP(True, True, out)
        Assert.False(out)
        ' ZRST clears a range of bits; SR shifts a bit in.
        PLC.WR(1).U = &HFFFF
        PLC.ZRST(True, 1.0, 1.15)
        Assert.Equal(0US, PLC.WR(1).U)
        PLC.WR(2).U = 0
        For Each Bit In {True, False, True}
            PLC.SR(True, Bit, 2.0, 2.03)
        Next
        Assert.Equal(5US, PLC.WR(2).U) ' 1, 0, 1 shifted in: 2.00 and 2.02 on
        ' SR carries a bit across a word boundary.
        PLC.WR(3).U = &H8000
        PLC.WR(4).U = 0
        Try
            PLC.SR(True, False, 3.15, 4.0)
            Assert.Equal(1US, PLC.WR(4).U)
            Assert.Equal(0US, PLC.WR(3).U)
        Finally
            PLC.WR(3).U = 0
            PLC.WR(4).U = 0
        End Try
        ' Only whole elapsed units count: a 1 s timer is still off at 0.6 s.
        SyncLock PLC.MainSl
            Try
                PLC.T(5).Tim(True, 1, TIM_Type._1s, Module1.Dir._Sub)
                For i = 1 To 30 : PLC.T(5).Ex(20) : Next
                Assert.False(PLC.T(5).Out)
                For i = 1 To 21 : PLC.T(5).Ex(20) : Next
                Assert.True(PLC.T(5).Out)
            Finally
                PLC.T(5).Tim(False, 1)
            End Try
        End SyncLock
    End Sub

    <Fact>
    Public Sub DataShowTextScalesByDecimalPlaces()
        PLC.DT(20).U = 12345
        Assert.Equal("123.45", PLC.DataShowText(Data_Type.DT, ShowModeEnum.十进制, DT_Type.U, 2, 20))
    End Sub

    <Fact>
    Public Sub ScanAdvancesARunningTimer()
        Assert.True(PLC.Runing)
        PLC.T(3).Tim(True, 10, TIM_Type._10ms, Module1.Dir._Sub)
        Assert.True(Threading.SpinWait.SpinUntil(Function() PLC.T(3).Out, 3000))
    End Sub

    <Fact>
    Public Sub LicenceRefusedKeepsThePLCStopped()
        Assert.False(Program.StartRanScan)
        Assert.Empty(Program.RefusedScreens)
        Assert.False(Dog.DogCheck.Init())
    End Sub
End Class
