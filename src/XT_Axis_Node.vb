' Builds the input and output unit arrays for one axis-type node and, for physical nodes,
' registers each unit with the motion controller. The constructor picks array sizes from the node
' type: 28 inputs and 16 outputs for the 4-axis kinds, and 42 and 24 for the 6-axis kinds. It
' creates each unit at an address derived from the card's Axis_CH, issues mapping calls on thread
' MaxThreadCount - 2, and waits on that thread before the next stage. Physical nodes may also
' claim the card-wide EMG input, and they finish by calling SetOut1 on every output.
Imports XT_MotionControler_Client_Lib
Imports BaseStructure
Imports XT_MotionControlerExtend_Client_Lib

Public Class XT_Axis_Node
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

    ''' <summary>
    ''' 创建一个新的轴节点
    ''' </summary>
    ''' <param name="NodeNum">节点号11-99</param>
    ''' <param name="NodeMode">节点类型</param>
    Public Sub New(NodeNum As Integer, NodeMode As XTControler.Node_Type)
        MyNodeMode = NodeMode
        MyNodeNum = NodeNum
        ' Node types other than the four handled here fall through, and X and Y stay Nothing.
        Select Case NodeMode
            Case Is = XTControler.Node_Type.Axis4
                ReDim X(28 - 1)
                For i = 0 To X.Length - 1
                    ' Each input address is Card.Axis_CH plus 50 plus whatever CHData.No_To_Addr
                    ' gives for index i, so Axis_CH should hold its final value before any node is
                    ' created. The mapping call tags the unit with the node number, the 4 used for
                    ' this node type and the input index.
                    X(i) = New XT_X_Unit(NodeNum, i, XTControler.Card.Axis_CH + 50 + BaseStructure.CHData.No_To_Addr(i))
                    'PLC轴节点直接映射
                    XT_MotionControler_Client_Lib.XT_Controler.SET_IOIN_MAP(XTControler.Card.MaxThreadCount - 2, NodeNum, 4, i, 1, X(i).ID)
                Next
                ' Waits on the same thread number used for the mapping calls, so that all input
                ' mappings come before the output setup.
                XT_MotionControler_Client_Lib.XT_Controler.WaitForAllInsFinish(XTControler.Card.MaxThreadCount - 2)
                ' Only the first physical axis node built while the card's EMG has ID 0 claims it.
                ' For a 4-axis node that is input 15, the sixteenth of 28, and later nodes leave
                ' it unchanged.
                If XTControler.Card.EMG.ID = 0 Then
                    XTControler.Card.EMG = X(15)
                End If

                ReDim Y(16 - 1)
                For i = 0 To Y.Length - 1
                    Y(i) = New XT_Y_Unit(NodeNum, i, XTControler.Card.Axis_CH + 50 + BaseStructure.CHData.No_To_Addr(i))
                    ' Outputs 0 to 3 go through the extended library's precise-trigger init
                    ' instead of a plain output map. The two per-channel arguments step by 2, so
                    ' output 2 passes 105 and 106 and output 3 passes 107 and 108.
                    If i < 4 Then
                        '0-3前4个输出启用精准延时触发
                        XT_MotionControlerExtend_Client_Lib.XT_Controler.DigitOut_PreciousTrig_Init(NodeNum, 4, i, 100, 101 + i * 2, 102 + i * 2, 4, Y(i).ID)
                    Else
                        XT_MotionControler_Client_Lib.XT_Controler.SET_IOOUT_MAP(XTControler.Card.MaxThreadCount - 2, NodeNum, 4, i, Y(i).ID)
                    End If

                Next
                XT_MotionControler_Client_Lib.XT_Controler.WaitForAllInsFinish(XTControler.Card.MaxThreadCount - 2)
                ' SetOut1 runs only after the wait, once every output has been mapped, and it also
                ' applies to the precise-trigger outputs.
                For i = 0 To Y.Length - 1
                    Y(i).SetOut1()
                Next
            Case Is = XTControler.Node_Type.Axis6
                ReDim X(42 - 1)
                For i = 0 To X.Length - 1
                    X(i) = New XT_X_Unit(NodeNum, i, XTControler.Card.Axis_CH + 50 + BaseStructure.CHData.No_To_Addr(i))
                    'PLC轴节点直接映射
                    XT_MotionControler_Client_Lib.XT_Controler.SET_IOIN_MAP(XTControler.Card.MaxThreadCount - 2, NodeNum, 6, i, 1, X(i).ID)
                Next
                XT_MotionControler_Client_Lib.XT_Controler.WaitForAllInsFinish(XTControler.Card.MaxThreadCount - 2)
                ' The 6-axis layout uses input 23 of 42 for the card EMG. Below, it gives the
                ' precise-trigger setup to outputs 0 to 5, so output 5 passes 111 and 112.
                If XTControler.Card.EMG.ID = 0 Then
                    XTControler.Card.EMG = X(23)
                End If

                ReDim Y(24 - 1)
                For i = 0 To Y.Length - 1
                    Y(i) = New XT_Y_Unit(NodeNum, i, XTControler.Card.Axis_CH + 50 + BaseStructure.CHData.No_To_Addr(i))
                    If i < 6 Then
                        '0-5前6个输出启用精准延时触发
                        XT_MotionControlerExtend_Client_Lib.XT_Controler.DigitOut_PreciousTrig_Init(NodeNum, 6, i, 100, 101 + i * 2, 102 + i * 2, 4, Y(i).ID)
                    Else
                        XT_MotionControler_Client_Lib.XT_Controler.SET_IOOUT_MAP(XTControler.Card.MaxThreadCount - 2, NodeNum, 6, i, Y(i).ID)
                    End If

                Next
                XT_MotionControler_Client_Lib.XT_Controler.WaitForAllInsFinish(XTControler.Card.MaxThreadCount - 2)
                For i = 0 To Y.Length - 1
                    Y(i).SetOut1()
                Next
            ' Virtual nodes get the same array sizes and addresses but make no mapping or trigger
            ' calls, do not claim EMG and leave outputs untouched; only the waits remain.
            Case Is = XTControler.Node_Type.VirtualAxis4
                ReDim X(28 - 1)
                For i = 0 To X.Length - 1
                    X(i) = New XT_X_Unit(NodeNum, i, XTControler.Card.Axis_CH + 50 + BaseStructure.CHData.No_To_Addr(i))
                Next
                XT_MotionControler_Client_Lib.XT_Controler.WaitForAllInsFinish(XTControler.Card.MaxThreadCount - 2)

                ReDim Y(16 - 1)
                For i = 0 To Y.Length - 1
                    Y(i) = New XT_Y_Unit(NodeNum, i, XTControler.Card.Axis_CH + 50 + BaseStructure.CHData.No_To_Addr(i))
                Next
                XT_MotionControler_Client_Lib.XT_Controler.WaitForAllInsFinish(XTControler.Card.MaxThreadCount - 2)
            Case Is = XTControler.Node_Type.VirtualAxis6
                ReDim X(42 - 1)
                For i = 0 To X.Length - 1
                    X(i) = New XT_X_Unit(NodeNum, i, XTControler.Card.Axis_CH + 50 + BaseStructure.CHData.No_To_Addr(i))
                Next
                XT_MotionControler_Client_Lib.XT_Controler.WaitForAllInsFinish(XTControler.Card.MaxThreadCount - 2)

                ReDim Y(24 - 1)
                For i = 0 To Y.Length - 1
                    Y(i) = New XT_Y_Unit(NodeNum, i, XTControler.Card.Axis_CH + 50 + BaseStructure.CHData.No_To_Addr(i))
                Next
                XT_MotionControler_Client_Lib.XT_Controler.WaitForAllInsFinish(XTControler.Card.MaxThreadCount - 2)
        End Select
    End Sub
    Public Enum DigitOutType
        普通
        高速
    End Enum
End Class
