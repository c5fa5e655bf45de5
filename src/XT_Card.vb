' Holds the card-wide capacity figures, the shared axis, encoder and EMG objects, and an untyped
' list of node objects that typed accessors read back. Nodes are appended with Add in whatever
' order the caller chooses. Each typed property checks the runtime type at the given index and
' throws ArgumentException when it does not match, while GetNodeMode returns a type without
' throwing for unrecognised objects. Axis_CH and IO_CH are the address bases that the node
' constructors add to.
Imports XT_MotionControler_Client_Lib
Imports XT_MotionControlerExtend_Client_Lib

Public Class XT_Card
    ''' <summary>
    ''' Holds mixed node classes as Object, so the index passed to any accessor is a position in
    ''' insertion order, not a node address. An index past the end fails inside List before any type
    ''' check runs.
    ''' </summary>
    Friend ReadOnly Node As New List(Of Object)
    Public ServerVersion As ULong
    Public SlaverVersion As ULong
    Public MaxLogicControler As Integer
    Public MaxInterpolationGroup As Integer
    Public MaxInterpolationAxisCount As Integer
    Public MaxAxisCount As Integer
    Public MaxPhysicAxisCount As Integer
    Public MaxThreadCount As Integer
    Public MaxThreadRegCount As Integer
    Public MaxGlobalRegCount As Integer
    Public MaxCanIDSupport As Integer
    Public ControlerFreq As Integer
    Public nOutLineSlotCount As Integer
    Public Axis As New List(Of XT_Axis)
    Public Encoder As New List(Of XT_Encoder)
    ''' <summary>
    ''' The axis node constructors replace this with one of their inputs only while its ID is 0.
    ''' </summary>
    Public EMG As New XT_X_Unit
    Friend Axis_CH As UShort
    Friend IO_CH As UShort

    Public Sub Add(Obj As Object)
        Node.Add(Obj)
    End Sub
    Public Sub Clear()
        Node.Clear()
    End Sub
    Public ReadOnly Property NodeCount As Integer
        Get
            Return Node.Count
        End Get
    End Property
    ''' <summary>
    ''' As the default property, card(n) returns the n-th entry as an axis node and throws for any
    ''' other node kind.
    ''' </summary>
    Default Public ReadOnly Property AxisNode(Num As Integer) As XT_Axis_Node
        Get
            If TypeOf (Node(Num)) Is XT_Axis_Node Then
                Return CType(Node(Num), XT_Axis_Node)
            Else
                Throw (New ArgumentException("获取了非法的节点数据"))
            End If
        End Get
    End Property
    Public ReadOnly Property AIAO_Node(Num As Integer) As XT_AIAO_Node
        Get
            If TypeOf (Node(Num)) Is XT_AIAO_Node Then
                Return CType(Node(Num), XT_AIAO_Node)
            Else
                Throw (New ArgumentException("获取了非法的节点数据"))
            End If
        End Get
    End Property
    Public ReadOnly Property HandleNode(Num As Integer) As XT_HandWheel_Node
        Get
            If TypeOf (Node(Num)) Is XT_HandWheel_Node Then
                Return CType(Node(Num), XT_HandWheel_Node)
            Else
                Throw (New ArgumentException("获取了非法的节点数据"))
            End If
        End Get
    End Property
    Public ReadOnly Property IoNode(Num As Integer) As XT_IO_Node
        Get
            If TypeOf (Node(Num)) Is XT_IO_Node Then
                Return CType(Node(Num), XT_IO_Node)
            Else
                Throw (New ArgumentException("获取了非法的节点数据"))
            End If
        End Get
    End Property
    Public ReadOnly Property EncoderNode(Num As Integer) As XT_Encoder_Node
        Get
            If TypeOf (Node(Num)) Is XT_Encoder_Node Then
                Return CType(Node(Num), XT_Encoder_Node)
            Else
                Throw (New ArgumentException("获取了非法的节点数据"))
            End If
        End Get
    End Property
    Public Function GetNodeMode(Num As Integer) As XTControler.Node_Type
        ' Select Case True runs the first branch whose TypeOf test holds, and that branch reads
        ' the node's own Node_Mode, so an axis node reports the mode it was built with. An object
        ' of any other class gives Node_Type.Null.
        Dim rslt As Boolean = True
        Select Case rslt
            Case TypeOf (Node(Num)) Is XT_AIAO_Node
                Return AIAO_Node(Num).Node_Mode
            Case TypeOf (Node(Num)) Is XT_HandWheel_Node
                Return HandleNode(Num).Node_Mode
            Case TypeOf (Node(Num)) Is XT_Axis_Node
                Return AxisNode(Num).Node_Mode
            Case TypeOf (Node(Num)) Is XT_IO_Node
                Return IoNode(Num).Node_Mode
            Case TypeOf (Node(Num)) Is XT_Encoder_Node
                Return EncoderNode(Num).Node_Mode
            Case Else
                Return XTControler.Node_Type.Null
        End Select
    End Function
    Public ReadOnly Property AxisCount As Integer
        Get
            Return Axis.Count
        End Get
    End Property
    Public ReadOnly Property EncoderCount As Integer
        Get
            Return Encoder.Count
        End Get
    End Property
    Public Sub New()

    End Sub
End Class
