' Toolbar handlers that edit the invoice grid DG in bulk, import or export it, relabel its
' columns, and print. Handlers that change quantities, prices or rows finish by calling SumNumbers
' so the totals match the grid. CmdPrint loads report data into the shared DataSet DS and clears
' it afterwards. CmdNew and CmdSave both go through S_Save, and CmdNew reads the Ok flag S_Save
' leaves to decide whether to clear the card.
Partial Public Class FrmSNE12
    Inherits System.Windows.Forms.Form

    '----------------------------------------------------------------------------------------------
    '----------------------------------------------------------------------------------------------

    Private Sub CmdQty_Click(sender As System.Object, e As System.EventArgs) Handles CmdQty.Click

        On Error Resume Next

        If DG.RowCount > 0 Then
            ' Multiplies every line quantity by a factor. The box defaults to 1, and 0 or
            ' non-numeric input changes nothing.
            J = Val(InputBox(LMessage(23), STitle, "1"))
            If J <> 0 Then
                With DG
                    Dim K As Integer
                    For K = 0 To .RowCount - 1
                        ' With Users_Check(11) on, column 8 is the quantity. A row with a price in
                        ' column 12 has its amount rebuilt, less the column 10 percentage;
                        ' otherwise the price is derived from the existing amount. Rows with zero
                        ' quantity are left unchanged.
                        If Val(.Item(8, K).Value) <> 0 And (Users_Check(11)) Then
                            .Item(8, K).Value = Val(.Item(8, K).Value) * J
                            If Val(.Item(12, K).Value) <> 0 Then
                                .Item(13, K).Value = Val(.Item(8, K).Value) * Val(.Item(12, K).Value)
                                .Item(13, K).Value = Math.Round(Val(.Item(13, K).Value) - Val(.Item(13, K).Value) * Val(.Item(10, K).Value) / 100, Users_Digits)
                                .Item(14, K).Value = Math.Round(Val(.Item(13, K).Value) * Val(.Item(11, K).Value) / 100, Users_Digits)
                            Else
                                If Val(.Item(8, K).Value) <> 0 Then .Item(12, K).Value = Math.Round(Val(.Item(13, K).Value) / Val(.Item(8, K).Value), Users_Digits)
                            End If
                        ElseIf Val(.Item(7, K).Value) <> 0 And (Users_Check(11) = False) Then
                            .Item(7, K).Value = Val(.Item(7, K).Value) * J
                            .Item(9, K).Value = Math.Round(Val(.Item(7, K).Value) * Val(.Item(8, K).Value), Users_Digits)
                            If Val(.Item(12, K).Value) <> 0 Then
                                .Item(13, K).Value = Val(.Item(9, K).Value) * Val(.Item(12, K).Value)
                                .Item(13, K).Value = Math.Round(Val(.Item(13, K).Value) - Val(.Item(13, K).Value) * Val(.Item(10, K).Value) / 100, Users_Digits)
                                .Item(14, K).Value = Math.Round(Val(.Item(13, K).Value) * Val(.Item(11, K).Value) / 100, Users_Digits)
                            Else
                                If Val(.Item(9, K).Value) <> 0 Then .Item(12, K).Value = Math.Round(Val(.Item(13, K).Value) / Val(.Item(9, K).Value), Users_Digits)
                            End If
                        End If
                    Next
                End With
                SumNumbers(1, False)
                SumNumbers(2, False)
            End If
        End If

    End Sub

    Private Sub CmdCDiscount_Click(sender As System.Object, e As System.EventArgs) Handles CmdCDiscount.Click

        On Error Resume Next
        ' Folds the header Discount percentage into every unit price, e.g. 50 at 10% becomes 45,
        ' then rebuilds amount and VAT.
        If MsgBox(LMessage(22), MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton1, STitle) = vbYes Then
            With DG
                Dim I As Integer
                For I = 0 To .RowCount - 1
                    .Item(12, I).Value = Math.Round(Val(.Item(12, I).Value) - (Val(.Item(12, I).Value) * Val(Discount.Text) / 100), Users_Digits)
                    If Users_Check(11) Then
                        .Item(13, I).Value = Math.Round(Val(.Item(8, I).Value) * Val(.Item(12, I).Value), Users_Digits)
                    Else
                        .Item(13, I).Value = Math.Round(Val(.Item(9, I).Value) * Val(.Item(12, I).Value), Users_Digits)
                    End If
                    .Item(13, I).Value = Math.Round(Val(.Item(13, I).Value) - (Val(.Item(13, I).Value) * Val(.Item(10, I).Value) / 100), Users_Digits)
                    .Item(14, I).Value = Math.Round(Val(.Item(13, I).Value) * Val(.Item(11, I).Value) / 100, Users_Digits)
                Next
                ' Discount and SolH are cleared so SumNumbers does not deduct the same discount a
                ' second time.
                Discount.Text = 0
                SolH.Text = 0
                SumNumbers(1, False)
                SumNumbers(2, False)
            End With
        End If

    End Sub

    Private Sub CmdXls_Click(sender As System.Object, e As System.EventArgs) Handles CmdXls.Click

        On Error Resume Next
        Dim Frm As New FrmExcelE
        ' Rows are imported only on a Yes result; the dialog is disposed in every case.
        If Frm.ShowDialog(Me) = Windows.Forms.DialogResult.Yes Then
            Cursor = Cursors.WaitCursor
            ' Imported rows go after the current row, or at the top of an empty grid, keeping
            ' their source order.
            If DG.RowCount = 0 Then
                I = 0
            Else
                I = DG.CurrentRow.Index
            End If
            Dim K, C As Integer
            For K = 0 To Frm.DG.RowCount - 1
                If DG.RowCount = 0 Then
                    DG.Rows.Insert(0)
                Else
                    I = I + 1
                    DG.Rows.Insert(I)
                End If
                J = 0
                ' Source columns are read in order into DG's visible columns only: the first
                ' visible column gets source column 0, the second source column 1, and so on.
                For C = 0 To DG.ColumnCount - 1
                    If DG.Columns.Item(C).Visible Then
                        DG.Item(C, I).Value = Frm.DG.Item(J, K).Value.ToString
                        J = J + 1
                    End If
                Next
                Application.DoEvents()
            Next
            SumNumbers(1, False)
            SumNumbers(2, False)
            Cursor = Cursors.Default
        End If
        Frm.Dispose()
    End Sub

    Private Sub CmdXls1_Click(sender As System.Object, e As System.EventArgs) Handles CmdXls1.Click

        ' ExpExcelE receives the live grid before it is shown modally.
        ExpExcelE.DG = DG
        ExpExcelE.ShowDialog(Me)

    End Sub

    Private Sub CmdFields_Click(sender As System.Object, e As System.EventArgs) Handles CmdFields.Click

        ' T_NumRec is set to 105 before FrmFixedE opens, and PassGo is read after it closes to
        ' decide whether to reload the layout.
        T_NumRec = 105 : FrmFixedE.ShowDialog(Me)
        If PassGo Then
            Get_Fields()
            DG_Size()
            Dim I As Integer = 0
            For I = 0 To 17
                DG.Columns.Item(I).HeaderText = Caption2_List.Items(I)
            Next
            ' Columns 5 to 9 take their captions in a different order when Users_Check(11) is off,
            ' the mode in which Sum_Qty treats columns 7 and 9 as quantities.
            If Users_Check(11) = False Then
                DG.Columns.Item(5).HeaderText = Caption2_List.Items(6)
                DG.Columns.Item(6).HeaderText = Caption2_List.Items(7)
                DG.Columns.Item(7).HeaderText = Caption2_List.Items(5)
                DG.Columns.Item(8).HeaderText = Caption2_List.Items(9)
                DG.Columns.Item(9).HeaderText = Caption2_List.Items(8)
            End If
        End If

    End Sub

    Private Sub CmdRef_Click(sender As System.Object, e As System.EventArgs) Handles CmdRef.Click

        On Error Resume Next
        With DG
            ' The loop relies on rows with a blank column 3 sorting to the top. It removes row 0
            ' until the first row with a value appears.
            .Sort(.Columns(3), System.ComponentModel.ListSortDirection.Ascending)
            Dim I As Integer
            For I = 0 To .RowCount - 1
                If .Item(3, 0).Value = "" Or .Item(3, 0).Value Is Nothing Then .Rows.RemoveAt(0) Else Exit For
            Next
            ' Fifty empty rows are appended for entry. Only index 1 totals are refreshed, because
            ' DG2 is untouched.
            .RowCount = .RowCount + 50
        End With
        SumNumbers(1, False)

    End Sub

    Private Sub CmdPrint_Click(sender As System.Object, e As System.EventArgs) Handles CmdPrint.Click

        On Error Resume Next
        Dim S1, S2, S3, S4, S5, S6, S7, S8 As String
        ' S1 to S8 start empty, so any that NumberToWords leaves unset are stored as empty text.
        S1 = ""
        S2 = ""
        S3 = ""
        S4 = ""
        S5 = ""
        S6 = ""
        S7 = ""
        S8 = ""
        NumberToWords(SolNet.Text, Total.Text, SMoney.Text, S1, S2, S3, S4, S5, S6, S7, S8)
        ' The Save table is emptied and refilled with one row holding today's date and the eight
        ' texts. That table is then loaded into DS with the account and stock rows for report 157.
        Data_Delete("Save", "")
        Data_Insert("Save", "[CodeA], [FDate], [TDate], [SMoney], [AMoney], [SName], [Stock], SGroup , [Text01], [Text02], [Text03], [Text04], [Text05], [Text06], [Text07], [Text08], [Text09], [Text10]", "'', '" & Format(Now.Date, S_Date) & "', '" & Format(Now.Date, S_Date) & "', '', '', '', '', '', '" & SqlLiteral(S1) & "', '" & SqlLiteral(S2) & "', '" & SqlLiteral(S3) & "', '" & SqlLiteral(S4) & "', '" & SqlLiteral(S5) & "', '" & SqlLiteral(S6) & "', '" & SqlLiteral(S7) & "', '" & SqlLiteral(S8) & "', '', ''")
        '-------------------------------------------------------------------------------------------------------------------------
        Read_To_DataSet("SELECT * FROM ACC_A Where [Number] = " & NumCode, "ACC_A", DS)
        Read_To_DataSet("SELECT * FROM ACC_B Where [Number] = " & NCustomer, "ACC_B", DS)
        Read_To_DataSet("SELECT * FROM Stock_A", "Stock_A", DS)
        Read_To_DataSet("SELECT * FROM Stock_F_G Where [Number] = " & NumRec, "Stock_F_G", DS)
        Read_To_DataSet("SELECT * FROM [Save]", "Save", DS)
        ClassReportE.Print_Crystal(DS, 157, True)

        ' DS is cleared after the report so its tables start empty on the next print.
        DS.Clear()

    End Sub

    ''' <summary>
    ''' Doubles single quotes so the text can sit inside a quoted SQL literal, e.g. it's becomes
    ''' it''s. Nothing becomes empty text.
    ''' </summary>
    Private Shared Function SqlLiteral(ByVal S As String) As String

        If S Is Nothing Then Return ""
        Return S.Replace("'", "''")

    End Function

    Private Sub CmdNew_Click(sender As System.Object, e As System.EventArgs) Handles CmdNew.Click

        Ok = True
        ' The save prompt appears only while saving is allowed and Users_Check(0) is on. T_NumRec
        ' is reused to hold the answer.
        If CmdSave.Enabled And Users_Check(0) Then
            T_NumRec = MsgBox(LMessage(18), vbYesNoCancel + vbQuestion + vbDefaultButton1, STitle)
            If T_NumRec = MsgBoxResult.Cancel Then Exit Sub
            Cursor = Cursors.WaitCursor
            ' Yes saves without Ref, and S_Save sets Ok False when it stops early, which keeps the
            ' current card. No leaves Ok True, so the edits are dropped.
            If T_NumRec = vbYes Then S_Save(False)
        End If
        If Ok Then
            ' Resetting NumRec to 0 and New_Edit(10) to True prepares a new, editable card.
            ' Fill_Card receives the inverse of Users_Check(24).
            New_Edit(10) = True
            NumRec = 0
            Fill_Card(Not (Users_Check(24)))
            NumInv.Focus()
        End If
        Cursor = Cursors.Default

    End Sub

    Private Sub CmdSave_Click(sender As System.Object, e As System.EventArgs) Handles CmdSave.Click

        ' IsRef True makes a successful save call Ref(1) and Ref(2).
        S_Save(True)

    End Sub

    Private Sub CmdBillPrint_Click(sender As System.Object, e As System.EventArgs) Handles CmdBillPrint.Click

        On Error Resume Next
        Dim PD As New Drawing.Printing.PrintDocument

        ' tColor and tMensure receive the paid amount and the balance before printing, so they
        ' hold current values while PrintPageHandler2 runs.
        tColor = SolPay.Text
        tMensure = Balance.Text

        ' The printer comes from Users_Text01. The PrintPage handler is detached once Print
        ' returns.
        PD.PrinterSettings.PrinterName = Users_Text01
        AddHandler PD.PrintPage, AddressOf PrintPageHandler2
        PD.Print()
        RemoveHandler PD.PrintPage, AddressOf PrintPageHandler2

    End Sub

End Class
