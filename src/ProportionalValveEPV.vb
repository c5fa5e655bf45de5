''' <summary>
''' Controls pressure valves addressed by slave ID through a ModbusRTU master that other devices may
''' also use. Each call takes the master's lock, applies this device's baud rate, data bits, stop
''' bits and parity to the master, and performs one register access. It keeps holding the lock
''' through a 1 ms pause afterwards.
''' </summary>
Public Class ProportionalValveEPV
    Public Master As ModbusRTU
    Public BaudRate As Integer = 9600
    Public DataBits As Integer = 8
    Public StopBits As IO.Ports.StopBits = IO.Ports.StopBits.One
    Public Parity As IO.Ports.Parity = IO.Ports.Parity.None
    Sub New(ByVal Master As ModbusRTU, Optional ByVal BaudRate As Integer = 9600, Optional ByVal DataBits As Integer = 8, Optional ByVal StopBits As IO.Ports.StopBits = IO.Ports.StopBits.One, Optional ByVal Parity As IO.Ports.Parity = IO.Ports.Parity.None)
        Me.Master = Master
        Me.BaudRate = BaudRate
        Me.DataBits = DataBits
        Me.StopBits = StopBits
        Me.Parity = Parity
    End Sub
    Private Sub SetParameter()
        ' SyncLock is reentrant for the same thread, so taking Master.Lock again inside the
        ' callers' lock does not block; each setting is assigned only when it differs.
        SyncLock Master.Lock
            If Master.BaudRate <> BaudRate Then Master.BaudRate = BaudRate
            If Master.DataBits <> DataBits Then Master.DataBits = DataBits
            If Master.StopBits <> StopBits Then Master.StopBits = StopBits
            If Master.Parity <> Parity Then Master.Parity = Parity
        End SyncLock
    End Sub
    Public Function ZeroSet(ByRef EPVID As UInt16) As Boolean
        Try
            If Not Master.IsOpen Then Return False
            SyncLock Master.Lock
                SetParameter()
                ' CByte throws for an ID above 255, which the Catch turns into False; this call
                ' writes 1 to register address 3.
                Dim write As Boolean = Master.WriteSingleRegister(CByte(EPVID), &H3, 1)
                Threading.Thread.Sleep(1)
                Return write
            End SyncLock
        Catch ex As Exception
            Debug.WriteLine(ex.ToString(), "ZeroSet")
            Return False
        End Try
    End Function
    Public Function PressureSet(ByRef EPVID As UInt16, ByRef PressureValue As UInt16) As Boolean
        Try
            If Not Master.IsOpen Then Return False
            SyncLock Master.Lock
                SetParameter()
                ' &H1 - 1 maps register 1 to zero-based address 0, the address that PressureGet
                ' also reads.
                Dim write As Boolean = Master.WriteSingleRegister(CByte(EPVID), &H1 - 1, PressureValue)
                Threading.Thread.Sleep(1)
                Return write
            End SyncLock
        Catch ex As Exception
            Debug.WriteLine(ex.ToString(), "PressureSet")
            Return False
        End Try
    End Function
    Public Function PressureGet(ByRef EPVID As UInt16) As UInt16
        Try
            Dim Pressure As UInt16
            If Master.IsOpen Then
                SyncLock Master.Lock
                    SetParameter()
                    ' Reads one register and takes its only element; a closed port or any
                    ' exception gives 0, which callers cannot tell apart from a real zero reading.
                    Pressure = Master.ReadHoldingRegisters(CByte(EPVID), &H1 - 1, 1)(0)
                    Threading.Thread.Sleep(1)
                End SyncLock
            End If
            Return Pressure
        Catch ex As Exception
            Debug.WriteLine(ex.ToString(), "PressureGet")
            Return Nothing
        End Try
    End Function
End Class
