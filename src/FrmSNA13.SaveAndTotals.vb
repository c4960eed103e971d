' Saves the current voucher and keeps its totals, grid row values and button states up to date.
' S_Save is the save path: it opens the connection, recomputes both totals, validates the customer
' and the number, asks whether to post, writes through SS_Save, and then refreshes permissions
' through Majed. SumNumbers recomputes item totals from DG (Index 1) and balancing totals from DG2
' (Index 2). Sum_Qty, the grid editing commands and the currency rescale all call it after
' changing rows. The shared flag dano stops SumNumbers from re-entering itself, and MSolM holds
' the rate the prices were last based on.
Partial Public Class FrmSNA13
    Inherits System.Windows.Forms.Form

    Private Sub S_Save(ByVal IsRef As Boolean)
        On Error Resume Next
        ' Both totals are recomputed before validation so the saved figures match the grid.
        ' Sam=True limits the DG2 pass to rows that have an entry in column 2.
        Call Open_Net()
        Call SumNumbers(1, False)
        Call SumNumbers(2, True)
        If NumCode = 0 Then
            MsgBox("لا تستطيع التخزين والترحيل دون إدخال الزبون", MsgBoxStyle.Exclamation, STitle)
            Me.Ok = 0
            SCode.Focus()
        Else
            ' A blank number skips the Is_Older check. Otherwise Is_Older decides Ok, and a False
            ' result leads to the renumbering branch below.
            If Trim(NumInv.Text) = "" Then
                Me.Ok = True
            Else
                Call Is_Older()
            End If
            If Me.Ok = True Then
