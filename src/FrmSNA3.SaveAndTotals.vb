' Handles saving, permission-driven button states, per-row amount arithmetic and footer totals for
' a card that holds three item grids, DG1 to DG3. Row edits go through Sum_Qty, which recomputes a
' row's derived cells and then calls SumNumbers for that grid; the insert, cut, paste and delete
' handlers call SumNumbers directly. S_Save recomputes all three totals, checks the card with
' Is_Older, resolves the Send flag, then calls SS_Save and Majed, and only on success marks the
' save and optionally reloads the grids. The form-level flags Ok, Send and dano, and the shared
' counter i, are read and written across these methods, so changing the order of calls changes the
' outcome.
Partial Public Class FrmSNA3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Saves the card after an optional posting prompt. After a save that worked, IsRef also refreshes the three grids
    ''' through Ref.
    ''' </summary>
    Private Sub S_Save(ByVal IsRef As Boolean)
        ' Errors are skipped rather than raised, so each later step still runs; Ok is the only
        ' success signal the callers and the following steps look at.
        On Error Resume Next
        ' Paired with the Close_Net calls at the end and on the Cancel exit, so every path out of
        ' this method after this point closes the connection again.
        Call Open_Net()
        ' Totals are refreshed before saving so the footer fields reflect the grid rows as they
        ' stand now.
        Call SumNumbers(1)
        Call SumNumbers(2)
        Call SumNumbers(3)
        ' A blank card number needs no age check and is accepted directly; otherwise Is_Older
        ' decides, and the code below reads Ok afterwards.
        If Trim(NumInv.Text) = "" Then
            Ok = True
        Else
            Call Is_Older()
        End If
        If Ok = True Then
            ' The posting question is only considered when Users_Check(12) is off, Send is not
            ' already set and NoInv does not hold the literal compared here; in every other case
            ' Send is forced to True.
            If Users_Check(12) = False And Send = False And NoInv.Text <> "نموذج صنع" Then
                If Users_Check(37) = True Then
                    i = MsgBox("هل تريد ترحيل البطاقة ؟", MsgBoxStyle.OkCancel + MsgBoxStyle.Exclamation, STitle)
                Else
                    ' 7 is MsgBoxResult.No, so without Users_Check(37) no box is shown and the
                    ' Else branch below sets Send to False, as if the user had declined.
                    i = 7
                End If
                ' Cancel aborts the whole save: Ok is cleared and the connection is closed before
                ' leaving, because the final Close_Net below is not reached.
                If i = MsgBoxResult.Cancel Then
                    Ok = False
                    Call Close_Net()
                    Exit Sub
                ElseIf i = MsgBoxResult.Ok Then
                    Send = True
                Else
                    Send = False
                End If
            Else
                Send = True
            End If
            If Ok = True Then
                ' Majed runs after SS_Save so button states are recomputed from the values the
                ' save left behind, such as New_Edit(15) and NumRec.
                Call SS_Save()
                Call Majed()  'تعديل العناصرة المسموح بها
                ' Is_Save(15) is set only when Ok is still True after SS_Save and Majed have run.
                If Ok Then Is_Save(15) = True
                NumInv.Focus()
                ' The three grids are reloaded only on request and only after a save that left Ok
                ' True.
                If IsRef = True And Ok Then
                    Call Ref(1)
                    Call Ref(2)
                    Call Ref(3)
                End If
            End If
        Else
            MsgBox(LMessage(49), MsgBoxStyle.Exclamation, STitle)
            ' When the card is refused, its stored data is read back through Read_NumB_Stock_F for
            ' the same NoInv and NumInv, and Ok is cleared so callers see the failure.
            Call Read_NumB_Stock_F(NoInv.Text, NumB, NumInv.Text)
            NumInv.Focus()
            Ok = False
        End If
        Call Close_Net()
    End Sub

    ''' <summary>
    ''' Sets the enabled and visible state of the card's buttons and fields from user permissions,
    ''' the edit window and whether a record exists.
    ''' </summary>
    Private Sub Majed()
        On Error Resume Next
        ' With CPay set, editing is disabled unless Users_CheckL(90) allows it.
        If CPay = True And Users_CheckL(90) = False Then New_Edit(15) = False
        If Users_CheckL(0) = False And New_Edit(15) = True Then
            ' Users_Text03 is a count of days during which the card stays editable, counted from
            ' SDate inclusive; zero or a non-numeric value turns this limit off.
            If Val(Users_Text03) > 0 Then
                Dim dtp As System.DateTime = SDate.Value
                ' Example: SDate on day 1 with Users_Text03 = 3 gives day 3, so editing is still
                ' allowed on day 3 and disabled from day 4, because Now.Date at midnight of day 4
                ' is later than day 3 at any time of day.
                dtp = DateAdd("D", Val(Users_Text03) - 1, dtp)
                If Now.Date > dtp Then New_Edit(15) = False
            End If
        End If
        CmdMaster.Enabled = True
        CmdSave.Enabled = New_Edit(15)
        Audit.Enabled = Users_CheckL(86)
        CmdNew.Enabled = Users_CheckL(83)
        CmdMake.Enabled = Users_CheckL(83)
        CmdPrint.Enabled = Users_CheckL(85)
        SP.Visible = Users_CheckL(86)
        Edit_E.Enabled = Users_Check(12)
        Move_E.Enabled = Users_CheckL(161)
        NumInv.ReadOnly = Not Users_CheckL(0)
        ' With NumRec at 0 there is nothing to print, and CmdMaster stays enabled only when NoInv
        ' holds the literal compared on the next line.
        If NumRec = 0 Then CmdPrint.Enabled = False
        If NoInv.Text <> "تصحيح" And NumRec = 0 Then CmdMaster.Enabled = False
    End Sub

    ''' <summary>
    ''' Recomputes the derived cells of one row after column Col changes, in grid Index (1 to 3),
    ''' then refreshes that grid's totals; the three branches are identical except for the grid they
    ''' use.
    ''' </summary>
    Private Sub Sum_Qty(ByVal Index As Integer,
                         ByVal Col As Integer,
                         ByVal Row As Integer)
        On Error Resume Next
        ' Rows with an empty column 2 are skipped entirely, so neither cells nor totals change for
        ' them.
        If Index = 1 Then
            With DG1
                If .Item(2, Row).Value <> "" Then
                    ' When Users_Check(11) is off, column 9 is derived as column 7 times column 8;
                    ' editing column 9 instead back-solves column 8, and only if column 7 is
                    ' non-zero, which avoids dividing by zero.
                    If (Col = 7 Or Col = 8) And Users_Check(11) = False Then
                        .Item(9, Row).Value = Val(.Item(7, Row).Value) * Val(.Item(8, Row).Value)
                        .Item(9, Row).Value = Math.Round(.Item(9, Row).Value, Users_Digits)
                    ElseIf Col = 9 And Val(.Item(7, Row).Value) <> 0 And Users_Check(11) = False Then
                        .Item(8, Row).Value = Val(.Item(9, Row).Value) / Val(.Item(7, Row).Value)
                        .Item(8, Row).Value = Math.Round(.Item(8, Row).Value, Users_Digits)
                    End If
                    ' Column 10 is solved from column 11 divided by the base amount, which is
                    ' column 8 when Users_Check(11) is on and column 9 when it is off, provided
                    ' that base is non-zero.
                    If Col = 11 And Val(.Item(8, Row).Value) <> 0 And Users_Check(11) = True Then
                        .Item(10, Row).Value = Val(.Item(11, Row).Value) / Val(.Item(8, Row).Value)
                        .Item(10, Row).Value = Math.Round(.Item(10, Row).Value, Users_Digits)
                    ElseIf Col = 11 And Val(.Item(9, Row).Value) <> 0 And Users_Check(11) = False Then
                        .Item(10, Row).Value = Val(.Item(11, Row).Value) / Val(.Item(9, Row).Value)
                        .Item(10, Row).Value = Math.Round(.Item(10, Row).Value, Users_Digits)
                    Else
                        If Users_Check(11) = True Then
                            .Item(11, Row).Value = Val(.Item(8, Row).Value) * Val(.Item(10, Row).Value)
                            .Item(11, Row).Value = Math.Round(.Item(11, Row).Value, Users_Digits)
                        Else
                            .Item(11, Row).Value = Val(.Item(9, Row).Value) * Val(.Item(10, Row).Value)
                            .Item(11, Row).Value = Math.Round(.Item(11, Row).Value, Users_Digits)
                        End If
                    End If
                    ' Each result above is rounded to Users_Digits as soon as it is written, so
                    ' the totals are built from the rounded cell values.
                    Call SumNumbers(1)
                End If
            End With
        ElseIf Index = 2 Then
            With DG2
                If .Item(2, Row).Value <> "" Then
                    If (Col = 7 Or Col = 8) And Users_Check(11) = False Then
                        .Item(9, Row).Value = Val(.Item(7, Row).Value) * Val(.Item(8, Row).Value)
                        .Item(9, Row).Value = Math.Round(.Item(9, Row).Value, Users_Digits)
                    ElseIf Col = 9 And Val(.Item(7, Row).Value) <> 0 And Users_Check(11) = False Then
                        .Item(8, Row).Value = Val(.Item(9, Row).Value) / Val(.Item(7, Row).Value)
                        .Item(8, Row).Value = Math.Round(.Item(8, Row).Value, Users_Digits)
                    End If
                    If Col = 11 And Val(.Item(8, Row).Value) <> 0 And Users_Check(11) = True Then
                        .Item(10, Row).Value = Val(.Item(11, Row).Value) / Val(.Item(8, Row).Value)
                        .Item(10, Row).Value = Math.Round(.Item(10, Row).Value, Users_Digits)
                    ElseIf Col = 11 And Val(.Item(9, Row).Value) <> 0 And Users_Check(11) = False Then
                        .Item(10, Row).Value = Val(.Item(11, Row).Value) / Val(.Item(9, Row).Value)
                        .Item(10, Row).Value = Math.Round(.Item(10, Row).Value, Users_Digits)
                    Else
                        If Users_Check(11) = True Then
                            .Item(11, Row).Value = Val(.Item(8, Row).Value) * Val(.Item(10, Row).Value)
                            .Item(11, Row).Value = Math.Round(.Item(11, Row).Value, Users_Digits)
                        Else
                            .Item(11, Row).Value = Val(.Item(9, Row).Value) * Val(.Item(10, Row).Value)
                            .Item(11, Row).Value = Math.Round(.Item(11, Row).Value, Users_Digits)
                        End If
                    End If
                    Call SumNumbers(2)
                End If
            End With
        ElseIf Index = 3 Then
            With DG3
                If .Item(2, Row).Value <> "" Then
                    If (Col = 7 Or Col = 8) And Users_Check(11) = False Then
                        .Item(9, Row).Value = Val(.Item(7, Row).Value) * Val(.Item(8, Row).Value)
                        .Item(9, Row).Value = Math.Round(.Item(9, Row).Value, Users_Digits)
                    ElseIf Col = 9 And Val(.Item(7, Row).Value) <> 0 And Users_Check(11) = False Then
                        .Item(8, Row).Value = Val(.Item(9, Row).Value) / Val(.Item(7, Row).Value)
                        .Item(8, Row).Value = Math.Round(.Item(8, Row).Value, Users_Digits)
                    End If
                    If Col = 11 And Val(.Item(8, Row).Value) <> 0 And Users_Check(11) = True Then
                        .Item(10, Row).Value = Val(.Item(11, Row).Value) / Val(.Item(8, Row).Value)
                        .Item(10, Row).Value = Math.Round(.Item(10, Row).Value, Users_Digits)
                    ElseIf Col = 11 And Val(.Item(9, Row).Value) <> 0 And Users_Check(11) = False Then
                        .Item(10, Row).Value = Val(.Item(11, Row).Value) / Val(.Item(9, Row).Value)
                        .Item(10, Row).Value = Math.Round(.Item(10, Row).Value, Users_Digits)
                    Else
                        If Users_Check(11) = True Then
                            .Item(11, Row).Value = Val(.Item(8, Row).Value) * Val(.Item(10, Row).Value)
                            .Item(11, Row).Value = Math.Round(.Item(11, Row).Value, Users_Digits)
                        Else
                            .Item(11, Row).Value = Val(.Item(9, Row).Value) * Val(.Item(10, Row).Value)
                            .Item(11, Row).Value = Math.Round(.Item(11, Row).Value, Users_Digits)
                        End If
                    End If
                    Call SumNumbers(3)
                End If
            End With
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the footer totals and row numbers for grid Index (1 to 3); dano acts as a lock, so
    ''' a call made while another is running, or while dano is otherwise False, returns without
    ''' doing anything.
    ''' </summary>
    Private Sub SumNumbers(ByVal Index As Integer)
        On Error Resume Next
        Dim QtyMS As Double = 0
        If dano = False Then Exit Sub
        ' Under On Error Resume Next a failing statement is skipped and execution continues, so
        ' dano is set back to True at the end even after an error inside the loop.
        dano = False
        QtyMS = 0
        If Index = 1 Then
            Total1.Text = 0 : SumNum1.Text = 0 : SumLines1.Text = 0
            If DG1.RowCount > 0 Then
                ' The loop counter i is not declared here, so this loop writes the shared i used
                ' elsewhere on the form.
                For i = 0 To DG1.RowCount - 1
                    If Users_Check(11) = True Then
                        ' With Users_Check(11) on, SumNum is the sum of column 8; with it off, it
                        ' is the sum of column 9, and column 7 is summed separately into QtyMS.
                        SumNum1.Text = Val(SumNum1.Text) + Val(DG1.Item(8, i).Value)
                    Else
                        QtyMS = QtyMS + Val(DG1.Item(7, i).Value)
                        SumNum1.Text = Val(SumNum1.Text) + Val(DG1.Item(9, i).Value)
                    End If
                    Total1.Text = Val(Total1.Text) + Val(DG1.Item(11, i).Value)
                    ' Only rows with a non-empty column 2 count as lines, while the amount sums
                    ' include every row.
                    If DG1.Item(2, i).Value <> "" Then SumLines1.Text = Val(SumLines1.Text) + 1
                    DG1.Rows(i).HeaderCell.Value = (i + 1).ToString
                Next
                Total1.Text = Math.Round(Val(Total1.Text), Users_Digits)
                SumNum1.Text = Math.Round(Val(SumNum1.Text), Users_Digits)
                ' Example with the flag off: two rows with column 7 = 2 and 3 and column 9 = 10
                ' and 15 show "25 / 5"; the suffix is left off when QtyMS is zero.
                If QtyMS <> 0 Then SumNum1.Text = SumNum1.Text & " / " & QtyMS
            End If
        ElseIf Index = 2 Then
            Total2.Text = 0 : SumNum2.Text = 0 : SumLines2.Text = 0
            If DG2.RowCount > 0 Then
                For i = 0 To DG2.RowCount - 1
                    If Users_Check(11) = True Then
                        SumNum2.Text = Val(SumNum2.Text) + Val(DG2.Item(8, i).Value)
                    Else
                        QtyMS = QtyMS + Val(DG2.Item(7, i).Value)
                        SumNum2.Text = Val(SumNum2.Text) + Val(DG2.Item(9, i).Value)
                    End If
                    Total2.Text = Val(Total2.Text) + Val(DG2.Item(11, i).Value)
                    If DG2.Item(2, i).Value <> "" Then SumLines2.Text = Val(SumLines2.Text) + 1
                    DG2.Rows(i).HeaderCell.Value = (i + 1).ToString
                Next
                Total2.Text = Math.Round(Val(Total2.Text), Users_Digits)
                SumNum2.Text = Math.Round(Val(SumNum2.Text), Users_Digits)
                If QtyMS <> 0 Then SumNum2.Text = SumNum2.Text & " / " & QtyMS
            End If
        ElseIf Index = 3 Then
            ' Grid 3 keeps no line count and adds no QtyMS suffix; with the flag off it sums
            ' column 7 instead of column 9.
            Total3.Text = 0 : SumNum3.Text = 0
            If DG3.RowCount > 0 Then
                For i = 0 To DG3.RowCount - 1
                    If Users_Check(11) = True Then
                        SumNum3.Text = Val(SumNum3.Text) + Val(DG3.Item(8, i).Value)
                    Else
                        SumNum3.Text = Val(SumNum3.Text) + Val(DG3.Item(7, i).Value)
                    End If
                    Total3.Text = Val(Total3.Text) + Val(DG3.Item(11, i).Value)
                    DG3.Rows(i).HeaderCell.Value = (i + 1).ToString
                Next
                Total3.Text = Math.Round(Val(Total3.Text), Users_Digits)
                SumNum3.Text = Math.Round(Val(SumNum3.Text), Users_Digits)
            End If
        End If
        dano = True
    End Sub

    ''' <summary>
    ''' Inserts a blank row below the current one, or at the top of an empty grid, and moves the
    ''' cursor into it.
    ''' </summary>
    Private Sub CmdInsert1_Click(ByVal sender As System.Object,
                                 ByVal e As System.EventArgs) _
                                 Handles CmdInsert1.Click
        On Error Resume Next
        If DG1.RowCount = 0 Then
            DG1.Rows.Insert(0)
            DG1.CurrentCell = DG1.Rows(0).Cells(0)
        Else
            DG1.Rows.Insert(DG1.CurrentRow.Index + 1)
            ' After inserting at Index + 1 the current row keeps its index, so Index + 1 now
            ' refers to the new row; the column is kept.
            DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index + 1).Cells(DG1.CurrentCell.ColumnIndex)
        End If
    End Sub

    Private Sub CmdInsert2_Click(ByVal sender As System.Object,
                                 ByVal e As System.EventArgs) _
                                 Handles CmdInsert2.Click
        On Error Resume Next
        If DG2.RowCount = 0 Then
            DG2.Rows.Insert(0)
            DG2.CurrentCell = DG2.Rows(0).Cells(0)
        Else
            DG2.Rows.Insert(DG2.CurrentRow.Index + 1)
            DG2.CurrentCell = DG2.Rows(DG2.CurrentRow.Index + 1).Cells(DG2.CurrentCell.ColumnIndex)
        End If
    End Sub

    Private Sub CmdInsert3_Click(ByVal sender As System.Object,
                                 ByVal e As System.EventArgs) _
                                 Handles CmdInsert3.Click
        On Error Resume Next
        If DG3.RowCount = 0 Then
            DG3.Rows.Insert(0)
            DG3.CurrentCell = DG3.Rows(0).Cells(0)
        Else
            DG3.Rows.Insert(DG3.CurrentRow.Index + 1)
            DG3.CurrentCell = DG3.Rows(DG3.CurrentRow.Index + 1).Cells(DG3.CurrentCell.ColumnIndex)
        End If
    End Sub

    ''' <summary>
    ''' Copying leaves the grid unchanged, so no totals are recomputed; the cut and paste handlers
    ''' below recompute only when the helper returns True.
    ''' </summary>
    Private Sub CmdCopy1_Click(ByVal sender As System.Object,
                               ByVal e As System.EventArgs) _
                               Handles CmdCopy1.Click
        Call Cmd_Copy_SN3(DG1, SDate)
    End Sub

    Private Sub CmdCopy2_Click(ByVal sender As System.Object,
                               ByVal e As System.EventArgs) _
                               Handles CmdCopy2.Click
        Call Cmd_Copy_SN3(DG2, SDate)
    End Sub

    Private Sub CmdCopy3_Click(ByVal sender As System.Object,
                               ByVal e As System.EventArgs) _
                               Handles CmdCopy3.Click
        Call Cmd_Copy_SN3(DG3, SDate)
    End Sub

    Private Sub CmdCut1_Click(ByVal sender As System.Object,
                              ByVal e As System.EventArgs) _
                              Handles CmdCut1.Click
        If Cmd_Cut_SN3(DG1, SDate) = True Then Call SumNumbers(1)
    End Sub

    Private Sub CmdCut2_Click(ByVal sender As System.Object,
                              ByVal e As System.EventArgs) _
                              Handles CmdCut2.Click
        If Cmd_Cut_SN3(DG2, SDate) = True Then Call SumNumbers(2)
    End Sub

    Private Sub CmdCut3_Click(ByVal sender As System.Object,
                              ByVal e As System.EventArgs) _
                              Handles CmdCut3.Click
        If Cmd_Cut_SN3(DG3, SDate) = True Then Call SumNumbers(3)
    End Sub

    Private Sub CmdPast1_Click(ByVal sender As System.Object,
                               ByVal e As System.EventArgs) _
                               Handles CmdPast1.Click
        If Cmd_Past_SN3(DG1, True) = True Then Call SumNumbers(1)
    End Sub

    Private Sub CmdPast2_Click(ByVal sender As System.Object,
                               ByVal e As System.EventArgs) _
                               Handles CmdPast2.Click
        If Cmd_Past_SN3(DG2, True) = True Then Call SumNumbers(2)
    End Sub

    Private Sub CmdPast3_Click(ByVal sender As System.Object,
                               ByVal e As System.EventArgs) _
                               Handles CmdPast3.Click
        If Cmd_Past_SN3(DG3, True) = True Then Call SumNumbers(3)
    End Sub

    ''' <summary>
    ''' Deletes the current row after a Yes/No confirmation and recomputes that grid's totals; an
    ''' empty grid returns at once.
    ''' </summary>
    Private Sub CmdDel1_Click(ByVal sender As System.Object,
                              ByVal e As System.EventArgs) _
                              Handles CmdDel1.Click
        If DG1.RowCount = 0 Then Exit Sub
        If MsgBox(LMessage(6), MsgBoxStyle.Critical + MsgBoxStyle.YesNo, STitle) = MsgBoxResult.Yes Then
            DG1.Rows.RemoveAt(DG1.CurrentRow.Index)
            Call SumNumbers(1)
            DG1.Focus()
        End If
    End Sub

    Private Sub CmdDel2_Click(ByVal sender As System.Object,
                              ByVal e As System.EventArgs) _
                              Handles CmdDel2.Click

        If DG2.RowCount = 0 Then Exit Sub
        If MsgBox(LMessage(6), MsgBoxStyle.Critical + MsgBoxStyle.YesNo, STitle) = MsgBoxResult.Yes Then
            DG2.Rows.RemoveAt(DG2.CurrentRow.Index)
            Call SumNumbers(2)
            DG2.Focus()
        End If
    End Sub

    Private Sub CmdDel3_Click(ByVal sender As System.Object,
                              ByVal e As System.EventArgs) _
                              Handles CmdDel3.Click

        If DG3.RowCount = 0 Then Exit Sub
        If MsgBox(LMessage(6), MsgBoxStyle.Critical + MsgBoxStyle.YesNo, STitle) = MsgBoxResult.Yes Then
            DG3.Rows.RemoveAt(DG3.CurrentRow.Index)
            Call SumNumbers(3)
            DG3.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Searches the visible cells of DG1 for the prompted text, starting in the column right of the
    ''' current cell and moving row by row downward; the search does not wrap back to earlier rows.
    ''' </summary>
    Private Sub CmdFind1_Click(ByVal sender As System.Object,
                               ByVal e As System.EventArgs) _
                               Handles CmdFind1.Click
        If DG1.RowCount = 0 Then Exit Sub
        ' The previous search text is offered as the default and kept in SFind for the next
        ' search; an empty reply, which is also what Cancel returns, does nothing.
        SFind = InputBox(LMessage(21), STitle, SFind)
        If SFind <> "" Then
            Dim X As Integer
            X = DG1.CurrentCell.ColumnIndex + 1
            For i As Integer = DG1.CurrentRow.Index To DG1.RowCount - 1
                For X = X To DG1.ColumnCount - 1
                    If Not DG1.Columns(X).Visible Then
                    Else
                        ' InStr returns the 1-based match position, and any non-zero position
                        ' converts to True when stored in the Boolean Ok.
                        Ok = InStr(DG1.Rows(i).Cells(X).FormattedValue, SFind)
                        If Ok = True Then
                            DG1.CurrentCell = DG1.Rows(i).Cells(X)
                            DG1.Rows(i).Cells(X).Selected = True
                            DG1.Focus()
                            Exit Sub
                        End If
                    End If
                Next
                ' Every row after the first is scanned from column 0; on the first row, a cursor
                ' in the last column means only the following rows are searched.
                X = 0   '   من العمود الأول
                ' DoEvents runs after each row so the window keeps responding during a long
                ' search.
                Application.DoEvents()
            Next
        End If
    End Sub

End Class
