' Saves the form and keeps its derived figures in step. S_Save recomputes the totals, checks
' NumCode, Is_Older and Is_Paid, asks whether to post, then runs SS_Save, Majed and optionally Ref
' between Open_Net and Close_Net. Line edits go through Sum_Qty, which derives quantity, price or
' line total and then calls SumNumbers for DG's totals (index 1) and DG2's sums (index 2). Ok,
' Send, dano and the saved rate MSolM are form state that these methods share.
Partial Public Class FrmSNA15
    Inherits System.Windows.Forms.Form

#Region " SUM "
    ''' <summary>
    ''' IsRef True also runs Ref(1) and Ref(2) after a successful save. Under On Error Resume Next,
    ''' a failing statement is skipped and the next one runs.
    ''' </summary>
    Private Sub S_Save(ByVal IsRef As Boolean)
        On Error Resume Next
        Open_Net()
        SumNumbers(1, False) : SumNumbers(2, True)

        If NumCode = 0 Then
            MsgBox(LMessage(48), MsgBoxStyle.Exclamation, STitle) : Ok = False : SCode.Focus() : GoTo L
        End If

        ' A blank invoice number always passes; otherwise Ok is whatever it holds after Is_Older.
        If Trim(NumInv.Text) = "" Then : Ok = True : Else : Is_Older() : End If
        If Ok = True Then
            If Users_Check(12) = False And Send = False Then
                ' vbOKCancel + vbAbortRetryIgnore adds up to 3, the Yes/No/Cancel button set.
                ' Without the prompt, i = 7 equals vbNo, so the list is saved unposted.
                If Users_Check(37) = True Then i = MsgBox("هل تريد ترحيل القائمة ؟", vbOKCancel + vbAbortRetryIgnore + vbQuestion, STitle) Else i = 7
                If i = vbCancel Then Ok = False : Close_Net() : Exit Sub
                If i = vbYes Then Send = True Else Send = False
            Else
                Send = True
            End If

            If Ok = True Then
                If Users_Check(15) = True Then Ok = Is_Paid(NoInv, SCode.Text)
                If Ok = True Then
                    ' In a one-line If every statement after Then is conditional. SS_Save and
                    ' Majed therefore always run, but MSolM, Is_Save(19) and the focus move happen
                    ' only while Ok is True. MSolM becomes the base rate that CmdCMoney converts
                    ' from.
                    SS_Save() : Majed() : If Ok Then MSolM = Val(SolM.Text) : Is_Save(19) = True : NumInv.Focus()
                    If IsRef = True And Ok Then Ref(1) : Ref(2)
                End If
            End If
        Else
            MsgBox(LMessage(69), MsgBoxStyle.Exclamation, STitle)
            Read_NumB_Stock_F(NoInv, NumB, NumInv.Text) : NumInv.Focus() : Ok = False
        End If
