' Copies vouchers, an ACC_D header with its ACC_E lines, from the source dataset tDS into the
' destination that Read_To_DataSet fills into DS, one header per pass, with the progress bar
' advancing on each pass. Each source header is matched in the destination by NumRec and NoInv.
' With no match it gets a new record number. A match whose destination LastDate is not later keeps
' its number, but its earlier postings are reversed when it is marked Send and its lines are
' deleted. A match that is later in the destination gets T_NumRec 0, and its lines are not copied.
' Copied lines are posted through Make_HR and Ins_To_Pay under the destination number, and each
' source header that raised no error is flagged Audit.
Partial Public Class FrmExpA1
    Inherits System.Windows.Forms.Form

    Private Sub Export_ACC_D()
        ' A failing statement rises to the export's handler in CmdOk_Click, which stops the copy
        ' and says so; the voucher it failed on is not marked audited.
        On Error GoTo 0
        Dim i As Integer
        Dim j As Integer
        ' Maximum equals the row count and Value rises by one per voucher, so the bar ends full;
        ' with no rows the loop body never runs.
        Bar1.Maximum = tDS.Tables("ACC_D").Rows.Count
        Bar1.Value = 0
        For I = 0 To tDS.Tables("ACC_D").Rows.Count - 1
            ' Resetting T_NumRec keeps the previous voucher's number from carrying over, and
            ' clearing Err makes the Audit check at the end see only this voucher.
            Err.Clear() : T_NumRec = 0
            ' Both keys are text, so single quotes are doubled to keep a value such as O'Neil
            ' inside its SQL literal.
            Read_To_DataSet("SELECT * FROM [ACC_D] Where [NumRec] = '" & tDS.Tables("ACC_D").Rows(I).Item("NumRec").ToString.Replace("'", "''") & "' And [NoInv] = '" & tDS.Tables("ACC_D").Rows(I).Item("NoInv").ToString.Replace("'", "''") & "'", "ACC_D", DS)
            If DS.Tables("ACC_D").Rows.Count = 0 Then
                T_NumRec = Add_Rec_Empty(12, "ACC_D")
            Else
                Dim tNewer As Boolean = False
                ' The >= means an equal LastDate also counts as newer, so exporting an unchanged
                ' voucher again replaces the destination copy; an empty or unreadable LastDate
                ' makes CDate raise an error.
                tNewer = CDate(tDS.Tables("ACC_D").Rows(I).Item("LastDate").ToString) >= _
                    CDate(DS.Tables("ACC_D").Rows(0).Item("LastDate").ToString)
                If tNewer Then
                    T_NumRec = DS.Tables("ACC_D").Rows(0).Item("Number").ToString
                    Dim tSent As Boolean = False
                    ' Only a destination copy marked Send has its earlier postings reversed; an
                    ' unsent one just loses its lines.
                    tSent = DS.Tables("ACC_D").Rows(0).Item("Send").ToString
                    If tSent Then
                        Read_To_DataSet("SELECT * FROM [ACC_E] Where [Number] = " & T_NumRec & " Order By [Num]", "ACC_E", DS)
                        For J = 0 To DS.Tables("ACC_E").Rows.Count - 1
                            ' The reversal repeats the forward posting below with negated amounts,
                            ' so a stored Maden of 150 is posted again as -150 to the same
                            ' accounts and sides.
                            If Val(DS.Tables("ACC_E").Rows(J).Item("Maden").ToString) <> 0 Then
                                Make_HR(-Val(DS.Tables("ACC_E").Rows(J).Item("Maden").ToString), Val(DS.Tables("ACC_E").Rows(J).Item("SolM").ToString), _
                                       DS.Tables("ACC_E").Rows(J).Item("Money").ToString, True, DS.Tables("ACC_E").Rows(J).Item("Code").ToString, DS.Tables("ACC_E").Rows(J).Item("Number").ToString, DS.Tables("ACC_E").Rows(J).Item("Date").ToString)
                                ' The counter-entry takes CodeD from the destination header still
                                ' held in DS, which is why DS is cleared only after this loop.
                                Make_HR(-Val(DS.Tables("ACC_E").Rows(J).Item("Maden").ToString), Val(DS.Tables("ACC_E").Rows(J).Item("SolM").ToString), _
                                   DS.Tables("ACC_E").Rows(J).Item("Money").ToString, False, DS.Tables("ACC_D").Rows(0).Item("CodeD").ToString, DS.Tables("ACC_E").Rows(J).Item("Number").ToString, DS.Tables("ACC_E").Rows(J).Item("Date").ToString)
                                ' Here Ins_To_Pay gets the stored NumDoc as it is, with no check
                                ' for zero.
                                Ins_To_Pay(-Val(DS.Tables("ACC_E").Rows(J).Item("Maden").ToString), Val(DS.Tables("ACC_E").Rows(J).Item("Type").ToString), _
                                 Val(DS.Tables("ACC_E").Rows(J).Item("NumDoc").ToString), False, Val(DS.Tables("ACC_E").Rows(J).Item("SolM").ToString), _
                                   Val(DS.Tables("ACC_E").Rows(J).Item("Number").ToString), DS.Tables("ACC_E").Rows(J).Item("Date").ToString, DS.Tables("ACC_E").Rows(J).Item("Code").ToString, DS.Tables("ACC_E").Rows(J).Item("Name").ToString, Val(DS.Tables("ACC_E").Rows(J).Item("NumCode").ToString))
                            Else
                                ' A line with Maden 0 lands here even when Daen is also 0, and the
                                ' True/False sides are swapped relative to the Maden branch.
                                Make_HR(-Val(DS.Tables("ACC_E").Rows(J).Item("Daen").ToString), Val(DS.Tables("ACC_E").Rows(J).Item("SolM").ToString), _
                                       DS.Tables("ACC_E").Rows(J).Item("Money").ToString, False, DS.Tables("ACC_E").Rows(J).Item("Code").ToString, DS.Tables("ACC_E").Rows(J).Item("Number").ToString, DS.Tables("ACC_E").Rows(J).Item("Date").ToString)
                                Make_HR(-Val(DS.Tables("ACC_E").Rows(J).Item("Daen").ToString), Val(DS.Tables("ACC_E").Rows(J).Item("SolM").ToString), _
                                   DS.Tables("ACC_E").Rows(J).Item("Money").ToString, True, DS.Tables("ACC_D").Rows(0).Item("CodeD").ToString, DS.Tables("ACC_E").Rows(J).Item("Number").ToString, DS.Tables("ACC_E").Rows(J).Item("Date").ToString)
                                Ins_To_Pay(-Val(DS.Tables("ACC_E").Rows(J).Item("Daen").ToString), Val(DS.Tables("ACC_E").Rows(J).Item("Type").ToString), _
                                 Val(DS.Tables("ACC_E").Rows(J).Item("NumDoc").ToString), True, Val(DS.Tables("ACC_E").Rows(J).Item("SolM").ToString), _
                                   Val(DS.Tables("ACC_E").Rows(J).Item("Number").ToString), DS.Tables("ACC_E").Rows(J).Item("Date").ToString, DS.Tables("ACC_E").Rows(J).Item("Code").ToString, DS.Tables("ACC_E").Rows(J).Item("Name").ToString, Val(DS.Tables("ACC_E").Rows(J).Item("NumCode").ToString))
                            End If
                        Next
                        DS.Tables("ACC_E").Clear()
                    End If
                    ' This runs for sent and unsent matches alike, so the destination holds none
                    ' of the old lines before the source lines are added.
                    Data_Delete("ACC_E", " Where [Number] = " & T_NumRec)
                Else
                    ' Zero marks a destination copy that is newer; the line copy below is skipped
                    ' for it.
                    T_NumRec = 0
                End If
            End If
            ' This empties every destination table at once, after the last use of the destination
            ' header's CodeD.
            DS.Clear()
            Bar1.Value = Bar1.Value + 1
            t_NumInv = 0
            ' The header is passed on even when T_NumRec is 0.
            Add_To_Data(T_NumRec, "ACC_D", I)
            If T_NumRec > 0 Then
                ' Lines are read by the source Number, since the destination number can differ;
                ' every posting below uses T_NumRec instead.
                tRead_To_DataSet("SELECT * FROM [ACC_E] Where [Number] = " & tDS.Tables("ACC_D").Rows(I).Item("Number").ToString & " Order By [Num]", "ACC_E", tDS)
                For J = 0 To tDS.Tables("ACC_E").Rows.Count - 1
                    ' NumDoc points at a source Stock_F row, and this block turns it into the
                    ' destination Stock_F Number found by the same NumInv and NoInv. For example,
                    ' NumInv "A5" maps to the destination row holding "A5", and to 0 if the source
                    ' or destination row is missing.
                    t_NumInv = tDS.Tables("ACC_E").Rows(J).Item("NumDoc").ToString
                    If t_NumInv <> 0 Then
                        tRead_To_DataSet("SELECT * FROM [Stock_F] Where [Number] = " & t_NumInv, "Stock_F", tDS)
                        If tDS.Tables("Stock_F").Rows.Count > 0 Then
                            Read_To_DataSet("SELECT * FROM [Stock_F] Where [NumInv] = '" & tDS.Tables("Stock_F").Rows(0).Item("NumInv").ToString.Replace("'", "''") & "' And [NoInv] = '" & tDS.Tables("Stock_F").Rows(0).Item("NoInv").ToString.Replace("'", "''") & "'", "Stock_F", DS)
                            If DS.Tables("Stock_F").Rows.Count > 0 Then
                                t_NumInv = DS.Tables("Stock_F").Rows(0).Item("Number").ToString
                            Else
                                t_NumInv = 0
                            End If
                            DS.Tables("Stock_F").Clear()
                        Else
                            t_NumInv = 0
                        End If
                        tDS.Tables("Stock_F").Clear()
                    End If
                    ' By this point t_NumInv holds the translated destination number or 0.
                    Add_To_Data(T_NumRec, "ACC_E", J)
                    ' A line with Maden 150 posts 150 with True against its own Code and with
                    ' False against the source header's CodeD.
                    If Val(tDS.Tables("ACC_E").Rows(J).Item("Maden").ToString) <> 0 Then
                        Make_HR(Val(tDS.Tables("ACC_E").Rows(J).Item("Maden").ToString), Val(tDS.Tables("ACC_E").Rows(J).Item("SolM").ToString), _
                               tDS.Tables("ACC_E").Rows(J).Item("Money").ToString, True, tDS.Tables("ACC_E").Rows(J).Item("Code").ToString, T_NumRec, _
                                   tDS.Tables("ACC_E").Rows(J).Item("Date").ToString)
                        Make_HR(Val(tDS.Tables("ACC_E").Rows(J).Item("Maden").ToString), Val(tDS.Tables("ACC_E").Rows(J).Item("SolM").ToString), _
                           tDS.Tables("ACC_E").Rows(J).Item("Money").ToString, False, tDS.Tables("ACC_D").Rows(I).Item("CodeD").ToString, _
                               T_NumRec, tDS.Tables("ACC_E").Rows(J).Item("Date").ToString)
                        ' Payment records are added only when the document was found in the
                        ' destination stock table.
                        If t_NumInv <> 0 Then
                            Ins_To_Pay(Val(tDS.Tables("ACC_E").Rows(J).Item("Maden").ToString), Val(tDS.Tables("ACC_E").Rows(J).Item("Type").ToString), _
                             t_NumInv, False, Val(tDS.Tables("ACC_E").Rows(J).Item("SolM").ToString), _
                           T_NumRec, tDS.Tables("ACC_E").Rows(J).Item("Date").ToString, tDS.Tables("ACC_E").Rows(J).Item("Code").ToString, tDS.Tables("ACC_E").Rows(J).Item("Name").ToString, Val(tDS.Tables("ACC_E").Rows(J).Item("NumCode").ToString))
                        End If
                    Else
                        ' A line with both Maden and Daen at 0 posts nothing, though it has
                        ' already been added.
                        If Val(tDS.Tables("ACC_E").Rows(J).Item("Daen").ToString) <> 0 Then
                            Make_HR(Val(tDS.Tables("ACC_E").Rows(J).Item("Daen").ToString), Val(tDS.Tables("ACC_E").Rows(J).Item("SolM").ToString), _
                                   tDS.Tables("ACC_E").Rows(J).Item("Money").ToString, False, tDS.Tables("ACC_E").Rows(J).Item("Code").ToString, T_NumRec, _
                                       tDS.Tables("ACC_E").Rows(J).Item("Date").ToString)
                            Make_HR(Val(tDS.Tables("ACC_E").Rows(J).Item("Daen").ToString), Val(tDS.Tables("ACC_E").Rows(J).Item("SolM").ToString), _
                                tDS.Tables("ACC_E").Rows(J).Item("Money").ToString, True, tDS.Tables("ACC_D").Rows(I).Item("CodeD").ToString, _
                               T_NumRec, tDS.Tables("ACC_E").Rows(J).Item("Date").ToString)
                            If t_NumInv <> 0 Then
                                Ins_To_Pay(Val(tDS.Tables("ACC_E").Rows(J).Item("Daen").ToString), Val(tDS.Tables("ACC_E").Rows(J).Item("Type").ToString), _
                                 t_NumInv, True, Val(tDS.Tables("ACC_E").Rows(J).Item("SolM").ToString), _
                               T_NumRec, tDS.Tables("ACC_E").Rows(J).Item("Date").ToString, tDS.Tables("ACC_E").Rows(J).Item("Code").ToString, tDS.Tables("ACC_E").Rows(J).Item("Name").ToString, Val(tDS.Tables("ACC_E").Rows(J).Item("NumCode").ToString))
                            End If
                        End If
                    End If
                Next
                ' Emptied so the next voucher's lines are read into an empty table.
                tDS.Tables("ACC_E").Clear()
            End If
            ' This runs for every source voucher without an error, including ones skipped as older,
            ' so they are not offered again.
            If Err.Number = 0 Then tData_UpDate("ACC_D", "[Audit] = " & tChange_To_String(True), " Where [Number] = " & tDS.Tables("ACC_D").Rows(I).Item("Number").ToString)
            ' Lets the form repaint the progress bar and handle input between vouchers.
            Application.DoEvents()
        Next
    End Sub

End Class
