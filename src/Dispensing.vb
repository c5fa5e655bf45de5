' Holds the settings and run state of one dispensing table addressed by controller index iDMC, and
' stops, pauses and resumes that table's interpolated motion together with its valve outputs. Most
' settings sit behind properties that forward to Lock* holder fields, so callers only ever touch
' the properties. Busy is read from the worker thread th rather than from a stored flag. Pause_Run
' writes each valve's on/off state into ValveOutState, Resume_Run replays and then clears it, and
' Stop_Run discards it, so a pause must come before a resume for the replay to mean anything. Mode
' decides which axis IDs Stop_Run hands to the controller.
Imports System.Threading
Imports XT_MotionControlerExtend_Client_Lib
Imports KT_Viewer.cls
Imports DSComm
Imports DSCommData
Imports DSCommDataType

Imports Kintai.DMES.EnterClient
Imports System.ComponentModel
Imports System.Net.Sockets
Imports System.Runtime.InteropServices
Imports NationalInstruments.Vision.Acquisition.Imaqdx.NI.Vision.Acquisition
Imports XT_PC
Imports System.Math
Imports NationalInstruments.Vision.Acquisition.Imaqdx
Imports NationalInstruments.Vision.Common
Imports TestModel_Vision_Lib.cls
Imports Kintai.Repository
Imports FreeSql.Extensions.LinqExpressionVisitor
Imports NationalInstruments.Vision
Imports System.Threading.Timer
Imports System.Linq

