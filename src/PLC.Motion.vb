''' <summary>
''' The PLC's side of the motion controller: the X/Y bit areas over WX/WY, the point-move step rows
''' (Dot_S, SNum), and the start, scan and close of XTControler.
''' </summary>
Partial Public Class PLC
    ''' <summary>Rows of step flags; each Dot_PRun/Dot_Run call of a scan takes the next row.</summary>
    Private Shared ReadOnly DotStep(4095, 2) As Boolean
    ''' <summary>Row of the next Dot_PRun/Dot_Run call; set to 0 at the start of each scan.</summary>
    Public Shared SNum As UShort
    ''' <summary>The alarm reset button: clears the axes' homing errors.</summary>
    Public Shared 报警复位按钮 As Boolean
    ''' <summary>A message of the controller's start (node and axis loading).</summary>
    Public Shared Event MsconfigUpdata(Msg As String)

    Public Shared Property Dot_S(Num As Integer, Stage As Integer) As Boolean
        Get
            Return DotStep(Num, Stage)
        End Get
        Set(value As Boolean)
            DotStep(Num, Stage) = value
        End Set
    End Property

    ''' <summary>The units of the machine, as UnitObject.Read loads them.</summary>
    Public Shared UnitObj(SaveBase.UnitObj_Count - 1) As UnitObject

    ''' <summary>The PLC's string table, a hidden-string lookup: it decodes nothing.</summary>
    Private Shared Function GetGlobalStrings(Id As Integer) As String
        Return ""
    End Function

    Public Shared Sub OnMsconfigUpdata(Msg As String)
        RaiseEvent MsconfigUpdata(Msg)
    End Sub

    ''' <summary>
    ''' Maps X onto the WX words and Y onto the WY words, then starts the motion controller with
    ''' the settings and nodes of [TOOLS] in ConfigPath. Called by the start after the licence check.
    ''' </summary>
    Public Shared Function InitMotion() As Boolean
        If X Is Nothing Then X = Bits(WX)
        If Y Is Nothing Then Y = Bits(WY)
        XTControler.IoBatchEx = GetINI("TOOLS", "IO_BATCH", "1", ConfigPath) = "1"
        XTControler.Simulation = GetINI("TOOLS", "SIMULATION", "0", ConfigPath) = "1"
        XTControler.MaxInterpolationGroup = CInt(Val(GetINI("TOOLS", "INTERPOLATION_GROUP", "8", ConfigPath)))
        If Not XTControler.Init() Then Return False
        ' The emergency stop is a normally closed input: the card stops all at its 0 level.
        XTControler.Card.EMG.Type = XTControler.Unit_Type.NC
        Return True
    End Function

    ''' <summary>
    ''' The motion part of one scan: inputs and axis states in, homing and jog of each axis, outputs
    ''' out. Called by PLC.Scan after the timers.
    ''' </summary>
    Friend Shared Sub MotionScan()
        SNum = 0
        If XTControler.Card Is Nothing Then Exit Sub
        XTControler.Input_Read()
        For i = 0 To XTControler.Card.AxisCount - 1
            XTControler.Homeing(XTControler.Card.Axis(i))
            XTControler.JOG(XTControler.Card.Axis(i))
        Next
        Axis_ALM_Clr()
        XTControler.Output_Write()
    End Sub

    ''' <summary>
    ''' Stops the axes, switches the outputs off and closes the controller; the scan then leaves
    ''' the motion alone. Called after Run_Stop, before Close.
    ''' </summary>
    Public Shared Sub CloseMotion()
        If XTControler.Card Is Nothing Then Exit Sub
        XTControler.Colse()
        XTControler.Card = Nothing
    End Sub
End Class
