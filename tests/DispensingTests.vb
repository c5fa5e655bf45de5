Imports System.Reflection
Imports PLCAP.Dispensing
Imports PLCAP.XTControler
Imports XT_Controler_Ex = XT_MotionControlerExtend_Client_Lib.XT_Controler

''' <summary>
''' The dispensing engine as the start joins it: PLC.Dis(0) from Config/PLCAP.ini (axes 0-2, valve
''' output 1.0) on the controller stand-in, with the scan running.
''' </summary>
Public Class DispensingTests
    ''' <summary>
    ''' The station every test drives; it is the same PLC.Dis(0) object in each test, so any test
    ''' that changes its valves, axes, mode or slot puts them back in a Finally.
    ''' </summary>
    Private ReadOnly D As Dispensing
    ''' <summary>
    ''' The controller output behind valve 0. It is kept so that tests can read its level and can
    ''' put it back into D.Valve(0) after swapping the valve.
    ''' </summary>
    Private ReadOnly Valve As XT_Y_Unit

    Public Sub New()
        Program.Start()
        ' The start made them; again when another test has set up the motion controller anew.
        If PLC.Dis.Length = 0 OrElse PLC.Dis(0).AxisX(0) IsNot XTControler.Card.Axis(0) Then PLC.InitDispensing()
        D = PLC.Dis(0)
        ' Axes 0 to 2 are marked homed and given a DotMaxVel(0) of 200, which is the highest speed
        ' any step in these tests asks for.
        For i = 0 To 2
            Card.Axis(i).Home_OK = True
            Card.Axis(i).DotMaxVel(0) = 200
        Next
        ' The table's output 0 (DJ_Out), driven by the controller like its valve.
        If D.YOut.Count = 0 Then D.YOut.Add(Card.IoNode(1).Y(1))
        D.YOut(0).Y_EX = True
        ' The cast works only while D.Valve(0) holds the plain output, which is why the
        ' distance-valve test restores it in its Finally.
        Valve = CType(D.Valve(0), XT_Y_Unit)
    End Sub

    ''' <summary>
    ''' Polls Cond about every millisecond until it holds or Ms has passed, then returns one more
    ''' evaluation, so a condition that turns true right at the timeout still passes. Because Cond
    ''' runs on every poll, tests also use it to sample the valve and axes while the program runs.
    ''' </summary>
    Private Shared Function WaitFor(Cond As Func(Of Boolean), Optional Ms As Integer = 10000) As Boolean
        Dim Sw = Diagnostics.Stopwatch.StartNew()
        Do Until Cond() OrElse Sw.ElapsedMilliseconds > Ms : Threading.Thread.Sleep(1) : Loop
        Return Cond()
    End Function

    ''' <summary>
    ''' Reads the level the controller holds for Y's ID, not a flag on the unit. The asserts treat 1
    ''' as on and 0 as off.
    ''' </summary>
    Private Shared Function Level(Y As XT_Y_Unit) As Integer
        Dim v(0) As Integer
        XT_Controler_Ex.IoOut_BatchGet_Value(1, {Y.ID}, v)
        Return v(0)
    End Function

    ''' <summary>Makes the steps (texts or step objects) the program and starts it, valves enabled.</summary>
    Private Function Start(ParamArray Steps As Object()) As Boolean
        ' The old program is cleared and each step is added as a row numbered by the current row
        ' count (0, 1, 2 and so on). A string is stored as it is, so malformed text can be placed
        ' in the program.
        D.DJ_dbDataSet.DotTable.Clear()
        For Each S In Steps
            D.DJ_dbDataSet.DotTable.Rows.Add(D.DJ_dbDataSet.DotTable.Rows.Count, If(TypeOf S Is String, S, DJ_GetStr(S)))
        Next
        ' Clearing UpDate and the alarm keeps an earlier test's state from carrying over. The True
        ' result of Run only means the program was accepted; errors during the run show up later
        ' in ALM_Code.
        D.UpDate = False
        D.ALM_Code = DJ_ALM.正常
        Return D.Run(New CCDPosition, New BaseStructure.XYPosition, True, True, Nothing)
    End Function

    <Fact>
    Public Sub EveryStepTextReadsBackUnchanged()
        ' In DJ_Type order. 检测2 (DJ_Vision2) is left out: its text is built from hidden strings.
        Dim Types As Type() = {GetType(DJ_Init), GetType(DJ_Move), GetType(DJ_Start), GetType(DJ_End), GetType(DJ_Line), GetType(DJ_GroupLine),
            GetType(DJ_Dot), GetType(DJ_Delay), GetType(DJ_Actuate), GetType(DJ_Out), GetType(DJ_In), GetType(DJ_AxisWait), GetType(DJ_Arc_Pass),
            GetType(DJ_Arc_Cen), GetType(DJ_Curve), GetType(DJ_Curve_End), GetType(DJ_Annular), GetType(DJ_AxisRun), GetType(DJ_AxisStop),
            GetType(DJ_Vision1), Nothing, GetType(DJ_AOI), GetType(DJ_Rotate), GetType(DJ_Altimetry), GetType(DJ_Array), GetType(DJ_ArrayEnd),
            GetType(DJ_Action), GetType(DJ_OriginPosOffset)}
        For n = 0 To Types.Length - 1
            If Types(n) Is Nothing Then Continue For
            ' Every field gets its own value, none of them a default (a ValueType is changed in place).
            Dim O = CType(Activator.CreateInstance(Types(n)), ValueType)
            ' Fields get k = 2, 3, 4 and so on in the order GetFields returns them. Enum and
            ' integer fields take k itself, and Double fields take k + 0.25. For example, a Double
            ' field followed by an Integer field gives 2.25 and then 3. Other field types keep
            ' their default, but k still advances.
            Dim k = 2
            For Each F In Types(n).GetFields(BindingFlags.Public Or BindingFlags.Instance)
                If F.FieldType.IsEnum Then
                    F.SetValue(O, [Enum].ToObject(F.FieldType, k))
                ElseIf F.FieldType Is GetType(Double) Then
                    F.SetValue(O, k + 0.25)
                ElseIf F.FieldType.IsPrimitive Then
                    F.SetValue(O, Convert.ChangeType(k, F.FieldType))
                End If
                k += 1
            Next
            ' Round trip: the text goes to a step and back to text. It must come back as the same
            ' type, give the identical text and name the type's own DJ_Type.
            Dim S = DJ_GetStr(O)
            Dim Back = DJ_SetStr(S)
            Assert.IsType(Types(n), Back)
            Assert.Equal(S, DJ_GetStr(Back))
            Assert.Equal(CType(n, DJ_Type), DJ_GetType(S))
        Next
    End Sub

    <Fact>
    Public Sub MalformedStepTextIsRefused()
        Dim Line = DJ_GetStr(New DJ_Line With {.X = 1})
        ' An unknown step name or an empty text gives Nothing, and DJ_GetType reports 无 for the
        ' unknown name.
        Assert.Null(DJ_SetStr("NoSuchStep" & vbTab & "X:1"))
        Assert.Null(DJ_SetStr(""))
        Assert.Equal(DJ_Type.无, DJ_GetType("NoSuchStep"))
        ' A non-numeric value is not caught by DJ_SetStr; the conversion error reaches the caller
        ' as InvalidCastException.
        Assert.Throws(Of InvalidCastException)(Function() DJ_SetStr("Dispense Point" & vbTab & "X:abc"))
        ' Nothing is read while the PLC is stopped.
        PLC.PLCRun = False
        Try
            Assert.Null(DJ_SetStr(Line))
        Finally
            PLC.PLCRun = True
        End Try
        ' A program holding such a row stops with 指令执行错误 before it moves.
        Dim X = Card.Axis(0).Position(True)
        Assert.True(Start(New DJ_Init With {.Vel = 100}, "Dispense Point" & vbTab & "X:abc", New DJ_Line With {.X = X + 5}))
        Assert.True(WaitFor(Function() Not D.Busy))
        Assert.Equal(DJ_ALM.指令执行错误, D.ALM_Code)
        Assert.Equal(X, Card.Axis(0).Position(True))
    End Sub

    <Fact>
    Public Sub ProgramRunsToItsLastPointAndSwitchesTheValvesAsProgrammed()
        Assert.True(Start(New DJ_Init With {.Vel = 200}, New DJ_Move With {.X = 1, .Y = 1, .Speed = 200},
                          New DJ_Start With {.X = 1, .Y = 1, .Speed = 200}, New DJ_Actuate With {.Num = -1, .Value = 100, .Mode = 1},
                          New DJ_Line With {.X = 3, .Y = 1, .Speed = 100}, New DJ_Arc_Pass With {.Pass_X = 4, .Pass_Y = 2, .End_X = 3, .End_Y = 3, .Speed = 100},
                          New DJ_Actuate With {.Num = -1, .Value = 0, .Mode = 1}, New DJ_Dot With {.X = 2, .Y = 2, .Speed = 200, .Value = 100, .Time = 30},
                          New DJ_Delay With {.Delay = 10}, New DJ_Out With {.Num = 0, .State = 1, .Mode = 1}, New DJ_End With {.WaitPos = -1, .Slow = 10}))
        ' A second start while the table runs is refused.
        Assert.False(D.Run(New CCDPosition, New BaseStructure.XYPosition, True, True, Nothing))
        Dim Opened As Boolean
        Assert.True(WaitFor(Function()
                                Opened = Opened OrElse Level(Valve) = 1
                                Return Not D.Busy
                            End Function))
        Assert.Equal(DJ_ALM.正常, D.ALM_Code)
        Assert.True(Opened)
        Assert.Equal(0, Level(Valve))
        ' The DJ_Out step with State 1 leaves table output 0 on after the program ends.
        Assert.Equal(1, Level(D.YOut(0)))
        ' X and Y finish at the DJ_Dot point (2, 2), the last point in the program.
        Assert.Equal(2, Card.Axis(0).Position(True), 3)
        Assert.Equal(2, Card.Axis(1).Position(True), 3)
        Assert.Equal(-1, Card.Axis(2).Position(True), 3)
    End Sub

    <Fact>
    Public Sub DistanceValveDotsAShortSpanAndClosesWithinIt()
        ' Valve 0 as a pulse valve by distance, glued from X 1 to 4 at a pitch of 10.
        D.Valve(0) = New DistanceValve(Valve)
        Try
            Assert.True(Start(New DJ_Init With {.Vel = 20}, New DJ_Start With {.Speed = 200}, New DJ_Line With {.X = 1, .Speed = 100},
                              New DJ_Actuate With {.Num = 0, .Value = 10}, New DJ_Line With {.X = 4, .Speed = 100}, New DJ_Actuate With {.Num = 0, .Value = 0},
                              New DJ_Line With {.X = 20, .Speed = 100}, New DJ_End With {.Slow = 10}))
            ' OpenPastIt notes any sample with the valve open beyond X 4, where the Actuate with
            ' Value 0 ends the glued span.
            Dim X = Card.Axis(0), Opened, OpenPastIt As Boolean
            Assert.True(WaitFor(Function()
                                    Dim L = Level(Valve), P = X.Position(True)
                                    Opened = Opened OrElse L = 1
                                    OpenPastIt = OpenPastIt OrElse (L = 1 AndAlso P > 4)
                                    Return Not D.Busy
                                End Function))
            Assert.Equal(DJ_ALM.正常, D.ALM_Code)
            Assert.True(Opened)
            Assert.False(OpenPastIt)
            ' The last Line takes X on to 20 with the valve closed.
            Assert.Equal(20, X.Position(True), 3)
        Finally
            D.Valve(0) = Valve
        End Try
    End Sub

    <Fact>
    Public Sub StationWithoutZAxisEndsItsStepsInXY()
        ' Z axes and mode are copied first so that the Finally can restore them on the shared
        ' station.
        Dim Z = D.AxisZ.ToList, Mode = D.Mode
        D.AxisZ.Clear()
        D.Mode = TableMode.XY
        Try
            ' One stop with a stop distance, one without, then a dot.
            Assert.True(Start(New DJ_Init With {.Vel = 200}, New DJ_Start With {.X = 1, .Y = 1, .Speed = 200}, New DJ_Line With {.X = 3, .Y = 1, .Speed = 100},
                              New DJ_End With {.Slow = 10, .Slow_L = 0.5}, New DJ_Start With {.X = 4, .Y = 2, .Speed = 200}, New DJ_Line With {.X = 5, .Y = 2, .Speed = 100},
                              New DJ_End With {.Slow = 10}, New DJ_Dot With {.X = 6, .Y = 3, .Speed = 200, .Time = 10}))
            Assert.True(WaitFor(Function() Not D.Busy))
            Assert.Equal(DJ_ALM.正常, D.ALM_Code)
            ' X ends at 6, the final DJ_Dot.
            Assert.Equal(6, Card.Axis(0).Position(True), 3)
        Finally
            D.AxisZ.AddRange(Z)
            D.Mode = Mode
        End Try
    End Sub

    <Fact>
    Public Sub PauseHoldsTheProgramAndResumeFinishesIt()
        Dim X = Card.Axis(0)
        Assert.True(Start(New DJ_Init With {.Vel = 20}, New DJ_Start With {.X = 1, .Y = 1, .Speed = 200},
                          New DJ_Actuate With {.Num = -1, .Value = 100, .Mode = 1}, New DJ_Line With {.X = 9, .Y = 1, .Speed = 100},
                          New DJ_End With {.Slow = 10}))
        ' Waiting until X is past 3 with the valve open puts the pause in the middle of the glued
        ' line.
        Assert.True(WaitFor(Function() X.Position(True) > 3 AndAlso Valve.Out))
        D.Pause_Run()
        ' If the position is unchanged after 100 ms, motion is held, and the valve output must be
        ' off while the program still counts as busy.
        Dim P = X.Position(True)
        Threading.Thread.Sleep(100)
        Assert.Equal(P, X.Position(True))
        Assert.Equal(0, Level(Valve))
        Assert.True(D.Busy)
        ' Resume opens the valve again and runs the rest of the line.
        D.Resume_Run()
        ' This is checked right after Resume_Run with no wait, so the call itself has to switch
        ' the valve back on.
        Assert.Equal(1, Level(Valve))
        Assert.True(WaitFor(Function() Not D.Busy))
        Assert.Equal(9, X.Position(True), 3)
        Assert.Equal(0, Level(Valve))
    End Sub

    <Fact>
    Public Sub ArrayRepeatsItsStepsAtTheOffsets()
        Assert.True(Start(New DJ_Init With {.Vel = 200}, New DJ_Array With {.X_Count = 2, .Y_Count = 2, .X_Offset = 1, .Y_Offset = 1},
                          New DJ_Dot With {.X = 1, .Y = 1, .Speed = 200, .Value = 100, .Time = 40}, New DJ_ArrayEnd, New DJ_End With {.Slow = 10}))
        ' Each rising edge of the valve level counts as one dot. A 2 by 2 array of one DJ_Dot
        ' opens the valve four times, with each 40 ms dot much longer than the 1 ms poll.
        Dim Dots, Last As Integer
        Assert.True(WaitFor(Function()
                                Dim L = Level(Valve)
                                If L = 1 AndAlso Last = 0 Then Dots += 1
                                Last = L
                                Return Not D.Busy
                            End Function))
        Assert.Equal(DJ_ALM.正常, D.ALM_Code)
        Assert.Equal(4, Dots)
        ' Row by row, every other row backwards: (1,1) (2,1) (2,2) (1,2).
        Assert.Equal(1, Card.Axis(0).Position(True), 3)
        Assert.Equal(2, Card.Axis(1).Position(True), 3)
    End Sub

    <Fact>
    Public Sub ProgramSavedInASlotReadsBackTheSameSteps()
        Dim Dir = PLC.AppDataPath & "\DJ\" & PLC.DT(PLC.Product1.Addr).S & "\"
        IO.Directory.CreateDirectory(Dir)
        Dim Steps = {DJ_GetStr(New DJ_Init With {.Vel = 120}), DJ_GetStr(New DJ_Line With {.X = 5, .Y = 6, .Speed = 50}), DJ_GetStr(New DJ_End With {.WaitPos = 2})}
        Dim T = D.DJ_dbDataSet.DotTable
        Dim Rows = Function() T.Rows.Cast(Of DJ_dbDataSet.DotTableRow).Select(Function(r) r.参数).ToArray
        T.Clear()
        For Each S In Steps
            T.Rows.Add(T.Rows.Count, S)
        Next
        T.WriteXml(Dir & D.iDMC & "_3.DJ")
        T.Clear()
        Try
            ' Choosing the slot marks the program for reading; the read takes it from the slot's file.
            D.UseNum = 3
            D.ReadXml()
            Assert.Equal(Steps, Rows())
            ' After the read, UpDate is clear again.
            Assert.False(D.UpDate)
            ' Slot 0 saved under its old name (<iDMC>.DJ) is taken over as <iDMC>_0.DJ.
            IO.File.Copy(Dir & D.iDMC & "_3.DJ", Dir & D.iDMC & ".DJ", True)
            T.Clear()
            D.UseNum = 0
            D.ReadXml()
            Assert.Equal(Steps, Rows())
            ' The old-named file is moved rather than copied: the _0 file exists afterwards and
            ' the old name is gone.
            Assert.True(IO.File.Exists(Dir & D.iDMC & "_0.DJ"))
            Assert.False(IO.File.Exists(Dir & D.iDMC & ".DJ"))
        Finally
            ' The slot goes back to 0 and UpDate is cleared so later tests run with the default
            ' slot.
            D.UseNum = 0
            D.UpDate = False
        End Try
    End Sub
End Class
