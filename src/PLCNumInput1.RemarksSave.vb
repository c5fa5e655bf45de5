' Saves a remark and an explanation for the PLC address shown by this numeric input into the IO
' table in PLC.IO_db. The control's Type picks the type code string, and Addr gives the address to
' search for. If a matching row exists, only the current language's remark and explanation fields
' on it are overwritten. If none exists, a new row is added with the text in that language's
' slots. Every database call blocks until it finishes, and any exception is shown to the user
' instead of being passed to the caller.
Imports Microsoft.VisualBasic.CompilerServices
Imports PLCAP.Module1

Partial Public Class PLCNumInput1
    Inherits NumericUpDown

    ''' <summary>
    ''' 修改或增加注释
    ''' </summary>
    ''' <param name="Remarks"></param>
    ''' <param name="Explain"></param>
    Friend Sub RemarksUpdate(ByVal Remarks As String, ByVal Explain As String)
        ' All lookups and writes share this one Try, so a failure in any branch ends the method
        ' with a message box. Nothing is raised to the caller, so it cannot tell whether the save
        ' happened.
        Try
            ' Each listed Type maps to one type code string that is used in both the query and the
            ' added row. A Type not listed here matches no Case, so the call does nothing and
            ' gives no error.
            Select Case Type
                Case Module1.Data_Type.WX
                    ' For the X, Y, R, HR, S and L families the value of Addr is used unchanged.
                    ' The later branches truncate it with Int instead.
                    Dim IO_ADD As Double = Addr
                    ' .Result blocks until the query completes, and Item1 is the list of rows it
                    ' returns. The filter needs exact Double equality on Addr and an exact match
                    ' on the type code string. If several rows match, only the first one after
                    ' sorting is changed; the others are left as they are.
                    Dim IOlist = PLC.IO_db._repository.GetListAsync(Of Io_row)(Function(x) x.Addr = IO_ADD AndAlso x.Type = "X", 0, 50, False, Nothing).Result.Item1.OrderBy(Function(S) S.Addr).ToList
                    Select Case Language.SysLanguage
                        ' Only the English setting writes the _EN fields. The Case Else below
                        ' handles Chinese and any other language value by writing the _CN fields.
                        Case Language.LanguageEnum.英文
                            ' A non-empty result means the address already has a row, so it is
                            ' updated in place rather than duplicated.
                            If IOlist.Count > 0 Then
                                IOlist(0).R_EN = Remarks
                                IOlist(0).E_EN = Explain
                                ' UpdateAsync is waited on, so this method returns after the
                                ' row is written. Only the current language's fields were changed;
                                ' the other language's text on the row is kept.
                                PLC.IO_db._repository.UpdateAsync(IOlist(0), Nothing).GetAwaiter().GetResult()
                            Else
                                ' The remark and explanation go in the second and fourth text
                                ' positions, with empty strings in the first and third. The
                                ' Chinese branch uses the opposite positions. Bit_Type.X.ToString
                                ' yields "X", which matches the query literal, so the next save
                                ' for this address finds this row.
                                PLC.IO_db.Add(IO_ADD, Module1.Bit_Type.X.ToString, "", Remarks, "", Explain)
                            End If
                        ' Any language other than English lands here, so the Chinese fields are
                        ' the default target.
                        Case Else
                            If IOlist.Count > 0 Then
                                IOlist(0).R_CN = Remarks
                                IOlist(0).E_CN = Explain
                                PLC.IO_db._repository.UpdateAsync(IOlist(0), Nothing).GetAwaiter().GetResult()
                            Else
                                ' In the Chinese layout, the remark and explanation take the first
                                ' and third text positions and the English slots are left empty.
                                PLC.IO_db.Add(IO_ADD, Module1.Bit_Type.X.ToString, Remarks, "", Explain, "")
                            End If
                    End Select

                ' Same flow as the X case, using type code "Y". Bit_Type.Y.ToString produces the
                ' same "Y" the query searches for.
                Case Module1.Data_Type.WY

                    Dim IO_ADD As Double = Addr
                    Dim IOlist = PLC.IO_db._repository.GetListAsync(Of Io_row)(Function(x) x.Addr = IO_ADD AndAlso x.Type = "Y", 0, 50, False, Nothing).Result.Item1.OrderBy(Function(S) S.Addr).ToList
                    Select Case Language.SysLanguage
                        Case Language.LanguageEnum.英文
                            If IOlist.Count > 0 Then
                                IOlist(0).R_EN = Remarks
                                IOlist(0).E_EN = Explain
                                PLC.IO_db._repository.UpdateAsync(IOlist(0), Nothing).GetAwaiter().GetResult()
                            Else
                                PLC.IO_db.Add(IO_ADD, Module1.Bit_Type.Y.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If IOlist.Count > 0 Then
                                IOlist(0).R_CN = Remarks
                                IOlist(0).E_CN = Explain
                                PLC.IO_db._repository.UpdateAsync(IOlist(0), Nothing).GetAwaiter().GetResult()
                            Else
                                PLC.IO_db.Add(IO_ADD, Module1.Bit_Type.Y.ToString, Remarks, "", Explain, "")
                            End If
                    End Select
                ' Same flow with type code "R". The address is again used without truncation.
                Case Module1.Data_Type.WR

                    Dim IO_ADD As Double = Addr
                    Dim IOlist = PLC.IO_db._repository.GetListAsync(Of Io_row)(Function(x) x.Addr = IO_ADD AndAlso x.Type = "R", 0, 50, False, Nothing).Result.Item1.OrderBy(Function(S) S.Addr).ToList
                    Select Case Language.SysLanguage
                        Case Language.LanguageEnum.英文
                            If IOlist.Count > 0 Then
                                IOlist(0).R_EN = Remarks
                                IOlist(0).E_EN = Explain
                                PLC.IO_db._repository.UpdateAsync(IOlist(0), Nothing).GetAwaiter().GetResult()
                            Else
                                PLC.IO_db.Add(IO_ADD, Module1.Bit_Type.R.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If IOlist.Count > 0 Then
                                IOlist(0).R_CN = Remarks
                                IOlist(0).E_CN = Explain
                                PLC.IO_db._repository.UpdateAsync(IOlist(0), Nothing).GetAwaiter().GetResult()
                            Else
                                PLC.IO_db.Add(IO_ADD, Module1.Bit_Type.R.ToString, Remarks, "", Explain, "")
                            End If
                    End Select
                ' Both the query and Bit_Type.HR use the two-letter code "HR". A row saved here
                ' never matches the single-letter "R" query above, even at the same address.
                Case Module1.Data_Type.WHR

                    Dim IO_ADD As Double = Addr
                    Dim IOlist = PLC.IO_db._repository.GetListAsync(Of Io_row)(Function(x) x.Addr = IO_ADD AndAlso x.Type = "HR", 0, 50, False, Nothing).Result.Item1.OrderBy(Function(S) S.Addr).ToList
                    Select Case Language.SysLanguage
                        Case Language.LanguageEnum.英文
                            If IOlist.Count > 0 Then
                                IOlist(0).R_EN = Remarks
                                IOlist(0).E_EN = Explain
                                PLC.IO_db._repository.UpdateAsync(IOlist(0), Nothing).GetAwaiter().GetResult()
                            Else
                                PLC.IO_db.Add(IO_ADD, Module1.Bit_Type.HR.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If IOlist.Count > 0 Then
                                IOlist(0).R_CN = Remarks
                                IOlist(0).E_CN = Explain
                                PLC.IO_db._repository.UpdateAsync(IOlist(0), Nothing).GetAwaiter().GetResult()
                            Else
                                PLC.IO_db.Add(IO_ADD, Module1.Bit_Type.HR.ToString, Remarks, "", Explain, "")
                            End If
                    End Select
                ' Same flow with type code "S", keyed by the untruncated address.
                Case Module1.Data_Type.WS

                    Dim IO_ADD As Double = Addr
                    Dim IOlist = PLC.IO_db._repository.GetListAsync(Of Io_row)(Function(x) x.Addr = IO_ADD AndAlso x.Type = "S", 0, 50, False, Nothing).Result.Item1.OrderBy(Function(S) S.Addr).ToList
                    Select Case Language.SysLanguage
                        Case Language.LanguageEnum.英文
                            If IOlist.Count > 0 Then
                                IOlist(0).R_EN = Remarks
                                IOlist(0).E_EN = Explain
                                PLC.IO_db._repository.UpdateAsync(IOlist(0), Nothing).GetAwaiter().GetResult()
                            Else
                                PLC.IO_db.Add(IO_ADD, Module1.Bit_Type.S.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If IOlist.Count > 0 Then
                                IOlist(0).R_CN = Remarks
                                IOlist(0).E_CN = Explain
                                PLC.IO_db._repository.UpdateAsync(IOlist(0), Nothing).GetAwaiter().GetResult()
                            Else
                                PLC.IO_db.Add(IO_ADD, Module1.Bit_Type.S.ToString, Remarks, "", Explain, "")
                            End If
                    End Select
                ' Same flow with type code "L", keyed by the untruncated address.
                Case Module1.Data_Type.WL

                    Dim IO_ADD As Double = Addr
                    Dim IOlist = PLC.IO_db._repository.GetListAsync(Of Io_row)(Function(x) x.Addr = IO_ADD AndAlso x.Type = "L", 0, 50, False, Nothing).Result.Item1.OrderBy(Function(S) S.Addr).ToList
                    Select Case Language.SysLanguage
                        Case Language.LanguageEnum.英文
                            If IOlist.Count > 0 Then
                                IOlist(0).R_EN = Remarks
                                IOlist(0).E_EN = Explain
                                PLC.IO_db._repository.UpdateAsync(IOlist(0), Nothing).GetAwaiter().GetResult()
                            Else
                                PLC.IO_db.Add(IO_ADD, Module1.Bit_Type.L.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If IOlist.Count > 0 Then
                                IOlist(0).R_CN = Remarks
                                IOlist(0).E_CN = Explain
                                PLC.IO_db._repository.UpdateAsync(IOlist(0), Nothing).GetAwaiter().GetResult()
                            Else
                                PLC.IO_db.Add(IO_ADD, Module1.Bit_Type.L.ToString, Remarks, "", Explain, "")
                            End If
                    End Select
                ' From here on, the address is cut to a whole number before the lookup. Rows for
                ' these families are therefore keyed by an integer address.
                Case Module1.Data_Type.DT

                    ' Int rounds toward negative infinity, so an Addr of 12.7 is looked up and
                    ' stored as 12. Any value between 12 and just under 13 shares one DT row.
                    Dim IO_ADD As Double = Int(Addr)
                    Dim IOlist = PLC.IO_db._repository.GetListAsync(Of Io_row)(Function(x) x.Addr = IO_ADD AndAlso x.Type = "DT", 0, 50, False, Nothing).Result.Item1.OrderBy(Function(S) S.Addr).ToList
                    Select Case Language.SysLanguage
                        Case Language.LanguageEnum.英文
                            If IOlist.Count > 0 Then
                                IOlist(0).R_EN = Remarks
                                IOlist(0).E_EN = Explain
                                PLC.IO_db._repository.UpdateAsync(IOlist(0), Nothing).GetAwaiter().GetResult()
                            Else
                                PLC.IO_db.Add(IO_ADD, Module1.Bit_Type.DT.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If IOlist.Count > 0 Then
                                IOlist(0).R_CN = Remarks
                                IOlist(0).E_CN = Explain
                                PLC.IO_db._repository.UpdateAsync(IOlist(0), Nothing).GetAwaiter().GetResult()
                            Else
                                PLC.IO_db.Add(IO_ADD, Module1.Bit_Type.DT.ToString, Remarks, "", Explain, "")
                            End If
                    End Select
                ' Same truncated flow with type code "LW". These rows stay separate from any "L"
                ' rows, because the type code must match exactly.
                Case Module1.Data_Type.LW

                    Dim IO_ADD As Double = Int(Addr)
                    Dim IOlist = PLC.IO_db._repository.GetListAsync(Of Io_row)(Function(x) x.Addr = IO_ADD AndAlso x.Type = "LW", 0, 50, False, Nothing).Result.Item1.OrderBy(Function(S) S.Addr).ToList
                    Select Case Language.SysLanguage
                        Case Language.LanguageEnum.英文
                            If IOlist.Count > 0 Then
                                IOlist(0).R_EN = Remarks
                                IOlist(0).E_EN = Explain
                                PLC.IO_db._repository.UpdateAsync(IOlist(0), Nothing).GetAwaiter().GetResult()
                            Else
                                PLC.IO_db.Add(IO_ADD, Module1.Bit_Type.LW.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If IOlist.Count > 0 Then
                                IOlist(0).R_CN = Remarks
                                IOlist(0).E_CN = Explain
                                PLC.IO_db._repository.UpdateAsync(IOlist(0), Nothing).GetAwaiter().GetResult()
                            Else
                                PLC.IO_db.Add(IO_ADD, Module1.Bit_Type.LW.ToString, Remarks, "", Explain, "")
                            End If
                    End Select
                ' T_SV, T_SV1 and T_EV all read and write the single "T" row for the truncated
                ' address. For example, T_SV at 5 and T_EV at 5 both change Addr 5, Type "T", so a
                ' remark saved from one shows for the others.
                Case Module1.Data_Type.T_SV, Module1.Data_Type.T_SV1, Data_Type.T_EV

                    Dim IO_ADD As Double = Int(Addr)
                    Dim IOlist = PLC.IO_db._repository.GetListAsync(Of Io_row)(Function(x) x.Addr = IO_ADD AndAlso x.Type = "T", 0, 50, False, Nothing).Result.Item1.OrderBy(Function(S) S.Addr).ToList
                    Select Case Language.SysLanguage
                        Case Language.LanguageEnum.英文
                            If IOlist.Count > 0 Then
                                IOlist(0).R_EN = Remarks
                                IOlist(0).E_EN = Explain
                                PLC.IO_db._repository.UpdateAsync(IOlist(0), Nothing).GetAwaiter().GetResult()
                            Else
                                PLC.IO_db.Add(IO_ADD, Module1.Bit_Type.T.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If IOlist.Count > 0 Then
                                IOlist(0).R_CN = Remarks
                                IOlist(0).E_CN = Explain
                                PLC.IO_db._repository.UpdateAsync(IOlist(0), Nothing).GetAwaiter().GetResult()
                            Else
                                PLC.IO_db.Add(IO_ADD, Module1.Bit_Type.T.ToString, Remarks, "", Explain, "")
                            End If
                    End Select
                ' C_SV and C_EV share one row with type code "CT", which matches
                ' Bit_Type.CT.ToString. A lookup with "C" alone would not find these rows.
                Case Module1.Data_Type.C_SV, Data_Type.C_EV

                    Dim IO_ADD As Double = Int(Addr)
                    Dim IOlist = PLC.IO_db._repository.GetListAsync(Of Io_row)(Function(x) x.Addr = IO_ADD AndAlso x.Type = "CT", 0, 50, False, Nothing).Result.Item1.OrderBy(Function(S) S.Addr).ToList
                    Select Case Language.SysLanguage
                        Case Language.LanguageEnum.英文
                            If IOlist.Count > 0 Then
                                IOlist(0).R_EN = Remarks
                                IOlist(0).E_EN = Explain
                                PLC.IO_db._repository.UpdateAsync(IOlist(0), Nothing).GetAwaiter().GetResult()
                            Else
                                PLC.IO_db.Add(IO_ADD, Module1.Bit_Type.CT.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If IOlist.Count > 0 Then
                                IOlist(0).R_CN = Remarks
                                IOlist(0).E_CN = Explain
                                PLC.IO_db._repository.UpdateAsync(IOlist(0), Nothing).GetAwaiter().GetResult()
                            Else
                                PLC.IO_db.Add(IO_ADD, Module1.Bit_Type.CT.ToString, Remarks, "", Explain, "")
                            End If
                    End Select

            End Select
        Catch ex As Exception
            ' ex.ToString includes the exception type, message and stack trace. A failure inside
            ' GetListAsync reaches here wrapped in an AggregateException because of .Result, while
            ' a failure in UpdateAsync is unwrapped by GetAwaiter().GetResult().
            MsgBox(ex.ToString)
        End Try
    End Sub
End Class
