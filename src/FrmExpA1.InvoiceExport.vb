' Copies stock invoices from the source data set tDS into the destination database, one invoice
' per row of tDS's Stock_F table. For each invoice it finds a matching destination invoice and
' keeps its number, or creates a new one; an older copy is skipped. It undoes the stock and
' journal effects of the old copy, deletes its lines, and copies the header, item lines and linked
' journal entry again. The shared fields T_NumRec (destination invoice number) and NumQ
' (destination journal number, 0 for none) carry each invoice's state from the lookup phase to the
' copy phase. Last, the source invoice and journal are flagged.
Partial Public Class FrmExpA1
    Inherits Form

    Private Sub Export_Stock_F(ByVal IsACC_D As Boolean)
        ' A failing statement rises to the export's handler in CmdOk_Click, which stops the copy
        ' and says so; the invoice it failed on is not marked as transferred.
        On Error GoTo 0
        ' The progress bar counts whole invoices: it goes up by one per source row, after DS is
        ' cleared, whether the invoice was copied or skipped.
        Bar1.Maximum = tDS.Tables("Stock_F").Rows.Count : Bar1.Value = 0
        For F As Integer = 0 To tDS.Tables("Stock_F").Rows.Count - 1
            ' Clearing the error state per invoice keeps the Err.Number checks at the end of the
            ' loop tied to this invoice only, not to an earlier one.
            Err.Clear()
            ' CodeInv 7 is matched on NumInv alone, while every other code also needs an equal
            ' NoInv. CDbl throws on an empty or non-numeric CodeInv.
            If CDbl(tDS.Tables("Stock_F").Rows(F).Item("CodeInv").ToString) = 7 Then
                Read_To_DataSet("SELECT * FROM [Stock_F] Where [NumInv] = '" & tDS.Tables("Stock_F").Rows(F).Item("NumInv").ToString.Replace("'", "''") & "' And [CodeInv] = 7", "Stock_F", DS)
            Else
                Read_To_DataSet("SELECT * FROM [Stock_F] Where [NumInv] = '" & tDS.Tables("Stock_F").Rows(F).Item("NumInv").ToString.Replace("'", "''") & "' And [NoInv] = '" & tDS.Tables("Stock_F").Rows(F).Item("NoInv").ToString.Replace("'", "''") & "'", "Stock_F", DS)
            End If
            ' No destination match means a new invoice. Add_Rec_Empty supplies the new header
            ' number, and a journal header number too when IsACC_D is set. Otherwise NumQ stays 0
            ' and no journal is copied later.
            If DS.Tables("Stock_F").Rows.Count = 0 Then
                T_NumRec = Add_Rec_Empty(13, "Stock_F") : NumQ = 0
                If IsACC_D Then NumQ = Add_Rec_Empty(12, "ACC_D")
            Else
                ' The source copy wins when its LastDate is equal to or later than the
                ' destination's. For example, source on the 5th against destination on the 3rd is
                ' re-copied. Source on the 1st against the 3rd goes to the Else branch and is
                ' skipped.
                If Not CDate(tDS.Tables("Stock_F").Rows(F).Item("LastDate").ToString) < CDate(DS.Tables("Stock_F").Rows(0).Item("LastDate").ToString) Then
                    ' The existing destination number is reused, so the copied header and lines
                    ' overwrite the same invoice rather than adding a new one.
                    T_NumRec = DS.Tables("Stock_F").Rows(0).Item("Number").ToString
                    If IsACC_D Then
                        ' NumRec on the destination invoice points to its journal header. Reading
                        ' ACC_D here lets the code check below whether that header still exists.
                        NumQ = DS.Tables("Stock_F").Rows(0).Item("NumRec").ToString
                        Read_To_DataSet("SELECT * FROM [ACC_D] Where [Number] = " & NumQ, "ACC_D", DS)
                        ' The Send text is converted to Boolean, so the stored value must read as
                        ' True or False. Only a sent invoice has its journal lines reversed.
                        If DS.Tables("Stock_F").Rows(0).Item("Send").ToString Then
                            Read_To_DataSet("SELECT * FROM [ACC_E] Where [Number] = " & NumQ & " Order By [Num]", "ACC_E", DS)
                            For I As Integer = 0 To DS.Tables("ACC_E").Rows.Count - 1
                                ' Each journal line is undone with Make_HR and its amount negated:
                                ' the debit side (Maden) with True, otherwise the credit side
                                ' (Daen) with False. A Daen of 0 is still passed here, unlike in
                                ' the copy phase.
                                If Val(DS.Tables("ACC_E").Rows(I).Item("Maden").ToString) <> 0 Then
                                    Make_HR(-Val(DS.Tables("ACC_E").Rows(I).Item("Maden").ToString), Val(DS.Tables("ACC_E").Rows(I).Item("SolM").ToString), DS.Tables("ACC_E").Rows(I).Item("Money").ToString, True, DS.Tables("ACC_E").Rows(I).Item("Code").ToString, DS.Tables("ACC_E").Rows(I).Item("Number").ToString, DS.Tables("ACC_E").Rows(I).Item("Date").ToString)
                                Else
                                    Make_HR(-Val(DS.Tables("ACC_E").Rows(I).Item("Daen").ToString), Val(DS.Tables("ACC_E").Rows(I).Item("SolM").ToString), DS.Tables("ACC_E").Rows(I).Item("Money").ToString, False, DS.Tables("ACC_E").Rows(I).Item("Code").ToString, DS.Tables("ACC_E").Rows(I).Item("Number").ToString, DS.Tables("ACC_E").Rows(I).Item("Date").ToString)
                                End If
                            Next
                            ' Next, a journal header that was not found gets a new number from
                            ' Add_Rec_Empty and replaces NumQ. Then all ACC_E lines under NumQ are
                            ' deleted, so the journal lines are copied fresh later on.
                            DS.Tables("ACC_E").Clear()
                        End If : If DS.Tables("ACC_D").Rows.Count = 0 Then : NumQ = Add_Rec_Empty(12, "ACC_D") : End If : DS.Tables("ACC_D").Clear() : Data_Delete("ACC_E", " Where [Number] = " & NumQ)
                    Else
                        ' With journals off, NumQ 0 stops the journal copy for this invoice.
                        NumQ = 0
                    End If
                    ' RadioButton1 switches on the item balance work. The old lines' effects are
                    ' undone here and the new lines' effects are applied in the copy phase.
                    If RadioButton1.Checked Then
                        Read_To_DataSet("SELECT * FROM [Stock_G] Where [Number] = " & T_NumRec & " Order By [Num]", "Stock_G", DS)
                        For J As Integer = 0 To DS.Tables("Stock_G").Rows.Count - 1
                            ' The reversal uses the destination invoice's old CodeInv, while the
                            ' copy phase uses the source CodeInv, so a changed invoice type is
                            ' undone as it was and applied as it now is. Codes other than those
                            ' listed get no reversal.
                            Select Case Val(DS.Tables("Stock_F").Rows(0).Item("CodeInv").ToString)
                                ' An empty TypeE marks a plain item line; any other value sends
                                ' the line to the Gather variant with its Gather field.
                                Case 0, 1, 2, 5, 8, 9 : If DS.Tables("Stock_G").Rows(J).Item("TypeE").ToString = "" Then
                                        ' Users_Check(11) chooses between two forms of each call:
                                        ' one passes the line's Type, the one ending in 11 passes
                                        ' its Serial instead.
                                        If Users_Check(11) Then
                                            Remove_Items_Balance(DS.Tables("Stock_F").Rows(0).Item("NoInv").ToString, DS.Tables("Stock_F").Rows(0).Item("Money").ToString, DS.Tables("Stock_F").Rows(0).Item("SolM").ToString, DS.Tables("Stock_F").Rows(0).Item("Total").ToString, DS.Tables("Stock_F").Rows(0).Item("SolOther").ToString, DS.Tables("Stock_F").Rows(0).Item("SolH").ToString, DS.Tables("Stock_F").Rows(0).Item("Send").ToString, DS.Tables("Stock_G").Rows(J).Item("Code").ToString, DS.Tables("Stock_G").Rows(J).Item("Stock").ToString, DS.Tables("Stock_G").Rows(J).Item("Mensure").ToString, DS.Tables("Stock_G").Rows(J).Item("Color").ToString, DS.Tables("Stock_G").Rows(J).Item("Type").ToString, DS.Tables("Stock_G").Rows(J).Item("Qty").ToString, DS.Tables("Stock_G").Rows(J).Item("Total").ToString, DS.Tables("Stock_G").Rows(J).Item("SolRet").ToString, DS.Tables("Stock_F").Rows(0).Item("Number").ToString, DS.Tables("Stock_F").Rows(0).Item("Pay").ToString)
                                        Else
                                            Remove_Items_Balance11(DS.Tables("Stock_F").Rows(0).Item("NoInv").ToString, DS.Tables("Stock_F").Rows(0).Item("Money").ToString, DS.Tables("Stock_F").Rows(0).Item("SolM").ToString, DS.Tables("Stock_F").Rows(0).Item("Total").ToString, DS.Tables("Stock_F").Rows(0).Item("SolOther").ToString, DS.Tables("Stock_F").Rows(0).Item("SolH").ToString, DS.Tables("Stock_F").Rows(0).Item("Send").ToString, DS.Tables("Stock_G").Rows(J).Item("Code").ToString, DS.Tables("Stock_G").Rows(J).Item("Stock").ToString, DS.Tables("Stock_G").Rows(J).Item("Mensure").ToString, DS.Tables("Stock_G").Rows(J).Item("Color").ToString, DS.Tables("Stock_G").Rows(J).Item("Serial").ToString, DS.Tables("Stock_G").Rows(J).Item("Qty").ToString, DS.Tables("Stock_G").Rows(J).Item("Total").ToString, DS.Tables("Stock_G").Rows(J).Item("SolRet").ToString, DS.Tables("Stock_F").Rows(0).Item("Number").ToString, DS.Tables("Stock_F").Rows(0).Item("Pay").ToString)
                                        End If
                                    Else
                                        If Users_Check(11) Then
                                            Remove_Items_Gather(DS.Tables("Stock_F").Rows(0).Item("NoInv").ToString, DS.Tables("Stock_F").Rows(0).Item("Money").ToString, DS.Tables("Stock_F").Rows(0).Item("SolM").ToString, DS.Tables("Stock_F").Rows(0).Item("Send").ToString, DS.Tables("Stock_G").Rows(J).Item("Code").ToString, DS.Tables("Stock_G").Rows(J).Item("Stock").ToString, DS.Tables("Stock_G").Rows(J).Item("Mensure").ToString, DS.Tables("Stock_G").Rows(J).Item("Color").ToString, DS.Tables("Stock_G").Rows(J).Item("Type").ToString, DS.Tables("Stock_G").Rows(J).Item("Qty").ToString, DS.Tables("Stock_G").Rows(J).Item("Total").ToString, DS.Tables("Stock_G").Rows(J).Item("Gather").ToString, DS.Tables("Stock_F").Rows(0).Item("Number").ToString, DS.Tables("Stock_F").Rows(0).Item("Pay").ToString)
                                        Else
                                            Remove_Items_Gather11(DS.Tables("Stock_F").Rows(0).Item("NoInv").ToString, DS.Tables("Stock_F").Rows(0).Item("Money").ToString, DS.Tables("Stock_F").Rows(0).Item("SolM").ToString, DS.Tables("Stock_F").Rows(0).Item("Send").ToString, DS.Tables("Stock_G").Rows(J).Item("Code").ToString, DS.Tables("Stock_G").Rows(J).Item("Stock").ToString, DS.Tables("Stock_G").Rows(J).Item("Mensure").ToString, DS.Tables("Stock_G").Rows(J).Item("Color").ToString, DS.Tables("Stock_G").Rows(J).Item("Serial").ToString, DS.Tables("Stock_G").Rows(J).Item("Qty").ToString, DS.Tables("Stock_G").Rows(J).Item("Total").ToString, DS.Tables("Stock_G").Rows(J).Item("Gather").ToString, DS.Tables("Stock_F").Rows(0).Item("Number").ToString, DS.Tables("Stock_F").Rows(0).Item("Pay").ToString)
                                        End If
                                    End If
                                ' Code 6 has its own pair of reversal routines; the plain-item
                                ' form also takes the line's VAT and the invoice's SolNet.
                                Case 6 : If DS.Tables("Stock_G").Rows(J).Item("TypeE").ToString = "" Then
                                        If Users_Check(11) Then
                                            Remove_Balance_Items(DS.Tables("Stock_G").Rows(J).Item("VAT").ToString, DS.Tables("Stock_F").Rows(0).Item("SolNet").ToString, DS.Tables("Stock_F").Rows(0).Item("SolOther").ToString, DS.Tables("Stock_F").Rows(0).Item("Send").ToString, DS.Tables("Stock_G").Rows(J).Item("Code").ToString, DS.Tables("Stock_G").Rows(J).Item("Stock").ToString, DS.Tables("Stock_G").Rows(J).Item("Mensure").ToString, DS.Tables("Stock_G").Rows(J).Item("Color").ToString, DS.Tables("Stock_G").Rows(J).Item("Type").ToString, DS.Tables("Stock_G").Rows(J).Item("Qty").ToString, DS.Tables("Stock_G").Rows(J).Item("Total").ToString, DS.Tables("Stock_F").Rows(0).Item("Money").ToString, DS.Tables("Stock_F").Rows(0).Item("SolM").ToString, DS.Tables("Stock_F").Rows(0).Item("Number").ToString, DS.Tables("Stock_F").Rows(0).Item("Pay").ToString)
                                        Else
                                            Remove_Balance_Items11(DS.Tables("Stock_G").Rows(J).Item("VAT").ToString, DS.Tables("Stock_F").Rows(0).Item("SolNet").ToString, DS.Tables("Stock_F").Rows(0).Item("SolOther").ToString, DS.Tables("Stock_F").Rows(0).Item("Send").ToString, DS.Tables("Stock_G").Rows(J).Item("Code").ToString, DS.Tables("Stock_G").Rows(J).Item("Stock").ToString, DS.Tables("Stock_G").Rows(J).Item("Mensure").ToString, DS.Tables("Stock_G").Rows(J).Item("Color").ToString, DS.Tables("Stock_G").Rows(J).Item("Serial").ToString, DS.Tables("Stock_G").Rows(J).Item("Qty").ToString, DS.Tables("Stock_G").Rows(J).Item("Total").ToString, DS.Tables("Stock_F").Rows(0).Item("Money").ToString, DS.Tables("Stock_F").Rows(0).Item("SolM").ToString, DS.Tables("Stock_F").Rows(0).Item("Number").ToString, DS.Tables("Stock_F").Rows(0).Item("Pay").ToString)
                                        End If
                                    Else
                                        If Users_Check(11) Then
                                            Remove_Gather_Items(DS.Tables("Stock_F").Rows(0).Item("Send").ToString, DS.Tables("Stock_G").Rows(J).Item("Code").ToString, DS.Tables("Stock_G").Rows(J).Item("Stock").ToString, DS.Tables("Stock_G").Rows(J).Item("Mensure").ToString, DS.Tables("Stock_G").Rows(J).Item("Color").ToString, DS.Tables("Stock_G").Rows(J).Item("Type").ToString, DS.Tables("Stock_G").Rows(J).Item("Qty").ToString, DS.Tables("Stock_G").Rows(J).Item("Total").ToString, DS.Tables("Stock_G").Rows(J).Item("Gather").ToString, DS.Tables("Stock_F").Rows(0).Item("Money").ToString, DS.Tables("Stock_F").Rows(0).Item("SolM").ToString, DS.Tables("Stock_F").Rows(0).Item("Number").ToString, DS.Tables("Stock_F").Rows(0).Item("Pay").ToString)
                                        Else
                                            Remove_Gather_Items11(DS.Tables("Stock_F").Rows(0).Item("Send").ToString, DS.Tables("Stock_G").Rows(J).Item("Code").ToString, DS.Tables("Stock_G").Rows(J).Item("Stock").ToString, DS.Tables("Stock_G").Rows(J).Item("Mensure").ToString, DS.Tables("Stock_G").Rows(J).Item("Color").ToString, DS.Tables("Stock_G").Rows(J).Item("Serial").ToString, DS.Tables("Stock_G").Rows(J).Item("Qty").ToString, DS.Tables("Stock_G").Rows(J).Item("Total").ToString, DS.Tables("Stock_G").Rows(J).Item("Gather").ToString, DS.Tables("Stock_F").Rows(0).Item("Money").ToString, DS.Tables("Stock_F").Rows(0).Item("SolM").ToString, DS.Tables("Stock_F").Rows(0).Item("Number").ToString, DS.Tables("Stock_F").Rows(0).Item("Pay").ToString)
                                        End If
                                    End If
                                ' A code 7 invoice stores its lines in pairs: row J gives the
                                ' source stock and row J+1 the target stock. J += 1 and Next
                                ' together step by two. For example, four rows are handled as
                                ' (0,1) and (2,3). An odd row count makes Rows(J+1) fail on the
                                ' last row.
                                Case 7 : If Users_Check(11) Then
                                        Remove_Moving_Items(DS.Tables("Stock_F").Rows(0).Item("Send").ToString, DS.Tables("Stock_G").Rows(J).Item("Code").ToString, DS.Tables("Stock_G").Rows(J).Item("Stock").ToString, DS.Tables("Stock_G").Rows(J + 1).Item("Stock").ToString, DS.Tables("Stock_G").Rows(J).Item("Mensure").ToString, DS.Tables("Stock_G").Rows(J).Item("Color").ToString, DS.Tables("Stock_G").Rows(J).Item("Type").ToString, DS.Tables("Stock_G").Rows(J).Item("Qty").ToString, DS.Tables("Stock_F").Rows(0).Item("Pay").ToString)
                                    Else
                                        Remove_Moving_Items11(DS.Tables("Stock_F").Rows(0).Item("Send").ToString, DS.Tables("Stock_G").Rows(J).Item("Code").ToString, DS.Tables("Stock_G").Rows(J).Item("Stock").ToString, DS.Tables("Stock_G").Rows(J + 1).Item("Stock").ToString, DS.Tables("Stock_G").Rows(J).Item("Mensure").ToString, DS.Tables("Stock_G").Rows(J).Item("Color").ToString, DS.Tables("Stock_G").Rows(J).Item("Serial").ToString, DS.Tables("Stock_G").Rows(J).Item("Qty").ToString, DS.Tables("Stock_F").Rows(0).Item("Pay").ToString)
                                    End If : J += 1
                            End Select
                        Next : DS.Tables("Stock_G").Clear()
                    End If
                    ' Old item lines are removed here, whether or not balances were reversed. So
                    ' are the Stock_D rows tied to this invoice that have a non-empty CodeB and a
                    ' non-zero NumInv.
                    Data_Delete("Stock_G", " Where [Number] = " & T_NumRec) : Data_Delete("Stock_D", " Where [CodeB] <> '' And [NumInv] <> 0 And [NumInv] = " & T_NumRec)
                Else
                    ' An older source copy leaves both numbers at 0, so the copy phase below is
                    ' skipped for this invoice.
                    T_NumRec = 0 : NumQ = 0
                End If
            End If : DS.Clear() : Bar1.Value += 1
            ' The header copy runs for every source row, with T_NumRec set to 0 when the invoice
            ' was skipped.
            Add_To_Data(T_NumRec, "Stock_F", F)
            If RadioButton1.Checked And CDbl(tDS.Tables("Stock_F").Rows(F).Item("CodeInv").ToString) = 7 Then
                ' Transfer invoices get fixed NoInv and NoInvE labels in place of the copied
                ' values.
                Data_UpDate("Stock_F", "[NoInv] = 'مناقلة', [NoInvE] = 'Transfers Of Items'", " Where [Number] = " & T_NumRec)
            End If
            ' SumRate, SolRet and R are reset per invoice, so a sum never carries over from the
            ' previous invoice.
            If T_NumRec > 0 Then : SumRate = 0 : SolRet = 0 : R = 0
                ' Source lines are read by the source invoice's own Number and written under the
                ' destination number T_NumRec.
                tRead_To_DataSet("SELECT * FROM [Stock_G] Where [Number] = " & tDS.Tables("Stock_F").Rows(F).Item("Number").ToString & " Order By [Num]", "Stock_G", tDS)
                For J As Integer = 0 To tDS.Tables("Stock_G").Rows.Count - 1
                    Add_To_Data(T_NumRec, "Stock_G", J)
                Next : tDS.Tables("Stock_G").Clear()
                If RadioButton1.Checked Then
                    ' The lines are re-read from the destination, so balance effects are applied
                    ' from the stored copies.
                    Read_To_DataSet("SELECT * FROM [Stock_G] Where [Number] = " & T_NumRec & " Order By [Num]", "Stock_G", DS)
                    For J As Integer = 0 To DS.Tables("Stock_G").Rows.Count - 1
                        Select Case Val(tDS.Tables("Stock_F").Rows(F).Item("CodeInv").ToString)
                            Case 0, 1, 2, 5, 8, 9
                                ' FoFo is set to the source row index before the Stock_D copy of
                                ' each line.
                                FoFo = F : Add_To_Data(T_NumRec, "Stock_D", J)
                                If DS.Tables("Stock_G").Rows(J).Item("TypeE").ToString = "" Then
                                    If Val(tDS.Tables("Stock_F").Rows(F).Item("Total").ToString) <> 0 Then
                                        ' R is the line's share of the invoice's SolOther minus
                                        ' SolH, in proportion to its Total. For example, a line
                                        ' Total of 200, SolOther 30, SolH 10 and invoice Total
                                        ' 1000 gives 200×20/1000 = 4. A zero invoice Total gives R
                                        ' = 0 and avoids dividing by zero.
                                        R = Math.Round(Val(DS.Tables("Stock_G").Rows(J).Item("Total").ToString) * (Val(tDS.Tables("Stock_F").Rows(F).Item("SolOther").ToString) - Val(tDS.Tables("Stock_F").Rows(F).Item("SolH").ToString)) / Val(tDS.Tables("Stock_F").Rows(F).Item("Total").ToString), Users_Digits)
                                    Else
                                        R = 0
                                    End If
                                    If Users_Check(11) Then
                                        Add_Items_Balance(tDS.Tables("Stock_F").Rows(F).Item("NoInv").ToString, tDS.Tables("Stock_F").Rows(F).Item("Money").ToString, Val(tDS.Tables("Stock_F").Rows(F).Item("SolM").ToString), R, tDS.Tables("Stock_F").Rows(F).Item("Send").ToString, DS.Tables("Stock_G").Rows(J).Item("Code").ToString, DS.Tables("Stock_G").Rows(J).Item("Stock").ToString, DS.Tables("Stock_G").Rows(J).Item("Mensure").ToString, DS.Tables("Stock_G").Rows(J).Item("Color").ToString, DS.Tables("Stock_G").Rows(J).Item("Type").ToString, Val(DS.Tables("Stock_G").Rows(J).Item("Qty").ToString), Val(DS.Tables("Stock_G").Rows(J).Item("UPrice").ToString), Val(DS.Tables("Stock_G").Rows(J).Item("Total").ToString), SolRet, T_NumRec, tDS.Tables("Stock_F").Rows(F).Item("Date").ToString, tDS.Tables("Stock_F").Rows(F).Item("Pay").ToString)
                                    Else
                                        Add_Items_Balance11(tDS.Tables("Stock_F").Rows(F).Item("NoInv").ToString, tDS.Tables("Stock_F").Rows(F).Item("Money").ToString, Val(tDS.Tables("Stock_F").Rows(F).Item("SolM").ToString), R, tDS.Tables("Stock_F").Rows(F).Item("Send").ToString, DS.Tables("Stock_G").Rows(J).Item("Code").ToString, DS.Tables("Stock_G").Rows(J).Item("Stock").ToString, DS.Tables("Stock_G").Rows(J).Item("Mensure").ToString, DS.Tables("Stock_G").Rows(J).Item("Color").ToString, Val(DS.Tables("Stock_G").Rows(J).Item("Serial").ToString), Val(DS.Tables("Stock_G").Rows(J).Item("Type").ToString), Val(DS.Tables("Stock_G").Rows(J).Item("Qty").ToString), Val(DS.Tables("Stock_G").Rows(J).Item("UPrice").ToString), Val(DS.Tables("Stock_G").Rows(J).Item("Total").ToString), SolRet, T_NumRec, tDS.Tables("Stock_F").Rows(F).Item("Date").ToString, tDS.Tables("Stock_F").Rows(F).Item("Pay").ToString)
                                    End If
                                    ' Whatever SolRet holds after the call is written to this line
                                    ' and added to SumRate. For example, lines with 1.25 and 0.75
                                    ' give 2. After each line, the statement that follows writes
                                    ' the running SumRate to the invoice header. Gather lines do
                                    ' not add to SumRate.
                                    Data_UpDate("Stock_G", "SolRet = " & Math.Round(SolRet, Users_Digits), " Where [TypeE] = '' And [Number] = " & T_NumRec & " And [Num] = " & Val(DS.Tables("Stock_G").Rows(J).Item("Num").ToString)) : SumRate = Math.Round(SumRate + SolRet, Users_Digits)
                                Else
                                    If Users_Check(11) Then
                                        Add_Items_Gather(T_NumRec, tDS.Tables("Stock_F").Rows(F).Item("NoInv").ToString, tDS.Tables("Stock_F").Rows(F).Item("Money").ToString, Val(tDS.Tables("Stock_F").Rows(F).Item("SolM").ToString), tDS.Tables("Stock_F").Rows(F).Item("Send").ToString, DS.Tables("Stock_G").Rows(J).Item("NumCode").ToString, DS.Tables("Stock_G").Rows(J).Item("Stock").ToString, DS.Tables("Stock_G").Rows(J).Item("Mensure").ToString, DS.Tables("Stock_G").Rows(J).Item("Color").ToString, DS.Tables("Stock_G").Rows(J).Item("Type").ToString, Val(DS.Tables("Stock_G").Rows(J).Item("Qty").ToString), DS.Tables("Stock_G").Rows(J).Item("Gather").ToString, Val(DS.Tables("Stock_G").Rows(J).Item("UPrice").ToString), False, tDS.Tables("Stock_F").Rows(F).Item("Date").ToString, tDS.Tables("Stock_F").Rows(F).Item("Pay").ToString)
                                    Else
                                        Add_Items_Gather11(T_NumRec, tDS.Tables("Stock_F").Rows(F).Item("NoInv").ToString, tDS.Tables("Stock_F").Rows(F).Item("Money").ToString, Val(tDS.Tables("Stock_F").Rows(F).Item("SolM").ToString), tDS.Tables("Stock_F").Rows(F).Item("Send").ToString, DS.Tables("Stock_G").Rows(J).Item("NumCode").ToString, DS.Tables("Stock_G").Rows(J).Item("Stock").ToString, DS.Tables("Stock_G").Rows(J).Item("Mensure").ToString, DS.Tables("Stock_G").Rows(J).Item("Color").ToString, Val(DS.Tables("Stock_G").Rows(J).Item("Serial").ToString), Val(DS.Tables("Stock_G").Rows(J).Item("Type").ToString), Val(DS.Tables("Stock_G").Rows(J).Item("Qty").ToString), DS.Tables("Stock_G").Rows(J).Item("Gather").ToString, Val(DS.Tables("Stock_G").Rows(J).Item("UPrice").ToString), False, tDS.Tables("Stock_F").Rows(F).Item("Date").ToString, tDS.Tables("Stock_F").Rows(F).Item("Pay").ToString)
                                    End If
                                End If : Data_UpDate("Stock_F", "SolRet = " & Math.Round(SumRate, Users_Digits), " Where [Number] = " & T_NumRec)
                            ' For code 6, R spreads SolOther over the lines by their share of
                            ' SolNet. For example, a line Total of 150, SolOther 20 and SolNet 600
                            ' gives 150×20/600 = 5. A zero SolNet gives 0.
                            Case 6
                                If DS.Tables("Stock_G").Rows(J).Item("TypeE").ToString = "" Then
                                    If Val(tDS.Tables("Stock_F").Rows(F).Item("SolNet").ToString) <> 0 Then
                                        R = Math.Round(Val(DS.Tables("Stock_G").Rows(J).Item("Total").ToString) * Val(tDS.Tables("Stock_F").Rows(F).Item("SolOther").ToString) / Val(tDS.Tables("Stock_F").Rows(F).Item("SolNet").ToString), Users_Digits)
                                    Else
                                        R = 0
                                    End If
                                    If Users_Check(11) Then
                                        Add_Balance_Items(Val(DS.Tables("Stock_G").Rows(J).Item("VAT").ToString), R, tDS.Tables("Stock_F").Rows(F).Item("Send").ToString, DS.Tables("Stock_G").Rows(J).Item("Code").ToString, DS.Tables("Stock_G").Rows(J).Item("Stock").ToString, DS.Tables("Stock_G").Rows(J).Item("Mensure").ToString, DS.Tables("Stock_G").Rows(J).Item("Color").ToString, DS.Tables("Stock_G").Rows(J).Item("Type").ToString, Val(DS.Tables("Stock_G").Rows(J).Item("Qty").ToString), Val(DS.Tables("Stock_G").Rows(J).Item("UPrice").ToString), Val(DS.Tables("Stock_G").Rows(J).Item("Total").ToString), tDS.Tables("Stock_F").Rows(F).Item("Money").ToString, tDS.Tables("Stock_F").Rows(F).Item("SolM").ToString, T_NumRec, tDS.Tables("Stock_F").Rows(F).Item("Date").ToString, tDS.Tables("Stock_F").Rows(F).Item("Pay").ToString)
                                    Else
                                        Add_Balance_Items11(Val(DS.Tables("Stock_G").Rows(J).Item("VAT").ToString), R, tDS.Tables("Stock_F").Rows(F).Item("Send").ToString, DS.Tables("Stock_G").Rows(J).Item("Code").ToString, DS.Tables("Stock_G").Rows(J).Item("Stock").ToString, DS.Tables("Stock_G").Rows(J).Item("Mensure").ToString, DS.Tables("Stock_G").Rows(J).Item("Color").ToString, Val(DS.Tables("Stock_G").Rows(J).Item("Serial").ToString), Val(DS.Tables("Stock_G").Rows(J).Item("Type").ToString), Val(DS.Tables("Stock_G").Rows(J).Item("Qty").ToString), Val(DS.Tables("Stock_G").Rows(J).Item("UPrice").ToString), Val(DS.Tables("Stock_G").Rows(J).Item("Total").ToString), tDS.Tables("Stock_F").Rows(F).Item("Money").ToString, tDS.Tables("Stock_F").Rows(F).Item("SolM").ToString, T_NumRec, tDS.Tables("Stock_F").Rows(F).Item("Date").ToString, tDS.Tables("Stock_F").Rows(F).Item("Pay").ToString)
                                    End If
                                Else
                                    If Users_Check(11) Then
                                        Add_Gather_Items(T_NumRec, tDS.Tables("Stock_F").Rows(F).Item("Send").ToString, DS.Tables("Stock_G").Rows(J).Item("NumCode").ToString, DS.Tables("Stock_G").Rows(J).Item("Stock").ToString, DS.Tables("Stock_G").Rows(J).Item("Mensure").ToString, DS.Tables("Stock_G").Rows(J).Item("Color").ToString, DS.Tables("Stock_G").Rows(J).Item("Type").ToString, Val(DS.Tables("Stock_G").Rows(J).Item("Qty").ToString), DS.Tables("Stock_G").Rows(J).Item("Gather").ToString, Val(DS.Tables("Stock_G").Rows(J).Item("UPrice").ToString), False, tDS.Tables("Stock_F").Rows(F).Item("Money").ToString, tDS.Tables("Stock_F").Rows(F).Item("SolM").ToString, tDS.Tables("Stock_F").Rows(F).Item("Date").ToString, tDS.Tables("Stock_F").Rows(F).Item("Pay").ToString)
                                    Else
                                        Add_Gather_Items11(T_NumRec, tDS.Tables("Stock_F").Rows(F).Item("Send").ToString, DS.Tables("Stock_G").Rows(J).Item("NumCode").ToString, DS.Tables("Stock_G").Rows(J).Item("Stock").ToString, DS.Tables("Stock_G").Rows(J).Item("Mensure").ToString, DS.Tables("Stock_G").Rows(J).Item("Color").ToString, Val(DS.Tables("Stock_G").Rows(J).Item("Serial").ToString), Val(DS.Tables("Stock_G").Rows(J).Item("Type").ToString), Val(DS.Tables("Stock_G").Rows(J).Item("Qty").ToString), DS.Tables("Stock_G").Rows(J).Item("Gather").ToString, Val(DS.Tables("Stock_G").Rows(J).Item("UPrice").ToString), False, tDS.Tables("Stock_F").Rows(F).Item("Money").ToString, tDS.Tables("Stock_F").Rows(F).Item("SolM").ToString, tDS.Tables("Stock_F").Rows(F).Item("Date").ToString, tDS.Tables("Stock_F").Rows(F).Item("Pay").ToString)
                                    End If
                                End If
                            ' As in the reversal, transfer lines come in from/to pairs, and J += 1
                            ' skips the second row of each pair.
                            Case 7
                                If Users_Check(11) Then
                                    Add_Moving_Items(tDS.Tables("Stock_F").Rows(F).Item("Send").ToString, DS.Tables("Stock_G").Rows(J).Item("Code").ToString, DS.Tables("Stock_G").Rows(J).Item("Stock").ToString, DS.Tables("Stock_G").Rows(J + 1).Item("Stock").ToString, DS.Tables("Stock_G").Rows(J).Item("Mensure").ToString, DS.Tables("Stock_G").Rows(J).Item("Color").ToString, DS.Tables("Stock_G").Rows(J).Item("Type").ToString, Val(DS.Tables("Stock_G").Rows(J).Item("Qty").ToString), tDS.Tables("Stock_F").Rows(F).Item("Pay").ToString)
                                Else
                                    Add_Moving_Items11(tDS.Tables("Stock_F").Rows(F).Item("Send").ToString, DS.Tables("Stock_G").Rows(J).Item("Code").ToString, DS.Tables("Stock_G").Rows(J).Item("Stock").ToString, DS.Tables("Stock_G").Rows(J + 1).Item("Stock").ToString, DS.Tables("Stock_G").Rows(J).Item("Mensure").ToString, DS.Tables("Stock_G").Rows(J).Item("Color").ToString, Val(DS.Tables("Stock_G").Rows(J).Item("Serial").ToString), Val(DS.Tables("Stock_G").Rows(J).Item("Qty").ToString), tDS.Tables("Stock_F").Rows(F).Item("Pay").ToString)
                                End If : J += 1
                        End Select
                    Next : DS.Tables("Stock_G").Clear() : t_NumInv = T_NumRec
                End If
                ' With a journal number set, the source journal header found by the invoice's
                ' NumRec is copied under NumQ, followed by its lines.
                If NumQ <> 0 Then : tRead_To_DataSet("SELECT * FROM [ACC_D] Where [Number] = " & tDS.Tables("Stock_F").Rows(F).Item("NumRec").ToString, "ACC_D", tDS) : Add_To_Data(NumQ, "ACC_D", 0) : tDS.Tables("ACC_D").Clear()
                    tRead_To_DataSet("SELECT * FROM [ACC_E] Where [Number] = " & tDS.Tables("Stock_F").Rows(F).Item("NumRec").ToString & " Order By [Num]", "ACC_E", tDS)
                    For J As Integer = 0 To tDS.Tables("ACC_E").Rows.Count - 1
                        ' t_NumInv is set before each line is copied: 0 when the line's NumDoc is
                        ' 0, otherwise the destination invoice number T_NumRec.
                        t_NumInv = tDS.Tables("ACC_E").Rows(J).Item("NumDoc").ToString : If t_NumInv <> 0 Then t_NumInv = T_NumRec
                        Add_To_Data(NumQ, "ACC_E", J)
                        ' The journal effect is applied here with positive amounts, the mirror of
                        ' the reversal. A line with both Maden and Daen at 0 is skipped.
                        If Val(tDS.Tables("ACC_E").Rows(J).Item("Maden").ToString) <> 0 Then
                            Make_HR(Val(tDS.Tables("ACC_E").Rows(J).Item("Maden").ToString), Val(tDS.Tables("ACC_E").Rows(J).Item("SolM").ToString), tDS.Tables("ACC_E").Rows(J).Item("Money").ToString, True, tDS.Tables("ACC_E").Rows(J).Item("Code").ToString, NumQ, tDS.Tables("ACC_E").Rows(J).Item("Date").ToString)
                        Else
                            If Val(tDS.Tables("ACC_E").Rows(J).Item("Daen").ToString) <> 0 Then
                                Make_HR(Val(tDS.Tables("ACC_E").Rows(J).Item("Daen").ToString), Val(tDS.Tables("ACC_E").Rows(J).Item("SolM").ToString), tDS.Tables("ACC_E").Rows(J).Item("Money").ToString, False, tDS.Tables("ACC_E").Rows(J).Item("Code").ToString, NumQ, tDS.Tables("ACC_E").Rows(J).Item("Date").ToString)
                            End If
                        End If
                    Next : tDS.Tables("ACC_E").Clear()
                End If
            End If
            ' When no error was raised for this invoice, the source invoice is marked as
            ' transferred in Payment or in CPay, depending on RadioButton3. The value -1 is the
            ' integer form of True.
            If Err.Number = 0 AndAlso RadioButton3.Checked = True Then
                tData_UpDate("Stock_F", "[Payment] = -1", " Where [Number] = " & tDS.Tables("Stock_F").Rows(F).Item("Number").ToString)
            ElseIf Err.Number = 0 Then
                tData_UpDate("Stock_F", "[CPay] = -1", " Where [Number] = " & tDS.Tables("Stock_F").Rows(F).Item("Number").ToString)
            End If
            ' When no error was raised, the source journal header is flagged as audited. This
            ' happens even when the invoice was skipped for being older.
            If IsACC_D AndAlso Err.Number = 0 Then tData_UpDate("ACC_D", "[Audit] = " & tChange_To_String(True), " Where [Number] = " & tDS.Tables("Stock_F").Rows(F).Item("NumRec").ToString)
            ' DoEvents lets the form repaint the progress bar and handle input between invoices,
            ' since the whole loop runs on the UI thread.
            System.Windows.Forms.Application.DoEvents()
        Next
    End Sub

End Class
