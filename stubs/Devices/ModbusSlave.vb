' Stand-in for the Modbus RTU slaves on the program's serial lines: the BRT encoders (holding
' register 0 = count within the turn, 25 = second value, 8 = zero, 9 = direction), the EPV
' proportional valves (register 0 = pressure, 3 = zero), the HE200M sensor (register 0 =
' temperature, 1 = humidity), the ST-06D weighing module (registers 0-13 = total and channel 1-6
' values, two words each, high word first; coils 11-16 = clear the channel's minimum) and, through
' NT60Drive, the NT60 drives. Each unit holds 65536 coils, inputs, holding and input registers; it
' answers functions 01-06, 15 and 16 (others with exception 01) and only for units added with Unit().
Namespace Devices
    Public Class ModbusUnit
        Public ReadOnly Coils(65535) As Boolean, Inputs(65535) As Boolean
        Public ReadOnly HoldingRegisters(65535) As UShort, InputRegisters(65535) As UShort
    End Class

    Public Class ModbusSlave
        Inherits SerialDevice

        Private ReadOnly Units As New Dictionary(Of Byte, ModbusUnit)

        ''' <summary>The unit with this address; it is created (all zero) on first use and answers from then on.</summary>
        Public Function Unit(Address As Byte) As ModbusUnit
            SyncLock Units
                If Not Units.ContainsKey(Address) Then Units(Address) = New ModbusUnit
                Return Units(Address)
            End SyncLock
        End Function

        ''' <summary>Called after a write of Count items from Address (function 05, 06, 15 or 16).</summary>
        Protected Overridable Sub Written(Address As Byte, Target As ModbusUnit, Code As Byte, Start As Integer, Count As Integer)
        End Sub

        Protected Overrides Sub Handle(Received As List(Of Byte))
            Do While Received.Count >= 8
                Dim Code = Received(1)
                Dim Length = If(Code = 15 OrElse Code = 16, 9 + Received(6), 8)
                If Received.Count < Length Then Exit Do
                Dim Crc = Crc16(Received, Length - 2)
                If Received(Length - 2) <> (Crc And &HFF) OrElse Received(Length - 1) <> (Crc >> 8) Then
                    Received.RemoveAt(0)
                    Continue Do
                End If
                Dim Frame = Received.Take(Length).ToArray()
                Received.RemoveRange(0, Length)
                Dim Target As ModbusUnit = Nothing
                SyncLock Units
                    If Not Units.TryGetValue(Frame(0), Target) Then Continue Do
                End SyncLock
                Dim Reply = Answer(Frame, Target)
                Reply.Add(0) : Reply.Add(0)
                Crc = Crc16(Reply, Reply.Count - 2)
                Reply(Reply.Count - 2) = CByte(Crc And &HFF)
                Reply(Reply.Count - 1) = CByte(Crc >> 8)
                Send(Reply.ToArray())
            Loop
        End Sub

        Private Function Answer(Frame As Byte(), Target As ModbusUnit) As List(Of Byte)
            Dim Code = Frame(1)
            Dim Start = Frame(2) * 256 + Frame(3), Count = Frame(4) * 256 + Frame(5)
            Dim Reply As New List(Of Byte) From {Frame(0), Code}
            Select Case Code
                Case 1, 2
                    Dim Bits = If(Code = 1, Target.Coils, Target.Inputs)
                    Reply.Add(CByte((Count + 7) \ 8))
                    For i = 0 To (Count + 7) \ 8 - 1
                        Dim b = 0
                        For j = 0 To 7
                            If i * 8 + j < Count AndAlso Bits((Start + i * 8 + j) And &HFFFF) Then b = b Or (1 << j)
                        Next
                        Reply.Add(CByte(b))
                    Next
                Case 3, 4
                    Dim Words = If(Code = 3, Target.HoldingRegisters, Target.InputRegisters)
                    Reply.Add(CByte((Count * 2) And &HFF))
                    For i = 0 To Count - 1
                        Dim w = Words((Start + i) And &HFFFF)
                        Reply.Add(CByte(w >> 8)) : Reply.Add(CByte(w And &HFF))
                    Next
                Case 5
                    Target.Coils(Start) = Frame(4) = &HFF
                    Reply.AddRange(Frame.Skip(2).Take(4))
                    Written(Frame(0), Target, Code, Start, 1)
                Case 6
                    Target.HoldingRegisters(Start) = CUShort(Count)
                    Reply.AddRange(Frame.Skip(2).Take(4))
                    Written(Frame(0), Target, Code, Start, 1)
                Case 15
                    For i = 0 To Count - 1
                        Target.Coils((Start + i) And &HFFFF) = (Frame(7 + i \ 8) And (1 << (i Mod 8))) <> 0
                    Next
                    Reply.AddRange(Frame.Skip(2).Take(4))
                    Written(Frame(0), Target, Code, Start, Count)
                Case 16
                    For i = 0 To Count - 1
                        Target.HoldingRegisters((Start + i) And &HFFFF) = CUShort(Frame(7 + 2 * i) * 256 + Frame(8 + 2 * i))
                    Next
                    Reply.AddRange(Frame.Skip(2).Take(4))
                    Written(Frame(0), Target, Code, Start, Count)
                Case Else
                    Reply(1) = CByte(Code Or &H80)
                    Reply.Add(1)
            End Select
            Return Reply
        End Function
    End Class
End Namespace
