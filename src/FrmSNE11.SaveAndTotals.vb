' Saves the current invoice, sets the enabled state of the commands from user permissions,
' recalculates the cells of a line when one is edited, and totals the item grid DG and the second
' grid DG2 into the summary fields. S_Save recomputes both totals first and then runs the
' customer, number, confirmation and payment checks in order before calling SS_Save and Majed. It
' closes the connection on each exit path. The grid commands (cut, paste, delete, change rate)
' call SumNumbers(1) and then SumNumbers(2) after changing rows. The shared fields Ok, Send, MSolM
' and NumRec carry results between these methods.
Imports ADODB
Partial Public Class FrmSNE11
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Ok reports the outcome to the caller. Ref(1) and Ref(2) run only when IsRef is set and the
    ''' save succeeded.
    ''' </summary>
    Private Sub S_Save(ByVal IsRef As Boolean)
        On Error Resume Next
        Open_Net()
        ' Totals are recomputed so the saved values match the grids. The second call passes
        ' Sam=True, so DG2 rows with an empty column 2 are left out.
        SumNumbers(1, False)
        SumNumbers(2, True)
        If NumCode = 0 Then MsgBox("You cannot save, without the customer entry", MsgBoxStyle.Exclamation, STitle) : Ok = False : SCode.Focus() : Close_Net() : Exit Sub
        ' With a blank number Ok is set directly. Otherwise Is_Older is relied on to set Ok, and a
        ' False result goes to the branch that reports the number as already used.
        If Trim(NumInv.Text) <> "" Then Is_Older() Else Ok = True
        If Ok = True Then
            ' Users without permission 12 choose whether to confirm. The prompt is Yes/No/Cancel.
            ' Without permission 37 the answer is taken as No, so the invoice stays
            ' unconfirmed.
            If Users_Check(12) = False And Send = False Then
                If Users_Check(37) Then
                    i = MsgBox("Do you want to confirm invoice ?", MsgBoxStyle.YesNoCancel + MsgBoxStyle.Question, STitle)
                Else
                    i = MsgBoxResult.No
                End If
                ' Cancel stops without saving. Yes or No is recorded in Send as the confirmation
                ' choice.
                If i = MsgBoxResult.Cancel Then Ok = False : Close_Net() : Exit Sub
                If i = MsgBoxResult.Yes Then Send = True Else Send = False
            Else
                ' Users with permission 12, or an invoice already marked sent, are treated as
                ' confirmed.
                Send = True
            End If
            If Ok Then
                ' With permission 15, the Is_Paid result can block the save.
                If Users_Check(15) Then Ok = Is_Paid(NoInv, SCode.Text)
                If Ok Then
                    SS_Save()
                    Majed()
                    ' MSolM keeps the rate in force at save time. CmdCMoney uses it as the old
                    ' rate when repricing.
                    If Ok Then MSolM = Val(SolM.Text)
                    If Ok Then Is_Save(9) = True
                    NumInv.Focus()
                    If IsRef And Ok Then
                        Ref(1)
                        Ref(2)
                    End If
                End If
            End If
        Else
            MsgBox("Invoice number entry already exists, will be changed automatically, save again !", MsgBoxStyle.Exclamation, STitle)
            ' The current number is passed to Read_NumB_Stock_F, and Ok is then cleared so the
            ' caller sees no save.
            Read_NumB_Stock_F("0", NumB, NumInv.Text)
            NumInv.Focus()
            Ok = False
        End If
        Close_Net()
    End Sub
    ''' <summary>
    ''' Decides through New_Edit(9) whether saving is allowed, then applies the permission flags to
    ''' the command buttons.
    ''' </summary>
    Private Sub Majed()
        On Error Resume Next
        ' An invoice with CPay set is locked unless the user has permission 70.
        If CPay = True And Users_CheckL(70) = False Then New_Edit(9) = False
        ' Users without permission 0 can edit only for Users_Text03 days, counted from SDate and
        ' including that day. For example, with SDate on the 1st and a value of 3, Da is the 3rd,
        ' so from the 4th saving is disabled.
        If Users_CheckL(0) = False And New_Edit(9) And Val(Users_Text03) > 0 Then
            Dim Da As Date = SDate.Value
            Da = DateAdd("D", Val(Users_Text03) - 1, Da)
            If Now.Date > Da Then New_Edit(9) = False
        End If
        CmdSave.Enabled = New_Edit(9)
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
        ' NumRec 0 means no stored record, so printing stays off.
        If NumRec = 0 Then CmdPrint.Enabled = False
    End Sub
    ''' <summary>
    ''' Recalculates the dependent cells of one DG row after column Col changes. Option 11 chooses
    ''' the quantity column: 8 when it is on, 9 when it is off. For example, with option 11 off,
    ''' columns 7=3 and 8=4 give column 9=12.
    ''' </summary>
    Private Sub Sum_Qty(ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next
        With DG
            ' Rows with an empty column 2 are skipped entirely.
            If .Item(2, Row).Value <> "" Then
                If (Col = 7 Or Col = 8) And Users_Check(11) = False Then
                    .Item(9, Row).Value = Math.Round(Val(.Item(7, Row).Value) * Val(.Item(8, Row).Value), Users_Digits)
                Else
                    If Col = 9 And Val(.Item(7, Row).Value) <> 0 And Users_Check(11) = False Then
                        .Item(8, Row).Value = Math.Round(Val(.Item(9, Row).Value) / Val(.Item(7, Row).Value), Users_Digits)
                    End If
                End If
                ' Editing column 13 derives the unit value in column 12 by dividing by the
                ' quantity. Any other edit rebuilds column 13 as quantity times column 12, less
                ' the column 10 percentage when that column is visible. For example, 4 × 2.5 less
                ' 10% gives 9.
                If Col = 13 And Val(.Item(8, Row).Value) <> 0 And Users_Check(11) = True Then
                    .Item(12, Row).Value = Math.Round(Val(.Item(13, Row).Value) / Val(.Item(8, Row).Value), Users_Digits)
                Else
                    If Col = 13 And Val(.Item(9, Row).Value) <> 0 And Users_Check(11) = False Then
                        .Item(12, Row).Value = Math.Round(Val(.Item(13, Row).Value) / Val(.Item(9, Row).Value), Users_Digits)
                    Else
                        If Users_Check(11) Then
                            .Item(13, Row).Value = Math.Round(Val(.Item(8, Row).Value) * Val(.Item(12, Row).Value), Users_Digits)
                        Else
                            .Item(13, Row).Value = Math.Round(Val(.Item(9, Row).Value) * Val(.Item(12, Row).Value), Users_Digits)
                        End If
                        If .Item(10, Row).Visible = True Then .Item(13, Row).Value = Math.Round(Val(.Item(13, Row).Value) - Val(.Item(13, Row).Value) * Val(.Item(10, Row).Value) / 100, Users_Digits)
                    End If
                End If
                ' Option 19 adds free items, using the routine that matches the option 11 mode.
                If Users_Check(19) And Val(.Item(8, Row).Value) > 0 And Col = 8 And Users_Check(11) = True Then
                    Add_Free_Item(NumRec, DG, SCode.Text)
                Else
                    If Users_Check(19) And (Col = 7 Or Col = 8 Or Col = 9) And (Val(.Item(7, Row).Value) > 0 Or Val(.Item(9, Row).Value) > 0) And Users_Check(11) = False Then
                        Add_Free_Item11(NumRec, DG, SCode.Text)
                    End If
                End If
                SumNumbers(1, False)
                SumNumbers(2, False)
            End If
        End With
    End Sub
    ''' <summary>
    ''' Index 1 totals DG and any other value totals DG2. Balance is refreshed at the end in both
    ''' cases.
    ''' </summary>
    Private Sub SumNumbers(ByVal Index As Integer, ByVal Sam As Boolean)
        On Error Resume Next
        ' dano works as a re-entry guard. It stays False while totals run, so cell changes made
        ' here return at once, and it is reset to True at the end.
        If dano = 0 Then Exit Sub
        dano = False
        Dim I1, I2 As Integer
        Dim Dr, Gr As Double
        If Index = 1 Then
            Dr = 0 : Total.Text = 0 : SumNum.Text = 0 : SumKg.Text = 0 : SolNet.Text = 0 : MVAT = 0 : SumLines.Text = 0
            If DG.RowCount > 0 Then
                For I1 = 0 To DG.RowCount - 1
                    ' With option 11 off, column 9 is the count and column 7 is summed separately
                    ' in Dr, which is shown as "SumNum / Dr", for example "12 / 3".
                    If Users_Check(11) Then
                        SumNum.Text = Val(SumNum.Text) + Val(DG.Item(8, I1).Value)
                        SumKg.Text = Val(SumKg.Text) + Val(DG.Item(8, I1).Value) * Val(DG.Item(20, I1).Value)
                    Else
                        Dr = Dr + Val(DG.Item(7, I1).Value)
                        SumKg.Text = Val(SumKg.Text) + Val(DG.Item(9, I1).Value) * Val(DG.Item(20, I1).Value)
                        SumNum.Text = Val(SumNum.Text) + Val(DG.Item(9, I1).Value)
                    End If
                    ' With Audit checked, tax is added on top, so 100 at 15% gives 15. Otherwise
                    ' tax is taken out of an inclusive amount, so 115 at 15% gives 115 - 100 = 15.
                    If Audit.Checked Then DG.Item(14, I1).Value = Math.Round(Val(DG.Item(13, I1).Value) * Val(DG.Item(11, I1).Value) / 100, Users_Digits) _
                    Else DG.Item(14, I1).Value = Math.Round(Val(DG.Item(13, I1).Value) - Val(DG.Item(13, I1).Value) / (1 + Val(DG.Item(11, I1).Value) / 100), Users_Digits)
                    MVAT = MVAT + Val(DG.Item(14, I1).Value)
                    Total.Text = Val(Total.Text) + Val(DG.Item(13, I1).Value)
                    If DG.Item(2, I1).Value <> "" Then SumLines.Text = Val(SumLines.Text) + 1
                    ' Row headers are renumbered from 1 on every pass.
                    DG.Rows(I1).HeaderCell.Value = CStr(I1 + 1)
                Next
                SumKg.Text = Math.Round(Val(SumKg.Text), Users_Digits)
                Total.Text = Math.Round(Val(Total.Text), Users_Digits)
                SumNum.Text = Math.Round(Val(SumNum.Text), Users_Digits)
                If Dr <> 0 Then SumNum.Text = SumNum.Text & " / " & Dr
                If Val(Discount.Text) <> 0 Then SolH.Text = Math.Round(Val(Total.Text) * Val(Discount.Text) / 100, Users_Digits)
                ' After a discount, tax is scaled to the discounted share. For example, Total 200,
                ' SolH 20 and MVAT 30 give 180 × 30 / 200 = 27.
                If Val(SolH.Text) <> 0 And Val(Total.Text) <> 0 Then MVAT = Math.Round(((Val(Total.Text) - Val(SolH.Text)) * MVAT) / Val(Total.Text), Users_Digits) _
                Else MVAT = Math.Round(MVAT, Users_Digits)
                If Users_Check(17) = False Then MVAT = 0
                ' Without Audit, tax is already inside Total, so it is not added again.
                If Audit.Checked = False Then SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Val(SolOther.Text), Users_Digits) _
                Else SolNet.Text = Math.Round(Val(Total.Text) + MVAT - Val(SolH.Text) + Val(SolOther.Text), Users_Digits)
                If TPay.Text = "Cash" Then SolD.Text = SolNet.Text
                Ins_To_Flex2(1)
            End If
        Else
            Gr = 0 : Maden = 0 : Daen = 0 : Betwen = 0
            ' A zero rate is replaced by 1, so the divisions below never divide by zero.
            If Val(SolM.Text) = 0 Then SolM.Text = 1
            If DG2.RowCount > 0 Then
                For I1 = 0 To DG2.RowCount - 1
                    ' Because And binds tighter than Or, Sam=True counts only rows with column 2
                    ' filled, while Sam=False counts every row.
                    If Sam = True And DG2.Item(2, I1).Value <> "" Or Sam = False Then
                        ' Rows in the SMoney currency, or with a blank currency or column 2, use
                        ' the SolM rate and receive RMoney. Other rows use their own rate from
                        ' column 7, falling back to SolM when it is zero.
                        If DG2.Item(6, I1).Value = "" Or DG2.Item(2, I1).Value = "" Or DG2.Item(6, I1).Value = SMoney.Text Then
                            Gr = SolM.Text
                            DG2.Item(8, I1).Value = RMoney.Text
                        Else
                            Gr = Val(DG2.Item(7, I1).Value)
                            If Gr = 0 Then Gr = Val(SolM.Text)
                        End If
                        ' Option 33 chooses between multiplying and dividing by the rate. For
                        ' example, with option 33 off, 100 at a row rate of 4 and SolM 2 gives 100
                        ' / 4 × 2 = 50.
                        If Users_Check(33) = True Then
                            Maden = Maden + Val(DG2.Item(0, I1).Value) * Gr
                            Daen = Daen + Val(DG2.Item(1, I1).Value) * Gr
                        Else
                            Maden = Maden + Val(DG2.Item(0, I1).Value) / Gr
                            Daen = Daen + Val(DG2.Item(1, I1).Value) / Gr
                        End If
                    End If
                Next
                If Users_Check(33) = True Then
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
        Balance.Text = Math.Round(Val(SolNet.Text) - Val(SolPay.Text), Users_Digits)
    End Sub
    Private Sub CmdInsert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdInsert.Click
        On Error Resume Next
        ' Inserts a blank row after the current one, or row 0 when the grid is empty, and moves
        ' into it, keeping the current column.
        If DG.RowCount = 0 Then DG.Rows.Insert(0) : DG.CurrentCell = DG.Rows(0).Cells(0) _
        Else DG.Rows.Insert(DG.CurrentRow.Index + 1) : DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(DG.CurrentCell.ColumnIndex)
    End Sub
    Private Sub CmdCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCopy.Click
        Cmd_Copy(DG, SDate)
    End Sub
    Private Sub CmdCut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCut.Click
        ' Totals are recomputed only when Cmd_Cut or Cmd_Past reports a change.
        If Cmd_Cut(DG, SDate) Then
            SumNumbers(1, False)
            SumNumbers(2, False)
        End If
    End Sub
    Private Sub CmdPast_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdPast.Click
        If Cmd_Past(DG, True) Then
            SumNumbers(1, False)
            SumNumbers(2, False)
        End If
    End Sub
    Private Sub CmdDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdDel.Click
        If DG.RowCount = 0 Then Exit Sub
        If MsgBox(LMessage(6), MsgBoxStyle.YesNo + MsgBoxStyle.Critical, STitle) = MsgBoxResult.Yes Then
            DG.Rows.RemoveAt(DG.CurrentRow.Index)
            DG.Focus()
            SumNumbers(1, False)
            SumNumbers(2, False)
        End If
    End Sub
    ''' <summary>
    ''' The search starts one column right of the current cell, resets to column 0 on later rows,
    ''' checks only visible columns, and matches substrings of the displayed text. It does not wrap
    ''' back to earlier rows.
    ''' </summary>
    Private Sub CmdFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdFind.Click
        If DG.RowCount = 0 Then Exit Sub
        SFind = InputBox(LMessage(21), STitle, SFind)
        If SFind <> "" Then
            Dim I, Ir, u, h As Integer
            I = DG.CurrentCell.ColumnIndex + 1
            For u = DG.CurrentRow.Index To DG.RowCount - 1
                For h = I To DG.ColumnCount - 1
                    If DG.Columns(h).Visible = True Then
                        Ok = InStr(CStr(DG.Rows(u).Cells(h).FormattedValue), SFind) <> 0
                        If Ok = True Then
                            DG.CurrentCell = DG.Rows(u).Cells(h)
                            DG.Focus()
                            Exit Sub
                        End If
                    End If
                Next
                I = 0
                Application.DoEvents()
            Next
        End If
    End Sub
    ''' <summary>
    ''' Rescales column 12 from the old rate MSolM to the current SolM. For example, with option 33
    ''' off, MSolM 2, SolM 3 and a price of 10 give 15. Column 14 here always uses the added-on tax
    ''' formula.
    ''' </summary>
    Private Sub CmdCMoney_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCMoney.Click
        On Error Resume Next
        If MsgBox(LMessage(22), MsgBoxStyle.YesNo + MsgBoxStyle.Question, STitle) = MsgBoxResult.Yes Then
            Dim I As Integer
            With DG
                For I = 0 To .RowCount - 1
                    If Users_Check(33) Then
                        .Item(12, I).Value = Math.Round(Val(.Item(12, I).Value) * (MSolM / Val(SolM.Text)), Users_Digits)
                    Else
                        .Item(12, I).Value = Math.Round(Val(.Item(12, I).Value) * (Val(SolM.Text) / MSolM), Users_Digits)
                    End If
                    If Users_Check(11) Then .Item(13, I).Value = Math.Round(Val(.Item(8, I).Value) * Val(.Item(12, I).Value), Users_Digits) _
                    Else .Item(13, I).Value = Math.Round(Val(.Item(9, I).Value) * Val(.Item(12, I).Value), Users_Digits)
                    If .Item(10, I).Visible = True Then .Item(13, I).Value = Math.Round(Val(.Item(13, I).Value) - Val(.Item(13, I).Value) * Val(.Item(10, I).Value) / 100, Users_Digits)
                    .Item(14, I).Value = Math.Round(Val(.Item(13, I).Value) * Val(.Item(11, I).Value) / 100, Users_Digits)
                Next
                ' Storing the new rate makes a repeated click scale by a ratio of 1.
                MSolM = Val(SolM.Text)
                SumNumbers(1, False)
                SumNumbers(2, False)
            End With
        End If
    End Sub
End Class
