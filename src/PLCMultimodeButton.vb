' Turns a Windows Forms button into a writer for one PLC data word, DT(Addr).U, handling six
' SetType modes: write a constant, step up or down once per click, step repeatedly while the left
' button is held, or sweep up and down between MinNum and MaxNum while held. Read is the sync
' point: it refreshes Enabled from the PLC manual flag, the user level and EEnabled, clamps the
' register, and loads the unscaled value into Myvalue, which every stepping path adds to or
' subtracts from. Click handles the one-shot modes, MouseDown makes the first held step and starts
' Timer1, Timer1 hands over to the repeating Timer2, and MouseUp or LostFocus stop both timers. A
' middle click by a high enough user opens a dialog that saves a remark for the address through
' the IO repository and then raises UpdateRemarks.
Imports System.ComponentModel
Imports Kintai.Repositories

Public Class PLCMultimodeButton
    Inherits Button
    ''' <summary>
    ''' 图片显示编号
    ''' </summary>
    Private MyImageKeyNum As UShort = 0
    ''' <summary>
    ''' Setting this also moves ImageIndex at once. MouseDown shows ImageKeyNum + 1, and MouseUp or
    ''' LostFocus go back to ImageKeyNum, so with ImageKeyNum 2 the button shows image 2 at rest and
    ''' image 3 while pressed.
    ''' </summary>
    <CategoryAttribute("PLC"), BrowsableAttribute(True), DescriptionAttribute("图像列表位置")>
    Property ImageKeyNum() As UShort
        Get
            Return MyImageKeyNum
        End Get
        Set(ByVal value As UShort)
            MyImageKeyNum = value
            Me.ImageIndex = MyImageKeyNum
        End Set
    End Property

    ''' <summary>
    ''' 地址
    ''' </summary>
    Private Myaddr As UShort = 0
    ''' <summary>
    ''' The stored address is whatever BitAddrChecked returns for the value and the Type current at
    ''' that moment. Changing Type later does not re-run the check, so the check only sees Type as
    ''' it was when Addr was assigned.
    ''' </summary>
    <CategoryAttribute("PLC"), BrowsableAttribute(True), DescriptionAttribute("地址")>
    Property Addr() As UShort
        Get
            Return Myaddr
        End Get
        Set(ByVal value As UShort)
            Myaddr = BitAddrChecked(value, MyType)
        End Set
    End Property

    ''' <summary>
    ''' 权限
    ''' </summary>
    Private MyUser As Module1._User = _User.操作员
    ''' <summary>
    ''' Minimum user level: Read keeps the button enabled only while the current User compares
    ''' greater than or equal to this value.
    ''' </summary>
    <CategoryAttribute("PLC"), BrowsableAttribute(True), DescriptionAttribute("操作用户")>
    Property UserNum() As Module1._User
        Get
            Return MyUser
        End Get
        Set(ByVal value As Module1._User)
            MyUser = value
        End Set
    End Property

    ''' <summary>
    ''' 手动状态下运行
    ''' </summary>
    Private man As Boolean = True
    ''' <summary>
    ''' When False, Read ignores the PLC manual flag. When True, the button is enabled only if
    ''' PLC.Manual(ManualNum) is set, together with the other Read conditions.
    ''' </summary>
    <CategoryAttribute("PLC"), BrowsableAttribute(True), DescriptionAttribute("手动状态下运行")>
    Property Manual() As Boolean
        Get
            Return man
        End Get
        Set(ByVal value As Boolean)
            man = value
        End Set
    End Property

    ''' <summary>
    ''' 手动编号
    ''' </summary>
    Private MyManualNum As Integer = 0
    ''' <summary>
    ''' Index passed to PLC.Manual in Read; it has no effect while Manual is False.
    ''' </summary>
    <CategoryAttribute("PLC"), BrowsableAttribute(True), DescriptionAttribute("手动编号")>
    Property ManualNum() As Integer
        Get
            Return MyManualNum
        End Get
        Set(ByVal value As Integer)
            MyManualNum = value
        End Set
    End Property

    ''' <summary>
    ''' 是否确认
    ''' </summary>
    Private MyAffirm As Boolean = False
    ''' <summary>
    ''' Applies only to the Click path: with Affirm on, Cancel in the OK/Cancel box stops the
    ''' constant write or the single step. The hold and sweep modes started from MouseDown run
    ''' without asking.
    ''' </summary>
    <CategoryAttribute("PLC"), BrowsableAttribute(True), DescriptionAttribute("确认通知")>
    Property Affirm() As Boolean
        Get
            Return MyAffirm
        End Get
        Set(ByVal value As Boolean)
            MyAffirm = value
        End Set
    End Property

    ''' <summary>
    ''' 确认通知信息
    ''' </summary>
    Private MyAffirmStr As String = "是否确认"
    ''' <summary>
    ''' Text of that confirmation box; its caption is fixed in Click.
    ''' </summary>
    <CategoryAttribute("PLC"), BrowsableAttribute(True), DescriptionAttribute("确认通知信息"), Localizable(True)>
    Property AffirmStr() As String
        Get
            Return MyAffirmStr
        End Get
        Set(ByVal value As String)
            MyAffirmStr = value
        End Set
    End Property

    ''' <summary>
    ''' 数据类型
    ''' </summary>
    Private MyType As Module1.Data_Type = Module1.Data_Type.DT
    ''' <summary>
    ''' Selects the record type for remark lookups and the dialog title. Every value write in this
    ''' class goes to DT(Addr) whatever this is set to.
    ''' </summary>
    <CategoryAttribute("PLC"), BrowsableAttribute(True), DescriptionAttribute("类型")>
    Property Type() As Module1.Data_Type
        Get
            Return MyType
        End Get
        Set(ByVal value As Module1.Data_Type)
            MyType = value
        End Set
    End Property

    ''' <summary>
    ''' 地址取反
    ''' </summary>
    Private MyReverse As Boolean = False

    ''' <summary>
    ''' On时显示文本
    ''' </summary>
    Private MyOnShowText As String

    ''' <summary>
    ''' Off时显示文本
    ''' </summary>
    Private MyOffShowText As String

    ''' <summary>
    ''' On/Off时颜色 默认黄色
    ''' </summary>
    Private MyOnColor As Color = Color.Yellow
    ''' <summary>
    ''' Resting back colour, restored by MouseUp and LostFocus after MouseDown has switched to
    ''' MyOnColor.
    ''' </summary>
    Private MyOffColor As Color = SystemColors.Control

    ''' <summary>
    ''' 小数点 默认0位
    ''' </summary>
    Private MyDecimalPlaces As UShort = 0


    ''' <summary>
    ''' Per-mode operand: the constant in the constant mode, otherwise the step added or subtracted
    ''' on each click or timer tick.
    ''' </summary>
    Private MyData1 As UShort = 0
    Private MyFrequency As UShort = 1 '频率 '单位:s 递增或者递减频率 达到最大或者最小时的时间间隔
    Private MyMax As UShort = 100 '最大值
    Private MyMin As UShort = 0 '最小值
    ''' <summary>
    ''' Values below 1 are raised to 1 on the next press and stored back, so Lag 0 behaves as 1
    ''' second and then reads back as 1.
    ''' </summary>
    Private MyLag As UShort = 1 '滞后时间 单位:s
    ''' <summary>
    ''' Seconds between repeated steps while a hold mode runs; a value below 1 is likewise raised to
    ''' 1 when Timer1 fires.
    ''' </summary>
    Private MySpeed As UShort = 1
    ''' <summary>
    ''' Last known unscaled value of DT(Addr). Read loads it and each step updates it, so steps
    ''' build on it rather than on a fresh register read. Example: after Read sees 250 with
    ''' DecimalPlaces 1, Myvalue is 25, and an increment of 5 writes 300.
    ''' </summary>
    Private Myvalue As UShort = 0


    ''' <summary>
    ''' Timer1 covers the delay after a press: Lag seconds in the hold modes, about 1 ms in the
    ''' sweep mode. Timer2 does the repeated stepping. These are Windows Forms timers, so their
    ''' ticks run on the UI thread between the mouse handlers, and intervals are in milliseconds.
    ''' </summary>
    Private Timer1 As Timer = New Timer
    Private Timer2 As Timer = New Timer
    ''' <summary>
    ''' 循环时增加或减少标志
    ''' </summary>
    Private temp As Boolean

    ''' <summary>
    ''' 外部控制
    ''' </summary>
    Private MyEnabled As Boolean = True
    ''' <summary>
    ''' ANDed into Enabled by Read. Changing it has no visible effect until the next Read while
    ''' PLCRun is True.
    ''' </summary>
    <CategoryAttribute("PLC"), BrowsableAttribute(True), DescriptionAttribute("外部控制")>
    Property EEnabled() As Boolean
        Get
            Return MyEnabled
        End Get
        Set(ByVal value As Boolean)
            MyEnabled = value
        End Set
    End Property

    ''' <summary>
    ''' Empty until first read. The getter then fills it from Name, so if Name is still empty it
    ''' stays empty and is derived again on the next read. The setter ignores Nothing.
    ''' </summary>
    Private MyLogName As String = ""
    <CategoryAttribute("PLC"), BrowsableAttribute(True), DescriptionAttribute("记录Log时的名称"), Localizable(True)>
    Public Property LogName() As String
        Get
            If MyLogName = "" Then
                MyLogName = CType(Me.Name.Clone, String)
            End If
            Return MyLogName
        End Get
        Set(ByVal value As String)
            If IsNothing(value) = False Then
                If MyLogName <> value Then
                    MyLogName = value
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Raised with this button as sender after the remarks dialog is confirmed and RemarksUpdate
    ''' has returned.
    ''' </summary>
    Public Event UpdateRemarks(ByVal sender As Object)  '定义Class得事件然后提供给外部访问
    Private Sub OnUpdateRemarks(ByVal sender As Object) '这个函数的唯一功能就是做一个触发程序
        RaiseEvent UpdateRemarks(sender)
    End Sub


    ''' <summary>
    ''' The control starts on image ImageKeyNum, takes no tab stop and no anchoring. The timer
    ''' handlers are attached once here, so later code only calls Start and Stop.
    ''' </summary>
    Sub New()
        MyBase.ImageIndex = MyImageKeyNum
        '不继承容器可用大小
        Me.Anchor = AnchorStyles.None
        Me.TabStop = False
        AddHandler Timer1.Tick, AddressOf Timer1_Tick
        AddHandler Timer2.Tick, AddressOf Timer2_Tick
    End Sub


    ''' <summary>
    ''' Handles the one-shot modes; the three modes started from MouseDown have no case here. The
    ''' constant mode neither reads nor updates Myvalue and does not apply MaxNum or MinNum.
    ''' </summary>
    Private Sub Me_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Click
        If MyAffirm Then
            ' Only Cancel aborts. Closing the box with its window button also returns Cancel.
            Select Case MessageBox.Show(MyAffirmStr, "Yes or No", MessageBoxButtons.OKCancel, MessageBoxIcon.Question)
                Case DialogResult.Cancel
                    Exit Sub
            End Select
        End If
        Select Case MySetType
            Case _MulitiSetType.写入常数
                ' The log entry records the user, LogName, address, the register value before the
                ' write and the scaled new value, so it is built before DT(Addr) is changed.
                AddLog(LoginName & "将地址[" & LogName & "]" & Addr & "的值由" & DT(Addr).U & "设置为" & MyData1 * 10 ^ DecimalPlaces, ProgramNum)
                ' DecimalPlaces is a count of digits. The register holds the value times
                ' 10 ^ DecimalPlaces, so Data1 50 with DecimalPlaces 1 writes 500.
                ' This mode does not change Myvalue; the next Read picks up the new register
                ' value.
                DT(Addr).U = MyData1 * 10 ^ DecimalPlaces
            Case _MulitiSetType.递加
                ' The test is strict, but when Myvalue + Data1 equals MaxNum the else branch
                ' writes MaxNum anyway, giving the same result. Example: MaxNum 100, Myvalue 95,
                ' Data1 10 gives 105, which fails the test, so 100 is written.
                If MyMax > (Myvalue + MyData1) Then
                    AddLog(LoginName & "将地址[" & LogName & "]" & Addr & "的值由" & DT(Addr).U & "设置为" & (Myvalue + MyData1) * 10 ^ DecimalPlaces, ProgramNum)
                    DT(Addr).U = (Myvalue + MyData1) * 10 ^ DecimalPlaces
                    Myvalue = Myvalue + MyData1
                Else
                    AddLog(LoginName & "将地址[" & LogName & "]" & Addr & "的值由" & DT(Addr).U & "设置为" & MyMax * 10 ^ DecimalPlaces, ProgramNum)
                    DT(Addr).U = MyMax * 10 ^ DecimalPlaces
                    Myvalue = MyMax
                End If
            Case _MulitiSetType.递减
                ' Myvalue >= Data1 is tested first, and AndAlso skips the unsigned subtraction
                ' otherwise, so it is never formed below zero. Example: Myvalue 3, Data1 5 fails
                ' the first test and MinNum is written; Myvalue 30, Data1 5, MinNum 20 writes 25.
                If Myvalue >= MyData1 AndAlso MyMin < (Myvalue - MyData1) Then
                    AddLog(LoginName & "将地址[" & LogName & "]" & Addr & "的值由" & DT(Addr).U & "设置为" & (Myvalue - MyData1) * 10 ^ DecimalPlaces, ProgramNum)
                    DT(Addr).U = (Myvalue - MyData1) * 10 ^ DecimalPlaces
                    Myvalue = Myvalue - MyData1
                Else
                    AddLog(LoginName & "将地址[" & LogName & "]" & Addr & "的值由" & DT(Addr).U & "设置为" & MyMin * 10 ^ DecimalPlaces, ProgramNum)
                    DT(Addr).U = MyMin * 10 ^ DecimalPlaces
                    Myvalue = MyMin
                End If
        End Select
    End Sub

    '鼠标按下
    Private Sub KVMultimodeButton_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        ' The On text, colour and image ImageKeyNum + 1 are shown for any mouse button, including
        ' the middle click that opens the remarks dialog.
        Me.Text = MyOnShowText
        If Me.BackColor <> MyOnColor Then
            Me.BackColor = MyOnColor
        End If
        MyBase.ImageIndex = MyImageKeyNum + 1
        ' Only the left button steps. The first step is written and logged at once; the later
        ' steps from Timer2 are written without logging.
        If e.Button = Windows.Forms.MouseButtons.Left Then
            Select Case MySetType
                Case _MulitiSetType.按住时递加
                    If MyMax > (Myvalue + MyData1) Then
                        AddLog(LoginName & "将地址[" & LogName & "]" & Addr & "的值由" & DT(Addr).U & "设置为" & (Myvalue + MyData1) * 10 ^ DecimalPlaces, ProgramNum)
                        DT(Addr).U = (Myvalue + MyData1) * 10 ^ DecimalPlaces
                        Myvalue = Myvalue + MyData1
                    Else
                        AddLog(LoginName & "将地址[" & LogName & "]" & Addr & "的值由" & DT(Addr).U & "设置为" & MyMax * 10 ^ DecimalPlaces, ProgramNum)
                        DT(Addr).U = MyMax * 10 ^ DecimalPlaces
                        Myvalue = MyMax
                    End If

                    ' Windows Forms timers reject an interval below 1, and Lag * 1000 with Lag 0
                    ' would be 0, so Lag is raised to 1 and stored back.
                    If MyLag < 1 Then MyLag = 1
                    ' Example: Lag 2, Speed 1, Data1 5, Myvalue 10. The press writes 15, after 2 s
                    ' Timer1 arms Timer2, and then 20, 25 and so on follow each second until
                    ' release, with MaxNum rewritten on each tick once it is reached.
                    Timer1.Interval = MyLag * 1000
                    Timer1.Start()
                Case _MulitiSetType.按住时递减
                    If Myvalue >= MyData1 AndAlso MyMin < (Myvalue - MyData1) Then
                        AddLog(LoginName & "将地址[" & LogName & "]" & Addr & "的值由" & DT(Addr).U & "设置为" & (Myvalue - MyData1) * 10 ^ DecimalPlaces, ProgramNum)
                        DT(Addr).U = (Myvalue - MyData1) * 10 ^ DecimalPlaces
                        Myvalue = Myvalue - MyData1
                    Else
                        AddLog(LoginName & "将地址[" & LogName & "]" & Addr & "的值由" & DT(Addr).U & "设置为" & MyMin * 10 ^ DecimalPlaces, ProgramNum)
                        DT(Addr).U = MyMin * 10 ^ DecimalPlaces
                        Myvalue = MyMin
                    End If

                    If MyLag < 1 Then MyLag = 1
                    Timer1.Interval = MyLag * 1000
                    Timer1.Start()
                ' The sweep makes no write on the press itself. Timer1 fires after about 1 ms and
                ' starts Timer2 at Frequency seconds per step.
                Case _MulitiSetType.周期循环

                    Timer1.Interval = 1
                    Timer1.Start()

            End Select
        End If
    End Sub
    '鼠标弹起
    Private Sub KVMultimodeButton_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        ' Release restores the Off text, colour and image for every mode. In the held modes it
        ' stops both timers, since either one may be running.
        Me.Text = MyOffShowText
        If Me.BackColor <> MyOffColor Then
            Me.BackColor = MyOffColor
        End If
        MyBase.ImageIndex = MyImageKeyNum
        Select Case MySetType
            Case _MulitiSetType.按住时递加, _MulitiSetType.按住时递减, _MulitiSetType.周期循环
                Timer1.Stop()
                Timer2.Stop()
        End Select
    End Sub
    ''' <summary>
    ''' Mirrors MouseUp, so a hold or sweep does not keep writing if focus moves away before the
    ''' button is released.
    ''' </summary>
    Private Sub PLCMultimodeButton_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LostFocus
        Me.Text = MyOffShowText
        If Me.BackColor <> MyOffColor Then
            Me.BackColor = MyOffColor
        End If
        MyBase.ImageIndex = MyImageKeyNum

        Select Case MySetType
            Case _MulitiSetType.按住时递加, _MulitiSetType.按住时递减, _MulitiSetType.周期循环
                Timer1.Stop()
                Timer2.Stop()
        End Select
    End Sub

    '第1个定时器 到时停止 到时开始第2个定时器
    Private Sub Timer1_Tick()
        ' Timer1 is one-shot: it stops itself and hands the repetition to Timer2. If SetType was
        ' changed to a mode with no case here, nothing further starts.
        Timer1.Stop()
        Select Case MySetType
            Case _MulitiSetType.按住时递加, _MulitiSetType.按住时递减
                If MySpeed < 1 Then MySpeed = 1
                ' Speed 0 is raised to 1 s and stored back, for the same zero-interval reason as
                ' Lag.
                Timer2.Interval = MySpeed * 1000
                Timer2.Start()
            Case _MulitiSetType.周期循环
                If MyFrequency < 1 Then MyFrequency = 1
                ' Each sweep starts upward: temp False means increase and True means decrease, and
                ' Timer2 flips it at each end.
                temp = False
                Timer2.Interval = MyFrequency * 1000
                Timer2.Start()
        End Select
    End Sub
    ''' <summary>
    ''' 用于按钮按下后一秒之后连续快速增加
    ''' </summary>
    Private Sub Timer2_Tick()
        ' Each tick stops Timer2, writes one step and restarts it, so steps stay Speed or
        ' Frequency seconds apart. A tick under a mode with no case leaves Timer2 stopped.
        Timer2.Stop()

        Select Case MySetType
            Case _MulitiSetType.按住时递加
                If MyMax > (Myvalue + MyData1) Then
                    DT(Addr).U = (Myvalue + MyData1) * 10 ^ DecimalPlaces
                    Myvalue = Myvalue + MyData1
                    Timer2.Start()
                Else
                    DT(Addr).U = MyMax * 10 ^ DecimalPlaces
                    Myvalue = MyMax
                    Timer2.Start()
                End If

            Case _MulitiSetType.按住时递减
                If Myvalue >= MyData1 AndAlso MyMin < (Myvalue - MyData1) Then
                    DT(Addr).U = (Myvalue - MyData1) * 10 ^ DecimalPlaces
                    Myvalue = Myvalue - MyData1
                    Timer2.Start()
                Else
                    DT(Addr).U = MyMin * 10 ^ DecimalPlaces
                    Myvalue = MyMin
                    Timer2.Start()
                End If

            ' Worked sweep with MinNum 0, MaxNum 10, Data1 4 from Myvalue 0: 4, 8, then 12 fails
            ' the test, so 10 is written and temp turns True. Down: 6, 2, then 2 < 4, so 0 is
            ' written and temp turns False, and 4 follows again.
            Case _MulitiSetType.周期循环
                If temp = False Then
                    If MyMax > (Myvalue + MyData1) Then
                        DT(Addr).U = (Myvalue + MyData1) * 10 ^ DecimalPlaces
                        Myvalue = Myvalue + MyData1
                        Timer2.Start()
                    Else
                        DT(Addr).U = MyMax * 10 ^ DecimalPlaces
                        Myvalue = MyMax
                        temp = True
                        Timer2.Start()
                    End If
                Else
                    If Myvalue >= MyData1 AndAlso MyMin < (Myvalue - MyData1) Then
                        DT(Addr).U = (Myvalue - MyData1) * 10 ^ DecimalPlaces
                        Myvalue = Myvalue - MyData1
                        Timer2.Start()
                    Else
                        DT(Addr).U = MyMin * 10 ^ DecimalPlaces
                        Myvalue = MyMin
                        temp = False
                        Timer2.Start()
                    End If
                End If
        End Select

    End Sub

    ''' <summary>
    ''' 刷新使能状态
    ''' </summary>
    Public Sub Read()
        ' Nothing is refreshed while PLCRun is False, so Enabled and Myvalue keep their last
        ' values.
        If PLCRun Then
            ' With Manual False the PLC manual flag drops out of the test; otherwise all three
            ' parts must hold. Example: Manual True with PLC.Manual(ManualNum) False keeps the
            ' button disabled whatever the user level.
            Me.Enabled = (PLC.Manual(MyManualNum) Or man = False) And MyEnabled And (User >= MyUser)
            ' Read also writes back to the register. A register value outside MinNum..MaxNum after
            ' scaling is pulled to the nearest limit in the PLC itself. Example: DecimalPlaces 1,
            ' MaxNum 100, register 1230 reads as 123 and is rewritten to 1000.
            If DT(Myaddr).U / 10 ^ DecimalPlaces > MyMax Then
                DT(Myaddr).U = MyMax * 10 ^ DecimalPlaces
            End If
            If DT(Myaddr).U / 10 ^ DecimalPlaces < MyMin Then
                DT(Myaddr).U = MyMin * 10 ^ DecimalPlaces
            End If
            ' This value is the base for the next click or timer step. If Read has not run since
            ' the register changed elsewhere, the next step starts from the older Myvalue.
            Myvalue = DT(Myaddr).U / 10 ^ DecimalPlaces
        End If
    End Sub

    ''' <summary>
    ''' 按钮选择类型
    ''' </summary>
    Private MySetType As _MulitiSetType
    ''' <summary>
    ''' On颜色
    ''' </summary>
    <CategoryAttribute("PLC"), BrowsableAttribute(True), DescriptionAttribute("On颜色")>
    Property OnColor() As Color
        Get
            Return MyOnColor
        End Get
        Set(ByVal value As Color)
            MyOnColor = value
        End Set
    End Property

    ''' <summary>
    ''' Off颜色
    ''' </summary>
    <CategoryAttribute("PLC"), BrowsableAttribute(True), DescriptionAttribute("Off颜色")>
    Property OffColor() As Color
        Get
            Return MyOffColor
        End Get
        Set(ByVal value As Color)
            MyOffColor = value
            ' Unlike OnColor, setting OffColor also repaints the button at once, because the Off
            ' colour is the resting state.
            Me.BackColor = MyOffColor
        End Set
    End Property

    ''' <summary>
    ''' 按钮选择类型
    ''' </summary>
    <CategoryAttribute("PLC"), BrowsableAttribute(True), DescriptionAttribute("设置按钮类型")>
    Property SetType() As _MulitiSetType
        Get
            Return MySetType
        End Get
        Set(ByVal value As _MulitiSetType)
            ' Every handler and tick reads the mode afresh, so a change while a timer runs alters
            ' what the next tick does.
            MySetType = value
        End Set
    End Property

    ''' <summary>
    ''' On显示文本
    ''' </summary>
    <CategoryAttribute("PLC"), BrowsableAttribute(True), DescriptionAttribute("On显示文本")>
    Property OnShowText() As String
        Get
            Return MyOnShowText
        End Get
        Set(ByVal value As String)
            MyOnShowText = value
        End Set
    End Property


    ''' <summary>
    ''' Off显示文本
    ''' </summary>
    <CategoryAttribute("PLC"), BrowsableAttribute(True), DescriptionAttribute("Off显示文本")>
    Property OffShowText() As String
        Get
            Return MyOffShowText
        End Get
        Set(ByVal value As String)
            MyOffShowText = value
            ' Setting OffShowText also sets Text, so the resting label shows immediately;
            ' OnShowText appears only while a mouse button is down.
            Me.Text = MyOffShowText
        End Set
    End Property

    ''' <summary>
    ''' 小数点 默认0位
    ''' </summary>
    <CategoryAttribute("PLC"), BrowsableAttribute(True), DescriptionAttribute("小数点")>
    Property DecimalPlaces() As UShort
        Get
            Return MyDecimalPlaces
        End Get
        Set(ByVal value As UShort)
            ' Scale exponent for every register access in this class: writes multiply by 10 ^
            ' DecimalPlaces and Read divides by it.
            MyDecimalPlaces = value
        End Set
    End Property

    <CategoryAttribute("PLC"), BrowsableAttribute(True), DescriptionAttribute("输入最大值")>
    Property MaxNum() As UShort
        Get
            Return MyMax
        End Get
        Set(ByVal value As UShort)
            ' Accepted only when not below MinNum; a smaller value leaves MaxNum unchanged.
            If value >= MyMin Then MyMax = value Else value = MyMin
        End Set
    End Property

    <CategoryAttribute("PLC"), BrowsableAttribute(True), DescriptionAttribute("输人最小值")>
    Property MinNum() As Double
        Get
            Return MyMin
        End Get
        Set(ByVal value As Double)
            ' The value is clamped into 0 through MaxNum before being stored in the unsigned
            ' field. Example: with MaxNum 100, 150 stores 100 and -5 stores 0.
            If value > MyMax Then value = MyMax
            If value < 0 Then
                MyMin = 0
            Else
                MyMin = value
            End If
        End Set
    End Property

    <CategoryAttribute("PLC"), BrowsableAttribute(True), DescriptionAttribute("滞后时间 单位:s")>
    Property Lag() As UShort
        Get
            Return MyLag
        End Get
        Set(ByVal value As UShort)
            MyLag = value
        End Set
    End Property

    <CategoryAttribute("PLC"), BrowsableAttribute(True), DescriptionAttribute("递加或递减速度 单位:s")>
    Property Speed() As UShort
        Get
            Return MySpeed
        End Get
        Set(ByVal value As UShort)
            MySpeed = value
        End Set
    End Property


    <CategoryAttribute("PLC"), BrowsableAttribute(True), DescriptionAttribute("频率 单位:s")>
    Property Frequency() As UShort
        Get
            Return MyFrequency
        End Get
        Set(ByVal value As UShort)
            MyFrequency = value
        End Set
    End Property

    <CategoryAttribute("PLC"), BrowsableAttribute(True), DescriptionAttribute("0.写入常数_设置常数  1.递加_递加值  2.递减_递减值  3.按住时递加_递加值  4.按住时递减_递减值  5.周期循环_递加减值")>
    Property Data1() As UShort
        Get
            Return MyData1
        End Get
        Set(ByVal value As UShort)
            MyData1 = value
        End Set
    End Property

#Region "修改备注"
    ''' <summary>
    ''' 显示窗口修改备注说明
    ''' </summary>
    Private Sub PLCMultimodeButton_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        ' Remarks editing needs User at least 工程 and reacts only to the middle button; any other
        ' case does nothing here.
        If PLC.User < _User.工程 Then Exit Sub
        If e.Button = MouseButtons.Middle Then
            ' One dialog per middle click, prefilled with the stored remark and explanation for
            ' Type and Addr, and disposed after the Select whatever the result.
            Dim frm As RemarksEditForm = New RemarksEditForm
            frm.Remarks = PLC.IO_db.Remarks(Type, Addr)
            frm.Explain = PLC.IO_db.Explain(Type, Addr)
            ' Addresses are zero-padded to three digits for most types and to five for DT, so Addr
            ' 7 shows as 007 or 00007. A Type with no case here, T_SV1 among them, opens no
            ' dialog.
            Select Case Type
                Case Module1.Data_Type.WX
                    frm.Text = "修改 " & Format(Addr, "000") & " 备注"
                    If frm.ShowDialog = DialogResult.OK Then
                        ' The save happens only on OK, and the event follows the save so listeners
                        ' read the updated remark.
                        RemarksUpdate(frm.Remarks, frm.Explain)
                        OnUpdateRemarks(Me)
                    End If
                Case Module1.Data_Type.WY
                    frm.Text = "修改 " & Format(Addr, "000") & " 备注"
                    If frm.ShowDialog = DialogResult.OK Then
                        RemarksUpdate(frm.Remarks, frm.Explain)
                        OnUpdateRemarks(Me)
                    End If
                Case Module1.Data_Type.WR
                    frm.Text = "修改 " & Format(Addr, "000") & " 备注"
                    If frm.ShowDialog = DialogResult.OK Then
                        RemarksUpdate(frm.Remarks, frm.Explain)
                        OnUpdateRemarks(Me)
                    End If
                Case Module1.Data_Type.WHR
                    frm.Text = "修改 " & Format(Addr, "000") & " 备注"
                    If frm.ShowDialog = DialogResult.OK Then
                        RemarksUpdate(frm.Remarks, frm.Explain)
                        OnUpdateRemarks(Me)
                    End If
                Case Module1.Data_Type.WS
                    frm.Text = "修改 " & Format(Addr, "000") & " 备注"
                    If frm.ShowDialog = DialogResult.OK Then
                        RemarksUpdate(frm.Remarks, frm.Explain)
                        OnUpdateRemarks(Me)
                    End If
                Case Module1.Data_Type.T_SV
                    frm.Text = "修改设定时间 " & Format(Addr, "000") & " 备注"
                    If frm.ShowDialog = DialogResult.OK Then
                        RemarksUpdate(frm.Remarks, frm.Explain)
                        OnUpdateRemarks(Me)
                    End If
                Case Module1.Data_Type.T_EV
                    frm.Text = "修改计频率 " & Format(Addr, "000") & " 备注"
                    If frm.ShowDialog = DialogResult.OK Then
                        RemarksUpdate(frm.Remarks, frm.Explain)
                        OnUpdateRemarks(Me)
                    End If
                Case Module1.Data_Type.C_SV
                    frm.Text = "修改设定次数 " & Format(Addr, "000") & " 备注"
                    If frm.ShowDialog = DialogResult.OK Then
                        RemarksUpdate(frm.Remarks, frm.Explain)
                        OnUpdateRemarks(Me)
                    End If
                Case Module1.Data_Type.C_EV
                    frm.Text = "修改计次数 " & Format(Addr, "000") & " 备注"
                    If frm.ShowDialog = DialogResult.OK Then
                        RemarksUpdate(frm.Remarks, frm.Explain)
                        OnUpdateRemarks(Me)
                    End If
                Case Module1.Data_Type.DT
                    frm.Text = "修改  " & Format(Addr, "00000") & " 备注"
                    If frm.ShowDialog = DialogResult.OK Then
                        RemarksUpdate(frm.Remarks, frm.Explain)
                        OnUpdateRemarks(Me)
                    End If
                Case Module1.Data_Type.WL
                    frm.Text = "修改 " & Format(Addr, "000") & " 备注"
                    If frm.ShowDialog = DialogResult.OK Then
                        RemarksUpdate(frm.Remarks, frm.Explain)
                        OnUpdateRemarks(Me)
                    End If
                Case Module1.Data_Type.LW
                    frm.Text = "修改 " & Format(Addr, "000") & " 备注"
                    If frm.ShowDialog = DialogResult.OK Then
                        RemarksUpdate(frm.Remarks, frm.Explain)
                        OnUpdateRemarks(Me)
                    End If
            End Select
            frm.Dispose()

        End If
    End Sub

    ''' <summary>
    ''' Saves one remark and explanation for the current Type and Addr in the current language,
    ''' updating an existing row or adding one.
    ''' </summary>
    Friend Sub RemarksUpdate(ByVal Remarks As String, ByVal Explain As String)
        Try

            ' Each data type maps to one record type string: WX to X, WY to Y, WR to R, WHR to HR,
            ' WS to S, WL to L, DT to DT, LW to LW, the T types to T and the C types to CT. The T
            ' and C groups share one row per address, so a remark edited through T_SV also appears
            ' for T_EV at that address.
            Select Case Type
                Case Module1.Data_Type.WX
                    ' The address is copied to a local so the query lambda captures a fixed value.
                    Dim va As UShort = Addr
                    ' The async query is waited on with Result. Matches are ordered by Addr and
                    ' only the first is changed; any others with the same address and type are
                    ' left as they are.
                    Dim TL = PLC.IO_db._repository.GetListAsync(Of Io_row)(Function(s) s.Addr = va AndAlso s.Type = Module1.Bit_Type.X.ToString, 0, 50).Result.Item1.OrderBy(Function(s) s.Addr).ToList
                    ' English edits R_EN and E_EN, and any other language edits R_CN and E_CN, so
                    ' the other language's text on the row is kept.
                    Select Case SysLanguage
                        Case Language.LanguageEnum.英文
                            If TL.Count > 0 Then
                                TL(0).R_EN = Remarks
                                TL(0).E_EN = Explain
                                PLC.IO_db._repository.UpdateAsync(Of Io_row)(TL(0)).Wait()
                            Else
                                ' With no existing row, Add gets Remarks and Explain in the
                                ' positions for the current language and empty strings in the
                                ' other two; the non-English branch below swaps those positions.
                                PLC.IO_db.Add(va, Module1.Bit_Type.X.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If TL.Count > 0 Then
                                TL(0).R_CN = Remarks
                                TL(0).E_CN = Explain
                                PLC.IO_db._repository.UpdateAsync(Of Io_row)(TL(0)).Wait()
                            Else
                                PLC.IO_db.Add(va, Module1.Bit_Type.X.ToString, Remarks, "", Explain, "")
                            End If
                    End Select
                Case Module1.Data_Type.WY
                    Dim va As UShort = Addr
                    Dim TL = PLC.IO_db._repository.GetListAsync(Of Io_row)(Function(s) s.Addr = va AndAlso s.Type = Module1.Bit_Type.Y.ToString, 0, 50).Result.Item1.OrderBy(Function(s) s.Addr).ToList
                    Select Case SysLanguage
                        Case Language.LanguageEnum.英文
                            If TL.Count > 0 Then
                                TL(0).R_EN = Remarks
                                TL(0).E_EN = Explain
                                PLC.IO_db._repository.UpdateAsync(Of Io_row)(TL(0)).Wait()
                            Else
                                PLC.IO_db.Add(va, Module1.Bit_Type.Y.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If TL.Count > 0 Then
                                TL(0).R_CN = Remarks
                                TL(0).E_CN = Explain
                                PLC.IO_db._repository.UpdateAsync(Of Io_row)(TL(0)).Wait()
                            Else
                                PLC.IO_db.Add(va, Module1.Bit_Type.Y.ToString, Remarks, "", Explain, "")
                            End If
                    End Select

                Case Module1.Data_Type.WR
                    Dim va As UShort = Addr
                    Dim TL = PLC.IO_db._repository.GetListAsync(Of Io_row)(Function(s) s.Addr = va AndAlso s.Type = Module1.Bit_Type.R.ToString, 0, 50).Result.Item1.OrderBy(Function(s) s.Addr).ToList
                    Select Case SysLanguage
                        Case Language.LanguageEnum.英文
                            If TL.Count > 0 Then
                                TL(0).R_EN = Remarks
                                TL(0).E_EN = Explain
                                PLC.IO_db._repository.UpdateAsync(Of Io_row)(TL(0)).Wait()
                            Else
                                PLC.IO_db.Add(va, Module1.Bit_Type.R.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If TL.Count > 0 Then
                                TL(0).R_CN = Remarks
                                TL(0).E_CN = Explain
                                PLC.IO_db._repository.UpdateAsync(Of Io_row)(TL(0)).Wait()
                            Else
                                PLC.IO_db.Add(va, Module1.Bit_Type.R.ToString, Remarks, "", Explain, "")
                            End If
                    End Select

                Case Module1.Data_Type.WHR
                    Dim va As UShort = Addr
                    Dim TL = PLC.IO_db._repository.GetListAsync(Of Io_row)(Function(s) s.Addr = va AndAlso s.Type = Module1.Bit_Type.HR.ToString, 0, 50).Result.Item1.OrderBy(Function(s) s.Addr).ToList
                    Select Case SysLanguage
                        Case Language.LanguageEnum.英文
                            If TL.Count > 0 Then
                                TL(0).R_EN = Remarks
                                TL(0).E_EN = Explain
                                PLC.IO_db._repository.UpdateAsync(Of Io_row)(TL(0)).Wait()
                            Else
                                PLC.IO_db.Add(va, Module1.Bit_Type.HR.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If TL.Count > 0 Then
                                TL(0).R_CN = Remarks
                                TL(0).E_CN = Explain
                                PLC.IO_db._repository.UpdateAsync(Of Io_row)(TL(0)).Wait()
                            Else
                                PLC.IO_db.Add(va, Module1.Bit_Type.HR.ToString, Remarks, "", Explain, "")
                            End If
                    End Select

                Case Module1.Data_Type.WS
                    Dim va As UShort = Addr
                    Dim TL = PLC.IO_db._repository.GetListAsync(Of Io_row)(Function(s) s.Addr = va AndAlso s.Type = Module1.Bit_Type.S.ToString, 0, 50).Result.Item1.OrderBy(Function(s) s.Addr).ToList
                    Select Case SysLanguage
                        Case Language.LanguageEnum.英文
                            If TL.Count > 0 Then
                                TL(0).R_EN = Remarks
                                TL(0).E_EN = Explain
                                PLC.IO_db._repository.UpdateAsync(Of Io_row)(TL(0)).Wait()
                            Else
                                PLC.IO_db.Add(va, Module1.Bit_Type.S.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If TL.Count > 0 Then
                                TL(0).R_CN = Remarks
                                TL(0).E_CN = Explain
                                PLC.IO_db._repository.UpdateAsync(Of Io_row)(TL(0)).Wait()
                            Else
                                PLC.IO_db.Add(va, Module1.Bit_Type.S.ToString, Remarks, "", Explain, "")
                            End If
                    End Select
                Case Module1.Data_Type.WL
                    Dim va As UShort = Addr
                    Dim TL = PLC.IO_db._repository.GetListAsync(Of Io_row)(Function(s) s.Addr = va AndAlso s.Type = Module1.Bit_Type.L.ToString, 0, 50).Result.Item1.OrderBy(Function(s) s.Addr).ToList
                    Select Case SysLanguage
                        Case Language.LanguageEnum.英文
                            If TL.Count > 0 Then
                                TL(0).R_EN = Remarks
                                TL(0).E_EN = Explain
                                PLC.IO_db._repository.UpdateAsync(Of Io_row)(TL(0)).Wait()
                            Else
                                PLC.IO_db.Add(va, Module1.Bit_Type.L.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If TL.Count > 0 Then
                                TL(0).R_CN = Remarks
                                TL(0).E_CN = Explain
                                PLC.IO_db._repository.UpdateAsync(Of Io_row)(TL(0)).Wait()
                            Else
                                PLC.IO_db.Add(va, Module1.Bit_Type.L.ToString, Remarks, "", Explain, "")
                            End If
                    End Select
                Case Module1.Data_Type.DT
                    ' DT, LW, T and C addresses are passed as Integer; the number is the same
                    ' because Addr is an unsigned 16-bit value.
                    Dim va As Integer = Int(Addr)
                    Dim TL = PLC.IO_db._repository.GetListAsync(Of Io_row)(Function(s) s.Addr = va AndAlso s.Type = Module1.Bit_Type.DT.ToString, 0, 50).Result.Item1.OrderBy(Function(s) s.Addr).ToList
                    Select Case SysLanguage
                        Case Language.LanguageEnum.英文
                            If TL.Count > 0 Then
                                TL(0).R_EN = Remarks
                                TL(0).E_EN = Explain
                                PLC.IO_db._repository.UpdateAsync(Of Io_row)(TL(0)).Wait()
                            Else
                                PLC.IO_db.Add(va, Module1.Bit_Type.DT.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If TL.Count > 0 Then
                                TL(0).R_CN = Remarks
                                TL(0).E_CN = Explain
                                PLC.IO_db._repository.UpdateAsync(Of Io_row)(TL(0)).Wait()
                            Else
                                PLC.IO_db.Add(va, Module1.Bit_Type.DT.ToString, Remarks, "", Explain, "")
                            End If
                    End Select

                Case Module1.Data_Type.LW
                    Dim va As Integer = Int(Addr)
                    Dim TL = PLC.IO_db._repository.GetListAsync(Of Io_row)(Function(s) s.Addr = va AndAlso s.Type = Module1.Bit_Type.LW.ToString, 0, 50).Result.Item1.OrderBy(Function(s) s.Addr).ToList
                    Select Case SysLanguage
                        Case Language.LanguageEnum.英文
                            If TL.Count > 0 Then
                                TL(0).R_EN = Remarks
                                TL(0).E_EN = Explain
                                PLC.IO_db._repository.UpdateAsync(Of Io_row)(TL(0)).Wait()
                            Else
                                PLC.IO_db.Add(va, Module1.Bit_Type.LW.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If TL.Count > 0 Then
                                TL(0).R_CN = Remarks
                                TL(0).E_CN = Explain
                                PLC.IO_db._repository.UpdateAsync(Of Io_row)(TL(0)).Wait()
                            Else
                                PLC.IO_db.Add(va, Module1.Bit_Type.LW.ToString, Remarks, "", Explain, "")
                            End If
                    End Select

                ' T_SV1 shares the T row here, even though the middle-click dialog has no case for
                ' it.
                Case Module1.Data_Type.T_SV, Module1.Data_Type.T_SV1, Module1.Data_Type.T_EV
                    Dim va As Integer = Int(Addr)
                    Dim TL = PLC.IO_db._repository.GetListAsync(Of Io_row)(Function(s) s.Addr = va AndAlso s.Type = Module1.Bit_Type.T.ToString, 0, 50).Result.Item1.OrderBy(Function(s) s.Addr).ToList

                    Select Case SysLanguage
                        Case Language.LanguageEnum.英文
                            If TL.Count > 0 Then
                                TL(0).R_EN = Remarks
                                TL(0).E_EN = Explain
                                PLC.IO_db._repository.UpdateAsync(Of Io_row)(TL(0)).Wait()
                            Else
                                PLC.IO_db.Add(va, Module1.Bit_Type.T.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If TL.Count > 0 Then
                                TL(0).R_CN = Remarks
                                TL(0).E_CN = Explain
                                PLC.IO_db._repository.UpdateAsync(Of Io_row)(TL(0)).Wait()
                            Else
                                PLC.IO_db.Add(va, Module1.Bit_Type.T.ToString, Remarks, "", Explain, "")
                            End If
                    End Select

                Case Module1.Data_Type.C_SV, Module1.Data_Type.C_EV
                    Dim va As Integer = Int(Addr)
                    Dim TL = PLC.IO_db._repository.GetListAsync(Of Io_row)(Function(s) s.Addr = va AndAlso s.Type = Module1.Bit_Type.CT.ToString, 0, 50).Result.Item1.OrderBy(Function(s) s.Addr).ToList
                    Select Case SysLanguage
                        Case Language.LanguageEnum.英文
                            If TL.Count > 0 Then
                                TL(0).R_EN = Remarks
                                TL(0).E_EN = Explain
                                PLC.IO_db._repository.UpdateAsync(Of Io_row)(TL(0)).Wait()
                            Else
                                PLC.IO_db.Add(va, Module1.Bit_Type.CT.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If TL.Count > 0 Then
                                TL(0).R_CN = Remarks
                                TL(0).E_CN = Explain
                                PLC.IO_db._repository.UpdateAsync(Of Io_row)(TL(0)).Wait()
                            Else
                                PLC.IO_db.Add(va, Module1.Bit_Type.CT.ToString, Remarks, "", Explain, "")
                            End If
                    End Select

            End Select
        Catch ex As Exception
            ' Any failure in the query, update or add is shown in a message box instead of being
            ' thrown. This includes exceptions surfaced through Result or Wait. The caller still
            ' raises UpdateRemarks afterwards.
            MsgBox(ex.ToString)
        End Try
    End Sub

#End Region

End Class
