''' <summary>
''' Polls a serial device at 9600 baud, 8 data bits, no parity and one stop bit. It sends a Modbus
''' RTU style request for two registers starting at register 0, then decodes the nine-byte reply
''' into the T and RH fields of Data. Read_Data sends the request with the checksum from CRC. The
''' DataReceived handler copies the reply into the shared Ack_Byte buffer, and CRC_Read validates
''' and decodes that buffer while Read_Data polls it. Failures and port errors set ALM, and a
''' successful open or read clears it.
''' </summary>
Public Class HE200M
    Inherits IO.Ports.SerialPort
    Private Ack_Byte(8) As Byte
    ''' <summary>
    ''' 0 means free and 1 means held; Read_Data takes and releases it only through
    ''' Interlocked.Exchange.
    ''' </summary>
    Public Busy As Integer
    Public ALM As Boolean

    Public Sub New(PortNum As UShort)
        MyBase.PortName = "COM" & PortNum
        MyBase.BaudRate = 9600
        MyBase.DataBits = 8
        MyBase.Parity = IO.Ports.Parity.None
        MyBase.StopBits = IO.Ports.StopBits.One
    End Sub

    Public Function SerialPort_Open() As Boolean
        Try
            If MyBase.IsOpen Then
                MyBase.Close()
            End If
            MyBase.Open()
            Threading.Interlocked.Exchange(Busy, 0)
            ALM = False
            Return True
        Catch ex As Exception
            Debug.WriteLine(ex.ToString())
            ALM = True
            Return False
        End Try
    End Function

    Public Sub SerialPort_Close()
        Try
            If MyBase.IsOpen Then
                MyBase.Close()
            End If
        Catch ex As Exception
            Debug.WriteLine(ex.ToString())
        End Try
    End Sub

    Public Function Read_Data(Addr As Byte, ByRef Data As Data) As Boolean
        Dim WaitCount As Integer
        Dim SendByte(7) As Byte
        Try
            If Not PLC.PLCRun Then
                Return False
            End If
            If MyBase.IsOpen Then
                ' Spins until this call swaps Busy from 0 to 1, so only one request and reply at a
                ' time use Ack_Byte.
                Do While Threading.Interlocked.Exchange(Busy, 1) <> 0
                    Threading.Thread.Sleep(1)
                Loop
                SendByte(0) = Addr
                SendByte(1) = 3
                SendByte(2) = 0
                SendByte(3) = 0
                SendByte(4) = 0
                SendByte(5) = 2
                If Not CRC(SendByte) Then
                    Return False
                End If
                ' Clears the previous reply and both port buffers before writing, so the wait loop
                ' decodes only the answer to this request.
                Array.Clear(Ack_Byte, 0, 9)
                MyBase.DiscardInBuffer()
                MyBase.DiscardOutBuffer()
                MyBase.Write(SendByte, 0, SendByte.Length)
                Threading.Thread.Sleep(20)
                ' CRC_Read returns True while Ack_Byte holds no valid frame. After 1000 polls of
                ' at least 1 ms each, ALM is raised and the read fails.
                Do While CRC_Read(Ack_Byte, Data)
                    Threading.Thread.Sleep(1)
                    WaitCount += 1
                    If WaitCount = 1000 Then
                        ALM = True
                        Return False
                    End If
                Loop
                ALM = False
                Return True
            End If
            Return False
        Catch ex As Exception
            Return False
        Finally
            Threading.Interlocked.Exchange(Busy, 0)
        End Try
    End Function

    ''' <summary>
    ''' CRC-16 with start value FFFF and reflected polynomial A001 over bytes 0 to 5, stored low
    ''' byte first: a result of &amp;H0BC4 puts &amp;HC4 in byte 6 and &amp;H0B in byte 7. An array
    ''' shorter than eight bytes throws inside and gives False.
    ''' </summary>
    Public Function CRC(command() As Byte) As Boolean
        If Not PLC.PLCRun Then
            Return False
        Else
            Try
                Dim CrcValue As UShort = &HFFFF
                For i As Integer = 0 To 5
                    CrcValue = CrcValue Xor command(i)
                    For j As Integer = 0 To 7
                        If (CrcValue And 1) <> 0 Then
                            CrcValue = CUShort((CrcValue >> 1) Xor &HA001)
                        Else
                            CrcValue >>= 1
                        End If
                    Next
                Next
                command(6) = CByte(CrcValue And 255)
                command(7) = CByte((CrcValue And 65280) / 256)
                Return True
            Catch ex As Exception
                Return False
            End Try
        End If
    End Function

    ''' <summary>
    ''' The result is inverted: False means the nine bytes passed their CRC over bytes 0 to 6 and
    ''' Data was filled, and True means keep waiting. It also returns False at once when PLC.PLCRun
    ''' is False, which ends the wait loop in Read_Data.
    ''' </summary>
    Public Function CRC_Read(Ack_Byte() As Byte, ByRef Data As Data) As Boolean
        If Not PLC.PLCRun Then
            Return False
        Else
            Try
                If Ack_Byte.Length < 9 Then
                    Return True
                End If
                Dim CrcValue As UShort = &HFFFF
                Dim CrcHigh, CrcLow As Byte
                For i As Integer = 0 To 6
                    CrcValue = CrcValue Xor Ack_Byte(i)
                    For j As Integer = 0 To 7
                        If (CrcValue And 1) <> 0 Then
                            CrcValue = CUShort((CrcValue >> 1) Xor &HA001)
                        Else
                            CrcValue >>= 1
                        End If
                    Next
                Next
                CrcLow = CByte(CrcValue And 255)
                CrcHigh = CByte((CrcValue And 65280) / 256)
                If Ack_Byte(7) = CrcLow And Ack_Byte(8) = CrcHigh Then
                    ' Each register arrives high byte first; swapping the pair lets ToInt16 read
                    ' it on a little-endian machine, so bytes 01 2C give 300.
                    Data.T = BitConverter.ToInt16({Ack_Byte(4), Ack_Byte(3)}, 0)
                    Data.RH = BitConverter.ToInt16({Ack_Byte(6), Ack_Byte(5)}, 0)
                    Return False
                End If
                Return True
            Catch ex As Exception
                Return True
            End Try
        End If
    End Function

    Private Sub MyDataReceived() Handles MyBase.DataReceived
        Try
            ' Reads only when exactly nine bytes are waiting. A reply that arrives in pieces is
            ' read on a later event, once all nine bytes are in.
            If MyBase.BytesToRead = 9 Then
                MyBase.Read(Ack_Byte, 0, 9)
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub MyErrorReceived() Handles MyBase.ErrorReceived
        ALM = True
    End Sub

    Public Structure Data
        Public T As Short
        Public RH As Short
    End Structure
End Class
