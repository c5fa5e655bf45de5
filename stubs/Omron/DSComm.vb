' Stand-in for the Omron displacement sensor SDK (Omron.Cxap.Modules.DisplacementSensorSDK.DSComm)
' and one simulated NX5 sensor: Open/Close keep a connected state, settings are kept in a
' dictionary, and the measurement, judgement and storage values are those a test puts into the
' Shared dictionaries below (0 when nothing is set). Return codes: 0 OK, 1 communication error,
' 2 parameter error.
Namespace Omron.Cxap.Modules.DisplacementSensorSDK
    Public Delegate Sub DisConnectDelegate()

    Public Class DSComm
        Public Enum Version
            NX5_SERIES
        End Enum
        Public Enum Flag
            OFF = 0
            [ON] = 1
        End Enum
        Public Enum Data
            IP_ADDRESS
            TRIGGER_MODE
        End Enum
        Public Enum Bank
            TASK_PARAMETERS
            SNESOR_PARAMETERS
        End Enum
        Public Enum Task
            TASK1
            TASK2
            TASK3
            TASK4
        End Enum
        Public Enum Out
            OUT1
            OUT2
            OUT3
            OUT4
        End Enum
        Public Class DataOffset
            Public Enum TASK_PARAMETERS
                SAMPLING_TIME
            End Enum
            Public Enum SENSOR_PARAMETERS
                MEASUREMENT_ITEM
            End Enum
        End Class

        Private Const OK As Integer = 0, ERR_COMMUNICATION As Integer = 1, ERR_PARAM As Integer = 2

        ' The simulated sensor, shared by every DSComm instance.
        Public Shared ReadOnly MeasurementValues As New Dictionary(Of Task, Integer())
        Public Shared ReadOnly JudgementValues As New Dictionary(Of Task, Integer())
        Public Shared ReadOnly StorageValues As New Dictionary(Of Out, Integer())
        Private Shared ReadOnly Settings As New Dictionary(Of String, Integer) From {
            {"Data." & Data.IP_ADDRESS.ToString(), BitConverter.ToInt32(New Byte() {192, 168, 250, 50}, 0)}}
        Private Shared StorageCount As Integer

        Private Connected As Boolean

        Public Sub New(ver As Version)
        End Sub

        ''' <summary>
        ''' Open only checks that four address bytes were given and marks this instance connected;
        ''' it keeps no reference to the disConnect delegate and never calls it. The SDK instead
        ''' opens a link to the sensor at that address.
        ''' </summary>
        Public Function Open(ipAddress As Byte(), disConnect As DisConnectDelegate) As Integer
            If ipAddress Is Nothing OrElse ipAddress.Length <> 4 Then Return ERR_PARAM
            Connected = True
            Return OK
        End Function

        Public Function Close() As Integer
            If Not Connected Then Return ERR_COMMUNICATION
            Connected = False
            Return OK
        End Function

        ''' <summary>
        ''' The cycle and the flag are only checked here, and only count is kept, to trim later
        ''' GetStorageData results; on the sensor the cycle sets the sampling of the stored data.
        ''' </summary>
        Public Function StartStorage(cycle As Integer, count As Integer, flag As Boolean) As Integer
            If Not Connected Then Return ERR_COMMUNICATION
            If cycle < 1 OrElse count < 1 Then Return ERR_PARAM
            StorageCount = count
            Return OK
        End Function

        Public Function StopStorage() As Integer
            If Not Connected Then Return ERR_COMMUNICATION
            Return OK
        End Function

        Public Function GetStorageData(ch As Out, ByRef data As Integer()) As Integer
            If Not Connected Then Return ERR_COMMUNICATION
            Dim held As Integer() = Nothing
            If Not StorageValues.TryGetValue(ch, held) Then held = New Integer() {}
            data = held.Take(StorageCount).ToArray()
            Return OK
        End Function

        Public Function GetMeasurementValue(tsk As Task, ByRef data As Integer()) As Integer
            Return Held(MeasurementValues, tsk, data)
        End Function

        Public Function GetJudgementValue(tsk As Task, ByRef data As Integer()) As Integer
            Return Held(JudgementValues, tsk, data)
        End Function

        Private Function Held(values As Dictionary(Of Task, Integer()), tsk As Task, ByRef data As Integer()) As Integer
            If Not Connected Then Return ERR_COMMUNICATION
            Dim v As Integer() = Nothing
            data = If(values.TryGetValue(tsk, v), CType(v.Clone(), Integer()), New Integer() {0})
            Return OK
        End Function

        Public Function Timing(state As Flag) As Integer
            If Not Connected Then Return ERR_COMMUNICATION
            Return OK
        End Function

        Public Function GetSystemData(item As Data, ByRef value As Integer) As Integer
            Return GetSetting("Data." & item.ToString(), value)
        End Function

        Public Function SetSystemData(item As Data, value As Integer) As Integer
            Return SetSetting("Data." & item.ToString(), value)
        End Function

        Public Function GetBankData(bank As Bank, offset As Integer, ByRef value As Integer) As Integer
            Return GetSetting(bank.ToString() & "." & offset, value)
        End Function

        Public Function SetBankData(bank As Bank, offset As Integer, value As Integer) As Integer
            Return SetSetting(bank.ToString() & "." & offset, value)
        End Function

        ''' <summary>
        ''' SaveSettings writes nothing, and the settings dictionary lasts only as long as the
        ''' process; on the sensor, saved settings survive a restart.
        ''' </summary>
        Public Function SaveSettings() As Integer
            Return If(Connected, OK, ERR_COMMUNICATION)
        End Function

        Private Function GetSetting(key As String, ByRef value As Integer) As Integer
            If Not Connected Then Return ERR_COMMUNICATION
            SyncLock Settings
                If Not Settings.TryGetValue(key, value) Then value = 0
            End SyncLock
            Return OK
        End Function

        Private Function SetSetting(key As String, value As Integer) As Integer
            If Not Connected Then Return ERR_COMMUNICATION
            SyncLock Settings
                Settings(key) = value
            End SyncLock
            Return OK
        End Function
    End Class
End Namespace
