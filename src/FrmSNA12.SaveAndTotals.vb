' Invoice saving, screen permissions and running totals for the form. Line amounts in DG and the
' entry lines in DG2 feed SumNumbers, which writes the totals, tax, net and balance fields. Grid
' edits, cut, paste, delete and currency changes all recompute through SumNumbers(1) and then
' SumNumbers(2). S_Save recomputes the totals, checks the customer, invoice number, posting choice
' and payment, then calls SS_Save and Majed. Majed enables or disables the buttons from permission
' checks. Shared flags such as Ok, Send and dano carry state between these routines.
Imports MySql.Data.MySqlClient

Partial Public Class FrmSNA12
    Inherits System.Windows.Forms.Form

#Region "Save"
    ''' <summary>
    ''' Every exit path calls Close_Net, including the cancel path, the missing-customer path and
    ''' the error handler, so that it balances the Open_Net call at the start.
    ''' </summary>
    Private Sub S_Save(ByVal IsRef As Boolean)

        ' Err_Pos records the last stage reached, so an error message reads as stage/number :
        ' description, for example 5/13 : Type mismatch.
        Static Err_Pos As String
        On Error GoTo ERR1

        Call Open_Net()

        Call SumNumbers(1, False)
        ' Passing True counts only the DG2 lines whose column 2 is filled.
        Call SumNumbers(2, True)
        If NumCode = 0 Then
            MsgBox("لا تستطيع التخزين والترحيل دون إدخال الزبون", vbExclamation, STitle)
            Ok = False : SCode.Focus() : Call Close_Net() : Exit Sub
        End If
        'التأكد من أسترجاع رقم فاتورة جديد
        If Trim(NumInv.Text) = "" Then Ok = True Else Is_Older()
        ' Ok is True when no invoice number was typed; otherwise Is_Older sets it. False means the
        ' number already exists, which is handled at the end of this method.
        If Ok Then
            Err_Pos = "1"
            ' The posting question is only shown when Users_Check(12) is False and the invoice is
            ' not already marked as sent; otherwise Send is forced to True.
            If Users_Check(12) = False And Send = False Then

                If Users_Check(37) Then
                    Err_Pos = "2"
                    i = MsgBox("هل تريد ترحيل الفاتورة ؟", vbYesNoCancel + vbQuestion, STitle)
                Else
                    ' 7 is the MsgBox No result, so users without permission 37 save without
                    ' posting.
                    i = 7
                End If

                Err_Pos = "3"
                ' MsgBox returns 2 for Cancel, which aborts the save, 6 for Yes, which sets Send,
                ' and anything else clears Send.
                If i = 2 Then
                    Ok = False : Call Close_Net() : Exit Sub

                ElseIf i = 6 Then
                    Send = True
                Else
                    Send = False
                End If
            Else
                Send = True
            End If

            If Ok Then
                'التأكد من السداد
                Err_Pos = "4"

                If Users_Check(15) Then
                    ' With permission 15, Is_Paid decides whether the save may continue.
                    Ok = Is_Paid(NoInv, SCode.Text)
                End If
                If Ok Then
                    Err_Pos = "5"
                    Call SS_Save()
                    Call Majed()
                    Err_Pos = "6"
                    ' Ok is read again after SS_Save, so MSolM and the saved flag are only updated
                    ' when SS_Save left Ok set.
                    If Ok Then MSolM = Val(SolM.Text)
                    If Ok Then Is_Save(10) = True
                    NumInv.Focus()
                    Err_Pos = "7"

                    ' Ref(1) and Ref(2) run only when the caller asked for a refresh and the save
                    ' succeeded.
                    If IsRef And Ok Then
                        Call Ref(1)
                        Call Ref(2)
                    End If
                    Err_Pos = "8"

                End If

            End If
        Else
            Err_Pos = "9"
            MsgBox("رقم الفاتورة المدخل موجود مسبقاً ، سيتم تغييره أوتوماتيكياً ، قم بالحفظ من جديد", vbExclamation, STitle)
            ' Loads a new invoice number into NumInv. Ok is set to False so that callers know
            ' nothing was saved.
            Call Read_NumB_Stock_F("0", NumB, NumInv.Text) : NumInv.Focus()
            Ok = False
        End If
        Call Close_Net()
        Exit Sub
