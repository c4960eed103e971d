' Toolbar handlers for a stock card form that edits item lines in the grid DG, keeps the SumNum,
' SumKg and SumLines totals current through SumNumbers, and saves, prints, imports and exports the
' card. Users_Check(11) selects one of two column layouts: in one, column 8 holds the quantity; in
' the other, column 9 is the product of columns 7 and 8, and column 15 is always that quantity
' times the price in column 14. S_Save checks the card number, saves through SS_Save and calls
' Majed to reapply permissions. S_Save reports its outcome in the shared Ok flag, which
' CmdNew_Click and CmdExit_Click read afterwards. The counters i and j are form-level fields, so
' handlers overwrite each other's values.
Partial Public Class FrmSNE41
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Ok decides every outcome: Is_Older sets it when a card number is typed, the Cancel answer
    ''' clears it, and callers read it after this returns to decide whether to go on. IsRef adds a
    ''' call to Ref after a successful save.
    ''' </summary>
    Private Sub S_Save(ByVal IsRef As Boolean)
        On Error Resume Next
        Call Open_Net()
        Call SumNumbers()
        ' A blank card number skips the duplicate check and counts as valid.
        If Trim(NumInv.Text) = "" Then
            Ok = True
        Else
            Call Is_Older()
        End If
        If Ok = True Then
            ' The confirm question is asked only when Users_Check(12) is off and the card is not
            ' already sent. When Users_Check(37) is off, i is set to 7 (the No result), so Send
            ' becomes False without a prompt.
            If Users_Check(12) = False And Send = False Then
                If Users_Check(37) Then
                    ' The style flags add up to 1 + 2 = 3, which is YesNoCancel, so i comes back
                    ' as 6 for Yes, 7 for No or 2 for Cancel.
                    i = MsgBox("Do you want to confirm card ?", MsgBoxStyle.Question + MsgBoxStyle.OkCancel + MsgBoxStyle.AbortRetryIgnore, STitle)
                Else
                    i = 7
                End If
                ' Cancel must close the connection itself because it leaves before the shared
                ' Close_Net at the end.
                If i = 2 Then
                    Ok = False
                    Call Close_Net()
                    Exit Sub
                End If
                If i = 6 Then
                    Send = True
                Else
                    Send = False
                End If
            Else
                Send = True
            End If
            If Ok = True Then
                SS_Save()
                Call Majed()
                Is_Save(16) = True
                NumInv.Focus()
                If IsRef = True Then
                    Ref()
                End If
            End If
        Else
            ' When the number is taken, nothing is saved; the message tells the user the number
            ' will change and that the card must be saved again.
            MsgBox("Card number entry already exists, will be changed automatically, save again !", MsgBoxStyle.Exclamation, STitle)
            Call Read_NumB_Stock_F("7", NumB, NumInv.Text)
            NumInv.Focus()
            Ok = False
        End If
        ' Reached on every path except Cancel, which closes the connection earlier.
        Call Close_Net()
    End Sub

    ''' <summary>
    ''' Save stays enabled only while New_Edit(16) holds. A CPay of -1 without right 100 clears it.
    ''' Without right 0, the card is locked once it is older than Users_Text03 days. For example,
    ''' with 3 days and SDate on day 1, X is day 3, so saving is allowed through day 3 and blocked
    ''' from day 4.
    ''' </summary>
    Private Sub Majed()
        On Error Resume Next
        Dim X As Date
        If CPay = -1 And Users_CheckL(100) = False Then New_Edit(16) = False
        If Users_CheckL(0) = False And New_Edit(16) = True Then
            If Val(Users_Text03) > 0 Then
                X = SDate.Value
                X = DateAdd("D", Val(Users_Text03) - 1, X)
                If Now.Date > X Then New_Edit(16) = False
            End If
        End If
        ' The remaining controls follow their permission rights directly.
        CmdSave.Enabled = New_Edit(16)
        Audit.Enabled = Users_CheckL(96)
        CmdNew.Enabled = Users_CheckL(93)
        CmdPrint.Enabled = Users_CheckL(95)
        SP.Visible = Users_CheckL(96)
        Edit_E.Enabled = Users_CheckL(12) 'تعديل السجلات
        Move_E.Enabled = Users_CheckL(161)
        NumInv.ReadOnly = Not Users_CheckL(0)
        ' NumRec 0 means the card has never been saved, so printing is disabled.
        If NumRec = 0 Then CmdPrint.Enabled = False
    End Sub

    ''' <summary>
    ''' Recomputes one row after column Col changes. Rows with an empty code in column 2 are
    ''' ignored. In the layout with Users_Check(11) off, editing 7 or 8 sets 9 = 7 × 8 (4 × 2.5
    ''' gives 10), and editing 9 derives 8 = 9 / 7. That division is skipped when column 7 is zero.
    ''' </summary>
    Private Sub Sum_Qty(ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next
        With DG
            If .Item(2, Row).Value <> "" Then
                If (Col = 7 Or Col = 8) And Users_Check(11) = False Then .Item(9, Row).Value = Math.Round(Val(.Item(7, Row).Value) * Val(.Item(8, Row).Value), Users_Digits)
                If Col = 9 And Val(.Item(7, Row).Value) <> 0 And Users_Check(11) = False Then .Item(8, Row).Value = Math.Round(Val(.Item(9, Row).Value) / Val(.Item(7, Row).Value), Users_Digits)
                If Users_Check(11) Then
                    ' The line total in column 15 is the quantity column times the price in column
                    ' 14; for example, 10 × 3 gives 30.
                    .Item(15, Row).Value = Math.Round(Val(.Item(8, Row).Value) * Val(.Item(14, Row).Value), Users_Digits)
                Else
                    .Item(15, Row).Value = Math.Round(Val(.Item(9, Row).Value) * Val(.Item(14, Row).Value), Users_Digits)
                End If
                Call SumNumbers()
            End If
        End With
    End Sub

    ''' <summary>
    ''' Rebuilds the footer totals from every row. The dano flag is False while the loop runs, so a
    ''' nested call returns at once. Since dano is restored only at the end, SumNumbers does nothing
    ''' until dano has been set True.
    ''' </summary>
    Private Sub SumNumbers()
        On Error Resume Next
        Dim i As Integer, Cnt As Double
        Cnt = 0
        If Not dano Then Exit Sub
        dano = False
        SumNum.Text = 0
        SumLines.Text = 0
        SumKg.Text = 0
        If DG.RowCount > 0 Then
            For i = 0 To DG.RowCount - 1
                If Users_Check(11) Then
                    SumNum.Text = Val(SumNum.Text) + Val(DG.Item(8, i).Value)
                    ' SumKg multiplies each row's quantity by column 16 before adding it.
                    SumKg.Text = Val(SumKg.Text) + (Val(DG.Item(8, i).Value) * Val(DG.Item(16, i).Value))
                Else
                    ' Cnt totals column 7 and is shown only in this layout.
                    Cnt = Cnt + Val(DG.Item(7, i).Value)
                    SumKg.Text = Val(SumKg.Text) + (Val(DG.Item(9, i).Value) * Val(DG.Item(16, i).Value))
                    SumNum.Text = Val(SumNum.Text) + Val(DG.Item(9, i).Value)
                End If
                ' SumLines counts only rows that have a code, while the row headers number every
                ' row from 1.
                If DG.Item(2, i).Value <> "" Then SumLines.Text = Val(SumLines.Text) + 1
                DG.Rows(i).HeaderCell.Value = (i + 1).ToString
            Next
            SumKg.Text = Math.Round(Val(SumKg.Text), Users_Digits)
            SumNum.Text = Math.Round(Val(SumNum.Text), Users_Digits)
            ' Rows with 2 and 3 in column 7 and 10 and 15 in column 9 show "25 / 5".
            If Cnt <> 0 Then SumNum.Text = SumNum.Text & " / " & Cnt
        End If
        dano = True
    End Sub

    Private Sub CmdInsert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdInsert.Click
        On Error Resume Next
        If DG.RowCount = 0 Then
            DG.Rows.Insert(0)
            DG.CurrentCell = DG.Rows(0).Cells(0)
        Else
            ' Inserting below the current row leaves the current index unchanged, so index + 1 is
            ' the new row; the current column is kept.
            DG.Rows.Insert(DG.CurrentRow.Index + 1)
            DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(DG.CurrentCell.ColumnIndex)
        End If
    End Sub

    Private Sub CmdCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCopy.Click
        Cmd_Copy_SN4(DG, SDate)
    End Sub

    Private Sub CmdCut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCut.Click
        ' The totals are recomputed only when the helper reports that rows changed.
        If Cmd_Cut_SN4(DG, SDate) = True Then Call SumNumbers()
    End Sub

    Private Sub CmdPast_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdPast.Click
        Dim i As Boolean
        i = Cmd_Past_SN4(DG, True)
        If i Then Call SumNumbers()
    End Sub

    Private Sub CmdDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdDel.Click
        If DG.RowCount = 0 Then Exit Sub
        If MsgBox(LMessage(6), vbCritical + vbYesNo, STitle) = vbYes Then
            DG.Rows.RemoveAt(DG.CurrentRow.Index)
            Call SumNumbers()
            DG.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Searches forward from the cell right of the current one, then through each later row from
    ''' column 0, skipping hidden columns. The search stops at the last row without wrapping around.
    ''' SFind keeps the last text as the default for the next search.
    ''' </summary>
    Private Sub CmdFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdFind.Click
        Dim c, xx, xL As Integer
        If DG.RowCount = 0 Then Exit Sub
        SFind = InputBox(LMessage(21), STitle, SFind)
        If SFind <> "" Then
            c = DG.CurrentCell.ColumnIndex + 1
            For xx = DG.CurrentRow.Index To DG.RowCount - 1
                For xL = c To DG.ColumnCount - 1
                    ' Jumping to label 0, just before Next, moves on to the next column.
                    If DG.Columns(xL).Visible = False Then GoTo 0
                    ' InStr returns the match position, and any nonzero position converts to True.
                    ' The shared Ok flag is overwritten here.
                    Ok = InStr(DG.Rows(xx).Cells(xL).FormattedValue, SFind)
                    If Ok = True Then
                        DG.CurrentCell = DG.Rows(xx).Cells(xL)
                        DG.Focus()
                        Exit Sub
                    End If
0:
                Next
                ' Only the first row starts after the current column; every later row starts at
                ' column 0.
                c = 0
                Application.DoEvents()
            Next
        End If
    End Sub

    ''' <summary>
    ''' Multiplies every row's quantity by a factor from the user. A zero or non-numeric entry gives
    ''' 0 and changes nothing. With factor 2, a row with 3 in column 7 and 5 in column 8 gets 6 in
    ''' column 7 and 30 in column 9. Column 15 is recomputed for every row, including rows with a
    ''' zero quantity.
    ''' </summary>
    Private Sub CmdQty_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdQty.Click
        On Error Resume Next
        Dim n As Integer
        If DG.RowCount > 0 Then
            j = Val(InputBox(LMessage(23), STitle, "1"))
            If j <> 0 Then
                With DG
                    For n = 0 To .RowCount - 1
                        If Val(.Item(8, n).Value) <> 0 And Users_Check(11) Then
                            .Item(8, n).Value = Val(.Item(8, n).Value) * j
                        ElseIf Val(.Item(7, n).Value) <> 0 And Users_Check(11) = False Then
                            .Item(7, n).Value = Val(.Item(7, n).Value) * j
                            .Item(9, n).Value = Math.Round(Val(.Item(7, n).Value) * Val(.Item(8, n).Value), Users_Digits)
                        End If
                        If Users_Check(11) Then
                            .Item(15, n).Value = Math.Round(Val(.Item(8, n).Value) * Val(.Item(14, n).Value), Users_Digits)
                        Else
                            .Item(15, n).Value = Math.Round(Val(.Item(9, n).Value) * Val(.Item(14, n).Value), Users_Digits)
                        End If
                    Next
                End With
                Call SumNumbers()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies the rows of the FrmExcelE grid in below the current row, or from row 0 when DG is
    ''' empty. The shared i tracks the target row.
    ''' </summary>
    Private Sub CmdXls_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdXls.Click
        On Error Resume Next

        With New FrmExcelE
            If .ShowDialog(Me) = DialogResult.Yes Then
                Me.Cursor = Cursors.WaitCursor
                If DG.RowCount = 0 Then
                    i = 0
                Else
                    i = DG.CurrentRow.Index
                End If
                For Z As Integer = 0 To .DG.RowCount - 1
                    ' With an empty grid, the first row goes in at 0; after that RowCount is
                    ' nonzero, so the following rows go in at 1, 2 and so on.
                    If DG.RowCount = 0 Then
                        DG.Rows.Insert(0) : Else : i = i + 1 : DG.Rows.Insert(i)
                    End If
                    j = 0
                    For X As Integer = 0 To DG.ColumnCount - 1
                        If DG.Columns(X).Visible = True Then
                            ' Source column j advances only on visible target columns, so the
                            ' source columns fill the visible columns of DG in order.
                            DG.Item(X, i).Value = .DG.Item(j, Z).Value.ToString : j = j + 1
                        End If
                    Next
                    Application.DoEvents()
                Next
                Call SumNumbers()
                Me.Cursor = Cursors.Default
            End If
            ' The dialog is disposed whether it was accepted or cancelled.
            .Dispose()
        End With

    End Sub

    Private Sub CmdXls1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdXls1.Click
        ExpExcelE.DG = DG
        ExpExcelE.ShowDialog(Me)
    End Sub

    Private Sub CmdFields_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdFields.Click
        Dim i As Integer
        ' T_NumRec tells FrmFixedE which settings to edit, and PassGO signals that changes were
        ' accepted.
        T_NumRec = 121
        FrmFixedE.ShowDialog(Me)
        If PassGO Then
            Call Get_Fields()
            Call DG_Size()
            For i = 0 To 13
                DG.Columns(i).HeaderText = Caption2_List.Items(i)
            Next
            ' In this layout the headers of columns 5 to 9 are rearranged to follow the same
            ' column order that CmdPrint_Click uses for this layout.
            If Users_Check(11) = False Then
                DG.Columns(5).HeaderText = Caption2_List.Items(6)
                DG.Columns(6).HeaderText = Caption2_List.Items(7)
                DG.Columns(7).HeaderText = Caption2_List.Items(5)
                DG.Columns(8).HeaderText = Caption2_List.Items(9)
                DG.Columns(9).HeaderText = Caption2_List.Items(8)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sorts the rows by column 3, removes the rows left at the top with an empty column 3, then
    ''' adds 50 empty rows for entry.
    ''' </summary>
    Private Sub CmdRef_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdRef.Click
        On Error Resume Next
        Dim i As Integer
        DG.Sort(DG.Columns(3), System.ComponentModel.ListSortDirection.Ascending)
        For i = 0 To DG.RowCount - 1
            ' Row 0 is tested each time because each removal shifts the next row up. The loop
            ' stops at the first row that has a value.
            If DG.Item(3, 0).Value = "" Or DG.Item(3, 0).Value Is Nothing Then
                DG.Rows.RemoveAt(0)
            Else
                Exit For
            End If
        Next
        DG.RowCount = DG.RowCount + 50
        Call SumNumbers()
    End Sub

    ''' <summary>
    ''' Fills the local Report\Report.mdb tables with this card and reads them back through the
    ''' Stock_F_G query to print report 171. The tables are emptied first, so only the current card
    ''' appears in the report.
    ''' </summary>
    Private Sub CmdPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdPrint.Click
        On Error Resume Next
        Dim Rs As New ADODB.Recordset, i As Integer
        ' State 1 is the ADO open state; the connection is closed so that Open does not fail on an
        ' open connection.
        If dbTemp.State = 1 Then dbTemp.Close()
        dbTemp.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\Report\Report.mdb")
        dbTemp.Execute("Delete * From [Stock_F]") : dbTemp.Execute("Delete * From [Stock_G]") : dbTemp.Execute("Delete * From [Constants]")

        Call Open_Rec(dbTemp, Rs, "Select * From [Stock_F]")
        Rs.AddNew()
        Rs.Fields("Number").Value = NumRec
        Rs.Fields("Date").Value = SDate.Value
        Rs.Fields("NumB").Value = NumB
        Rs.Fields("NumInv").Value = NumInv.Text
        Rs.Fields("Total").Value = SumNum.Text
        Rs.Fields("Note").Value = Note.Text
        Rs.Update()

        Call Open_Rec(dbTemp, Rs, "Select * From [Stock_G]")
        With DG
            For i = 0 To .RowCount - 1
                ' Only rows with a code are written. Num keeps the grid row number, so skipped
                ' rows leave gaps in the numbering.
                If .Item(2, i).Value <> "" Then
                    Rs.AddNew()
                    Rs.Fields("Num").Value = i + 1
                    Rs.Fields("Number").Value = NumRec
                    Rs.Fields("Stock").Value = .Item(0, i).Value
                    Rs.Fields("SGroup").Value = .Item(1, i).Value
                    Rs.Fields("Code").Value = .Item(2, i).Value
                    Rs.Fields("Name").Value = .Item(3, i).Value
                    If Users_Check(11) Then
                        Rs.Fields("Serial").Value = .Item(5, i).Value
                        Rs.Fields("Mensure").Value = .Item(6, i).Value
                        Rs.Fields("Color").Value = .Item(7, i).Value
                        Rs.Fields("Qty").Value = Val(.Item(8, i).Value)
                        Rs.Fields("Type").Value = .Item(9, i).Value
                    Else
                        Rs.Fields("Mensure").Value = .Item(5, i).Value
                        Rs.Fields("Color").Value = .Item(6, i).Value
                        Rs.Fields("Serial").Value = Val(.Item(7, i).Value)
                        Rs.Fields("Type").Value = .Item(8, i).Value
                        Rs.Fields("Qty").Value = Val(.Item(9, i).Value)
                    End If
                    Rs.Fields("BarCode").Value = .Item(10, i).Value
                    Rs.Fields("Note").Value = .Item(11, i).Value
                    Rs.Fields("Date1").Value = Format(CDate(.Item(12, i).Value), "yyyy/MM/dd")
                    Rs.Fields("Date2").Value = Format(CDate(.Item(13, i).Value), "yyyy/MM/dd")
                    Rs.Fields("UPrice").Value = Val(.Item(14, i).Value)
                    Rs.Fields("Total").Value = Val(.Item(15, i).Value)
                    Rs.Fields("VAT").Value = Val(.Item(16, i).Value)
                    Rs.Update()
                End If
            Next
        End With

        Call Open_Rec(dbTemp, Rs, "Select * From [Constants]")
        Rs.AddNew()
        Rs.Fields("Number").Value = NumRec
        Rs.Fields("Title1").Value = Users_Title1
        Rs.Fields("Title2").Value = Users_Title2
        Rs.Fields("Title3").Value = Users_Title3
        Rs.Fields("Digits").Value = Users_Digits
        Rs.Update()
        Rs.Close() : dbTemp.Close()

        ReportCon.Open()
        DataReportAdapter = New OleDbDataAdapter("SELECT * FROM [Stock_F_G]", ReportCon)
        DataReportAdapter.Fill(DataReportSet, "Stock_F_G")
        ReportCon.Close()

        ClassReportE.Print_Crystal(DataReportSet, 171, False)
        ' The dataset is cleared so the next print starts empty.
        DataReportSet.Clear()
    End Sub

    ''' <summary>
    ''' When saving is possible and Users_Check(0) is on, the user answers Yes to save, No to
    ''' discard or Cancel to stay. A failed save leaves Ok False, so the card is kept.
    ''' </summary>
    Private Sub CmdNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdNew.Click
        Ok = True
        If CmdSave.Enabled And Users_Check(0) Then
            T_NumRec = MsgBox(LMessage(18), MsgBoxStyle.Question + MsgBoxStyle.OkCancel + MsgBoxStyle.AbortRetryIgnore, STitle)
            If T_NumRec = vbCancel Then Exit Sub
            Cursor = Cursors.WaitCursor
            If T_NumRec = vbYes Then Call S_Save(False)
        End If
        If Ok = True Then
            New_Edit(16) = True
            NumRec = 0
            Call Fill_Card(Not Users_Check(24))
            NumInv.Focus()
        End If
        Cursor = Cursors.Default
    End Sub

    Private Sub CmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdSave.Click
        S_Save(True)
    End Sub

    ''' <summary>
    ''' Uses the same Yes, No and Cancel answers as CmdNew_Click. The form closes only if the save
    ''' left Ok True.
    ''' </summary>
    Private Sub CmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdExit.Click
        Dim i As Integer
        If CmdSave.Enabled And Users_Check(3) Then
            i = MsgBox(LMessage(17), MsgBoxStyle.Question + MsgBoxStyle.OkCancel + MsgBoxStyle.AbortRetryIgnore, STitle)
            If i = 2 Then Exit Sub
            Ok = True
            Cursor = Cursors.WaitCursor
            If i = 6 Then Call S_Save(False)
            Cursor = Cursors.Default
            If Ok = True Then Me.Close()
        Else
            Me.Close()
        End If
    End Sub

End Class
