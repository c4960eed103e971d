' Toolbar handlers for the item grid DG: they scale quantities, push a header discount into the
' row prices, import rows from a spreadsheet dialog, relabel columns, tidy blank rows, and start
' saving, a new record, report printing and receipt printing. Row arithmetic uses fixed column
' indexes: column 8, or columns 7 and 9 when Users_Check(11) is clear, carry quantity, 12 is the
' unit price, 13 the line total reduced by the column 10 percentage, and 14 the column 11
' percentage of that total. Handlers that change row values finish with SumNumbers so the form
' totals follow the grid. Several steps pass values through the form fields i, j, NumRec and
' T_NumRec rather than parameters.
Partial Public Class FrmSNE11
    Inherits System.Windows.Forms.Form

    Private Sub CmdQty_Click(sender As Object, e As EventArgs) Handles CmdQty.Click
        ' Any failing conversion or call skips to the next statement, so one bad row leaves
        ' partial updates instead of stopping the loop.
        On Error Resume Next
        If DG.RowCount <= 0 Then Exit Sub

        ' Val of the reply becomes the multiplier, and Cancel or non-numeric text gives 0 and ends
        ' here. Because j is an Integer field, a fractional entry is rounded, so 2.5 becomes 2.
        j = Val(InputBox(LMessage(23), STitle, "1"))
        If j = 0 Then
            Exit Sub
        End If

        Dim J1 As Integer
        With DG
            For J1 = 0 To .RowCount - 1
                ' Users_Check(11) picks the layout. When it is set, column 8 is scaled directly.
                ' When it is clear, column 7 is scaled and column 9 is rebuilt as column 7 times
                ' column 8. Rows whose quantity cell is blank or 0 are left untouched.
                If Val(.Item(8, J1).Value) <> 0 And Users_Check(11) = True Then
                    .Item(8, J1).value = Val(.Item(8, J1).Value) * j

                    ' With a unit price, the total is rebuilt from it. For example, quantity 6 and
                    ' price 10, with 5 in column 10 and 14 in column 11, give 60, then 57 in
                    ' column 13, then 7.98 in column 14.
                    If Val(.Item(12, J1).Value) <> 0 Then
                        .Item(13, J1).value = Val(.Item(8, J1).Value) * Val(.Item(12, J1).Value)
                        .Item(13, J1).value = Val(.Item(13, J1).Value) - Val(.Item(13, J1).Value) * Val(.Item(10, J1).Value) / 100
                        .Item(14, J1).value = Val(.Item(13, J1).Value) * Val(.Item(11, J1).Value) / 100
                    Else
                        ' Without a unit price, the existing column 13 total is kept and the price
                        ' is derived back from it by dividing by the new quantity.
                        If Val(.Item(8, J1).Value) <> 0 Then
                            .Item(12, J1).value = Val(.Item(13, J1).Value) / Val(.Item(8, J1).Value)
                        End If
                    End If
                    ' The free-item routine runs once for every scaled row, with the current
                    ' record number and the SCode text.
                    If Users_Check(19) = True Then Add_Free_Item(NumRec, DG, SCode.Text)
                ElseIf Val(.Item(7, J1).Value) <> 0 And Users_Check(11) = False Then
                    ' For example, column 7 at 3 and a multiplier of 2 give 6. With column 8 at 5,
                    ' column 9 becomes 30, which then drives the total below.
                    .Item(7, J1).value = Val(.Item(7, J1).Value) * j
                    .Item(9, J1).value = Val(.Item(7, J1).Value) * Val(.Item(8, J1).Value)

                    If Val(.Item(12, J1).Value) <> 0 Then
                        .Item(13, J1).value = Val(.Item(9, J1).Value) * Val(.Item(12, J1).Value)
                        .Item(13, J1).value = Val(.Item(13, J1).Value) - Val(.Item(13, J1).Value) * Val(.Item(10, J1).Value) / 100
                        .Item(14, J1).value = Val(.Item(13, J1).Value) * Val(.Item(11, J1).Value) / 100
                    Else
                        If Val(.Item(9, J1).Value) <> 0 Then
                            .Item(12, J1).value = Val(.Item(13, J1).Value) / Val(.Item(9, J1).Value)
                        End If
                    End If
                    ' This layout calls Add_Free_Item11 instead of Add_Free_Item.
                    If Users_Check(19) = True Then Add_Free_Item11(NumRec, DG, SCode.Text)
                End If
            Next
        End With

        ' Both sums are refreshed once, after every row has been scaled.
        SumNumbers(1, False)
        SumNumbers(2, False)

    End Sub

    Private Sub CmdCDiscount_Click(sender As Object, e As EventArgs) Handles CmdCDiscount.Click
        On Error Resume Next
        ' Prices change only when the user answers Yes.
        If MsgBox(LMessage(22), MsgBoxStyle.Question + MsgBoxStyle.YesNo, STitle) = MsgBoxResult.Yes Then
            Dim J1 As Integer

            With DG
                For J1 = 0 To .RowCount - 1
                    ' The Discount percentage comes off each unit price, so 80 with 25 gives 60.
                    ' Rows with a blank price stay at 0.
                    .Item(12, J1).value = Val(.Item(12, J1).Value) - Val(.Item(12, J1).Value) * Val(Discount.Text) / 100

                    ' The quantity column follows the same Users_Check(11) layout that CmdQty
                    ' uses.
                    If Users_Check(11) = True Then
                        .Item(13, J1).value = Val(.Item(8, J1).Value) * Val(.Item(12, J1).Value)
                    Else
                        .Item(13, J1).value = Val(.Item(9, J1).Value) * Val(.Item(12, J1).Value)
                    End If
                    .Item(13, J1).value = Val(.Item(13, J1).Value) - Val(.Item(13, J1).Value) * Val(.Item(10, J1).Value) / 100
                    .Item(14, J1).value = Val(.Item(13, J1).Value) * Val(.Item(11, J1).Value) / 100
                Next
                ' The discount is now inside the row prices, so both header discount fields are
                ' zeroed before the totals are summed. A second press without a new entry applies
                ' 0%.
                Discount.Text = 0
                SolH.Text = 0
                SumNumbers(1, False)
                SumNumbers(2, False)
            End With
        End If
    End Sub

    Private Sub CmdXls_Click(sender As Object, e As EventArgs) Handles CmdXls.Click
        On Error Resume Next

        Dim FE As New FrmExcelE
        ' Rows are imported only when the dialog returns Yes, and FE is disposed afterwards on
        ' both paths.
        If FE.ShowDialog(Me) = Windows.Forms.DialogResult.Yes Then

            Me.Cursor = Cursors.WaitCursor

            ' i starts at the current row so imported rows land directly after it. On an empty
            ' grid the first row goes to index 0, and later rows follow at 1, 2 and so on, because
            ' by then the grid is no longer empty.
            If DG.RowCount = 0 Then
                i = 0
            Else
                i = DG.CurrentRow.Index
            End If

            Dim SECL, SECR As Integer

            For SECL = 0 To FE.DG.RowCount - 1
                If DG.RowCount = 0 Then
                    DG.Rows.Insert(0)
                Else
                    i = i + 1
                    DG.Rows.Insert(i)
                End If
                j = 0
                ' Source columns map in order onto the visible grid columns only: the j-th source
                ' column fills the j-th visible column, and hidden columns are skipped.
                For SECR = 0 To DG.ColumnCount - 1
                    If DG.Columns(SECR).Visible = True Then
                        ' If a source cell is Nothing, ToString raises, and On Error Resume Next
                        ' moves on with that grid cell left empty.
                        DG.Item(SECR, i).Value = FE.DG.Item(j, SECL).Value.ToString
                        j = j + 1
                    End If
                Next
                ' Letting the message loop run keeps the form repainting during a long import.
                Application.DoEvents()
            Next

            SumNumbers(1, False)
            SumNumbers(2, False)

            Me.Cursor = Cursors.Default
        End If
        FE.Dispose()
    End Sub

    Private Sub CmdXls1_Click(sender As Object, e As EventArgs) Handles CmdXls1.Click
        ' The export dialog receives a reference to this grid, not a copy of its rows.
        ExpExcelE.DG = DG
        ExpExcelE.ShowDialog(Me)
    End Sub

    Private Sub CmdFields_Click(sender As Object, e As EventArgs) Handles CmdFields.Click
        ' T_NumRec is set to 105 before FrmFixedE opens. If PassGo is False afterwards, the fields
        ' and columns are not rebuilt.
        T_NumRec = 105
        FrmFixedE.ShowDialog(Me)
        If PassGo = False Then Exit Sub
        Get_Fields()
        DG_Size()
        Dim J1 As Integer
        ' Headers for the first 18 columns come from Caption2_List at the same index.
        For J1 = 0 To 17
            DG.Columns(J1).HeaderText = Caption2_List.Items(J1)
        Next

        ' In the other layout, columns 5 to 9 take rearranged captions: 5 takes item 6, 6 takes 7,
        ' 7 takes 5, 8 takes 9 and 9 takes 8.
        If Users_Check(11) = False Then
            DG.Columns(5).HeaderText = Caption2_List.Items(6)
            DG.Columns(6).HeaderText = Caption2_List.Items(7)
            DG.Columns(7).HeaderText = Caption2_List.Items(5)
            DG.Columns(8).HeaderText = Caption2_List.Items(9)
            DG.Columns(9).HeaderText = Caption2_List.Items(8)
        End If
    End Sub

    Private Sub CmdRef_Click(sender As Object, e As EventArgs) Handles CmdRef.Click
        On Error Resume Next
        DG.Sort(DG.Columns(3), System.ComponentModel.ListSortDirection.Ascending)

        Dim SECR As Integer
        With DG
            ' Only leading rows whose column 3 is empty or Nothing are removed, always at index 0.
            ' The first non-empty row stops the loop, which runs at most the original row count.
            For SECR = 0 To .RowCount - 1
                If .Item(3, 0).Value = "" Or .Item(3, 0).Value Is Nothing Then
                    .Rows.RemoveAt(0)
                Else
                    Exit For
                End If
            Next
            ' Fifty blank rows are appended after the cleanup.
            .RowCount = .RowCount + 50
        End With
        SumNumbers(1, False)
    End Sub

    Private Sub CmdPrint_Click(sender As Object, e As EventArgs) Handles CmdPrint.Click
        On Error Resume Next
        ' S1 to S8 start empty, are passed to NumberToWords with the net, total and currency
        ' texts, and are then written into Text01 to Text08.
        Dim S1 As String = "", S2 As String = "", S3 As String = "", S4 As String = "", S5 As String = ""
        Dim S6 As String = "", S7 As String = "", S8 As String = ""
        NumberToWords(SolNet.Text, Total.Text, SMoney.Text, S1, S2, S3, S4, S5, S6, S7, S8)

        ' Data_Delete on Save runs before the insert, and the report later reads this row back
        ' with SELECT * FROM [Save].
        Data_Delete("Save", "")

        ' Single quotes in the texts are doubled so they stay inside the SQL literals. Both dates
        ' are today in S_Date format, and the remaining columns get empty strings.
        Data_Insert("Save", "[CodeA], [FDate], [TDate], [SMoney], [AMoney], [SName], [Stock], SGroup , [Text01], [Text02], [Text03], [Text04], [Text05], [Text06], [Text07], [Text08], [Text09], [Text10]", "'', '" & Format(Now.Date, S_Date) & "', '" & Format(Now.Date, S_Date) & "', '', '', '', '', '', '" & Replace(S1, "'", "''") & "', '" & Replace(S2, "'", "''") & "', '" & Replace(S3, "'", "''") & "', '" & Replace(S4, "'", "''") & "', '" & Replace(S5, "'", "''") & "', '" & Replace(S6, "'", "''") & "', '" & Replace(S7, "'", "''") & "', '" & Replace(S8, "'", "''") & "', '', ''")

        ' Each query fills its own named table in DS: ACC_A by NumCode, ACC_B by NCustomer, all of
        ' Stock_A, and the Stock_F_G rows of record NumRec.
        Read_To_DataSet("SELECT * FROM ACC_A Where [Number] = " & NumCode, "ACC_A", DS)
        Read_To_DataSet("SELECT * FROM ACC_B Where [Number] = " & NCustomer, "ACC_B", DS)
        Read_To_DataSet("SELECT * FROM Stock_A", "Stock_A", DS)
        Read_To_DataSet("SELECT * FROM Stock_F_G Where [Number] = " & NumRec, "Stock_F_G", DS)
        Read_To_DataSet("SELECT * FROM [Save]", "Save", DS)

        ' Report 154 prints from DS, which is then cleared so later lookups start with empty
        ' tables.
        ClassReportE.Print_Crystal(DS, 154, True)

        DS.Clear()
    End Sub

    Private Sub CmdNew_Click(sender As Object, e As EventArgs) Handles CmdNew.Click
        ' Ok is set to True before the prompt, so only S_Save, the one call in between, can stop
        ' the reset below.
        Ok = True
        If CmdSave.Enabled = True And Users_Check(0) = True Then
            ' T_NumRec is reused to hold the answer. The prompt appears only while saving is
            ' enabled and Users_Check(0) is set. Cancel leaves the record and the cursor
            ' unchanged.
            T_NumRec = MsgBox(LMessage(18), MsgBoxStyle.Question + MsgBoxStyle.YesNoCancel, STitle)
            If T_NumRec = MsgBoxResult.Cancel Then Exit Sub
            Me.Cursor = Cursors.WaitCursor
            If T_NumRec = MsgBoxResult.Yes Then Call S_Save(False)
        End If

        If Ok = True Then
            ' NumRec = 0 marks the record as new, and Fill_Card receives the inverse of
            ' Users_Check(24).
            New_Edit(9) = True
            NumRec = 0
            Fill_Card(Not Users_Check(24))
            NumInv.Focus()
        End If
        ' The cursor is restored on every path that gets past the prompt.
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub CmdSave_Click(sender As Object, e As EventArgs) Handles CmdSave.Click
        S_Save(True)
    End Sub

    Private Sub CmdBillPrint_Click(sender As Object, e As EventArgs) Handles CmdBillPrint.Click
        On Error Resume Next

        Dim PrintDocument1 As New Drawing.Printing.PrintDocument()

        ' The payment and balance texts are copied into the shared tColor and tMensure before
        ' printing starts.
        tColor = SolPay.Text
        tMensure = Balance.Text

        ' The target printer is the one named in Users_Text01.
        PrintDocument1.PrinterSettings.PrinterName = Users_Text01
        AddHandler PrintDocument1.PrintPage, AddressOf PrintPageHandler2
        ' Print raises PrintPage for the attached handler. The handler is detached once Print
        ' returns.
        PrintDocument1.Print()

        RemoveHandler PrintDocument1.PrintPage, AddressOf PrintPageHandler2
    End Sub

End Class