ERR1:
        MsgBox(Err_Pos & "/" & Err.Number & " : " & Err.Description, vbExclamation, STitle)
        Call Close_Net()
    End Sub
#End Region

#Region "Majed"
    ''' <summary>
    ''' Applies the user's permissions to the form's buttons and fields. It first decides in
    ''' New_Edit(10) whether the current invoice may still be saved.
    ''' </summary>
    Private Sub Majed()
        Static Err_Pos As String
        On Error GoTo ERR1

        Err_Pos = "1"
        ' When CPay is -1 and the user lacks permission 70, saving is locked.
        If CPay = -1 And (Users_CheckL(70) = False) Then New_Edit(10) = False
        If Users_CheckL(0) = False And New_Edit(10) = True Then
            Err_Pos = "2"
            If Val(Users_Text03) > 0 Then
                Dim BaseDate As New Date
                Dim Sel As New Date
                BaseDate = SDate.Value
                ' Without permission 0, Users_Text03 sets an edit window in days that counts the
                ' invoice date as day one. An invoice dated day 10 with a value of 3 gives Sel =
                ' day 12, so saving is disabled from day 13 on.
                Sel = DateAdd(DateInterval.Day, Val(Users_Text03) - 1, BaseDate)
                If Now.Date > Sel Then New_Edit(10) = False
            End If
        End If
        Err_Pos = "3"

        CmdSave.Enabled = New_Edit(10)

        Audit.Enabled = Users_CheckL(66)

        CmdNew.Enabled = Users_CheckL(63)
        CmdPrint.Enabled = Users_CheckL(65)
        CmdBillPrint.Enabled = Users_CheckL(65)

        SP.Visible = Users_CheckL(66)

        Err_Pos = "4"
        EditAC.Enabled = Users_EmpChk(12)
        Edit_E.Enabled = Users_CheckL(12)
        Move_E.Enabled = Users_CheckL(161)
        MoveAC.Enabled = Users_CheckL(153)
        NumInv.ReadOnly = Not Users_CheckL(0)
        ' Printing is also blocked while NumRec is 0.
        If NumRec = 0 Then CmdPrint.Enabled = False

        Exit Sub
ERR1:
        MsgBox(Err_Pos & "/" & Err.Number & " : " & Err.Description, vbExclamation, STitle)
    End Sub