L:      Close_Net()
    End Sub

    Private Sub Majed()
        On Error Resume Next
        If CPay = -1 Then If Users_EmpChk(40) = False Then New_Edit(19) = False
        If Users_CheckL(0) = False And New_Edit(19) = True And Val(Users_Text03) > 0 Then
            ' Editing closes once Users_Text03 days from SDate have passed. With SDate on day 10
            ' and a value of 3, the last allowed day is 12, and from day 13 New_Edit(19) is False.
            If DateAdd("D", Val(Users_Text03) - 1, SDate.Value) < Now.Date Then New_Edit(19) = False
        End If
        CmdSave.Enabled = New_Edit(19)
        Audit.Enabled = Users_EmpChk(36)
        CmdNew.Enabled = Users_EmpChk(33)
        CmdPrint.Enabled = Users_EmpChk(35)
        CmdBillPrint.Enabled = Users_EmpChk(35)
        SP.Visible = Users_EmpChk(36)
        CmdInv.Enabled = New_Edit(19)
        EditAC.Enabled = Users_EmpChk(12)
        Edit_E.Enabled = Users_CheckL(12)
        Move_E.Enabled = Users_CheckL(161)
        MoveAC.Enabled = Users_CheckL(153)
        NumInv.ReadOnly = Not Users_CheckL(0)
        If NumRec = 0 Then CmdPrint.Enabled = False
    End Sub

    Private Sub Sum_Qty(ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next
        With DG
            If .Item(2, Row).Value = "" Then GoTo L
            ' In layout Users_Check(11) False, editing column 7 or 8 sets column 9 to 7 times 8.
            ' Editing column 9 back-solves column 8 as 9 divided by 7 when 7 is not zero; for
            ' example, 36 / 3 gives 12.
            If (Col = 7 Or Col = 8) And Users_Check(11) = False Then
                .Item(9, Row).Value = Math.Round(Val(.Item(7, Row).Value) * Val(.Item(8, Row).Value), Users_Digits)
            ElseIf Col = 9 And Val(.Item(7, Row).Value) <> 0 And Users_Check(11) = False Then
                .Item(8, Row).Value = Math.Round(Val(.Item(9, Row).Value) / Val(.Item(7, Row).Value), Users_Digits)
            End If

            ' An edited line total in column 13 back-solves the unit price by dividing by the
            ' quantity (column 8 or 9 by layout). With a zero quantity the Else runs instead, and
            ' column 13 is recomputed as quantity times price.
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
                ' When column 10's cell is visible its percentage comes off: 100 with 10 gives 90.
                If .Item(10, Row).Visible = True Then .Item(13, Row).Value = Math.Round(Val(.Item(13, Row).Value) - Val(.Item(13, Row).Value) * Val(.Item(10, Row).Value) / 100, Users_Digits)
            End If
            SumNumbers(1) : SumNumbers(2)
L:      End With
    End Sub

    Private Sub SumNumbers(ByVal Index As Integer, Optional ByVal Sam As Boolean = False)
        On Error Resume Next
        ' dano guards against re-entry. It is False while a run is in progress, so a nested call
        ' returns at once, and it is set True again at the end. A call that returns here also
        ' skips the Balance update.
        If dano = False Then Exit Sub
        dano = False

        Dim Al1 As Integer, Al2 As Integer, DoubleC As Double, H As Double
        If Index = 1 Then
            With DG
                H = 0 : Total.Text = 0 : SumNum.Text = 0 : SumKg.Text = 0 : SolNet.Text = 0 : MVAT = 0 : SumLines.Text = 0

                If .RowCount > 0 Then
                    For Al1 = 0 To .RowCount - 1
                        If Users_Check(11) = True Then
                            SumNum.Text = Val(SumNum.Text) + Val(.Item(8, Al1).Value)  'SumNum
                            SumKg.Text = Val(SumKg.Text) + Val(.Item(8, Al1).Value) * Val(.Item(20, Al1).Value) 'SumKg
                        Else
                            H += Val(.Item(7, Al1).Value)
                            SumKg.Text = Val(SumKg.Text) + Val(.Item(9, Al1).Value) * Val(.Item(20, Al1).Value) 'SumKg
                            SumNum.Text = Val(SumNum.Text) + Val(.Item(9, Al1).Value) 'SumNum
                        End If
                        If Audit.Checked = True Then
                            ' With Audit checked, column 13 is net and tax is added: 100 at 15
                            ' gives 15. Otherwise tax is extracted from an inclusive total: 115 at
                            ' 15 gives 115 - 100 = 15.
                            .Item(14, Al1).Value = Math.Round(Val(.Item(13, Al1).Value) * Val(.Item(11, Al1).Value) / 100, Users_Digits)
                        Else
                            .Item(14, Al1).Value = Math.Round(Val(.Item(13, Al1).Value) - Val(.Item(13, Al1).Value) / (1 + Val(.Item(11, Al1).Value) / 100), Users_Digits)
                        End If
                        MVAT += Val(.Item(14, Al1).Value)
                        Total.Text = Val(Total.Text) + Val(.Item(13, Al1).Value)
                        If .Item(2, Al1).Value <> "" Then SumLines.Text = Val(SumLines.Text) + 1
                        .Rows(Al1).HeaderCell.Value = (Al1 + 1).ToString
                    Next
                    SumKg.Text = Math.Round(Val(SumKg.Text), Users_Digits)
                    Total.Text = Math.Round(Val(Total.Text), Users_Digits)
                    SumNum.Text = Math.Round(Val(SumNum.Text), Users_Digits)
                    If H <> 0 Then SumNum.Text = SumNum.Text & " / " & H
                    ' A percentage Discount sets SolH, so 5 on a total of 200 gives 10. With
                    ' Discount 0, SolH keeps whatever amount it holds.
                    If Val(Discount.Text) <> 0 Then SolH.Text = Math.Round(Val(Total.Text) * Val(Discount.Text) / 100, Users_Digits)
                    If Val(SolH.Text) <> 0 And Val(Total.Text) <> 0 Then
                        ' VAT is scaled to the discounted total: 30 * (200 - 10) / 200 = 28.5.
                        MVAT = Math.Round((Val(Total.Text) - Val(SolH.Text)) * MVAT / Val(Total.Text), Users_Digits)
                    Else
                        MVAT = Math.Round(MVAT, Users_Digits)
                    End If
                    If Users_Check(17) = False Then MVAT = 0
                    If Users_EmpChk(87) = True And Sam = False Then MVAT = 0

                    If Audit.Checked = False Then
                        SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Val(SolOther.Text), Users_Digits)
                    Else
                        SolNet.Text = Math.Round(Val(Total.Text) + MVAT - Val(SolH.Text) + Val(SolOther.Text), Users_Digits)
                    End If
                    If TPay.Text = "نقدي" Then SolD.Text = SolNet.Text
                    Ins_To_Flex2(True)
                End If
            End With
        Else
            Maden = 0 : Daen = 0 : Betwen = 0
            ' A zero or blank SolM becomes 1 so the divisions below never divide by zero.
            If Val(SolM.Text) = 0 Then SolM.Text = 1
            With DG2

                If .RowCount > 0 Then
                    For Al2 = 0 To .RowCount - 1
                        If (Sam = True And .Item(2, Al2).Value <> "") Or Sam = False Then
                            ' Rows with no currency, no code, or the form's currency SMoney use
                            ' SolM and get RMoney in column 8; other rows use their own rate from
                            ' column 7.
                            If .Item(6, Al2).Value = "" Or .Item(2, Al2).Value = "" Or
                            .Item(6, Al2).Value = SMoney.Text Then DoubleC = Val(SolM.Text) : .Item(8, Al2).Value = RMoney.Text Else DoubleC = Val(.Item(7, Al2).Value)
                            ' Users_Check(33) decides whether rates multiply or divide, and the
                            ' sums are converted back by the opposite operation on SolM. When
                            ' multiplying, 50 at rate 4 gives 200, and 200 / SolM 2 gives 100.
                            If Users_Check(33) = True Then Maden += Val(.Item(0, Al2).Value) * DoubleC Else Maden += Val(.Item(0, Al2).Value) / DoubleC
                            If Users_Check(33) = True Then Daen += Val(.Item(1, Al2).Value) * DoubleC Else Daen += Val(.Item(1, Al2).Value) / DoubleC
                        End If
                    Next
                    If Users_Check(33) = True Then Maden = Math.Round(Maden / Val(SolM.Text), Users_Digits) Else Maden = Math.Round(Maden * Val(SolM.Text), Users_Digits)
                    If Users_Check(33) = True Then Daen = Math.Round(Daen / Val(SolM.Text), Users_Digits) Else Daen = Math.Round(Daen * Val(SolM.Text), Users_Digits)
                    Betwen = Math.Round(Math.Abs(Maden - Daen), Users_Digits)
                End If

            End With
        End If
        dano = True : Balance.Text = Math.Round(Val(SolNet.Text) - Val(SolPay.Text), Users_Digits)
    End Sub

    Private Sub CmdInsert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdInsert.Click
        On Error Resume Next
        With DG
            If .RowCount = 0 Then .Rows.Insert(0) : .CurrentCell = .Rows(0).Cells(0) Else .Rows.Insert(.CurrentRow.Index + 1) : .CurrentCell = .Rows(.CurrentRow.Index + 1).Cells(.CurrentCell.ColumnIndex)
        End With
    End Sub

    Private Sub CmdCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCopy.Click
        Cmd_Copy(DG, SDate)
    End Sub

    Private Sub CmdCut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCut.Click
        If Cmd_Cut(DG, SDate) = True Then : SumNumbers(1) : SumNumbers(2) : End If
    End Sub

    Private Sub CmdPast_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdPast.Click
        If Cmd_Past(DG, True) = True Then SumNumbers(1) : SumNumbers(2)
    End Sub

    Private Sub CmdDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdDel.Click
        With DG
            If .RowCount = 0 Then Exit Sub
            If MsgBox(LMessage(6), MsgBoxStyle.YesNo + MsgBoxStyle.Critical, STitle) = vbYes Then
                .Rows.RemoveAt(.CurrentRow.Index) : .Focus() : SumNumbers(1) : SumNumbers(2)
            End If
        End With
    End Sub

    Private Sub CmdFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdFind.Click
        Dim Al As Integer, i As Integer, j As Integer
        With DG
            If .RowCount = 0 Then Exit Sub
            SFind = InputBox(LMessage(21), STitle, SFind)
            If SFind <> "" Then
                ' The search starts one column right of the current cell, skips hidden columns and
                ' runs to the last row without wrapping. Later rows start at column 0.
                Al = .CurrentCell.ColumnIndex + 1
                For i = .CurrentRow.Index To .RowCount - 1
                    For j = Al To .ColumnCount - 1
                        If .Columns(j).Visible = False Then GoTo L
                        ' Any nonzero InStr position converts to True in Ok. The first
                        ' FormattedValue hit is selected and the search ends.
                        Ok = InStr(.Rows(i).Cells(j).FormattedValue, SFind) : If Ok = True Then .CurrentCell = .Rows(i).Cells(j) : .Rows(i).Cells(j).Selected = True : .Focus() : Exit Sub
