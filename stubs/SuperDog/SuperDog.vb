' Stand-in for the SuperDog licence dongle library (called members only). There is no dongle
' here, so it always refuses: every call that returns a status answers DogNotFound, never
' StatusOk or TerminalServiceDetected.
Namespace SuperDog
    Public Enum DogStatus
        StatusOk = 0
        DogNotFound = 7
        TerminalServiceDetected = 27
    End Enum

    Public Class DogFeature
        Public ReadOnly Property Feature As Integer

        Public Sub New(feature As Integer)
            Me.Feature = feature
        End Sub

        Public Shared Function FromFeature(feature As Integer) As DogFeature
            Return New DogFeature(feature)
        End Function
    End Class

    Public Class Dog
        Implements IDisposable

        Public ReadOnly Property Feature As DogFeature

        Public Sub New(feature As DogFeature)
            Me.Feature = feature
        End Sub

        Public Function Login(vendorCode As String, scope As String) As DogStatus
            Return DogStatus.DogNotFound
        End Function

        Public Function Logout() As DogStatus
            Return DogStatus.DogNotFound
        End Function

        ''' <summary>
        ''' Encrypt and Decrypt leave the buffer exactly as it was passed in, and Read leaves it
        ''' unfilled. With a dongle logged in, the library changes the buffer in place, and Read
        ''' fills it from the dongle's memory.
        ''' </summary>
        Public Function Encrypt(data As Byte()) As DogStatus
            Return DogStatus.DogNotFound
        End Function

        Public Function Decrypt(data As Byte()) As DogStatus
            Return DogStatus.DogNotFound
        End Function

        Public Function GetTime(ByRef time As DateTime) As DogStatus
            Return DogStatus.DogNotFound
        End Function

        Public Function GetFile(fileId As Integer) As DogFile
            Return New DogFile(fileId)
        End Function

        Public Shared Function GetInfo(scope As String, format As String, vendorCode As String, ByRef info As String) As DogStatus
            info = ""
            Return DogStatus.DogNotFound
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class DogFile
        Implements IDisposable

        Public ReadOnly Property FileId As Integer

        Public Sub New(fileId As Integer)
            Me.FileId = fileId
        End Sub

        Public Function IsLoggedIn() As Boolean
            Return False
        End Function

        Public Function FileSize(ByRef size As Integer) As DogStatus
            size = 0
            Return DogStatus.DogNotFound
        End Function

        Public Function Read(data As Byte(), offset As Integer, count As Integer) As DogStatus
            Return DogStatus.DogNotFound
        End Function

        Public Function Write(data As Byte(), offset As Integer, count As Integer) As DogStatus
            Return DogStatus.DogNotFound
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class
End Namespace
