' Keeps the delivery-note totals in step with the item grid DG and the entry grid DG2, and saves
' the record. Cell edits, row insert, cut, paste and delete, and rate changes rewrite per-row
' columns and then call SumNumbers(1, ...) for the item totals followed by SumNumbers(2, ...) for
' the entry balances. S_Save recomputes both totals, checks the customer and the note number, and
' may ask about confirming delivery. It then calls SS_Save and Majed, which resets the button
' states. Form-level fields such as Ok, Send, MSolM, MVAT and the dano guard carry state between
' these methods and the toolbar handlers.
Partial Public Class FrmSNE13
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Opens the connection and closes it again on every exit path below, so any new early return
    ''' must call Close_Net too. Callers read the result from Ok: CmdNew_Click only clears the form
    ''' while it is still True.
    ''' </summary>
    Private Sub S_Save(ByVal IsRef As Boolean)
        'On Error Resume Next
        Open_Net()
        ' Both totals are recomputed before checking anything. The entry pass runs with Sam True,
        ' so only DG2 rows with a value in column 2 are counted.
        Call SumNumbers(1, False)
        Call SumNumbers(2, True)
        If NumCode = 0 Then
            MsgBox("You cannot save, without the customer entry", MsgBoxStyle.Exclamation, STitle)
            Ok = False
            SCode.Focus()
            Close_Net()
            Exit Sub
        End If
        ' A blank note number skips the duplicate check. Otherwise the Ok tested below is whatever
        ' Is_Older leaves in it, and False lands in the final Else, which renumbers instead of
        ' saving.
        If Trim(NumInv.Text) = "" Then
            Ok = True
        Else
            Call Is_Older()
        End If
        If Ok Then
            ' The confirmation question only comes up when Users_Check(12) is off and Send is
            ' still False; every other case sets Send to True.
            If Users_Check(12) = False And Send = False Then
                If Users_Check(37) = True Then
                    i = MsgBox("Do you want to confirm delivery note ?", MsgBoxStyle.Question + MsgBoxStyle.YesNoCancel, STitle)
                Else
                    ' 7 is neither Cancel nor Yes, so without Users_Check(37) the note is saved
                    ' with Send False and no prompt is shown.
                    i = 7
                End If
                If i = MsgBoxResult.Cancel Then
                    Ok = False
                    Close_Net()
                    Exit Sub
                End If
                If i = MsgBoxResult.Yes Then
                    Send = True
                Else
                    Send = False
                End If
            Else
                Send = True
            End If
            If Ok Then
                ' With Users_Check(15) set, Is_Paid can stop the save by returning False.
                If Users_Check(15) Then Ok = Is_Paid(NoInv, SCode.Text)
                If Ok Then
                    Call SS_Save()
                    Call Majed()

                    ' MSolM becomes the base rate that CmdCMoney_Click compares with SolM when the
                    ' rate is changed later.
                    If Ok Then MSolM = Val(SolM.Text) 'المبلغ قبل الحفظ
                    If Ok Then Is_Save(11) = True
                    NumInv.Focus()
                    ' Ref(1) and Ref(2) only run on the Save button path; CmdNew_Click passes
                    ' False.
                    If IsRef And Ok Then
                        Call Ref(1)
                        Call Ref(2)
                    End If
                End If
            End If
        Else
            MsgBox("Delivery note number entry already exists, will be changed automatically, save again !", MsgBoxStyle.Exclamation, STitle)
            ' After renumbering, Ok stays False so the caller does not treat this attempt as a
            ' save; the user has to press Save again.
            Call Read_NumB_Stock_F(NoInv, NumB, NumInv.Text)
            NumInv.Focus()
            Ok = False
        End If
        Close_Net()
    End Sub
    ''' <summary>
    ''' Sets which buttons are usable from New_Edit(11) and the permission flags. This method can
    ''' only switch New_Edit(11) off, never on.
    ''' </summary>
    Private Sub Majed()
        'On Error Resume Next
        If CPay = -1 And Users_CheckL(80) = False Then New_Edit(11) = False
        ' With Users_Text03 = 3 and SDate on day D, the note stays editable through D+2 and is
        ' locked from D+3. Users with Users_CheckL(0) set skip this limit.
        If Users_CheckL(0) = False And New_Edit(11) = True Then
            If Val(Users_Text03) > 0 Then
                Dim Day As Date = SDate.Value
                Day = DateAdd("D", Val(Users_Text03) - 1, Day)
                If Now.Date > Day Then New_Edit(11) = False
            End If
        End If

        ' Save and CmdInv both follow New_Edit(11), so locking a note disables both.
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

        NumInv.ReadOnly = (Not Users_CheckL(0))

        ' NumRec 0 is the state CmdNew_Click sets for a new note, so printing is off whatever
        ' Users_CheckL(75) says.
        If NumRec = 0 Then
            CmdPrint.Enabled = False
        End If

    End Sub
    ''' <summary>
    ''' Recalculates the edited row after a change in column Col, then both totals. Rows with an
    ''' empty column 2 are left alone. With Users_Check(11) off, columns 7 and 8 multiply into 9,
    ''' and editing 9 divides back into 8: 3 and 4 give 12, and changing 9 to 20 sets 8 to 6.67 at
    ''' two digits.
    ''' </summary>
    Private Sub Sum_Qty(ByVal Col As Integer, ByVal Row As Integer)
        'On Error Resume Next
        With DG
            If .Item(2, Row).Value <> "" Then
                If (Col = 7 Or Col = 8) And Users_Check(11) = False Then
                    .Item(9, Row).Value = Math.Round(Val(.Item(7, Row).Value) * Val(.Item(8, Row).Value), CInt(Users_Digits))
                Else
                    If Col = 9 And Val(.Item(7, Row).Value) <> 0 And Users_Check(11) = False Then
                        .Item(8, Row).Value = Math.Round(Val(.Item(9, Row).Value) / Val(.Item(7, Row).Value), CInt(Users_Digits))
                    End If
                End If
                ' Editing column 13 back-solves column 12 by dividing by column 8 (Users_Check(11)
                ' on) or column 9 (off). Any other edit, or a zero divisor, recomputes 13 as that
                ' column times column 12.
                If Col = 13 And Val(.Item(8, Row).Value) <> 0 And Users_Check(11) = True Then
                    .Item(12, Row).Value = Math.Round(Val(.Item(13, Row).Value) / Val(.Item(8, Row).Value), CInt(Users_Digits))
                Else
                    If Col = 13 And Val(.Item(9, Row).Value) <> 0 And Users_Check(11) = False Then
                        .Item(12, Row).Value = Math.Round(Val(.Item(13, Row).Value) / Val(.Item(9, Row).Value), CInt(Users_Digits))
                    Else
                        If Users_Check(11) Then
                            .Item(13, Row).Value = Math.Round(Val(.Item(8, Row).Value) * Val(.Item(12, Row).Value), CInt(Users_Digits))
                        Else
                            .Item(13, Row).Value = Math.Round(Val(.Item(9, Row).Value) * Val(.Item(12, Row).Value), CInt(Users_Digits))
                        End If
                        ' A visible column 10 cuts column 13 by that percentage: 12 × 5 = 60 with
                        ' 10 becomes 54.
                        If .Item(10, Row).Visible = True Then .Item(13, Row).Value = Math.Round(Val(.Item(13, Row).Value) - Val(.Item(13, Row).Value) * Val(.Item(10, Row).Value) / 100, CInt(Users_Digits))
                    End If
                End If
                ' Free-item helpers only run with Users_Check(19). The Users_Check(11) variant
                ' reacts to column 8; the other reacts to columns 7 to 9 once 7 or 9 is positive.
                If Users_Check(19) And Val(.Item(8, Row).Value) > 0 And Col = 8 And Users_Check(11) Then
                    Call Add_Free_Item(NumRec, DG, SCode.Text)
                Else
                    If Users_Check(19) And (Col = 7 Or Col = 8 Or Col = 9) Then
                        If (Val(.Item(7, Row).Value) > 0 Or Val(.Item(9, Row).Value) > 0) And Users_Check(11) = False Then
                            Call Add_Free_Item11(NumRec, DG, SCode.Text)
                        End If
                    End If
                End If
                Call SumNumbers(1, False)
                Call SumNumbers(2, False)
            End If
        End With
    End Sub
    ''' <summary>
    ''' Index 1 totals DG into Total, SumNum, SumKg, SumLines, MVAT and SolNet; any other Index
    ''' totals DG2 into Maden, Daen and Betwen. Sam limits the entry pass to rows with column 2
    ''' filled, and in the item pass it keeps MVAT when Users_EmpChk(87) would zero it.
    ''' </summary>
    Private Sub SumNumbers(ByVal Index As Integer, ByVal Sam As Boolean)
        'On Error Resume Next
        If dano = False Then Exit Sub
        dano = False 'لمنع الدخول للحساب عند الوقوف على الحالة
        If Index = 1 Then 'الأصناف
            Dim SumK As Double = 0 'عدد الوحدات
            Total.Text = 0
            SumNum.Text = 0
            SumKg.Text = 0
            SolNet.Text = 0
            MVAT = 0
            SumLines.Text = 0

            If DG.RowCount > 0 Then
                ' Row headers are renumbered from 1 on every pass, so inserts and deletes leave no
                ' gaps.
                For i As Integer = 0 To DG.RowCount - 1
                    If Users_Check(11) Then
                        SumNum.Text = Val(SumNum.Text) + Val(DG.Item(8, i).Value)
                        SumKg.Text = Val(SumKg.Text) + (Val(DG.Item(8, i).Value) * Val(DG.Item(20, i).Value))
                    Else
                        SumK += Val(DG.Item(7, i).Value)
                        SumKg.Text = Val(SumKg.Text) + (Val(DG.Item(9, i).Value) * Val(DG.Item(20, i).Value))
                        SumNum.Text = Val(SumNum.Text) + Val(DG.Item(9, i).Value)
                    End If
                    ' Column 14 is the tax on column 13 at the column 11 rate. It is added on top
                    ' when Audit is checked (100 at 15 gives 15) and taken out of an inclusive
                    ' amount otherwise (115 at 15 gives 115 − 100 = 15).
                    If Audit.Checked = True Then
                        DG.Item(14, i).Value = Math.Round(Val(DG.Item(13, i).Value) * Val(DG.Item(11, i).Value) / 100, CInt(Users_Digits))
                    Else
                        DG.Item(14, i).Value = Math.Round(Val(DG.Item(13, i).Value) - (Val(DG.Item(13, i).Value) / (1 + Val(DG.Item(11, i).Value) / 100)), CInt(Users_Digits))
                    End If
                    MVAT += (Val(DG.Item(14, i).Value))
                    Total.Text = Val(Total.Text) + Val(DG.Item(13, i).Value)
                    If DG.Item(2, i).Value <> "" Then SumLines.Text = Val(SumLines.Text) + 1
                    DG.Rows(i).HeaderCell.Value = (i + 1).ToString
                Next
                SumKg.Text = Math.Round(Val(SumKg.Text), CInt(Users_Digits))
                Total.Text = Math.Round(Val(Total.Text), CInt(Users_Digits))
                SumNum.Text = Math.Round(Val(SumNum.Text), CInt(Users_Digits))
                ' SumK only grows with Users_Check(11) off. For example, column 9 values 10 and 5
                ' with column 7 values 2 and 3 show "15 / 5".
                If SumK <> 0 Then SumNum.Text &= " / " & SumK
                ' A zero Discount leaves SolH as it was; 10 on a Total of 200 sets SolH to 20.
                If Val(Discount.Text) <> 0 Then SolH.Text = Math.Round((Val(Total.Text) * Val(Discount.Text) / 100), CInt(Users_Digits))
                ' The tax is scaled by the share of Total left after SolH: tax 30, Total 200 and
                ' SolH 20 give 30 × 180 / 200 = 27.
                If Val(SolH.Text) <> 0 And Val(Total.Text) <> 0 Then
                    MVAT = Math.Round((Val(Total.Text) - Val(SolH.Text)) * MVAT / Val(Total.Text), CInt(Users_Digits))
                Else
                    MVAT = Math.Round(MVAT, CInt(Users_Digits))
                End If
                If Users_Check(17) = False Then MVAT = 0
                If Users_EmpChk(87) = True And Sam = False Then MVAT = 0

                ' With Audit unchecked, line amounts already include the tax, so MVAT is not added
                ' again.
                If Audit.Checked = False Then
                    SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Val(SolOther.Text), CInt(Users_Digits))
                Else
                    SolNet.Text = Math.Round(Val(Total.Text) + MVAT - Val(SolH.Text) + Val(SolOther.Text), CInt(Users_Digits))
                End If

                If TPay.Text = "Cash" Then SolD.Text = SolNet.Text
                Call Ins_To_Flex2(True)
            End If
        Else
            Dim NMoney1 As Double = 0
            Maden = 0 : Daen = 0 : Betwen = 0
            ' A zero rate is replaced by 1 so the divisions below never divide by zero.
            If Val(SolM.Text) = 0 Then SolM.Text = 1
            If DG2.RowCount > 0 Then
                For i As Integer = 0 To DG2.RowCount - 1
                    If (Sam = True And DG2.Item(2, i).Value <> "") Or Sam = False Then
                        ' Rows with an empty column 6 or column 2, or with column 6 equal to
                        ' SMoney, use SolM as the rate and get RMoney in column 8; other rows use
                        ' their column 7 rate.
                        If DG2.Item(6, i).Value = "" Or DG2.Item(2, i).Value = "" Or DG2.Item(6, i).Value = SMoney.Text Then
                            NMoney1 = SolM.Text
                            DG2.Item(8, i).Value = RMoney.Text
                        Else : NMoney1 = Val(DG2.Item(7, i).Value)
                        End If
                        ' Users_Check(33) chooses between multiplying and dividing by the rate,
                        ' and the opposite operation on SolM converts back. Rate 2, amount 100 and
                        ' SolM 4 give 100 × 2 / 4 = 50.
                        If Users_Check(33) Then
                            Maden += Val(DG2.Item(0, i).Value) * NMoney1
                            Daen += Val(DG2.Item(1, i).Value) * NMoney1
                        Else
                            If NMoney1 = 0 Then NMoney1 = 1
                            Maden += Val(DG2.Item(0, i).Value) / NMoney1
                            Daen += Val(DG2.Item(1, i).Value) / NMoney1
                        End If
                    End If
                Next
                If Users_Check(33) Then
                    Maden = Math.Round(Maden / Val(SolM.Text), CInt(Users_Digits))
                    Daen = Math.Round(Daen / Val(SolM.Text), CInt(Users_Digits))
                Else
                    Maden = Math.Round(Maden * Val(SolM.Text), CInt(Users_Digits))
                    Daen = Math.Round(Daen * Val(SolM.Text), CInt(Users_Digits))
                End If

                ' Betwen is the unsigned difference, so it does not record which side is larger.
                Betwen = Math.Round(Math.Abs(Maden - Daen), CInt(Users_Digits))
            End If
        End If
        dano = True 'لتسمح بالدخول للحساب
        Balance.Text = Math.Round(Val(SolNet.Text) - Val(SolPay.Text), CInt(Users_Digits))

    End Sub
    ''' <summary>
    ''' The new row goes below the current one and the cursor stays in the same column; an empty
    ''' grid gets its row at 0.
    ''' </summary>
    Private Sub CmdInsert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdInsert.Click
        'On Error Resume Next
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
        Dim Y As Boolean
        ' Totals are only recomputed when Cmd_Cut returns True.
        Y = Cmd_Cut(DG, SDate)
        If Y Then
            Call SumNumbers(1, False)
            Call SumNumbers(2, False)
        End If
    End Sub
    Private Sub CmdPast_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdPast.Click
        Dim Y As Boolean
        Y = Cmd_Past(DG, True)
        If Y Then
            Call SumNumbers(1, False)
            Call SumNumbers(2, False)
        End If
    End Sub
    Private Sub CmdDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdDel.Click
        If DG.RowCount = 0 Then Exit Sub
        If MsgBox(LMessage(6), MsgBoxStyle.Critical + MsgBoxStyle.YesNo, STitle) = vbYes Then
            DG.Rows.RemoveAt(DG.CurrentRow.Index)
            DG.Focus()
            Call SumNumbers(1, False)
            Call SumNumbers(2, False)
        End If
    End Sub
    Private Sub CmdFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdFind.Click
        If DG.RowCount = 0 Then Exit Sub
        Dim i1, j1, i As Integer

        ' The last search text is kept in SFind and offered as the default. The scan starts one
        ' column right of the current cell, then covers later rows from column 0 and skips hidden
        ' columns. It does not wrap to the top, and it leaves the shared Ok set to the last
        ' comparison.
        SFind = InputBox(LMessage(21), STitle, SFind)
        If SFind <> "" Then
            i1 = DG.CurrentCell.ColumnIndex + 1
            For j1 = DG.CurrentRow.Index To DG.RowCount - 1
                For i = i1 To DG.ColumnCount - 1
                    If DG.Columns(i).Visible = False Then GoTo NextI
                    Ok = InStr(DG.Rows(j1).Cells(i).FormattedValue, SFind) <> 0
                    If Ok Then
                        DG.CurrentCell = DG.Rows(j1).Cells(i)
                        DG.Focus()
                        Exit Sub
                    End If
