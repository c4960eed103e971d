' Handles the rows of DG for a loading or unloading document: saving with checks, per-row
' arithmetic, running totals and row commands (insert, copy, cut, paste, delete, find, scale
' quantities, Excel import and export). Two column layouts are chosen by Users_Check(11). With it
' off, 6 × 7 gives 8 and 8 × 12 gives 13. With it on, 7 × 12 gives 13. Commands that change values
' end in SumNumbers, which is gated by the shared dano flag. Copy and cut store a row in the
' shared CardG_ fields, and paste reads it back.
Partial Public Class FrmSNE42
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Checks the header, confirms the document number is unique, settles the Send flag and then
    ''' saves through SS_Save. Ok carries the outcome between steps and back to callers.
    ''' </summary>
    Private Sub S_Save(ByVal IsRef As Boolean)
        On Error Resume Next
        Open_Net()
        ' Totals are recomputed first, so the total fields match the rows at save time.
        SumNumbers()
        ' SName and Customer are both required, and the warehouse and truck wording swaps with
        ' NoInv. When NoInv is neither value, no check applies and the save goes on.
        If SName.Text = "" And NoInv = "Loading" Then
            MsgBox("You cannot save, without the warehouse entry", vbExclamation, STitle)
            Ok = False : SName.Focus()
        ElseIf Customer.Text = "" And NoInv = "Loading" Then
            MsgBox("You cannot save, without the truck entry", vbExclamation, STitle)
            Ok = False : Customer.Focus()
        ElseIf SName.Text = "" And NoInv = "Unloading" Then
            MsgBox("You cannot save, without the truck entry", vbExclamation, STitle)
            Ok = False : SName.Focus()
        ElseIf Customer.Text = "" And NoInv = "Unloading" Then
            MsgBox("You cannot save, without the warehouse entry", vbExclamation, STitle)
            Ok = False : Customer.Focus()
        Else
            ' A blank number skips the lookup. Otherwise Is_Older sets Ok to False when another
            ' kind 7 record already uses the number.
            If Trim(NumInv.Text) = "" Then Ok = True Else Is_Older()
            If Ok = True Then
                If Users_Check(12) = False And Send = False Then
                    ' The two button flags add up to 3, the Yes/No/Cancel set, so i comes back as
                    ' vbYes, vbNo or vbCancel. Without Users_Check(37) the answer is taken as No.
                    If Users_Check(37) = True Then i = MsgBox("Do you want to confirm document ?", vbQuestion + vbOKCancel + vbAbortRetryIgnore, STitle) Else i = vbNo
                    ' Cancel closes the connection here because Exit Sub skips the Close_Net at
                    ' the end.
                    If i = vbCancel Then Ok = False : Close_Net() : Exit Sub
                    If i = vbYes Then Send = True Else Send = False
                Else
                    Send = True
                End If
                ' Everything after Then belongs to this If. The inner If Ok rechecks the flag
                ' after SS_Save and Majed, so Is_Save(20) is set and Ref runs only when the save
                ' left Ok True.
                If Ok = True Then SS_Save() : Majed() : If Ok Then Is_Save(20) = True : NumInv.Focus() : If IsRef = True Then Ref()
            Else
                ' Ok stays False, so the user must save again after Read_NumB_Stock_F is called
                ' with kind "7", the same kind Is_Older checks.
                MsgBox("Document number entry already exists, will be changed automatically, save again !", vbExclamation, STitle)
                Read_NumB_Stock_F("7", NumB, NumInv.Text) : NumInv.Focus() : Ok = False
            End If
        End If
        Close_Net()
    End Sub
    ''' <summary>
    ''' Applies edit and button permissions for the loaded document, and runs after loading and
    ''' after saving. New_Edit(20) decides whether Save is enabled.
    ''' </summary>
    Private Sub Majed()
        On Error Resume Next
        ' A CPay of -1 turns editing off unless Users_CheckL(130) is set. The day limit below can
        ' only turn it off, never back on.
        If CPay = -1 And Users_CheckL(130) = False Then New_Edit(20) = False
        If Users_CheckL(0) = False And New_Edit(20) = True Then
            If Val(Users_Text03) > 0 Then
                Dim DProB As Date
                ' Users_Text03 is a day count that includes the document day. With SDate on day 10
                ' and a value of 3, day 12 is the last editable day, so from day 13 Save is
                ' disabled. Users_CheckL(0) lifts the limit.
                DProB = DateAdd("D", Val(Users_Text03) - 1, SDate.Value)
                If Now.Date > DProB Then New_Edit(20) = False
            End If
        End If
        CmdSave.Enabled = New_Edit(20)
        Audit.Enabled = Users_CheckL(126)
        CmdNew.Enabled = Users_CheckL(123)
        CmdPrint.Enabled = Users_CheckL(125)
        SP.Visible = Users_CheckL(126)
        Edit_E.Enabled = Users_CheckL(12)
        Move_E.Enabled = Users_CheckL(161)
        NumInv.ReadOnly = Not Users_CheckL(0)
        ' With NumRec 0 no stored record is loaded, so printing stays off whatever
        ' Users_CheckL(125) allows.
        If NumRec = 0 Then CmdPrint.Enabled = False
    End Sub

    ''' <summary>
    ''' Recomputes one row after the cell at Col changes and then redoes the totals. Rows with an
    ''' empty column 1 are left alone.
    ''' </summary>
    Private Sub Sum_Qty(ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next
        With DG
            If .Item(1, Row).Value <> "" Then
                ' With Users_Check(11) off, editing 6 or 7 gives 8 = 6 × 7. Editing 8 back-solves
                ' 7 = 8 ÷ 6, which is skipped when 6 is zero to avoid dividing by zero. Example: 2
                ' × 12 gives 24, and typing 30 in 8 then sets 7 to 15.
                If (Col = 6 Or Col = 7) And Users_Check(11) = False Then
                    .Item(8, Row).Value = Math.Round(Val(.Item(6, Row).Value) * Val(.Item(7, Row).Value), Users_Digits)
                ElseIf Col = 8 And Not Val(.Item(6, Row).Value) = 0 And Users_Check(11) = False Then
                    .Item(7, Row).Value = Math.Round(Val(.Item(8, Row).Value) / Val(.Item(6, Row).Value), Users_Digits)
                End If
                ' Column 13 is the unit price in 12 times column 7 or 8, depending on the layout:
                ' 24 × 1.5 gives 36, rounded to Users_Digits.
                If Users_Check(11) = True Then
                    .Item(13, Row).Value = Math.Round(Val(.Item(7, Row).Value) * Val(.Item(12, Row).Value), Users_Digits)
                Else
                    .Item(13, Row).Value = Math.Round(Val(.Item(8, Row).Value) * Val(.Item(12, Row).Value), Users_Digits)
                End If
                SumNumbers()
            End If
        End With
    End Sub

    Private Sub SumNumbers()
        On Error Resume Next
        Dim N12 As Double
        N12 = 0
        ' A call made while dano is False returns at once. This blocks nested calls during the
        ' loop and calls made while Fill_Card is still loading.
        If Not dano Then Exit Sub
        dano = False
        SumNum.Text = 0 : SumLines.Text = 0 : SumKg.Text = 0
        If DG.RowCount > 0 Then
            For i As Integer = 0 To DG.RowCount - 1
                If Users_Check(11) Then
                    SumNum.Text = Val(SumNum.Text) + Val(DG.Item(7, i).Value)
                    SumKg.Text = Val(SumKg.Text) + Val(DG.Item(7, i).Value) * Val(DG.Item(14, i).Value)
                Else
                    ' In this layout column 6 is also summed separately into N12. Weight is column
                    ' 8 × 14 here and 7 × 14 in the other layout.
                    N12 = N12 + Val(DG.Item(6, i).Value)
                    SumKg.Text = Val(SumKg.Text) + Val(DG.Item(8, i).Value) * Val(DG.Item(14, i).Value)
                    SumNum.Text = Val(SumNum.Text) + Val(DG.Item(8, i).Value)
                End If
                ' Only rows with column 1 filled count as lines, though every row adds to the
                ' sums.
                If DG.Item(1, i).Value <> "" Then SumLines.Text = Val(SumLines.Text) + 1
                DG.Rows(i).HeaderCell.Value = (i + 1).ToString
            Next
            SumKg.Text = Math.Round(Val(SumKg.Text), Users_Digits)
            SumNum.Text = Math.Round(Val(SumNum.Text), Users_Digits)
            ' A nonzero N12 is appended. Sums of 24 and 10 in column 8, with 2 and 3 in column 6,
            ' show as "34 / 5".
            If N12 <> 0 Then SumNum.Text = SumNum.Text & " / " & N12
        End If
        dano = True
    End Sub

    Private Sub CmdInsert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdInsert.Click
        On Error Resume Next
        If DG.RowCount = 0 Then
            DG.Rows.Insert(0) : DG.CurrentCell = DG.Rows(0).Cells(0)
        Else
            DG.Rows.Insert(DG.CurrentRow.Index + 1) : DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(DG.CurrentCell.ColumnIndex)
        End If
    End Sub
    ''' <summary>
    ''' Copies the current row's 15 cells into the shared CardG_ fields that CmdPast_Click reads,
    ''' and writes nothing to the system clipboard. Empty date cells take SDate formatted with
    ''' R_Date.
    ''' </summary>
    Private Sub CmdCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCopy.Click
        On Error Resume Next
        If DG.RowCount = 0 Then Exit Sub
        CardG_Group = DG.Item(0, DG.CurrentRow.Index).Value
        CardG_Code = DG.Item(1, DG.CurrentRow.Index).Value
        CardG_Name = DG.Item(2, DG.CurrentRow.Index).Value
        CardG_Money = DG.Item(3, DG.CurrentRow.Index).Value
        CardG_RMoney = DG.Item(4, DG.CurrentRow.Index).Value
        CardG_Mensure = DG.Item(5, DG.CurrentRow.Index).Value
        CardG_Color = DG.Item(6, DG.CurrentRow.Index).Value
        CardG_Qty = Val(DG.Item(7, DG.CurrentRow.Index).Value)
        CardG_Type = DG.Item(8, DG.CurrentRow.Index).Value
        CardG_Note = DG.Item(9, DG.CurrentRow.Index).Value
        If DG.Item(10, DG.CurrentRow.Index).Value = "" Then
            CardG_Date1 = Format(SDate.Value, R_Date)
        Else
            CardG_Date1 = Format(DG.Item(10, DG.CurrentRow.Index).Value, R_Date)
        End If
        If DG.Item(11, DG.CurrentRow.Index).Value = "" Then
            CardG_Date2 = Format(SDate.Value, R_Date)
        Else
            CardG_Date2 = Format(DG.Item(11, DG.CurrentRow.Index).Value, R_Date)
        End If
        CardG_UPrice = Val(DG.Item(12, DG.CurrentRow.Index).Value)
        CardG_Total = Val(DG.Item(13, DG.CurrentRow.Index).Value)
        CardG_Kg = Val(DG.Item(14, DG.CurrentRow.Index).Value)
    End Sub

    ''' <summary>
    ''' Does the same copy as CmdCopy_Click, then blanks every cell instead of removing the row, so
    ''' the row count is unchanged.
    ''' </summary>
    Private Sub CmdCut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCut.Click
        On Error Resume Next
        If DG.RowCount = 0 Then Exit Sub
        CardG_Group = DG.Item(0, DG.CurrentRow.Index).Value
        CardG_Code = DG.Item(1, DG.CurrentRow.Index).Value
        CardG_Name = DG.Item(2, DG.CurrentRow.Index).Value
        CardG_Money = DG.Item(3, DG.CurrentRow.Index).Value
        CardG_RMoney = DG.Item(4, DG.CurrentRow.Index).Value
        CardG_Mensure = DG.Item(5, DG.CurrentRow.Index).Value
        CardG_Color = DG.Item(6, DG.CurrentRow.Index).Value
        CardG_Qty = Val(DG.Item(7, DG.CurrentRow.Index).Value)
        CardG_Type = DG.Item(8, DG.CurrentRow.Index).Value
        CardG_Note = DG.Item(9, DG.CurrentRow.Index).Value
        If DG.Item(10, DG.CurrentRow.Index).Value = "" Then
            CardG_Date1 = Format(SDate.Value, R_Date)
        Else
            CardG_Date1 = Format(DG.Item(10, DG.CurrentRow.Index).Value, R_Date)
        End If
        If DG.Item(11, DG.CurrentRow.Index).Value = "" Then
            CardG_Date2 = Format(SDate.Value, R_Date)
        Else
            CardG_Date2 = Format(DG.Item(11, DG.CurrentRow.Index).Value, R_Date)
        End If
        CardG_UPrice = Val(DG.Item(12, DG.CurrentRow.Index).Value)
        CardG_Total = Val(DG.Item(13, DG.CurrentRow.Index).Value)
        CardG_Kg = Val(DG.Item(14, DG.CurrentRow.Index).Value)
        DG.Item(0, DG.CurrentRow.Index).Value = ""
        DG.Item(1, DG.CurrentRow.Index).Value = ""
        DG.Item(2, DG.CurrentRow.Index).Value = ""
        DG.Item(3, DG.CurrentRow.Index).Value = ""
        DG.Item(4, DG.CurrentRow.Index).Value = ""
        DG.Item(5, DG.CurrentRow.Index).Value = ""
        DG.Item(6, DG.CurrentRow.Index).Value = ""
        DG.Item(7, DG.CurrentRow.Index).Value = ""
        DG.Item(8, DG.CurrentRow.Index).Value = ""
        DG.Item(9, DG.CurrentRow.Index).Value = ""
        DG.Item(10, DG.CurrentRow.Index).Value = ""
        DG.Item(11, DG.CurrentRow.Index).Value = ""
        DG.Item(12, DG.CurrentRow.Index).Value = ""
        DG.Item(13, DG.CurrentRow.Index).Value = ""
        DG.Item(14, DG.CurrentRow.Index).Value = ""
        SumNumbers()
    End Sub

    ''' <summary>
    ''' Asks for a count (default 1) and inserts that many copies of the stored row after the
    ''' current one, each new row becoming current. A zero, negative or non-numeric answer inserts
    ''' nothing.
    ''' </summary>
    Private Sub CmdPast_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdPast.Click
        On Error Resume Next
        i = Val(InputBox(LMessage(20), STitle, "1"))
        For j As Integer = 1 To i
            If DG.RowCount = 0 Then
                DG.Rows.Insert(0) : DG.CurrentCell = DG.Rows(0).Cells(0)
            Else
                DG.Rows.Insert(DG.CurrentRow.Index + 1) : DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(DG.CurrentCell.ColumnIndex)
            End If
            DG.Item(0, DG.CurrentRow.Index).Value = CardG_Group
            DG.Item(1, DG.CurrentRow.Index).Value = CardG_Code
            DG.Item(2, DG.CurrentRow.Index).Value = CardG_Name
            DG.Item(3, DG.CurrentRow.Index).Value = CardG_Money
            ' Column 4 passes through Ins_Num, and the stored value is kept when the result is
            ' empty. The value written is stored back, so each copy starts from the previous
            ' copy's value.
            DG.Item(4, DG.CurrentRow.Index).Value = Ins_Num(CardG_RMoney)
            If DG.Item(4, DG.CurrentRow.Index).Value = "" Then DG.Item(4, DG.CurrentRow.Index).Value = CardG_RMoney
            CardG_RMoney = DG.Item(4, DG.CurrentRow.Index).Value
            DG.Item(5, DG.CurrentRow.Index).Value = CardG_Mensure
            DG.Item(6, DG.CurrentRow.Index).Value = CardG_Color
            DG.Item(7, DG.CurrentRow.Index).Value = CardG_Qty
            DG.Item(8, DG.CurrentRow.Index).Value = CardG_Type
            DG.Item(9, DG.CurrentRow.Index).Value = CardG_Note
            DG.Item(10, DG.CurrentRow.Index).Value = CardG_Date1
            DG.Item(11, DG.CurrentRow.Index).Value = CardG_Date2
            DG.Item(12, DG.CurrentRow.Index).Value = CardG_UPrice
            DG.Item(13, DG.CurrentRow.Index).Value = CardG_Total
            DG.Item(14, DG.CurrentRow.Index).Value = CardG_Kg
        Next
        SumNumbers()
    End Sub
    Private Sub CmdDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdDel.Click
        If DG.RowCount = 0 Then Exit Sub
        If MsgBox(LMessage(6), vbYesNo + vbCritical, STitle) = vbYes Then
            DG.Rows.RemoveAt(DG.CurrentRow.Index)
            SumNumbers() : DG.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Searches the shown text of visible cells for SFind, starting just right of the current cell
    ''' and moving to later rows from column 0. It stops at the first hit and does not wrap to the
    ''' top. SFind is kept as the prompt's next default.
    ''' </summary>
    Private Sub CmdFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdFind.Click
        Dim i, j, StartTD As Integer
        If DG.RowCount = 0 Then Exit Sub
        SFind = InputBox(LMessage(21), STitle, SFind)
        If SFind <> "" Then
            StartTD = DG.CurrentCell.ColumnIndex + 1
            For i = DG.CurrentRow.Index To DG.RowCount - 1
                For j = StartTD To DG.ColumnCount - 1
                    If DG.Columns(j).Visible = False Then Continue For
                    ' InStr returns a 1-based position or 0, so any nonzero result counts as a
                    ' hit.
                    Ok = InStr(DG.Rows(i).Cells(j).FormattedValue, SFind)
                    If Ok Then DG.CurrentCell = DG.Rows(i).Cells(j) : DG.Focus() : Exit Sub
                Next j
                StartTD = 0
                Application.DoEvents()
            Next i
        End If
    End Sub

    ''' <summary>
    ''' Multiplies quantities by a factor. It changes column 7 in the Users_Check(11) layout,
    ''' otherwise column 6, with 8 recomputed, and zero quantities are left alone. Example: 2 × 3
    ''' gives 6, and with 12 in column 7, 8 becomes 72. Column 13 is redone on every row.
    ''' </summary>
    Private Sub CmdQty_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdQty.Click
        On Error Resume Next
        If DG.RowCount > 0 Then
            j = Val(InputBox(LMessage(23), STitle, "1"))
            If j = 0 Then Exit Sub
            With DG
                For i As Integer = 0 To .RowCount - 1
                    If Not Val(.Item(7, i).Value) = 0 And Users_Check(11) = True Then
                        .Item(7, i).Value = Val(.Item(7, i).Value) * j
                    ElseIf Not Val(.Item(6, i).Value) = 0 And Users_Check(11) = False Then
                        .Item(6, i).Value = Val(.Item(6, i).Value) * j
                        .Item(8, i).Value = Math.Round(Val(.Item(6, i).Value) * Val(.Item(7, i).Value), Users_Digits)
                    End If
                    If Users_Check(11) = True Then
                        .Item(13, i).Value = Math.Round(Val(.Item(7, i).Value) * Val(.Item(12, i).Value), Users_Digits)
                    Else
                        .Item(13, i).Value = Math.Round(Val(.Item(8, i).Value) * Val(.Item(12, i).Value), Users_Digits)
                    End If
                Next
            End With
            SumNumbers()
        End If
    End Sub

    ''' <summary>
    ''' Imports rows from FrmExcelE below the current row. Source columns are taken in order and
    ''' placed only in visible columns, so with column 0 hidden, source column 0 lands in column 1.
    ''' </summary>
    Private Sub CmdXls_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdXls.Click
        On Error Resume Next
        Dim DG1 As New FrmExcelE
        If DG1.ShowDialog(Me) = DialogResult.Yes Then
            Me.Cursor = Cursors.WaitCursor
            If DG.RowCount = 0 Then
                i = 0
            Else
                i = DG.CurrentRow.Index
            End If
            For i1 As Integer = 0 To DG1.DG.RowCount - 1
                If DG.RowCount = 0 Then
                    DG.Rows.Insert(0)
                Else
                    ' On an empty set the first row goes in at 0 with i still 0. After that, each
                    ' row goes after the previous one.
                    i = i + 1 : DG.Rows.Insert(i)
                End If
                j = 0
                For j1 As Integer = 0 To DG.ColumnCount - 1
                    If DG.Columns(j1).Visible = True Then
                        DG.Item(j1, i).Value = DG1.DG.Item(j, i1).Value.ToString : j = j + 1
                    End If
                Next
                Application.DoEvents()
            Next
            SumNumbers() : Me.Cursor = Cursors.Default
        End If
        DG1.Dispose()
    End Sub
    Private Sub CmdXls1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdXls1.Click
        ' Hands the current rows to ExpExcelE and shows it modally, owned by this form.
        ExpExcelE.DG = DG : ExpExcelE.ShowDialog(Me)
    End Sub
End Class
