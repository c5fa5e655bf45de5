' Drives a proportional valve over a serial link using a short binary frame protocol: each command
' frame is a length byte, a command code and optional argument bytes, and each reply is checked
' byte by byte against the frame that was sent. Every public command follows the same path. It
' returns early under Simulation or when the port is closed, spins to take the Busy flag and sizes
' Ack_Byte to the expected reply length. It then sends the frame and polls CRC_Return until
' MyDataReceived has swapped in a matching reply. ALM holds the result of the last command or a
' port error, and Busy keeps threads from running commands on the port at the same time.
Imports System.IO.Ports
Imports System.Threading

Public Class ProportionalValve
    Inherits SerialPort
    ''' <summary>
    ''' Busy is 0 when no command is running and 1 while one holds the port; it is changed only with
    ''' Interlocked.Exchange, so two threads cannot both see it free.
    ''' </summary>
    Public Busy As Integer
    ''' <summary>
    ''' ALM is set by a serial error event or by a command that fails or times out, and it is
    ''' cleared by the next command that gets a valid reply.
    ''' </summary>
    Public ALM As Boolean
    ''' <summary>
    ''' Shared by all instances: when True, every command reports success without touching the port,
    ''' and the read commands return zero.
    ''' </summary>
    Public Shared Property Simulation As Boolean
    ''' <summary>
    ''' These values are the command byte at index 1 of each frame, and CRC_Return picks its reply
    ''' check by this value.
    ''' </summary>
    Public Enum CommandCode As Byte
        Reset = &H1S
        ReadParameter = &HDS
        WriteParameter = &H61S
        WriteSV = &H21S
        ReadSV = &H2FS
        ReadPV = &H3FS
    End Enum
    Public Com As UInt16 = 1
    ''' <summary>
    ''' Number of 1 ms polls of the reply after each send, so with 1000 a silent valve costs roughly
    ''' a second per attempt.
    ''' </summary>
    Public ReturnDelay As Integer = 1000
    ''' <summary>
    ''' Extra attempts after the first: the loops run 0 To RepeatCount, so the default of 1 gives
    ''' two transmissions before ALM is raised.
    ''' </summary>
    Public RepeatCount As UInt16 = 1
    Sub New()
        MyBase.New
        ' Com still holds its initial value here, so a new instance targets COM1 until SetPort is
        ' called.
        Me.PortName = "COM" & Com
        Me.BaudRate = 4800
        Me.DataBits = 8
        Me.Parity = Parity.None
        Me.StopBits = StopBits.One
    End Sub
    ''' <summary>
    ''' No checksum is computed here: a reply is accepted only if its bytes match the pattern for
    ''' the command code in Command(1), and for reads the two data bytes are copied into Data. VB's
    ''' And does not short-circuit, so every indexed byte is read, and a reply shorter than expected
    ''' throws and is caught as False. An Ack_Byte that still holds the zeros from ReDim fails
    ''' because its first byte is not 4.
    ''' </summary>
    Public Shared Function CRC_Return(ByVal Command() As Byte, ByVal Ack_Byte() As Byte, Optional ByRef Data As BaseStructure.Bit16_Base = Nothing) As Boolean
        Try
            ' A reply starting 3, &H94 is rejected before any command-specific check.
            If Ack_Byte(0) = &H3 And Ack_Byte(1) = &H94 Then Return False
            Select Case Command(1)
                Case &H1S
                    ' Reset expects 4 followed by the code plus &H80, so &H01 must be answered
                    ' with 4, &H81.
                    If Ack_Byte(0) = &H4 And
                    Ack_Byte(1) = Command(1) + &H80 Then Return True
                    Return False
                Case &HDS
                    ' ReadParameter echoes the code unchanged and returns the parameter number
                    ' plus &H80; for Num 5 the reply is 4, &H0D, &H85, high, low, and the first
                    ' data byte goes to By(1).
                    If Ack_Byte(0) = &H4 And
                    Ack_Byte(1) = Command(1) And
                    Ack_Byte(2) = Command(2) + &H80 Then
                        Data.By(0) = Ack_Byte(4)
                        Data.By(1) = Ack_Byte(3)
                        Return True
                    End If
                    Return False
                Case &H61S
                    ' WriteParameter is accepted only when the valve echoes both data bytes as
                    ' sent, so a reply carrying any other value fails.
                    If Ack_Byte(0) = &H4 And
                    Ack_Byte(1) = Command(1) And
                    Ack_Byte(2) = Command(2) + &H80 And
                    Ack_Byte(3) = Command(3) And
                    Ack_Byte(4) = Command(4) Then Return True
                    Return False
                Case &H21S
                    ' WriteSV flags the code itself with &H80 and echoes the value, so 4, &H21,
                    ' hi, lo must be answered with 4, &HA1, hi, lo.
                    If Ack_Byte(0) = &H4 And
                    Ack_Byte(1) = Command(1) + &H80 And
                    Ack_Byte(2) = Command(2) And
                    Ack_Byte(3) = Command(3) Then Return True
                    Return False
                Case &H2FS, &H3FS
                    ' SV and PV reads share one layout: 4, the code plus &H80, then the value,
                    ' whose first byte goes to By(1).
                    If Ack_Byte(0) = &H4 And
                    Ack_Byte(1) = Command(1) + &H80 Then
                        Data.By(0) = Ack_Byte(3)
                        Data.By(1) = Ack_Byte(2)
                        Return True
                    End If
                    Return False
                Case Else
                    Return False
            End Select
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Ack_Byte serves two roles: the ReDim in each command sets its length as the expected reply
    ''' size, and MyDataReceived replaces it with the received reply.
    ''' </summary>
    Protected Friend Ack_Byte() As Byte
    Private Sub MyDataReceived() Handles MyBase.DataReceived
        Try
            ' Nothing is read until at least as many bytes as the ReDim'd Ack_Byte holds have
            ' arrived; then all pending bytes are taken, so the new array can be longer than
            ' expected.
            If Me.BytesToRead >= Ack_Byte.Length Then
                Dim buf(BytesToRead - 1) As Byte
                Me.Read(buf, 0, buf.Length)
                Ack_Byte = buf
            End If
        Catch ex As Exception
        End Try
    End Sub
    Private Sub MyErrorReceived() Handles MyBase.ErrorReceived
        ALM = True
    End Sub
    ''' <summary>
    ''' SerialPort refuses a new PortName while the port is open, so this must be called before
    ''' opening.
    ''' </summary>
    Public Sub SetPort(ByVal NewCOM As UInt16)
        Com = NewCOM
        Me.PortName = "COM" & Com
    End Sub
    Public Function Reset() As Boolean
        Dim WriteSuccess As Boolean
        Try
            If Simulation Then Return True
            If Not IsOpen() Then Return False
            ' Interlocked.Exchange returns the previous value, so the loop exits only for the
            ' thread that changed Busy from 0 to 1, and other threads sleep 1 ms and retry.
            Do Until 0 = Interlocked.Exchange(Busy, 1)
                Threading.Thread.Sleep(1)
            Loop
            Dim temp As Byte() = {&H2S, &H1S}
            ' ReDim(2) gives three zeroed bytes: DataReceived waits for three bytes, and the zeros
            ' cannot pass CRC_Return before a reply arrives.
            ReDim Ack_Byte(2)
            For i = 0 To RepeatCount
                ' Clearing both buffers drops any late reply from an earlier attempt so it cannot
                ' be matched against this one.
                DiscardInBuffer()
                DiscardOutBuffer()
                Write(temp, 0, temp.Length)
                Threading.Thread.sleep(3)
                ' Polls Ack_Byte, which the DataReceived event replaces on another thread, until
                ' it passes CRC_Return or ReturnDelay polls have gone by.
                For j = 1 To ReturnDelay
                    If CRC_Return(temp, Ack_Byte) = True Then
                        WriteSuccess = True
                        Exit For
                    Else
                        Threading.Thread.Sleep(1)
                    End If
                Next
                If WriteSuccess = True Then
                    Exit For
                Else
                    ' Only a failure on the last attempt raises ALM; earlier failures fall through
                    ' to a resend.
                    If i = RepeatCount Then
                        ALM = True
                        Return False
                    End If
                End If
            Next
            ALM = False
            Return True
        Catch ex As Exception
            ALM = True
            Return False
        Finally
            ' Releasing Busy in Finally frees it even when Write throws.
            Interlocked.Exchange(Busy, 0)
        End Try
    End Function
    Public Function ReadParameter(ByVal Num As Byte, ByRef Data As BaseStructure.Bit16_Base) As Boolean
        Dim WriteSuccess As Boolean
        Try
            If Simulation Then
                Data.U = 0
                Return True
            End If
            If Not IsOpen() Then Return False

            Do Until 0 = Interlocked.Exchange(Busy, 1)
                Threading.Thread.Sleep(1)
            Loop
            ' For Num 5 the frame becomes 3, &H0D, 5; the first byte is the frame's own length.
            Dim temp As Byte() = {0, &HDS, 0}
            temp(0) = temp.Length()
            temp(2) = Num
            ' Five reply bytes are expected: length, code, number plus &H80 and two data bytes.
            ReDim Ack_Byte(4)
            For i = 0 To RepeatCount
                DiscardInBuffer()
                DiscardOutBuffer()
                Write(temp, 0, temp.Length)
                Threading.Thread.sleep(10)
                For j = 1 To ReturnDelay
                    ' Data is passed ByRef, and CRC_Return writes it only on the call that accepts
                    ' the reply.
                    If CRC_Return(temp, Ack_Byte, Data) = True Then
                        WriteSuccess = True
                        Exit For
                    Else
                        Threading.Thread.Sleep(1)
                    End If
                Next
                If WriteSuccess = True Then
                    Exit For
                Else
                    If i = RepeatCount Then
                        ALM = True
                        Return False
                    End If
                End If
            Next
            ALM = False
            Return True
        Catch ex As Exception
            ALM = True
            Return False
        Finally
            Interlocked.Exchange(Busy, 0)
        End Try
    End Function
    Public Function WriteParameter(ByVal Num As Byte, ByVal Data As BaseStructure.Bit16_Base) As Boolean
        Dim WriteSuccess As Boolean
        Try
            If Simulation Then Return True
            If Not IsOpen() Then Return False

            Do Until 0 = Interlocked.Exchange(Busy, 1)
                Threading.Thread.Sleep(1)
            Loop
            ' The frame is 5, &H61, Num, then Data.By(1) before By(0), the same byte order the
            ' read replies use.
            Dim temp As Byte() = {0, &H61S, 0, 0, 0}
            temp(0) = temp.Length()
            temp(2) = Num
            temp(3) = Data.By(1)
            temp(4) = Data.By(0)
            ' The reply must be five bytes and echo the number plus &H80 and both value bytes.
            ReDim Ack_Byte(4)
            For i = 0 To RepeatCount
                DiscardInBuffer()
                DiscardOutBuffer()
                Write(temp, 0, temp.Length)
                Threading.Thread.sleep(10)
                For j = 1 To ReturnDelay
                    If CRC_Return(temp, Ack_Byte) = True Then
                        WriteSuccess = True
                        Exit For
                    Else
                        Threading.Thread.Sleep(1)
                    End If
                Next
                If WriteSuccess = True Then
                    Exit For
                Else
                    If i = RepeatCount Then
                        ALM = True
                        Return False
                    End If
                End If
            Next
            ALM = False
            Return True
        Catch ex As Exception
            ALM = True
            Return False
        Finally
            Interlocked.Exchange(Busy, 0)
        End Try
    End Function
    Public SV As Integer
    Public Function WriteSV(ByVal Data As BaseStructure.Bit16_Base) As Boolean
        Dim WriteSuccess As Boolean
        Try
            If Simulation Then Return True
            If Not IsOpen() Then Return False
            Do Until 0 = Interlocked.Exchange(Busy, 1)
                Threading.Thread.Sleep(1)
            Loop
            ' The frame is 4, &H21, By(1), By(0); the four-byte reply expected below must echo
            ' both value bytes.
            Dim temp As Byte() = {0, &H21S, 0, 0}
            temp(0) = temp.Length()
            temp(2) = Data.By(1)
            temp(3) = Data.By(0)
            ReDim Ack_Byte(3)
            For i = 0 To RepeatCount
                DiscardInBuffer()
                DiscardOutBuffer()
                Write(temp, 0, temp.Length)
                Threading.Thread.sleep(10)
                For j = 1 To ReturnDelay
                    If CRC_Return(temp, Ack_Byte) = True Then
                        WriteSuccess = True
                        Exit For
                    Else
                        Threading.Thread.Sleep(1)
                    End If
                Next
                If WriteSuccess = True Then
                    Exit For
                Else
                    If i = RepeatCount Then
                        ALM = True
                        Return False
                    End If
                End If
            Next
            ALM = False
            Return True
        Catch ex As Exception
            ALM = True
            Return False
        Finally
            Interlocked.Exchange(Busy, 0)
        End Try
    End Function
        Public Function ReadSV(ByRef Data As BaseStructure.Bit16_Base) As Boolean
        Dim WriteSuccess As Boolean
        Try
            If Simulation Then
                Data.U = 0
                Return True
            End If
            If Not IsOpen() Then Return False
            Do Until 0 = Interlocked.Exchange(Busy, 1)
                Threading.Thread.Sleep(1)
            Loop
            ' Read commands carry no argument, so the frame is just length 2 and the code, and the
            ' reply is four bytes.
            Dim temp As Byte() = {0, &H2FS}
            temp(0) = temp.Length()
            ReDim Ack_Byte(3)
            For i = 0 To RepeatCount
                DiscardInBuffer()
                DiscardOutBuffer()
                Write(temp, 0, temp.Length)
                Threading.Thread.sleep(10)
                For j = 1 To ReturnDelay
                    If CRC_Return(temp, Ack_Byte, Data) = True Then
                        WriteSuccess = True
                        Exit For
                    Else
                        Threading.Thread.Sleep(1)
                    End If
                Next
                If WriteSuccess = True Then
                    Exit For
                Else
                    If i = RepeatCount Then
                        ALM = True
                        Return False
                    End If
                End If
            Next
            ALM = False
            Return True
        Catch ex As Exception
            ALM = True
            Return False
        Finally
            Interlocked.Exchange(Busy, 0)
        End Try
    End Function
    Public PV As Integer
    Public Function ReadPV(ByRef Data As BaseStructure.Bit16_Base) As Boolean
        Dim WriteSuccess As Boolean
        Try
            If Simulation Then
                Data.U = 0
                Return True
            End If
            If Not IsOpen() Then Return False
            Do Until 0 = Interlocked.Exchange(Busy, 1)
                Threading.Thread.Sleep(1)
            Loop
            ' This is the same exchange as ReadSV, using code &H3F.
            Dim temp As Byte() = {0, &H3FS}
            temp(0) = temp.Length()
            ReDim Ack_Byte(3)
            For i = 0 To RepeatCount
                DiscardInBuffer()
                DiscardOutBuffer()
                Write(temp, 0, temp.Length)
                Threading.Thread.sleep(10)
                For j = 1 To ReturnDelay
                    If CRC_Return(temp, Ack_Byte, Data) = True Then
                        WriteSuccess = True
                        Exit For
                    Else
                        Threading.Thread.Sleep(1)
                    End If
                Next
                If WriteSuccess = True Then
                    Exit For
                Else
                    If i = RepeatCount Then
                        ALM = True
                        Return False
                    End If
                End If
            Next
            ALM = False
            Return True
        Catch ex As Exception
            ALM = True
            Return False
        Finally
            Interlocked.Exchange(Busy, 0)
        End Try
    End Function
    Public unit As String
    Public DecimalPlaces As UInt16 = 0
End Class
