' Looks up the stored description text for one device point, chosen by bit type and address. For
' most types it asks the repository for Io_row records whose Addr equals the address and whose
' Type equals a code string, then returns the first row's E_EN or E_CN text depending on
' SysLanguage. Timer and counter variants share the "T" and "CT" codes. Jog axis types read their
' text from an INI file instead of the repository. Errors are shown in a message box, and an empty
' string is returned whenever nothing is found.
Imports System.Data.Common
Imports System.Net.Sockets

Partial Public Class Io_db
    Inherits Base_db(Of Io_row)

    ''' <summary>
    ''' Returns "" when no row matches, when Type is not handled below, or when any step throws. It
    ''' never returns Nothing from the lookup branches.
    ''' </summary>
    Public Function Explain(Type As Bit_Type, Addr As Double) As String
        Try
            Dim einfo As List(Of Io_row)

            ' Each case blocks on the async query through .Result, so Explain waits for the
            ' repository before returning.
            Select Case Type
                Case Bit_Type.X
                    ' Every row returned has the same Addr, so OrderBy keeps the repository's
                    ' order, because LINQ OrderBy is stable. For example, if two "X" rows exist at
                    ' address 12, the one the repository lists first supplies the text.
                    einfo = _repository.GetListAsync(Of Io_row)(Function(p) p.Addr = Addr AndAlso p.Type = "X", 0, 50, False, Nothing).Result.Item1.OrderBy(Function(p) p.Addr).ToList
                    If einfo.Count > 0 Then
                        ' Only LanguageEnum.英文 selects E_EN. Every other SysLanguage value,
                        ' including any added later, falls to E_CN.
                        Select Case SysLanguage
                            Case LanguageEnum.英文
                                Return einfo(0).E_EN
                            Case Else
                                Return einfo(0).E_CN
                        End Select
                    End If
                    ' No "X" row at this address gives an empty description rather than an error.
                    Return ""
                Case Bit_Type.Y
                    ' Same lookup as X, but with the "Y" code.
                    einfo = _repository.GetListAsync(Of Io_row)(Function(p) p.Addr = Addr AndAlso p.Type = "Y", 0, 50, False, Nothing).Result.Item1.OrderBy(Function(p) p.Addr).ToList
                    If einfo.Count > 0 Then
                        Select Case SysLanguage
                            Case LanguageEnum.英文
                                Return einfo(0).E_EN
                            Case Else
                                Return einfo(0).E_CN
                        End Select
                    End If
                    Return ""
                Case Bit_Type.R
                    ' Same lookup, with the "R" code.
                    einfo = _repository.GetListAsync(Of Io_row)(Function(p) p.Addr = Addr AndAlso p.Type = "R", 0, 50, False, Nothing).Result.Item1.OrderBy(Function(p) p.Addr).ToList
                    If einfo.Count > 0 Then
                        Select Case SysLanguage
                            Case LanguageEnum.英文
                                Return einfo(0).E_EN
                            Case Else
                                Return einfo(0).E_CN
                        End Select
                    End If
                    Return ""
                Case Bit_Type.HR
                    ' The "HR" code is two characters, so it must match the stored Type exactly.
                    einfo = _repository.GetListAsync(Of Io_row)(Function(p) p.Addr = Addr AndAlso p.Type = "HR", 0, 50, False, Nothing).Result.Item1.OrderBy(Function(p) p.Addr).ToList
                    If einfo.Count > 0 Then
                        Select Case SysLanguage
                            Case LanguageEnum.英文
                                Return einfo(0).E_EN
                            Case Else
                                Return einfo(0).E_CN
                        End Select
                    End If
                    Return ""
                Case Bit_Type.S
                    ' Same lookup, with the "S" code.
                    einfo = _repository.GetListAsync(Of Io_row)(Function(p) p.Addr = Addr AndAlso p.Type = "S", 0, 50, False, Nothing).Result.Item1.OrderBy(Function(p) p.Addr).ToList
                    If einfo.Count > 0 Then
                        Select Case SysLanguage
                            Case LanguageEnum.英文
                                Return einfo(0).E_EN
                            Case Else
                                Return einfo(0).E_CN
                        End Select
                    End If
                    Return ""
                Case Bit_Type.L
                    ' Same lookup, with the "L" code.
                    einfo = _repository.GetListAsync(Of Io_row)(Function(p) p.Addr = Addr AndAlso p.Type = "L", 0, 50, False, Nothing).Result.Item1.OrderBy(Function(p) p.Addr).ToList
                    If einfo.Count > 0 Then
                        Select Case SysLanguage
                            Case LanguageEnum.英文
                                Return einfo(0).E_EN
                            Case Else
                                Return einfo(0).E_CN
                        End Select
                    End If
                    Return ""
                Case Bit_Type.DT
                    ' Same lookup, with the "DT" code.
                    einfo = _repository.GetListAsync(Of Io_row)(Function(p) p.Addr = Addr AndAlso p.Type = "DT", 0, 50, False, Nothing).Result.Item1.OrderBy(Function(p) p.Addr).ToList
                    If einfo.Count > 0 Then
                        Select Case SysLanguage
                            Case LanguageEnum.英文
                                Return einfo(0).E_EN
                            Case Else
                                Return einfo(0).E_CN
                        End Select
                    End If
                    Return ""
                Case Bit_Type.LW
                    ' Same lookup, with the "LW" code.
                    einfo = _repository.GetListAsync(Of Io_row)(Function(p) p.Addr = Addr AndAlso p.Type = "LW", 0, 50, False, Nothing).Result.Item1.OrderBy(Function(p) p.Addr).ToList
                    If einfo.Count > 0 Then
                        Select Case SysLanguage
                            Case LanguageEnum.英文
                                Return einfo(0).E_EN
                            Case Else
                                Return einfo(0).E_CN
                        End Select
                    End If
                    Return ""
                ' TS, TS1 and TE all query the "T" code, so all four timer variants at one address
                ' show the same description.
                Case Bit_Type.T, Bit_Type.TS, Bit_Type.TS1, Bit_Type.TE      ' T点 定时器
                    einfo = _repository.GetListAsync(Of Io_row)(Function(p) p.Addr = Addr AndAlso p.Type = "T", 0, 50, False, Nothing).Result.Item1.OrderBy(Function(p) p.Addr).ToList

                    If einfo.Count > 0 Then
                        Select Case SysLanguage
                            Case LanguageEnum.英文
                                Return einfo(0).E_EN
                            Case Else
                                Return einfo(0).E_CN
                        End Select
                    End If
                    Return ""
                ' CS and CE reuse the "CT" rows, so the three counter variants share one text per
                ' address.
                Case Bit_Type.CT, Bit_Type.CS, Bit_Type.CE
                    einfo = _repository.GetListAsync(Of Io_row)(Function(p) p.Addr = Addr AndAlso p.Type = "CT", 0, 50, False, Nothing).Result.Item1.OrderBy(Function(p) p.Addr).ToList

                    If einfo.Count > 0 Then
                        Select Case SysLanguage
                            Case LanguageEnum.英文
                                Return einfo(0).E_EN
                            Case Else
                                Return einfo(0).E_CN
                        End Select
                    End If
                    Return ""
                Case Bit_Type.Axis_JOG_P, Bit_Type.Axis_JOG_N   'JOG面板特殊处理
                    ' VB Int floors the address, so 3.7 reads section "Jog3" and -1.5 reads
                    ' "Jog-2". Key "Co" is read from ConfigPath, with "" as the default.
                    Return GetINI("Jog" & Int(Addr), "Co", "", ConfigPath)
            End Select
        Catch ex As Exception
            ' The full exception text, including the stack trace, is shown, and control then falls
            ' through to the final empty return.
            MsgBox(ex.ToString)
        End Try
        ' Reached for any Bit_Type without a case above, and after a caught exception.
        Return ""
    End Function

End Class
