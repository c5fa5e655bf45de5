' Sets up the digital I/O of an encoder-type node. The plain Encoder type allocates nothing.
' EncoderX8Y8 creates eight inputs and eight outputs at addresses based on the card's IO_CH, maps
' each one on thread MaxThreadCount - 2, waits on that thread and then calls SetOut1 on every
' output.
Imports XT_MotionControler_Client_Lib
Imports XT_MotionControlerExtend_Client_Lib

Public Class XT_Encoder_Node
    Private MyNodeNum As Integer                            '自身节点地址
    Private MyNodeMode As XTControler.Node_Type             '自身节点类型
    Public X() As XT_X_Unit
    Public Y() As XT_Y_Unit
    ''' <summary>
    ''' 节点地址
    ''' </summary>
    Public ReadOnly Property NodeNum As Integer
        Get
            Return MyNodeNum
        End Get
    End Property
    ''' <summary>
    ''' 节点类型
    ''' </summary>
    Public ReadOnly Property Node_Mode As XTControler.Node_Type
        Get
            Return MyNodeMode
        End Get
    End Property
    Public Sub New(NodeNum As Integer, NodeMode As XTControler.Node_Type)
        MyNodeMode = NodeMode
        MyNodeNum = NodeNum
        Select Case NodeMode
            ' For Encoder and for any unlisted type, X and Y stay Nothing, so indexing them would
            ' fail.
            Case Is = XTControler.Node_Type.Encoder
            Case Is = XTControler.Node_Type.EncoderX8Y8
                ReDim X(8 - 1)
                ReDim Y(8 - 1)
                For i = 0 To X.Length - 1
                    X(i) = New XT_X_Unit(NodeNum, i, XTControler.Card.IO_CH + BaseStructure.CHData.No_To_Addr(i))
                    ' Unlike axis nodes, addresses here use IO_CH with no 50 offset, and the
                    ' mapping calls pass the same 4 used by 4-axis nodes.
                    XT_MotionControler_Client_Lib.XT_Controler.SET_IOIN_MAP(XTControler.Card.MaxThreadCount - 2, NodeNum, 4, i, 1, X(i).ID)
                    Y(i) = New XT_Y_Unit(NodeNum, i, XTControler.Card.IO_CH + BaseStructure.CHData.No_To_Addr(i))
                    XT_MotionControler_Client_Lib.XT_Controler.SET_IOOUT_MAP(XTControler.Card.MaxThreadCount - 2, NodeNum, 4, i, Y(i).ID)
                Next
                XT_MotionControler_Client_Lib.XT_Controler.WaitForAllInsFinish(XTControler.Card.MaxThreadCount - 2)
                For i = 0 To Y.Length - 1
                    Y(i).SetOut1()
                Next
            Case Else
        End Select
    End Sub
End Class