#End Region

    ''' <summary>
    ''' Recomputes the linked cells of one DG row after column Col changes, then refreshes all
    ''' totals. Rows with an empty column 2 are ignored. Users_Check(11) selects whether column 8 or
    ''' column 9 is the quantity that prices multiply.
    ''' </summary>
    Private Sub Sum_Qty(ByVal Col As Integer, ByVal Row As Integer)
        Static Err_Pos As String
        On Error GoTo ERR1

        With DG
            If .Item(2, Row).Value <> "" Then

                ' Without option 11, editing column 7 or 8 sets column 9 to column 7 × column 8.
                ' For example, 4 × 2.5 gives 10.
                If (Col = 7 Or Col = 8) And Users_Check(11) = False Then
                    Err_Pos = "1"
                    .Item(9, Row).Value = Math.Round(Val(.Item(7, Row).Value) * Val(.Item(8, Row).Value), Users_Digits)
                Else
                    ' Editing column 9 back-solves column 8 as column 9 ÷ column 7. This is
                    ' skipped when column 7 is zero.
                    If Col = 9 And Val(.Item(7, Row).Value) <> 0 And Users_Check(11) = False Then
                        Err_Pos = "2"
                        .Item(8, Row).Value = Math.Round(Val(.Item(9, Row).Value) / Val(.Item(7, Row).Value), Users_Digits)
                    End If

                End If
                Err_Pos = "3"
                ' Editing the amount in column 13 back-solves the unit price in column 12 by
                ' dividing by the quantity column.
                If Col = 13 And Val(.Item(8, Row).Value) <> 0 And Users_Check(11) Then
                    .Item(12, Row).Value = Math.Round(Val(.Item(13, Row).Value) / Val(.Item(8, Row).Value), Users_Digits)
                Else
                    If Col = 13 And Val(.Item(9, Row).Value) <> 0 And Users_Check(11) = False Then
                        Err_Pos = "4"
                        .Item(12, Row).Value = Math.Round(Val(.Item(13, Row).Value) / Val(.Item(9, Row).Value), Users_Digits)
                    Else
                        ' Any other edit rebuilds the amount as quantity × price. When column 10
                        ' is visible, that column's percentage is then taken off, so 100 with 5
                        ' becomes 95.
                        If Users_Check(11) Then
                            .Item(13, Row).Value = Math.Round(Val(.Item(8, Row).Value) * Val(.Item(12, Row).Value), Users_Digits)
                        Else
                            Err_Pos = "5"
                            .Item(13, Row).Value = Math.Round(Val(.Item(9, Row).Value) * Val(.Item(12, Row).Value), Users_Digits)
                        End If
                        If .Item(10, Row).Visible Then
                            Err_Pos = "6"
                            .Item(13, Row).Value = Math.Round(Val(.Item(13, Row).Value) - ((Val(.Item(13, Row).Value) * Val(.Item(10, Row).Value)) / 100), Users_Digits)
                        End If

                    End If
                End If
                Err_Pos = "7"
                Call SumNumbers(1, False)
                Call SumNumbers(2, False)
            End If
        End With

        Exit Sub
ERR1:
        MsgBox(Err_Pos & "/" & Err.Number & " : " & Err.Description, vbExclamation, STitle)
    End Sub

    ''' <summary>
    ''' Index 1 totals the item grid DG; any other Index totals the entry grid DG2. Sam restricts
    ''' DG2 to lines whose column 2 is filled. Callers run Index 1 before Index 2.
    ''' </summary>
    Private Sub SumNumbers(ByVal Index As Integer, ByVal Sam As Boolean)
        Static R As Integer
        Static TExchB, TSol, TSol2 As Double
        On Error Resume Next

        ' dano works as a gate. A call only proceeds while it is True, it is cleared during the
        ' work and restored at the end, so any call that arrives meanwhile returns without doing
        ' anything.
        If dano = False Then Exit Sub
        dano = False
        If Index = 1 Then

            TExchB = 0
            Total.Text = 0
            SumNum.Text = 0
            SumKg.Text = 0
            SolNet.Text = 0
            MVAT = 0
            SumLines.Text = 0

            If DG.RowCount > 0 Then
                For R = 0 To DG.RowCount - 1

                    ' Option 11 takes quantities from column 8. Otherwise column 9 is used and
                    ' column 7 is added up separately into TExchB. Weight adds quantity × column
                    ' 20.
                    If Users_Check(11) Then
                        SumNum.Text = Val(SumNum.Text) + Val(DG.Item(8, R).Value)
                        SumKg.Text = Val(SumKg.Text) + (Val(DG.Item(8, R).Value) * Val(DG.Item(20, R).Value))
                    Else
                        TExchB = TExchB + Val(DG.Item(7, R).Value)
                        SumKg.Text = Val(SumKg.Text) + (Val(DG.Item(9, R).Value) * Val(DG.Item(20, R).Value))
                        SumNum.Text = Val(SumNum.Text) + Val(DG.Item(9, R).Value)

                    End If

                    ' The tax in column 14 is added on top when Audit is checked: 100 at 15 gives
                    ' 15. Otherwise it is extracted from an amount that already includes it: 115
                    ' at 15 gives 115 − 115/1.15 = 15.
                    If Audit.Checked Then
                        DG.Item(14, R).Value = Math.Round(Val(DG.Item(13, R).Value) * Val(DG.Item(11, R).Value) / 100, Users_Digits)
                    Else
                        DG.Item(14, R).Value = Math.Round(Val(DG.Item(13, R).Value) - (Val(DG.Item(13, R).Value) / (1 + Val(DG.Item(11, R).Value) / 100)), Users_Digits)
                    End If

                    MVAT = MVAT + Val(DG.Item(14, R).Value)
                    Total.Text = Val(Total.Text) + Val(DG.Item(13, R).Value)

                    If DG.Item(2, R).Value <> "" Then SumLines.Text = Val(SumLines.Text) + 1
                    DG.Rows(R).HeaderCell.Value = (R + 1).ToString

                Next
                SumKg.Text = Math.Round(Val(SumKg.Text), Users_Digits)
                Total.Text = Math.Round(Val(Total.Text), Users_Digits)
                SumNum.Text = Math.Round(Val(SumNum.Text), Users_Digits)
                ' A nonzero column 7 total is appended to the quantity text, giving something like
                ' 12 / 3.
                If TExchB <> 0 Then SumNum.Text = SumNum.Text & " / " & TExchB
                ' A nonzero Discount is a percentage of Total, so 200 with 10 sets SolH to 20.
                If Val(Discount.Text) <> 0 Then SolH.Text = Math.Round(Val(Total.Text) * Val(Discount.Text) / 100, Users_Digits)

                'حساب الضريبة
                If Val(SolH.Text) <> 0 And Val(Total.Text) <> 0 Then
                    ' Tax is scaled down in proportion to the discount. With Total 200, SolH 20
                    ' and MVAT 30, the result is 180 × 30 / 200 = 27.
                    MVAT = Math.Round((Val(Total.Text) - Val(SolH.Text)) * MVAT / Val(Total.Text), Users_Digits)
                Else
                    MVAT = Math.Round(MVAT, Users_Digits)

                End If
                If Users_Check(17) = False Then MVAT = 0
                ' Tax is added to the net only when Audit is checked, because in the other mode it
                ' is already inside the line amounts.
                If Audit.Checked = False Then
                    SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Val(SolOther.Text), Users_Digits)

                Else
                    SolNet.Text = Math.Round((Val(Total.Text) + MVAT) - Val(SolH.Text) + Val(SolOther.Text), Users_Digits)
                End If
                ' For a cash payment type, the paid field SolD is set equal to the net.
                If TPay.Text = "نقدي" Then SolD.Text = SolNet.Text

                Call Ins_To_Flex2(True)

            End If
        Else
1:          TSol = 0
            Maden = 0
            Daen = 0
            Betwen = 0

            ' A zero rate in SolM is replaced by 1 so that the divisions below never divide by
            ' zero.
            If Val(SolM.Text) = 0 Then SolM.Text = 1

            If DG2.RowCount > 0 Then
                For R = 0 To DG2.RowCount - 1
                    ' A line uses the header rate SolM when its currency in column 6 is empty or
                    ' matches SMoney, or when column 2 is empty. Otherwise it uses its own rate
                    ' from column 7, falling back to SolM when that is zero.
                    If (Sam And (DG2.Item(2, R).Value <> "")) Or Sam = False Then
                        'المبلغ
                        If (DG2.Item(6, R).Value = "") Or (DG2.Item(2, R).Value = "") Or (DG2.Item(6, R).Value = SMoney.Text) Then
                            TSol2 = SolM.Text
                            DG2.Item(8, R).Value = RMoney.Text
                        Else
                            TSol2 = Val(DG2.Item(7, R).Value)
                            If TSol2 = 0 Then TSol2 = Val(SolM.Text)
                        End If
                        'التعديل
                        If Users_Check(33) Then
                            ' Columns 0 and 1 are converted with the line rate. Option 33
                            ' multiplies by that rate; otherwise it divides.
                            Maden = Maden + (Val(DG2.Item(0, R).Value) * TSol2)
                            Daen = Daen + (Val(DG2.Item(1, R).Value) * TSol2)
                        Else
                            Maden = Maden + (Val(DG2.Item(0, R).Value) / TSol2)
                            Daen = Daen + (Val(DG2.Item(1, R).Value) / TSol2)
                        End If
                    End If
                Next

                'الصافي
                If Users_Check(33) Then
                    'حسب الدوﻻري
                    Maden = Math.Round(Maden / Val(SolM.Text), Users_Digits)
                    ' The conversion is undone with the header rate. For an amount of 100, a line
                    ' rate of 2 and SolM of 4, option 33 gives 100 × 2 / 4 = 50, and without it
                    ' the result is 100 / 2 × 4 = 200.
                    Daen = Math.Round(Daen / Val(SolM.Text), Users_Digits)
                Else
                    'حسب العملة
                    Maden = Math.Round(Maden * Val(SolM.Text), Users_Digits)
                    Daen = Math.Round(Daen * Val(SolM.Text), Users_Digits)
                End If
                ' Betwen holds the absolute gap between the two converted sides.
                Betwen = Math.Round(Math.Abs(Maden - Daen), Users_Digits)

            End If
        End If

        dano = True
        ' The balance is net minus the paid amount, so a net of 500 with 300 paid gives 200. It is
        ' refreshed on every call, even when the grid is empty.
        Balance.Text = Math.Round(Val(SolNet.Text) - Val(SolPay.Text), Users_Digits)

    End Sub
    Private Sub CmdInsert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdInsert.Click
        On Error Resume Next
        If DG.RowCount = 0 Then
            DG.Rows.Insert(0)
            DG.CurrentCell = DG.Rows(0).Cells(0)
        Else
            ' The new row goes below the current one, and the cursor moves to it in the same
            ' column.
            DG.Rows.Insert(DG.CurrentRow.Index + 1)
            DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(DG.CurrentCell.ColumnIndex)
        End If
    End Sub

    Private Sub CmdCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCopy.Click
        Call Cmd_Copy(DG, SDate)
    End Sub
    Private Sub CmdCut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCut.Click
        ' Totals are only recomputed when the cut or paste reports that it changed the grid.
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
        If MsgBox(LMessage(6), MsgBoxStyle.YesNo Or MsgBoxStyle.Critical, STitle) = MsgBoxResult.Yes Then
            DG.Rows.RemoveAt(DG.CurrentRow.Index)
            DG.Focus()
            Call SumNumbers(1, False)
            Call SumNumbers(2, False)
        End If
    End Sub

    ''' <summary>
    ''' Looks for SFind as a substring of the displayed text of visible cells. The search starts
    ''' just right of the current cell, continues row by row to the end of the grid and does not
    ''' wrap around.
    ''' </summary>
    Private Sub CmdFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdFind.Click
        Dim col, i, j As Integer
        If DG.RowCount = 0 Then Exit Sub

        SFind = InputBox(LMessage(21), STitle, SFind)
        If SFind = "" Then Exit Sub

        col = DG.CurrentCell.ColumnIndex + 1

        For i = DG.CurrentRow.Index To DG.RowCount - 1

            For j = col To DG.ColumnCount - 1

                If DG.Columns(j).Visible = False Then GoTo next1

                ' Ok is the form's shared flag and is overwritten by every comparison.
                Ok = (InStr(CStr(DG.Rows.Item(i).Cells(j).FormattedValue), SFind) <> 0)
                If Ok Then
                    DG.CurrentCell = DG.Rows.Item(i).Cells(j)
                    DG.Focus()
                    Exit Sub
                End If
