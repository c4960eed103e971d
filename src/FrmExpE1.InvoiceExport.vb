Partial Public Class FrmExpE1
    Inherits Form

    ''' <summary>
    ''' Copies each invoice header listed in tDS.Tables("Stock_F") into the database that DS reads
    ''' from, together with its lines and, when IsACC_D is True, its linked ACC_D/ACC_E entry. A
    ''' matching invoice already there is either overwritten (source LastDate same or newer) or left
    ''' alone (target newer). The t-prefixed helpers read and update the source side (tDS); the
    ''' plain helpers read into DS and write the target. T_NumRec and NumQ carry the target invoice
    ''' and entry numbers from the matching phase to the copy phase of each pass.
    ''' </summary>
    Private Sub Export_Stock_F(IsACC_D As Boolean)
        ' A failing statement rises to the export's handler in CmdOk_Click, which stops the copy
        ' and says so; the invoice it failed on is not marked as transferred.
        On Error GoTo 0
        ' One bar step per source invoice; the step is taken after the matching phase, whether the
        ' invoice is copied or skipped.
        Bar1.Maximum = tDS.Tables("Stock_F").Rows.Count
        Bar1.Value = 0
        For I As Integer = 0 To tDS.Tables("Stock_F").Rows.Count - 1
            ' Clears any leftover error so the Err.Number checks at the end of this pass judge
            ' only this invoice.
            Err.Clear()
            ' A CodeInv 7 invoice is matched on NumInv and type only, because with RadioButton1
            ' checked its NoInv on the target is overwritten with fixed text further down, so a
            ' NoInv match would not find it again.
            If tDS.Tables("Stock_F").Rows(I)("CodeInv").ToString = 7 Then
                ' Single quotes in the key are doubled so the value stays inside the SQL string
                ' literal.
                Read_To_DataSet("SELECT * FROM [Stock_F] Where [NumInv] = '" & tDS.Tables("Stock_F").Rows(I)("NumInv").ToString.Replace("'", "''") & "' And [CodeInv] = 7", "Stock_F", DS)
            Else
                Read_To_DataSet("SELECT * FROM [Stock_F] Where [NumInv] = '" & tDS.Tables("Stock_F").Rows(I)("NumInv").ToString.Replace("'", "''") & "' And [NoInv] = '" & tDS.Tables("Stock_F").Rows(I)("NoInv").ToString.Replace("'", "''") & "'", "Stock_F", DS)
            End If
            ' Three outcomes: no match gives new empty records, a match no newer than the source
            ' is rebuilt in place, and a newer target leaves T_NumRec at 0 so nothing is copied.
            If DS.Tables("Stock_F").Rows.Count = 0 Then
                ' Blank target records are created first and their numbers kept, so the copy phase
                ' below fills them in. NumQ stays 0 unless an ACC_D header is wanted.
                T_NumRec = Add_Rec_Empty(13, "Stock_F")
                NumQ = 0
                If IsACC_D = True Then NumQ = Add_Rec_Empty(12, "ACC_D")
            ElseIf CDate(tDS.Tables("Stock_F").Rows(I)("LastDate").ToString) >= CDate(DS.Tables("Stock_F").Rows(0)("LastDate").ToString) Then
                ' The existing target invoice number is reused, so everything below clears and
                ' rebuilds that same invoice.
                T_NumRec = DS.Tables("Stock_F").Rows(0)("Number").ToString
                If IsACC_D Then
                    ' The target invoice's NumRec gives the number of its linked ACC_D header.
                    NumQ = DS.Tables("Stock_F").Rows(0)("NumRec").ToString
                    Read_To_DataSet("SELECT * FROM [ACC_D] Where [Number] = " & NumQ, "ACC_D", DS)
                    ' Earlier postings are undone only when the target invoice is flagged Send.
                    If DS.Tables("Stock_F").Rows(0)("Send").ToString Then
                        Read_To_DataSet("SELECT * FROM [ACC_E] Where [Number] = " & NumQ & " Order By [Num]", "ACC_E", DS)
                        For II As Integer = 0 To DS.Tables("ACC_E").Rows.Count - 1
                            If Val(DS.Tables("ACC_E").Rows(II)("Maden").ToString) <> 0 Then
                                ' Each ACC_E line is posted again with its amount negated,
                                ' cancelling its earlier effect. The Boolean is True for the Maden
                                ' side and False otherwise. A line with zero Maden always takes
                                ' the Daen branch, even when Daen is also zero.
                                Make_HR(-Val(DS.Tables("ACC_E").Rows(II)("Maden").ToString), Val(DS.Tables("ACC_E").Rows(II)("SolM").ToString), DS.Tables("ACC_E").Rows(II)("Money").ToString, True, DS.Tables("ACC_E").Rows(II)("Code").ToString, DS.Tables("ACC_E").Rows(II)("Number").ToString, DS.Tables("ACC_E").Rows(II)("Date").ToString)
                            Else
                                Make_HR(-Val(DS.Tables("ACC_E").Rows(II)("Daen").ToString), Val(DS.Tables("ACC_E").Rows(II)("SolM").ToString), DS.Tables("ACC_E").Rows(II)("Money").ToString, False, DS.Tables("ACC_E").Rows(II)("Code").ToString, DS.Tables("ACC_E").Rows(II)("Number").ToString, DS.Tables("ACC_E").Rows(II)("Date").ToString)
                            End If
                        Next
                        DS.Tables("ACC_E").Clear()
                    End If
                    ' If the header number from NumRec no longer exists in ACC_D, a fresh empty
                    ' header is created and NumQ moves to it.
                    If DS.Tables("ACC_D").Rows.Count = 0 Then NumQ = Add_Rec_Empty(12, "ACC_D")
                    DS.Tables("ACC_D").Clear()
                    ' The entry's old lines are deleted so the copy phase can write the source
                    ' lines under NumQ without duplicates.
                    Data_Delete("ACC_E", " Where [Number] = " & NumQ)
                Else
                    NumQ = 0
                End If
                ' With RadioButton1 checked, the stock effects of the target's current lines are
                ' undone before those lines are deleted.
                If RadioButton1.Checked Then
                    Read_To_DataSet("SELECT * FROM [Stock_G] Where [Number] = " & T_NumRec & " Order By [Num]", "Stock_G", DS)
                    For J As Integer = 0 To DS.Tables("Stock_G").Rows.Count - 1
                        ' Branches on the target invoice's own CodeInv, so the reversal follows
                        ' the type the lines were first posted under, even if the source now has
                        ' another type.
                        Select Case Val(DS.Tables("Stock_F").Rows(0)("CodeInv").ToString)
                            Case 0, 1, 2, 5, 8, 9
                                ' An empty TypeE takes the Balance routines and a non-empty one
                                ' takes the Gather routines. Users_Check(11) picks between each
                                ' routine and its "11" twin, which passes Serial where the other
                                ' passes Type.
                                If DS.Tables("Stock_G").Rows(J)("TypeE").ToString = "" Then
                                    If Users_Check(11) Then
                                        Remove_Items_Balance(DS.Tables("Stock_F").Rows(0)("NoInv").ToString, DS.Tables("Stock_F").Rows(0)("Money").ToString, DS.Tables("Stock_F").Rows(0)("SolM").ToString, DS.Tables("Stock_F").Rows(0)("Total").ToString, DS.Tables("Stock_F").Rows(0)("SolOther").ToString, DS.Tables("Stock_F").Rows(0)("SolH").ToString, DS.Tables("Stock_F").Rows(0)("Send").ToString, DS.Tables("Stock_G").Rows(J)("Code").ToString, DS.Tables("Stock_G").Rows(J)("Stock").ToString, DS.Tables("Stock_G").Rows(J)("Mensure").ToString, DS.Tables("Stock_G").Rows(J)("Color").ToString, DS.Tables("Stock_G").Rows(J)("Type").ToString, DS.Tables("Stock_G").Rows(J)("Qty").ToString, DS.Tables("Stock_G").Rows(J)("Total").ToString, DS.Tables("Stock_G").Rows(J)("SolRet").ToString, DS.Tables("Stock_F").Rows(0)("Number").ToString, DS.Tables("Stock_F").Rows(0)("Pay").ToString)
                                    Else
                                        Remove_Items_Balance11(DS.Tables("Stock_F").Rows(0)("NoInv").ToString, DS.Tables("Stock_F").Rows(0)("Money").ToString, DS.Tables("Stock_F").Rows(0)("SolM").ToString, DS.Tables("Stock_F").Rows(0)("Total").ToString, DS.Tables("Stock_F").Rows(0)("SolOther").ToString, DS.Tables("Stock_F").Rows(0)("SolH").ToString, DS.Tables("Stock_F").Rows(0)("Send").ToString, DS.Tables("Stock_G").Rows(J)("Code").ToString, DS.Tables("Stock_G").Rows(J)("Stock").ToString, DS.Tables("Stock_G").Rows(J)("Mensure").ToString, DS.Tables("Stock_G").Rows(J)("Color").ToString, DS.Tables("Stock_G").Rows(J)("Serial").ToString, DS.Tables("Stock_G").Rows(J)("Qty").ToString, DS.Tables("Stock_G").Rows(J)("Total").ToString, DS.Tables("Stock_G").Rows(J)("SolRet").ToString, DS.Tables("Stock_F").Rows(0)("Number").ToString, DS.Tables("Stock_F").Rows(0)("Pay").ToString)
                                    End If
                                Else
                                    If Users_Check(11) Then
                                        Remove_Items_Gather(DS.Tables("Stock_F").Rows(0)("NoInv").ToString, DS.Tables("Stock_F").Rows(0)("Money").ToString, DS.Tables("Stock_F").Rows(0)("SolM").ToString, DS.Tables("Stock_F").Rows(0)("Send").ToString, DS.Tables("Stock_G").Rows(J)("Code").ToString, DS.Tables("Stock_G").Rows(J)("Stock").ToString, DS.Tables("Stock_G").Rows(J)("Mensure").ToString, DS.Tables("Stock_G").Rows(J)("Color").ToString, DS.Tables("Stock_G").Rows(J)("Type").ToString, DS.Tables("Stock_G").Rows(J)("Qty").ToString, DS.Tables("Stock_G").Rows(J)("Total").ToString, DS.Tables("Stock_G").Rows(J)("Gather").ToString, DS.Tables("Stock_F").Rows(0)("Number").ToString, DS.Tables("Stock_F").Rows(0)("Pay").ToString)
                                    Else
                                        Remove_Items_Gather11(DS.Tables("Stock_F").Rows(0)("NoInv").ToString, DS.Tables("Stock_F").Rows(0)("Money").ToString, DS.Tables("Stock_F").Rows(0)("SolM").ToString, DS.Tables("Stock_F").Rows(0)("Send").ToString, DS.Tables("Stock_G").Rows(J)("Code").ToString, DS.Tables("Stock_G").Rows(J)("Stock").ToString, DS.Tables("Stock_G").Rows(J)("Mensure").ToString, DS.Tables("Stock_G").Rows(J)("Color").ToString, DS.Tables("Stock_G").Rows(J)("Serial").ToString, DS.Tables("Stock_G").Rows(J)("Qty").ToString, DS.Tables("Stock_G").Rows(J)("Total").ToString, DS.Tables("Stock_G").Rows(J)("Gather").ToString, DS.Tables("Stock_F").Rows(0)("Number").ToString, DS.Tables("Stock_F").Rows(0)("Pay").ToString)
                                    End If
                                End If
                            ' Type 6 uses its own reversal routines, which also pass the line's
                            ' VAT and the invoice's SolNet.
                            Case 6
                                If DS.Tables("Stock_G").Rows(J)("TypeE").ToString = "" Then
                                    If Users_Check(11) Then
                                        Remove_Balance_Items(DS.Tables("Stock_G").Rows(J)("VAT").ToString, DS.Tables("Stock_F").Rows(0)("SolNet").ToString, DS.Tables("Stock_F").Rows(0)("SolOther").ToString, DS.Tables("Stock_F").Rows(0)("Send").ToString, DS.Tables("Stock_G").Rows(J)("Code").ToString, DS.Tables("Stock_G").Rows(J)("Stock").ToString, DS.Tables("Stock_G").Rows(J)("Mensure").ToString, DS.Tables("Stock_G").Rows(J)("Color").ToString, DS.Tables("Stock_G").Rows(J)("Type").ToString, DS.Tables("Stock_G").Rows(J)("Qty").ToString, DS.Tables("Stock_G").Rows(J)("Total").ToString, DS.Tables("Stock_F").Rows(0)("Money").ToString, DS.Tables("Stock_F").Rows(0)("SolM").ToString, DS.Tables("Stock_F").Rows(0)("Number").ToString, DS.Tables("Stock_F").Rows(0)("Pay").ToString)
                                    Else
                                        Remove_Balance_Items11(DS.Tables("Stock_G").Rows(J)("VAT").ToString, DS.Tables("Stock_F").Rows(0)("SolNet").ToString, DS.Tables("Stock_F").Rows(0)("SolOther").ToString, DS.Tables("Stock_F").Rows(0)("Send").ToString, DS.Tables("Stock_G").Rows(J)("Code").ToString, DS.Tables("Stock_G").Rows(J)("Stock").ToString, DS.Tables("Stock_G").Rows(J)("Mensure").ToString, DS.Tables("Stock_G").Rows(J)("Color").ToString, DS.Tables("Stock_G").Rows(J)("Serial").ToString, DS.Tables("Stock_G").Rows(J)("Qty").ToString, DS.Tables("Stock_G").Rows(J)("Total").ToString, DS.Tables("Stock_F").Rows(0)("Money").ToString, DS.Tables("Stock_F").Rows(0)("SolM").ToString, DS.Tables("Stock_F").Rows(0)("Number").ToString, DS.Tables("Stock_F").Rows(0)("Pay").ToString)
                                    End If
                                Else
                                    If Users_Check(11) Then
                                        Remove_Gather_Items(DS.Tables("Stock_F").Rows(0)("Send").ToString, DS.Tables("Stock_G").Rows(J)("Code").ToString, DS.Tables("Stock_G").Rows(J)("Stock").ToString, DS.Tables("Stock_G").Rows(J)("Mensure").ToString, DS.Tables("Stock_G").Rows(J)("Color").ToString, DS.Tables("Stock_G").Rows(J)("Type").ToString, DS.Tables("Stock_G").Rows(J)("Qty").ToString, DS.Tables("Stock_G").Rows(J)("Total").ToString, DS.Tables("Stock_G").Rows(J)("Gather").ToString, DS.Tables("Stock_F").Rows(0)("Money").ToString, DS.Tables("Stock_F").Rows(0)("SolM").ToString, DS.Tables("Stock_F").Rows(0)("Number").ToString, DS.Tables("Stock_F").Rows(0)("Pay").ToString)
                                    Else
                                        Remove_Gather_Items11(DS.Tables("Stock_F").Rows(0)("Send").ToString, DS.Tables("Stock_G").Rows(J)("Code").ToString, DS.Tables("Stock_G").Rows(J)("Stock").ToString, DS.Tables("Stock_G").Rows(J)("Mensure").ToString, DS.Tables("Stock_G").Rows(J)("Color").ToString, DS.Tables("Stock_G").Rows(J)("Serial").ToString, DS.Tables("Stock_G").Rows(J)("Qty").ToString, DS.Tables("Stock_G").Rows(J)("Total").ToString, DS.Tables("Stock_G").Rows(J)("Gather").ToString, DS.Tables("Stock_F").Rows(0)("Money").ToString, DS.Tables("Stock_F").Rows(0)("SolM").ToString, DS.Tables("Stock_F").Rows(0)("Number").ToString, DS.Tables("Stock_F").Rows(0)("Pay").ToString)
                                    End If
                                End If
                            ' Type 7 lines are read in pairs. Line J gives the item and first
                            ' Stock, and line J+1 gives the second Stock.
                            Case 7
                                If Users_Check(11) Then
                                    Remove_Moving_Items(DS.Tables("Stock_F").Rows(0)("Send").ToString, DS.Tables("Stock_G").Rows(J)("Code").ToString, DS.Tables("Stock_G").Rows(J)("Stock").ToString, DS.Tables("Stock_G").Rows(J + 1)("Stock").ToString, DS.Tables("Stock_G").Rows(J)("Mensure").ToString, DS.Tables("Stock_G").Rows(J)("Color").ToString, DS.Tables("Stock_G").Rows(J)("Type").ToString, DS.Tables("Stock_G").Rows(J)("Qty").ToString, DS.Tables("Stock_F").Rows(0)("Pay").ToString)
                                Else
                                    Remove_Moving_Items11(DS.Tables("Stock_F").Rows(0)("Send").ToString, DS.Tables("Stock_G").Rows(J)("Code").ToString, DS.Tables("Stock_G").Rows(J)("Stock").ToString, DS.Tables("Stock_G").Rows(J + 1)("Stock").ToString, DS.Tables("Stock_G").Rows(J)("Mensure").ToString, DS.Tables("Stock_G").Rows(J)("Color").ToString, DS.Tables("Stock_G").Rows(J)("Serial").ToString, DS.Tables("Stock_G").Rows(J)("Qty").ToString, DS.Tables("Stock_F").Rows(0)("Pay").ToString)
                                End If
                                ' Moving the loop variable on lets Next skip the partner line, so
                                ' each pair is reversed once. With lines A,B,C,D, only J=0 and J=2
                                ' call the routine.
                                J += 1
                        End Select
                    Next
                    ' Clears the lines read for reversal so the DS table starts empty the next
                    ' time it is filled.
                    DS.Tables("Stock_G").Clear()
                End If
                ' Removes all old lines of the reused invoice. The source lines are added again
                ' under the same number further down.
                Data_Delete("Stock_G", " Where [Number] = " & T_NumRec)
                ' Only Stock_D rows tied to this invoice with a non-empty CodeB are removed. The
                ' NumInv <> 0 term keeps rows with no invoice out of the delete.
                Data_Delete("Stock_D", " Where [CodeB] <> '' And [NumInv] <> 0 And [NumInv] = " & T_NumRec)
            Else
                ' The target copy is newer, so this invoice is skipped. T_NumRec = 0 stops the
                ' copy block below, and NumQ = 0 stops the entry copy.
                T_NumRec = 0
                NumQ = 0
            End If
            ' Empties every table read from the target this pass, so leftover rows cannot be
            ' mistaken for the next invoice's match.
            DS.Clear()
            Bar1.Value += 1
            Add_To_Data(T_NumRec, "Stock_F", I)
            ' Transfers get fixed text in NoInv and NoInvE, which is why they are matched by
            ' NumInv and type alone.
            If RadioButton1.Checked And tDS.Tables("Stock_F").Rows(I)("CodeInv").ToString = 7 Then Data_UpDate("Stock_F", "[NoInv] = 'مناقلة', [NoInvE] = 'Transfers Of Items'", " Where [Number] = " & T_NumRec)
            If T_NumRec > 0 Then
                ' Resets the running totals for the new invoice. SumRate gathers the per-line
                ' SolRet values into the header, and R holds each line's share of the extra
                ' charges.
                SumRate = 0
                SolRet = 0
                R = 0
                ' The source lines are found by the source invoice's own Number, which can differ
                ' from T_NumRec on the target.
                tRead_To_DataSet("SELECT * FROM [Stock_G] Where [Number] = " & Val(tDS.Tables("Stock_F").Rows(I)("Number").ToString) & " Order By [Num]", "Stock_G", tDS)
                For J As Integer = 0 To tDS.Tables("Stock_G").Rows.Count - 1
                    ' Each source line is written under the target invoice number.
                    Add_To_Data(T_NumRec, "Stock_G", J)
                Next
                ' Cleared so the next invoice's tRead_To_DataSet starts from an empty source line
                ' table.
                tDS.Tables("Stock_G").Clear()
                If RadioButton1.Checked Then
                    ' Lines are read back from the target so that the Num values used in the
                    ' updates below are those just written.
                    Read_To_DataSet("SELECT * FROM [Stock_G] Where [Number] = " & T_NumRec & " Order By [Num]", "Stock_G", DS)
                    For J As Integer = 0 To DS.Tables("Stock_G").Rows.Count - 1
                        ' The posting now follows the source invoice's CodeInv, which is the type
                        ' just copied.
                        Select Case Val(tDS.Tables("Stock_F").Rows(I)("CodeInv").ToString)
                            Case 0, 1, 2, 5, 8, 9
                                ' FoFo keeps the source row index while the Stock_D row for line J
                                ' is added.
                                FoFo = I
                                Add_To_Data(T_NumRec, "Stock_D", J)
                                If DS.Tables("Stock_G").Rows(J)("TypeE").ToString = "" Then
                                    If Val(tDS.Tables("Stock_F").Rows(I)("Total").ToString) <> 0 Then
                                        ' Each line gets a share of (SolOther − SolH) in
                                        ' proportion to its Total over the invoice Total, rounded
                                        ' to Users_Digits. For example, a 200 line on a 1000
                                        ' invoice with SolOther 50 and SolH 10 gives 200 × 40 /
                                        ' 1000 = 8.
                                        R = Math.Round(Val(DS.Tables("Stock_G").Rows(J)("Total").ToString) * (Val(tDS.Tables("Stock_F").Rows(I)("SolOther").ToString) - Val(tDS.Tables("Stock_F").Rows(I)("SolH").ToString)) / Val(tDS.Tables("Stock_F").Rows(I)("Total").ToString), Users_Digits)
                                    Else
                                        ' A zero invoice Total gives no share and avoids dividing
                                        ' by zero.
                                        R = 0
                                    End If
                                    If Users_Check(11) Then
                                        Add_Items_Balance(tDS.Tables("Stock_F").Rows(I)("NoInv").ToString, tDS.Tables("Stock_F").Rows(I)("Money").ToString, Val(tDS.Tables("Stock_F").Rows(I)("SolM").ToString), R, tDS.Tables("Stock_F").Rows(I)("Send").ToString, DS.Tables("Stock_G").Rows(J)("Code").ToString, DS.Tables("Stock_G").Rows(J)("Stock").ToString, DS.Tables("Stock_G").Rows(J)("Mensure").ToString, DS.Tables("Stock_G").Rows(J)("Color").ToString, DS.Tables("Stock_G").Rows(J)("Type").ToString, Val(DS.Tables("Stock_G").Rows(J)("Qty").ToString), Val(DS.Tables("Stock_G").Rows(J)("UPrice").ToString), Val(DS.Tables("Stock_G").Rows(J)("Total").ToString), SolRet, T_NumRec, tDS.Tables("Stock_F").Rows(I)("Date").ToString, tDS.Tables("Stock_F").Rows(I)("Pay").ToString)
                                    Else
                                        Add_Items_Balance11(tDS.Tables("Stock_F").Rows(I)("NoInv").ToString, tDS.Tables("Stock_F").Rows(I)("Money").ToString, Val(tDS.Tables("Stock_F").Rows(I)("SolM").ToString), R, tDS.Tables("Stock_F").Rows(I)("Send").ToString, DS.Tables("Stock_G").Rows(J)("Code").ToString, DS.Tables("Stock_G").Rows(J)("Stock").ToString, DS.Tables("Stock_G").Rows(J)("Mensure").ToString, DS.Tables("Stock_G").Rows(J)("Color").ToString, Val(DS.Tables("Stock_G").Rows(J)("Serial").ToString), Val(DS.Tables("Stock_G").Rows(J)("Type").ToString), Val(DS.Tables("Stock_G").Rows(J)("Qty").ToString), Val(DS.Tables("Stock_G").Rows(J)("UPrice").ToString), Val(DS.Tables("Stock_G").Rows(J)("Total").ToString), SolRet, T_NumRec, tDS.Tables("Stock_F").Rows(I)("Date").ToString, tDS.Tables("Stock_F").Rows(I)("Pay").ToString)
                                    End If
                                    ' SolRet, as it stands after the Add routine returns, is
                                    ' rounded and stored on this line only. TypeE = '' and Num
                                    ' pick out the line.
                                    Data_UpDate("Stock_G", "SolRet = " & Math.Round(SolRet, Users_Digits), " Where [TypeE] = '' And [Number] = " & T_NumRec & " And [Num] = " & Val(DS.Tables("Stock_G").Rows(J)("Num").ToString))
                                    ' The header total is built up line by line, with rounding at
                                    ' each step.
                                    SumRate = Math.Round(SumRate + SolRet, Users_Digits)
                                Else
                                    If Users_Check(11) Then
                                        Add_Items_Gather(T_NumRec, tDS.Tables("Stock_F").Rows(I)("NoInv").ToString, tDS.Tables("Stock_F").Rows(I)("Money").ToString, Val(tDS.Tables("Stock_F").Rows(I)("SolM").ToString), tDS.Tables("Stock_F").Rows(I)("Send").ToString, DS.Tables("Stock_G").Rows(J)("NumCode").ToString, DS.Tables("Stock_G").Rows(J)("Stock").ToString, DS.Tables("Stock_G").Rows(J)("Mensure").ToString, DS.Tables("Stock_G").Rows(J)("Color").ToString, DS.Tables("Stock_G").Rows(J)("Type").ToString, Val(DS.Tables("Stock_G").Rows(J)("Qty").ToString), DS.Tables("Stock_G").Rows(J)("Gather").ToString, Val(DS.Tables("Stock_G").Rows(J)("UPrice").ToString), False, tDS.Tables("Stock_F").Rows(I)("Date").ToString, tDS.Tables("Stock_F").Rows(I)("Pay").ToString)
                                    Else
                                        Add_Items_Gather11(T_NumRec, tDS.Tables("Stock_F").Rows(I)("NoInv").ToString, tDS.Tables("Stock_F").Rows(I)("Money").ToString, Val(tDS.Tables("Stock_F").Rows(I)("SolM").ToString), tDS.Tables("Stock_F").Rows(I)("Send").ToString, DS.Tables("Stock_G").Rows(J)("NumCode").ToString, DS.Tables("Stock_G").Rows(J)("Stock").ToString, DS.Tables("Stock_G").Rows(J)("Mensure").ToString, DS.Tables("Stock_G").Rows(J)("Color").ToString, Val(DS.Tables("Stock_G").Rows(J)("Serial").ToString), Val(DS.Tables("Stock_G").Rows(J)("Type").ToString), Val(DS.Tables("Stock_G").Rows(J)("Qty").ToString), DS.Tables("Stock_G").Rows(J)("Gather").ToString, Val(DS.Tables("Stock_G").Rows(J)("UPrice").ToString), False, tDS.Tables("Stock_F").Rows(I)("Date").ToString, tDS.Tables("Stock_F").Rows(I)("Pay").ToString)
                                    End If
                                End If
                                ' Rewritten after every line of these types, so once the loop ends
                                ' the header holds the full SumRate.
                                Data_UpDate("Stock_F", "SolRet = " & Math.Round(SumRate, Users_Digits), " Where [Number] = " & T_NumRec)
                            Case 6
                                If DS.Tables("Stock_G").Rows(J)("TypeE").ToString = "" Then
                                    If Val(tDS.Tables("Stock_F").Rows(I)("SolNet").ToString) <> 0 Then
                                        R = Math.Round(Val(DS.Tables("Stock_G").Rows(J)("Total").ToString) * Val(tDS.Tables("Stock_F").Rows(I)("SolOther").ToString) / Val(tDS.Tables("Stock_F").Rows(I)("SolNet").ToString), Users_Digits)
                                    Else
                                        R = 0
                                    End If
                                    If Users_Check(11) Then
                                        Add_Balance_Items(Val(DS.Tables("Stock_G").Rows(J)("VAT").ToString), R, tDS.Tables("Stock_F").Rows(I)("Send").ToString, DS.Tables("Stock_G").Rows(J)("Code").ToString, DS.Tables("Stock_G").Rows(J)("Stock").ToString, DS.Tables("Stock_G").Rows(J)("Mensure").ToString, DS.Tables("Stock_G").Rows(J)("Color").ToString, DS.Tables("Stock_G").Rows(J)("Type").ToString, Val(DS.Tables("Stock_G").Rows(J)("Qty").ToString), Val(DS.Tables("Stock_G").Rows(J)("UPrice").ToString), Val(DS.Tables("Stock_G").Rows(J)("Total").ToString), tDS.Tables("Stock_F").Rows(I)("Money").ToString, tDS.Tables("Stock_F").Rows(I)("SolM").ToString, T_NumRec, tDS.Tables("Stock_F").Rows(I)("Date").ToString, tDS.Tables("Stock_F").Rows(I)("Pay").ToString)
                                    Else
                                        Add_Balance_Items11(Val(DS.Tables("Stock_G").Rows(J)("VAT").ToString), R, tDS.Tables("Stock_F").Rows(I)("Send").ToString, DS.Tables("Stock_G").Rows(J)("Code").ToString, DS.Tables("Stock_G").Rows(J)("Stock").ToString, DS.Tables("Stock_G").Rows(J)("Mensure").ToString, DS.Tables("Stock_G").Rows(J)("Color").ToString, Val(DS.Tables("Stock_G").Rows(J)("Serial").ToString), Val(DS.Tables("Stock_G").Rows(J)("Type").ToString), Val(DS.Tables("Stock_G").Rows(J)("Qty").ToString), Val(DS.Tables("Stock_G").Rows(J)("UPrice").ToString), Val(DS.Tables("Stock_G").Rows(J)("Total").ToString), tDS.Tables("Stock_F").Rows(I)("Money").ToString, tDS.Tables("Stock_F").Rows(I)("SolM").ToString, T_NumRec, tDS.Tables("Stock_F").Rows(I)("Date").ToString, tDS.Tables("Stock_F").Rows(I)("Pay").ToString)
                                    End If
                                Else
                                    If Users_Check(11) Then
                                        Add_Gather_Items(T_NumRec, tDS.Tables("Stock_F").Rows(I)("Send").ToString, DS.Tables("Stock_G").Rows(J)("NumCode").ToString, DS.Tables("Stock_G").Rows(J)("Stock").ToString, DS.Tables("Stock_G").Rows(J)("Mensure").ToString, DS.Tables("Stock_G").Rows(J)("Color").ToString, DS.Tables("Stock_G").Rows(J)("Type").ToString, Val(DS.Tables("Stock_G").Rows(J)("Qty").ToString), DS.Tables("Stock_G").Rows(J)("Gather").ToString, Val(DS.Tables("Stock_G").Rows(J)("UPrice").ToString), False, tDS.Tables("Stock_F").Rows(I)("Money").ToString, tDS.Tables("Stock_F").Rows(I)("SolM").ToString, tDS.Tables("Stock_F").Rows(I)("Date").ToString, tDS.Tables("Stock_F").Rows(I)("Pay").ToString)
                                    Else
                                        Add_Gather_Items11(T_NumRec, tDS.Tables("Stock_F").Rows(I)("Send").ToString, DS.Tables("Stock_G").Rows(J)("NumCode").ToString, DS.Tables("Stock_G").Rows(J)("Stock").ToString, DS.Tables("Stock_G").Rows(J)("Mensure").ToString, DS.Tables("Stock_G").Rows(J)("Color").ToString, Val(DS.Tables("Stock_G").Rows(J)("Serial").ToString), Val(DS.Tables("Stock_G").Rows(J)("Type").ToString), Val(DS.Tables("Stock_G").Rows(J)("Qty").ToString), DS.Tables("Stock_G").Rows(J)("Gather").ToString, Val(DS.Tables("Stock_G").Rows(J)("UPrice").ToString), False, tDS.Tables("Stock_F").Rows(I)("Money").ToString, tDS.Tables("Stock_F").Rows(I)("SolM").ToString, tDS.Tables("Stock_F").Rows(I)("Date").ToString, tDS.Tables("Stock_F").Rows(I)("Pay").ToString)
                                    End If
                                End If
                            Case 7
                                If Users_Check(11) Then
                                    ' Each pair is posted the same way it was undone above: line J
                                    ' gives the item and first Stock, and line J+1 gives the other
                                    ' Stock.
                                    Add_Moving_Items(tDS.Tables("Stock_F").Rows(I)("Send").ToString, DS.Tables("Stock_G").Rows(J)("Code").ToString, DS.Tables("Stock_G").Rows(J)("Stock").ToString, DS.Tables("Stock_G").Rows(J + 1)("Stock").ToString, DS.Tables("Stock_G").Rows(J)("Mensure").ToString, DS.Tables("Stock_G").Rows(J)("Color").ToString, DS.Tables("Stock_G").Rows(J)("Type").ToString, Val(DS.Tables("Stock_G").Rows(J)("Qty").ToString), tDS.Tables("Stock_F").Rows(I)("Pay").ToString)
                                Else
                                    Add_Moving_Items11(tDS.Tables("Stock_F").Rows(I)("Send").ToString, DS.Tables("Stock_G").Rows(J)("Code").ToString, DS.Tables("Stock_G").Rows(J)("Stock").ToString, DS.Tables("Stock_G").Rows(J + 1)("Stock").ToString, DS.Tables("Stock_G").Rows(J)("Mensure").ToString, DS.Tables("Stock_G").Rows(J)("Color").ToString, Val(DS.Tables("Stock_G").Rows(J)("Serial").ToString), Val(DS.Tables("Stock_G").Rows(J)("Qty").ToString), tDS.Tables("Stock_F").Rows(I)("Pay").ToString)
                                End If
                                ' Skips the partner line, so each transfer pair is posted once.
                                J += 1
                        End Select
                    Next
                    DS.Tables("Stock_G").Clear()
                    ' Leaves t_NumInv at the new invoice number once its lines are posted.
                    t_NumInv = T_NumRec
                End If
                ' Only runs when the matching phase gave an entry number, so the entry is copied
                ' only with IsACC_D and a copied invoice.
                If NumQ <> 0 Then
                    ' The source entry is found through the source invoice's NumRec, and its
                    ' header is written under target number NumQ.
                    tRead_To_DataSet("SELECT * FROM [ACC_D] Where [Number] = " & Val(tDS.Tables("Stock_F").Rows(I)("NumRec").ToString), "ACC_D", tDS)
                    Add_To_Data(NumQ, "ACC_D", 0)
                    tDS.Tables("ACC_D").Clear()
                    tRead_To_DataSet("SELECT * FROM [ACC_E] Where [Number] = " & Val(tDS.Tables("Stock_F").Rows(I)("NumRec").ToString) & " Order By [Num]", "ACC_E", tDS)
                    For J As Integer = 0 To tDS.Tables("ACC_E").Rows.Count - 1
                        ' A nonzero NumDoc on the source line is replaced in t_NumInv by the new
                        ' invoice number T_NumRec before the line is copied. A zero NumDoc leaves
                        ' t_NumInv at 0.
                        t_NumInv = tDS.Tables("ACC_E").Rows(J)("NumDoc").ToString
                        If t_NumInv Then t_NumInv = T_NumRec
                        ' Each source entry line is written under NumQ, the header made or reused
                        ' in the matching phase.
                        Add_To_Data(NumQ, "ACC_E", J)
                        ' Posts the copied amount with its sign unchanged, the reverse of the
                        ' negated postings in the matching phase. Lines where both Maden and Daen
                        ' are 0 post nothing.
                        If Val(tDS.Tables("ACC_E").Rows(J)("Maden").ToString) <> 0 Then
                            Make_HR(Val(tDS.Tables("ACC_E").Rows(J)("Maden").ToString), Val(tDS.Tables("ACC_E").Rows(J)("SolM").ToString), tDS.Tables("ACC_E").Rows(J)("Money").ToString, True, tDS.Tables("ACC_E").Rows(J)("Code").ToString, NumQ, tDS.Tables("ACC_E").Rows(J)("Date").ToString)
                        ElseIf Val(tDS.Tables("ACC_E").Rows(J)("Daen").ToString) <> 0 Then
                            Make_HR(Val(tDS.Tables("ACC_E").Rows(J)("Daen").ToString), Val(tDS.Tables("ACC_E").Rows(J)("SolM").ToString), tDS.Tables("ACC_E").Rows(J)("Money").ToString, False, tDS.Tables("ACC_E").Rows(J)("Code").ToString, NumQ, tDS.Tables("ACC_E").Rows(J)("Date").ToString)
                        End If
                    Next
                    ' Cleared so the next invoice's entry lines are read into an empty table.
                    tDS.Tables("ACC_E").Clear()
                End If
            End If
            ' The source invoice is marked Payment with RadioButton3 checked and CPay otherwise.
            ' The mark is set only when Err.Number is 0, so invoices that raised no error are not
            ' picked up a second time.
            If Err.Number = 0 AndAlso RadioButton3.Checked Then
                tData_UpDate("Stock_F", "[Payment] = -1", " Where [Number] = " & Val(tDS.Tables("Stock_F").Rows(I)("Number").ToString))
            ElseIf Err.Number = 0 Then
                tData_UpDate("Stock_F", "[CPay] = -1", " Where [Number] = " & Val(tDS.Tables("Stock_F").Rows(I)("Number").ToString))
            End If
            ' The source entry is marked audited through the same NumRec link used for the copy,
            ' again only when Err.Number is 0.
            If IsACC_D AndAlso Err.Number = 0 Then tData_UpDate("ACC_D", "[Audit] = " & tChange_To_String(True), " Where [Number] = " & Val(tDS.Tables("Stock_F").Rows(I)("NumRec").ToString))
            ' Lets the form repaint the bar and handle input between invoices during a long copy.
            Application.DoEvents()
        Next
    End Sub

End Class
