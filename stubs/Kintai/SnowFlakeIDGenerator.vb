' Stand-in for the maker's in-house Kintai.Distributed.ID library: a snowflake id generator.
' Id layout, high to low: sign 0 | timestamp (ms since epoch) | data centre | worker (8 bits) | sequence (the rest).
Imports System.Threading

Namespace Kintai.Distributed.ID
    Public Class SnowFlakeIDGenerator
        Private ReadOnly _workerId As Long
        Private ReadOnly _datacenterId As Long
        Private ReadOnly _datacenterBits As Integer
        Private ReadOnly _clockBackToleranceMs As Integer
        Private ReadOnly _timestampBits As Integer
        Private ReadOnly _epoch As Long
        Private ReadOnly _sequenceBits As Integer
        Private ReadOnly _lock As New Object()
        Private _lastTimestamp As Long = -1
        Private _sequence As Long

        ' Base_db passes (ID, 0, 1, 2, 41, 1612227600000): worker ID, data centre 0 in 1 bit,
        ' waits out a clock step back of up to 2 ms, 41 timestamp bits, epoch in Unix ms.
        Public Sub New(workerId As Byte, datacenterId As Integer, datacenterBits As Integer, clockBackToleranceMs As Integer, timestampBits As Integer, epoch As Long)
            _sequenceBits = 63 - timestampBits - datacenterBits - 8
            If _sequenceBits < 1 OrElse datacenterId < 0 OrElse datacenterId >= (1L << datacenterBits) Then
                Throw New ArgumentOutOfRangeException(NameOf(datacenterId), "Bit widths or data centre id out of range.")
            End If
            _workerId = workerId
            _datacenterId = datacenterId
            _datacenterBits = datacenterBits
            _clockBackToleranceMs = clockBackToleranceMs
            _timestampBits = timestampBits
            _epoch = epoch
        End Sub

        Friend Function NextId() As Long
            SyncLock _lock
                Dim ts = Now_ms()
                If ts < _lastTimestamp Then
                    If _lastTimestamp - ts > _clockBackToleranceMs Then
                        Throw New InvalidOperationException($"Clock moved back by {_lastTimestamp - ts} ms.")
                    End If
                    Thread.Sleep(CInt(_lastTimestamp - ts))
                    ts = Now_ms()
                End If
                If ts = _lastTimestamp Then
                    _sequence = (_sequence + 1) And ((1L << _sequenceBits) - 1)
                    If _sequence = 0 Then
                        While ts <= _lastTimestamp
                            ts = Now_ms()
                        End While
                    End If
                Else
                    _sequence = 0
                End If
                _lastTimestamp = ts
                If ts >= (1L << _timestampBits) Then Throw New InvalidOperationException("Timestamp bits exhausted.")
                Return (ts << (_datacenterBits + 8 + _sequenceBits)) Or (_datacenterId << (8 + _sequenceBits)) Or (_workerId << _sequenceBits) Or _sequence
            End SyncLock
        End Function

        Private Function Now_ms() As Long
            Return DateTimeOffset.UtcNow.ToUnixTimeMilliseconds() - _epoch
        End Function
    End Class
End Namespace
