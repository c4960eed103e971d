' Recalculates order lines and header totals in the grid DG and implements the grid's toolbar
' buttons. Column 2 non-empty marks a real line, 10 is the line discount %, 11 the VAT %, 12 the
' unit price, 13 the amount and 14 the line VAT. With Users_Check(11) the quantity is column 8.
' Without it, column 9 = 7 × 8 and column 9 is the quantity. A single edit goes through Sum_Qty
' for its row and then to SumNumbers; every bulk button rewrites rows and ends in SumNumbers.
Imports System.Data.OleDb
Partial Public Class FrmSNE5
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds row Row after column Col changed. Editing 7 or 8 sets 9 = 7 × 8, and editing 9
    ''' back-solves 8 = 9 / 7 (both only without Users_Check(11)). Editing 13 back-solves the price
    ''' 12. Any other edit sets 13 = quantity × 12, less the column 10 discount when that cell is
    ''' visible: quantity 6, price 5, 10% gives 27.
    ''' </summary>
    Private Sub Sum_Qty(ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next
        With DG
            If .Item(2, Row).Value <> "" Then
                If (Col = 7 Or Col = 8) And Users_Check(11) = False Then .Item(9, Row).Value = Math.Round(Val(.Item(7, Row).Value) * Val(.Item(8, Row).Value), Users_Digits)
                If Col = 9 And Val(.Item(7, Row).Value) <> 0 And Users_Check(11) = False Then .Item(8, Row).Value = Math.Round(Val(.Item(9, Row).Value) / Val(.Item(7, Row).Value), Users_Digits)
                ' A zero quantity skips the back-solve and falls through to the Else, which
                ' recomputes 13 from quantity and price.
                If Col = 13 And Val(.Item(8, Row).Value) <> 0 And Users_Check(11) = True Then
                    .Item(12, Row).Value = Math.Round(Val(.Item(13, Row).Value) / Val(.Item(8, Row).Value), Users_Digits)
                ElseIf Col = 13 And Val(.Item(9, Row).Value) <> 0 And Users_Check(11) = False Then
                    .Item(12, Row).Value = Math.Round(Val(.Item(13, Row).Value) / Val(.Item(9, Row).Value), Users_Digits)
                Else
                    If Users_Check(11) = True Then
                        .Item(13, Row).Value = Math.Round(Val(.Item(8, Row).Value) * Val(.Item(12, Row).Value), Users_Digits)
                    Else
                        .Item(13, Row).Value = Math.Round(Val(.Item(9, Row).Value) * Val(.Item(12, Row).Value), Users_Digits)
                    End If
                    If .Item(10, Row).Visible = True Then .Item(13, Row).Value = Math.Round(Val(.Item(13, Row).Value) - (Val(.Item(13, Row).Value) * Val(.Item(10, Row).Value) / 100), Users_Digits)
                End If
                ' For "Draft Order" documents with Users_Check(19), quantity edits call
                ' Add_Free_Item or Add_Free_Item11, according to the mode, before totals run.
                If Users_Check(19) = True And Val(.Item(8, Row).Value) > 0 And Col = 8 And Users_Check(11) = True And NoInv = "Draft Order" Then
                    Add_Free_Item(NumRec, DG, SCode.Text)
                ElseIf Users_Check(19) = True And (Col = 7 Or Col = 8 Or Col = 9) And (Val(.Item(7, Row).Value) > 0 Or Val(.Item(9, Row).Value) > 0) And Users_Check(11) = False And NoInv = "Draft Order" Then
                    Add_Free_Item11(NumRec, DG, SCode.Text)
                End If
                SumNumbers()
            End If
        End With
    End Sub

    Private Sub SumNumbers()
        On Error Resume Next
        Dim R As Integer
        Dim Q As Double = 0
        ' dano acts as a re-entry guard: it must be True to start, stays False while fields are
        ' written and is set True at the end. Writing SolH fires a handler that would otherwise
        ' call back in here.
        If dano = False Then
            Exit Sub
        Else
            dano = False
        End If
        Total.Text = 0
        SumLines.Text = 0
        SumNum.Text = 0
        SolNet.Text = 0
        MVAT = 0
        SumKg.Text = 0
        If DG.RowCount > 0 Then
            ' For each row, SumNum adds the quantity column of the active mode and SumKg adds
            ' quantity × column 20. Column 7 is also summed into Q and shown as "sum / Q".
            For R = 0 To DG.RowCount - 1
                If Users_Check(11) Then
                    SumNum.Text = Val(SumNum.Text) + Val(DG.Item(8, R).Value())
                    SumKg.Text = Val(SumKg.Text) + Val(DG.Item(8, R).Value()) * Val(DG.Item(20, R).Value())
                Else
                    Q = Q + Val(DG.Item(7, R).Value())
                    SumKg.Text = Val(SumKg.Text) + Val(DG.Item(9, R).Value()) * Val(DG.Item(20, R).Value())
                    SumNum.Text = Val(SumNum.Text) + Val(DG.Item(9, R).Value())
                End If
                ' With Audit the VAT is added on top: amount 100 at 14% gives 14. Otherwise 13
                ' already includes VAT, and 114 − 114 / 1.14 gives 14.
                If Audit.Checked Then
                    DG.Item(14, R).Value = Math.Round(Val(DG.Item(13, R).Value) * Val(DG.Item(11, R).Value) / 100, Users_Digits)
                Else
                    DG.Item(14, R).Value = Math.Round(Val(DG.Item(13, R).Value) - (Val(DG.Item(13, R).Value) / (1 + (Val(DG.Item(11, R).Value) / 100))), Users_Digits)
                End If
                MVAT = MVAT + Val(DG.Item(14, R).Value)
                Total.Text = Val(Total.Text) + Val(DG.Item(13, R).Value)
                If DG.Item(2, R).Value <> "" Then SumLines.Text = Val(SumLines.Text) + 1
                ' Row headers are renumbered from 1 on every pass, so they stay correct after
                ' inserts and deletes.
                DG.Rows(R).HeaderCell.Value = (R + 1).ToString
            Next R
            SumKg.Text = Math.Round(Val(SumKg.Text), Users_Digits)
            Total.Text = Math.Round(Val(Total.Text), Users_Digits)
            SumNum.Text = Math.Round(Val(SumNum.Text), Users_Digits)
            If Q <> 0 Then SumNum.Text = SumNum.Text & " / " & Q
            If Val(Discount.Text) <> 0 Then SolH.Text = Math.Round(Val(Total.Text) * Val(Discount.Text) / 100, Users_Digits)
            If Val(SolH.Text) <> 0 And Val(Total.Text) <> 0 Then
                ' After a header discount, VAT is scaled to the remaining share: Total 200, SolH
                ' 20 and MVAT 28 give 28 × 180 / 200 = 25.2.
                MVAT = Math.Round(((Val(Total.Text) - Val(SolH.Text)) * MVAT) / Val(Total.Text), Users_Digits)
            Else
                MVAT = Math.Round(MVAT, Users_Digits)
            End If
            ' With Users_Check(17) off, no VAT reaches SolNet here or in the SolH handler.
            If Users_Check(17) = False Then MVAT = 0
            If Audit.Checked = False Then
                SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text), Users_Digits)
            Else
                SolNet.Text = Math.Round(Val(Total.Text) + MVAT - Val(SolH.Text), Users_Digits)
            End If
        End If
        dano = True
    End Sub