Partial Public Class Dispensing
    ''' <summary>
    ''' Command captions read from resources, index-aligned with CmdStrE so the same index picks the
    ''' matching entry in either list; both hold 28 slots, of which the last ten are empty strings.
    ''' </summary>
    Public Shared CmdStr() As String = {My.Resources.运行轴回原,
                                        My.Resources.所有轴回原,
                                        My.Resources.X回原,
                                        My.Resources.Y回原,
                                        My.Resources.Z回原,
                                        My.Resources.C回原,
                                        My.Resources.A回原,
                                        My.Resources.R回原,
                                        My.Resources.UVW回原,
                                        My.Resources.X1回原,
                                        My.Resources.X1回原,
                                        My.Resources.Y1回原,
                                        My.Resources.Z1回原,
                                        My.Resources.C1回原,
                                        My.Resources.Z2回原,
                                        My.Resources.C2回原,
                                        My.Resources.Z3回原,
                                        My.Resources.C3回原,
                                        "",
                                        "",
                                        "",
                                        "",
                                        "",
                                        "",
                                        "",
                                        "",
                                        "",
                                        ""
                                        }
    ''' <summary>
    ''' Counterpart of CmdStr at the same indices, built from the *_Home resources; keep both arrays
    ''' the same length and order when adding an entry.
    ''' </summary>
    Public Shared CmdStrE() As String = {My.Resources.Run_Home,
                                        My.Resources.All_Home,
                                        My.Resources.X_Home,
                                        My.Resources.Y_Home,
                                        My.Resources.Z_Home,
                                        My.Resources.C_Home,
                                        My.Resources.A_Home,
                                        My.Resources.R_Home,
                                        My.Resources.UVW_Home,
                                        My.Resources.X1_Home,
                                        My.Resources.X1_Home,
                                        My.Resources.Y1_Home,
                                        My.Resources.Z1_Home,
                                        My.Resources.C1_Home,
                                        My.Resources.Z2_Home,
                                        My.Resources.C2_Home,
                                        My.Resources.Z3_Home,
                                        My.Resources.C3_Home,
                                        "",
                                        "",
                                        "",
                                        "",
                                        "",
                                        "",
                                        "",
                                        "",
                                        "",
                                        ""
                                        }
    ''' <summary>
    ''' Selects the axis set Stop_Run stops; XY uses two axes, XYZ, XYZC and XYZR use three, and any
    ''' other value leaves the stop axis list empty.
    ''' </summary>
    Public Mode As TableMode = TableMode.XYZ
    Public Name As String = ""
    Public ImportEn As Boolean
    Public Obj_UpdateEN As Boolean = True
    Private VisionSimulation_Temp As New LockBoolean
    ''' <summary>
    ''' Like every property in this class built on a *_Temp holder, the getter and setter only
    ''' forward to that holder's Value, so the property adds no logic of its own.
    ''' </summary>
    Public Property VisionSimulation As Boolean
        Set(value As Boolean)
            VisionSimulation_Temp.Value = value
        End Set
        Get
            Return VisionSimulation_Temp.Value
        End Get
    End Property
    Private AOI_Simulation_Temp As New LockBoolean
    Public Property AOI_Simulation As Boolean
        Set(value As Boolean)
            AOI_Simulation_Temp.Value = value
        End Set
        Get
            Return AOI_Simulation_Temp.Value
        End Get
    End Property
    Public iDMC As Integer
    Public FollowDis As New List(Of Integer)
    Public Remarks As String = ""
    Public AOI As New List(Of Work_Class)
    Public Action As New List(Of Work_Class)
    Public AxisX As New List(Of XT_Axis)
    Public AxisY As New List(Of XT_Axis)
    Public AxisZ As New List(Of XT_Axis)
    Public AxisC As New List(Of XT_Axis)
    Public AxisA As New List(Of XT_Axis)
    Public AxisR As New List(Of XT_Axis)
    Public AxisExt As New List(Of XT_Axis)
    Public Valve As New List(Of Object)
    Public YOut As New List(Of XT_Y_Unit)
    Public XIn As New List(Of XT_X_Unit)
    Public Valve_Time_Offset As Double = 0
    Public Axis_Time_Offset As Double = 0
    Private X_Offset_Temp As New LockDouble

    Public Property X_Offset As Double
        Set(value As Double)
            X_Offset_Temp.Value = value
        End Set
        Get
            Return X_Offset_Temp.Value
        End Get
    End Property
    Private Y_Offset_Temp As New LockDouble
    Public Property Y_Offset As Double
        Set(value As Double)
            Y_Offset_Temp.Value = value
        End Set
        Get
            Return Y_Offset_Temp.Value
        End Get
    End Property

    Private R_Offset_Temp As New LockDouble
    Public Property R_Offset As Double
        Set(value As Double)
            R_Offset_Temp.Value = value
        End Set
        Get
            Return R_Offset_Temp.Value
        End Get
    End Property

    Public ProgramNum As Integer

    Private UseNum_Temp As New LockShort
    ''' <summary>
    ''' Raises UpDate only when the new value differs from the stored one, so writing the same
    ''' number again leaves UpDate untouched.
    ''' </summary>
    Public Property UseNum As UShort
        Set(value As UShort)
            If UseNum_Temp.Value <> value Then
                UseNum_Temp.Value = value
                UpDate = True
            End If
        End Set
        Get
            Return UseNum_Temp.Value
        End Get
    End Property
    Private EditNum_Temp As New LockShort
    Public Property EditNum As UShort
        Set(value As UShort)
            EditNum_Temp.Value = value
        End Set
        Get
            Return EditNum_Temp.Value
        End Get
    End Property
    ''' <summary>
    ''' Default travel limits of ±2000 in X and Y and ±200 in Z, used until other code overwrites
    ''' them.
    ''' </summary>
    Public X_Max As Double = 2000.0
    Public X_Min As Double = -2000.0
    Public Y_Max As Double = 2000.0
    Public Y_Min As Double = -2000.0
    Public Z_Max As Double = 200
    Public Z_Min As Double = -200.0
    Public Man_AxisX_Negate As Boolean = False
    Public Man_AxisY_Negate As Boolean = False
    Private R_X_Offset As Double
    Private R_Y_Offset As Double
    Private R_R_Offset As Double
    ''' <summary>
    ''' X and Y ratios default to 1.0 and the R ratio (below) defaults to 360.
    ''' </summary>
    Private R_X_Raito_Temp As New LockDouble(1.0)
    Public Property R_X_Raito As Double
        Set(value As Double)
            R_X_Raito_Temp.Value = value
        End Set
        Get
            Return R_X_Raito_Temp.Value
        End Get
    End Property
    Private R_Y_Raito_Temp As New LockDouble(1.0)
    Public Property R_Y_Raito As Double
        Set(value As Double)
            R_Y_Raito_Temp.Value = value
        End Set
        Get
            Return R_Y_Raito_Temp.Value
        End Get
    End Property
    Private R_R_Raito_Temp As New LockDouble(360)
    Public Property R_R_Raito As Double
        Set(value As Double)
            R_R_Raito_Temp.Value = value
        End Set
        Get
            Return R_R_Raito_Temp.Value
        End Get
    End Property
    Public Continue_Obj As New List(Of Object)
    Private ContinueNum As Integer
    Private ContinueData As Integer
    Public OriginPos As XYZCPosition
    Friend OriginPos1 As XYZCPosition
    Private WaitPos_Temp As New LockDouble
    Public Property WaitPos_Z As Double
        Set(value As Double)
            WaitPos_Temp.Value = value
        End Set
        Get
            Return WaitPos_Temp.Value
        End Get
    End Property
    Private DisPos_Temp As New LockDouble
    Public Property DisPos_Z As Double
        Set(value As Double)
            DisPos_Temp.Value = value
        End Set
        Get
            Return DisPos_Temp.Value
        End Get
    End Property
    Public Valve_offset As XYPosition
    Public Altimetry_offset As XYPosition
    Private Altimetry_Temp As New LockDouble
    Public Property Altimetry As Double
        Set(value As Double)
            Altimetry_Temp.Value = value
        End Set
        Get
            Return Altimetry_Temp.Value
        End Get
    End Property
    Private ALM_Code_Temp As New LockShort
    Public Property ALM_Code As DJ_ALM
        Set(value As DJ_ALM)
            ALM_Code_Temp.Value = value
        End Set
        Get
            Return ALM_Code_Temp.Value
        End Get
    End Property
    Private ArcReverse_Temp As New LockBoolean
    Public Property ArcReverse As Boolean
        Set(value As Boolean)
            ArcReverse_Temp.Value = value
        End Set
        Get
            Return ArcReverse_Temp.Value
        End Get
    End Property

    Public DJOriginPosOffset As DJ_OriginPosOffset
    Public DJArray As New List(Of DJ_Array)
    Public Dot As XYZPosition
    Public Barrier As Barrier
    Friend EndVel As Double
    Friend Temp_Obj As Object
    Friend ReadLock As Object = New Object
    Private Tag As DJ_Tag
    Private pnPoint_ID As Integer
    Private Vel As Double
    ''' <summary>
    ''' Fifteen flags, indices 0 to 14.
    ''' </summary>
    Private ReadOnly S(14) As Boolean

    Private H As Integer

    Private Start As Boolean

    Private R_Axis_EN As Boolean

    Private EndDot As XYZPosition

    Private DJINIT As DJ_Init

    Private DJRotate As DJ_Rotate

    Private ReadOnly DJArrayEnd As New List(Of DJ_ArrayEnd)
    Private CurveDot As New List(Of XYZPosition)
    Private ReadOnly CurveDotVel As New List(Of Double)
    Private ZRevision As Double
    Private ArrayClass As UShort
    Private ArrayTempX() As Double, ArrayTempY() As Double
    Private FlagNum As Integer, CCD_Num As Integer
    Private Adjust_Complete As Boolean
    ''' <summary>
    ''' Created bound to ContinueMove but not started here; Busy reports whether this thread is
    ''' alive, so it stays False until the thread is started elsewhere.
    ''' </summary>
    Private th As New Thread(AddressOf ContinueMove)
    Private Value As Double

    ''' <summary>
    ''' Starts as an empty array rather than Nothing, so reading its Length before it is resized
    ''' gives zero.
    ''' </summary>
    Private ValveOpen() As Boolean = {}
    Private ValveNum As Integer
    Private ReadOnly ValveOut As New List(Of XT_Y_Unit)
    ''' <summary>
    ''' One 0/1 entry per element of ValveOut, filled by Pause_Run and consumed by Resume_Run; it
    ''' has to be sized to at least ValveOut.Count before either is called with valves present.
    ''' </summary>
    Private ValveOutState() As Integer

    Public DJ_dbDataSet As New DJ_dbDataSet

    Public CCD_Pos As CCDPosition

    Public Camera As NiCamera

    Public RotateCenPos As XYPosition
    Private EN_Temp As New LockBoolean()
    Private ValveEN_Temp As New LockBoolean()
    Private Waiting_Temp As New LockBoolean()
    Private OnlyVision_Temp As New LockBoolean()
    Private VisionMan_Temp As New LockBoolean(True)

    ''' <summary>
    ''' Stores the controller index that picks the interpolation groups and the target for the
    ''' controller calls below, and subscribes LoadComplete to the PLC.Product1 load event, so each
    ''' new instance adds one more handler.
    ''' </summary>
    Public Sub New(iDMC As Integer)
        Me.iDMC = iDMC
        AddHandler PLC.Product1.LoadComplete, AddressOf LoadComplete
    End Sub

    ''' <summary>
    ''' Sums ArrayTempX; the array must be assigned first, because reading Length on Nothing throws,
    ''' while an empty array returns 0.
    ''' </summary>
    Private Function ArrayX() As Double
        Dim Sum As Double = 0
        If ArrayTempX.Length > 0 Then
            For i = 0 To ArrayTempX.Length - 1
                Sum += ArrayTempX(i)
            Next
        End If
        Return Sum
    End Function
    ''' <summary>
    ''' Same summation as ArrayX, applied to ArrayTempY, with the same need for the array to be
    ''' assigned first.
    ''' </summary>
    Private Function ArrayY() As Double
        Dim Sum As Double = 0
        If ArrayTempY.Length > 0 Then
            For i = 0 To ArrayTempY.Length - 1
                Sum += ArrayTempY(i)
            Next
        End If
        Return Sum
    End Function

    Public Property EN() As Boolean
        Set(value As Boolean)
            EN_Temp.Value = value
        End Set
        Get
            Return EN_Temp.Value
        End Get
    End Property
    Public Property ValveEN() As Boolean
        Set(value As Boolean)
            ValveEN_Temp.Value = value
        End Set
        Get
            Return ValveEN_Temp.Value
        End Get
    End Property
    Public Property Waiting As Boolean
        Set(value As Boolean)
            Waiting_Temp.Value = value
        End Set
        Get
            Return Waiting_Temp.Value
        End Get
    End Property
    Public Property OnlyVision As Boolean
        Set(value As Boolean)
            OnlyVision_Temp.Value = value
        End Set
        Get
            Return OnlyVision_Temp.Value
        End Get
    End Property

    Public Property VisionMan As Boolean
        Set(value As Boolean)
            VisionMan_Temp.Value = value
        End Set
        Get
            Return VisionMan_Temp.Value
        End Get
    End Property

    ''' <summary>
    ''' Per-valve position passed to Pause_Interpolation for every valve, defaulting to 0.25.
    ''' </summary>
    Private PausePos_Temp As New LockDouble(0.25)
    Public Property PausePos As Double
        Set(value As Double)
            PausePos_Temp.Value = value
        End Set
        Get
            Return PausePos_Temp.Value
        End Get
    End Property

    ''' <summary>
    ''' Per-valve position passed to Resume_Interpolation for every valve, defaulting to 0.25.
    ''' </summary>
    Private ResumePos_Temp As New LockDouble(0.25)
    Public Property ResumePos As Double
        Set(value As Double)
            ResumePos_Temp.Value = value
        End Set
        Get
            Return ResumePos_Temp.Value
        End Get
    End Property

    Private UpDate_Temp As New LockBoolean
    Public Property UpDate As Boolean
        Set(value As Boolean)
            UpDate_Temp.Value = value
        End Set
        Get
            Return UpDate_Temp.Value
        End Get
    End Property

    Private MyBusy As Boolean
    ''' <summary>
    ''' The setter only clears MyBusy, and only when False is written while th is running; writing
    ''' True changes nothing.
    ''' </summary>
    Public Property Busy() As Boolean
        Set(ByVal value As Boolean)
            If th IsNot Nothing Then
                If value = False And th.IsAlive = True Then
                    MyBusy = False
                End If
            End If
        End Set
        Get
            ' Busy is True exactly while the worker thread is running, whatever MyBusy holds.
            If th Is Nothing Then Return False Else Return th.IsAlive
        End Get
    End Property
    ''' <summary>
    ''' Stops the table completely: clears pending execution, stops the three interpolation groups,
    ''' the mode's axes and all valve outputs in a single controller call, and then drops any state
    ''' saved by a pause.
    ''' </summary>
    Private Sub Stop_Run()
        MyBusy = False
        Call XT_Controler.Clear_Exec(iDMC)
        ' Interpolation groups for this table sit at fixed strides of MaxInterpolationGroup; with
        ' iDMC = 1 and a stride of 8 the groups are 1, 9 and 17.
        Dim Group() As Integer = {iDMC, iDMC + XTControler.Card.MaxInterpolationGroup, iDMC + XTControler.Card.MaxInterpolationGroup * 2}
        Dim Axis2D() As Integer = {}
        ' With no valves, ValveOut.Count - 1 is -1 and these become empty arrays, so the loops
        ' below do nothing; State is left at zero for every valve.
        Dim ID(ValveOut.Count - 1) As Integer, State(ValveOut.Count - 1) As Integer
        For i = 0 To ID.Length - 1
            ID(i) = ValveOut(i).ID
        Next
        ' Only index 0 of each axis list is used, so the lists for the mode's axes must hold at
        ' least one axis.
        Select Case Mode
            Case TableMode.XY
                ReDim Axis2D(1)
                Axis2D(0) = AxisX(0).ID
                Axis2D(1) = AxisY(0).ID
            Case TableMode.XYZ
                ReDim Axis2D(2)
                Axis2D(0) = AxisX(0).ID
                Axis2D(1) = AxisY(0).ID
                Axis2D(2) = AxisZ(0).ID
            ' In the C and R modes the rotary axis is not put into Axis2D; its Busy flag is just
            ' set to False.
            Case TableMode.XYZC
                ReDim Axis2D(2)
                Axis2D(0) = AxisX(0).ID
                Axis2D(1) = AxisY(0).ID
                Axis2D(2) = AxisZ(0).ID
                AxisC(0).Busy = False
            Case TableMode.XYZR
                ReDim Axis2D(2)
                Axis2D(0) = AxisX(0).ID
                Axis2D(1) = AxisY(0).ID
                Axis2D(2) = AxisZ(0).ID
                AxisR(0).Busy = False
        End Select
        ' One call stops the groups, the axes and the valve IDs together, with the counts taken
        ' from each array's length.
        Call XT_Controler.General_Stop(Group.Length, Group, Axis2D.Length, Axis2D, ID.Length, ID, State)
        ' Valve outputs are also switched off on the software side once the controller stop has
        ' been issued.
        For A = 0 To ID.Length - 1
            ValveOut(A).Out = False
        Next
        ' Guarded by the valve count, so with no valves ValveOutState may still be Nothing without
        ' Array.Clear being reached.
        If ValveOut.Count > 0 Then Array.Clear(ValveOutState, 0, ValveOutState.Length)
    End Sub
    ''' <summary>
    ''' Does nothing unless the worker thread is running; otherwise it saves each valve's state,
    ''' pauses interpolation and switches the valves off.
    ''' </summary>
    Public Sub Pause_Run()
        If Busy = True Then
            Dim ID(ValveOut.Count - 1) As Integer
            Dim State(ValveOut.Count - 1) As Integer
            Dim Pos(ValveOut.Count - 1) As Double
            For i = 0 To ID.Length - 1
                ID(i) = ValveOut(i).ID
                Pos(i) = PausePos
                ' CInt(True) is -1 in Visual Basic, so Abs turns an open valve into 1 and a closed
                ' one into 0; Resume_Run tests for exactly 1.
                ValveOutState(i) = Abs(CInt(ValveOut(i).Out))
            Next
            ' The second group argument is iDMC plus three strides (iDMC = 1, stride 8 gives 25);
            ' a final 0 is passed after the positions.
            Call XT_Controler.Pause_Interpolation(iDMC, iDMC + XTControler.Card.MaxInterpolationGroup * 3, ID.Length, ID, State, Pos, 0)
            ' Valves are closed after the saved states have been taken and the pause issued, so
            ' the states still reflect what was open beforehand.
            For A = 0 To ID.Length - 1
                ValveOut(A).Out = False
            Next
        End If
    End Sub
    ''' <summary>
    ''' Reverses Pause_Run while the thread is running: resumes interpolation with the saved valve
    ''' states and reopens only the valves saved as 1.
    ''' </summary>
    Public Sub Resume_Run()
        If Busy = True Then
            Dim ID(ValveOut.Count - 1) As Integer
            Dim Pos(ValveOut.Count - 1) As Double
            For i = 0 To ID.Length - 1
                ID(i) = ValveOut(i).ID
                Pos(i) = ResumePos
            Next
            ' ValveOutState goes to the controller unchanged, so it has to still hold the values
            ' written by Pause_Run.
            Call XT_Controler.Resume_Interpolation(iDMC, 0, ID.Length, ID, ValveOutState, Pos)
            For i = 0 To ID.Length - 1
                If ValveOutState(i) = 1 Then
                    ValveOut(i).Out = True
                End If
            Next
            ' Clearing the saved states means a second Resume_Run with no pause in between reopens
            ' no valves.
            If ValveOut.Count > 0 Then Array.Clear(ValveOutState, 0, ValveOutState.Length)
        End If
    End Sub


End Class
