' Stand-in for NModbus4's Modbus.Device.ModbusSerialMaster: a small Modbus RTU master on the
' given System.IO.Ports.SerialPort (functions 03, 06 and 16; one attempt per request, no retries).
' A reply that does not come within the port's ReadTimeout throws TimeoutException; a bad CRC, a
' reply that does not fit the request or a slave exception reply throws IOException.
Imports System.IO
Imports System.IO.Ports

Namespace Modbus.Device
    Public Class ModbusSerialMaster
        Private ReadOnly Port As SerialPort

        Private Sub New(port As SerialPort)
            Me.Port = port
        End Sub

        Public Shared Function CreateRtu(serialPort As SerialPort) As ModbusSerialMaster
            If serialPort Is Nothing Then Throw New ArgumentNullException(NameOf(serialPort))
            Return New ModbusSerialMaster(serialPort)
        End Function

        Public Function ReadHoldingRegisters(slaveAddress As Byte, startAddress As UShort, numberOfPoints As UShort) As UShort()
            If numberOfPoints < 1 OrElse numberOfPoints > 125 Then Throw New ArgumentException("numberOfPoints must be 1 to 125.")
            Dim reply = Transfer(slaveAddress, 3, Words(startAddress, numberOfPoints))
            If reply(2) <> numberOfPoints * 2 Then Throw New IOException("Reply byte count " & reply(2) & " does not fit " & numberOfPoints & " registers.")
            Dim result(numberOfPoints - 1) As UShort
            For i = 0 To numberOfPoints - 1
                result(i) = CUShort(reply(3 + 2 * i) * 256 + reply(4 + 2 * i))
            Next
            Return result
        End Function

        Public Sub WriteSingleRegister(slaveAddress As Byte, registerAddress As UShort, value As UShort)
            Transfer(slaveAddress, 6, Words(registerAddress, value))
        End Sub

        Public Sub WriteMultipleRegisters(slaveAddress As Byte, startAddress As UShort, data As UShort())
            If data Is Nothing OrElse data.Length < 1 OrElse data.Length > 123 Then Throw New ArgumentException("data must hold 1 to 123 registers.")
            Dim body As New List(Of Byte)(Words(startAddress, CUShort(data.Length)))
            body.Add(CByte(data.Length * 2))
            body.AddRange(Words(data))
            Transfer(slaveAddress, 16, body.ToArray())
        End Sub

        ' Sends one request and returns the whole checked reply (Nothing for a broadcast write).
        Private Function Transfer(slave As Byte, code As Byte, body As Byte()) As Byte()
            Dim frame As New List(Of Byte) From {slave, code}
            frame.AddRange(body)
            Dim crc = Crc16(frame.ToArray(), frame.Count)
            frame.Add(CByte(crc And &HFF))
            frame.Add(CByte(crc >> 8))
            Port.DiscardInBuffer()
            Port.Write(frame.ToArray(), 0, frame.Count)
            If slave = 0 AndAlso code <> 3 Then Return Nothing

            Dim reply(255) As Byte
            ReadExactly(reply, 0, 2)
            Dim got = 2
            Dim length = 8
            If reply(1) = (code Or &H80) Then
                length = 5
            ElseIf code = 3 AndAlso reply(1) = 3 Then
                ReadExactly(reply, 2, 1)
                got = 3
                length = 5 + reply(2)
            End If
            ReadExactly(reply, got, length - got)
            Dim expected = Crc16(reply, length - 2)
            If reply(length - 2) <> (expected And &HFF) OrElse reply(length - 1) <> (expected >> 8) Then Throw New IOException("Modbus reply CRC check failed.")
            If reply(0) <> slave Then Throw New IOException("Reply from slave " & reply(0) & " instead of " & slave & ".")
            ' A slave exception reply throws IOException in this stub. NModbus4 throws its
            ' SlaveException, which carries the function and exception codes.
            If reply(1) = (code Or &H80) Then Throw New IOException("Slave " & slave & " answered function " & code & " with exception code " & reply(2) & ".")
            If reply(1) <> code Then Throw New IOException("Reply function " & reply(1) & " instead of " & code & ".")
            If code <> 3 Then
                For i = 0 To 3
                    If reply(2 + i) <> body(i) Then Throw New IOException("Write reply does not echo the request.")
                Next
            End If
            Return reply
        End Function

        ' Mono does not honour ReadTimeout on a pseudo-terminal while other threads run, so the
        ' deadline on the port's ReadTimeout is kept here.
        Private Sub ReadExactly(buffer As Byte(), offset As Integer, count As Integer)
            Dim Sw = Diagnostics.Stopwatch.StartNew()
            Do While count > 0
                If Port.BytesToRead = 0 Then
                    If Port.ReadTimeout >= 0 AndAlso Sw.ElapsedMilliseconds >= Port.ReadTimeout Then Throw New TimeoutException("No Modbus reply within " & Port.ReadTimeout & " ms.")
                    Threading.Thread.Sleep(1)
                    Continue Do
                End If
                Dim n = Port.Read(buffer, offset, Math.Min(count, Port.BytesToRead))
                offset += n
                count -= n
            Loop
        End Sub

        Private Shared Function Words(ParamArray values As UShort()) As Byte()
            Dim result(values.Length * 2 - 1) As Byte
            For i = 0 To values.Length - 1
                result(2 * i) = CByte(values(i) >> 8)
                result(2 * i + 1) = CByte(values(i) And &HFF)
            Next
            Return result
        End Function

        ' CRC-16/Modbus: initial value FFFF, reflected polynomial A001, low byte sent first.
        Private Shared Function Crc16(data As Byte(), count As Integer) As Integer
            Dim crc = &HFFFF
            For i = 0 To count - 1
                crc = crc Xor data(i)
                For bit = 1 To 8
                    If (crc And 1) <> 0 Then crc = (crc >> 1) Xor &HA001 Else crc = crc >> 1
                Next
            Next
            Return crc
        End Function
    End Class
End Namespace
