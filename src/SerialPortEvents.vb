Imports System.IO.Ports
Imports System.Reflection
Imports System.Threading

''' <summary>
''' Mono's SerialPort never raises DataReceived. Under Mono, WatchDataReceived starts a background
''' thread that raises it through SerialPort's own OnDataReceived while bytes are waiting: at once
''' when the count changes, again every 10 ms while it stays (Mono has no ReceivedBytesThreshold:
''' one byte is enough). On .NET Framework it does nothing.
''' </summary>
Public Module SerialPortEvents
    Private ReadOnly RaiseMethod As MethodInfo = GetType(SerialPort).GetMethod("OnDataReceived", BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, {GetType(SerialDataReceivedEventArgs)}, Nothing)

    Public Sub WatchDataReceived(Port As SerialPort)
        If Type.GetType("Mono.Runtime") Is Nothing OrElse RaiseMethod Is Nothing Then Exit Sub
        Dim Args = Activator.CreateInstance(GetType(SerialDataReceivedEventArgs), BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, New Object() {SerialData.Chars}, Nothing)
        Dim Disposed As Boolean
        AddHandler Port.Disposed, Sub() Disposed = True
        Dim Th As New Thread(
            Sub()
                Dim Last As Integer, Sw = Stopwatch.StartNew()
                Do Until Disposed
                    Try
                        Dim n = If(Port.IsOpen, Port.BytesToRead, 0)
                        If n > 0 AndAlso (n <> Last OrElse Sw.ElapsedMilliseconds >= 10) Then
                            RaiseMethod.Invoke(Port, {Args})
                            Sw.Restart()
                            n = If(Port.IsOpen, Port.BytesToRead, 0)
                        End If
                        Last = n
                    Catch ex As Exception
                        Debug.WriteLine(ex.Message)
                    End Try
                    Thread.Sleep(1)
                Loop
            End Sub) With {.IsBackground = True, .Name = "DataReceived " & Port.PortName}
        Th.Start()
    End Sub
End Module
