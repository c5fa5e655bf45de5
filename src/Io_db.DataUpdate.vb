' Saves the remark and explanation text for one address of a given data type into the Io_row
' store, in the column pair that matches the current system language. Update maps the data type to
' a stored type name and looks up rows by address and that name through _repository. It then
' either rewrites the first match's fields for that language or creates a row through Add. Every
' repository task is waited on, so the call finishes synchronously. Any failure is shown in a
' message box instead of being passed to the caller.
Imports Kintai.App.Database
Imports PLCAP.Module1

Partial Public Class Io_db
    Inherits Base_db(Of Io_row)


    ''' <summary>
    ''' Each branch follows the same steps: find the row, pick the language, then overwrite or add.
    ''' For example, Update(WR, 100, "a", "b") with a non-English SysLanguage and no row with Addr
    ''' 100 and Type "R" calls Add(100, "R", "a", "", "b", ""). If that row already exists, it sets
    ''' R_CN = "a" and E_CN = "b" and leaves R_EN and E_EN unchanged. A Data_Type value not named in
    ''' the Select below matches no Case, so nothing is read or written and no error is raised.
    ''' </summary>
    Sub Update(Type As PLCAP.Module1.Data_Type, Addr As Integer, Remarks As String, Explain As String)


        Try

            ' The stored type name is chosen here: WX→X, WY→Y, WR→R, WHR→HR, WS→S, WL→L, DT→DT,
            ' LW→LW, all three timer types→T and both counter types→CT. A new data type needs its
            ' own Case, or its remarks are silently dropped.
            Select Case Type

                Case PLCAP.Module1.Data_Type.WX
                    ' The row is found by address plus the Bit_Type name that a new row gets
                    ' (WX as "X", WR as "R" …). The .Result call blocks until the query returns,
                    ' and a failed query ends up in the Catch below.
                    Dim Tmp = _repository.GetListAsync(Of Io_row)(Function(x) x.Addr = Addr AndAlso x.Type = "X", 0, 50, False).Result.Item1.OrderBy(Function(x) x.Addr).ToList
                    ' Only the exact 英文 value selects the English columns; every other SysLanguage
                    ' value, including any added later, writes the _CN pair.
                    Select Case Language.SysLanguage
                        Case Language.LanguageEnum.英文
                            ' Tmp is empty when no row has this address and type name, and that is
                            ' the only case that reaches Add.
                            If Tmp.Count > 0 Then
                                ' Only the first row in Tmp is changed. If duplicates exist for
                                ' the same address and type, the others keep their old text. The
                                ' _CN fields of this row are not touched, so calling again under
                                ' the other language fills that pair without clearing this one.
                                Tmp(0).R_EN = Remarks
                                Tmp(0).E_EN = Explain
                                ' The task returned here is waited on, so the method returns
                                ' after the write has finished, and a failure inside that task
                                ' reaches the Catch.
                                _repository.UpdateAsync(Tmp(0)).Wait()
                            Else
                                ' A new row is created only when no row matched, under the type
                                ' name used in the lookup above.
                                Add(Addr, Bit_Type.X.ToString, "", Remarks, "", Explain)
                            End If
                        ' In this branch the remark and explanation go in the _CN arguments of
                        ' Add, in the English branch in the _EN ones.
                        Case Else
                            ' A row created by the English branch has empty _CN text, so this
                            ' update later fills the pair that Add left blank.
                            If Tmp.Count > 0 Then
                                Tmp(0).R_CN = Remarks
                                Tmp(0).E_CN = Explain
                                _repository.UpdateAsync(Tmp(0)).Wait()
                            Else
                                ' A row added here starts with empty English remark and
                                ' explanation. Those stay empty until Update is called while
                                ' SysLanguage is 英文.
                                Add(Addr, Bit_Type.X.ToString, Remarks, "", Explain, "")
                            End If
                    End Select
                ' Output addresses follow the same lookup, write and add steps as inputs, with the
                ' type name "Y".
                Case PLCAP.Module1.Data_Type.WY
                    ' The literal "Y" must stay equal to Bit_Type.Y.ToString used in Add below. If
                    ' they differed, a later call for the same address would not find the row it
                    ' had added and would add another one each time.
                    Dim Tmp = _repository.GetListAsync(Of Io_row)(Function(x) x.Addr = Addr AndAlso x.Type = "Y", 0, 50, False).Result.Item1.OrderBy(Function(x) x.Addr).ToList
                    Select Case Language.SysLanguage
                        Case Language.LanguageEnum.英文
                            If Tmp.Count > 0 Then
                                Tmp(0).R_EN = Remarks
                                Tmp(0).E_EN = Explain
                                _repository.UpdateAsync(Tmp(0)).Wait()
                            Else
                                Add(Addr, Bit_Type.Y.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If Tmp.Count > 0 Then
                                Tmp(0).R_CN = Remarks
                                Tmp(0).E_CN = Explain
                                _repository.UpdateAsync(Tmp(0)).Wait()
                            Else
                                Add(Addr, Bit_Type.Y.ToString, Remarks, "", Explain, "")
                            End If
                    End Select
                ' For example, WR address 100 is stored under "R". It is a different row from WX
                ' address 100 under "X", because the lookup matches on both address and type name.
                Case PLCAP.Module1.Data_Type.WR
                    Dim Tmp = _repository.GetListAsync(Of Io_row)(Function(x) x.Addr = Addr AndAlso x.Type = "R", 0, 50, False).Result.Item1.OrderBy(Function(x) x.Addr).ToList
                    Select Case Language.SysLanguage
                        Case Language.LanguageEnum.英文
                            If Tmp.Count > 0 Then
                                Tmp(0).R_EN = Remarks
                                Tmp(0).E_EN = Explain
                                _repository.UpdateAsync(Tmp(0)).Wait()
                            Else
                                Add(Addr, Bit_Type.R.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If Tmp.Count > 0 Then
                                Tmp(0).R_CN = Remarks
                                Tmp(0).E_CN = Explain
                                _repository.UpdateAsync(Tmp(0)).Wait()
                            Else
                                Add(Addr, Bit_Type.R.ToString, Remarks, "", Explain, "")
                            End If
                    End Select

                ' The stored name is "HR", not "WHR", so both the lookup and Add use the shorter
                ' two-letter name.
                Case PLCAP.Module1.Data_Type.WHR
                    Dim Tmp = _repository.GetListAsync(Of Io_row)(Function(x) x.Addr = Addr AndAlso x.Type = "HR", 0, 50, False).Result.Item1.OrderBy(Function(x) x.Addr).ToList
                    Select Case Language.SysLanguage
                        Case Language.LanguageEnum.英文
                            If Tmp.Count > 0 Then
                                Tmp(0).R_EN = Remarks
                                Tmp(0).E_EN = Explain
                                _repository.UpdateAsync(Tmp(0)).Wait()
                            Else
                                Add(Addr, Bit_Type.HR.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If Tmp.Count > 0 Then
                                Tmp(0).R_CN = Remarks
                                Tmp(0).E_CN = Explain
                                _repository.UpdateAsync(Tmp(0)).Wait()
                            Else
                                Add(Addr, Bit_Type.HR.ToString, Remarks, "", Explain, "")
                            End If
                    End Select
                ' The WS data type is stored under "S", with the same add-or-update rule as the
                ' other cases.
                Case PLCAP.Module1.Data_Type.WS
                    Dim Tmp = _repository.GetListAsync(Of Io_row)(Function(x) x.Addr = Addr AndAlso x.Type = "S", 0, 50, False).Result.Item1.OrderBy(Function(x) x.Addr).ToList
                    Select Case Language.SysLanguage
                        Case Language.LanguageEnum.英文
                            If Tmp.Count > 0 Then
                                Tmp(0).R_EN = Remarks
                                Tmp(0).E_EN = Explain
                                _repository.UpdateAsync(Tmp(0)).Wait()
                            Else
                                Add(Addr, Bit_Type.S.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If Tmp.Count > 0 Then
                                Tmp(0).R_CN = Remarks
                                Tmp(0).E_CN = Explain
                                _repository.UpdateAsync(Tmp(0)).Wait()
                            Else
                                Add(Addr, Bit_Type.S.ToString, Remarks, "", Explain, "")
                            End If
                    End Select
                ' The WL data type is stored under "L".
                Case PLCAP.Module1.Data_Type.WL
                    Dim Tmp = _repository.GetListAsync(Of Io_row)(Function(x) x.Addr = Addr AndAlso x.Type = "L", 0, 50, False).Result.Item1.OrderBy(Function(x) x.Addr).ToList
                    Select Case Language.SysLanguage
                        Case Language.LanguageEnum.英文
                            If Tmp.Count > 0 Then
                                Tmp(0).R_EN = Remarks
                                Tmp(0).E_EN = Explain
                                _repository.UpdateAsync(Tmp(0)).Wait()
                            Else
                                Add(Addr, Bit_Type.L.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If Tmp.Count > 0 Then
                                Tmp(0).R_CN = Remarks
                                Tmp(0).E_CN = Explain
                                _repository.UpdateAsync(Tmp(0)).Wait()
                            Else
                                Add(Addr, Bit_Type.L.ToString, Remarks, "", Explain, "")
                            End If
                    End Select
                ' DT keeps its own name as the stored type; nothing is shortened here.
                Case PLCAP.Module1.Data_Type.DT
                    Dim Tmp = _repository.GetListAsync(Of Io_row)(Function(x) x.Addr = Addr AndAlso x.Type = "DT", 0, 50, False).Result.Item1.OrderBy(Function(x) x.Addr).ToList
                    Select Case Language.SysLanguage
                        Case Language.LanguageEnum.英文
                            If Tmp.Count > 0 Then
                                Tmp(0).R_EN = Remarks
                                Tmp(0).E_EN = Explain
                                _repository.UpdateAsync(Tmp(0)).Wait()
                            Else
                                Add(Addr, Bit_Type.DT.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If Tmp.Count > 0 Then
                                Tmp(0).R_CN = Remarks
                                Tmp(0).E_CN = Explain
                                _repository.UpdateAsync(Tmp(0)).Wait()
                            Else
                                Add(Addr, Bit_Type.DT.ToString, Remarks, "", Explain, "")
                            End If
                    End Select
                ' LW keeps its own name as the stored type, matching Bit_Type.LW.
                Case PLCAP.Module1.Data_Type.LW
                    Dim Tmp = _repository.GetListAsync(Of Io_row)(Function(x) x.Addr = Addr AndAlso x.Type = "LW", 0, 50, False).Result.Item1.OrderBy(Function(x) x.Addr).ToList
                    Select Case Language.SysLanguage
                        Case Language.LanguageEnum.英文
                            If Tmp.Count > 0 Then
                                Tmp(0).R_EN = Remarks
                                Tmp(0).E_EN = Explain
                                _repository.UpdateAsync(Tmp(0)).Wait()
                            Else
                                Add(Addr, Bit_Type.LW.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If Tmp.Count > 0 Then
                                Tmp(0).R_CN = Remarks
                                Tmp(0).E_CN = Explain
                                _repository.UpdateAsync(Tmp(0)).Wait()
                            Else
                                Add(Addr, Bit_Type.LW.ToString, Remarks, "", Explain, "")
                            End If
                    End Select
                ' All three timer data types share one row per address under "T". Setting a remark
                ' through T_SV and then through T_EV for the same address overwrites the same
                ' fields rather than keeping two entries.
                Case PLCAP.Module1.Data_Type.T_SV, PLCAP.Module1.Data_Type.T_SV1, PLCAP.Module1.Data_Type.T_EV
                    ' Because the row is shared, the Data_Type passed in is not stored anywhere.
                    ' Reading the row back cannot tell which timer type last wrote it.
                    Dim Tmp = _repository.GetListAsync(Of Io_row)(Function(x) x.Addr = Addr AndAlso x.Type = "T", 0, 50, False).Result.Item1.OrderBy(Function(x) x.Addr).ToList
                    Select Case Language.SysLanguage
                        Case Language.LanguageEnum.英文
                            If Tmp.Count > 0 Then
                                Tmp(0).R_EN = Remarks
                                Tmp(0).E_EN = Explain
                                _repository.UpdateAsync(Tmp(0)).Wait()
                            Else
                                Add(Addr, Bit_Type.T.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If Tmp.Count > 0 Then
                                Tmp(0).R_CN = Remarks
                                Tmp(0).E_CN = Explain
                                _repository.UpdateAsync(Tmp(0)).Wait()
                            Else
                                Add(Addr, Bit_Type.T.ToString, Remarks, "", Explain, "")
                            End If
                    End Select
                ' Both counter data types share one row per address, stored as Bit_Type.CT.
                Case PLCAP.Module1.Data_Type.C_SV, PLCAP.Module1.Data_Type.C_EV
                    Dim Tmp = _repository.GetListAsync(Of Io_row)(Function(x) x.Addr = Addr AndAlso x.Type = "CT", 0, 50, False).Result.Item1.OrderBy(Function(x) x.Addr).ToList
                    ' For example, C_EV at address 5 with SysLanguage 英文 and no existing row calls
                    ' Add(5, "CT", "", Remarks, "", Explain). A later C_SV call for address 5
                    ' finds that same row.
                    Select Case Language.SysLanguage
                        Case Language.LanguageEnum.英文
                            If Tmp.Count > 0 Then
                                Tmp(0).R_EN = Remarks
                                Tmp(0).E_EN = Explain
                                _repository.UpdateAsync(Tmp(0)).Wait()
                            Else
                                Add(Addr, Bit_Type.CT.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If Tmp.Count > 0 Then
                                Tmp(0).R_CN = Remarks
                                Tmp(0).E_CN = Explain
                                _repository.UpdateAsync(Tmp(0)).Wait()
                            Else
                                Add(Addr, Bit_Type.CT.ToString, Remarks, "", Explain, "")
                            End If
                    End Select

            End Select


        Catch ex As Exception

            ' ex.ToString includes the exception type, message and stack trace. Errors raised
            ' through .Result or .Wait() arrive wrapped in an AggregateException, with the real
            ' cause as the inner exception. The Sub then returns normally, so the caller cannot
            ' tell a failed save from a successful one. If UpdateAsync fails after the
            ' assignments, the in-memory row keeps the new text even though it was not saved.
            MsgBox(ex.ToString)
        End Try


    End Sub

End Class
