Imports System.IO.Ports

Public Class FP_Server
    Inherits IO.Ports.SerialPort
    ''' <summary>
    ''' Station number this port answers to. Execute accepts a frame only when the two characters
    ''' after the head parse to this value. Replies echo it as two digits: Station \ 10 then Station
    ''' Mod 10, so 1 gives "01" and 12 gives "12". A station above 99 would give three digits, e.g.
    ''' 123 gives "12" &amp; "3".
    ''' </summary>
    Friend Station As UShort = 1

    ''' <summary>
    ''' One entry of a registered monitor list: a type code and its address kept as text. It is
    ''' filled by the RCC and WCC commands and read back by MRC.
    ''' </summary>
    Private Structure MG_Type
        Dim Type As String
        Dim Addr As String
    End Structure
    ''' <summary>
    ''' Milliseconds Write_Data waits before it writes each reply.
    ''' </summary>
    Public Sleep As UShort = 2
    ''' <summary>
    ''' Message log shared by every instance. Each open, close, received frame, sent reply and
    ''' rejected command is added here through AddMsg.
    ''' </summary>
    Public Shared Property History As New RunnelList(Of String)(50)
    ''' <summary>
    ''' True only while Execute is handling a frame. It is reset to False on success and in the
    ''' exception path, so one failing frame cannot block later ones.
    ''' </summary>
    Dim Busy As Boolean
    ' Events raised on several threads at once take their turn here, so each frame is read.
    Private ReadOnly BusyLock As New Object
    ''' <summary>
    ''' Text of the frame now being handled. It is read by Execute and CRC_Return, and emptied after
    ''' each frame and on every successful open.
    ''' </summary>
    Dim Ack_Str As String
    ''' <summary>
    ''' Entries registered by the RCC command. MRC uses only their count, not their addresses.
    ''' </summary>
    Dim MG_B As New List(Of MG_Type)
    ''' <summary>
    ''' Entries registered by the WCC command. MRC reads one word per entry, in the order they were
    ''' registered.
    ''' </summary>
    Dim MG_D As New List(Of MG_Type)
    ''' <summary>
    ''' Prefix written at the start of every reply frame. It is also the character Execute skips
    ''' (index 0) before reading the station digits.
    ''' </summary>
    Dim Head As String = $"@"
    ''' <summary>
    ''' Default port Com1 at 115200 baud, 8 data bits, no parity, one stop bit. The DataReceived
    ''' handler is attached once here, so handling starts as soon as SerialPort_Open succeeds.
    ''' </summary>
    Public Sub New()
        MyBase.PortName = $"Com1"
        MyBase.BaudRate = 115200
        MyBase.DataBits = 8
        MyBase.Parity = Parity.None
        MyBase.StopBits = StopBits.One
        ' If the threshold setter throws NotImplementedException, construction goes on with the
        ' port's existing threshold rather than failing.
        Try : MyBase.ReceivedBytesThreshold = BaseStructure.FP_Head : Catch ex As NotImplementedException : End Try
        ' NewLine is set to the frame terminator, so ReadLine returns one whole frame and the
        ' terminator that Write_Data appends ends each reply.
        MyBase.NewLine = BaseStructure.FP_End
        AddHandler MyBase.DataReceived, AddressOf MyDataReceived
    End Sub
    ''' <summary>
    ''' Same setup as the default constructor, except that the port name is built from the number,
    ''' so 3 gives "Com3".
    ''' </summary>
    Public Sub New(PortNum As UInt16)
        MyBase.PortName = $"Com{PortNum}"
        MyBase.BaudRate = 115200
        MyBase.DataBits = 8
        MyBase.Parity = Parity.None
        MyBase.StopBits = StopBits.One
        Try : MyBase.ReceivedBytesThreshold = BaseStructure.FP_Head : Catch ex As NotImplementedException : End Try
        MyBase.NewLine = BaseStructure.FP_End
        AddHandler MyBase.DataReceived, AddressOf MyDataReceived
    End Sub
    ''' <summary>
    ''' Returns True after a clean (re)open and False on any exception, which is written only to
    ''' debug output. An already open port is closed first, so calling this twice simply reopens the
    ''' port.
    ''' </summary>
    Public Function SerialPort_Open() As Boolean
        Try
            If MyBase.IsOpen = True Then MyBase.Close()
            MyBase.Open()
            AddMsg($"开启串口:{MyBase.PortName}")
            ' Any frame text left from an earlier session is dropped so that it is never taken as
            ' a new request.
            Ack_Str = ""
            Return True
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Closing is skipped when the port is not open, but the close message is logged either way.
    ''' Exceptions go to debug output only.
    ''' </summary>
    Public Sub SerialPort_Close()
        Try
            If MyBase.IsOpen = True Then MyBase.Close()
            AddMsg($"关闭串口:{MyBase.PortName}")
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' DataReceived handler. Events that overlap wait on BusyLock, so Execute never runs for two
    ''' frames at once. ReadLine blocks until the terminator arrives. Empty lines and events with no
    ''' pending bytes are ignored.
    ''' </summary>
    Private Sub MyDataReceived()
        SyncLock BusyLock
            Try
                If Busy Then Exit Sub
                If MyBase.BytesToRead > 0 Then
                    Ack_Str = MyBase.ReadLine
                    If Ack_Str.Length > 0 Then
                        Busy = True
                        ' Execute sends its reply, if any, before control comes back here.
                        Execute()
                        ' Any bytes that arrived while Execute ran are thrown away. Only one frame
                        ' is handled per event, and a request sent before the reply is lost.
                        MyBase.DiscardInBuffer()
                        Ack_Str = ""
                        Busy = False
                    End If
                End If
            Catch ex As Exception
                Debug.WriteLine(ex.ToString)
                Ack_Str = ""
                Busy = False
            End Try
        End SyncLock
    End Sub
    ''' <summary>
    ''' Checks the station and the checksum, then dispatches on the command text and writes one
    ''' reply. Frames for another station or with a bad checksum are dropped silently, with no log
    ''' entry. Field positions are fixed offsets into Ack_Str, and all addresses are decimal digits.
    ''' </summary>
    Private Sub Execute()
        Dim TStr As String = ""
        If Station = Val(Ack_Str.Substring(1, 2)) Then
            If CRC_Return(Ack_Str) Then
                AddMsg($"Recv:{Ack_Str}")
                ' Each case tests Contains anywhere in the frame, so the first match wins and
                ' order matters. A frame with "MWS" also contains "WS", so MWS must be tested
                ' earlier. "RCCP" contains "RCC", so RCCP must come before RCC.
                Select Case True
                    '>>>1C
                    Case Ack_Str.Contains($"RCSP")
                        ' For a single-point read, the area letter sits at index 7 right after
                        ' "RCSP". An unknown letter matches no case and gets no reply.
                        Select Case Ack_Str.Substring(7, 1)
                            Case BaseStructure.Type_X
                                Dim TData As New BaseStructure.CHData
                                ' Three decimal digits (indexes 8 to 10) plus one hex digit (index
                                ' 11) divided by 100. For example, "012A" gives 12 + 10/100 = 12.1
                                ' before it is stored in Addr.
                                TData.Addr = CType(Ack_Str.Substring(8, 3), Integer) + CType($"&H" + Ack_Str.Substring(11, 1), Integer) / 100
                                ' CInt(True) is -1 in VB, so Math.Abs turns the bit into "1" and
                                ' False into "0". The reply is head, station, "RCS" and that
                                ' digit.
                                TStr = Head & $"{Station \ 10}{Station Mod 10}RCS{Math.Abs(CInt(PLC.X(TData.Addr)))}"
                                Write_Data(TStr)
                            Case BaseStructure.Type_Y
                                Dim TData As New BaseStructure.CHData
                                TData.Addr = CType(Ack_Str.Substring(8, 3), Integer) + CType($"&H" + Ack_Str.Substring(11, 1), Integer) / 100
                                TStr = Head & $"{Station \ 10}{Station Mod 10}RCS{Math.Abs(CInt(PLC.Y(TData.Addr)))}"
                                Write_Data(TStr)
                            Case BaseStructure.Type_R
                                Dim TData As New BaseStructure.CHData
                                TData.Addr = CType(Ack_Str.Substring(8, 3), Integer) + CType($"&H" + Ack_Str.Substring(11, 1), Integer) / 100
                                TStr = Head & $"{Station \ 10}{Station Mod 10}RCS{Math.Abs(CInt(PLC.R(TData.Addr)))}"
                                Write_Data(TStr)
                            Case BaseStructure.Type_T
                                Dim TData As New BaseStructure.CHData
                                ' T and C points take a plain four-digit decimal address with no
                                ' hex part.
                                TData.Addr = CType(Ack_Str.Substring(8, 4), Integer)
                                TStr = Head & $"{Station \ 10}{Station Mod 10}RCS{Math.Abs(CInt(PLC.T(TData.Addr).Out))}"
                                Write_Data(TStr)
                            Case BaseStructure.Type_C
                                Dim TData As New BaseStructure.CHData
                                TData.Addr = CType(Ack_Str.Substring(8, 4), Integer)
                                TStr = Head & $"{Station \ 10}{Station Mod 10}RCS{Math.Abs(CInt(PLC.C(TData.Addr).Out))}"
                                Write_Data(TStr)
                        End Select
                        '>>>2X
                    Case Ack_Str.Contains($"WCSP")
                        Select Case Ack_Str.Substring(7, 1)
                            Case BaseStructure.Type_X
                                Dim TData As New BaseStructure.CHData
                                TData.Addr = CType(Ack_Str.Substring(8, 3), Integer) + CType($"&H" + Ack_Str.Substring(11, 1), Integer) / 100
                                ' The digit at index 12 is the value to write: "0" gives False and
                                ' any other digit gives True through CInt then CBool.
                                PLC.X(TData.Addr) = CBool(CInt(Ack_Str.Substring(12, 1)))
                                ' Every single-point write replies with the fixed "WCS00" once the
                                ' value is stored.
                                TStr = Head & $"{Station \ 10}{Station Mod 10}WCS00"
                                Write_Data(TStr)
                            Case BaseStructure.Type_Y
                                Dim TData As New BaseStructure.CHData
                                TData.Addr = CType(Ack_Str.Substring(8, 3), Integer) + CType($"&H" + Ack_Str.Substring(11, 1), Integer) / 100
                                PLC.Y(TData.Addr) = CBool(CInt(Ack_Str.Substring(12, 1)))
                                TStr = Head & $"{Station \ 10}{Station Mod 10}WCS00"
                                Write_Data(TStr)
                            Case BaseStructure.Type_R
                                Dim TData As New BaseStructure.CHData
                                TData.Addr = CType(Ack_Str.Substring(8, 3), Integer) + CType($"&H" + Ack_Str.Substring(11, 1), Integer) / 100
                                If CBool(CInt(Ack_Str.Substring(12, 1))) Then
                                    PLC.R(TData.Addr) = True
                                Else
                                    PLC.R(TData.Addr) = False
                                End If
                                TStr = Head & $"{Station \ 10}{Station Mod 10}WCS00"
                                Write_Data(TStr)
                            Case BaseStructure.Type_T
                                Dim TData As New BaseStructure.CHData
                                TData.Addr = CType(Ack_Str.Substring(8, 4), Integer)
                                Dim TOK As Boolean
                                TOK = CBool(CInt(Ack_Str.Substring(12, 1)))
                                PLC.T(TData.Addr).Out = TOK
                                TStr = Head & $"{Station \ 10}{Station Mod 10}WCS00"
                                Write_Data(TStr)
                            Case BaseStructure.Type_C
                                Dim TData As New BaseStructure.CHData
                                TData.Addr = CType(Ack_Str.Substring(8, 4), Integer)
                                Dim TOK As Boolean
                                TOK = CBool(CInt(Ack_Str.Substring(12, 1)))
                                PLC.C(TData.Addr).Out = TOK
                                TStr = Head & $"{Station \ 10}{Station Mod 10}WCS00"
                                Write_Data(TStr)
                        End Select
                        '>>>1M
                    Case Ack_Str.Contains($"RCCP")
                        Dim TOut As String
                        For I = 0 To CType(Ack_Str.Substring(7, 1), Integer) - 1
                            Select Case Ack_Str.Substring(7 + 1 + I * 5, 1)
                                Case BaseStructure.Type_X
                                    Dim TData As New BaseStructure.CHData
                                    TData.Addr = CType(Ack_Str.Substring(8 + 1 + I * 5, 3), Integer) + CType($"&H" + Ack_Str.Substring(12 + I * 5, 1), Integer) / 100
                                    TOut = Math.Abs(CInt(PLC.X(TData.Addr)))
                                    ' TOut is a String, so each point adds one character, "0" or
                                    ' "1", in request order. A point with an unknown type letter
                                    ' adds nothing.
                                    TStr += TOut
                                Case BaseStructure.Type_Y
                                    Dim TData As New BaseStructure.CHData
                                    TData.Addr = CType(Ack_Str.Substring(8 + 1 + I * 5, 3), Integer) + CType($"&H" + Ack_Str.Substring(12 + I * 5, 1), Integer) / 100
                                    TOut = Math.Abs(CInt(PLC.Y(TData.Addr)))
                                    TStr += TOut
                                Case BaseStructure.Type_R
                                    Dim TData As New BaseStructure.CHData
                                    TData.Addr = CType(Ack_Str.Substring(8 + 1 + I * 5, 3), Integer) + CType($"&H" + Ack_Str.Substring(12 + I * 5, 1), Integer) / 100
                                    TOut = Math.Abs(CInt(PLC.R(TData.Addr)))
                                    TStr += TOut
                                Case BaseStructure.Type_T
                                    Dim TData As New BaseStructure.CHData
                                    TData.Addr = CType(Ack_Str.Substring(8 + 1 + I * 5, 4), Integer)
                                    TOut = Math.Abs(CInt(PLC.T(TData.Addr).Out))
                                    TStr += TOut
                                Case BaseStructure.Type_C
                                    Dim TData As New BaseStructure.CHData
                                    TData.Addr = CType(Ack_Str.Substring(8 + 1 + I * 5, 4), Integer)
                                    TOut = Math.Abs(CInt(PLC.C(TData.Addr).Out))
                                    TStr += TOut
                            End Select
                        Next
                        ' The collected digits follow the same "RCS" header as a single-point
                        ' read.
                        TStr = Head & $"{Station \ 10}{Station Mod 10}RCS" & TStr
                        Write_Data(TStr)
                    Case Ack_Str.Contains($"WCCP")
                        For I = 0 To CType(Ack_Str.Substring(7, 1), Integer) - 1
                            Select Case Ack_Str.Substring(7 + 1 + I * 5, 1)
                                Case BaseStructure.Type_X
                                    Dim TData As New BaseStructure.CHData
                                    TData.Addr = CType(Ack_Str.Substring(8 + 1 + I * 5, 3), Integer) + CType($"&H" + Ack_Str.Substring(12 + I * 5, 1), Integer) / 100
                                    PLC.X(TData.Addr) = CBool(CInt(Ack_Str.Substring(13 + I * 5, 1)))
                                Case BaseStructure.Type_Y
                                    Dim TData As New BaseStructure.CHData
                                    TData.Addr = CType(Ack_Str.Substring(8 + 1 + I * 5, 3), Integer) + CType($"&H" + Ack_Str.Substring(12 + I * 5, 1), Integer) / 100
                                    PLC.Y(TData.Addr) = CBool(CInt(Ack_Str.Substring(13 + I * 5, 1)))
                                Case BaseStructure.Type_R
                                    Dim TData As New BaseStructure.CHData
                                    TData.Addr = CType(Ack_Str.Substring(8 + 1 + I * 5, 3), Integer) + CType($"&H" + Ack_Str.Substring(12 + I * 5, 1), Integer) / 100
                                    PLC.R(TData.Addr) = CBool(CInt(Ack_Str.Substring(13 + I * 5, 1)))
                                Case BaseStructure.Type_T
                                    Dim TData As New BaseStructure.CHData
                                    TData.Addr = CType(Ack_Str.Substring(8 + 1 + I * 5, 4), Integer)
                                    TStr = Math.Abs(CInt(PLC.T(TData.CH).Out))
                                    PLC.T(TData.Addr).Out = CBool(CInt(Ack_Str.Substring(13 + I * 5, 1)))
                                Case BaseStructure.Type_C
                                    Dim TData As New BaseStructure.CHData
                                    TData.Addr = CType(Ack_Str.Substring(8 + 1 + I * 5, 4), Integer)
                                    TStr = Math.Abs(CInt(PLC.C(TData.CH).Out))
                                    PLC.C(TData.Addr).Out = CBool(CInt(Ack_Str.Substring(13 + I * 5, 1)))
                            End Select
                        Next
                        TStr = Head & $"{Station \ 10}{Station Mod 10}WCS00"
                        Write_Data(TStr)
                    'FP以4位字为单位读取
                    Case Ack_Str.Contains($"RDH")
                        Select Case Ack_Str.Substring(7, 1)
                            Case BaseStructure.Type_X
                                Dim TAddrS, TAddrE As Integer
                                TAddrS = CType(Ack_Str.Substring(8, 4), Integer)
                                TAddrE = CType(Ack_Str.Substring(12, 4), Integer)
                                For I = 0 To TAddrE - TAddrS
                                    ' Each word becomes four hex characters, high byte first.
                                    ' Start 0000 to end 0002 returns 3 words, or 12 characters.
                                    TStr += HexStr4(PLC.WX(TAddrS + I).U)
                                Next
                                TStr = Head & $"{Station \ 10}{Station Mod 10}RCS" & TStr
                                Write_Data(TStr)
                            Case BaseStructure.Type_Y
                                Dim TAddrS, TAddrE As Integer
                                TAddrS = CType(Ack_Str.Substring(8, 4), Integer)
                                TAddrE = CType(Ack_Str.Substring(12, 4), Integer)
                                For I = 0 To TAddrE - TAddrS
                                    TStr += HexStr4(PLC.WY(TAddrS + I).U)
                                Next
                                TStr = Head & $"{Station \ 10}{Station Mod 10}RCS" & TStr
                                Write_Data(TStr)
                            Case BaseStructure.Type_R
                                Dim TAddrS, TAddrE As Integer
                                TAddrS = CType(Ack_Str.Substring(8, 4), Integer)
                                TAddrE = CType(Ack_Str.Substring(12, 4), Integer)
                                For I = 0 To TAddrE - TAddrS
                                    TStr += HexStr4(PLC.WR(TAddrS + I).U)
                                Next
                                TStr = Head & $"{Station \ 10}{Station Mod 10}RCS" & TStr
                                Write_Data(TStr)
                        End Select
                    ' Word write: the data begins at index 16, four hex characters per word, one
                    ' word for each address from start to end.
                    Case Ack_Str.Contains($"WDH")
                        Select Case Ack_Str.Substring(7, 1)
                            Case BaseStructure.Type_X
                                Dim TAddrS, TAddrE As Integer
                                TAddrS = CType(Ack_Str.Substring(8, 4), Integer)
                                TAddrE = CType(Ack_Str.Substring(12, 4), Integer)
                                For I = 0 To TAddrE - TAddrS
                                    ' Each four-character group is parsed as hex, so "00FF" stores
                                    ' 255.
                                    PLC.WX(TAddrS + I).U = CUShort(CInt($"&H" + Ack_Str.Substring(16 + I * 4, 4)))
                                Next
                                TStr = Head & $"{Station \ 10}{Station Mod 10}WCS00"
                                Write_Data(TStr)
                            Case BaseStructure.Type_Y
                                Dim TAddrS, TAddrE As Integer
                                TAddrS = CType(Ack_Str.Substring(8, 4), Integer)
                                TAddrE = CType(Ack_Str.Substring(12, 4), Integer)
                                For I = 0 To TAddrE - TAddrS
                                    PLC.WY(TAddrS + I).U = CUShort(CInt($"&H" + Ack_Str.Substring(16 + I * 4, 4)))
                                Next
                                TStr = Head & $"{Station \ 10}{Station Mod 10}WCS00"
                                Write_Data(TStr)
                            Case BaseStructure.Type_R
                                Dim TAddrS, TAddrE As Integer
                                TAddrS = CType(Ack_Str.Substring(8, 4), Integer)
                                TAddrE = CType(Ack_Str.Substring(12, 4), Integer)
                                For I = 0 To TAddrE - TAddrS
                                    PLC.WR(TAddrS + I).U = CUShort(CInt($"&H" + Ack_Str.Substring(16 + I * 4, 4)))
                                Next
                                TStr = Head & $"{Station \ 10}{Station Mod 10}WCS00"
                                Write_Data(TStr)
                        End Select
                    ' Fill command: the area letter is at index 6 and the range at 7 to 14. The
                    ' single value at indexes 15 to 18 is written to every word in the range.
                    Case Ack_Str.Contains($"MWS")
                        Select Case Ack_Str.Substring(6, 1)
                            Case BaseStructure.Type_X
                                Dim TAddrS, TAddrE As Integer
                                TAddrS = CType(Ack_Str.Substring(7, 4), Integer)
                                TAddrE = CType(Ack_Str.Substring(11, 4), Integer)
                                For I = 0 To TAddrE - TAddrS
                                    PLC.WX(TAddrS + I).U = CUShort(CInt($"&H" + Ack_Str.Substring(15, 4)))
                                Next
                                TStr = Head & $"{Station \ 10}{Station Mod 10}WS00"
                                Write_Data(TStr)
                            Case BaseStructure.Type_Y
                                Dim TAddrS, TAddrE As Integer
                                TAddrS = CType(Ack_Str.Substring(7, 4), Integer)
                                TAddrE = CType(Ack_Str.Substring(11, 4), Integer)
                                For I = 0 To TAddrE - TAddrS
                                    PLC.WY(TAddrS + I).U = CUShort(CInt($"&H" + Ack_Str.Substring(15, 4)))
                                Next
                                TStr = Head & $"{Station \ 10}{Station Mod 10}WS00"
                                Write_Data(TStr)
                            Case BaseStructure.Type_R
                                Dim TAddrS, TAddrE As Integer
                                TAddrS = CType(Ack_Str.Substring(7, 4), Integer)
                                TAddrE = CType(Ack_Str.Substring(11, 4), Integer)
                                For I = 0 To TAddrE - TAddrS
                                    PLC.WR(TAddrS + I).U = CUShort(CInt($"&H" + Ack_Str.Substring(15, 4)))
                                Next
                                TStr = Head & $"{Station \ 10}{Station Mod 10}WS00"
                                Write_Data(TStr)
                        End Select
                    ' DT read: five-digit start and end addresses at indexes 7 and 12. It answers
                    ' with "RCP" and four hex characters per word.
                    Case Ack_Str.Contains($"RCP")
                        Select Case Ack_Str.Substring(6, 1)
                            Case BaseStructure.Type_DT
                                Dim TAddrS, TAddrE As Integer
                                TAddrS = CType(Ack_Str.Substring(7, 5), Integer)
                                TAddrE = CType(Ack_Str.Substring(12, 5), Integer)
                                For I = 0 To TAddrE - TAddrS
                                    ' Both branches read the same word, so addresses 8 to 15
                                    ' return exactly what other addresses do.
                                    If TAddrS + I >= 8 And TAddrS + I <= 15 Then 'EX扩展区
                                        TStr += HexStr4(PLC.DT(TAddrS + I).U)
                                    Else
                                        TStr += HexStr4(PLC.DT(TAddrS + I).U)
                                    End If
                                Next
                                TStr = Head & $"{Station \ 10}{Station Mod 10}RCP" & TStr
                                Write_Data(TStr)
                        End Select
                    Case Ack_Str.Contains($"WCP")
                        Select Case Ack_Str.Substring(6, 1)
                            Case BaseStructure.Type_DT
                                Dim TAddrS, TAddrE As Integer
                                TAddrS = CType(Ack_Str.Substring(7, 5), Integer)
                                TAddrE = CType(Ack_Str.Substring(12, 5), Integer)
                                For I = 0 To TAddrE - TAddrS
                                    PLC.DT(TAddrS + I).U = HexStr4(Ack_Str.Substring(15 + 2 + I * 4, 4))
                                Next
                                TStr = Head & $"{Station \ 10}{Station Mod 10}WCP00"
                                Write_Data(TStr)
                        End Select
                    ' DT fill: the four hex characters at indexes 17 to 20 are stored into every
                    ' DT word from start to end, and the reply is "WS00".
                    Case Ack_Str.Contains($"WS")
                        Select Case Ack_Str.Substring(6, 1)
                            Case BaseStructure.Type_DT
                                Dim TAddrS, TAddrE As Integer
                                TAddrS = CType(Ack_Str.Substring(7, 5), Integer)
                                TAddrE = CType(Ack_Str.Substring(12, 5), Integer)
                                For I = 0 To TAddrE - TAddrS
                                    PLC.DT(TAddrS + I).U = HexStr4(Ack_Str.Substring(17, 4))
                                Next
                                TStr = Head & $"{Station \ 10}{Station Mod 10}WS00"
                                Write_Data(TStr)
                        End Select
                    ' Four-digit start and end numbers at indexes 6 and 10 select a range of T
                    ' entries. Each entry's SV is returned as four hex characters.
                    Case Ack_Str.Contains($"RDS")
                        Dim TAddrS, TAddrE As Integer
                        TAddrS = CType(Ack_Str.Substring(6, 4), Integer)
                        TAddrE = CType(Ack_Str.Substring(10, 4), Integer)
                        For I = 0 To TAddrE - TAddrS
                            TStr += HexStr4(PLC.T(TAddrS + I).SV)
                        Next
                        TStr = Head & $"{Station \ 10}{Station Mod 10}RDS" & TStr
                        Write_Data(TStr)
                    Case Ack_Str.Contains($"WDS")
                        Dim TAddrS, TAddrE As Integer
                        TAddrS = CType(Ack_Str.Substring(6, 4), Integer)
                        TAddrE = CType(Ack_Str.Substring(10, 4), Integer)
                        For I = 0 To TAddrE - TAddrS
                            PLC.T(TAddrS + I).SV = CUShort(CInt($"&H" + Ack_Str.Substring(15 + I * 4, 4)))
                        Next
                        TStr = Head & $"{Station \ 10}{Station Mod 10}WDS00"
                        Write_Data(TStr)
                    ' Same layout as RDS but returns the EV of each T entry in the range.
                    Case Ack_Str.Contains($"RDE")
                        Dim TAddrS, TAddrE As Integer
                        TAddrS = CType(Ack_Str.Substring(6, 4), Integer)
                        TAddrE = CType(Ack_Str.Substring(10, 4), Integer)
                        For I = 0 To TAddrE - TAddrS
                            TStr += HexStr4(PLC.T(TAddrS + I).EV)
                        Next
                        TStr = Head & $"{Station \ 10}{Station Mod 10}RDE" & TStr
                        Write_Data(TStr)
                    ' Same layout as WDS but writes the EV of each T entry, reading four hex
                    ' characters per entry from index 15.
                    Case Ack_Str.Contains($"WDE")
                        Dim TAddrS, TAddrE As Integer
                        TAddrS = CType(Ack_Str.Substring(6, 4), Integer)
                        TAddrE = CType(Ack_Str.Substring(10, 4), Integer)
                        For I = 0 To TAddrE - TAddrS
                            PLC.T(TAddrS + I).EV = CUShort(CInt($"&H" + Ack_Str.Substring(15 + I * 4, 4)))
                        Next
                        TStr = Head & $"{Station \ 10}{Station Mod 10}WDE00"
                        Write_Data(TStr)
                    ' Registers the bit-area monitor list used by MRC. A "*" at index 6 empties
                    ' it. Otherwise the list is rebuilt, so each RCC replaces the previous
                    ' registration rather than adding to it.
                    Case Ack_Str.Contains($"RCC")
                        If Ack_Str.Substring(6, 1) = $"*" Then
                            MG_B.Clear()
                        Else
                            MG_B.Clear()
                            Dim I = 6
                            Do While True
                                ' Entries are one area letter plus four address characters, 5 in
                                ' all. Parsing stops at the first character that is not an X, Y or
                                ' R type code.
                                Select Case Ack_Str.Substring(I, 1)
                                    Case BaseStructure.Type_X, BaseStructure.Type_Y, BaseStructure.Type_R  'X,Y,R
                                        Dim TAdd As MG_Type
                                        TAdd.Type = Ack_Str.Substring(I, 1)
                                        TAdd.Addr = Ack_Str.Substring(I + 1, 4)
                                        MG_B.Add(TAdd)
                                        I += 5
                                    Case Else
                                        Exit Do
                                End Select
                            Loop
                        End If
                        TStr = Head & $"{Station \ 10}{Station Mod 10}RCC"
                        Write_Data(TStr)
                    ' Registers the word monitor list, with the same "*" and replace rules as RCC.
                    Case Ack_Str.Contains($"WCC")
                        If Ack_Str.Substring(6, 1) = $"*" Then
                            MG_D.Clear()
                        Else
                            MG_D.Clear()
                            Dim I = 6
                            Do While True
                                Select Case Ack_Str.Substring(I, 1)
                                    ' A DT entry is one letter plus a five-character address, 6
                                    ' characters in all.
                                    Case BaseStructure.Type_DT
                                        Dim TAdd As New MG_Type
                                        TAdd.Type = Ack_Str.Substring(I, 1)
                                        TAdd.Addr = Ack_Str.Substring(I + 1, 5)
                                        MG_D.Add(TAdd)
                                        I += 6
                                    Case BaseStructure.Type_W
                                        Dim TAdd As New MG_Type
                                        ' For this type the first two characters are kept as Type,
                                        ' so MRC can match it against Type_WX, Type_WY or Type_WR.
                                        ' A four-character address follows, again 6 characters per
                                        ' entry.
                                        TAdd.Type = Ack_Str.Substring(I, 2)
                                        TAdd.Addr = Ack_Str.Substring(I + 2, 4)
                                        MG_D.Add(TAdd)
                                        I += 6
                                    Case Else
                                        Exit Do
                                End Select
                            Loop
                        End If
                        TStr = Head & $"{Station \ 10}{Station Mod 10}WCC"
                        Write_Data(TStr)
                    ' Monitor read: the reply is built from the lists that RCC and WCC registered
                    ' and starts with the mixed-type marker.
                    Case Ack_Str.Contains($"MRC")
                        TStr = BaseStructure.FP_Type_Mix
                        If MG_B.Count > 0 Then
                            ' The bit count is written as two hex digits, followed by one "0" per
                            ' entry, so 3 entries give "03000". More than 255 entries make CByte
                            ' throw, and no reply is sent.
                            TStr &= HexStr2(CByte(MG_B.Count))
                            For I = 0 To MG_B.Count - 1
                                TStr &= $"0"
                            Next
                        Else
                            TStr &= $"0"
                        End If
                        If MG_D.Count > 0 Then
                            ' The length is written as entry count times 4, the number of data
                            ' characters that follow. For example, 3 entries give "0C" and then 12
                            ' hex characters. 64 or more entries overflow CByte.
                            TStr &= HexStr2(CByte(MG_D.Count * 4))
                            For I = 0 To MG_D.Count - 1
                                ' Each entry's address text is converted to an integer and its
                                ' word is appended as four hex characters. An entry whose Type
                                ' matches none of these cases adds nothing, though it still counts
                                ' in the length.
                                Select Case MG_D(I).Type
                                    Case BaseStructure.Type_DT
                                        TStr &= HexStr4(PLC.DT(CType(MG_D.Item(I).Addr, Integer)).U)
                                    Case BaseStructure.Type_WX
                                        TStr &= HexStr4(PLC.WX(CType(MG_D.Item(I).Addr, Integer)).U)
                                    Case BaseStructure.Type_WY
                                        TStr &= HexStr4(PLC.WY(CType(MG_D.Item(I).Addr, Integer)).U)
                                    Case BaseStructure.Type_WR
                                        TStr &= HexStr4(PLC.WR(CType(MG_D.Item(I).Addr, Integer)).U)
                                End Select
                            Next
                        Else
                            TStr &= $"0"
                        End If
                        TStr = Head & $"{Station \ 10}{Station Mod 10}MRC" & TStr
                        Write_Data(TStr)
                    Case Else
                        ' Unrecognized commands are only logged; the sender gets no reply.
                        AddMsg($"命令格式有误")
                End Select
            End If
        End If
    End Sub
    ''' <summary>
    ''' Sends nothing if the port is closed. Otherwise it drops any unsent output, appends the
    ''' checksum and the terminator, waits Sleep milliseconds and writes. The log records the
    ''' command without its checksum.
    ''' </summary>
    Private Sub Write_Data(CommandStr As String)
        If Me.IsOpen Then
            Me.DiscardOutBuffer()
            Dim Tstr As String = CRC(CommandStr) & BaseStructure.FP_End
            Threading.Thread.Sleep(Sleep)
            Me.Write(Tstr)
            AddMsg($"Send:{CommandStr}")
        End If
    End Sub
    Private Sub AddMsg(Str As String)
        History.Add(Str)
    End Sub
    '求校验和,  命令 + CRC = 发送数据
    Private Function CRC(Command As String) As String
        If PLC.PLCRun = False Then Return False
        Dim CData As Byte
        Try
            Dim cts() As Byte = System.Text.Encoding.UTF8.GetBytes(Command)
            For I = 0 To cts.Length - 1
                CData = CData Xor cts(I)
            Next
            Return Command + HexStr2(CData)
        Catch ex As Exception
            Return ""
        End Try
    End Function
    '确认终端发送数据的CRC
    Private Function CRC_Return(Command As String) As Boolean
        ' While PLC.PLCRun is False, every frame fails this check, so Execute answers nothing.
        If PLC.PLCRun = False Then Return False
        Dim CData As Byte
        Try
            ' The last two characters of the frame hold the sender's checksum. A frame shorter
            ' than two characters or non-hex checksum characters throw, and the result is False.
            Dim CRCStr As String = Command.Substring(Command.Length - 2, 2)
            Dim cts() As Byte = System.Text.Encoding.UTF8.GetBytes(Command)
            ' XORs all bytes except the last two. This lines up with the two checksum characters
            ' only when each character is one UTF-8 byte. For example, "@0141" XORs "@01" to 0x41,
            ' which matches "41".
            For I = 0 To cts.Length - 3
                CData = CData Xor cts(I)
            Next
            If CData = CType($"&H" + CRCStr, Byte) Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' High byte first: 300 gives 300 \ 256 = 1 and 300 Mod 256 = 44, so the result is "01" &amp;
    ''' "2C" = "012C".
    ''' </summary>
    Private Function HexStr4(Data As UShort) As String
        Return HexStr2(CByte(Data \ 256)) + HexStr2(CByte(Data Mod 256))
    End Function
    ''' <summary>
    ''' The first two hex characters go to By(0) and the next two to By(1). The returned U is
    ''' whatever Bit16_Base builds from those two bytes.
    ''' </summary>
    Private Function HexStr4(DataStr As String) As UShort
        Dim TBit As New BaseStructure.Bit16_Base
        TBit.By(0) = CType($"&H" + DataStr.Substring(0, 2), Byte)
        TBit.By(1) = CType($"&H" + DataStr.Substring(2, 2), Byte)
        Return TBit.U
    End Function
    ''' <summary>
    ''' Hex gives uppercase digits without padding, so one leading "0" is added for values below 16.
    ''' For example, 10 becomes "0A".
    ''' </summary>
    Private Function HexStr2(Data As Byte) As String
        Dim TOut As String = Hex(Data)
        If TOut.Length < 2 Then TOut = $"0" & TOut
        Return TOut
    End Function
End Class
