Imports System.Runtime.InteropServices

''' <summary>
''' One-shot timer that re-arms itself after every tick. Each callback deletes the native timer
''' and creates a new one that is due after what is left of Interval. The gap from one tick
''' start to the next therefore stays near Interval even when the handlers take time.
''' </summary>
Public Class QueueTimer
    Implements IDisposable

    Private Declare Function CloseHandle Lib "kernel32" (ByVal hObject As IntPtr) As Boolean
    Private Declare Function CreateTimerQueueTimer Lib "kernel32" (ByRef phNewTimer As IntPtr, ByVal TimerQueue As IntPtr, ByVal Callback As WaitOrTimerDelegate, ByVal Parameter As IntPtr, ByVal DueTime As System.UInt32, ByVal Period As System.UInt32, ByVal Flags As System.UInt32) As Boolean
    Private Declare Function DeleteTimerQueue Lib "kernel32" (ByVal TimerQueue As IntPtr) As Boolean
    Private Declare Function DeleteTimerQueueTimer Lib "kernel32" (ByVal timerQueue As IntPtr, ByVal timer As IntPtr, ByVal completionEvent As IntPtr) As Boolean

    Public Enum Flag As UInt32
        WT_EXECUTEDEFAULT = &H0

        '''<summary>The callback function is queued to an I/O worker thread. This flag should be set if the function should be executed in a thread that waits in an alertable state.
        ''' The callback function is queued as an APC. Be sure to address reentrancy issues if the function performs an alertable wait operation.
        ''' </summary>
        WT_EXECUTEINIOTHREAD = &H1

        ''' <summary>The callback function is invoked by the timer thread itself. 
        ''' This flag should be used only for short tasks or it could affect other timer operations.
        ''' The callback function is queued as an APC. It should not perform alertable wait operations.
        ''' </summary>
        WT_EXECUTEINWAITTHREAD = &H4

        '''<summary>The timer will be set to the signaled state only once. If this flag is set, the Period parameter must be zero.</summary>
        WT_EXECUTEONLYONCE = &H8

        ''' <summary>Callback is invoked in a thread that performs very long functions.
        ''' This flag should be set if the function executes a long wait. Otherwise, the system might create more threads than is optimal for processor usage.
        ''' The callback function is queued to a thread that never terminates.</summary>
        WT_EXECUTELONGFUNCTION = &H10

        ''' <summary>The function is executed in the timer thread. 
        ''' This flag should be used only for short tasks or it could affect other timer operations.</summary>
        WT_EXECUTEINTIMERTHREAD = &H20

        WT_EXECUTEINPERSISTENTTHREAD = &H80

        WT_TRANSFER_IMPERSONATION = &H100

    End Enum
    ''' <summary>
    ''' Matches the native wait-or-timer callback signature. lpParameter is always IntPtr.Zero
    ''' here because Create passes no parameter.
    ''' </summary>
    Public Delegate Sub WaitOrTimerDelegate(ByVal lpParameter As IntPtr, ByVal timerOrWaitFired As Boolean)

    ''' <summary>
    ''' Raised on the native timer thread, not the UI thread. Handlers that touch Windows Forms
    ''' controls must marshal to the UI thread themselves.
    ''' </summary>
    Public Event Tick(Name As String, Interval As Integer)
    Public Event TimeComplete(RunTime As Integer, Realtime As Integer)
    Private Sub OnTick()
        RaiseEvent Tick(Name, Interval)
    End Sub
    Private Sub OnTimeComplete(RunTime As Integer, Realtime As Integer)
        RaiseEvent TimeComplete(RunTime, Realtime)
    End Sub

    Public Interval As Integer = 100
    Private mlTimer As IntPtr
    Private ReadOnly st As New Stopwatch()

    ''' <summary>
    ''' Holding the delegate in a field keeps it alive while native code holds the callback
    ''' pointer. A delegate referenced only by native code can be collected.
    ''' </summary>
    Private WaitOrTimer As WaitOrTimerDelegate
    Friend Name As String
    Private RunTimeT As Long
    Public ReadOnly Property RunTime() As Long
        Get
            Return RunTimeT
        End Get
    End Property
    Private RealTimeT As Long
    Public ReadOnly Property RealTime() As Long
        Get
            Return RealTimeT
        End Get
    End Property

    Private Sub APC_Proc(ByVal lpParameter As IntPtr, ByVal timerOrWaitFired As Boolean)
        Try
            ' 线程设置优先级为高
            System.Threading.Thread.CurrentThread.Priority = System.Threading.ThreadPriority.Highest
            ' Time since the previous tick started, which is the full cycle length. It is 0 on
            ' the first tick because the stopwatch has not been started yet.
            RunTimeT = st.ElapsedMilliseconds

            st.Restart()
            OnTick()
            ' Time spent in the Tick handlers only.
            RealTimeT = st.ElapsedMilliseconds
            ' An overrun is logged only when a tick runs more than 20 ms past Interval. With
            ' Interval 100, a 120 ms tick is not logged and a 121 ms tick is.
            If RealTimeT > Interval + 20 Then
                Debug.WriteLine(Now.ToString & "定时器：" & Name & "执行时间过长，" & RealTimeT & "ms")
            End If
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        Finally
            ' Frees the spent one-shot timer before Start overwrites mlTimer with a new
            ' handle. With a null completion event the delete does not wait for the running
            ' callback, so it can be called from inside it.
            [Stop]()
            OnTimeComplete(RunTime, RealTime)
            ' Re-arms only while the controller runs. Otherwise the timer stays stopped and
            ' IsAlive is False.
            If PLCAP.PLC.Runing Then
                If RealTimeT < Interval Then
                    ' Waits for the rest of the interval. For example, Interval 100 with a 30
                    ' ms tick means the next tick is due in 70 ms.
                    Start(Interval - RealTimeT)
                Else
                    ' The tick took at least Interval, so the next one starts at once instead
                    ' of skipping a cycle.
                    Start(0)
                End If
            End If
        End Try
    End Sub
    Public Sub New(Name As String, Interval As Integer)
        Me.Name = Name
        Me.Interval = Interval
    End Sub
    Private Sub Create(ByVal dueTime As UInt32, ByVal period As UInt32, ByVal callbackDelegate As WaitOrTimerDelegate)
        Dim loParameter As IntPtr = IntPtr.Zero
        ' Runs the callback on a persistent system thread. WT_EXECUTEONLYONCE requires a
        ' period of 0, which Start always passes.
        If Not CreateTimerQueueTimer(mlTimer, IntPtr.Zero, callbackDelegate, loParameter, dueTime, period, Flag.WT_EXECUTEINPERSISTENTTHREAD Or Flag.WT_EXECUTEONLYONCE) Then
            Throw New System.Exception("创建唯一线程定时器失败")
        End If
    End Sub
    Private Sub Delete()
        DeleteTimerQueueTimer(IntPtr.Zero, mlTimer, IntPtr.Zero)
        Marshal.GetLastWin32Error()
    End Sub
    Private IsAliveT As Boolean
    Public ReadOnly Property IsAlive
        Get
            Return IsAliveT
        End Get
    End Property

    ''' <summary>
    ''' dueTime is in milliseconds. Each call creates a new native timer and overwrites mlTimer,
    ''' and Stop only deletes the latest one, so call Stop before starting again.
    ''' </summary>
    Public Sub Start(Optional dueTime As UInt32 = 0)
        WaitOrTimer = AddressOf APC_Proc
        Create(dueTime, 0, WaitOrTimer)
        IsAliveT = True
    End Sub
    Public Sub [Stop]()
        Delete()
        IsAliveT = False
    End Sub
    Public Sub Dispose() Implements IDisposable.Dispose
        Delete()
    End Sub
