''' <summary>
''' Sensor passes a boolean input through two internal timers, so that its On and Off flags change
''' only after their delays. It raises Update whenever On, Off or Remarks actually changes.
''' UnitObject holds the state of one numbered unit: its vacuums and cylinders, a panel state and a
''' row of data strings per vacuum, CCD positions and an XYC position. Panel and Data setters and
''' child Update events all go through OnUpdate, which sets the unit's dirty flag in PLC.SaveBase.
''' Write serializes the object into that unit's 20000-byte slot and Read restores it, each under a
''' named mutex per unit number.
''' </summary>
Public Class Sensor
#Region "Update Event"

    Public Event Update(sender As Object)
''' <summary>
''' Raises Update with the sensor itself as sender. The On, Off and Remarks setters call it only
''' when the new value differs, so assigning the same value again raises nothing.
''' </summary>
Private Sub OnUpdate()
    RaiseEvent Update(Me)
End Sub
#End Region
    Protected MyOn As Boolean
Public Property [On]() As Boolean
    Get
        Return MyOn
    End Get
    Set

        If MyOn <> Value Then
            ' 描述了On更改的

            MyOn = Value
            OnUpdate()         ' 调用“更新事件”
        End If
    End Set
End Property

Protected MyOff As Boolean
Public Property Off() As Boolean
    Get
        Return MyOff
    End Get
    Set

        If MyOff <> Value Then
            ' 描述了off更改的

            MyOff = Value
            OnUpdate()         ' 调用“更新事件”
        End If
    End Set
End Property
Protected MyRemarks As String = ""
Public Property Remarks() As String
    Get
        Return MyRemarks
    End Get
    Set

        If MyRemarks <> Value Then
            ' 描述了remarks更改的

            MyRemarks = Value
            OnUpdate()         ' 调用“更新事件”
        End If
    End Set
End Property
''' <summary>
''' Each call uses the two timer slots at InternalTimAddr and advances it by two. For example, with
''' InternalTimAddr at 6, T(6) times the input, T(7) times Not input, and the next aif call starts
''' at 8. The slots a sensor gets therefore depend on how many aif calls run before it.
''' </summary>
Public Sub aif(input As Boolean, ON_delay As UInteger, OFF_delay As UInteger)
    If PLCRun Then
        ' Tim_Internal is True only while the two internal timer calls run and is set back to
        ' False before the outputs are read.
        Tim_Internal = True
        T(InternalTimAddr + 0).Tim(input, ON_delay, TIM_Type._10ms, Dir._Sub)
        T(InternalTimAddr + 1).Tim(Not input, OFF_delay, TIM_Type._10ms, Dir._Sub)
        Tim_Internal = False
        ' The outputs go through the property setters, so Update fires only when a timer output
        ' flips. When PLCRun is False, On and Off keep their last values.
        [On] = T(InternalTimAddr + 0).Out
        Off = T(InternalTimAddr + 1).Out
        InternalTimAddr += 2US
    End If
End Sub
End Class

<Serializable>
Public NotInheritable Class UnitObject

#Region "Change Event"
    ''' <summary>
    ''' Subscribers to the NonSerialized events are left out of the serialized image, so an object
    ''' produced by Read starts with no Change or Update subscribers.
    ''' </summary>
    <NonSerialized>
    Public Event Change(sender As Object, Type As UnitObject.EventType, Num As Integer, No As Integer, ExData As String())
''' <summary>
''' 值更改处理。
''' </summary>
''' <param name="Num">Con numero, 0:数组选择, &gt;0:c.No</param>
''' <param name="No">哪件事?对于盘helper,-1:所有vacuum, &gt;=0:idx</param>
''' <param name="ExData">附加数据:盘状态:字符串(单值) |维库姆图:字符串(单值),气缸图:字符串(单值), ccd:字符串(x, y, z)</param>
Public Sub [OnChange](Type As UnitObject.EventType, Num As Integer, No As Integer, ExData As String())
    RaiseEvent Change(Me, Type, Num, No, ExData)
