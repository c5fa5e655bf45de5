' Turns a data type and address into a readable description in the current UI language. Most data
' types are matched against Io_row records in the repository by a Type code and Addr, and the text
' of the lowest-Pos match is returned. The three axis types are read from the configuration INI
' file instead. Every failure path yields an empty string, so callers can display the result
' directly without checking it.
Option Explicit On
Imports System.Linq.Expressions
Imports Kintai.Repositories

Partial Public Class Io_db
    Inherits Base_db(Of Io_row)
    ''' <summary>
    ''' Returns "" when no record matches, when Type has no branch, or when anything throws. Callers
    ''' cannot tell these cases apart from a record whose stored text is empty.
    ''' </summary>
    Public Function Explain(ByVal Type As Data_Type, ByVal Addr As Integer) As String
        ' The Try covers every branch, including the INI read for axis types.
        Try
            Dim Result As List(Of Io_row)
            Select Case Type
                Case Data_Type.WX
                    ' GetListAsync is waited on by reading .Result, so the query runs
                    ' synchronously on the calling thread. Item1 is the list part of the returned
                    ' tuple, and the filter requires both the address and the code "X" to match.
                    Result = _repository.GetListAsync(Of Io_row)(Function(w As Io_row) w.Addr = Addr AndAlso w.Type = "X", 0, 50, False, Nothing).Result.Item1
                    ' Sorting happens in memory after the fetch, so Result(0) is the lowest-Pos
                    ' row among those returned. For example, rows with Pos 2 and Pos 0 for address
                    ' 5 yield the text of the Pos 0 row.
                    Result = Result.OrderBy(Function(x) x.Pos).ToList
                    If Result.Count > 0 Then
                        ' Only the English setting selects E_EN. Every other language value falls
                        ' to E_CN.
                        Select Case Language.SysLanguage
                            Case Language.LanguageEnum.英文
                                Return Result(0).E_EN
                            Case Else
                                Return Result(0).E_CN
                        End Select
                    End If
                    ' A missing row for this address means no description, not an error.
                    Return ""
                Case Data_Type.WY
                    ' This is the same lookup as WX with only the type code changed. Each branch
                    ' below repeats it with its own code.
                    Result = _repository.GetListAsync(Of Io_row)(Function(w As Io_row) w.Addr = Addr AndAlso w.Type = "Y", 0, 50, False, Nothing).Result.Item1
                    Result = Result.OrderBy(Function(x) x.Pos).ToList
                    If Result.Count > 0 Then
                        Select Case Language.SysLanguage
                            Case Language.LanguageEnum.英文
                                Return Result(0).E_EN
                            Case Else
                                Return Result(0).E_CN
                        End Select
                    End If
                    Return ""
                Case Data_Type.WR
                    Result = _repository.GetListAsync(Of Io_row)(Function(w As Io_row) w.Addr = Addr AndAlso w.Type = "R", 0, 50, False, Nothing).Result.Item1
                    Result = Result.OrderBy(Function(x) x.Pos).ToList
                    If Result.Count > 0 Then
                        Select Case Language.SysLanguage
                            Case Language.LanguageEnum.英文
                                Return Result(0).E_EN
                            Case Else
                                Return Result(0).E_CN
                        End Select
                    End If
                    Return ""
                Case Data_Type.WHR
                    ' Codes can be longer than one letter, so "HR" must equal the stored Type
                    ' exactly.
                    Result = _repository.GetListAsync(Of Io_row)(Function(w As Io_row) w.Addr = Addr AndAlso w.Type = "HR", 0, 50, False, Nothing).Result.Item1
                    Result = Result.OrderBy(Function(x) x.Pos).ToList
                    If Result.Count > 0 Then
                        Select Case Language.SysLanguage
                            Case Language.LanguageEnum.英文
                                Return Result(0).E_EN
                            Case Else
                                Return Result(0).E_CN
                        End Select
                    End If
                    Return ""
                Case Data_Type.WS
                    Result = _repository.GetListAsync(Of Io_row)(Function(w As Io_row) w.Addr = Addr AndAlso w.Type = "S", 0, 50, False, Nothing).Result.Item1
                    Result = Result.OrderBy(Function(x) x.Pos).ToList
                    If Result.Count > 0 Then
                        Select Case Language.SysLanguage
                            Case Language.LanguageEnum.英文
                                Return Result(0).E_EN
                            Case Else
                                Return Result(0).E_CN
                        End Select
                    End If
                    Return ""
                Case Data_Type.WL
                    Result = _repository.GetListAsync(Of Io_row)(Function(w As Io_row) w.Addr = Addr AndAlso w.Type = "L", 0, 50, False, Nothing).Result.Item1
                    Result = Result.OrderBy(Function(x) x.Pos).ToList
                    If Result.Count > 0 Then
                        Select Case Language.SysLanguage
                            Case Language.LanguageEnum.英文
                                Return Result(0).E_EN
                            Case Else
                                Return Result(0).E_CN
                        End Select
                    End If
                    Return ""
                Case Data_Type.DT
                    Result = _repository.GetListAsync(Of Io_row)(Function(w As Io_row) w.Addr = Addr AndAlso w.Type = "DT", 0, 50, False, Nothing).Result.Item1
                    Result = Result.OrderBy(Function(x) x.Pos).ToList
                    If Result.Count > 0 Then
                        Select Case Language.SysLanguage
                            Case Language.LanguageEnum.英文
                                Return Result(0).E_EN
                            Case Else
                                Return Result(0).E_CN
                        End Select
                    End If
                    Return ""
                Case Data_Type.LW
                    Result = _repository.GetListAsync(Of Io_row)(Function(w As Io_row) w.Addr = Addr AndAlso w.Type = "LW", 0, 50, False, Nothing).Result.Item1
                    Result = Result.OrderBy(Function(x) x.Pos).ToList
                    If Result.Count > 0 Then
                        Select Case Language.SysLanguage
                            Case Language.LanguageEnum.英文
                                Return Result(0).E_EN
                            Case Else
                                Return Result(0).E_CN
                        End Select
                    End If
                    Return ""
                ' A timer's set value and elapsed value share the one description stored under
                ' type "T". Counters do the same with "CT" below.
                Case Data_Type.T_SV, Data_Type.T_SV1, Data_Type.T_EV
                    Result = _repository.GetListAsync(Of Io_row)(Function(w As Io_row) w.Addr = Addr AndAlso w.Type = "T", 0, 50, False, Nothing).Result.Item1
                    Result = Result.OrderBy(Function(x) x.Pos).ToList
                    If Result.Count > 0 Then
                        Select Case Language.SysLanguage
                            Case Language.LanguageEnum.英文
                                Return Result(0).E_EN
                            Case Else
                                Return Result(0).E_CN
                        End Select
                    End If
                    Return ""
                ' Counter set and elapsed values both resolve to the single "CT" record, so they
                ' show identical text.
                Case Data_Type.C_SV, Data_Type.C_EV
                    Result = _repository.GetListAsync(Of Io_row)(Function(w As Io_row) w.Addr = Addr AndAlso w.Type = "CT", 0, 50, False, Nothing).Result.Item1
                    Result = Result.OrderBy(Function(x) x.Pos).ToList
                    If Result.Count > 0 Then
                        Select Case Language.SysLanguage
                            Case Language.LanguageEnum.英文
                                Return Result(0).E_EN
                            Case Else
                                Return Result(0).E_CN
                        End Select
                    End If
                    Return ""
                Case Data_Type.Axis_Position, Data_Type.Axis_Current_Speed, Data_Type.Axis_Encoder
                    ' Axis descriptions come from the INI file at PLC.ConfigPath rather than the
                    ' repository. The entry name is AxisName followed by the address, so address 3
                    ' reads the entry named AxisName & "3". The "" argument is the value returned
                    ' when that entry is missing.
                    Return GetINI(AxisName & Int(Addr), AxisParam, "", PLC.ConfigPath)
            End Select
            ' Reached only for Data_Type values that have no Case above.
            Return ""
        Catch ex As Exception
            ' Any exception, including one wrapped by .Result from the async query, is shown to
            ' the user in a message box and then swallowed. Explain itself therefore never throws.
            MsgBox(ex.ToString)
            Return ""
        End Try
    End Function

End Class
