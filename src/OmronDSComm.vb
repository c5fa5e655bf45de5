' Wraps a single displacement-sensor SDK connection so the rest of the program gets Return_value
' codes instead of exceptions. Open splits the stored dotted address into four bytes, closes any
' earlier SDK instance, creates a new one and opens it. Every other method forwards to that
' instance and casts the SDK's numeric result straight to Return_value. Each method except the
' constructor holds OmronSL for its whole body, so calls from different threads run one at a time,
' and any exception raised inside is turned into ERR_COMMUNICATION. Calls made before Open has
' created an instance return ERR_COMMUNICATION without touching the SDK.
Imports System.Threading

Public Class OmronDSComm
    ''' <summary>
    ''' OK is 0 and the other members count up from 1 to 4 implicitly; SDK results are cast
    ''' numerically into this type, so a code outside 0 to 4 passes through as an undeclared value
    ''' rather than raising an error.
    ''' </summary>
    Enum Return_value
        OK = 0
        ERR_COMMUNICATION
        ERR_PARAM
        ERR_TIME_OUT
        ERR_APPLICATION
    End Enum
    ''' <summary>
    ''' Nothing until the first Open assigns it; Close leaves it assigned, so calls made after Close
    ''' still reach the closed instance and return whatever it reports.
    ''' </summary>
    Private DSComm As Omron.Cxap.Modules.DisplacementSensorSDK.DSComm
    Private ReadOnly myDisConnectDelegate As Omron.Cxap.Modules.DisplacementSensorSDK.DisConnectDelegate
    ''' <summary>
    ''' Fixed at construction and parsed again on every Open; the SetIPAddress methods change the
    ''' device setting only and leave this field as it was.
    ''' </summary>
    Private ReadOnly ipAddress As String
    ''' <summary>
    ''' Shared gate for every method. SpinLock is not reentrant, so no method here calls another of
    ''' them while holding it, and new code must keep it that way.
    ''' </summary>
    Public OmronSL As SpinLock
    Sub New(Optional ByVal ipAddress As String = "192.168.250.50")
        Me.ipAddress = ipAddress
    End Sub
    Public Function Open() As Return_value
        ' One byte per dotted part, in the order they are written.
        Dim array As Byte() = New Byte(3) {}
        Dim ipdizi As String() = Me.ipAddress.Split(".")
        Dim lockTaken As Boolean = False
        Try
            ' The lock is taken before validation, so the ERR_PARAM return below also leaves
            ' through Finally, which releases the lock only when lockTaken shows it was acquired.
            OmronSL.Enter(lockTaken)
            ' For example, a string with three dot-separated parts gives three elements and
            ' returns ERR_PARAM before any SDK object is touched.
            If ipdizi.Length <> 4 Then Return Return_value.ERR_PARAM 'Not a valid IP address
            ' CByte throws for a part that is not a number or lies outside 0 to 255, such as 300;
            ' the Catch then reports ERR_COMMUNICATION, not ERR_PARAM.
            array(0) = CByte(ipdizi(0))
            array(1) = CByte(ipdizi(1))
            array(2) = CByte(ipdizi(2))
            array(3) = CByte(ipdizi(3))
            ' Every call closes any earlier SDK instance, then creates a new one and assigns it to DSComm.
            If Not IsNothing(DSComm) Then
                ' Errors from closing the old instance are swallowed so that a broken connection
                ' cannot block the reconnect.
                Try
                    DSComm.Close()
                Catch
                End Try
            End If
            ' The new instance is stored before its own Open runs, so even when that Open fails
            ' DSComm is no longer Nothing, and later calls go to the SDK instead of returning
            ' early.
            DSComm = New Omron.Cxap.Modules.DisplacementSensorSDK.DSComm(Omron.Cxap.Modules.DisplacementSensorSDK.DSComm.Version.NX5_SERIES)
            ' Whatever number the SDK returns is passed back unchanged through the cast.
            Return CType(DSComm.Open(array, myDisConnectDelegate), Return_value)
        Catch ex As Exception
            Return Return_value.ERR_COMMUNICATION
        Finally
            If lockTaken Then
                OmronSL.Exit()
            End If
        End Try
    End Function
    ''' <summary>
    ''' Closes the current instance but keeps the reference, so a later Open calls Close on it again
    ''' inside its swallowed Try.
    ''' </summary>
    Public Function Close() As Return_value
        Dim lockTaken As Boolean = False
        Try
            OmronSL.Enter(lockTaken)
            If Not IsNothing(DSComm) Then
                Return CType(DSComm.Close(), Return_value)
            Else
                Return Return_value.ERR_COMMUNICATION
            End If
        Catch ex As Exception
            Return Return_value.ERR_COMMUNICATION
        Finally
            If lockTaken Then
                OmronSL.Exit()
            End If
        End Try
    End Function
    ''' <summary>
    ''' cycle and count go to the SDK unchecked, with the third argument fixed to True; any range
    ''' errors are left for the SDK to report.
    ''' </summary>
    Public Function StartStorage(ByVal cycle As Integer, ByVal count As Integer) As Return_value
        Dim lockTaken As Boolean = False
        Try
            OmronSL.Enter(lockTaken)
            If Not IsNothing(DSComm) Then
                Return CType(DSComm.StartStorage(cycle, count, True), Return_value)
            Else
                Return Return_value.ERR_COMMUNICATION
            End If
        Catch ex As Exception
            Return Return_value.ERR_COMMUNICATION
        Finally
            If lockTaken Then
                OmronSL.Exit()
            End If
        End Try
    End Function
    Public Function StopStorage() As Return_value
        Dim lockTaken As Boolean = False
        Try
            OmronSL.Enter(lockTaken)
            If Not IsNothing(DSComm) Then
                Return CType(DSComm.StopStorage(), Return_value)
            Else
                Return Return_value.ERR_COMMUNICATION
            End If
        Catch ex As Exception
            Return Return_value.ERR_COMMUNICATION
        Finally
            If lockTaken Then
                OmronSL.Exit()
            End If
        End Try
    End Function
    ''' <summary>
    ''' data is ByRef so the SDK can hand back a filled array; when the result is not OK, callers
    ''' should not rely on its contents.
    ''' </summary>
    Public Function GetStorageData(ByVal CH As Omron.Cxap.Modules.DisplacementSensorSDK.DSComm.Out, ByRef data As Integer()) As Return_value
        Dim lockTaken As Boolean = False
        Try
            OmronSL.Enter(lockTaken)
            If Not IsNothing(DSComm) Then
                Return CType(DSComm.GetStorageData(CH, data), Return_value)
            Else
                Return Return_value.ERR_COMMUNICATION
            End If
        Catch ex As Exception
            Return Return_value.ERR_COMMUNICATION
        Finally
            If lockTaken Then
                OmronSL.Exit()
            End If
        End Try
    End Function
    ''' <summary>
    ''' Same locking and result pattern as GetStorageData, but the values are selected by task
    ''' instead of by output channel.
    ''' </summary>
    Public Function GetMeasurementValue(ByVal Task As Omron.Cxap.Modules.DisplacementSensorSDK.DSComm.Task, ByRef data As Integer()) As Return_value
        Dim lockTaken As Boolean = False
        Try
            OmronSL.Enter(lockTaken)
            If Not IsNothing(DSComm) Then
                Return CType(DSComm.GetMeasurementValue(Task, data), Return_value)
            Else
                Return Return_value.ERR_COMMUNICATION
            End If
        Catch ex As Exception
            Return Return_value.ERR_COMMUNICATION
        Finally
            If lockTaken Then
                OmronSL.Exit()
            End If
        End Try
    End Function
    Public Function GetJudgementValue(ByVal Task As Omron.Cxap.Modules.DisplacementSensorSDK.DSComm.Task, ByRef data As Integer()) As Return_value
        Dim lockTaken As Boolean = False
        Try
            OmronSL.Enter(lockTaken)
            If Not IsNothing(DSComm) Then
                Return CType(DSComm.GetJudgementValue(Task, data), Return_value)
            Else
                Return Return_value.ERR_COMMUNICATION
            End If
        Catch ex As Exception
            Return Return_value.ERR_COMMUNICATION
        Finally
            If lockTaken Then
                OmronSL.Exit()
            End If
        End Try
    End Function
    Public Function Timing() As Return_value
        Dim lockTaken As Boolean = False
        Try
            OmronSL.Enter(lockTaken)
            If Not IsNothing(DSComm) Then
                ' Sends ON and then OFF within one locked call, so no other method can run between
                ' the two. OFF is sent only when ON returned OK; otherwise ON's code is returned.
                Dim ret = CType(DSComm.Timing(Omron.Cxap.Modules.DisplacementSensorSDK.DSComm.Flag.ON), Return_value)
                If ret = Return_value.OK Then
                    ret = CType(DSComm.Timing(Omron.Cxap.Modules.DisplacementSensorSDK.DSComm.Flag.OFF), Return_value)
                End If
                Return ret
            Else
                Return Return_value.ERR_COMMUNICATION
            End If
        Catch ex As Exception
            Return Return_value.ERR_COMMUNICATION
        Finally
            If lockTaken Then
                OmronSL.Exit()
            End If
        End Try
    End Function
    Public Function GetIPAddress(ByRef IPAddress As String) As Return_value
        ' Filled by the SDK through CalcItem.L and read back through CalcItem.By, elements 0 to 3
        ' in order.
        Dim CalcItem As BaseStructure.Bit32_Base
        Dim lockTaken As Boolean = False
        Try
            OmronSL.Enter(lockTaken)
            If Not IsNothing(DSComm) Then
                Dim ret = CType(DSComm.GetSystemData(Omron.Cxap.Modules.DisplacementSensorSDK.DSComm.Data.IP_ADDRESS, CalcItem.L), Return_value)
                ' The string is built from the four By elements whatever ret holds, so callers
                ' must check the returned code before using IPAddress.
                IPAddress = CStr(CalcItem.By(0)) & "." & CStr(CalcItem.By(1)) & "." & CStr(CalcItem.By(2)) & "." & CStr(CalcItem.By(3))
                Return ret
            Else
                Return Return_value.ERR_COMMUNICATION
            End If
        Catch ex As Exception
            Return Return_value.ERR_COMMUNICATION
        Finally
            If lockTaken Then
                OmronSL.Exit()
            End If
        End Try
    End Function
    ''' <summary>
    ''' This overload hands the SDK's integer back unchanged, with no conversion to dotted form.
    ''' </summary>
    Public Function GetIPAddress(ByRef IPAddress As Integer) As Return_value
        Dim lockTaken As Boolean = False
        Try
            OmronSL.Enter(lockTaken)
            If Not IsNothing(DSComm) Then
                Return CType(DSComm.GetSystemData(Omron.Cxap.Modules.DisplacementSensorSDK.DSComm.Data.IP_ADDRESS, IPAddress), Return_value)
            Else
                Return Return_value.ERR_COMMUNICATION
            End If
        Catch ex As Exception
            Return Return_value.ERR_COMMUNICATION
        Finally
            If lockTaken Then
                OmronSL.Exit()
            End If
        End Try
    End Function
    Public Function SetIPAddress(ByVal IPAddress As Integer) As Return_value
        Dim lockTaken As Boolean = False
        Try
            OmronSL.Enter(lockTaken)
            If Not IsNothing(DSComm) Then
                ' The new value is saved with SaveSettings only after the write returns OK; a
                ' failed write skips the save and returns the write's own code.
                Dim ret = CType(DSComm.SetSystemData(Omron.Cxap.Modules.DisplacementSensorSDK.DSComm.Data.IP_ADDRESS, IPAddress), Return_value)
                If ret = Return_value.OK Then
                    ret = CType(DSComm.SaveSettings(), Return_value)
                End If
                Return ret
            Else
                Return Return_value.ERR_COMMUNICATION
            End If
        Catch ex As Exception
            Return Return_value.ERR_COMMUNICATION
        Finally
            If lockTaken Then
                OmronSL.Exit()
            End If
        End Try
    End Function
    Public Function SetIPAddress(ByVal IPAddress As String) As Return_value
        Dim CalcItem As BaseStructure.Bit32_Base
        Dim lockTaken As Boolean = False
        Try
            OmronSL.Enter(lockTaken)
            If Not IsNothing(DSComm) Then
                ' The split happens only after the DSComm check, so with no instance even a
                ' malformed string returns ERR_COMMUNICATION rather than ERR_PARAM. A part that
                ' CByte cannot convert also ends as ERR_COMMUNICATION.
                Dim ipdizi As String() = IPAddress.Split(".")
                If ipdizi.Length <> 4 Then Return Return_value.ERR_PARAM
                CalcItem.By(0) = CByte(ipdizi(0))
                CalcItem.By(1) = CByte(ipdizi(1))
                CalcItem.By(2) = CByte(ipdizi(2))
                CalcItem.By(3) = CByte(ipdizi(3))
                ' CalcItem.L, carrying the four parts assigned above, is what reaches the SDK.
                Dim ret = CType(DSComm.SetSystemData(Omron.Cxap.Modules.DisplacementSensorSDK.DSComm.Data.IP_ADDRESS, CalcItem.L), Return_value)
                If ret = Return_value.OK Then
                    ret = CType(DSComm.SaveSettings(), Return_value)
                End If
                Return ret
            Else
                Return Return_value.ERR_COMMUNICATION
            End If
        Catch ex As Exception
            Return Return_value.ERR_COMMUNICATION
        Finally
            If lockTaken Then
                OmronSL.Exit()
            End If
        End Try
    End Function
    ''' <summary>
    ''' Reads the sampling time from the task parameter bank into cycle.
    ''' </summary>
    Public Function GetCycle(ByRef cycle As Integer) As Return_value
        Dim lockTaken As Boolean = False
        Try
            OmronSL.Enter(lockTaken)
            If Not IsNothing(DSComm) Then
                Return CType(DSComm.GetBankData(Omron.Cxap.Modules.DisplacementSensorSDK.DSComm.Bank.TASK_PARAMETERS, Omron.Cxap.Modules.DisplacementSensorSDK.DSComm.DataOffset.TASK_PARAMETERS.SAMPLING_TIME, cycle), Return_value)
            Else
                Return Return_value.ERR_COMMUNICATION
            End If
        Catch ex As Exception
            Return Return_value.ERR_COMMUNICATION
        Finally
            If lockTaken Then
                OmronSL.Exit()
            End If
        End Try
    End Function
    Public Function SetCycle(ByVal cycle As Integer) As Return_value
        Dim lockTaken As Boolean = False
        Try
            OmronSL.Enter(lockTaken)
            If Not IsNothing(DSComm) Then
                ' Same write-then-save order as SetIPAddress: SaveSettings runs only when the bank
                ' write returns OK, and a save failure replaces the OK.
                Dim ret = CType(DSComm.SetBankData(Omron.Cxap.Modules.DisplacementSensorSDK.DSComm.Bank.TASK_PARAMETERS, Omron.Cxap.Modules.DisplacementSensorSDK.DSComm.DataOffset.TASK_PARAMETERS.SAMPLING_TIME, cycle), Return_value)
                If ret = Return_value.OK Then
                    ret = CType(DSComm.SaveSettings(), Return_value)
                End If
                Return ret
            Else
                Return Return_value.ERR_COMMUNICATION
            End If
        Catch ex As Exception
            Return Return_value.ERR_COMMUNICATION
        Finally
            If lockTaken Then
                OmronSL.Exit()
            End If
        End Try
    End Function
    Public Function GetTriggerMode(ByRef mode As Integer) As Return_value
        Dim lockTaken As Boolean = False
        Try
            OmronSL.Enter(lockTaken)
            If Not IsNothing(DSComm) Then
                Return CType(DSComm.GetSystemData(Omron.Cxap.Modules.DisplacementSensorSDK.DSComm.Data.TRIGGER_MODE, mode), Return_value)
            Else
                Return Return_value.ERR_COMMUNICATION
            End If
        Catch ex As Exception
            Return Return_value.ERR_COMMUNICATION
        Finally
            If lockTaken Then
                OmronSL.Exit()
            End If
        End Try
    End Function
    ''' <summary>
    ''' No SaveSettings call follows this write, unlike SetCycle and the SetIPAddress overloads.
    ''' </summary>
    Public Function SetTriggerMode(ByRef mode As Integer) As Return_value
        Dim lockTaken As Boolean = False
        Try
            OmronSL.Enter(lockTaken)
            If Not IsNothing(DSComm) Then
                Return CType(DSComm.SetSystemData(Omron.Cxap.Modules.DisplacementSensorSDK.DSComm.Data.TRIGGER_MODE, mode), Return_value)
            Else
                Return Return_value.ERR_COMMUNICATION
            End If
        Catch ex As Exception
            Return Return_value.ERR_COMMUNICATION
        Finally
            If lockTaken Then
                OmronSL.Exit()
            End If
        End Try
    End Function
    ''' <summary>
    ''' Reads the measurement item from the bank the SDK names SNESOR_PARAMETERS.
    ''' </summary>
    Public Function GetMeasItem(ByRef item As Integer) As Return_value
        Dim lockTaken As Boolean = False
        Try
            OmronSL.Enter(lockTaken)
            If Not IsNothing(DSComm) Then
                Return CType(DSComm.GetBankData(Omron.Cxap.Modules.DisplacementSensorSDK.DSComm.Bank.SNESOR_PARAMETERS, Omron.Cxap.Modules.DisplacementSensorSDK.DSComm.DataOffset.SENSOR_PARAMETERS.MEASUREMENT_ITEM, item), Return_value)
            Else
                Return Return_value.ERR_COMMUNICATION
            End If
        Catch ex As Exception
            Return Return_value.ERR_COMMUNICATION
        Finally
            If lockTaken Then
                OmronSL.Exit()
            End If
        End Try
    End Function
    ''' <summary>
    ''' As with SetTriggerMode, SaveSettings is not called after the bank write, so only the write's
    ''' own code is returned.
    ''' </summary>
    Public Function SetMeasItem(ByVal item As Integer) As Return_value
        Dim lockTaken As Boolean = False
        Try
            OmronSL.Enter(lockTaken)
            If Not IsNothing(DSComm) Then
                Return CType(DSComm.SetBankData(Omron.Cxap.Modules.DisplacementSensorSDK.DSComm.Bank.SNESOR_PARAMETERS, Omron.Cxap.Modules.DisplacementSensorSDK.DSComm.DataOffset.SENSOR_PARAMETERS.MEASUREMENT_ITEM, item), Return_value)
            Else
                Return Return_value.ERR_COMMUNICATION
            End If
        Catch ex As Exception
            Return Return_value.ERR_COMMUNICATION
        Finally
            If lockTaken Then
                OmronSL.Exit()
            End If
        End Try
    End Function
End Class
