''' <summary>Values shared between the scan and the screens, read and written under a lock.</summary>
<Serializable>
Public Class LockBoolean
    Private ReadOnly sl As New Object
    Private v As Boolean
    Public Sub New(Optional Value As Boolean = False)
        v = Value
    End Sub
    Public Property Value As Boolean
        Get
            SyncLock sl
                Return v
            End SyncLock
        End Get
        Set(value As Boolean)
            SyncLock sl
                v = value
            End SyncLock
        End Set
    End Property
End Class

<Serializable>
Public Class LockDouble
    Private ReadOnly sl As New Object
    Private v As Double
    Public Sub New(Optional Value As Double = 0)
        v = Value
    End Sub
    Public Property Value As Double
        Get
            SyncLock sl
                Return v
            End SyncLock
        End Get
        Set(value As Double)
            SyncLock sl
                v = value
            End SyncLock
        End Set
    End Property
End Class

Public Class LockShort
    Private ReadOnly sl As New Object
    Private v As UShort
    Public Property Value As UShort
        Get
            SyncLock sl
                Return v
            End SyncLock
        End Get
        Set(value As UShort)
            SyncLock sl
                v = value
            End SyncLock
        End Set
    End Property
End Class

Public Class LockString
    Private ReadOnly sl As New Object
    Private v As String
    Public Sub New(Optional Value As String = "")
        v = Value
    End Sub
    Public Property Value As String
        Get
            SyncLock sl
                Return v
            End SyncLock
        End Get
        Set(value As String)
            SyncLock sl
                v = value
            End SyncLock
        End Set
    End Property
End Class
