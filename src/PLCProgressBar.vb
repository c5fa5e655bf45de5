Imports Kintai.Repositories
Imports System.ComponentModel

''' <summary>
''' A ProgressBar that shows one PLC register chosen by Type, Addr and DTType. Read shows that
''' register's value clamped to Minimum..Maximum, and leaves the register as it is. Users at or
''' above PLC.UserEnum.工程师 can middle-click the bar to edit the register's remark and
''' explanation.
''' </summary>
Public Class PLCProgressBar
    Inherits ProgressBar
    ''' <summary>
    ''' Raised with this bar as sender after a remark edit is confirmed with OK, so that listeners
    ''' can refresh the text they show.
    ''' </summary>
    Public Event UpdateRemarks(ByVal sender As Object)

    ''' <summary>
    ''' Backing store for Addr, which Read and the remark code both use as the register index. It
    ''' changes only through the Addr setter, so it always holds whatever DataAddrChecked returned
    ''' for the Type in effect at that moment. A new bar starts at address 0 with Type DT.
    ''' </summary>
    Private Myaddr As UInt16 = 0
    ''' <summary>
    ''' Browsable, Category and Description list Addr, DTType and Type in the designer's property
    ''' grid under one PLC group. The order rule in the setter shows up in practice. On a new bar,
    ''' assigning Addr first checks it against the default DT. Assigning Type WX afterwards keeps
    ''' that DT-checked value and indexes the WX table with it.
    ''' </summary>
    <Browsable(True), Category("PLC"), Description("地址")> Public Property Addr As UInt16
        Get
            ' Returns whatever DataAddrChecked produced when Addr was last set, not necessarily
            ' the exact number that was assigned.
            Return Myaddr
        End Get
        Set(value As UInt16)
            ' The address is checked against the Type in effect at the moment it is assigned.
            ' Setting Type afterwards does not check Addr again, so the order in which the two are
            ' set matters.
            Myaddr = PLC.DataAddrChecked(value, MyType)
        End Set
    End Property
    ''' <summary>
    ''' The data type that Read actually branches on. Unlike SetDtType, it reflects the coercion for
    ''' the current Type. That is why the DTType getter can report something other than the last
    ''' assignment.
    ''' </summary>
    Private MyDtType As DT_Type = DT_Type.U
    ' The DTType last set, which a Type that forces none takes back.
    Private SetDtType As DT_Type = DT_Type.U
    ''' <summary>
    ''' Getter and setter are not symmetric: reading DTType right after setting it can return a
    ''' different value. When designer code sets DTType before Type, kinds that force nothing still
    ''' end up with the requested value, because the Type setter copies SetDtType back.
    ''' </summary>
    <Browsable(True), Category("PLC"), Description("数据类型")> Public Property DTType As DT_Type
        Get
            ' Returns the coerced MyDtType, not SetDtType. For example, with Type WS, assigning S
            ' and then reading DTType gives U.
            Return MyDtType
        End Get
        Set(value As DT_Type)
            ' The result depends on the current Type. For the listed register kinds the incoming
            ' value is ignored and a fixed DT_Type is stored. SetDtType keeps the value, so a Type
            ' set afterwards that forces none still gets it.
            SetDtType = value
            ' Worked example: with Type DT, setting DTType to F leaves MyDtType at DF and
            ' SetDtType at F. If Type then becomes WX, Case Else in the Type setter restores F,
            ' and Read uses the F branch.
            Select Case MyType
                ' Both setters store U for these two kinds. A WS or LW bar therefore always
                ' reaches the U branch in Read once Type has gone through its setter.
                Case Data_Type.WS, Data_Type.LW
                    MyDtType = DT_Type.U
                ' The kinds listed are matched by value against MyType. WHR and WL are different
                ' Data_Type members from HR and L, so they fall to Case Else and keep the
                ' requested DTType.
                Case Data_Type.DT, Data_Type.L, Data_Type.M, Data_Type.R, Data_Type.HR
                    ' DF is stored for these kinds whatever value was passed. The passed value
                    ' survives only in SetDtType.
                    MyDtType = DT_Type.DF
                ' Every other kind, including WX, WY, WR, WHR, WL and the timer and counter kinds,
                ' stores the requested value unchanged. For the T_ and C_ kinds Read never looks
                ' at it.
                Case Else
                    ' The value is stored without any check against the branches Read has. A
                    ' DT_Type member that no Read branch names leaves V at 0, and the bar at 0.
                    MyDtType = value
            End Select
        End Set
    End Property
    ''' <summary>
    ''' The defaults are DT with DTType U. The Type setter would force DF for DT, but until a setter
    ''' runs the pair stays DT/U, and Read uses the U branch.
    ''' </summary>
    Private MyType As Data_Type = Data_Type.DT

    ''' <summary>
    ''' Type selects both the table Read indexes and the remark row RemarksUpdate edits. Its setter
    ''' also rewrites MyDtType, so assigning Type is the one way the effective data type changes
    ''' without DTType being assigned.
    ''' </summary>
    <Browsable(True), Category("PLC"), Description("类型")> Public Property Type As Data_Type
        Get
            ' Returns the kind last assigned, or DT on a bar whose Type was never set.
            Return MyType
        End Get
        Set(value As Data_Type)
            ' MyType is stored before the Select so the coercion below works on the new kind.
            ' Example: DTType S, then Type WX, gives S. Type DT next gives DF. Type WY after that
            ' brings S back from SetDtType.
            MyType = value
            ' The same coercion as the DTType setter is applied here. Changing Type therefore
            ' re-fixes the data type for these kinds.
            Select Case MyType
                ' Same rule as in the DTType setter, so neither setter can leave a WS or LW bar
                ' with a data type other than U.
                Case Data_Type.WS, Data_Type.LW
                    MyDtType = DT_Type.U
                Case Data_Type.DT, Data_Type.L, Data_Type.M, Data_Type.R, Data_Type.HR
                    ' Assigning Type DT always ends with DF. A configured DT bar therefore reads
                    ' through its DF branch, and only the untouched default pair reaches U.
                    MyDtType = DT_Type.DF
                ' Other kinds take the DTType that was set, also when it was set before Type.
                Case Else
                    ' SetDtType starts as U. A bar whose DTType was never assigned therefore gets
                    ' U here when Type moves to a kind that forces nothing.
                    MyDtType = SetDtType
            End Select
        End Set
    End Property
    ''' <summary>
    ''' Only TabStop is changed. Minimum, Maximum and Value keep the ProgressBar defaults of 0, 100
    ''' and 0 until they are set.
    ''' </summary>
    Public Sub New()
        ' Keeps the bar out of the Tab order, because it only displays a value.
        TabStop = False
    End Sub


    ''' <summary>
    ''' 读取PLC值更新控件
    ''' </summary>
    Public Sub Read()
        ' While the PLC is not running nothing is read, and the bar keeps showing its last value.
        If Not PLCRun Then Return
        ' V starts at 0. It keeps that value when neither the Type nor the DTType matches any case
        ' below, and the bar is then set to 0.
        Dim V As Integer
        ' Each call checks MyType first, then MyDtType for the word kinds. It reads one field of
        ' the register entry at Myaddr from the table for that kind, clamps it into V, and writes
        ' Value at most once at the end. Minimum and Maximum are read at call time, so changing
        ' the bar's range takes effect on the next Read.
        Select Case MyType
            ' WX is not a forcing kind in either setter, so any of the eight branches below can
            ' run, chosen by the last DTType assignment.
            Case Data_Type.WX
                Select Case MyDtType
                    Case DT_Type.U

                        ' Each branch clamps V before assigning Value because ProgressBar.Value
                        ' only accepts values within Minimum..Maximum. The register itself is left
                        ' as it is. With Minimum 0 and Maximum 100, a U of 150 shows as 100 and a
                        ' negative S as 0.
                        If WX(Me.Myaddr).U > Me.Maximum Then
                            ' With Minimum 0 and Maximum 100, a U of 250 takes this line and V
                            ' becomes 100. The in-range test further down is then false, so V
                            ' stays 100.
                            V = Me.Maximum
                        End If
                        ' For any ordered number exactly one of the three tests holds, because
                        ' ProgressBar keeps Minimum no greater than Maximum. So exactly one line
                        ' assigns V.
                        If WX(Me.Myaddr).U < Me.Minimum Then
                            V = Me.Minimum
                        End If
                        ' Minimum and Maximum are Integer, so a value within them of every data
                        ' type, including ULng, Lng, F and DF, fits into the Integer V without
                        ' overflowing.
                        If WX(Me.Myaddr).U >= Me.Minimum AndAlso WX(Me.Myaddr).U <= Me.Maximum Then V = WX(Me.Myaddr).U
                    ' S can be negative, so the lower clamp matters here. With Minimum 10, an S of
                    ' -5 gives V = 10. With Minimum 0, an S of 0 passes the in-range test and
                    ' gives 0.
                    Case DT_Type.S
                        If WX(Me.Myaddr).S > Me.Maximum Then
                            V = Me.Maximum
                        End If
                        If WX(Me.Myaddr).S < Me.Minimum Then
                            V = Me.Minimum
                        End If
                        If WX(Me.Myaddr).S >= Me.Minimum AndAlso WX(Me.Myaddr).S <= Me.Maximum Then V = WX(Me.Myaddr).S
                    ' D and L are compared with the Integer bounds directly. A reading beyond the
                    ' Integer range fails the in-range test and is replaced by Maximum or Minimum,
                    ' so no out-of-range conversion into V takes place.
                    Case DT_Type.D

                        If WX(Me.Myaddr).D > Me.Maximum Then
                            V = Me.Maximum
                        End If
                        If WX(Me.Myaddr).D < Me.Minimum Then
                            V = Me.Minimum
                        End If
                        If WX(Me.Myaddr).D >= Me.Minimum AndAlso WX(Me.Myaddr).D <= Me.Maximum Then V = WX(Me.Myaddr).D
                    Case DT_Type.L

                        If WX(Me.Myaddr).L > Me.Maximum Then
                            V = Me.Maximum
                        End If
                        If WX(Me.Myaddr).L < Me.Minimum Then
                            V = Me.Minimum
                        End If
                        If WX(Me.Myaddr).L >= Me.Minimum AndAlso WX(Me.Myaddr).L <= Me.Maximum Then V = WX(Me.Myaddr).L
                    ' A NaN makes all three comparisons false. None of them assigns V, so the bar
                    ' shows 0.
                    Case DT_Type.F

                        If WX(Me.Myaddr).F > Me.Maximum Then
                            ' A value just above the range, such as 100.4 with Maximum 100, is
                            ' clamped here to 100 before any rounding. 99.6 instead passes the
                            ' in-range test and rounds to 100.
                            V = Me.Maximum
                        End If
                        If WX(Me.Myaddr).F < Me.Minimum Then
                            ' With Minimum 0, -0.4 is clamped here to 0, while 0.4 passes the
                            ' in-range test and rounds to 0. Both show as 0, by different paths.
                            V = Me.Minimum
                        End If
                        ' For F and DF the implicit conversion to Integer rounds to the nearest
                        ' integer, with halves going to the even one. 42.5 shows as 42, and 43.5
                        ' shows as 44.
                        If WX(Me.Myaddr).F >= Me.Minimum AndAlso WX(Me.Myaddr).F <= Me.Maximum Then V = WX(Me.Myaddr).F
                    ' DF goes through the same steps as F, including the NaN case and the rounding
                    ' of in-range values described there.
                    Case DT_Type.DF

                        If WX(Me.Myaddr).DF > Me.Maximum Then
                            V = Me.Maximum
                        End If
                        If WX(Me.Myaddr).DF < Me.Minimum Then
                            V = Me.Minimum
                        End If
                        If WX(Me.Myaddr).DF >= Me.Minimum AndAlso WX(Me.Myaddr).DF <= Me.Maximum Then V = WX(Me.Myaddr).DF
                    ' A ULng above Integer.MaxValue compares greater than Maximum and is shown as
                    ' Maximum. The comparison is carried out in a type that can hold both
                    ' operands, so no wrap-around occurs.
                    Case DT_Type.ULng

                        If WX(Me.Myaddr).ULng > Me.Maximum Then
                            V = Me.Maximum
                        End If
                        If WX(Me.Myaddr).ULng < Me.Minimum Then
                            V = Me.Minimum
                        End If
                        If WX(Me.Myaddr).ULng >= Me.Minimum AndAlso WX(Me.Myaddr).ULng <= Me.Maximum Then V = WX(Me.Myaddr).ULng

                    ' A Lng far below Integer.MinValue takes the Minimum clamp, and the bar is
                    ' drawn at its lowest position.
                    Case DT_Type.Lng

                        If WX(Me.Myaddr).Lng > Me.Maximum Then
                            V = Me.Maximum
                        End If
                        If WX(Me.Myaddr).Lng < Me.Minimum Then
                            V = Me.Minimum
                        End If
                        If WX(Me.Myaddr).Lng >= Me.Minimum AndAlso WX(Me.Myaddr).Lng <= Me.Maximum Then V = WX(Me.Myaddr).Lng
                End Select
            ' WY, WR, WHR, WS, WL, DT and LW repeat the WX pattern exactly, once per DT_Type. A
            ' change to the clamp or to the conversion has to be made in every block to keep them
            ' alike.
            Case Data_Type.WY
                ' Same steps as WX against the WY table. With Minimum 0 and Maximum 100, a WY S of
                ' 37 passes the in-range test and the bar shows 37.
                Select Case MyDtType
                    Case DT_Type.U

                        If WY(Me.Myaddr).U > Me.Maximum Then
                            V = Me.Maximum
                        End If
                        If WY(Me.Myaddr).U < Me.Minimum Then
                            V = Me.Minimum
                        End If
                        If WY(Me.Myaddr).U >= Me.Minimum AndAlso WY(Me.Myaddr).U <= Me.Maximum Then V = WY(Me.Myaddr).U
                    Case DT_Type.S

                        If WY(Me.Myaddr).S > Me.Maximum Then
                            V = Me.Maximum
                        End If
                        If WY(Me.Myaddr).S < Me.Minimum Then
                            V = Me.Minimum
                        End If
                        If WY(Me.Myaddr).S >= Me.Minimum AndAlso WY(Me.Myaddr).S <= Me.Maximum Then V = WY(Me.Myaddr).S
                    Case DT_Type.D

                        If WY(Me.Myaddr).D > Me.Maximum Then
                            V = Me.Maximum
                        End If
                        If WY(Me.Myaddr).D < Me.Minimum Then
                            V = Me.Minimum
                        End If
                        If WY(Me.Myaddr).D >= Me.Minimum AndAlso WY(Me.Myaddr).D <= Me.Maximum Then V = WY(Me.Myaddr).D
                    Case DT_Type.L

                        If WY(Me.Myaddr).L > Me.Maximum Then
                            V = Me.Maximum
                        End If
                        If WY(Me.Myaddr).L < Me.Minimum Then
                            V = Me.Minimum
                        End If
                        If WY(Me.Myaddr).L >= Me.Minimum AndAlso WY(Me.Myaddr).L <= Me.Maximum Then V = WY(Me.Myaddr).L
                    Case DT_Type.F

                        If WY(Me.Myaddr).F > Me.Maximum Then
                            V = Me.Maximum
                        End If
                        If WY(Me.Myaddr).F < Me.Minimum Then
                            V = Me.Minimum
                        End If
                        If WY(Me.Myaddr).F >= Me.Minimum AndAlso WY(Me.Myaddr).F <= Me.Maximum Then V = WY(Me.Myaddr).F
                    Case DT_Type.DF

                        If WY(Me.Myaddr).DF > Me.Maximum Then
                            V = Me.Maximum
                        End If
                        If WY(Me.Myaddr).DF < Me.Minimum Then
                            V = Me.Minimum
                        End If
                        If WY(Me.Myaddr).DF >= Me.Minimum AndAlso WY(Me.Myaddr).DF <= Me.Maximum Then V = WY(Me.Myaddr).DF
                    Case DT_Type.ULng

                        If WY(Me.Myaddr).ULng > Me.Maximum Then
                            V = Me.Maximum
                        End If
                        If WY(Me.Myaddr).ULng < Me.Minimum Then
                            V = Me.Minimum
                        End If
                        If WY(Me.Myaddr).ULng >= Me.Minimum AndAlso WY(Me.Myaddr).ULng <= Me.Maximum Then V = WY(Me.Myaddr).ULng
                    Case DT_Type.Lng

                        If WY(Me.Myaddr).Lng > Me.Maximum Then
                            V = Me.Maximum
                        End If
                        If WY(Me.Myaddr).Lng < Me.Minimum Then
                            V = Me.Minimum
                        End If
                        If WY(Me.Myaddr).Lng >= Me.Minimum AndAlso WY(Me.Myaddr).Lng <= Me.Maximum Then V = WY(Me.Myaddr).Lng
                End Select
            ' The WR table is indexed with Myaddr directly, and Read does no further range check.
            ' The only check on the address is the one the Addr setter made.
            Case Data_Type.WR
                Select Case MyDtType
                    Case DT_Type.U

                        If WR(Me.Myaddr).U > Me.Maximum Then
                            V = Me.Maximum
                        End If
                        If WR(Me.Myaddr).U < Me.Minimum Then
                            V = Me.Minimum
                        End If
                        If WR(Me.Myaddr).U >= Me.Minimum AndAlso WR(Me.Myaddr).U <= Me.Maximum Then V = WR(Me.Myaddr).U
                    Case DT_Type.S

                        If WR(Me.Myaddr).S > Me.Maximum Then
                            V = Me.Maximum
                        End If
                        If WR(Me.Myaddr).S < Me.Minimum Then
                            V = Me.Minimum
                        End If
                        If WR(Me.Myaddr).S >= Me.Minimum AndAlso WR(Me.Myaddr).S <= Me.Maximum Then V = WR(Me.Myaddr).S
                    Case DT_Type.D

                        If WR(Me.Myaddr).D > Me.Maximum Then
                            V = Me.Maximum
                        End If
                        If WR(Me.Myaddr).D < Me.Minimum Then
                            V = Me.Minimum
                        End If
                        If WR(Me.Myaddr).D >= Me.Minimum AndAlso WR(Me.Myaddr).D <= Me.Maximum Then V = WR(Me.Myaddr).D
                    Case DT_Type.L

                        If WR(Me.Myaddr).L > Me.Maximum Then
                            V = Me.Maximum
                        End If
                        If WR(Me.Myaddr).L < Me.Minimum Then
                            V = Me.Minimum
                        End If
                        If WR(Me.Myaddr).L >= Me.Minimum AndAlso WR(Me.Myaddr).L <= Me.Maximum Then V = WR(Me.Myaddr).L
                    Case DT_Type.F

                        If WR(Me.Myaddr).F > Me.Maximum Then
                            V = Me.Maximum
                        End If
                        If WR(Me.Myaddr).F < Me.Minimum Then
                            V = Me.Minimum
                        End If
                        If WR(Me.Myaddr).F >= Me.Minimum AndAlso WR(Me.Myaddr).F <= Me.Maximum Then V = WR(Me.Myaddr).F
                    Case DT_Type.DF

                        If WR(Me.Myaddr).DF > Me.Maximum Then
                            V = Me.Maximum
                        End If
                        If WR(Me.Myaddr).DF < Me.Minimum Then
                            V = Me.Minimum
                        End If
                        If WR(Me.Myaddr).DF >= Me.Minimum AndAlso WR(Me.Myaddr).DF <= Me.Maximum Then V = WR(Me.Myaddr).DF
                    Case DT_Type.ULng

                        If WR(Me.Myaddr).ULng > Me.Maximum Then
                            V = Me.Maximum
                        End If
                        If WR(Me.Myaddr).ULng < Me.Minimum Then
                            V = Me.Minimum
                        End If
                        If WR(Me.Myaddr).ULng >= Me.Minimum AndAlso WR(Me.Myaddr).ULng <= Me.Maximum Then V = WR(Me.Myaddr).ULng
                    Case DT_Type.Lng

                        If WR(Me.Myaddr).Lng > Me.Maximum Then
                            V = Me.Maximum
                        End If
                        If WR(Me.Myaddr).Lng < Me.Minimum Then
                            V = Me.Minimum
                        End If
                        If WR(Me.Myaddr).Lng >= Me.Minimum AndAlso WR(Me.Myaddr).Lng <= Me.Maximum Then V = WR(Me.Myaddr).Lng
                End Select
            Case Data_Type.WHR
                ' WHR is not among the forcing kinds in either setter, so any branch below can
                ' run, chosen by the last DTType assignment.
                Select Case MyDtType
                    Case DT_Type.U

                        If WHR(Me.Myaddr).U > Me.Maximum Then
                            V = Me.Maximum
                        End If
                        If WHR(Me.Myaddr).U < Me.Minimum Then
                            V = Me.Minimum
                        End If
                        If WHR(Me.Myaddr).U >= Me.Minimum AndAlso WHR(Me.Myaddr).U <= Me.Maximum Then V = WHR(Me.Myaddr).U
                    Case DT_Type.S

                        If WHR(Me.Myaddr).S > Me.Maximum Then
                            V = Me.Maximum
                        End If
                        If WHR(Me.Myaddr).S < Me.Minimum Then
                            V = Me.Minimum
                        End If
                        If WHR(Me.Myaddr).S >= Me.Minimum AndAlso WHR(Me.Myaddr).S <= Me.Maximum Then V = WHR(Me.Myaddr).S
                    Case DT_Type.D

                        If WHR(Me.Myaddr).D > Me.Maximum Then
                            V = Me.Maximum
                        End If
                        If WHR(Me.Myaddr).D < Me.Minimum Then
                            V = Me.Minimum
                        End If
                        If WHR(Me.Myaddr).D >= Me.Minimum AndAlso WHR(Me.Myaddr).D <= Me.Maximum Then V = WHR(Me.Myaddr).D
                    Case DT_Type.L

                        If WHR(Me.Myaddr).L > Me.Maximum Then
                            V = Me.Maximum
                        End If
                        If WHR(Me.Myaddr).L < Me.Minimum Then
                            V = Me.Minimum
                        End If
                        If WHR(Me.Myaddr).L >= Me.Minimum AndAlso WHR(Me.Myaddr).L <= Me.Maximum Then V = WHR(Me.Myaddr).L
                    Case DT_Type.F

                        If WHR(Me.Myaddr).F > Me.Maximum Then
                            V = Me.Maximum
                        End If
                        If WHR(Me.Myaddr).F < Me.Minimum Then
                            V = Me.Minimum
                        End If
                        If WHR(Me.Myaddr).F >= Me.Minimum AndAlso WHR(Me.Myaddr).F <= Me.Maximum Then V = WHR(Me.Myaddr).F
                    Case DT_Type.DF

                        If WHR(Me.Myaddr).DF > Me.Maximum Then
                            V = Me.Maximum
                        End If
                        If WHR(Me.Myaddr).DF < Me.Minimum Then
                            V = Me.Minimum
                        End If
                        If WHR(Me.Myaddr).DF >= Me.Minimum AndAlso WHR(Me.Myaddr).DF <= Me.Maximum Then V = WHR(Me.Myaddr).DF
                    Case DT_Type.ULng

                        If WHR(Me.Myaddr).ULng > Me.Maximum Then
                            V = Me.Maximum
                        End If
                        If WHR(Me.Myaddr).ULng < Me.Minimum Then
                            V = Me.Minimum
                        End If
                        If WHR(Me.Myaddr).ULng >= Me.Minimum AndAlso WHR(Me.Myaddr).ULng <= Me.Maximum Then V = WHR(Me.Myaddr).ULng
                    Case DT_Type.Lng

                        If WHR(Me.Myaddr).Lng > Me.Maximum Then
                            V = Me.Maximum
                        End If
                        If WHR(Me.Myaddr).Lng < Me.Minimum Then
                            V = Me.Minimum
                        End If
                        If WHR(Me.Myaddr).Lng >= Me.Minimum AndAlso WHR(Me.Myaddr).Lng <= Me.Maximum Then V = WHR(Me.Myaddr).Lng

                End Select
            Case Data_Type.WS
                ' Through this class's setters a WS bar always arrives here with MyDtType U, so
                ' the U branch is the one that runs. The other seven are not reached through these
                ' setters.
                Select Case MyDtType
                    Case DT_Type.U

                        If WS(Me.Myaddr).U > Me.Maximum Then
                            V = Me.Maximum
                        End If
                        If WS(Me.Myaddr).U < Me.Minimum Then
                            V = Me.Minimum
                        End If
                        If WS(Me.Myaddr).U >= Me.Minimum AndAlso WS(Me.Myaddr).U <= Me.Maximum Then V = WS(Me.Myaddr).U
                    Case DT_Type.S

                        If WS(Me.Myaddr).S > Me.Maximum Then
                            V = Me.Maximum
                        End If
                        If WS(Me.Myaddr).S < Me.Minimum Then
                            V = Me.Minimum
                        End If
                        If WS(Me.Myaddr).S >= Me.Minimum AndAlso WS(Me.Myaddr).S <= Me.Maximum Then V = WS(Me.Myaddr).S
                    Case DT_Type.D

                        If WS(Me.Myaddr).D > Me.Maximum Then
                            V = Me.Maximum
                        End If
                        If WS(Me.Myaddr).D < Me.Minimum Then
                            V = Me.Minimum
                        End If
                        If WS(Me.Myaddr).D >= Me.Minimum AndAlso WS(Me.Myaddr).D <= Me.Maximum Then V = WS(Me.Myaddr).D
                    Case DT_Type.L

                        If WS(Me.Myaddr).L > Me.Maximum Then
                            V = Me.Maximum
                        End If
                        If WS(Me.Myaddr).L < Me.Minimum Then
                            V = Me.Minimum
                        End If
                        If WS(Me.Myaddr).L >= Me.Minimum AndAlso WS(Me.Myaddr).L <= Me.Maximum Then V = WS(Me.Myaddr).L
                    Case DT_Type.F

                        If WS(Me.Myaddr).F > Me.Maximum Then
                            V = Me.Maximum
                        End If
                        If WS(Me.Myaddr).F < Me.Minimum Then
                            V = Me.Minimum
                        End If
                        If WS(Me.Myaddr).F >= Me.Minimum AndAlso WS(Me.Myaddr).F <= Me.Maximum Then V = WS(Me.Myaddr).F
                    Case DT_Type.DF

                        If WS(Me.Myaddr).DF > Me.Maximum Then
                            V = Me.Maximum
                        End If
                        If WS(Me.Myaddr).DF < Me.Minimum Then
                            V = Me.Minimum
                        End If
                        If WS(Me.Myaddr).DF >= Me.Minimum AndAlso WS(Me.Myaddr).DF <= Me.Maximum Then V = WS(Me.Myaddr).DF
                    Case DT_Type.ULng

                        If WS(Me.Myaddr).ULng > Me.Maximum Then
                            V = Me.Maximum
                        End If
                        If WS(Me.Myaddr).ULng < Me.Minimum Then
                            V = Me.Minimum
                        End If
                        If WS(Me.Myaddr).ULng >= Me.Minimum AndAlso WS(Me.Myaddr).ULng <= Me.Maximum Then V = WS(Me.Myaddr).ULng
                    Case DT_Type.Lng

                        If WS(Me.Myaddr).Lng > Me.Maximum Then
                            V = Me.Maximum
                        End If
                        If WS(Me.Myaddr).Lng < Me.Minimum Then
                            V = Me.Minimum
                        End If
                        If WS(Me.Myaddr).Lng >= Me.Minimum AndAlso WS(Me.Myaddr).Lng <= Me.Maximum Then V = WS(Me.Myaddr).Lng
                End Select
            Case Data_Type.WL
                ' WL is a different member from the L listed in the setters, so it keeps the
                ' requested DTType and any branch below can run.
                Select Case MyDtType
                    Case DT_Type.U

                        If WL(Me.Myaddr).U > Me.Maximum Then
                            V = Me.Maximum
                        End If
                        If WL(Me.Myaddr).U < Me.Minimum Then
                            V = Me.Minimum
                        End If
                        If WL(Me.Myaddr).U >= Me.Minimum AndAlso WL(Me.Myaddr).U <= Me.Maximum Then V = WL(Me.Myaddr).U
                    Case DT_Type.S

                        If WL(Me.Myaddr).S > Me.Maximum Then
                            V = Me.Maximum
                        End If
                        If WL(Me.Myaddr).S < Me.Minimum Then
                            V = Me.Minimum
                        End If
                        If WL(Me.Myaddr).S >= Me.Minimum AndAlso WL(Me.Myaddr).S <= Me.Maximum Then V = WL(Me.Myaddr).S
                    Case DT_Type.D

                        If WL(Me.Myaddr).D > Me.Maximum Then
                            V = Me.Maximum
                        End If
                        If WL(Me.Myaddr).D < Me.Minimum Then
                            V = Me.Minimum
                        End If
                        If WL(Me.Myaddr).D >= Me.Minimum AndAlso WL(Me.Myaddr).D <= Me.Maximum Then V = WL(Me.Myaddr).D
                    Case DT_Type.L

                        If WL(Me.Myaddr).L > Me.Maximum Then
                            V = Me.Maximum
                        End If
                        If WL(Me.Myaddr).L < Me.Minimum Then
                            V = Me.Minimum
                        End If
                        If WL(Me.Myaddr).L >= Me.Minimum AndAlso WL(Me.Myaddr).L <= Me.Maximum Then V = WL(Me.Myaddr).L
                    Case DT_Type.F

                        If WL(Me.Myaddr).F > Me.Maximum Then
                            V = Me.Maximum
                        End If
                        If WL(Me.Myaddr).F < Me.Minimum Then
                            V = Me.Minimum
                        End If
                        If WL(Me.Myaddr).F >= Me.Minimum AndAlso WL(Me.Myaddr).F <= Me.Maximum Then V = WL(Me.Myaddr).F
                    Case DT_Type.DF

                        If WL(Me.Myaddr).DF > Me.Maximum Then
                            V = Me.Maximum
                        End If
                        If WL(Me.Myaddr).DF < Me.Minimum Then
                            V = Me.Minimum
                        End If
                        If WL(Me.Myaddr).DF >= Me.Minimum AndAlso WL(Me.Myaddr).DF <= Me.Maximum Then V = WL(Me.Myaddr).DF
                    Case DT_Type.ULng

                        If WL(Me.Myaddr).ULng > Me.Maximum Then
                            V = Me.Maximum
                        End If
                        If WL(Me.Myaddr).ULng < Me.Minimum Then
                            V = Me.Minimum
                        End If
                        If WL(Me.Myaddr).ULng >= Me.Minimum AndAlso WL(Me.Myaddr).ULng <= Me.Maximum Then V = WL(Me.Myaddr).ULng
                    Case DT_Type.Lng

                        If WL(Me.Myaddr).Lng > Me.Maximum Then
                            V = Me.Maximum
                        End If
                        If WL(Me.Myaddr).Lng < Me.Minimum Then
                            V = Me.Minimum
                        End If
                        If WL(Me.Myaddr).Lng >= Me.Minimum AndAlso WL(Me.Myaddr).Lng <= Me.Maximum Then V = WL(Me.Myaddr).Lng
                End Select
            Case Data_Type.DT
                ' A DT bar uses the U branch only while neither Type nor DTType has been assigned
                ' since construction. After either setter has run, it uses DF.
                Select Case MyDtType
                    Case DT_Type.U

                        If DT(Me.Myaddr).U > Me.Maximum Then
                            V = Me.Maximum
                        End If
                        If DT(Me.Myaddr).U < Me.Minimum Then
                            V = Me.Minimum
                        End If
                        If DT(Me.Myaddr).U >= Me.Minimum AndAlso DT(Me.Myaddr).U <= Me.Maximum Then V = DT(Me.Myaddr).U
                    Case DT_Type.S

                        If DT(Me.Myaddr).S > Me.Maximum Then
                            V = Me.Maximum
                        End If
                        If DT(Me.Myaddr).S < Me.Minimum Then
                            V = Me.Minimum
                        End If
                        If DT(Me.Myaddr).S >= Me.Minimum AndAlso DT(Me.Myaddr).S <= Me.Maximum Then V = DT(Me.Myaddr).S
                    Case DT_Type.D

                        If DT(Me.Myaddr).D > Me.Maximum Then
                            V = Me.Maximum
                        End If
                        If DT(Me.Myaddr).D < Me.Minimum Then
                            V = Me.Minimum
                        End If
                        If DT(Me.Myaddr).D >= Me.Minimum AndAlso DT(Me.Myaddr).D <= Me.Maximum Then V = DT(Me.Myaddr).D
                    Case DT_Type.L

                        If DT(Me.Myaddr).L > Me.Maximum Then
                            V = Me.Maximum
                        End If
                        If DT(Me.Myaddr).L < Me.Minimum Then
                            V = Me.Minimum
                        End If
                        If DT(Me.Myaddr).L >= Me.Minimum AndAlso DT(Me.Myaddr).L <= Me.Maximum Then V = DT(Me.Myaddr).L
                    Case DT_Type.F

                        If DT(Me.Myaddr).F > Me.Maximum Then
                            V = Me.Maximum
                        End If
                        If DT(Me.Myaddr).F < Me.Minimum Then
                            V = Me.Minimum
                        End If
                        If DT(Me.Myaddr).F >= Me.Minimum AndAlso DT(Me.Myaddr).F <= Me.Maximum Then V = DT(Me.Myaddr).F
                    ' This is the branch a configured DT bar takes, because both setters store DF
                    ' for DT.
                    Case DT_Type.DF

                        If DT(Me.Myaddr).DF > Me.Maximum Then
                            V = Me.Maximum
                        End If
                        If DT(Me.Myaddr).DF < Me.Minimum Then
                            V = Me.Minimum
                        End If
                        If DT(Me.Myaddr).DF >= Me.Minimum AndAlso DT(Me.Myaddr).DF <= Me.Maximum Then V = DT(Me.Myaddr).DF
                    Case DT_Type.ULng

                        If DT(Me.Myaddr).ULng > Me.Maximum Then
                            V = Me.Maximum
                        End If
                        If DT(Me.Myaddr).ULng < Me.Minimum Then
                            V = Me.Minimum
                        End If
                        If DT(Me.Myaddr).ULng >= Me.Minimum AndAlso DT(Me.Myaddr).ULng <= Me.Maximum Then V = DT(Me.Myaddr).ULng
                    Case DT_Type.Lng

                        If DT(Me.Myaddr).Lng > Me.Maximum Then
                            V = Me.Maximum
                        End If
                        If DT(Me.Myaddr).Lng < Me.Minimum Then
                            V = Me.Minimum
                        End If
                        If DT(Me.Myaddr).Lng >= Me.Minimum AndAlso DT(Me.Myaddr).Lng <= Me.Maximum Then V = DT(Me.Myaddr).Lng
                End Select
            Case Data_Type.LW
                ' Like WS, LW is coerced to U by both setters, so the U branch below is the one
                ' that runs for it.
                Select Case MyDtType
                    Case DT_Type.U

                        If LW(Me.Myaddr).U > Me.Maximum Then
                            V = Me.Maximum
                        End If
                        If LW(Me.Myaddr).U < Me.Minimum Then
                            V = Me.Minimum
                        End If
                        If LW(Me.Myaddr).U >= Me.Minimum AndAlso LW(Me.Myaddr).U <= Me.Maximum Then V = LW(Me.Myaddr).U
                    Case DT_Type.S

                        If LW(Me.Myaddr).S > Me.Maximum Then
                            V = Me.Maximum
                        End If
                        If LW(Me.Myaddr).S < Me.Minimum Then
                            V = Me.Minimum
                        End If
                        If LW(Me.Myaddr).S >= Me.Minimum AndAlso LW(Me.Myaddr).S <= Me.Maximum Then V = LW(Me.Myaddr).S
                    Case DT_Type.D

                        If LW(Me.Myaddr).D > Me.Maximum Then
                            V = Me.Maximum
                        End If
                        If LW(Me.Myaddr).D < Me.Minimum Then
                            V = Me.Minimum
                        End If
                        If LW(Me.Myaddr).D >= Me.Minimum AndAlso LW(Me.Myaddr).D <= Me.Maximum Then V = LW(Me.Myaddr).D
                    Case DT_Type.L

                        If LW(Me.Myaddr).L > Me.Maximum Then
                            V = Me.Maximum
                        End If
                        If LW(Me.Myaddr).L < Me.Minimum Then
                            V = Me.Minimum
                        End If
                        If LW(Me.Myaddr).L >= Me.Minimum AndAlso LW(Me.Myaddr).L <= Me.Maximum Then V = LW(Me.Myaddr).L
                    Case DT_Type.F

                        If LW(Me.Myaddr).F > Me.Maximum Then
                            V = Me.Maximum
                        End If
                        If LW(Me.Myaddr).F < Me.Minimum Then
                            V = Me.Minimum
                        End If
                        If LW(Me.Myaddr).F >= Me.Minimum AndAlso LW(Me.Myaddr).F <= Me.Maximum Then V = LW(Me.Myaddr).F
                    Case DT_Type.DF

                        If LW(Me.Myaddr).DF > Me.Maximum Then
                            V = Me.Maximum
                        End If
                        If LW(Me.Myaddr).DF < Me.Minimum Then
                            V = Me.Minimum
                        End If
                        If LW(Me.Myaddr).DF >= Me.Minimum AndAlso LW(Me.Myaddr).DF <= Me.Maximum Then V = LW(Me.Myaddr).DF
                    Case DT_Type.ULng

                        If LW(Me.Myaddr).ULng > Me.Maximum Then
                            V = Me.Maximum
                        End If
                        If LW(Me.Myaddr).ULng < Me.Minimum Then
                            V = Me.Minimum
                        End If
                        If LW(Me.Myaddr).ULng >= Me.Minimum AndAlso LW(Me.Myaddr).ULng <= Me.Maximum Then V = LW(Me.Myaddr).ULng
                    Case DT_Type.Lng

                        If LW(Me.Myaddr).Lng > Me.Maximum Then
                            V = Me.Maximum
                        End If
                        If LW(Me.Myaddr).Lng < Me.Minimum Then
                            V = Me.Minimum
                        End If
                        If LW(Me.Myaddr).Lng >= Me.Minimum AndAlso LW(Me.Myaddr).Lng <= Me.Maximum Then V = LW(Me.Myaddr).Lng
                End Select
            ' Timer and counter values have no DT_Type sub-choice, so DTType plays no part for the
            ' T_ and C_ kinds.
            Case Data_Type.T_SV
                ' The timer entry at Myaddr holds SV, SV1 and EV as separate fields. Each kind
                ' shows one field and clamps it the same way as the word kinds.
                If T(Me.Myaddr).SV > Me.Maximum Then
                    V = Me.Maximum
                End If
                If T(Me.Myaddr).SV < Me.Minimum Then
                    V = Me.Minimum
                End If
                If T(Me.Myaddr).SV >= Me.Minimum AndAlso T(Me.Myaddr).SV <= Me.Maximum Then V = T(Me.Myaddr).SV
            ' SV1 comes from the same timer entry as SV and EV, and is clamped in the same way.
            Case Data_Type.T_SV1
                If T(Me.Myaddr).SV1 > Me.Maximum Then
                    V = Me.Maximum
                End If
                If T(Me.Myaddr).SV1 < Me.Minimum Then
                    V = Me.Minimum
                End If
                If T(Me.Myaddr).SV1 >= Me.Minimum AndAlso T(Me.Myaddr).SV1 <= Me.Maximum Then V = T(Me.Myaddr).SV1
            Case Data_Type.T_EV
                If T(Me.Myaddr).EV > Me.Maximum Then
                    V = Me.Maximum
                End If
                If T(Me.Myaddr).EV < Me.Minimum Then
                    V = Me.Minimum
                End If
                If T(Me.Myaddr).EV >= Me.Minimum AndAlso T(Me.Myaddr).EV <= Me.Maximum Then V = T(Me.Myaddr).EV
            ' Counters take their entry from C at the same address, and the clamping matches the
            ' timer branches. With Maximum 100, a C SV of 500 shows as 100.
            Case Data_Type.C_SV
                If C(Me.Myaddr).SV > Me.Maximum Then
                    V = Me.Maximum
                End If
                If C(Me.Myaddr).SV < Me.Minimum Then
                    V = Me.Minimum
                End If
                If C(Me.Myaddr).SV >= Me.Minimum AndAlso C(Me.Myaddr).SV <= Me.Maximum Then V = C(Me.Myaddr).SV
            Case Data_Type.C_EV
                If C(Me.Myaddr).EV > Me.Maximum Then
                    V = Me.Maximum
                End If
                If C(Me.Myaddr).EV < Me.Minimum Then
                    V = Me.Minimum
                End If
                If C(Me.Myaddr).EV >= Me.Minimum AndAlso C(Me.Myaddr).EV <= Me.Maximum Then V = C(Me.Myaddr).EV

        End Select

        ' V is already inside the bar's range here because of the clamp above, whenever a branch
        ' matched.
        If Value <> V Then
            ' Assigning Value updates the drawn bar, and the comparison above skips the update
            ' when the value has not moved. If no branch matched and 0 lies outside
            ' Minimum..Maximum, ProgressBar rejects V with ArgumentOutOfRangeException here. Read
            ' does not catch it, so it reaches the caller.
            Value = V
        End If

    End Sub
    ''' <summary>
    ''' Handles Me.MouseDown ties this to the bar's own MouseDown event, so every button press on
    ''' the bar reaches the checks below. Nothing here depends on PLCRun, so remarks can be edited
    ''' while the PLC is stopped.
    ''' </summary>
    Private Sub PLCProgressBar_MouseDown(sender As Object, e As MouseEventArgs) Handles Me.MouseDown
        ' The comparison relies on UserEnum's order, so every level at or above 工程师 may edit.
        ' Other clicks and lower levels do nothing.
        If User >= UserEnum.工程师 Then
            If e.Button = MouseButtons.Middle Then
                ' A new dialog is created for each accepted click and disposed at the end. Nothing
                ' carries over between edits except what is stored through IO_db.
                Dim fp As New RemarksEditForm
                ' The dialog is filled with the stored text for this Type and Addr, so editing
                ' starts from what is already saved.
                fp.Remarks = PLC.IO_db.Remarks(Type, Addr)
                ' Remarks and Explain are fetched separately, each by Type and Addr, before the
                ' dialog is shown.
                fp.Explain = PLC.IO_db.Explain(Type, Addr)

                ' Type decides the title, and each case repeats the same show, save and notify
                ' steps. A Type with no case here, such as T_SV1, fills the dialog but never shows
                ' it, and the dialog is then disposed.
                Select Case Type
                    Case Data_Type.WX

                        ' The title is the register kind, the address and a fixed suffix. For Addr
                        ' 12 it reads "WX12备注修改".
                        fp.Text = "WX" & Strings.Format(Addr) & "备注修改"

                        ' Only OK saves. Cancel or closing the dialog leaves the stored text as it
                        ' was and raises no event.
                        If fp.ShowDialog() = DialogResult.OK Then
                            ' fp.Remarks and fp.Explain are read after ShowDialog returns, so they
                            ' hold the user's edits. RemarksUpdate writes them under the current
                            ' Type and Addr.
                            RemarksUpdate(fp.Remarks, fp.Explain)
                            ' This is raised after RemarksUpdate returns, whether it saved the
                            ' text or caught an error.
                            RaiseEvent UpdateRemarks(Me)
                        End If
                    Case Data_Type.WY
                        ' For Addr 3 the title reads WY3备注修改. The kind name in each title is
                        ' written out literally rather than taken from Type.
                        fp.Text = "WY" & Strings.Format(Addr) & "备注修改"

                        If fp.ShowDialog() = DialogResult.OK Then
                            RemarksUpdate(fp.Remarks, fp.Explain)
                            RaiseEvent UpdateRemarks(Me)
                        End If
                    Case Data_Type.WR
                        fp.Text = "WR" & Strings.Format(Addr) & "备注修改"

                        If fp.ShowDialog() = DialogResult.OK Then
                            RemarksUpdate(fp.Remarks, fp.Explain)
                            RaiseEvent UpdateRemarks(Me)
                        End If
                    Case Data_Type.WHR
                        ' For Addr 40 the title reads WHR40备注修改.
                        fp.Text = "WHR" & Strings.Format(Addr) & "备注修改"

                        If fp.ShowDialog() = DialogResult.OK Then
                            RemarksUpdate(fp.Remarks, fp.Explain)
                            RaiseEvent UpdateRemarks(Me)
                        End If
                    Case Data_Type.WS
                        fp.Text = "WS" & Strings.Format(Addr) & "备注修改"

                        If fp.ShowDialog() = DialogResult.OK Then
                            RemarksUpdate(fp.Remarks, fp.Explain)
                            RaiseEvent UpdateRemarks(Me)
                        End If
                    Case Data_Type.T_SV
                        ' For timers and counters the SV/EV part goes after the address, as in
                        ' "T5SV备注修改". The row being edited is still the shared T or CT row.
                        fp.Text = "T" & Strings.Format(Addr) & "SV备注修改"

                        If fp.ShowDialog() = DialogResult.OK Then
                            RemarksUpdate(fp.Remarks, fp.Explain)
                            RaiseEvent UpdateRemarks(Me)
                        End If
                    Case Data_Type.T_EV
                        fp.Text = "T" & Strings.Format(Addr) & "EV备注修改"
                        If fp.ShowDialog() = DialogResult.OK Then
                            RemarksUpdate(fp.Remarks, fp.Explain)
                            RaiseEvent UpdateRemarks(Me)
                        End If
                    Case Data_Type.C_SV
                        fp.Text = "C" & Strings.Format(Addr) & "SV备注修改"

                        If fp.ShowDialog() = DialogResult.OK Then
                            RemarksUpdate(fp.Remarks, fp.Explain)
                            RaiseEvent UpdateRemarks(Me)
                        End If
                    Case Data_Type.C_EV
                        fp.Text = "C" & Strings.Format(Addr) & "EV备注修改"

                        If fp.ShowDialog() = DialogResult.OK Then
                            RemarksUpdate(fp.Remarks, fp.Explain)
                            RaiseEvent UpdateRemarks(Me)
                        End If
                    Case Data_Type.DT
                        ' DT is the kind a new bar starts with. A bar placed without setting Type
                        ' or Addr shows the title DT0备注修改.
                        fp.Text = "DT" & Strings.Format(Addr) & "备注修改"

                        If fp.ShowDialog() = DialogResult.OK Then
                            RemarksUpdate(fp.Remarks, fp.Explain)
                            RaiseEvent UpdateRemarks(Me)
                        End If
                    Case Data_Type.WL
                        fp.Text = "WL" & Strings.Format(Addr) & "备注修改"
                        If fp.ShowDialog() = DialogResult.OK Then
                            RemarksUpdate(fp.Remarks, fp.Explain)
                            RaiseEvent UpdateRemarks(Me)
                        End If
                    Case Data_Type.LW
                        fp.Text = "LW" & Strings.Format(Addr) & "备注修改"

                        If fp.ShowDialog() = DialogResult.OK Then
                            RemarksUpdate(fp.Remarks, fp.Explain)
                            RaiseEvent UpdateRemarks(Me)
                        End If
                End Select
                ' A form shown with ShowDialog is hidden on close rather than disposed, so it is
                ' disposed explicitly once every case is done.
                fp.Dispose()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Writes the remark and explanation for this control's register into the row for the current
    ''' interface language. A row is created when none exists for the address and register kind. Any
    ''' exception is caught here, shown to the user, and not passed on to the caller.
    ''' </summary>
    Friend Sub RemarksUpdate(Remarks As String, Explain As String)
        ' The query, the update and Add all run inside this Try. A failure in any of them skips
        ' the rest of the case and goes straight to the Catch.
        Try
            ' Each case maps the Data_Type to a Bit_Type name stored in the row's Type column,
            ' queries rows at this address, and either edits the first match or adds a new row.
            ' Enum ToString gives the member name, so for WX the predicate compares the Type
            ' column with the text WX.
            Select Case Type
                Case Data_Type.WX

                    ' The address is copied into a local so the query predicate captures a plain
                    ' value rather than a reference to this control.
                    Dim Addr = Me.Addr
                    ' .Result blocks the calling thread, which is the UI thread when called from
                    ' the mouse handler, until the query returns. A failure arrives wrapped in an
                    ' exception that the Catch below handles. Every returned row has this same
                    ' Addr, so the sort does not decide which row comes first, and only l(0) is
                    ' changed.
                    Dim l = PLC.IO_db._repository.GetListAsync(Of Io_row)(Function(a) a.Addr = Addr AndAlso a.Type = Bit_Type.WX.ToString(), 0, 50).Result.Item1.OrderBy(Function(s) s.Addr).ToList
                    ' The English setting writes R_EN and E_EN. Every other language writes R_CN
                    ' and E_CN, so the text of the other language in the row is left untouched.
                    Select Case SysLanguage
                        ' An English edit changes only the _EN fields of the found row. The row's
                        ' _CN text and its other fields are not touched in code here.
                        Case LanguageEnum.英文
                            If l.Count > 0 Then
                                l(0).R_EN = Remarks
                                l(0).E_EN = Explain
                                ' Wait blocks until the update finishes and rethrows a failure as
                                ' AggregateException. The Catch shows that exception in full,
                                ' inner exception included.
                                PLC.IO_db._repository.UpdateAsync(l(0)).Wait()
                            Else
                                ' Only the current language's text is passed. The other language's
                                ' slot is given an empty string.
                                PLC.IO_db.Add(Addr, Bit_Type.X.ToString, "", Remarks, "", Explain)
                            End If
                        ' Every LanguageEnum value other than English takes this path and edits
                        ' the _CN fields.
                        Case Else
                            If l.Count > 0 Then
                                l(0).R_CN = Remarks
                                l(0).E_CN = Explain
                                PLC.IO_db._repository.UpdateAsync(l(0)).Wait()
                            Else
                                PLC.IO_db.Add(Addr, Bit_Type.X.ToString, Remarks, "", Explain)
                            End If
                    End Select

                Case Data_Type.WY

                    Dim Addr = Me.Addr
                    ' Across these cases only the Bit_Type name in the predicate and in Add
                    ' changes. The language handling is identical, so any change to it has to be
                    ' repeated in every case.
                    Dim l = PLC.IO_db._repository.GetListAsync(Of Io_row)(Function(a) a.Addr = Addr AndAlso a.Type = Bit_Type.WY.ToString(), 0, 50).Result.Item1.OrderBy(Function(s) s.Addr).ToList
                    Select Case SysLanguage
                        Case LanguageEnum.英文
                            If l.Count > 0 Then
                                l(0).R_EN = Remarks
                                l(0).E_EN = Explain
                                PLC.IO_db._repository.UpdateAsync(l(0)).Wait()
                            Else
                                PLC.IO_db.Add(Addr, Bit_Type.Y.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If l.Count > 0 Then
                                l(0).R_CN = Remarks
                                l(0).E_CN = Explain
                                PLC.IO_db._repository.UpdateAsync(l(0)).Wait()
                            Else
                                PLC.IO_db.Add(Addr, Bit_Type.Y.ToString, Remarks, "", Explain)
                            End If
                    End Select
                Case Data_Type.WR

                    Dim Addr = Me.Addr
                    ' Same steps as WX and WY. The Type column of the query is compared with the
                    ' name of Bit_Type.WR.
                    Dim l = PLC.IO_db._repository.GetListAsync(Of Io_row)(Function(a) a.Addr = Addr AndAlso a.Type = Bit_Type.WR.ToString, 0, 50).Result.Item1.OrderBy(Function(s) s.Addr).ToList
                    Select Case SysLanguage
                        Case LanguageEnum.英文
                            If l.Count > 0 Then
                                l(0).R_EN = Remarks
                                l(0).E_EN = Explain
                                PLC.IO_db._repository.UpdateAsync(l(0)).Wait()
                            Else
                                PLC.IO_db.Add(Addr, Bit_Type.R.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If l.Count > 0 Then
                                l(0).R_CN = Remarks
                                l(0).E_CN = Explain
                                PLC.IO_db._repository.UpdateAsync(l(0)).Wait()
                            Else
                                PLC.IO_db.Add(Addr, Bit_Type.R.ToString, Remarks, "", Explain)
                            End If
                    End Select
                Case Data_Type.WHR
                    Dim Addr = Me.Addr
                    ' WHR registers are looked up and stored under Bit_Type.HR.
                    Dim l = PLC.IO_db._repository.GetListAsync(Of Io_row)(Function(a) a.Addr = Addr AndAlso a.Type = Bit_Type.HR.ToString, 0, 50).Result.Item1.OrderBy(Function(s) s.Addr).ToList
                    Select Case SysLanguage
                        Case LanguageEnum.英文
                            If l.Count > 0 Then
                                l(0).R_EN = Remarks
                                l(0).E_EN = Explain
                                PLC.IO_db._repository.UpdateAsync(l(0)).Wait()
                            Else
                                PLC.IO_db.Add(Addr, Bit_Type.HR.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If l.Count > 0 Then
                                l(0).R_CN = Remarks
                                l(0).E_CN = Explain
                                PLC.IO_db._repository.UpdateAsync(l(0)).Wait()
                            Else
                                PLC.IO_db.Add(Addr, Bit_Type.HR.ToString, Remarks, "", Explain)
                            End If
                    End Select
                Case Data_Type.WS
                    Dim Addr = Me.Addr
                    ' WS registers are looked up and stored under Bit_Type.S.
                    Dim l = PLC.IO_db._repository.GetListAsync(Of Io_row)(Function(a) a.Addr = Addr AndAlso a.Type = Bit_Type.S.ToString, 0, 50).Result.Item1.OrderBy(Function(s) s.Addr).ToList
                    Select Case SysLanguage
                        Case LanguageEnum.英文
                            If l.Count > 0 Then
                                l(0).R_EN = Remarks
                                l(0).E_EN = Explain
                                PLC.IO_db._repository.UpdateAsync(l(0)).Wait()
                            Else
                                PLC.IO_db.Add(Addr, Bit_Type.S.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If l.Count > 0 Then
                                l(0).R_CN = Remarks
                                l(0).E_CN = Explain
                                PLC.IO_db._repository.UpdateAsync(l(0)).Wait()
                            Else
                                PLC.IO_db.Add(Addr, Bit_Type.S.ToString, Remarks, "", Explain)
                            End If
                    End Select
                Case Data_Type.WL

                    Dim Addr = Me.Addr
                    ' WL registers are looked up and stored under Bit_Type.L.
                    Dim l = PLC.IO_db._repository.GetListAsync(Of Io_row)(Function(a) a.Addr = Addr AndAlso a.Type = Bit_Type.L.ToString, 0, 50).Result.Item1.OrderBy(Function(s) s.Addr).ToList
                    Select Case SysLanguage
                        Case LanguageEnum.英文
                            If l.Count > 0 Then
                                l(0).R_EN = Remarks
                                l(0).E_EN = Explain
                                PLC.IO_db._repository.UpdateAsync(l(0)).Wait()
                            Else
                                PLC.IO_db.Add(Addr, Bit_Type.L.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If l.Count > 0 Then
                                l(0).R_CN = Remarks
                                l(0).E_CN = Explain
                                PLC.IO_db._repository.UpdateAsync(l(0)).Wait()
                            Else
                                PLC.IO_db.Add(Addr, Bit_Type.L.ToString, Remarks, "", Explain)
                            End If
                    End Select
                Case Data_Type.DT
                    ' Fix leaves a whole number unchanged, so Addr here holds the same number as
                    ' Me.Addr: for example, 7 stays 7.
                    Dim Addr = Fix(Me.Addr)
                    ' The predicate compares the row's Addr with this local exactly as the earlier
                    ' cases do. Only the DT type name differs.
                    Dim l = PLC.IO_db._repository.GetListAsync(Of Io_row)(Function(a) a.Addr = Addr AndAlso a.Type = Bit_Type.DT.ToString, 0, 50).Result.Item1.OrderBy(Function(s) s.Addr).ToList
                    Select Case SysLanguage
                        Case LanguageEnum.英文
                            If l.Count > 0 Then
                                l(0).R_EN = Remarks
                                l(0).E_EN = Explain
                                PLC.IO_db._repository.UpdateAsync(l(0)).Wait()
                            Else
                                PLC.IO_db.Add(Addr, Bit_Type.DT.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If l.Count > 0 Then
                                l(0).R_CN = Remarks
                                l(0).E_CN = Explain
                                PLC.IO_db._repository.UpdateAsync(l(0)).Wait()
                            Else
                                PLC.IO_db.Add(Addr, Bit_Type.DT.ToString, Remarks, "", Explain)
                            End If
                    End Select
                Case Data_Type.LW
                    Dim Addr = Fix(Me.Addr)
                    ' Same steps as DT, looking up and storing rows under the name of Bit_Type.LW.
                    Dim l = PLC.IO_db._repository.GetListAsync(Of Io_row)(Function(a) a.Addr = Addr AndAlso a.Type = Bit_Type.LW.ToString, 0, 50).Result.Item1.OrderBy(Function(s) s.Addr).ToList
                    Select Case SysLanguage
                        Case LanguageEnum.英文
                            If l.Count > 0 Then
                                l(0).R_EN = Remarks
                                l(0).E_EN = Explain
                                PLC.IO_db._repository.UpdateAsync(l(0)).Wait()
                            Else
                                PLC.IO_db.Add(Addr, Bit_Type.LW.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If l.Count > 0 Then
                                l(0).R_CN = Remarks
                                l(0).E_CN = Explain
                                PLC.IO_db._repository.UpdateAsync(l(0)).Wait()
                            Else
                                PLC.IO_db.Add(Addr, Bit_Type.LW.ToString, Remarks, "", Explain)
                            End If
                    End Select
                ' T_SV, T_SV1 and T_EV for the same address share one T row. Editing the remark
                ' from any of them changes it for all three.
                Case Data_Type.T_SV, Data_Type.T_SV1, Data_Type.T_EV
                    ' T_SV1 is listed here as well, so a direct call with Type T_SV1 also edits
                    ' the shared T row at this address.
                    Dim Addr = Fix(Me.Addr)
                    Dim l = PLC.IO_db._repository.GetListAsync(Of Io_row)(Function(a) a.Addr = Addr AndAlso a.Type = Bit_Type.T.ToString, 0, 50).Result.Item1.OrderBy(Function(s) s.Addr).ToList
                    Select Case SysLanguage
                        Case LanguageEnum.英文
                            If l.Count > 0 Then
                                l(0).R_EN = Remarks
                                l(0).E_EN = Explain
                                PLC.IO_db._repository.UpdateAsync(l(0)).Wait()
                            Else
                                PLC.IO_db.Add(Addr, Bit_Type.T.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If l.Count > 0 Then
                                l(0).R_CN = Remarks
                                l(0).E_CN = Explain
                                PLC.IO_db._repository.UpdateAsync(l(0)).Wait()
                            Else
                                PLC.IO_db.Add(Addr, Bit_Type.T.ToString, Remarks, "", Explain)
                            End If
                    End Select
                ' C_SV and C_EV for the same address share one CT row, so the remark is common to
                ' both.
                Case Data_Type.C_SV, Data_Type.C_EV
                    ' Example: a C_SV bar and a C_EV bar at address 4 both look up the CT row at
                    ' address 4. Saving from either one replaces the text both of them show.
                    Dim Addr = Fix(Me.Addr)
                    Dim l = PLC.IO_db._repository.GetListAsync(Of Io_row)(Function(a) a.Addr = Addr AndAlso a.Type = Bit_Type.CT.ToString, 0, 50).Result.Item1.OrderBy(Function(s) s.Addr).ToList
                    Select Case SysLanguage
                        Case LanguageEnum.英文
                            If l.Count > 0 Then
                                l(0).R_EN = Remarks
                                l(0).E_EN = Explain
                                PLC.IO_db._repository.UpdateAsync(l(0)).Wait()
                            Else
                                PLC.IO_db.Add(Addr, Bit_Type.CT.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If l.Count > 0 Then
                                l(0).R_CN = Remarks
                                l(0).E_CN = Explain
                                PLC.IO_db._repository.UpdateAsync(l(0)).Wait()
                            Else
                                PLC.IO_db.Add(Addr, Bit_Type.CT.ToString, Remarks, "", Explain)
                            End If
                    End Select
            End Select
        Catch ex As Exception
            ' The full exception text, including the stack trace, is shown. The method then
            ' returns normally, and the mouse handler still raises UpdateRemarks.
            MsgBox(ex.ToString)
        End Try
    End Sub

End Class
