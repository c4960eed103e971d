' Keeps three item grids (DG1, DG2, DG3) in step with their total boxes, saves the card, and backs
' the grid toolbar buttons. Sum_Qty recomputes one row's derived columns after an edit and then
' calls SumNumbers, which rebuilds the total, quantity and line-count boxes for that grid. S_Save
' refreshes all three totals, checks the card number, may ask whether to confirm, then calls
' SS_Save and Majed, which sets button and field availability from permission checks. The shared
' flags Ok, Send, dano and New_Edit(15) carry state between these routines. Most routines use On
' Error Resume Next, so a failing step does not stop the steps after it.
Partial Public Class FrmSNE3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' IsRef set to True also reloads all three grids through Ref after a successful save. The
    ''' module-level Ok flag carries the outcome between Is_Older, SS_Save and the caller.
    ''' </summary>
    Private Sub S_Save(ByVal IsRef As Boolean)
        On Error Resume Next
        ' Open_Net comes first, and Close_Net runs on both exit paths: the cancel branch and the
        ' end of the routine.
        Call Open_Net()
        ' Totals are rebuilt before saving so the boxes match the grids as they are now.
        Call SumNumbers(1)
        Call SumNumbers(2)
        Call SumNumbers(3)

        ' An empty card number skips Is_Older and counts as acceptable; otherwise the value
        ' Is_Older leaves in Ok decides which branch runs.
        If Trim(NumInv.Text) = "" Then
            Ok = True
        Else
            Call Is_Older()
        End If

        If Ok Then

            ' The prompt can appear only when Users_Check(12) is False, Send is not already set
            ' and NoInv is not "Produce Sample"; in every other case Send is forced to True. When
            ' Users_Check(37) is False there is no prompt, and i = vbNo makes Send False.
            If Not Users_Check(12) And Not Send And NoInv.Text <> "Produce Sample" Then
                If Users_Check(37) = True Then
                    i = MsgBox("Do you want to confirm card ?", vbQuestion + vbYesNoCancel, STitle)
                Else
                    i = vbNo
                End If
                ' Cancel ends the save before SS_Save runs, with Ok False and the connection
                ' closed.
                If i = vbCancel Then
                    Ok = False
                    Call Close_Net()
                    Exit Sub
                ElseIf i = vbYes Then
                    Send = True
                Else
                    Send = False
                End If
            Else
                Send = True
            End If

            If Ok Then
                Call SS_Save()
                ' Majed runs after SS_Save so the button states follow the record just saved.
                ' Is_Save(15) is set only if Ok is still True after SS_Save.
                Call Majed()
                If Ok Then Is_Save(15) = True
                NumInv.Focus()
                ' The reload of all three grids happens only when the caller asked for it and the
                ' save left Ok True.
                If IsRef And Ok Then
                    Call Ref(1)
                    Call Ref(2)
                    Call Ref(3)
                End If

            End If

        Else

            ' Read_NumB_Stock_F gets NoInv, NumB and the current card number. Ok is set to False
            ' so the caller treats the card as not saved.
            MsgBox("Card number entry already exists, will be changed automatically, save again !", vbExclamation, STitle)
            Call Read_NumB_Stock_F(NoInv.Text, NumB, NumInv.Text)

            NumInv.Focus()
            Ok = False

        End If
        Call Close_Net()

    End Sub

    ''' <summary>
    ''' Enables or disables the toolbar and the card-number field from the Users_CheckL flags, and
    ''' decides through New_Edit(15) whether Save stays available.
    ''' </summary>
    Private Sub Majed()
        On Error Resume Next
        ' When CPay is True, editing is withdrawn unless Users_CheckL(90) allows it.
        If CPay = True And Not Users_CheckL(90) Then New_Edit(15) = False
        ' Day limit counted from SDate: with SDate on day 1 and Users_Text03 "3", T1 becomes day
        ' 3, so saving is still allowed on day 3 and blocked from day 4. An empty or zero
        ' Users_Text03 gives Val 0 and no limit. Users_CheckL(0) skips the limit entirely.
        If Not Users_CheckL(0) And New_Edit(15) And Val(Users_Text03) > 0 Then
            Dim T1 As DateTime = SDate.Value
            T1 = DateAdd("D", Val(Users_Text03) - 1, T1)
            If Now.Date > T1 Then New_Edit(15) = False
        End If

        CmdMaster.Enabled = True
        CmdSave.Enabled = New_Edit(15)
        Audit.Enabled = Users_CheckL(86)

        CmdNew.Enabled = Users_CheckL(83)
        CmdMake.Enabled = Users_CheckL(83)
        CmdPrint.Enabled = Users_CheckL(85)
        SP.Visible = Users_CheckL(86)
        Edit_E.Enabled = Users_CheckL(12)
        Move_E.Enabled = Users_CheckL(161)
        NumInv.ReadOnly = Not Users_CheckL(0)

        ' With NumRec 0, Print is always off, and Master is off too unless NoInv reads "Correction
        ' Items".
        If NumRec = 0 Then CmdPrint.Enabled = False
        If NoInv.Text <> "Correction Items" And NumRec = 0 Then CmdMaster.Enabled = False

    End Sub

    ''' <summary>
    ''' Index picks the grid (1, 2 or 3), and Col and Row give the edited cell. Rows whose column 2
    ''' is empty are left alone. The three blocks apply identical rules.
    ''' </summary>
    Private Sub Sum_Qty(ByVal Index As Integer, ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next

        If Index = 1 Then
            With DG1
                If .Item(2, Row).Value <> "" Then

                    ' With Users_Check(11) False, editing column 7 or 8 sets column 9 = col7 ×
                    ' col8, and editing column 9 solves back col8 = col9 / col7. Example: col7 4,
                    ' col8 2.5 gives col9 10; changing col9 to 12 gives col8 3. A zero in column 7
                    ' skips the division.
                    If (Col = 7 Or Col = 8) And Users_Check(11) = False Then
                        .Item(9, Row).Value = System.Math.Round(Val(.Item(7, Row).Value) * Val(.Item(8, Row).Value), Users_Digits)
                    ElseIf Col = 9 And Val(.Item(7, Row).Value) <> 0 And Users_Check(11) = False Then
                        .Item(8, Row).Value = System.Math.Round(Val(.Item(9, Row).Value) / Val(.Item(7, Row).Value), Users_Digits)
                    End If

                    ' Editing column 11 solves column 10 back as col11 divided by column 8
                    ' (Users_Check(11) True) or by column 9 (False). Any other edit, or a zero
                    ' divisor, falls to the Else branch, which rebuilds column 11 as col10 times
                    ' that same column. Example: flag False, col9 10, col10 1.5 gives col11 15.
                    If Col = 11 And Val(.Item(8, Row).Value) <> 0 And Users_Check(11) = True Then
                        .Item(10, Row).Value = System.Math.Round(Val(.Item(11, Row).Value) / Val(.Item(8, Row).Value), Users_Digits)
                    ElseIf Col = 11 And Val(.Item(9, Row).Value) <> 0 And Users_Check(11) = False Then
                        .Item(10, Row).Value = System.Math.Round(Val(.Item(11, Row).Value) / Val(.Item(9, Row).Value), Users_Digits)
                    Else
                        If Users_Check(11) = True Then
                            .Item(11, Row).Value = System.Math.Round(Val(.Item(8, Row).Value) * Val(.Item(10, Row).Value), Users_Digits)
                        Else
                            .Item(11, Row).Value = System.Math.Round(Val(.Item(9, Row).Value) * Val(.Item(10, Row).Value), Users_Digits)
                        End If
                    End If

                    ' Each row change is followed by a full recount of that grid's totals.
                    Call SumNumbers(1)
                End If
            End With

        ElseIf Index = 2 Then

            ' Same column rules as DG1, applied to DG2.
            With DG2
                If .Item(2, Row).Value <> "" Then

                    If (Col = 7 Or Col = 8) And Users_Check(11) = False Then
                        .Item(9, Row).Value = System.Math.Round(Val(.Item(7, Row).Value) * Val(.Item(8, Row).Value), Users_Digits)
                    ElseIf Col = 9 And Val(.Item(7, Row).Value) <> 0 And Users_Check(11) = False Then
                        .Item(8, Row).Value = System.Math.Round(Val(.Item(9, Row).Value) / Val(.Item(7, Row).Value), Users_Digits)
                    End If

                    If Col = 11 And Val(.Item(8, Row).Value) <> 0 And Users_Check(11) = True Then
                        .Item(10, Row).Value = System.Math.Round(Val(.Item(11, Row).Value) / Val(.Item(8, Row).Value), Users_Digits)
                    ElseIf Col = 11 And Val(.Item(9, Row).Value) <> 0 And Users_Check(11) = False Then
                        .Item(10, Row).Value = System.Math.Round(Val(.Item(11, Row).Value) / Val(.Item(9, Row).Value), Users_Digits)
                    Else
                        If Users_Check(11) = True Then
                            .Item(11, Row).Value = System.Math.Round(Val(.Item(8, Row).Value) * Val(.Item(10, Row).Value), Users_Digits)
                        Else
                            .Item(11, Row).Value = System.Math.Round(Val(.Item(9, Row).Value) * Val(.Item(10, Row).Value), Users_Digits)
                        End If
                    End If

                    Call SumNumbers(2)
                End If
            End With

        ElseIf Index = 3 Then

            ' Same column rules again, applied to DG3.
            With DG3
                If .Item(2, Row).Value <> "" Then

                    If (Col = 7 Or Col = 8) And Users_Check(11) = False Then
                        .Item(9, Row).Value = System.Math.Round(Val(.Item(7, Row).Value) * Val(.Item(8, Row).Value), Users_Digits)

                    ElseIf Col = 9 And Val(.Item(7, Row).Value) <> 0 And Users_Check(11) = False Then
                        .Item(8, Row).Value = System.Math.Round(Val(.Item(9, Row).Value) / Val(.Item(7, Row).Value), Users_Digits)

                    End If

                    If Col = 11 And Val(.Item(8, Row).Value) <> 0 And Users_Check(11) = True Then
                        .Item(10, Row).Value = System.Math.Round(Val(.Item(11, Row).Value) / Val(.Item(8, Row).Value), Users_Digits)

                    ElseIf Col = 11 And Val(.Item(9, Row).Value) <> 0 And Users_Check(11) = False Then
                        .Item(10, Row).Value = System.Math.Round(Val(.Item(11, Row).Value) / Val(.Item(9, Row).Value), Users_Digits)

                    Else

                        If Users_Check(11) = True Then
                            .Item(11, Row).Value = System.Math.Round(Val(.Item(8, Row).Value) * Val(.Item(10, Row).Value), Users_Digits)
                        Else
                            .Item(11, Row).Value = System.Math.Round(Val(.Item(9, Row).Value) * Val(.Item(10, Row).Value), Users_Digits)
                        End If
                    End If
                    Call SumNumbers(3)
                End If
            End With
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds one grid's total boxes from scratch by summing every row. Index 1, 2 or 3 picks
    ''' DG1/DG2/DG3 and their boxes.
    ''' </summary>
    Private Sub SumNumbers(ByVal Index As Integer)
        On Error Resume Next
        Dim TDiv As Double = 0
        ' dano is cleared while the sums run, so any call that arrives before it is set back
        ' returns at once. If dano is already False on entry, nothing is recomputed.
        If dano = False Then Exit Sub

        dano = False
        TDiv = 0
        If Index = 1 Then

            Total1.Text = 0
            SumNum1.Text = 0
            SumLines1.Text = 0

            Dim Fri As Integer
            If DG1.RowCount > 0 Then
                For Fri = 0 To DG1.RowCount - 1
                    ' With Users_Check(11) True, column 8 is summed. Otherwise column 9 is summed
                    ' and column 7 is added to TDiv. Example: rows with col7 2 and 3 and col9 10
                    ' and 20 show "30 / 5".
                    If Users_Check(11) = True Then
                        SumNum1.Text = Val(SumNum1.Text) + Val(DG1.Item(8, Fri).Value)
                    Else
                        TDiv = TDiv + Val(DG1.Item(7, Fri).Value)
                        SumNum1.Text = Val(SumNum1.Text) + Val(DG1.Item(9, Fri).Value)
                    End If
                    Total1.Text = Val(Total1.Text) + Val(DG1.Item(11, Fri).Value)
                    ' Only rows with a non-empty column 2 count as lines, but every row gets a
                    ' 1-based number in its header.
                    If DG1.Item(2, Fri).Value <> "" Then SumLines1.Text = Val(SumLines1.Text) + 1
                    DG1.Rows(Fri).HeaderCell.Value = (Fri + 1).ToString
                Next Fri
                ' Rounding to Users_Digits happens once, after the loop; the running sums are kept
                ' unrounded in the text.
                Total1.Text = System.Math.Round(Val(Total1.Text), Users_Digits)

                SumNum1.Text = System.Math.Round(Val(SumNum1.Text), Users_Digits)
                ' The TDiv suffix is appended to the rounded text without rounding TDiv.
                If TDiv <> 0 Then SumNum1.Text = SumNum1.Text & " / " & TDiv

            End If


        ElseIf Index = 2 Then

            Total2.Text = 0
            SumNum2.Text = 0
            SumLines2.Text = 0

            Dim Fri As Integer
            If DG2.RowCount > 0 Then
                For Fri = 0 To DG2.RowCount - 1
                    If Users_Check(11) = True Then
                        SumNum2.Text = Val(SumNum2.Text) + Val(DG2.Item(8, Fri).Value)
                    Else
                        TDiv = TDiv + Val(DG2.Item(7, Fri).Value)
                        SumNum2.Text = Val(SumNum2.Text) + Val(DG2.Item(9, Fri).Value)
                    End If
                    Total2.Text = Val(Total2.Text) + Val(DG2.Item(11, Fri).Value)
                    If DG2.Item(2, Fri).Value <> "" Then SumLines2.Text = Val(SumLines2.Text) + 1
                    DG2.Rows(Fri).HeaderCell.Value = (Fri + 1).ToString
                Next Fri
                Total2.Text = System.Math.Round(Val(Total2.Text), Users_Digits)

                SumNum2.Text = System.Math.Round(Val(SumNum2.Text), Users_Digits)
                If TDiv <> 0 Then SumNum2.Text = SumNum2.Text & " / " & TDiv

            End If

        ElseIf Index = 3 Then
            ' DG3 keeps no line count and no TDiv suffix, and with Users_Check(11) False it sums
            ' column 7 instead of column 9.
            Total3.Text = 0
            SumNum3.Text = 0
            Dim Fri As Integer
            If DG3.RowCount > 0 Then
                For Fri = 0 To DG3.RowCount - 1
                    If Users_Check(11) = True Then
                        SumNum3.Text = Val(SumNum3.Text) + Val(DG3.Item(8, Fri).Value)
                    Else
                        SumNum3.Text = Val(SumNum3.Text) + Val(DG3.Item(7, Fri).Value)

                    End If
                    Total3.Text = Val(Total3.Text) + Val(DG3.Item(11, Fri).Value)
                    DG3.Rows(Fri).HeaderCell.Value = (Fri + 1).ToString

                Next Fri
                Total3.Text = System.Math.Round(Val(Total3.Text), Users_Digits)
                SumNum3.Text = System.Math.Round(Val(SumNum3.Text), Users_Digits)
            End If
        End If
        ' Because of On Error Resume Next, a failure inside the loop still reaches this line, so
        ' the guard is released.
        dano = True
    End Sub

    ''' <summary>
    ''' An empty grid gets row 0 and focus on its first cell. Otherwise the new row goes directly
    ''' below the current one, and the cursor moves into it at the same column.
    ''' </summary>
    Private Sub CmdInsert1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdInsert1.Click
        On Error Resume Next
        If DG1.RowCount = 0 Then
            DG1.Rows.Insert(0)
            DG1.CurrentCell = DG1.Rows(0).Cells(0)
        Else
            DG1.Rows.Insert(DG1.CurrentRow.Index + 1)
            DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index + 1).Cells(DG1.CurrentCell.ColumnIndex)
        End If
    End Sub

    Private Sub CmdInsert2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdInsert2.Click
        On Error Resume Next
        If DG2.RowCount = 0 Then
            DG2.Rows.Insert(0)
            DG2.CurrentCell = DG2.Rows(0).Cells(0)
        Else
            DG2.Rows.Insert(DG2.CurrentRow.Index + 1)
            DG2.CurrentCell = DG2.Rows(DG2.CurrentRow.Index + 1).Cells(DG2.CurrentCell.ColumnIndex)
        End If
    End Sub

    Private Sub CmdInsert3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdInsert3.Click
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
    ''' Copy leaves the grid unchanged, so no recount follows; cut and paste recount only when the
    ''' helper returns True.
    ''' </summary>
    Private Sub CmdCopy1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCopy1.Click
        Call Cmd_Copy_SN3(DG1, SDate)
    End Sub

    Private Sub CmdCopy2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCopy2.Click
        Call Cmd_Copy_SN3(DG2, SDate)
    End Sub

    Private Sub CmdCopy3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCopy3.Click
        Call Cmd_Copy_SN3(DG3, SDate)
    End Sub

    Private Sub CmdCut1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCut1.Click
        If Cmd_Cut_SN3(DG1, SDate) Then Call SumNumbers(1)
    End Sub

    Private Sub CmdCut2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCut2.Click
        If Cmd_Cut_SN3(DG2, SDate) Then Call SumNumbers(2)
    End Sub

    Private Sub CmdCut3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCut3.Click
        If Cmd_Cut_SN3(DG3, SDate) Then Call SumNumbers(3)
    End Sub

    Private Sub CmdPast1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdPast1.Click
        If Cmd_Past_SN3(DG1, True) Then Call SumNumbers(1)
    End Sub

    Private Sub CmdPast2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdPast2.Click
        If Cmd_Past_SN3(DG2, True) Then Call SumNumbers(2)
    End Sub

    Private Sub CmdPast3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdPast3.Click
        If Cmd_Past_SN3(DG3, True) Then Call SumNumbers(3)
    End Sub

    ''' <summary>
    ''' Nothing happens on an empty grid. After the LMessage(6) confirmation, the current row is
    ''' removed and the totals are rebuilt.
    ''' </summary>
    Private Sub CmdDel1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdDel1.Click
        If DG1.RowCount = 0 Then Exit Sub
        If MsgBox(LMessage(6), vbCritical + vbYesNo, STitle) = vbYes Then
            DG1.Rows.RemoveAt(DG1.CurrentRow.Index)
            Call SumNumbers(1)
            DG1.Focus()
        End If
    End Sub

    Private Sub CmdDel2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdDel2.Click
        If DG2.RowCount = 0 Then Exit Sub
        If MsgBox(LMessage(6), vbCritical + vbYesNo, STitle) = vbYes Then
            DG2.Rows.RemoveAt(DG2.CurrentRow.Index)
            Call SumNumbers(2)
            DG2.Focus()
        End If
    End Sub

    Private Sub CmdDel3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdDel3.Click
        If DG3.RowCount = 0 Then Exit Sub
        If MsgBox(LMessage(6), vbCritical + vbYesNo, STitle) = vbYes Then
            DG3.Rows.RemoveAt(DG3.CurrentRow.Index)
            Call SumNumbers(3)
            DG3.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Searches forward from the cell to the right of the current one, row by row, in visible
    ''' columns only. It matches on the formatted text with InStr and stops at the first hit. SFind
    ''' keeps the last search as the default for the next prompt. The search does not wrap to the
    ''' top, and Ok is overwritten as a side effect.
    ''' </summary>
    Private Sub CmdFind1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdFind1.Click
        Dim i As Integer
        Dim j As Integer

        If DG1.RowCount = 0 Then Exit Sub
        SFind = InputBox(LMessage(21), STitle, SFind)
        If SFind = "" Then Exit Sub

        j = DG1.CurrentCell.ColumnIndex + 1
        For i = DG1.CurrentRow.Index To DG1.RowCount - 1

            ' For j = j starts at the saved column only on the first row; the reset to 0 below
            ' makes later rows start at column 0.
            For j = j To DG1.ColumnCount - 1

                If Not DG1.Columns.Item(j).Visible Then GoTo Lop

                Ok = InStr(DG1.Rows(i).Cells(j).FormattedValue, SFind) <> 0

                If Ok = True Then
                    DG1.CurrentCell = DG1.Rows(i).Cells(j)
                    DG1.Rows(i).Cells(j).Selected = True
                    DG1.Focus()
                    Exit Sub
                End If
Lop:
            Next j

            j = 0
            ' DoEvents once per row keeps the form responsive during long searches.
            System.Windows.Forms.Application.DoEvents()

        Next i

    End Sub

End Class
