' Binds a NumericUpDown to one PLC data address and keeps its limits inside the range of the
' chosen PLC data type. Type picks the register family and forces the direction type. DTType then
' picks the numeric range that the public Maximum and Minimum setters clamp to. While PLC.Runing()
' is true, the private MyMax and MyMin getters reload the limits from PLC.SaveBase, so any read of
' Maximum or Minimum can change the control's range. A mouse click fills the shared PLC.NumKeyPad
' with the current limits and value. On OK it writes the limits back for an explicit slot, sets
' Value and raises DataUpdate.
Imports System.ComponentModel
Partial Public Class PLCNumInput1
    Inherits System.Windows.Forms.NumericUpDown
    ''' <summary>
    ''' Data address, stored only after PLC.DataAddrChecked has checked it against the type current
    ''' at that moment. When AddrMaxMin is -1 it is also the slot index for the stored limits.
    ''' </summary>
    Private Myaddr As Integer = 0    '地址
    Private MyUser As _User = _User.操作员       '操作用户

    ''' <summary>
    ''' Register family; it decides which branch the Maximum and Minimum setters take and which
    ''' direction type DTType is forced to.
    ''' </summary>
    Private MyType As Data_Type = Data_Type.DT     '数据类型  
    ''' <summary>
    ''' Default is S, but setting Type to a word-register or counter/timer family overwrites it.
    ''' </summary>
    Private MyDtType As DT_Type = DT_Type.S   '数据方向类型,有符号数据，无符号数据，压点数据

    Private man As Boolean = False  '运行模式

    Private MyManualNum As Integer = 0       '手动编号号
    Private MyEnabled As Boolean = True  '控件可用

    ''' <summary>
    ''' Passed unchanged to the keypad each time it opens.
    ''' </summary>
    Private MyMaxDifferent As Double = 0 'MaxDifferent
    ''' <summary>
    ''' When True, a left click opens the keypad as well; a right click opens it regardless.
    ''' </summary>
    Private MyClickEdit As Boolean = False
    ''' <summary>
    ''' True only between an OK result from the keypad and the end of the MouseDown handler, where
    ''' Finally resets it.
    ''' </summary>
    Private MyChange As Boolean = False
    Private MyShowText As String = ""

    Public Delegate Sub UpdateRemarksEventHandler(sender As Object)
    Public Delegate Sub DataUpdateEventHandler(NewValue As Double)
    Public Event UpdateRemarks As UpdateRemarksEventHandler   '声明事件
    Private Sub OnUpdateRemarks(ByVal sender As Object)     '触发事件
        RaiseEvent UpdateRemarks(sender)
    End Sub

    ''' <summary>
    ''' Raised after a keypad entry is accepted and Value is updated, carrying the keypad's
    ''' Numoutput.
    ''' </summary>
    Public Event DataUpdate As DataUpdateEventHandler '声明事件
    Private Sub OnDataUpdate(ByVal NewValue As Double)  ''触发事件
        RaiseEvent DataUpdate(NewValue)
    End Sub


    ''' <summary>
    ''' Sets look and feel only; with TabStop False the Tab key skips this control, so it is reached
    ''' by mouse.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        Me.TextAlign = HorizontalAlignment.Center
        Me.Anchor = AnchorStyles.None
        Me.TabStop = False
        Me.BackColor = Color.DarkBlue
        Me.ForeColor = Color.Yellow
    End Sub

    ''' <summary>
    ''' 记录Log时的名称
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Description("记录Log时的名称"), Category("PLC"), Browsable(True), Localizable(True)>
    Public Property LogName As String
        Get
            ' Falls back lazily to the control's Name and stores it, so later renames do not
            ' change LogName. If Name is also empty the field stays empty and the fallback is
            ' retried on the next read.
            If MyLogName = "" Then
                MyLogName = Me.Name.Clone
            End If
            Return (MyLogName)
        End Get
        Set(ByVal Value As String)
            ' Ignoring Nothing keeps MyLogName a real string, so the empty-string test in the
            ' getter keeps working. Setting "" makes the next read fall back to Name again.
            If Value Is Nothing Then
                Exit Property
            End If
            If MyLogName = Value Then
                Exit Property
            End If
            MyLogName = Value
        End Set
    End Property
    Private MyLogName As String = ""

    <Description("单击编辑"), Category("PLC"), Browsable(True)> _
