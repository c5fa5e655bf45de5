' Stores a remark and an explanation text for one address of a given bit type, in the language
' column pair chosen by SysLanguage. Update maps the Bit_Type to the type string kept in
' Io_row.Type and loads the rows with that address and type through the inherited _repository. It
' then either edits the first such row in place or, when none exists, creates one through Add.
' Only the 英文 setting writes R_EN/E_EN; every other setting writes R_CN/E_CN, leaving the other
' language's text on an existing row as it was. Every repository call is blocked on, and any
' exception is shown in a message box instead of reaching the caller.
Imports Kintai.Repositories

Partial Public Class Io_db
    Inherits Base_db(Of Io_row)

    ''' <summary>
    ''' Remarks and Explain overwrite the current language's pair for the row picked by Type and
    ''' Addr. Nothing is returned: a miss creates a row, and a failure only raises a message box. A
    ''' Type value not named in any Case matches nothing in the outer Select and changes no data.
    ''' </summary>
    Public Sub Update(Type As Bit_Type, Addr As Double, Remarks As String, Explain As String)

        ' The Try covers lookup, update and Add alike, so a failure in any of them ends the method
        ' at the message box; nothing here undoes a write already sent.
        Try


            ' Each case repeats the same lookup, then update-or-add steps, differing only in the
            ' type string, so a change to one branch has to be copied to all of them.
            Select Case Type

                Case Bit_Type.X
                    ' .Result blocks until the query finishes, and Item1 of the returned tuple is
                    ' taken as the row list. Addr is a Double compared with =, so the stored value
                    ' must match exactly: 10.0 matches Addr 10, 10.000001 does not.
                    Dim lst = _repository.GetListAsync(Of Io_row)(Function(x) x.Addr = Addr AndAlso x.Type = "X").Result.Item1
                    ' Every row here already has the same Addr, so the sort does not choose by
                    ' address; OrderBy is stable, so lst2(0) is the first match in the order the
                    ' repository returned them, and only that one is changed when duplicates
                    ' exist.
                    Dim lst2 = lst.OrderBy(Function(x) x.Addr).ToList

                    ' Only 英文 selects the English columns; any other value falls to Case Else.
                    Select Case SysLanguage
                        Case LanguageEnum.英文
                            If lst2.Count > 0 Then
                                ' Empty strings are written as given, so passing "" clears the
                                ' English text rather than skipping it; R_CN and E_CN on this row
                                ' keep their values.
                                lst2(0).R_EN = Remarks
                                lst2(0).E_EN = Explain

                                ' Wait blocks until the save completes; without it a failed save
                                ' would stay on the task and the Catch below would never see it.
                                _repository.UpdateAsync(lst2(0)).Wait()
                            Else
                                ' No row yet: Add gets the address, the type name "X" and four
                                ' texts, with Remarks fourth and Explain sixth and the third and
                                ' fifth left empty. Example: English mode, Addr 5, Remarks "start"
                                ' gives Add(5, "X", "", "start", "", Explain).
                                Add(Addr, Bit_Type.X.ToString(), "", Remarks, "", Explain)

                            End If

                        Case Else

                            If lst2.Count > 0 Then
                                ' The Chinese pair is replaced here, and the row's English pair is
                                ' kept.
                                lst2(0).R_CN = Remarks
                                lst2(0).E_CN = Explain
                                _repository.UpdateAsync(lst2(0)).Wait()

                            Else
                                ' Here Remarks goes third and Explain fifth, the mirror of the
                                ' English call's layout.
                                Add(Addr, Bit_Type.X.ToString(), Remarks, "", Explain, "")

                            End If

                    End Select

                ' Same steps as X with type string "Y"; the literal in the filter and the enum
                ' name passed to Add must agree, or a created row would not be found by the next
                ' lookup.
                Case Bit_Type.Y
                    Dim lst = _repository.GetListAsync(Of Io_row)(Function(x) x.Addr = Addr AndAlso x.Type = "Y").Result.Item1
                    Dim lst2 = lst.OrderBy(Function(x) x.Addr).ToList
                    Select Case SysLanguage
                        Case LanguageEnum.英文
                            If lst2.Count > 0 Then
                                lst2(0).R_EN = Remarks
                                lst2(0).E_EN = Explain

                                _repository.UpdateAsync(lst2(0)).Wait()
                            Else
                                Add(Addr, Bit_Type.Y.ToString(), "", Remarks, "", Explain)

                            End If

                        Case Else


                            If lst2.Count > 0 Then
                                lst2(0).R_CN = Remarks
                                lst2(0).E_CN = Explain

                                _repository.UpdateAsync(lst2(0)).Wait()
                            Else
                                Add(Addr, Bit_Type.Y.ToString(), Remarks, "", Explain, "")

                            End If
                    End Select


                Case Bit_Type.R
                    Dim lst = _repository.GetListAsync(Of Io_row)(Function(x) x.Addr = Addr AndAlso x.Type = "R").Result.Item1
                    Dim lst2 = lst.OrderBy(Function(x) x.Addr).ToList
                    Select Case SysLanguage
                        Case LanguageEnum.英文
                            If lst2.Count > 0 Then
                                lst2(0).R_EN = Remarks
                                lst2(0).E_EN = Explain

                                _repository.UpdateAsync(lst2(0)).Wait()
                            Else
                                Add(Addr, Bit_Type.R.ToString(), "", Remarks, "", Explain)

                            End If

                        Case Else


                            If lst2.Count > 0 Then
                                lst2(0).R_CN = Remarks
                                lst2(0).E_CN = Explain

                                _repository.UpdateAsync(lst2(0)).Wait()
                            Else
                                Add(Addr, Bit_Type.R.ToString(), Remarks, "", Explain, "")

                            End If
                    End Select

                ' The filter compares the whole type string, so a row typed "H" or "HRX" is never
                ' matched as "HR".
                Case Bit_Type.HR
                    Dim lst = _repository.GetListAsync(Of Io_row)(Function(x) x.Addr = Addr AndAlso x.Type = "HR").Result.Item1
                    Dim lst2 = lst.OrderBy(Function(x) x.Addr).ToList
                    Select Case SysLanguage
                        Case LanguageEnum.英文
                            If lst2.Count > 0 Then
                                lst2(0).R_EN = Remarks
                                lst2(0).E_EN = Explain

                                _repository.UpdateAsync(lst2(0)).Wait()
                            Else
                                Add(Addr, Bit_Type.HR.ToString(), "", Remarks, "", Explain)

                            End If

                        Case Else


                            If lst2.Count > 0 Then
                                lst2(0).R_CN = Remarks
                                lst2(0).E_CN = Explain

                                _repository.UpdateAsync(lst2(0)).Wait()
                            Else
                                Add(Addr, Bit_Type.HR.ToString(), Remarks, "", Explain, "")

                            End If
                    End Select

                Case Bit_Type.S
                    Dim lst = _repository.GetListAsync(Of Io_row)(Function(x) x.Addr = Addr AndAlso x.Type = "S").Result.Item1

                    Dim lst2 = lst.OrderBy(Function(x) x.Addr).ToList
                    Select Case SysLanguage
                        Case LanguageEnum.英文
                            If lst2.Count > 0 Then
                                lst2(0).R_EN = Remarks
                                lst2(0).E_EN = Explain

                                _repository.UpdateAsync(lst2(0)).Wait()
                            Else
                                Add(Addr, Bit_Type.S.ToString(), "", Remarks, "", Explain)

                            End If

                        Case Else


                            If lst2.Count > 0 Then
                                lst2(0).R_CN = Remarks
                                lst2(0).E_CN = Explain

                                _repository.UpdateAsync(lst2(0)).Wait()
                            Else
                                Add(Addr, Bit_Type.S.ToString(), Remarks, "", Explain, "")

                            End If
                    End Select

                Case Bit_Type.L
                    Dim lst = _repository.GetListAsync(Of Io_row)(Function(x) x.Addr = Addr AndAlso x.Type = "L").Result.Item1

                    Dim lst2 = lst.OrderBy(Function(x) x.Addr).ToList
                    Select Case SysLanguage
                        Case LanguageEnum.英文
                            If lst2.Count > 0 Then
                                lst2(0).R_EN = Remarks
                                lst2(0).E_EN = Explain

                                _repository.UpdateAsync(lst2(0)).Wait()
                            Else
                                Add(Addr, Bit_Type.L.ToString(), "", Remarks, "", Explain)

                            End If

                        Case Else

                            If lst2.Count > 0 Then
                                lst2(0).R_CN = Remarks
                                lst2(0).E_CN = Explain

                                _repository.UpdateAsync(lst2(0)).Wait()
                            Else
                                Add(Addr, Bit_Type.L.ToString(), Remarks, "", Explain, "")

                            End If
                    End Select
                Case Bit_Type.DT
                    Dim lst = _repository.GetListAsync(Of Io_row)(Function(x) x.Addr = Addr AndAlso x.Type = "DT").Result.Item1

                    Dim lst2 = lst.OrderBy(Function(x) x.Addr).ToList
                    Select Case SysLanguage
                        Case LanguageEnum.英文
                            If lst2.Count > 0 Then
                                lst2(0).R_EN = Remarks
                                lst2(0).E_EN = Explain

                                _repository.UpdateAsync(lst2(0)).Wait()
                            Else
                                Add(Addr, Bit_Type.DT.ToString(), "", Remarks, "", Explain)

                            End If

                        Case Else

                            If lst2.Count > 0 Then
                                lst2(0).R_CN = Remarks
                                lst2(0).E_CN = Explain

                                _repository.UpdateAsync(lst2(0)).Wait()
                            Else
                                Add(Addr, Bit_Type.DT.ToString(), Remarks, "", Explain, "")

                            End If
                    End Select
                Case Bit_Type.LW
                    Dim lst = _repository.GetListAsync(Of Io_row)(Function(x) x.Addr = Addr AndAlso x.Type = "LW").Result.Item1

                    Dim lst2 = lst.OrderBy(Function(x) x.Addr).ToList
                    Select Case SysLanguage
                        Case LanguageEnum.英文
                            If lst2.Count > 0 Then
                                lst2(0).R_EN = Remarks
                                lst2(0).E_EN = Explain

                                _repository.UpdateAsync(lst2(0)).Wait()
                            Else
                                Add(Addr, Bit_Type.LW.ToString(), "", Remarks, "", Explain)

                            End If

                        Case Else


                            If lst2.Count > 0 Then
                                lst2(0).R_CN = Remarks
                                lst2(0).E_CN = Explain

                                _repository.UpdateAsync(lst2(0)).Wait()
                            Else
                                Add(Addr, Bit_Type.LW.ToString(), Remarks, "", Explain, "")

                            End If

                    End Select
                ' TS and TE share the T row: both look it up under type "T", so Update(TS, 3, ...)
                ' and Update(T, 3, ...) edit the same row.
                Case Bit_Type.T, Bit_Type.TS, Bit_Type.TE
                    Dim lst = _repository.GetListAsync(Of Io_row)(Function(x) x.Addr = Addr AndAlso x.Type = "T").Result.Item1

                    Dim lst2 = lst.OrderBy(Function(x) x.Addr).ToList
                    Select Case SysLanguage
                        Case LanguageEnum.英文
                            If lst2.Count > 0 Then
                                lst2(0).R_EN = Remarks
                                lst2(0).E_EN = Explain

                                _repository.UpdateAsync(lst2(0)).Wait()
                            Else
                                ' Bit_Type.T is used instead of the incoming Type, so a TS or TE
                                ' call still creates a "T" row that later lookups find.
                                Add(Addr, Bit_Type.T.ToString(), "", Remarks, "", Explain)

                            End If

                        Case Else

                            If lst2.Count > 0 Then
                                lst2(0).R_CN = Remarks
                                lst2(0).E_CN = Explain

                                _repository.UpdateAsync(lst2(0)).Wait()
                            Else
                                Add(Addr, Bit_Type.T.ToString(), Remarks, "", Explain, "")

                            End If
                    End Select
                ' CS and CE are folded into "CT" the same way, and Add below likewise always
                ' receives "CT".
                Case Bit_Type.CT, Bit_Type.CS, Bit_Type.CE
                    Dim lst = _repository.GetListAsync(Of Io_row)(Function(x) x.Addr = Addr AndAlso x.Type = "CT").Result.Item1

                    Dim lst2 = lst.OrderBy(Function(x) x.Addr).ToList
                    Select Case SysLanguage
                        Case LanguageEnum.英文
                            If lst2.Count > 0 Then
                                lst2(0).R_EN = Remarks
                                lst2(0).E_EN = Explain

                                _repository.UpdateAsync(lst2(0)).Wait()
                            Else
                                Add(Addr, Bit_Type.CT.ToString(), "", Remarks, "", Explain)

                            End If

                        Case Else

                            If lst2.Count > 0 Then
                                lst2(0).R_CN = Remarks
                                lst2(0).E_CN = Explain

                                _repository.UpdateAsync(lst2(0)).Wait()
                            Else
                                Add(Addr, Bit_Type.CT.ToString(), Remarks, "", Explain, "")

                            End If
                    End Select

            End Select

        Catch ex As Exception
            ' The full exception text, including the stack, is shown and then swallowed; the
            ' method returns normally, so a caller cannot tell a failed update from a successful
            ' one.
            MsgBox(ex.ToString)
        End Try


    End Sub
 
End Class
