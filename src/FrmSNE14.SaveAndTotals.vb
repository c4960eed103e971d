' Saves the entry note and keeps its totals in step with the two grids: DG holds the item lines
' and DG2 the payment/accounting lines. S_Save opens the connection, recomputes both totals, and
' checks the supplier and the note number. It asks whether to confirm the note, then calls
' SS_Save, Majed and Ref, closing the connection on each exit path it takes. Cell edits go through
' Sum_Qty, which fixes one row and then calls SumNumbers. The edit buttons call SumNumbers(1, …)
' and SumNumbers(2, …) directly. SumNumbers clears the shared dano flag while it runs, so a nested
' call during its own grid writes returns at once.
Partial Public Class FrmSNE14
    Inherits System.Windows.Forms.Form

    Private Sub S_Save(ByVal IsRef As Boolean)
        On Error Resume Next

        Call Open_Net()
        ' SumNumbers(2, True) counts only payment rows whose column 2 is filled, so blank rows are
        ' excluded at save time.
        Call SumNumbers(1, False)
        Call SumNumbers(2, True)

        If NumCode = 0 Then
            MsgBox("You cannot save, without the supplier entry", MsgBoxStyle.Exclamation, STitle)
            Ok = False : SCode.Focus() : Call Close_Net() : Exit Sub
        End If

        ' A blank number skips the duplicate check; otherwise Is_Older sets Ok.
        If Trim(NumInv.Text) = "" Then Ok = True Else Call Is_Older()

        If Ok Then
            If Not Users_Check(12) And Not Send Then
                If Users_Check(37) Then
                    ' MsgBox returns 6 for Yes, 7 for No and 2 for Cancel. With no prompt, i = 7
                    ' is treated as No.
                    i = MsgBox("Do you want to confirm entry note ?", MsgBoxStyle.YesNoCancel + MsgBoxStyle.Question, STitle)
                Else
                    i = 7
                End If
                If i = 2 Then Ok = False : Call Close_Net() : Exit Sub
                If i = 6 Then Send = True Else Send = False
            Else
                ' When Users_Check(12) is set or the note is already confirmed, it stays confirmed
                ' without asking.
                Send = True
            End If

            If Ok Then
                If Users_Check(15) Then Ok = Is_Paid(NoInv, SCode.Text)
                If Ok Then
                    Call SS_Save() : Call Majed()
                    ' Stores the saved rate in MSolM, the baseline that CmdCMoney_Click converts
                    ' prices from.
                    If Ok Then MSolM = Val(SolM.Text) : Is_Save(13) = True : NumInv.Focus()
                    If IsRef And Ok Then Call Ref(1) : Call Ref(2)
                End If
            End If
        Else
            MsgBox("Entry note number entry already exists, will be changed automatically, save again !", MsgBoxStyle.Exclamation, STitle)
            ' Reads a replacement number into NumInv; the user must save again.
            Call Read_NumB_Stock_F(NoInv, NumB, NumInv.Text)
            NumInv.Focus() : Ok = False
        End If
        Call Close_Net()
    End Sub

    Private Sub Majed()
        On Error Resume Next

        ' Turns editing off when CPay is -1 without permission 60.
        If CPay = -1 And Not Users_CheckL(60) Then New_Edit(13) = False
        If Not Users_CheckL(0) And New_Edit(13) And Val(Users_Text03) > 0 Then
            ' Users_Text03 is an editing window in days counted from the document date. A date on
            ' day 10 with a value of 3 gives day 12, so from day 13 saving is disabled.
            Dim TmpDate As Date = DateAdd("D", Val(Users_Text03) - 1, SDate.Value)
            If Now.Date > TmpDate Then New_Edit(13) = False
        End If

        CmdSave.Enabled = New_Edit(13) : Audit.Enabled = Users_CheckL(56)
        CmdNew.Enabled = Users_CheckL(53) : CmdPrint.Enabled = Users_CheckL(55)
        SP.Visible = Users_CheckL(56) : EditAC.Enabled = Users_CheckL(2)
        Edit_E.Enabled = Users_CheckL(12) : Move_E.Enabled = Users_CheckL(161)
        MoveAC.Enabled = Users_CheckL(153) : NumInv.ReadOnly = Not Users_CheckL(0)

        If NumRec = 0 Then CmdPrint.Enabled = False
    End Sub

    Private Sub Sum_Qty(ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next

        With DG
            ' Only rows with column 2 filled are recalculated. With Users_Check(11) set, quantity
            ' is column 8; otherwise it is column 9 (column 7 × column 8), and editing column 9
            ' back-computes column 8.
            If .Item(2, Row).Value <> "" Then
                If (Col = 7 Or Col = 8) And Not Users_Check(11) Then .Item(9, Row).Value = Math.Round(Val(.Item(7, Row).Value) * Val(.Item(8, Row).Value), Users_Digits) _
                Else If Col = 9 And Val(.Item(7, Row).Value) <> 0 And Not Users_Check(11) Then .Item(8, Row).Value = Math.Round(Val(.Item(9, Row).Value) / Val(.Item(7, Row).Value), Users_Digits)
                ' Editing the amount (column 13) back-computes the unit price in column 12 from
                ' the quantity. If the quantity is zero, the Else branch recomputes the amount
                ' from quantity × price instead.
                If Col = 13 And Val(.Item(8, Row).Value) <> 0 And Users_Check(11) Then
                    .Item(12, Row).Value = Math.Round(Val(.Item(13, Row).Value) / Val(.Item(8, Row).Value), Users_Digits)
                ElseIf Col = 13 And Val(.Item(9, Row).Value) <> 0 And Not Users_Check(11) Then
                    .Item(12, Row).Value = Math.Round(Val(.Item(13, Row).Value) / Val(.Item(9, Row).Value), Users_Digits)
                Else
                    If Users_Check(11) Then .Item(13, Row).Value = Math.Round(Val(.Item(8, Row).Value) * Val(.Item(12, Row).Value), Users_Digits) _
                    Else .Item(13, Row).Value = Math.Round(Val(.Item(9, Row).Value) * Val(.Item(12, Row).Value), Users_Digits)
                    ' Applies the line discount percentage in column 10 when that column is shown.
                    ' For example, 4 × 2.5 = 10 with 10% becomes 9.
                    If .Item(10, Row).Visible Then .Item(13, Row).Value = Math.Round(Val(.Item(13, Row).Value) - Val(.Item(13, Row).Value) * Val(.Item(10, Row).Value) / 100, Users_Digits)
                End If
                Call SumNumbers(1, False) : Call SumNumbers(2, False)
            End If
        End With
    End Sub

    Private Sub SumNumbers(ByVal Index As Integer, ByVal Sam As Boolean)
        On Error Resume Next
        ' Guard flag against re-entry. It is restored only at the end, so Balance is also skipped
        ' when the guard returns early.
        If Not dano Then Exit Sub
        dano = False

        If Index = 1 Then
            Dim TmpNo As Double = 0
            Total.Text = 0 : SumNum.Text = 0 : SumKg.Text = 0 : SolNet.Text = 0 : MVAT = 0 : SumLines.Text = 0
            If DG.RowCount > 0 Then
                For i As Integer = 0 To DG.RowCount - 1
                    If Users_Check(11) Then
                        SumNum.Text = Val(SumNum.Text) + Val(DG.Item(8, i).Value) : SumKg.Text = Val(SumKg.Text) + Val(DG.Item(8, i).Value) * Val(DG.Item(20, i).Value)
                    Else
                        TmpNo += Val(DG.Item(7, i).Value)
                        SumKg.Text = Val(SumKg.Text) + Val(DG.Item(9, i).Value) * Val(DG.Item(20, i).Value)
                        SumNum.Text = Val(SumNum.Text) + Val(DG.Item(9, i).Value)
                    End If

                    ' With Audit checked, VAT is added on top (amount × rate / 100). Otherwise it
                    ' is extracted from a tax-inclusive amount: 115 at 15% gives 115 − 100 = 15.
                    If Audit.Checked Then DG.Item(14, i).Value = Math.Round(Val(DG.Item(13, i).Value) * Val(DG.Item(11, i).Value) / 100, Users_Digits) _
                    Else DG.Item(14, i).Value = Math.Round(Val(DG.Item(13, i).Value) - (Val(DG.Item(13, i).Value) / (1 + Val(DG.Item(11, i).Value) / 100)), Users_Digits)
                    MVAT = MVAT + Val(DG.Item(14, i).Value) : Total.Text = Val(Total.Text) + Val(DG.Item(13, i).Value)
                    If DG.Item(2, i).Value <> "" Then SumLines.Text = Val(SumLines.Text) + 1
                    DG.Rows(i).HeaderCell.Value = (i + 1).ToString
                Next
                SumKg.Text = Math.Round(Val(SumKg.Text), Users_Digits) : Total.Text = Math.Round(Val(Total.Text), Users_Digits)
                SumNum.Text = Math.Round(Val(SumNum.Text), Users_Digits)
                ' Shows the second count when present, e.g. "9 / 4".
                If TmpNo <> 0 Then SumNum.Text = SumNum.Text & " / " & CStr(TmpNo)

                If Val(Discount.Text) <> 0 Then SolH.Text = Math.Round(Val(Total.Text) * Val(Discount.Text) / 100, Users_Digits)

                If Val(SolH.Text) <> 0 And Val(Total.Text) <> 0 Then
                    ' Scales VAT by the share left after the header discount. With a total of
                    ' 1000, a discount of 100 and VAT of 150, VAT becomes 135.
                    MVAT = Math.Round((Val(Total.Text) - Val(SolH.Text)) * (MVAT) / Val(Total.Text), Users_Digits)
                Else
                    MVAT = Math.Round(MVAT, Users_Digits)
                End If

                If Not Users_Check(17) Then MVAT = 0
                If Users_EmpChk(87) Then MVAT = 0

                ' Without Audit the VAT is already inside Total, so it is added only in the Audit
                ' case.
                If Not Audit.Checked Then SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Val(SolOther.Text), Users_Digits) _
                Else SolNet.Text = Math.Round(Val(Total.Text) + MVAT - Val(SolH.Text) + Val(SolOther.Text), Users_Digits)
                ' A cash note is paid in full, so the paid amount follows the net.
                If TPay.Text = "Cash" Then SolD.Text = SolNet.Text
                Call Ins_To_Flex2(True)
            End If
        Else
            Dim TmpRate As Double = 0 : Maden = 0 : Daen = 0 : Betwen = 0
            ' A zero rate is replaced by 1 to avoid dividing by zero below.
            If Val(SolM.Text) = 0 Then SolM.Text = 1
            If DG2.RowCount > 0 Then
                For i As Integer = 0 To DG2.RowCount - 1
                    If (Sam And DG2.Item(2, i).Value <> "") Or Not Sam Then
                        ' Rows with no currency, no account, or the base currency SMoney use the
                        ' document rate SolM and are labelled RMoney. Other rows use their own
                        ' rate in column 7.
                        If DG2.Item(6, i).Value = "" Or DG2.Item(2, i).Value = "" Or DG2.Item(6, i).Value = SMoney.Text Then TmpRate = CDbl(SolM.Text) : DG2.Item(8, i).Value = RMoney.Text _
                        Else TmpRate = Val(DG2.Item(7, i).Value)
                        ' Users_Check(33) flips the rate direction. In that mode 100 at row rate 3
                        ' with SolM 1.5 gives 100 × 3 / 1.5 = 200; otherwise amounts are divided
                        ' by the row rate and multiplied by SolM.
                        If Users_Check(33) Then Maden = Maden + Val(DG2.Item(0, i).Value) * TmpRate : Daen = Daen + Val(DG2.Item(1, i).Value) * TmpRate _
                        Else Maden = Maden + Val(DG2.Item(0, i).Value) / TmpRate : Daen = Daen + Val(DG2.Item(1, i).Value) / TmpRate
                    End If
                Next
                If Users_Check(33) Then Maden = Math.Round(Maden / Val(SolM.Text), Users_Digits) : Daen = Math.Round(Daen / Val(SolM.Text), Users_Digits) _
                Else Maden = Math.Round(Maden * Val(SolM.Text), Users_Digits) : Daen = Math.Round(Daen * Val(SolM.Text), Users_Digits)
                Betwen = Math.Round(Math.Abs(Maden - Daen), Users_Digits)
            End If
        End If
        dano = True
        Balance.Text = Math.Round(Val(SolNet.Text) - Val(SolPay.Text), Users_Digits)
    End Sub

    Private Sub CmdInsert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdInsert.Click
        On Error Resume Next
        ' An empty grid gets its first row; otherwise a row is inserted after the current one and
        ' the cursor keeps its column.
        If DG.RowCount = 0 Then DG.Rows.Insert(DG.RowCount) : DG.CurrentCell = DG.Rows(0).Cells(0) _
            Else DG.Rows.Insert(DG.CurrentRow.Index + 1) : DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(DG.CurrentCell.ColumnIndex)
    End Sub

    Private Sub CmdCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCopy.Click
        Call Cmd_Copy(DG, SDate)
    End Sub

    Private Sub CmdCut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCut.Click
        ' Totals are recomputed only when the helper reports success.
        If Cmd_Cut(DG, SDate) Then Call SumNumbers(1, False) : Call SumNumbers(2, False)
    End Sub

    Private Sub CmdPast_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdPast.Click
        If Cmd_Past(DG, True) Then Call SumNumbers(1, False) : Call SumNumbers(2, False)
    End Sub

    Private Sub CmdDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdDel.Click
        If DG.RowCount = 0 Then Exit Sub
        If MsgBox(LMessage(6), MsgBoxStyle.YesNo + MsgBoxStyle.Critical, STitle) = vbYes Then
            DG.Rows.RemoveAt(DG.CurrentRow.Index) : DG.Focus() : Call SumNumbers(1, False) : Call SumNumbers(2, False)
        End If
    End Sub

    Private Sub CmdFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdFind.Click
        If DG.RowCount = 0 Then Exit Sub
        SFind = InputBox(LMessage(21), STitle, SFind)
        If SFind = "" Then Exit Sub
        ' The search starts in the cell right of the current one, resets to column 0 for later
        ' rows, skips hidden columns and does not wrap to earlier rows. DoEvents runs once per
        ' row.
        Dim tCol As Integer = DG.CurrentCell.ColumnIndex + 1
        For i As Integer = DG.CurrentRow.Index To DG.RowCount - 1
            For j As Integer = tCol To DG.ColumnCount - 1
                If DG.Columns(j).Visible = False Then Continue For
                ' InStr returns a position, so any non-zero result sets Ok and stops at that cell.
                Ok = InStr(DG.Rows(i).Cells(j).FormattedValue, SFind) : If Ok Then DG.CurrentCell = DG.Rows(i).Cells(j) : DG.Rows(i).Cells(j).Selected = True : DG.Focus() : Exit Sub
            Next : tCol = 0
            Application.DoEvents()
        Next
    End Sub

    Private Sub CmdCMoney_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCMoney.Click
        On Error Resume Next
        If MsgBox(LMessage(22), MsgBoxStyle.YesNo + MsgBoxStyle.Question, STitle) <> vbYes Then Exit Sub
        With DG
            For i As Integer = 0 To .RowCount - 1
                ' Converts each unit price from the old rate MSolM to the current SolM. Outside
                ' mode 33, a price of 10 with MSolM 1 and SolM 2 becomes 20.
                If Users_Check(33) Then .Item(12, i).Value = Math.Round(Val(.Item(12, i).Value) * (MSolM / Val(SolM.Text)), Users_Digits) _
                Else .Item(12, i).Value = Math.Round(Val(.Item(12, i).Value) * (Val(SolM.Text) / MSolM), Users_Digits)
                If Users_Check(11) Then .Item(13, i).Value = Math.Round(Val(.Item(8, i).Value) * Val(.Item(12, i).Value), Users_Digits) _
                Else .Item(13, i).Value = Math.Round(Val(.Item(9, i).Value) * Val(.Item(12, i).Value), Users_Digits)
                ' The amount is rebuilt from the new price, then the discount and an on-top tax
                ' are applied; SumNumbers then rewrites column 14 according to Audit.
                .Item(13, i).Value = Math.Round(Val(.Item(13, i).Value) - (Val(.Item(13, i).Value) * Val(.Item(10, i).Value) / 100), Users_Digits)
                .Item(14, i).Value = Math.Round(Val(.Item(13, i).Value) * Val(.Item(11, i).Value) / 100, Users_Digits)
            Next : MSolM = Val(SolM.Text) : Call SumNumbers(1, False) : Call SumNumbers(2, False)
        End With
    End Sub
End Class
