' Stand-in for the LightE confocal sensor library (LightEConfocal.LEConfocalDLL, a class of Shared
' LE_* functions over a native Windows DLL). It simulates one controller with serial number
' SimulatedSN and two channels: open/close with a handle, channel enable, trigger mode and source
' kept, and LE_StartGetValues filling the buffer from SimulatedValues (set by a test). Return codes
' follow the library: 1 success, negative numbers for errors.
Imports System.IO
Imports System.Text

Namespace LightEConfocal
    Public Class LEConfocalDLL
        Public Shared SimulatedSN As String = "LE-SIM-0001"
        Public Shared SimulatedValues As Double() = {0.0}

        Private Const ChannelCount As Integer = 2, Handle As Integer = 1
        Private Const ERR_NOT_OPEN As Integer = -7, ERR_NOT_FOUND As Integer = -2, ERR_ALREADY_OPEN As Integer = -5
        Private Const ERR_NOT_INIT As Integer = -10, ERR_PARAM As Integer = -12, ERR_CHANNEL As Integer = -14
        Private Const ERR_INIT_DONE As Integer = -27, ERR_HANDLE As Integer = -36, ERR_NO_FILE As Integer = -103

        Private Shared ReadOnly Sync As New Object
        Private Shared DeviceType As Integer, Initialised As Boolean, Opened As Boolean, HeartTime As Integer
        Private Shared ReadOnly Enabled(ChannelCount) As Boolean
        Private Shared TriggerMode As Integer, TriggerSource As Integer, Captured As Integer

        ''' <summary>
        ''' The chosen type is stored, but nothing else in this stub reads it, so every type gives
        ''' the same simulated controller. The library instead uses it to pick which kind of
        ''' controller to drive.
        ''' </summary>
        Public Shared Function LE_SelectDeviceType(type As Integer) As Integer
            SyncLock Sync
                If Initialised Then Return ERR_INIT_DONE
                DeviceType = type
                Return 1
            End SyncLock
        End Function

        Public Shared Function LE_InitDLL() As Integer
            SyncLock Sync
                Initialised = True
                Return 1
            End SyncLock
        End Function

        Public Shared Function LE_UnInitDLL() As Integer
            SyncLock Sync
                If Not Initialised Then Return ERR_NOT_INIT
                Initialised = False
                Opened = False
                Return 1
            End SyncLock
        End Function

        ''' <summary>
        ''' Reports one controller without looking for any hardware, whereas the library counts the
        ''' controllers it finds connected.
        ''' </summary>
        Public Shared Function LE_GetSpecCount() As Integer
            SyncLock Sync
                Return If(Initialised, 1, ERR_NOT_INIT)
            End SyncLock
        End Function

        ' Writes 32 characters per controller (the serial number, padded with NUL).
        Public Shared Function LE_GetSpecSN(sn As Char(), count As Integer) As Integer
            SyncLock Sync
                If Not Initialised Then Return ERR_NOT_INIT
                If sn Is Nothing OrElse count < 1 OrElse sn.Length < 32 Then Return ERR_PARAM
                Dim text = SimulatedSN.PadRight(32, ChrW(0))
                For i = 0 To 31
                    sn(i) = text(i)
                Next
                Return 1
            End SyncLock
        End Function

        Public Shared Function LE_Open(sn As Char(), ByRef hDevice As Integer) As Integer
            SyncLock Sync
                If Not Initialised Then Return ERR_NOT_INIT
                If sn Is Nothing OrElse New String(sn).TrimEnd(ChrW(0)) <> SimulatedSN Then Return ERR_NOT_FOUND
                If Opened Then Return ERR_ALREADY_OPEN
                Opened = True
                Array.Clear(Enabled, 0, Enabled.Length)
                Captured = 0
                hDevice = Handle
                Return 1
            End SyncLock
        End Function

        Public Shared Function LE_Close(hDevice As Integer) As Integer
            SyncLock Sync
                Dim rst = Check(hDevice)
                If rst <> 1 Then Return rst
                Opened = False
                Return 1
            End SyncLock
        End Function

        Public Shared Function LE_SetHeartTime(milliseconds As Integer, hDevice As Integer) As Integer
            SyncLock Sync
                Dim rst = Check(hDevice)
                If rst = 1 Then HeartTime = milliseconds
                Return rst
            End SyncLock
        End Function

        Public Shared Function LE_LoadDeviceConfigureFromFile(fileName As StringBuilder, hDevice As Integer) As Integer
            SyncLock Sync
                Return CheckFile(fileName, hDevice, 0)
            End SyncLock
        End Function

        Public Shared Function LE_GetChannels(hDevice As Integer) As Integer
            SyncLock Sync
                Dim rst = Check(hDevice)
                Return If(rst = 1, ChannelCount, rst)
            End SyncLock
        End Function

        Public Shared Function LE_EnableChannel(hDevice As Integer, channel As Integer, enable As Boolean) As Integer
            SyncLock Sync
                Dim rst = Check(hDevice)
                If rst <> 1 Then Return rst
                If channel < 1 OrElse channel > ChannelCount Then Return ERR_CHANNEL
                Enabled(channel) = enable
                Return 1
            End SyncLock
        End Function

        Public Shared Function LE_LoadChannelConfigureFromFile(fileName As StringBuilder, hDevice As Integer, channel As Integer, reserved1 As Object, reserved2 As Object) As Integer
            SyncLock Sync
                Return CheckFile(fileName, hDevice, channel)
            End SyncLock
        End Function

        Public Shared Function LE_LoadLWCalibrationData(fileName As StringBuilder, hDevice As Integer, channel As Integer, reserved1 As Object, reserved2 As Object) As Integer
            SyncLock Sync
                Return CheckFile(fileName, hDevice, channel)
            End SyncLock
        End Function

        Public Shared Function LE_GetTriggerMode(ByRef mode As Integer, hDevice As Integer) As Integer
            SyncLock Sync
                Dim rst = Check(hDevice)
                If rst = 1 Then mode = TriggerMode
                Return rst
            End SyncLock
        End Function

        Public Shared Function LE_SetTriggerMode(mode As Integer, hDevice As Integer) As Integer
            SyncLock Sync
                Dim rst = Check(hDevice)
                If rst <> 1 Then Return rst
                If mode <> 0 AndAlso mode <> 2 Then Return ERR_PARAM
                TriggerMode = mode
                Return 1
            End SyncLock
        End Function

        Public Shared Function LE_GetTriggerSource(ByRef source As Integer, hDevice As Integer) As Integer
            SyncLock Sync
                Dim rst = Check(hDevice)
                If rst = 1 Then source = TriggerSource
                Return rst
            End SyncLock
        End Function

        Public Shared Function LE_SetTriggerSource(source As Integer, hDevice As Integer) As Integer
            SyncLock Sync
                Dim rst = Check(hDevice)
                If rst <> 1 Then Return rst
                If source < 0 OrElse source > 3 Then Return ERR_PARAM
                TriggerSource = source
                Return 1
            End SyncLock
        End Function

        ' Fills the first count entries of values from SimulatedValues (repeated as needed).
        Public Shared Function LE_StartGetValues(values As Double(), count As Integer, hDevice As Integer, channel As Integer) As Integer
            ' The buffer is filled at once from SimulatedValues, and the stored trigger mode and
            ' source play no part. The library instead gathers real sensor readings under those
            ' trigger settings.
            SyncLock Sync
                Dim rst = CheckChannel(hDevice, channel, True)
                If rst <> 1 Then Return rst
                If values Is Nothing OrElse count < 1 OrElse count > values.Length Then Return ERR_PARAM
                Dim source = If(SimulatedValues Is Nothing OrElse SimulatedValues.Length = 0, {0.0}, SimulatedValues)
                For i = 0 To count - 1
                    values(i) = source(i Mod source.Length)
                Next
                Captured = count
                Return 1
            End SyncLock
        End Function

        ' The count is kept per controller; the channel is only range-checked.
        Public Shared Function LE_GetCapturedPoints(ByRef count As Integer, hDevice As Integer, channel As Integer) As Integer
            SyncLock Sync
                Dim rst = CheckChannel(hDevice, channel, False)
                If rst = 1 Then count = Captured
                Return rst
            End SyncLock
        End Function

        ''' <summary>
        ''' Only validates the handle and channel, since no acquisition runs in this stub to be
        ''' stopped, unlike the library.
        ''' </summary>
        Public Shared Function LE_StopGetPoints(hDevice As Integer, channel As Integer) As Integer
            SyncLock Sync
                Return CheckChannel(hDevice, channel, False)
            End SyncLock
        End Function

        Private Shared Function Check(hDevice As Integer) As Integer
            If Not Initialised Then Return ERR_NOT_INIT
            If hDevice <> Handle Then Return ERR_HANDLE
            If Not Opened Then Return ERR_NOT_OPEN
            Return 1
        End Function

        Private Shared Function CheckChannel(hDevice As Integer, channel As Integer, mustBeEnabled As Boolean) As Integer
            Dim rst = Check(hDevice)
            If rst <> 1 Then Return rst
            If channel < 1 OrElse channel > ChannelCount OrElse (mustBeEnabled AndAlso Not Enabled(channel)) Then Return ERR_CHANNEL
            Return 1
        End Function

        ' Channel 0 stands for a device-level file.
        Private Shared Function CheckFile(fileName As StringBuilder, hDevice As Integer, channel As Integer) As Integer
            Dim rst = Check(hDevice)
            If rst <> 1 Then Return rst
            If channel <> 0 AndAlso (channel < 1 OrElse channel > ChannelCount) Then Return ERR_CHANNEL
            If fileName Is Nothing OrElse Not File.Exists(fileName.ToString()) Then Return ERR_NO_FILE
            Return 1
        End Function
    End Class
End Namespace
