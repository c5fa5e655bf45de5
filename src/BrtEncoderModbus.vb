' Polls several encoders over a shared Modbus RTU master and keeps a multi-turn count for each
' one. Every tick of Master.Time runs EncodeEx. For each encoder, EncodeEx reads register 0 of
' slave EncoderNo + 1, detects when the reading wraps past zero and adjusts the turn count. The
' turn count is stored in DT at CircleAddr + Num * 2 and the single-turn value in the entry after
' it. Before each transaction, this object's serial settings are pushed onto the master under
' Master.Lock.
Imports System.IO.Ports
Imports System.Threading

Public Class BrtEncoderModbus
    Public Master As ModbusRTU

    Public BaudRate As Integer = 9600
    Public DataBits As Integer = 8
    Public StopBits As StopBits = StopBits.One
    Public Parity As Parity = Parity.None
    Public CircleAddr As UShort
    Private LastReadFailed As Boolean

    ''' <summary>
    ''' Only settings that differ are changed, so a master already set up for this device is left as
    ''' it is.
    ''' </summary>
    Private Sub SetParameter()
        SyncLock Master.Lock
            If Master.BaudRate <> BaudRate Then
                Master.BaudRate = BaudRate
            End If
            If Master.DataBits <> DataBits Then
                Master.DataBits = DataBits
            End If
            If Master.StopBits <> StopBits Then
                Master.StopBits = StopBits
            End If
            If Master.Parity <> Parity Then
                Master.Parity = Parity
            End If
        End SyncLock
    End Sub

    Public Sub New(Master As ModbusRTU, Optional EncodeCount As UShort = 0, Optional CircleAddr As UShort = 0, Optional BaudRate As Integer = 9600, Optional DataBits As Integer = 8, Optional StopBits As StopBits = StopBits.One, Optional Parity As Parity = Parity.None)
        Me.Master = Master
        Me.CircleAddr = CircleAddr
        Me.EncodeCount = EncodeCount
        Me.BaudRate = BaudRate
        Me.DataBits = DataBits
        Me.StopBits = StopBits
        Me.Parity = Parity
        ' An EncodeCount of 0 gives an empty array, and the loop does not run.
        ReDim EncodeValue(EncodeCount - 1)
        For i = 0 To Me.EncodeCount - 1
            Me.EncodeValue(i) = New Encode(Me, i)
            RaiseEvent EncoderUpdate(i)
        Next
        AddHandler Me.Master.Time.Tick, AddressOf Time_Tick
    End Sub

    Private Sub Time_Tick(Name As String, Interval As Integer)
        EncodeEx()
    End Sub

    Public Event EncoderUpdate(No As Integer)

    Private Sub EncodeEx()
        If Master.IsOpen = False Then
            Return
        End If
        If EncodeCount > 0 Then
            For i = 0 To EncodeCount - 1
                Dim NewValue As UShort = EncodeValue(i).GetValue
                ' A failed read returns 0 with LastReadFailed set. Skipping the encoder keeps that
                ' 0 from being counted as a wrap or stored.
                If LastReadFailed Then Continue For
                ' A jump of more than half a revolution is taken as a wrap. With PPR 1024, going
                ' from 1000 to 20 differs by 980, which is more than 512; the value fell, so
                ' Circle rises by one. Going from 10 to 1010 lowers it by one. CInt makes the
                ' difference signed before Math.Abs.
                If Math.Abs(CInt(NewValue) - EncodeValue(i).SingleValue) > PPR / 2 Then
                    If NewValue > EncodeValue(i).SingleValue Then
                        ' Circle is a Short, so the count is wrapped by hand between -32768 and
                        ' 32767 instead of letting the step overflow.
                        If EncodeValue(i).Circle = &H8000S Then
                            EncodeValue(i).Circle = &H7FFF
                        Else
                            EncodeValue(i).Circle -= 1
                        End If
                    Else
                        If EncodeValue(i).Circle = &H7FFF Then
                            EncodeValue(i).Circle = &H8000S
                        Else
                            EncodeValue(i).Circle += 1
                        End If
                    End If
                End If
                EncodeValue(i).SingleValue = NewValue
                RaiseEvent EncoderUpdate(i)
            Next
        End If
    End Sub

    Public Function ReadEncoderValue1(EncoderNo As UShort) As UShort
        Dim Result As UShort = 0
        ' Set before the attempt, so any path that does not complete a read leaves it True.
        LastReadFailed = True
        Try
            If Master.IsOpen Then
                SetParameter()
                Result = Master.ReadHoldingRegisters(EncoderNo + 1, 0, 1)(0)
                LastReadFailed = False
                Thread.Sleep(1)
            End If
            ' Returns 0 when the port is closed or the read fails, and leaves LastReadFailed set
            ' so the poll can tell that from a real zero.
            Return Result
        Catch ex As Exception
            Debug.WriteLine(ex.ToString, "BrtEncoderModbus.vb-118")
            Return Result
        End Try
    End Function

    Public Function ReadEncoderValue2(EncoderNo As UShort) As UShort
        Dim Result As UShort = 0
        Try
            If Master.IsOpen Then
                SetParameter()
                ' Reads register 25 of the same slave. Unlike ReadEncoderValue1, it sleeps even
                ' when the port is closed and never touches LastReadFailed.
                Result = Master.ReadHoldingRegisters(EncoderNo + 1, 25, 1)(0)
            End If
            Thread.Sleep(1)
            Return Result
        Catch ex As Exception
            Debug.WriteLine(ex.ToString, "BrtEncoderModbus.vb-135")
            Return Result
        End Try
    End Function

    Public Function WriteEncoderZero(EncoderNo As UShort) As Boolean
        Try
            If Master.IsOpen Then
                SetParameter()
                ' Writes 1 to register 8 and waits one second. It then reseeds the stored turn
                ' count and value from a fresh reading of register 0.
                Master.WriteSingleRegister(EncoderNo + 1, 8, 1)
                Thread.Sleep(1000)
                Dim EncoderValue As UShort = Master.ReadHoldingRegisters(EncoderNo + 1, 0, 1)(0)
                ' A reading just under a full turn counts as one negative turn. With PPR 1024, a
                ' reading of 1020 gives Circle -1 and ToPls -4.
                If EncoderValue > PPR / 2 Then
                    EncodeValue(EncoderNo).Circle = -1
                Else
                    EncodeValue(EncoderNo).Circle = 0
                End If
                EncodeValue(EncoderNo).SingleValue = EncoderValue
                RaiseEvent EncoderUpdate(EncoderNo)
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Debug.WriteLine(ex.ToString, "BrtEncoderModbus.vb-160")
            Return False
        End Try
    End Function

    Public Function WriteEncoderDirectiono(EncoderNo As UShort, Dir As Dir) As Boolean
        Try
            If Master.IsOpen Then
                SetParameter()
                ' The Dir value is written unchanged to register 9, followed by the same
                ' one-second wait.
                Master.WriteSingleRegister(EncoderNo + 1, 9, Dir)
                Thread.Sleep(1000)
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Debug.WriteLine(ex.ToString, "BrtEncoderModbus.vb-174")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' All state lives in DT and is reached through Master, so copies of this structure read and
    ''' write the same entries. The setters write only when the value changes.
    ''' </summary>
    Public Structure Encode
        Public ReadOnly Master As BrtEncoderModbus
        Public ReadOnly Num As UShort

        Public Property SingleValue() As UShort
            Get
                Return DT(Master.CircleAddr + Num * 2 + 1).U
            End Get
            Set(ByVal _Value As UShort)
                If SingleValue <> _Value Then DT(Master.CircleAddr + Num * 2 + 1).U = _Value
            End Set
        End Property

        Public Property Circle() As Short
            Get
                Return DT(Master.CircleAddr + Num * 2).S
            End Get
            Set(ByVal _Value As Short)
                If Circle <> _Value Then DT(Master.CircleAddr + Num * 2).S = _Value
            End Set
        End Property

        Public Function GetValue() As UShort
            Return Master.ReadEncoderValue1(Num)
        End Function

        Public Sub SetZero()
            Master.WriteEncoderZero(Num)
        End Sub

        Public Sub SetDir(Dir As Dir)
            Master.WriteEncoderDirectiono(Num, Dir)
        End Sub

        Public Sub New(Master As BrtEncoderModbus, Num As UShort)
            Me.Num = Num
            Me.Master = Master
        End Sub

        Public Function ToUnit() As Double
            Return (ToPls) / Master.PPR * Master.Diameter
        End Function

        ''' <summary>
        ''' With Circle 2, SingleValue 100 and PPR 1024 this returns 2148. ToUnit then gives 2148 /
        ''' 1024 * 20, about 41.95, for Diameter 20.
        ''' </summary>
        Public Function ToPls() As Integer
            Return Circle * Master.PPR + SingleValue
        End Function
    End Structure

    Public Enum Dir As Integer
        CW = 0
        CCW = 1
    End Enum

    Public Diameter As Double = 20 '编码器测量滚轮直径 (mm)
    Public PPR As UShort = 1024 '编码器脉冲数
    Public ReadOnly EncodeCount As Integer '编码器数量
    Public ReadOnly EncodeValue() As Encode '编码器值集合
End Class