CPax:
                If Users_Check(12) = False And Send = False Then
                    ' The question is shown only when Users_Check(37) allows it. Otherwise the
                    ' answer defaults to No, so the voucher is saved without posting.
                    If Users_Check(37) = True Then i = MsgBox("هل تريد ترحيل المذكرة ؟", vbQuestion + vbYesNoCancel, STitle) Else i = vbNo
                    ' Cancel stops the save, but it still closes the connection that was opened
                    ' above.
                    If i = vbCancel Then Me.Ok = 0 : Call Close_Net() : Exit Sub
                    If i = vbYes Then Me.Send = 1 Else Me.Send = 0
                Else
                    Me.Send = 1
                End If
                If Me.Ok = True Then
                    If Users_Check(15) = True Then Me.Ok = Is_Paid(NoInv, SCode.Text)
                    If Me.Ok = True Then 'Must Be Here To Get Edit Or Add And money 
                        Call SS_Save()
                        Call Majed()
                        ' The saved rate is kept so that CmdCMoney_Click can later rescale prices
                        ' by the ratio of this rate to a newly entered one.
                        If Me.Ok Then Me.MSolM = Val(SolM.Text)
                        If Me.Ok Then Is_Save(11) = True
                        NumInv.Focus()
                        If IsRef = True And Ok Then
                            Call Ref(1)
                            Call Ref(2)
                        End If
                    End If
                End If
            Else
                MsgBox("رقم المذكرة المدخل موجود مسبقاً ، سيتم تغييره أوتوماتيكياً ، قم بالحفظ من جديد", vbExclamation, STitle)
                ' Reads a fresh number into NumInv. The user must save again, because Ok is left
                ' False.
                Call Read_NumB_Stock_F(NoInv, NumB, NumInv.Text)
                NumInv.Focus()
                Me.Ok = False
            End If
        End If
        Call Close_Net()
    End Sub
    Private Sub Majed()
        On Error Resume Next
        ' Editing is switched off for a paid voucher unless Users_CheckL(80) allows it.
        If CPay = True And Users_CheckL(80) = False Then New_Edit(11) = False
        If Users_CheckL(0) = False And New_Edit(11) = True Then
            ' Users_Text03 is an edit window in days, counted from SDate. For example, with SDate
            ' on day 1 and a value of 3, D becomes day 3, so saving is disabled from day 4 onward.
            If Val(Users_Text03) > 0 Then
                Dim D As Date = SDate.Value
                D = DateAdd("D", Val(Users_Text03) - 1, D)
                If Now.Date > D Then New_Edit(11) = False
            End If
        End If

        CmdSave.Enabled = New_Edit(11)
        Audit.Enabled = Users_CheckL(76)
        CmdNew.Enabled = Users_CheckL(73)
        CmdPrint.Enabled = Users_CheckL(75)
        CmdBillPrint.Enabled = Users_CheckL(75)
        SP.Visible = Users_CheckL(76)
        CmdInv.Enabled = New_Edit(11)

        EditAC.Enabled = Users_EmpChk(12)
        Edit_E.Enabled = Users_CheckL(12)
        Move_E.Enabled = Users_CheckL(161)
        MoveAC.Enabled = Users_CheckL(153)
        NumInv.ReadOnly = Not Users_CheckL(0)
        ' Printing needs a saved record, and NumRec stays 0 until one is loaded.
        If NumRec = 0 Then CmdPrint.Enabled = False
    End Sub
    Private Sub Sum_Qty(ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next
        With DG
            ' Only rows with an entry in column 2 are recalculated. Columns 7, 8 and 9 are related
            ' by 9 = 7 × 8 when Users_Check(11) is False. Editing column 9 works backwards to
            ' column 8, for example 10 / 4 = 2.5.
            If .Item(2, Row).Value <> "" Then
                If (Col = 7 Or Col = 8) And Users_Check(11) = False Then .Item(9, Row).Value = Math.Round(Val(.Item(7, Row).Value) * Val(.Item(8, Row).Value), Users_Digits)
                If Col = 9 And Val(.Item(7, Row).Value) <> 0 And Users_Check(11) = False Then .Item(8, Row).Value = Math.Round(Val(.Item(9, Row).Value) / Val(.Item(7, Row).Value), Users_Digits)

                ' Column 13 is the line amount, equal to quantity times price (column 12).
                ' Quantity is column 8 when Users_Check(11) is True and column 9 otherwise.
                ' Editing the amount back-computes the price. A zero quantity falls through to the
                ' forward calculation.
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
                    ' Column 10 is a percentage cut from the amount, applied only while that
                    ' column is visible. For example, 10 × 3 = 30 with 5 gives 30 − 1.5 = 28.5.
                    If .Item(10, Row).Visible = True Then .Item(13, Row).Value = Math.Round(Val(.Item(13, Row).Value) - (Val(.Item(13, Row).Value) * Val(.Item(10, Row).Value) / 100), Users_Digits)
                End If
                If Users_Check(19) = True And Val(.Item(8, Row).Value) > 0 And Col = 8 And Users_Check(11) = True Then Call Add_Free_Item(NumRec, DG, SCode.Text)
                If Users_Check(19) = True And (Col = 7 Or Col = 8 Or Col = 9) And (Val(.Item(7, Row).Value) > 0 Or Val(.Item(9, Row).Value) > 0) And Users_Check(11) = False Then Call Add_Free_Item11(NumRec, DG, SCode.Text)
                Call SumNumbers(1, False)
                Call SumNumbers(2, False)
            End If
        End With
    End Sub
    Private Sub SumNumbers(ByVal Index As Integer, ByVal Sam As Boolean)
        On Error Resume Next

        ' Writing grid cells and text boxes can raise events that call back into this method. dano
        ' is cleared for the duration of the call, so a nested call returns at once.
        If Me.dano = False Then Exit Sub
        Me.dano = False
        Dim SumCash As Double
        If Index = 1 Then
            Dim R As Integer
            Dim SumL As Double = 0
            Total.Text = 0
            SumNum.Text = 0
            SumKg.Text = 0
            SolNet.Text = 0
            MVAT = 0
            SumLines.Text = 0
            If DG.RowCount > 0 Then
                With DG
                    For R = 0 To .RowCount - 1
                        If Users_Check(11) = True Then
                            SumNum.Text = Val(SumNum.Text) + Val(.Item(8, R).Value)
                            ' Column 20 is multiplied by the quantity to build SumKg.
                            SumKg.Text = Val(SumKg.Text) + (Val(.Item(8, R).Value) * Val(.Item(20, R).Value))
                        Else
                            SumL += Val(.Item(7, R).Value)
                            SumKg.Text = Val(SumKg.Text) + (Val(.Item(9, R).Value) * Val(.Item(20, R).Value))
                            SumNum.Text = Val(SumNum.Text) + Val(.Item(9, R).Value)
                        End If
                        ' Column 14 holds the row tax at the column 11 rate. When Audit is
                        ' checked, tax is added on top: 115 at 15 gives 17.25. When it is
                        ' unchecked, tax is taken out of a tax-inclusive amount: 115 − 115/1.15 =
                        ' 15.
                        If Audit.Checked = True Then .Item(14, R).Value = Math.Round((Val(.Item(13, R).Value) * Val(.Item(11, R).Value) / 100), Users_Digits)
                        If Audit.Checked = False Then .Item(14, R).Value = Math.Round(Val(.Item(13, R).Value) - (Val(.Item(13, R).Value) / (1 + Val(.Item(11, R).Value) / 100)), Users_Digits)
                        MVAT += Val(.Item(14, R).Value)
                        Total.Text = Val(Total.Text) + Val(.Item(13, R).Value)
                        If .Item(2, R).Value <> "" Then SumLines.Text = Val(SumLines.Text) + 1
                        .Rows.Item(R).HeaderCell.Value = (R + 1).ToString
                    Next
                    SumKg.Text = Math.Round(Val(SumKg.Text), Users_Digits)
                    Total.Text = Math.Round(Val(Total.Text), Users_Digits)
                    SumNum.Text = Math.Round(Val(SumNum.Text), Users_Digits)
                    ' When column 7 has values, SumNum shows both sums as "quantity / column-7
                    ' total".
                    If SumL <> 0 Then SumNum.Text = SumNum.Text & " / " & SumL
                    If Val(Discount.Text) <> 0 Then SolH.Text = Math.Round(Val(Total.Text) * Val(Discount.Text) / 100, Users_Digits)
                    If Val(SolH.Text) <> 0 And Val(Total.Text) <> 0 Then
                        ' The tax total shrinks in proportion to the discount. For example, Total
                        ' 200, SolH 20 and MVAT 30 give 180 × 30 / 200 = 27.
                        MVAT = Math.Round((Val(Total.Text) - Val(SolH.Text)) * MVAT / Val(Total.Text), Users_Digits)
                    Else
                        MVAT = Math.Round(MVAT, Users_Digits)
                    End If
                    If Users_Check(17) = False Then MVAT = 0
                    If Users_EmpChk(87) = True And Sam = False Then MVAT = 0
                    ' Without Audit the tax is already inside Total, so only the discount and
                    ' SolOther adjust it. With Audit, MVAT is added.
                    If Audit.Checked = False Then
                        SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Val(SolOther.Text), Users_Digits)
                    Else
                        SolNet.Text = Math.Round(Val(Total.Text) + MVAT - Val(SolH.Text) + Val(SolOther.Text), Users_Digits)
                    End If
                    ' A cash voucher (TPay equal to the cash label) is treated as fully paid, so
                    ' SolD mirrors the net.
                    If TPay.Text = "نقدي" Then SolD.Text = SolNet.Text
                    Call Ins_To_Flex2(True)

                End With
            End If
        Else
            SumCash = 0
            Me.Maden = 0
            Me.Daen = 0
            Me.Betwen = 0
            ' A zero or blank SolM is forced to 1, because the totals below divide or multiply by
            ' it.
            If Val(SolM.Text) = 0 Then SolM.Text = 1
            If DG2.RowCount > 0 Then
                With DG2
                    For R As Integer = 0 To .RowCount - 1
                        If (Sam = True And .Item(2, R).Value <> "") Or (Sam = False) Then
                            ' A row with no currency in column 6, no entry in column 2, or the
                            ' form's own currency SMoney takes the voucher rate SolM and is
                            ' stamped with RMoney in column 8. Any other row uses its own rate
                            ' from column 7.
                            If .Item(6, R).Value = "" Or .Item(2, R).Value = "" Or .Item(6, R).Value = SMoney.Text Then
                                SumCash = CDbl(SolM.Text)
                                .Item(8, R).Value = RMoney.Text
                            Else
                                SumCash = Val(.Item(7, R).Value)
                            End If
                            ' Users_Check(33) selects how rates apply. When True, each amount is
                            ' multiplied by its rate and the sum is divided by SolM, for example
                            ' 100 × 2 / 4 = 50. Otherwise amounts are divided by their rate and
                            ' multiplied by SolM, with a zero rate treated as 1.
                            If Users_Check(33) = True Then
                                Maden += Val(.Item(0, R).Value) * SumCash
                                Daen += Val(.Item(1, R).Value) * SumCash
                            Else
                                If SumCash = 0 Then SumCash = 1
                                Maden += Val(.Item(0, R).Value) / SumCash
                                Daen += Val(.Item(1, R).Value) / SumCash
                            End If
                        End If
                    Next
                    If Users_Check(33) = True Then
                        Me.Maden = Math.Round(Me.Maden / Val(SolM.Text), Users_Digits)
                        Me.Daen = Math.Round(Me.Daen / Val(SolM.Text), Users_Digits)
                    Else
                        Me.Maden = Math.Round(Me.Maden * Val(SolM.Text), Users_Digits)
                        Me.Daen = Math.Round(Me.Daen * Val(SolM.Text), Users_Digits)
                    End If
                    ' Betwen is the size of the gap between the columns 0 and 1 sums, whichever of
                    ' them is larger.
                    Me.Betwen = Math.Round(Math.Abs(Me.Maden - Me.Daen), Users_Digits)
                End With
            End If
        End If
        ' Balance is refreshed on every completed pass of either index, using the net from the
        ' last Index 1 pass.
        Me.dano = True
        Balance.Text = Math.Round(Val(SolNet.Text) - Val(SolPay.Text), Users_Digits)
    End Sub

    Private Sub CmdInsert_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdInsert.Click
        On Error Resume Next
        If DG.RowCount = 0 Then
            DG.Rows.Insert(0)
            DG.CurrentCell = DG.Rows(0).Cells(0)
        Else
            ' The new row goes below the current one, and the focus keeps the current column.
            DG.Rows.Insert(DG.CurrentRow.Index + 1)
            DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(DG.CurrentCell.ColumnIndex)
        End If
    End Sub
    Private Sub CmdCopy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdCopy.Click
        Call Cmd_Copy(DG, SDate)
    End Sub
    Private Sub CmdCut_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdCut.Click
        ' Totals are recomputed only when the helper reports that the grid changed.
        If Cmd_Cut(DG, SDate) = True Then Call SumNumbers(1, False) : Call SumNumbers(2, False)
    End Sub
    Private Sub CmdPast_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdPast.Click
        If Cmd_Past(DG, True) = True Then Call SumNumbers(1, False) : Call SumNumbers(2, False)
    End Sub
    Private Sub CmdDel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdDel.Click
        If DG.RowCount = 0 Then Exit Sub
        If MsgBox(LMessage(6), MsgBoxStyle.Critical + MsgBoxStyle.YesNo, STitle) = MsgBoxResult.Yes Then
            DG.Rows.RemoveAt((DG.CurrentRow.Index))
            DG.Focus()
            Call SumNumbers(1, False)
            Call SumNumbers(2, False)
        End If
    End Sub
    Private Sub CmdFind_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdFind.Click
        Dim Col, Row As Integer
        If DG.RowCount = 0 Then Exit Sub
        SFind = InputBox(LMessage(21), STitle, SFind)
        If SFind <> "" Then
            ' The search starts one cell to the right of the current cell and moves row by row to
            ' the end of the grid, without wrapping to the top. Hidden columns are skipped.
            Col = DG.CurrentCell.ColumnIndex + 1
            For Row = DG.CurrentRow.Index To DG.RowCount - 1
                For Col = Col To DG.ColumnCount - 1
                    If DG.Columns.Item(Col).Visible = False Then GoTo CpaY
                    ' InStr returns the match position. Any non-zero position converts Ok to True.
                    Ok = InStr(DG.Item(Col, Row).FormattedValue, SFind)
                    If Me.Ok = True Then DG.CurrentCell = DG.Item(Col, Row) : DG.Focus() : Exit Sub
