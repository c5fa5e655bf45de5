' Reads hardware, OS and network details from WMI through System.Management, and MAC addresses
' from the .NET network interface list. Each public function is independent, so they can be called
' in any order. Only GetIPAddress and GetMacAddress write back into the public fields IpAddress
' and MacAddress; the other fields are never assigned here. On any exception, string functions
' return the literal "Erorr" and array functions return Nothing, so callers should test for those
' values. When WMI returns several instances, some functions keep the last value and others stop
' at the first.
Imports System.Management
Imports System.Net
Imports System.Windows

''' <summary>
''' 获取计算机信息类
''' </summary>
Public Class ComputerInfo
    Public ComputerName As String
    Public CpuID As String
    Public DiskID As String
    ''' <summary>
    ''' Set by GetIPAddress and stays Nothing until that call succeeds.
    ''' </summary>
    Public IpAddress As String()
    Public LoginUserName As String
    ''' <summary>
    ''' Set by GetMacAddress and stays Nothing until that call succeeds.
    ''' </summary>
    Public MacAddress As String()
    Public SystemType As String
    Public TotalPhysicalMemory As String
    ''' <summary>
    ''' 2、获取CPU序列号
    ''' </summary>
    Public Function GetCpuID() As String
        Try
            Dim cpuInfo As String = ""
            Dim cimobject As ManagementClass = New ManagementClass("Win32_Processor")
            Using cimobject
            Dim moc = cimobject.GetInstances()
            Using moc
            ' Each pass overwrites cpuInfo, so on a multi-processor machine the last instance's
            ' ProcessorId wins. No instances gives "". A null ProcessorId throws on ToString and
            ' falls into the catch.
            For Each mo As ManagementObject In moc
                cpuInfo = mo.Properties("ProcessorId").Value.ToString()
            Next
            moc = Nothing
            cimobject = Nothing
            Return cpuInfo
            End Using
            End Using
        Catch
            Return "Erorr"
        End Try
    End Function
    ''' <summary>
    ''' 1、获取硬盘序列号
    ''' </summary>
    Public Function GetDiskID() As String
        Try
            Using searcher As ManagementObjectSearcher = New ManagementObjectSearcher("SELECT * FROM Win32_PhysicalMedia")
            Dim hardDisk As String = ""
            Using results = searcher.Get()
            ' Only the first physical media row is used, because of Exit For. Underscores are
            ' stripped, so "AB_12_CD" becomes "AB12CD".
            For Each mo As ManagementObject In results
                hardDisk = mo.Properties("SerialNumber").Value.ToString()
                hardDisk = hardDisk.Replace("_", "")
                Exit For
            Next
            End Using
            Return hardDisk
            End Using
        Catch
            Return "Erorr"
        End Try
    End Function
    ''' <summary>
    ''' 3、获取硬盘类型
    ''' </summary>
    Public Function GetDiskModel() As String
        Try
            Dim diskInfo As String = ""
            Dim cimobject As ManagementClass = New ManagementClass("Win32_DiskDrive")
            Dim moc = cimobject.GetInstances()
            ' With no Exit For, this returns the model of the last drive WMI enumerates, unlike
            ' GetDiskModel_1.
            For Each mo As ManagementObject In moc
                diskInfo = mo.Properties("Model").Value.ToString()
            Next
            moc = Nothing
            cimobject = Nothing
            Return diskInfo
        Catch
            Return "Erorr"
        End Try
    End Function
    ''' <summary>
    ''' 3、获取硬盘类型取第一个硬盘型号
    ''' </summary>
    Public Function GetDiskModel_1() As String
        Try
            Dim diskInfo As String = ""
            Dim cimobject As ManagementClass = New ManagementClass("Win32_DiskDrive")
            Dim moc = cimobject.GetInstances()
            ' Exit For keeps the model of the first enumerated drive.
            For Each mo As ManagementObject In moc
                diskInfo = mo.Properties("Model").Value.ToString()
                Exit For
            Next
            moc = Nothing
            cimobject = Nothing
            Return diskInfo
        Catch
            Return "Erorr"
        End Try
    End Function
    ''' <summary>
    ''' 获取主板序列号
    ''' </summary>
    Public Function GetmainboardID() As String
        Try
            Dim searcher As ManagementObjectSearcher = New ManagementObjectSearcher("SELECT * FROM Win32_Baseboard")
            Dim mainboard As String = ""
            ' Only the first baseboard's serial is kept, with underscores removed, the same way as
            ' in GetDiskID.
            For Each mo As ManagementObject In searcher.Get()
                mainboard = mo.Properties("SerialNumber").Value.ToString()
                mainboard = mainboard.Replace("_", "")
                Exit For
            Next
            Return mainboard
        Catch
            Return "Erorr"
        End Try
    End Function
    ''' <summary>
    ''' 获取IP地址
    ''' </summary>
    Public Function GetIPAddress() As String()
        Try
            Dim ipStr = New List(Of String)()
            Dim objMC As ManagementClass = New ManagementClass("Win32_NetworkAdapterConfiguration")
            Using objMC
            Dim objMOC = objMC.GetInstances()
            Using objMOC
            For Each objMO As ManagementObject In objMOC
                ' Adapters whose IPEnabled flag is false are skipped entirely.
                If CBool(objMO("IPEnabled")) Then
                    Dim addressList = CType(objMO.Properties("IPAddress").Value, Array)
                    ' Only element 0 of each adapter's IPAddress array is kept, so an adapter with
                    ' several addresses adds one entry. If the array is Nothing, GetValue throws
                    ' and the whole call returns Nothing, dropping adapters already collected.
                    ipStr.Add(addressList.GetValue(0).ToString())
                End If
            Next
            objMOC = Nothing
            objMC = Nothing
            ' Stores the result in the public field as well as returning it.
            IpAddress = ipStr.ToArray()
            Return IpAddress
            End Using
            End Using
        Catch
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' 获取MAC地址
    ''' </summary>
    Public Function GetMacAddress() As String()
        Try
            Dim macStr = New List(Of String)()
            Dim nics = Net.NetworkInformation.NetworkInterface.GetAllNetworkInterfaces()
            For i = 0 To nics.Length - 1
                Dim macAddress As String = nics(i).GetPhysicalAddress().ToString()
                ' Only 12-character hex strings, meaning 6-byte addresses, are formatted. Empty or
                ' other-length addresses are left out.
                If macAddress.Length = 12 Then
                    Dim temp As String = ""
                    ' Splits the string into six 2-character pairs joined by dashes. For example,
                    ' "001A2B3C4D5E" becomes "00-1A-2B-3C-4D-5E".
                    For j = 0 To 5
                        If j = 0 Then
                            temp &= macAddress.Substring(0, 2)
                        Else
                            temp &= "-" & macAddress.Substring(j * 2, 2)
                        End If
                    Next

                    macStr.Add(temp)
                End If
            Next

            Me.MacAddress = macStr.ToArray()
            Return Me.MacAddress
        Catch
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' 6、获取系统类型
    ''' </summary>
    Public Function GetSystemType() As String
        Try
            Dim st As String = ""
            Dim cimobject As ManagementClass = New ManagementClass("Win32_OperatingSystem")
            Dim moc = cimobject.GetInstances()
            For Each mo As ManagementObject In moc
                ' Returns the OSArchitecture text as WMI reports it, with no parsing.
                st = mo("OSArchitecture").ToString()
            Next
            moc = Nothing
            cimobject = Nothing
            Return st
        Catch
            Return "Erorr"
        End Try
    End Function
    ''' <summary>
    ''' 5、获取物理内存
    ''' </summary>
    Public Function GetTotalPhysicalMemory() As String
        Try
            Dim st As String = ""
            Dim cimobject As ManagementClass = New ManagementClass("Win32_OperatingSystem")
            Dim moc = cimobject.GetInstances()
            For Each mo As ManagementObject In moc
                ' TotalVisibleMemorySize is WMI's figure in kilobytes. It is returned as a raw
                ' string with no unit conversion.
                st = mo("TotalVisibleMemorySize").ToString()
            Next
            moc = Nothing
            cimobject = Nothing
            Return st
        Catch
            Return "Erorr"
        End Try
    End Function
    ''' <summary>
    ''' 8、获取登录用户名
    ''' </summary>
    Public Function GetUserName() As String
        Try
            Dim st As String = ""
            Dim cimobject As ManagementClass = New ManagementClass("Win32_OperatingSystem")
            Dim moc = cimobject.GetInstances()
            For Each mo As ManagementObject In moc
                ' A missing or null UserName value throws here, so the method returns "Erorr"
                ' instead of an empty string.
                st = mo("UserName").ToString()
            Next
            moc = Nothing
            cimobject = Nothing
            Return st
        Catch
            Return "Erorr"
        End Try
    End Function
End Class
