Imports VisionDLL
Imports TrajectoryAlgorithms
Imports System.Data.SqlClient
Imports KT_Viewer
Imports ns = NationalInstruments.Vision.Acquisition.Imaqdx
Imports NationalInstruments.Vision
Imports NationalInstruments.Vision.Acquisition
Imports NationalInstruments.Vision.WindowsForms


Imports CSharp_DotNet.DataGrid
Imports CSharp_DotNet
Imports Garretor.Repository.Model
Imports PLCAP.Dispensing

Partial Public Class DJForm
    Inherits Form

    ''' <summary>
    ''' Builds the step table for one job type by appending rows of index and step text to
    ''' sourceDataTable. The steps and their order depend on Auto_Type, the panel geometry, the
    ''' Vision_EN, Adjust_EN, AOI_EN and UDNegative_EN flags, and the controller registers.
    ''' </summary>
    Private Sub Auto(ByRef sourceDataTable As DataTable, Auto_Type As Type)
        ' Everything below runs inside one Try, so an exception part-way through any case stops
        ' appending at that point. Grid rows already removed and a Save1 call already made are not
        ' undone by the Catch, so the grid and the table can both be left partly built.
        Try
            ' Set only in the two FPC cases, where it equals the number of cable segments after
            ' the ReDim. No other case reads it.
            Dim Each_Line_Num As Integer '每笔轨迹包含多少行
            ' Holds one GroupLINE per flex cable. It is dimensioned by ReDim only inside the FPC
            ' cases, and those cases fill every element before reading any.
            Dim Line() As GroupLINE

            ' Each step variable below is reused for every row of its kind. A row stores the
            ' string ToString returns at the moment of Rows.Add, so a later field change never
            ' alters rows already added. Any field not reassigned before the next Add carries over
            ' from the previous row of that kind.
            Dim Init As DJ_Init = Nothing '初始化
            Dim Vision1 As DJ_Vision1 = Nothing '视觉定位1
            Dim Vision2 As DJ_Vision2 = Nothing '视觉定位2
            Dim Start As DJ_Start = Nothing 'Start
            Dim Delay As DJ_Delay = Nothing 'Delay
            Dim Dot As DJ_Dot = Nothing 'Dot
            Dim LineS As DJ_GroupLine = Nothing 'Line
            Dim LineL As DJ_Line = Nothing '持续Line
            Dim Actuate As DJ_Actuate = Nothing '阀
            Dim Mark As DJ_Action = Nothing 'Mark相对
            Dim AOI As DJ_AOI = Nothing 'AOI
            Dim End_ As DJ_End = Nothing 'End

            ' Exactly one job type is built per call. A Type value that no Case matches adds no
            ' rows, clears nothing and shows no message; control simply reaches End Try.
            Select Case Auto_Type
                ' External is the only case that neither clears the grid, calls Save1 nor writes
                ' an Init row.
                Case Type.Eexternal
                    ' External jobs add no rows here. ReadXml runs only when AutoWork returns True
                    ' for Dis.
                    If AutoWork.Invoke(Dis) Then
                        ReadXml()
                    End If

                ' IC_PicoDot and IC_Pin share the same preparation: product outline, chip
                ' rectangles, DJ_ITO segments, grid clearing, Save1, Init, optional vision rows
                ' and optional AOI rows. They differ only in how the returned segments become
                ' rows, so a change to the shared part has to be made in both cases to keep them
                ' alike.
                Case Type.IC_PicoDot
                    ' The panel's top-left corner is jz with its X negated and its Y kept.
                    Dim m_Produc As New ITOAlgorithms.Product With {
                        .Width = Panle.Width,
                        .Length = Panle.Length,
                        .WidthOfTop = Panle.ITO_U,
                        .WidthOfLeft = Panle.ITO_L,
                        .WidthOfRight = Panle.ITO_R,
                        .WidthOfBottom = Panle.ITO_D,
                        .TopLeftPoint = New Vector2(-jz.X, jz.Y)
                    }
                    ' Rect is filled in index order, so entry i always comes from index i of the
                    ' IC_X, IC_Y, IC_Width and IC_Height arrays, and DJ_ITO receives the chips in
                    ' that order.
                    Dim Rect As New List(Of ITOAlgorithms.Rect)
                    ' IC_Count 0 leaves the list empty. Each chip rectangle uses IC_X and IC_Y as
                    ' its top-left corner and IC_Width and IC_Height as its width and length.
                    For ICCount = 0 To Panle.IC_Count - 1
                        ' A new Rect is made on every pass, so values from one chip never carry
                        ' into the next even though only four members are set here.
                        Dim tempRect As New ITOAlgorithms.Rect
                        tempRect.topLeftPoint.X = Panle.IC_X(ICCount)
                        tempRect.topLeftPoint.Y = Panle.IC_Y(ICCount)
                        tempRect.width = Panle.IC_Width(ICCount)
                        tempRect.length = Panle.IC_Height(ICCount)
                        Rect.Add(tempRect)

                    Next
                    ' DJ_ITO produces the segments. IC_PicoDot writes them as LineS rows behind a
                    ' single Start, and IC_Pin writes them as continuous LineL runs split by their
                    ' isStart and isEnd flags.
                    Dim LineList = ITOAlgorithms.DJ_ITO(m_Produc, Rect, {DefaultValue.Up_Spare, DefaultValue.Down_Spare}, DefaultValue.LeftRight_Spare, DefaultValue.IC_UpDown_Spare, DefaultValue.IC_LeftRight_Spare, DefaultValue.DotMaxWidth, DefaultValue.DotMaxWidthFailover)
                    ' The For bound is read once, so this removes every row present when the loop
                    ' starts, always taking the front row. The grid is cleared and Save1 runs
                    ' before the first row is appended.
                    For i = 0 To DotTableBindingSource.Count - 1
                        ' Example: with 3 grid rows the loop runs for i = 0, 1 and 2, and each
                        ' pass removes index 0, leaving the binding source empty. Removing at
                        ' index i instead would skip rows, because the list shifts after each
                        ' removal.
                        DotTableBindingSource.RemoveAt(0)
                    Next
                    Save1()

                    ' Init is the first row written in each case that builds a path. When
                    ' sourceDataTable arrives empty, its index is therefore 0. Its speed comes
                    ' from DefaultValue.DispensingVel, and Altimetry_limit 1 and CornerRadial 0
                    ' are the same fixed values in every job type.
                    Init.Vel = DefaultValue.DispensingVel
                    Init.Altimetry_limit = 1
                    Init.CornerRadial = 0
                    Init.DataInti = DefaultValue.DataInti
                    ' The first column is Rows.Count before the add, so each row is numbered by
                    ' its position in the table.
                    sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, Init.ToString)
                    ' Vision rows come right after Init and before any AOI or dispensing rows. In
                    ' this case Vision1 uses T_Num 0 at Mark_X1/Mark_Y1 and Vision2 uses T_Num 1
                    ' at Mark_X2/Mark_Y2, both at height Dis.WaitPos_Z with MaxSpeed and a delay
                    ' of 100.
                    If Vision_EN Then
                        Vision1.T_Num = 0
                        Vision1.X = Panle.Mark_X1
                        Vision1.Y = Panle.Mark_Y1
                        Vision1.Z = Dis.WaitPos_Z
                        Vision1.Speed = MaxSpeed
                        Vision1.Delay = 100
                        sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, Vision1.ToString)
                        If Adjust_EN Then
                            Vision2.T_Num = 1
                            Vision2.X = Panle.Mark_X2
                            Vision2.Y = Panle.Mark_Y2
                            Vision2.Z = Dis.WaitPos_Z
                            Vision2.Adjust_EN = 1
                            Vision2.Speed = MaxSpeed
                            Vision2.Delay = 100
                            sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, Vision2.ToString)
                        End If
                        ' This row is added whenever vision is on. With Adjust_EN set, the table
                        ' therefore gets two Vision2 rows at the second mark: the first with
                        ' Adjust_EN 1 and this one with 0. The same pattern repeats in the other
                        ' cases below.
                        Vision2.T_Num = 1
                        Vision2.X = Panle.Mark_X2
                        Vision2.Y = Panle.Mark_Y2
                        Vision2.Z = Dis.WaitPos_Z
                        Vision2.Adjust_EN = 0
                        Vision2.Speed = MaxSpeed
                        Vision2.Delay = 100
                        sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, Vision2.ToString)

                    End If
                    If AOI_EN Then
                        ' AOI points come from the controller. DT(80) is the count, and the pair
                        ' at 81+2*Index and 82+2*Index holds X and Y in hundredths. Example: Index
                        ' 2 reads DT(85) and DT(86), and a value of 1234 becomes 12.34. A count of
                        ' 0 or less adds nothing. In the IC cases these rows come before any
                        ' dispensing rows and carry EN 1.
                        For Index = 0 To PLC.DT(80).S - 1
                            AOI.X = PLC.DT(81 + Index * 2).S / 100
                            AOI.Y = PLC.DT(82 + Index * 2).S / 100
                            ' AOI rows sit at Dis.WaitPos_Z rather than a dispensing height. Each
                            ' one uses T_Num 5, apart from the 0 and 1 used by the vision rows.
                            AOI.Z = Dis.WaitPos_Z
                            AOI.EN = 1
                            AOI.Speed = MaxSpeed
                            AOI.Delay = 100
                            AOI.T_Num = 5
                            sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, AOI.ToString)
                        Next
                    End If
                    ' If DJ_ITO returns no segments, no Start or LineS rows are written, but the
                    ' End row after this block is still appended.
                    If LineList.Count > 0 Then

                        ' This sets the approach point for the first segment: it is moved back
                        ' along the travel direction by Extend and forward by Shift. Example:
                        ' Start.X 10, End.X 30, Extend 2, Shift 0.5 gives Start.X 8.5. When |dX|
                        ' equals |dY|, including a zero-length segment, the vertical branch below
                        ' is taken.
                        If Math.Abs(LineList(0).Start.X - LineList(0).End.X) > Math.Abs(LineList(0).Start.Y - LineList(0).End.Y) Then
                            If LineList(0).Start.X < LineList(0).End.X Then
                                Start.X = LineList(0).Start.X - DefaultValue.Extend + DefaultValue.Shift
                                Start.Y = LineList(0).Start.Y
                            Else
                                ' Travel is toward smaller X, so the approach lies at larger X.
                                ' Example: Start.X 30, End.X 10, Extend 2 and Shift 0.5 give
                                ' Start.X 31.5. In both horizontal branches Y is copied unchanged
                                ' from the segment start.
                                Start.X = LineList(0).Start.X + DefaultValue.Extend - DefaultValue.Shift
                                Start.Y = LineList(0).Start.Y
                            End If

                        Else
                            ' Here travel is toward smaller Y, so the approach lies at larger Y.
                            ' Example: Start.Y 40, End.Y 20, Extend 2, Shift 0.5 gives 41.5.
                            If LineList(0).Start.Y > LineList(0).End.Y Then
                                Start.X = LineList(0).Start.X
                                Start.Y = LineList(0).Start.Y + DefaultValue.Extend - DefaultValue.Shift
                            Else
                                Start.X = LineList(0).Start.X
                                ' Travel toward larger Y, or a zero-length segment, lands here.
                                ' Example: Start.Y 20, End.Y 40, Extend 2 and Shift 0.5 give 18.5.
                                ' A zero-length segment at Y 20 gives 18.5 as well, because
                                ' Start.Y > End.Y is False.
                                Start.Y = LineList(0).Start.Y - DefaultValue.Extend + DefaultValue.Shift
                            End If
                        End If
                        ' The approach row uses MaxSpeed and no start delay. Its Z of 0 matches
                        ' the START_Z and END_Z of every LineS row that follows, so the approach
                        ' and all lines share one height value.
                        Start.Z = 0
                        Start.Speed = MaxSpeed
                        Start.Start_Delay = 0
                        sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, Start.ToString)
                        ' Only the first segment gets a Start row. Every segment, the first
                        ' included, is written as a LineS with front and rear extension both equal
                        ' to DefaultValue.Extend.
                        For Index = 0 To LineList.Count - 1

                            ' Every LineS field is reassigned on each pass, so nothing carries
                            ' over from the previous segment. Coordinates are copied exactly as
                            ' DJ_ITO returned them; only the Start row above carries the Extend
                            ' and Shift offset.
                            LineS.START_X = LineList(Index).Start.X
                            LineS.START_Y = LineList(Index).Start.Y
                            LineS.START_Z = 0
                            LineS.END_X = LineList(Index).End.X
                            LineS.END_Y = LineList(Index).End.Y
                            LineS.END_Z = 0
                            ' Speed 50 and Value 1 are literals here, not DefaultValue settings.
                            ' Changing the line speed for this job therefore means editing these
                            ' constants, and FPC_PicoDot repeats the same ones.
                            LineS.Speed = 50
                            LineS.Value = 1
                            LineS.Extend_F = DefaultValue.Extend
                            LineS.Extend_R = DefaultValue.Extend
                            LineS.ActuateNum = 0
                            LineS.Shift = DefaultValue.Shift
                            sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, LineS.ToString)
                        Next
                    End If
                    ' A single End row closes the whole IC_PicoDot path.
                    End_.WaitPos = Dis.WaitPos_Z
                    End_.Slow = 10
                    End_.Slow_L = 0
                    End_.Up_Delay = 0
                    sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, End_.ToString)
                ' Builds the same product and chip rectangles as IC_PicoDot. Unlike that case, no
                ' End row is added after the loop; End rows come only from the runs themselves.
                Case Type.IC_Pin
                    Dim m_Produc As New ITOAlgorithms.Product With {
        .Width = Panle.Width,
        .Length = Panle.Length,
        .WidthOfTop = Panle.ITO_U,
        .WidthOfLeft = Panle.ITO_L,
        .WidthOfRight = Panle.ITO_R,
        .WidthOfBottom = Panle.ITO_D,
        .TopLeftPoint = New Vector2(-jz.X, jz.Y)
    }
                    Dim Rect As New List(Of ITOAlgorithms.Rect)
                    For ICCount = 0 To Panle.IC_Count - 1
                        Dim tempRect As New ITOAlgorithms.Rect
                        tempRect.topLeftPoint.X = Panle.IC_X(ICCount)
                        tempRect.topLeftPoint.Y = Panle.IC_Y(ICCount)
                        tempRect.width = Panle.IC_Width(ICCount)
                        tempRect.length = Panle.IC_Height(ICCount)
                        Rect.Add(tempRect)

                    Next
                    ' DJ_ITO gets the same DefaultValue spares and dot widths as in IC_PicoDot.
                    ' Here the isStart and isEnd flags on each returned segment decide how rows
                    ' are grouped into runs, so the list order matters.
                    Dim LineList = ITOAlgorithms.DJ_ITO(m_Produc, Rect, {DefaultValue.Up_Spare, DefaultValue.Down_Spare}, DefaultValue.LeftRight_Spare, DefaultValue.IC_UpDown_Spare, DefaultValue.IC_LeftRight_Spare, DefaultValue.DotMaxWidth, DefaultValue.DotMaxWidthFailover)
                    ' As in every case that builds a path, the grid is emptied and Save1 is called
                    ' before sourceDataTable is touched.
                    For i = 0 To DotTableBindingSource.Count - 1
                        DotTableBindingSource.RemoveAt(0)
                    Next
                    Save1()

                    Init.Vel = DefaultValue.DispensingVel
                    Init.Altimetry_limit = 1
                    Init.CornerRadial = 0
                    Init.DataInti = DefaultValue.DataInti
                    sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, Init.ToString)
                    If Vision_EN Then
                        Vision1.T_Num = 0
                        Vision1.X = Panle.Mark_X1
                        Vision1.Y = Panle.Mark_Y1
                        Vision1.Z = Dis.WaitPos_Z
                        Vision1.Speed = MaxSpeed
                        Vision1.Delay = 100
                        sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, Vision1.ToString)
                        If Adjust_EN Then
                            Vision2.T_Num = 1
                            Vision2.X = Panle.Mark_X2
                            Vision2.Y = Panle.Mark_Y2
                            Vision2.Z = Dis.WaitPos_Z
                            Vision2.Adjust_EN = 1
                            Vision2.Speed = MaxSpeed
                            Vision2.Delay = 100
                            sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, Vision2.ToString)
                        End If
                        Vision2.T_Num = 1
                        Vision2.X = Panle.Mark_X2
                        Vision2.Y = Panle.Mark_Y2
                        Vision2.Z = Dis.WaitPos_Z
                        Vision2.Adjust_EN = 0
                        Vision2.Speed = MaxSpeed
                        Vision2.Delay = 100
                        sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, Vision2.ToString)

                    End If
                    If AOI_EN Then
                        For Index = 0 To PLC.DT(80).S - 1
                            AOI.X = PLC.DT(81 + Index * 2).S / 100
                            AOI.Y = PLC.DT(82 + Index * 2).S / 100
                            AOI.Z = Dis.WaitPos_Z
                            AOI.EN = 1
                            AOI.Speed = MaxSpeed
                            AOI.Delay = 100
                            AOI.T_Num = 5
                            sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, AOI.ToString)
                        Next
                    End If
                    ' LastPos holds the end of the most recent LineL. Segments flagged neither
                    ' start nor end are compared against it, so each run's segments must arrive in
                    ' order, with the isStart segment first.
                    Dim LastPos As New BaseStructure.XYPosition


                    ' An empty segment list writes nothing after the Init, vision and AOI rows: no
                    ' Start, no line and no End row.
                    If LineList.Count > 0 Then
                        For Index = 0 To LineList.Count - 1
                            Select Case True
                                ' Select Case True takes the first matching flag pair. Start and
                                ' end together is a complete one-segment run, start only opens a
                                ' run, end only closes one, and neither continues one. Only
                                ' complete and closing runs append an End row.
                                Case LineList(Index).isStart = True AndAlso LineList(Index).isEnd = True

                                    ' A run's Start sits exactly on the segment start, with no
                                    ' Extend or Shift offset, at Speed 100 and Start_Delay 100.
                                    ' IC_PicoDot, by contrast, offsets its approach and uses
                                    ' MaxSpeed with no delay.
                                    Start.X = LineList(Index).Start.X
                                    Start.Y = LineList(Index).Start.Y
                                    Start.Z = 0
                                    Start.Speed = 100
                                    Start.Start_Delay = 100
                                    sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, Start.ToString)
                                    ' Wherever this method sets Actuate.Value, it sets it to 1.
                                    ' Here the Actuate row sits between the run's Start and its
                                    ' first LineL.
                                    Actuate.Value = 1
                                    sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, Actuate.ToString)
                                    ' The continuous line goes straight to the segment end at
                                    ' speed 50, with EndVel 100 and no end delay. These three
                                    ' values are the same on every LineL in IC_Pin, bridging rows
                                    ' included.
                                    LineL.X = LineList(Index).End.X
                                    LineL.Y = LineList(Index).End.Y
                                    LineL.Z = 0
                                    LineL.Speed = 50
                                    LineL.EndVel = 100
                                    LineL.EndDelay = 0

                                    sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, LineL.ToString)
                                    ' LastPos must be updated after every LineL that ends a
                                    ' segment, because the next segment without isStart measures
                                    ' its gap from here. Example: this segment ends at (12, 3),
                                    ' and a following segment starting at (12, 3.2) first gets a
                                    ' bridging LineL to (12, 3.2).
                                    LastPos.X = LineL.X
                                    LastPos.Y = LineL.Y
                                    ' A one-segment run closes at once, so its End row comes
                                    ' directly after its single LineL.
                                    End_.WaitPos = Dis.WaitPos_Z
                                    End_.Slow = 10
                                    End_.Slow_L = 0
                                    End_.Up_Delay = 0
                                    sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, End_.ToString)
                                ' Opens a run: Start, valve on, then the first continuous line. No
                                ' End row follows until a segment with isEnd arrives.
                                Case LineList(Index).isStart = True AndAlso LineList(Index).isEnd = False

                                    ' These are the same rows as the one-segment case but without
                                    ' the End row. LastPos is set below so that the next segment,
                                    ' a continuing or closing one, can be joined to this end
                                    ' point.
                                    Start.X = LineList(Index).Start.X
                                    Start.Y = LineList(Index).Start.Y
                                    Start.Z = 0
                                    Start.Speed = 100
                                    Start.Start_Delay = 100
                                    sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, Start.ToString)
                                    Actuate.Value = 1
                                    sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, Actuate.ToString)
                                    LineL.X = LineList(Index).End.X
                                    LineL.Y = LineList(Index).End.Y
                                    LineL.Z = 0
                                    LineL.Speed = 50
                                    LineL.EndVel = 100
                                    LineL.EndDelay = 0
                                    sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, LineL.ToString)
                                    LastPos.X = LineL.X
                                    LastPos.Y = LineL.Y

                                ' A closing segment is bridged from LastPos if needed, drawn, and
                                ' then followed by the End row. If no earlier segment has set
                                ' LastPos, the comparison uses whatever X and Y the XYPosition
                                ' constructor left in place.
                                Case LineList(Index).isStart = False AndAlso LineList(Index).isEnd = True

                                    ' A segment that does not open a run is joined to the previous
                                    ' one. If its start differs from LastPos by more than 0.001 on
                                    ' X or Y, an extra LineL to that start is written first. No
                                    ' Actuate row comes between, so the gap is traced with the
                                    ' valve state left by the run's opening Actuate. A gap of
                                    ' 0.0005 on both axes counts as touching and gets no extra
                                    ' row.
                                    If Math.Abs(LineList(Index).Start.X - LastPos.X) > 0.001 OrElse Math.Abs(LineList(Index).Start.Y - LastPos.Y) > 0.001 Then
                                        ' The bridging LineL targets the segment start and uses
                                        ' the same speed, EndVel and EndDelay as the drawn line.
                                        ' The bridge and the segment therefore carry identical
                                        ' motion settings.
                                        LineL.X = LineList(Index).Start.X
                                        LineL.Y = LineList(Index).Start.Y
                                        LineL.Z = 0
                                        LineL.Speed = 50
                                        LineL.EndVel = 100
                                        LineL.EndDelay = 0

                                        sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, LineL.ToString)
                                    End If

                                    ' This is the segment itself. It is written after any bridge,
                                    ' so the path reaches the segment start before its end.
                                    LineL.X = LineList(Index).End.X
                                    LineL.Y = LineList(Index).End.Y
                                    LineL.Z = 0
                                    LineL.Speed = 50
                                    LineL.EndVel = 100
                                    LineL.EndDelay = 0

                                    sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, LineL.ToString)
                                    LastPos.X = LineL.X
                                    LastPos.Y = LineL.Y
                                    End_.WaitPos = Dis.WaitPos_Z
                                    End_.Slow = 10
                                    End_.Slow_L = 0
                                    End_.Up_Delay = 0
                                    sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, End_.ToString)
                                ' A segment with neither flag continues the open run. It is
                                ' handled like the closing case but writes no End row. Example:
                                ' the previous end is (10, 5) and the next start is (10, 5.0008);
                                ' both differences are at most 0.001, so no bridge is written and
                                ' the line goes straight to the new end.
                                Case Else

                                    ' Each axis is tested separately with a strict greater-than. A
                                    ' difference of exactly 0.001 on X with 0 on Y therefore
                                    ' counts as touching, while 0.0011 on either axis alone is
                                    ' enough to add a bridge.
                                    If Math.Abs(LineList(Index).Start.X - LastPos.X) > 0.001 OrElse Math.Abs(LineList(Index).Start.Y - LastPos.Y) > 0.001 Then
                                        LineL.X = LineList(Index).Start.X
                                        LineL.Y = LineList(Index).Start.Y
                                        LineL.Z = 0
                                        LineL.Speed = 50
                                        LineL.EndVel = 100
                                        LineL.EndDelay = 0
                                        sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, LineL.ToString)
                                    End If

                                    LineL.X = LineList(Index).End.X
                                    LineL.Y = LineList(Index).End.Y
                                    LineL.Z = 0
                                    LineL.Speed = 50
                                    LineL.EndVel = 100
                                    LineL.EndDelay = 0
                                    sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, LineL.ToString)
                                    ' Updating LastPos here chains the middle segments. Each one
                                    ' is measured against the end of the segment just before it,
                                    ' not against the start of the run.
                                    LastPos.X = LineL.X
                                    LastPos.Y = LineL.Y
                            End Select

                        Next

                    End If


                ' The FPC jobs do not call DJ_ITO; their segments come straight from the FPC_X and
                ' FPC_Width arrays on Panle. All segments lie on Y 0, so this case writes one
                ' approach and then one LineS per cable along a single horizontal row.
                Case Type.FPC_PicoDot
                    ' Only 1 to 8 flex cables are accepted. Any other count shows a message and
                    ' leaves both the grid and the table untouched.
                    If Panle.FPC_Count > 0 And Panle.FPC_Count <= 8 Then
                        ' ReDim to FPC_Count - 1 gives exactly FPC_Count elements. Each is a
                        ' horizontal segment on Y 0 from FPC_X to FPC_X + FPC_Width. Example:
                        ' FPC_X 5 with width 3 gives 5 to 8.
                        ReDim Line(Panle.FPC_Count - 1)
                        ' After the ReDim, Each_Line_Num equals FPC_Count, so it lies between 1
                        ' and 8 here. Both loops in this case use it as their bound.
                        Each_Line_Num = Line.Length
                        ' Only START_X, START_Y, END_X and END_Y are set. A negative FPC_Width
                        ' gives an END_X smaller than START_X, and the order of the two is kept as
                        ' computed.
                        For index = 0 To Each_Line_Num - 1
                            Line(index).START_X = Panle.FPC_X(index)
                            Line(index).START_Y = 0
                            Line(index).END_X = Panle.FPC_X(index) + Panle.FPC_Width(index)
                            Line(index).END_Y = 0
                        Next
                        For i = 0 To DotTableBindingSource.Count - 1
                            DotTableBindingSource.RemoveAt(0)
                        Next


                        Save1()


                        Init.Vel = DefaultValue.DispensingVel
                        Init.Altimetry_limit = 1
                        Init.CornerRadial = 0
                        Init.DataInti = DefaultValue.DataInti
                        sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, Init.ToString)
                        ' This vision block is the same as in the IC cases: Vision1 at the first
                        ' mark, an optional Adjust_EN 1 Vision2, then an Adjust_EN 0 Vision2 at
                        ' the second mark. Neither FPC case writes AOI rows.
                        If Vision_EN Then
                            Vision1.T_Num = 0
                            Vision1.X = Panle.Mark_X1
                            Vision1.Y = Panle.Mark_Y1
                            Vision1.Z = Dis.WaitPos_Z
                            Vision1.Speed = MaxSpeed
                            Vision1.Delay = 100
                            sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, Vision1.ToString)
                            If Adjust_EN Then
                                Vision2.T_Num = 1
                                Vision2.X = Panle.Mark_X2
                                Vision2.Y = Panle.Mark_Y2
                                Vision2.Z = Dis.WaitPos_Z
                                Vision2.Adjust_EN = 1
                                Vision2.Speed = MaxSpeed
                                Vision2.Delay = 100
                                sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, Vision2.ToString)
                            End If
                            Vision2.T_Num = 1
                            Vision2.X = Panle.Mark_X2
                            Vision2.Y = Panle.Mark_Y2
                            Vision2.Z = Dis.WaitPos_Z
                            Vision2.Adjust_EN = 0
                            Vision2.Speed = MaxSpeed
                            Vision2.Delay = 100
                            sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, Vision2.ToString)
                        End If

                        ' There is one approach point, Extend before the first cable toward
                        ' smaller X, and no Start rows between later cables. Example: FPC_X(0) 5
                        ' with Extend 1 gives Start.X 4.
                        Start.X = Line(0).START_X - DefaultValue.Extend
                        ' Start.Y is Line(0).START_Y, which is 0 for every FPC segment, so the
                        ' approach lies on the same row as every cable.
                        Start.Y = Line(0).START_Y
                        Start.Z = 0
                        Start.Speed = MaxSpeed
                        Start.Start_Delay = 0

                        sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, Start.ToString)
                        ' One LineS per cable in array order, with no Start rows between them.
                        ' Example: FPC_X {5, 20} with widths {3, 4} gives a Start at 5 - Extend,
                        ' then a LineS from 5 to 8 and a LineS from 20 to 24.
                        For Index = 0 To Each_Line_Num - 1
                            LineS.START_X = Line(Index).START_X
                            LineS.START_Y = Line(Index).START_Y
                            LineS.START_Z = 0
                            LineS.END_X = Line(Index).END_X
                            LineS.END_Y = Line(Index).END_Y
                            LineS.END_Z = 0
                            LineS.Speed = 50
                            LineS.Value = 1
                            ' ActuateNum 0, Value 1 and Speed 50 are the same literals IC_PicoDot
                            ' uses, and both extensions are DefaultValue.Extend.
                            LineS.ActuateNum = 0
                            LineS.Extend_F = DefaultValue.Extend
                            LineS.Extend_R = DefaultValue.Extend
                            LineS.Shift = DefaultValue.Shift

                            sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, LineS.ToString)
                        Next

                        ' A single End row closes all cables, just as in IC_PicoDot.
                        End_.WaitPos = Dis.WaitPos_Z
                        End_.Slow = 10
                        End_.Slow_L = 0
                        End_.Up_Delay = 0
                        sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, End_.ToString)
                    Else
                        Select Case Language.SysLanguage
                            Case Language.LanguageEnum.英文
                                MsgBox("aaaaaaaa")
                            Case Else
                                MsgBox("aaaaaaaa")
                        End Select
                    End If
                ' This case builds the same Y 0 cable segments and runs the same count check as
                ' FPC_PicoDot. It differs by writing each cable as its own Start, Actuate, Delay,
                ' LineS and End sequence instead of using one shared approach.
                Case Type.FPC_Pin
                    If Panle.FPC_Count > 0 And Panle.FPC_Count <= 8 Then
                        ReDim Line(Panle.FPC_Count - 1)
                        Each_Line_Num = Line.Length
                        For index = 0 To Each_Line_Num - 1
                            Line(index).START_X = Panle.FPC_X(index)
                            Line(index).START_Y = 0
                            Line(index).END_X = Panle.FPC_X(index) + Panle.FPC_Width(index)
                            Line(index).END_Y = 0
                        Next
                        For i = 0 To DotTableBindingSource.Count - 1
                            DotTableBindingSource.RemoveAt(0)
                        Next

                        Save1()

                        Init.Vel = DefaultValue.DispensingVel
                        Init.Altimetry_limit = 1
                        Init.CornerRadial = 0
                        Init.DataInti = DefaultValue.DataInti
                        sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, Init.ToString)
                        If Vision_EN Then
                            Vision1.T_Num = 0
                            Vision1.X = Panle.Mark_X1
                            Vision1.Y = Panle.Mark_Y1
                            Vision1.Z = Dis.WaitPos_Z
                            Vision1.Speed = MaxSpeed
                            Vision1.Delay = 100
                            sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, Vision1.ToString)
                            If Adjust_EN Then
                                Vision2.T_Num = 1
                                Vision2.X = Panle.Mark_X2
                                Vision2.Y = Panle.Mark_Y2
                                Vision2.Z = Dis.WaitPos_Z
                                Vision2.Adjust_EN = 1
                                Vision2.Speed = MaxSpeed
                                Vision2.Delay = 100
                                sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, Vision2.ToString)
                            End If
                            Vision2.T_Num = 1
                            Vision2.X = Panle.Mark_X2
                            Vision2.Y = Panle.Mark_Y2
                            Vision2.Z = Dis.WaitPos_Z
                            Vision2.Adjust_EN = 0
                            Vision2.Speed = MaxSpeed
                            Vision2.Delay = 100
                            sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, Vision2.ToString)
                        End If
                        ' Each cable is its own run: a Start with delay 150, valve on, a wait of
                        ' 100, a line at speed 10, then End.
                        For Index = 0 To Each_Line_Num - 1
                            ' Start sits exactly on the cable start, without the Extend offset
                            ' FPC_PicoDot applies, and its Start_Delay is 150 where FPC_PicoDot
                            ' uses 0.
                            Start.X = Line(Index).START_X
                            Start.Y = Line(Index).START_Y
                            Start.Z = 0
                            Start.Speed = MaxSpeed
                            Start.Start_Delay = 150

                            sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, Start.ToString)
                            Actuate.Value = 1
                            sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, Actuate.ToString)
                            Delay.Delay = 100
                            sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, Delay.ToString)
                            ' LineS begins at the same point as the Start row, so no travel
                            ' happens between the approach and the line start.
                            LineS.START_X = Line(Index).START_X
                            LineS.START_Y = Line(Index).START_Y
                            LineS.START_Z = 0
                            ' The line ends 0.5 short of the cable end and has Extend_F 0, since
                            ' the valve is opened by the Actuate row at the start point. Example:
                            ' FPC_X 5 with width 3 ends at 7.5.
                            LineS.END_X = Line(Index).END_X - 0.5
                            LineS.END_Y = Line(Index).END_Y
                            LineS.END_Z = 0
                            ' Speed 10 is a fifth of the 50 used by every other LineS row in this
                            ' method.
                            LineS.Speed = 10
                            LineS.Value = 1
                            LineS.ActuateNum = 0
                            LineS.Extend_F = 0
                            ' Extend_R stays at DefaultValue.Extend, so only the front extension
                            ' is removed.
                            LineS.Extend_R = DefaultValue.Extend
                            LineS.Shift = DefaultValue.Shift

                            sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, LineS.ToString)

                            ' Each cable closes with its own End row, so every pass writes five
                            ' rows. Example: FPC_Count 3 gives 15 rows from this loop, with three
                            ' Start rows and three End rows.
                            End_.WaitPos = Dis.WaitPos_Z
                            End_.Slow = 10
                            End_.Slow_L = 0
                            End_.Up_Delay = 0
                            sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, End_.ToString)


                        Next

                    Else
                        Select Case Language.SysLanguage
                            Case Language.LanguageEnum.英文
                                MsgBox("aaaaaaaa")
                            Case Else
                                MsgBox("aaaaaaaa")
                        End Select
                    End If
                ' Ag_Dot takes its points only from DT(80) onward and does not read the panel
                ' geometry. No count check is made, so a DT(80).S of 0 or less writes no Dot rows
                ' but still writes Init and any vision rows.
                Case Type.Ag_Dot
                    For i = 0 To DotTableBindingSource.Count - 1
                        DotTableBindingSource.RemoveAt(0)
                    Next

                    Save1()

                    Init.Vel = DefaultValue.DispensingVel
                    Init.Altimetry_limit = 1
                    Init.CornerRadial = 0
                    Init.DataInti = DefaultValue.DataInti
                    sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, Init.ToString)
                    If Vision_EN Then
                        Vision1.T_Num = 0
                        Vision1.X = Panle.Mark_X1
                        Vision1.Y = Panle.Mark_Y1
                        Vision1.Z = Dis.WaitPos_Z
                        Vision1.Speed = MaxSpeed
                        Vision1.Delay = 100
                        sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, Vision1.ToString)
                        If Adjust_EN Then
                            Vision2.T_Num = 1
                            Vision2.X = Panle.Mark_X2
                            Vision2.Y = Panle.Mark_Y2
                            Vision2.Z = Dis.WaitPos_Z
                            Vision2.Adjust_EN = 1
                            Vision2.Speed = MaxSpeed
                            Vision2.Delay = 100
                            sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, Vision2.ToString)
                        End If
                        Vision2.T_Num = 1
                        Vision2.X = Panle.Mark_X2
                        Vision2.Y = Panle.Mark_Y2
                        Vision2.Z = Dis.WaitPos_Z
                        Vision2.Adjust_EN = 0
                        Vision2.Speed = MaxSpeed
                        Vision2.Delay = 100
                        sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, Vision2.ToString)
                    End If
                    ' Uses the same register block as the AOI points, writing one Dot per X/Y
                    ' pair. Example: DT(80) = 3 reads DT(81) through DT(86).
                    For Index = 0 To PLC.DT(80).S - 1
                        ' Dot coordinates use the same hundredths scaling as the AOI rows.
                        ' Example: DT(81).S 1500 and DT(82).S 250 place a dot at (15, 2.5).
                        Dot.X = PLC.DT(81 + Index * 2).S / 100
                        Dot.Y = PLC.DT(82 + Index * 2).S / 100
                        Dot.Z = 0
                        Dot.Speed = MaxSpeed
                        ' Value 1, ON_Delay 100 and DefaultValue.Ag_Time are the same for every
                        ' dot; only X and Y change between rows.
                        Dot.Value = 1
                        Dot.ON_Delay = 100
                        Dot.Time = DefaultValue.Ag_Time
                        ' Each Dot row carries its own retract settings (WaitPos, Slow, Slow_L),
                        ' and Ag_Dot appends no End row.
                        Dot.WaitPos = Dis.WaitPos_Z
                        Dot.Slow = 10
                        ' Slow_L 1 here differs from the 0 used in the End rows of the IC and FPC
                        ' cases.
                        Dot.Slow_L = 1
                        Dot.Up_Delay = 0

                        sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, Dot.ToString)
                    Next


                    ' And does not short-circuit, so Dis.AOI.Count is read even when AOI_EN is
                    ' False. These AOI rows follow the dispensing rows, reuse the same register
                    ' points, and carry EN 0.
                    If AOI_EN And Dis.AOI.Count > 0 Then
                        ' This loop reads the same DT entries as the Dot loop, in the same order,
                        ' with the same bound DT(80).S.
                        For Index = 0 To PLC.DT(80).S - 1
                            AOI.X = PLC.DT(81 + Index * 2).S / 100
                            AOI.Y = PLC.DT(82 + Index * 2).S / 100
                            AOI.Z = Dis.WaitPos_Z
                            AOI.EN = 0
                            AOI.Speed = MaxSpeed
                            AOI.Delay = 100
                            AOI.T_Num = 5
                            sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, AOI.ToString)
                        Next
                    End If
                ' Ag_LineUP, Ag_LineDown and Ag_Dot share the same opening (grid clearing, Save1,
                ' Init, optional vision rows) and the same closing AOI block. Only the rows
                ' written per point differ.
                Case Type.Ag_LineUP
                    For i = 0 To DotTableBindingSource.Count - 1
                        DotTableBindingSource.RemoveAt(0)
                    Next

                    Save1()


                    Init.Vel = DefaultValue.DispensingVel
                    Init.Altimetry_limit = 1
                    Init.CornerRadial = 0
                    Init.DataInti = DefaultValue.DataInti
                    sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, Init.ToString)
                    If Vision_EN Then
                        Vision1.T_Num = 0
                        Vision1.X = Panle.Mark_X1
                        Vision1.Y = Panle.Mark_Y1
                        Vision1.Z = Dis.WaitPos_Z
                        Vision1.Speed = MaxSpeed
                        Vision1.Delay = 100
                        sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, Vision1.ToString)
                        If Adjust_EN Then
                            Vision2.T_Num = 1
                            Vision2.X = Panle.Mark_X2
                            Vision2.Y = Panle.Mark_Y2
                            Vision2.Z = Dis.WaitPos_Z
                            Vision2.Adjust_EN = 1
                            Vision2.Speed = MaxSpeed
                            Vision2.Delay = 100
                            sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, Vision2.ToString)
                        End If
                        Vision2.T_Num = 1
                        Vision2.X = Panle.Mark_X2
                        Vision2.Y = Panle.Mark_Y2
                        Vision2.Z = Dis.WaitPos_Z
                        Vision2.Adjust_EN = 0
                        Vision2.Speed = MaxSpeed
                        Vision2.Delay = 100
                        sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, Vision2.ToString)
                    End If
                    ' Each point becomes a short stroke. It approaches 1.5 below the point in Y at
                    ' Z 0, opens the valve, waits 50, then draws up to the point at speed 20 while
                    ' Z ends at 0.1. Example: DT(82) = 2000 gives approach Y 18.5 and end Y 20.00.
                    For Index = 0 To PLC.DT(80).S - 1
                        ' Example: DT(81).S 1000 and DT(82).S 2000 give a Start at (10, 18.5, 0),
                        ' then Actuate, Delay 50, a LineL to (10, 20, 0.1), then End.
                        Start.X = PLC.DT(81 + Index * 2).S / 100
                        Start.Y = PLC.DT(82 + Index * 2).S / 100 - 1.5
                        Start.Z = 0
                        Start.Speed = MaxSpeed
                        ' Start_Delay 200 and Delay 50 are the same in all three per-point Ag line
                        ' strokes.
                        Start.Start_Delay = 200
                        sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, Start.ToString)
                        Actuate.Value = 1
                        sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, Actuate.ToString)
                        Delay.Delay = 50
                        sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, Delay.ToString)
                        LineL.X = PLC.DT(81 + Index * 2).S / 100
                        LineL.Y = PLC.DT(82 + Index * 2).S / 100
                        ' The final Z is the only place this stroke differs from Ag_LineDown: here
                        ' the stroke goes from Z 0 to Z 0.1 while moving 1.5 in +Y.
                        LineL.Z = 0.1
                        LineL.Speed = 20
                        LineL.EndVel = 100
                        LineL.EndDelay = 0
                        sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, LineL.ToString)

                        ' Each point gets its own End, so N points produce N runs of five rows
                        ' each: Start, Actuate, Delay, LineL and End.
                        End_.WaitPos = Dis.WaitPos_Z
                        End_.Slow = 10
                        End_.Slow_L = 1
                        End_.Up_Delay = 0
                        sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, End_.ToString)
                    Next
                    If AOI_EN And Dis.AOI.Count > 0 Then
                        For Index = 0 To PLC.DT(80).S - 1
                            AOI.X = PLC.DT(81 + Index * 2).S / 100
                            AOI.Y = PLC.DT(82 + Index * 2).S / 100
                            AOI.Z = Dis.WaitPos_Z
                            AOI.EN = 0
                            AOI.Speed = MaxSpeed
                            AOI.Delay = 100
                            AOI.T_Num = 5
                            sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, AOI.ToString)
                        Next
                    End If
                ' Ag_LineDown matches Ag_LineUP row for row; only the two Z values are swapped.
                Case Type.Ag_LineDown
                    For i = 0 To DotTableBindingSource.Count - 1
                        DotTableBindingSource.RemoveAt(0)
                    Next

                    Save1()
                    Init.Vel = DefaultValue.DispensingVel
                    Init.Altimetry_limit = 1
                    Init.CornerRadial = 0
                    Init.DataInti = DefaultValue.DataInti
                    sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, Init.ToString)
                    If Vision_EN Then
                        Vision1.T_Num = 0
                        Vision1.X = Panle.Mark_X1
                        Vision1.Y = Panle.Mark_Y1
                        Vision1.Z = Dis.WaitPos_Z
                        Vision1.Speed = MaxSpeed
                        Vision1.Delay = 100
                        sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, Vision1.ToString)
                        If Adjust_EN Then
                            Vision2.T_Num = 1
                            Vision2.X = Panle.Mark_X2
                            Vision2.Y = Panle.Mark_Y2
                            Vision2.Z = Dis.WaitPos_Z
                            Vision2.Adjust_EN = 1
                            Vision2.Speed = MaxSpeed
                            Vision2.Delay = 100
                            sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, Vision2.ToString)
                        End If
                        Vision2.T_Num = 1
                        Vision2.X = Panle.Mark_X2
                        Vision2.Y = Panle.Mark_Y2
                        Vision2.Z = Dis.WaitPos_Z
                        Vision2.Adjust_EN = 0
                        Vision2.Speed = MaxSpeed
                        Vision2.Delay = 100
                        sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, Vision2.ToString)
                    End If
                    ' Same stroke as Ag_LineUP with Z reversed: it starts at Z 0.1 and ends at Z
                    ' 0.
                    For Index = 0 To PLC.DT(80).S - 1
                        Start.X = PLC.DT(81 + Index * 2).S / 100
                        Start.Y = PLC.DT(82 + Index * 2).S / 100 - 1.5
                        Start.Z = 0.1
                        Start.Speed = MaxSpeed
                        Start.Start_Delay = 200
                        sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, Start.ToString)
                        Actuate.Value = 1
                        sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, Actuate.ToString)
                        Delay.Delay = 50
                        sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, Delay.ToString)
                        ' Example: DT(81).S 1000 and DT(82).S 2000 give a Start at (10, 18.5, 0.1)
                        ' and a LineL to (10, 20, 0).
                        LineL.X = PLC.DT(81 + Index * 2).S / 100
                        LineL.Y = PLC.DT(82 + Index * 2).S / 100
                        LineL.Z = 0
                        LineL.Speed = 20
                        LineL.EndVel = 100
                        LineL.EndDelay = 0
                        sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, LineL.ToString)

                        End_.WaitPos = Dis.WaitPos_Z
                        End_.Slow = 10
                        End_.Slow_L = 1
                        End_.Up_Delay = 0
                        sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, End_.ToString)
                    Next
                    If AOI_EN And Dis.AOI.Count > 0 Then
                        For Index = 0 To PLC.DT(80).S - 1
                            AOI.X = PLC.DT(81 + Index * 2).S / 100
                            AOI.Y = PLC.DT(82 + Index * 2).S / 100
                            AOI.Z = Dis.WaitPos_Z
                            AOI.EN = 0
                            AOI.Speed = MaxSpeed
                            AOI.Delay = 100
                            AOI.T_Num = 5
                            sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, AOI.ToString)
                        Next
                    End If
                ' Ag_Line writes one run through two points instead of one stroke per point. It
                ' writes no AOI rows, even when AOI_EN is set.
                Case Type.Ag_Line
                    For i = 0 To DotTableBindingSource.Count - 1
                        DotTableBindingSource.RemoveAt(0)
                    Next

                    Save1()


                    Init.Vel = DefaultValue.DispensingVel
                    Init.Altimetry_limit = 1
                    Init.CornerRadial = 0
                    Init.DataInti = DefaultValue.DataInti
                    sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, Init.ToString)
                    ' With vision on, this case writes five rows: Vision1, Mark EN 0, Vision1
                    ' again, Vision2 and Mark EN 1. Adjust_EN only changes a field value here and
                    ' never adds a row.
                    If Vision_EN Then
                        Vision1.T_Num = 0
                        Vision1.X = Panle.Mark_X1
                        Vision1.Y = Panle.Mark_Y1
                        Vision1.Z = Dis.WaitPos_Z
                        Vision1.Speed = MaxSpeed
                        Vision1.Delay = 100
                        sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, Vision1.ToString)
                        ' The two Mark rows bracket the second capture pass: EN 0 goes after the
                        ' first mark, and EN 1 after the pair taken at Y = ITO_U + 0.5.
                        Mark.EN = 0
                        ' Both Mark rows carry Data 0; only EN tells them apart.
                        Mark.Data = 0
                        sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, Mark.ToString)

                        ' The second pass reuses Vision1 with T_Num 1 at the first mark's X, but
                        ' its Y is 0.5 beyond ITO_U rather than Mark_Y1.
                        Vision1.T_Num = 1
                        Vision1.X = Panle.Mark_X1
                        Vision1.Y = Panle.ITO_U + 0.5
                        Vision1.Z = Dis.WaitPos_Z
                        Vision1.Speed = MaxSpeed
                        Vision1.Delay = 100
                        sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, Vision1.ToString)
                        ' Vision2 also uses T_Num 1 and the same Y as the second Vision1, so both
                        ' captures of the second pass lie on one line at ITO_U + 0.5.
                        Vision2.T_Num = 1
                        Vision2.X = Panle.Mark_X2
                        Vision2.Y = Panle.ITO_U + 0.5
                        Vision2.Z = Dis.WaitPos_Z
                        ' CInt(True) is -1 in Visual Basic, so Math.Abs turns an enabled Adjust_EN
                        ' into 1 and a disabled one into 0. Without the Abs, an enabled flag would
                        ' be written into the step as -1.
                        Vision2.Adjust_EN = Math.Abs(CInt(Adjust_EN))
                        Vision2.Speed = MaxSpeed
                        Vision2.Delay = 100
                        sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, Vision2.ToString)

                        Mark.EN = 1
                        Mark.Data = 0
                        sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, Mark.ToString)
                    End If

                    ' Only the first two register points are used, whatever DT(80) holds. The path
                    ' enters 1.5 below point 1 at Z -0.1, runs to point 1, then to point 2, and
                    ' leaves 1.5 below point 2 at Z -0.1 before End.
                    Start.X = PLC.DT(81).S / 100
                    ' Example with DT(81) through DT(84) at 1000, 2000, 3000 and 2000: Start at
                    ' (10, 18.5, -0.1), LineL to (10, 20, 0), LineL to (30, 20, 0), LineL to (30,
                    ' 18.5, -0.1), then End.
                    Start.Y = PLC.DT(82).S / 100 - 1.5
                    Start.Z = -0.1
                    Start.Speed = MaxSpeed
                    Start.Start_Delay = 200
                    sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, Start.ToString)
                    ' The Actuate row opens the valve at the entry point below point 1, and a
                    ' Delay of 50 comes before the first LineL.
                    Actuate.Value = 1
                    sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, Actuate.ToString)
                    Delay.Delay = 50
                    sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, Delay.ToString)
                    LineL.X = PLC.DT(81).S / 100
                    LineL.Y = PLC.DT(82).S / 100
                    LineL.Z = 0
                    LineL.Speed = 20
                    LineL.EndVel = 100
                    LineL.EndDelay = 0
                    sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, LineL.ToString)
                    ' This middle LineL runs between the two points at Z 0. All three LineL rows
                    ' in this case share speed 20 and EndVel 100.
                    LineL.X = PLC.DT(83).S / 100
                    LineL.Y = PLC.DT(84).S / 100
                    LineL.Z = 0
                    LineL.Speed = 20
                    LineL.EndVel = 100
                    LineL.EndDelay = 0
                    sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, LineL.ToString)
                    ' The exit stroke mirrors the entry: 1.5 below point 2 in Y and back down to Z
                    ' -0.1, the same Z as the Start row.
                    LineL.X = PLC.DT(83).S / 100
                    LineL.Y = PLC.DT(84).S / 100 - 1.5
                    LineL.Z = -0.1
                    LineL.Speed = 20
                    LineL.EndVel = 100
                    LineL.EndDelay = 0
                    sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, LineL.ToString)


                    ' One End closes the single Ag_Line run, with Slow_L 1 as in the other Ag line
                    ' cases.
                    End_.WaitPos = Dis.WaitPos_Z
                    End_.Slow = 10
                    End_.Slow_L = 1
                    End_.Up_Delay = 0
                    sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, End_.ToString)

                ' Vision writes Init followed by two or three vision rows, depending on Adjust_EN,
                ' and nothing else.
                Case Type.Vision
                    For i = 0 To DotTableBindingSource.Count - 1
                        DotTableBindingSource.RemoveAt(0)
                    Next

                    Save1()


                    Init.Vel = DefaultValue.DispensingVel
                    Init.Altimetry_limit = 1
                    Init.CornerRadial = 0
                    Init.DataInti = DefaultValue.DataInti
                    sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, Init.ToString)

                    ' Both marks are always captured, regardless of Vision_EN. This job adds no
                    ' Start, dispensing or End rows.
                    Vision1.T_Num = 0
                    Vision1.X = Panle.Mark_X1
                    Vision1.Y = Panle.Mark_Y1
                    Vision1.Z = Dis.WaitPos_Z
                    Vision1.Speed = MaxSpeed
                    Vision1.Delay = 100
                    sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, Vision1.ToString)
                    If Adjust_EN Then
                        Vision2.T_Num = 1
                        Vision2.X = Panle.Mark_X2
                        Vision2.Y = Panle.Mark_Y2
                        Vision2.Z = Dis.WaitPos_Z
                        Vision2.Adjust_EN = 1
                        Vision2.Speed = MaxSpeed
                        Vision2.Delay = 100
                        sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, Vision2.ToString)
                    End If
                    Vision2.T_Num = 1
                    Vision2.X = Panle.Mark_X2
                    Vision2.Y = Panle.Mark_Y2
                    Vision2.Z = Dis.WaitPos_Z
                    Vision2.Adjust_EN = 0
                    Vision2.Speed = MaxSpeed
                    Vision2.Delay = 100
                    sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, Vision2.ToString)

                ' Each of the four sides is written only when its register is above 0, in the
                ' order DT(11), DT(10), DT(12), DT(13). Each side is a separate Start, LineS, End
                ' run.
                Case Type.TV
                    ' Unlike the other cases, TV takes its mark positions from DT entries instead
                    ' of Panle.Mark_X1, Mark_Y1, Mark_X2 and Mark_Y2. Vision_EN, Adjust_EN and
                    ' AOI_EN are not read in this case.
                    For i = 0 To DotTableBindingSource.Count - 1
                        DotTableBindingSource.RemoveAt(0)
                    Next

                    Save1()


                    Init.Vel = DefaultValue.DispensingVel
                    Init.Altimetry_limit = 1
                    Init.CornerRadial = 0
                    Init.DataInti = DefaultValue.DataInti
                    sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, Init.ToString)
                    '上TV 
                    If PLC.DT(11).S > 0 Then '上TV(寸動)  
                        ' This side always captures its two marks from DT(28) through DT(34). The
                        ' other sides capture marks only when DT(16).U is 1.
                        Vision1.T_Num = 0
                        ' Each mark coordinate is read with .L from DT entries two apart (28, 30,
                        ' 32 and 34) and divided by 100. Example: DT(28).L 12345 gives X 123.45.
                        Vision1.X = PLC.DT(28).L / 100
                        Vision1.Y = PLC.DT(30).L / 100
                        Vision1.Z = Dis.WaitPos_Z
                        Vision1.Speed = MaxSpeed
                        Vision1.Delay = 100
                        sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, Vision1.ToString)
                        ' On every TV side Vision2 uses T_Num 0 and Adjust_EN 0, where the other
                        ' cases give the second mark T_Num 1.
                        Vision2.T_Num = 0
                        Vision2.X = PLC.DT(32).L / 100
                        Vision2.Y = PLC.DT(34).L / 100
                        Vision2.Z = Dis.WaitPos_Z
                        Vision2.Adjust_EN = 0
                        Vision2.Speed = MaxSpeed
                        Vision2.Delay = 100
                        sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, Vision2.ToString)
                        ' DT(15).U selects the lead-in. With 0, the start is moved Extend beyond
                        ' the line start and Extend_F is set to Extend; with 1, the start sits on
                        ' the line and Extend_F is 0. Example: line start X 100 with Extend 2
                        ' gives Start.X 102 for 0 and 100 for 1. The line runs toward smaller X,
                        ' so 102 lies behind it.
                        Start.X = jz.X + Panle.Width - Panle.ITO_R - DefaultValue.TV_Space + DefaultValue.Extend * (1 - PLC.DT(15).U)
                        ' Start.Y and the LineS Y values are chosen by the same flag and the same
                        ' formula, so the approach point stays on the line.
                        If UDNegative_EN Then
                            ' Example: jz.Y 10, Length 50, ITO_D 4 and TV_Spare 1 give Y 57
                            ' normally and -43 with UDNegative_EN. The flag subtracts Length
                            ' instead of adding it and keeps the sign of jz.Y.
                            Start.Y = jz.Y - Panle.Length - Panle.ITO_D + DefaultValue.TV_Spare
                        Else
                            Start.Y = jz.Y + Panle.Length - Panle.ITO_D + DefaultValue.TV_Spare
                        End If

                        Start.Z = 0
                        Start.Speed = MaxSpeed
                        ' Every TV Start row ends up with Start_Delay 100 and MaxSpeed.
                        Start.Start_Delay = 100
                        sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, Start.ToString)


                        ' Along the line, TV_Space pulls each end inward; across the line,
                        ' TV_Spare shifts the whole line.
                        LineS.START_X = jz.X + Panle.Width - Panle.ITO_R - DefaultValue.TV_Space
                        ' Example: jz.X 0, Width 100, ITO_R 5, ITO_L 5 and TV_Space 3 give START_X
                        ' 92 and END_X 8, so the line runs toward smaller X. With DT(15).U 0 and
                        ' Extend 2, the Start row sits at X 94.
                        LineS.END_X = jz.X + Panle.ITO_L + DefaultValue.TV_Space
                        If UDNegative_EN Then
                            LineS.START_Y = jz.Y - Panle.Length - Panle.ITO_D + DefaultValue.TV_Spare
                            LineS.END_Y = jz.Y - Panle.Length - Panle.ITO_D + DefaultValue.TV_Spare
                        Else
                            LineS.START_Y = jz.Y + Panle.Length - Panle.ITO_D + DefaultValue.TV_Spare
                            LineS.END_Y = jz.Y + Panle.Length - Panle.ITO_D + DefaultValue.TV_Spare
                        End If
                        ' START_Y and END_Y are equal on this side, so the line is horizontal at
                        ' one Z of 0.
                        LineS.START_Z = 0
                        LineS.END_Z = 0
                        LineS.Speed = 50
                        LineS.ActuateNum = 0
                        LineS.Value = 1
                        ' Only 0 and 1 are matched here. Any other value leaves Extend_F as it was
                        ' before, while the Start offset becomes Extend*(1-U).
                        Select Case PLC.DT(15).U
                            Case 0
                                LineS.Extend_F = DefaultValue.Extend
                            Case 1
                                LineS.Extend_F = 0
                        End Select
                        ' On every TV side Extend_R comes from DefaultValue.UV_Extend rather than
                        ' from DefaultValue.Extend as in the IC and FPC cases.
                        LineS.Extend_R = DefaultValue.UV_Extend
                        LineS.Shift = DefaultValue.Shift
                        sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, LineS.ToString)

                        ' Each TV side is closed by its own End row with Slow_L 1.
                        End_.WaitPos = Dis.WaitPos_Z
                        End_.Slow = 10
                        End_.Slow_L = 1
                        End_.Up_Delay = 0
                        sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, End_.ToString)
                    End If
                    ' The DT(10) side shares its X range and lead-in with the DT(11) side, but its
                    ' Y is ITO_U - TV_Spare from jz.Y, so TV_Spare shifts it the opposite way. Its
                    ' marks come from DT(20) through DT(26).
                    If PLC.DT(10).S > 0 Then

                        ' Marks for this side are captured only when DT(16).U is 1.
                        If PLC.DT(16).U = 1 Then
                            Vision1.T_Num = 0
                            Vision1.X = PLC.DT(20).L / 100
                            Vision1.Y = PLC.DT(22).L / 100
                            Vision1.Z = Dis.WaitPos_Z
                            Vision1.Speed = MaxSpeed
                            Vision1.Delay = 100
                            sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, Vision1.ToString)
                            Vision2.T_Num = 0
                            Vision2.X = PLC.DT(24).L / 100
                            Vision2.Y = PLC.DT(26).L / 100
                            Vision2.Z = Dis.WaitPos_Z
                            Vision2.Adjust_EN = 0
                            Vision2.Speed = MaxSpeed
                            Vision2.Delay = 100
                            sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, Vision2.ToString)
                        End If
                        Start.X = jz.X + Panle.Width - Panle.ITO_R - DefaultValue.TV_Space + DefaultValue.Extend * (1 - PLC.DT(15).U)
                        If UDNegative_EN Then
                            ' Example: jz.Y 10, ITO_U 4 and TV_Spare 1 give 13 normally and -7
                            ' with UDNegative_EN, which negates jz.Y itself on this side.
                            Start.Y = -jz.Y + Panle.ITO_U - DefaultValue.TV_Spare
                        Else
                            Start.Y = jz.Y + Panle.ITO_U - DefaultValue.TV_Spare
                        End If
                        Start.Z = 0
                        Start.Speed = MaxSpeed
                        Start.Start_Delay = 50
                        ' This second assignment replaces the 50 set just above, so the row
                        ' carries Start_Delay 100 like every other TV side.
                        Start.Start_Delay = 100
                        sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, Start.ToString)
                        LineS.START_X = jz.X + Panle.Width - Panle.ITO_R - DefaultValue.TV_Space
                        LineS.END_X = jz.X + Panle.ITO_L + DefaultValue.TV_Space
                        If UDNegative_EN Then
                            LineS.START_Y = -jz.Y + Panle.ITO_U - DefaultValue.TV_Spare
                            LineS.END_Y = -jz.Y + Panle.ITO_U - DefaultValue.TV_Spare
                        Else
                            LineS.START_Y = jz.Y + Panle.ITO_U - DefaultValue.TV_Spare
                            LineS.END_Y = jz.Y + Panle.ITO_U - DefaultValue.TV_Spare
                        End If
                        ' Both Y ends are equal here too, so this side is also a horizontal line
                        ' from the inset right end toward the inset left end.
                        LineS.START_Z = 0
                        LineS.END_Z = 0
                        LineS.Speed = 50
                        LineS.ActuateNum = 0
                        LineS.Value = 1
                        Select Case PLC.DT(15).U
                            Case 0
                                LineS.Extend_F = DefaultValue.Extend
                            Case 1
                                LineS.Extend_F = 0
                        End Select
                        LineS.Extend_R = DefaultValue.UV_Extend
                        LineS.Shift = DefaultValue.Shift
                        sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, LineS.ToString)
                        End_.WaitPos = Dis.WaitPos_Z
                        End_.Slow = 10
                        End_.Slow_L = 1
                        End_.Up_Delay = 0
                        sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, End_.ToString)
                    End If


                    '左TV 
                    If PLC.DT(12).S > 0 Then
                        ' Marks for the DT(12) side come from DT(36) through DT(42), again only
                        ' when DT(16).U is 1.
                        If PLC.DT(16).U = 1 Then
                            Vision1.T_Num = 0
                            Vision1.X = PLC.DT(36).L / 100
                            Vision1.Y = PLC.DT(38).L / 100
                            Vision1.Z = Dis.WaitPos_Z
                            Vision1.Speed = MaxSpeed
                            Vision1.Delay = 100
                            sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, Vision1.ToString)
                            Vision2.T_Num = 0
                            Vision2.X = PLC.DT(40).L / 100
                            Vision2.Y = PLC.DT(42).L / 100
                            Vision2.Z = Dis.WaitPos_Z
                            Vision2.Adjust_EN = 0
                            Vision2.Speed = MaxSpeed
                            Vision2.Delay = 100
                            sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, Vision2.ToString)
                        End If
                        ' On this vertical side, X is fixed at jz.X + ITO_L - TV_Spare and Y runs
                        ' between the two TV_Space-inset ends. The DT(15).U lead-in is applied in
                        ' Y instead of X.
                        Start.X = jz.X + Panle.ITO_L - DefaultValue.TV_Spare
                        If UDNegative_EN Then
                            ' Example: jz.Y 10, Length 50, ITO_D 4, TV_Space 3, Extend 2 and
                            ' DT(15).U 0 give Start.Y 55, which is 2 beyond the line start at 53.
                            Start.Y = jz.Y - Panle.Length - Panle.ITO_D - DefaultValue.TV_Space + DefaultValue.Extend * (1 - PLC.DT(15).U)
                        Else
                            Start.Y = jz.Y + Panle.Length - Panle.ITO_D - DefaultValue.TV_Space + DefaultValue.Extend * (1 - PLC.DT(15).U)
                        End If

                        Start.Z = 0
                        Start.Speed = MaxSpeed
                        Start.Start_Delay = 100
                        sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, Start.ToString)
                        LineS.START_X = jz.X + Panle.ITO_L - DefaultValue.TV_Spare
                        LineS.END_X = jz.X + Panle.ITO_L - DefaultValue.TV_Spare
                        ' Example with the values above and ITO_U 4, not negative: START_Y 53 and
                        ' END_Y 10 + 4 + 3 = 17. The line runs toward smaller Y, so the approach
                        ' at 55 lies behind it. With UDNegative_EN, START_Y uses jz.Y - Length
                        ' while END_Y uses -jz.Y.
                        If UDNegative_EN Then
                            LineS.START_Y = jz.Y - Panle.Length - Panle.ITO_D - DefaultValue.TV_Space
                            LineS.END_Y = -jz.Y + Panle.ITO_U + DefaultValue.TV_Space
                        Else
                            LineS.START_Y = jz.Y + Panle.Length - Panle.ITO_D - DefaultValue.TV_Space
                            LineS.END_Y = jz.Y + Panle.ITO_U + DefaultValue.TV_Space
                        End If
                        LineS.START_Z = 0
                        LineS.END_Z = 0
                        LineS.Speed = 50
                        LineS.ActuateNum = 0
                        LineS.Value = 1
                        ' The same DT(15).U selection as on the horizontal sides, applied here to
                        ' a line that runs along Y.
                        Select Case PLC.DT(15).U
                            Case 0
                                LineS.Extend_F = DefaultValue.Extend
                            Case 1
                                LineS.Extend_F = 0
                        End Select
                        LineS.Extend_R = DefaultValue.UV_Extend
                        LineS.Shift = DefaultValue.Shift
                        sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, LineS.ToString)
                        End_.WaitPos = Dis.WaitPos_Z
                        End_.Slow = 10
                        End_.Slow_L = 1
                        End_.Up_Delay = 0
                        sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, End_.ToString)
                    End If
                    '右TV左下角
                    If PLC.DT(13).S > 0 Then
                        ' Marks for the DT(13) side come from DT(44) through DT(50).
                        If PLC.DT(16).U = 1 Then
                            Vision1.T_Num = 0
                            Vision1.X = PLC.DT(44).L / 100
                            Vision1.Y = PLC.DT(46).L / 100
                            Vision1.Z = Dis.WaitPos_Z
                            Vision1.Speed = MaxSpeed
                            Vision1.Delay = 100
                            sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, Vision1.ToString)
                            Vision2.T_Num = 0
                            Vision2.X = PLC.DT(48).L / 100
                            Vision2.Y = PLC.DT(50).L / 100
                            Vision2.Z = Dis.WaitPos_Z
                            Vision2.Adjust_EN = 0
                            Vision2.Speed = MaxSpeed
                            Vision2.Delay = 100
                            sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, Vision2.ToString)
                        End If
                        ' Built like the left side, but with X fixed at jz.X + Width - ITO_R +
                        ' TV_Spare.
                        Start.X = jz.X + Panle.Width - Panle.ITO_R + DefaultValue.TV_Spare
                        If UDNegative_EN Then
                            Start.Y = jz.Y - Panle.Length - Panle.ITO_D - DefaultValue.TV_Space + DefaultValue.Extend * (1 - PLC.DT(15).U)
                        Else
                            Start.Y = jz.Y + Panle.Length - Panle.ITO_D - DefaultValue.TV_Space + DefaultValue.Extend * (1 - PLC.DT(15).U)
                        End If

                        Start.Z = 0
                        Start.Speed = MaxSpeed
                        Start.Start_Delay = 100
                        sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, Start.ToString)
                        ' START_X and END_X are both jz.X + Width - ITO_R + TV_Spare, so this is a
                        ' vertical line whose Y ends match the DT(12) side. Example: jz.X 0, Width
                        ' 100, ITO_R 5 and TV_Spare 1 give X 96, while the DT(12) side with ITO_L
                        ' 5 sits at X 4.
                        LineS.START_X = jz.X + Panle.Width - Panle.ITO_R + DefaultValue.TV_Spare
                        LineS.END_X = jz.X + Panle.Width - Panle.ITO_R + DefaultValue.TV_Spare
                        If UDNegative_EN Then
                            LineS.START_Y = jz.Y - Panle.Length - Panle.ITO_D - DefaultValue.TV_Space
                            LineS.END_Y = -jz.Y + Panle.ITO_U + DefaultValue.TV_Space
                        Else
                            LineS.START_Y = jz.Y + Panle.Length - Panle.ITO_D - DefaultValue.TV_Space
                            LineS.END_Y = jz.Y + Panle.ITO_U + DefaultValue.TV_Space
                        End If
                        LineS.START_Z = 0
                        LineS.END_Z = 0
                        LineS.Speed = 50
                        LineS.ActuateNum = 0
                        LineS.Value = 1
                        Select Case PLC.DT(15).U
                            Case 0
                                LineS.Extend_F = DefaultValue.Extend
                            Case 1
                                LineS.Extend_F = 0
                        End Select
                        LineS.Extend_R = DefaultValue.UV_Extend
                        LineS.Shift = DefaultValue.Shift
                        sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, LineS.ToString)
                        ' This side is last in the fixed order. When DT(13).S is 0 or less, the
                        ' table ends with whichever earlier side was written last, or with just
                        ' Init if no side value is above 0.
                        End_.WaitPos = Dis.WaitPos_Z
                        End_.Slow = 10
                        End_.Slow_L = 1
                        End_.Up_Delay = 0
                        sourceDataTable.Rows.Add(sourceDataTable.Rows.Count, End_.ToString)
                    End If
            End Select
        Catch ex As Exception
            ' Any exception shows its full text and ends the build. Rows already appended stay in
            ' sourceDataTable.
            MsgBox(ex.ToString)
        End Try

    End Sub
End Class
