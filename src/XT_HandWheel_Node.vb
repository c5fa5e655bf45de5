' Represents a handwheel node with six channels, each identified by NodeNum times 10 plus the
' channel value. The constructor initialises all six channels, pairing 201 to 206 with those IDs.
' Bind_Axis attaches one channel to an axis or detaches it, and records the result on the axis
' object.
Imports XT_MotionControler_Client_Lib
Imports XT_MotionControlerExtend_Client_Lib

Public Class XT_HandWheel_Node
    ''' <summary>
    ''' 节点地址：示例:11
    ''' </summary>
    Private MyNodeNum As Integer
    ''' <summary>
    '''  每个板卡绑定一个PLC轴节点地址：示例：11
    ''' </summary>
    Public ReadOnly Property NodeNum As Integer
        Get
            Return MyNodeNum
        End Get
    End Property

    Public ReadOnly Property Node_Mode As XTControler.Node_Type
        Get
            Return XTControler.Node_Type.HandWheel
        End Get
    End Property


    ''' <summary>
    ''' 手轮通道地址：111-116 ；轴号；111 表示手轮1，轴号0 
    ''' </summary>
    Default Public ReadOnly Property ID(CH As XTControler.HandWheel_CH_Num) As Integer
        Get
            ' With NodeNum 11, a channel whose enum value is 3 yields ID 113; the enum's numeric
            ' value is added directly.
            Return (NodeNum * 10) + CH
        End Get
    End Property

    ''' <summary>
    ''' 示例：绑定轴节点   Bind_Axis(1,X(1),1)
    ''' </summary>
    ''' <param name="CH">手轮接口号 0-5</param>
    ''' <param name="Axis">轴类</param>
    ''' <param name="fRaito">倍率</param>
    Public Sub Bind_Axis(CH As XTControler.HandWheel_CH_Num, ByRef Axis As XT_Axis, Optional fRaito As Double = 0.01)
        If CH < 0 And CH > 5 Then Exit Sub

        Dim rslt As Integer
        ' rslt receives the device check result, and only the binding branch tests it.
        XT_MotionControler_Client_Lib.XT_Controler.CheckDeviceExist(NodeNum, rslt)


        ' Branches are tried in order, so a ratio of 0 unbinds even if the device check failed. A
        ' nonzero ratio binds only when rslt is 1, and any other result leaves both the controller
        ' and the axis fields unchanged.
        Select Case True
            'fRaito=0时解除绑定
            Case fRaito = 0
                XT_MotionControlerExtend_Client_Lib.XT_Controler.HandWheel_Bind_Axis(ID(CH), Axis.ID, fRaito)


                Axis.MyHandWheel_EN = False '手轮是否被使能
                Axis.MyHandWheel_CH = -1 '绑定的手轮通道0-5 ，默认为-1

                '绑定成功
            Case rslt = 1
                XT_MotionControlerExtend_Client_Lib.XT_Controler.HandWheel_Bind_Axis(ID(CH), Axis.ID, fRaito)


                Axis.MyHandWheel_EN = True '手轮是否被使能
                Axis.MyHandWheel_CH = CH '绑定的手轮通道0-5


        End Select
    End Sub
    Public Sub New(NodeNum As Integer)
        MyNodeNum = NodeNum
        XT_MotionControlerExtend_Client_Lib.XT_Controler.HandWheel_Init(Me.NodeNum, 201, ID(XTControler.HandWheel_CH_Num.HandWheel0))
        XT_MotionControlerExtend_Client_Lib.XT_Controler.HandWheel_Init(Me.NodeNum, 202, ID(XTControler.HandWheel_CH_Num.HandWheel1))
        XT_MotionControlerExtend_Client_Lib.XT_Controler.HandWheel_Init(Me.NodeNum, 203, ID(XTControler.HandWheel_CH_Num.HandWheel2))
        XT_MotionControlerExtend_Client_Lib.XT_Controler.HandWheel_Init(Me.NodeNum, 204, ID(XTControler.HandWheel_CH_Num.HandWheel3))
        XT_MotionControlerExtend_Client_Lib.XT_Controler.HandWheel_Init(Me.NodeNum, 205, ID(XTControler.HandWheel_CH_Num.HandWheel4))
        XT_MotionControlerExtend_Client_Lib.XT_Controler.HandWheel_Init(Me.NodeNum, 206, ID(XTControler.HandWheel_CH_Num.HandWheel5))
    End Sub
End Class
