' Saves the order, sets control states from permissions, and keeps line and grid totals in step.
' S_Save opens the connection and refreshes totals. It then requires a supplier, checks the order
' number and saves through SS_Save, and Majed updates the buttons before Close_Net. Sum_Qty
' derives one line's quantity, price or amount and then calls SumNumbers, which rebuilds the
' totals, VAT and net from every row. The shared dano flag stops SumNumbers from re-entering
' itself. The toolbar handlers insert, delete, copy, search, rescale prices after a rate change
' and multiply quantities, and most of them finish with SumNumbers.
Partial Public Class FrmSNE16
    Inherits System.Windows.Forms.Form

    Private Sub S_Save(IsRef As Boolean)
        ' Errors are skipped line by line, so Close_Net is still reached after a failed step.
        On Error Resume Next

        Call Open_Net()

        Call SumNumbers()

        ' A NumCode of 0 means no supplier, so saving is refused and Ok is left False.
        If NumCode = 0 Then
            MsgBox("You cannot save, without the supplier entry", vbExclamation, STitle)
            Ok = False
            SCode.Focus()
        Else
            ' An empty order number passes without a check; otherwise Is_Older decides Ok.
            If Trim(NumInv.Text) = "" Then Ok = True Else Call Is_Older()

            If Ok = True Then
                Call SS_Save()

                Call Majed()

                ' MSolM keeps the rate as it was at save time and is the baseline CmdCMoney scales
                ' from.
                If Ok Then MSolM = Val(SolM.Text)

                If Ok Then Is_Save(4) = True

                NumInv.Focus()
            Else
                MsgBox("Order number entry already exists, will be changed automatically, save again !", vbExclamation, STitle)
                ' Read_NumB_Stock_F assigns a new number for the user to save again.
                Call Read_NumB_Stock_F("4", NumB, NumInv.Text)
                NumInv.Focus()
                Ok = False
                If IsRef Then Ref()
            End If
        End If

        Call Close_Net()

    End Sub

    Private Sub Majed()
        On Error Resume Next

        ' Edit lock by date. With Users_Text03 = 3 and SDate on the 1st, DD is the 3rd, so saving
        ' is disabled from the 4th for users without Users_CheckL(0).
        If Users_CheckL(0) = False And New_Edit(4) = True Then
            If Val(Users_Text03) > 0 Then
                Dim DD As Date = SDate.Value
                DD = DateAdd("D", Val(Users_Text03) - 1, DD)
                Dim MyTime As Date = Now
                If MyTime.Date > DD Then New_Edit(4) = False
            End If
        End If

        ' CmdSave and CmdInv follow New_Edit(4) as set above; the other controls follow individual
        ' permissions.
        CmdSave.Enabled = New_Edit(4)
        Audit.Enabled = Users_CheckL(118)
        CmdNew.Enabled = Users_CheckL(113)
        CmdPrint.Enabled = Users_CheckL(115)
        SP.Visible = Users_CheckL(116)
        CmdInv.Enabled = New_Edit(4)

        EditAC.Enabled = Users_CheckL(2)
        Edit_E.Enabled = Users_CheckL(12)
        Move_E.Enabled = Users_CheckL(161)
        MoveAC.Enabled = Users_CheckL(153)

        NumInv.ReadOnly = Not Users_CheckL(0)

        ' Without a saved record, printing and CmdInv stay off whatever the permissions allow.
        If NumRec = 0 Then CmdPrint.Enabled = False

        If NumRec = 0 Then CmdInv.Enabled = False

    End Sub

    Private Sub Sum_Qty(Col As Integer, Row As Integer)
        On Error Resume Next

        With DG
            ' Rows without an item code are skipped entirely, and so is the totals refresh.
            If .Item(2, Row).Value <> "" Then
                ' In the non-Users_Check(11) layout, editing column 7 or 8 sets column 9 = 7 × 8.
                ' Editing column 9 back-computes column 8; for example, 24 / 4 = 6.
                If (Col = 7 Or Col = 8) And Users_Check(11) = False Then
                    .Item(9, Row).Value = Math.Round(Val(.Item(7, Row).Value) * Val(.Item(8, Row).Value), Users_Digits)

                ElseIf Col = 9 And Val(.Item(7, Row).Value) <> 0 And Users_Check(11) = False Then
                    .Item(8, Row).Value = Math.Round(Val(.Item(9, Row).Value) / Val(.Item(7, Row).Value), Users_Digits)

                End If

                ' Entering an amount in column 13 back-computes the price as amount / quantity,
                ' skipping a zero quantity.
                If Col = 13 And Val(.Item(8, Row).Value) <> 0 And Users_Check(11) Then
                    .Item(12, Row).Value = Math.Round(Val(.Item(13, Row).Value) / Val(.Item(8, Row).Value), Users_Digits)

                ElseIf Col = 13 And Val(.Item(9, Row).Value) <> 0 And Users_Check(11) = False Then
                    .Item(12, Row).Value = Math.Round(Val(.Item(13, Row).Value) / Val(.Item(9, Row).Value), Users_Digits)

                Else
                    ' Any other edit recomputes the amount as quantity × price.
                    If Users_Check(11) Then
                        .Item(13, Row).Value = Math.Round(Val(.Item(8, Row).Value) * Val(.Item(12, Row).Value), Users_Digits)
                    Else
                        .Item(13, Row).Value = Math.Round(Val(.Item(9, Row).Value) * Val(.Item(12, Row).Value), Users_Digits)
                    End If

                    ' The column 10 percentage is applied only when its cell is visible. For
                    ' example, 200 with 10 gives 180.
                    If .Item(10, Row).Visible Then
                        .Item(13, Row).Value = Math.Round(Val(.Item(13, Row).Value) - Val(.Item(13, Row).Value) * Val(.Item(10, Row).Value) / 100, Users_Digits)
                    End If

                End If
                Call SumNumbers()
            End If
        End With

    End Sub

    Private Sub SumNumbers()
        On Error Resume Next
        Dim Sub_New As Double = 0

        ' dano is a guard: a nested call returns at once, and the flag is restored at the end.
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
            Dim i As Integer
            For i = 0 To DG.RowCount - 1
                ' Quantity comes from column 8 or 9 by layout; column 7 is summed separately into
                ' Sub_New. Weight is quantity × column 20.
                If Users_Check(11) Then
                    SumNum.Text = Val(SumNum.Text) + Val(DG.Item(8, i).Value)
                    SumKg.Text = Val(SumKg.Text) + Val(DG.Item(8, i).Value) * Val(DG.Item(20, i).Value)
                Else
                    Sub_New = Sub_New + Val(DG.Item(7, i).Value)
                    SumKg.Text = Val(SumKg.Text) + Val(DG.Item(9, i).Value) * Val(DG.Item(20, i).Value)
                    SumNum.Text = Val(SumNum.Text) + Val(DG.Item(9, i).Value)
                End If

                ' Audit checked adds VAT on top of the amount (amount × rate / 100). Unchecked,
                ' VAT is extracted from an inclusive amount. For example, 115 at 15 gives 115 −
                ' 115/1.15 = 15.
                If Audit.Checked = True Then
                    DG.Item(14, i).Value = Math.Round(Val(DG.Item(13, i).Value) * Val(DG.Item(11, i).Value) / 100, Users_Digits)
                Else
                    DG.Item(14, i).Value = Math.Round(Val(DG.Item(13, i).Value) - Val(DG.Item(13, i).Value) / (1 + Val(DG.Item(11, i).Value) / 100), Users_Digits)
                End If

                MVAT = MVAT + Val(DG.Item(14, i).Value)


                Total.Text = Val(Total.Text) + Val(DG.Item(13, i).Value)

                ' Only coded rows are counted, but every row gets a number in its header.
                If DG.Item(2, i).Value <> "" Then SumLines.Text = Val(SumLines.Text) + 1
                DG.Rows(i).HeaderCell.Value = (i + 1).ToString

            Next

            SumKg.Text = Math.Round(Val(SumKg.Text), Users_Digits)

            Total.Text = Math.Round(Val(Total.Text), Users_Digits)
            SumNum.Text = Math.Round(Val(SumNum.Text), Users_Digits)
            ' With column 7 values present, the display becomes, for example, "36 / 3".
            If Sub_New <> 0 Then SumNum.Text = SumNum.Text & " / " & Sub_New

            ' A Discount percentage overwrites SolH; with no percentage, SolH keeps its typed
            ' value.
            If Val(Discount.Text) <> 0 Then SolH.Text = Math.Round(Val(Total.Text) * Val(Discount.Text) / 100, Users_Digits)

            If Val(SolH.Text) <> 0 And Val(Total.Text) <> 0 Then
                ' VAT is scaled to the discounted total. For example, a total of 1000, SolH of 100
                ' and MVAT of 150 give 900 × 150 / 1000 = 135.
                MVAT = Math.Round((Val(Total.Text) - Val(SolH.Text)) * MVAT / Val(Total.Text), Users_Digits)
            Else
                MVAT = Math.Round(MVAT, Users_Digits)
            End If

            ' Without Users_Check(17), no VAT is carried into the net.
            If Users_Check(17) = False Then MVAT = 0

            If Audit.Checked = False Then
                ' Unchecked Audit amounts already include VAT, so it is not added again.
                SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text), Users_Digits)
            Else
                SolNet.Text = Math.Round(Val(Total.Text) + MVAT - Val(SolH.Text), Users_Digits)
            End If

        End If
        dano = True
    End Sub

    Private Sub CmdInsert_Click(sender As Object, e As EventArgs) Handles CmdInsert.Click
        On Error Resume Next
        ' Inserts below the current row and keeps the current column; an empty grid starts at row
        ' 0, column 0.
        If DG.RowCount = 0 Then
            DG.Rows.Insert(0)
            DG.CurrentCell = DG.Rows(0).Cells(0)
        Else
            DG.Rows.Insert(DG.CurrentRow.Index + 1)
            DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(DG.CurrentCell.ColumnIndex)
        End If
    End Sub

    Private Sub CmdCopy_Click(sender As Object, e As EventArgs) Handles CmdCopy.Click
        Cmd_Copy(DG, SDate)
    End Sub

    Private Sub CmdCut_Click(sender As Object, e As EventArgs) Handles CmdCut.Click
        ' Totals are recomputed only when Cmd_Cut reports True.
        If Cmd_Cut(DG, SDate) Then Call SumNumbers()
    End Sub

    Private Sub CmdPast_Click(sender As Object, e As EventArgs) Handles CmdPast.Click
        If Cmd_Past(DG, True) Then Call SumNumbers()
    End Sub

    Private Sub CmdDel_Click(sender As Object, e As EventArgs) Handles CmdDel.Click
        If DG.RowCount = 0 Then
            Exit Sub
        ElseIf MsgBox(LMessage(6), vbCritical + vbYesNo, STitle) = vbYes Then
            DG.Rows.RemoveAt(DG.CurrentRow.Index)
            Call SumNumbers()
            DG.Focus()
        End If
    End Sub

    Private Sub CmdFind_Click(sender As Object, e As EventArgs) Handles CmdFind.Click
        If DG.RowCount = 0 Then Exit Sub

        SFind = InputBox(LMessage(21), STitle, SFind)

        If SFind <> "" Then

            ' The search starts one column right of the current cell and scans forward. It
            ' restarts at column 0 on later rows, skips hidden columns and does not wrap to the
            ' top.
            Dim maxc As Integer = DG.CurrentCell.ColumnIndex + 1
            Dim maxr As Integer = DG.CurrentRow.Index

            Dim i As Integer
            Dim C As Integer
            For i = maxr To DG.RowCount - 1
                For C = maxc To DG.ColumnCount - 1

                    If DG.Columns(C).Visible = False Then Continue For

                    Ok = (InStr(DG.Rows(i).Cells(C).FormattedValue, SFind) <> 0)
                    If Ok = True Then
                        DG.CurrentCell = DG.Rows(i).Cells(C)
                        DG.Rows(i).Cells(C).Selected = True
                        DG.Focus()
                        Exit Sub
                    End If
                Next
                maxc = 0
                Application.DoEvents()
            Next

        End If
    End Sub

    Private Sub CmdCMoney_Click(sender As Object, e As EventArgs) Handles CmdCMoney.Click
        On Error Resume Next

        If MsgBox(LMessage(22), vbQuestion + vbYesNo, STitle) = vbYes Then
            Dim i As Integer
            With DG
                For i = 0 To .RowCount - 1

                    If Users_Check(33) Then
                        ' Users_Check(33) sets the direction. With MSolM 1 and SolM 4, a price of
                        ' 100 becomes 25 when the flag is set and 400 when it is clear.
                        .Item(12, i).Value = Math.Round(Val(.Item(12, i).Value) * (MSolM / Val(SolM.Text)), Users_Digits)
                    Else
                        .Item(12, i).Value = Math.Round(Val(.Item(12, i).Value) * (Val(SolM.Text) / MSolM), Users_Digits)
                    End If

                    If Users_Check(11) Then
                        .Item(13, i).Value = Math.Round(Val(.Item(8, i).Value) * Val(.Item(12, i).Value), Users_Digits)
                    Else
                        .Item(13, i).Value = Math.Round(Val(.Item(9, i).Value) * Val(.Item(12, i).Value), Users_Digits)
                    End If

                    ' Column 10 is applied as a percentage reduction, and VAT is taken on top of
                    ' the reduced amount.
                    .Item(13, i).Value = Math.Round(Val(.Item(13, i).Value) - Val(.Item(13, i).Value) * Val(.Item(10, i).Value) / 100, Users_Digits)
                    .Item(14, i).Value = Math.Round(Val(.Item(13, i).Value) * Val(.Item(11, i).Value) / 100, Users_Digits)
                Next
                ' Resetting the baseline keeps a second click from scaling the prices again.
                MSolM = Val(SolM.Text)
                Call SumNumbers()
            End With
        End If
    End Sub

    Private Sub CmdQty_Click(sender As Object, e As EventArgs) Handles CmdQty.Click
        On Error Resume Next
        If DG.RowCount > 0 Then

            ' The multiplier defaults to 1; zero or non-numeric input cancels.
            j = Val(InputBox(LMessage(23), STitle, 1))
            If j = 0 Then Exit Sub

            Dim i As Integer
            With DG
                For i = 0 To .RowCount - 1

                    ' Only rows with a nonzero quantity in the active layout are scaled.
                    If Val(.Item(8, i).Value) <> 0 And Users_Check(11) Then
                        .Item(8, i).Value = Val(.Item(8, i).Value) * j
                        ' With a price, the amount is recomputed; without one, the price is
                        ' derived from the existing amount.
                        If Val(.Item(12, i).Value) <> 0 Then
                            .Item(13, i).Value = Val(.Item(8, i).Value) * Val(.Item(12, i).Value)

                            .Item(13, i).Value = Math.Round(Val(.Item(13, i).Value) - Val(.Item(13, i).Value) * Val(.Item(10, i).Value) / 100, Users_Digits)

                            .Item(14, i).Value = Math.Round(Val(.Item(13, i).Value) * Val(.Item(11, i).Value) / 100, Users_Digits)
                        Else
                            If Val(.Item(8, i).Value) <> 0 Then
                                .Item(12, i).Value = Math.Round(Val(.Item(13, i).Value) / Val(.Item(8, i).Value), Users_Digits)
                            End If
                        End If

                        ' For a Draft Order with Users_Check(19) set, Add_Free_Item runs for each
                        ' scaled row.
                        If Users_Check(19) = True And NoInv = "Draft Order" Then Add_Free_Item(NumRec, DG, SCode.Text)

                    ElseIf Val(.Item(7, i).Value) <> 0 And Users_Check(11) = False Then
                        .Item(7, i).Value = Val(.Item(7, i).Value) * j

                        .Item(9, i).Value = Math.Round(Val(.Item(7, i).Value) * Val(.Item(8, i).Value), Users_Digits)

                        If Val(.Item(12, i).Value) <> 0 Then
                            .Item(13, i).Value = Val(.Item(9, i).Value) * Val(.Item(12, i).Value)

                            .Item(13, i).Value = Math.Round(Val(.Item(13, i).Value) - Val(.Item(13, i).Value) * Val(.Item(10, i).Value) / 100, Users_Digits)

                            .Item(14, i).Value = Math.Round(Val(.Item(13, i).Value) * Val(.Item(11, i).Value) / 100, Users_Digits)
                        Else
                            If Val(.Item(9, i).Value) <> 0 Then
                                .Item(12, i).Value = Math.Round(Val(.Item(13, i).Value) / Val(.Item(9, i).Value), Users_Digits)
                            End If
                        End If

                        If Users_Check(19) = True And NoInv = "Draft Order" Then Add_Free_Item11(NumRec, DG, SCode.Text)

                    End If

                Next
                ' Totals run once after all rows are scaled.
                Call SumNumbers()
            End With

        End If
    End Sub

End Class
