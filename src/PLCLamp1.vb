' Implements a lamp control that shows one PLC bit as on/off text and colour, lets the operator
' invert that bit with a left click, and lets a user at level 主管 or above edit the bit's remark
' and explanation with a middle click. The designer-visible properties only store settings; two of
' them, OffColor and OffShowText, also push their value straight onto BackColor and Text. Read
' must be called repeatedly from outside, since nothing in this class calls it; each call sets
' Enabled and redraws from the shared bit arrays selected by Type and Addr. The middle-click path
' opens RemarksEditForm, saves the result through RemarksUpdate into PLC.IO_db and then raises
' UpdateRemarks.
Imports System.ComponentModel

Partial Class PLCLamp1

    ''' <summary>
    ''' Bit address used as the index into the shared bit arrays. Only the Addr setter writes it, so
    ''' every stored value has passed through BitAddrChecked with the MyType current at that moment.
    ''' </summary>
    Private Myaddr As Double
    ''' <summary>
    ''' Selects which shared array the click handler, Read and the remarks code work on. Each of
    ''' those methods has its own Select Case over it, so a new Bit_Type value needs a branch in all
    ''' three to be shown, toggled or annotated.
    ''' </summary>
    Private MyType As Bit_Type
    ''' <summary>
    ''' Minimum value of User at which Read leaves the lamp enabled; compared with &gt;=, so it
    ''' relies on the ordering of the _User values.
    ''' </summary>
    Private MyUser As _User
    Private MyReverse As Boolean
    ''' <summary>
    ''' Backs EEnabled; when False it blocks the left-click toggle and also forces Enabled to False
    ''' on every Read.
    ''' </summary>
    Private MyEnabled As Boolean
    ''' <summary>
    ''' Backs Manual; when True the lamp is only enabled while PLC.Manual(MyManualNum) is True.
    ''' </summary>
    Private man As Boolean
    ''' <summary>
    ''' Index passed to PLC.Manual in Read. VB's non-short-circuit Or evaluates that call even when
    ''' man is False, so this index has to be valid for PLC.Manual in every case.
    ''' </summary>
    Private MyManualNum As Integer
    ''' <summary>
    ''' Shown while the bit, after Reverse is applied, is on. Until assigned it is Nothing; VB
    ''' string comparison treats Nothing as an empty string in Read's Text comparisons.
    ''' </summary>
    Private MyOnShowText As String
    Private MyOffShowText As String
    ''' <summary>
    ''' Defaults are set in the constructor, Red for on and Green for off, by writing the fields
    ''' directly, so construction itself does not touch BackColor.
    ''' </summary>
    Private MyOnColor As System.Drawing.Color
    Private MyOffColor As System.Drawing.Color