Public Property ClickEdit() As Boolean
        Get
            Return MyClickEdit
        End Get
        Set(ByVal Value As Boolean)
            MyClickEdit = Value
        End Set
    End Property


    <Description("外部控制"), Category("PLC"), Browsable(True)> _
Public Property EEnabled() As Boolean
        Get
            Return MyEnabled
        End Get
        Set(ByVal Value As Boolean)
            MyEnabled = Value
        End Set
    End Property


    <Description("地址"), Category("PLC"), Browsable(True)> _
Public Property Addr() As Integer
        Get
            Return Myaddr
        End Get
        Set(ByVal Value As Integer)
            ' The check uses MyType as it is now, so set Type before Addr. Changing Type
            ' afterwards does not recheck an address already stored.
            Myaddr = PLC.DataAddrChecked(Value, Me.MyType)
        End Set
    End Property


    <Description("手动状态下运行"), Category("PLC"), Browsable(True)> _
Public Property Manual() As Boolean
        Get
            Return man
        End Get
        Set(ByVal Value As Boolean)
            man = Value
        End Set
    End Property


    <Description("手动编号"), Category("PLC"), Browsable(True)> _
Public Property ManualNum() As Integer
        Get
            Return MyManualNum
        End Get
        Set(ByVal Value As Integer)
            MyManualNum = Value
        End Set
    End Property

    <Description("最大差异输入值"), Category("PLC"), Browsable(True)> _
Public Property MaxDifferent() As Double
        Get
            Return MyMaxDifferent
        End Get
        Set(ByVal Value As Double)
            MyMaxDifferent = Value
        End Set
    End Property

    <Description("数据类型"), Category("PLC"), Browsable(True)> _
