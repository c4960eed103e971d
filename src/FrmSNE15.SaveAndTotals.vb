' Saving, per-row recalculation and totals for the lines grid DG and the entries grid DG2. S_Save
' runs between Open_Net and Close_Net. It refreshes both totals, checks the customer and document
' number, then calls SS_Save and Majed. Each grid edit (cell change, cut, paste, delete, rate
' change) recomputes the affected line amounts, then calls SumNumbers(1) before SumNumbers(2). The
' calls share form state: Ok carries success from one call to the next, dano stops SumNumbers from
' re-entering itself, and MSolM holds the rate that the line prices currently use.
Partial Public Class FrmSNE15
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' When IsRef is True, Ref(1) and Ref(2) run after a successful save. CmdSave_Click passes True
    ''' and CmdNew_Click passes False.
    ''' </summary>
    Private Sub S_Save(ByVal IsRef As Boolean)
        ' Under On Error Resume Next a failing call does not end the routine, so callers learn the
        ' outcome only from Ok.
        On Error Resume Next
        Call Open_Net()
        ' Both totals are recomputed before the checks. The second call passes True, so only DG2
        ' rows with column 2 filled are counted.
        Call SumNumbers(1, False)
        Call SumNumbers(2, True)
        If NumCode = 0 Then
            MsgBox("You cannot save, without the customer entry", MsgBoxStyle.Exclamation, STitle)
            Ok = 0 : SCode.Focus()
            ' Jumping to Line1 instead of exiting keeps Close_Net paired with the Open_Net above.
            GoTo Line1
        End If
        ' An empty document number lets the save go ahead. Otherwise Ok stays as Is_Older leaves
        ' it, and a false value falls through to the duplicate-number branch at the end.
        If Trim(NumInv.Text) = "" Then
            Ok = 1
        Else
            Call Is_Older()

        End If
        If Ok Then
            ' The confirm prompt appears only when Users_Check(12) is off, Send is False and
            ' Users_Check(37) is on. Without the prompt, i is set to No, so Send stays False.
            If Not Users_Check(12) And Send = False Then
                If Users_Check(37) Then
                    i = MsgBox("Do you want to confirm return list ?", MsgBoxStyle.YesNoCancel + MsgBoxStyle.Question, STitle)
                Else
                    i = MsgBoxResult.No
           
                End If
                If i = MsgBoxResult.Cancel Then
                    Ok = False
                    Call Close_Net()
                    Exit Sub

                Else
                    ' 6 is the value of MsgBoxResult.Yes.
                    If i = 6 Then
                        Send = True
                    Else
                        Send = False
                    End If
                End If
            Else
                Send = True
            End If
            If Ok Then
                ' When Users_Check(15) is set, Is_Paid can cancel the save by returning False.
                If Users_Check(15) Then Ok = Is_Paid(NoInv, SCode.Text)
                If Ok Then
                    Call SS_Save()
                    Call Majed()
                    ' MSolM takes the current SolM only after a successful save. CmdCMoney_Click
                    ' later rescales prices by the ratio between MSolM and a new SolM.
                    If Ok Then MSolM = Val(SolM.Text)
                    If Ok Then Is_Save(19) = True
                    NumInv.Focus()

                    If IsRef And Ok Then
                        Call Ref(1)
                        Call Ref(2)
                    End If

                End If
            End If
        Else
            ' Ok is cleared here, so a caller such as CmdNew_Click does not start a new record
            ' after this path.
            MsgBox("Return List number entry already exists, will be changed automatically, save again !", MsgBoxStyle.Exclamation, STitle)
            Call Read_NumB_Stock_F(NoInv, NumB, NumInv.Text)
            NumInv.Focus() : Ok = 0
        End If