#Region "监视器"

    ''' <summary>
    ''' Sets the default PLC settings and the control's appearance. The order matters: Addr is
    ''' assigned before Type, so the BitAddrChecked call inside Addr's setter sees MyType at its
    ''' default value rather than Bit_Type.R.
    ''' </summary>
    Public Sub New()
        MyUser = _User.厂商
        MyEnabled = True
        man = False
        MyManualNum = 0
        MyOnColor = Color.Red
        MyOffColor = Color.Green
        ' Addr_C is passed through the Addr setter, not stored directly, so it is subject to the
        ' same BitAddrChecked step as a value set in the designer.
        Addr = addr_C
        Type = Bit_Type.R
        Reverse = False
        TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Anchor = AnchorStyles.None
        TabStop = False
        BorderStyle = BorderStyle.Fixed3D
    End Sub
    ''' <summary>
    ''' Turns on the manual interlock used in Read; it has no effect on the click handler, which
    ''' only checks EEnabled and the button.
    ''' </summary>
    <CategoryAttribute("PLC"), Description("手动状态下运行"), BrowsableAttribute(True)> Public Property Manual As Boolean
        Get
            Return man
        End Get
        Set(ByVal value As Boolean)
            man = value
        End Set
    End Property

    ''' <summary>
    ''' Which entry of PLC.Manual gates this lamp when Manual is True. The value is stored
    ''' unchecked.
    ''' </summary>
    <CategoryAttribute("PLC"), Description("手动编号"), BrowsableAttribute(True)> Public Property ManualNum As Integer
        Get
            Return MyManualNum
        End Get
        Set(ByVal value As Integer)
            MyManualNum = value
        End Set
    End Property
    ''' <summary>
    ''' Master switch checked in two places: the click handler will not toggle while it is False,
    ''' and Read's Enabled expression includes it with And.
    ''' </summary>
    <CategoryAttribute("PLC"), Description("外部控制"), BrowsableAttribute(True)> Public Property EEnabled As Boolean
        Get
            Return MyEnabled
        End Get
        Set(ByVal value As Boolean)
            MyEnabled = value
        End Set
    End Property

    ''' <summary>
    ''' Inverts only the display in Read by way of Xor; the click handler ignores it and always
    ''' writes Not of the raw bit.
    ''' </summary>
    <CategoryAttribute("PLC"), Description("状态取反"), BrowsableAttribute(True)> Public Property Reverse As Boolean
        Get
            Return MyReverse
        End Get
        Set(ByVal value As Boolean)
            MyReverse = value
        End Set
    End Property
    ''' <summary>
    ''' Read compares User &gt;= this value. With the constructor default 厂商, the lamp is enabled
    ''' only for users whose level is at least 厂商 in the enum's ordering.
    ''' </summary>
    <CategoryAttribute("PLC"), Description("操作用户"), BrowsableAttribute(True)> Public Property UserNum As _User
        Get
            Return MyUser
        End Get
        Set(ByVal value As _User)
            MyUser = value
        End Set
    End Property

    ''' <summary>
    ''' Only stored here; unlike OffColor it does not change BackColor, so a new on colour first
    ''' appears on the next Read that finds the bit on and sees BackColor differing from it.
    ''' </summary>
    <CategoryAttribute("PLC"), Description("On颜色"), BrowsableAttribute(True)> Public Property OnColor As System.Drawing.Color
        Get
            Return MyOnColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            MyOnColor = value
        End Set
    End Property
    ''' <summary>
    ''' Besides storing the value, this paints BackColor immediately, so the designer preview shows
    ''' the off colour before any Read has run.
    ''' </summary>
    <CategoryAttribute("PLC"), Description("Off颜色"), BrowsableAttribute(True)> Public Property OffColor As System.Drawing.Color
        Get
            Return MyOffColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            MyOffColor = value
            BackColor = MyOffColor
        End Set
    End Property
    <CategoryAttribute("PLC"), Description("On显示文本"), BrowsableAttribute(True), Localizable(True)> Public Property OnShowText As String
        Get
            Return MyOnShowText
        End Get
        Set(ByVal value As String)
            MyOnShowText = value
        End Set
    End Property
    ''' <summary>
    ''' Also copies the value into Text straight away, giving the control its off caption at design
    ''' time and before the first Read.
    ''' </summary>
    <CategoryAttribute("PLC"), Description("Off显示文本"), BrowsableAttribute(True), Localizable(True)> Public Property OffShowText As String
        Get
            Return MyOffShowText
        End Get
        Set(ByVal value As String)
            MyOffShowText = value
            Text = MyOffShowText
        End Set
    End Property

    ''' <summary>
    ''' Setting this does not revalidate Myaddr, which was checked against the type in force when
    ''' Addr was set. Setting Type before Addr keeps the check consistent with the final type.
    ''' </summary>
    <CategoryAttribute("PLC"), Description("软元件类型"), BrowsableAttribute(True)> Public Property Type As Bit_Type
        Get
            Return MyType
        End Get
        Set(ByVal value As Bit_Type)
            MyType = value
        End Set
    End Property

    ''' <summary>
    ''' The stored value is whatever BitAddrChecked returns for the value and the current MyType, so
    ''' reading Addr back can give a different number from the one assigned.
    ''' </summary>
    <CategoryAttribute("PLC"), Description("地址"), BrowsableAttribute(True)> Public Property Addr As Double
        Get
            Return Myaddr
        End Get
        Set(ByVal value As Double)
            Myaddr = BitAddrChecked(value, MyType)
        End Set
    End Property
    ''' <summary>
    ''' MouseClick is raised for the left, right and middle buttons alike. Only a left click on an
    ''' enabled lamp with EEnabled set inverts the bit, so the middle click that opens the editor
    ''' leaves it as it is.
    ''' </summary>
    Private Sub PLCLamp1_Click(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseClick
        If EEnabled = True AndAlso e.Button = Windows.Forms.MouseButtons.Left Then
            ' Each branch first logs the user, control name, address, current value and inverted
            ' value, then writes the inverse. Logging before the write is what makes the logged
            ' current value the old state; swapping the two lines would log the new value as the
            ' old one.
            Select Case MyType
                Case Bit_Type.X
                    ' The address is concatenated into the log text as a Double, so a bit address
                    ' keeps its fractional part in the message.
                    AddLog(LoginName & X_Str & Name & X_State & Myaddr & Connect_Str & X(Myaddr).ToString & Reversal_Str & ((Not X(Myaddr))).ToString, Log_db.LogType.PLC)
                    X(Myaddr) = Not X(Myaddr)
                Case Bit_Type.Y
                    AddLog(LoginName & Y_Str & Name & Y_State & Myaddr & Connect_Str & Y(Myaddr).ToString & Reversal_Str & ((Not Y(Myaddr))).ToString, Log_db.LogType.PLC)
                    Y(Myaddr) = Not Y(Myaddr)
                Case Bit_Type.R
                    AddLog(LoginName & R_Str & Name & R_State & Myaddr & Connect_Str & R(Myaddr).ToString & Reversal_Str & ((Not R(Myaddr))).ToString, Log_db.LogType.PLC)
                    R(Myaddr) = Not R(Myaddr)
                Case Bit_Type.HR
                    AddLog(LoginName & HR_Str & Name & HR_State & Myaddr & Connect_Str & HR(Myaddr).ToString & Reversal_Str & ((Not HR(Myaddr))).ToString, Log_db.LogType.PLC)
                    HR(Myaddr) = Not HR(Myaddr)
                Case Bit_Type.S
                    AddLog(LoginName & S_Str & Name & S_State & Myaddr & Connect_Str & S(Myaddr).ToString & Reversal_Str & ((Not S(Myaddr))).ToString, Log_db.LogType.PLC)
                    S(Myaddr) = Not S(Myaddr)
                Case Bit_Type.L
                    AddLog(LoginName & L_Str & Name & L_State & Myaddr & Connect_Str & L(Myaddr).ToString & Reversal_Str & ((Not L(Myaddr))).ToString, Log_db.LogType.PLC)
                    L(Myaddr) = Not L(Myaddr)
                Case Bit_Type.DT
                    ' DT and LW are toggled through their bit views DT_B and LW_B, addressed by
                    ' the same Myaddr as the other types.
                    AddLog(LoginName & DT_Str & Name & DT_State & Myaddr & Connect_Str & DT_B(Myaddr).ToString & Reversal_Str & ((Not DT_B(Myaddr))).ToString, Log_db.LogType.PLC)
                    DT_B(Myaddr) = Not DT_B(Myaddr)
                Case Bit_Type.LW
                    AddLog(LoginName & LW_Str & Name & LW_State & Myaddr & Connect_Str & LW_B(Myaddr).ToString & Reversal_Str & ((Not LW_B(Myaddr))).ToString, Log_db.LogType.PLC)
                    LW_B(Myaddr) = Not LW_B(Myaddr)
                Case Bit_Type.T
                    ' Timer and counter lamps toggle the Out member of the T or C element, not a
                    ' separate bit array; TS, TS1, TE, CS and CE use their own bit arrays instead.
                    AddLog(LoginName & T_Str & Name & T_State & Myaddr & Connect_Str & T(Myaddr).Out.ToString & Reversal_Str & ((Not T(Myaddr).Out)).ToString, Log_db.LogType.PLC)
                    T(Myaddr).Out = Not T(Myaddr).Out
                Case Bit_Type.TS
                    AddLog(LoginName & TS_Str & Name & TS_State & Myaddr & Connect_Str & T_SV_Bit(Myaddr).ToString & Reversal_Str & ((Not T_SV_Bit(Myaddr))).ToString, Log_db.LogType.PLC)
                    T_SV_Bit(Myaddr) = Not T_SV_Bit(Myaddr)
                Case Bit_Type.TS1
                    AddLog(LoginName & TS1_Str & Name & TS1_State & Myaddr & Connect_Str & T_SV1_Bit(Myaddr).ToString & Reversal_Str & ((Not T_SV1_Bit(Myaddr))).ToString, Log_db.LogType.PLC)
                    T_SV1_Bit(Myaddr) = Not T_SV1_Bit(Myaddr)
                Case Bit_Type.TE
                    AddLog(LoginName & TE_Str & Name & TE_State & Myaddr & Connect_Str & T_EV_Bit(Myaddr).ToString & Reversal_Str & ((Not T_EV_Bit(Myaddr))).ToString, Log_db.LogType.PLC)
                    T_EV_Bit(Myaddr) = Not T_EV_Bit(Myaddr)
                Case Bit_Type.CT
                    AddLog(LoginName & CT_Str & Name & CT_State & Myaddr & Connect_Str & C(Myaddr).Out.ToString & Reversal_Str & ((Not C(Myaddr).Out)).ToString, Log_db.LogType.PLC)
                    C(Myaddr).Out = Not C(Myaddr).Out
                Case Bit_Type.CS
                    AddLog(LoginName & CS_Str & Name & CS_State & Myaddr & Connect_Str & C_SV_Bit(Myaddr).ToString & Reversal_Str & ((Not C_SV_Bit(Myaddr))).ToString, Log_db.LogType.PLC)
                    C_SV_Bit(Myaddr) = Not C_SV_Bit(Myaddr)
                Case Bit_Type.CE
                    AddLog(LoginName & CE_Str & Name & CE_State & Myaddr & Connect_Str & C_EV_Bit(Myaddr).ToString & Reversal_Str & ((Not C_EV_Bit(Myaddr))).ToString, Log_db.LogType.PLC)
                    C_EV_Bit(Myaddr) = Not C_EV_Bit(Myaddr)
                Case Bit_Type.Axis_JOG_P
                    ' The jog cases index with Addr, which returns the same value as Myaddr. The
                    ' log writes Addr Mod 100 rather than the full address; for example, Addr 203
                    ' would be logged as 3.
                    AddLog(LoginName & AJOG_P_Str & Name & AJOG_P_State & (Addr Mod 100) & AJOG_P_State_X & JOG_P(Addr).ToString & Reversal_Str & ((Not JOG_P(Addr))).ToString, Log_db.LogType.PLC)
                    JOG_P(Addr) = Not JOG_P(Addr)
                Case Bit_Type.Axis_JOG_N
                    AddLog(LoginName & AJOG_N_Str & Name & AJOG_N_State & (Addr Mod 100) & AJOG_N_State_X & JOG_N(Addr).ToString & Reversal_Str & ((Not JOG_N(Addr))).ToString, Log_db.LogType.PLC)
                    JOG_N(Addr) = Not JOG_N(Addr)
            End Select
        End If
    End Sub
    ''' <summary>
    ''' Refreshes Enabled and the on/off look from the live bit. Nothing is done while PLCRun is
    ''' False, so the lamp keeps whatever Text, BackColor and Enabled it had last.
    ''' </summary>
    Public Sub Read()
        If PLCRun = True Then
            ' Worked example: Manual True, ManualNum 3, PLC.Manual(3) False gives (False Or False)
            ' = False, so the lamp is disabled whatever EEnabled and User are. With Manual False
            ' the first term is True, and EEnabled and the user level decide.
            Enabled = (PLC.Manual(MyManualNum) Or (Not man)) And MyEnabled And User >= MyUser
            ' Each case reads one bit, applies Reverse with Xor and picks the on or off pair. For
            ' example, bit True with Reverse True gives False, so OffShowText and OffColor are
            ' shown. Types not listed here leave the display untouched.
            Select Case MyType
                Case Bit_Type.TS1
                    ' TS1 is listed first but behaves like the other cases; Select Case picks by
                    ' value, so the order of cases has no effect.
                    If T_SV1_Bit(Myaddr) Xor MyReverse Then
                        ' Text and BackColor are assigned only when they differ, so polling an
                        ' unchanged bit leaves both properties as they are.
                        If Text <> MyOnShowText Then Text = MyOnShowText
                        If BackColor <> MyOnColor Then BackColor = MyOnColor
                    Else
                        If Text <> MyOffShowText Then Text = MyOffShowText
                        If BackColor <> MyOffColor Then BackColor = MyOffColor
                    End If
                Case Bit_Type.X
                    If X(Myaddr) Xor MyReverse Then
                        If Text <> MyOnShowText Then Text = MyOnShowText
                        If BackColor <> MyOnColor Then
                            BackColor = MyOnColor
                        End If
                    Else
                        If Text <> MyOffShowText Then Text = MyOffShowText
                        If BackColor <> MyOffColor Then
                            BackColor = MyOffColor
                        End If
                    End If
                Case Bit_Type.Y
                    If Y(Myaddr) Xor MyReverse Then
                        If Text <> MyOnShowText Then Text = MyOnShowText
                        If BackColor <> MyOnColor Then BackColor = MyOnColor
                    Else
                        If Text <> MyOffShowText Then Text = MyOffShowText
                        If BackColor <> MyOffColor Then BackColor = MyOffColor
                    End If
                Case Bit_Type.R
                    If R(Myaddr) Xor MyReverse Then
                        If Text <> MyOnShowText Then Text = MyOnShowText
                        If BackColor <> MyOnColor Then BackColor = MyOnColor
                    Else
                        If Text <> MyOffShowText Then Text = MyOffShowText
                        If BackColor <> MyOffColor Then BackColor = MyOffColor
                    End If
                Case Bit_Type.HR
                    If HR(Myaddr) Xor MyReverse Then
                        If Text <> MyOnShowText Then Text = MyOnShowText
                        If BackColor <> MyOnColor Then BackColor = MyOnColor
                    Else
                        If Text <> MyOffShowText Then Text = MyOffShowText
                        If BackColor <> MyOffColor Then BackColor = MyOffColor
                    End If
                Case Bit_Type.S
                    If S(Myaddr) Xor MyReverse Then
                        If Text <> MyOnShowText Then Text = MyOnShowText
                        If BackColor <> MyOnColor Then BackColor = MyOnColor
                    Else
                        If Text <> MyOffShowText Then Text = MyOffShowText
                        If BackColor <> MyOffColor Then BackColor = MyOffColor
                    End If
                Case Bit_Type.T
                    ' Timers and counters display their Out member, matching what the click
                    ' handler toggles for T and CT.
                    If T(Myaddr).Out Xor MyReverse Then
                        If Text <> MyOnShowText Then Text = MyOnShowText
                        If BackColor <> MyOnColor Then BackColor = MyOnColor
                    Else
                        If Text <> MyOffShowText Then Text = MyOffShowText
                        If BackColor <> MyOffColor Then BackColor = MyOffColor
                    End If
                Case Bit_Type.TS
                    If T_SV_Bit(Myaddr) Xor MyReverse Then
                        If Text <> MyOnShowText Then Text = MyOnShowText
                        If BackColor <> MyOnColor Then BackColor = MyOnColor
                    Else
                        If Text <> MyOffShowText Then Text = MyOffShowText
                        If BackColor <> MyOffColor Then BackColor = MyOffColor
                    End If
                Case Bit_Type.TE
                    If T_EV_Bit(Myaddr) Xor MyReverse Then
                        If Text <> MyOnShowText Then Text = MyOnShowText
                        If BackColor <> MyOnColor Then BackColor = MyOnColor
                    Else
                        If Text <> MyOffShowText Then Text = MyOffShowText
                        If BackColor <> MyOffColor Then BackColor = MyOffColor
                    End If
                Case Bit_Type.CT
                    If C(Myaddr).Out Xor MyReverse Then
                        If Text <> MyOnShowText Then Text = MyOnShowText
                        If BackColor <> MyOnColor Then BackColor = MyOnColor
                    Else
                        If Text <> MyOffShowText Then Text = MyOffShowText
                        If BackColor <> MyOffColor Then BackColor = MyOffColor
                    End If

                Case Bit_Type.CS
                    If C_SV_Bit(Myaddr) Xor MyReverse Then
                        If Text <> MyOnShowText Then Text = MyOnShowText
                        If BackColor <> MyOnColor Then BackColor = MyOnColor
                    Else
                        If Text <> MyOffShowText Then Text = MyOffShowText
                        If BackColor <> MyOffColor Then BackColor = MyOffColor
                    End If
                Case Bit_Type.CE
                    If C_EV_Bit(Myaddr) Xor MyReverse Then
                        If Text <> MyOnShowText Then Text = MyOnShowText
                        If BackColor <> MyOnColor Then BackColor = MyOnColor
                    Else
                        If Text <> MyOffShowText Then Text = MyOffShowText
                        If BackColor <> MyOffColor Then BackColor = MyOffColor
                    End If
                Case Bit_Type.DT
                    If DT_B(Myaddr) Xor MyReverse Then
                        If Text <> MyOnShowText Then Text = MyOnShowText
                        If BackColor <> MyOnColor Then BackColor = MyOnColor
                    Else
                        If Text <> MyOffShowText Then Text = MyOffShowText
                        If BackColor <> MyOffColor Then BackColor = MyOffColor
                    End If
                Case Bit_Type.L
                    If L(Myaddr) Xor MyReverse Then
                        If Text <> MyOnShowText Then Text = MyOnShowText
                        If BackColor <> MyOnColor Then BackColor = MyOnColor
                    Else
                        If Text <> MyOffShowText Then Text = MyOffShowText
                        If BackColor <> MyOffColor Then BackColor = MyOffColor
                    End If
                Case Bit_Type.LW
                    If LW_B(Myaddr) Xor MyReverse Then
                        If Text <> MyOnShowText Then Text = MyOnShowText
                        If BackColor <> MyOnColor Then BackColor = MyOnColor
                    Else
                        If Text <> MyOffShowText Then Text = MyOffShowText
                        If BackColor <> MyOffColor Then BackColor = MyOffColor
                    End If
                Case Bit_Type.Axis_JOG_P
                    ' The jog arrays are indexed with the Addr property, which returns Myaddr, so
                    ' this matches the other cases.
                    If JOG_P(Addr) Xor MyReverse Then
                        If Text <> MyOnShowText Then Text = MyOnShowText
                        If BackColor <> MyOnColor Then BackColor = MyOnColor
                    Else
                        If Text <> MyOffShowText Then Text = MyOffShowText
                        If BackColor <> MyOffColor Then BackColor = MyOffColor
                    End If
                Case Bit_Type.Axis_JOG_N
                    If JOG_N(Addr) Xor MyReverse Then
                        If Text <> MyOnShowText Then Text = MyOnShowText
                        If BackColor <> MyOnColor Then BackColor = MyOnColor
                    Else
                        If Text <> MyOffShowText Then Text = MyOffShowText
                        If BackColor <> MyOffColor Then BackColor = MyOffColor
                    End If
            End Select
        End If
    End Sub
#End Region


#Region "信号更新"
    ''' <summary>
    ''' Raised after the remarks dialog closes with OK and RemarksUpdate has returned. RemarksUpdate
    ''' catches its own exceptions, so the event also fires when the database write failed and only
    ''' a message box was shown.
    ''' </summary>
    Public Event UpdateRemarks(sender As Object)

    ''' <summary>
    ''' Middle-button entry point for editing a bit's comment. Left clicks are handled in the
    ''' MouseClick handler, and this handler does nothing for any other button.
    ''' </summary>
    Private Sub PLCLamp1_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
        ' Only users whose level is 主管 or above in the _User ordering can open the editor; below
        ' that, the middle click does nothing.
        If User >= _User.主管 Then


            If e.Button = Windows.Forms.MouseButtons.Middle Then
                ' Each branch pre-fills the form from PLC.IO_db using the lamp's own Type and
                ' Addr, then sets the title from a type prefix and the address. The jog types have
                ' no case here, so a middle click on a jog lamp opens nothing.
                Select Case Type
                    Case Bit_Type.X
                        ' A new form per click, filled with the stored Remarks and Explain so the
                        ' user edits the current text instead of starting blank.
                        Dim fr As New RemarksEditForm
                        fr.Remarks = PLC.IO_db.Remarks(Type, Addr)
                        fr.Explain = PLC.IO_db.Explain(Type, Addr)
                        fr.Text = " X" & Format(Addr, 2) & vbTab & vbTab & vbTab & "注释编辑"
                        ' The empty Then branch means any result other than OK, such as closing or
                        ' cancelling, discards the edit without saving and without raising
                        ' UpdateRemarks.
                        If fr.ShowDialog <> Windows.Forms.DialogResult.OK Then
                        Else
                            RemarksUpdate(fr.Remarks, fr.Explain)
                            RaiseEvent UpdateRemarks(Me)
                        End If
                        ' A form shown with ShowDialog is not disposed when it closes, so it is
                        ' disposed here on both the OK and the cancel paths.
                        fr.Dispose()
                    Case Bit_Type.Y
                        Dim fr As New RemarksEditForm
                        fr.Remarks = PLC.IO_db.Remarks(Type, Addr)
                        fr.Explain = PLC.IO_db.Explain(Type, Addr)
                        fr.Text = " Y" & Format(Addr, 2) & vbTab & vbTab & vbTab & "注释编辑"
                        If fr.ShowDialog <> Windows.Forms.DialogResult.OK Then
                        Else
                            RemarksUpdate(fr.Remarks, fr.Explain)
                            RaiseEvent UpdateRemarks(Me)
                        End If
                        fr.Dispose()
                    Case Bit_Type.R
                        Dim fr As New RemarksEditForm
                        fr.Remarks = PLC.IO_db.Remarks(Type, Addr)
                        fr.Explain = PLC.IO_db.Explain(Type, Addr)
                        fr.Text = "R" & Format(Addr, 2) & vbTab & vbTab & vbTab & "注释编辑"
                        If fr.ShowDialog <> Windows.Forms.DialogResult.OK Then
                        Else
                            RemarksUpdate(fr.Remarks, fr.Explain)
                            RaiseEvent UpdateRemarks(Me)
                        End If
                        fr.Dispose()
                    Case Bit_Type.HR
                        Dim fr As New RemarksEditForm
                        fr.Remarks = PLC.IO_db.Remarks(Type, Addr)
                        fr.Explain = PLC.IO_db.Explain(Type, Addr)
                        fr.Text = "HR" & Format(Addr, 2) & vbTab & vbTab & vbTab & "注释编辑"
                        If fr.ShowDialog <> Windows.Forms.DialogResult.OK Then
                        Else
                            RemarksUpdate(fr.Remarks, fr.Explain)
                            RaiseEvent UpdateRemarks(Me)
                        End If
                        fr.Dispose()
                    Case Bit_Type.S
                        Dim fr As New RemarksEditForm
                        fr.Remarks = PLC.IO_db.Remarks(Type, Addr)
                        fr.Explain = PLC.IO_db.Explain(Type, Addr)
                        fr.Text = "S" & Format(Addr, 2) & vbTab & vbTab & vbTab & "注释编辑"
                        If fr.ShowDialog <> Windows.Forms.DialogResult.OK Then
                        Else
                            RemarksUpdate(fr.Remarks, fr.Explain)
                            RaiseEvent UpdateRemarks(Me)
                        End If
                        fr.Dispose()
                    Case Bit_Type.L
                        Dim fr As New RemarksEditForm
                        fr.Remarks = PLC.IO_db.Remarks(Type, Addr)
                        fr.Explain = PLC.IO_db.Explain(Type, Addr)
                        fr.Text = "L" & Format(Addr, 2) & vbTab & vbTab & vbTab & "注释编辑"
                        If fr.ShowDialog <> Windows.Forms.DialogResult.OK Then
                        Else
                            RemarksUpdate(fr.Remarks, fr.Explain)
                            RaiseEvent UpdateRemarks(Me)
                        End If
                        fr.Dispose()
                    Case Bit_Type.DT
                        Dim fr As New RemarksEditForm
                        fr.Remarks = PLC.IO_db.Remarks(Type, Addr)
                        fr.Explain = PLC.IO_db.Explain(Type, Addr)
                        fr.Text = "DT" & Format(Addr, 2) & vbTab & vbTab & vbTab & "注释编辑"
                        If fr.ShowDialog <> Windows.Forms.DialogResult.OK Then
                        Else
                            RemarksUpdate(fr.Remarks, fr.Explain)
                            RaiseEvent UpdateRemarks(Me)
                        End If
                        fr.Dispose()
                    Case Bit_Type.LW
                        Dim fr As New RemarksEditForm
                        fr.Remarks = PLC.IO_db.Remarks(Type, Addr)
                        fr.Explain = PLC.IO_db.Explain(Type, Addr)
                        fr.Text = "LW" & Format(Addr, 2) & vbTab & vbTab & vbTab & "注释编辑"
                        If fr.ShowDialog <> Windows.Forms.DialogResult.OK Then
                        Else
                            RemarksUpdate(fr.Remarks, fr.Explain)
                            RaiseEvent UpdateRemarks(Me)
                        End If
                        fr.Dispose()
                    ' All four timer types share the T title prefix, because they annotate the
                    ' same timer number; RemarksUpdate likewise stores them under the T type
                    ' string.
                    Case Bit_Type.T, Bit_Type.TS, Bit_Type.TS1, Bit_Type.TE
                        Dim fr As New RemarksEditForm
                        fr.Remarks = PLC.IO_db.Remarks(Type, Addr)
                        fr.Explain = PLC.IO_db.Explain(Type, Addr)
                        fr.Text = "T" & Format(Addr, 2) & vbTab & vbTab & vbTab & "注释编辑"
                        If fr.ShowDialog <> Windows.Forms.DialogResult.OK Then
                        Else
                            RemarksUpdate(fr.Remarks, fr.Explain)
                            RaiseEvent UpdateRemarks(Me)
                        End If
                        fr.Dispose()
                    ' Counter views CT, CS and CE share the C prefix in the title and are stored
                    ' under the CT type string in RemarksUpdate.
                    Case Bit_Type.CT, Bit_Type.CS, Bit_Type.CE
                        Dim fr As New RemarksEditForm
                        fr.Remarks = PLC.IO_db.Remarks(Type, Addr)
                        fr.Explain = PLC.IO_db.Explain(Type, Addr)
                        fr.Text = "C" & Format(Addr, 2) & vbTab & vbTab & vbTab & "注释编辑"
                        If fr.ShowDialog <> Windows.Forms.DialogResult.OK Then
                        Else
                            RemarksUpdate(fr.Remarks, fr.Explain)
                            RaiseEvent UpdateRemarks(Me)
                        End If
                        fr.Dispose()
                End Select
            End If


        End If
    End Sub

    ''' <summary>
    ''' Writes the edited remark and explanation for this lamp's bit into PLC.IO_db. It looks up the
    ''' row for the current type, address and slave 0, then either updates that row's text for the
    ''' current language or adds a new row. Plain bit types keep two decimals of the address, while
    ''' word, timer and counter types key on the integer part. Jog types fall through the Select and
    ''' write nothing.
    ''' </summary>
    Friend Sub RemarksUpdate(ByVal Remarks As String, ByVal Explain As String)
        ' Any failure in the query, update or add, including an AggregateException from .Result or
        ' .Wait(), ends up in the Catch below, so the caller never sees an exception.
        Try
            Select Case Type
                Case Bit_Type.X
                    ' Bit types are keyed by the address rounded to two decimals, so a bit such as
                    ' 10.05 gets its own row. For example, an Addr of 10.054 would be stored under
                    ' 10.05.
                    Dim rowAddr As Double = Math.Round(Addr, 2)

                    ' The query blocks on .Result, so the UI thread waits for the repository.
                    ' Item1 holds the matching rows. They all share rowAddr, and LINQ's OrderBy is
                    ' stable, so rows(0) is simply the first row the repository returned.
                    Dim rows = PLC.IO_db._repository.GetListAsync(Of Io_row)(Function(x) x.Addr = rowAddr AndAlso x.Type = Bit_Type.X.ToString AndAlso x.SlaveNum = 0).Result.Item1.OrderBy(Function(s) s.Addr).ToList

                    ' Only the English setting writes the _EN columns; every other language value
                    ' falls to Case Else and writes the _CN columns, so the two languages keep
                    ' separate texts in the same row.
                    Select Case Language.SysLanguage
                        Case Language.LanguageEnum.英文
                            ' Only the first match is changed; if several rows share this type,
                            ' address and slave 0, the others keep their old text.
                            If rows.Count > 0 Then
                                rows(0).R_EN = Remarks
                                rows(0).E_EN = Explain
                                ' .Wait() blocks until the update is saved, so the UpdateRemarks
                                ' event raised by the caller comes after the write has completed
                                ' or failed.
                                PLC.IO_db._repository.UpdateAsync(rows(0)).Wait()
                            Else
                                ' A new row is created when none exists. This English call passes
                                ' six arguments and the Chinese call below passes five, in
                                ' different positions; any change to Add's parameters has to keep
                                ' both calls matching.
                                PLC.IO_db.Add(rowAddr, Bit_Type.X.ToString, "", Remarks, "", Explain)
                            End If
                        ' Updates only the _CN columns, leaving any English text in the same row
                        ' as it was.
                        Case Else
                            If rows.Count > 0 Then
                                rows(0).R_CN = Remarks
                                rows(0).E_CN = Explain
                                PLC.IO_db._repository.UpdateAsync(rows(0)).Wait()
                            Else
                                PLC.IO_db.Add(rowAddr, Bit_Type.X.ToString, Remarks, "", Explain)
                            End If
                    End Select

                Case Bit_Type.Y
                    Dim rowAddr As Double = Math.Round(Addr, 2)
                    Dim rows = PLC.IO_db._repository.GetListAsync(Of Io_row)(Function(x) x.Addr = rowAddr AndAlso x.Type = Bit_Type.Y.ToString AndAlso x.SlaveNum = 0).Result.Item1.OrderBy(Function(s) s.Addr).ToList

                    Select Case Language.SysLanguage
                        Case Language.LanguageEnum.英文
                            If rows.Count > 0 Then
                                rows(0).R_EN = Remarks
                                rows(0).E_EN = Explain
                                PLC.IO_db._repository.UpdateAsync(rows(0)).Wait()
                            Else
                                PLC.IO_db.Add(rowAddr, Bit_Type.Y.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If rows.Count > 0 Then
                                rows(0).R_CN = Remarks
                                rows(0).E_CN = Explain
                                PLC.IO_db._repository.UpdateAsync(rows(0)).Wait()
                            Else
                                PLC.IO_db.Add(rowAddr, Bit_Type.Y.ToString, Remarks, "", Explain)
                            End If
                    End Select


                Case Bit_Type.R
                    Dim rowAddr As Double = Math.Round(Addr, 2)
                    Dim rows = PLC.IO_db._repository.GetListAsync(Of Io_row)(Function(x) x.Addr = rowAddr AndAlso x.Type = Bit_Type.R.ToString AndAlso x.SlaveNum = 0).Result.Item1.OrderBy(Function(s) s.Addr).ToList

                    Select Case Language.SysLanguage
                        Case Language.LanguageEnum.英文
                            If rows.Count > 0 Then
                                rows(0).R_EN = Remarks
                                rows(0).E_EN = Explain
                                PLC.IO_db._repository.UpdateAsync(rows(0)).Wait()
                            Else
                                PLC.IO_db.Add(rowAddr, Bit_Type.R.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If rows.Count > 0 Then
                                rows(0).R_CN = Remarks
                                rows(0).E_CN = Explain
                                PLC.IO_db._repository.UpdateAsync(rows(0)).Wait()
                            Else
                                PLC.IO_db.Add(rowAddr, Bit_Type.R.ToString, Remarks, "", Explain)
                            End If
                    End Select
                Case Bit_Type.HR
                    Dim rowAddr As Double = Math.Round(Addr, 2)
                    Dim rows = PLC.IO_db._repository.GetListAsync(Of Io_row)(Function(x) x.Addr = rowAddr AndAlso x.Type = Bit_Type.HR.ToString AndAlso x.SlaveNum = 0).Result.Item1.OrderBy(Function(s) s.Addr).ToList

                    Select Case Language.SysLanguage
                        Case Language.LanguageEnum.英文
                            If rows.Count > 0 Then
                                rows(0).R_EN = Remarks
                                rows(0).E_EN = Explain
                                PLC.IO_db._repository.UpdateAsync(rows(0)).Wait()
                            Else
                                PLC.IO_db.Add(rowAddr, Bit_Type.HR.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If rows.Count > 0 Then
                                rows(0).R_CN = Remarks
                                rows(0).E_CN = Explain
                                PLC.IO_db._repository.UpdateAsync(rows(0)).Wait()
                            Else
                                PLC.IO_db.Add(rowAddr, Bit_Type.HR.ToString, Remarks, "", Explain)
                            End If
                    End Select
                Case Bit_Type.S
                    Dim rowAddr As Double = Math.Round(Addr, 2)
                    Dim rows = PLC.IO_db._repository.GetListAsync(Of Io_row)(Function(x) x.Addr = rowAddr AndAlso x.Type = Bit_Type.S.ToString AndAlso x.SlaveNum = 0).Result.Item1.OrderBy(Function(s) s.Addr).ToList

                    Select Case Language.SysLanguage
                        Case Language.LanguageEnum.英文
                            If rows.Count > 0 Then
                                rows(0).R_EN = Remarks
                                rows(0).E_EN = Explain
                                PLC.IO_db._repository.UpdateAsync(rows(0)).Wait()
                            Else
                                PLC.IO_db.Add(rowAddr, Bit_Type.S.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If rows.Count > 0 Then
                                rows(0).R_CN = Remarks
                                rows(0).E_CN = Explain
                                PLC.IO_db._repository.UpdateAsync(rows(0)).Wait()
                            Else
                                PLC.IO_db.Add(rowAddr, Bit_Type.S.ToString, Remarks, "", Explain)
                            End If
                    End Select
                Case Bit_Type.L
                    Dim rowAddr As Double = Math.Round(Addr, 2)
                    Dim rows = PLC.IO_db._repository.GetListAsync(Of Io_row)(Function(x) x.Addr = rowAddr AndAlso x.Type = Bit_Type.L.ToString AndAlso x.SlaveNum = 0).Result.Item1.OrderBy(Function(s) s.Addr).ToList

                    Select Case Language.SysLanguage
                        Case Language.LanguageEnum.英文
                            If rows.Count > 0 Then
                                rows(0).R_EN = Remarks
                                rows(0).E_EN = Explain
                                PLC.IO_db._repository.UpdateAsync(rows(0)).Wait()
                            Else
                                PLC.IO_db.Add(rowAddr, Bit_Type.L.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If rows.Count > 0 Then
                                rows(0).R_CN = Remarks
                                rows(0).E_CN = Explain
                                PLC.IO_db._repository.UpdateAsync(rows(0)).Wait()
                            Else
                                PLC.IO_db.Add(rowAddr, Bit_Type.L.ToString, Remarks, "", Explain)
                            End If
                    End Select
                Case Bit_Type.DT
                    ' Word addresses are truncated with Int, so every bit of one word shares a
                    ' single row; for example, DT 12.05 and DT 12.10 both edit the row for 12.
                    Dim rowAddr As Double = Int(Addr)
                    Dim rows = PLC.IO_db._repository.GetListAsync(Of Io_row)(Function(x) x.Addr = rowAddr AndAlso x.Type = Bit_Type.DT.ToString AndAlso x.SlaveNum = 0).Result.Item1.OrderBy(Function(s) s.Addr).ToList

                    Select Case Language.SysLanguage
                        Case Language.LanguageEnum.英文
                            If rows.Count > 0 Then
                                rows(0).R_EN = Remarks
                                rows(0).E_EN = Explain
                                PLC.IO_db._repository.UpdateAsync(rows(0)).Wait()
                            Else
                                PLC.IO_db.Add(rowAddr, Bit_Type.DT.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If rows.Count > 0 Then
                                rows(0).R_CN = Remarks
                                rows(0).E_CN = Explain
                                PLC.IO_db._repository.UpdateAsync(rows(0)).Wait()
                            Else
                                PLC.IO_db.Add(rowAddr, Bit_Type.DT.ToString, Remarks, "", Explain)
                            End If
                    End Select
                Case Bit_Type.LW
                    Dim rowAddr As Double = Int(Addr)
                    Dim rows = PLC.IO_db._repository.GetListAsync(Of Io_row)(Function(x) x.Addr = rowAddr AndAlso x.Type = Bit_Type.LW.ToString AndAlso x.SlaveNum = 0).Result.Item1.OrderBy(Function(s) s.Addr).ToList

                    Select Case Language.SysLanguage
                        Case Language.LanguageEnum.英文
                            If rows.Count > 0 Then
                                rows(0).R_EN = Remarks
                                rows(0).E_EN = Explain
                                PLC.IO_db._repository.UpdateAsync(rows(0)).Wait()
                            Else
                                PLC.IO_db.Add(rowAddr, Bit_Type.LW.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If rows.Count > 0 Then
                                rows(0).R_CN = Remarks
                                rows(0).E_CN = Explain
                                PLC.IO_db._repository.UpdateAsync(rows(0)).Wait()
                            Else
                                PLC.IO_db.Add(rowAddr, Bit_Type.LW.ToString, Remarks, "", Explain)
                            End If
                    End Select
                ' Any of the four timer views edits the same row, found with the T type string and
                ' the integer timer number, so a remark entered on a TS lamp is the one a T lamp
                ' for the same number shows.
                Case Bit_Type.T, Bit_Type.TS, Bit_Type.TS1, Bit_Type.TE
                    Dim rowAddr As Double = Int(Addr)
                    ' The filter uses Bit_Type.T.ToString rather than the lamp's own Type, which
                    ' is what merges the four timer views into one row.
                    Dim rows = PLC.IO_db._repository.GetListAsync(Of Io_row)(Function(x) x.Addr = rowAddr AndAlso x.Type = Bit_Type.T.ToString AndAlso x.SlaveNum = 0).Result.Item1.OrderBy(Function(s) s.Addr).ToList

                    Select Case Language.SysLanguage
                        Case Language.LanguageEnum.英文
                            If rows.Count > 0 Then
                                rows(0).R_EN = Remarks
                                rows(0).E_EN = Explain
                                PLC.IO_db._repository.UpdateAsync(rows(0)).Wait()
                            Else
                                PLC.IO_db.Add(rowAddr, Bit_Type.T.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If rows.Count > 0 Then
                                rows(0).R_CN = Remarks
                                rows(0).E_CN = Explain
                                PLC.IO_db._repository.UpdateAsync(rows(0)).Wait()
                            Else
                                PLC.IO_db.Add(rowAddr, Bit_Type.T.ToString, Remarks, "", Explain)
                            End If
                    End Select
                ' CT, CS and CE all read and write the row stored under the CT type string for the
                ' integer counter number.
                Case Bit_Type.CT, Bit_Type.CS, Bit_Type.CE
                    Dim rowAddr As Double = Int(Addr)
                    Dim rows = PLC.IO_db._repository.GetListAsync(Of Io_row)(Function(x) x.Addr = rowAddr AndAlso x.Type = Bit_Type.CT.ToString AndAlso x.SlaveNum = 0).Result.Item1.OrderBy(Function(s) s.Addr).ToList

                    Select Case Language.SysLanguage
                        Case Language.LanguageEnum.英文
                            If rows.Count > 0 Then
                                rows(0).R_EN = Remarks
                                rows(0).E_EN = Explain
                                PLC.IO_db._repository.UpdateAsync(rows(0)).Wait()
                            Else
                                PLC.IO_db.Add(rowAddr, Bit_Type.CT.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If rows.Count > 0 Then
                                rows(0).R_CN = Remarks
                                rows(0).E_CN = Explain
                                PLC.IO_db._repository.UpdateAsync(rows(0)).Wait()
                            Else
                                PLC.IO_db.Add(rowAddr, Bit_Type.CT.ToString, Remarks, "", Explain)
                            End If
                    End Select
            End Select
        Catch ex As Exception
            ' The full exception text is shown to the user and the method returns normally;
            ' nothing is rethrown and no retry is attempted.
            MsgBox(ex.ToString)

        End Try
    End Sub
#End Region

End Class
