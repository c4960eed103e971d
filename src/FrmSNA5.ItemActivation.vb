' Handles in-place editing of DG's cells on this form. Activation_Item lays a combo box, text box
' or date picker over DG's current cell, records that cell in LastRow and LastCol, and sets
' bDoNotEdit. PSetCellValue reads whichever editor is still visible, writes the value to the given
' cell, hides the editor and clears bDoNotEdit. Numeric columns are written directly and may be
' held to a minimum unit price from Stock_A; other columns are handed to Check_Wafa.
' Activation_FrmAL6 opens the FrmALA6 dialog and copies one or more Stock_A items into consecutive
' rows of DG, inserting rows as it goes. All three methods run under On Error Resume Next, so a
' failing statement is skipped and the next one runs.
Partial Public Class FrmSNA5
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Picks the value's source by which editor is visible, checked in the order Text1, TDate,
    ''' ACombo1, so only the first visible one is read. If none is visible, nothing is written, but
    ''' bDoNotEdit is still reset to False, undoing the True that Activation_Item sets.
    ''' </summary>
    Private Sub PSetCellValue(ByVal Col As Integer, ByVal Row As Integer)  '------- Write Value On Select Cells
        ' An error, including one that Check_Wafa lets through to this caller, resumes at the
        ' statement after the failing one. So the editor is still hidden and bDoNotEdit is still
        ' reset even when the write or lookup fails.
        On Error Resume Next
        With DG
            If Text1.Visible = True Then    ' If Text1 Is Visible Then
                ' With Users_Check(11) set, columns 8 and 10 to 14 are numeric. Val keeps only the
                ' leading number of the text: "12.5kg" gives 12.5 and "abc" gives 0. Without the
                ' flag, the numeric range in the ElseIf below is 7 to 14. Any other column goes to
                ' Check_Wafa.
                If (Col = 8 Or (Col >= 10 And Col <= 14)) And Users_Check(11) = True Then
                    .Item(Col, Row).Value = Val(Text1.Text)
                    ' Sum_Qty is called with the edited column and row right after the write, and
                    ' again after each price correction below.
                    Sum_Qty(Col, Row)
                    ' The minimum price check runs only when Users_Check(18) is set,
                    ' Users_CheckL(0) is not set, and column 10, 12 or 13 was edited. Whichever of
                    ' the three was edited, the value compared with the floor is always column 12.
                    If Users_Check(18) = True And (Col = 10 Or Col = 12 Or Col = 13) And Users_CheckL(0) = False Then
                        ' Looks up the row's item by the code in column 2. Single quotes in the
                        ' code are doubled so they stay inside the SQL literal, and & "" turns a
                        ' Nothing cell into an empty string. SSP(1) is appended to the WHERE
                        ' clause as it stands.
                        Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(.Item(2, Row).Value & "", "'", "''") & "'" & SSP(1), "Stock_A", DS)
                        If DS.Tables("Stock_A").Rows.Count > 0 Then
                            ' The floor follows the unit in column 9: a match with Type1 uses
                            ' Sale01, a match with Type2 uses Sale11, and any other unit skips the
                            ' check. Example: column 9 equals Type1, Sale01 is 5 and column 12
                            ' holds 4, so the warning is shown and column 12 becomes 5. With 6 in
                            ' column 12 nothing changes.
                            If DS.Tables("Stock_A").Rows.Item(0).Item("Type1").ToString = .Item(9, Row).Value And Val(DS.Tables("Stock_A").Rows.Item(0).Item("Sale01").ToString) > Val(.Item(12, Row).Value) Then
                                MsgBox("السعر الإفرادي المدخل أقل من السعر المسموح به", MsgBoxStyle.Exclamation, STitle)
                                ' The floor is written back as text from the record, replacing the
                                ' entered price.
                                .Item(12, Row).Value = DS.Tables("Stock_A").Rows.Item(0).Item("Sale01").ToString
                                Sum_Qty(Col, Row)
                            ElseIf DS.Tables("Stock_A").Rows.Item(0).Item("Type2").ToString = .Item(9, Row).Value And Val(DS.Tables("Stock_A").Rows.Item(0).Item("Sale11").ToString) > Val(.Item(12, Row).Value) Then
                                MsgBox("السعر الإفرادي المدخل أقل من السعر المسموح به", MsgBoxStyle.Exclamation, STitle)
                                .Item(12, Row).Value = DS.Tables("Stock_A").Rows.Item(0).Item("Sale11").ToString
                                Sum_Qty(Col, Row)
                            End If
                        End If
                        ' DS is cleared once the check is done, so no Stock_A rows from this
                        ' lookup remain in DS when other code reads it.
                        DS.Clear()
                    End If
                ElseIf (Col >= 7 And Col <= 14) And Users_Check(11) = False Then
                    ' Same direct write as above, but for columns 7 to 14 in the layout used when
                    ' Users_Check(11) is off.
                    .Item(Col, Row).Value = Val(Text1.Text)
                    Sum_Qty(Col, Row)
                    If Users_Check(18) = True And (Col = 10 Or Col = 12 Or Col = 13) And Users_CheckL(0) = False Then
                        Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(.Item(2, Row).Value & "", "'", "''") & "'" & SSP(1), "Stock_A", DS)
                        If DS.Tables("Stock_A").Rows.Count > 0 Then
                            ' Without Users_Check(11), column 9 holds a computed number rather
                            ' than a unit, so the floor comes from the item's DefType instead:
                            ' True picks Sale01 and False picks Sale11. The DefType text is
                            ' converted to Boolean for the comparison.
                            If DS.Tables("Stock_A").Rows.Item(0).Item("DefType").ToString = True And Val(DS.Tables("Stock_A").Rows.Item(0).Item("Sale01").ToString) > Val(.Item(12, Row).Value) Then
                                MsgBox("السعر الإفرادي المدخل أقل من السعر المسموح به", MsgBoxStyle.Exclamation, STitle)
                                .Item(12, Row).Value = DS.Tables("Stock_A").Rows.Item(0).Item("Sale01").ToString
                                Sum_Qty(Col, Row)
                            ElseIf DS.Tables("Stock_A").Rows.Item(0).Item("DefType").ToString = False And Val(DS.Tables("Stock_A").Rows.Item(0).Item("Sale11").ToString) > Val(.Item(12, Row).Value) Then
                                MsgBox("السعر الإفرادي المدخل أقل من السعر المسموح به", MsgBoxStyle.Exclamation, STitle)
                                .Item(12, Row).Value = DS.Tables("Stock_A").Rows.Item(0).Item("Sale11").ToString
                                Sum_Qty(Col, Row)
                            End If
                        End If
                        DS.Clear()
                    End If
                Else
                    ' Text typed into any non-numeric column goes through Check_Wafa, which
                    ' decides whether and what to write.
                    Call Check_Wafa(Text1.Text, Col, Row)
                End If
                Text1.Visible = False
            ElseIf TDate.Visible = True Then
                ' The date is stored as text in year/month/day order. The '/' in the pattern is
                ' replaced by the current culture's date separator.
                .Item(Col, Row).Value = Format(TDate.Value, "yyyy/MM/dd")
                TDate.Visible = False
            ElseIf ACombo1.Visible = True Then
                ' Combo text is never written directly; Check_Wafa validates or looks it up first.
                Call Check_Wafa(ACombo1.Text, Col, Row)
                ACombo1.Visible = False
            End If
            ' Reset last, after whichever editor was used has been hidden.
            bDoNotEdit = False
        End With
    End Sub
    ''' <summary>
    ''' A selects the editor: 1 is the combo box, 2 the text box and 3 the date picker. Any other
    ''' value only records LastRow and LastCol and sets bDoNotEdit. Each editor takes the cell's
    ''' size and colours, is placed over the cell and receives focus.
    ''' </summary>
    Private Sub Activation_Item(ByVal A As Byte)  '------------- Activate Cells
        On Error Resume Next
        ' bDoNotEdit stays True until PSetCellValue writes the value back and resets it.
        bDoNotEdit = True
        ' LastRow and LastCol keep the edited cell's position while focus is in the overlaid
        ' editor.
        LastRow = DG.CurrentCell.RowIndex
        LastCol = DG.CurrentCell.ColumnIndex
        If A = 1 Then
            With DG.CurrentCell
                Dim r As Rectangle = DG.GetCellDisplayRectangle(.ColumnIndex, .RowIndex, True)
                ' MaxLength depends on the column and on Users_Check(11). A column not listed here
                ' keeps whatever MaxLength the combo had from its previous use; for example,
                ' column 9 without the flag.
                If LastCol = 0 Or LastCol = 1 Then
                    ACombo1.MaxLength = 50
                ElseIf LastCol = 5 And Users_Check(11) = True Then
                    ACombo1.MaxLength = 30
                ElseIf (LastCol = 6 Or LastCol = 7) And Users_Check(11) = True Then
                    ACombo1.MaxLength = 50
                ElseIf (LastCol = 5 Or LastCol = 6) And Users_Check(11) = False Then
                    ACombo1.MaxLength = 50
                ElseIf LastCol = 9 And Users_Check(11) = True Then
                    ACombo1.MaxLength = 10
                End If
                ACombo1.Size = DG.CurrentCell.Size
                ' The left edge mirrors the cell across DG's width, and DG's own position is added
                ' because r is relative to DG. Example: DG.Left 10, DG.Width 500, r.Left 100 and
                ' r.Width 80 give 10 + 500 - 80 - 100 = 330.
                ACombo1.Left = DG.Width - r.Width - r.Left + DG.Left
                ACombo1.Top = r.Top + DG.Top
                ACombo1.BackColor = DG.CurrentCell.Style.BackColor
                ACombo1.ForeColor = DG.CurrentCell.Style.ForeColor
                ACombo1.Visible = True
                ' Focus moves into the combo, so typing goes there instead of into the cell.
                ACombo1.Focus()
            End With
        ElseIf A = 2 Then
            With DG.CurrentCell
                Dim r As Rectangle = DG.GetCellDisplayRectangle(.ColumnIndex, .RowIndex, True)
                ' Text box limits: column 2 takes 20 characters, columns 3 and 15 take 50, column
                ' 4 takes 30, and every other column takes 12. The 12-character limit also bounds
                ' the numeric entries that PSetCellValue reads with Val.
                If LastCol = 2 Then
                    Text1.MaxLength = 20
                ElseIf LastCol = 3 Or LastCol = 15 Then
                    Text1.MaxLength = 50
                ElseIf LastCol = 4 Then
                    Text1.MaxLength = 30
                Else
                    Text1.MaxLength = 12
                End If
                ' Size, position and colours are set as for the combo, so the text box covers the
                ' cell exactly.
                Text1.Size = DG.CurrentCell.Size
                Text1.Left = DG.Width - r.Width - r.Left + DG.Left
                Text1.Top = r.Top + DG.Top
                Text1.BackColor = DG.CurrentCell.Style.BackColor
                Text1.ForeColor = DG.CurrentCell.Style.ForeColor
                Text1.Visible = True
                Text1.Focus()
            End With
        ElseIf A = 3 Then
            With DG.CurrentCell
                Dim r As Rectangle = DG.GetCellDisplayRectangle(.ColumnIndex, .RowIndex, True)
                ' The date picker gets no length limit; only its size, mirrored position and
                ' colours are set.
                TDate.Size = DG.CurrentCell.Size
                TDate.Left = DG.Width - r.Width - r.Left + DG.Left
                TDate.Top = r.Top + DG.Top
                TDate.BackColor = DG.CurrentCell.Style.BackColor
                TDate.ForeColor = DG.CurrentCell.Style.ForeColor
                TDate.Visible = True
                TDate.Focus()
            End With
        End If
    End Sub
    ''' <summary>
    ''' Lets the user pick items in FrmALA6 and copies them into DG, starting at the current row.
    ''' Nothing happens unless Users_CheckL(11) is set. Yes fills rows from every Stock_A record
    ''' whose SSelect is 'X'; OK fills rows from the rows selected in the dialog's DG; any other
    ''' result copies nothing. The Row argument is replaced by the current row index before use.
    ''' </summary>
    Private Sub Activation_FrmAL6(ByVal ttCode As String, ByVal ttName As String, ByVal ttGroup As String, ByVal Row As Integer)
        On Error Resume Next
        If Users_CheckL(11) = True Then
            Dim FRM As New FrmALA6
            ' The three arguments are stored in the form-level fields tCode, tName and tGroup
            ' before the dialog opens; they are not used otherwise.
            tCode = ttCode
            tName = ttName
            tGroup = ttGroup
            ' The result is stored in the form-level i. 6 is the value of DialogResult.Yes and is
            ' compared as a number, while OK is compared by name below.
            i = FRM.ShowDialog(Me)
            If i = 6 Then
                Row = DG.CurrentRow.Index
                ' Marked items are read in Code order, so rows are filled in that order.
                Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [SSelect] = 'X'" & SSP(1) & " Order By [Code]", "Stock_A", DS)
                ' This loop declares its own i, so the dialog result held in the field is not
                ' touched. The counter is 1-based, hence i - 1 as the table index.
                For i As Integer = 1 To DS.Tables("Stock_A").Rows.Count
                    ' Column 0 is filled with Users_Stock only when it is empty, so a store
                    ' already chosen for the row is kept.
                    If DG.Item(0, Row).Value = "" Then DG.Item(0, Row).Value = Users_Stock
                    DG.Item(1, Row).Value = DS.Tables("Stock_A").Rows.Item(i - 1).Item("SGroup").ToString
                    DG.Item(2, Row).Value = DS.Tables("Stock_A").Rows.Item(i - 1).Item("Code").ToString
                    DG.Item(3, Row).Value = DS.Tables("Stock_A").Rows.Item(i - 1).Item("NameA").ToString
                    ' With Users_Check(11): column 4 holds Serial1 or Serial2 and column 9 holds
                    ' Type1 or Type2, chosen together by DefType. Columns 6 and 7 hold Mensure and
                    ' Color, 8 the quantity, 10 NH, 11 VAT, 12 the price and 18 the balance.
                    If Users_Check(11) = True Then
                        If DS.Tables("Stock_A").Rows.Item(i - 1).Item("DefType").ToString = True Then
                            DG.Item(9, Row).Value = DS.Tables("Stock_A").Rows.Item(i - 1).Item("Type1").ToString
                            DG.Item(4, Row).Value = DS.Tables("Stock_A").Rows.Item(i - 1).Item("Serial1").ToString
                        Else
                            DG.Item(9, Row).Value = DS.Tables("Stock_A").Rows.Item(i - 1).Item("Type2").ToString
                            DG.Item(4, Row).Value = DS.Tables("Stock_A").Rows.Item(i - 1).Item("Serial2").ToString
                        End If
                        DG.Item(6, Row).Value = DS.Tables("Stock_A").Rows.Item(i - 1).Item("Mensure").ToString
                        DG.Item(7, Row).Value = DS.Tables("Stock_A").Rows.Item(i - 1).Item("Color").ToString
                        ' A quantity that Val reads as zero, including an empty cell, becomes 1; a
                        ' quantity already entered is kept.
                        If Val(DG.Item(8, Row).Value) = 0 Then DG.Item(8, Row).Value = 1
                        DG.Item(10, Row).Value = DS.Tables("Stock_A").Rows.Item(i - 1).Item("NH").ToString
                        ' A non-zero Users_ACC_T_VAT overrides the item's own VAT; zero falls back
                        ' to the item's VAT column.
                        If Users_ACC_T_VAT <> 0 Then
                            DG.Item(11, Row).Value = Users_ACC_T_VAT
                        Else
                            DG.Item(11, Row).Value = DS.Tables("Stock_A").Rows.Item(i - 1).Item("VAT").ToString
                        End If
                        ' The price is read with the unit just written to column 9 and the current
                        ' SCode, TSale, SolM and SMoney values, so those fields are read at the
                        ' moment each row is filled.
                        DG.Item(12, Row).Value = Get_UPrice(DG.Item(2, Row).Value, SCode.Text, DG.Item(9, Row).Value, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                        If Users_CheckL(16) = True Then
                            DG.Item(18, Row).Value = Read_Balance(DG.Item(2, Row).Value, DG.Item(0, Row).Value, DG.Item(6, Row).Value, DG.Item(7, Row).Value, DG.Item(9, Row).Value, Pay.Text)
                        End If
                    Else
                        ' Without Users_Check(11), the columns shift: 5 holds Mensure, 6 Color, 7
                        ' the count, 8 NumType, and 9 their product.
                        If DS.Tables("Stock_A").Rows.Item(i - 1).Item("DefType").ToString = True Then
                            DG.Item(4, Row).Value = DS.Tables("Stock_A").Rows.Item(i - 1).Item("Serial1").ToString
                        Else
                            DG.Item(4, Row).Value = DS.Tables("Stock_A").Rows.Item(i - 1).Item("Serial2").ToString
                        End If
                        DG.Item(5, Row).Value = DS.Tables("Stock_A").Rows.Item(i - 1).Item("Mensure").ToString
                        DG.Item(6, Row).Value = DS.Tables("Stock_A").Rows.Item(i - 1).Item("Color").ToString
                        If Val(DG.Item(7, Row).Value) = 0 Then DG.Item(7, Row).Value = 1
                        DG.Item(8, Row).Value = DS.Tables("Stock_A").Rows.Item(i - 1).Item("NumType").ToString
                        ' Column 9 is the count times NumType, rounded to Users_Digits places; for
                        ' example, 3 x 12 = 36. Math.Round rounds halves to even, so 0.5 x 5 = 2.5
                        ' with 0 digits gives 2.
                        DG.Item(9, Row).Value = Math.Round(Val(DG.Item(7, Row).Value) * Val(DG.Item(8, Row).Value), Users_Digits)
                        DG.Item(10, Row).Value = DS.Tables("Stock_A").Rows.Item(i - 1).Item("NH").ToString
                        If Users_ACC_T_VAT <> 0 Then
                            DG.Item(11, Row).Value = Users_ACC_T_VAT
                        Else
                            DG.Item(11, Row).Value = DS.Tables("Stock_A").Rows.Item(i - 1).Item("VAT").ToString
                        End If
                        ' Column 9 holds a number in this layout, so the price uses the item's
                        ' Type1 as the unit.
                        DG.Item(12, Row).Value = Get_UPrice(DG.Item(2, Row).Value, SCode.Text, DS.Tables("Stock_A").Rows.Item(i - 1).Item("Type1").ToString, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                        If Users_CheckL(16) = True Then
                            ' The balance is read with the Mensure and Color columns of this
                            ' layout and an empty unit.
                            DG.Item(18, Row).Value = Read_Balance(DG.Item(2, Row).Value, DG.Item(0, Row).Value, DG.Item(5, Row).Value, DG.Item(6, Row).Value, "", Pay.Text)
                        End If
                    End If
                    DG.Item(19, Row).Value = DS.Tables("Stock_A").Rows.Item(i - 1).Item("NameE").ToString
                    ' Read_KG is given DS and the table index of the current record, so DS is
                    ' cleared only after the loop ends.
                    DG.Item(20, Row).Value = Read_KG(DS, (i - 1), DG.Item(9, Row).Value)
                    ' Sum_Qty receives the current cell's column, which stays the same for every
                    ' row because the current cell keeps its column when it moves down.
                    Sum_Qty(DG.CurrentCell.ColumnIndex, Row)
                    ' A row is inserted below the filled one only while records remain, so no
                    ' empty row follows the last. Example: 3 marked items and current row 5 fill
                    ' rows 5, 6 and 7, inserting rows 6 and 7 on the way.
                    If i < DS.Tables("Stock_A").Rows.Count Then
                        Row += 1
                        DG.Rows.Insert(Row)
                        DG.CurrentCell = DG.Rows(Row).Cells(DG.CurrentCell.ColumnIndex)
                    End If
                    ' DoEvents lets the form process pending messages between rows while a long
                    ' list is copied.
                    Application.DoEvents()
                Next i
                DS.Clear()
            ElseIf i = Windows.Forms.DialogResult.OK Then
                ' The field i is reused as a count of processed selected rows, and compared with
                ' SelectedRows.Count to decide whether another row is needed.
                i = 0
                Row = DG.CurrentRow.Index
                For Each rw As DataGridViewRow In FRM.DG.SelectedRows
                    ' Each selected row's column 0 is put into the query unquoted, as a Number
                    ' value.
                    Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [Number] = " & FRM.DG.Item(0, rw.Index).Value, "Stock_A", DS)
                    ' i counts every selected row, including one whose Number finds no record;
                    ' such a row fills nothing.
                    i += 1
                    If DS.Tables("Stock_A").Rows.Count > 0 Then
                        If DG.Item(0, Row).Value = "" Then DG.Item(0, Row).Value = Users_Stock
                        DG.Item(1, Row).Value = DS.Tables("Stock_A").Rows.Item(0).Item("SGroup").ToString
                        DG.Item(2, Row).Value = DS.Tables("Stock_A").Rows.Item(0).Item("Code").ToString
                        DG.Item(3, Row).Value = DS.Tables("Stock_A").Rows.Item(0).Item("NameA").ToString
                        If Users_Check(11) = True Then
                            If DS.Tables("Stock_A").Rows.Item(0).Item("DefType").ToString = True Then
                                DG.Item(9, Row).Value = DS.Tables("Stock_A").Rows.Item(0).Item("Type1").ToString
                                DG.Item(4, Row).Value = DS.Tables("Stock_A").Rows.Item(0).Item("Serial1").ToString
                            Else
                                DG.Item(9, Row).Value = DS.Tables("Stock_A").Rows.Item(0).Item("Type2").ToString
                                DG.Item(4, Row).Value = DS.Tables("Stock_A").Rows.Item(0).Item("Serial2").ToString
                            End If
                            DG.Item(6, Row).Value = DS.Tables("Stock_A").Rows.Item(0).Item("Mensure").ToString
                            DG.Item(7, Row).Value = DS.Tables("Stock_A").Rows.Item(0).Item("Color").ToString
                            If Val(DG.Item(8, Row).Value) = 0 Then DG.Item(8, Row).Value = 1
                            DG.Item(10, Row).Value = DS.Tables("Stock_A").Rows.Item(0).Item("NH").ToString
                            If Users_ACC_T_VAT <> 0 Then
                                DG.Item(11, Row).Value = Users_ACC_T_VAT
                            Else
                                DG.Item(11, Row).Value = DS.Tables("Stock_A").Rows.Item(0).Item("VAT").ToString
                            End If
                            DG.Item(12, Row).Value = Get_UPrice(DG.Item(2, Row).Value, SCode.Text, DG.Item(9, Row).Value, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                            If Users_CheckL(16) = True Then
                                DG.Item(18, Row).Value = Read_Balance(DG.Item(2, Row).Value, DG.Item(0, Row).Value, DG.Item(6, Row).Value, DG.Item(7, Row).Value, DG.Item(9, Row).Value, Pay.Text)
                            End If
                        Else
                            If DS.Tables("Stock_A").Rows.Item(0).Item("DefType").ToString = True Then
                                DG.Item(4, Row).Value = DS.Tables("Stock_A").Rows.Item(0).Item("Serial1").ToString
                            Else
                                DG.Item(4, Row).Value = DS.Tables("Stock_A").Rows.Item(0).Item("Serial2").ToString
                            End If
                            DG.Item(5, Row).Value = DS.Tables("Stock_A").Rows.Item(0).Item("Mensure").ToString
                            DG.Item(6, Row).Value = DS.Tables("Stock_A").Rows.Item(0).Item("Color").ToString
                            If Val(DG.Item(7, Row).Value) = 0 Then DG.Item(7, Row).Value = 1
                            DG.Item(8, Row).Value = DS.Tables("Stock_A").Rows.Item(0).Item("NumType").ToString
                            DG.Item(9, Row).Value = Math.Round(Val(DG.Item(7, Row).Value) * Val(DG.Item(8, Row).Value), Users_Digits)
                            DG.Item(10, Row).Value = DS.Tables("Stock_A").Rows.Item(0).Item("NH").ToString
                            If Users_ACC_T_VAT <> 0 Then
                                DG.Item(11, Row).Value = Users_ACC_T_VAT
                            Else
                                DG.Item(11, Row).Value = DS.Tables("Stock_A").Rows.Item(0).Item("VAT").ToString
                            End If
                            DG.Item(12, Row).Value = Get_UPrice(DG.Item(2, Row).Value, SCode.Text, DS.Tables("Stock_A").Rows.Item(0).Item("Type1").ToString, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                            If Users_CheckL(16) = True Then
                                DG.Item(18, Row).Value = Read_Balance(DG.Item(2, Row).Value, DG.Item(0, Row).Value, DG.Item(5, Row).Value, DG.Item(6, Row).Value, "", Pay.Text)
                            End If
                        End If
                        DG.Item(19, Row).Value = DS.Tables("Stock_A").Rows.Item(0).Item("NameE").ToString
                        ' Each query fetches one Number, and only its first row is used.
                        DG.Item(20, Row).Value = Read_KG(DS, 0, DG.Item(9, Row).Value)
                        Sum_Qty(DG.CurrentCell.ColumnIndex, Row)
                        ' As in the Yes branch, no row is inserted after the last selected item.
                        If i < FRM.DG.SelectedRows.Count Then
                            Row += 1
                            DG.Rows.Insert(Row)
                            DG.CurrentCell = DG.Rows(Row).Cells(DG.CurrentCell.ColumnIndex)
                        End If
                        Application.DoEvents()
                    End If
                    ' DS is cleared for each selected row, before the next Number is read.
                    DS.Clear()
                Next rw
            End If
            ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here
            ' after its selection has been read.
            FRM.Dispose()
        End If
    End Sub
End Class