Public Property DTType() As DT_Type
        Get
            Return MyDtType
        End Get
        Set(ByVal Value As DT_Type)
            ' The requested value is ignored for word-register families, which are forced to DF,
            ' and for counter/timer families, which are forced to U. For example, with Type = DT,
            ' setting DTType to S still leaves DF; only the other families keep the value given.
            Select Case Me.MyType
                Case Data_Type.WX, Data_Type.WY, Data_Type.WR, _
                Data_Type.WHR, Data_Type.WS, Data_Type.WL, Data_Type.DT, Data_Type.LW
                    MyDtType = DT_Type.DF
                    Exit Property
                Case Data_Type.C_EV, Data_Type.C_SV, Data_Type.T_EV, Data_Type.T_SV
                    MyDtType = DT_Type.U
                    Exit Property
            End Select
            MyDtType = Value
        End Set
    End Property

    <Description("类型"), Category("PLC"), Browsable(True)> _
  Public Property Type() As Data_Type
        Get
            Return MyType
        End Get
        Set(ByVal Value As Data_Type)
            MyType = Value
            ' Keeps the direction type consistent with the family the same way the DTType setter
            ' does. For other families the current direction type is kept. Maximum and Minimum are
            ' not re-clamped here, so set limits after Type and DTType.
            Select Case Me.MyType
                Case Data_Type.WX, Data_Type.WY, Data_Type.WR, _
                Data_Type.WHR, Data_Type.WS, Data_Type.WL, Data_Type.DT, Data_Type.LW
                    MyDtType = DT_Type.DF
                Case Data_Type.C_EV, Data_Type.C_SV, Data_Type.T_EV, Data_Type.T_SV
                    MyDtType = DT_Type.U
                Case Else
                    Exit Property
            End Select
        End Set
    End Property


    <Description("操作用户"), Category("PLC"), Browsable(True)> _
   Public Property UserNum() As _User
        Get
            Return MyUser
        End Get
        Set(ByVal Value As _User)
            MyUser = Value
        End Set
    End Property

    <Description("数字键盘显示文本"), Category("PLC"), Browsable(True)> _
    Public Property ShowText As String
        Get
            Return MyShowText
        End Get
        Set(ByVal Value As String)
            MyShowText = Value
        End Set
    End Property
    ''' <summary>
    ''' -2 keeps the control's own limits, -1 reads them from the slot at Addr, and 0 to 65534 names
    ''' a slot directly.
    ''' </summary>
    Private MyMaxMinAddr As Integer = -2
    <Category("PLC"), Description("最大最小值储存地址(-2 to 65534); -1跟随存储器地址; -2使用原有最大最小值;"), Browsable(True)>
    Public Property AddrMaxMin As Integer
        Get
            Return MyMaxMinAddr
        End Get
        Set(value As Integer)
            ' Out-of-range input is pulled to the nearest end rather than rejected: -5 becomes -2
            ' and 70000 becomes 65534.
            Select Case value
                Case Is < -2
                    MyMaxMinAddr = -2
                Case Is >= 65535
                    MyMaxMinAddr = 65534
                Case Else
                    MyMaxMinAddr = value
            End Select

        End Set
    End Property
    ''' <summary>
    ''' Reading MyMin may first reload the minimum from the PLC. The value is then raised to that
    ''' minimum and clamped to the range of the current family and direction type. For Type DT with
    ''' DTType U, 70000 stores 65535 and -3 stores 0. For T_SV1, other families, or a direction type
    ''' not listed, the call leaves the maximum unchanged.
    ''' </summary>
    Public Overloads Property Maximum() As Double
        Get
            Return (MyMax)
        End Get
        Set(ByVal Value As Double)
            If Value < MyMin Then Value = MyMin
            ' Word-register families clamp by direction type. The assignment in each Else is
            ' always overwritten by the later one, so the effective rule is a lower clamp on
            ' Value, then an upper cap that exits early.
            Select Case Me.MyType
                Case Data_Type.WX, Data_Type.WY, Data_Type.WR, _
                Data_Type.WHR, Data_Type.WS, Data_Type.WL, Data_Type.DT, Data_Type.LW
                    Select Case Me.MyDtType
                        Case DT_Type.U
                            If Value < 0 Then
                                Value = 0
                            Else
                                MyMax = Value
                            End If
                            If Value > 65535 Then
                                MyMax = 65535
                                Exit Property
                            End If
                            MyMax = Value
                        Case DT_Type.S
                            If Value < -32768 Then
                                Value = -32768
                            Else
                                MyMax = Value
                            End If
                            If Value > 32767 Then
                                MyMax = 32767
                                Exit Property
                            End If
                            MyMax = Value
                        Case DT_Type.D
                            If Value < 0 Then
                                Value = 0
                            Else
                                MyMax = Value
                            End If
                            If Value > 4294967295 Then
                                MyMax = 4294967295
                                Exit Property
                            End If
                            MyMax = Value
                        Case DT_Type.L
                            If Value < -2147483648 Then
                                Value = -2147483648
                            Else
                                MyMax = Value
                            End If
                            If Value > 2147483647 Then
                                MyMax = 2147483647
                                Exit Property
                            End If
                            MyMax = Value
                        Case DT_Type.F
                            If Value < -3.4028234663852886E+38 Then
                                Value = -3.4028234663852886E+38
                            Else
                                MyMax = Value
                            End If
                            If Value > 3.4028234663852886E+38 Then
                                MyMax = 3.4028234663852886E+38
                                Exit Property
                            End If
                            MyMax = Value
                        Case DT_Type.DF
                            If Value < Double.MinValue Then
                                MyMax = Double.MinValue
                            Else
                                MyMax = Value
                            End If
                            If Value > Double.MaxValue Then
                                MyMax = Double.MaxValue
                                Exit Property
                            End If
                            MyMax = Value
                        Case DT_Type.ULng
                            If Value < 0 Then
                                Value = 0
                            Else
                                MyMax = Value
                            End If
                            If Value > 1.8446744073709552E+19 Then
                                MyMax = 1.8446744073709552E+19
                                Exit Property
                            End If
                            MyMax = Value
                        Case DT_Type.Lng
                            If Value < -9.223372036854776E+18 Then
                                Value = -9.223372036854776E+18
                            Else
                                MyMax = Value
                            End If
                            If Value > 9.223372036854776E+18 Then
                                MyMax = 9.223372036854776E+18
                                Exit Property
                            End If
                            MyMax = Value
                    End Select
                ' Counter and timer values share the unsigned 16-bit range, 0 to 65535, whatever
                ' DTType holds.
                Case Data_Type.C_EV, Data_Type.C_SV, Data_Type.T_EV, Data_Type.T_SV
                    If Value < 0 Then
                        Value = 0
                    Else
                        MyMax = Value
                    End If
                    If Value > 65535 Then
                        MyMax = 65535
                        Exit Property
                    End If
                    MyMax = Value
                ' The Max and Min families accept any Double; only the Double bounds apply.
                Case Data_Type.Max
                    If Value < Double.MinValue Then
                        MyMax = Double.MinValue
                    Else
                        MyMax = Value
                    End If
                    If Value > Double.MaxValue Then
                        MyMax = Double.MaxValue
                        Exit Property
                    End If
                    MyMax = Value
                Case Data_Type.T_SV1
                Case Data_Type.Min    '最小值
                    If Value < Double.MinValue Then
                        MyMax = Double.MinValue
                    Else
                        MyMax = Value
                    End If
                    If Value > Double.MaxValue Then
                        MyMax = Double.MaxValue
                        Exit Property
                    End If
                    MyMax = Value
                Case Else
            End Select
        End Set
    End Property

    ''' <summary>
    ''' While the PLC runs, this first copies a stored Double into the base Maximum. The slot is
    ''' Addr when AddrMaxMin is -1 and AddrMaxMin itself when it is 0 to 65534, at 8 bytes per slot.
    ''' For example, AddrMaxMin = 10 reads offset 323164 + 80 = 323244. With -2, or with the PLC
    ''' stopped, the control's own Maximum is returned.
    ''' </summary>
    Private Property MyMax() As Double
        Get
            If PLC.Runing() = True Then
                Select Case Me.AddrMaxMin
                    Case -1
                        MyBase.Maximum = CDec(PLC.SaveBase.ReadDouble(323164 + (Me.Addr * 8)))
                    Case 0 To 65534
                        MyBase.Maximum = CDec(PLC.SaveBase.ReadDouble(323164 + (Me.AddrMaxMin * 8)))
                    Case Else
                End Select
            End If
            Return CDbl(MyBase.Maximum)
        End Get
        Set(ByVal Value As Double)
            ' The base NumericUpDown keeps Minimum <= Maximum and Value inside the range, so
            ' lowering the maximum here can also move Minimum and Value.
            MyBase.Maximum = CDec(Value)
        End Set
    End Property

    ''' <summary>
    ''' Mirrors Maximum. Reading MyMax may reload the maximum from the PLC; the value is then capped
    ''' to it and clamped to the same per-type ranges. T_SV1 and unlisted cases leave the minimum
    ''' unchanged.
    ''' </summary>
    Public Overloads Property Minimum() As Double
        Get
            Return (MyMin)
        End Get
        Set(ByVal Value As Double)
            ' Capping to the current maximum first keeps the base class from dragging Maximum down
            ' when a larger minimum is assigned.
            If Value > MyMax Then Value = MyMax
            Select Case Me.MyType
                Case Data_Type.WX, Data_Type.WY, Data_Type.WR, _
                Data_Type.WHR, Data_Type.WS, Data_Type.WL, Data_Type.DT, Data_Type.LW
                    Select Case Me.MyDtType
                        Case DT_Type.U
                            If Value < 0 Then
                                Value = 0
                            Else
                                MyMin = Value
                            End If
                            If Value > 65535 Then
                                MyMin = 65535
                                Exit Property
                            End If
                            MyMin = Value
                        Case DT_Type.S
                            If Value < -32768 Then
                                Value = -32768
                            Else
                                MyMin = Value
                            End If
                            If Value > 32767 Then
                                MyMin = 32767
                                Exit Property
                            End If
                            MyMin = Value
                        Case DT_Type.D
                            If Value < 0 Then
                                Value = 0
                            Else
                                MyMin = Value
                            End If
                            If Value > 4294967295 Then
                                MyMin = 4294967295
                                Exit Property
                            End If
                            MyMin = Value
                        Case DT_Type.L
                            If Value < -2147483648 Then
                                Value = -2147483648
                            Else
                                MyMin = Value
                            End If
                            If Value > 2147483647 Then
                                MyMin = 2147483647
                                Exit Property
                            End If
                            MyMin = Value
                        Case DT_Type.F
                            If Value < -3.4028234663852886E+38 Then
                                Value = -3.4028234663852886E+38
                            Else
                                MyMin = Value
                            End If
                            If Value > 3.4028234663852886E+38 Then
                                MyMin = 3.4028234663852886E+38
                                Exit Property
                            End If
                            MyMin = Value
                        Case DT_Type.DF
                            If Value < Double.MinValue Then
                                MyMin = Double.MinValue
                            Else
                                MyMin = Value
                            End If
                            If Value > Double.MaxValue Then
                                MyMin = Double.MaxValue
                                Exit Property
                            End If
                            MyMin = Value
                        Case DT_Type.ULng
                            If Value < 0 Then
                                Value = 0
                            Else
                                MyMin = Value
                            End If
                            If Value > 1.8446744073709552E+19 Then
                                MyMin = 1.8446744073709552E+19
                                Exit Property
                            End If
                            MyMin = Value
                        Case DT_Type.Lng
                            If Value < -9.223372036854776E+18 Then
                                Value = -9.223372036854776E+18
                            Else
                                MyMin = Value
                            End If
                            If Value > 9.223372036854776E+18 Then
                                MyMin = 9.223372036854776E+18
                                Exit Property
                            End If
                            MyMin = Value
                    End Select
                Case Data_Type.C_EV, Data_Type.C_SV, Data_Type.T_EV, Data_Type.T_SV
                    If Value < 0 Then
                        Value = 0
                    Else
                        MyMin = Value
                    End If
                    If Value > 65535 Then
                        MyMin = 65535
                        Exit Property
                    End If
                    MyMin = Value
                Case Data_Type.Max
                    If Value < Double.MinValue Then
                        MyMin = Double.MinValue
                    Else
                        MyMin = Value
                    End If
                    If Value > Double.MaxValue Then
                        MyMin = Double.MaxValue
                        Exit Property
                    End If
                    MyMin = Value
                Case Data_Type.T_SV1
                Case Data_Type.Min
                    If Value < Double.MinValue Then
                        MyMin = Double.MinValue
                    Else
                        MyMin = Value
                    End If
                    If Value > Double.MaxValue Then
                        MyMin = Double.MaxValue
                        Exit Property
                    End If
                    MyMin = Value
                Case Else
            End Select
        End Set
    End Property

    ''' <summary>
    ''' Same reload rule as MyMax, but the limit area starts at 847444. With AddrMaxMin = -1 and
    ''' Addr = 5, the read is at 847444 + 40 = 847484.
    ''' </summary>
    Private Property MyMin() As Double
        Get
            If PLC.Runing() = True Then
                Select Case Me.AddrMaxMin
                    Case -1
                        MyBase.Minimum = CDec(PLC.SaveBase.ReadDouble(847444 + (Me.Addr * 8)))
                    Case 0 To 65534
                        MyBase.Minimum = CDec(PLC.SaveBase.ReadDouble(847444 + (Me.AddrMaxMin * 8)))
                    Case Else
                End Select
            End If

            Return CDbl(MyBase.Minimum)
        End Get
        Set(ByVal Value As Double)
            MyBase.Minimum = CDec(Value)
        End Set
    End Property


    ''' <summary>
    ''' The left branch, which needs ClickEdit, and the right branch run the same steps.
    ''' PLC.NumKeyPad is one shared object, so every field it reads is set again before each
    ''' ShowDialog instead of relying on a previous caller.
    ''' </summary>
    Private Sub PLCNumericUpDown_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
        Try
            Select Case e.Button
                Case Windows.Forms.MouseButtons.Left
                    If MyClickEdit = True Then
                        ' Reading Maximum and Minimum here may reload them from the PLC first, so
                        ' the keypad starts from the stored limits.
                        With PLC.NumKeyPad
                            .MAX = Me.Maximum
                            .MIN = Me.Minimum
                            ' -1 is turned into the real slot, Addr, so the keypad gets a usable
                            ' index; -2 and explicit slots pass through unchanged.
                            Select Case Me.AddrMaxMin
                                Case -1
                                    .AddrMaxMin = Me.Addr
                                Case Else
                                    .AddrMaxMin = Me.AddrMaxMin
                            End Select

                            .DtType = Me.DTType
                            .Float_Num = Me.DecimalPlaces
                            .MaxDifferent = MyMaxDifferent
                            ' The current value goes to the keypad formatted to the control's
                            ' DecimalPlaces.
                            .SourceValue = Module1.FormatDbl(Me.Value, Me.DecimalPlaces)
                            ' ShowDialog blocks until the keypad closes, and only an OK result
                            ' changes anything.
                            If .ShowDialog = Windows.Forms.DialogResult.OK Then
                                MyChange = True
                                ' Limits are written back only for an explicit slot; for -1 and -2
                                ' the keypad's MAX and MIN are discarded. Maximum goes before
                                ' Minimum because each setter clamps against the other. With the
                                ' PLC stopped and range 0..100, a keypad result of 200..300 sets
                                ' Maximum to 300 and then Minimum to 200. In the reverse order,
                                ' Minimum would be capped at 100.
                                Select Case Me.AddrMaxMin
                                    Case 0 To 65534
                                        Me.Maximum = .MAX
                                        Me.Minimum = .MIN
                                    Case Else

                                End Select
                                ' An output outside the current range makes the base Value setter
                                ' throw; the Catch below reports it and DataUpdate is not raised.
                                Me.Value = .Numoutput
                                ' Raised after Value is set, so handlers that read the control see
                                ' the new value.
                                OnDataUpdate(.Numoutput)
                            End If
                        End With
                    End If
                ' The right button opens the keypad even when ClickEdit is False.
                Case Windows.Forms.MouseButtons.Right
                    With PLC.NumKeyPad
                        .MAX = Me.Maximum
                        .MIN = Me.Minimum
                        Select Case Me.AddrMaxMin
                            Case -1
                                .AddrMaxMin = Me.Addr
                            Case Else
                                .AddrMaxMin = Me.AddrMaxMin
                        End Select
                        .DtType = Me.DTType
                        .Float_Num = Me.DecimalPlaces
                        .MaxDifferent = MyMaxDifferent
                        .SourceValue = Module1.FormatDbl(Me.Value, Me.DecimalPlaces)
                        If .ShowDialog = Windows.Forms.DialogResult.OK Then
                            MyChange = True
                            Select Case Me.AddrMaxMin
                                Case 0 To 65534
                                    Me.Maximum = .MAX
                                    Me.Minimum = .MIN
                                Case Else
                            End Select
                            Me.Value = .Numoutput
                            OnDataUpdate(.Numoutput)
                        End If
                    End With
                Case Else
            End Select
        Catch ex As Exception
            ' Exceptions from the keypad or the PLC reads are shown in a message box instead of
            ' leaving the mouse event handler.
            MsgBox(ex.ToString)
        Finally
            ' Runs on every path, so MyChange is False again once the handler returns, even after
            ' an error or a cancelled dialog.
            MyChange = False
        End Try
    End Sub

  
End Class
