' Toolbar handlers for FrmSNA12. Most of them rewrite cells of DG in place and then call
' SumNumbers(1, False) and SumNumbers(2, False). Quantity scaling and the whole-document discount
' rebuild each row from the same columns: a scaled column (column 8, or column 7 with 9 recomputed
' as 7 times 8, chosen by Users_Check(11)), then column 12, then column 13 reduced by the column
' 10 percentage, then column 14 as the column 11 percentage of 13. Other handlers import rows
' through FrmExcelA, export through ExpExcelA, reload headers, sort and trim rows, reset or save,
' and print.
Partial Public Class FrmSNA12
    Inherits System.Windows.Forms.Form

    Private Sub CmdQty_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdQty.Click
        ' On Error Resume Next skips any statement that fails to convert or assign and goes on
        ' with the next one, so one bad row does not stop the rest.
        On Error Resume Next
        If DG.RowCount > 0 Then
            ' Val turns a non-numeric or cancelled entry into 0, which skips everything below.
            ' Storing the result in the Integer j rounds a fraction, so 2.5 becomes 2 and 2.6
            ' becomes 3.
            j = Val(InputBox(LMessage(23), STitle, "1"))
            If j <> 0 Then
                With DG
                    For n As Integer = 0 To .RowCount - 1
                        ' With Users_Check(11) True only column 8 is scaled. A row whose column 8
                        ' is 0 falls to the Else and is left alone, because that branch needs
                        ' Users_Check(11) to be False.
                        If Val(.Item(8, n).Value) <> 0 And Users_Check(11) = True Then
                            .Item(8, n).Value = Val(.Item(8, n).Value) * j
                            If Val(.Item(12, n).Value) <> 0 Then
                                ' With 8 = 3, j = 2, 12 = 10, 10 = 5 and 11 = 15: column 8 becomes
                                ' 6, 13 becomes 60 less 5% = 57, and 14 becomes 15% of 57 = 8.55,
                                ' each rounded to Users_Digits.
                                .Item(13, n).Value = Val(.Item(8, n).Value) * Val(.Item(12, n).Value)
                                .Item(13, n).Value = Math.Round(Val(.Item(13, n).Value) - Val(.Item(13, n).Value) * Val(.Item(10, n).Value) / 100, Users_Digits)
                                .Item(14, n).Value = Math.Round(Val(.Item(13, n).Value) * Val(.Item(11, n).Value) / 100, Users_Digits)
                            Else
                                ' When column 12 is 0, it is derived back from the existing column
                                ' 13 instead; for example 13 = 60 and 8 = 6 give 12 = 10.
                                If Val(.Item(8, n).Value) <> 0 Then .Item(12, n).Value = Math.Round(Val(.Item(13, n).Value) / Val(.Item(8, n).Value), Users_Digits)
                            End If
                        Else
                            If Val(.Item(7, n).Value) <> 0 And Users_Check(11) = False Then
                                .Item(7, n).Value = Val(.Item(7, n).Value) * j
                                ' In this branch column 7 takes the factor, and column 9 is
                                ' recomputed as 7 times 8 before 13 and 14 are rebuilt from 9.
                                .Item(9, n).Value = Math.Round(Val(.Item(7, n).Value) * Val(.Item(8, n).Value), Users_Digits)
                                If Val(.Item(12, n).Value) <> 0 Then
                                    .Item(13, n).Value = Val(.Item(9, n).Value) * Val(.Item(12, n).Value)
                                    .Item(13, n).Value = Math.Round(Val(.Item(13, n).Value) - Val(.Item(13, n).Value) * Val(.Item(10, n).Value) / 100, Users_Digits)
                                    .Item(14, n).Value = Math.Round(Val(.Item(13, n).Value) * Val(.Item(11, n).Value) / 100, Users_Digits)
                                Else
                                    If Val(.Item(9, n).Value) <> 0 Then .Item(12, n).Value = Math.Round(Val(.Item(13, n).Value) / Val(.Item(9, n).Value), Users_Digits)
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

    Private Sub CmdCDiscount_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCDiscount.Click
        On Error Resume Next
        If MsgBox(LMessage(22), MsgBoxStyle.YesNo + MsgBoxStyle.Question, STitle) = MsgBoxResult.Yes Then
            With DG
                For n As Integer = 0 To .RowCount - 1
                    ' Column 12 is cut by the Discount percentage before 13 and 14 are rebuilt.
                    ' With 12 = 20 and Discount = 10, 12 becomes 18; then with 8 = 5
                    ' (Users_Check(11) True), 10 = 0 and 11 = 15, 13 becomes 90 and 14 becomes
                    ' 13.5.
                    .Item(12, n).Value = Math.Round(Val(.Item(12, n).Value) - Val(.Item(12, n).Value) * Val(Discount.Text) / 100, Users_Digits)
                    If Users_Check(11) Then
                        .Item(13, n).Value = Math.Round(Val(.Item(8, n).Value) * Val(.Item(12, n).Value), Users_Digits)
                    Else
                        .Item(13, n).Value = Math.Round(Val(.Item(9, n).Value) * Val(.Item(12, n).Value), Users_Digits)
                    End If
                    .Item(13, n).Value = Math.Round(Val(.Item(13, n).Value) - Val(.Item(13, n).Value) * Val(.Item(10, n).Value) / 100, Users_Digits)
                    .Item(14, n).Value = Math.Round(Val(.Item(13, n).Value) * Val(.Item(11, n).Value) / 100, Users_Digits)
                Next
                ' Discount and SolH go back to 0 once the rows hold the reduced values, so a
                ' second click does not take the same percentage off again.
                Discount.Text = 0
                SolH.Text = 0
                SumNumbers(1, False)
                SumNumbers(2, False)
            End With
        End If
    End Sub

    Private Sub CmdXls_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdXls.Click
        On Error Resume Next
        Dim FrmX As New FrmExcelA
        If FrmX.ShowDialog(Me) = Windows.Forms.DialogResult.Yes Then
            Me.Cursor = Cursors.WaitCursor
            ' Rows are inserted just below the current row, in source order. With no rows, the
            ' first goes in at index 0 and i stays 0, so the next lands at 1.
            If DG.RowCount = 0 Then
                i = 0
            Else
                i = DG.CurrentRow.Index
            End If
            For n As Integer = 0 To FrmX.DG.RowCount - 1
                If DG.RowCount = 0 Then
                    DG.Rows.Insert(0)
                Else
                    i = i + 1
                    DG.Rows.Insert(i)
                End If
                j = 0
                ' Only visible columns of DG are filled, from source columns 0, 1, 2 in turn. If
                ' DG columns 0 and 1 are hidden, DG column 2 receives source column 0.
                For II As Integer = 0 To DG.ColumnCount - 1
                    If DG.Columns(II).Visible = True Then
                        DG.Item(II, i).Value = FrmX.DG.Item(j, n).Value.ToString
                        j = j + 1
                    End If
                Next
                Application.DoEvents()
            Next
            SumNumbers(1, False)
            SumNumbers(2, False)
            Me.Cursor = Cursors.Default
        End If
        ' FrmX is disposed outside the If, so it is released whatever the dialog returns.
        FrmX.Dispose()
    End Sub

    Private Sub CmdXls1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdXls1.Click
        ExpExcelA.DG = DG
        ExpExcelA.ShowDialog(Me)
    End Sub

    Private Sub CmdFields_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdFields.Click
        ' T_NumRec is set to 5 before FrmFixedA opens, and PassGo is read after it closes; headers
        ' reload only when PassGo is True.
        T_NumRec = 5
        FrmFixedA.ShowDialog(Me)
        If PassGo Then
            Get_Fields()
            DG_Size()
            ' There is no On Error in this handler, so Caption2_List needs at least 18 items and
            ' DG at least 18 columns, or this loop raises.
            For n As Integer = 0 To 17
                DG.Columns(n).HeaderText = Caption2_List.Items(n)
            Next
            ' With Users_Check(11) False, the captions of columns 5 to 9 are permuted: 5 takes
            ' item 6, 6 takes 7, 7 takes 5, 8 takes 9 and 9 takes 8.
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
        DG.Sort(DG.Columns(3), System.ComponentModel.ListSortDirection.Ascending)
        For n As Integer = 0 To DG.RowCount - 1
            ' Only row 0 is inspected, and the loop stops at the first row that has a value in
            ' column 3. It therefore relies on the ascending sort having put the empty rows at the
            ' top.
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
        ' V1 to v8 go to NumberToWords with SolNet, Total and SMoney, and whatever they hold
        ' afterwards is stored as Text01 to Text08.
        Dim V1 As String = "", V2 As String = "", V3 As String = "", V4 As String = "", v5 As String = "", v6 As String = "", v7 As String = "", v8 As String = ""
        NumberToWords(SolNet.Text, Total.Text, SMoney.Text, V1, V2, V3, V4, v5, v6, v7, v8)
        ' The Save table is emptied and given one fresh row before being read back, so the report
        ' sees only this print's values. Quotes in the V values are doubled to stay inside the SQL
        ' literals, and FDate and TDate are today's date in S_Date format.
        Data_Delete("Save", "")
        Data_Insert("Save", "[CodeA], [FDate], [TDate], [SMoney], [AMoney], [SName], [Stock], SGroup , [Text01], [Text02], [Text03], [Text04], [Text05], [Text06], [Text07], [Text08], [Text09], [Text10]", "'', '" & Format(Now.Date, S_Date) & "', '" & Format(Now.Date, S_Date) & "', '', '', '', '', '', '" & Replace(V1, "'", "''") & "', '" & Replace(V2, "'", "''") & "', '" & Replace(V3, "'", "''") & "', '" & Replace(V4, "'", "''") & "', '" & Replace(v5, "'", "''") & "', '" & Replace(v6, "'", "''") & "', '" & Replace(v7, "'", "''") & "', '" & Replace(v8, "'", "''") & "', '', ''")
        Read_To_DataSet("SELECT * FROM ACC_A Where [Number] = " & NumCode, "ACC_A", DS)
        Read_To_DataSet("SELECT * FROM ACC_B Where [Number] = " & NCustomer, "ACC_B", DS)
        Read_To_DataSet("SELECT * FROM Stock_A", "Stock_A", DS)
        Read_To_DataSet("SELECT * FROM Stock_F_G Where [Number] = " & NumRec, "Stock_F_G", DS)
        Read_To_DataSet("SELECT * FROM [Save]", "Save", DS)
        ClassReportA.Print_Crystal(DS, 57, True)
        ' DS is cleared after printing so the five tables loaded above do not carry into the next
        ' print.
        DS.Clear()
    End Sub

    Private Sub CmdNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdNew.Click
        Ok = True
        ' Ok starts True and is tested again after the prompt, so only code run in between can
        ' stop the reset.
        If CmdSave.Enabled = True And Users_Check(0) Then
            ' AbortRetryIgnore (2) plus OkCancel (1) gives style 3, the Yes/No/Cancel button set,
            ' which is why Yes and Cancel are the results tested. T_NumRec holds the answer.
            T_NumRec = MsgBox(LMessage(18), MsgBoxStyle.Question + MsgBoxStyle.AbortRetryIgnore + MsgBoxStyle.OkCancel, STitle)
            ' Cancel leaves before the wait cursor is set. No skips saving but still resets; Yes
            ' calls S_Save(False) first.
            If T_NumRec = MsgBoxResult.Cancel Then Exit Sub
            Me.Cursor = Cursors.WaitCursor
            If T_NumRec = MsgBoxResult.Yes Then S_Save(False)
        End If
        If Ok = True Then
            New_Edit(10) = True
            NumRec = 0
            Fill_Card(Not Users_Check(24))
            NumInv.Focus()
        End If
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub CmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdSave.Click
        S_Save(True)
    End Sub

    Private Sub CmdBillPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdBillPrint.Click
        On Error Resume Next
        Dim ppvDocument2 As New Printing.PrintDocument
        ' tColor and tMensure carry SolPay.Text and Balance.Text to the page handler, which draws
        ' those values during Print.
        tColor = SolPay.Text
        tMensure = Balance.Text
        ' Users_Text01 selects the printer, and the handler is detached only after Print returns.
        ppvDocument2.PrinterSettings.PrinterName = Users_Text01
        AddHandler ppvDocument2.PrintPage, AddressOf PrintPageHandler2
        ppvDocument2.Print()
        RemoveHandler ppvDocument2.PrintPage, AddressOf PrintPageHandler2
    End Sub

End Class
