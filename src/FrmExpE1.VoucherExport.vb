' Copies account vouchers (ACC_D) and their lines (ACC_E) from the source data set tDS into the
' target data set DS, matching each voucher on NumRec and NoInv. A new voucher gets an empty
' target record; an existing one is replaced only when the source LastDate is the same or later.
' Before old lines are deleted, the postings of a voucher whose Send flag is set are reversed by
' calling Make_HR and Ins_To_Pay with negated amounts. The source lines are then written and
' posted again under the target number. T_NumRec, t_NumInv and the DS tables are shared form
' state, so they are reset for each voucher.
Partial Public Class FrmExpE1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' A failing statement rises to the export's handler in CmdOk_Click, which stops the copy and
    ''' says so; the voucher it failed on is not marked audited.
    ''' </summary>
    Private Sub Export_ACC_D()
        On Error GoTo 0
        Dim r As Integer
        Dim i As Integer, J As Integer
        ' The bar goes up by one for each source voucher, so it reaches Maximum when the loop
        ' ends.
        Bar1.Maximum = tDS.Tables("ACC_D").Rows.Count
        Bar1.Value = 0
        For r = 0 To tDS.Tables("ACC_D").Rows.Count - 1
            ' Clearing Err and T_NumRec here means the audit check below and the target number
            ' apply only to this voucher.
            Err.Clear() : T_NumRec = 0
            ' Quotes in the values are doubled so the text stays one SQL literal.
            Call Read_To_DataSet("SELECT * FROM [ACC_D] Where [NumRec] = '" & Replace(tDS.Tables("ACC_D").Rows(r).Item("NumRec").ToString, "'", "''") & "' And [NoInv] = '" & Replace(tDS.Tables("ACC_D").Rows(r).Item("NoInv").ToString, "'", "''") & "'", "ACC_D", DS)
            '---------------------------
            If DS.Tables("ACC_D").Rows.Count = 0 Then
                ' No matching voucher exists in the target, so the number of a new empty ACC_D
                ' record becomes the target number.
                T_NumRec = Add_Rec_Empty(12, "ACC_D")
            Else
                Dim tNewer As Boolean = False
                ' The test is >=, so exporting a voucher again with an unchanged LastDate still
                ' replaces the target copy.
                tNewer = CDate(tDS.Tables("ACC_D").Rows(r).Item("LastDate").ToString) >= CDate(DS.Tables("ACC_D").Rows(0).Item("LastDate").ToString)
                If tNewer Then
                    T_NumRec = DS.Tables("ACC_D").Rows(0).Item("Number").ToString
                    Dim tSent As Boolean = False
                    tSent = CBool(DS.Tables("ACC_D").Rows(0).Item("Send").ToString)
                    ' Postings are reversed only when the target voucher's Send flag is set;
                    ' otherwise its lines are just deleted.
                    If tSent Then
                        Call Read_To_DataSet("SELECT * FROM [ACC_E] Where [Number] = " & T_NumRec & " Order By [Num]", "ACC_E", DS)
                        For i = 0 To DS.Tables("ACC_E").Rows.Count - 1
                            ' A line with a non-zero Maden reverses the debit side. For example,
                            ' Maden 150 gives calls with -150: True for the line's Code and False
                            ' for the voucher's CodeD.
                            If Val(DS.Tables("ACC_E").Rows(i).Item("Maden").ToString) <> 0 Then
                                Call Make_HR(-Val(DS.Tables("ACC_E").Rows(i).Item("Maden").ToString), Val(DS.Tables("ACC_E").Rows(i).Item("SolM").ToString), DS.Tables("ACC_E").Rows(i).Item("Money").ToString, True, DS.Tables("ACC_E").Rows(i).Item("Code").ToString, CInt(DS.Tables("ACC_E").Rows(i).Item("Number").ToString), CDate(DS.Tables("ACC_E").Rows(i).Item("Date").ToString))
                                Call Make_HR(-Val(DS.Tables("ACC_E").Rows(i).Item("Maden").ToString), Val(DS.Tables("ACC_E").Rows(i).Item("SolM").ToString), DS.Tables("ACC_E").Rows(i).Item("Money").ToString, False, DS.Tables("ACC_D").Rows(0).Item("CodeD").ToString, CInt(DS.Tables("ACC_E").Rows(i).Item("Number").ToString), CDate(DS.Tables("ACC_E").Rows(i).Item("Date").ToString))

                                Call Ins_To_Pay(-Val(DS.Tables("ACC_E").Rows(i).Item("Maden").ToString), Val(DS.Tables("ACC_E").Rows(i).Item("Type").ToString), Val(DS.Tables("ACC_E").Rows(i).Item("NumDoc").ToString), False, Val(DS.Tables("ACC_E").Rows(i).Item("SolM").ToString), Val(DS.Tables("ACC_E").Rows(i).Item("Number").ToString), DS.Tables("ACC_E").Rows(i).Item("Date").ToString, DS.Tables("ACC_E").Rows(i).Item("Code").ToString, DS.Tables("ACC_E").Rows(i).Item("Name").ToString, Val(DS.Tables("ACC_E").Rows(i).Item("NumCode").ToString))
                            Else
                                ' A credit line swaps the flags, with False for the line's Code
                                ' and True for CodeD, and passes the negated Daen.
                                Call Make_HR(-Val(DS.Tables("ACC_E").Rows(i).Item("Daen").ToString), Val(DS.Tables("ACC_E").Rows(i).Item("SolM").ToString), DS.Tables("ACC_E").Rows(i).Item("Money").ToString, False, DS.Tables("ACC_E").Rows(i).Item("Code").ToString, CInt(DS.Tables("ACC_E").Rows(i).Item("Number").ToString), CDate(DS.Tables("ACC_E").Rows(i).Item("Date").ToString))
                                Call Make_HR(-Val(DS.Tables("ACC_E").Rows(i).Item("Daen").ToString), Val(DS.Tables("ACC_E").Rows(i).Item("SolM").ToString), DS.Tables("ACC_E").Rows(i).Item("Money").ToString, True, DS.Tables("ACC_D").Rows(0).Item("CodeD").ToString, CInt(DS.Tables("ACC_E").Rows(i).Item("Number").ToString), CDate(DS.Tables("ACC_E").Rows(i).Item("Date").ToString))

                                Call Ins_To_Pay(-Val(DS.Tables("ACC_E").Rows(i).Item("Daen").ToString), Val(DS.Tables("ACC_E").Rows(i).Item("Type").ToString), Val(DS.Tables("ACC_E").Rows(i).Item("NumDoc").ToString), True, Val(DS.Tables("ACC_E").Rows(i).Item("SolM").ToString), Val(DS.Tables("ACC_E").Rows(i).Item("Number").ToString), DS.Tables("ACC_E").Rows(i).Item("Date").ToString, DS.Tables("ACC_E").Rows(i).Item("Code").ToString, DS.Tables("ACC_E").Rows(i).Item("Name").ToString, Val(DS.Tables("ACC_E").Rows(i).Item("NumCode").ToString))
                            End If
                        Next
                        DS.Tables("ACC_E").Clear()
                    End If
                    ' Old target lines are deleted whether or not they were reversed, so the
                    ' source lines below replace them rather than being added to them.
                    Call Data_Delete("ACC_E", " Where [Number] = " & T_NumRec)
                Else
                    ' The target copy is newer, so the number stays 0 and no lines are copied for
                    ' this voucher.
                    T_NumRec = 0
                End If
            End If
            ' All target tables are emptied so that lookups for the next voucher start with no
            ' rows.
            DS.Clear()
            Bar1.Value = Bar1.Value + 1
            t_NumInv = 0
            Call Add_To_Data(T_NumRec, "ACC_D", r)
            If T_NumRec > 0 Then
                ' Lines are read by the source voucher Number but written and posted under
                ' T_NumRec.
                Call tRead_To_DataSet("SELECT * FROM [ACC_E] Where [Number] = " & CLng(tDS.Tables("ACC_D").Rows(r).Item("Number").ToString) & " Order By [Num]", "ACC_E", tDS)
                For J = 0 To tDS.Tables("ACC_E").Rows.Count - 1
                    ' The line's NumDoc is a source Stock_F number. It must be converted to the
                    ' target invoice number before it can be used for payments.
                    t_NumInv = tDS.Tables("ACC_E").Rows(J).Item("NumDoc").ToString
                    If t_NumInv <> 0 Then
                        Call tRead_To_DataSet("SELECT * FROM [Stock_F] Where [Number] = " & CLng(t_NumInv), "Stock_F", tDS)
                        If tDS.Tables("Stock_F").Rows.Count > 0 Then
                            ' The source invoice's NumInv and NoInv find the target invoice. For
                            ' example, source Number 7 might resolve to target Number 42. If no
                            ' target invoice matches, the value becomes 0 and Ins_To_Pay is
                            ' skipped for the line.
                            Call Read_To_DataSet("SELECT * FROM [Stock_F] Where [NumInv] = '" & Replace(tDS.Tables("Stock_F").Rows(0).Item("NumInv").ToString, "'", "''") & "' And [NoInv] = '" & Replace(tDS.Tables("Stock_F").Rows(0).Item("NoInv").ToString, "'", "''") & "'", "Stock_F", DS)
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
                    Call Add_To_Data(T_NumRec, "ACC_E", J)
                    ' The posting mirrors the reversal above, using positive amounts, T_NumRec and
                    ' the source voucher's CodeD.
                    If Val(tDS.Tables("ACC_E").Rows(J).Item("Maden").ToString) <> 0 Then
                        Call Make_HR(Val(tDS.Tables("ACC_E").Rows(J).Item("Maden").ToString), Val(tDS.Tables("ACC_E").Rows(J).Item("SolM").ToString), tDS.Tables("ACC_E").Rows(J).Item("Money").ToString, True, tDS.Tables("ACC_E").Rows(J).Item("Code").ToString, T_NumRec, CDate(tDS.Tables("ACC_E").Rows(J).Item("Date").ToString))
                        Call Make_HR(Val(tDS.Tables("ACC_E").Rows(J).Item("Maden").ToString), Val(tDS.Tables("ACC_E").Rows(J).Item("SolM").ToString), tDS.Tables("ACC_E").Rows(J).Item("Money").ToString, False, tDS.Tables("ACC_D").Rows(r).Item("CodeD").ToString, T_NumRec, CDate(tDS.Tables("ACC_E").Rows(J).Item("Date").ToString))
                        ' A payment entry is made only when the line's invoice was found in the
                        ' target.
                        If t_NumInv <> 0 Then
                            Call Ins_To_Pay(Val(tDS.Tables("ACC_E").Rows(J).Item("Maden").ToString), Val(tDS.Tables("ACC_E").Rows(J).Item("Type").ToString), t_NumInv, False, Val(tDS.Tables("ACC_E").Rows(J).Item("SolM").ToString), T_NumRec, tDS.Tables("ACC_E").Rows(J).Item("Date").ToString, tDS.Tables("ACC_E").Rows(J).Item("Code").ToString, tDS.Tables("ACC_E").Rows(J).Item("Name").ToString, Val(tDS.Tables("ACC_E").Rows(J).Item("NumCode").ToString))
                        End If
                    Else
                        If Val(tDS.Tables("ACC_E").Rows(J).Item("Daen").ToString) <> 0 Then
                            Call Make_HR(Val(tDS.Tables("ACC_E").Rows(J).Item("Daen").ToString), Val(tDS.Tables("ACC_E").Rows(J).Item("SolM").ToString), tDS.Tables("ACC_E").Rows(J).Item("Money").ToString, False, tDS.Tables("ACC_E").Rows(J).Item("Code").ToString, T_NumRec, CDate(tDS.Tables("ACC_E").Rows(J).Item("Date").ToString))
                            Call Make_HR(Val(tDS.Tables("ACC_E").Rows(J).Item("Daen").ToString), Val(tDS.Tables("ACC_E").Rows(J).Item("SolM").ToString), tDS.Tables("ACC_E").Rows(J).Item("Money").ToString, True, tDS.Tables("ACC_D").Rows(r).Item("CodeD").ToString, T_NumRec, CDate(tDS.Tables("ACC_E").Rows(J).Item("Date").ToString))
                            If t_NumInv <> 0 Then
                                Call Ins_To_Pay(Val(tDS.Tables("ACC_E").Rows(J).Item("Daen").ToString), Val(tDS.Tables("ACC_E").Rows(J).Item("Type").ToString), t_NumInv, True, Val(tDS.Tables("ACC_E").Rows(J).Item("SolM").ToString), T_NumRec, tDS.Tables("ACC_E").Rows(J).Item("Date").ToString, tDS.Tables("ACC_E").Rows(J).Item("Code").ToString, tDS.Tables("ACC_E").Rows(J).Item("Name").ToString, Val(tDS.Tables("ACC_E").Rows(J).Item("NumCode").ToString))
                            End If
                        End If
                    End If
                Next
                tDS.Tables("ACC_E").Clear()
            End If
            ' The source voucher is marked audited, unless an error was raised for it, whether it was
            ' reposted or skipped as older.
            If Err.Number = 0 Then Call tData_UpDate("ACC_D", "[Audit] = " & tChange_To_String(True), " Where [Number] = " & CLng(tDS.Tables("ACC_D").Rows(r).Item("Number").ToString))
            ' Lets the form repaint the progress bar and handle input between vouchers.
            Application.DoEvents()
        Next
    End Sub
End Class
