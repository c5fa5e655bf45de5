Imports System.ComponentModel

''' <summary>
''' A MyButton bound to PLC bits. Read shows the bit RType/RAddr (Reverse inverts it) with the
''' On/Off colour, text and image (ImageKeyNum, pressed image ImageKeyNum + 1). Pressing writes the
''' bit WType/WAddr: 复归型 holds it on while pressed (at least PressDownTime ms), 切换开关 inverts
''' it on each press. The Axis_JOG_* types jog the axis numbered by the address through
''' PLC.PLCButtonJog_*.
''' </summary>
Public Class PLCButton
    Inherits MyButton

    ''' <summary>
    ''' Addresses are stored as Double and the setters accept any value; they only become a usable
    ''' bit address when PLC.BitAddrChecked is applied at each read or write.
    ''' </summary>
    Private MyRAddr As Double = 0
    Private MyRType As Bit_Type = Bit_Type.R
    ''' <summary>
    ''' The write bit is separate from the read bit, so a button can show one bit and drive another;
    ''' both default to area R, address 0.
    ''' </summary>
    Private MyWAddr As Double = 0
    Private MyWType As Bit_Type = Bit_Type.R
    ''' <summary>
    ''' XORed with the read bit in Read, and also used as the whole state when that read throws, so
    ''' a failed read looks like an Off bit.
    ''' </summary>
    Private MyReverse As Boolean = False
    ''' <summary>
    ''' MouseDown tests only for 切换开关; every other value takes the hold-while-pressed path with
    ''' PressDownTime and the release timer.
    ''' </summary>
    Private MySetType As _SetType = _SetType.复归型
    ''' <summary>
    ''' Index of the Off image. Read uses ImageKeyNum + 1 for On, so the two images must sit in
    ''' adjacent slots, for example 4 for Off and 5 for On.
    ''' </summary>
    Private MyImageKeyNum As Integer = 0
    Private MyOnColor As Color = Color.Yellow
    Private MyOffColor As Color = SystemColors.Control
    Private MyOnShowText As String
    Private MyOffShowText As String
    Private MyAffirm As Boolean = False
    Private MyAffirmStr As String = "是否确认"
    Private MyPressDownTime As Integer = 0
    Private MyStickHeight As Integer = 0
    Private MyStickTransparent As Integer = 0
    Private MyStrDatabaseEN As Boolean = False
    ''' <summary>
    ''' True from a successful momentary press until its release writes False. Release returns at
    ''' once while this is False, so MouseUp, LostFocus and the timer can all call it and only one
    ''' of them ends the press.
    ''' </summary>
    Private Pressed As Boolean
    ''' <summary>
    ''' Restarted at each momentary press and read by Release to work out how much of PressDownTime
    ''' is left.
    ''' </summary>
    Private ReadOnly PressWatch As New Stopwatch
    Private WithEvents ReleaseTimer As New Timer

    <Browsable(True), Category("PLC"), Description("读取地址")>
    Public Property RAddr As Double
        Get
            Return MyRAddr
        End Get
        Set(value As Double)
            MyRAddr = value
        End Set
    End Property

    <Browsable(True), Category("PLC"), Description("读取类型")>
    Public Property RType As Bit_Type
        Get
            Return MyRType
        End Get
        Set(value As Bit_Type)
            MyRType = value
        End Set
    End Property

    <Browsable(True), Category("PLC"), Description("写入地址")>
    Public Property WAddr As Double
        Get
            Return MyWAddr
        End Get
        Set(value As Double)
            MyWAddr = value
        End Set
    End Property

    <Browsable(True), Category("PLC"), Description("写入类型")>
    Public Property WType As Bit_Type
        Get
            Return MyWType
        End Get
        Set(value As Bit_Type)
            MyWType = value
        End Set
    End Property

    <Browsable(True), Category("PLC"), Description("状态取反")>
    Public Property Reverse As Boolean
        Get
            Return MyReverse
        End Get
        Set(value As Boolean)
            MyReverse = value
        End Set
    End Property

    <Browsable(True), Category("PLC"), Description("设置按钮类型")>
    Public Property SetType As _SetType
        Get
            Return MySetType
        End Get
        Set(value As _SetType)
            MySetType = value
        End Set
    End Property

    <Browsable(True), Category("PLC"), Description("图像列表位置")>
    Public Property ImageKeyNum As Integer
        Get
            Return MyImageKeyNum
        End Get
        Set(value As Integer)
            MyImageKeyNum = value
            ImageIndex = value
        End Set
    End Property

    <Browsable(True), Category("PLC"), Description("On颜色")>
    Public Property OnColor As Color
        Get
            Return MyOnColor
        End Get
        Set(value As Color)
            MyOnColor = value
        End Set
    End Property

    <Browsable(True), Category("PLC"), Description("Off颜色")>
    Public Property OffColor As Color
        Get
            Return MyOffColor
        End Get
        Set(value As Color)
            MyOffColor = value
            ' The button is repainted in the Off colour straight away, so the designer shows the
            ' idle look; Read replaces it with OnColor while the bit is on.
            BackColor = value
        End Set
    End Property

    <Browsable(True), Category("PLC"), Description("On显示文本"), Localizable(True)>
    Public Property OnShowText As String
        Get
            Return MyOnShowText
        End Get
        Set(value As String)
            MyOnShowText = value
        End Set
    End Property

    <Browsable(True), Category("PLC"), Description("Off显示文本"), Localizable(True)>
    Public Property OffShowText As String
        Get
            Return MyOffShowText
        End Get
        Set(value As String)
            MyOffShowText = value
            If value IsNot Nothing Then Text = value
        End Set
    End Property

    <Browsable(True), Category("PLC"), Description("确认通知")>
    Public Property Affirm As Boolean
        Get
            Return MyAffirm
        End Get
        Set(value As Boolean)
            MyAffirm = value
        End Set
    End Property

    <Browsable(True), Category("PLC"), Description("确认通知信息"), Localizable(True)>
    Public Property AffirmStr As String
        Get
            Return MyAffirmStr
        End Get
        Set(value As String)
            MyAffirmStr = value
        End Set
    End Property

    <Browsable(True), Category("PLC"), Description("复归型按下的最短时间 单位:ms")>
    Public Property PressDownTime As Integer
        Get
            Return MyPressDownTime
        End Get
        Set(value As Integer)
            ' Negative values become 0, for example -50 is stored as 0, which makes Release end
            ' the press as soon as it is called.
            MyPressDownTime = Math.Max(0, value)
        End Set
    End Property

    <Browsable(True), Category("PLC")>
    Public Property StickHeight As Integer
        Get
            Return MyStickHeight
        End Get
        Set(value As Integer)
            MyStickHeight = value
        End Set
    End Property

    <Browsable(True), Category("PLC")>
    Public Property StickTransparent As Integer
        Get
            Return MyStickTransparent
        End Get
        Set(value As Integer)
            MyStickTransparent = value
        End Set
    End Property

    <Browsable(True), Category("PLC")>
    Public Property StrDatabaseEN As Boolean
        Get
            Return MyStrDatabaseEN
        End Get
        Set(value As Boolean)
            MyStrDatabaseEN = value
        End Set
    End Property

    ''' <summary>The bit area of a bit type; Nothing for T, CT and the axis types.</summary>
    Private Shared Function Area(Type As Bit_Type) As BitClass
        ' WX, WY and WR map to the same bit areas as X, Y and R, so a word type set in RType or
        ' WType still reaches a bit.
        Select Case Type
            Case Bit_Type.X, Bit_Type.WX : Return PLC.X
            Case Bit_Type.Y, Bit_Type.WY : Return PLC.Y
            Case Bit_Type.R, Bit_Type.WR : Return PLC.R
            Case Bit_Type.HR : Return PLC.HR
            Case Bit_Type.S : Return PLC.S
            Case Bit_Type.L : Return PLC.L
            Case Bit_Type.LW : Return PLC.LW_B
            Case Bit_Type.DT : Return PLC.DT_B
            Case Bit_Type.TS : Return PLC.T_SV_Bit
            Case Bit_Type.TS1 : Return PLC.T_SV1_Bit
            Case Bit_Type.TE : Return PLC.T_EV_Bit
            Case Bit_Type.CS : Return PLC.C_SV_Bit
            Case Bit_Type.CE : Return PLC.C_EV_Bit
            ' Callers must handle Nothing. SetBit returns without writing, while GetBit indexes it
            ' in Case Else and throws, and Read and MouseDown catch that.
            Case Else : Return Nothing
        End Select
    End Function

    Private Shared Function GetBit(Type As Bit_Type, Addr As Double) As Boolean
        ' The parameter is replaced by the checked address, so every branch below uses what
        ' PLC.BitAddrChecked returns for this type rather than the raw property value.
        Addr = PLC.BitAddrChecked(Addr, Type)
        Select Case Type
            Case Bit_Type.Axis_JOG_P : Return PLC.JOG_P(Addr)
            Case Bit_Type.Axis_JOG_N : Return PLC.JOG_N(Addr)
            Case Bit_Type.Axis_JOG_Fast : Return PLC.JOG_Fast
            ' Timers and counters are read through their Out flag, not through a bit area, which
            ' is why Area has no entry for T and CT.
            Case Bit_Type.T : Return PLC.T(Addr).Out
            Case Bit_Type.CT : Return PLC.C(Addr).Out
            Case Else : Return Area(Type)(Addr)
        End Select
    End Function

    ''' <summary>Writes the W bit (jogs the axis for the axis types) and logs the change.</summary>
    Private Sub SetBit(Value As Boolean)
        Dim a = PLC.BitAddrChecked(MyWAddr, MyWType)
        Select Case MyWType
            Case Bit_Type.Axis_JOG_P
                ' The button's Name goes with each jog start and stop; Value picks start on press
                ' and stop on release.
                If Value Then PLC.PLCButtonJog_P(Name, a) Else PLC.PLCButtonJog_P_Stop(Name, a)
            Case Bit_Type.Axis_JOG_N
                If Value Then PLC.PLCButtonJog_N(Name, a) Else PLC.PLCButtonJog_N_Stop(Name, a)
            Case Bit_Type.Axis_JOG_Fast
                ' Fast jog is sent as 1 or 0 here. The toggle branch of MouseDown sends 2 instead
                ' and does not come through SetBit.
                PLC.PLCButtonJog_Fast(MyWType.ToString, If(Value, 1, 0), Name)
            Case Else
                Dim b = Area(MyWType)
                ' Nothing is logged or written when the bit already holds Value, so pressing a
                ' momentary button whose bit is already on adds no log entry.
                If b Is Nothing OrElse b(a) = Value Then Exit Sub
                ' The log line is built before the write so that b(a) still gives the old state.
                ' For example, if the checked address is 12 in area R, the line carries "[R12]"
                ' and False→True.
                PLC.AddLog(PLC.LoginName & "修改" & Name & "[" & MyWType.ToString & a & "]:" & b(a).ToString & "→" & Value.ToString, PLC.ProgramNum)
                b(a) = Value
        End Select
    End Sub

    ''' <summary>Enabled as MyButton.Read, then the On/Off look of the R bit.</summary>
    Public Shadows Sub Read()
        MyBase.Read()
        If Not PLC.PLCRun Then Exit Sub
        Dim State As Boolean
        Try
            ' Only the R bit is read here, never the W bit; with Reverse set, an on bit shows Off
            ' and an off bit shows On.
            State = GetBit(MyRType, MyRAddr) Xor MyReverse
        Catch ex As Exception
            ' Any failure in GetBit, such as an area with no bit table, is treated as bit False,
            ' which after the XOR is just Reverse.
            State = MyReverse
        End Try
        Dim ShowText = If(State, MyOnShowText, MyOffShowText)
        If ShowText IsNot Nothing AndAlso Text <> ShowText Then Text = ShowText
        Dim NewColor = If(State, MyOnColor, MyOffColor)
        If BackColor <> NewColor Then BackColor = NewColor
        Dim Index = If(State, MyImageKeyNum + 1, MyImageKeyNum)
        ' The On image is used only if ImageKeyNum + 1 exists in the list. For example, with
        ' ImageKeyNum 4 and five images, index 5 is out of range and the image stays as it was.
        If ImageList IsNot Nothing AndAlso Index < ImageList.Images.Count AndAlso ImageIndex <> Index Then ImageIndex = Index
    End Sub

    Private Sub PLCButton_MouseDown(sender As Object, e As MouseEventArgs) Handles Me.MouseDown
        If e.Button <> MouseButtons.Left OrElse Not Enabled Then Exit Sub
        ' The confirmation box is modal, so the left button is often already up when it closes;
        ' the check at the end of the momentary branch covers that case.
        If MyAffirm AndAlso MessageBox.Show(MyAffirmStr, "Yes or No", MessageBoxButtons.OKCancel, MessageBoxIcon.Question) <> DialogResult.OK Then Exit Sub
        Try
            If MySetType = _SetType.切换开关 Then
                If MyWType = Bit_Type.Axis_JOG_Fast Then
                    PLC.PLCButtonJog_Fast(MyWType.ToString, 2, Name)
                Else
                    ' The W bit is read and its inverse is written. GetBit can read T or CT, but
                    ' SetBit finds no area for them and writes nothing.
                    SetBit(Not GetBit(MyWType, MyWAddr))
                End If
            Else
                ' Stopping the timer first keeps a release still pending from an earlier short
                ' press from ending this new one.
                ReleaseTimer.Stop()
                ' SetBit runs before Pressed is set, so if the write throws, Pressed stays False
                ' and no later release writes False.
                SetBit(True)
                Pressed = True
                PressWatch.Restart()
                ' If the left button was let go while the confirmation box was open, no MouseUp
                ' will follow, so the release starts here; it still waits out PressDownTime.
                If MyAffirm AndAlso (Control.MouseButtons And MouseButtons.Left) = 0 Then Release()
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    Private Sub PLCButton_MouseUp(sender As Object, e As MouseEventArgs) Handles Me.MouseUp
        If e.Button = MouseButtons.Left Then Release()
    End Sub

    Private Sub PLCButton_LostFocus(sender As Object, e As EventArgs) Handles Me.LostFocus
        ' Losing focus also ends a press, so the bit does not stay on when focus moves elsewhere
        ' while the button is held.
        Release()
    End Sub

    ''' <summary>Lets a pressed 复归型 button go, once it has been down PressDownTime ms.</summary>
    Private Sub Release(Optional Force As Boolean = False)
        If Not Pressed Then Exit Sub
        ' Milliseconds still owed. For example, PressDownTime 500 after 120 ms down gives 380, and
        ' the timer is set for 380 ms.
        Dim Remaining = MyPressDownTime - PressWatch.ElapsedMilliseconds
        If Not Force AndAlso Remaining > 0 Then
            ReleaseTimer.Interval = CInt(Remaining)
            ReleaseTimer.Start()
            Exit Sub
        End If
        ' Pressed is cleared before writing, so a failed write is reported once and not retried by
        ' the next MouseUp, LostFocus or Tick.
        Pressed = False
        Try
            SetBit(False)
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    Private Sub ReleaseTimer_Tick(sender As Object, e As EventArgs) Handles ReleaseTimer.Tick
        ' Stopping first makes the timer fire once; Force then ends the press even if the
        ' stopwatch still shows a few milliseconds left when the tick arrives.
        ReleaseTimer.Stop()
        Release(True)
    End Sub

End Class
