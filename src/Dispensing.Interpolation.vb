' Loads a dot table from XML and drives a dispensing run by sending motion segments and valve
' triggers to a motion controller. The table file is chosen by product, controller and slot.
' ReadXml runs under ReadLock and reloads DJ_dbDataSet.DotTable only when UpDate is set or a
' reload is forced; LoadComplete sets UpDate, and Run will not start while a reload is still
' pending. Run copies its arguments and OriginPos into fields, prepares the valve outputs and
' starts ContinueMove on a background thread. The XT_Conti_* methods append line, arc and
' free-curve segments whose targets are the given point plus OriginPos1 and DJOriginPosOffset, and
' DistanceValveExecute places valve triggers by distance along the curve.
Imports System
Imports System.ComponentModel
Imports System.Threading
Imports NationalInstruments.Vision.Acquisition.Imaqdx
Imports NationalInstruments.Vision.Common
Imports KT_Viewer
Imports XT_MotionControlerExtend_Client_Lib
Partial Public Class Dispensing

    ''' <summary>
    ''' Loads slot Num of the dot table for the current product and controller (iDMC) into DotTable.
    ''' Unless ForceUpdate is True, the call does nothing while UpDate is False, so repeated calls
    ''' are cheap.
    ''' </summary>
    Public Sub ReadXml(ByVal Num As UShort, Optional ForceUpdate As Boolean = False)
        Try
            ' ReadLock makes each check, rename, load and flag reset one step, so two threads
            ' cannot both see UpDate as True and load the file twice.
            SyncLock ReadLock
                If UpDate Or ForceUpdate Then
                    ' For slot 0, a table file without a slot suffix is adopted by renaming it to
                    ' the slot-0 name. An existing slot-0 file is deleted first.
                    If Num = 0 AndAlso IO.File.Exists(PLC.AppDataPath & My.Resources.SolbeTorAP & PLC.DT(PLC.Product1.Addr).S & My.Resources.PMc & iDMC & My.Resources.XXXmlExtZ) Then
                        If IO.File.Exists(PLC.AppDataPath & My.Resources.SolbeTorAP & PLC.DT(PLC.Product1.Addr).S & My.Resources.PMc & iDMC & My.Resources.UseS & Num & My.Resources.XXXmlExtZ) Then
                            IO.File.Delete(PLC.AppDataPath & My.Resources.SolbeTorAP & PLC.DT(PLC.Product1.Addr).S & My.Resources.PMc & iDMC & My.Resources.UseS & Num & My.Resources.XXXmlExtZ)
                        End If
                        IO.File.Move(PLC.AppDataPath & My.Resources.SolbeTorAP & PLC.DT(PLC.Product1.Addr).S & My.Resources.PMc & iDMC & My.Resources.XXXmlExtZ, PLC.AppDataPath & My.Resources.SolbeTorAP & PLC.DT(PLC.Product1.Addr).S & My.Resources.PMc & iDMC & My.Resources.UseS & Num & My.Resources.XXXmlExtZ)
                    End If
                    ' The path is AppDataPath, two resource fragments around the product value
                    ' PLC.DT(PLC.Product1.Addr).S, then iDMC, the UseS fragment, the slot number
                    ' and the extension. For example, slot 3 and slot 0 of the same product
                    ' resolve to different files.
                    If IO.File.Exists(PLC.AppDataPath & My.Resources.SolbeTorAP & PLC.DT(PLC.Product1.Addr).S & My.Resources.PMc & iDMC & My.Resources.UseS & Num & My.Resources.XXXmlExtZ) Then
                        ' The table is cleared first so that rows from the previous slot or
                        ' product are not merged with the rows being read.
                        DJ_dbDataSet.DotTable.Clear()
                        DJ_dbDataSet.DotTable.ReadXml(PLC.AppDataPath & My.Resources.SolbeTorAP & PLC.DT(PLC.Product1.Addr).S & My.Resources.PMc & iDMC & My.Resources.UseS & Num & My.Resources.XXXmlExtZ)
                    Else
                        ' When no file exists for this slot, the table is emptied and saved, so
                        ' the file exists from now on and the run starts with no dots.
                        DJ_dbDataSet.DotTable.Clear()
                        DJ_dbDataSet.DotTable.WriteXml(PLC.AppDataPath & My.Resources.SolbeTorAP & PLC.DT(PLC.Product1.Addr).S & My.Resources.PMc & iDMC & My.Resources.UseS & Num & My.Resources.XXXmlExtZ)
                    End If
                    ' UseNum and UpDate are set only after the file work succeeds. An exception
                    ' skips these lines, so the reload stays pending.
                    UseNum = Num
                    UpDate = False
                End If
            End SyncLock
        Catch ex As Exception
            ' Errors are only shown to the operator and are not rethrown, so callers can tell a
            ' failed load only by UpDate staying True.
            MsgBox(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Only marks the table as stale; the next ReadXml call does the actual reload.
    ''' </summary>
    Private Sub LoadComplete(ByVal No As Integer, ByVal ProductID As String, ByVal Name As String, LoadTime As String, SaveTime As String)
        UpDate = True
    End Sub

    ''' <summary>
    ''' Starts a run only when EN is True and no run is busy. Returns True once the worker thread is
    ''' started and False when the run is not started. The arguments are stored in fields because
    ''' ContinueMove reads them from the background thread.
    ''' </summary>
    Public Function Run(ByRef CCD_Pos As CCDPosition, RotateCenPos As BaseStructure.XYPosition, ByVal EN As Boolean, ByVal ValveEN As Boolean, ByRef NiCamera As Object, Optional ByVal OnlyVision As Boolean = False, Optional ByVal VisionMan As Boolean = True) As Boolean
        If EN AndAlso Not Busy Then
            ' False converts to slot 0, so a pending reload is done for slot 0 before the run
            ' starts.
            ReadXml(False)
            ' If UpDate is still True here, ReadXml failed; the run is refused rather than run on
            ' an old or partial table.
            If UpDate Then Return False
            Dim i As Int32
            Me.Camera = NiCamera
            Me.CCD_Pos = CCD_Pos
            Me.RotateCenPos = RotateCenPos
            Me.EN = EN
            Me.ValveEN = ValveEN
            Me.OnlyVision = OnlyVision
            Me.VisionMan = VisionMan


            ' ValveOut is rebuilt on every run. XT_Y_Unit valves are collected as plain outputs,
            ' and DistanceValve outputs are set to Y_EX = True with Out = False.
            ValveOut.Clear()
            For i = 0 To Valve.Count - 1
                Select Case True
                    Case TypeOf Valve(i) Is XT_Y_Unit
                        ValveOut.Add(CType(Valve(i), XT_Y_Unit))
                    Case TypeOf Valve(i) Is DistanceValve
                        With CType(Valve(i), DistanceValve)
                            .Out.Y_EX = True
                            .Out.Out = False
                        End With
                End Select
            Next
            ' ValveOutState holds one entry per collected output. With no XT_Y_Unit valves, ReDim
            ' to -1 gives an empty array rather than an error.
            ReDim ValveOutState(ValveOut.Count - 1)

            ' OriginPos is copied into OriginPos1 at start, so a change to OriginPos during the
            ' run does not shift the segments the XT_Conti_* methods append.
            OriginPos1.X = OriginPos.X
            OriginPos1.Y = OriginPos.Y
            OriginPos1.Z = OriginPos.Z
            OriginPos1.C = OriginPos.C

            ' MyBusy is set before the thread starts, so a second Run call sees Busy at once and
            ' returns False.
            MyBusy = True
            th = New Thread(AddressOf ContinueMove) With {.Name = Name, .IsBackground = True}
            th.Start()
            S(0) = True
            Run = True
        Else
            Run = False
        End If
    End Function

    ''' <summary>
    ''' Places valve triggers at even distances along the curve between StartPoint and EdnPoint. It
    ''' does this only when the controller holds curve points and the valve is open.
    ''' </summary>
    Private Sub DistanceValveExecute(ByRef Valve As DistanceValve)
        If XT_Controler.Get_Curve_Point_Count(Me.iDMC) > 0 Then
            If Valve.Open Then
                Dim Len1 As Double = XT_Controler.Curve_Get_LengthPos(Me.iDMC, Valve.EdnPoint)
                Dim Len2 As Double = XT_Controler.Curve_Get_LengthPos(Me.iDMC, Valve.StartPoint)
                ' Len3 is the usable length after the start and end margins. For example, points
                ' at 10 and 50 with margins 2 and 3 give Len3 = 35.
                Dim Len3 As Double = Len1 - Len2 - Valve.StartDistance - Valve.EndDistance
                ' Num is the number of spacings, with CInt rounding to the nearest integer and
                ' never less than 1. With Len3 = 35 and Value = 4, 8.75 rounds to 9, so Interval =
                ' 35 / 9, about 3.889.
                Dim Num As Integer = Math.Max(1, CInt(Len3 / Valve.Value))
                Dim Interval As Double = Len3 / Num
                ' Segments shorter than 0.2 get no triggers at all.
                If Len3 >= 0.2 Then
                    ' Vel / Interval is the trigger rate. With Vel = 100 and Interval 3.889, it is
                    ' about 25.7, and the operator is warned if that exceeds fFreq_Max. The
                    ' warning does not stop the triggers from being set.
                    If Me.Vel / Interval > Valve.fFreq_Max Then
                        MsgBox(My.Resources.ChanPFrq & Me.Vel & My.Resources.ISJzjJyfReJP & Interval & My.Resources.DrJPisJLjQF & Valve.fFreq_Max & My.Resources.ISPxiSDEP, MsgBoxStyle.OkOnly, My.Resources.MsgTitle)
                    End If
                    If Num <= 1 Then
                        ' With no pulse width and no time offset, each dot is an on trigger and an
                        ' off trigger half an Interval later. Otherwise one pulse of width fWidth
                        ' / 1000 is set per dot.
                        If Valve.fWidth = 0 AndAlso Me.Valve_Time_Offset = 0 Then
                            XT_Controler.Curve_Set_Trig_Output(Me.iDMC, Valve.StartPoint, Valve.StartDistance, Me.Valve_Time_Offset / 1000, Valve.Out.ID, 1)
                            XT_Controler.Curve_Set_Trig_Output(Me.iDMC, Valve.StartPoint, Valve.StartDistance + (Interval / 2), Me.Valve_Time_Offset / 1000, Valve.Out.ID, 0)
                        Else
                            XT_Controler.Curve_Set_Trig_Output_Pulse(Me.iDMC, Valve.StartPoint, Valve.StartDistance, Me.Valve_Time_Offset / 1000, Valve.Out.ID, 1, Valve.fWidth / 1000)
                        End If
                    Else
                        ' The loop runs from 0 to Num inclusive, so Num + 1 dots are set. In the
                        ' example, 10 dots run from StartDistance 2 to 37, and the last dot falls
                        ' exactly at the end margin.
                        For index = 0 To Num
                            If Valve.fWidth = 0 AndAlso Me.Valve_Time_Offset = 0 Then
                                XT_Controler.Curve_Set_Trig_Output(Me.iDMC, Valve.StartPoint, Valve.StartDistance + (Interval * index), Me.Valve_Time_Offset / 1000, Valve.Out.ID, 1)
                                XT_Controler.Curve_Set_Trig_Output(Me.iDMC, Valve.StartPoint, Valve.StartDistance + (Interval * index) + (Interval / 2), Me.Valve_Time_Offset / 1000, Valve.Out.ID, 0)
                            Else
                                XT_Controler.Curve_Set_Trig_Output_Pulse(Me.iDMC, Valve.StartPoint, Valve.StartDistance + (Interval * index), Me.Valve_Time_Offset / 1000, Valve.Out.ID, 1, Valve.fWidth / 1000)
                            End If
                        Next
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Appends a straight line to the controller's continuous path. The target is EndDot plus
    ''' OriginPos1 plus DJOriginPosOffset. Before anything is sent, the PLC must be running, each
    ''' used axis must be ready and homed, and Vel must be positive; otherwise an ArgumentException
    ''' is thrown.
    ''' </summary>
    Public Sub XT_Conti_Lines(ByRef EndDot As BaseStructure.XYZPosition, ByVal Vel As Double, ByVal EndVel As Double, ByVal Mark As Integer)
        ' R_Axis_EN requests one four-axis move that also drives the R axis to 0. The flag is
        ' cleared before the checks, so it is used up even if a check then throws.
        If R_Axis_EN Then
            R_Axis_EN = False
            Dim iAxis_ID(3) As Integer
            Dim dbAxis_Dist(3) As Double
            If Not PLC.PLCRun Or Not AxisX(0).RDY.Input Or Not AxisY(0).RDY.Input Or Not AxisZ(0).RDY.Input Or Not AxisR(0).RDY.Input Then Throw New ArgumentException(My.Resources.NoRdy)
            If Not AxisX(0).Home_OK Or Not AxisY(0).Home_OK Or Not AxisZ(0).Home_OK Or Not AxisR(0).Home_OK Then Throw New ArgumentException(My.Resources.NoHomeZJz)
            If Vel <= 0 Then Throw New ArgumentException(My.Resources.NoAvlSJzhx)
            iAxis_ID(0) = AxisX(0).ID
            iAxis_ID(1) = AxisY(0).ID
            iAxis_ID(2) = AxisZ(0).ID
            iAxis_ID(3) = AxisR(0).ID
            dbAxis_Dist(0) = EndDot.X + Me.OriginPos1.X + Me.DJOriginPosOffset.X
            dbAxis_Dist(1) = EndDot.Y + Me.OriginPos1.Y + Me.DJOriginPosOffset.Y
            dbAxis_Dist(2) = EndDot.Z + Me.OriginPos1.Z + Me.DJOriginPosOffset.Z
            dbAxis_Dist(3) = 0
            XT_Controler.Append_Line_Pos(Me.iDMC, iAxis_ID.Length, iAxis_ID, dbAxis_Dist, Vel, EndVel, Mark, Me.pnPoint_ID)
            ' EndVel is stored after each append so the caller can read the end velocity of the
            ' last queued segment.
            Me.EndVel = EndVel
            Exit Sub
        End If
        ' Without a Z axis, only X and Y are commanded and EndDot.Z is ignored.
        If Me.AxisZ.Count = 0 Then
            Dim iAxis_ID(1) As Integer
            Dim dbAxis_Dist(1) As Double
            If Not PLC.PLCRun Or Not AxisX(0).RDY.Input Or Not AxisY(0).RDY.Input Then Throw New ArgumentException(My.Resources.NoRdy)
            If Not AxisX(0).Home_OK Or Not AxisY(0).Home_OK Then Throw New ArgumentException(My.Resources.NoHomeZJz)
            If Vel <= 0 Then Throw New ArgumentException(My.Resources.NoAvlSJzhx)
            iAxis_ID(0) = AxisX(0).ID
            iAxis_ID(1) = AxisY(0).ID
            dbAxis_Dist(0) = EndDot.X + Me.OriginPos1.X + Me.DJOriginPosOffset.X
            dbAxis_Dist(1) = EndDot.Y + Me.OriginPos1.Y + Me.DJOriginPosOffset.Y
            XT_Controler.Append_Line_Pos(Me.iDMC, iAxis_ID.Length, iAxis_ID, dbAxis_Dist, Vel, EndVel, Mark, Me.pnPoint_ID)
            Me.EndVel = EndVel
            Exit Sub
        End If
        ' The default case is a three-axis XYZ line.
        Dim iAxis_ID1(2) As Integer
        Dim dbAxis_Dist1(2) As Double
        If Not PLC.PLCRun Or Not AxisX(0).RDY.Input Or Not AxisY(0).RDY.Input Or Not AxisZ(0).RDY.Input Then Throw New ArgumentException(My.Resources.NoRdy)
        If Not AxisX(0).Home_OK Or Not AxisY(0).Home_OK Or Not AxisZ(0).Home_OK Then Throw New ArgumentException(My.Resources.NoHomeZJz)
        If Vel <= 0 Then Throw New ArgumentException(My.Resources.NoAvlSJzhx)
        iAxis_ID1(0) = AxisX(0).ID
        iAxis_ID1(1) = AxisY(0).ID
        iAxis_ID1(2) = AxisZ(0).ID
        dbAxis_Dist1(0) = EndDot.X + Me.OriginPos1.X + Me.DJOriginPosOffset.X
        dbAxis_Dist1(1) = EndDot.Y + Me.OriginPos1.Y + Me.DJOriginPosOffset.Y
        dbAxis_Dist1(2) = EndDot.Z + Me.OriginPos1.Z + Me.DJOriginPosOffset.Z
        XT_Controler.Append_Line_Pos(Me.iDMC, iAxis_ID1.Length, iAxis_ID1, dbAxis_Dist1, Vel, EndVel, Mark, Me.pnPoint_ID)
        Me.EndVel = EndVel
    End Sub

    ''' <summary>
    ''' Appends an arc through PassDot that ends at EndDot, after the same ready, home and velocity
    ''' checks as the line moves. When there is no Z axis, only X and Y of both points are used.
    ''' </summary>
    Public Sub XT_Conti_Helix_Pass(ByRef PassDot As BaseStructure.XYZPosition, ByRef EndDot As BaseStructure.XYZPosition, ByVal Vel As Double, ByVal EndVel As Double, ByVal Mark As Integer)
        If Me.AxisZ.Count = 0 Then
            Dim iAxis_ID(1) As Integer
            Dim dbAxis_Dist(1) As Double
            Dim dbAxis_Dist1(1) As Double
            If Not PLC.PLCRun Or Not AxisX(0).RDY.Input Or Not AxisY(0).RDY.Input Then Throw New ArgumentException(My.Resources.NoRdy_HelixPass)
            If Not AxisX(0).Home_OK Or Not AxisY(0).Home_OK Then Throw New ArgumentException(My.Resources.NoHomeZJz_HelixPass)
            If Vel <= 0 Then Throw New ArgumentException(My.Resources.NoAvlSJzhx_HelixPass)
            iAxis_ID(0) = AxisX(0).ID
            iAxis_ID(1) = AxisY(0).ID
            dbAxis_Dist(0) = PassDot.X + Me.OriginPos1.X + Me.DJOriginPosOffset.X
            dbAxis_Dist(1) = PassDot.Y + Me.OriginPos1.Y + Me.DJOriginPosOffset.Y
            dbAxis_Dist1(0) = EndDot.X + Me.OriginPos1.X + Me.DJOriginPosOffset.X
            dbAxis_Dist1(1) = EndDot.Y + Me.OriginPos1.Y + Me.DJOriginPosOffset.Y
            XT_Controler.Append_Arc_3Pos(Me.iDMC, iAxis_ID.Length, iAxis_ID, dbAxis_Dist, dbAxis_Dist1, 0, Vel, EndVel, Mark, Me.pnPoint_ID)
            Me.EndVel = EndVel
            Exit Sub
        End If
        ' With a Z axis, both points carry Z, so the arc also moves Z along the way.
        Dim iAxis_ID1(2) As Integer
        Dim dbAxis_Dist2(2) As Double
        Dim dbAxis_Dist3(2) As Double
        If Not PLC.PLCRun Or Not AxisX(0).RDY.Input Or Not AxisY(0).RDY.Input Or Not AxisZ(0).RDY.Input Then Throw New ArgumentException(My.Resources.NoRdy_HelixPass)
        If Not AxisX(0).Home_OK Or Not AxisY(0).Home_OK Or Not AxisZ(0).Home_OK Then Throw New ArgumentException(My.Resources.NoHomeZJz_HelixPass)
        If Vel <= 0 Then Throw New ArgumentException(My.Resources.NoAvlSJzhx_HelixPass)
        iAxis_ID1(0) = AxisX(0).ID
        iAxis_ID1(1) = AxisY(0).ID
        iAxis_ID1(2) = AxisZ(0).ID
        dbAxis_Dist2(0) = PassDot.X + Me.OriginPos1.X + Me.DJOriginPosOffset.X
        dbAxis_Dist2(1) = PassDot.Y + Me.OriginPos1.Y + Me.DJOriginPosOffset.Y
        dbAxis_Dist2(2) = PassDot.Z + Me.OriginPos1.Z + Me.DJOriginPosOffset.Z
        dbAxis_Dist3(0) = EndDot.X + Me.OriginPos1.X + Me.DJOriginPosOffset.X
        dbAxis_Dist3(1) = EndDot.Y + Me.OriginPos1.Y + Me.DJOriginPosOffset.Y
        dbAxis_Dist3(2) = EndDot.Z + Me.OriginPos1.Z + Me.DJOriginPosOffset.Z
        XT_Controler.Append_Arc_3Pos(Me.iDMC, iAxis_ID1.Length, iAxis_ID1, dbAxis_Dist2, dbAxis_Dist3, 0, Vel, EndVel, Mark, Me.pnPoint_ID)
        Me.EndVel = EndVel
    End Sub

    ''' <summary>
    ''' Appends an arc around CenDot that ends at EndDot, with Circle passed through to the
    ''' controller. The center has only X and Y; Z comes from EndDot when a Z axis exists.
    ''' </summary>
    Public Sub XT_Conti_Helix_Center(ByRef CenDot As BaseStructure.XYPosition, ByRef EndDot As BaseStructure.XYZPosition, ByVal Vel As Double, ByVal Arc_Dir As Arc_Dir, ByVal Circle As Integer, ByVal EndVel As Double, ByVal Mark As Integer)
        If Me.AxisZ.Count = 0 Then
            Dim iAxis_ID(1) As Integer
            Dim dbAxis_Dist(1) As Double
            Dim dbAxis_Dist2(1) As Double
            If Not PLC.PLCRun Or Not AxisX(0).RDY.Input Or Not AxisY(0).RDY.Input Then Throw New ArgumentException(My.Resources.NoRdy_HelixCenter)
            If Not AxisX(0).Home_OK Or Not AxisY(0).Home_OK Then Throw New ArgumentException(My.Resources.NoHomeZJz_HelixCenter)
            If Vel <= 0 Then Throw New ArgumentException(My.Resources.NoAvlSJzhx_HelixCenter)
            iAxis_ID(0) = AxisX(0).ID
            iAxis_ID(1) = AxisY(0).ID
            dbAxis_Dist2(0) = EndDot.X + Me.OriginPos1.X + Me.DJOriginPosOffset.X
            dbAxis_Dist2(1) = EndDot.Y + Me.OriginPos1.Y + Me.DJOriginPosOffset.Y
            dbAxis_Dist(0) = CenDot.X + Me.OriginPos1.X + Me.DJOriginPosOffset.X
            dbAxis_Dist(1) = CenDot.Y + Me.OriginPos1.Y + Me.DJOriginPosOffset.Y
            ' The direction is sent as 1 - Arc_Dir, so an Arc_Dir value of 0 is sent as 1 and a
            ' value of 1 is sent as 0.
            XT_Controler.Append_Arc_Center(Me.iDMC, iAxis_ID.Length, iAxis_ID, dbAxis_Dist, dbAxis_Dist2, 1 - Arc_Dir, Circle, Vel, EndVel, Mark, Me.pnPoint_ID)
            Me.EndVel = EndVel
            Exit Sub
        End If
        Dim iAxis_ID1(2) As Integer
        ' The center array has two entries in both branches, even when the end array has three.
        Dim dbAxis_Dist1(1) As Double
        Dim dbAxis_Dist3(2) As Double
        If Not PLC.PLCRun Or Not AxisX(0).RDY.Input Or Not AxisY(0).RDY.Input Or Not AxisZ(0).RDY.Input Then Throw New ArgumentException(My.Resources.NoRdy_HelixCenter)
        If Not AxisX(0).Home_OK Or Not AxisY(0).Home_OK Or Not AxisZ(0).Home_OK Then Throw New ArgumentException(My.Resources.NoHomeZJz_HelixCenter)
        If Vel <= 0 Then Throw New ArgumentException(My.Resources.NoAvlSJzhx_HelixCenter)
        iAxis_ID1(0) = AxisX(0).ID
        iAxis_ID1(1) = AxisY(0).ID
        iAxis_ID1(2) = AxisZ(0).ID
        dbAxis_Dist3(0) = EndDot.X + Me.OriginPos1.X + Me.DJOriginPosOffset.X
        dbAxis_Dist3(1) = EndDot.Y + Me.OriginPos1.Y + Me.DJOriginPosOffset.Y
        dbAxis_Dist3(2) = EndDot.Z + Me.OriginPos1.Z + Me.DJOriginPosOffset.Z
        dbAxis_Dist1(0) = CenDot.X + Me.OriginPos1.X + Me.DJOriginPosOffset.X
        dbAxis_Dist1(1) = CenDot.Y + Me.OriginPos1.Y + Me.DJOriginPosOffset.Y
        XT_Controler.Append_Arc_Center(Me.iDMC, iAxis_ID1.Length, iAxis_ID1, dbAxis_Dist1, dbAxis_Dist3, 1 - Arc_Dir, Circle, Vel, EndVel, Mark, Me.pnPoint_ID)
        Me.EndVel = EndVel
    End Sub

    ''' <summary>
    ''' Appends a free curve through every point in Dot, with one controller call for the whole
    ''' list. Every entry of Vel must be positive, or an ArgumentException is thrown before anything
    ''' is sent.
    ''' </summary>
    Public Sub XT_Conti_Curve(ByRef Dot As List(Of BaseStructure.XYZPosition), ByVal Vel() As Double, ByVal EndVel As Double, ByVal Mark As Integer, Optional ByRef R_Init As Boolean = False)
        If Me.AxisZ.Count = 0 Then
            Dim iAxis_ID(1) As Integer
            ' The coordinates are packed two per point, X then Y. Three points give six entries:
            ' x0, y0, x1, y1, x2, y2.
            Dim dbAxis_Dist(2 * Dot.Count - 1) As Double
            If Not PLC.PLCRun Or Not AxisX(0).RDY.Input Or Not AxisY(0).RDY.Input Or Not AxisA(0).RDY.Input Then Throw New ArgumentException(My.Resources.NoRdy_Curve)
            If Not AxisX(0).Home_OK Or Not AxisY(0).Home_OK Or Not AxisA(0).Home_OK Then Throw New ArgumentException(My.Resources.NoHomeZJz_Curve)
            For x As Integer = 0 To Vel.Length - 1
                If Vel(x) <= 0 Then Throw New ArgumentException(My.Resources.NoAvlSJzhx_Curve)
            Next
            iAxis_ID(0) = AxisX(0).ID
            iAxis_ID(1) = AxisY(0).ID
            For i = 0 To Dot.Count - 1
                dbAxis_Dist(i * 2 + 0) = Dot(i).X + Me.OriginPos1.X + Me.DJOriginPosOffset.X
                dbAxis_Dist(i * 2 + 1) = Dot(i).Y + Me.OriginPos1.Y + Me.DJOriginPosOffset.Y
            Next
            XT_Controler.Append_Free_Curve(Me.iDMC, iAxis_ID.Length, iAxis_ID, Dot.Count, dbAxis_Dist, Vel, EndVel, Mark, Me.pnPoint_ID)
            Me.EndVel = EndVel
            Exit Sub
        End If
        Dim iAxis_ID1(2) As Integer
        ' With a Z axis, the coordinates are packed three per point, so entry i * 3 + 2 holds the
        ' Z of point i.
        Dim dbAxis_Dist1(3 * Dot.Count - 1) As Double
        If Not PLC.PLCRun Or Not AxisX(0).RDY.Input Or Not AxisY(0).RDY.Input Or Not AxisZ(0).RDY.Input Then Throw New ArgumentException(My.Resources.NoRdy_Curve)
        If Not AxisX(0).Home_OK Or Not AxisY(0).Home_OK Or Not AxisZ(0).Home_OK Then Throw New ArgumentException(My.Resources.NoHomeZJz_Curve)
        For x As Integer = 0 To Vel.Length - 1
            If Vel(x) <= 0 Then Throw New ArgumentException(My.Resources.NoAvlSJzhx_Curve)
        Next
        iAxis_ID1(0) = AxisX(0).ID
        iAxis_ID1(1) = AxisY(0).ID
        iAxis_ID1(2) = AxisZ(0).ID
        For i = 0 To Dot.Count - 1
            dbAxis_Dist1(i * 3 + 0) = Dot(i).X + Me.OriginPos1.X + Me.DJOriginPosOffset.X
            dbAxis_Dist1(i * 3 + 1) = Dot(i).Y + Me.OriginPos1.Y + Me.DJOriginPosOffset.Y
            dbAxis_Dist1(i * 3 + 2) = Dot(i).Z + Me.OriginPos1.Z + Me.DJOriginPosOffset.Z
        Next
        ' Dot.Count tells the controller how many points to read from the packed array, and the
        ' offset is added to each point as it is for lines and arcs.
        XT_Controler.Append_Free_Curve(Me.iDMC, iAxis_ID1.Length, iAxis_ID1, Dot.Count, dbAxis_Dist1, Vel, EndVel, Mark, Me.pnPoint_ID)
        Me.EndVel = EndVel
    End Sub
End Class
