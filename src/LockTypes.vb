''' <summary>Values shared between the scan and the screens, read and written under a lock. Value types, so
''' a structure holding them (BaseStructure's positions) works from its default value.</summary>
<Serializable>
Public Structure LockBoolean
    ''' <summary>
    ''' Every get and set in all four structures locks the single object LockTypes.sl. A Double is
    ''' therefore never read half-written, but all Lock values in the process contend for that one
    ''' lock.
    ''' </summary>
    Private v As Boolean
    Public Sub New(Value As Boolean)
        v = Value
    End Sub
    Public Property Value As Boolean
        Get
            SyncLock LockTypes.sl
                Return v
            End SyncLock
        End Get
        Set(value As Boolean)
            SyncLock LockTypes.sl
                v = value
            End SyncLock
        End Set
    End Property
End Structure

<Serializable>
Public Structure LockDouble
    Private v As Double
    Public Sub New(Value As Double)
        v = Value
    End Sub
    Public Property Value As Double
        Get
            SyncLock LockTypes.sl
                Return v
            End SyncLock
        End Get
        Set(value As Double)
            SyncLock LockTypes.sl
                v = value
            End SyncLock
        End Set
    End Property
End Structure

<Serializable>
Public Structure LockShort
    ''' <summary>
    ''' The backing field is a UShort, and there is no value constructor, so a new LockShort starts
    ''' at 0 and changes only through Value.
    ''' </summary>
    Private v As UShort
    Public Property Value As UShort
        Get
            SyncLock LockTypes.sl
                Return v
            End SyncLock
        End Get
        Set(value As UShort)
            SyncLock LockTypes.sl
                v = value
            End SyncLock
        End Set
    End Property
End Structure

<Serializable>
Public Structure LockString
    Private v As String
    Public Sub New(Value As String)
        v = Value
    End Sub
    Public Property Value As String
        Get
            SyncLock LockTypes.sl
                ' A default LockString holds Nothing, and the getter turns that into an empty
                ' string, so readers never receive Nothing.
                Return If(v, "")
            End SyncLock
        End Get
        Set(value As String)
            SyncLock LockTypes.sl
                v = value
            End SyncLock
        End Set
    End Property
End Structure

Friend Module LockTypes
    ''' <summary>
    ''' There is one module-level lock for the whole process, created once and never replaced.
    ''' </summary>
    Friend ReadOnly sl As New Object
End Module
