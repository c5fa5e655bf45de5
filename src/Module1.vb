Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary

''' <summary>
''' The project's shared enums and helper functions. A Module, so its members are promoted into
''' namespace PLCAP and used unqualified, as Module1.X and as PLCAP.X.
''' </summary>
Public Module Module1

    ''' <summary>
    ''' Values count from 0 in declaration order, so inserting a member shifts every later value
    ''' held as a number. The same holds for DT_Type and Bit_Type.
    ''' </summary>
    Public Enum Data_Type
        WX
        WY
        WR
        WHR
        WS
        WL
        DT
        LW
        T_SV
        T_SV1
        T_EV
        C_SV
        C_EV
        Max
        Min
        Axis_Position
        Axis_Current_Speed
        Axis_Encoder
        EncoderPos
        R
        L
        HR
        M
        TD
        CD
        MD
        MT
        LD
        LT
        LC
        LTS
        LCS
    End Enum

    Public Enum DT_Type
        U
        S
        D
        L
        F
        DF
        ULng
        Lng
        DT32
        DI
        SL
        DT64
        DLi
        LL
    End Enum

    Public Enum ShowModeEnum
        十进制
        十六进制
        二进制
        字符
        时间型
        ''' <summary>
        ''' HEX is an alias with the same value as 十六进制 (1), so the two compare equal.
        ''' </summary>
        HEX = 十六进制
    End Enum

    Public Enum TIM_Type As Integer
        _10ms
        _100ms
        _1s
        _1min
        _1h
    End Enum

    Public Enum Dir
        _Sub
        _Add
        _OnOff
    End Enum

    Public Enum Bit_Type
        X
        Y
        R
        HR
        S
        L
        LW
        DT
        T
        TS
        TS1
        TE
        CT
        CS
        CE
        Axis_JOG_P
        Axis_JOG_N
        Axis_JOG_Fast
        WX
        WY
        WR
    End Enum

    ''' <summary>Login levels, lowest first.</summary>
    Public Enum _User
        来宾
        操作员
        调机员
        管理员
        厂商
        景泰
        工程 = 调机员
        工程师 = 调机员
        设备负责人 = 管理员
        主管 = 管理员
    End Enum

    Public Enum UserChageMode
        Man
        Auto
    End Enum

    Public Enum UserMode
        ''' <summary>
        ''' System takes _User.管理员's value, 3 (来宾 is 0 and each level adds 1), so it matches that
        ''' login level as an integer.
        ''' </summary>
        System = _User.管理员
    End Enum

    Public Enum UserLever
        ''' <summary>
        ''' Tec takes 调机员's value, 2.
        ''' </summary>
        Tec = _User.调机员
    End Enum

    Public Enum UserType
        技术员 = _User.调机员
        ''' <summary>
        ''' Supervisor takes 管理员's value, 3.
        ''' </summary>
        Supervisor = _User.管理员
    End Enum

    Public Enum Class_User
        User_Technician = _User.调机员
    End Enum

    Public Enum UserEnum
        工程师 = _User.调机员
        Equipment = _User.调机员
        锋 = _User.厂商
    End Enum

    Public Enum _SetType
        复归型
        切换开关
    End Enum

    Public Enum _MulitiSetType
        写入常数
        按住时递加
        按住时递减
        周期循环
        递加
        递减
    End Enum

    Public Enum Posi_Mode
        绝对
        相对
    End Enum

    Public Enum AG_Mode As UShort
        AG0
    End Enum

    Public Enum ICFPC_Mode As UShort
        ICFPC0
    End Enum

    Public Enum ResultType
        成功
        无权限
        同一位置
        距离偏差过大
        角度偏差过大
    End Enum

    Public Enum Cylinder_Type
        无
        全有效
        ON无效
        OFF无效
    End Enum

    Public Enum Arc_Dir
        顺时针 = 0
        逆时针 = 1
    End Enum

    Public Enum Arc_Mode
        圆心
        X正轴
        X负轴
        Y正轴
        Y负轴
        象限1
        象限2
        象限3
        象限4
    End Enum

    Public Enum Annular_Type
        点
        直线
        圆弧
    End Enum

    ''' <summary>
    ''' 负向 is an alias for 反向, so both are 1.
    ''' </summary>
    Public Enum Orientation
        正向
        反向
        负向 = 反向
    End Enum

    Public Enum CurveMoveMode
        平滑过渡
        停止
    End Enum

    Public Function DEC_to_BIN(Value As UShort) As String
        ' CInt widens the UShort to a non-negative Integer, so the bits print as unsigned. For
        ' example, 5 gives 0000000000000101.
        Return Convert.ToString(CInt(Value), 2).PadLeft(16, "0"c)
    End Function
    Public Function DEC_to_BIN(Value As Short) As String
        ' A negative Short prints as its 16-bit two's complement, so -1 gives sixteen 1s.
        Return Convert.ToString(Value, 2).PadLeft(16, "0"c)
    End Function
    Public Function DEC_to_BIN(Value As UInteger) As String
        ' CLng widening keeps the full unsigned range, so 4294967295 gives thirty-two 1s.
        Return Convert.ToString(CLng(Value), 2).PadLeft(32, "0"c)
    End Function
    Public Function DEC_to_BIN(Value As Integer) As String
        Return Convert.ToString(Value, 2).PadLeft(32, "0"c)
    End Function
    Public Function DEC_to_BIN(Value As Long) As String
        Return Convert.ToString(Value, 2).PadLeft(64, "0"c)
    End Function
    Public Function DEC_to_BIN(Value As ULong) As String
        ' Convert.ToString takes no ULong, so the low 63 bits are printed as a non-negative Long
        ' padded to 63 digits, and the top bit is prepended. For example, 2^63+1 gives "1", then
        ' 62 zeros, then "1".
        Return Convert.ToString(CLng(Value And &H7FFFFFFFFFFFFFFFUL), 2).PadLeft(63, "0"c).Insert(0, If(Value > &H7FFFFFFFFFFFFFFFUL, "1", "0"))
    End Function

    ''' <summary>The value with exactly DecimalPlaces decimals (none when negative).</summary>
    Public Function Format(Value As Double, DecimalPlaces As Integer) As String
        ' The F specifier rounds to the given decimals and uses the current culture's separator.
        ' For example, 3.14159 with 2 gives "3.14", and any negative count becomes F0.
        Return Value.ToString("F" & Math.Max(0, DecimalPlaces))
    End Function
    Public Function Format(Expression As Object, Style As String) As String
        Return Strings.Format(Expression, Style)
    End Function

    Public Function FormatDbl(Value As Double, DecimalPlaces As Integer) As Double
        ' Math.Round accepts only 0 to 15 digits, so the count is clamped (-2 becomes 0, 20
        ' becomes 15). Ties go to the even digit by default, so 2.5 with 0 decimals gives 2.
        Return Math.Round(Value, Math.Min(15, Math.Max(0, DecimalPlaces)))
    End Function

    Public Function FormatInt(Value As Integer, Digits As Integer) As String
        ' PadLeft never shortens, so 42 with 4 digits gives "0042", while 12345 with 4 stays
        ' "12345".
        Return Value.ToString.PadLeft(Digits, "0"c)
    End Function

    Public Function ReverseString(Str As String) As String
        Dim c = Str.ToCharArray
        Array.Reverse(c)
        Return New String(c)
    End Function

    ''' <summary>The project's string table, a hidden-string lookup: it decodes nothing.</summary>
    Public Function GetString(Id As Integer) As String
        Return ""
    End Function

    ''' <summary>
    ''' The Windows tick count is in milliseconds since boot. Declared As Integer, it turns negative
    ''' after about 24.8 days and wraps after about 49.7.
    ''' </summary>
    Declare Function GetTickCount Lib "kernel32" Alias "GetTickCount" () As Integer

    ''' <summary>The angles of NiCamera, for the files that use them unqualified.</summary>
    Public Function Angle(P As BaseStructure.XYPosition) As Double
        ' Each Angle overload passes its arguments unchanged to the matching NiCamera.Angle
        ' overload.
        Return NiCamera.Angle(P)
    End Function
    Public Function Angle(P As BaseStructure.XYPosition, L As Double) As Double
        Return NiCamera.Angle(P, L)
    End Function
    Public Function Angle(P1 As BaseStructure.XYPosition, P2 As BaseStructure.XYPosition) As Double
        Return NiCamera.Angle(P1, P2)
    End Function
    Public Function Angle(P1 As PointF, P2 As BaseStructure.XYPosition) As Double
        Return NiCamera.Angle(P1, P2)
    End Function
    Public Function Angle(P As PointF) As Double
        Return NiCamera.Angle(P)
    End Function
    Public Function Angle(P As PointF, L As Double) As Double
        Return NiCamera.Angle(P, L)
    End Function
    Public Function Angle(P1 As PointF, P2 As PointF) As Double
        Return NiCamera.Angle(P1, P2)
    End Function

    ''' <summary>Equal within the display precision of a value (0.001).</summary>
    Public Function DecQE(a As Double, b As Double) As Boolean
        ' The comparison is strict, so 1.0 and 1.0009 count as equal, but 1.0 and 1.002 do not.
        Return Math.Abs(a - b) < 0.001
    End Function

    ''' <summary>Equal within the positioning tolerance of an axis (0.01).</summary>
    Public Function PositionQE(a As Double, b As Double) As Boolean
        ' For example, 10.0 and 10.005 are equal here, but 10.0 and 10.02 are not.
        Return Math.Abs(a - b) < 0.01
    End Function

    ''' <summary>Brings Value into the ring [Min, Max).</summary>
    Public Function Cal_Ring_Range(Value As Double, Min As Double, Max As Double) As Double
        Dim Range = Max - Min
        ' An empty or inverted range returns Value unchanged instead of dividing by zero.
        If Range <= 0 Then Return Value
        Dim r = (Value - Min) Mod Range
        ' Mod on Doubles keeps the sign of the dividend, so a negative remainder is shifted into
        ' range. For example, -30 in [0, 360) gives -30 and then 330, and 370 in [-180, 180) gives
        ' 550 Mod 360 = 190, and then 10.
        If r < 0 Then r += Range
        Return r + Min
    End Function

    Public Function GetINI(Section As String, Key As String, DefaultValue As String, Path As String) As String
        ' The file is read fresh on every call with no caching. A missing file yields
        ' DefaultValue.
        Dim Lines = If(File.Exists(Path), File.ReadAllLines(Path), New String() {})
        Dim InSection = False
        For Each Line In Lines
            Dim t = Line.Trim
            If t.StartsWith("[") AndAlso t.EndsWith("]") Then
                ' Section names match trimmed and case-insensitive. Each later header recomputes
                ' the flag, so leaving the section ends the search.
                InSection = String.Equals(t.Substring(1, t.Length - 2).Trim, Section, StringComparison.OrdinalIgnoreCase)
            ElseIf InSection AndAlso t.Contains("=") Then
                ' The split is at the first "=", so "Path=a=b" yields "a=b". If a key repeats, its
                ' first line wins.
                Dim i = t.IndexOf("="c)
                If String.Equals(t.Substring(0, i).Trim, Key, StringComparison.OrdinalIgnoreCase) Then Return t.Substring(i + 1).Trim
            End If
        Next
        Return DefaultValue
    End Function

    Public Sub SetINI(Section As String, Key As String, Value As String, Path As String)
        ' IniLock orders writers within this process only. GetINI reads without it.
        SyncLock IniLock
            Dim Lines = If(File.Exists(Path), File.ReadAllLines(Path).ToList, New List(Of String))
            ' Start marks the target section's header. Insert tracks the line after the section's
            ' last key line, which is where a new key goes.
            Dim Start = -1, Insert = -1
            For i = 0 To Lines.Count - 1
                Dim t = Lines(i).Trim
                If t.StartsWith("[") AndAlso t.EndsWith("]") Then
                    ' Only the first matching section is searched, because the next header after
                    ' it ends the loop.
                    If Start >= 0 Then Exit For
                    If String.Equals(t.Substring(1, t.Length - 2).Trim, Section, StringComparison.OrdinalIgnoreCase) Then Start = i : Insert = i + 1
                ElseIf Start >= 0 AndAlso t.Contains("=") Then
                    If String.Equals(t.Substring(0, t.IndexOf("="c)).Trim, Key, StringComparison.OrdinalIgnoreCase) Then
                        ' The rewritten line uses the caller's key casing and drops any spacing
                        ' the old line had.
                        Lines(i) = Key & "=" & Value
                        File.WriteAllLines(Path, Lines)
                        Return
                    End If
                    Insert = i + 1
                End If
            Next
            ' If the section is absent, it is appended at the end of the file and the key goes
            ' right after it.
            If Start < 0 Then
                Lines.Add("[" & Section & "]")
                Insert = Lines.Count
            End If
            Lines.Insert(Insert, Key & "=" & Value)
            Dim Folder = System.IO.Path.GetDirectoryName(Path)
            ' The folder is created only on this path. A replaced key means the file was read, so
            ' its folder already exists.
            If Folder <> "" AndAlso Not Directory.Exists(Folder) Then Directory.CreateDirectory(Folder)
            File.WriteAllLines(Path, Lines)
        End SyncLock
    End Sub
    Private ReadOnly IniLock As New Object

    Public Sub CopyDir(Source As String, Destination As String)
        ' Destination is merged into, not cleared: same-named files are overwritten, other files
        ' stay, and subfolders are copied recursively.
        Directory.CreateDirectory(Destination)
        For Each f In Directory.GetFiles(Source)
            File.Copy(f, Path.Combine(Destination, Path.GetFileName(f)), True)
        Next
        For Each d In Directory.GetDirectories(Source)
            CopyDir(d, Path.Combine(Destination, Path.GetFileName(d)))
        Next
    End Sub

    Public Sub DeleteDir(Folder As String)
        ' Deletes recursively. A missing folder is a no-op.
        If Directory.Exists(Folder) Then Directory.Delete(Folder, True)
    End Sub

    Public Function Serialize(Obj As Object) As Byte()
        ' Nothing maps to Nothing. Passing that Nothing to Deserialize fails in the MemoryStream
        ' constructor, so callers must check for it.
        If Obj Is Nothing Then Return Nothing
        Using ms As New MemoryStream
            Dim bf As New BinaryFormatter
            ' Every type in the object graph must be marked Serializable, as the Lock structures
            ' are.
            bf.Serialize(ms, Obj)
            Return ms.ToArray
        End Using
    End Function

    Public Function Deserialize(Of T)(Bytes As Byte()) As T
        Using ms As New MemoryStream(Bytes)
            Dim bf As New BinaryFormatter
            ' The cast throws if the stored object is not a T.
            Return CType(bf.Deserialize(ms), T)
        End Using
    End Function

End Module
