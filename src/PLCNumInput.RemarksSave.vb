Partial Public Class PLCNumInput
    Inherits TextBox


    ''' <summary>
    ''' Saves a remark and an explanation for the address this control points at, in the database's
    ''' row for that address. Type picks the bit-type string that the row is stored under. The
    ''' current language then picks which pair of text fields is written. If a row with that address
    ''' and bit type exists, only the first one found is updated. Otherwise a new row is added
    ''' through PLC.IO_db.Add. Every call here is synchronous: the method blocks on .Result and
    ''' .Wait(), so the row is written before the method returns.
    ''' </summary>
    Friend Sub RemarksUpdate(Remarks As String, Explain As String)
        Try
            ' Only the listed data types save anything. Any other Type value matches no Case, so
            ' the call returns without touching the database and without an error.
            Select Case Type
                Case Module1.Data_Type.WX
                    ' For the X, Y, R, HR, S and L word types, Addr is used as it is, including
                    ' any fractional part. The DT, LW, timer and counter cases below pass it
                    ' through Int first. So an Addr of 3.5 here looks for rows whose Addr equals
                    ' 3.5 exactly.
                    Dim addrValue As Double = Addr
                    ' Type is matched against the enum member's name, so Bit_Type.X.ToString
                    ' compares with the text "X". .Result blocks until the query finishes, and
                    ' Item1 of the returned tuple holds the rows. Every row matched has the same
                    ' Addr, and OrderBy is a stable sort, so the sort keeps the order the
                    ' repository returned them in. temp(0) is therefore the repository's first
                    ' match.
                    Dim temp As List(Of Io_row) = PLC.IO_db._repository.GetListAsync(Of Io_row)(Function(x) x.Addr = addrValue AndAlso x.Type = Module1.Bit_Type.X.ToString, 0, 50, False).Result.Item1.OrderBy(Function(o) o.Addr).ToList
                    ' Only the English setting writes the _EN fields. Every other language value
                    ' goes to the Case Else branch and writes the _CN fields.
                    Select Case Language.SysLanguage
                        Case Language.LanguageEnum.英文
                            If temp.Count > 0 Then
                                ' Only the first matching row changes. If the table holds
                                ' duplicates for this address and type, the others keep their old
                                ' text. The Chinese fields of this row are left as they were, so
                                ' the two languages are edited on their own.
                                temp(0).R_EN = Remarks
                                temp(0).E_EN = Explain
                                ' Wait() blocks until the update completes. A failure in the task
                                ' is raised here as an exception, and the Catch at the end of the
                                ' method handles it.
                                PLC.IO_db._repository.UpdateAsync(temp(0)).Wait()
                            Else
                                ' A new row gets text only in the two slots for the current
                                ' language (R_EN and E_EN here; R_CN and E_CN in the Chinese
                                ' branch below), and empty strings elsewhere.
                                PLC.IO_db.Add(addrValue, Module1.Bit_Type.X.ToString, "", Remarks, "", Explain)
                            End If
                        ' The Chinese fields are written whenever the system language is anything
                        ' but English.
                        Case Else
                            If temp.Count > 0 Then
                                ' The English fields of the existing row stay untouched here,
                                ' mirroring the English branch.
                                temp(0).R_CN = Remarks
                                temp(0).E_CN = Explain
                                PLC.IO_db._repository.UpdateAsync(temp(0)).Wait()
                            Else
                                ' Chinese text takes the R_CN and E_CN slots.
                                PLC.IO_db.Add(addrValue, Module1.Bit_Type.X.ToString, Remarks, "", Explain, "")
                            End If
                    End Select

                ' Y-type word addresses follow the same lookup, update and insert steps as WX,
                ' keyed on the bit-type name "Y".
                Case Module1.Data_Type.WY
                    Dim addrValue As Double = Addr
                    Dim temp As List(Of Io_row) = PLC.IO_db._repository.GetListAsync(Of Io_row)(Function(x) x.Addr = addrValue AndAlso x.Type = Module1.Bit_Type.Y.ToString, 0, 50, False).Result.Item1.OrderBy(Function(o) o.Addr).ToList
                    Select Case Language.SysLanguage
                        Case Language.LanguageEnum.英文
                            If temp.Count > 0 Then
                                temp(0).R_EN = Remarks
                                temp(0).E_EN = Explain
                                PLC.IO_db._repository.UpdateAsync(temp(0)).Wait()
                            Else
                                ' The new Y row gets text only in the English slots, in the same
                                ' argument order as the X case above.
                                PLC.IO_db.Add(addrValue, Module1.Bit_Type.Y.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If temp.Count > 0 Then
                                temp(0).R_CN = Remarks
                                temp(0).E_CN = Explain
                                PLC.IO_db._repository.UpdateAsync(temp(0)).Wait()
                            Else
                                PLC.IO_db.Add(addrValue, Module1.Bit_Type.Y.ToString, Remarks, "", Explain, "")
                            End If
                    End Select

                ' R-type words are stored under the bit-type name "R". Addr is again compared
                ' without rounding.
                Case Module1.Data_Type.WR
                    Dim addrValue As Double = Addr
                    Dim temp As List(Of Io_row) = PLC.IO_db._repository.GetListAsync(Of Io_row)(Function(x) x.Addr = addrValue AndAlso x.Type = Module1.Bit_Type.R.ToString, 0, 50, False).Result.Item1.OrderBy(Function(o) o.Addr).ToList
                    Select Case Language.SysLanguage
                        Case Language.LanguageEnum.英文
                            If temp.Count > 0 Then
                                temp(0).R_EN = Remarks
                                temp(0).E_EN = Explain
                                PLC.IO_db._repository.UpdateAsync(temp(0)).Wait()
                            Else
                                PLC.IO_db.Add(addrValue, Module1.Bit_Type.R.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If temp.Count > 0 Then
                                temp(0).R_CN = Remarks
                                temp(0).E_CN = Explain
                                PLC.IO_db._repository.UpdateAsync(temp(0)).Wait()
                            Else
                                PLC.IO_db.Add(addrValue, Module1.Bit_Type.R.ToString, Remarks, "", Explain, "")
                            End If
                    End Select

                ' HR words are keyed on "HR". This two-letter name must match the stored Type text
                ' exactly, or the query finds nothing and a second row is added.
                Case Module1.Data_Type.WHR
                    Dim addrValue As Double = Addr
                    Dim temp As List(Of Io_row) = PLC.IO_db._repository.GetListAsync(Of Io_row)(Function(x) x.Addr = addrValue AndAlso x.Type = Module1.Bit_Type.HR.ToString, 0, 50, False).Result.Item1.OrderBy(Function(o) o.Addr).ToList
                    Select Case Language.SysLanguage
                        Case Language.LanguageEnum.英文
                            If temp.Count > 0 Then
                                temp(0).R_EN = Remarks
                                temp(0).E_EN = Explain
                                PLC.IO_db._repository.UpdateAsync(temp(0)).Wait()
                            Else
                                PLC.IO_db.Add(addrValue, Module1.Bit_Type.HR.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If temp.Count > 0 Then
                                temp(0).R_CN = Remarks
                                temp(0).E_CN = Explain
                                PLC.IO_db._repository.UpdateAsync(temp(0)).Wait()
                            Else
                                PLC.IO_db.Add(addrValue, Module1.Bit_Type.HR.ToString, Remarks, "", Explain, "")
                            End If
                    End Select

                ' S-type words are keyed on "S", with the same per-language field choice.
                Case Module1.Data_Type.WS
                    Dim addrValue As Double = Addr
                    Dim temp As List(Of Io_row) = PLC.IO_db._repository.GetListAsync(Of Io_row)(Function(x) x.Addr = addrValue AndAlso x.Type = Module1.Bit_Type.S.ToString, 0, 50, False).Result.Item1.OrderBy(Function(o) o.Addr).ToList
                    Select Case Language.SysLanguage
                        Case Language.LanguageEnum.英文
                            If temp.Count > 0 Then
                                temp(0).R_EN = Remarks
                                temp(0).E_EN = Explain
                                PLC.IO_db._repository.UpdateAsync(temp(0)).Wait()
                            Else
                                PLC.IO_db.Add(addrValue, Module1.Bit_Type.S.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If temp.Count > 0 Then
                                temp(0).R_CN = Remarks
                                temp(0).E_CN = Explain
                                PLC.IO_db._repository.UpdateAsync(temp(0)).Wait()
                            Else
                                PLC.IO_db.Add(addrValue, Module1.Bit_Type.S.ToString, Remarks, "", Explain, "")
                            End If
                    End Select

                ' L-type words are keyed on "L". This is the last case that uses Addr without Int.
                Case Module1.Data_Type.WL
                    Dim addrValue As Double = Addr
                    Dim temp As List(Of Io_row) = PLC.IO_db._repository.GetListAsync(Of Io_row)(Function(x) x.Addr = addrValue AndAlso x.Type = Module1.Bit_Type.L.ToString, 0, 50, False).Result.Item1.OrderBy(Function(o) o.Addr).ToList
                    Select Case Language.SysLanguage
                        Case Language.LanguageEnum.英文
                            If temp.Count > 0 Then
                                temp(0).R_EN = Remarks
                                temp(0).E_EN = Explain
                                PLC.IO_db._repository.UpdateAsync(temp(0)).Wait()
                            Else
                                PLC.IO_db.Add(addrValue, Module1.Bit_Type.L.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If temp.Count > 0 Then
                                temp(0).R_CN = Remarks
                                temp(0).E_CN = Explain
                                PLC.IO_db._repository.UpdateAsync(temp(0)).Wait()
                            Else
                                PLC.IO_db.Add(addrValue, Module1.Bit_Type.L.ToString, Remarks, "", Explain, "")
                            End If
                    End Select

                ' DT addresses pass through Int, which rounds down to a whole number. So Addr
                ' 100.7 is stored and looked up as 100. Int rounds toward negative infinity, so
                ' -1.5 would become -2. Any two addresses that round to the same integer share one
                ' remark row.
                Case Module1.Data_Type.DT
                    Dim addrValue As Double = Int(Addr)
                    ' The query is run with the rounded value, so it matches a row added by the
                    ' Add call below for the same integer address.
                    Dim temp As List(Of Io_row) = PLC.IO_db._repository.GetListAsync(Of Io_row)(Function(x) x.Addr = addrValue AndAlso x.Type = Module1.Bit_Type.DT.ToString, 0, 50, False).Result.Item1.OrderBy(Function(o) o.Addr).ToList
                    Select Case Language.SysLanguage
                        Case Language.LanguageEnum.英文
                            If temp.Count > 0 Then
                                temp(0).R_EN = Remarks
                                temp(0).E_EN = Explain
                                PLC.IO_db._repository.UpdateAsync(temp(0)).Wait()
                            Else
                                PLC.IO_db.Add(addrValue, Module1.Bit_Type.DT.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If temp.Count > 0 Then
                                temp(0).R_CN = Remarks
                                temp(0).E_CN = Explain
                                PLC.IO_db._repository.UpdateAsync(temp(0)).Wait()
                            Else
                                PLC.IO_db.Add(addrValue, Module1.Bit_Type.DT.ToString, Remarks, "", Explain, "")
                            End If
                    End Select

                ' LW addresses are rounded down with Int like DT, and stored under the type name
                ' "LW".
                Case Module1.Data_Type.LW
                    Dim addrValue As Double = Int(Addr)
                    Dim temp As List(Of Io_row) = PLC.IO_db._repository.GetListAsync(Of Io_row)(Function(x) x.Addr = addrValue AndAlso x.Type = Module1.Bit_Type.LW.ToString, 0, 50, False).Result.Item1.OrderBy(Function(o) o.Addr).ToList
                    Select Case Language.SysLanguage
                        Case Language.LanguageEnum.英文
                            If temp.Count > 0 Then
                                temp(0).R_EN = Remarks
                                temp(0).E_EN = Explain
                                PLC.IO_db._repository.UpdateAsync(temp(0)).Wait()
                            Else
                                PLC.IO_db.Add(addrValue, Module1.Bit_Type.LW.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If temp.Count > 0 Then
                                temp(0).R_CN = Remarks
                                temp(0).E_CN = Explain
                                PLC.IO_db._repository.UpdateAsync(temp(0)).Wait()
                            Else
                                PLC.IO_db.Add(addrValue, Module1.Bit_Type.LW.ToString, Remarks, "", Explain, "")
                            End If
                    End Select

                ' The three timer data types all map to the one bit type "T". A remark saved
                ' through a T_SV, T_SV1 or T_EV control at the same rounded address writes the
                ' same row. For example, T_SV at 5 and then T_EV at 5 both update the row (5,
                ' "T"), and the later call overwrites the earlier text in the current language.
                Case Module1.Data_Type.T_SV, Module1.Data_Type.T_SV1, Module1.Data_Type.T_EV
                    Dim addrValue As Double = Int(Addr)
                    ' Because the three timer types share the key, this lookup does not know which
                    ' of them created the row.
                    Dim temp As List(Of Io_row) = PLC.IO_db._repository.GetListAsync(Of Io_row)(Function(x) x.Addr = addrValue AndAlso x.Type = Module1.Bit_Type.T.ToString, 0, 50, False).Result.Item1.OrderBy(Function(o) o.Addr).ToList
                    Select Case Language.SysLanguage
                        Case Language.LanguageEnum.英文
                            If temp.Count > 0 Then
                                temp(0).R_EN = Remarks
                                temp(0).E_EN = Explain
                                PLC.IO_db._repository.UpdateAsync(temp(0)).Wait()
                            Else
                                ' Whichever timer data type runs first creates the shared "T" row.
                                ' Later timer edits at that address update it instead of adding
                                ' another.
                                PLC.IO_db.Add(addrValue, Module1.Bit_Type.T.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If temp.Count > 0 Then
                                temp(0).R_CN = Remarks
                                temp(0).E_CN = Explain
                                PLC.IO_db._repository.UpdateAsync(temp(0)).Wait()
                            Else
                                PLC.IO_db.Add(addrValue, Module1.Bit_Type.T.ToString, Remarks, "", Explain, "")
                            End If
                    End Select

                ' Both counter data types share the bit type "CT", so setpoint and current-value
                ' controls at the same rounded address share one remark.
                Case Module1.Data_Type.C_SV, Module1.Data_Type.C_EV
                    Dim addrValue As Double = Int(Addr)
                    ' The filter uses "CT", not "C". A row stored under any other spelling is not
                    ' found here, and a second row would be created.
                    Dim temp As List(Of Io_row) = PLC.IO_db._repository.GetListAsync(Of Io_row)(Function(x) x.Addr = addrValue AndAlso x.Type = Module1.Bit_Type.CT.ToString, 0, 50, False).Result.Item1.OrderBy(Function(o) o.Addr).ToList
                    Select Case Language.SysLanguage
                        Case Language.LanguageEnum.英文
                            If temp.Count > 0 Then
                                temp(0).R_EN = Remarks
                                temp(0).E_EN = Explain
                                PLC.IO_db._repository.UpdateAsync(temp(0)).Wait()
                            Else
                                ' A new counter row gets the English slots filled and empty
                                ' Chinese slots.
                                PLC.IO_db.Add(addrValue, Module1.Bit_Type.CT.ToString, "", Remarks, "", Explain)
                            End If
                        Case Else
                            If temp.Count > 0 Then
                                temp(0).R_CN = Remarks
                                temp(0).E_CN = Explain
                                PLC.IO_db._repository.UpdateAsync(temp(0)).Wait()
                            Else
                                ' A new counter row gets the Chinese slots filled and empty
                                ' English slots.
                                PLC.IO_db.Add(addrValue, Module1.Bit_Type.CT.ToString, Remarks, "", Explain, "")
                            End If
                    End Select

            End Select
        Catch ex As Exception
            ' Any failure lands here, including query or update errors raised through .Result or
            ' .Wait(), which arrive wrapped in an AggregateException. The full exception text is
            ' shown in a message box, and the method then returns normally, so the caller gets no
            ' signal that the save did not happen.
            MsgBox(ex.ToString)
        End Try

    End Sub

End Class
