' Stand-in base for the serial device stand-ins in this folder: a device opens its end of a line (on Linux
' the other end of a socat pseudo-terminal pair, e.g. "COM3s" beside the program's "COM3"; under
' Mono that needs MONO_CONFIG=stubs/serial/mono-serial.config), collects what arrives and answers.
' Start/Stop run it in the caller's process on a background thread.
Imports System.IO.Ports
Imports System.Threading

Namespace Devices
    Public MustInherit Class SerialDevice
        Implements IDisposable

        Protected Port As SerialPort
        Private Reader As Thread
        Private Running As Boolean
        Private ReadOnly Buffer As New List(Of Byte)

        ''' <summary>Opens PortName (a device path or a name in the working folder) and starts answering.</summary>
        Public Sub Start(PortName As String, Optional BaudRate As Integer = 9600)
            Port = New SerialPort(PortName, BaudRate)
            Port.Open()
            Running = True
            Reader = New Thread(AddressOf Work) With {.IsBackground = True, .Name = Me.GetType().Name}
            Reader.Start()
        End Sub

        Public Sub [Stop]()
            Running = False
            If Reader IsNot Nothing Then Reader.Join(1000)
            If Port IsNot Nothing AndAlso Port.IsOpen Then Port.Close()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            [Stop]()
        End Sub

        Private Sub Work()
            Do While Running
                Try
                    If Port.BytesToRead > 0 Then
                        Dim b(Port.BytesToRead - 1) As Byte
                        Dim n = Port.Read(b, 0, b.Length)
                        Buffer.AddRange(b.Take(n))
                        Handle(Buffer)
                    Else
                        Thread.Sleep(1)
                    End If
                Catch ex As Exception
                    Debug.WriteLine(Me.GetType().Name & ": " & ex.Message)
                    Buffer.Clear()
                End Try
            Loop
        End Sub

        ''' <summary>Takes the whole requests at the head of Received (removing them) and answers each.</summary>
        Protected MustOverride Sub Handle(Received As List(Of Byte))

        Protected Sub Send(Data As Byte())
            Port.Write(Data, 0, Data.Length)
        End Sub

        Protected Sub Send(Text As String)
            Send(Text.Select(Function(c) CByte(AscW(c) And &HFF)).ToArray())
        End Sub

        ''' <summary>Removes and returns the text up to and including the first Ending byte, or Nothing.</summary>
        Protected Shared Function TakeLine(Received As List(Of Byte), Ending As Byte) As String
            Dim i = Received.IndexOf(Ending)
            If i < 0 Then Return Nothing
            Dim Line = New String(Received.Take(i + 1).Select(Function(b) ChrW(b)).ToArray())
            Received.RemoveRange(0, i + 1)
            Return Line
        End Function

        ''' <summary>CRC-16/Modbus of the first Count bytes (initial FFFF, reflected polynomial A001).</summary>
        Public Shared Function Crc16(Data As IList(Of Byte), Count As Integer) As Integer
            Dim Crc = &HFFFF
            For i = 0 To Count - 1
                Crc = Crc Xor Data(i)
                For bit = 1 To 8
                    If (Crc And 1) <> 0 Then Crc = (Crc >> 1) Xor &HA001 Else Crc = Crc >> 1
                Next
            Next
            Return Crc
        End Function
    End Class
End Namespace
