' Brings up the motion-control card and builds the program's view of its hardware. Init attaches
' the library error handler, starts communication, reads the server's capabilities into a new
' XT_Card, then turns configuration entries NODE#1 to NODE#63 into nodes, axes and encoders. After
' that it loads each axis's settings, builds flat input and output ID lists across IO, axis and
' encoder nodes, and sizes the shared per-axis arrays to the axis count. The shared arrays stay
' Nothing until Init has sized them, and any failure ends in a message box with a False result
' instead of an exception.
Imports System.Text
Imports Kintai.Repository.Model
Imports XT_Controler = XT_MotionControler_Client_Lib.XT_Controler
Imports XT_Controler_Ex = XT_MotionControlerExtend_Client_Lib.XT_Controler

Partial Public Class XTControler
    Public Shared MaxInterpolationGroup As Integer
    ''' <summary>
    ''' Replaced by a new XT_Card on every Init call that gets past StartPCIE; if StartPCIE fails,
    ''' the previous instance is kept.
    ''' </summary>
    Public Shared Card As XT_Card

    ''' <summary>
    ''' When True, Init skips forcing the limit enables and reading the limit ports, and passes 1
    ''' instead of 0 as the second argument of the all-stop trigger.
    ''' </summary>
    Public Shared Simulation As Boolean
    ''' <summary>
    ''' Input IDs in node order, rebuilt by every Init; inValue is resized to the same length right
    ''' after this list is filled.
    ''' </summary>
    Private Shared ReadOnly pgnIoInID As New List(Of Integer)
    ''' <summary>
    ''' Output IDs in node order, leaving out outputs flagged Y_EX; outValue is resized to match its
    ''' length.
    ''' </summary>
    Private Shared ReadOnly pgnIoIOutID As New List(Of Integer)
    Private Shared inValue As Integer()
    Private Shared outValue As Integer()
    Private Shared pgnAxisID As Integer()
    ''' <summary>
    ''' The per-axis arrays below are all sized to Card.AxisCount together, and stay unsized when no
    ''' axis is configured.
    ''' </summary>
    Private Shared Cur_Pos As Double()
    Private Shared Target_Pos As Double()
    Private Shared Cur_Vel As Double()
    Private Shared RunState As Integer()
    Private Shared pgnLimit_Min As Integer()
    Private Shared pgnLimit_Max As Integer()

