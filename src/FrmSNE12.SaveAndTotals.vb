' Saves the invoice and keeps its line totals and currency totals in step with the grids DG and
' DG2. The editing handlers (Sum_Qty, insert, cut, paste, delete, rate change) change cells in DG
' and then call SumNumbers: index 1 for item totals and index 2 for the currency balance.
' SumNumbers guards itself with the shared flag dano. S_Save opens the connection, recomputes
' totals, validates, asks for confirmation, saves through SS_Save and then calls Majed to reapply
' button states. The shared Ok flag carries the result back to callers.
Partial Public Class FrmSNE12
    Inherits System.Windows.Forms.Form

    Private Sub S_Save(ByVal IsRef As Boolean)
        On Error Resume Next
        ' Every exit path below calls Close_Net, so any new early Exit Sub must do the same.
        Call Open_Net()
        Call SumNumbers(1, False)
        ' Totals are recomputed before validation. Index 2 passes True, so only DG2 rows with
        ' column 2 filled count toward the currency balance.
        Call SumNumbers(2, True)
        ' NumCode zero means no customer is chosen. Ok is set False so callers such as CmdNew keep
        ' the current card.
        If NumCode = 0 Then
            MsgBox("You cannot save, without the customer entry", MsgBoxStyle.Exclamation, STitle)
            Ok = False : SCode.Focus()
            Call Close_Net()
            Exit Sub
        End If
        ' A blank invoice number skips the duplicate check and counts as valid. Otherwise Is_Older
        ' sets Ok; on a clash Read_NumB_Stock_F is called and the user must save again.
        If Not Trim(NumInv.Text) = "" Then
            Call Is_Older()
            If Not Ok Then
                MsgBox("Invoice number entry already exists, will be changed automatically, save again !", MsgBoxStyle.Exclamation, STitle)
                Call Read_NumB_Stock_F("0", NumB, NumInv.Text)
                NumInv.Focus() : Ok = False
                Call Close_Net()
                Exit Sub
            End If
        Else
            Ok = True
        End If
        ' The confirm prompt appears only when Users_Check(12) is false and Send is not already
        ' True. If Users_Check(37) is false the answer is taken as No, so Send becomes False
        ' without asking.
        If Not Users_Check(12) And Not Send Then
            If Users_Check(37) Then
                i = MsgBox("Do you want to confirm invoice ?", MsgBoxStyle.YesNoCancel + MsgBoxStyle.Question, STitle)
            Else
                i = vbNo
            End If
            ' Cancel aborts the whole save. Yes sets Send True and No sets it False.
            If i = vbCancel Then Ok = False : Call Close_Net() : Exit Sub
            If Not i = vbYes Then Send = False Else Send = True
        Else
            Send = True
        End If
        If Ok Then
            ' With Users_Check(15) on, Is_Paid decides Ok, and a False result aborts before
            ' SS_Save runs.
            If Users_Check(15) Then
                Ok = Is_Paid(NoInv, SCode.Text)
                If Not Ok Then Call Close_Net() : Exit Sub
            End If
            Call SS_Save()
            Call Majed()
            ' MSolM keeps the rate in force at save time, which CmdCMoney later uses as the old
            ' rate when rescaling prices.
            If Ok Then MSolM = Val(SolM.Text)
            If Ok Then Is_Save(10) = True
            NumInv.Focus()
            ' Only CmdSave passes IsRef True. CmdNew saves with False before clearing the card, so
            ' Ref is skipped there.
            If IsRef And Ok Then
                Call Ref(1)
                Call Ref(2)
            End If
        End If
        Call Close_Net()
    End Sub

    ''' <summary>
    ''' Reapplies which commands are enabled. This method can clear New_Edit(10) but never sets it,
    ''' and CmdSave follows that flag.
    ''' </summary>
    Private Sub Majed()
        On Error Resume Next
        ' CPay -1 without Users_CheckL(70) locks editing.
        If CPay = -1 And Not Users_CheckL(70) Then New_Edit(10) = False
        If Not Users_CheckL(0) And New_Edit(10) Then
            ' Users_Text03 is a day window counted from SDate. With 3, an invoice dated two days
            ' ago is still editable (SDate+2 equals today), but one dated three days ago is
            ' locked. Zero disables the limit, and Users_CheckL(0) bypasses it.
            If Not Val(Users_Text03) = 0 Then
                If CDate(DateAdd("D", Val(Users_Text03) - 1, CDate(SDate.Value))) < CDate(Now.Date) Then New_Edit(10) = False
            End If
        End If
        CmdSave.Enabled = New_Edit(10)
        Audit.Enabled = Users_CheckL(66)
        CmdNew.Enabled = Users_CheckL(63)
        CmdPrint.Enabled = Users_CheckL(65)
        CmdBillPrint.Enabled = Users_CheckL(65)
        SP.Visible = Users_CheckL(66)
        EditAC.Enabled = Users_EmpChk(12)
        Edit_E.Enabled = Users_CheckL(12)
        Move_E.Enabled = Users_CheckL(161)
        MoveAC.Enabled = Users_CheckL(153)
        NumInv.ReadOnly = Not Users_CheckL(0)
        ' An unsaved card (NumRec 0) cannot be printed.
        If NumRec = 0 Then CmdPrint.Enabled = False
    End Sub

    ''' <summary>
    ''' Recalculates one DG row after the cell in column Col changes, then refreshes both totals.
    ''' Rows with an empty column 2 are ignored. Users_Check(11) picks the quantity column prices
    ''' multiply: column 8 when on, column 9 when off.
    ''' </summary>
    Private Sub Sum_Qty(ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next
        With DG
            If Not .Item(2, Row).Value = "" Then
                ' Example with Users_Check(11) off: setting column 7 to 3 with column 8 at 4 gives
                ' column 9 = 12. Setting column 9 to 12 with column 7 at 3 gives column 8 = 4. The
                ' zero test on column 7 avoids dividing by zero.
                If (Col = 7 Or Col = 8) And Not Users_Check(11) Then
                    .Item(9, Row).Value = Math.Round(Val(.Item(7, Row).Value) * Val(.Item(8, Row).Value), Users_Digits)
                ElseIf Col = 9 And Not Val(.Item(7, Row).Value) = 0 And Not Users_Check(11) Then
                    .Item(8, Row).Value = Math.Round(Val(.Item(9, Row).Value) / Val(.Item(7, Row).Value), Users_Digits)
                End If
                ' Editing the amount in column 13 derives the unit price in column 12 by dividing
                ' by the quantity, e.g. 60 / 12 = 5. A zero quantity falls to the Else branch,
                ' which recomputes column 13 from the price instead.
                If Col = 13 And Not Val(.Item(8, Row).Value) = 0 And Users_Check(11) Then
                    .Item(12, Row).Value = Math.Round(Val(.Item(13, Row).Value) / Val(.Item(8, Row).Value), Users_Digits)
                ElseIf Col = 13 And Not Val(.Item(9, Row).Value) = 0 And Not Users_Check(11) Then
                    .Item(12, Row).Value = Math.Round(Val(.Item(13, Row).Value) / Val(.Item(9, Row).Value), Users_Digits)
                Else
                    ' Any other column rebuilds the amount as quantity × price, e.g. 12 × 5 = 60.
                    ' When column 10 is visible its percentage is deducted, so 10 turns 60 into
                    ' 54.
                    If Users_Check(11) Then
                        .Item(13, Row).Value = Math.Round(Val(.Item(8, Row).Value) * Val(.Item(12, Row).Value), Users_Digits)
                    Else
                        .Item(13, Row).Value = Math.Round(Val(.Item(9, Row).Value) * Val(.Item(12, Row).Value), Users_Digits)
                    End If
                    If .Item(10, Row).Visible Then .Item(13, Row).Value = Math.Round(Val(.Item(13, Row).Value) - Val(.Item(13, Row).Value) * Val(.Item(10, Row).Value) / 100, Users_Digits)
                End If
                Call SumNumbers(1, False)
                Call SumNumbers(2, False)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Index 1 totals DG and recomputes line VAT, net and balance. Any other index totals DG2 in
    ''' the invoice currency. Sam True limits DG2 to rows with column 2 filled.
    ''' </summary>
    Private Sub SumNumbers(ByVal Index As Integer, ByVal Sam As Boolean)
        On Error Resume Next
        ' dano is False while a call runs, so any call made before it finishes returns at once. On
        ' Error Resume Next lets the reset to True below be reached even after a failing step.
        If Not dano Then Exit Sub
        dano = False
        Dim TSum1 As Double, i As Integer, TSum2 As Double, j As Integer
        If Index = 1 Then
            'السعر
            TSum1 = 0 : Total.Text = 0 : SumNum.Text = 0 : SumKg.Text = 0 : SolNet.Text = 0
            MVAT = 0 : SumLines.Text = 0
            If DG.RowCount > 0 Then
                For i = 0 To DG.RowCount - 1
                    If Users_Check(11) Then
                        SumNum.Text = Val(SumNum.Text) + Val(DG.Item(8, i).Value)
                        SumKg.Text = Val(SumKg.Text) + Val(DG.Item(8, i).Value) * Val(DG.Item(20, i).Value)
                    Else
                        TSum1 = TSum1 + Val(DG.Item(7, i).Value)
                        SumKg.Text = Val(SumKg.Text) + Val(DG.Item(9, i).Value) * Val(DG.Item(20, i).Value)
                        SumNum.Text = Val(SumNum.Text) + Val(DG.Item(9, i).Value)
                    End If
                    ' A checked Audit adds VAT on top of the amount (100 at 15% gives 15).
                    ' Unchecked, the amount is taken as VAT-inclusive and the VAT is extracted
                    ' (115 - 115 / 1.15 = 15).
                    If Audit.Checked Then
                        DG.Item(14, i).Value = Math.Round(Val(DG.Item(13, i).Value) * Val(DG.Item(11, i).Value) / 100, Users_Digits)
                    Else
                        DG.Item(14, i).Value = Math.Round(Val(DG.Item(13, i).Value) - Val(DG.Item(13, i).Value) / (1 + Val(DG.Item(11, i).Value) / 100), Users_Digits)
                    End If
                    MVAT = MVAT + Val(DG.Item(14, i).Value)
                    Total.Text = Val(Total.Text) + Val(DG.Item(13, i).Value)
                    If Not DG.Item(2, i).Value = "" Then SumLines.Text = Val(SumLines.Text) + 1
                    DG.Rows(i).HeaderCell.Value = (i + 1).ToString
                Next i
                SumKg.Text = Math.Round(Val(SumKg.Text), Users_Digits)
                Total.Text = Math.Round(Val(Total.Text), Users_Digits)
                SumNum.Text = Math.Round(Val(SumNum.Text), Users_Digits)
                ' When column 7 has any total, SumNum shows both counts, e.g. "12 / 3".
                If Not TSum1 = 0 Then SumNum.Text = SumNum.Text & " / " & TSum1
                ' A non-zero Discount percentage overwrites SolH. Otherwise SolH keeps whatever
                ' amount it already holds.
                If Not Val(Discount.Text) = 0 Then SolH.Text = Math.Round(Val(Total.Text) * Val(Discount.Text) / 100, Users_Digits)
                ' VAT shrinks in proportion to the discount: Total 200, SolH 20 and MVAT 30 give
                ' 30 × 180 / 200 = 27.
                If Not Val(SolH.Text) = 0 And Not Val(Total.Text) = 0 Then
                    MVAT = Math.Round((Val(Total.Text) - Val(SolH.Text)) * MVAT / Val(Total.Text), Users_Digits)
                Else
                    MVAT = Math.Round(MVAT, Users_Digits)
                End If
                If Not Users_Check(17) Then MVAT = 0
                ' Net = Total - SolH + SolOther. MVAT is added only when Audit is checked, because
                ' otherwise it is already inside Total.
                If Not Audit.Checked Then
                    SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Val(SolOther.Text), Users_Digits)
                Else
                    SolNet.Text = Math.Round(Val(Total.Text) + MVAT - Val(SolH.Text) + Val(SolOther.Text), Users_Digits)
                End If
                If TPay.Text = "Cash" Then SolD.Text = SolNet.Text
                Call Ins_To_Flex2(True)
            End If
        Else
            'العمله
            TSum2 = 0 : Maden = 0 : Daen = 0 : Betwen = 0
            ' SolM defaults to 1 so the divisions by it below never hit zero.
            If Val(SolM.Text) = 0 Then SolM.Text = 1
            If DG2.RowCount > 0 Then
                For j = 0 To DG2.RowCount - 1
                    If (Sam And Not DG2.Item(2, j).Value = "") Or Not Sam Then
                        ' Rows with no currency in column 6, no entry in column 2, or the invoice
                        ' currency SMoney use SolM as their rate and get RMoney in column 8. Other
                        ' rows use their own rate from column 7, falling back to SolM when it is
                        ' zero.
                        If DG2.Item(6, j).Value = "" Or DG2.Item(2, j).Value = "" Or DG2.Item(6, j).Value = SMoney.Text Then
                            TSum2 = SolM.Text
                            DG2.Item(8, j).Value = RMoney.Text
                        Else
                            TSum2 = Val(DG2.Item(7, j).Value)
                            If TSum2 = 0 Then TSum2 = Val(SolM.Text)
                        End If
                        ' Users_Check(33) sets the rate direction. On, each amount is multiplied
                        ' by its row rate and the sum divided by SolM; off, the reverse. Example
                        ' with it on: 100 at rate 2 with SolM 4 gives 50.
                        If Users_Check(33) Then
                            Maden = Maden + Val(DG2.Item(0, j).Value) * TSum2
                            Daen = Daen + Val(DG2.Item(1, j).Value) * TSum2
                        Else
                            Maden = Maden + Val(DG2.Item(0, j).Value) / TSum2
                            Daen = Daen + Val(DG2.Item(1, j).Value) / TSum2
                        End If
                    End If
                Next j
                If Users_Check(33) Then
                    Maden = Math.Round(Maden / Val(SolM.Text), Users_Digits)
                    Daen = Math.Round(Daen / Val(SolM.Text), Users_Digits)
                Else
                    Maden = Math.Round(Maden * Val(SolM.Text), Users_Digits)
                    Daen = Math.Round(Daen * Val(SolM.Text), Users_Digits)
                End If
                Betwen = Math.Round(Math.Abs(Maden - Daen), Users_Digits)
            End If
        End If
        dano = True
        ' Balance is refreshed at the end of every call that passes the dano guard, whichever
        ' index and even with empty grids.
        Balance.Text = Math.Round(Val(SolNet.Text) - Val(SolPay.Text), Users_Digits)
    End Sub

    ''' <summary>
    ''' Inserts a blank row below the current one, or as the first row of an empty grid, and moves
    ''' the cursor into it in the same column.
    ''' </summary>
    Private Sub CmdInsert_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdInsert.Click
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
        Call Cmd_Copy(DG, SDate)
    End Sub

    Private Sub CmdCut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCut.Click
        ' Totals are recomputed only when the helper returns True.
        If Cmd_Cut(DG, SDate) Then
            Call SumNumbers(1, False)
            Call SumNumbers(2, False)
        End If
    End Sub

    Private Sub CmdPast_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdPast.Click
        If Cmd_Past(DG, True) Then
            Call SumNumbers(1, False)
            Call SumNumbers(2, False)
        End If
    End Sub

    Private Sub CmdDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdDel.Click
        If DG.RowCount = 0 Then Exit Sub
        If MsgBox(LMessage(6), MsgBoxStyle.Critical + MsgBoxStyle.YesNo, STitle) = vbYes Then
            DG.Rows.RemoveAt(DG.CurrentRow.Index)
            DG.Focus() : Call SumNumbers(1, False) : Call SumNumbers(2, False)
        End If
    End Sub

    Private Sub CmdFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdFind.Click
        Dim j As Integer, t As Integer
        If DG.RowCount = 0 Then Exit Sub
        SFind = InputBox(LMessage(21), STitle, SFind)
        If Not SFind = "" Then
            ' The search starts one column right of the current cell in the current row. After
            ' that row j resets to 0, so later rows are searched from their first column. It stops
            ' at the last row without wrapping to the top.
            j = DG.CurrentCell.ColumnIndex + 1
            For t = DG.CurrentRow.Index To DG.RowCount - 1
                For j = j To DG.ColumnCount - 1
                    If Not DG.Columns(j).Visible Then Continue For
                    ' A match is any occurrence of the text in the cell's displayed value. Hidden
                    ' columns are skipped, and Ok is left holding the result.
                    Ok = (InStr(DG.Rows(t).Cells(j).FormattedValue, SFind) <> 0)
                    If Ok Then
                        DG.CurrentCell = DG.Rows(t).Cells(j)
                        DG.Focus() : Exit Sub
                    End If
                Next j
                ' DoEvents keeps the form responsive while long grids are scanned.
                j = 0 : Application.DoEvents()
            Next t
        End If
    End Sub

    ''' <summary>
    ''' After SolM changes, rescales every unit price from the old rate MSolM to the new one, then
    ''' rebuilds line amounts and VAT.
    ''' </summary>
    Private Sub CmdCMoney_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCMoney.Click
        On Error Resume Next
        If MsgBox(LMessage(22), MsgBoxStyle.Question + MsgBoxStyle.YesNo, STitle) = vbYes Then
            Dim i As Integer
            With DG
                For i = 0 To .RowCount - 1
                    ' Example with Users_Check(33) on: MSolM 2 and SolM 4 turn a price of 10 into
                    ' 5. With it off the same change gives 20.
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
                    ' As in Sum_Qty, the column 10 discount is applied only while the column is shown.
                    If .Item(10, i).Visible Then .Item(13, i).Value = Math.Round(Val(.Item(13, i).Value) - Val(.Item(13, i).Value) * Val(.Item(10, i).Value) / 100, Users_Digits)
                    .Item(14, i).Value = Math.Round(Val(.Item(13, i).Value) * Val(.Item(11, i).Value) / 100, Users_Digits)
                Next i
                ' MSolM takes the new rate, so a second conversion starts from here rather than
                ' from the rate at the last save.
                MSolM = Val(SolM.Text)
                Call SumNumbers(1, False)
                Call SumNumbers(2, False)
            End With
        End If
    End Sub

End Class