End Class

''' <summary>
''' Periodic timer. The system fires every Interval ms on its own, regardless of how long the
''' handlers take, and nothing here shortens or delays the next tick.
''' </summary>
Public Class QueueTimerPrecision
    Implements IDisposable

    Private Declare Function CloseHandle Lib "kernel32" (ByVal hObject As IntPtr) As Boolean
    Private Declare Function CreateTimerQueueTimer Lib "kernel32" (ByRef phNewTimer As IntPtr, ByVal TimerQueue As IntPtr, ByVal Callback As WaitOrTimerDelegate, ByVal Parameter As IntPtr, ByVal DueTime As System.UInt32, ByVal Period As System.UInt32, ByVal Flags As System.UInt32) As Boolean
    Private Declare Function DeleteTimerQueue Lib "kernel32" (ByVal TimerQueue As IntPtr) As Boolean
    Private Declare Function DeleteTimerQueueTimer Lib "kernel32" (ByVal timerQueue As IntPtr, ByVal timer As IntPtr, ByVal completionEvent As IntPtr) As Boolean

    Public Enum Flag As UInt32
        WT_EXECUTEDEFAULT = &H0

        '''<summary>The callback function is queued to an I/O worker thread. This flag should be set if the function should be executed in a thread that waits in an alertable state.
        ''' The callback function is queued as an APC. Be sure to address reentrancy issues if the function performs an alertable wait operation.
        ''' </summary>
        WT_EXECUTEINIOTHREAD = &H1

        ''' <summary>The callback function is invoked by the timer thread itself. 
        ''' This flag should be used only for short tasks or it could affect other timer operations.
        ''' The callback function is queued as an APC. It should not perform alertable wait operations.
        ''' </summary>
        WT_EXECUTEINWAITTHREAD = &H4

        '''<summary>The timer will be set to the signaled state only once. If this flag is set, the Period parameter must be zero.</summary>
        WT_EXECUTEONLYONCE = &H8

        ''' <summary>Callback is invoked in a thread that performs very long functions.
        ''' This flag should be set if the function executes a long wait. Otherwise, the system might create more threads than is optimal for processor usage.
        ''' The callback function is queued to a thread that never terminates.</summary>
        WT_EXECUTELONGFUNCTION = &H10

        ''' <summary>The function is executed in the timer thread. 
        ''' This flag should be used only for short tasks or it could affect other timer operations.</summary>
        WT_EXECUTEINTIMERTHREAD = &H20

        WT_EXECUTEINPERSISTENTTHREAD = &H80

        WT_TRANSFER_IMPERSONATION = &H100

    End Enum
    Public Delegate Sub WaitOrTimerDelegate(ByVal lpParameter As IntPtr, ByVal timerOrWaitFired As Boolean)

    Public Event Tick(Name As String, Interval As Integer)
    Public Event TimeComplete(RunTime As Integer, Realtime As Integer)
    Private Sub OnTick()
        RaiseEvent Tick(Name, Interval)
    End Sub
    Private Sub OnTimeComplete(RunTime As Integer, Realtime As Integer)
        RaiseEvent TimeComplete(RunTime, Realtime)
    End Sub

    Public Interval As Integer = 100
    Private mlTimer As IntPtr
    Private ReadOnly st As New Stopwatch()

    Private WaitOrTimer As WaitOrTimerDelegate
    Friend Name As String
    Private RunTimeT As Long
    Public ReadOnly Property RunTime() As Long
        Get
            Return RunTimeT
        End Get
    End Property
    Private RealTimeT As Long
    Public ReadOnly Property RealTime() As Long
        Get
            Return RealTimeT
        End Get
    End Property

    Private Sub APC_Proc(ByVal lpParameter As IntPtr, ByVal timerOrWaitFired As Boolean)
        Try
            ' 线程设置优先级为高
            System.Threading.Thread.CurrentThread.Priority = System.Threading.ThreadPriority.Highest
            ' Actual spacing between tick starts, which shows drift from Interval. It is 0 on
            ' the first tick.
            RunTimeT = st.ElapsedMilliseconds

            st.Restart()
            OnTick()
            RealTimeT = st.ElapsedMilliseconds
            If RealTimeT > Interval + 20 Then
                Debug.WriteLine(Now.ToString & "高精度定时器：" & Name & "执行时间过长，" & RealTimeT & "ms")
            End If
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        Finally
            OnTimeComplete(RunTime, RealTime)
            ' The timer keeps firing until the first tick that finds the controller stopped.
            If Not PLCAP.PLC.Runing Then
                [Stop]()
            End If
        End Try
    End Sub
    Public Sub New(Name As String, Interval As Integer)
        Me.Name = Name
        Me.Interval = Interval
    End Sub
    Private Sub Create(ByVal dueTime As UInt32, ByVal period As UInt32, ByVal callbackDelegate As WaitOrTimerDelegate)
        Dim loParameter As IntPtr = IntPtr.Zero
        ' No WT_EXECUTEONLYONCE here, so the timer repeats at the period given in Create.
        If Not CreateTimerQueueTimer(mlTimer, IntPtr.Zero, callbackDelegate, loParameter, dueTime, period, Flag.WT_EXECUTEINPERSISTENTTHREAD) Then
            Throw New System.Exception("创建唯一线程定时器失败")
        End If
    End Sub
    Private Sub Delete()
        DeleteTimerQueueTimer(IntPtr.Zero, mlTimer, IntPtr.Zero)
        Marshal.GetLastWin32Error()
    End Sub
    Private IsAliveT As Boolean
    Public ReadOnly Property IsAlive
        Get
            Return IsAliveT
        End Get
    End Property

    Public Sub Start(Optional dueTime As UInt32 = 0)
        WaitOrTimer = AddressOf APC_Proc
        ' Interval becomes the native period in milliseconds and must not be negative, since
        ' it is converted to UInt32.
        Create(dueTime, Interval, WaitOrTimer)
        IsAliveT = True
    End Sub
    Public Sub [Stop]()
        Delete()
        IsAliveT = False
    End Sub
    Public Sub Dispose() Implements IDisposable.Dispose
        Delete()
    End Sub
End Class

''' <summary>
''' 泛寄存器队列（容器）
''' </summary>
Public Class RunnelList(Of T)
    Implements IEnumerable

    ''' <summary>
    ''' 队列通道数
    ''' </summary>
    ''' <remarks>通道数>长度时，队列元素先进先出，长度增加时，有保护机制，按进入长度数填入数据，超过长度部分数据弃之不用；长度减少，同样保护机制，保留新进入数据，弃掉旧数据</remarks>
    Private _count As Integer
    ''' <summary>
    ''' 队列主体
    ''' </summary>
    ''' <remarks></remarks>
    Dim alist As New List(Of T)

    ''' <summary>
    ''' 建立队列
    ''' </summary>
    ''' <param name="count">队列通道数</param>
    ''' <param name="items">队列初始化数值</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal count As Integer, ParamArray items() As T)
        ' Capacity must be at least 1. Initial items may not exceed it.
        If count < 1 Then Throw New ArgumentException("队列通道数必须大于0")
        If items IsNot Nothing AndAlso items.Length > count Then Throw New ArgumentException("初始化数字不要大于通道数")
        _count = count
        alist.AddRange(items)
    End Sub

    ''' <summary>
    ''' 在队尾填充数字
    ''' </summary>
    ''' <param name="item">数值</param>
    ''' <remarks></remarks>
    Public Sub Add(item As T)
        '通道数小于目前列表中数字数时，超出长度的全部出队，防止缩短通道数时，通道数下限被保护，无法一次性缩小到一个通道
        If alist.Count > _count Then
            alist.RemoveRange(0, alist.Count - _count)
        ElseIf alist.Count = _count Then            '队列已满，数字入队之前，出队
            ' The queue is full, so the oldest value leaves first. With capacity 3, [1,2,3]
            ' plus Add 4 gives [2,3,4].
            alist.RemoveAt(0)
        End If
        alist.Add(item)
    End Sub
    ''' <summary>
    ''' 在队尾填充不定长数列
    ''' </summary>
    ''' <param name="items">不定长数列（数字间用逗号隔开或直接使用数组变量）</param>
    ''' <remarks></remarks>
    Public Sub AddRange(ParamArray items As T())
        If items.Length = 0 Then            '空集则不做操作
            Exit Sub
        ElseIf items.Length > _count Then   '入队数字不能大于通道数
            Throw New ArgumentException("入队的数字不能大于通道数")
        End If
        ' Number of old values that must leave to make room. With capacity 5, holding 4 and
        ' adding 3 gives overflow 2, so the two oldest are dropped and 5 remain.
        Dim overflow As Integer = alist.Count + items.Length - _count
        If overflow > 0 Then alist.RemoveRange(0, overflow)  '数字入队前，先申请足够的空间，使data能装载下新数字
        alist.AddRange(items)               '再讲数字装入空间后，就满足了要求  
    End Sub
    ''' <summary>
    ''' 清空队列元素
    ''' </summary>
    ''' <remarks>仅清空key的所有数字，不改变队列通道数</remarks>
    Public Sub Clear()
        For i As Integer = 0 To alist.Count - 1
            alist(i) = Nothing
        Next
        alist.Clear()                       '初始化就是清空操作
    End Sub
    ''' <summary>
    ''' 数组拷贝
    ''' </summary>
    ''' <param name="array">拷贝到的目的数组</param>
    ''' <remarks></remarks>
    Public Sub CopyTo(ByRef array As T())
        ' The target array must have room for ListCount values, or List.CopyTo throws.
        alist.CopyTo(array)

    End Sub
    ''' <summary>
    ''' 数组拷贝
    ''' </summary>
    ''' <param name="array">拷贝到的目的数组</param>
    ''' <param name="arrayIndex">目的数组从第几格起存放</param>
    ''' <remarks></remarks>
    Public Sub CopyTo(ByRef array As T(), arrayIndex As Integer)
        alist.CopyTo(array, arrayIndex)
    End Sub
    ''' <summary>
    ''' 数组拷贝
    ''' </summary>
    ''' <param name="index">队列中拷贝的起始位置</param>
    ''' <param name="array">目的数组</param>
    ''' <param name="arrayIndex">目的数组中拷入的起始位置</param>
    ''' <param name="count">拷贝数量</param>
    ''' <remarks></remarks>
    Public Sub CopyTo(index As Integer, ByRef array() As T, arrayIndex As Integer, count As Integer)
        alist.CopyTo(index, array, arrayIndex, count)
    End Sub
    ''' <summary>
    ''' 搜索目标数字，是否在队列内
    ''' </summary>
    ''' <param name="item">要在队列中搜索的数字</param>
    ''' <returns>在队列中，返回True，不在队列中，返回False</returns>
    ''' <remarks></remarks>
    Public Function Contains(item As T) As Boolean
        Return alist.Contains(item)
    End Function
    ''' <summary>
    ''' 删除队列中第一个搜索到的数字，其它保留
    ''' </summary>
    ''' <param name="item">要删除的数</param>
    ''' <returns>移除成功返回真，不成功返回假</returns>
    ''' <remarks>只移除第一个数，其它重复数保留在队列中</remarks>
    Public Function Remove(item As T) As Boolean
        Dim index As Integer = alist.IndexOf(item)
        If index < 0 Then Return False
        alist.RemoveAt(index)
        Return True
    End Function
    ''' <summary>
    ''' 删除对应索引位的数字
    ''' </summary>
    ''' <param name="index">要删除第几个数字</param>
    ''' <remarks>删除后，移出数字后面的所有数字向前自动补齐索引数</remarks>
    Public Sub RemoveAt(index As Integer)
        alist(index) = Nothing
        alist.RemoveAt(index)
    End Sub
    ''' <summary>
    ''' 删除从index开始往后count个数字
    ''' </summary>
    ''' <param name="index">开始删除，从第几个数字开始</param>
    ''' <param name="count">删除个数</param>
    ''' <remarks></remarks>
    Public Sub RemoveRange(index As Integer, count As Integer)
        If index < 0 OrElse count < 1 Then Throw New ArgumentException("起始删除的索引数不得低于0；删除数量小于0无效")
        If count - index > _count Then Throw New ArgumentException("只能从队列头开始删除，索引数不能大于队列通道数")
        For i As Integer = index To index + count - 1
            alist(i) = Nothing
        Next
        alist.RemoveRange(index, count)
    End Sub

    ''' <summary>
    ''' 寻找搜索的数字是第几个数字
    ''' </summary>
    ''' <param name="item">要搜索的数字</param>
    ''' <returns>找到返回索引数，从0开始；未找到，返回-1</returns>
    ''' <remarks></remarks>
    Public Function IndexOf(item As T) As Integer
        Return alist.IndexOf(item)
    End Function

    ''' <summary>
    ''' 在队列的指定位置插入一个数
    ''' </summary>
    ''' <param name="index">插入队列的地方，从0开始计数，小于队列通道数</param>
    ''' <param name="item">插入的数</param>
    ''' <remarks></remarks>
    Public Sub Insert(index As Integer, item As T)
        If index < 0 Then Throw New ArgumentException("要插入数据的索引数不能小于0")
        If index >= _count Then Throw New ArgumentException("要插入队列的索引数不能大于或等于队列通道数")
        ' Index 0 is the oldest value. An index above ListCount throws from List.Insert.
        alist.Insert(index, item)

        ' The length never grows. Inserting at 0 drops the previous head, and any other index
        ' drops the oldest value. For example, [a,b,c] with x inserted at 2 becomes [b,x,c].
        ' On an empty queue, RemoveAt(1) throws.
        If index = 0 Then '未插入数字之前，数列的最后一个数字超过队列长度，删除超长数字
            alist.RemoveAt(1)
        Else
            alist.RemoveAt(0)
        End If
    End Sub

    ''' <summary>
    ''' 模仿堆栈的动作，向栈顶压入数字
    ''' </summary>
    ''' <param name="item">一个数字</param>
    ''' <remarks></remarks>
    Public Sub Push(item As T)
        ' Behaves like Add, so a full queue drops its oldest value.
        Add(item)
    End Sub
    ''' <summary>
    ''' 模仿堆栈，读取栈顶数字，不擦除队列里的这个数字
    ''' </summary>
    ''' <returns>顶部数字</returns>
    ''' <remarks></remarks>
    Public Function Peek() As T
        ' Reads the oldest value (FIFO order), despite the stack naming. Throws on an empty
        ' queue.
        Return alist(0)
    End Function
    ''' <summary>
    ''' 从栈顶移出数字，并擦除队列里的这个元素。
    ''' </summary>
    ''' <returns>顶部数字</returns>
    ''' <remarks></remarks>
    Public Function Pop() As T
        ' Takes the oldest value. Throws on an empty queue.
        Dim data As T = alist(0)
        alist(0) = Nothing
        alist.RemoveAt(0)
        Return data
    End Function
    ''' <summary>
    ''' 将队列转化为数组
    ''' </summary>
    ''' <returns>返回队列元素数组</returns>
    ''' <remarks></remarks>
    Public Function ToArray() As T()
        Return alist.ToArray
    End Function

    ''' <summary>
    ''' 队列的通道数，也是队列元素个数（已分配的队列元素个数）
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Count() As Integer
        Get
            Return _count
        End Get
        Set(ByVal value As Integer)
            ' Shrinking keeps the newest values. For example, [1,2,3,4,5] resized to 3 becomes
            ' [3,4,5], and a value of 0 empties the queue. Growing keeps all current values.
            If alist.Count > value Then
                alist.RemoveRange(0, alist.Count - value)
            End If
            _count = value
        End Set
    End Property

    ''' <summary>
    ''' 列表中实际数字的个数
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ListCount() As Integer
        Get
            Return alist.Count
        End Get
    End Property
    ''' <summary>
    ''' 泛型队列数客户端连接工具
    ''' </summary>
    ''' <param name="index">队列元素索引数</param>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Default Public Property Item(ByVal index As Integer) As T
        Get
            If index < 0 Then Throw New ArgumentException("要插入数据的索引数不能小于0")
            ' The check is against capacity, not ListCount. An index between ListCount and
            ' capacity still throws from the inner list.
            If index >= _count Then Throw New ArgumentException("要插入队列的索引数不能大于或等于队列通道数")
            Return alist(index)
        End Get
        Set(ByVal value As T)
            If index < 0 Then Throw New ArgumentException("要插入数据的索引数不能小于0")
            If index >= _count Then Throw New ArgumentException("要插入队列的索引数不能大于或等于队列通道数")
            alist(index) = value
        End Set
    End Property

    ''' <summary>
    ''' 迭代器
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        ' Enumerates the live inner list, not a snapshot. Changes made while enumerating are
        ' not detected and shift the positions.
        Return New RunnelTEnum(Of T)(alist)
    End Function
End Class

''' <summary>
''' Non-generic enumerator over a list shared with its RunnelList.
''' </summary>
Public NotInheritable Class RunnelTEnum(Of T)
    Implements IEnumerator
    Private alist As List(Of T)
    Public Sub New(thelist As List(Of T))
        alist = thelist
    End Sub
    Private position As Integer = -1

    Public ReadOnly Property Current() As Object Implements System.Collections.IEnumerator.Current
        Get
            ' Reading Current before the first MoveNext, or after MoveNext returns False,
            ' throws.
            Return alist.Item(position)
        End Get
    End Property

    Public Function MoveNext() As Boolean Implements System.Collections.IEnumerator.MoveNext
        position += 1
        Return (position < alist.Count)
    End Function

    Public Sub Reset() Implements IEnumerator.Reset
        position = -1
    End Sub

End Class
