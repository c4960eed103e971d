' Toolbar handlers that act on the rows of DG: they scale quantities, apply a header discount,
' import rows from a spreadsheet dialog, relabel columns, compact rows, print, start a new record,
' save and post. Most handlers that change cells end with SumNumbers(1, False) and SumNumbers(2,
' False), so the totals follow the edited values. The handlers share form-level state. The fields
' i and j are reused as counters. Ok carries success from S_Save or SS_Save back to the caller.
' NumRec, NumCode and NCustomer key the database reads. DS is filled by Read_To_DataSet and
' cleared after each use.
Imports System.Drawing.Printing

Partial Public Class FrmSNA13
    Inherits System.Windows.Forms.Form

    '-----------------------------
    '-----------------------------
    '-----------------------------
    '------------------------------------------------------
    Private Sub CmdQty_Click(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) Handles CmdQty.Click
        ' On Error Resume Next
        Dim i As Integer
        If DG.RowCount <= 0 Then Exit Sub
        ' Val gives 0 for a cancelled prompt or non-numeric text, so the check that follows ends
        ' the handler instead of multiplying every quantity by zero.
        j = Val(InputBox(LMessage(23), STitle, "1"))
        If j = 0 Then Exit Sub
        '----------------------------
        With DG
            For i = 0 To .RowCount - 1
                ' Users_Check(11) chooses which quantity is scaled. When True, column 8 is
                ' multiplied. When False, column 7 is multiplied and column 9 is recomputed as
                ' column 7 times column 8. A row whose chosen column is 0 is left untouched.
                If Val(.Item(8, i).Value) <> 0 And Users_Check(11) = True Then
                    .Item(8, i).Value = Val(.Item(8, i).Value) * j
                    ' With a nonzero column 12, column 13 is rebuilt as quantity times column 12,
                    ' less the column 10 percentage. Column 14 becomes the column 11 percentage of
                    ' that net. Example with Users_Digits 2: quantity 3, column 12 = 10 and column
                    ' 10 = 5 give 30 - 1.5 = 28.5, and column 11 = 16 then gives 4.56.
                    If Val(.Item(12, i).Value) <> 0 Then
                        .Item(13, i).Value = Val(.Item(8, i).Value) * Val(.Item(12, i).Value)
                        .Item(13, i).Value = Math.Round(Val(.Item(13, i).Value) - Val(.Item(13, i).Value) * Val(.Item(10, i).Value) / 100, Users_Digits)
                        .Item(14, i).Value = Math.Round(Val(.Item(13, i).Value) * Val(.Item(11, i).Value) / 100, Users_Digits)
                    Else
                        ' Without a column 12 value the relation is inverted: column 12 is derived
                        ' by dividing the existing column 13 by the new quantity, guarded against
                        ' division by zero.
                        If Val(.Item(8, i).Value) <> 0 Then _
                            .Item(12, i).Value = Math.Round(Val(.Item(13, i).Value) / Val(.Item(8, i).Value), Users_Digits)
                    End If
                    ' With Users_Check(19) set, Add_Free_Item runs for each scaled row in this
                    ' branch, and Add_Free_Item11 runs in the column 7 branch.
                    If Users_Check(19) = True Then
                        Add_Free_Item(NumRec, DG, SCode.Text)
                    End If
                Else
                    If Val(.Item(7, i).Value) <> 0 And Users_Check(11) = False Then
                        .Item(7, i).Value = Val(.Item(7, i).Value) * j
                        ' Example: column 7 = 2 scaled by j = 3 gives 6, and with column 8 = 12,
                        ' column 9 becomes 72. Column 9, not column 8, then feeds the column 13
                        ' amount.
                        .Item(9, i).Value = Math.Round(Val(.Item(7, i).Value) * Val(.Item(8, i).Value), Users_Digits)
                        If Val(.Item(12, i).Value) <> 0 Then
                            .Item(13, i).Value = Val(.Item(9, i).Value) * Val(.Item(12, i).Value)
                            .Item(13, i).Value = Math.Round(Val(.Item(13, i).Value) - Val(.Item(13, i).Value) * Val(.Item(10, i).Value) / 100, Users_Digits)
                            .Item(14, i).Value = Math.Round(Val(.Item(13, i).Value) * Val(.Item(11, i).Value) / 100, Users_Digits)
                        Else
                            If Val(.Item(9, i).Value) <> 0 Then _
                                .Item(12, i).Value = Math.Round(Val(.Item(13, i).Value) / Val(.Item(9, i).Value), Users_Digits)
                        End If
                        If Users_Check(19) = True Then
                            Add_Free_Item11(NumRec, DG, SCode.Text)
                        End If
                    End If
                End If
            Next i
        End With
        ' Both SumNumbers passes run once after the loop, so the totals reflect every scaled row.
        SumNumbers(1, False)
        SumNumbers(2, False)
    End Sub
    '------------------------------------------------------
    Private Sub CmdCDiscount_Click(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) Handles CmdCDiscount.Click
        ' On Error Resume Next
        Dim i As Integer
        ' After the user confirms, the Discount percentage is taken off each row's column 12.
        ' Columns 13 and 14 are then rebuilt as in CmdQty, with column 8 or column 9 as the
        ' multiplier according to Users_Check(11).
        If MsgBox(LMessage(22), MsgBoxStyle.Question + MsgBoxStyle.YesNo, STitle) = MsgBoxResult.Yes Then
            With DG
                For i = 0 To .RowCount - 1
                    ' Example: column 12 = 50 with Discount 10 becomes 45. Blank rows stay 0
                    ' because Val of an empty cell is 0.
                    .Item(12, i).Value = Math.Round(Val(.Item(12, i).Value) - Val(.Item(12, i).Value) * Val(Discount.Text) / 100, Users_Digits)
                    If Users_Check(11) = True Then
                        .Item(13, i).Value = Math.Round(Val(.Item(8, i).Value) * Val(.Item(12, i).Value), Users_Digits)
                    Else
                        .Item(13, i).Value = Math.Round(Val(.Item(9, i).Value) * Val(.Item(12, i).Value), Users_Digits)
                    End If
                    .Item(13, i).Value = Math.Round(Val(.Item(13, i).Value) - Val(.Item(13, i).Value) * Val(.Item(10, i).Value) / 100, Users_Digits)
                    .Item(14, i).Value = Math.Round(Val(.Item(13, i).Value) * Val(.Item(11, i).Value) / 100, Users_Digits)
                Next
            End With
            ' Discount is reset to 0 once it is folded into the rows, so a second click leaves
            ' column 12 unchanged.
            Discount.Text = 0 : SolH.Text = 0
            SumNumbers(1, False)
            SumNumbers(2, False)
        End If
    End Sub
    '------------------------------------------------------
    Private Sub CmdXls_Click(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) Handles CmdXls.Click
        ' On Error Resume Next
        Dim r, y As Integer
        ' FrmExcelA is shown modally. Only a Yes result copies its grid into DG, and the dialog is
        ' disposed whatever the result.
        Dim XDG As New FrmExcelA : Dim Dialog As DialogResult
        Dialog = XDG.ShowDialog(Me)
        If Dialog = System.Windows.Forms.DialogResult.Yes Then
            Cursor = Cursors.WaitCursor
            ' Rows are inserted after the current row, or from row 0 on an empty grid. The field i
            ' is advanced before each insert, so the imported rows keep their source order.
            If DG.RowCount = 0 Then i = 0 Else i = DG.CurrentRow.Index
            With XDG
                For r = 0 To .DG.RowCount - 1
                    If DG.RowCount = 0 Then
                        DG.Rows.Insert(0)
                    Else
                        i = i + 1 : DG.Rows.Insert(i)
                    End If
                    ' j indexes the source columns and advances only on visible DG columns, so the
                    ' Nth source column fills the Nth visible column and hidden columns are
                    ' skipped.
                    j = 0
                    For y = 0 To DG.ColumnCount - 1
                        If DG.Columns(y).Visible = True Then
                            DG.Item(y, i).Value = .DG.Item(j, r).Value.ToString
                            j = j + 1
                        End If
                    Next y
                    ' DoEvents lets the form repaint between rows during a long import.
                    Application.DoEvents()
                Next r
            End With
            SumNumbers(1, False)
            SumNumbers(2, False)
            Cursor = Cursors.Default
        End If
        XDG.Dispose()
    End Sub
    '--------------------------------------------------------------
    Private Sub CmdXls1_Click(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) Handles CmdXls1.Click
        ' ExpExcelA is handed this form's DG before it is shown modally.
        ExpExcelA.DG = DG
        ExpExcelA.ShowDialog(Me)
    End Sub
    '--------------------------------------------------------------
    Private Sub CmdFields_Click(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) Handles CmdFields.Click
        Dim i As Integer
        ' T_NumRec is set to 5 before FrmFixedA is shown. PassGo, read after the dialog closes,
        ' decides whether the fields, sizes and headers are reloaded.
        T_NumRec = 5 : FrmFixedA.ShowDialog(Me)
        If PassGo = True Then
            Get_Fields()
            DG_Size()
            ' Headers for columns 0 to 17 are taken from Caption2_List in order. When
            ' Users_Check(11) is False, columns 5 to 9 are then relabelled from items 6, 7, 5, 9
            ' and 8.
            For i = 0 To 17
                DG.Columns(i).HeaderText = Caption2_List.Items(i)
            Next i
            If Users_Check(11) = False Then
                DG.Columns(5).HeaderText = Caption2_List.Items(6)
                DG.Columns(6).HeaderText = Caption2_List.Items(7)
                DG.Columns(7).HeaderText = Caption2_List.Items(5)
                DG.Columns(8).HeaderText = Caption2_List.Items(9)
                DG.Columns(9).HeaderText = Caption2_List.Items(8)
            End If
        End If
    End Sub
    '--------------------------------------------------------------
    Private Sub CmdRef_Click(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) Handles CmdRef.Click
        ' On Error Resume Next
        Dim i As Integer
        ' The loop always inspects row 0, because each removal shifts the next row up. It stops at
        ' the first row with a column 3 value, which after the ascending sort by column 3 drops
        ' the leading blank rows.
        DG.Sort(DG.Columns(3), System.ComponentModel.ListSortDirection.Ascending)
        For i = 0 To DG.RowCount - 1
            If DG.Item(3, 0).Value = "" Or DG.Item(3, 0).Value Is Nothing Then
                DG.Rows.RemoveAt(0)
            Else
                Exit For
            End If
        Next i
        ' Fifty blank rows are appended after compacting, and totals are recomputed over the
        ' result.
        DG.RowCount = DG.RowCount + 50
        SumNumbers(1, False)
    End Sub
    '--------------------------------------------------------------
    Private Sub CmdPrint_Click(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) Handles CmdPrint.Click
        ' On Error Resume Next
        Dim N1, N2, N3, F1, F2, F3, F4, F5 As String
        ' All eight strings start empty, so any not set by NumberToWords are stored as empty text
        ' in the Save row.
        N1 = "" : N2 = "" : N3 = "" : F1 = "" : F2 = "" : F3 = "" : F4 = ""
        F5 = ""
        '--------------------------
        NumberToWords(SolNet.Text, Total.Text, SMoney.Text, N1, N2, N3, F1, F2, F3, F4, F5)
        '--------------------------
        Data_Delete("Save", "")
        ' Save receives one row: today's date in FDate and TDate, and N1 to F5 in Text01 to
        ' Text08. Single quotes are doubled so the text stays inside the SQL literals.
        Data_Insert("Save", "[CodeA], [FDate], [TDate], [SMoney], [AMoney], [SName], [Stock], SGroup , [Text01], " & _
                "[Text02], [Text03], [Text04], [Text05], [Text06], [Text07], [Text08], [Text09], [Text10]", _
                "'', '" & Format(Now.Date, S_Date) & "', '" & Format(Now.Date, S_Date) & "', '', '', '', '', '', '" & Replace(N1, "'", "''") & "', '" & Replace(N2, "'", "''") & "', " & _
                "'" & Replace(N3, "'", "''") & "', '" & Replace(F1, "'", "''") & "', '" & Replace(F2, "'", "''") & "', '" & Replace(F3, "'", "''") & "', '" & Replace(F4, "'", "''") & "', '" & Replace(F5, "'", "''") & "', '', ''")
        ' The report data set gathers ACC_A by NumCode, ACC_B by NCustomer, all of Stock_A, the
        ' Stock_F_G rows of NumRec and the Save row. Report 59 is printed from it, and DS is
        ' cleared so the next read starts empty.
        Read_To_DataSet("SELECT * FROM ACC_A Where [Number] = " & NumCode, "ACC_A", DS)
        Read_To_DataSet("SELECT * FROM ACC_B Where [Number] = " & NCustomer, "ACC_B", DS)
        Read_To_DataSet("SELECT * FROM Stock_A", "Stock_A", DS)
        Read_To_DataSet("SELECT * FROM Stock_F_G Where [Number] = " & NumRec, "Stock_F_G", DS)
        Read_To_DataSet("SELECT * FROM [Save]", "Save", DS)
        ClassReportA.Print_Crystal(DS, 59, True)
        DS.Clear()
    End Sub
    '--------------------------------------------------------------
    Private Sub CmdNew_Click(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) Handles CmdNew.Click
        ' Ok is set True first and S_Save may change it. Only a True value leads to the new-record
        ' reset. While CmdSave is enabled and Users_Check(0) is set, the user picks Yes to save,
        ' No to skip saving or Cancel to leave the form as it is.
        Ok = True
        If CmdSave.Enabled = True And Users_Check(0) = True Then
            ' T_NumRec is reused here to hold the message box result.
            T_NumRec = MsgBox(LMessage(18), MsgBoxStyle.Question + MsgBoxStyle.YesNoCancel, STitle)
            If T_NumRec = MsgBoxResult.Cancel Then
                Exit Sub
            Else
                Cursor = Cursors.WaitCursor
                If T_NumRec = MsgBoxResult.Yes Then
                    S_Save(False)
                End If
            End If
        End If
        If Ok = True Then
            ' New_Edit(11) is set True and NumRec set to 0 before Fill_Card, which receives the
            ' inverse of Users_Check(24).
            New_Edit(11) = True : NumRec = 0 : Fill_Card(Not Users_Check(24)) : NumInv.Focus()
        End If
        Cursor = Cursors.Default
    End Sub
    '--------------------------------------------------------------
    Private Sub CmdSave_Click(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) Handles CmdSave.Click
        S_Save(True)
    End Sub
    '-----------------------------------------------------------------------
    Private Sub CmdInv_Click(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) Handles CmdInv.Click
        ' On Error Resume Next
        Read_To_DataSet("SELECT * FROM [Stock_F] Where [Number] = " & NumRec, "Stock_F", DS)
        ' The long path runs only when the Stock_F row for NumRec has CodeInv 2, and it ends by
        ' writing CodeInv 0. Otherwise the buttons are disabled and New_Edit(11) is cleared
        ' without any database update.
        If DS.Tables("Stock_F").Rows(0).Item("CodeInv").ToString = 2 Then
            DS.Clear() : SumNumbers(1, False) : SumNumbers(2, True)
            ' A NumCode of 0 stops the handler before any confirmation, leaves Ok False and
            ' returns focus to SCode.
            If NumCode = 0 Then
                MsgBox("لا تستطيع التخزين والترحيل دون إدخال الزبون", MsgBoxStyle.Exclamation, STitle)
                Ok = False : SCode.Focus()
                Exit Sub
            End If
            If MsgBox(LMessage(22), MsgBoxStyle.YesNo + MsgBoxStyle.Question, STitle) <> MsgBoxResult.Yes Then Exit Sub
            Dim XForm As FrmSNA11
            Dim NumInv, SNumDoc2 As String : NumInv = "" : SNumDoc2 = ""
            ' Open_Net is matched by Close_Net on both exits: after a failed SS_Save and after the
            ' updates.
            Open_Net()
            SDate.Value = Now.Date
            ' Read_NumB_Stock_F returns NumB and NumInv. NumInv is then written to DG2 row 5 and
            ' to the Stock_F, ACC_D and ACC_E updates.
            Read_NumB_Stock_F("0", NumB, NumInv)
            SumNumbers(1, True) : SumNumbers(2, True)
            ' Row 1 column 1 of DG2 gets Total plus SolOther, minus MVAT unless Audit is checked.
            ' Row 6 column 1 holds MVAT. Example: Total 100, SolOther 5 and MVAT 15 give 90 with
            ' Audit unchecked and 105 with it checked.
            With DG2
                .Item(4, 0).Value = "فاتورة مبيعات"
                If Audit.Checked = False Then
                    .Item(1, 1).Value = Math.Round(Val(Total.Text) + Val(SolOther.Text) - MVAT, Users_Digits)
                Else
                    .Item(1, 1).Value = Math.Round(Val(Total.Text) + Val(SolOther.Text), Users_Digits)
                End If

                .Item(2, 1).Value = Users_Code7 : .Item(3, 1).Value = Users_Name7
                .Item(4, 1).Value = "فاتورة مبيعات"
                .Item(4, 2).Value = "حسم عن فاتورة مبيعات" : .Item(4, 3).Value = "حسم عن فاتورة مبيعات"
                .Item(4, 4).Value = "دفعة نقدية عن فاتورة مبيعات"
                .Item(5, 5).Value = NumInv
                .Item(4, 5).Value = "دفعة نقدية عن فاتورة مبيعات"
                .Item(0, 6).Value = ""
                .Item(1, 6).Value = MVAT
                .Item(4, 6).Value = "ضريبة القيمة المضافة عن فاتورة مبيعات"
            End With
            ' SS_Save reports through Ok. On False the connection is closed and none of the
            ' updates below run.
            Ok = True : SS_Save() : If Not Ok Then Close_Net() : Exit Sub
            Me.CmdInv.Enabled = False : CmdSave.Enabled = False
            New_Edit(11) = False
            '-------------------------------
            Read_NumB_ACC_D("مبيعات", ACC_D_NumB, SNumDoc2)
            ' The ACC_D row NumQ, the Stock_F row NumRec, Stock_G when OptionsA.SStock is set, and
            ' the ACC_E rows with NumDoc NumRec all receive the new numbers. User text is
            ' quote-doubled inside the SQL strings.
            Data_UpDate("ACC_D", "[NumB] = " & ACC_D_NumB & ", " & _
                 "[Code] = 5, [NumRec] = '" & NumInv & "', [NoInv] = 'مبيعات', [NoInvE] = 'Sales'", " Where [Number] = " & NumQ)
            Data_UpDate("Stock_F", "[NumB] = " & NumB & ", [CodeInv] = 0, [NumInv] = '" & NumInv & "', [NumOrder] = '" & Replace(NumOrder.Text, "'", "''") & "', [NoInv] = 'مبيعات', [NoInvE] = 'Sales'", _
                        " Where [Number] = " & NumRec)
            If OptionsA.SStock <> "" Then _
                Data_UpDate("Stock_G", "[Stock] = '" & OptionsA.SStock & "'", " Where [Number] = " & NumRec)
            Data_UpDate("ACC_E", "[NumCode] = " & NumCode & ", [Code] = '" & Replace(SCode.Text, "'", "''") & "', " & _
                    "[Name] = '" & Replace(SName.Text, "'", "''") & "', [SNumDoc] = '" & NumInv & "'", " Where [NumDoc] = " & NumRec)
            T_NumRec = NumRec : GSearch(3) = ""
            Close_Net()
            Cursor = Cursors.Default
            ' Users_Check(10) is kept in Ok, forced False while FrmSNA11 is shown modally, then
            ' restored before this form closes.
            Ok = Users_Check(10)
            Users_Check(10) = False : New_Edit(9) = Users_CheckL(62)
            XForm = New FrmSNA11
            XForm.ShowDialog(Me)
            Users_Check(10) = Ok
            Me.Close()
        Else
            DS.Clear() : Me.CmdInv.Enabled = False : CmdSave.Enabled = False
            New_Edit(11) = False
        End If
    End Sub
    '--------------------------------------------------------------
    Private Sub CmdBillPrint_Click(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) Handles CmdBillPrint.Click
        ' On Error Resume Next
        Dim pd As New PrintDocument
        ' Set the printer name property for the PrintDocument.
        tColor = SolPay.Text : tMensure = Balance.Text
        ' tColor and tMensure are set from SolPay and Balance before Print, so they hold these
        ' values while pages are drawn. PrintPageHandler2 is attached only around the synchronous
        ' Print call.
        pd.PrinterSettings.PrinterName = Users_Text01
        ' Set the PrintPage event handler for the PrintDocument.
        AddHandler pd.PrintPage, AddressOf PrintPageHandler2
        ' Print the document.
        pd.Print()
        RemoveHandler pd.PrintPage, AddressOf PrintPageHandler2

    End Sub
End Class