#Region "DalraVel-用于独立的信号定义"

    ''' <summary>
    ''' Returns True only when every step succeeds; a failed start, failed library call or bad
    ''' configuration is caught below and reported.
    ''' </summary>
    Public Shared Function Init() As Boolean
        Dim tmp As String = ""

        Try
            ' The handler is attached before communication starts so that errors raised while
            ' starting reach ErrorMsg. Any earlier attachment is removed first, so it is attached once.
            RemoveHandler XT_Controler.OnError, AddressOf ErrorMsg
            AddHandler XT_Controler.OnError, AddressOf ErrorMsg
            ' A failed start is turned into an exception so the single Catch at the end reports it
            ' the same way as every other failure.
            If Not StartPCIE() Then Throw New ArgumentException("启动底层通讯失败")

            Card = New XT_Card
            ' The version and capability calls write their results through Card's fields, so these
            ' two calls must run before anything that reads those fields.
            XT_Controler.GetControlServerVersionNum(Card.ServerVersion, Card.SlaverVersion)
            XT_Controler.GetControlServerSupportProperty(Card.MaxLogicControler, Card.MaxInterpolationGroup, Card.MaxInterpolationAxisCount, Card.MaxPhysicAxisCount, Card.MaxAxisCount, Card.MaxThreadCount, Card.MaxThreadRegCount, Card.MaxGlobalRegCount, Card.MaxCanIDSupport, Card.ControlerFreq, Card.nOutLineSlotCount)
            ' Depends on MaxThreadCount read just above; a card reporting 32 threads passes 22
            ' here.
            XT_Controler_Ex.Start_Buffer_Sync(Card.MaxThreadCount - 10)
            Card.MaxInterpolationGroup = MaxInterpolationGroup
            Card.Clear()

            ' Both counters restart here. Every IO node adds 1, X32,Y32 adds 2, ENCX8Y8 adds 1,
            ' and every axis node adds 3 whatever its axis count. With one A6, one X8,Y8 and one
            ' X32,Y32 node, Axis_CH ends at 3 and IO_CH at 3.
            Card.Axis_CH = 0
            Card.IO_CH = 0

            ' Each node number is looked up once. A value that matches no case below adds no node
            ' and reports nothing.
            For i = 1 To 63
                Try
                    ' A read failure is treated like a missing entry: NULL is written back and an
                    ' empty node is added in its place.
                    tmp = GetINI("TOOLS", "NODE#" & i, "", PLC.ConfigPath)
                Catch ex As Exception
                    SetINI("TOOLS", "NODE#" & i, "NULL", PLC.ConfigPath)
                    Card.Add(New XT_Null_Node(i))
                    Continue For
                End Try

                Select Case tmp
                    Case ""
                        ' Writing NULL back means the file lists every node number after the first
                        ' run.
                        SetINI("TOOLS", "NODE#" & i, "NULL", PLC.ConfigPath)
                        Card.Add(New XT_Null_Node(i))
                        Continue For
                    Case "NULL"
                        Card.Add(New XT_Null_Node(i))
                        Continue For
                    Case "X6,Y4"
                        Card.Add(New XT_IO_Node(i, Node_Type.X6Y4))
                        Select Case Language.SysLanguage
                            Case Language.LanguageEnum.英文
                                PLC.OnMsconfigUpdata("Add IO Comm Node:" & i)
                            Case Else
                                PLC.OnMsconfigUpdata("加载IO通讯节点:" & i)
                        End Select
                        Card.IO_CH += 1
                        Continue For
                    Case "X8,Y8"
                        Card.Add(New XT_IO_Node(i, Node_Type.X8Y8))
                        Select Case Language.SysLanguage
                            Case Language.LanguageEnum.英文
                                PLC.OnMsconfigUpdata("Add IO Comm Node:" & i)
                            Case Else
                                PLC.OnMsconfigUpdata("加载IO通讯节点:" & i)
                        End Select
                        Card.IO_CH += 1
                        Continue For
                    Case "X32,Y32"
                        Card.Add(New XT_IO_Node(i, Node_Type.X32Y32))
                        Select Case Language.SysLanguage
                            Case Language.LanguageEnum.英文
                                PLC.OnMsconfigUpdata("Add IO Comm Node:" & i)
                            Case Else
                                PLC.OnMsconfigUpdata("加载IO通讯节点:" & i)
                        End Select
                        Card.IO_CH += 2
                        Continue For

                    Case "A4"
                        Card.Add(New XT_Axis_Node(i, Node_Type.Axis4))
                        For ax = 0 To 3
                            ' Card(Card.NodeCount - 1) is the node added just above, so each axis
                            ' is tied to its own node. Local numbers run 0 to 3 while the message
                            ' shows the card-wide index, so a second A4 node reports axes 4 to 7.
                            Card.Axis.Add(New XT_Axis(ax, Card(Card.NodeCount - 1)))
                            Select Case Language.SysLanguage
                                Case Language.LanguageEnum.英文
                                    PLC.OnMsconfigUpdata("Add AXIS:" & Card.Axis.Count - 1 & " form Node:" & i)
                                Case Else

                                    PLC.OnMsconfigUpdata("加载轴" & Card.Axis.Count - 1 & ",所在节点:" & i)
                            End Select
                        Next
                        Card.Axis_CH += 3
                        Continue For

                    Case "A6"
                        Card.Add(New XT_Axis_Node(i, Node_Type.Axis6))
                        For ax = 0 To 5
                            Card.Axis.Add(New XT_Axis(ax, Card(Card.NodeCount - 1)))
                            Select Case Language.SysLanguage
                                Case Language.LanguageEnum.英文
                                    PLC.OnMsconfigUpdata("Add AXIS:" & Card.Axis.Count - 1 & " form Node:" & i)
                                Case Else

                                    PLC.OnMsconfigUpdata("加载轴" & Card.Axis.Count - 1 & ",所在节点:" & i)
                            End Select
                        Next
                        Card.Axis_CH += 3
                        Continue For

                    Case "TA4"
                        ' Virtual axis nodes add their axes to Card.Axis just as physical ones do,
                        ' so they also get configuration reads and entries in the per-axis arrays.
                        Card.Add(New XT_Axis_Node(i, Node_Type.VirtualAxis4))
                        For ax = 0 To 3
                            Card.Axis.Add(New XT_Axis(ax, Card(Card.NodeCount - 1)))
                            Select Case Language.SysLanguage
                                Case Language.LanguageEnum.英文
                                    PLC.OnMsconfigUpdata("Add Virtual AXIS:" & Card.Axis.Count - 1 & " form Node:" & i)
                                Case Else
                                    PLC.OnMsconfigUpdata("加载虚拟轴" & Card.Axis.Count - 1 & ",所在节点:" & i)
                            End Select
                        Next
                        Card.Axis_CH += 3
                        Continue For

                    Case "TA6"
                        Card.Add(New XT_Axis_Node(i, Node_Type.VirtualAxis6))
                        For ax = 0 To 5
                            Card.Axis.Add(New XT_Axis(ax, Card(Card.NodeCount - 1)))
                            Select Case Language.SysLanguage
                                Case Language.LanguageEnum.英文
                                    PLC.OnMsconfigUpdata("Add Virtual AXIS:" & Card.Axis.Count - 1 & " form Node:" & i)
                                Case Else
                                    PLC.OnMsconfigUpdata("加载虚拟轴" & Card.Axis.Count - 1 & ",所在节点:" & i)

                            End Select
                        Next
                        Card.Axis_CH += 3
                        Continue For

                    Case "ENC4"
                        '编码器

                        Card.Add(New XT_Encoder_Node(i, Node_Type.Encoder))
                        For Enc = 0 To 3
                            ' Encoders get the node number i, while axes get the node object
                            ' itself.
                            Card.Encoder.Add(New XT_Encoder(Enc, i))
                            Select Case Language.SysLanguage
                                Case Language.LanguageEnum.英文
                                    PLC.OnMsconfigUpdata("Add ENCODER:" & Card.Encoder.Count - 1 & " form Node:" & i)
                                Case Else
                                    PLC.OnMsconfigUpdata("加载编码器" & Card.Encoder.Count - 1 & ",所在节点:" & i)
                            End Select
                        Next

                        Continue For
                    Case "ENCX8Y8"
                        '编码器

                        Card.Add(New XT_Encoder_Node(i, Node_Type.EncoderX8Y8))
                        ' ENCX8Y8 counts one IO channel and adds four encoders; plain ENC4 adds no
                        ' IO channel.
                        Card.IO_CH += 1
                        For Enc = 0 To 3
                            Card.Encoder.Add(New XT_Encoder(Enc, i))
                            Select Case Language.SysLanguage
                                Case Language.LanguageEnum.英文
                                    PLC.OnMsconfigUpdata("Add ENCODER:" & Card.Encoder.Count - 1 & " form Node:" & i)
                                Case Else
                                    PLC.OnMsconfigUpdata("加载编码器" & Card.Encoder.Count - 1 & ",所在节点:" & i)
                            End Select
                        Next

                        Continue For
                    Case "HAND"
                        '手持盒
                        Card.Add(New XT_HandWheel_Node(i))
                        Select Case Language.SysLanguage
                            Case Language.LanguageEnum.英文
                                PLC.OnMsconfigUpdata("Add XT_HandWheel:" & i)
                            Case Else

                                PLC.OnMsconfigUpdata("加载手盒:" & i)
                        End Select
                        Continue For
                    Case "AIAO"
                        ' As the last case it needs no Continue For; it adds one node and no axis,
                        ' encoder or channel.
                        Card.Add(New XT_AIAO_Node(i))
                        Select Case Language.SysLanguage
                            Case Language.LanguageEnum.英文
                                PLC.OnMsconfigUpdata("Add XT_AIAO:" & i)
                            Case Else

                                PLC.OnMsconfigUpdata("加载模拟节点:" & i)
                        End Select

                End Select
            Next

            ' AxisCount covers every axis added above, virtual ones included, in the order their
            ' nodes were read.
            For ax = 0 To Card.AxisCount - 1
                Select Case Language.SysLanguage
                    Case Language.LanguageEnum.英文
                        PLC.OnMsconfigUpdata("Read AXIS:" & ax & " config")
                    Case Else
                        PLC.OnMsconfigUpdata("读取轴" & ax & "配置")
                End Select

                ' Each key is read separately, so adding a per-axis setting means adding another
                ' ReadConfig call here.
                Card.Axis(ax).ReadConfig("AXIS")
                Card.Axis(ax).ReadConfig("AXIS_NAME")
                Card.Axis(ax).ReadConfig("TYPE")
                Card.Axis(ax).ReadConfig("MOTOR")
                Card.Axis(ax).ReadConfig("SCREW")

                Card.Axis(ax).ReadConfig("SERVO_TYPE")
                Card.Axis(ax).ReadConfig("PULSE_DIR")
                Card.Axis(ax).ReadConfig("SER_ERR_TYPE")
                Card.Axis(ax).ReadConfig("PULSEPER_CIRCLE_V")
                Card.Axis(ax).ReadConfig("ENCODER_DIR_V")
                Card.Axis(ax).ReadConfig("ENCODER_NUM_PER_V")
                Card.Axis(ax).ReadConfig("CONNECT_ENC")
                Card.Axis(ax).ReadConfig("ELMODE_AXIS")
                Card.Axis(ax).ReadConfig("HOME_TYPE")
                Card.Axis(ax).ReadConfig("ENABLE_TYPE")
                Card.Axis(ax).ReadConfig("HOME_DIR")
                Card.Axis(ax).ReadConfig("HOME_FAST_VEL")
                Card.Axis(ax).ReadConfig("HOME_LOW_VEL")
                Card.Axis(ax).ReadConfig("HOME_MODE")
                Card.Axis(ax).ReadConfig("EM_STOP_ACC")
                Card.Axis(ax).ReadConfig("JOG_FAST_V")
                Card.Axis(ax).ReadConfig("JOG_LOW_V")
                Card.Axis(ax).ReadConfig("SINGLE_DIS")
                Card.Axis(ax).ReadConfig("AXIS_UPPER_LIMIT")
                Card.Axis(ax).ReadConfig("AXIS_LOWER_LIMIT")
                Card.Axis(ax).ReadConfig("ALARM_DEADZONE")
                Card.Axis(ax).ReadConfig("POSDEADZONE_P")
                Card.Axis(ax).ReadConfig("POSDEADZONE_N")
                Card.Axis(ax).ReadConfig("ENCODER_MODE")
                Card.Axis(ax).ReadConfig("HOME_OFFSET")
                If Not Simulation Then
                    ' Outside simulation both limit enables are forced on before the port numbers
                    ' are read; in simulation they keep whatever value the axis already holds.
                    Card.Axis(ax).EL_P_EN = True
                    Card.Axis(ax).EL_N_EN = True
                    Card.Axis(ax).ReadConfig("EL_P_PORT")
                    Card.Axis(ax).ReadConfig("EL_N_PORT")
                End If
            Next

            '创建IO信号索引
            Dim pgnio_port As Integer
            pgnIoInID.Clear()
            pgnIoIOutID.Clear()

            For i = 0 To Card.NodeCount - 1
                ' Only IO, physical axis and encoder-with-IO node types contribute inputs. Virtual
                ' axes, plain encoders, hand wheels, analog nodes and empty nodes are skipped.
                Select Case Card.GetNodeMode(i)
                    Case Node_Type.X6Y4, Node_Type.X8Y8, Node_Type.X32Y32
                        For pgnio_port = 0 To Card.IoNode(i).X.Length - 1
                            pgnIoInID.Add(Card.IoNode(i).X(pgnio_port).ID)
                        Next

                    Case Node_Type.Axis4, Node_Type.Axis6
                        For pgnio_port = 0 To Card(i).X.Length - 1
                            pgnIoInID.Add(Card(i).X(pgnio_port).ID)
                        Next

                    Case Node_Type.EncoderX8Y8, Node_Type.EncoderX32Y32
                        For pgnio_port = 0 To Card.EncoderNode(i).X.Length - 1
                            pgnIoInID.Add(Card.EncoderNode(i).X(pgnio_port).ID)
                        Next
                    Case Else
                        Continue For
                End Select
            Next

            ' With no inputs at all this becomes a zero-length array, since VB allows an upper
            ' bound of -1.
            ReDim inValue(0 To pgnIoInID.Count - 1)

            For i = 0 To Card.NodeCount - 1
                Select Case Card.GetNodeMode(i)
                    Case Node_Type.X6Y4, Node_Type.X8Y8, Node_Type.X32Y32
                        For pgnio_port = 0 To Card.IoNode(i).Y.Length - 1
                            ' Outputs flagged Y_EX are left out, so an index into outValue can
                            ' differ from the output's position on its node.
                            If Not Card.IoNode(i).Y(pgnio_port).Y_EX Then
                                pgnIoIOutID.Add(Card.IoNode(i).Y(pgnio_port).ID)
                            End If
                        Next

                    Case Node_Type.Axis4, Node_Type.Axis6
                        For pgnio_port = 0 To Card(i).Y.Length - 1
                            If Not Card(i).Y(pgnio_port).Y_EX Then
                                pgnIoIOutID.Add(Card(i).Y(pgnio_port).ID)
                            End If
                        Next

                    Case Node_Type.EncoderX8Y8, Node_Type.EncoderX32Y32
                        For pgnio_port = 0 To Card.EncoderNode(i).Y.Length - 1
                            If Not Card.EncoderNode(i).Y(pgnio_port).Y_EX Then
                                pgnIoIOutID.Add(Card.EncoderNode(i).Y(pgnio_port).ID)
                            End If
                        Next
                    Case Else
                        Continue For
                End Select
            Next
            ReDim outValue(0 To pgnIoIOutID.Count - 1)
            '创建运动控制信号索引
            If Card.AxisCount > 0 Then
                ReDim pgnAxisID(0 To Card.AxisCount - 1)
                ReDim Cur_Pos(0 To Card.AxisCount - 1)
                ReDim Target_Pos(0 To Card.AxisCount - 1)
                ReDim Cur_Vel(0 To Card.AxisCount - 1)
                ReDim RunState(0 To Card.AxisCount - 1)
                ReDim pgnLimit_Min(0 To Card.AxisCount - 1)
                ReDim pgnLimit_Max(0 To Card.AxisCount - 1)
                For i As Integer = 0 To Card.AxisCount - 1
                    pgnAxisID(i) = Card.Axis(i).ID
                Next
            End If
            ' An EMG ID of zero is taken to mean no emergency input, so no all-stop trigger is
            ' set.
            If Card.EMG.ID <> 0 Then
                If Simulation Then
                    XT_Controler_Ex.Set_Axis_All_Stop_Trig(Card.EMG.ID, 1, 1)
                Else
                    XT_Controler_Ex.Set_Axis_All_Stop_Trig(Card.EMG.ID, 0, 1)
                End If
            End If

            Return True

        Catch ex As Exception
            ' Nodes and axes added before the failure stay in Card, so a False result can leave a
            ' partly built card behind.
            MessageBox.Show(ex.ToString, ResStrings.S0391, MessageBoxButtons.OK, MessageBoxIcon.Question)
            Return False
        End Try
    End Function

#End Region
End Class
