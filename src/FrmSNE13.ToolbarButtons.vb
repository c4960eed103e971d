' Handles the toolbar buttons of the form. These cover bulk edits to DG (quantity multiplier,
' moving the header discount into row prices, Excel import, sorting), column captions, printing,
' new and save, and turning the note into a sales invoice. Bulk edits rewrite columns 12 to 14 per
' row with the same rules as the cell-edit code and finish with SumNumbers(1, False) and
' SumNumbers(2, False). CmdNew reads the Ok flag that S_Save leaves. CmdInv fills posting rows in
' DG2, saves, updates several tables through Data_UpDate and opens FrmSNE11 before closing this
' form.
Partial Public Class FrmSNE13
    Inherits System.Windows.Forms.Form

    Private Sub CmdQty_Click(ByVal sender As System.Object, _
                        ByVal e As System.EventArgs) Handles CmdQty.Click
        On Error Resume Next
        If DG.RowCount > 0 Then
            j = Val(InputBox(LMessage(23), STitle, "1"))
            ' Val turns a blank or non-numeric answer into 0, and a 0 leaves the grid unchanged.
            If j <> 0 Then
                With DG
                    For i As Integer = 0 To .RowCount - 1
                        ' Each row scales column 8 (Users_Check(11) on) or column 7 (off) by j and
                        ' skips rows where that column is 0. With j 2, columns 7 = 3 and 8 = 4
                        ' become 6 and 24 in 9. With 12 = 5, 10 = 10 and 11 = 15, column 13
                        ' becomes 108 and 14 becomes 16.2.
                        If Val(.Item(8, i).Value) <> 0 And Users_Check(11) Then
                            .Item(8, i).Value = Val(.Item(8, i).Value) * j
                            ' Without a value in column 12, the existing column 13 is kept and 12
                            ' is back-solved from it.
                            If Val(.Item(12, i).Value) <> 0 Then
                                .Item(13, i).Value = Val(.Item(8, i).Value) * Val(.Item(12, i).Value)
                                .Item(13, i).Value = Math.Round(Val(.Item(13, i).Value) - Val(.Item(13, i).Value) * Val(.Item(10, i).Value) / 100, Users_Digits)
                                .Item(14, i).Value = Math.Round(Val(.Item(13, i).Value) * Val(.Item(11, i).Value) / 100, Users_Digits)
                            Else
                                If Val(.Item(8, i).Value) <> 0 Then
                                    .Item(12, i).Value = Math.Round(Val(.Item(13, i).Value) / Val(.Item(8, i).Value), Users_Digits)
                                End If
                            End If
                            If Users_Check(19) = True Then Add_Free_Item(NumRec, DG, SCode.Text)
                        Else
                            If Val(.Item(7, i).Value) <> 0 And Users_Check(11) = False Then
                                .Item(7, i).Value = Val(.Item(7, i).Value) * j
                                .Item(9, i).Value = Math.Round(Val(.Item(7, i).Value) * Val(.Item(8, i).Value), Users_Digits)
                                If Val(.Item(12, i).Value) <> 0 Then
                                    .Item(13, i).Value = Val(.Item(9, i).Value) * Val(.Item(12, i).Value)
                                    .Item(13, i).Value = Math.Round(Val(.Item(13, i).Value) - Val(.Item(13, i).Value) * Val(.Item(10, i).Value) / 100, Users_Digits)
                                    .Item(14, i).Value = Math.Round(Val(.Item(13, i).Value) * Val(.Item(11, i).Value) / 100, Users_Digits)
                                Else
                                    If Val(.Item(9, i).Value) <> 0 Then
                                        .Item(12, i).Value = Math.Round(Val(.Item(13, i).Value) / Val(.Item(9, i).Value), Users_Digits)
                                    End If
                                End If
                                If Users_Check(19) = True Then Add_Free_Item11(NumRec, DG, SCode.Text)
                            End If
                        End If
                    Next
                    SumNumbers(1, False)
                    SumNumbers(2, False)
                End With
            End If
        End If
    End Sub

    ''' <summary>
    ''' Moves the header Discount percentage into column 12 of each row (50 at 10 becomes 45) and
    ''' recomputes 13 and 14. It then clears Discount and SolH so the same discount is not taken off
    ''' the total again.
    ''' </summary>
    Private Sub CmdCDiscount_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCDiscount.Click
        On Error Resume Next
        If MsgBox(LMessage(22), MsgBoxStyle.Question + MsgBoxStyle.YesNo, STitle) = MsgBoxResult.Yes Then
            With DG
                For i As Integer = 0 To .RowCount - 1
                    .Item(12, i).Value = Math.Round(Val(.Item(12, i).Value) - Val(.Item(12, i).Value) * Val(Discount.Text) / 100, Users_Digits)
                    If Users_Check(11) Then
                        .Item(13, i).Value = Math.Round(Val(.Item(8, i).Value) * Val(.Item(12, i).Value), Users_Digits)
                    Else
                        .Item(13, i).Value = Math.Round(Val(.Item(9, i).Value) * Val(.Item(12, i).Value), Users_Digits)
                    End If
                    .Item(13, i).Value = Math.Round(Val(.Item(13, i).Value) - Val(.Item(13, i).Value) * Val(.Item(10, i).Value) / 100, Users_Digits)
                    .Item(14, i).Value = Math.Round(Val(.Item(13, i).Value) * Val(.Item(11, i).Value) / 100, Users_Digits)
                Next
                Discount.Text = 0
                SolH.Text = 0
                SumNumbers(1, False)
                SumNumbers(2, False)
            End With
        End If
    End Sub

    Private Sub CmdXls_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdXls.Click
        On Error Resume Next
        Dim DGFrom As New FrmExcelE
        If DGFrom.ShowDialog(Me) = Windows.Forms.DialogResult.Yes Then
            Me.Cursor = Cursors.WaitCursor
            ' Imported rows go below the current row, or start at row 0 in an empty grid. Each one
            ' fills DG's visible columns left to right from source columns 0, 1, 2 and so on;
            ' hidden columns are skipped without using up a source column.
            If DG.RowCount = 0 Then
                i = 0
            Else
                i = DG.CurrentRow.Index
            End If
            For X As Integer = 0 To DGFrom.DG.RowCount - 1
                If DG.RowCount = 0 Then
                    DG.Rows.Insert(0)
                Else
                    i = i + 1
                    DG.Rows.Insert(i)
                End If
                j = 0
                For iC As Integer = 0 To DG.ColumnCount - 1
                    If DG.Columns(iC).Visible Then
                        DG.Item(iC, i).Value = DGFrom.DG.Item(j, X).Value.ToString
                        j = j + 1
                    End If
                Next
                ' DoEvents keeps the form repainting during a long import.
                Application.DoEvents()
            Next
            SumNumbers(1, False)
            SumNumbers(2, False)
            Me.Cursor = Cursors.Default
        End If
        ' The dialog is disposed whether or not anything was imported.
        DGFrom.Dispose()
    End Sub

    Private Sub CmdXls1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdXls1.Click
        ExpExcelE.DG = DG
        ExpExcelE.ShowDialog(Me)
    End Sub

    Private Sub CmdFields_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdFields.Click
        T_NumRec = 105
        FrmFixedE.ShowDialog(Me)
        If PassGo = True Then
            Get_Fields()
            DG_Size()
            ' Captions 0 to 17 come from Caption2_List in order. With Users_Check(11) off, columns
            ' 5 to 9 take items 6, 7, 5, 9 and 8 instead.
            For i As Integer = 0 To 17
                DG.Columns(i).HeaderText = Caption2_List.Items(i)
            Next
            If Users_Check(11) = False Then
                DG.Columns(5).HeaderText = Caption2_List.Items(6)
                DG.Columns(6).HeaderText = Caption2_List.Items(7)
                DG.Columns(7).HeaderText = Caption2_List.Items(5)
                DG.Columns(8).HeaderText = Caption2_List.Items(9)
                DG.Columns(9).HeaderText = Caption2_List.Items(8)
            End If
        End If
    End Sub

    Private Sub CmdRef_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdRef.Click
        On Error Resume Next
        ' After an ascending sort on column 3, rows with a blank column 3 sit at the top, so
        ' removing row 0 until a filled one appears drops all of them. Then 50 empty rows are
        ' appended for new entries.
        DG.Sort(Me.DG.Columns(3), System.ComponentModel.ListSortDirection.Ascending)
        For i As Integer = 0 To DG.RowCount - 1
            If DG.Item(3, 0).Value = "" Or DG.Item(3, 0).Value Is Nothing Then
                DG.Rows.RemoveAt(0)
            Else
                Exit For
            End If
        Next
        DG.RowCount = DG.RowCount + 50
        SumNumbers(1, False)
    End Sub

    Private Sub CmdPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdPrint.Click
        On Error Resume Next
        Dim Str1 As String = ""
        Dim Str2 As String = ""
        Dim Str3 As String = ""
        Dim Str4 As String = ""
        Dim Str5 As String = ""
        Dim Str6 As String = ""
        Dim Str7 As String = ""
        Dim Str8 As String = ""
        ' The eight strings passed to NumberToWords with SolNet, Total and SMoney are stored as
        ' Text01 to Text08 of a single fresh Save row for the report, with quotes doubled for the
        ' SQL literal.
        NumberToWords(Me.SolNet.Text, Me.Total.Text, Me.SMoney.Text, Str1, Str2, Str3, Str4, Str5, Str6, Str7, Str8)
        Data_Delete("Save", "")
        Data_Insert("Save", "[CodeA], [FDate], [TDate], [SMoney], [AMoney], [SName], [Stock], SGroup , [Text01], [Text02], [Text03], [Text04], [Text05], [Text06], [Text07], [Text08], [Text09], [Text10]", _
                             "'', '" & Format(Now.Date, S_Date) & "', '" & Format(Now.Date, S_Date) & "', '', '', '', '', '', '" & Replace(Str1, "'", "''") & "', '" & Replace(Str2, "'", "''") & "', '" & Replace(Str3, "'", "''") & "', '" & Replace(Str4, "'", "''") & "', '" & Replace(Str5, "'", "''") & "', '" & Replace(Str6, "'", "''") & "', '" & Replace(Str7, "'", "''") & "', '" & Replace(Str8, "'", "''") & "', '', ''")

        ' The report reads the ACC_A and ACC_B rows for NumCode and NCustomer, all of Stock_A,
        ' this note's Stock_F_G rows and the Save row. DS is cleared afterwards so the next print
        ' starts empty.
        Read_To_DataSet("SELECT * FROM ACC_A Where [Number] = " & NumCode, "ACC_A", DS)
        Read_To_DataSet("SELECT * FROM ACC_B Where [Number] = " & NCustomer, "ACC_B", DS)
        Read_To_DataSet("SELECT * FROM Stock_A", "Stock_A", DS)
        Read_To_DataSet("SELECT * FROM Stock_F_G Where [Number] = " & NumRec, "Stock_F_G", DS)
        Read_To_DataSet("SELECT * FROM [Save]", "Save", DS)
        ClassReportE.Print_Crystal(DS, 159, True)
        DS.Clear()
    End Sub

    Private Sub CmdNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdNew.Click
        Ok = True
        ' The two button styles add up to the Yes/No/Cancel value. Yes saves without Ref, No
        ' discards the changes, and Cancel keeps the current note. A failed save leaves Ok False,
        ' so the form is not cleared.
        If CmdSave.Enabled And Users_Check(0) Then
            T_NumRec = MsgBox(LMessage(18), MsgBoxStyle.Question + MsgBoxStyle.AbortRetryIgnore + MsgBoxStyle.OkCancel, STitle)
            If T_NumRec = MsgBoxResult.Cancel Then Exit Sub
            Cursor = Cursors.WaitCursor
            If T_NumRec = MsgBoxResult.Yes Then Call S_Save(False)
        End If
        If Ok = True Then
            New_Edit(11) = True
            NumRec = 0
            Fill_Card(Not Users_Check(24))
            NumInv.Focus()
        End If
        Cursor = Cursors.Default
    End Sub

    Private Sub CmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdSave.Click
        Call S_Save(True)
    End Sub

    Private Sub CmdInv_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdInv.Click
        On Error Resume Next
        ' Only a stored CodeInv of 2 takes the conversion path; any other value just locks Save
        ' and Invoice.
        Read_To_DataSet("SELECT * FROM [Stock_F] Where [Number] = " & NumRec, "Stock_F", DS)
        If DS.Tables("Stock_F").Rows(0)("CodeInv").ToString = 2 Then
            DS.Clear()
            SumNumbers(1, False)
            SumNumbers(2, True)
            If NumCode = 0 Then
                MsgBox("You cannot save, without the customer entry", vbExclamation, STitle)
                Ok = False
                SCode.Focus()
            Else
                If MsgBox(LMessage(22), MsgBoxStyle.Question + MsgBoxStyle.YesNo, STitle) = MsgBoxResult.Yes Then
                    Dim NumRecI As String = ""
                    Dim NoInv As String = ""

                    Open_Net()
                    SDate.Value = Now.Date

                    ' NumRecI is empty until this call and is the number that the DG2 description
                    ' and every update below use. NoInv is still empty when the description is
                    ' built, so it adds nothing to it.
                    Read_NumB_Stock_F("0", NumB, NumRecI)
                    SumNumbers(1, True)
                    SumNumbers(2, True)

                    ' Rows 0 to 6 of DG2 are written by fixed position, so the entry grid must
                    ' already hold at least seven rows in that layout.
                    With DG2
                        .Item(4, 0).Value = "Sales By Invoice No. " & NumRecI & NoInv
                        ' With Audit unchecked, Total already contains the tax, so MVAT is taken
                        ' out here and posted on its own in row 6.
                        If Audit.Checked = False Then
                            .Item(1, 1).Value = Math.Round(Val(Total.Text) + Val(SolOther.Text) - MVAT, Users_Digits)
                        Else
                            .Item(1, 1).Value = Math.Round(Val(Total.Text) + Val(SolOther.Text), Users_Digits)
                        End If

                        .Item(2, 1).Value = Users_Code7
                        .Item(3, 1).Value = Users_Name7
                        .Item(4, 1).Value = "Sales Invoice"
                        .Item(4, 2).Value = "Sales Invoice"
                        .Item(4, 3).Value = "Discount For Sales Invoice"
                        .Item(4, 4).Value = "Payment For Sales Invoice"
                        .Item(5, 5).Value = NumRecI
                        .Item(4, 5).Value = "Payment For Sales Invoice"
                        .Item(0, 6).Value = ""
                        .Item(1, 6).Value = MVAT
                        .Item(4, 6).Value = "VAT For Sales Invoice"
                    End With
                    ' If SS_Save fails, the connection is closed and nothing else is updated.
                    Ok = True : SS_Save() : If Not Ok Then Close_Net() : Exit Sub
                    CmdInv.Enabled = False
                    CmdSave.Enabled = False
                    New_Edit(11) = False
                    Read_NumB_ACC_D("مبيعات", ACC_D_NumB, NoInv)

                    Data_UpDate("ACC_D", "[NumB] = " & ACC_D_NumB & ", [Code] = 5" & ", [NumRec] = '" & NumRecI & "', [NoInv] = 'مبيعات', [NoInvE] = 'Sales'", " Where [Number] = " & NumQ)
                    ' Setting CodeInv to 0 keeps this note from taking the conversion path a
                    ' second time.
                    Data_UpDate("Stock_F", "[NumB] = " & NumB & ", [CodeInv] = 0, [NumInv] = '" & NumRecI & "', [NumOrder] = '" & Replace(NumOrder.Text, "'", "''") & "', [NoInv] = 'مبيعات', [NoInvE] = 'Sales'", " Where [Number] = " & NumRec)
                    If OptionsE.SStock <> "" Then Data_UpDate("Stock_G", "[Stock] = '" & Replace(OptionsE.SStock, "'", "''") & "'", " Where [Number] = " & NumRec)

                    Data_UpDate("ACC_E", "[NumCode] = " & NumCode & ", [Code] = '" & Replace(SCode.Text, "'", "''") & "', [Name] = '" & Replace(SName.Text, "'", "''") & "', [SNumDoc] = '" & NumRecI & "'", " Where [NumDoc] = " & NumRec)

                    T_NumRec = NumRec
                    GSearch(3) = ""
                    Close_Net()
                    Me.Cursor = Cursors.Default
                    ' Ok holds Users_Check(10) for a while, so that flag can be off while FrmSNE11
                    ' is open and restored afterwards.
                    Ok = Users_Check(10)
                    Users_Check(10) = False
                    New_Edit(9) = Users_CheckL(62)
                    Dim FrmSNE11 As New FrmSNE11
                    FrmSNE11.ShowDialog(Me)
                    Users_Check(10) = Ok
                    Me.Close()
                End If
            End If
        Else
            DS.Clear()
            Me.CmdInv.Enabled = False
            Me.CmdSave.Enabled = False
            New_Edit(11) = False
        End If
    End Sub

    Private Sub CmdBillPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdBillPrint.Click
        On Error Resume Next
        Dim printDoc As New Drawing.Printing.PrintDocument
        ' The paid amount and the balance reach PrintPageHandler2 through the shared tColor and
        ' tMensure fields. The handler is detached after printing so repeated clicks do not add it
        ' twice.
        tColor = Me.SolPay.Text
        tMensure = Me.Balance.Text
        printDoc.PrinterSettings.PrinterName = Users_Text01
        AddHandler printDoc.PrintPage, AddressOf PrintPageHandler2
        printDoc.Print()
        RemoveHandler printDoc.PrintPage, AddressOf PrintPageHandler2
    End Sub

End Class
