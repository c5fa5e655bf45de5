' Models the input and output points of a motion controller card's I/O nodes, with cached states
' kept in PLC.X and PLC.Y. When an XT_IO_Node is built, it sizes its X (input) and Y (output) unit
' arrays from the node type. Each unit gets the address IO_CH plus No_To_Addr of its index, and
' its ID is registered in the controller's input or output map on thread MaxThreadCount - 2. The
' node then waits for that thread and pushes every output to the card. Input units refresh PLC.X
' from the card on request, and output units send a PLC.Y level only when it differs from the last
' one sent.
Imports BaseStructure
Imports XT_MotionControler_Client_Lib
Public Class XT_IO_Node
    Private MyNodeNum As Integer
    Private MyNodeMode As XTControler.Node_Type
    Public X() As XT_X_Unit
    Public Y() As XT_Y_Unit
    Public ReadOnly Property NodeNum() As Integer
        Get
            Return MyNodeNum
        End Get
    End Property
    Public ReadOnly Property Node_Mode() As XTControler.Node_Type
        Get
            Return MyNodeMode
        End Get
    End Property
    Public Sub New(ByVal NodeNum As Integer, ByVal NodeMode As XTControler.Node_Type)
        MyNodeMode = NodeMode
        MyNodeNum = NodeNum
        ' Only these three types build units; any other type, Null included, leaves X and Y as
        ' Nothing, so callers must check before indexing.
        Select Case NodeMode
            Case XTControler.Node_Type.X6Y4

                ReDim X(5)
                ReDim Y(3)
                For i As Integer = 0 To X.Length - 1
                    X(i) = New XT_X_Unit(NodeNum, i, XTControler.Card.IO_CH + CHData.No_To_Addr(i))
                    ' Every map call and the later wait use the same thread index, so the wait
                    ' covers all the mappings queued here.
                    XT_Controler.SET_IOIN_MAP(XTControler.Card.MaxThreadCount - 2, NodeNum, 4, i, 1, X(i).ID)
                Next

                For i As Integer = 0 To Y.Length - 1
                    Y(i) = New XT_Y_Unit(NodeNum, i, XTControler.Card.IO_CH + CHData.No_To_Addr(i))
                    XT_Controler.SET_IOOUT_MAP(XTControler.Card.MaxThreadCount - 2, NodeNum, 3, i, Y(i).ID)
                Next

                ' Outputs are written only after this wait, so each write goes to an ID whose
                ' mapping has finished.
                XT_Controler.WaitForAllInsFinish(XTControler.Card.MaxThreadCount - 2)

                For i As Integer = 0 To Y.Length - 1
                    ' SetOut1 sends the current PLC.Y level unconditionally and records it in
                    ' MySent, so later SetOut calls send only changes.
                    Y(i).SetOut1()
                Next

            Case XTControler.Node_Type.X8Y8
                ' This type has equal input and output counts, so one loop builds both arrays.
                ReDim X(7)
                ReDim Y(7)
                For i As Integer = 0 To X.Length - 1
                    X(i) = New XT_X_Unit(NodeNum, i, XTControler.Card.IO_CH + CHData.No_To_Addr(i))
                    XT_Controler.SET_IOIN_MAP(XTControler.Card.MaxThreadCount - 2, NodeNum, 4, i, 1, X(i).ID)
                    Y(i) = New XT_Y_Unit(NodeNum, i, XTControler.Card.IO_CH + CHData.No_To_Addr(i))
                    XT_Controler.SET_IOOUT_MAP(XTControler.Card.MaxThreadCount - 2, NodeNum, 3, i, Y(i).ID)
                Next
                XT_Controler.WaitForAllInsFinish(XTControler.Card.MaxThreadCount - 2)

                For i As Integer = 0 To Y.Length - 1
                    Y(i).SetOut1()
                Next

            Case XTControler.Node_Type.X32Y32
                ' Same pattern as X8Y8, with 32 points each; indexes 0 to 31 go through No_To_Addr
                ' for the address.
                ReDim X(31)
                ReDim Y(31)
                For i As Integer = 0 To X.Length - 1
                    X(i) = New XT_X_Unit(NodeNum, i, XTControler.Card.IO_CH + CHData.No_To_Addr(i))
                    XT_Controler.SET_IOIN_MAP(XTControler.Card.MaxThreadCount - 2, NodeNum, 4, i, 1, X(i).ID)
                    Y(i) = New XT_Y_Unit(NodeNum, i, XTControler.Card.IO_CH + CHData.No_To_Addr(i))
                    XT_Controler.SET_IOOUT_MAP(XTControler.Card.MaxThreadCount - 2, NodeNum, 3, i, Y(i).ID)
                Next
                XT_Controler.WaitForAllInsFinish(XTControler.Card.MaxThreadCount - 2)

                For i As Integer = 0 To Y.Length - 1
                    Y(i).SetOut1()
                Next
        End Select
    End Sub