End Sub
#End Region

#Region "Update Event"

    <NonSerialized>
    Public Event Update(sender As Object, Num As Integer, No As Integer)

    ''' <summary>
    ''' Num is the index of the changed vacuum, cylinder or panel, while Me.Num is the unit number.
    ''' The dirty flag covers the whole unit, and it is set before the event, so handlers already
    ''' see the unit marked for Write.
    ''' </summary>
    Private Sub [OnUpdate](Num As Integer)

        ' 设置更新标志

        WriteUpdate(Me.Num) = True


        RaiseEvent Update(Me, Me.Num, Num)

    End Sub
#Region "Internal Update Event"
    ''' <summary>
    ''' Only the index is forwarded, so vacuum 1 and cylinder 1 produce the same No in Update.
    ''' Senders of any other type are ignored.
    ''' </summary>
    Private Sub [OnUpdate1](sender As Object)

        If TypeOf (sender) Is Vacuum Then
            OnUpdate(Array.IndexOf(Vacuum, sender))
        ElseIf TypeOf (sender) Is Cylinder Then
            OnUpdate(Array.IndexOf(Cylinder, sender))
        End If

    End Sub
#End Region
#End Region

#Region "Number"
    ''' <summary>
    ''' Stored as a Byte in MyPanel. Each glue stage takes a block of ten (10, 20, 30) with three
    ''' consecutive steps, and NG and OK sit at 100 and 101.
    ''' </summary>
    Public Enum PanelState As Byte
        无 = 0
        有
        检测完成
        背胶检测完成 = 10
        背胶完成
        背胶固化完成
        银胶检测完成 = 20
        银胶完成
        银胶固化完成
        正胶检测完成 = 30
        正胶完成
        正胶固化完成

        NG = 100
        OK
    End Enum
    ''' <summary>
    ''' Values are implicit and numbered in declaration order, as the trailing comments show, so
    ''' inserting a member shifts every later value.
    ''' </summary>
    Public Enum EventType As Byte
        VacuumChange         '0
        PanelStateChange     '1
        DataChange           '2
        SendOutJobEventReport '3.Send out job event report
        ReceiveJobEventReport '4.Receive job event report
        StoreInJobReport   '5.Store in job report
        FetchOutJobDataReport '6.Fetch out job data report
        UnitInEventReport    '7.Unit in event report
        UnitOutEventReport '8.Unit out event report
        OperationStartReport '9.Operation start report
        OperationEndReport   '10.Operation end report
        ProcessStartReport '11.Process start report
        ProcessEndReport     '12.Process end report
        PanelInTrayReport  '13.Panel in tray report
        PanelOutTrayReport   '14.Panel out tray report
        PanelRiskReport    '15.Panel risk report
        MachineSpecialIDRequest '16.Machine special ID request
        JobAssemblyReport    '17.Job assembly report
        ProcessDataReport  '18.Process data report
        AccumulatedProcessData   '19.Accumulated process data
        LineOutJobDataReport '20.Line-out job data report
        LineInJobDataReport  '21.Line-in job data report
        ProcessDataItemsReport   '22.Process data items report
        DVDataReport   '23.DV data report
        SendJobDataToDownstream '24.Send job data to downstream
    End Enum

#End Region

#Region "PLC Control"
    ''' <summary>
    ''' The flag is stored inverted, so the default all-False array means every unit from 0 to 299
    ''' is under control until Control is set False.
    ''' </summary>
    Private Shared ReadOnly NoControl(299) As Boolean
    Public Shared Property Control(Num As Integer) As Boolean
        Get

            Return Not NoControl(Num)
        End Get
        Set(value As Boolean)

            NoControl(Num) = Not value
        End Set
    End Property
    <NonSerialized>
    Friend Shared Mu(299) As Threading.Mutex
    Public Shared Property UserCount() As Integer
        Get
            Return PLC.SaveBase.ReadInt32(1625084)
        End Get
        Set
            ' A negative value exits before the Select, so the stored count stays as it was. 450
            ' is stored as 300, and 120 is stored unchanged.
            If Value < 0 Then Exit Property

            Select Case Value
                Case Is < 0
                    PLC.SaveBase.Write(1625084, 0)
                Case Is > 300
                    PLC.SaveBase.Write(1625084, 300)
                Case Else
                    PLC.SaveBase.Write(1625084, Value)
            End Select

        End Set
    End Property
#Region "Write Update"
    ''' <summary>
    ''' 写入数据
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Property [WriteUpdate](Num As Integer) As Boolean
        Get
            ' Unit Num owns a 20000-byte slot starting at 1625088 + Num * 20000: the flag byte at
            ' offset 0, a UInt16 length at offset 2, and serialized bytes from offset 4. For Num 3
            ' the slot starts at 1685088 and the data at 1685092.
            Return PLC.SaveBase.ReadBoolean(1625088 + Num * 20000, 0)
        End Get
        Set
            PLC.SaveBase.Write(1625088 + Num * 20000, CByte(0), Value)
        End Set
    End Property
#End Region
#End Region

#Region "Object"

    ' Data

    Private MyNum As Integer                            '号码

    ''' <summary>
    ''' Num selects the mutex, the SaveBase slot and the Control entry, so it must stay in 0 to 299.
    ''' </summary>
    Public Property Num() As Integer
        Get
            Return MyNum
        End Get
        Set(ByVal Value As Integer)

            If MyNum <> Value Then
                ' 描述了number更改的

                MyNum = Value
            End If
        End Set
    End Property

    Private MyRemarks As String = ""                    '备注

    Public Property Remarks() As String
        Get
            Return MyRemarks
        End Get
        Set(ByVal Value As String)

            If MyRemarks <> Value Then
                ' 描述了remarks更改的

                MyRemarks = Value
            End If
        End Set
    End Property

    Private MyDataNum As Integer
    Public Property DataNum() As Integer        '数据编号
        Get
            Return MyDataNum
        End Get
        Friend Set(ByVal Value As Integer)

            If MyDataNum <> Value Then
                ' 描述了Data Num更改的
                MyDataNum = Value

            End If
        End Set
    End Property
    Public Vacuum() As Vacuum
    Public Cylinder() As Cylinder
    Private MyPanel() As Byte                           '盘子于
    ''' <summary>
    ''' Default property, so unit(i) gives vacuum i's panel state. The setter raises Update with
    ''' index i only when the state changes.
    ''' </summary>
    Default Public Property Panel(Num As Integer) As PanelState
        Get
            Panel = CType(MyPanel(Num), PanelState)
        End Get
        Set(MyValue As PanelState)

            If MyPanel(Num) <> MyValue Then
                ' 描述了盘更改的
                MyPanel(Num) = CByte(MyValue)
                OnUpdate(Num)               ' 调用“更新事件”
            End If
        End Set
    End Property
    Private ReadOnly MyData()() As String           '数据内容
    ''' <summary>
    ''' The first index is the vacuum index and the second is the data column (0 to DataNum - 1). A
    ''' changed value raises Update with the vacuum index.
    ''' </summary>
    Public Property Data(Num As Integer, No As Integer) As String
        Get
            Return MyData(Num)(No)
        End Get
        Set
            If [MyData](Num)(No) <> Value Then


                Me.MyData(Num)(No) = Value
                Me.OnUpdate(Num)
            End If
        End Set
    End Property
    Public CCDPos() As CCDPosition
    Public XYC As BaseStructure.XYCPosition

    ' Method

    Public Sub New(ByVal Num As Integer, ByVal VacuumNum As Integer, ByVal CylinderNum As Integer, ByVal DataNum As Integer, Optional ByVal Remarks As String = "")
        ' CCDPos, MyPanel and MyData get one entry per vacuum, and each data row holds DataNum
        ' strings. Every vacuum and cylinder is wired to OnUpdate1. A count of 0 gives empty
        ' arrays, because ReDim x(-1) creates a zero-length array.
        If Mu(Num) Is Nothing Then Mu(Num) = New Threading.Mutex(False, "Panel" & Num)
        Try
            Mu(Num).WaitOne()
            Me.Num = Num
            Me.Remarks = Remarks
            Me.DataNum = DataNum

            ReDim Vacuum(VacuumNum - 1)
            ReDim Cylinder(CylinderNum - 1)
            ReDim CCDPos(VacuumNum - 1)
            ReDim MyPanel(VacuumNum - 1)
            ReDim MyData(VacuumNum - 1)
            For i = 0 To VacuumNum - 1
                Vacuum(i) = New Vacuum
                CCDPos(i) = New CCDPosition
                Me.MyData(i) = New String(DataNum - 1) {}
                For j = 0 To DataNum - 1
                    ' The backing array is written directly, so construction raises no Update
                    ' events.
                    MyData(i)(j) = ""
                Next
                AddHandler Me.Vacuum(i).Update, AddressOf Me.OnUpdate1
            Next
            For i = 0 To CylinderNum - 1
                Cylinder(i) = New Cylinder
                AddHandler Me.Cylinder(i).Update, AddressOf Me.OnUpdate1
            Next

        Catch ex As Exception
            ' An exception here is only logged, so the object can be left with partly filled
            ' arrays.
            Debug.WriteLine(ex.ToString())
        Finally
            Mu(Num).ReleaseMutex()
        End Try
        ' Marks the unit dirty and writes it immediately, so a new unit is stored in its slot
        ' whenever Control(Num) is True.
        [WriteUpdate](Num) = True

        Call Write(Me)
    End Sub


    ''' <summary>
    ''' Leaves every array Nothing. Load and the indexers need Vacuum, Cylinder and the data arrays
    ''' in place.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Re-attaches OnUpdate1 to each non-null vacuum and cylinder. Calling it on an object whose
    ''' handlers are already attached adds a second handler, so each child change would raise Update
    ''' twice.
    ''' </summary>
    Public Sub Load()
        For i = 0 To Vacuum.Length - 1

            If Vacuum(i) IsNot Nothing Then

                AddHandler Me.Vacuum(i).Update, AddressOf Me.OnUpdate1
            End If
        Next

        For i = 0 To Cylinder.Length - 1

            If Cylinder(i) IsNot Nothing Then

                AddHandler Me.Cylinder(i).Update, AddressOf Me.OnUpdate1
            End If
        Next
    End Sub
    ''' <summary>
    ''' A stored length of 0 leaves UnitObj(Num) as it was. Otherwise the image replaces
    ''' UnitObj(Num). Read does not call Load, so call Load on the restored object before relying on
    ''' its Update events.
    ''' </summary>
    Public Shared Sub Read(ByVal Num As Integer)
        If Mu(Num) Is Nothing Then Mu(Num) = New Threading.Mutex(False, "Panel" & Num)
        Dim xT As BaseStructure.Bit16_Base

        Try
            Mu(Num).WaitOne()
            xT.U = PLC.SaveBase.ReadUInt16(1625090 + Num * 20000)
            If xT.U > 0 Then
                Dim buf() As Byte = PLC.SaveBase.ReadBytes(1625092 + Num * 20000, xT.U)
                UnitObj(Num) = Deserialize(Of UnitObject)(buf)
            End If
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        Finally
            Mu(Num).ReleaseMutex
        End Try
    End Sub
    ''' <summary>
    ''' Does nothing unless Control is True for the unit and its dirty flag is set. The flag is
    ''' cleared before serializing, so a change made during the write sets it again for the next
    ''' call.
    ''' </summary>
    Public Shared Sub Write(ByVal Unit As UnitObject)
        Dim xT As BaseStructure.Bit16_Base
        If Control(Unit.Num) Then
            If Not Unit Is Nothing Then
                If [WriteUpdate](Unit.Num) Then

                    If Mu(Unit.Num) Is Nothing Then Mu(Unit.Num) = New Threading.Mutex(False, "Panel" & Unit.Num)
                    Try
                        Mu(Unit.Num).WaitOne()
                        [WriteUpdate](Unit.Num) = False
                        Dim bytes As Byte() = Serialize(Unit)
                        Dim arr As New List(Of Byte)
                        If bytes IsNot Nothing Then

                            ' CType throws OverflowException above 65535 bytes. The Catch below
                            ' then restores the flag, and nothing is written.
                            xT.U = CType(bytes.Length, UInt16)
                            arr.AddRange(xT.Bytes)
                            ' The limit allows exactly 19996 bytes: 2 header bytes from offset 2
                            ' plus the data end at offset 20000, the end of the slot.
                            arr.AddRange(bytes)
                            ' This check runs after the header is built but before
                            ' SaveBase.Write, so an oversized unit leaves the previous image
                            ' in place. The exception is logged and the update flag stays set.
                            If bytes.Length > 20000 - 4 Then
                                Throw New ArgumentException("[UnitWrite]:长度超过最大限制")
                            End If

                        Else
                            ' A Nothing result is stored as length 0, which Read treats as empty
                            ' and skips.
                            xT.U = 0US
                            arr.AddRange(xT.Bytes)
                        End If

                        PLC.SaveBase.Write(1625090 + Unit.Num * 20000, arr.ToArray())
                        arr.Clear()
                    Catch ex As Exception
                        ' Restores the flag so a later Write retries the unit.
                        [WriteUpdate](Unit.Num) = True
                        Debug.WriteLine(ex.ToString())
                    Finally
                        Mu(Unit.Num).ReleaseMutex()
                    End Try

                End If


            End If
        End If
    End Sub
    ''' <summary>
    ''' 为指定目标对象分配内容。
    ''' 当Num为-1时:所有Vacuum，
    ''' 当Num为&gt;=0时:对应Num指定的索引
    ''' </summary>
    ''' <param name="Target">目标。</param>
    ''' <param name="Num">索引。</param>
    ''' <remarks></remarks>
    Public Sub CopyTo(ByRef Target As UnitObject, Optional ByVal Num As Short = -1)

        ' Only Target's mutex is held. Loops run over Me's vacuum count and Me.DataNum, so Target
        ' needs at least as many of each, or the exception is logged after a partial copy. Only
        ' Valve is copied from each vacuum, and cylinders are not copied.
        If Mu(Target.Num) Is Nothing Then Mu(Target.Num) = New Threading.Mutex(False, "Panel" & Target.Num)
        Try
            Mu(Target.Num).WaitOne()
            If Num < 0 Then

                Target.XYC.X = Me.XYC.X
                Target.XYC.Y = Me.XYC.Y
                Target.XYC.C = Me.XYC.C


                For i = 0 To Me.Vacuum.Length - 1
                    Target.Vacuum(i).Valve = Me.Vacuum(i).Valve


                    ' The copy goes through Target's Panel and Data setters, so Target raises
                    ' Update for each item whose value changed.
                    Target.Panel(i) = Me.Panel(i)
                    CCDPos(i).Copy(Target.CCDPos(i))

                    For j = 0 To DataNum - 1

                        Target.Data(i, j) = Me.Data(i, j)
                    Next
                Next
            ElseIf Num < Me.Vacuum.Length Then
                Target.XYC.X = Me.XYC.X
                Target.XYC.Y = Me.XYC.Y
                Target.XYC.C = Me.XYC.C
                Target.Vacuum(Num).Valve = Me.Vacuum(Num).Valve

                Target.Panel(Num) = Me.Panel(Num)
                CCDPos(Num).Copy(Target.CCDPos(Num))
                For j = 0 To DataNum - 1

                    Target.Data(Num, j) = Me.Data(Num, j)
                Next
            End If
        Catch ex As Exception
            Debug.WriteLine(ex.ToString())
        Finally
            Mu(Target.Num).ReleaseMutex
        End Try
    End Sub
    ''' <summary>
    ''' 对Source实例的内容进行赋值到Target实例对象中
    ''' 当Num=-1时:代表所有Vacuum，
    ''' 当Num=其他,代表Num指定的索引
    ''' </summary>
    ''' <param name="Source">源。</param>
    ''' <param name="Target">目标。</param>
    ''' <remarks></remarks>
    Public Shared Sub Copy(ByRef Source As UnitObject, ByRef Target As UnitObject, Optional ByVal Num As Short = -1)

        If Mu(Target.Num) Is Nothing Then Mu(Target.Num) = New Threading.Mutex(False, "Panel" & Target.Num)
        Try
            Mu(Target.Num).WaitOne()
            ' XYC is copied whatever the value of Num. Num has no upper bound check, so an
            ' out-of-range index is caught after XYC is already copied.
            Target.XYC.X = Source.XYC.X
            Target.XYC.Y = Source.XYC.Y
            Target.XYC.C = Source.XYC.C
            If Num < 0 Then

                For i = 0 To Source.Vacuum.Length - 1
                    Target.Vacuum(i).Valve = Source.Vacuum(i).Valve


                    Target.Panel(i) = Source.Panel(i)
                    Source.CCDPos(i).Copy(Target.CCDPos(i))

                    ' The column count comes from Source.DataNum, so Target's rows must be at
                    ' least that long.
                    For j = 0 To Source.DataNum - 1
                        Target.Data(i, j) = Source.Data(i, j)
                    Next
                Next
            Else
                Target.Vacuum(Num).Valve = Source.Vacuum(Num).Valve

                Target.Panel(Num) = Source.Panel(Num)
                Source.CCDPos(Num).Copy(Target.CCDPos(Num))
                For j = 0 To Source.DataNum - 1

                    Target.Data(Num, j) = Source.Data(Num, j)
                Next
            End If
        Catch ex As Exception
            Debug.WriteLine(ex.ToString())
        Finally
            Mu(Target.Num).ReleaseMutex
        End Try
    End Sub
    ''' <summary>
    ''' 初始化。
    ''' 当Num为-1时:代表全部，
    ''' 全部:初始化坐标及所有Vacuum对应的盘状态、CCD位置和数据。
    ''' 非全部:仅对Num指定的索引进行初始化。
    ''' </summary>
    ''' <param name="Num">索引。</param>
    ''' <remarks></remarks>
    Public Sub Initialize(Optional ByVal Num As Short = -1)

        If Mu(Me.Num) Is Nothing Then Mu(Me.Num) = New Threading.Mutex(False, "Panel" & Me.Num)

        Try
            Mu(Me.Num).WaitOne()
            ' A full reset clears XYC, sets every panel to 无, calls Init on each CCD position and
            ' empties each data string. Valves and cylinders are not changed.
            If Num < 0 Then
                XYC.X = 0
                XYC.Y = 0
                XYC.C = 0
                For i = 0 To Me.Vacuum.Length - 1


                    Me.Panel(i) = PanelState.无
                    CCDPos(i).Init()
                    For j = 0 To DataNum - 1
                        Me.Data(i, j) = ""

                    Next
                Next
            ElseIf Num < Vacuum.Length Then

                Me.Panel(Num) = PanelState.无
                CCDPos(Num).Init()
                For j = 0 To DataNum - 1
                    Me.Data(Num, j) = ""
                Next
            End If
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        Finally
            Mu(Me.Num).ReleaseMutex
        End Try
    End Sub
#End Region

End Class
