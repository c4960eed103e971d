' Toolbar handlers for the lines grid DG and the whole document. The bulk edits (quantity
' multiplier, discount pushed into prices, spreadsheet import, sort and clean-up) change DG cells
' and then call SumNumbers(1) before SumNumbers(2). These edits follow the same two-mode row rule,
' chosen by Users_Check(11): column 8 or column 9 is the quantity that multiplies price column 12
' into amount column 13. Column 10 is then taken off as a percentage, and column 14 gets tax at
' the rate in column 11. The other buttons print, start a new record with an optional save, save,
' or turn a stored record into a returned-sales document that is then opened in FrmSNE12.
Imports System.ComponentModel

Partial Public Class FrmSNE15
    Inherits System.Windows.Forms.Form

    Private Sub CmdQty_Click(ByVal sender As Object, _
    ByVal e As System.EventArgs) Handles CmdQty.Click
        On Error Resume Next
        If DG.RowCount > 0 Then
            ' Val turns empty or non-numeric input into 0, and 0 leaves the grid unchanged.
            j = Val(InputBox(LMessage(23), STitle, "1"))
            If j <> 0 Then
                With DG
                    For i As Integer = 0 To .RowCount - 1
                        ' Rows whose quantity is 0 are skipped, so blank rows stay blank.
                        If Val(.Item(8, i).Value) <> 0 And Users_Check(11) = True Then
                            .Item(8, i).Value = Val(.Item(8, i).Value) * j
                            ' If the row has a price, the amount and tax are rebuilt. Quantity 3 ×
                            ' 2 = 6 at price 10 with 5 in column 10 gives 60 − 3 = 57, and at 15
                            ' in column 11 the tax is 8.55. Without a price, the price is
                            ' back-solved from the existing amount.
                            If Val(.Item(12, i).Value) <> 0 Then
                                .Item(13, i).Value = Val(.Item(8, i).Value) * Val(.Item(12, i).Value)
                                .Item(13, i).Value = Math.Round(Val(.Item(13, i).Value) - (Val(.Item(13, i).Value) * Val(.Item(10, i).Value) / 100), Users_Digits)
                                .Item(14, i).Value = Math.Round(Val(.Item(13, i).Value) * Val(.Item(11, i).Value) / 100, Users_Digits)
                            Else
                                If Val(.Item(8, i).Value) <> 0 Then
                                    .Item(12, i).Value = Math.Round(Val(.Item(13, i).Value) / Val(.Item(8, i).Value), Users_Digits)
                                End If
                            End If
                        ElseIf Val(.Item(7, i).Value) <> 0 And Users_Check(11) = False Then
                            .Item(7, i).Value = Val(.Item(7, i).Value) * j
                            .Item(9, i).Value = Math.Round(Val(.Item(7, i).Value) * Val(.Item(8, i).Value), Users_Digits)
                            If Val(.Item(12, i).Value) <> 0 Then
                                .Item(13, i).Value = Val(.Item(9, i).Value) * Val(.Item(12, i).Value)
                                .Item(13, i).Value = Math.Round(Val(.Item(13, i).Value) - (Val(.Item(13, i).Value) * Val(.Item(10, i).Value) / 100), Users_Digits)
                                .Item(14, i).Value = Math.Round(Val(.Item(13, i).Value) * Val(.Item(11, i).Value) / 100, Users_Digits)
                            Else
                                If Val(.Item(9, i).Value) <> 0 Then
                                    .Item(12, i).Value = Math.Round(Val(.Item(13, i).Value) / Val(.Item(9, i).Value), Users_Digits)
                                End If
                            End If
                        End If
                    Next
                End With
                SumNumbers(1, False)
                SumNumbers(2, False)
            End If
        End If
    End Sub

    Private Sub CmdCDiscount_Click(ByVal sender As Object, _
    ByVal e As System.EventArgs) Handles CmdCDiscount.Click
        On Error Resume Next
        If MsgBox(LMessage(22), vbYesNo + vbQuestion, STitle) = vbYes Then
            With DG
                For i As Integer = 0 To .RowCount - 1
                    ' Each price is reduced by the header Discount percentage, so 200 with 10
                    ' becomes 180.
                    .Item(12, i).Value = Math.Round(Val(.Item(12, i).Value) - (Val(.Item(12, i).Value) * Val(Discount.Text) / 100), Users_Digits)
                    If Users_Check(11) = True Then
                        .Item(13, i).Value = Math.Round(Val(.Item(8, i).Value) * Val(.Item(12, i).Value), Users_Digits)
                    Else
                        .Item(13, i).Value = Math.Round(Val(.Item(9, i).Value) * Val(.Item(12, i).Value), Users_Digits)
                    End If
                    .Item(13, i).Value = Math.Round(Val(.Item(13, i).Value) - (Val(.Item(13, i).Value) * Val(.Item(10, i).Value) / 100), Users_Digits)
                    .Item(14, i).Value = Math.Round(Val(.Item(13, i).Value) * Val(.Item(11, i).Value) / 100, Users_Digits)
                Next
                ' Discount and SolH are zeroed, so SumNumbers does not apply the same discount a
                ' second time to the totals.
                Discount.Text = 0
                SolH.Text = 0
                SumNumbers(1, False)
                SumNumbers(2, False)
            End With
        End If
    End Sub
    Private Sub CmdXls_Click(ByVal sender As Object, _
    ByVal e As System.EventArgs) Handles CmdXls.Click
        On Error Resume Next
        Dim FrmExcelE As New FrmExcelE
        If FrmExcelE.ShowDialog(Me) = Windows.Forms.DialogResult.Yes Then
            Cursor = Cursors.WaitCursor
            ' Imported rows are inserted one after another below the current row. In an empty grid
            ' the first row goes at index 0 and the next ones follow it.
            If DG.RowCount = 0 Then
                i = 0
            Else
                i = DG.CurrentRow.Index
            End If
            For ii As Integer = 0 To FrmExcelE.DG.RowCount() - 1
                If DG.RowCount = 0 Then
                    DG.Rows.Insert(0)
                Else
                    i = i + 1
                    DG.Rows.Insert(i)
                End If
                j = 0
                ' Imported columns are matched by position to DG's visible columns only, with j
                ' counting the visible columns filled so far.
                For c As Integer = 0 To DG.ColumnCount - 1
                    If DG.Columns.Item(c).Visible = True Then
                        DG(c, i).Value = FrmExcelE.DG.Item(j, ii).Value().ToString
                        j = j + 1
                    End If
                Next
                Application.DoEvents()
            Next ii
            SumNumbers(1, False)
            SumNumbers(2, False)
            Cursor = Cursors.Default
        End If
        ' The import dialog is disposed whether or not it was accepted.
        FrmExcelE.Dispose()
    End Sub
    Private Sub CmdXls1_Click(ByVal sender As Object, _
    ByVal e As System.EventArgs) Handles CmdXls1.Click
        ExpExcelE.DG = DG
        ExpExcelE.ShowDialog(Me)
    End Sub
    Private Sub CmdFields_Click(ByVal sender As Object, _
    ByVal e As System.EventArgs) Handles CmdFields.Click
        ' T_NumRec is set to 105 before FrmFixedE opens. PassGo reports whether the field settings
        ' were accepted.
        T_NumRec = 105
        FrmFixedE.ShowDialog(Me)
        If PassGo = True Then
            Get_Fields()
            DG_Size()
            For i As Integer = 0 To 17
                DG.Columns.Item(i).HeaderText = Caption2_List.Items(i)
            Next
            ' When Users_Check(11) is off, the captions of columns 5 to 9 are rearranged to match
            ' the other quantity layout. For example, column 7 takes caption 5.
            If Users_Check(11) = False Then
                DG.Columns.Item(5).HeaderText = Caption2_List.Items(6)
                DG.Columns.Item(6).HeaderText = Caption2_List.Items(7)
                DG.Columns.Item(7).HeaderText = Caption2_List.Items(5)
                DG.Columns.Item(8).HeaderText = Caption2_List.Items(9)
                DG.Columns.Item(9).HeaderText = Caption2_List.Items(8)
            End If
        End If
    End Sub
    Private Sub CmdRef_Click(ByVal sender As Object, _
    ByVal e As System.EventArgs) Handles CmdRef.Click
        On Error Resume Next
        ' Sorting by column 3 puts the rows with an empty column 3 first. They are then removed
        ' from the top until the first filled row, and 50 blank rows are appended.
        DG.Sort(DG.Columns(3), ListSortDirection.Ascending)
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
    Private Sub CmdPrint_Click(ByVal sender As Object, _
    ByVal e As System.EventArgs) Handles CmdPrint.Click
        On Error Resume Next
        Dim AA1 As String = ""
        Dim AA2 As String = ""
        Dim AA3 As String = ""
        Dim AA4 As String = ""
        Dim AA5 As String = ""
        Dim AA6 As String = ""
        Dim AA7 As String = ""
        Dim AA8 As String = ""
        ' NumberToWords fills the eight AA strings from SolNet, Total and SMoney. They are written
        ' as the only row of the Save table, along with today's date, for the report.
        NumberToWords(SolNet.Text, Total.Text, SMoney.Text, AA1, AA2, AA3, AA4, AA5, AA6, AA7, AA8)
        Data_Delete("Save", "")
        Data_Insert("Save", "[CodeA], [FDate], [TDate], [SMoney], [AMoney], [SName], [Stock], SGroup , [Text01], [Text02], [Text03], [Text04], [Text05], [Text06], [Text07], [Text08], [Text09], [Text10]", _
        "'', '" & Format(Now.Date, S_Date) & _
        "', '" & Format(Now.Date, S_Date) & "', '', '', '', '', '', " & _
        "'" & AA1 & "', '" & AA2 & "', '" & AA3 & "', '" & AA4 & "', '" & AA5 & "', '" & AA6 & "', '" & AA7 & "', '" & AA8 & "', '', ''")
        Read_To_DataSet("SELECT * FROM ACC_A Where [Number] = " & NumCode, "ACC_A", DS)
        Read_To_DataSet("SELECT * FROM ACC_B Where [Number] = " & NCustomer, "ACC_B", DS)
        Read_To_DataSet("SELECT * FROM Stock_A", "Stock_A", DS)
        Read_To_DataSet("SELECT * FROM Stock_F_G Where [Number] = " & NumRec, "Stock_F_G", DS)
        Read_To_DataSet("SELECT * FROM [Save]", "Save", DS)
        ' The report is built from DS with the customer, stock, record lines and Save tables. DS
        ' is cleared afterwards, so the next report starts empty.
        ClassReportE.Print_Crystal(DS, 163, True)
        DS.Clear()
    End Sub
    Private Sub CmdNew_Click(ByVal sender As Object, _
    ByVal e As System.EventArgs) Handles CmdNew.Click
        Ok = True
        If CmdSave.Enabled = True And Users_Check(0) = True Then
            ' T_NumRec is reused to hold the prompt result. Cancel stops here, and Yes saves first
            ' without running Ref.
            T_NumRec = MsgBox(LMessage(18), vbOKCancel + vbAbortRetryIgnore + + vbQuestion, STitle)
            If T_NumRec = vbCancel Then
                Exit Sub
            End If
            Cursor = Cursors.WaitCursor
            If T_NumRec = vbYes Then
                S_Save(False)
            End If
        End If
        ' A save that cleared Ok stops the new record from being started.
        If Ok = True Then
            New_Edit(19) = True
            NumRec = 0
            Fill_Card(Not Users_Check(24))
            NumInv.Focus()
        End If
        Cursor = Cursors.Default
    End Sub
    Private Sub CmdSave_Click(ByVal sender As Object, _
    ByVal e As System.EventArgs) Handles CmdSave.Click
        S_Save(True)
    End Sub
    Private Sub CmdInv_Click(ByVal sender As Object, _
    ByVal e As System.EventArgs) Handles CmdInv.Click
        On Error Resume Next
        Read_To_DataSet("SELECT * FROM [Stock_F] Where [Number] = " & NumRec, "Stock_F", DS)
        ' Only a stored record whose CodeInv is 2 is converted. Any other record just has saving
        ' and conversion switched off.
        If CDbl(DS.Tables("Stock_F").Rows(0).Item("CodeInv").ToString) = 2 Then
            DS.Clear()
            SumNumbers(1, False)
            SumNumbers(2, True)
            If NumCode = 0 Then
                MsgBox("You cannot save, without the customer entry", vbExclamation, STitle)
                Ok = False
                SCode.Focus()
                Exit Sub
            End If
            If MsgBox(LMessage(22), vbYesNo + vbQuestion, STitle) = vbYes Then
                Dim NumQS As String = ""
                Dim NumC As String = ""
                Open_Net()
                SDate.Value = Now.Date
                ' Gets a fresh returned-sales number into NumQS, dated today.
                Read_NumB_Stock_F("0", NumB, NumQS)
                SumNumbers(1, True)
                SumNumbers(2, True)
                With DG2
                    If Audit.Checked = False Then
                        ' DG2 row 0 carries the document amount. When Audit is unchecked, the tax
                        ' is inside Total and is taken out here, because row 6 carries MVAT
                        ' separately.
                        .Item(0, 0).Value = Math.Round(Val(Total.Text) + Val(SolOther.Text) - MVAT, Users_Digits)
                    Else
                        .Item(0, 0).Value = Math.Round(Val(Total.Text) + Val(SolOther.Text), Users_Digits)
                    End If
                    .Item(2, 0).Value = Users_Code8
                    .Item(3, 0).Value = Users_Name8
                    .Item(4, 0).Value = "Returned Sales Invoice"
                    .Item(4, 1).Value = "Returned Sales Invoice"
                    .Item(4, 2).Value = "Discount For Returned Sales Invoice"
                    .Item(4, 3).Value = "Discount For Returned Sales Invoice"
                    .Item(4, 4).Value = "Payment For Returned Sales Invoice"
                    .Item(5, 5).Value = NumQS
                    .Item(4, 5).Value = "Payment For Returned Sales Invoice"
                    .Item(0, 6).Value = MVAT
                    .Item(1, 6).Value = ""
                    .Item(4, 6).Value = "VAT For Returned Sales Invoice"
                End With
                ' SS_Save reports failure through Ok. On failure the connection is closed and
                ' nothing below runs.
                Ok = True : SS_Save() : If Not Ok Then Close_Net() : Exit Sub

                CmdInv.Enabled = False
                CmdSave.Enabled = False
                New_Edit(19) = False
                Read_NumB_ACC_D("مر.مبيعات", ACC_D_NumB, NumC)
                ' Relabels the entry, stock and account rows of this record under the new number
                ' NumQS. Apostrophes in text fields are doubled to keep the SQL literals intact.
                Data_UpDate("ACC_D", "[NumB] = " & ACC_D_NumB & ", [Code] = 5, [NumRec] = '" & NumQS & "', [NoInv] = 'مر.مبيعات', [NoInvE] = 'Returned Sales'", " Where [Number] = " & NumQ)
                Data_UpDate("Stock_F", "[NumB] = " & NumB & ", [CodeInv] = 0, [NumInv] = '" & NumQS & "', [NumOrder] = '" & Replace(NumOrder.Text, "'", "''") & "', [NoInv] = 'مر.مبيعات', [NoInvE] = 'Returned Sales'", " Where [Number] = " & NumRec)
                If OptionsE.SStock <> "" Then
                    Data_UpDate("Stock_G", "[Stock] = '" & OptionsE.SStock & "'", " Where [Number] = " & NumRec)
                End If
                Data_UpDate("ACC_E", "[NumCode] = " & NumCode & ", [Code] = '" & Replace(SCode.Text, "'", "''") & "', [Name] = '" & Replace(SName.Text, "'", "''") & "', [SNumDoc] = '" & NumQS & "'", " Where [NumDoc] = " & NumRec)
                T_NumRec = NumRec
                GSearch(3) = ""
                Close_Net()
                Cursor = Cursors.Default
                ' Users_Check(10) is stashed in Ok and cleared while FrmSNE12 is shown, then
                ' restored before this form closes. T_NumRec passes the record number on.
                Ok = Users_Check(10)
                Users_Check(10) = False
                New_Edit(10) = Users_CheckL(62)
                Dim FrmSNE12 As New FrmSNE12
                FrmSNE12.ShowDialog(Me)
                Users_Check(10) = Ok
                Me.Close()
            End If
        Else
            DS.Clear()
            CmdInv.Enabled = False
            CmdSave.Enabled = False
            New_Edit(19) = False
            Exit Sub
        End If
    End Sub
    Private Sub CmdBillPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdBillPrint.Click
        On Error Resume Next
        Dim ssite As New System.Drawing.Printing.PrintDocument
        ' tColor and tMensure hand the paid amount and the balance to PrintPageHandler2. The page
        ' is sent to the printer named in Users_Text01.
        tColor = SolPay.Text
        tMensure = Balance.Text
        ssite.PrinterSettings.PrinterName = Users_Text01
        AddHandler ssite.PrintPage, AddressOf PrintPageHandler2
        ssite.Print()
        ' The handler is detached after Print, so a later click does not attach it a second time.
        RemoveHandler ssite.PrintPage, AddressOf PrintPageHandler2
    End Sub
End Class
