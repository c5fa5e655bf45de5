Imports System.IO

''' <summary>
''' The soft PLC's start: its areas, paths and settings, and the scan.
''' </summary>
Partial Public Class PLC

    ''' <summary>This process owns the shared memory and loads it from Soft\Supervise.pb.</summary>
    Public Shared Master As Boolean = True
    Public Shared SaveBase As SaveBase
    Public Shared WithEvents DoWork As PLC_Timer
    ''' <summary>Scan period in ms.</summary>
    Public Shared Interval As Integer = 20
    Public Shared ReadOnly MainSl As New Object
    Private Shared RuningT As Boolean

    Public Shared AppDataPath As String = Application.StartupPath & "\Data\"
    Public Shared ConfigPath As String = Application.StartupPath & "\Config\PLCAP.ini"
    Public Shared BackDir As String = Application.StartupPath & "\Back\"
    ''' <summary>Days that logs are kept; 0 or less keeps everything.</summary>
    Public Shared LogSaveDay As Integer = 30
    ''' <summary>Start of the shift; the fraction is minutes.</summary>
    Public Shared Log_StartHour As Double = 8
    ''' <summary>An edit asks for its reason.</summary>
    Public Shared CauseEN As Boolean

    Public Shared User As _User = _User.来宾
    Private Shared UserMode As UserChageMode

    Public Shared LW_B As BitClass
    Public Shared T_SV1_Bit As BitClass

    ''' <summary>Timers and counters from these numbers up belong to the program's own logic.</summary>
    Public Const InternalTimStart As UShort = 3000
    Public Const InternalCtStart As UShort = 3000
    Public Shared InternalTimAddr As UShort = InternalTimStart
    Public Shared Tim_Internal As Boolean
    Public Shared CT_Internal As Boolean

    Shared Sub New()
        WX = Area(SaveBase.WX_Count, Data_Type.WX)
        WY = Area(SaveBase.WY_Count, Data_Type.WY)
        WR = Area(SaveBase.WR_Count, Data_Type.WR)
        WHR = Area(SaveBase.WHR_Count, Data_Type.WHR)
        WS = Area(SaveBase.WS_Count, Data_Type.WS)
        WL = Area(SaveBase.WL_Count, Data_Type.WL)
        DT = Area(SaveBase.DT_Count, Data_Type.DT)
        LW = Area(SaveBase.LW_Count, Data_Type.LW)
        ReDim T(SaveBase.T_Count - 1)
        For i = 0 To T.Length - 1
            T(i).Num = i
        Next
        ReDim C(SaveBase.C_Count - 1)
        For i = 0 To C.Length - 1
            C(i).Num = i
        Next
        DFTemp = New Boolean(UShort.MaxValue) {}
        R = Bits(WR)
        HR = Bits(WHR)
        S = Bits(WS)
        L = Bits(WL)
        DT_B = Bits(DT)
        LW_B = Bits(LW)
        T_SV_Bit = New BitClass(Function(n, b) T(n).SV_B(b), Sub(n, b, v) T(n).SV_B(b) = v)
        T_SV1_Bit = New BitClass(Function(n, b) T(n).SV1_B(b), Sub(n, b, v) T(n).SV1_B(b) = v)
        T_EV_Bit = New BitClass(Function(n, b) T(n).EV_B(b), Sub(n, b, v) T(n).EV_B(b) = v)
        C_SV_Bit = New BitClass(Function(n, b) C(n).SV_B(b), Sub(n, b, v) C(n).SV_B(b) = v)
        C_EV_Bit = New BitClass(Function(n, b) C(n).EV_B(b), Sub(n, b, v) C(n).EV_B(b) = v)
    End Sub

    Private Shared Function Area(Count As Integer, Type As Data_Type) As BaseStructure.Bit16_()
        Dim a(Count - 1) As BaseStructure.Bit16_
        For i = 0 To Count - 1
            a(i).Num = i
            a(i).Type = Type
        Next
        Return a
    End Function

    Private Shared Function Bits(Words As BaseStructure.Bit16_()) As BitClass
        Return New BitClass(Function(n, b) Words(n).B(b), Sub(n, b, v) Words(n).B(b) = v)
    End Function

    ''' <summary>The scan is running: every PLC_Timer re-arms only while this is True.</summary>
    Public Shared ReadOnly Property Runing As Boolean
        Get
            Return RuningT
        End Get
    End Property

    ''' <summary>
    ''' Opens the PLC memory and the program's folders. The first step of the start.
    ''' </summary>
    Public Shared Sub Init()
        Directory.CreateDirectory(Application.StartupPath & "\Soft")
        For Each d In {AppDataPath, BackDir, Path.GetDirectoryName(ConfigPath)}
            Directory.CreateDirectory(d)
        Next
        SaveBase = New SaveBase()
        DoWork = New PLC_Timer("PLC", Interval)
        LoginName = ""
        Language.CurrentLanguage = Language.SysLanguage
    End Sub

    ''' <summary>
    ''' Sets the scan going: called by the start behind the licence check.
    ''' </summary>
    Public Shared Sub Run()
        RuningT = True
        PLCRun = True
        DoWork.Start()
    End Sub

    ''' <summary>Stops the scan.</summary>
    Public Shared Sub Run_Stop()
        PLCRun = False
        RuningT = False
        If DoWork IsNot Nothing Then DoWork.Stop()
    End Sub

    ''' <summary>One scan.</summary>
    Friend Shared Sub Scan(Name As String, Interval As Integer) Handles DoWork.Tick
        SyncLock MainSl
            DFNum = 0
            InternalTimAddr = InternalTimStart
            For i = 0 To T.Length - 1
                T(i).Ex(Interval)
            Next
            MotionScan()
            DevicesScan()
        End SyncLock
    End Sub

    ''' <summary>Stops the scan and saves and closes the PLC memory.</summary>
    Public Shared Sub Close()
        Run_Stop()
        If SaveBase IsNot Nothing Then
            SaveBase.Save()
            SaveBase.CloseAll()
        End If
    End Sub

    Public Shared Sub SetUser(Level As _User, Mode As UserChageMode, Name As String)
        User = Level
        UserMode = Mode
        LoginName = Name
    End Sub

End Class

Public Class ShareMemConst
    Public Const MUEX As String = "_Mutex"
End Class