#Region "Buttons"
    ''' <summary>
    ''' Inserts a blank row below the current one and keeps the same column; an empty grid gets row
    ''' 0.
    ''' </summary>
    Private Sub CmdInsert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdInsert.Click
        On Error Resume Next
        If DG.RowCount = 0 Then
            DG.Rows.Insert(0)
            DG.CurrentCell = DG.Rows.Item(0).Cells(0)
        Else
            DG.Rows.Insert(DG.CurrentRow.Index + 1)
            DG.CurrentCell = DG.Rows.Item(DG.CurrentRow.Index + 1).Cells(DG.CurrentCell.ColumnIndex)
        End If
    End Sub

    Private Sub CmdCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCopy.Click
        Cmd_Copy(DG, SDate)
    End Sub

    Private Sub CmdCut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCut.Click
        ' Totals are recomputed only when Cmd_Cut or Cmd_Past reports a change.
        If Cmd_Cut(DG, SDate) Then SumNumbers()
    End Sub

    Private Sub CmdPast_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdPast.Click
        If Cmd_Past(DG, True) Then SumNumbers()
    End Sub

    Private Sub CmdDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdDel.Click
        If DG.RowCount = 0 Then Exit Sub
        If MsgBox(LMessage(6), MsgBoxStyle.Critical + MsgBoxStyle.YesNo, STitle) <> MsgBoxResult.Yes Then Exit Sub
        DG.Rows.RemoveAt(DG.CurrentRow.Index)
        SumNumbers()
        DG.Focus()
    End Sub

    ''' <summary>
    ''' Prompts for text and keeps it in SFind for F11 repeats. It then scans like F11, starting
    ''' right of the current cell, and calls DoEvents after each row.
    ''' </summary>
    Private Sub CmdFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdFind.Click
        Dim A As Integer, B As Integer
        If DG.RowCount = 0 Then Exit Sub
        SFind = InputBox(LMessage(21), STitle, SFind)
        If SFind <> "" Then
            A = DG.CurrentCell.ColumnIndex + 1
            For B = DG.CurrentRow.Index To DG.RowCount - 1
                For A = A To DG.ColumnCount - 1
                    If DG.Columns.Item(A).Visible = False Then GoTo Proxima
                    ' Ok gets InStr's position, and any non-zero position counts as found.
                    Ok = InStr(DG.Rows(B).Cells(A).FormattedValue, SFind)
                    If Ok Then
                        DG.CurrentCell = DG.Rows(B).Cells(A)
                        DG.Focus()
                        Exit Sub
                    End If
