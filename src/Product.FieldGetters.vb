' Each public getter reads one column of a row in the prescription table of ProductDataSet and
' hands it back as a string, turning DBNull into an empty string. The parameterless getters choose
' the row from the current value of PLC.DT(Addr).S. The overloads taking ID use that row index
' directly and return Config.OutRang for any ID of 1000 or more, without touching the table. Two
' private helpers go the other way: they build comma-separated text from the first DTSaveNum
' values of PLC.DT and from HRSaveNum values of PLC.HR. Non-null values are returned through
' implicit conversion to String, which needs Option Strict Off.
Partial Public Class Product
    Inherits System.Windows.Forms.UserControl
    ''' <summary>
    ''' The row index is read from PLC.DT(Addr).S twice, once for the null test and once for the
    ''' return, so both reads see the same row only if that value stays unchanged between them. No
    ''' range check is made on this index.
    ''' </summary>
    Function GetName() As String
        If ProductDataSet.prescription.Rows(PLC.DT(Addr).S)("Name") Is DBNull.Value Then
            Return ""
        End If
        Return ProductDataSet.prescription.Rows(PLC.DT(Addr).S)("Name")
    End Function
    ''' <summary>
    ''' Same pattern as GetName, and the same rules hold for every parameterless getter through
    ''' GetDJ8.
    ''' </summary>
    Function GetLoadTime() As String
        If ProductDataSet.prescription.Rows(PLC.DT(Addr).S)("LoadTime") Is DBNull.Value Then
            Return ""
        End If
        Return ProductDataSet.prescription.Rows(PLC.DT(Addr).S)("LoadTime")
    End Function
    ''' <summary>
    ''' The column read is SaveDate, not SaveTime.
    ''' </summary>
    Function GetSaveTime() As String
        If ProductDataSet.prescription.Rows(PLC.DT(Addr).S)("SaveDate") Is DBNull.Value Then
            Return ""
        End If
        Return ProductDataSet.prescription.Rows(PLC.DT(Addr).S)("SaveDate")
    End Function
    Function GetDT() As String
        If ProductDataSet.prescription.Rows(PLC.DT(Addr).S)("DT_Data") Is DBNull.Value Then
            Return ""
        End If
        Return ProductDataSet.prescription.Rows(PLC.DT(Addr).S)("DT_Data")
    End Function
    Function GetHR() As String
        If ProductDataSet.prescription.Rows(PLC.DT(Addr).S)("HR_Data") Is DBNull.Value Then
            Return ""
        End If
        Return ProductDataSet.prescription.Rows(PLC.DT(Addr).S)("HR_Data")
    End Function
    ''' <summary>
    ''' DJ1 to DJ8 each read the column of the same name.
    ''' </summary>
    Function GetDJ1() As String
        If ProductDataSet.prescription.Rows(PLC.DT(Addr).S)("DJ1") Is DBNull.Value Then
            Return ""
        End If
        Return ProductDataSet.prescription.Rows(PLC.DT(Addr).S)("DJ1")
    End Function
    Function GetDJ2() As String
        If ProductDataSet.prescription.Rows(PLC.DT(Addr).S)("DJ2") Is DBNull.Value Then
            Return ""
        End If
        Return ProductDataSet.prescription.Rows(PLC.DT(Addr).S)("DJ2")
    End Function
    Function GetDJ3() As String
        If ProductDataSet.prescription.Rows(PLC.DT(Addr).S)("DJ3") Is DBNull.Value Then
            Return ""
        End If
        Return ProductDataSet.prescription.Rows(PLC.DT(Addr).S)("DJ3")
    End Function
    Function GetDJ4() As String
        If ProductDataSet.prescription.Rows(PLC.DT(Addr).S)("DJ4") Is DBNull.Value Then
            Return ""
        End If
        Return ProductDataSet.prescription.Rows(PLC.DT(Addr).S)("DJ4")
    End Function
    Function GetDJ5() As String
        If ProductDataSet.prescription.Rows(PLC.DT(Addr).S)("DJ5") Is DBNull.Value Then
            Return ""
        End If
        Return ProductDataSet.prescription.Rows(PLC.DT(Addr).S)("DJ5")
    End Function
    Function GetDJ6() As String
        If ProductDataSet.prescription.Rows(PLC.DT(Addr).S)("DJ6") Is DBNull.Value Then
            Return ""
        End If
        Return ProductDataSet.prescription.Rows(PLC.DT(Addr).S)("DJ6")
    End Function
    Function GetDJ7() As String
        If ProductDataSet.prescription.Rows(PLC.DT(Addr).S)("DJ7") Is DBNull.Value Then
            Return ""
        End If
        Return ProductDataSet.prescription.Rows(PLC.DT(Addr).S)("DJ7")
    End Function
    Function GetDJ8() As String
        If ProductDataSet.prescription.Rows(PLC.DT(Addr).S)("DJ8") Is DBNull.Value Then
            Return ""
        End If
        Return ProductDataSet.prescription.Rows(PLC.DT(Addr).S)("DJ8")
    End Function
    ''' <summary>
    ''' ID is unsigned, so only the upper bound needs a test: 0 to 999 reach the table, and 1000
    ''' returns Config.OutRang. The guard does not compare against Rows.Count, so an ID below 1000
    ''' still needs a matching row to exist.
    ''' </summary>
    Function GetProductID(ID As UInt16) As String
        If ID >= 1000 Then
            Return Config.OutRang
        End If
        ' ProductID has no parameterless getter; it is read only through an explicit row index.
        If ProductDataSet.prescription.Rows(ID)("ProductID") Is DBNull.Value Then
            Return ""
        End If
        Return ProductDataSet.prescription.Rows(ID)("ProductID")
    End Function
    ''' <summary>
    ''' This differs from GetName() only in taking the row from ID and in the 1000 guard. Every ID
    ''' overload below follows the same shape.
    ''' </summary>
    Function GetName(ID As UInt16) As String
        If ID >= 1000 Then
            Return Config.OutRang
        End If
        If ProductDataSet.prescription.Rows(ID)("Name") Is DBNull.Value Then
            Return ""
        End If
        Return ProductDataSet.prescription.Rows(ID)("Name")
    End Function
    Function GetLoadTime(ID As UInt16) As String
        If ID >= 1000 Then
            Return Config.OutRang
        End If
        If ProductDataSet.prescription.Rows(ID)("LoadTime") Is DBNull.Value Then
            Return ""
        End If
        Return ProductDataSet.prescription.Rows(ID)("LoadTime")
    End Function
    Function GetSaveTime(ID As UInt16) As String
        If ID >= 1000 Then
            Return Config.OutRang
        End If
        If ProductDataSet.prescription.Rows(ID)("SaveDate") Is DBNull.Value Then
            Return ""
        End If
        Return ProductDataSet.prescription.Rows(ID)("SaveDate")
    End Function
    Function GetDT(ID As UInt16) As String
        If ID >= 1000 Then
            Return Config.OutRang
        End If
        If ProductDataSet.prescription.Rows(ID)("DT_Data") Is DBNull.Value Then
            Return ""
        End If
        Return ProductDataSet.prescription.Rows(ID)("DT_Data")
    End Function
    Function GetHR(ID As UInt16) As String
        If ID >= 1000 Then
            Return Config.OutRang
        End If
        If ProductDataSet.prescription.Rows(ID)("HR_Data") Is DBNull.Value Then
            Return ""
        End If
        Return ProductDataSet.prescription.Rows(ID)("HR_Data")
    End Function
    Function GetDJ1(ID As UInt16) As String
        If ID >= 1000 Then
            Return Config.OutRang
        End If
        If ProductDataSet.prescription.Rows(ID)("DJ1") Is DBNull.Value Then
            Return ""
        End If
        Return ProductDataSet.prescription.Rows(ID)("DJ1")
    End Function
    Function GetDJ2(ID As UInt16) As String
        If ID >= 1000 Then
            Return Config.OutRang
        End If
        If ProductDataSet.prescription.Rows(ID)("DJ2") Is DBNull.Value Then
            Return ""
        End If
        Return ProductDataSet.prescription.Rows(ID)("DJ2")
    End Function
    Function GetDJ3(ID As UInt16) As String
        If ID >= 1000 Then
            Return Config.OutRang
        End If
        If ProductDataSet.prescription.Rows(ID)("DJ3") Is DBNull.Value Then
            Return ""
        End If
        Return ProductDataSet.prescription.Rows(ID)("DJ3")
    End Function
    Function GetDJ4(ID As UInt16) As String
        If ID >= 1000 Then
            Return Config.OutRang
        End If
        If ProductDataSet.prescription.Rows(ID)("DJ4") Is DBNull.Value Then
            Return ""
        End If
        Return ProductDataSet.prescription.Rows(ID)("DJ4")
    End Function
    Function GetDJ5(ID As UInt16) As String
        If ID >= 1000 Then
            Return Config.OutRang
        End If
        If ProductDataSet.prescription.Rows(ID)("DJ5") Is DBNull.Value Then
            Return ""
        End If
        Return ProductDataSet.prescription.Rows(ID)("DJ5")
    End Function
    Function GetDJ6(ID As UInt16) As String
        If ID >= 1000 Then
            Return Config.OutRang
        End If
        If ProductDataSet.prescription.Rows(ID)("DJ6") Is DBNull.Value Then
            Return ""
        End If
        Return ProductDataSet.prescription.Rows(ID)("DJ6")
    End Function
    Function GetDJ7(ID As UInt16) As String
        If ID >= 1000 Then
            Return Config.OutRang
        End If
        If ProductDataSet.prescription.Rows(ID)("DJ7") Is DBNull.Value Then
            Return ""
        End If
        Return ProductDataSet.prescription.Rows(ID)("DJ7")
    End Function
    Function GetDJ8(ID As UInt16) As String
        If ID >= 1000 Then
            Return Config.OutRang
        End If
        If ProductDataSet.prescription.Rows(ID)("DJ8") Is DBNull.Value Then
            Return ""
        End If
        Return ProductDataSet.prescription.Rows(ID)("DJ8")
    End Function
    ''' <summary>
    ''' DT values are taken from index 0 upward, one per position. For example, with DTSaveNum = 3
    ''' and S values 5, 7.6, 2, the result is "5,8,2". CInt rounds half to even, so 2.5 gives 2. If
    ''' DTSaveNum is 0, the loop never runs and the result is "".
    ''' </summary>
    Private Function Prescription_SaveDT() As String
        Dim Outs As String = ""
        For i As Integer = 0 To DTSaveNum - 1
            ' Treating the first item apart keeps a comma from being put before it.
            If i = 0 Then
                ' CInt throws OverflowException for a value outside the Integer range, and that
                ' exception leaves this function unhandled.
                Outs = CStr(CInt(PLC.DT(i).S))
            Else
                Outs = Outs & "," & CStr(CInt(PLC.DT(i).S))
            End If
        Next
        Return Outs
    End Function
    ''' <summary>
    ''' Unlike the DT helper, this one reads HR at BaseStructure.CHData.No_To_Addr(i) rather than at
    ''' i. Numbers 0 to HRSaveNum-1 are turned into addresses first, and the output order follows i,
    ''' not the address.
    ''' </summary>
    Private Function Prescription_SaveHR() As String
        Dim Outs As String = ""
        For i As Integer = 0 To HRSaveNum - 1
            If i = 0 Then
                ' The same CInt rounding and overflow rules as in Prescription_SaveDT apply to
                ' each HR value.
                Outs = CStr(CInt(PLC.HR(BaseStructure.CHData.No_To_Addr(i))))
            Else
                Outs = Outs & "," & CStr(CInt(PLC.HR(BaseStructure.CHData.No_To_Addr(i))))
            End If
        Next
        Return Outs
    End Function
End Class
