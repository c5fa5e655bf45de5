' Stand-in for NT60 stepper drives on a Modbus RTU line (a ModbusSlave with the drive's registers):
' status word 1 (bit 0 enabled, 4 homed, 5 ready, 10 powered), position in registers 8-9 (low word
' first, pulses), 10000 pulses a turn (register 24). Input 6 set to 36 (register 65) enables and 4
' disables; 4 in register 287 homes (position 0); a start in register 18 (1 or 2) moves at once to
' the target in registers 73-74 (register 84: 0 absolute, 1 relative). Other parameters are held.
Namespace Devices
    Public Class NT60Drive
        Inherits ModbusSlave

        ''' <summary>Adds drives at addresses 1 to Count, powered and ready.</summary>
        Public Sub New(Count As Integer)
            For a = 1 To Count
                Unit(CByte(a)).HoldingRegisters(1) = (1 << 5) Or (1 << 10)
                Unit(CByte(a)).HoldingRegisters(24) = 10000
            Next
        End Sub

        Public Shared Function Position(Drive As ModbusUnit) As Integer
            Return (CInt(Drive.HoldingRegisters(9)) << 16) Or Drive.HoldingRegisters(8)
        End Function

        Private Shared Sub SetPosition(Drive As ModbusUnit, Value As Integer)
            Drive.HoldingRegisters(8) = CUShort(Value And &HFFFF)
            Drive.HoldingRegisters(9) = CUShort((Value >> 16) And &HFFFF)
        End Sub

        Protected Overrides Sub Written(Address As Byte, Drive As ModbusUnit, Code As Byte, Start As Integer, Count As Integer)
            Dim Status = Drive.HoldingRegisters(1)
            If Start = 65 Then Status = If(Drive.HoldingRegisters(65) = 36, Status Or 1US, Status And Not 1US)
            If Start = 287 AndAlso Drive.HoldingRegisters(287) = 4 AndAlso (Status And 1) <> 0 Then
                SetPosition(Drive, 0)
                Status = Status Or (1US << 4)
            End If
            If Start = 18 AndAlso (Drive.HoldingRegisters(18) = 1 OrElse Drive.HoldingRegisters(18) = 2) AndAlso (Status And 1) <> 0 Then
                Dim Target = (CInt(Drive.HoldingRegisters(74)) << 16) Or Drive.HoldingRegisters(73)
                SetPosition(Drive, If(Drive.HoldingRegisters(84) = 0, Target, Position(Drive) + Target))
            End If
            Drive.HoldingRegisters(1) = Status
        End Sub
    End Class
End Namespace