next1:
            Next

            col = 0
            Application.DoEvents()
        Next
    End Sub

    ''' <summary>
    ''' Reprices every DG row after the rate in SolM changes from the last saved rate MSolM, then
    ''' rebuilds the amounts, discounts and tax.
    ''' </summary>
    Private Sub CmdCMoney_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCMoney.Click
        On Error Resume Next
        If MsgBox(LMessage(22), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, STitle) = MsgBoxResult.Yes Then
            Dim j As Integer
            With DG
                For j = 0 To .RowCount - 1
                    ' With price 10, MSolM 2 and SolM 4, option 33 gives 10 × 2 / 4 = 5, and
                    ' without it the result is 10 × 4 / 2 = 20.
                    If Users_Check(33) Then
                        .Item(12, j).Value = Math.Round(Val(.Item(12, j).Value) * (MSolM / Val(SolM.Text)), Users_Digits)
                    Else
                        .Item(12, j).Value = Math.Round(Val(.Item(12, j).Value) * (Val(SolM.Text) / MSolM), Users_Digits)
                    End If
                    If Users_Check(11) Then
                        .Item(13, j).Value = Math.Round(Val(.Item(8, j).Value) * Val(.Item(12, j).Value), Users_Digits)
                    Else
                        .Item(13, j).Value = Math.Round(Val(.Item(9, j).Value) * Val(.Item(12, j).Value), Users_Digits)
                    End If
                    If .Item(10, j).Visible Then .Item(13, j).Value = Math.Round(Val(.Item(13, j).Value) - ((Val(.Item(13, j).Value) * Val(.Item(10, j).Value)) / 100), Users_Digits)
                    ' Tax here always uses the added-on-top formula, whatever the state of Audit;
                    ' the next SumNumbers call recomputes column 14 by the Audit rule.
                    .Item(14, j).Value = Math.Round((Val(.Item(13, j).Value) * Val(.Item(11, j).Value)) / 100, Users_Digits)

                Next
                ' MSolM is updated so that a second click with the same SolM does not reprice the
                ' rows again.
                MSolM = Val(SolM.Text)
                Call SumNumbers(1, False)
                Call SumNumbers(2, False)
            End With
        End If
    End Sub
End Class
