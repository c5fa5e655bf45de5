Option Compare Binary
Option Explicit On
Option Infer Off
Option Strict Off
Imports System.Threading
Imports NationalInstruments
Imports NationalInstruments.Vision
Imports NationalInstruments.Vision.Acquisition.Imaqdx
Imports NationalInstruments.Vision.Classification


Partial Public Class NiCamera
    Inherits System.Windows.Forms.UserControl

    '获取图像事件
    Public Property ActualBufferNumber() As Long
        Get
            ' lockTaken must start False because Enter throws if it is already True. Finally
            ' releases the lock only when this flag shows that Enter succeeded.
            Dim lockTaken As Boolean = False
            ' The Return inside Try reads the field before the Finally block runs, so the value is
            ' captured while the lock is still held and the lock is released afterwards.
            Try
                ' Each guarded property has its own lock, so reading two properties one after the
                ' other does not give one consistent snapshot.
                actualBufferNumber_sl.Enter(lockTaken)
                ' Every locked property below repeats this Enter, read, Exit shape, each with its
                ' own _sl lock and _Temp field, so a change to the pattern must be made in every
                ' getter and setter.
                Return actualBufferNumber_Temp
            Catch ex As Exception
                ' Exceptions are written to the console and swallowed, and the getter then returns
                ' the stored value.
                Console.WriteLine(ex.ToString())
                Return actualBufferNumber_Temp
            Finally
                ' A SpinLock built with default settings tracks its owner thread, so entering it
                ' again on the same thread throws instead of recursing. Nothing inside these
                ' sections calls back into the properties.
                If lockTaken Then actualBufferNumber_sl.Exit()
            End Try
        End Get
        Set(value As Long)
            ' The setter uses the same flag-and-Finally shape as the getter, with a fresh
            ' lockTaken for this call.
            Dim lockTaken As Boolean = False
            Try
                actualBufferNumber_sl.Enter(lockTaken)
                ' A Long is 64 bits, so on a 32-bit process a plain write could be seen half done
                ' by a reader. Holding the lock for both the read and the write keeps the value
                ' whole.
                actualBufferNumber_Temp = value
            Catch ex As Exception
                ' If Enter fails, the assignment is skipped and the caller is not told.
                Console.WriteLine(ex.ToString())
            Finally
                ' Exit sits in Finally so the lock is released even when the assignment path
                ' throws after Enter has succeeded.
                If lockTaken Then actualBufferNumber_sl.Exit()
            End Try
        End Set
    End Property
    '当已缓存的图片帧大小不等于相机缓存帧大小时修改缓存帧大小 这时执行获取图片时要重新执行 GrabSetup方法
    ''' <summary>
    ''' Unlike the properties around it, BufferCount and CamBufferCount have no lock; each is a
    ''' single 32-bit field.
    ''' </summary>
    Public Property BufferCount() As Integer
        Get
            ' An aligned Integer is read or written in one step, so a reader sees either the old
            ' value or the new one, never a mix. Nothing here orders this field against the locked
            ' ones.
            Return BufferCount_Temp
        End Get
        Set(value As Integer)
            ' Any Integer is accepted, including zero and negative values; no range check is made
            ' here.
            BufferCount_Temp = value
        End Set
    End Property
    ''' <summary>
    ''' CamBufferCount is stored apart from BufferCount, with the same unlocked get and set, so the
    ''' two can hold different values at the same time.
    ''' </summary>
    Public Property CamBufferCount() As Integer
        Get
            ' Returns the stored field directly, with no lock and no conversion.
            Return CamBufferCount_Temp
        End Get
        Set(value As Integer)
            CamBufferCount_Temp = value
        End Set
    End Property


    ''' <summary>
    ''' Handlers run synchronously on the thread that calls this. The call does nothing when no
    ''' handler is attached.
    ''' </summary>
    Private Sub OnExecuteComplete(ByVal TemplateNum As Integer, ByVal X As Double, ByVal Y As Double)
        ' If a handler throws, the exception reaches the caller of OnExecuteComplete and the
        ' handlers after it in the list are not run.
        RaiseEvent ExecuteComplete(TemplateNum, X, Y)
    End Sub

    ''' <summary>
    ''' Each Boolean flag from here on pairs a _Temp field with its own _sl lock. A Boolean write
    ''' cannot tear, so the lock mainly gives each read and write a full fence.
    ''' </summary>
    Public Property ImageUpdate() As Boolean
        Get
            Dim lockTaken As Boolean = False
            Try
                ImageUpdate_sl.Enter(lockTaken)
                ' Read under ImageUpdate_sl. A caller that tests the flag and then acts on it
                ' still needs its own ordering, because the lock is released before Return hands
                ' the value back.
                Return ImageUpdate_Temp
            Catch ex As Exception
                Console.WriteLine(ex.ToString())
                Return ImageUpdate_Temp
            Finally
                If lockTaken Then ImageUpdate_sl.Exit()
            End Try
        End Get
        Set(value As Boolean)
            Dim lockTaken As Boolean = False
            Try
                ImageUpdate_sl.Enter(lockTaken)
                ImageUpdate_Temp = value
            Catch ex As Exception
                Console.WriteLine(ex.ToString())
            Finally
                If lockTaken Then ImageUpdate_sl.Exit()
            End Try
        End Set
    End Property
    ''' <summary>
    ''' ErEN follows the same lock pattern as ImageUpdate, guarded by ErEN_sl alone.
    ''' </summary>
    Public Property ErEN() As Boolean
        Get
            Dim lockTaken As Boolean = False
            Try
                ErEN_sl.Enter(lockTaken)
                Return ErEN_Temp
            Catch ex As Exception
                Console.WriteLine(ex.ToString())
                Return ErEN_Temp
            Finally
                If lockTaken Then ErEN_sl.Exit()
            End Try
        End Get
        Set(value As Boolean)
            Dim lockTaken As Boolean = False
            Try
                ErEN_sl.Enter(lockTaken)
                ErEN_Temp = value
            Catch ex As Exception
                Console.WriteLine(ex.ToString())
            Finally
                If lockTaken Then ErEN_sl.Exit()
            End Try
        End Set
    End Property
    ''' <summary>
    ''' MorphologyEN has its own lock, MorphologyEN_sl, so setting it never waits on the other
    ''' flags.
    ''' </summary>
    Public Property MorphologyEN() As Boolean
        Get
            Dim lockTaken As Boolean = False
            Try
                MorphologyEN_sl.Enter(lockTaken)
                Return MorphologyEN_Temp
            Catch ex As Exception
                Console.WriteLine(ex.ToString())
                Return MorphologyEN_Temp
            Finally
                If lockTaken Then MorphologyEN_sl.Exit()
            End Try
        End Get
        Set(value As Boolean)
            Dim lockTaken As Boolean = False
            Try
                MorphologyEN_sl.Enter(lockTaken)
                MorphologyEN_Temp = value
            Catch ex As Exception
                Console.WriteLine(ex.ToString())
            Finally
                If lockTaken Then MorphologyEN_sl.Exit()
            End Try
        End Set
    End Property
    ''' <summary>
    ''' UShort limits the value to 0 through 65535. With Option Strict Off, assigning an Integer
    ''' outside that range converts implicitly and throws OverflowException at the caller, before
    ''' the setter runs.
    ''' </summary>
    Public Property Iterance() As UShort
        Get
            ' The getter returns the stored UShort unchanged. Any conversion or overflow for
            ' out-of-range values happens at the caller's assignment, not in this code.
            Dim lockTaken As Boolean = False
            Try
                Iterance_sl.Enter(lockTaken)
                Return Iterance_Temp
            Catch ex As Exception
                Console.WriteLine(ex.ToString())
                Return Iterance_Temp
            Finally
                If lockTaken Then Iterance_sl.Exit()
            End Try
        End Get
        Set(value As UShort)
            Dim lockTaken As Boolean = False
            Try
                Iterance_sl.Enter(lockTaken)
                Iterance_Temp = value
            Catch ex As Exception
                Console.WriteLine(ex.ToString())
            Finally
                If lockTaken Then Iterance_sl.Exit()
            End Try
        End Set
    End Property
    ''' <summary>
    ''' NeedleSize is a 64-bit Double. As with the Long above, the lock keeps a reader on a 32-bit
    ''' process from seeing a partly written value.
    ''' </summary>
    Public Property NeedleSize() As Double
        Get
            Dim lockTaken As Boolean = False
            Try
                NeedleSize_sl.Enter(lockTaken)
                Return NeedleSize_Temp
            Catch ex As Exception
                Console.WriteLine(ex.ToString())
                Return NeedleSize_Temp
            Finally
                If lockTaken Then NeedleSize_sl.Exit()
            End Try
        End Get
        Set(value As Double)
            Dim lockTaken As Boolean = False
            Try
                NeedleSize_sl.Enter(lockTaken)
                ' Any Double is stored as given, including negative values, NaN and infinities,
                ' since the setter does no check.
                NeedleSize_Temp = value
            Catch ex As Exception
                Console.WriteLine(ex.ToString())
            Finally
                If lockTaken Then NeedleSize_sl.Exit()
            End Try
        End Set
    End Property
    ''' <summary>
    ''' NeedleShow is a separate flag from NeedleSize, with its own lock, so updating both is two
    ''' separate locked steps that another thread can observe in between.
    ''' </summary>
    Public Property NeedleShow() As Boolean
        Get
            Dim lockTaken As Boolean = False
            Try
                NeedleShow_sl.Enter(lockTaken)
                Return NeedleShow_Temp
            Catch ex As Exception
                Console.WriteLine(ex.ToString())
                Return NeedleShow_Temp
            Finally
                If lockTaken Then NeedleShow_sl.Exit()
            End Try
        End Get
        Set(value As Boolean)
            Dim lockTaken As Boolean = False
            Try
                NeedleShow_sl.Enter(lockTaken)
                NeedleShow_Temp = value
            Catch ex As Exception
                Console.WriteLine(ex.ToString())
            Finally
                If lockTaken Then NeedleShow_sl.Exit()
            End Try
        End Set
    End Property
    ''' <summary>
    ''' MaxDeviation is another 64-bit Double guarded by its own MaxDeviation_sl. The value is
    ''' stored without any range check.
    ''' </summary>
    Public Property MaxDeviation() As Double
        Get
            Dim lockTaken As Boolean = False
            Try
                MaxDeviation_sl.Enter(lockTaken)
                Return MaxDeviation_Temp
            Catch ex As Exception
                Console.WriteLine(ex.ToString())
                Return MaxDeviation_Temp
            Finally
                If lockTaken Then MaxDeviation_sl.Exit()
            End Try
        End Get
        Set(value As Double)
            Dim lockTaken As Boolean = False
            Try
                MaxDeviation_sl.Enter(lockTaken)
                MaxDeviation_Temp = value
            Catch ex As Exception
                Console.WriteLine(ex.ToString())
            Finally
                If lockTaken Then MaxDeviation_sl.Exit()
            End Try
        End Set
    End Property
    ''' <summary>
    ''' GrayValue is a 32-bit Single, which is written in one step. The lock still gives each access
    ''' the same fence as the other properties.
    ''' </summary>
    Public Property GrayValue() As Single
        Get
            Dim lockTaken As Boolean = False
            Try
                GrayValue_sl.Enter(lockTaken)
                Return GrayValue_Temp
            Catch ex As Exception
                Console.WriteLine(ex.ToString())
                Return GrayValue_Temp
            Finally
                If lockTaken Then GrayValue_sl.Exit()
            End Try
        End Get
        Set(value As Single)
            Dim lockTaken As Boolean = False
            Try
                GrayValue_sl.Enter(lockTaken)
                GrayValue_Temp = value
            Catch ex As Exception
                Console.WriteLine(ex.ToString())
            Finally
                If lockTaken Then GrayValue_sl.Exit()
            End Try
        End Set
    End Property
    ''' <summary>
    ''' ImageComplete is Private, so only code inside NiCamera can read or set this flag; callers
    ''' outside the control cannot see it.
    ''' </summary>
    Private Property ImageComplete() As Boolean
        Get
            Dim lockTaken As Boolean = False
            Try
                ImageComplete_sl.Enter(lockTaken)
                Return ImageComplete_Temp
            Catch ex As Exception
                Console.WriteLine(ex.ToString())
                Return ImageComplete_Temp
            Finally
                If lockTaken Then ImageComplete_sl.Exit()
            End Try
        End Get
        Set(value As Boolean)
            Dim lockTaken As Boolean = False
            Try
                ImageComplete_sl.Enter(lockTaken)
                ImageComplete_Temp = value
            Catch ex As Exception
                Console.WriteLine(ex.ToString())
            Finally
                If lockTaken Then ImageComplete_sl.Exit()
            End Try
        End Set
    End Property
    ''' <summary>
    ''' CameraERR is Public and is guarded by CameraERR_sl alone, separate from the private ErrMsg
    ''' text.
    ''' </summary>
    Public Property CameraERR() As Boolean
        Get
            Dim lockTaken As Boolean = False
            Try
                CameraERR_sl.Enter(lockTaken)
                Return CameraERR_Temp
            Catch ex As Exception
                Console.WriteLine(ex.ToString())
                Return CameraERR_Temp
            Finally
                If lockTaken Then CameraERR_sl.Exit()
            End Try
        End Get
        Set(value As Boolean)
            Dim lockTaken As Boolean = False
            Try
                CameraERR_sl.Enter(lockTaken)
                CameraERR_Temp = value
            Catch ex As Exception
                Console.WriteLine(ex.ToString())
            Finally
                If lockTaken Then CameraERR_sl.Exit()
            End Try
        End Set
    End Property
    ''' <summary>
    ''' ErrMsg is Private. Only the string reference is stored under the lock, and Nothing is
    ''' accepted as a value.
    ''' </summary>
    Private Property ErrMsg() As String
        Get
            Dim lockTaken As Boolean = False
            Try
                ErrMsg_sl.Enter(lockTaken)
                Return ErrMsg_Temp
            Catch ex As Exception
                Console.WriteLine(ex.ToString())
                Return ErrMsg_Temp
            Finally
                If lockTaken Then ErrMsg_sl.Exit()
            End Try
        End Get
        Set(value As String)
            Dim lockTaken As Boolean = False
            Try
                ErrMsg_sl.Enter(lockTaken)
                ' Strings cannot be changed once made, so the text a reader gets cannot be altered
                ' by a later set; a later set only swaps in a new reference.
                ErrMsg_Temp = value
            Catch ex As Exception
                Console.WriteLine(ex.ToString())
            Finally
                If lockTaken Then ErrMsg_sl.Exit()
            End Try
        End Set
    End Property
    ''' <summary>
    ''' Declared WithEvents, so any Handles clauses for DoWork's events are hooked up whenever a new
    ''' object is assigned here, and detached from the object it replaces.
    ''' </summary>
    Private WithEvents DoWork As PLC_Timer
    ''' <summary>
    ''' The lock covers only the stored reference. An object read out here can still be changed by
    ''' any other code that holds it.
    ''' </summary>
    Public Property Results() As Object
        Get
            ' Results is typed as Object, so callers must cast what they read. With Option Strict
            ' Off such casts can be implicit and only fail at run time.
            Dim lockTaken As Boolean = False
            Try
                Results_sl.Enter(lockTaken)
                Return Results_Temp
            Catch ex As Exception
                Console.WriteLine(ex.ToString())
                Return Results_Temp
            Finally
                If lockTaken Then Results_sl.Exit()
            End Try
        End Get
        Set(value As Object)
            Dim lockTaken As Boolean = False
            Try
                Results_sl.Enter(lockTaken)
                ' Any object, or Nothing, replaces the stored reference. No copy is made here.
                Results_Temp = value
            Catch ex As Exception
                Console.WriteLine(ex.ToString())
            Finally
                If lockTaken Then Results_sl.Exit()
            End Try
        End Set
    End Property
    ''' <summary>
    ''' Reading CCD_Busy and then setting it takes the lock twice, so two threads can both see False
    ''' before either sets True.
    ''' </summary>
    Public Property CCD_Busy() As Boolean
        Get
            ' The getter returns whatever value CCD_Busy_Temp holds at the moment of the read,
            ' under CCD_Busy_sl.
            Dim lockTaken As Boolean = False
            Try
                CCD_Busy_sl.Enter(lockTaken)
                Return CCD_Busy_Temp
            Catch ex As Exception
                Console.WriteLine(ex.ToString())
                Return CCD_Busy_Temp
            Finally
                If lockTaken Then CCD_Busy_sl.Exit()
            End Try
        End Get
        Set(value As Boolean)
            Dim lockTaken As Boolean = False
            Try
                CCD_Busy_sl.Enter(lockTaken)
                CCD_Busy_Temp = value
            Catch ex As Exception
                Console.WriteLine(ex.ToString())
            Finally
                If lockTaken Then CCD_Busy_sl.Exit()
            End Try
        End Set
    End Property
    ''' <summary>
    ''' One_Frame uses the same guarded Boolean pattern, with its own One_Frame_sl lock.
    ''' </summary>
    Public Property One_Frame() As Boolean
        Get
            Dim lockTaken As Boolean = False
            Try
                One_Frame_sl.Enter(lockTaken)
                Return One_Frame_Temp
            Catch ex As Exception
                Console.WriteLine(ex.ToString())
                Return One_Frame_Temp
            Finally
                If lockTaken Then One_Frame_sl.Exit()
            End Try
        End Get
        Set(value As Boolean)
            Dim lockTaken As Boolean = False
            Try
                One_Frame_sl.Enter(lockTaken)
                One_Frame_Temp = value
            Catch ex As Exception
                Console.WriteLine(ex.ToString())
            Finally
                If lockTaken Then One_Frame_sl.Exit()
            End Try
        End Set
    End Property
    ''' <summary>
    ''' 手动获取图片
    ''' </summary>
    Public Property Man(
                        Optional Str As String = Nothing,
                        Optional GetImage As Boolean = True,
                        Optional Template As Integer = -1,
                        Optional AxisX As Integer = -1,
                        Optional AxisY As Integer = -1,
                        Optional AxisX_Negate As Boolean = False,
                        Optional AxisY_Negate As Boolean = False) As Boolean
        Get
            ' The getter ignores its arguments, so Man() and Man("x", False) return the same flag.
            Return Man_Temp
        End Get
        Set(value As Boolean)
            ' Example: cam.Man(Str:="A", Template:=2) = True stores "A", GetImage True, template
            ' 2, both axes -1 and no negation, taking the optional defaults for the arguments left
            ' out.
            Me.Man_Temp = value
            ' Man and its request fields are stored with no lock, unlike the properties around it.
            ' The arguments are recorded only when the value is True.
            If value Then
                ' Str keeps Nothing when the caller leaves it out, the same value that clearing
                ' stores.
                Me.Man_Str = Str
                Me.Man_GetImage = GetImage
                Me.Man_Template = Template
                Me.Man_AxisX = AxisX
                Me.Man_AxisY = AxisY
                Me.Man_AxisX_Negate = AxisX_Negate
                Me.Man_AxisY_Negate = AxisY_Negate
            Else
                ' Clearing restores the "no request" values: Nothing, GetImage False, template and
                ' axes -1, and no negation. GetImage clears to False even though its optional
                ' default is True.
                Me.Man_Str = Nothing
                ' On the False path any arguments passed are ignored: Man("x", True, 5) = False
                ' still leaves Str Nothing and Template -1.
                Me.Man_GetImage = False
                Me.Man_Template = -1
                Me.Man_AxisX = -1
                Me.Man_AxisY = -1
                Me.Man_AxisX_Negate = False
                Me.Man_AxisY_Negate = False
            End If
        End Set
    End Property
    ''' <summary>
    ''' DistanceErr is another 64-bit Double behind its own DistanceErr_sl. Like the other locked
    ''' setters, it swallows a failed Enter and leaves the old value in place.
    ''' </summary>
    Public Property DistanceErr() As Double
        Get
            Dim lockTaken As Boolean = False
            Try
                DistanceErr_sl.Enter(lockTaken)
                Return DistanceErr_Temp
            Catch ex As Exception
                Console.WriteLine(ex.ToString())
                Return DistanceErr_Temp
            Finally
                If lockTaken Then DistanceErr_sl.Exit()
            End Try
        End Get
        Set(value As Double)
            Dim lockTaken As Boolean = False
            Try
                DistanceErr_sl.Enter(lockTaken)
                DistanceErr_Temp = value
            Catch ex As Exception
                Console.WriteLine(ex.ToString())
            Finally
                If lockTaken Then DistanceErr_sl.Exit()
            End Try
        End Set
    End Property
End Class