L:                  Next
                    Al = 0 : System.Windows.Forms.Application.DoEvents()
                Next

            End If
        End With
    End Sub

    Private Sub CmdCMoney_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCMoney.Click
        On Error Resume Next
        If MsgBox(LMessage(22), MsgBoxStyle.YesNo + MsgBoxStyle.Question, STitle) = vbYes Then
            Dim i As Integer
            With DG
                For i = 0 To .RowCount - 1
                    If Users_Check(33) = True Then
                        ' Prices are rescaled from MSolM to the current SolM. With Users_Check(33)
                        ' True, 100 at MSolM 2 and SolM 4 becomes 50; otherwise it becomes 200.
                        .Item(12, i).Value = Math.Round(Val(.Item(12, i).Value) * (MSolM / Val(SolM.Text)), Users_Digits)
                    Else
                        .Item(12, i).Value = Math.Round(Val(.Item(12, i).Value) * (Val(SolM.Text) / MSolM), Users_Digits)
                    End If
                    If Users_Check(11) = True Then
                        .Item(13, i).Value = Math.Round(Val(.Item(8, i).Value) * Val(.Item(12, i).Value), Users_Digits)
                    Else
                        .Item(13, i).Value = Math.Round(Val(.Item(9, i).Value) * Val(.Item(12, i).Value), Users_Digits)
                    End If
                    ' Here column 10's percentage comes off whether or not its cell is visible,
                    ' and column 14 uses the added-tax formula; SumNumbers(1) then recomputes
                    ' column 14 by Audit.
                    .Item(13, i).Value = Math.Round(Val(.Item(13, i).Value) - Val(.Item(13, i).Value) * Val(.Item(10, i).Value) / 100, Users_Digits)
                    .Item(14, i).Value = Math.Round(Val(.Item(13, i).Value) * Val(.Item(11, i).Value) / 100, Users_Digits)
                Next
                ' MSolM moves to the current rate so a second run does not convert the prices
                ' again.
                MSolM = Val(SolM.Text) : SumNumbers(1) : SumNumbers(2)
            End With
        End If
    End Sub

#End Region

End Class