Line1:
        Call Close_Net()
    End Sub

    ''' <summary>
    ''' Enables and disables the form's buttons and fields from permission checks and New_Edit(19),
    ''' and turns editing off when the record falls outside the allowed window.
    ''' </summary>
    Private Sub Majed()
        Dim d As Date
        On Error Resume Next
        ' When CPay is -1 and Users_EmpChk(40) is off, editing is switched off.
        If CPay = -1 And Not Users_EmpChk(40) Then New_Edit(19) = 0
        If Not Users_CheckL(0) And New_Edit(19) And Val(Users_Text03) > 0 Then
            ' The edit window counts days from SDate. If SDate is day 10 and Users_Text03 is 3, d
            ' is day 12, and from day 13 on New_Edit(19) becomes 0.
            d = SDate.Value : d = DateAdd("D", Val(Users_Text03) - 1, d)
            If Now.Date > d Then New_Edit(19) = 0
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
        ' NumRec is 0 after CmdNew_Click resets it, so printing stays off until a record number is
        ' set.
        If NumRec = 0 Then CmdPrint.Enabled = False
    End Sub

    ''' <summary>
    ''' Recomputes row Row after a change in column Col. Rows with an empty column 2 are skipped.
    ''' When Users_Check(11) is on, column 8 is the quantity that multiplies price column 12. When
    ''' it is off, column 9 = column 7 × column 8, and column 9 is the quantity.
    ''' </summary>
    Private Sub Sum_Qty(ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next
        With DG
            If .Item(2, Row).Value <> "" Then
                If (Col = 7 Or Col = 8) And Not Users_Check(11) Then .Item(9, Row).Value = Math.Round(Val(.Item(7, Row).Value) * Val(.Item(8, Row).Value), Users_Digits)
                ' Editing column 9 back-solves column 8, with column 7 checked for zero first. For
                ' example, 50 / 4 gives 12.5.
                If Col = 9 And Val(.Item(7, Row).Value) <> 0 And Not Users_Check(11) Then .Item(8, Row).Value = Math.Round(Val(.Item(9, Row).Value) / Val(.Item(7, Row).Value), Users_Digits)
                ' Editing amount column 13 back-solves price column 12 from the quantity. Any
                ' other column rebuilds column 13 as quantity × price.
                If Col = 13 And Val(.Item(8, Row).Value) <> 0 And Users_Check(11) Then
                    .Item(12, Row).Value = Math.Round(Val(.Item(13, Row).Value) / Val(.Item(8, Row).Value), Users_Digits)
                ElseIf Col = 13 And Val(.Item(9, Row).Value) <> 0 And Not Users_Check(11) Then
                    .Item(12, Row).Value = Math.Round(Val(.Item(13, Row).Value) / Val(.Item(9, Row).Value), Users_Digits)
                Else
                    If Users_Check(11) Then
                        .Item(13, Row).Value = Math.Round(Val(.Item(8, Row).Value) * Val(.Item(12, Row).Value), Users_Digits)
                    Else
                        .Item(13, Row).Value = Math.Round(Val(.Item(9, Row).Value) * Val(.Item(12, Row).Value), Users_Digits)
                    End If
                    ' Column 10 is subtracted as a percentage only when its cell is visible. For
                    ' example, 200 with 5 gives 190.
                    If .Item(10, Row).Visible Then
                        .Item(13, Row).Value = Math.Round(Val(.Item(13, Row).Value) - Val(.Item(13, Row).Value) * Val(.Item(10, Row).Value) / 100, Users_Digits)
                    End If
                End If
                Call SumNumbers(1, False) : Call SumNumbers(2, False)

            End If
        End With
    End Sub

    ''' <summary>
    ''' Index 1 totals the lines grid DG, and any other value totals DG2. dano is set to 0 on entry
    ''' and back to 1 at the end, so calls made while it runs return at once. Balance is recomputed
    ''' in both cases.
    ''' </summary>
    Private Sub SumNumbers(ByVal Index As Integer, ByVal Sam As Boolean)
        Dim x As Double, j As Integer, MPay As Double
        On Error Resume Next
        If dano = 0 Then Exit Sub
        dano = 0
        If Index = 1 Then ' ''  Total Lines
            x = 0 : Total.Text = 0 : SumNum.Text = 0 : SumKg.Text = 0
            SolNet.Text = 0 : MVAT = 0 : SumLines.Text = 0
            If DG.RowCount > 0 Then
                For j = 0 To DG.RowCount - 1
                    ' x sums column 7 only when Users_Check(11) is off. A nonzero x is later
                    ' appended to SumNum as " / x".
                    If Users_Check(11) Then
                        SumNum.Text = Val(SumNum.Text) + Val(DG.Item(8, j).Value)
                        SumKg.Text = Val(SumKg.Text) + Val(DG.Item(8, j).Value) * Val(DG.Item(20, j).Value)
                    Else
                        x = x + Val(DG.Item(7, j).Value) : SumKg.Text = Val(SumKg.Text) + Val(DG.Item(9, j).Value) * Val(DG.Item(20, j).Value)
                        SumNum.Text = Val(SumNum.Text) + Val(DG.Item(9, j).Value)
                    End If
                    ' With Audit checked, tax is added on top as column 13 × column 11 / 100.
                    ' Unchecked, the tax is taken out of the amount: for 115 at 15, 115 − 115/1.15
                    ' = 15.
                    If Audit.Checked Then
                        DG.Item(14, j).Value = Math.Round(Val(DG.Item(13, j).Value) * Val(DG.Item(11, j).Value) / 100, Users_Digits)
                    Else
                        DG.Item(14, j).Value = Math.Round(Val(DG.Item(13, j).Value) - Val(DG.Item(13, j).Value) / (1 + Val(DG.Item(11, j).Value) / 100), Users_Digits)
                    End If
                    MVAT = MVAT + Val(DG.Item(14, j).Value) : Total.Text = Val(Total.Text) + Val(DG.Item(13, j).Value)
                    If DG.Item(2, j).Value <> "" Then SumLines.Text = Val(SumLines.Text) + 1
                    DG.Rows(j).HeaderCell.Value = (j + 1).ToString()
                Next j
                SumKg.Text = Math.Round(Val(SumKg.Text), Users_Digits)
                Total.Text = Math.Round(Val(Total.Text), Users_Digits)
                SumNum.Text = Math.Round(Val(SumNum.Text), Users_Digits)
                If x <> 0 Then SumNum.Text = SumNum.Text & " / " & x
                ' A nonzero Discount resets SolH to that percentage of Total. The tax then shrinks
                ' in proportion: Total 1000, SolH 100 and MVAT 150 give 900 × 150 / 1000 = 135.
                If Val(Discount.Text) <> 0 Then SolH.Text = Math.Round(Val(Total.Text) * Val(Discount.Text) / 100, Users_Digits)
                If Val(SolH.Text) <> 0 And Val(Total.Text) <> 0 Then
                    MVAT = Math.Round(((Val(Total.Text) - Val(SolH.Text)) * MVAT) / Val(Total.Text), Users_Digits)
                Else
                    MVAT = Math.Round(MVAT, Users_Digits)
                End If
                ' The tax is dropped when Users_Check(17) is off, or when Users_EmpChk(87) is on
                ' and Sam is False.
                If Not Users_Check(17) Then MVAT = 0
                If Users_EmpChk(87) And Not Sam Then
                    MVAT = 0
                End If
                ' When Audit is unchecked, the tax is already inside Total and is not added to
                ' SolNet.
                If Audit.Checked = 0 Then
                    SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Val(SolOther.Text), Users_Digits)
                Else
                    SolNet.Text = Math.Round(Val(Total.Text) + MVAT - Val(SolH.Text) + Val(SolOther.Text), Users_Digits)
                End If
                If TPay.Text = "Cash" Then SolD.Text = SolNet.Text
                Call Ins_To_Flex2(True)
            End If
        Else
            MPay = 0 : Maden = 0 : Daen = 0 : Betwen = 0
            ' A zero SolM is replaced by 1, so the divisions below cannot divide by zero.
            If Val(SolM.Text) = 0 Then SolM.Text = 1
            If DG2.RowCount > 0 Then
                For j = 0 To DG2.RowCount - 1
                    ' With Sam True, only rows that have column 2 filled count. With Sam False,
                    ' every row counts.
                    If (Sam And DG2.Item(2, j).Value <> "") Or Not Sam Then
                        ' A row with no currency in column 6, with an empty column 2, or in the
                        ' SMoney currency uses SolM as its rate and gets RMoney in column 8. Any
                        ' other row uses its own rate from column 7.
                        If DG2.Item(6, j).Value = "" Or DG2.Item(2, j).Value = "" Or DG2.Item(6, j).Value = SMoney.Text Then
                            MPay = SolM.Text : DG2.Item(8, j).Value = RMoney.Text
                        Else : MPay = Val(DG2.Item(7, j).Value)
                        End If
                        If Users_Check(33) Then
                            Maden = Maden + Val(DG2.Item(0, j).Value) * MPay
                            Daen = Daen + Val(DG2.Item(1, j).Value) * MPay
                        Else
                            Maden = Maden + Val(DG2.Item(0, j).Value) / MPay
                            Daen = Daen + Val(DG2.Item(1, j).Value) / MPay
                        End If
                    End If
                Next
                ' The loop and this step use opposite operations, chosen by Users_Check(33). With
                ' multiply mode, a row of 100 at rate 2 and SolM 4 gives 200 / 4 = 50.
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
        dano = 1 : Balance.Text = Math.Round(Val(SolNet.Text) - Val(SolPay.Text), Users_Digits)
    End Sub

    Private Sub CmdInsert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdInsert.Click
        On Error Resume Next
        If DG.RowCount = 0 Then
            DG.Rows.Insert(0) : DG.CurrentCell = DG.Rows(0).Cells(0)
        Else
            ' The new row goes below the current row, and the cursor moves into it in the same
            ' column.
            DG.Rows.Insert(DG.CurrentRow.Index + 1) : DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(DG.CurrentCell.ColumnIndex)
        End If
    End Sub

    Private Sub CmdCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCopy.Click
        Call Cmd_Copy(DG, SDate)
    End Sub

    Private Sub CmdCut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCut.Click
        ' The totals are refreshed only when the helper reports that it changed the grid.
        If Cmd_Cut(DG, SDate) Then
            Call SumNumbers(1, False) : Call SumNumbers(2, False)
        End If
    End Sub

    Private Sub CmdPast_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdPast.Click
        If Cmd_Past(DG, 1) Then
            Call SumNumbers(1, False) : Call SumNumbers(2, False)
        End If
    End Sub

    Private Sub CmdDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdDel.Click
        If DG.RowCount = 0 Then Exit Sub
        If MsgBox(LMessage(6), MsgBoxStyle.YesNo + MsgBoxStyle.Critical, STitle) = MsgBoxResult.Yes Then
            DG.Rows.RemoveAt(DG.CurrentRow.Index) : DG.Focus()
            Call SumNumbers(1, False) : Call SumNumbers(2, False)
        End If
    End Sub

    Private Sub CmdFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdFind.Click
        Dim J, i, k As Integer
        If DG.RowCount = 0 Then Exit Sub
        SFind = InputBox(LMessage(21), STitle, SFind)
        If SFind <> "" Then
            ' The search starts in the column after the current cell and continues through later
            ' rows from column 0 (J is reset below). It skips hidden columns, stops at the first
            ' match, and does not wrap back to the top.
            J = DG.CurrentCell.ColumnIndex + 1
            For i = DG.CurrentRow.Index To DG.RowCount - 1
                For k = J To DG.ColumnCount - 1
                    If Not DG.Columns(k).Visible Then Continue For
                    ' Ok receives the InStr position, so any nonzero value means a match was
                    ' found.
                    Ok = InStr(DG.Rows(i).Cells(k).FormattedValue, SFind)
                    If Ok Then
                        DG.CurrentCell = DG.Rows(i).Cells(k)
                        DG.Rows(i).Cells(k).Selected = True
                        DG.Focus()
                        Exit Sub
                    End If
                Next
                J = 0
                Application.DoEvents()
            Next
        End If

    End Sub

    Private Sub CmdCMoney_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCMoney.Click
        Dim j As Integer
        On Error Resume Next
        If MsgBox(LMessage(22), MsgBoxStyle.YesNo + MsgBoxStyle.Question, STitle) = MsgBoxResult.Yes Then
            With DG
                For j = 0 To DG.RowCount - 1
                    If Users_Check(33) Then
                        ' Each price is moved from rate MSolM to the current SolM, and
                        ' Users_Check(33) sets the direction. With MSolM 2 and SolM 4, the price
                        ' is multiplied by 0.5 when the check is on and by 2 when it is off.
                        .Item(12, j).Value = Math.Round(Val(.Item(12, j).Value) * (MSolM / Val(SolM.Text)), Users_Digits)
                    Else
                        .Item(12, j).Value = Math.Round(Val(.Item(12, j).Value) * (Val(SolM.Text) / MSolM), Users_Digits)
                    End If
                    If Users_Check(11) Then
                        .Item(13, j).Value = Math.Round(Val(.Item(8, j).Value) * Val(.Item(12, j).Value), Users_Digits)
                    Else
                        .Item(13, j).Value = Math.Round(Val(.Item(9, j).Value) * Val(.Item(12, j).Value), Users_Digits)
                    End If
                    .Item(13, j).Value = Math.Round(Val(.Item(13, j).Value) - (Val(.Item(13, j).Value) * Val(.Item(10, j).Value) / 100), Users_Digits)
                    .Item(14, j).Value = Math.Round((Val(.Item(13, j).Value) * Val(.Item(11, j).Value)) / 100, Users_Digits)
                Next
                ' MSolM is updated afterwards, so a second click does not rescale the same prices
                ' again.
                MSolM = Val(SolM.Text) : Call SumNumbers(1, False) : Call SumNumbers(2, False)
            End With
        End If
     
    End Sub


End Class
