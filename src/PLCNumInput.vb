' A right-aligned TextBox that carries PLC binding settings: an address, a data Type with its
' DT_Type width, a display mode, decimal places and input limits. Type drives the other settings.
' Its setter forces DT_Type for several groups, DTType applies the same rule again, Addr is
' checked against the current Type, and MaxNum and MinNum clamp to the range of the Type and
' DT_Type pair. The limits are kept in the cached fields MyMax1 and MyMin1. While PLC.Runing is
' true and AddrMaxMin is not -2, every read fetches them from PLC.SaveBase instead. Set Type
' before DTType, Addr and the limits, because each of those reads MyType when it is assigned.
Imports System.ComponentModel
Partial Public Class PLCNumInput
    Inherits TextBox

    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' The appearance settings come after InitializeComponent, so they win over anything assigned
    ''' during initialization. With TabStop off, the Tab key never lands on this box.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        TextAlign = HorizontalAlignment.Right
        Anchor = AnchorStyles.None
        TabStop = False
        BackColor = Color.Maroon
        ForeColor = Color.White
    End Sub
#Region "用户自定义事件"
    Public Event UpdateRemarks As UpdateRemarksEventHandler
    ''' <summary>
    ''' RaiseEvent does nothing when no handler is attached, so these raisers can be called whether
    ''' or not anyone subscribed.
    ''' </summary>
    Private Sub OnUpdateRemarks(sender As System.Object)
        RaiseEvent UpdateRemarks(sender)
    End Sub
    Public Event DataUpdate As DataUpdateEventHandler
    Private Sub OnDataUpdate(NewValue As Double)
        RaiseEvent DataUpdate(NewValue)
    End Sub
#End Region
    <Browsable(True)>
    <Localizable(True)>
    <CategoryAttribute("PLC"), Description("记录Log时的名称")>
    Public Property LogName As String
        Get
            ' A VB comparison with "" is also true for Nothing, so an unset name falls back to the
            ' control's Name. String.Clone returns the same instance. Once filled, later renames
            ' of the control do not change LogName. If Name is itself empty, the fallback is tried
            ' again on every read.
            If MyLogName = "" Then MyLogName = Me.Name.Clone
            Return MyLogName
        End Get
        Set(ByVal value As String)
            ' Nothing is ignored and the old name is kept. Assigning "" clears the stored name, so
            ' the next read falls back to Name again.
            If value IsNot Nothing Then
                If MyLogName <> value Then
                    MyLogName = value
                End If
            End If
        End Set
    End Property
#Region "Category PLC属性"

    <CategoryAttribute("PLC"), Description("显示模式")>
    <Browsable(True)>
    Public Property ShowMode As ShowModeEnum
        Set(ByVal value As ShowModeEnum)
            MyShowMode = value
            Select Case value
                ' These two modes force zero decimals. The field is written directly instead of
                ' through DecimalPlaces, so Text is not reformatted here.
                Case ShowModeEnum.十六进制, ShowModeEnum.时间型
                    MyDecimalPlaces = 0
            End Select
        End Set
        Get
            Return MyShowMode
        End Get
    End Property

    <CategoryAttribute("PLC"), Description("外部控制")>
    <Browsable(True)>
    Public Property EEnabled As Boolean
        Set(ByVal value As Boolean)
            ' Only the stored flag changes. The base Control.Enabled is left as it is.
            MyEnabled = value
        End Set
        Get
            Return MyEnabled
        End Get
    End Property

    <CategoryAttribute("PLC"), Description("地址")>
    <Browsable(True)>
    Public Property Addr As Integer
        Set(ByVal value As Integer)
            ' The stored address is whatever DataAddrChecked returns for the Type current at
            ' assignment time. Changing Type afterwards does not recheck an address that is
            ' already stored.
            Myaddr = PLC.DataAddrChecked(value, MyType)
        End Set
        Get
            Return Myaddr
        End Get
    End Property

    <CategoryAttribute("PLC"), Description("手动状态下运行")>
    <Browsable(True)>
    Public Property Manual As Boolean
        Set(ByVal value As Boolean)
            man = value
        End Set
        Get
            Return man
        End Get
    End Property

    <CategoryAttribute("PLC"), Description("手动编号")>
    <Browsable(True)>
    Public Property ManualNum As Integer
        Set(ByVal value As Integer)
            MyManualNum = value
        End Set
        Get
            Return MyManualNum
        End Get
    End Property

    <CategoryAttribute("PLC"), Description("最大差异输入值")>
    <Browsable(True)>
    Public Property MaxDifferent As Double
        Set(ByVal value As Double)
            MyMaxDifferent = value
        End Set
        Get
            Return MyMaxDifferent
        End Get
    End Property

    <CategoryAttribute("PLC"), Description("数据类型")>
    <Browsable(True)>
    Public Property DTType As DT_Type
        Set(ByVal value As DT_Type)
            ' The incoming value is used only when MyType is outside the two forced groups. For
            ' example, with MyType = TD any assignment stores U.
            Select Case MyType
                Case Data_Type.TD, Data_Type.CD, Data_Type.MD, Data_Type.MT, Data_Type.LD
                    MyDtType = DT_Type.U
                Case Data_Type.LT, Data_Type.LC, Data_Type.LTS, Data_Type.LCS
                    MyDtType = DT_Type.DF
                Case Else
                    MyDtType = value
            End Select

        End Set
        Get
            Return MyDtType
        End Get
    End Property

    <CategoryAttribute("PLC"), Description("类型")>
    <Browsable(True)>
    Public Property Type As Data_Type
        Set(ByVal value As Data_Type)
            MyType = value
            ' Types outside both groups keep the previous MyDtType. For example, switching from LT
            ' to DT leaves DF in place until DTType is set.
            Select Case MyType
                Case Data_Type.TD, Data_Type.CD, Data_Type.MD, Data_Type.MT, Data_Type.LD
                    MyDtType = DT_Type.U
                Case Data_Type.LT, Data_Type.LC, Data_Type.LTS, Data_Type.LCS
                    MyDtType = DT_Type.DF
            End Select
        End Set
        Get
            Return MyType
        End Get
    End Property

    <CategoryAttribute("PLC"), Description("操作用户")>
    <Browsable(True)>
    Public Property UserNum As _User
        Set(ByVal value As _User)
            MyUser = value
        End Set
        Get
            Return MyUser
        End Get
    End Property

#End Region
    ''' <summary>
    ''' -2 means the limits come only from the cached MyMax1 and MyMin1 and never from PLC storage.
    ''' </summary>
    Dim MyMaxMinAddr As Integer = -2

    <Browsable(True)>
    <CategoryAttribute("PLC"), Description("最大最小值储存地址(-2 to 65534); -1跟随存储器地址; -2使用原有最大最小值;")>
    Public Property AddrMaxMin As Integer
        Get
            Return MyMaxMinAddr
        End Get
        Set(ByVal value As Integer)
            ' Out-of-range input is pulled to the nearest bound rather than rejected. For example,
            ' -5 becomes -2 and 70000 becomes 65534.
            Select Case value
                Case < -2
                    MyMaxMinAddr = -2
                Case >= 65535
                    MyMaxMinAddr = 65534
                Case Else
                    MyMaxMinAddr = value
            End Select
        End Set
    End Property

    <Browsable(True)>
    <CategoryAttribute("PLC"), Description("输入最大值")>
    Public Property MaxNum As Double
        Get
            Return MyMax
        End Get
        Set(ByVal value As Double)
            ' This reads MyMin, which may come from storage, so a new maximum can never be set
            ' below the current minimum. With MinNum 10, assigning 5 stores 10. Raise MaxNum
            ' before MinNum, because the defaults are 0 and 100 and MinNum 150 would otherwise be
            ' cut to 100.
            If value < MyMin Then value = MyMin
            ' Values outside the type's range are replaced by the nearest bound. For example, U
            ' with 70000 stores 65535. T_SV1, and any type or DT_Type not listed, leave the stored
            ' maximum unchanged.
            Select Case MyType

                Case Data_Type.WX, Data_Type.WY, Data_Type.WR, Data_Type.WHR, Data_Type.WS, Data_Type.WL, Data_Type.DT, Data_Type.LW
                    Select Case MyDtType

                        ' The first If only adjusts the local value, and the second If always
                        ' writes MyMax, so the second assignment is the one that sticks. For
                        ' example, -3 becomes 0 and then stores 0.
                        Case DT_Type.U
                            If value < 0 Then
                                value = 0
                            Else
                                MyMax = value
                            End If
                            If value > UShort.MaxValue Then
                                MyMax = UShort.MaxValue
                            Else
                                MyMax = value
                            End If

                        Case DT_Type.S
                            If value < Short.MinValue Then
                                value = Short.MinValue
                            Else
                                MyMax = value
                            End If
                            If value > Short.MaxValue Then
                                MyMax = Short.MaxValue
                            Else
                                MyMax = value
                            End If

                        Case DT_Type.D
                            If value < 0 Then
                                value = 0
                            Else
                                MyMax = value
                            End If
                            If value > UInteger.MaxValue Then
                                MyMax = UInteger.MaxValue
                            Else
                                MyMax = value
                            End If

                        Case DT_Type.L
                            If value < Integer.MinValue Then
                                value = Integer.MinValue
                            Else
                                MyMax = value
                            End If
                            If value > Integer.MaxValue Then
                                MyMax = Integer.MaxValue
                            Else
                                MyMax = value
                            End If

                        ' Single bounds are checked against a Double value. For example, 1e39
                        ' exceeds Single.MaxValue and is stored as Single.MaxValue.
                        Case DT_Type.F
                            If value < Single.MinValue Then
                                value = Single.MinValue
                            Else
                                MyMax = value
                            End If
                            If value > Single.MaxValue Then
                                MyMax = Single.MaxValue
                            Else
                                MyMax = value
                            End If

                        Case DT_Type.DF
                            If value < Double.MinValue Then
                                MyMax = Double.MinValue
                            Else
                                MyMax = value
                            End If
                            If value > Double.MaxValue Then
                                MyMax = Double.MaxValue
                            Else
                                MyMax = value
                            End If

                        Case DT_Type.ULng
                            If value < 0 Then
                                value = 0
                            Else
                                MyMax = value
                            End If
                            If value > UInt64.MaxValue Then
                                MyMax = UInt64.MaxValue
                            Else
                                MyMax = value
                            End If

                        Case DT_Type.Lng
                            If value < Int64.MinValue Then
                                value = Int64.MinValue
                            Else
                                MyMax = value
                            End If
                            If value > Int64.MaxValue Then
                                MyMax = Int64.MaxValue
                            Else
                                MyMax = value
                            End If

                    End Select

                ' Timer and counter values use the same 0 to 65535 range as U, whatever MyDtType
                ' holds.
                Case Data_Type.T_SV, Data_Type.T_EV, Data_Type.C_SV, Data_Type.C_EV
                    If value < 0 Then
                        value = 0
                    Else
                        MyMax = value
                    End If
                    If value > UShort.MaxValue Then
                        MyMax = UShort.MaxValue
                    Else
                        MyMax = value
                    End If

                ' Any finite Double passes unchanged here. Only +Infinity is caught by the upper
                ' test and stored as Double.MaxValue.
                Case Data_Type.Max
                    If value < Double.MinValue Then
                        MyMax = Double.MinValue
                    Else
                        MyMax = value
                    End If
                    If value > Double.MaxValue Then
                        MyMax = Double.MaxValue
                    Else
                        MyMax = value
                    End If

                Case Data_Type.Min
                    If value < Double.MinValue Then
                        MyMax = Double.MinValue
                    Else
                        MyMax = value
                    End If
                    If value > Double.MaxValue Then
                        MyMax = Double.MaxValue
                    Else
                        MyMax = value
                    End If

                ' No assignment is made, so MaxNum keeps its previous value for this type.
                Case Data_Type.T_SV1

            End Select
        End Set
    End Property
    ''' <summary>
    ''' The default of 100 is what MaxNum returns when the PLC is not running or AddrMaxMin is -2.
    ''' </summary>
    Dim MyMax1 As Double = 100
    Private Property MyMax As Double
        Get
            If PLC.Runing Then
                ' Each slot is 8 bytes, the size of a Double. -1 indexes by Addr, and 0 to 65534
                ' indexes by AddrMaxMin. For example, AddrMaxMin 10 reads offset 323164 + 80 =
                ' 323244.
                Select Case AddrMaxMin
                    Case -2
                    Case -1
                        ' The read overwrites the cache, so the last value fetched is what MaxNum
                        ' returns after the PLC stops.
                        MyMax1 = PLC.SaveBase.ReadDouble(323164 + (Addr * 8))
                    Case 0 To 65534
                        MyMax1 = PLC.SaveBase.ReadDouble(323164 + (AddrMaxMin * 8))
                End Select
            End If
            Return MyMax1
        End Get
        Set(ByVal value As Double)
            ' Only the cache is written. While the PLC is running with a storage index, the next
            ' read replaces this value with the stored one.
            MyMax1 = value

        End Set
    End Property
    ''' <summary>
    ''' The default of 0 is what MinNum returns when no stored minimum is in use.
    ''' </summary>
    Dim MyMin1 As Double = 0

    <Browsable(True)>
    <CategoryAttribute("PLC"), Description("输人最小值")>
    Public Property MinNum As Double
        Get
            Return MyMin
        End Get
        Set(ByVal value As Double)
            ' This reads MyMax, so a minimum can never exceed the current maximum. With MaxNum
            ' 100, assigning 150 stores 100.
            If value > MyMax Then value = MyMax
            ' This uses the same per-type ranges as MaxNum. Values outside the type's range are
            ' replaced by the nearest bound, and T_SV1 or unlisted types leave the stored minimum
            ' unchanged.
            Select Case MyType

                Case Data_Type.WX, Data_Type.WY, Data_Type.WR, Data_Type.WHR, Data_Type.WS, Data_Type.WL, Data_Type.DT, Data_Type.LW

                    Select Case MyDtType
                        Case DT_Type.U
                            If value < 0 Then
                                value = 0
                            Else
                                MyMin = value
                            End If
                            If value > UShort.MaxValue Then
                                MyMin = UShort.MaxValue
                            Else
                                MyMin = value
                            End If

                        Case DT_Type.S
                            If value < Short.MinValue Then
                                value = Short.MinValue
                            Else
                                MyMin = value
                            End If
                            If value > Short.MaxValue Then
                                MyMin = Short.MaxValue
                            Else
                                MyMin = value
                            End If

                        Case DT_Type.D
                            If value < 0 Then
                                value = 0
                            Else
                                MyMin = value
                            End If
                            If value > UInteger.MaxValue Then
                                MyMin = UInteger.MaxValue
                            Else
                                MyMin = value
                            End If

                        Case DT_Type.L
                            If value < Integer.MinValue Then
                                value = Integer.MinValue
                            Else
                                MyMin = value
                            End If
                            If value > Integer.MaxValue Then
                                MyMin = Integer.MaxValue
                            Else
                                MyMin = value
                            End If

                        Case DT_Type.F
                            If value < Single.MinValue Then
                                value = Single.MinValue
                            Else
                                MyMin = value
                            End If
                            If value > Single.MaxValue Then
                                MyMin = Single.MaxValue
                            Else
                                MyMin = value
                            End If

                        Case DT_Type.DF
                            If value < Double.MinValue Then
                                MyMin = Double.MinValue
                            Else
                                MyMin = value
                            End If
                            If value > Double.MaxValue Then
                                MyMin = Double.MaxValue
                            Else
                                MyMin = value
                            End If

                        Case DT_Type.ULng
                            If value < 0 Then
                                value = 0
                            Else
                                MyMin = value
                            End If
                            If value > UInt64.MaxValue Then
                                MyMin = UInt64.MaxValue
                            Else
                                MyMin = value
                            End If

                        Case DT_Type.Lng
                            If value < Int64.MinValue Then
                                value = Int64.MinValue
                            Else
                                MyMin = value
                            End If
                            If value > Int64.MaxValue Then
                                MyMin = Int64.MaxValue
                            Else
                                MyMin = value
                            End If

                    End Select

                ' As in MaxNum, timer and counter minimums are held to 0 to 65535.
                Case Data_Type.T_SV, Data_Type.T_EV, Data_Type.C_SV, Data_Type.C_EV
                    If value < 0 Then
                        value = 0
                    Else
                        MyMin = value
                    End If
                    If value > UShort.MaxValue Then
                        MyMin = UShort.MaxValue
                    Else
                        MyMin = value
                    End If

                Case Data_Type.Max
                    If value < Double.MinValue Then
                        MyMin = Double.MinValue
                    Else
                        MyMin = value
                    End If
                    If value > Double.MaxValue Then
                        MyMin = Double.MaxValue
                    Else
                        MyMin = value
                    End If

                Case Data_Type.Min
                    If value < Double.MinValue Then
                        MyMin = Double.MinValue
                    Else
                        MyMin = value
                    End If
                    If value > Double.MaxValue Then
                        MyMin = Double.MaxValue
                    Else
                        MyMin = value
                    End If

                ' No assignment is made, so MinNum keeps its previous value for this type.
                Case Data_Type.T_SV1

            End Select
        End Set
    End Property
    Private Property MyMin As Double
        Get
            If PLC.Runing Then
                ' This mirrors the MyMax lookup with a different base offset. For example, Addr 3
                ' with AddrMaxMin -1 reads 847444 + 24 = 847468.
                Select Case AddrMaxMin
                    Case -2
                    Case -1
                        MyMin1 = PLC.SaveBase.ReadDouble(847444 + (Addr * 8))
                    Case 0 To 65534
                        MyMin1 = PLC.SaveBase.ReadDouble(847444 + (AddrMaxMin * 8))
                End Select
            End If
            Return MyMin1
        End Get
        Set(ByVal value As Double)
            ' Only the cached minimum changes. Stored PLC values are not written here.
            MyMin1 = value
        End Set
    End Property
