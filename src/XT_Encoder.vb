' Wraps one controller encoder channel and converts between its raw count and a physical length.
' The constructor takes the next index from the card's encoder count and initialises the channel.
' EncoderPos reads the count through RaedEncoder, which applies Orientation, and scales it by PPR,
' TurnDistance and CodeType; its setter does the reverse conversion and writes the count back.
' Reads, writes and saves all lock EncoderLock, and a save stores the last cached position rather
' than a fresh read.
Imports XT_MotionControlerExtend_Client_Lib

Public Class XT_Encoder
    Private MyNodeNum As Integer            '自身节点地址
    Private MyID As Integer
    Public CodeType As EnCode = EnCode.AB4
    Public Orientation As Orientation = Orientation.正向
    Private EncoderLock As New Object
    ''' <summary>
    ''' Cached length from the last read or write; SaveEncoderPosition stores this value without
    ''' reading the controller.
    ''' </summary>
    Private MyEncoderPos As Double                          '返回编码器实际长度
    ''' <summary>
    ''' Raw count after the orientation sign is applied, shared by RaedEncoder and both EncoderPos
    ''' accessors.
    ''' </summary>
    Private EncoderResult As Long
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
            Return XTControler.Node_Type.Encoder
        End Get
    End Property
    ''' <summary>
    ''' 编码器序号
    ''' </summary>
    Public ReadOnly Property Num As Integer
        Get
            Return MyID
        End Get
    End Property
    ''' <summary>
    ''' 编码器序号
    ''' </summary>
    Public ReadOnly Property ID As Integer
        Get
            Return MyID
        End Get
    End Property
    ''' <summary>
    ''' TurnDistance=10000就是每转10000个单位距离，设置物理长度
    ''' </summary>
    ''' <value>设置物理长度，并相应改变发送的脉冲数</value>
    Public Property EncoderPos(Optional PPR As Integer = 1, Optional ByVal TurnDistance As Double = 1.0) As Double
        Get
            SyncLock EncoderLock
                RaedEncoder()
                ' The length is the count divided by PPR times TurnDistance, then divided by 4 for
                ' AB1 or by 2 for AB2. For example, a count of 40000 with PPR 10000 and
                ' TurnDistance 5 gives 5 under AB1 and 20 under AB4. The cache is overwritten only
                ' when DecQE returns False for the old and new values; otherwise the earlier
                ' cached value is returned.
                Select Case CodeType
                    Case EnCode.AB1
                        If DecQE(MyEncoderPos, ((EncoderResult / PPR) * TurnDistance / 4)) = False Then
                            MyEncoderPos = ((EncoderResult / PPR) * TurnDistance) / 4
                            Return MyEncoderPos
                        Else
                            Return MyEncoderPos
                        End If
                    Case EnCode.AB2
                        If DecQE(MyEncoderPos, ((EncoderResult / PPR) * TurnDistance / 2)) = False Then
                            MyEncoderPos = ((EncoderResult / PPR) * TurnDistance) / 2
                            Return MyEncoderPos
                        Else
                            Return MyEncoderPos
                        End If
                    Case Else
                        If DecQE(MyEncoderPos, ((EncoderResult / PPR) * TurnDistance)) = False Then
                            MyEncoderPos = ((EncoderResult / PPR) * TurnDistance)
                            Return MyEncoderPos
                        Else
                            Return MyEncoderPos
                        End If
                End Select
            End SyncLock
        End Get
        Set(value As Double)
            SyncLock EncoderLock
                ' Converts the length to a count as value times PPR divided by TurnDistance, then
                ' times 4 for AB1 or times 2 for AB2, and CLng rounds it to a whole number. For
                ' example, value 2.5 with PPR 1000 and TurnDistance 10 under AB2 writes 500. The
                ' controller is written every time, but the cache changes only when DecQE returns
                ' False.
                Select Case Orientation
                    Case Is = Orientation.正向
                        Select Case CodeType
                            Case Is = EnCode.AB1
                                XT_Controler.Encoder_Write_Value(ID, CLng((value * PPR / TurnDistance) * 4))
                                If Not DecQE(MyEncoderPos, value) Then
                                    MyEncoderPos = value
                                    EncoderResult = CLng((value * PPR / TurnDistance) * 4)
                                End If
                            Case Is = EnCode.AB2
                                XT_Controler.Encoder_Write_Value(ID, CLng((value * PPR / TurnDistance) * 2))
                                If Not DecQE(MyEncoderPos, value) Then
                                    MyEncoderPos = value
                                    EncoderResult = CLng((value * PPR / TurnDistance) * 2)
                                End If
                            Case Else
                                XT_Controler.Encoder_Write_Value(ID, CLng(value * PPR / TurnDistance))
                                If Not DecQE(MyEncoderPos, value) Then
                                    MyEncoderPos = value
                                    EncoderResult = CLng(value * PPR / TurnDistance)
                                End If
                        End Select
                    ' In reverse orientation the controller receives the negated count, so the
                    ' example above writes -500.
                    Case Is = Orientation.反向
                        Select Case CodeType
                            Case Is = EnCode.AB1
                                XT_Controler.Encoder_Write_Value(ID, CLng((-value * PPR / TurnDistance) * 4))
                                If Not DecQE(MyEncoderPos, value) Then
                                    MyEncoderPos = value
                                    EncoderResult = -CLng((value * PPR / TurnDistance) * 4)
                                End If
                            Case Is = EnCode.AB2
                                XT_Controler.Encoder_Write_Value(ID, CLng((-value * PPR / TurnDistance) * 2))
                                If Not DecQE(MyEncoderPos, value) Then
                                    MyEncoderPos = value
                                    EncoderResult = -CLng((value * PPR / TurnDistance) * 2)
                                End If
                            Case Else
                                XT_Controler.Encoder_Write_Value(ID, CLng(-value * PPR / TurnDistance))
                                If Not DecQE(MyEncoderPos, value) Then
                                    MyEncoderPos = value
                                    EncoderResult = -CLng(value * PPR / TurnDistance)
                                End If
                        End Select
                End Select
            End SyncLock
        End Set
    End Property
    ''' <summary>
    ''' 读取控制器里面编码器的位置
    ''' </summary>
    Friend Sub RaedEncoder()
        ' Reverse orientation negates the controller's count right after reading it. The
        ' EncoderPos getter calls this inside EncoderLock because it overwrites EncoderResult.
        Select Case Orientation
            Case Is = Orientation.正向
                XT_Controler.Encoder_Read_Value(ID, EncoderResult)
            Case Is = Orientation.反向
                XT_Controler.Encoder_Read_Value(ID, EncoderResult)
                EncoderResult = -EncoderResult
        End Select
    End Sub
    ''' <summary>
    ''' 保存编码器位置
    ''' </summary>
    Friend Sub SaveEncoderPosition()
        SyncLock EncoderLock
            ' Each encoder gets its own slot 8 wide after SaveBase.Encoder_No, so encoder 2 writes
            ' at Encoder_No + 16.
            Call PLC.SaveBase.Write(SaveBase.Encoder_No + Num * 8, MyEncoderPos)
        End SyncLock
    End Sub
    Public Sub New(Num As Integer, NodeNum As Integer)
        MyNodeNum = NodeNum
        ' The ID is the number of encoders already in the card's Encoder list, so IDs are
        ' sequential only if each encoder is added to that list before the next one is
        ' constructed. The channel argument is 20 plus Num Mod 4, so Num 5 gives 21.
        MyID = XTControler.Card.EncoderCount
        XT_Controler.Encoder_Init(Me.NodeNum, 20 + Num Mod 4, MyID)
    End Sub
    Public Enum EnCode As Short
        AB1
        AB2
        AB4
    End Enum
End Class
