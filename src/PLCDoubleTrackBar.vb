' Binds a two-thumb track bar to a pair of PLC memory values and keeps the two in step in both
' directions. Type chooses the PLC area: DT, WX, WY, WR, WHR, WS, WL, LW, or timer and counter
' values. DTType chooses which typed member of an entry is used, and the two setters together
' narrow DTType so that only some combinations stay stored. The left thumb maps to the entry at
' Addr and the right thumb to an entry a fixed distance after it, and that distance depends on
' DTType. The change handlers push a thumb's new value into PLC, while Read, called from outside,
' pulls both values back and recomputes Enabled; RemarksUpdate stores remark and explanation text
' for the address in the IO database, in the fields of the current system language.
Imports System.Linq.Expressions
Imports System.Drawing.Design
Imports System.ComponentModel
Imports System.Runtime.CompilerServices
Imports System.Windows.Forms
Imports Kintai.Repositories

''' <summary>
''' Builds on DoubleTrackBar: its LeftValueChanged and RightValueChanged events, ValueLeft,
''' ValueRight, SelectedThumb and SetDefaults are the base members this class drives, while all PLC
''' access goes through the shared PLC object.
''' </summary>
Public Class PLCDoubleTrackBar
    Inherits DoubleTrackBar
    ''' <summary>
    ''' Start address of the pair: the left value lives here and the right value at a
    ''' DTType-dependent offset after it. It is only set through Addr, which passes it through
    ''' PLC.DataAddrChecked with the area current at that moment.
    ''' </summary>
    Private Myaddr As UShort = 0
    ''' <summary>
    ''' Minimum PLC.User level needed for Read to enable the control; the test is PLC.User &gt;=
    ''' MyUser, so it follows the numeric order of the enum values.
    ''' </summary>
    Private MyUser As _User = _User.操作员
    ''' <summary>
    ''' When True, Read enables the control only while PLC.Manual(MyManualNum) is True; when False
    ''' the manual flag has no effect on Enabled.
    ''' </summary>
    Private man As Boolean = False
    ''' <summary>
    ''' Index into PLC.Manual. Read evaluates PLC.Manual at this index on every call, because Or
    ''' does not short-circuit, but the result only matters while man is True.
    ''' </summary>
    Private MyManualNum As Integer = 0
    ''' <summary>
    ''' External switch ANDed into Enabled by Read; False keeps the control disabled whatever the
    ''' user level or manual state is.
    ''' </summary>
    Private MyEnabled As Boolean = True
    ''' <summary>
    ''' Which typed member of a PLC entry is used. It starts at U, but both the DTType and Type
    ''' setters replace U with S, so U stays only while neither setter has run since construction.
    ''' </summary>
    Private MyDtType As DT_Type = DT_Type.U
    ''' <summary>
    ''' Which PLC area the pair belongs to; defaults to DT. Every Select Case in the two change
    ''' handlers, Read and RemarksUpdate branches on this value.
    ''' </summary>
    Private MyType As Data_Type = Data_Type.DT
    ''' <summary>
    ''' Carries a Double and is raised only through OnDataUpdate.
    ''' </summary>
    Public Event DataUpdate(ByVal NewValue As Double)
    ''' <summary>
    ''' Single place that raises DataUpdate, so subscribers receive exactly the value the caller
    ''' passes in.
    ''' </summary>
    Private Sub OnDataUpdate(ByVal NewValue As Double)
        RaiseEvent DataUpdate(NewValue)
    End Sub
    ''' <summary>
    ''' Base defaults are applied first so that the two assignments after it decide the final Anchor
    ''' and TabStop, whatever SetDefaults itself sets.
    ''' </summary>
    Sub New()
        MyBase.SetDefaults()
        ' Nothing converts to the zero value of AnchorStyles, which is None, so the control is not
        ' anchored to any edge of its parent.
        MyBase.Anchor = Nothing
        ' Keeps the control out of the Tab key order, so it gets focus only when clicked or
        ' focused in code.
        MyBase.TabStop = False
    End Sub
    ''' <summary>
    ''' Setting Addr validates the value against the current Type. When both are set in code, set
    ''' Type first, because changing Type later does not re-run the check on the stored address.
    ''' </summary>
    <CategoryAttribute("PLC"),
   DescriptionAttribute("地址"),
   BrowsableAttribute(True)>
    Public Property Addr() As UShort
        Get
            Return Myaddr
        End Get
        Set(ByVal value As UShort)
            ' PLC.DataAddrChecked receives the requested address and the current area, and its
            ' return value is what gets stored, so reading Addr back may give a different number
            ' from the one assigned.
            Myaddr = PLC.DataAddrChecked(value, MyType)
        End Set
    End Property
    ''' <summary>
    ''' The getter returns the stored kind, which can differ from the last value assigned because
    ''' the setter below rewrites some requests.
    ''' </summary>
    <Browsable(True)>
    <CategoryAttribute("PLC")>
    <DescriptionAttribute("数据类型")>
    Public Property DTType() As DT_Type
        Get
            Return MyDtType
        End Get
        Set(ByVal value As DT_Type)
            ' For timer, counter and axis areas the requested kind is ignored and S is stored; for
            ' example, Type = C_SV followed by DTType = F leaves S.
            Select Case MyType
                Case Data_Type.T_EV, Data_Type.T_SV, Data_Type.C_SV, Data_Type.C_EV, Data_Type.Axis_Position, Data_Type.Axis_Encoder, Data_Type.Axis_Current_Speed
                    MyDtType = DT_Type.S
                Case Else
                    ' For every other area, U, D and ULng are turned into S and any other kind is
                    ' kept as given. With Type = WR, assigning D stores S, while assigning L
                    ' stores L.
                    Select Case value
                        Case DT_Type.U, DT_Type.D, DT_Type.ULng
                            MyDtType = DT_Type.S
                        Case Else
                            MyDtType = value
                    End Select

            End Select

        End Set
    End Property
    ''' <summary>
    ''' Stores the new area, then re-applies the same narrowing rule as DTType to the kind already
    ''' stored, so the pair obeys that rule whichever of the two properties is set last.
    ''' </summary>
    <DescriptionAttribute("类型"),
    CategoryAttribute("PLC"),
    BrowsableAttribute(True)>
    Public Property Type() As Data_Type
        Get
            Return MyType
        End Get
        Set(ByVal value As Data_Type)
            ' Stored before the Select so that the narrowing below tests the new area, not the old
            ' one.
            MyType = value
            Select Case MyType
                Case Data_Type.T_EV, Data_Type.T_SV, Data_Type.C_SV, Data_Type.C_EV, Data_Type.Axis_Position, Data_Type.Axis_Encoder, Data_Type.Axis_Current_Speed
                    ' Switching to a timer, counter or axis area always drops the stored kind to
                    ' S, so switching back to DT afterwards does not restore an earlier F or L.
                    MyDtType = DT_Type.S
                Case Else
                    ' Only U, D and ULng are replaced here; S, L, F, DF and Lng carry over
                    ' unchanged when the area changes. For example, WR with F becomes DT with F.
                    Select Case MyDtType
                        Case DT_Type.U, DT_Type.D, DT_Type.ULng
                            MyDtType = DT_Type.S
                    End Select
            End Select
        End Set
    End Property
    ''' <summary>
    ''' Backed by man, which Read uses to decide whether PLC.Manual gates the control.
    ''' </summary>
    <CategoryAttribute("PLC"),
    BrowsableAttribute(True),
    DescriptionAttribute("手动状态下运行")>
    Public Property Manual As Boolean
        Get
            Return man
        End Get
        Set(ByVal value As Boolean)
            man = value
        End Set
    End Property
    ''' <summary>
    ''' Stored as given in MyManualNum and used by Read as the index into PLC.Manual.
    ''' </summary>
    <CategoryAttribute("PLC"),
        BrowsableAttribute(True),
    DescriptionAttribute("手动编号")>
    Public Property ManualNum As Integer
        Get
            Return MyManualNum
        End Get
        Set(ByVal value As Integer)
            MyManualNum = value
        End Set
    End Property
    ''' <summary>
    ''' Stored in MyUser and compared by Read against PLC.User with &gt;=.
    ''' </summary>
    <CategoryAttribute("PLC"),
    DescriptionAttribute("操作用户"),
    BrowsableAttribute(True)>
    Public Property UserNum As _User
        Get
            Return MyUser
        End Get
        Set(ByVal value As _User)
            MyUser = value
        End Set
    End Property
    ''' <summary>
    ''' Extra enable switch. The setter only stores the flag, so Enabled changes on the next call to
    ''' Read, not here.
    ''' </summary>
    <Browsable(True)>
    <CategoryAttribute("PLC")>
    <Description("外部控制")>
    Public Property EEnabled As Boolean
        Get
            Return MyEnabled
        End Get
        Set(ByVal value As Boolean)
            MyEnabled = value
        End Set
    End Property

    ''' <summary>
    ''' Runs whenever the base raises LeftValueChanged and copies ValueLeft into the PLC entry at
    ''' Myaddr, picking the area from MyType and the member from MyDtType. The left value always
    ''' uses Myaddr itself with no offset, matching Read, so the pair's first element is at Addr for
    ''' every kind.
    ''' </summary>
    Private Sub PLCDoubleTrackBar_LeftValueChanged(sender As Object, e As EventArgs) Handles Me.LeftValueChanged
        ' Areas without a branch here, such as the axis types, write nothing, and neither does a
        ' kind missing from the inner Select.
        Select Case MyType
            Case Data_Type.DT
                Select Case MyDtType
                    Case DT_Type.U
                        ' U can only be reached while MyDtType still holds its initial value; once
                        ' DTType or Type has been set, U has become S.
                        PLC.DT(Myaddr).U = ValueLeft
                    Case DT_Type.S
                        PLC.DT(Myaddr).S = ValueLeft
                    Case DT_Type.D
                        PLC.DT(Myaddr).D = ValueLeft
                    Case DT_Type.L
                        PLC.DT(Myaddr).L = ValueLeft
                    Case DT_Type.F
                        PLC.DT(Myaddr).F = ValueLeft
                    Case DT_Type.DF
                        PLC.DT(Myaddr).DF = ValueLeft
                    Case DT_Type.ULng
                        PLC.DT(Myaddr).ULng = ValueLeft
                    Case DT_Type.Lng
                        PLC.DT(Myaddr).Lng = ValueLeft
                End Select
            ' WX, WY, WR, WHR, WS, WL and LW repeat the DT layout with their own area, so any
            ' change to the member mapping has to be made in every branch, and in Read and the
            ' right-value handler too.
            Case Data_Type.WX
                Select Case MyDtType
                    Case DT_Type.U
                        PLC.WX(Myaddr).U = ValueLeft
                    Case DT_Type.S
                        PLC.WX(Myaddr).S = ValueLeft
                    Case DT_Type.D
                        PLC.WX(Myaddr).D = ValueLeft
                    Case DT_Type.L
                        PLC.WX(Myaddr).L = ValueLeft
                    Case DT_Type.F
                        PLC.WX(Myaddr).F = ValueLeft
                    Case DT_Type.DF
                        PLC.WX(Myaddr).DF = ValueLeft
                    Case DT_Type.ULng
                        PLC.WX(Myaddr).ULng = ValueLeft
                    Case DT_Type.Lng
                        PLC.WX(Myaddr).Lng = ValueLeft
                End Select
            Case Data_Type.WY
                Select Case MyDtType
                    Case DT_Type.U
                        PLC.WY(Myaddr).U = ValueLeft
                    Case DT_Type.S
                        PLC.WY(Myaddr).S = ValueLeft
                    Case DT_Type.D
                        PLC.WY(Myaddr).D = ValueLeft
                    Case DT_Type.L
                        PLC.WY(Myaddr).L = ValueLeft
                    Case DT_Type.F
                        PLC.WY(Myaddr).F = ValueLeft
                    Case DT_Type.DF
                        PLC.WY(Myaddr).DF = ValueLeft
                    Case DT_Type.ULng
                        PLC.WY(Myaddr).ULng = ValueLeft
                    Case DT_Type.Lng
                        PLC.WY(Myaddr).Lng = ValueLeft
                End Select
            Case Data_Type.WR
                Select Case MyDtType
                    Case DT_Type.U
                        PLC.WR(Myaddr).U = ValueLeft
                    Case DT_Type.S
                        PLC.WR(Myaddr).S = ValueLeft
                    Case DT_Type.D
                        PLC.WR(Myaddr).D = ValueLeft
                    Case DT_Type.L
                        PLC.WR(Myaddr).L = ValueLeft
                    Case DT_Type.F
                        PLC.WR(Myaddr).F = ValueLeft
                    Case DT_Type.DF
                        PLC.WR(Myaddr).DF = ValueLeft
                    Case DT_Type.ULng
                        PLC.WR(Myaddr).ULng = ValueLeft
                    Case DT_Type.Lng
                        PLC.WR(Myaddr).Lng = ValueLeft
                End Select
            Case Data_Type.WHR
                Select Case MyDtType
                    Case DT_Type.U
                        PLC.WHR(Myaddr).U = ValueLeft
                    Case DT_Type.S
                        PLC.WHR(Myaddr).S = ValueLeft
                    Case DT_Type.D
                        PLC.WHR(Myaddr).D = ValueLeft
                    Case DT_Type.L
                        PLC.WHR(Myaddr).L = ValueLeft
                    Case DT_Type.F
                        PLC.WHR(Myaddr).F = ValueLeft
                    Case DT_Type.DF
                        PLC.WHR(Myaddr).DF = ValueLeft
                    Case DT_Type.ULng
                        PLC.WHR(Myaddr).ULng = ValueLeft
                    Case DT_Type.Lng
                        PLC.WHR(Myaddr).Lng = ValueLeft
                End Select
            Case Data_Type.WS
                Select Case MyDtType
                    Case DT_Type.U
                        PLC.WS(Myaddr).U = ValueLeft
                    Case DT_Type.S
                        PLC.WS(Myaddr).S = ValueLeft
                    Case DT_Type.D
                        PLC.WS(Myaddr).D = ValueLeft
                    Case DT_Type.L
                        PLC.WS(Myaddr).L = ValueLeft
                    Case DT_Type.F
                        PLC.WS(Myaddr).F = ValueLeft
                    Case DT_Type.DF
                        PLC.WS(Myaddr).DF = ValueLeft
                    Case DT_Type.ULng
                        PLC.WS(Myaddr).ULng = ValueLeft
                    Case DT_Type.Lng
                        PLC.WS(Myaddr).Lng = ValueLeft
                End Select
            ' Timer and counter values have no member split: SV or EV of the timer or counter
            ' numbered Myaddr is written directly, and MyDtType is not consulted.
            Case Data_Type.T_SV
                PLC.T(Myaddr).SV = ValueLeft
            Case Data_Type.T_EV
                PLC.T(Myaddr).EV = ValueLeft
            Case Data_Type.C_SV
                PLC.C(Myaddr).SV = ValueLeft
            Case Data_Type.C_EV
                PLC.C(Myaddr).EV = ValueLeft
            Case Data_Type.WL
                Select Case MyDtType
                    Case DT_Type.U
                        PLC.WL(Myaddr).U = ValueLeft
                    Case DT_Type.S
                        PLC.WL(Myaddr).S = ValueLeft
                    Case DT_Type.D
                        PLC.WL(Myaddr).D = ValueLeft
                    Case DT_Type.L
                        PLC.WL(Myaddr).L = ValueLeft
                    Case DT_Type.F
                        PLC.WL(Myaddr).F = ValueLeft
                    Case DT_Type.DF
                        PLC.WL(Myaddr).DF = ValueLeft
                    Case DT_Type.ULng
                        PLC.WL(Myaddr).ULng = ValueLeft
                    Case DT_Type.Lng
                        PLC.WL(Myaddr).Lng = ValueLeft
                End Select
            Case Data_Type.LW
                Select Case MyDtType
                    Case DT_Type.U
                        PLC.LW(Myaddr).U = ValueLeft
                    Case DT_Type.S
                        PLC.LW(Myaddr).S = ValueLeft
                    Case DT_Type.D
                        PLC.LW(Myaddr).D = ValueLeft
                    Case DT_Type.L
                        PLC.LW(Myaddr).L = ValueLeft
                    Case DT_Type.F
                        PLC.LW(Myaddr).F = ValueLeft
                    Case DT_Type.DF
                        PLC.LW(Myaddr).DF = ValueLeft
                    Case DT_Type.ULng
                        PLC.LW(Myaddr).ULng = ValueLeft
                    Case DT_Type.Lng
                        PLC.LW(Myaddr).Lng = ValueLeft
                End Select
        End Select
    End Sub

    ''' <summary>
    ''' Mirror of the left handler for ValueRight, but the target lies past the left value by an
    ''' offset fixed by MyDtType: +1 for U and S, +2 for D, L and F, +4 for DF, ULng and Lng. For
    ''' example, DT area, Addr 100 and kind F writes the right value to DT(102).
    ''' </summary>
    Private Sub PLCDoubleTrackBar_RightValueChanged(sender As Object, e As EventArgs) Handles Me.RightValueChanged
        Select Case MyType
            Case Data_Type.DT
                Select Case MyDtType
                    Case DT_Type.U
                        ' Myaddr is UShort and the literal is Integer, so the sum is computed as
                        ' Integer: with Addr 65535, the index becomes 65536 rather than wrapping
                        ' to 0.
                        PLC.DT(Myaddr + 1).U = ValueRight
                    Case DT_Type.S
                        PLC.DT(Myaddr + 1).S = ValueRight
                    Case DT_Type.D
                        ' The offset is 2 from here on. These offsets must stay equal to the ones
                        ' in Read, or the bar would read back a different entry from the one it
                        ' wrote.
                        PLC.DT(Myaddr + 2).D = ValueRight
                    Case DT_Type.L
                        PLC.DT(Myaddr + 2).L = ValueRight
                    Case DT_Type.F
                        PLC.DT(Myaddr + 2).F = ValueRight
                    Case DT_Type.DF
                        ' Offset 4 applies to DF, ULng and Lng; with Addr 200 the right value goes
                        ' to entry 204.
                        PLC.DT(Myaddr + 4).DF = ValueRight
                    Case DT_Type.ULng
                        PLC.DT(Myaddr + 4).ULng = ValueRight
                    Case DT_Type.Lng
                        PLC.DT(Myaddr + 4).Lng = ValueRight
                End Select
            ' Same offsets for WX and every word area below; only the array being indexed changes.
            Case Data_Type.WX
                Select Case MyDtType
                    Case DT_Type.U
                        PLC.WX(Myaddr + 1).U = ValueRight
                    Case DT_Type.S
                        PLC.WX(Myaddr + 1).S = ValueRight
                    Case DT_Type.D
                        PLC.WX(Myaddr + 2).D = ValueRight
                    Case DT_Type.L
                        PLC.WX(Myaddr + 2).L = ValueRight
                    Case DT_Type.F
                        PLC.WX(Myaddr + 2).F = ValueRight
                    Case DT_Type.DF
                        PLC.WX(Myaddr + 4).DF = ValueRight
                    Case DT_Type.ULng
                        PLC.WX(Myaddr + 4).ULng = ValueRight
                    Case DT_Type.Lng
                        PLC.WX(Myaddr + 4).Lng = ValueRight
                End Select
            Case Data_Type.WY
                Select Case MyDtType
                    Case DT_Type.U
                        PLC.WY(Myaddr + 1).U = ValueRight
                    Case DT_Type.S
                        PLC.WY(Myaddr + 1).S = ValueRight
                    Case DT_Type.D
                        PLC.WY(Myaddr + 2).D = ValueRight
                    Case DT_Type.L
                        PLC.WY(Myaddr + 2).L = ValueRight
                    Case DT_Type.F
                        PLC.WY(Myaddr + 2).F = ValueRight
                    Case DT_Type.DF
                        PLC.WY(Myaddr + 4).DF = ValueRight
                    Case DT_Type.ULng
                        PLC.WY(Myaddr + 4).ULng = ValueRight
                    Case DT_Type.Lng
                        PLC.WY(Myaddr + 4).Lng = ValueRight
                End Select
            Case Data_Type.WR
                Select Case MyDtType
                    Case DT_Type.U
                        PLC.WR(Myaddr + 1).U = ValueRight
                    Case DT_Type.S
                        PLC.WR(Myaddr + 1).S = ValueRight
                    Case DT_Type.D
                        PLC.WR(Myaddr + 2).D = ValueRight
                    Case DT_Type.L
                        PLC.WR(Myaddr + 2).L = ValueRight
                    Case DT_Type.F
                        PLC.WR(Myaddr + 2).F = ValueRight
                    Case DT_Type.DF
                        PLC.WR(Myaddr + 4).DF = ValueRight
                    Case DT_Type.ULng
                        PLC.WR(Myaddr + 4).ULng = ValueRight
                    Case DT_Type.Lng
                        PLC.WR(Myaddr + 4).Lng = ValueRight
                End Select
            Case Data_Type.WHR
                Select Case MyDtType
                    Case DT_Type.U
                        PLC.WHR(Myaddr + 1).U = ValueRight
                    Case DT_Type.S
                        PLC.WHR(Myaddr + 1).S = ValueRight
                    Case DT_Type.D
                        PLC.WHR(Myaddr + 2).D = ValueRight
                    Case DT_Type.L
                        PLC.WHR(Myaddr + 2).L = ValueRight
                    Case DT_Type.F
                        PLC.WHR(Myaddr + 2).F = ValueRight
                    Case DT_Type.DF
                        PLC.WHR(Myaddr + 4).DF = ValueRight
                    Case DT_Type.ULng
                        PLC.WHR(Myaddr + 4).ULng = ValueRight
                    Case DT_Type.Lng
                        PLC.WHR(Myaddr + 4).Lng = ValueRight
                End Select
            Case Data_Type.WS
                Select Case MyDtType
                    Case DT_Type.U
                        PLC.WS(Myaddr + 1).U = ValueRight
                    Case DT_Type.S
                        PLC.WS(Myaddr + 1).S = ValueRight
                    Case DT_Type.D
                        PLC.WS(Myaddr + 2).D = ValueRight
                    Case DT_Type.L
                        PLC.WS(Myaddr + 2).L = ValueRight
                    Case DT_Type.F
                        PLC.WS(Myaddr + 2).F = ValueRight
                    Case DT_Type.DF
                        PLC.WS(Myaddr + 4).DF = ValueRight
                    Case DT_Type.ULng
                        PLC.WS(Myaddr + 4).ULng = ValueRight
                    Case DT_Type.Lng
                        PLC.WS(Myaddr + 4).Lng = ValueRight
                End Select
            ' Timers and counters use the next number, Myaddr + 1, for the right value regardless
            ' of kind; with Addr 5 the thumbs map to T(5) and T(6).
            Case Data_Type.T_SV
                PLC.T(Myaddr + 1).SV = ValueRight
            Case Data_Type.T_EV
                PLC.T(Myaddr + 1).EV = ValueRight
            Case Data_Type.C_SV
                PLC.C(Myaddr + 1).SV = ValueRight
            Case Data_Type.C_EV
                PLC.C(Myaddr + 1).EV = ValueRight
            Case Data_Type.WL
                Select Case MyDtType
                    Case DT_Type.U
                        PLC.WL(Myaddr + 1).U = ValueRight
                    Case DT_Type.S
                        PLC.WL(Myaddr + 1).S = ValueRight
                    Case DT_Type.D
                        PLC.WL(Myaddr + 2).D = ValueRight
                    Case DT_Type.L
                        PLC.WL(Myaddr + 2).L = ValueRight
                    Case DT_Type.F
                        PLC.WL(Myaddr + 2).F = ValueRight
                    Case DT_Type.DF
                        PLC.WL(Myaddr + 4).DF = ValueRight
                    Case DT_Type.ULng
                        PLC.WL(Myaddr + 4).ULng = ValueRight
                    Case DT_Type.Lng
                        PLC.WL(Myaddr + 4).Lng = ValueRight
                End Select
            Case Data_Type.LW
                Select Case MyDtType
                    Case DT_Type.U
                        PLC.LW(Myaddr + 1).U = ValueRight
                    Case DT_Type.S
                        PLC.LW(Myaddr + 1).S = ValueRight
                    Case DT_Type.D
                        PLC.LW(Myaddr + 2).D = ValueRight
                    Case DT_Type.L
                        PLC.LW(Myaddr + 2).L = ValueRight
                    Case DT_Type.F
                        PLC.LW(Myaddr + 2).F = ValueRight
                    Case DT_Type.DF
                        PLC.LW(Myaddr + 4).DF = ValueRight
                    Case DT_Type.ULng
                        PLC.LW(Myaddr + 4).ULng = ValueRight
                    Case DT_Type.Lng
                        PLC.LW(Myaddr + 4).Lng = ValueRight
                End Select
        End Select
    End Sub
    ''' <summary>
    ''' Refresh from the PLC side. It writes nothing to PLC itself: it recomputes Enabled, then
    ''' copies PLC values into ValueLeft and ValueRight with the same address rules as the two
    ''' change handlers. Whichever thumb is currently selected keeps its value.
    ''' </summary>
    Public Sub Read()
        ' The parenthesised Or is computed first, then both Ands. For example, man True with
        ' PLC.Manual(ManualNum) False makes the whole expression False whatever MyEnabled and the
        ' user level are, while man False skips the manual check entirely. With MyEnabled True and
        ' the manual part True, the result then depends only on PLC.User >= MyUser.
        Me.Enabled = (PLC.Manual(Me.ManualNum) = True Or man = False) And MyEnabled = True And PLC.User >= MyUser
        ' SelectedThumb decides what is refreshed: None updates both thumbs, Left updates only the
        ' right value, and Right updates only the left value.
        Select Case MyBase.SelectedThumb
            ' Nothing selected: both thumbs are overwritten with the current PLC contents.
            Case DoubleTrackBar.Thumbs.None
                Select Case MyType
                    Case Data_Type.DT
                        Select Case MyDtType
                            Case DT_Type.U
                                ValueLeft = PLC.DT(Myaddr).U
                                ' Same offsets as the right-value handler, here +1 for U and S,
                                ' later +2 for D, L and F and +4 for DF, ULng and Lng.
                                ValueRight = PLC.DT(Myaddr + 1).U
                            Case DT_Type.S
                                ValueLeft = PLC.DT(Myaddr).S
                                ValueRight = PLC.DT(Myaddr + 1).S
                            Case DT_Type.D
                                ValueLeft = PLC.DT(Myaddr).D
                                ' Example: Addr 10 with kind D reads DT(10).D into the left thumb
                                ' and DT(12).D into the right.
                                ValueRight = PLC.DT(Myaddr + 2).D
                            Case DT_Type.L
                                ValueLeft = PLC.DT(Myaddr).L
                                ValueRight = PLC.DT(Myaddr + 2).L
                            Case DT_Type.F
                                ValueLeft = PLC.DT(Myaddr).F
                                ValueRight = PLC.DT(Myaddr + 2).F
                            Case DT_Type.DF
                                ValueLeft = PLC.DT(Myaddr).DF
                                ' DF reads its right value from Myaddr + 4; for example, Addr 0
                                ' uses entries 0 and 4.
                                ValueRight = PLC.DT(Myaddr + 4).DF
                            Case DT_Type.ULng
                                ValueLeft = PLC.DT(Myaddr).ULng
                                ValueRight = PLC.DT(Myaddr + 4).ULng
                            Case DT_Type.Lng
                                ValueLeft = PLC.DT(Myaddr).Lng
                                ValueRight = PLC.DT(Myaddr + 4).Lng
                        End Select
                    ' The word areas below repeat the DT table, each indexing its own PLC array.
                    Case Data_Type.WX
                        Select Case MyDtType
                            Case DT_Type.U
                                ValueLeft = PLC.WX(Myaddr).U
                                ValueRight = PLC.WX(Myaddr + 1).U
                            Case DT_Type.S
                                ValueLeft = PLC.WX(Myaddr).S
                                ValueRight = PLC.WX(Myaddr + 1).S
                            Case DT_Type.D
                                ValueLeft = PLC.WX(Myaddr).D
                                ValueRight = PLC.WX(Myaddr + 2).D
                            Case DT_Type.L
                                ValueLeft = PLC.WX(Myaddr).L
                                ValueRight = PLC.WX(Myaddr + 2).L
                            Case DT_Type.F
                                ValueLeft = PLC.WX(Myaddr).F
                                ValueRight = PLC.WX(Myaddr + 2).F
                            Case DT_Type.DF
                                ValueLeft = PLC.WX(Myaddr).DF
                                ValueRight = PLC.WX(Myaddr + 4).DF
                            Case DT_Type.ULng
                                ValueLeft = PLC.WX(Myaddr).ULng
                                ValueRight = PLC.WX(Myaddr + 4).ULng
                            Case DT_Type.Lng
                                ValueLeft = PLC.WX(Myaddr).Lng
                                ValueRight = PLC.WX(Myaddr + 4).Lng
                        End Select
                    Case Data_Type.WY
                        Select Case MyDtType
                            Case DT_Type.U
                                ValueLeft = PLC.WY(Myaddr).U
                                ValueRight = PLC.WY(Myaddr + 1).U
                            Case DT_Type.S
                                ValueLeft = PLC.WY(Myaddr).S
                                ValueRight = PLC.WY(Myaddr + 1).S
                            Case DT_Type.D
                                ValueLeft = PLC.WY(Myaddr).D
                                ValueRight = PLC.WY(Myaddr + 2).D
                            Case DT_Type.L
                                ValueLeft = PLC.WY(Myaddr).L
                                ValueRight = PLC.WY(Myaddr + 2).L
                            Case DT_Type.F
                                ValueLeft = PLC.WY(Myaddr).F
                                ValueRight = PLC.WY(Myaddr + 2).F
                            Case DT_Type.DF
                                ValueLeft = PLC.WY(Myaddr).DF
                                ValueRight = PLC.WY(Myaddr + 4).DF
                            Case DT_Type.ULng
                                ValueLeft = PLC.WY(Myaddr).ULng
                                ValueRight = PLC.WY(Myaddr + 4).ULng
                            Case DT_Type.Lng
                                ValueLeft = PLC.WY(Myaddr).Lng
                                ValueRight = PLC.WY(Myaddr + 4).Lng
                        End Select
                    Case Data_Type.WR
                        Select Case MyDtType
                            Case DT_Type.U
                                ValueLeft = PLC.WR(Myaddr).U
                                ValueRight = PLC.WR(Myaddr + 1).U
                            Case DT_Type.S
                                ValueLeft = PLC.WR(Myaddr).S
                                ValueRight = PLC.WR(Myaddr + 1).S
                            Case DT_Type.D
                                ValueLeft = PLC.WR(Myaddr).D
                                ValueRight = PLC.WR(Myaddr + 2).D
                            Case DT_Type.L
                                ValueLeft = PLC.WR(Myaddr).L
                                ValueRight = PLC.WR(Myaddr + 2).L
                            Case DT_Type.F
                                ValueLeft = PLC.WR(Myaddr).F
                                ValueRight = PLC.WR(Myaddr + 2).F
                            Case DT_Type.DF
                                ValueLeft = PLC.WR(Myaddr).DF
                                ValueRight = PLC.WR(Myaddr + 4).DF
                            Case DT_Type.ULng
                                ValueLeft = PLC.WR(Myaddr).ULng
                                ValueRight = PLC.WR(Myaddr + 4).ULng
                            Case DT_Type.Lng
                                ValueLeft = PLC.WR(Myaddr).Lng
                                ValueRight = PLC.WR(Myaddr + 4).Lng
                        End Select
                    Case Data_Type.WHR
                        Select Case MyDtType
                            Case DT_Type.U
                                ValueLeft = PLC.WHR(Myaddr).U
                                ValueRight = PLC.WHR(Myaddr + 1).U
                            Case DT_Type.S
                                ValueLeft = PLC.WHR(Myaddr).S
                                ValueRight = PLC.WHR(Myaddr + 1).S
                            Case DT_Type.D
                                ValueLeft = PLC.WHR(Myaddr).D
                                ValueRight = PLC.WHR(Myaddr + 2).D
                            Case DT_Type.L
                                ValueLeft = PLC.WHR(Myaddr).L
                                ValueRight = PLC.WHR(Myaddr + 2).L
                            Case DT_Type.F
                                ValueLeft = PLC.WHR(Myaddr).F
                                ValueRight = PLC.WHR(Myaddr + 2).F
                            Case DT_Type.DF
                                ValueLeft = PLC.WHR(Myaddr).DF
                                ValueRight = PLC.WHR(Myaddr + 4).DF
                            Case DT_Type.ULng
                                ValueLeft = PLC.WHR(Myaddr).ULng
                                ValueRight = PLC.WHR(Myaddr + 4).ULng
                            Case DT_Type.Lng
                                ValueLeft = PLC.WHR(Myaddr).Lng
                                ValueRight = PLC.WHR(Myaddr + 4).Lng
                        End Select
                    Case Data_Type.WS
                        Select Case MyDtType
                            Case DT_Type.U
                                ValueLeft = PLC.WS(Myaddr).U
                                ValueRight = PLC.WS(Myaddr + 1).U
                            Case DT_Type.S
                                ValueLeft = PLC.WS(Myaddr).S
                                ValueRight = PLC.WS(Myaddr + 1).S
                            Case DT_Type.D
                                ValueLeft = PLC.WS(Myaddr).D
                                ValueRight = PLC.WS(Myaddr + 2).D
                            Case DT_Type.L
                                ValueLeft = PLC.WS(Myaddr).L
                                ValueRight = PLC.WS(Myaddr + 2).L
                            Case DT_Type.F
                                ValueLeft = PLC.WS(Myaddr).F
                                ValueRight = PLC.WS(Myaddr + 2).F
                            Case DT_Type.DF
                                ValueLeft = PLC.WS(Myaddr).DF
                                ValueRight = PLC.WS(Myaddr + 4).DF
                            Case DT_Type.ULng
                                ValueLeft = PLC.WS(Myaddr).ULng
                                ValueRight = PLC.WS(Myaddr + 4).ULng
                            Case DT_Type.Lng
                                ValueLeft = PLC.WS(Myaddr).Lng
                                ValueRight = PLC.WS(Myaddr + 4).Lng
                        End Select
                    ' Timer and counter reads pair number Myaddr with Myaddr + 1 and ignore
                    ' MyDtType, as the write handlers do.
                    Case Data_Type.T_SV
                        ValueLeft = PLC.T(Myaddr).SV
                        ValueRight = PLC.T(Myaddr + 1).SV
                    Case Data_Type.T_EV
                        ValueLeft = PLC.T(Myaddr).EV
                        ValueRight = PLC.T(Myaddr + 1).EV
                    Case Data_Type.C_SV
                        ValueLeft = PLC.C(Myaddr).SV
                        ValueRight = PLC.C(Myaddr + 1).SV
                    Case Data_Type.C_EV
                        ValueLeft = PLC.C(Myaddr).EV
                        ValueRight = PLC.C(Myaddr + 1).EV
                    Case Data_Type.WL
                        Select Case MyDtType
                            Case DT_Type.U
                                ValueLeft = PLC.WL(Myaddr).U
                                ValueRight = PLC.WL(Myaddr + 1).U
                            Case DT_Type.S
                                ValueLeft = PLC.WL(Myaddr).S
                                ValueRight = PLC.WL(Myaddr + 1).S
                            Case DT_Type.D
                                ValueLeft = PLC.WL(Myaddr).D
                                ValueRight = PLC.WL(Myaddr + 2).D
                            Case DT_Type.L
                                ValueLeft = PLC.WL(Myaddr).L
                                ValueRight = PLC.WL(Myaddr + 2).L
                            Case DT_Type.F
                                ValueLeft = PLC.WL(Myaddr).F
                                ValueRight = PLC.WL(Myaddr + 2).F
                            Case DT_Type.DF
                                ValueLeft = PLC.WL(Myaddr).DF
                                ValueRight = PLC.WL(Myaddr + 4).DF
                            Case DT_Type.ULng
                                ValueLeft = PLC.WL(Myaddr).ULng
                                ValueRight = PLC.WL(Myaddr + 4).ULng
                            Case DT_Type.Lng
                                ValueLeft = PLC.WL(Myaddr).Lng
                                ValueRight = PLC.WL(Myaddr + 4).Lng
                        End Select
                    Case Data_Type.LW
                        Select Case MyDtType
                            Case DT_Type.U
                                ValueLeft = PLC.LW(Myaddr).U
                                ValueRight = PLC.LW(Myaddr + 1).U
                            Case DT_Type.S
                                ValueLeft = PLC.LW(Myaddr).S
                                ValueRight = PLC.LW(Myaddr + 1).S
                            Case DT_Type.D
                                ValueLeft = PLC.LW(Myaddr).D
                                ValueRight = PLC.LW(Myaddr + 2).D
                            Case DT_Type.L
                                ValueLeft = PLC.LW(Myaddr).L
                                ValueRight = PLC.LW(Myaddr + 2).L
                            Case DT_Type.F
                                ValueLeft = PLC.LW(Myaddr).F
                                ValueRight = PLC.LW(Myaddr + 2).F
                            Case DT_Type.DF
                                ValueLeft = PLC.LW(Myaddr).DF
                                ValueRight = PLC.LW(Myaddr + 4).DF
                            Case DT_Type.ULng
                                ValueLeft = PLC.LW(Myaddr).ULng
                                ValueRight = PLC.LW(Myaddr + 4).ULng
                            Case DT_Type.Lng
                                ValueLeft = PLC.LW(Myaddr).Lng
                                ValueRight = PLC.LW(Myaddr + 4).Lng
                        End Select
                End Select
            ' Left thumb selected: ValueLeft is not touched and only ValueRight is taken from the
            ' PLC, at the same offsets used when nothing is selected.
            Case DoubleTrackBar.Thumbs.Left
                Select Case MyType
                    Case Data_Type.DT
                        Select Case MyDtType
                            Case DT_Type.U

                                ' Right value from Myaddr + 1 for U and S, and from +2 or +4 for
                                ' the wider kinds below, exactly as in the no-selection branch.
                                ValueRight = PLC.DT(Myaddr + 1).U
                            Case DT_Type.S

                                ValueRight = PLC.DT(Myaddr + 1).S
                            Case DT_Type.D

                                ValueRight = PLC.DT(Myaddr + 2).D
                            Case DT_Type.L

                                ValueRight = PLC.DT(Myaddr + 2).L
                            Case DT_Type.F

                                ValueRight = PLC.DT(Myaddr + 2).F
                            Case DT_Type.DF

                                ValueRight = PLC.DT(Myaddr + 4).DF
                            Case DT_Type.ULng

                                ValueRight = PLC.DT(Myaddr + 4).ULng
                            Case DT_Type.Lng

                                ValueRight = PLC.DT(Myaddr + 4).Lng
                        End Select
                    Case Data_Type.WX
                        Select Case MyDtType
                            Case DT_Type.U

                                ValueRight = PLC.WX(Myaddr + 1).U
                            Case DT_Type.S

                                ValueRight = PLC.WX(Myaddr + 1).S
                            Case DT_Type.D

                                ValueRight = PLC.WX(Myaddr + 2).D
                            Case DT_Type.L

                                ValueRight = PLC.WX(Myaddr + 2).L
                            Case DT_Type.F

                                ValueRight = PLC.WX(Myaddr + 2).F
                            Case DT_Type.DF

                                ValueRight = PLC.WX(Myaddr + 4).DF
                            Case DT_Type.ULng

                                ValueRight = PLC.WX(Myaddr + 4).ULng
                            Case DT_Type.Lng

                                ValueRight = PLC.WX(Myaddr + 4).Lng
                        End Select
                    Case Data_Type.WY
                        Select Case MyDtType
                            Case DT_Type.U

                                ValueRight = PLC.WY(Myaddr + 1).U
                            Case DT_Type.S

                                ValueRight = PLC.WY(Myaddr + 1).S
                            Case DT_Type.D

                                ValueRight = PLC.WY(Myaddr + 2).D
                            Case DT_Type.L

                                ValueRight = PLC.WY(Myaddr + 2).L
                            Case DT_Type.F

                                ValueRight = PLC.WY(Myaddr + 2).F
                            Case DT_Type.DF

                                ValueRight = PLC.WY(Myaddr + 4).DF
                            Case DT_Type.ULng

                                ValueRight = PLC.WY(Myaddr + 4).ULng
                            Case DT_Type.Lng

                                ValueRight = PLC.WY(Myaddr + 4).Lng
                        End Select
                    Case Data_Type.WR
                        Select Case MyDtType
                            Case DT_Type.U

                                ValueRight = PLC.WR(Myaddr + 1).U
                            Case DT_Type.S

                                ValueRight = PLC.WR(Myaddr + 1).S
                            Case DT_Type.D

                                ValueRight = PLC.WR(Myaddr + 2).D
                            Case DT_Type.L

                                ValueRight = PLC.WR(Myaddr + 2).L
                            Case DT_Type.F

                                ValueRight = PLC.WR(Myaddr + 2).F
                            Case DT_Type.DF

                                ValueRight = PLC.WR(Myaddr + 4).DF
                            Case DT_Type.ULng

                                ValueRight = PLC.WR(Myaddr + 4).ULng
                            Case DT_Type.Lng

                                ValueRight = PLC.WR(Myaddr + 4).Lng
                        End Select
                    Case Data_Type.WHR
                        Select Case MyDtType
                            Case DT_Type.U

                                ValueRight = PLC.WHR(Myaddr + 1).U
                            Case DT_Type.S

                                ValueRight = PLC.WHR(Myaddr + 1).S
                            Case DT_Type.D

                                ValueRight = PLC.WHR(Myaddr + 2).D
                            Case DT_Type.L

                                ValueRight = PLC.WHR(Myaddr + 2).L
                            Case DT_Type.F

                                ValueRight = PLC.WHR(Myaddr + 2).F
                            Case DT_Type.DF

                                ValueRight = PLC.WHR(Myaddr + 4).DF
                            Case DT_Type.ULng

                                ValueRight = PLC.WHR(Myaddr + 4).ULng
                            Case DT_Type.Lng

                                ValueRight = PLC.WHR(Myaddr + 4).Lng
                        End Select
                    Case Data_Type.WS
                        Select Case MyDtType
                            Case DT_Type.U

                                ValueRight = PLC.WS(Myaddr + 1).U
                            Case DT_Type.S

                                ValueRight = PLC.WS(Myaddr + 1).S
                            Case DT_Type.D

                                ValueRight = PLC.WS(Myaddr + 2).D
                            Case DT_Type.L

                                ValueRight = PLC.WS(Myaddr + 2).L
                            Case DT_Type.F

                                ValueRight = PLC.WS(Myaddr + 2).F
                            Case DT_Type.DF

                                ValueRight = PLC.WS(Myaddr + 4).DF
                            Case DT_Type.ULng

                                ValueRight = PLC.WS(Myaddr + 4).ULng
                            Case DT_Type.Lng

                                ValueRight = PLC.WS(Myaddr + 4).Lng
                        End Select
                    ' Timers and counters again use the next number for the right value.
                    Case Data_Type.T_SV

                        ValueRight = PLC.T(Myaddr + 1).SV
                    Case Data_Type.T_EV

                        ValueRight = PLC.T(Myaddr + 1).EV
                    Case Data_Type.C_SV

                        ValueRight = PLC.C(Myaddr + 1).SV
                    Case Data_Type.C_EV

                        ValueRight = PLC.C(Myaddr + 1).EV
                    Case Data_Type.WL
                        Select Case MyDtType
                            Case DT_Type.U

                                ValueRight = PLC.WL(Myaddr + 1).U
                            Case DT_Type.S

                                ValueRight = PLC.WL(Myaddr + 1).S
                            Case DT_Type.D

                                ValueRight = PLC.WL(Myaddr + 2).D
                            Case DT_Type.L

                                ValueRight = PLC.WL(Myaddr + 2).L
                            Case DT_Type.F

                                ValueRight = PLC.WL(Myaddr + 2).F
                            Case DT_Type.DF

                                ValueRight = PLC.WL(Myaddr + 4).DF
                            Case DT_Type.ULng

                                ValueRight = PLC.WL(Myaddr + 4).ULng
                            Case DT_Type.Lng

                                ValueRight = PLC.WL(Myaddr + 4).Lng
                        End Select
                    Case Data_Type.LW
                        Select Case MyDtType
                            Case DT_Type.U

                                ValueRight = PLC.LW(Myaddr + 1).U
                            Case DT_Type.S

                                ValueRight = PLC.LW(Myaddr + 1).S
                            Case DT_Type.D

                                ValueRight = PLC.LW(Myaddr + 2).D
                            Case DT_Type.L

                                ValueRight = PLC.LW(Myaddr + 2).L
                            Case DT_Type.F

                                ValueRight = PLC.LW(Myaddr + 2).F
                            Case DT_Type.DF

                                ValueRight = PLC.LW(Myaddr + 4).DF
                            Case DT_Type.ULng

                                ValueRight = PLC.LW(Myaddr + 4).ULng
                            Case DT_Type.Lng

                                ValueRight = PLC.LW(Myaddr + 4).Lng
                        End Select
                End Select
            ' Right thumb selected: only ValueLeft is refreshed, always from Myaddr itself, so no
            ' offset appears anywhere in this branch.
            Case DoubleTrackBar.Thumbs.Right
                Select Case MyType
                    Case Data_Type.DT
                        Select Case MyDtType
                            Case DT_Type.U

                                ValueLeft = PLC.DT(Myaddr).U
                            Case DT_Type.S

                                ValueLeft = PLC.DT(Myaddr).S
                            Case DT_Type.D

                                ValueLeft = PLC.DT(Myaddr).D
                            Case DT_Type.L

                                ValueLeft = PLC.DT(Myaddr).L
                            Case DT_Type.F

                                ValueLeft = PLC.DT(Myaddr).F
                            Case DT_Type.DF

                                ValueLeft = PLC.DT(Myaddr).DF
                            Case DT_Type.ULng

                                ValueLeft = PLC.DT(Myaddr).ULng
                            Case DT_Type.Lng

                                ValueLeft = PLC.DT(Myaddr).Lng
                        End Select
                    Case Data_Type.WX
                        Select Case MyDtType
                            Case DT_Type.U

                                ValueLeft = PLC.WX(Myaddr).U
                            Case DT_Type.S

                                ValueLeft = PLC.WX(Myaddr).S
                            Case DT_Type.D

                                ValueLeft = PLC.WX(Myaddr).D
                            Case DT_Type.L

                                ValueLeft = PLC.WX(Myaddr).L
                            Case DT_Type.F

                                ValueLeft = PLC.WX(Myaddr).F
                            Case DT_Type.DF

                                ValueLeft = PLC.WX(Myaddr).DF
                            Case DT_Type.ULng

                                ValueLeft = PLC.WX(Myaddr).ULng
                            Case DT_Type.Lng

                                ValueLeft = PLC.WX(Myaddr).Lng
                        End Select
                    Case Data_Type.WY
                        Select Case MyDtType
                            Case DT_Type.U

                                ValueLeft = PLC.WY(Myaddr).U
                            Case DT_Type.S

                                ValueLeft = PLC.WY(Myaddr).S
                            Case DT_Type.D

                                ValueLeft = PLC.WY(Myaddr).D
                            Case DT_Type.L

                                ValueLeft = PLC.WY(Myaddr).L
                            Case DT_Type.F

                                ValueLeft = PLC.WY(Myaddr).F
                            Case DT_Type.DF

                                ValueLeft = PLC.WY(Myaddr).DF
                            Case DT_Type.ULng

                                ValueLeft = PLC.WY(Myaddr).ULng
                            Case DT_Type.Lng

                                ValueLeft = PLC.WY(Myaddr).Lng
                        End Select
                    Case Data_Type.WR
                        Select Case MyDtType
                            Case DT_Type.U

                                ValueLeft = PLC.WR(Myaddr).U
                            Case DT_Type.S

                                ValueLeft = PLC.WR(Myaddr).S
                            Case DT_Type.D

                                ValueLeft = PLC.WR(Myaddr).D
                            Case DT_Type.L

                                ValueLeft = PLC.WR(Myaddr).L
                            Case DT_Type.F

                                ValueLeft = PLC.WR(Myaddr).F
                            Case DT_Type.DF

                                ValueLeft = PLC.WR(Myaddr).DF
                            Case DT_Type.ULng

                                ValueLeft = PLC.WR(Myaddr).ULng
                            Case DT_Type.Lng

                                ValueLeft = PLC.WR(Myaddr).Lng
                        End Select
                    Case Data_Type.WHR
                        Select Case MyDtType
                            Case DT_Type.U

                                ValueLeft = PLC.WHR(Myaddr).U
                            Case DT_Type.S

                                ValueLeft = PLC.WHR(Myaddr).S
                            Case DT_Type.D

                                ValueLeft = PLC.WHR(Myaddr).D
                            Case DT_Type.L

                                ValueLeft = PLC.WHR(Myaddr).L
                            Case DT_Type.F

                                ValueLeft = PLC.WHR(Myaddr).F
                            Case DT_Type.DF

                                ValueLeft = PLC.WHR(Myaddr).DF
                            Case DT_Type.ULng

                                ValueLeft = PLC.WHR(Myaddr).ULng
                            Case DT_Type.Lng

                                ValueLeft = PLC.WHR(Myaddr).Lng
                        End Select
                    Case Data_Type.WS
                        Select Case MyDtType
                            Case DT_Type.U

                                ValueLeft = PLC.WS(Myaddr).U
                            Case DT_Type.S

                                ValueLeft = PLC.WS(Myaddr).S
                            Case DT_Type.D

                                ValueLeft = PLC.WS(Myaddr).D
                            Case DT_Type.L

                                ValueLeft = PLC.WS(Myaddr).L
                            Case DT_Type.F

                                ValueLeft = PLC.WS(Myaddr).F
                            Case DT_Type.DF

                                ValueLeft = PLC.WS(Myaddr).DF
                            Case DT_Type.ULng

                                ValueLeft = PLC.WS(Myaddr).ULng
                            Case DT_Type.Lng

                                ValueLeft = PLC.WS(Myaddr).Lng
                        End Select
                    ' Timer and counter left values come straight from number Myaddr.
                    Case Data_Type.T_SV

                        ValueLeft = PLC.T(Myaddr).SV
                    Case Data_Type.T_EV

                        ValueLeft = PLC.T(Myaddr).EV
                    Case Data_Type.C_SV

                        ValueLeft = PLC.C(Myaddr).SV
                    Case Data_Type.C_EV

                        ValueLeft = PLC.C(Myaddr).EV
                    Case Data_Type.WL
                        Select Case MyDtType
                            Case DT_Type.U

                                ValueLeft = PLC.WL(Myaddr).U
                            Case DT_Type.S

                                ValueLeft = PLC.WL(Myaddr).S
                            Case DT_Type.D

                                ValueLeft = PLC.WL(Myaddr).D
                            Case DT_Type.L

                                ValueLeft = PLC.WL(Myaddr).L
                            Case DT_Type.F

                                ValueLeft = PLC.WL(Myaddr).F
                            Case DT_Type.DF

                                ValueLeft = PLC.WL(Myaddr).DF
                            Case DT_Type.ULng

                                ValueLeft = PLC.WL(Myaddr).ULng
                            Case DT_Type.Lng

                                ValueLeft = PLC.WL(Myaddr).Lng
                        End Select
                    Case Data_Type.LW
                        Select Case MyDtType
                            Case DT_Type.U

                                ValueLeft = PLC.LW(Myaddr).U
                            Case DT_Type.S

                                ValueLeft = PLC.LW(Myaddr).S
                            Case DT_Type.D

                                ValueLeft = PLC.LW(Myaddr).D
                            Case DT_Type.L

                                ValueLeft = PLC.LW(Myaddr).L
                            Case DT_Type.F

                                ValueLeft = PLC.LW(Myaddr).F
                            Case DT_Type.DF

                                ValueLeft = PLC.LW(Myaddr).DF
                            Case DT_Type.ULng

                                ValueLeft = PLC.LW(Myaddr).ULng
                            Case DT_Type.Lng

                                ValueLeft = PLC.LW(Myaddr).Lng
                        End Select
                End Select
        End Select
    End Sub
    ''' <summary>
    ''' Saves one remark and one explanation for this control's address in PLC.IO_db. For each
    ''' handled Type it fetches rows matching Addr and a type text, then updates the first one in
    ''' the current language's fields, or adds a new row if none matched. Types without a branch do
    ''' nothing. Exceptions from the lookup, update or add are shown in a message box instead of
    ''' reaching the caller.
    ''' </summary>
    Friend Sub RemarksUpdate(ByVal Remarks As String, ByVal Explain As String)
        Try
            ' Uses the Type property, which returns MyType, so the same area drives the lookup as
            ' the reads and writes.
            Select Case Type
                Case Data_Type.WX
                    ' Addr is copied into a local before the lambda, so the query compares against
                    ' a plain value taken at this moment.
                    Dim aa = Me.Addr
                    ' Result blocks the calling thread until GetListAsync finishes, and Item1 of
                    ' the returned tuple is the row collection. The query keeps rows whose Addr
                    ' equals aa and whose Type text is WX, with 0 and 50 passed as the remaining
                    ' arguments.
                    Dim Value = (From s In PLC.IO_db._repository.GetListAsync(Of Io_row)(Function(s) s.Addr = aa AndAlso s.Type = "WX", 0, 50).Result.Item1 Order By s.Addr).ToList
                    ' The English system language writes the R_EN and E_EN fields; any other
                    ' language writes R_CN and E_CN, so exactly one language pair changes per
                    ' call.
                    Select Case Language.SysLanguage
                        Case Language.LanguageEnum.英文
                            ' Only the first row of the sorted list is changed, even when several
                            ' rows match.
                            If Value.Count > 0 Then
                                Value(0).R_EN = Remarks
                                Value(0).E_EN = Explain
                                ' The returned task is waited on, so the method returns after the
                                ' row is stored, and a failure inside the update reaches the Catch
                                ' below.
                                PLC.IO_db._repository.UpdateAsync(Value(0)).Wait()
                            Else
                                ' No row yet: a new one is created through IO_db.Add with the
                                ' address and the Bit_Type name as text. The remark and
                                ' explanation go in the fourth and sixth arguments and empty
                                ' strings in the third and fifth; the non-English branch swaps
                                ' these positions.
                                PLC.IO_db.Add(aa, Bit_Type.X.ToString, "", Remarks, "", Explain)
                            End If
                        ' Non-English branch: same update-or-add steps, but the text goes to R_CN
                        ' and E_CN and to the third and fifth Add arguments.
                        Case Else
                            If Value.Count > 0 Then
                                Value(0).R_CN = Remarks
                                Value(0).E_CN = Explain
                                PLC.IO_db._repository.UpdateAsync(Value(0)).Wait()
                            Else
                                PLC.IO_db.Add(aa, Bit_Type.X.ToString, Remarks, "", Explain, "")
                            End If
                    End Select


                ' WY follows the WX pattern, with the query text WY and the name of Bit_Type.Y
                ' passed to Add for new rows.
                Case Data_Type.WY
                    Dim aa = Me.Addr
                    Dim Value = (From s In PLC.IO_db._repository.GetListAsync(Of Io_row)(Function(s) s.Addr = aa AndAlso s.Type = "WY", 0, 50).Result.Item1 Order By s.Addr).ToList
                    Select Case Language.SysLanguage
                        Case Language.LanguageEnum.英文
                            If Value.Count > 0 Then
                                Value(0).R_EN = Remarks
                                Value(0).E_EN = Explain
                                PLC.IO_db._repository.UpdateAsync(Value(0)).Wait()
                            Else
                                PLC.IO_db.Add(aa, Bit_Type.Y.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If Value.Count > 0 Then
                                Value(0).R_CN = Remarks
                                Value(0).E_CN = Explain
                                PLC.IO_db._repository.UpdateAsync(Value(0)).Wait()
                            Else
                                PLC.IO_db.Add(aa, Bit_Type.Y.ToString, Remarks, "", Explain, "")
                            End If
                    End Select


                ' WR: query text WR; new rows are added with the name of Bit_Type.R.
                Case Data_Type.WR
                    Dim aa = Me.Addr
                    Dim Value = (From s In PLC.IO_db._repository.GetListAsync(Of Io_row)(Function(s) s.Addr = aa AndAlso s.Type = "WR", 0, 50).Result.Item1 Order By s.Addr).ToList
                    Select Case Language.SysLanguage
                        Case Language.LanguageEnum.英文
                            If Value.Count > 0 Then
                                Value(0).R_EN = Remarks
                                Value(0).E_EN = Explain
                                PLC.IO_db._repository.UpdateAsync(Value(0)).Wait()
                            Else
                                PLC.IO_db.Add(aa, Bit_Type.R.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If Value.Count > 0 Then
                                Value(0).R_CN = Remarks
                                Value(0).E_CN = Explain
                                PLC.IO_db._repository.UpdateAsync(Value(0)).Wait()
                            Else
                                PLC.IO_db.Add(aa, Bit_Type.R.ToString, Remarks, "", Explain, "")
                            End If
                    End Select

                ' WHR: query text WHR; new rows are added with the name of Bit_Type.HR.
                Case Data_Type.WHR
                    Dim aa = Me.Addr
                    Dim Value = (From s In PLC.IO_db._repository.GetListAsync(Of Io_row)(Function(s) s.Addr = aa AndAlso s.Type = "WHR", 0, 50).Result.Item1 Order By s.Addr).ToList
                    Select Case Language.SysLanguage
                        Case Language.LanguageEnum.英文
                            If Value.Count > 0 Then
                                Value(0).R_EN = Remarks
                                Value(0).E_EN = Explain
                                PLC.IO_db._repository.UpdateAsync(Value(0)).Wait()
                            Else
                                PLC.IO_db.Add(aa, Bit_Type.HR.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If Value.Count > 0 Then
                                Value(0).R_CN = Remarks
                                Value(0).E_CN = Explain
                                PLC.IO_db._repository.UpdateAsync(Value(0)).Wait()
                            Else
                                PLC.IO_db.Add(aa, Bit_Type.HR.ToString, Remarks, "", Explain, "")
                            End If
                    End Select

                ' WS: query text WS; new rows are added with the name of Bit_Type.S.
                Case Data_Type.WS
                    Dim aa = Me.Addr
                    Dim Value = (From s In PLC.IO_db._repository.GetListAsync(Of Io_row)(Function(s) s.Addr = aa AndAlso s.Type = "WS", 0, 50).Result.Item1 Order By s.Addr).ToList
                    Select Case Language.SysLanguage
                        Case Language.LanguageEnum.英文
                            If Value.Count > 0 Then
                                Value(0).R_EN = Remarks
                                Value(0).E_EN = Explain
                                PLC.IO_db._repository.UpdateAsync(Value(0)).Wait()
                            Else
                                PLC.IO_db.Add(aa, Bit_Type.S.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If Value.Count > 0 Then
                                Value(0).R_CN = Remarks
                                Value(0).E_CN = Explain
                                PLC.IO_db._repository.UpdateAsync(Value(0)).Wait()
                            Else
                                PLC.IO_db.Add(aa, Bit_Type.S.ToString, Remarks, "", Explain, "")
                            End If
                    End Select
                ' WL: query text WL; new rows are added with the name of Bit_Type.L.
                Case Data_Type.WL
                    Dim aa = Me.Addr
                    Dim Value = (From s In PLC.IO_db._repository.GetListAsync(Of Io_row)(Function(s) s.Addr = aa AndAlso s.Type = "WL", 0, 50).Result.Item1 Order By s.Addr).ToList
                    Select Case Language.SysLanguage
                        Case Language.LanguageEnum.英文
                            If Value.Count > 0 Then
                                Value(0).R_EN = Remarks
                                Value(0).E_EN = Explain
                                PLC.IO_db._repository.UpdateAsync(Value(0)).Wait()
                            Else
                                PLC.IO_db.Add(aa, Bit_Type.L.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If Value.Count > 0 Then
                                Value(0).R_CN = Remarks
                                Value(0).E_CN = Explain
                                PLC.IO_db._repository.UpdateAsync(Value(0)).Wait()
                            Else
                                PLC.IO_db.Add(aa, Bit_Type.L.ToString, Remarks, "", Explain, "")
                            End If
                    End Select

                Case Data_Type.DT
                    ' From here on the address goes through Int first. Int of a whole number
                    ' returns the same number, so aa still equals Addr; for example, 300 stays
                    ' 300.
                    Dim aa = Int(Me.Addr)
                    Dim Value = (From s In PLC.IO_db._repository.GetListAsync(Of Io_row)(Function(s) s.Addr = aa AndAlso s.Type = "DT", 0, 50).Result.Item1 Order By s.Addr).ToList
                    Select Case Language.SysLanguage
                        Case Language.LanguageEnum.英文
                            If Value.Count > 0 Then
                                Value(0).R_EN = Remarks
                                Value(0).E_EN = Explain
                                PLC.IO_db._repository.UpdateAsync(Value(0)).Wait()
                            Else
                                PLC.IO_db.Add(aa, Bit_Type.DT.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If Value.Count > 0 Then
                                Value(0).R_CN = Remarks
                                Value(0).E_CN = Explain
                                PLC.IO_db._repository.UpdateAsync(Value(0)).Wait()
                            Else
                                PLC.IO_db.Add(aa, Bit_Type.DT.ToString, Remarks, "", Explain, "")
                            End If
                    End Select

                ' LW: query text LW; new rows are added with the name of Bit_Type.LW.
                Case Data_Type.LW
                    Dim aa = Int(Me.Addr)
                    Dim Value = (From s In PLC.IO_db._repository.GetListAsync(Of Io_row)(Function(s) s.Addr = aa AndAlso s.Type = "LW", 0, 50).Result.Item1 Order By s.Addr).ToList
                    Select Case Language.SysLanguage
                        Case Language.LanguageEnum.英文
                            If Value.Count > 0 Then
                                Value(0).R_EN = Remarks
                                Value(0).E_EN = Explain
                                PLC.IO_db._repository.UpdateAsync(Value(0)).Wait()
                            Else
                                PLC.IO_db.Add(aa, Bit_Type.LW.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If Value.Count > 0 Then
                                Value(0).R_CN = Remarks
                                Value(0).E_CN = Explain
                                PLC.IO_db._repository.UpdateAsync(Value(0)).Wait()
                            Else
                                PLC.IO_db.Add(aa, Bit_Type.LW.ToString, Remarks, "", Explain, "")
                            End If
                    End Select

                ' T_SV1, T_SV and T_EV share one remark row per timer number, looked up with the
                ' text T. Remarks set from an SV bar and an EV bar on the same number therefore
                ' replace each other.
                Case Data_Type.T_SV1, Data_Type.T_SV, Data_Type.T_EV
                    Dim aa = Int(Me.Addr)
                    Dim Value = (From s In PLC.IO_db._repository.GetListAsync(Of Io_row)(Function(s) s.Addr = aa AndAlso s.Type = "T", 0, 50).Result.Item1 Order By s.Addr).ToList
                    Select Case Language.SysLanguage
                        Case Language.LanguageEnum.英文
                            If Value.Count > 0 Then
                                Value(0).R_EN = Remarks
                                Value(0).E_EN = Explain
                                PLC.IO_db._repository.UpdateAsync(Value(0)).Wait()
                            Else
                                PLC.IO_db.Add(aa, Bit_Type.T.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If Value.Count > 0 Then
                                Value(0).R_CN = Remarks
                                Value(0).E_CN = Explain
                                PLC.IO_db._repository.UpdateAsync(Value(0)).Wait()
                            Else
                                PLC.IO_db.Add(aa, Bit_Type.T.ToString, Remarks, "", Explain, "")
                            End If
                    End Select


                ' C_EV, C_SV, Max and Min are grouped under the text CT, so these four types at
                ' one address all edit the same record.
                Case Data_Type.C_EV, Data_Type.C_SV, Data_Type.Max, Data_Type.Min
                    Dim aa = Int(Me.Addr)
                    Dim Value = (From s In PLC.IO_db._repository.GetListAsync(Of Io_row)(Function(s) s.Addr = aa AndAlso s.Type = "CT", 0, 50).Result.Item1 Order By s.Addr).ToList
                    Select Case Language.SysLanguage
                        Case Language.LanguageEnum.英文
                            If Value.Count > 0 Then
                                Value(0).R_EN = Remarks
                                Value(0).E_EN = Explain
                                PLC.IO_db._repository.UpdateAsync(Value(0)).Wait()
                            Else
                                PLC.IO_db.Add(aa, Bit_Type.CT.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If Value.Count > 0 Then
                                Value(0).R_CN = Remarks
                                Value(0).E_CN = Explain
                                PLC.IO_db._repository.UpdateAsync(Value(0)).Wait()
                            Else
                                PLC.IO_db.Add(aa, Bit_Type.CT.ToString, Remarks, "", Explain, "")
                            End If
                    End Select

            End Select
        Catch ex As Exception
            ' Shows the full exception text, stack trace included, and blocks until dismissed.
            ' Failures from Result or Wait arrive wrapped in an AggregateException, so the inner
            ' error appears inside that text. Nothing is rethrown, so the caller cannot tell
            ' whether the save happened.
            MsgBox(ex.ToString)
        End Try
    End Sub
End Class