#Region "Category PLC属性"

    ''' <summary>
    ''' A plain stored string with an empty default. Nothing in this class formats or checks it.
    ''' </summary>
    Dim MyShowText As String = ""
    <CategoryAttribute("PLC"), Description("数字键盘显示文本")>
    <Browsable(True)>
    Public Property ShowText As String
        Set(ByVal value As String)
            MyShowText = value

        End Set
        Get
            Return MyShowText
        End Get
    End Property

    <CategoryAttribute("PLC"), Description("小数点")>
    <Browsable(True)>
    Public Property DecimalPlaces As UShort
        Set(ByVal value As UShort)
            MyDecimalPlaces = value
            ' Every assignment rewrites Text from zero and the new place count, so any value
            ' already shown is replaced.
            Text = Format(0, MyDecimalPlaces)
        End Set
        Get
            Return MyDecimalPlaces
        End Get
    End Property
    Private Myaddr As Integer = 0
    Private MyUser As _User = _User.操作员
    ''' <summary>
    ''' DT is not in either forced group, so the default S stays in effect until DTType or Type
    ''' changes it.
    ''' </summary>
    Private MyType As Data_Type = Data_Type.DT
    Private MyDtType As DT_Type = DT_Type.S
    ''' <summary>
    ''' Starts at 0, and ShowMode can reset it to 0 without touching Text.
    ''' </summary>
    Private MyDecimalPlaces As UShort
    Private man As Boolean = False
    Private MyManualNum As Integer = 0
    Private MyEnabled As Boolean = True
    Private MyShowMode As ShowModeEnum = ShowModeEnum.十进制
    Private MyMaxDifferent As Double = 0.0
#End Region
    ''' <summary>
    ''' Empty until either the LogName setter assigns it or the getter's fallback copies Name into
    ''' it.
    ''' </summary>
    Private MyLogName As String = ""

    Public InputAffirm As Affirm

End Class
