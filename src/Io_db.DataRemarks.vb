' Finds the remark text for an I/O address of a given data type, in the current system language.
' For most data types it queries the repository for rows whose Addr and Type both match, takes the
' first row and returns its English or Chinese remark. Axis data types skip the repository and
' read the remark from an INI file at PLC.ConfigPath. Unmatched types, empty query results and any
' exception all give back an empty string, and an exception also shows a message box.
Option Strict Off

Imports System.Linq.Expressions
Imports Kintai.Repositories
Imports System.Data
Imports Microsoft.VisualBasic

Partial Public Class Io_db
    Inherits Base_db(Of Io_row)


#Region "衣框控制"

    ''' <summary>
    ''' Type decides two things: which stored type key the rows must match, and whether the remark
    ''' comes from the repository or from the INI file. Addr is compared exactly against each row's
    ''' Addr.
    ''' </summary>
    Public Function Remarks(Type As Data_Type, Addr As Integer) As String
        Try

            Select Case Type
                Case Data_Type.WX
                    ' The query asks for at most 50 rows starting at offset 0. It blocks on
                    ' .Result until the task finishes, and Item1 of the returned tuple is the row
                    ' list. Every row already has the same Addr, and OrderBy is stable, so the
                    ' sort keeps the repository's order and list(0) is the first row it returned.
                    Dim list As List(Of Io_row) = Me._repository.GetListAsync(Of Io_row)(Function(s) s.Addr = Addr AndAlso s.Type = HiddenStrings.StringTable.Lookup(6060), 0, 50, False, New Threading.CancellationToken).Result.Item1.OrderBy(Function(s) s.Addr).ToList
                    ' A missing row falls through to the empty string instead of indexing list(0),
                    ' which would throw.
                    If list.Count > 0 Then
                        ' Only the English setting selects R_EN. Every other LanguageEnum value
                        ' falls to R_CN.
                        Select Case Language.SysLanguage
                            Case Language.LanguageEnum.英文
                                Return list(0).R_EN
                            Case Else
                                Return list(0).R_CN
                        End Select
                    End If
                    ' An empty string here means no row for this address and type, not an empty
                    ' remark.
                    Return ""
                ' Each branch below repeats the WX lookup and differs only in the type key passed
                ' to Lookup.
                Case Data_Type.WY
                    Dim list As List(Of Io_row) = Me._repository.GetListAsync(Of Io_row)(Function(s) s.Addr = Addr AndAlso s.Type = HiddenStrings.StringTable.Lookup(6098), 0, 50, False, New Threading.CancellationToken).Result.Item1.OrderBy(Function(s) s.Addr).ToList
                    If list.Count > 0 Then
                        Select Case Language.SysLanguage
                            Case Language.LanguageEnum.英文
                                Return list(0).R_EN
                            Case Else
                                Return list(0).R_CN
                        End Select
                    End If
                    Return ""
                Case Data_Type.WR
                    Dim list As List(Of Io_row) = Me._repository.GetListAsync(Of Io_row)(Function(s) s.Addr = Addr AndAlso s.Type = HiddenStrings.StringTable.Lookup(13518), 0, 50, False, New Threading.CancellationToken).Result.Item1.OrderBy(Function(s) s.Addr).ToList
                    If list.Count > 0 Then
                        Select Case Language.SysLanguage
                            Case Language.LanguageEnum.英文
                                Return list(0).R_EN
                            Case Else
                                Return list(0).R_CN
                        End Select
                    End If
                    Return ""
                Case Data_Type.WHR
                    Dim list As List(Of Io_row) = Me._repository.GetListAsync(Of Io_row)(Function(s) s.Addr = Addr AndAlso s.Type = HiddenStrings.StringTable.Lookup(23020), 0, 50, False, New Threading.CancellationToken).Result.Item1.OrderBy(Function(s) s.Addr).ToList
                    If list.Count > 0 Then
                        Select Case Language.SysLanguage
                            Case Language.LanguageEnum.英文
                                Return list(0).R_EN
                            Case Else
                                Return list(0).R_CN
                        End Select
                    End If
                    Return ""
                Case Data_Type.WS
                    Dim list As List(Of Io_row) = Me._repository.GetListAsync(Of Io_row)(Function(s) s.Addr = Addr AndAlso s.Type = HiddenStrings.StringTable.Lookup(23034), 0, 50, False, New Threading.CancellationToken).Result.Item1.OrderBy(Function(s) s.Addr).ToList
                    If list.Count > 0 Then
                        Select Case Language.SysLanguage
                            Case Language.LanguageEnum.英文
                                Return list(0).R_EN
                            Case Else
                                Return list(0).R_CN
                        End Select
                    End If
                    Return ""
                Case Data_Type.WL
                    Dim list As List(Of Io_row) = Me._repository.GetListAsync(Of Io_row)(Function(s) s.Addr = Addr AndAlso s.Type = HiddenStrings.StringTable.Lookup(23040), 0, 50, False, New Threading.CancellationToken).Result.Item1.OrderBy(Function(s) s.Addr).ToList
                    If list.Count > 0 Then
                        Select Case Language.SysLanguage
                            Case Language.LanguageEnum.英文
                                Return list(0).R_EN
                            Case Else
                                Return list(0).R_CN
                        End Select
                    End If
                    Return ""
                Case Data_Type.DT
                    Dim list As List(Of Io_row) = Me._repository.GetListAsync(Of Io_row)(Function(s) s.Addr = Addr AndAlso s.Type = HiddenStrings.StringTable.Lookup(23012), 0, 50, False, New Threading.CancellationToken).Result.Item1.OrderBy(Function(s) s.Addr).ToList
                    If list.Count > 0 Then
                        Select Case Language.SysLanguage
                            Case Language.LanguageEnum.英文
                                Return list(0).R_EN
                            Case Else
                                Return list(0).R_CN
                        End Select
                    End If
                    Return ""
                Case Data_Type.LW
                    Dim list As List(Of Io_row) = Me._repository.GetListAsync(Of Io_row)(Function(s) s.Addr = Addr AndAlso s.Type = HiddenStrings.StringTable.Lookup(23046), 0, 50, False, New Threading.CancellationToken).Result.Item1.OrderBy(Function(s) s.Addr).ToList
                    If list.Count > 0 Then
                        Select Case Language.SysLanguage
                            Case Language.LanguageEnum.英文
                                Return list(0).R_EN
                            Case Else
                                Return list(0).R_CN
                        End Select
                    End If
                    Return ""
                ' T_EV and T_SV map to one stored key. For example, asking for either type at
                ' address 5 returns the same remark.
                Case Data_Type.T_EV, Data_Type.T_SV
                    Dim list As List(Of Io_row) = Me._repository.GetListAsync(Of Io_row)(Function(s) s.Addr = Addr AndAlso s.Type = HiddenStrings.StringTable.Lookup(23028), 0, 50, False, New Threading.CancellationToken).Result.Item1.OrderBy(Function(s) s.Addr).ToList
                    If list.Count > 0 Then
                        Select Case Language.SysLanguage
                            Case Language.LanguageEnum.英文
                                Return list(0).R_EN
                            Case Else
                                Return list(0).R_CN
                        End Select
                    End If
                    Return ""
                ' C_EV and C_SV likewise share one key, so they cannot carry different remarks for
                ' the same address.
                Case Data_Type.C_EV, Data_Type.C_SV
                    Dim list As List(Of Io_row) = Me._repository.GetListAsync(Of Io_row)(Function(s) s.Addr = Addr AndAlso s.Type = HiddenStrings.StringTable.Lookup(23004), 0, 50, False, New Threading.CancellationToken).Result.Item1.OrderBy(Function(s) s.Addr).ToList
                    If list.Count > 0 Then
                        Select Case Language.SysLanguage
                            Case Language.LanguageEnum.英文
                                Return list(0).R_EN
                            Case Else
                                Return list(0).R_CN
                        End Select
                    End If
                    Return ""
                ' None of the three axis types touches the repository, and all three share one INI
                ' entry per address. Position, encoder and current speed for an axis therefore
                ' always show the same remark.
                Case Data_Type.Axis_Position, Data_Type.Axis_Encoder, Data_Type.Axis_Current_Speed
                    ' The section name is a looked-up prefix followed by the address. Int leaves
                    ' an Integer unchanged, so address 3 yields the prefix plus "3". The key is
                    ' also looked up, and "" is the default when the entry is absent.
                    Return GetINI(HiddenStrings.StringTable.Lookup(102532) & Int(Addr), HiddenStrings.StringTable.Lookup(20164), "", PLC.ConfigPath)
                ' Any data type not listed has no remark source and yields an empty string.
                Case Else
                    Return ""
            End Select


        Catch ex As Exception
            ' Any exception, including one raised inside the blocked query task, shows its full
            ' text in a message box. The method then returns "", so callers cannot tell this case
            ' apart from a missing remark.
            MsgBox(ex.ToString)
            Return ""
        End Try


    End Function

#End Region
End Class
