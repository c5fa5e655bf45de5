' Drives a code reader over a serial port. Each command method first waits to take the shared Busy
' flag, then sets 115200 baud, 8 data bits, even parity and one stop bit, and clears both buffers.
' It then writes a CR-terminated command, polls for a tab-separated reply line and releases Busy
' in Finally. While no command holds Busy, the DataReceived handler takes it briefly and discards
' whatever arrived. SerialPort_Open opens the port, resets Busy and clears ALM, which the
' ErrorReceived handler sets; commands on a closed port end in 报错.
Imports System.IO.Ports
Imports System.Threading

''' <summary>
''' 读码器串口设备
''' </summary>
Public Class LK3000
    Inherits SerialPort

    ''' <summary>
    ''' 串口状态
    ''' </summary>
    Public Busy As Integer

    ''' <summary>
    ''' 报警状态
    ''' </summary>
    Public ALM As Boolean

    ''' <summary>
    ''' 收到错误反馈超时
    ''' </summary>
    Public ReturnDelay As Integer = 1000

    ''' <summary>
    ''' 收到的字符串
    ''' </summary>
    Public ReceivedData As String

    ''' <summary>
    ''' 错误代码
    ''' </summary>
    Public Enum ErrType As Integer
        成功 = 100                  '返回结果：成功 
        命令错误 = 0                '返回结果：命令错误 
        状态错误 = 1                '返回结果：状态错误  
        命令长度错误 = 20           '返回结果：信息长度错误  
        参数记数错误 = 21           '返回结果：参数记数错误  
        无效参数错误 = 22           '返回结果：无效参数错误 
        报错 = 77
        超时错误 = 88               '返回结果：处理超时错误  
        其他错误 = 99               '返回结果：其他错误  
    End Enum

    ''' <summary>
    ''' 序列端口
    ''' </summary>
    ''' <param name="Com">串口号</param>
    Public Sub New(ByVal Com As Integer)
        MyBase.New()
        ' A port number of 3 gives the name "COM3"; nothing is opened here.
        MyBase.PortName = "COM" & Com
        AddHandler DataReceived, AddressOf MyDataReceived
        AddHandler ErrorReceived, AddressOf MyErrorReceived
    End Sub

    ''' <summary>
    ''' 创建并初始端口对象
    ''' </summary>
    Public Function SerialPort_Open() As Boolean
        Try
            ' An already open port is closed first, so calling this again restarts it; Busy and
            ' ALM are reset only after Open succeeds.
            If MyBase.IsOpen() Then MyBase.Close()
            MyBase.Open()
            Interlocked.Exchange(Busy, 0)
            ALM = False
            Return True
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
            ' A failed open sets ALM and returns False instead of throwing.
            ALM = True
            Return False
        End Try
    End Function

    ''' <summary>
    ''' 断开端口
    ''' </summary>
    Public Sub SerialPort_Close()
        Try
            If MyBase.IsOpen() Then MyBase.Close()
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    '''  错误报告  
    ''' </summary>
    Private Sub MyErrorReceived()
        ' Any serial error event latches ALM; only a successful SerialPort_Open clears it.
        ALM = True
    End Sub

    ''' <summary>
    ''' 触发数据接收事件
    ''' </summary>
    Private Sub MyDataReceived()
        ' Reads only while no command holds Busy, so a reply is left for the command waiting on it.
        If Interlocked.CompareExchange(Busy, 1, 0) <> 0 Then Return
        Try
            If MyBase.BytesToRead > 0 Then
                ' The text read is thrown away; only TimeoutException is caught, but Finally still
                ' releases Busy if another exception escapes.
                MyBase.ReadExisting()
            End If
        Catch ex As TimeoutException
            Debug.WriteLine(ex.ToString)
        Finally
            Interlocked.Exchange(Busy, 0)
        End Try
    End Sub

    ''' <summary>
    ''' 读数操作-双轴
    ''' </summary>
    Public Function Read_Value(ByRef Out1 As Double, ByRef Out2 As Double) As ErrType
        ' When PLC.PLCRun is False the call returns 命令错误 without touching the port or Busy.
        If PLC.PLCRun = False Then Return ErrType.命令错误
        Try
            ' Spins until this thread swaps Busy from 0 to 1, which waits out other commands and
            ' the DataReceived handler; the Finally below is this call's only release.
            While Interlocked.Exchange(Busy, 1) <> 0
                System.Threading.Thread.Sleep(1)
            End While
            ' Line settings are reapplied on every command, and both buffers are then cleared so a
            ' stale reply cannot be matched to this request.
            MyBase.BaudRate = 115200
            MyBase.DataBits = 8
            MyBase.Parity = Parity.Even
            MyBase.StopBits = StopBits.One
            ReceivedData = ""
            MyBase.DiscardInBuffer()
            MyBase.DiscardOutBuffer()
            MyBase.Write("LON T1" & vbCr)
            ' ReturnDelay counts polling passes with a 1 ms sleep each, so the default of 1000
            ' waits at least about one second before 超时错误; ReadLine itself blocks until a full
            ' line arrives.
            For i As Integer = 0 To ReturnDelay - 1
                If MyBase.BytesToRead > 0 Then
                    ReceivedData = MyBase.ReadLine()
                    ' Drops the last character of the line; an empty line makes Remove throw,
                    ' which ends in 报错.
                    ReceivedData = ReceivedData.Remove(ReceivedData.Length - 1, 1)
                    Dim temp = ReceivedData.Split(vbTab)
                    ' Example: "N1<tab>1.25<tab>-0.40" sets Out1 = 1.25 and Out2 = -0.40 through
                    ' implicit string-to-Double conversion; a missing or non-numeric field throws
                    ' and returns 报错.
                    Select Case temp(0)
                        Case "N1"
                            Out1 = temp(1)
                            Out2 = temp(2)
                            Return ErrType.成功
                        Case "E1"
                            ' The third field is taken as the error number, so "22" gives 无效参数错误;
                            ' a reply with any other first field is ignored and polling goes on.
                            Return CType(temp(2), ErrType)
                        Case Else
                    End Select
                End If
                System.Threading.Thread.Sleep(1) '不可以太密集，否则容易返回错误时间0ms
            Next
            Return ErrType.超时错误
        Catch ex As Exception
            Return ErrType.报错
        Finally
            ' Runs on every Return path, so Busy is released after success, an error reply, a
            ' timeout or an exception.
            Interlocked.Exchange(Busy, 0)
        End Try
    End Function

    ''' <summary>
    ''' 读数操作-单轴
    ''' </summary>
    Public Function Read_Value(ByRef Out1 As Double) As ErrType
        ' Same flow as the two-axis overload, but it sends LON without T1 and reads only the
        ' second field of an N1 reply into Out1.
        If PLC.PLCRun = False Then Return ErrType.命令错误
        Try
            While Interlocked.Exchange(Busy, 1) <> 0
                System.Threading.Thread.Sleep(1)
            End While
            MyBase.BaudRate = 115200
            MyBase.DataBits = 8
            MyBase.Parity = Parity.Even
            MyBase.StopBits = StopBits.One
            ReceivedData = ""
            MyBase.DiscardInBuffer()
            MyBase.DiscardOutBuffer()
            MyBase.Write("LON" & vbCr)
            For i As Integer = 0 To ReturnDelay - 1
                If MyBase.BytesToRead > 0 Then
                    ReceivedData = MyBase.ReadLine()
                    ReceivedData = ReceivedData.Remove(ReceivedData.Length - 1, 1)
                    Dim temp = ReceivedData.Split(vbTab)
                    Select Case temp(0)
                        Case "N1"
                            Out1 = temp(1)
                            Return ErrType.成功
                        Case "E1"
                            Return CType(temp(2), ErrType)
                        Case Else
                    End Select
                End If
                System.Threading.Thread.Sleep(1) '不可以太密集，否则容易返回错误时间0ms
            Next
            Return ErrType.超时错误
        Catch ex As Exception
            Return ErrType.报错
        Finally
            Interlocked.Exchange(Busy, 0)
        End Try
    End Function

    ''' <summary>
    ''' 清掉原点值
    ''' </summary>
    ''' <param name="No">
    ''' True:T1
    ''' False:T2
    ''' </param>
    Public Function Zero(ByVal No As Boolean) As ErrType
        If PLC.PLCRun = False Then Return ErrType.命令错误
        Try
            While Interlocked.Exchange(Busy, 1) <> 0
                System.Threading.Thread.Sleep(1)
            End While
            MyBase.BaudRate = 115200
            MyBase.DataBits = 8
            MyBase.Parity = Parity.Even
            MyBase.StopBits = StopBits.One
            ReceivedData = ""
            MyBase.DiscardInBuffer()
            MyBase.DiscardOutBuffer()
            ' True sends LZ T1 and waits for A1, while False sends LZ T2 and waits for A2; in both
            ' branches an E2 reply carries its error number in the third field.
            If No Then
                MyBase.Write("LZ T1" & vbCr)
                For i As Integer = 0 To ReturnDelay - 1
                    If MyBase.BytesToRead > 0 Then
                        ReceivedData = MyBase.ReadLine()
                        ReceivedData = ReceivedData.Remove(ReceivedData.Length - 1, 1)
                        Dim temp = ReceivedData.Split(vbTab)
                        Select Case temp(0)
                            Case "A1"
                                Return ErrType.成功
                            Case "E2"
                                Return CType(temp(2), ErrType)
                            Case Else
                        End Select
                    End If
                    System.Threading.Thread.Sleep(1) '不可以太密集，否则容易返回错误时间0ms
                Next
            Else
                MyBase.Write("LZ T2" & vbCr)
                For i As Integer = 0 To ReturnDelay - 1
                    If MyBase.BytesToRead > 0 Then
                        ReceivedData = MyBase.ReadLine()
                        ReceivedData = ReceivedData.Remove(ReceivedData.Length - 1, 1)
                        Dim temp = ReceivedData.Split(vbTab)
                        Select Case temp(0)
                            Case "A2"
                                Return ErrType.成功
                            Case "E2"
                                Return CType(temp(2), ErrType)
                            Case Else
                        End Select
                    End If
                    System.Threading.Thread.Sleep(1) '不可以太密集，否则容易返回错误时间0ms
                Next
            End If
            ' Reached only when neither branch saw a matching reply within ReturnDelay passes.
            Return ErrType.超时错误
        Catch ex As Exception
            Return ErrType.报错
        Finally
            Interlocked.Exchange(Busy, 0)
        End Try
    End Function

End Class
