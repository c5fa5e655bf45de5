' Queries a device over a serial port by address and returns its ASCII reply as a number.
' Read_Data writes a request, then polls Ack_Str until Check sees a complete reply; the
' DataReceived handler fills Ack_Str on another thread. Busy, taken under BusyLock, keeps
' Read_Data calls from overlapping, and ALM records the last open failure, timeout or port error.
Imports System.IO.Ports

Public Class AOT
    Inherits SerialPort
    Public Sub New(PortNum As UShort, BaudRate As UShort)
        Me.PortName = "COM" & PortNum
        Me.BaudRate = BaudRate
        DataBits = 8
        Parity = Parity.None
        StopBits = StopBits.One
        AddHandler DataReceived, AddressOf MyDataReceived
        AddHandler ErrorReceived, AddressOf MyErrorReceived
    End Sub

    Public Function SerialPort_Open() As Boolean
        Try
            If Me.IsOpen Then Me.Close()
            Me.Open()
            ALM = False
            Return True
        Catch ex As Exception
            MsgBox(ex.ToString)
            ALM = True
            Return False
        End Try
    End Function

    Public Sub SerialPort_Close()
        Try
            If Me.IsOpen Then Me.Close()
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    Private Ack_Str As String
    Public Busy As Boolean
    Private ReadOnly BusyLock As New Object
    Public ALM As Boolean
    Public Function Read_Data(ByVal Addr As Byte, ByRef Data As Double) As Boolean
        Try
            If PLCRun = False Then
                Return False
            End If
            If MyBase.IsOpen Then
                Dim Acquired As Boolean = False
                ' Spins with 1 ms sleeps until this caller switches Busy from False to True inside
                ' the lock, so two Read_Data calls cannot both get past this point.
                While Not Acquired
                    SyncLock BusyLock
                        If Busy = False Then
                            Busy = True
                            Acquired = True
                        End If
                    End SyncLock
                    If Not Acquired Then Threading.Thread.Sleep(1)
                End While
                Dim Request_Str As String = ""
                ' The address is sent as two hex digits, so Addr 5 gives "&05" plus a line feed
                ' and 255 gives "&FF".
                Dim AddrString As String = Hex(Addr)
                If AddrString.Length < 2 Then
                    AddrString = "0" & AddrString
                End If
                Request_Str = "&" & AddrString & vbLf

                ' Clearing Ack_Str and the driver buffers before writing keeps bytes from an
                ' earlier exchange out of this reply.
                Ack_Str = ""
                MyBase.DiscardInBuffer()
                MyBase.DiscardOutBuffer()
                MyBase.Write(Request_Str)
                Threading.Thread.Sleep(10)
                Dim Time As Integer = 0
                ' Waits while the reply is incomplete. After the first 10 ms, 100 more
                ' one-millisecond polls without a reply set ALM, free Busy and return False.
                While Check(Ack_Str)
                    Threading.Thread.Sleep(1)
                    Time += 1
                    If Time = 100 Then
                        Ack_Str = ""
                        ALM = True
                        Busy = False
                        Return False
                    End If
                End While

                ' Strips the leading "!" and the trailing line feed, so "!12.5" plus a line feed
                ' parses as 12.5. A non-numeric body throws, and the catch returns False.
                Dim TempS As String = Ack_Str
                TempS = TempS.Remove(0, 1)
                TempS = TempS.Remove(TempS.Length - 1, 1)
                Data = CDbl(TempS)
                ALM = False
                Busy = False
                Return True
            Else
                Busy = False
                Return False
            End If
        Catch ex As Exception
            Busy = False
            Return False
        End Try
    End Function

    Private Sub MyDataReceived()
        Try
            Ack_Str += MyBase.ReadExisting()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub MyErrorReceived()
        ALM = True
    End Sub

    ''' <summary>
    ''' True means keep waiting: the text is empty, or it does not both start with "!" and end in a
    ''' line feed.
    ''' </summary>
    Private Shared Function Check(ByVal Str As String) As Boolean
        If Str.Length < 1 Then Return True
        If Str.Chars(0) = "!" And Str.Chars(Str.Length - 1) = vbLf Then
            Return False
        End If
        Return True
    End Function
End Class