Proxima:
                Next A
                A = 0
                Application.DoEvents()
            Next B
        End If
    End Sub

    ''' <summary>
    ''' Converts each unit price from the old rate MSolM to the current SolM, then rebuilds amount,
    ''' discount and VAT.
    ''' </summary>
    Private Sub CmdCMoney_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCMoney.Click
        Dim i As Integer
        On Error Resume Next
        If MsgBox(LMessage(22), MsgBoxStyle.Question + MsgBoxStyle.YesNo, STitle) <> MsgBoxResult.Yes Then Exit Sub
        ' A zero on either rate stops the conversion before any row changes.
        If Val(SolM.Text) = 0 Or MSolM = 0 Then Exit Sub
        With DG
            For i = 0 To .RowCount - 1
                ' Users_Check(33) sets the direction. When it is off, prices are multiplied by
                ' SolM / MSolM, so old 1 and new 3.5 turn price 10 into 35. When it is on, they
                ' are multiplied by MSolM / SolM.
                If Users_Check(33) = True Then
                    .Item(12, i).Value = Math.Round(Val(.Item(12, i).Value) * (MSolM / Val(SolM.Text)), Users_Digits)
                Else
                    .Item(12, i).Value = Math.Round(Val(.Item(12, i).Value) * (Val(SolM.Text) / MSolM), Users_Digits)
                End If
                If Users_Check(11) Then
                    .Item(13, i).Value = Math.Round(Val(.Item(8, i).Value) * Val(.Item(12, i).Value), Users_Digits)
                Else
                    .Item(13, i).Value = Math.Round(Val(.Item(9, i).Value) * Val(.Item(12, i).Value), Users_Digits)
                End If
                .Item(13, i).Value = Math.Round(Val(.Item(13, i).Value) - (Val(.Item(13, i).Value) * Val(.Item(10, i).Value) / 100), Users_Digits)
                ' Column 14 is written here as added VAT; SumNumbers recomputes it by the Audit
                ' mode when dano allows.
                .Item(14, i).Value = Math.Round(Val(.Item(13, i).Value) * Val(.Item(11, i).Value) / 100, Users_Digits)
            Next i
            ' Setting MSolM to SolM makes the ratio 1, so a second click changes nothing.
            MSolM = Val(SolM.Text)
            SumNumbers()
        End With
    End Sub

    Private Sub CmdQty_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdQty.Click
        Dim t As Integer, i As Integer
        On Error Resume Next
        If DG.RowCount > 0 Then
            ' An entry of 0, or a non-numeric one, cancels. Rows whose quantity is 0 are left as
            ' they are.
            j = Val(InputBox(LMessage(23), STitle, "1"))
            If j = 0 Then Exit Sub
            With DG
                For i = 0 To .RowCount - 1
                    If Val(.Item(8, i).Value) <> 0 And Users_Check(11) Then
                        .Item(8, i).Value = Val(.Item(8, i).Value) * j
                        ' With a price, the amount is rebuilt from it: factor 2 on quantity 3 at
                        ' price 5 gives 30 before discount. Without a price, the price is derived
                        ' from the existing amount instead.
                        If Val(.Item(12, i).Value) <> 0 Then
                            .Item(13, i).Value = Val(.Item(8, i).Value) * Val(.Item(12, i).Value)
                            .Item(13, i).Value = Math.Round(Val(.Item(13, i).Value) - (Val(.Item(13, i).Value) * Val(.Item(10, i).Value) / 100), Users_Digits)
                            .Item(14, i).Value = Math.Round(Val(.Item(13, i).Value) * Val(.Item(11, i).Value) / 100, Users_Digits)
                        Else
                            If Val(.Item(8, i).Value) <> 0 Then .Item(12, i).Value = Math.Round(Val(.Item(13, i).Value) / Val(.Item(8, i).Value), Users_Digits)
                        End If
                        If Users_Check(19) And NoInv = "Draft Order" Then Add_Free_Item(NumRec, DG, SCode.Text)
                    ElseIf Val(.Item(7, i).Value) <> 0 And Users_Check(11) = False Then
                        .Item(7, i).Value = Val(.Item(7, i).Value) * j
                        .Item(9, i).Value = Math.Round(Val(.Item(7, i).Value) * Val(.Item(8, i).Value), Users_Digits)
                        If Val(.Item(12, i).Value) <> 0 Then
                            .Item(13, i).Value = Val(.Item(9, i).Value) * Val(.Item(12, i).Value)
                            .Item(13, i).Value = Math.Round(Val(.Item(13, i).Value) - (Val(.Item(13, i).Value) * Val(.Item(10, i).Value) / 100), Users_Digits)
                            .Item(14, i).Value = Math.Round(Val(.Item(13, i).Value) * Val(.Item(11, i).Value) / 100, Users_Digits)
                        Else
                            If Val(.Item(9, i).Value) <> 0 Then .Item(12, i).Value = Math.Round(Val(.Item(13, i).Value) / Val(.Item(9, i).Value), Users_Digits)
                        End If
                        If Users_Check(19) And NoInv = "Draft Order" Then Add_Free_Item11(NumRec, DG, SCode.Text)
                    End If
                Next i
                SumNumbers()
            End With
        End If
    End Sub

    ''' <summary>
    ''' Folds the header discount into each unit price (price 50 at 10% becomes 45), then rebuilds
    ''' amount and VAT.
    ''' </summary>
    Private Sub CmdCDiscount_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCDiscount.Click
        Dim i As Integer
        On Error Resume Next
        If MsgBox(LMessage(22), MsgBoxStyle.Question + MsgBoxStyle.YesNo, STitle) <> MsgBoxResult.Yes Then Exit Sub
        With DG
            For i = 0 To .RowCount - 1
                .Item(12, i).Value = Math.Round(Val(.Item(12, i).Value) - (Val(.Item(12, i).Value) * Val(Discount.Text) / 100), Users_Digits)
                If Users_Check(11) Then
                    .Item(13, i).Value = Math.Round(Val(.Item(8, i).Value) * Val(.Item(12, i).Value), Users_Digits)
                Else
                    .Item(13, i).Value = Math.Round(Val(.Item(9, i).Value) * Val(.Item(12, i).Value), Users_Digits)
                End If
                .Item(13, i).Value = Math.Round(Val(.Item(13, i).Value) - (Val(.Item(13, i).Value) * Val(.Item(10, i).Value) / 100), Users_Digits)
                .Item(14, i).Value = Math.Round(Val(.Item(13, i).Value) * (Val(.Item(11, i).Value) / 100), Users_Digits)
            Next i
            ' Discount and SolH are zeroed afterwards so the discount is not applied a second
            ' time.
            If Val(Discount.Text) <> 0 Then Discount.Text = 0 : SolH.Text = 0
            SumNumbers()
        End With
    End Sub

    ''' <summary>
    ''' Inserts the rows from the FrmExcelE dialog below the current row, keeping their order.
    ''' </summary>
    Private Sub CmdXls_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdXls.Click
        Dim B As Integer
        On Error Resume Next
        Dim EFrm = New FrmExcelE
        If EFrm.ShowDialog(Me) <> Windows.Forms.DialogResult.Yes Then EFrm.Dispose() : Exit Sub
        Cursor = Cursors.WaitCursor
        If DG.RowCount = 0 Then
            i = 0
        Else
            i = DG.CurrentRow.Index
        End If
        For Z As Integer = 0 To EFrm.DG.RowCount - 1
            'Add
            If DG.RowCount = 0 Then
                DG.Rows.Insert(0)
            Else
                i += 1
                DG.Rows.Insert(i)
            End If
            'Values
            j = 0
            ' Imported columns map in order onto visible DG columns only: the j-th imported value
            ' fills the j-th visible column.
            For C As Integer = 0 To DG.ColumnCount - 1
                If DG.Columns.Item(C).Visible = True Then
                    DG.Item(C, i).Value = EFrm.DG.Item(j, Z).Value.ToString
                    j += 1
                End If
            Next C
            Application.DoEvents()
        Next Z
        SumNumbers()
        Cursor = Cursors.Default
        EFrm.Dispose()
    End Sub

    Private Sub CmdXls1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdXls1.Click
        ' ExpExcelE is given this grid before it is shown.
        ExpExcelE.DG = DG
        ExpExcelE.ShowDialog(Me)
    End Sub
#End Region

End Class
