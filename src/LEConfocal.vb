' Wraps the LightEConfocal DLL so that each controller found at initialization becomes one
' LEConfocal object chosen by index. The shared Init must run first: it selects the device type,
' initializes the DLL, stores the controller count and loads every serial number into one shared
' char buffer, which the constructor and SN index into. Open turns an instance's serial number
' into a device handle, loads its parameter and calibration files and enables one channel. The
' capture methods then have the DLL fill the public mRstData buffer and return its values divided
' by 1000 plus OffsetValue. Setters and capture methods hold a per-instance SpinLock around their
' DLL calls; the TriggerMode and TriggerSource getters do not.
Imports LightEConfocal


Public Class LEConfocal
    Inherits LightEConfocal.LEConfocalDLL
    ''' <summary>
    ''' Handle passed to every per-device DLL call once Open succeeds.
    ''' </summary>
    Private m_hDevice As Integer
    Public Property SpecHandle As Integer
        Get
            Return m_hDevice
        End Get
        Private Set(value As Integer)
            m_hDevice = value
        End Set
    End Property
    Public ReadOnly Property OpenState As Boolean
        Get
            ' A zero handle counts as not open. Open sets the handle and Close clears it.
            Return m_hDevice <> 0
        End Get
    End Property
    Private ReadOnly MyNum As Integer
    Public ReadOnly Property Num As Integer
        Get
            Return MyNum
        End Get
    End Property
    ''' <summary>
    ''' Set by Init and shared by all instances; UnInit leaves it unchanged.
    ''' </summary>
    Private Shared mDeviceCnt As Integer = 0
    Private iChannels As Integer
    ''' <summary>
    ''' Added after the divide by 1000 to each value returned by either GetValue overload.
    ''' </summary>
    Public OffsetValue As Double = 0
    ''' <summary>
    ''' Serial numbers of all controllers, 32 chars each, in the order LE_GetSpecSN returns them.
    ''' </summary>
    Private Shared mAryChar() As Char
    Public ReadOnly Property SN As Char()
        Get
            ' With Num 2 this copies chars 64 to 95, which hold one controller's 32-char serial
            ' number.
            Dim rLen As Integer = 32
            Dim rtn(rLen - 1) As Char
            For i As Integer = 0 To rtn.Length - 1
                rtn(i) = mAryChar(i + Num * 32)
            Next
            Return rtn
        End Get
    End Property
    Public Shared ReadOnly Property DeviceCnt As Integer
        Get
            Return mDeviceCnt
        End Get
    End Property
    Public ReadOnly Property Channels As Integer
        Get
            Return iChannels
        End Get
    End Property
    Public ReadOnly Property TriggerMode As TriggerModeType
        Get
            Dim RSTmode As Integer
            ' Queries the DLL without the SpinLock; any result other than 1 gives 无效 (-1),
            ' whatever mode was written.
            Dim rst As Integer = LEConfocalDLL.LE_GetTriggerMode(RSTmode, m_hDevice)
            TriggerMode = CType(RSTmode, TriggerModeType)
            If rst = 1 Then
                Return TriggerMode
            Else
                Return TriggerModeType.无效
            End If
        End Get
    End Property
    Public ReadOnly Property TriggerSource As TriggerSourceType
        Get
            Dim RSTmode As Integer
            Dim rst As Integer = LEConfocalDLL.LE_GetTriggerSource(RSTmode, m_hDevice)
            TriggerSource = CType(RSTmode, TriggerSourceType)
            If rst = 1 Then
                Return TriggerSource
            Else
                Return TriggerSourceType.无效
            End If
        End Get
    End Property
    Public Sub New(Num As Integer)
        ' A zero count means Init has not run or found no controller, so no index is valid.
        If DeviceCnt = 0 Then
            Throw New ArgumentException("未初始化传感器")
        End If
        If Num < 0 Then
            Throw New ArgumentException("序号小于0")
        End If
        If Num >= DeviceCnt Then
            Throw New ArgumentException("序号超过数量")
        End If
        MyNum = Num
    End Sub
    Public Shared Function Init(dcType As DeviceType) As Boolean
        Try
            ' The type is set before LE_InitDLL because, per the ReturnValue codes, it cannot
            ' change once the DLL is initialized unless UnInit runs first.
            LEConfocalDLL.LE_SelectDeviceType(dcType)
            LEConfocalDLL.LE_InitDLL()
            mDeviceCnt = LEConfocalDLL.LE_GetSpecCount()
            ' Allots 32 chars per controller, so 3 controllers give indexes 0 to 95; a count of 0
            ' gives an empty array.
            ReDim mAryChar(mDeviceCnt * 32 - 1)
            ' Init's result is the serial-number fetch; the count stays set even when that fetch
            ' fails.
            Return LEConfocalDLL.LE_GetSpecSN(mAryChar, mDeviceCnt)
        Catch ex As Exception
            Return False
        End Try
    End Function
    Public Shared Function UnInit() As Boolean
        Try
            Dim rst As Boolean = LEConfocalDLL.LE_UnInitDLL()
            If rst Then
                mAryChar.Initialize()
            End If
            Return rst
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Channel is clamped to the range 1 through the controller's channel count, so Channel 5 on a
    ''' 2-channel controller loads channel 2. The result is True whenever LE_Open returns 1; the
    ''' later heartbeat, configuration and calibration calls do not change it.
    ''' </summary>
    Public Function Open(ParamfilePath As String, lwfilePath As String, Optional Channel As Integer = 1) As Boolean
        Dim LockTaken As Boolean = False
        Try
            Busy_sl.Enter(LockTaken)
            If mDeviceCnt > 0 Then
                If LEConfocalDLL.LE_Open(SN, m_hDevice) = 1 Then
                    LEConfocalDLL.LE_SetHeartTime(30000, m_hDevice)
                    ' The same parameter file is loaded for the device and then for the chosen
                    ' channel.
                    Dim Name As New Text.StringBuilder(ParamfilePath)
                    LEConfocalDLL.LE_LoadDeviceConfigureFromFile(Name, m_hDevice)
                    ' Kept for the channel clamping in GetValue, StartGather and StopGather.
                    iChannels = LEConfocalDLL.LE_GetChannels(m_hDevice)
                    Dim TempChannel = Channel
                    If TempChannel > iChannels Then
                        TempChannel = iChannels
                    End If
                    If TempChannel < 1 Then
                        TempChannel = 1
                    End If
                    LEConfocalDLL.LE_EnableChannel(m_hDevice, TempChannel, True)
                    LEConfocalDLL.LE_LoadChannelConfigureFromFile(Name, m_hDevice, TempChannel, Nothing, Nothing)
                    LEConfocalDLL.LE_LoadLWCalibrationData(New Text.StringBuilder(lwfilePath), m_hDevice, TempChannel, Nothing, Nothing)
                    Return True
                End If
                Debug.WriteLine("打开通道失败！")
                Return False
            End If
            Debug.WriteLine("未找到传感器！")
            Return False
        Catch ex As Exception
            Return False
        Finally
            If LockTaken Then
                Busy_sl.Exit()
            End If
        End Try
    End Function
    Public Function Close() As Boolean
        Dim LockTaken As Boolean = False
        Try
            Busy_sl.Enter(LockTaken)
            ' Any nonzero close result counts as success and zeroes the handle, which turns
            ' OpenState False; on failure the handle is kept.
            Dim rst As Boolean = LEConfocalDLL.LE_Close(m_hDevice) <> 0
            If rst Then
                m_hDevice = 0
            End If
            Return rst
        Catch ex As Exception
            Return False
        Finally
            If LockTaken Then
                Busy_sl.Exit()
            End If
        End Try
    End Function
    ''' <summary>
    ''' Must stay a non-ReadOnly field, because SpinLock is a structure and a copy would not share
    ''' the lock state. It is not reentrant, so a method holding it must not call another method
    ''' here that takes it.
    ''' </summary>
    Private Busy_sl As Threading.SpinLock
    Public Function SetTriggerMode(TriggerMode As TriggerModeType) As Boolean
        Dim LockTaken As Boolean = False
        Try
            Busy_sl.Enter(LockTaken)
            If LEConfocalDLL.LE_SetTriggerMode(TriggerMode, m_hDevice) = 1 Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        Finally
            If LockTaken Then
                Busy_sl.Exit()
            End If
        End Try
    End Function
    Public Function SetTriggerSource(SourceMode As TriggerSourceType) As Boolean
        Dim LockTaken As Boolean = False
        Try
            Busy_sl.Enter(LockTaken)
            If LEConfocalDLL.LE_SetTriggerSource(SourceMode, m_hDevice) = 1 Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        Finally
            If LockTaken Then
                Busy_sl.Exit()
            End If
        End Try
    End Function
    ''' <summary>
    ''' The DLL writes into it during a capture, and both GetValue overloads read it. ReDim grows it
    ''' when a larger count is asked for and discards its old values.
    ''' </summary>
    Public mRstData(999) As Double
    ''' <summary>
    ''' Starts a capture of AverageCount points (at least 1), waits for them and averages: readings
    ''' 1500, 1502 and 1504 with OffsetValue 0.1 give 1502 / 1000 + 0.1 = 1.602.
    ''' </summary>
    Public Function GetValue(AverageCount As Integer, ByRef Value As Double, Optional Channel As Integer = 1) As Boolean '单条Get
        Dim LockTaken As Boolean = False
        Try
            ' Switches to continuous mode before the lock is taken, since SetTriggerMode enters
            ' the same SpinLock.
            If TriggerMode <> TriggerModeType.表示连续获取模式 Then
                SetTriggerMode(TriggerModeType.表示连续获取模式)
            End If
            Busy_sl.Enter(LockTaken)
            Dim rstValue As Double
            If OpenState Then
                Dim rAverageCount As Integer = AverageCount
                If rAverageCount < 1 Then
                    rAverageCount = 1
                End If
                Dim TempChannel = Channel
                If TempChannel > iChannels Then
                    TempChannel = iChannels
                End If
                If TempChannel < 1 Then
                    TempChannel = 1
                End If
                ' Growth uses the caller's AverageCount, so 1500 grows the buffer to 1500 values
                ' before the capture starts.
                If mRstData.Length < AverageCount Then
                    ReDim mRstData(AverageCount - 1)
                End If
                If LEConfocalDLL.LE_StartGetValues(mRstData, rAverageCount, m_hDevice, TempChannel) <> 1 Then
                    Value = 0
                    Return False
                End If
                Dim rt As Integer = 0
                Dim Waited As Stopwatch = Stopwatch.StartNew
                ' The loop ends when the device reports at least the requested number of captured
                ' points. A failed count read, or no full capture within one second plus one
                ' millisecond per point, gives False.
                Do While rt < rAverageCount
                    Threading.Thread.Sleep(1)
                    If LEConfocalDLL.LE_GetCapturedPoints(rt, m_hDevice, TempChannel) <> 1 OrElse Waited.ElapsedMilliseconds > 1000 + rAverageCount Then
                        Value = 0
                        Return False
                    End If
                Loop
                '求平均得到最终值
                For i As Integer = 0 To rAverageCount - 1
                    rstValue += mRstData(i)
                Next
                rstValue /= rAverageCount
                Value = rstValue / 1000 + OffsetValue
                Return True
            Else
                Value = 0
                Return False
            End If
        Catch ex As Exception
            Value = 0
            Return False
        Finally
            If LockTaken Then
                Busy_sl.Exit()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Count 0 returns every captured point from startIndex on. Count is used only when Count + startIndex fits within
    ''' the captured total. With 100 captured, Count 20 and startIndex 50 return points 50 to 69.
    ''' </summary>
    Public Function GetValue(ByRef Value As Double(), Optional Count As Integer = 0, Optional startIndex As Integer = 0) As Boolean '多条Get
        Dim LockTaken As Boolean = False
        Try
            Busy_sl.Enter(LockTaken)
            If OpenState Then
                Dim rCount As Integer = 0
                ' The count comes from channel 1, whatever channel captured. If the call fails,
                ' rCount stays 0 and the array is empty.
                LEConfocalDLL.LE_GetCapturedPoints(rCount, m_hDevice, 1)
                ' With 100 captured and startIndex 30, a Count of 0, or one that does not fit,
                ' gives 70 points, 30 to 99; a startIndex past 100 gives none.
                If Count > 0 AndAlso Count + startIndex <= rCount Then
                    rCount = Count
                ElseIf startIndex > 0 Then
                    rCount = Math.Max(rCount - startIndex, 0)
                End If
                ReDim Value(rCount - 1)
                For i As Integer = 0 To rCount - 1
                    ' Reads what the last capture left in mRstData; an index past its end throws
                    ' and yields an empty array.
                    Value(i) = mRstData(i + startIndex) / 1000 + OffsetValue
                Next
                Return True
            Else
                ReDim Value(-1)
                Return False
            End If
        Catch ex As Exception
            ReDim Value(-1)
            Return False
        Finally
            If LockTaken Then
                Busy_sl.Exit()
            End If
        End Try
    End Function
    ''' <summary>
    ''' The DLL is asked to fill the whole buffer, not just Count points: Count 500 on the default
    ''' 1000-value buffer still requests 1000. Afterwards, poll progress with GetGatherCount, read
    ''' with the array GetValue, and end the capture with StopGather.
    ''' </summary>
    Public Function StartGather(ByRef Count As Integer, Optional Channel As Integer = 1) As Boolean '采集
        Dim LockTaken As Boolean = False
        Try
            Busy_sl.Enter(LockTaken)
            Dim TempChannel = Channel
            If TempChannel > iChannels Then
                TempChannel = iChannels
            End If
            If TempChannel < 1 Then
                TempChannel = 1
            End If
            If mRstData.Length < Count Then
                ReDim mRstData(Count - 1)
            End If
            If (LEConfocalDLL.LE_StartGetValues(mRstData, mRstData.Length, m_hDevice, TempChannel) = 1) Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        Finally
            If LockTaken Then
                Busy_sl.Exit()
            End If
        End Try
    End Function

    Public Function StopGather(Optional Channel As Integer = 1) As Boolean '停止采集
        Dim LockTaken As Boolean = False
        Try
            Busy_sl.Enter(LockTaken)
            Dim TempChannel = Channel
            If TempChannel > iChannels Then
                TempChannel = iChannels
            End If
            If TempChannel < 1 Then
                TempChannel = 1
            End If
            If LEConfocalDLL.LE_StopGetPoints(m_hDevice, TempChannel) = 1 Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        Finally
            If LockTaken Then
                Busy_sl.Exit()
            End If
        End Try
    End Function
    Public Function GetGatherCount(ByRef Count As Integer) As Boolean '获取个数
        Dim LockTaken As Boolean = False
        Try
            Busy_sl.Enter(LockTaken)
            ' Counts points on channel 1 only, whatever channel StartGather used.
            If LEConfocalDLL.LE_GetCapturedPoints(Count, m_hDevice, 1) = 1 Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        Finally
            If LockTaken Then
                Busy_sl.Exit()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Init passes the selected value as its integer to LE_SelectDeviceType.
    ''' </summary>
    Public Enum DeviceType As Integer
        USB1代 = 0
        以太网 = 1
        USB2代 = 2
    End Enum

    ''' <summary>
    ''' Named result codes of the DLL. The methods here compare raw results with 1, or with 0 in
    ''' Close, instead of using these names.
    ''' </summary>
    Public Enum ReturnValue As Integer
        主动停止采集任务成功 = 2
        设置成功 = 1
        控制器已完成上一次采集任务或无采集任务_等待开启采集任务指 = 0
        指定控制器正在采集数据中_操作失败 = -1
        未找到指定序列号控制器 = -2
        打开控制器异常_请先断电重启控制器_然后重启软件 = -3
        指定序列号控制器类型非法_非本公司设备 = -4
        指定控制器已打开 = -5
        当前已打开控制器达到最大数量_无法再打开新控制器 = -6
        控制器未打开_无法获取数据 = -7
        控制器打开超时_请先断电重启控制器_然后重启软件 = -8
        控制器打开正常_开始采集数据异常 = -9
        未成功初始化传感器DLL = -10
        设置参数或获取参数失败_需断电重启控制器 = -11
        给定参数非法 = -12
        计算dark条件失败 = -13
        指定通道不存在或未启用 = -14
        控制器关闭超时_请断电重启控制器 = -15
        指定功能不支持 = -16
        光谱中心位置异常dark失败 = -17
        dark时参数设置失败 = -18
        用于厚度校准的2个波峰强度太弱_校准失败_请调节样品的位置或适当的加强增益曝光_以达到能进行厚度校准的调节 = -19
        控制器未进行Dark_无法获取比例 = -20
        执行强制获得已采集帧数据指令失败 = -21
        查询到已采集帧数还未达到指定数量 = -22
        控制器设置_获取参数超时_请重试 = -23
        数据采集超时 = -24
        dark操作被强行停止 = -25
        主动停止采集任务超时_请重试 = -26
        DLL已完成初始化无法再修改控制器类型_请先进行反初始化DLL再修改 = -27
        设置触发信号源失败_请断电重启控制器 = -28
        未找到匹配的加密狗 = -29
        USB一代控制器初始化失败_请检查是否已安装USB一代最新版驱动 = -30
        以太网控制器初始化失败_请检查是否已安装以太网版本驱动 = -31
        USB二代控制器初始化失败_请检查是否已安装USB二代最新版驱动 = -32
        控制器采集原始数据异常_请断电重启控制器 = -33
        控制器采集数据内存释放出现异常_请断电重启控制器 = -34
        加密狗关闭异常_请关闭软件后拔插加密狗_然后重启软件 = -35
        给定设备句柄无效 = -36
        文件类型不匹配 = -100
        在指定文件中未找到与指定序列号控制器及通道匹配的数据 = -101
        文件访问失败_请检查该文件是否被占用 = -102
        给定路径文件不存在 = -103
        加载文件发现异常_请重启软件 = -104
        向文件写入内容失败 = -105
        无有效控制器配置数据可保存 = -106
        Dark参数组数量异常请重新Dark = -107
        从文件载入Dark数据失败_请执行Dark操作 = -108
        当前参数无匹配Dark数据_请确保增益为0或2的倍数 = -109
        获取材质数量失败 = -110
        获取材质库名称列表失败 = -111
        无匹配的材质校准数据 = -112
        给定文件材质库数量超出限制_最多500种 = -113
        文件路径长度超过最大限制_目前最大限制长度为512个字符 = -114
        保存修改后的控制器参数前_未成功载入通道有效参数_无法保存_如需保存需至少成功载入一次控制器参数 = -115
        未载入控制器出厂校准数据_无法进行二次位移校准数据计算或保存 = -116
        给定二次校准数组非法_请检查给定数据有效性 = -117
        保存位移二次校准数据失败_请确认hwc文件未被其他程序占用 = -118
        二次校准结果值与出厂校准数据偏离超过最大比例_二次校准值无效 = -119
        二次校准数据不存在_无法选择使用 = -120
        Dark数据存档失败_请检查控制器配置文件是否被删除 = -121
        指定地址参数不存在 = -200
    End Enum

    ''' <summary>
    ''' Cast straight to and from the DLL's integer mode; only the TriggerMode getter produces 无效
    ''' (-1), on a failed query.
    ''' </summary>
    Public Enum TriggerModeType As Integer
        无效 = -1
        表示连续获取模式 = 0
        表示硬件触发 = 2
    End Enum

    ''' <summary>
    ''' Cast like TriggerModeType; 无效 (-1) comes only from the TriggerSource getter.
    ''' </summary>
    Public Enum TriggerSourceType As Integer
        无效 = -1
        上升沿触发 = 0
        下升沿触发 = 1
        高电平触发 = 2
        低电平触发 = 3
    End Enum

End Class
