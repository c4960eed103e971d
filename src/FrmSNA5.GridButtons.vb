' Keeps grid lines and document totals consistent: Sum_Qty recalculates one row after a cell edit,
' and SumNumbers rebuilds count, weight, tax, discount and net totals from every row. The toolbar
' handlers change many rows at once (currency conversion, count multiplier, folding the discount
' into prices, Excel import) and then call SumNumbers so the header matches the grid. Column
' positions are fixed throughout: column 12 times the count in column 8 or 9, chosen by
' Users_Check(11), gives amount 13, less column 10's percentage, and column 11's rate gives the
' line tax in 14.
Partial Public Class FrmSNA5
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Recalculates one row after column Col changed; rows with an empty column 2 are left alone.
    ''' </summary>
    Private Sub Sum_Qty(ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next
        With DG
            If .Item(2, Row).Value <> "" Then
                If (Col = 7 Or Col = 8) And Users_Check(11) = False Then
                    ' With Users_Check(11) off, column 9 is column 7 times column 8, and editing 9
                    ' divides back into 8: 3 and 4 give 12, and 12 typed into 9 with 3 in column 7
                    ' gives 4.
                    .Item(9, Row).Value = Math.Round(Val(.Item(7, Row).Value) * Val(.Item(8, Row).Value), Users_Digits)
                ElseIf Col = 9 And Val(.Item(7, Row).Value) <> 0 And Users_Check(11) = False Then
                    .Item(8, Row).Value = Math.Round(Val(.Item(9, Row).Value) / Val(.Item(7, Row).Value), Users_Digits)
                End If
                ' Editing the amount in column 13 derives the unit price in 12 by dividing by the
                ' count; a zero count falls through to the Else branch instead.
                If (Col = 13) And Val(.Item(8, Row).Value) <> 0 And Users_Check(11) Then
                    .Item(12, Row).Value = Math.Round(Val(.Item(13, Row).Value) / Val(.Item(8, Row).Value), Users_Digits)
                ElseIf Col = 13 And Val(.Item(9, Row).Value) <> 0 And Users_Check(11) = False Then
                    .Item(12, Row).Value = Math.Round(Val(.Item(13, Row).Value) / Val(.Item(9, Row).Value), Users_Digits)
                Else
                    ' Any other edit rebuilds the amount as count times price, less column 10's
                    ' percentage when that column is visible: count 4, price 2.5 and 10 give 10 -
                    ' 1 = 9.
                    If Users_Check(11) Then
                        .Item(13, Row).Value = Math.Round(Val(.Item(8, Row).Value) * Val(.Item(12, Row).Value), Users_Digits)
                    Else
                        .Item(13, Row).Value = Math.Round(Val(.Item(9, Row).Value) * Val(.Item(12, Row).Value), Users_Digits)
                    End If
                    If .Item(10, Row).Visible Then .Item(13, Row).Value = Math.Round(Val(.Item(13, Row).Value) - Val(.Item(13, Row).Value) * Val(.Item(10, Row).Value) / 100, Users_Digits)
                End If

                ' Add_Free_Item or Add_Free_Item11, matching the Users_Check(11) mode, is called
                ' only with Users_Check(19) on and NoInv equal to the fixed order text.
                If Users_Check(19) And Val(.Item(8, Row).Value) > 0 And Col = 8 And Users_Check(11) And NoInv = "طلب بيع" Then
                    Add_Free_Item(NumRec, DG, SCode.Text)
                ElseIf Users_Check(19) And (Col = 7 Or Col = 8 Or Col = 9) And (Val(.Item(7, Row).Value) > 0 Or Val(.Item(9, Row).Value) > 0) And Users_Check(11) = False And NoInv = "طلب بيع" Then
                    Add_Free_Item11(NumRec, DG, SCode.Text)
                End If
                SumNumbers()
            End If
        End With
    End Sub

    ''' <summary>
    ''' The dano check and reset stop the SolH and SolNet writes made here from re-entering through
    ''' their TextChanged handlers; dano returns to True at the end.
    ''' </summary>
    Private Sub SumNumbers()
        On Error Resume Next
        Dim k As Double = 0
        If dano = False Then Exit Sub
        dano = False
        ' Totals start at zero, so an empty grid leaves them and MVAT at 0.
        Total.Text = 0 : SumLines.Text = 0 : SumNum.Text = 0 : SolNet.Text = 0 : MVAT = 0

        SumKg.Text = 0

        If DG.RowCount > 0 Then
            Dim i As Integer
            With DG
                For i = 0 To .RowCount - 1
                    If Users_Check(11) Then
                        SumNum.Text = Val(SumNum.Text) + Val(.Item(8, i).Value)
                        ' Weight per line is the count times column 20.
                        SumKg.Text = Val(SumKg.Text) + (Val(.Item(8, i).Value) * Val(.Item(20, i).Value))
                    Else : k += Val(.Item(7, i).Value)
                        SumKg.Text = Val(SumKg.Text) + (Val(.Item(9, i).Value) * Val(.Item(20, i).Value))
                        SumNum.Text = Val(SumNum.Text) + Val(.Item(9, i).Value)
                    End If
                    'حساب الضريبة لكل سطر على حدة.
                    If Audit.Checked Then
                        ' Checked Audit adds tax on top: amount 100 at 15 gives 15. Unchecked
                        ' treats the amount as tax-inclusive: 115 at 15 gives 115 - 100 = 15.
                        .Item(14, i).Value = Math.Round(Val(.Item(13, i).Value) * Val(.Item(11, i).Value) / 100, Users_Digits)
                    Else
                        .Item(14, i).Value = Math.Round(Val(.Item(13, i).Value) - Val(.Item(13, i).Value) / (1 + Val(.Item(11, i).Value) / 100), Users_Digits)
                    End If
                    MVAT += Val(.Item(14, i).Value)
                    Total.Text = Val(Total.Text) + Val(.Item(13, i).Value)
                    ' Only rows with column 2 filled count as lines, while every row gets a header
                    ' number.
                    If .Item(2, i).Value <> "" Then SumLines.Text = Val(SumLines.Text) + 1
                    .Rows(i).HeaderCell.Value = (i + 1).ToString
                Next
                SumKg.Text = Math.Round(Val(SumKg.Text), Users_Digits)
                Total.Text = Math.Round(Val(Total.Text), Users_Digits)
                SumNum.Text = Math.Round(Val(SumNum.Text), Users_Digits)


                If k <> 0 Then SumNum.Text = SumNum.Text & " / " & k
            End With

            ' The discount amount follows the new Total when Discount is non-zero; a zero Discount
            ' keeps any SolH typed directly.
            If Val(Discount.Text) <> 0 Then SolH.Text = Math.Round((Val(Total.Text) * Val(Discount.Text) / 100), Users_Digits)
            If Val(SolH.Text) <> 0 And Val(Total.Text) <> 0 Then
                ' Tax is scaled by the discounted share: Total 200, SolH 20 and MVAT 30 give 30 ×
                ' 180 / 200 = 27.
                MVAT = Math.Round(((Val(Total.Text) - Val(SolH.Text)) * MVAT / Val(Total.Text)), Users_Digits)
            Else : MVAT = Math.Round(MVAT, Users_Digits)
            End If
            ' With Users_Check(17) off, no tax reaches the net.
            If Users_Check(17) = False Then MVAT = 0
            If Audit.Checked = False Then
                SolNet.Text = Math.Round((Val(Total.Text)) - Val(SolH.Text), Users_Digits)
            Else
                SolNet.Text = Math.Round((Val(Total.Text) + MVAT) - Val(SolH.Text), Users_Digits)
            End If
        End If
        dano = True
    End Sub

    ''' <summary>
    ''' Inserts a blank row below the current one in the same column; an empty grid gets its first
    ''' row at index 0.
    ''' </summary>
    Private Sub CmdInsert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdInsert.Click
        On Error Resume Next
        If DG.RowCount = 0 Then
            DG.Rows.Insert(0)
            DG.CurrentCell = DG.Rows(0).Cells(0)
        Else
            DG.Rows.Insert(DG.CurrentRow.Index + 1)
            DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(DG.CurrentCell.ColumnIndex)
        End If
    End Sub

    Private Sub CmdCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCopy.Click
        Cmd_Copy(DG, SDate)
    End Sub

    Private Sub CmdCut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCut.Click
        ' Totals are recomputed only when Cmd_Cut, or Cmd_Past below, returns True.
        If Cmd_Cut(DG, SDate) Then SumNumbers()
    End Sub

    Private Sub CmdPast_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdPast.Click
        If Cmd_Past(DG, True) Then SumNumbers()
    End Sub

    Private Sub CmdDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdDel.Click
        If DG.RowCount = 0 Then Exit Sub
        If MsgBox(LMessage(6), MsgBoxStyle.Critical + MsgBoxStyle.YesNo, STitle) = MsgBoxResult.Yes Then
            ' Removes the current row after confirmation.
            DG.Rows.RemoveAt(DG.CurrentRow.Index)
            SumNumbers() : DG.Focus()
        End If
    End Sub

    Private Sub CmdFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdFind.Click
        Dim Col, Row As Integer
        If DG.RowCount = 0 Then Exit Sub
        ' Keeps the text in SFind so F11 can continue the search; Cancel empties it and the scan
        ' is skipped.
        SFind = InputBox(LMessage(21), STitle, SFind)
        If SFind <> "" Then
            Col = DG.CurrentCell.ColumnIndex + 1
            For Row = DG.CurrentRow.Index To DG.RowCount - 1
                For Col = Col To DG.ColumnCount - 1
                    If Not DG.Columns(Col).Visible Then GoTo 1010
                    Ok = InStr(DG.Item(Col, Row).FormattedValue, SFind)
                    If Ok Then
                        DG.CurrentCell = DG.Item(Col, Row) : DG.Focus()
                        Exit Sub
                    End If
1010:           Next Col
                ' Each new row starts at column 0, and DoEvents keeps the form responsive during
                ' long scans.
                Col = 0 : Application.DoEvents()
            Next Row
        End If
    End Sub

    Private Sub CmdCMoney_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCMoney.Click
        On Error Resume Next
        If MsgBox(LMessage(22), MsgBoxStyle.Question + MsgBoxStyle.YesNo, STitle) = MsgBoxResult.Yes Then
            ' A zero rate on either side exits before any division.
            If Val(SolM.Text) = 0 Or MSolM = 0 Then Exit Sub
            Dim i As Integer
            With DG
                For i = 0 To .RowCount - 1
                    ' Users_Check(33) sets the ratio's direction: with old rate 1 and new rate
                    ' 1500, price 2 becomes 3000 without it and 2 / 1500 with it.
                    If Users_Check(33) Then
                        .Item(12, i).Value = Math.Round(Val(.Item(12, i).Value) * (MSolM / Val(SolM.Text)), Users_Digits)
                    Else
                        .Item(12, i).Value = Math.Round(Val(.Item(12, i).Value) * (Val(SolM.Text) / MSolM), Users_Digits)
                    End If
                    If Users_Check(11) Then
                        .Item(13, i).Value = Math.Round(Val(.Item(8, i).Value) * Val(.Item(12, i).Value), Users_Digits)
                    Else
                        .Item(13, i).Value = Math.Round(Val(.Item(9, i).Value) * Val(.Item(12, i).Value), Users_Digits)
                    End If
                    .Item(13, i).Value = Math.Round(Val(.Item(13, i).Value) - Val(.Item(13, i).Value) * Val(.Item(10, i).Value) / 100, Users_Digits)
                    ' Column 14 is written here as tax added on top, but SumNumbers rewrites it
                    ' for the Audit mode when it runs.
                    .Item(14, i).Value = Math.Round(Val(.Item(13, i).Value) * Val(.Item(11, i).Value) / 100, Users_Digits)

                Next
                ' MSolM takes the current rate, so a second click converts by a ratio of 1 and
                ' changes nothing.
                MSolM = Val(SolM.Text)
                SumNumbers()
            End With
        End If
    End Sub

    Private Sub CmdQty_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdQty.Click
        On Error Resume Next
        If DG.RowCount <= 0 Then Exit Sub
        ' Cancel or a non-numeric entry gives Val 0 and exits; lines whose count is 0 are skipped.
        j = Val(InputBox(LMessage(23), STitle, 1))
        If j = 0 Then Exit Sub
        Dim i As Integer
        With DG
            For i = 0 To .RowCount - 1
11:             If Val(.Item(8, i).Value) <> 0 And Users_Check(11) Then
                    ' With factor 2, count 3 becomes 6. With a price present, the amount is
                    ' rebuilt from count and price. Without one, the price is derived from the
                    ' existing amount.
                    .Item(8, i).Value = Val(.Item(8, i).Value) * j
                    If Val(.Item(12, i).Value) <> 0 Then
                        .Item(13, i).Value = Val(.Item(8, i).Value) * Val(.Item(12, i).Value)
                        .Item(13, i).Value = Math.Round(Val(.Item(13, i).Value) - Val(.Item(13, i).Value) * Val(.Item(10, i).Value) / 100, Users_Digits)
                        .Item(14, i).Value = Math.Round(Val(.Item(13, i).Value) * Val(.Item(11, i).Value) / 100, Users_Digits)
                    ElseIf Val(.Item(8, i).Value) <> 0 Then
                        .Item(12, i).Value = Math.Round(Val(.Item(13, i).Value) / Val(.Item(8, i).Value), Users_Digits)
                    End If
                    If Users_Check(19) And NoInv = "طلب بيع" Then Add_Free_Item(NumRec, DG, SCode.Text)
                ElseIf Val(.Item(7, i).Value) <> 0 And Users_Check(11) = False Then
                    .Item(7, i).Value = Val(.Item(7, i).Value) * j
                    .Item(9, i).Value = Math.Round(Val(.Item(7, i).Value) * Val(.Item(8, i).Value), Users_Digits)
                    If Val(.Item(12, i).Value) <> 0 Then
                        .Item(13, i).Value = Val(.Item(9, i).Value) * Val(.Item(12, i).Value)
                        .Item(13, i).Value = Math.Round(Val(.Item(13, i).Value) - Val(.Item(13, i).Value) * Val(.Item(10, i).Value) / 100, Users_Digits)
                        .Item(14, i).Value = Math.Round(Val(.Item(13, i).Value) * Val(.Item(11, i).Value) / 100, Users_Digits)
                    ElseIf Val(.Item(9, i).Value) <> 0 Then
                        .Item(12, i).Value = Math.Round(Val(.Item(13, i).Value) / Val(.Item(9, i).Value), Users_Digits)
                    End If
                    If Users_Check(19) And NoInv = "طلب بيع" Then Add_Free_Item11(NumRec, DG, SCode.Text)
                End If
            Next
            SumNumbers()
        End With
    End Sub

    Private Sub CmdCDiscount_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCDiscount.Click
        On Error Resume Next
        If MsgBox(LMessage(22), MsgBoxStyle.Question + MsgBoxStyle.YesNo, STitle) = MsgBoxResult.Yes Then
            Dim i As Integer
            With DG
                For i = 0 To .RowCount - 1
                    ' Folds the Discount percentage into each unit price (50 at 10 becomes 45),
                    ' then rebuilds amount and tax from it.
                    .Item(12, i).Value = Math.Round(Val(.Item(12, i).Value) - Val(.Item(12, i).Value) * Val(Discount.Text) / 100, Users_Digits)
                    If Users_Check(11) Then
                        .Item(13, i).Value = Math.Round(Val(.Item(8, i).Value) * Val(.Item(12, i).Value), Users_Digits)
                    Else
                        .Item(13, i).Value = Math.Round(Val(.Item(9, i).Value) * Val(.Item(12, i).Value), Users_Digits)
                    End If
                    .Item(13, i).Value = Math.Round(Val(.Item(13, i).Value) - Val(.Item(13, i).Value) * Val(.Item(10, i).Value) / 100, Users_Digits)
                    .Item(14, i).Value = Math.Round(Val(.Item(13, i).Value) * Val(.Item(11, i).Value) / 100, Users_Digits)
                Next
                ' The header discounts are cleared after a percentage discount is folded into the
                ' prices, so the totals do not take it off a second time.
                If Val(Discount.Text) <> 0 Then Discount.Text = 0 : SolH.Text = 0
                SumNumbers()
            End With
        End If
    End Sub

    Private Sub CmdXls_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdXls.Click
        On Error Resume Next

        Dim FrmXlsA As New FrmExcelA
        ' Rows are imported only when FrmExcelA closes with Yes.
        If FrmXlsA.ShowDialog(Me) <> Windows.Forms.DialogResult.Yes Then FrmXlsA.Dispose() : Exit Sub

        Me.Cursor = Cursors.WaitCursor

        ' i is the row after which imports go; each source row is inserted one below the previous,
        ' in source order.
        If DG.RowCount = 0 Then
            i = 0
        Else
            i = DG.CurrentRow.Index
        End If

        Dim Y, z As Integer

        For Y = 0 To FrmXlsA.DG.RowCount - 1
            If DG.RowCount = 0 Then
                DG.Rows.Insert(0)
            Else
                i += 1
                DG.Rows.Insert(i)
            End If
            j = 0
            ' Source columns are taken in order and written only into visible DG columns: with 0
            ' and 1 visible, 2 hidden and 3 visible, source columns 0, 1 and 2 land in 0, 1 and 3.
            For z = 0 To DG.ColumnCount - 1
                If Not DG.Columns(z).Visible Then GoTo 10
                ' A cell whose ToString fails is skipped by On Error Resume Next while j still
                ' advances, keeping later columns aligned.
                DG.Item(z, i).Value = FrmXlsA.DG.Item(j, Y).Value.ToString
                j += 1
10:
            Next
            Application.DoEvents()
        Next
        SumNumbers()
        Me.Cursor = Cursors.Default
        FrmXlsA.Dispose()
    End Sub

    Private Sub CmdXls1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdXls1.Click
        ' Passes DG to ExpExcelA and shows that form modally.
        ExpExcelA.DG = DG
        ExpExcelA.ShowDialog(Me)
    End Sub

End Class
