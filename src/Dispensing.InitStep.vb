' Sets up the controller's continuous-curve motion and runs the initialization step of a
' dispensing program. Curve_Param picks the interpolated axis group from the table mode and sends
' per-axis limits, the corner radius from DJINIT and optional rotation settings to XT_Controler.
' DJ_Init is the initialization record. ToObj and ToString read and write it as one tab-separated
' line. Run resets the shared Dispensing state, pairs and nests the array start and end actions,
' binds follower axes and moves to the wait point, setting the R_* offsets before it calls
' Curve_Param, which forwards them to Set_Rotate_Axis.
Imports Kintai

Imports XT_MotionControlerExtend_Client_Lib


Partial Public Class Dispensing

    ''' <summary>
    ''' Builds matching per-axis arrays for curve interpolation and sends them with
    ''' DJINIT.CornerRadial. Select Case True runs only the first case whose condition is True, so
    ''' case order decides the axis group. The four-axis group needs both XYZR mode and AxisA_EN.
    ''' Any other positive Mode gets X, Y and Z. The XY case is evaluated only after Mode &gt; 0 has
    ''' failed. If no case matches, nothing is sent to the controller.
    ''' </summary>
    Public Sub Curve_Param(ByVal AxisA_EN As Boolean)
        Select Case True
            Case Mode = TableMode.XYZR And AxisA_EN
                Dim AxisIDs(3) As Integer
                Dim MaxVels(3) As Double
                Dim Accs(3) As Double
                Dim Jerks(3) As Double
                Dim LinearFlags(3) As Integer
                ' R_Axis_EN is written only in this branch, so calls that take another branch,
                ' including Run's Curve_Param(False), leave its previous value.
                R_Axis_EN = AxisA_EN And Mode = TableMode.XYZR
                AxisIDs(0) = AxisX(0).ID
                AxisIDs(1) = AxisY(0).ID
                AxisIDs(2) = AxisZ(0).ID
                AxisIDs(3) = AxisR(0).ID
                ' Every array slot lines up with the same index in AxisIDs, so X, Y, Z and R must
                ' keep this order in all five arrays.
                MaxVels(0) = AxisX(0)(False)
                MaxVels(1) = AxisY(0)(False)
                MaxVels(2) = AxisZ(0)(False)
                MaxVels(3) = AxisR(0)(False)
                Accs(0) = AxisX(0).Acc(False)
                Accs(1) = AxisY(0).Acc(False)
                Accs(2) = AxisZ(0).Acc(False)
                Accs(3) = AxisR(0).Acc(False)
                ' Jerk is twenty times the axis acceleration; an acceleration of 500 gives 10000.
                Jerks(0) = AxisX(0).Acc(False) * 20
                Jerks(1) = AxisY(0).Acc(False) * 20
                Jerks(2) = AxisZ(0).Acc(False) * 20
                Jerks(3) = AxisR(0).Acc(False) * 20
                LinearFlags(0) = 1
                LinearFlags(1) = 1
                LinearFlags(2) = 1
                ' R is the only entry given 0; X, Y and Z get 1.
                LinearFlags(3) = 0
                ' The offsets and ratios come from fields that Run fills from X_Offset, Y_Offset
                ' and R_Offset/360 before calling this method. This call passes 1 as its final
                ' argument, where the three-axis branch passes 0.
                XT_Controler.Set_Rotate_Axis(iDMC, AxisX(0).ID, AxisY(0).ID, AxisR(0).ID, R_X_Offset, R_X_Raito, R_Y_Offset, R_Y_Raito, R_R_Offset, R_R_Raito, 1)
                XT_Controler.Set_Curve_Param(iDMC, DJINIT.CornerRadial, AxisIDs.Length, AxisIDs, MaxVels, Accs, Jerks, LinearFlags)
            ' Also reached in XYZR mode when AxisA_EN is False, in which case R is left out of the
            ' curve arrays.
            Case Mode > 0
                Dim AxisIDs(2) As Integer
                Dim MaxVels(2) As Double
                Dim Accs(2) As Double
                Dim Jerks(2) As Double
                Dim LinearFlags(2) As Integer
                AxisIDs(0) = AxisX(0).ID
                AxisIDs(1) = AxisY(0).ID
                AxisIDs(2) = AxisZ(0).ID
                MaxVels(0) = AxisX(0)(False)
                MaxVels(1) = AxisY(0)(False)
                MaxVels(2) = AxisZ(0)(False)
                Accs(0) = AxisX(0).Acc(False)
                Accs(1) = AxisY(0).Acc(False)
                Accs(2) = AxisZ(0).Acc(False)
                Jerks(0) = AxisX(0).Acc(False) * 20
                Jerks(1) = AxisY(0).Acc(False) * 20
                Jerks(2) = AxisZ(0).Acc(False) * 20
                LinearFlags(0) = 1
                LinearFlags(1) = 1
                LinearFlags(2) = 1
                ' Without AxisA_EN the rotation setup is still sent in XYZR mode, but with 0 as
                ' its final argument.
                If Mode = TableMode.XYZR Then
                    XT_Controler.Set_Rotate_Axis(iDMC, AxisX(0).ID, AxisY(0).ID, AxisR(0).ID, R_X_Offset, R_X_Raito, R_Y_Offset, R_Y_Raito, R_R_Offset, R_R_Raito, 0)
                End If
                XT_Controler.Set_Curve_Param(iDMC, DJINIT.CornerRadial, AxisIDs.Length, AxisIDs, MaxVels, Accs, Jerks, LinearFlags)
            Case Mode = TableMode.XY
                Dim AxisIDs(1) As Integer
                Dim MaxVels(1) As Double
                Dim Accs(1) As Double
                Dim Jerks(1) As Double
                Dim LinearFlags(1) As Integer
                AxisIDs(0) = AxisX(0).ID
                AxisIDs(1) = AxisY(0).ID
                MaxVels(0) = AxisX(0)(False)
                MaxVels(1) = AxisY(0)(False)
                Accs(0) = AxisX(0).Acc(False)
                Accs(1) = AxisY(0).Acc(False)
                Jerks(0) = AxisX(0).Acc(False) * 20
                Jerks(1) = AxisY(0).Acc(False) * 20
                LinearFlags(0) = 1
                LinearFlags(1) = 1
                XT_Controler.Set_Curve_Param(iDMC, DJINIT.CornerRadial, AxisIDs.Length, AxisIDs, MaxVels, Accs, Jerks, LinearFlags)
        End Select
    End Sub

#Region "初始化类"


    ''' <summary>
    ''' 点胶初始化类
    ''' </summary>
    Partial Public Structure DJ_Init

        '自动字段 
        Public Vel As Double '点胶速度mm/s
        Public Altimetry_limit As Double '高度限制，与Z轴零位的偏差，正值
        Public CornerRadial As Double '拐角半径[mm]
        ''' <summary>
        ''' Run clears the camera results in CCD_Pos only when this is 不初始化; ToString stores it as
        ''' an integer.
        ''' </summary>
        Public DataInti As DataInit_Type

        ''' <summary>
        ''' Parses a line written by ToString back into this record and reports success. It returns
        ''' False without touching any field when the PLC is not running, or when the first tab
        ''' field is not the record tag. Once the tag matches, all four fields are first reset to
        ''' defaults, so keys absent from the line get those defaults rather than earlier values,
        ''' and unknown fields are ignored.
        ''' </summary>
        Function ToObj(ByVal Str As String) As Boolean
            If PLC.PLCRun = False Then
                ToObj = False
                Exit Function
            End If
            ' Fields are split on Chr(9). The separator and key prefixes must match ToString
            ' exactly, or the saved settings will not read back.
            Dim ss() As String = Split(Str, Chr(9))
            If ss.Length > 0 Then
                Select Case ss(0)
                    Case "Dispensing_ForInit"
                        Vel = 100
                        Altimetry_limit = 1
                        CornerRadial = 0
                        DataInti = DataInit_Type.不初始化
                        ' Field 0 is the tag, so parsing starts at 1; keys may come in any order
                        ' and a repeated key overwrites the earlier value.
                        For i As Integer = 1 To ss.Length - 1
                            Select Case True
                                Case ss(i).StartsWith("Vel")
                                    ' Remove(0, n) drops the key and its colon, so n must equal
                                    ' the prefix length ToString writes: "Vel:" is 4 characters,
                                    ' so "Vel:12.50" leaves "12.50" and Vel becomes 12.5. A value
                                    ' CDbl cannot convert throws instead of returning False.
                                    Vel = CDbl(ss(i).Remove(0, 4))
                                Case ss(i).StartsWith("Altimetry_limit")
                                    ' "Altimetry_limit:" is 16 characters and "CornerRadial:"
                                    ' below is 13, matching the counts passed to Remove.
                                    Altimetry_limit = CDbl(ss(i).Remove(0, 16))
                                Case ss(i).StartsWith("CornerRadial")
                                    CornerRadial = CDbl(ss(i).Remove(0, 13))
                                Case ss(i).StartsWith("DataInti")
                                    ' Parsed as Double, then converted implicitly to the
                                    ' enumeration; "DataInti:" is 9 characters.
                                    DataInti = CDbl(ss(i).Remove(0, 9))
                            End Select
                        Next
                        ToObj = True
                    Case Else
                        ToObj = False
                End Select
            Else
                ToObj = False
            End If
        End Function

        ''' <summary>
        ''' Writes the tag followed by tab-separated key:value pairs. Vel and Altimetry_limit go
        ''' through Module1.Format with 2, CornerRadial with 4, and DataInti as its integer value.
        ''' </summary>
        Public Overrides Function ToString() As String
            ToString = "Dispensing_ForInit" & Chr(9) & "Vel:" & Module1.Format(Vel, 2) & Chr(9) & "Altimetry_limit:" & Module1.Format(Altimetry_limit, 2) _
                     & Chr(9) & "CornerRadial:" & Module1.Format(CornerRadial, 4) _
                     & Chr(9) & "DataInti:" & CInt(DataInti)
        End Function

        ''' <summary>
        ''' Prepares Dis for a fresh run of its action list, with i as the index of this step. It
        ''' switches valve outputs off and clears camera, offset, array, valve, flag and curve
        ''' state. It then validates and links the array start and end actions in Continue_Obj,
        ''' binds secondary axes, and plans and starts a move to the wait point. An invalid array
        ''' layout throws ArgumentException before any axis is bound or moved.
        ''' </summary>
        Friend Sub Run(i As Integer, ByRef Dis As Dispensing)
            If Dis.Valve.Count > 0 Then
                For j As Integer = 0 To Dis.Valve.Count - 1
                    Select Case True
                        ' Output units and distance valves get Y_EX set and Out cleared, and an
                        ' axis valve has its Busy flag cleared. Other valve types are left as they
                        ' are.
                        Case TypeOf Dis.Valve.Item(j) Is XT_Y_Unit
                            Dim y As XT_Y_Unit = CType(Dis.Valve.Item(j), XT_Y_Unit)
                            y.Y_EX = True
                            y.Out = False
                        Case TypeOf Dis.Valve.Item(j) Is DistanceValve
                            Dim DV As DistanceValve = CType(Dis.Valve.Item(j), DistanceValve)
                            DV.Out.Y_EX = True
                            DV.Out.Out = False
                        Case TypeOf Dis.Valve.Item(j) Is AxisValve
                            Dim a As AxisValve = CType(Dis.Valve.Item(j), AxisValve)
                            a.Axis.Busy(True) = False
                    End Select
                Next
            End If

            If Not Dis.Camera Is Nothing Then
                ' Camera results survive for any other DataInti value; without a camera there is
                ' nothing to clear.
                If Me.DataInti = DataInit_Type.不初始化 Then
                    Dis.CCD_Pos.X1 = 0
                    Dis.CCD_Pos.Y1 = 0
                    Dis.CCD_Pos.X1_p = 0
                    Dis.CCD_Pos.Y1_p = 0
                    Dis.CCD_Pos.X2 = 0
                    Dis.CCD_Pos.Y2 = 0
                    Dis.CCD_Pos.X1_p = 0
                    Dis.CCD_Pos.Y1_p = 0
                    Dis.CCD_Pos.X2_p = 0
                    Dis.CCD_Pos.Y2_p = 0
                    Dis.CCD_Pos.C = 0
                    Dis.CCD_Pos.Complete1 = False
                    Dis.CCD_Pos.Complete2 = False
                End If
            End If

            Dis.Adjust_Complete = False
            Dis.DJOriginPosOffset.X = 0
            Dis.DJOriginPosOffset.Y = 0
            Dis.DJOriginPosOffset.Z = 0

            Dis.ArrayClass = 0
            Dis.DJArray.Clear()
            Dis.DJArrayEnd.Clear()
            ' ReDim to -1 leaves empty arrays, so a program with no arrays does not keep the old
            ' sizes.
            ReDim Dis.ArrayTempX(-1)
            ReDim Dis.ArrayTempY(-1)

            Dis.FlagNum = -1
            ' Ends are collected before starts because the start pass looks them up. The scan
            ' begins at index 1, and PosNum records each end's index in Continue_Obj. Two ends
            ' with the same Num throw.
            For i1 As Integer = 1 To Dis.Continue_Obj.Count - 1
                If TypeOf Dis.Continue_Obj(i1) Is Dispensing.DJ_ArrayEnd Then
                    Dim a As Dispensing.DJ_ArrayEnd = CType(CObj(Dis.Continue_Obj(i1)), Dispensing.DJ_ArrayEnd)
                    For j As Integer = 0 To Dis.DJArrayEnd.Count - 1
                        If Dis.DJArrayEnd.Item(j).Num = a.Num Then Throw New ArgumentException("动作 " & CStr(i1) & " 已经已添加到阵列结尾队列。")
                    Next
                    a.PosNum = i1
                    Dis.DJArrayEnd.Add(a)
                End If
            Next
            For i2 As Integer = 1 To Dis.Continue_Obj.Count - 1 '设置阵列起始坐标与阵列终止坐标关联，所有阵列指令执行完之后才可执行其它任务
                If TypeOf Dis.Continue_Obj(i2) Is Dispensing.DJ_Array Then
                    Dim a As Dispensing.DJ_Array = CType(CObj(Dis.Continue_Obj(i2)), Dispensing.DJ_Array)
                    For j As Integer = 0 To Dis.DJArray.Count - 1
                        If Dis.DJArray.Item(j).Num = a.Num Then Throw New ArgumentException("动作 " & CStr(i2) & " 已经已添加到阵列队列。")
                    Next
                    ' All ends are already known, so this throws once the accepted starts already
                    ' equal the number of ends, meaning there is one start too many.
                    If Dis.DJArray.Count >= Dis.DJArrayEnd.Count Then Throw New ArgumentException("动作 " & CStr(i2) & " 没有对应的阵列终止坐标修正。")
                    If Dis.DJArrayEnd.Count > 0 Then
                        For j As Integer = 0 To Dis.DJArrayEnd.Count - 1
                            ' The search stops at the first end with the same Num. Reaching the
                            ' last end without a match throws.
                            If Dis.DJArrayEnd(j).Num = a.Num Then
                                a.EndPosNum = Dis.DJArrayEnd(j).PosNum
                                Exit For
                            Else
                                If j = Dis.DJArrayEnd.Count - 1 Then Throw New ArgumentException("动作 " & CStr(i2) & " 没有对应的阵列终止坐标修正。")
                            End If
                        Next j
                    Else
                        Throw New ArgumentException("动作 " & CStr(i2) & " 没有对应的阵列终止坐标修正。")
                    End If

                    a.PosNum = i2
                    ' Both counts are reduced by one before the array is stored, so 3 becomes 2.
                    a.X_Count -= 1
                    a.Y_Count -= 1

                    ' ArrayClass is this array's index in DJArray, the same index the nesting
                    ' lists below store.
                    a.ArrayClass = Dis.DJArray.Count
                    a.ListClass = New List(Of UShort)
                    Dis.DJArray.Add(a)
                End If
            Next
            ' This catches ends that no start claimed, so starts and ends pair one-to-one by Num.
            If Dis.DJArray.Count <> Dis.DJArrayEnd.Count Then Throw New ArgumentException("阵列起始指令和阵列终止指令数量不对应。")

            ' With N arrays, the temporary X/Y arrays get N slots, one per DJArray index.
            If Dis.DJArray.Count > 0 Then
                ReDim Dis.ArrayTempX(Dis.DJArray.Count - 1)
                ReDim Dis.ArrayTempY(Dis.DJArray.Count - 1)
                For j1 As Integer = 0 To Dis.DJArray.Count - 1 '检测两个阵列队列的数据是否重叠。即，阵列内的阵列不能引用其它阵列的数据
                    If j1 > 0 Then
                        For i2 As Integer = 0 To j1 - 1
                            Select Case True
                                ' If j1 starts before i2, it must end before i2 starts or after i2
                                ' ends, otherwise it throws. Every ordered pair is tested, so an
                                ' overlap passed from one array's side is rejected from the
                                ' other's. Example: A at 2..9 and B at 4..6 pass, and B's
                                ' ListClass gets A's index. A at 2..6 and B at 4..9 throw, because
                                ' A starts first but ends inside B.
                                Case Dis.DJArray.Item(j1).PosNum < Dis.DJArray.Item(i2).PosNum And
                                    Not ((Dis.DJArray.Item(j1).EndPosNum < Dis.DJArray.Item(i2).PosNum And Dis.DJArray.Item(j1).EndPosNum < Dis.DJArray.Item(i2).EndPosNum) Or
                                         (Dis.DJArray.Item(j1).EndPosNum > Dis.DJArray.Item(i2).PosNum And Dis.DJArray.Item(j1).EndPosNum > Dis.DJArray.Item(i2).EndPosNum))
                                    Throw New ArgumentException("动作 " & CStr(Dis.DJArray.Item(j1).PosNum) & " ~ " & CStr(Dis.DJArray.Item(j1).EndPosNum) & " 无效")
                                ' If j1 starts after i2, its end must lie beyond i2's end or
                                ' between i2's start and end.
                                Case Dis.DJArray.Item(j1).PosNum > Dis.DJArray.Item(i2).PosNum And
                                    Not ((Dis.DJArray.Item(j1).EndPosNum > Dis.DJArray.Item(i2).PosNum And Dis.DJArray.Item(j1).EndPosNum > Dis.DJArray.Item(i2).EndPosNum) Or
                                         (Dis.DJArray.Item(j1).EndPosNum > Dis.DJArray.Item(i2).PosNum And Dis.DJArray.Item(j1).EndPosNum < Dis.DJArray.Item(i2).EndPosNum))
                                    Throw New ArgumentException("动作 " & CStr(Dis.DJArray.Item(j1).PosNum) & " ~ " & CStr(Dis.DJArray.Item(j1).EndPosNum) & " 无效")
                                ' Reached only when the cases above did not throw, meaning j1 lies
                                ' inside i2. Only the inner array records the link; the outer
                                ' array's list never gets the inner index.
                                Case Dis.DJArray.Item(j1).PosNum > Dis.DJArray.Item(i2).PosNum And Dis.DJArray.Item(j1).EndPosNum > Dis.DJArray.Item(i2).PosNum _
                                And Dis.DJArray.Item(j1).EndPosNum < Dis.DJArray.Item(i2).EndPosNum
                                    Dis.DJArray.Item(j1).ListClass.Add(i2)
                            End Select
                        Next i2
                    End If

                    ' The same tests are run against later arrays, so each ListClass holds every
                    ' enclosing array whatever its position in DJArray.
                    If j1 < Dis.DJArray.Count - 1 Then
                        For i2 As Integer = j1 + 1 To Dis.DJArray.Count - 1
                            Select Case True
                                Case Dis.DJArray.Item(j1).PosNum < Dis.DJArray.Item(i2).PosNum And
                                    Not ((Dis.DJArray.Item(j1).EndPosNum < Dis.DJArray.Item(i2).PosNum And Dis.DJArray.Item(j1).EndPosNum < Dis.DJArray.Item(i2).EndPosNum) Or
                                         (Dis.DJArray.Item(j1).EndPosNum > Dis.DJArray.Item(i2).PosNum And Dis.DJArray.Item(j1).EndPosNum > Dis.DJArray.Item(i2).EndPosNum))
                                    Throw New ArgumentException("动作 " & CStr(Dis.DJArray.Item(j1).PosNum) & " ~ " & CStr(Dis.DJArray.Item(j1).EndPosNum) & " 无效")
                                Case Dis.DJArray.Item(j1).PosNum > Dis.DJArray.Item(i2).PosNum And
                                    Not ((Dis.DJArray.Item(j1).EndPosNum > Dis.DJArray.Item(i2).PosNum And Dis.DJArray.Item(j1).EndPosNum > Dis.DJArray.Item(i2).EndPosNum) Or
                                         (Dis.DJArray.Item(j1).EndPosNum > Dis.DJArray.Item(i2).PosNum And Dis.DJArray.Item(j1).EndPosNum < Dis.DJArray.Item(i2).EndPosNum))
                                    Throw New ArgumentException("动作 " & CStr(Dis.DJArray.Item(j1).PosNum) & " ~ " & CStr(Dis.DJArray.Item(j1).EndPosNum) & " 无效")
                                Case Dis.DJArray.Item(j1).PosNum > Dis.DJArray.Item(i2).PosNum And Dis.DJArray.Item(j1).EndPosNum > Dis.DJArray.Item(i2).PosNum _
                                And Dis.DJArray.Item(j1).EndPosNum < Dis.DJArray.Item(i2).EndPosNum
                                    '子阵列
                                    Dis.DJArray.Item(j1).ListClass.Add(i2)
                            End Select
                        Next i2
                    End If
                Next j1
            End If
            ' One flag per valve, all False; with no valves, ReDim to -1 gives an empty array.
            ReDim Dis.ValveOpen(Dis.Valve.Count - 1)
            For i3 As Integer = 0 To Dis.ValveOpen.Length - 1
                Dis.ValveOpen(i3) = False
            Next
            Dis.ValveNum = -1
            Dis.DJRotate.Angle = Dispensing.Rotate_Type._0

            ' AOI and action entries are all marked 无效, so none keeps its state from a previous
            ' run.
            For i3 As Integer = 0 To Dis.AOI.Count - 1
                Dis.AOI.Item(i3).Flag = State.无效
            Next
            For i3 As Integer = 0 To Dis.Action.Count - 1
                Dis.Action.Item(i3).Flag = State.无效
            Next

            Dis.ALM_Code = DJ_ALM.正常
            Dis.Start = False
            Dis.H = 0
            Dis.Tag = DJ_Tag.检测
            Dis.ZRevision = 0
            Dis.CurveDot.Clear()
            Dis.CurveDotVel.Clear()

            '设置轴间关系
            If Dis.AxisX.Count > 1 Then
                ' Each secondary axis is bound to the group's first axis, with 1 and 1 as the last
                ' two arguments. Groups of one or no axes are skipped. Only Z axes also record the
                ' binding and the master ID on the axis object.
                For i3 As Integer = 1 To Dis.AxisX.Count - 1
                    XT_Controler.Set_Axis_Bind(Dis.AxisX.Item(i3).ID, Dis.AxisX.Item(0).ID, 1, 1)
                Next
            End If
            If Dis.AxisY.Count > 1 Then
                For i3 As Integer = 1 To Dis.AxisY.Count - 1
                    XT_Controler.Set_Axis_Bind(Dis.AxisY.Item(i3).ID, Dis.AxisY.Item(0).ID, 1, 1)
                Next
            End If
            If Dis.AxisZ.Count > 1 Then
                For i3 As Integer = 1 To Dis.AxisZ.Count - 1
                    XT_Controler.Set_Axis_Bind(Dis.AxisZ.Item(i3).ID, Dis.AxisZ.Item(0).ID, 1, 1)
                    Dis.AxisZ.Item(i3).Bind = 1 '轴绑定进行标记
                    Dis.AxisZ.Item(i3).BindMasterAxisID = Dis.AxisZ.Item(0).ID
                Next
            End If
            If Dis.AxisC.Count > 1 Then
                For i3 As Integer = 1 To Dis.AxisC.Count - 1
                    XT_Controler.Set_Axis_Bind(Dis.AxisC.Item(i3).ID, Dis.AxisC.Item(0).ID, 1, 1)
                Next
            End If
            If Dis.AxisA.Count > 1 Then
                For i3 As Integer = 1 To Dis.AxisA.Count - 1
                    XT_Controler.Set_Axis_Bind(Dis.AxisA.Item(i3).ID, Dis.AxisA.Item(0).ID, 1, 1)
                Next
            End If
            If Dis.AxisR.Count > 1 Then
                For i3 As Integer = 1 To Dis.AxisR.Count - 1
                    XT_Controler.Set_Axis_Bind(Dis.AxisR.Item(i3).ID, Dis.AxisR.Item(0).ID, 1, 1)
                Next
            End If

            ' Curve_Param passes these to Set_Rotate_Axis, so they must be set before it is called
            ' below. R_Offset is divided by 360, so 90 becomes 0.25.
            Dis.R_X_Offset = Dis.X_Offset
            Dis.R_Y_Offset = Dis.Y_Offset
            Dis.R_R_Offset = Dis.R_Offset / 360
            ' The target is the current X/Y position relative to OriginPos1, at the wait Z; X at
            ' 150 with OriginPos1.X at 100 gives 50.
            Dis.EndDot.X = Dis.AxisX.Item(0).Position(False) - Dis.OriginPos1.X
            Dis.EndDot.Y = Dis.AxisY.Item(0).Position(False) - Dis.OriginPos1.Y
            Dis.EndDot.Z = Dis.WaitPos_Z
            Dim s1 As Double
            ' The speed comes from the first Z axis, or from the first X axis when there is no Z
            ' axis.
            If Dis.AxisZ.Count > 0 Then
                s1 = Dis.AxisZ.Item(0).DotMaxVel(0)
            Else
                s1 = Dis.AxisX.Item(0).DotMaxVel(0)
            End If

            Dis.EndVel = 0
            ' False keeps R out of the curve group, so XYZR mode sets up rotation with 0 as the
            ' final argument.
            Dis.Curve_Param(False)
            ' One line to EndDot is queued with speed s1 under step i, and XT_Run starts it; Dot
            ' and Vel are then set to that target and speed.
            Dis.XT_Conti_Lines(Dis.EndDot, s1, 0, i)
            Dis.XT_Run()
            Dis.Dot.X = Dis.EndDot.X
            Dis.Dot.Y = Dis.EndDot.Y
            Dis.Dot.Z = Dis.EndDot.Z
            Dis.Vel = s1
            ' H, reset to 0 earlier, ends as the index after this step.
            Dis.H = i + 1
        End Sub
    End Structure


#End Region


End Class