End Class

''' <summary>
''' Records a node number with mode Null and creates no units or card mappings.
''' </summary>
Public Class XT_Null_Node
    Private MyCardNum As Integer
    Private MyNodeNum As Integer
    Private MyNodeMode As XTControler.Node_Type
    Public ReadOnly Property NodeNum() As Integer
        Get
            Return MyNodeNum
        End Get
    End Property
    Public ReadOnly Property Node_Mode() As XTControler.Node_Type
        Get
            Return MyNodeMode
        End Get
    End Property
    Public Sub New(ByVal NodeNum As Integer)
        MyNodeMode = XTControler.Node_Type.Null
        MyNodeNum = NodeNum
    End Sub

End Class
Public Class XT_X_Unit
    Private MyNodeNum As Integer
    Private MyNum As Integer
    Private MyAddr As Double
    ''' <summary>
    ''' Units start as normally open until a caller sets Type.
    ''' </summary>
    Private MyType As XTControler.Unit_Type = XTControler.Unit_Type.NO
    Public ReadOnly Property NodeNum() As Integer
        Get
            Return MyNodeNum
        End Get
    End Property
    Public ReadOnly Property Num() As Integer
        Get
            Return MyNum
        End Get
    End Property
    Public Property Type() As XTControler.Unit_Type
        Get
            Return MyType
        End Get
        Set(ByVal Value As XTControler.Unit_Type)
            MyType = Value
        End Set
    End Property
    Public ReadOnly Property Addr() As Double
        Get
            Return MyAddr
        End Get
    End Property
    ''' <summary>
    ''' ID is computed on each read from the stored address; when it is negative, GetInput uses only
    ''' the cached PLC.X and SetOut1 sends nothing.
    ''' </summary>
    Public ReadOnly Property ID() As Integer
        Get
            Return CHData.Addr_To_No(MyAddr)
        End Get
    End Property
    ''' <summary>
    ''' Reads only the cached PLC.X bit without touching the card, and Null types return fixed
    ''' values regardless of the cache.
    ''' </summary>
    Public ReadOnly Property Input() As Boolean
        Get
            Select Case Type
                Case XTControler.Unit_Type.NC, XTControler.Unit_Type.NO
                    Return PLC.X(Addr)
                Case XTControler.Unit_Type.NO_Null
                    Return False
                Case XTControler.Unit_Type.NC_Null
                    Return True
                Case Else
                    Return False
            End Select

        End Get
    End Property
    ''' <summary>
    ''' Reads the card state into PLC.X and returns it. For example, an NC input whose card state is
    ''' 1 stores and returns False.
    ''' </summary>
    Public Function GetInput() As Boolean
        If ID >= 0 Then
            Select Case Type
                Case XTControler.Unit_Type.NC
                    Dim IO As Integer
                    XT_MotionControlerExtend_Client_Lib.XT_Controler.Get_IoIn_State(ID, IO)
                    PLC.X(Addr) = Not CBool(IO)
                    Return PLC.X(Addr)
                Case XTControler.Unit_Type.NO
                    Dim IO As Integer
                    XT_MotionControlerExtend_Client_Lib.XT_Controler.Get_IoIn_State(ID, IO)
                    ' The integer state is converted to Boolean, so any nonzero value becomes
                    ' True.
                    PLC.X(Addr) = IO
                    Return PLC.X(Addr)
                Case XTControler.Unit_Type.NO_Null
                    Return False
                Case XTControler.Unit_Type.NC_Null
                    Return True
                Case Else
                    Return False
            End Select
        Else
            ' With no usable ID, the last cached value is returned unchanged.
            Return PLC.X(Addr)
        End If
    End Function
    Public Sub New(ByVal NodeNum As Integer, ByVal Num As Integer, ByVal Addr As Double)
        MyNodeNum = NodeNum
        MyNum = Num
        MyAddr = Addr
    End Sub

    ''' <summary>
    ''' Leaves NodeNum, Num and Addr at zero.
    ''' </summary>
    Public Sub New()
    End Sub
End Class
Public Class XT_Y_Unit
    Private MyNodeNum As Integer
    Private MyNum As Integer
    Private MyAddr As Double
    Private MyType As XTControler.Unit_Type = XTControler.Unit_Type.NO
    ''' <summary>The level last sent to the card, -1 before the first.</summary>
    Private MySent As Integer = -1
    ''' <summary>The card drives this output (e.g. a trigger); PLC.Y follows it.</summary>
    Public Y_EX As Boolean
    ''' <summary>The output keeps its state when the program closes.</summary>
    Public Y_KeepEN As Boolean
    Public ReadOnly Property NodeNum() As Integer
        Get
            Return MyNodeNum
        End Get
    End Property
    Public ReadOnly Property Num() As Integer
        Get
            Return MyNum
        End Get
    End Property
    Public Property Type() As XTControler.Unit_Type
        Get
            Return MyType
        End Get
        Set(ByVal Value As XTControler.Unit_Type)
            MyType = Value
        End Set
    End Property
    Public ReadOnly Property Addr() As Double
        Get
            Return MyAddr
        End Get
    End Property
    Public ReadOnly Property ID() As Integer
        Get
            Return CHData.Addr_To_No(MyAddr)
        End Get
    End Property
    ''' <summary>
    ''' The output's bit in PLC.Y; the scan (Output_Write) or SetOut carries it to the card.
    ''' </summary>
    Public Property Out() As Boolean
        Get
            Return PLC.Y(Addr)
        End Get
        Set(ByVal Value As Boolean)
            PLC.Y(Addr) = Value
        End Set
    End Property
    ''' <summary>Sends PLC.Y to the card when it changed (Y_EX: reads the card into PLC.Y).</summary>
    Public Sub SetOut()
        ' In Y_EX mode, data flows the other way: the card's value overwrites PLC.Y. For example,
        ' an NC output reading 0 sets PLC.Y to True.
        If Y_EX Then
            Dim v(0) As Integer
            XT_MotionControlerExtend_Client_Lib.XT_Controler.IoOut_BatchGet_Value(1, {ID}, v)
            PLC.Y(Addr) = If(Type = XTControler.Unit_Type.NC, v(0) = 0, v(0) <> 0)
        ElseIf Level() <> MySent Then
            SetOut1()
        End If
    End Sub
    ''' <summary>Sends PLC.Y to the card (NC outputs inverted).</summary>
    Public Sub SetOut1()
        ' Type values above NO are skipped, and MySent is then left as it was.
        If ID < 0 OrElse Type > XTControler.Unit_Type.NO Then Exit Sub
        MySent = Level()
        XT_MotionControlerExtend_Client_Lib.XT_Controler.IoOut_BatchSet_CurValue(1, {ID}, {MySent})
    End Sub
    Private Function Level() As Integer
        ' Because comparison binds tighter than Xor, an NC output inverts its bit. For example, NC
        ' with PLC.Y True gives 0, while NO with PLC.Y True gives 1.
        Return If(PLC.Y(Addr) Xor Type = XTControler.Unit_Type.NC, 1, 0)
    End Function
    Public Sub New(ByVal NodeNum As Integer, ByVal Num As Integer, ByVal Addr As Double)
        MyNodeNum = NodeNum
        MyNum = Num
        MyAddr = Addr
    End Sub
    ''' <summary>
    ''' Leaves NodeNum, Num and Addr at zero.
    ''' </summary>
    Public Sub New()
    End Sub
End Class