CpaY:
                Next
                ' Every row after the first is searched from column 0.
                Col = 0
                Application.DoEvents()
            Next
        End If
    End Sub
    Private Sub CmdCMoney_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdCMoney.Click
        On Error Resume Next
        If MsgBox(LMessage(22), vbQuestion + vbYesNo, STitle) = vbYes Then
            Dim R As Integer
            With DG
                For R = 0 To .RowCount - 1
                    If Users_Check(33) = True Then
                        ' Prices in column 12 are scaled by the ratio between the rate they were
                        ' based on (MSolM) and the new SolM. With Users_Check(33) True, MSolM 2
                        ' and SolM 4, a price of 10 becomes 5. The other mode uses the inverse
                        ' ratio.
                        .Item(12, R).Value = Math.Round(Val(.Item(12, R).Value) * (Me.MSolM / Val(SolM.Text)), Users_Digits)
                    Else
                        .Item(12, R).Value = Math.Round(Val(.Item(12, R).Value) * (Val(SolM.Text) / Me.MSolM), Users_Digits)
                    End If
                    If Users_Check(11) = True Then
                        .Item(13, R).Value = Math.Round(Val(.Item(8, R).Value) * Val(.Item(12, R).Value), Users_Digits)
                    Else
                        .Item(13, R).Value = Math.Round(Val(.Item(9, R).Value) * Val(.Item(12, R).Value), Users_Digits)
                    End If
                    ' Amount, discount and tax are rebuilt from the new price. Tax here always
                    ' uses the added-on formula, whatever the state of Audit.
                    .Item(13, R).Value = Math.Round(Val(.Item(13, R).Value) - (Val(.Item(13, R).Value) * Val(.Item(10, R).Value) / 100), Users_Digits)
                    .Item(14, R).Value = Math.Round(Val(.Item(13, R).Value) * Val(.Item(11, R).Value) / 100, Users_Digits)
                Next
                ' The new rate becomes the base, so clicking again without changing SolM scales by
                ' 1.
                Me.MSolM = Val(SolM.Text)
                Call SumNumbers(1, False)
                Call SumNumbers(2, False)
            End With
        End If
    End Sub
End Class
