' Looks up the display remark for an address by querying Io_row records through the inherited
' _repository, matching both the address and a type code chosen from the Bit_Type. Each data
' branch runs the same steps. It fetches the matching rows and sorts them by Id. It then returns
' the lowest-Id row's English or Chinese text, depending on Language.SysLanguage. The two jog-axis
' types read a name from an INI file instead. Any exception shows a message box and yields an
' empty string.
Imports System.Data.SqlClient
Imports System.Linq.Expressions
Imports FreeSql

Partial Public Class Io_db
    Inherits Base_db(Of Io_row)

    ''' <summary>
    ''' Addr is a Double and is compared by exact equality inside the query, so the stored address
    ''' must hold the identical value for a row to match. Every path returns a string, never Nothing
    ''' from this method itself.
    ''' </summary>
    Public Function Remarks(ByVal Type As Bit_Type, Addr As Double) As String
        Try
            Dim list1 As List(Of Io_row)
            Select Case Type
                Case Bit_Type.X
                    ' .Result blocks the calling thread until the async query finishes, and Item1
                    ' of the returned tuple holds the row list. Sorting by Id happens after the
                    ' fetch, so it only orders the rows that came back.
                    list1 = _repository.GetListAsync(Of Io_row)(Function(s) s.Addr = Addr AndAlso s.Type = "X", 0, 50, False).Result.Item1.OrderBy(Function(q) q.Id).ToList()
                    If list1.Count > 0 Then
                        ' Only the 英文 member selects R_EN. Every other language value falls
                        ' through to R_CN.
                        If Language.SysLanguage = Language.LanguageEnum.英文 Then
                            Return list1(0).R_EN
                        End If
                        Return list1(0).R_CN
                    End If
                    ' No matching row gives an empty string rather than an error.
                    Return ""

                Case Bit_Type.Y
                    list1 = _repository.GetListAsync(Of Io_row)(Function(s) s.Addr = Addr AndAlso s.Type = "Y", 0, 50, False).Result.Item1.OrderBy(Function(q) q.Id).ToList()
                    If list1.Count > 0 Then
                        If Language.SysLanguage = Language.LanguageEnum.英文 Then
                            Return list1(0).R_EN
                        End If
                        Return list1(0).R_CN
                    End If
                    Return ""

                Case Bit_Type.R
                    list1 = _repository.GetListAsync(Of Io_row)(Function(s) s.Addr = Addr AndAlso s.Type = "R", 0, 50, False).Result.Item1.OrderBy(Function(q) q.Id).ToList()
                    If list1.Count > 0 Then
                        If Language.SysLanguage = Language.LanguageEnum.英文 Then
                            Return list1(0).R_EN
                        End If
                        Return list1(0).R_CN
                    End If
                    Return ""

                Case Bit_Type.HR
                    list1 = _repository.GetListAsync(Of Io_row)(Function(s) s.Addr = Addr AndAlso s.Type = "HR", 0, 50, False).Result.Item1.OrderBy(Function(q) q.Id).ToList()
                    If list1.Count > 0 Then
                        If Language.SysLanguage = Language.LanguageEnum.英文 Then
                            Return list1(0).R_EN
                        End If
                        Return list1(0).R_CN
                    End If
                    Return ""

                Case Bit_Type.S
                    list1 = _repository.GetListAsync(Of Io_row)(Function(s) s.Addr = Addr AndAlso s.Type = "S", 0, 50, False).Result.Item1.OrderBy(Function(q) q.Id).ToList()
                    If list1.Count > 0 Then
                        If Language.SysLanguage = Language.LanguageEnum.英文 Then
                            Return list1(0).R_EN
                        End If
                        Return list1(0).R_CN
                    End If
                    Return ""

                Case Bit_Type.L
                    list1 = _repository.GetListAsync(Of Io_row)(Function(s) s.Addr = Addr AndAlso s.Type = "L", 0, 50, False).Result.Item1.OrderBy(Function(q) q.Id).ToList()
                    If list1.Count > 0 Then
                        If Language.SysLanguage = Language.LanguageEnum.英文 Then
                            Return list1(0).R_EN
                        End If
                        Return list1(0).R_CN
                    End If
                    Return ""
                Case Bit_Type.DT
                    list1 = _repository.GetListAsync(Of Io_row)(Function(s) s.Addr = Addr AndAlso s.Type = "DT", 0, 50, False).Result.Item1.OrderBy(Function(q) q.Id).ToList()
                    If list1.Count > 0 Then
                        If Language.SysLanguage = Language.LanguageEnum.英文 Then
                            Return list1(0).R_EN
                        End If
                        Return list1(0).R_CN
                    End If
                    Return ""
                Case Bit_Type.LW
                    list1 = _repository.GetListAsync(Of Io_row)(Function(s) s.Addr = Addr AndAlso s.Type = "LW", 0, 50, False).Result.Item1.OrderBy(Function(q) q.Id).ToList()
                    If list1.Count > 0 Then
                        If Language.SysLanguage = Language.LanguageEnum.英文 Then
                            Return list1(0).R_EN
                        End If
                        Return list1(0).R_CN
                    End If
                    Return ""

                ' All four of these variants share the rows stored under type "T".
                Case Bit_Type.T, Bit_Type.TS, Bit_Type.TS1, Bit_Type.TE
                    list1 = _repository.GetListAsync(Of Io_row)(Function(s) s.Addr = Addr AndAlso s.Type = "T", 0, 50, False).Result.Item1.OrderBy(Function(q) q.Id).ToList()
                    If list1.Count > 0 Then
                        If Language.SysLanguage = Language.LanguageEnum.英文 Then
                            Return list1(0).R_EN
                        End If
                        Return list1(0).R_CN
                    End If
                    Return ""

                ' All three counter variants share the rows stored under type "CT".
                Case Bit_Type.CT, Bit_Type.CS, Bit_Type.CE
                    list1 = _repository.GetListAsync(Of Io_row)(Function(s) s.Addr = Addr AndAlso s.Type = "CT", 0, 50, False).Result.Item1.OrderBy(Function(q) q.Id).ToList()
                    If list1.Count > 0 Then
                        If Language.SysLanguage = Language.LanguageEnum.英文 Then
                            Return list1(0).R_EN
                        End If
                        Return list1(0).R_CN
                    End If
                    Return ""
                ' Both jog directions resolve to the same INI entry for a given address.
                Case Bit_Type.Axis_JOG_P, Bit_Type.Axis_JOG_N
                    ' Int floors the Double, so Addr 3.7 gives 3 and Addr -0.5 gives -1. That
                    ' number is appended to ICFPath_JOG_Point, and the result is passed with
                    ' "NAME" and "" to GetINI against the file at PLC.ConfigPath.
                    Return GetINI(ICFPath_JOG_Point & Int(Addr), "NAME", "", PLC.ConfigPath)
                ' Bit_Type values not listed above have no remark source and return an empty
                ' string.
                Case Else
                    Return ""
            End Select
        Catch ex As Exception
            ' The full exception text is shown in a modal box, which waits for the user before
            ' execution continues.
            MsgBox(ex.ToString())
        End Try
        ' Reached only after a caught exception, since every branch of the Select returns
        ' directly.
        Return ""
    End Function


End Class
