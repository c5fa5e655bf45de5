' 1、什么是CPU亲和力(affinity)？
'简单来讲，在一台配备多个处理器(CPU)或单个多核处理器(CPU)的系统中，设置一个进程只在一个或几个核心上运行的特性称为CPU亲和力(affinity)。
'2、CPU亲和力(affinity)设置的作用是什么？
'不考虑CPU的一级、二级缓存，当多个处理器交替处理的时候，信息在不同的处理器上的交换需要耗费时间。所以，将某个进程“绑定”到某个固定的CPU上，这样就减少或清除了在不同处理器上的切换。
'减少了操作系统的调度负担，也减少了CPU缓存不命中(cache miss)的几率。
'现在很多游戏为了提高性能，都有设置亲和力的选项。
'减少缓存的缺失率，这在Linux服务器上是常用的优化方法。
'3、如何进行设置？
'A、在windows的“任务管理器”中，鼠标右键单击处理中的进程，选择“进程亲和力”命令。弹出“关联处理器”的窗口。你可以选择相应的cpu（核心），点“确定”按钮即可把该进程限定在选择的CPU上。
'B、在写程序时，可以通过使用函数CreateProcess,它有一个入口参数fdwCreate用来设置亲和度，具体方式是使用CREATE_SUSPENDED模式创建进程让它挂起亲和度设置完毕后主线程线程运行（调用ResumeThread函数）。
'C、另一个函数SetThreadIdealProcessor 来对某个线程进行理想的CPU指定。推荐使用SetThreadAffnityMask 但它也有可能会设置失败，不过它设置线程的亲和力通常 是成功的。

Public Class SetProcessorAffintyMask
    ''' <summary>
    ''' Pins the whole current process to the cores built by GetCpuID.
    ''' </summary>
    Public Shared Sub ChangeValue(ByVal core As Integer())
        Dim cur = Process.GetCurrentProcess()
        cur.ProcessorAffinity = New IntPtr(GetCpuID(core))
    End Sub

    Private Shared Function GetCpuID(ByVal core As Integer()) As Long
        Dim cpuId As ULong = 0 '0代表该进程可以在所有的CPU上运行

        If core.Length > 0 Then
            For i = 0 To core.Length - 1
                ' Out-of-range core numbers are replaced by 0 in the caller's array, e.g. cores
                ' {2, 5} give mask 36.
                If core(i) < 0 OrElse core(i) >= Environment.ProcessorCount Then
                    core(i) = 0
                End If

                cpuId = cpuId Or (1UL << core(i))
            Next
        End If

        ' An empty or zero mask selects all cores, e.g. 4 processors give 15, or -1 at 64 or more.
        If cpuId = 0 Then
            If Environment.ProcessorCount >= 64 Then Return -1L
            cpuId = (1UL << Environment.ProcessorCount) - 1UL
        End If

        Return CLng(cpuId)
    End Function
End Class
