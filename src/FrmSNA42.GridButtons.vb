' Holds the save path and the toolbar actions of the grid DG on FrmSNA42. S_Save checks the two
' header fields against the direction in NoInv, tests the note number with Is_Older, decides
' whether to post, then calls SS_Save, Majed and optionally Ref; Majed sets which buttons the user
' may use. Cell edits and grid actions recompute line totals and end in SumNumbers, whose footer
' totals run only while dano is True. Copy, cut and paste pass a row through the shared CardG_
' variables, and Excel import and export go through the FrmExcelA and ExpExcelA dialogs.
Imports ADODB
Imports Microsoft.VisualBasic.Compatibility
Imports MySql.Data.MySqlClient

Partial Public Class FrmSNA42
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Validates, optionally posts and stores the note, leaving Ok True only when the store went
    ''' through so callers can test it. Open_Net runs first, and Close_Net runs on every exit path,
    ''' including the early Cancel return. With IsRef True the grid is reloaded through Ref after a
    ''' successful save.
    ''' </summary>
    Private Sub S_Save(ByVal IsRef As Boolean)
        On Error Resume Next
        Call Open_Net()
        Call SumNumbers()
        ' Which header field must be filled depends on NoInv. For loading, SName holds the loading
        ' warehouse and Customer the truck; for unloading the roles swap, matching the labels
        ' Fill_Card sets.
        If SName.Text = "" And NoInv = "تحميل" Then
            MsgBox("لا تستطيع التخزين والترحيل دون إدخال مستودع التحميل", MsgBoxStyle.Exclamation, STitle)
            Ok = False
            SName.Focus()
        Else
            If Customer.Text = "" And NoInv = "تحميل" Then
                MsgBox("لا تستطيع التخزين والترحيل دون إدخال السيارة الشاحنة", MsgBoxStyle.Exclamation, STitle)
                Ok = False
                Customer.Focus()
            Else
                If SName.Text = "" And NoInv = "تفريغ" Then
                    MsgBox("لا تستطيع التخزين والترحيل دون إدخال السيارة الشاحنة", MsgBoxStyle.Exclamation, STitle)
                    Ok = False
                    SName.Focus()
                Else
                    If Customer.Text = "" And NoInv = "تفريغ" Then
                        MsgBox("لا تستطيع التخزين والترحيل دون إدخال مستودع التفريغ", MsgBoxStyle.Exclamation, STitle)
                        Ok = False
                        Customer.Focus()
                    Else
                        ' A blank number skips the duplicate check. Otherwise Is_Older sets Ok to
                        ' False when another note of code 7 already holds this number, or when its
                        ' query fails.
                        If Trim(NumInv.Text) = "" Then
                            Ok = True
                        Else
                            Call Is_Older()
                        End If
                        If Ok Then
                            ' The posting question is asked only when Users_Check(12) is False and
                            ' the note is not already posted; otherwise Send is forced True.
                            ' Without right 37 the answer defaults to 7, which is MsgBoxResult.No,
                            ' so the note is stored unposted.
                            If Users_Check(12) = False And Send = False Then
                                If Users_Check(37) = True Then
                                    i = MsgBox("هل تريد ترحيل المذكرة ؟", MsgBoxStyle.Question + MsgBoxStyle.YesNoCancel, STitle)
                                Else
                                    i = 7
                                End If
                                If i = MsgBoxResult.Cancel Then
                                    Ok = False
                                    Call Close_Net()
                                    Exit Sub
                                ElseIf i = MsgBoxResult.Yes Then
                                    Send = True
                                Else
                                    Send = False
                                End If
                            Else
                                Send = True
                            End If
                            ' SS_Save may clear Ok, so Is_Save(20) and Ref are gated on Ok again
                            ' after it returns; Majed runs either way to refresh button states.
                            If Ok Then
                                Call SS_Save()
                                Call Majed()
                                If Ok Then Is_Save(20) = True
                                NumInv.Focus()
                                If IsRef = True And Ok Then Call Ref()
                            End If
                        Else
                            ' Ok is False here because the number clashes. Read_NumB_Stock_F reads
                            ' a fresh number for code 7 into NumB and NumInv, and the user must
                            ' save again.
                            MsgBox("رقم المذكرة المدخل موجود مسبقاً ، سيتم تغييره أوتوماتيكياً ، قم بالحفظ من جديد", MsgBoxStyle.Exclamation, STitle)
                            Call Read_NumB_Stock_F("7", NumB, NumInv.Text)
                            NumInv.Focus()
                            Ok = False
                        End If
                    End If
                End If
            End If
        End If
        Call Close_Net()
    End Sub

    ''' <summary>
    ''' Sets control states from the user's rights. New_Edit(20) decides whether Save is enabled and
    ''' is cleared in two cases: a note whose CPay is -1 without right 130, or a note past its edit
    ''' window.
    ''' </summary>
    Private Sub Majed()
        On Error Resume Next
        If CPay = -1 And Users_CheckL(130) = False Then
            New_Edit(20) = False
        End If

        ' Without right 0 and with a positive Users_Text03 of N days, editing is allowed through
        ' the note date plus N-1 days. For N = 3 and a note dated day D, RDate is D+2, so Save is
        ' disabled from D+3 onward.
        If Users_CheckL(0) = False And New_Edit(20) = True And Val(Users_Text03) > 0 Then
            Dim RDate As Date = SDate.Value
            RDate = DateAdd("D", (Val(Users_Text03) - 1), RDate)
            If Now.Date > RDate Then
                New_Edit(20) = False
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
        ' With NumRec 0 printing is disabled whatever right 125 allows.
        If NumRec = 0 Then CmdPrint.Enabled = False
    End Sub

    ''' <summary>
    ''' Recomputes one row after a cell edit, only when its code in column 1 is not blank.
    ''' Users_Check(11) picks one of two layouts: when True, column 7 is the quantity and the total
    ''' in 13 is 7 times the unit price in 12; when False, column 8 is 6 times 7 and the total is 8
    ''' times 12. Example in the second layout: 3 in column 6 and 12 in column 7 give 36 in column
    ''' 8, and a unit price of 2.5 gives 90.
    ''' </summary>
    Private Sub Sum_Qty(ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next
        With DG
            If .Item(1, Row).Value <> "" Then
                If (Col = 6 Or Col = 7) And Users_Check(11) = False Then
                    .Item(8, Row).Value = Math.Round(Val(.Item(6, Row).Value) * Val(.Item(7, Row).Value), Users_Digits)
                ElseIf Col = 8 And Val(.Item(6, Row).Value) <> 0 And Users_Check(11) = False Then
                    .Item(7, Row).Value = Math.Round(Val(.Item(8, Row).Value) / Val(.Item(6, Row).Value), Users_Digits)
                End If
                If Users_Check(11) = True Then
                    .Item(13, Row).Value = Math.Round(Val(.Item(7, Row).Value) * Val(.Item(12, Row).Value), Users_Digits)
                Else
                    .Item(13, Row).Value = Math.Round(Val(.Item(8, Row).Value) * Val(.Item(12, Row).Value), Users_Digits)
                End If
                Call SumNumbers()
            End If
        End With
    End Sub

    ''' <summary>
    ''' Rebuilds the footer totals and renumbers the row headers. dano acts as both an enable switch
    ''' and a reentrancy guard: Fill_Card holds it False while loading, making this a no-op then,
    ''' and it is held False during the loop so nested calls return at once.
    ''' </summary>
    Private Sub SumNumbers()
        On Error Resume Next
        Dim K As Double = 0
        If Not dano Then Exit Sub
        dano = False

        SumNum.Text = 0
        SumLines.Text = 0
        SumKg.Text = 0
        If DG.RowCount > 0 Then
            For R As Integer = 0 To DG.RowCount - 1
                If Users_Check(11) = True Then
                    SumNum.Text = Val(SumNum.Text) + Val(DG.Item(7, R).Value)
                    SumKg.Text = Val(SumKg.Text) + (Val(DG.Item(7, R).Value) * Val(DG.Item(14, R).Value))
                Else
                    ' In the second layout K adds up column 6 so the footer can show both sums,
                    ' for example 36 / 3 for the row in Sum_Qty's example. The weight sum
                    ' multiplies the quantity column by the per-unit value in column 14.
                    K = K + Val(DG.Item(6, R).Value)
                    SumKg.Text = Val(SumKg.Text) + (Val(DG.Item(8, R).Value) * Val(DG.Item(14, R).Value))
                    SumNum.Text = Val(SumNum.Text) + Val(DG.Item(8, R).Value)
                End If
                ' Only rows with a code in column 1 count as lines, but every row gets its 1-based
                ' number in the header.
                If DG.Item(1, R).Value <> "" Then SumLines.Text = Val(SumLines.Text) + 1
                DG.Rows(R).HeaderCell.Value = (R + 1).ToString
            Next
            SumKg.Text = Math.Round(Val(SumKg.Text), Users_Digits)
            SumNum.Text = Math.Round(Val(SumNum.Text), Users_Digits)
            If K <> 0 Then SumNum.Text = SumNum.Text & " / " & K
        End If

        dano = True
    End Sub

    Private Sub CmdInsert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdInsert.Click
        On Error Resume Next
        ' On an empty grid the first row goes at index 0; otherwise the new row goes right below
        ' the current one and the cursor moves to it in the same column.
        If DG.RowCount = 0 Then
            DG.Rows.Insert(0)
            DG.CurrentCell = DG.Rows(0).Cells(0)
        Else
            DG.Rows.Insert(DG.CurrentRow.Index + 1)
            DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(DG.CurrentCell.ColumnIndex)
        End If
    End Sub

    ''' <summary>
    ''' Copies the current row into the shared CardG_ variables for CmdPast. Blank date cells in
    ''' columns 10 and 11 take the form date, formatted with R_Date.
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
    ''' Same capture as CmdCopy_Click, then blanks columns 0 to 14 of the row instead of removing
    ''' it, so row positions stay the same, and refreshes the totals.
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

        Call SumNumbers()
    End Sub

    ''' <summary>
    ''' Asks how many copies to paste, defaulting to 1, and inserts each below the current row. A
    ''' non-numeric or zero answer makes Val return 0, so the loop does not run.
    ''' </summary>
    Private Sub CmdPast_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdPast.Click
        On Error Resume Next
        i = Val(InputBox(LMessage(20), STitle, 1))
        For R As Integer = 1 To i
            If DG.RowCount = 0 Then
                DG.Rows.Insert(0)
                DG.CurrentCell = DG.Rows(0).Cells(0)
            Else
                DG.Rows.Insert(DG.CurrentRow.Index + 1)
                DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(DG.CurrentCell.ColumnIndex)
            End If
            DG.Item(0, DG.CurrentRow.Index).Value = CardG_Group
            DG.Item(1, DG.CurrentRow.Index).Value = CardG_Code
            DG.Item(2, DG.CurrentRow.Index).Value = CardG_Name
            DG.Item(3, DG.CurrentRow.Index).Value = CardG_Money
            ' Column 4 takes Ins_Num applied to the stored value, falling back to the stored value
            ' when that is blank. The result is written back to CardG_RMoney, so each further copy
            ' is derived from the one before it.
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
        Call SumNumbers()
    End Sub

    Private Sub CmdDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdDel.Click
        ' An empty grid does nothing; otherwise the current row is removed only after
        ' confirmation.
        If DG.RowCount = 0 Then
        ElseIf MsgBox(LMessage(6), vbCritical + vbYesNo, STitle) = vbYes Then
            DG.Rows.RemoveAt(DG.CurrentRow.Index)
            Call SumNumbers()
            DG.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Searches visible cells for the entered text, starting one cell to the right of the current
    ''' cell and continuing row by row to the end of the grid, without wrapping to the top. The
    ''' shared Ok field is overwritten with the match result.
    ''' </summary>
    Private Sub CmdFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdFind.Click
        If DG.RowCount = 0 Then Exit Sub
        SFind = InputBox(LMessage(21), STitle, SFind)
        If SFind = "" Then Exit Sub
        ' C is declared outside the loops so the first row starts at the current column plus one.
        ' Resetting it to 0 after each row makes later rows start at their first column.
        Dim C As Integer = DG.CurrentCell.ColumnIndex + 1
        For R As Integer = DG.CurrentRow.Index To DG.RowCount - 1
            For C = C To DG.ColumnCount - 1
                If Not DG.Columns.Item(C).Visible Then Continue For
                Ok = InStr(DG.Rows.Item(R).Cells(C).FormattedValue, SFind)
                If Ok Then
                    DG.CurrentCell = DG.Rows.Item(R).Cells(C)
                    DG.Focus()
                    Exit Sub
                End If
            Next
            C = 0
            Application.DoEvents()
        Next
    End Sub

    Private Sub CmdQty_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdQty.Click
        On Error Resume Next
        If DG.RowCount = 0 Then Exit Sub
        ' Multiplies every row's quantity by the entered factor, and 0 or non-numeric input exits.
        ' In the first layout column 7 is scaled; in the second, column 6 is scaled and column 8
        ' recomputed, so factor 2 turns 3 × 12 = 36 into 6 × 12 = 72. Totals in column 13 are
        ' recomputed for all rows.
        j = Val(InputBox(LMessage(23), STitle, 1))
        If j = 0 Then Exit Sub
        With DG
            For R As Integer = 0 To .RowCount - 1
                If Val(.Item(7, R).Value) <> 0 And Users_Check(11) = True Then
                    .Item(7, R).Value = Val(.Item(7, R).Value) * j
                ElseIf Val(.Item(6, R).Value) <> 0 And Users_Check(11) = False Then
                    .Item(6, R).Value = Val(.Item(6, R).Value) * j
                    .Item(8, R).Value = Math.Round(Val(.Item(6, R).Value) * Val(.Item(7, R).Value), Users_Digits)
                End If
                If Users_Check(11) = True Then
                    .Item(13, R).Value = Math.Round(Val(.Item(7, R).Value) * Val(.Item(12, R).Value), Users_Digits)
                Else
                    .Item(13, R).Value = Math.Round(Val(.Item(8, R).Value) * Val(.Item(12, R).Value), Users_Digits)
                End If
            Next
        End With
        Call SumNumbers()
    End Sub

    ''' <summary>
    ''' Imports rows from FrmExcelA below the current row when the dialog returns Yes. Source
    ''' columns are matched in order to DG's visible columns only, so the j-th source column fills
    ''' the j-th visible column.
    ''' </summary>
    Private Sub CmdXls_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdXls.Click
        On Error Resume Next
        Dim FrmExcelA As FrmExcelA = New FrmExcelA
        If FrmExcelA.ShowDialog(Me) = Windows.Forms.DialogResult.Yes Then
            Me.Cursor = Cursors.WaitCursor
            ' i tracks the insert position. On an empty grid the first row goes at 0 and i stays
            ' 0, so the next goes at 1; otherwise each row is inserted at the index after the
            ' previous one.
            If DG.RowCount = 0 Then
                i = 0
            Else
                i = DG.CurrentRow.Index
            End If
            For Row As Integer = 0 To FrmExcelA.DG.RowCount - 1
                If DG.RowCount = 0 Then
                    DG.Rows.Insert(0)
                Else
                    i = i + 1
                    DG.Rows.Insert(i)
                End If
                j = 0
                For Col As Integer = 0 To DG.ColumnCount - 1
                    If DG.Columns.Item(Col).Visible Then
                        DG.Item(Col, i).Value = FrmExcelA.DG.Item(j, Row).Value.ToString
                        j = j + 1
                    End If
                Next
                Application.DoEvents()
            Next
            Call SumNumbers()
            Me.Cursor = Cursors.Default
        End If
        ' The dialog is disposed whether or not the import ran.
        FrmExcelA.Dispose()
    End Sub

    Private Sub CmdXls1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdXls1.Click
        ' Hands this grid to the export dialog and shows it modally.
        My.Forms.ExpExcelA.DG = DG
        My.Forms.ExpExcelA.ShowDialog(Me)
    End Sub

End Class