NextI:          Next
                i1 = 0 : Application.DoEvents()
            Next
        End If
    End Sub
    ''' <summary>
    ''' Rescales column 12 of every row from the old rate MSolM to the current SolM, then rebuilds
    ''' 13 and 14. With Users_Check(33) set, MSolM 2 and SolM 4 turn 10 into 5; otherwise they turn
    ''' it into 20. MSolM is then updated so a second click does not apply the change twice.
    ''' </summary>
    Private Sub CmdCMoney_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCMoney.Click
        'On Error Resume Next
        If MsgBox(LMessage(22), MsgBoxStyle.YesNo + MsgBoxStyle.Question, STitle) = MsgBoxResult.Yes Then
            With DG
                For i As Integer = 0 To .RowCount - 1
                    If Users_Check(33) Then
                        .Item(12, i).Value = Math.Round(Val(.Item(12, i).Value) * (MSolM / Val(SolM.Text)), CInt(Users_Digits))
                    Else
                        .Item(12, i).Value = Math.Round(Val(.Item(12, i).Value) * (Val(SolM.Text) / MSolM), CInt(Users_Digits))
                    End If
                    If Users_Check(11) Then
                        .Item(13, i).Value = Math.Round(Val(.Item(8, i).Value) * Val(.Item(12, i).Value), CInt(Users_Digits))
                    Else
                        .Item(13, i).Value = Math.Round(Val(.Item(9, i).Value) * Val(.Item(12, i).Value), CInt(Users_Digits))
                    End If
                    .Item(13, i).Value = Math.Round(Val(.Item(13, i).Value) - Val(.Item(13, i).Value) * Val(.Item(10, i).Value) / 100, CInt(Users_Digits))
                    .Item(14, i).Value = Math.Round(Val(.Item(13, i).Value) * Val(.Item(11, i).Value) / 100, CInt(Users_Digits))

                Next
                MSolM = Val(SolM.Text) 'المبلغ بعد التغيير
                Call SumNumbers(1, False)
                Call SumNumbers(2, False)
            End With
        End If
    End Sub
End Class
