' Drives the keyboard and mouse handling of form FrmANA6's two entry grids, DG2 and DG4, and of
' the record navigation bar. Keys and double-clicks pass to pEditGrid, Activation_Item or the
' lookup forms. Each grid's edit handlers return values to the last edited cell through
' PSetCellValue and the shared LastCol, LastRow and bDoNotEdit fields. F5–F7 keep one copied row
' in the CardG_ fields, which both grids share. FillDataSetAndView loads the record numbers into
' Id_Number, and the Move buttons step through that list to set NumRec and call Fill_Card.
Partial Public Class FrmANA6
    Inherits System.Windows.Forms.Form

    '******************************************************************************************
    '-------------------------------------DG2 Events----------------------------------------------
    '******************************************************************************************
    Private Sub DG2_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles DG2.KeyDown
        ' Any error in the branches below, such as no current cell, is skipped and the handler
        ' runs on to its end.
        On Error Resume Next
        If DG2.RowCount > 0 Then

            ' F2 calls pEditGrid for grid 2 with Chr(0) instead of a typed character, which
            ' DG2_KeyPress sends for ordinary keys.
            If e.KeyCode = Keys.F2 Then
                ' The first argument, 2, selects DG2; the DG4 handlers pass 4 to the same helpers.
                pEditGrid(2, Chr(0), DG2.CurrentCell.ColumnIndex, DG2.CurrentCell.RowIndex)
            ElseIf e.KeyCode = Keys.F3 And DG2.CurrentCell.RowIndex > 0 Then
                ' F3 copies the value above into the same column, so a value typed once on row 3
                ' can be repeated on row 4. Row 0 has no row above and is excluded.
                DG2(DG2.CurrentCell.ColumnIndex, DG2.CurrentRow.Index).Value = DG2(DG2.CurrentCell.ColumnIndex, DG2.CurrentRow.Index - 1).Value
            ElseIf e.KeyCode = Keys.F4 And DG2.CurrentCell.ColumnIndex = 0 Then
                ' F4 on the code column opens FrmAL6 with the code and a blank name. On the name
                ' column it passes only the name, so the lookup gets whichever value the user was
                ' on.
                Activation_FrmAL6(DG2(0, DG2.CurrentRow.Index).Value, "", 0)
            ElseIf e.KeyCode = Keys.F4 And DG2.CurrentCell.ColumnIndex = 1 Then
                Activation_FrmAL6("", DG2(1, DG2.CurrentRow.Index).Value, 0)
            ElseIf e.KeyCode = Keys.F4 And DG2.CurrentCell.ColumnIndex = 2 Then
                ' Columns 2 and 3 load ACombo2 with the distinct Mensure or Color values from
                ' Stock_B, open it over the cell, and preset its text to the cell's value.
                Read_Text(ACombo2, "Stock_B", "Mensure")
                Activation_Item(2, 1)
                ACombo2.Text = DG2(2, DG2.CurrentRow.Index).Value

            ElseIf e.KeyCode = Keys.F4 And DG2.CurrentCell.ColumnIndex = 3 Then
                Read_Text(ACombo2, "Stock_B", "Color")
                Activation_Item(2, 1)
                ACombo2.Text = DG2(3, DG2.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.F4 And DG2.CurrentCell.ColumnIndex = 4 Then
                ' Column 4 uses Read_TSale to fill its list instead of a Stock_B column.
                Read_TSale(ACombo2)
                Activation_Item(2, 1)
                ACombo2.Text = DG2(4, DG2.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.F4 And DG2.CurrentCell.ColumnIndex = 6 And Users_Check(11) = True Then
                ' Column 6 opens only when Users_Check(11) is True, and its list depends on the
                ' code in column 0 of the same row.
                Read_Type(ACombo2, DG2(0, DG2.CurrentRow.Index).Value)
                Activation_Item(2, 1)
                ACombo2.Text = DG2(6, DG2.CurrentRow.Index).Value

            ElseIf e.KeyCode = Keys.F5 Then
                ' F5 copies all nine cells of the row into the CardG_ fields. Quantity, unit price
                ' and total go through Val, so a blank or non-numeric cell becomes 0.
                CardG_Code = DG2(0, DG2.CurrentRow.Index).Value
                CardG_Name = DG2(1, DG2.CurrentRow.Index).Value
                CardG_Mensure = DG2(2, DG2.CurrentRow.Index).Value
                CardG_Color = DG2(3, DG2.CurrentRow.Index).Value
                CardG_Note = DG2(4, DG2.CurrentRow.Index).Value
                CardG_Qty = Val(DG2(5, DG2.CurrentRow.Index).Value)
                CardG_Type = DG2(6, DG2.CurrentRow.Index).Value
                CardG_UPrice = Val(DG2(7, DG2.CurrentRow.Index).Value)
                CardG_Total = Val(DG2(8, DG2.CurrentRow.Index).Value)
            ElseIf e.KeyCode = Keys.F6 Then
                ' F6 is a cut: it copies the row exactly as F5 does, then blanks every cell and
                ' calls SumNumbers so the totals drop the row.
                CardG_Code = DG2(0, DG2.CurrentRow.Index).Value
                CardG_Name = DG2(1, DG2.CurrentRow.Index).Value
                CardG_Mensure = DG2(2, DG2.CurrentRow.Index).Value
                CardG_Color = DG2(3, DG2.CurrentRow.Index).Value
                CardG_Note = DG2(4, DG2.CurrentRow.Index).Value
                CardG_Qty = Val(DG2(5, DG2.CurrentRow.Index).Value)
                CardG_Type = DG2(6, DG2.CurrentRow.Index).Value
                CardG_UPrice = Val(DG2(7, DG2.CurrentRow.Index).Value)
                CardG_Total = Val(DG2(8, DG2.CurrentRow.Index).Value)

                DG2(0, DG2.CurrentRow.Index).Value = ""
                DG2(1, DG2.CurrentRow.Index).Value = ""
                DG2(2, DG2.CurrentRow.Index).Value = ""
                DG2(3, DG2.CurrentRow.Index).Value = ""
                DG2(4, DG2.CurrentRow.Index).Value = ""
                DG2(5, DG2.CurrentRow.Index).Value = ""
                DG2(6, DG2.CurrentRow.Index).Value = ""
                DG2(7, DG2.CurrentRow.Index).Value = ""
                DG2(8, DG2.CurrentRow.Index).Value = ""
                SumNumbers()

            ElseIf e.KeyCode = Keys.F7 Then
                ' F7 pastes the last F5/F6 copy into the current row. The CardG_ fields are shared
                ' with DG4, whose copy fills only the first six. After copying in DG4, a paste
                ' here brings the DG4 values plus the type, unit price and total left from an
                ' earlier DG2 copy.
                DG2(0, DG2.CurrentRow.Index).Value = CardG_Code
                DG2(1, DG2.CurrentRow.Index).Value = CardG_Name
                DG2(2, DG2.CurrentRow.Index).Value = CardG_Mensure
                DG2(3, DG2.CurrentRow.Index).Value = CardG_Color
                DG2(4, DG2.CurrentRow.Index).Value = CardG_Note
                DG2(5, DG2.CurrentRow.Index).Value = CardG_Qty
                DG2(6, DG2.CurrentRow.Index).Value = CardG_Type
                DG2(7, DG2.CurrentRow.Index).Value = CardG_UPrice
                DG2(8, DG2.CurrentRow.Index).Value = CardG_Total
                SumNumbers()
            ElseIf e.KeyCode = Keys.F8 Then
                ' F8 removes the current row, and SumNumbers runs afterward so the totals no
                ' longer include it.
                DG2.Rows.RemoveAt(DG2.CurrentRow.Index)
                SumNumbers()
            ElseIf e.KeyCode = Keys.Enter Then
                ' Suppressing the key stops the grid's own Enter handling, which would move the
                ' cell down, so only the column walk below moves it.
                e.SuppressKeyPress = True
                If DG2.CurrentCell.ColumnIndex < DG2.ColumnCount - 1 Then
                    ' Walks right to the next visible column. With 9 columns, from column 4 with
                    ' column 5 hidden, i passes 5, stops at 6, and column 6 becomes current.
                    i = DG2.CurrentCell.ColumnIndex
                    While i < DG2.ColumnCount - 1
                        i = i + 1
                        If DG2.Columns(i).Visible = True Then
                            DG2.CurrentCell = DG2.Rows(DG2.CurrentRow.Index).Cells(i)
                            Exit While
                        End If
                    End While
                    ' When no later visible column was found, jump to column 0 of the next row.
                    ' On the last row that row does not exist, On Error Resume Next skips the
                    ' error and the current cell stays put.
                    If i = DG2.ColumnCount - 1 And Not DG2.Columns(i).Visible Then DG2.CurrentCell = DG2.Rows(DG2.CurrentRow.Index + 1).Cells(0)
                Else
                    ' MOVE DOWN
                    If DG2.CurrentRow.Index + 1 <> DG2.RowCount Then DG2.CurrentCell = DG2.Rows(DG2.CurrentRow.Index + 1).Cells(0)
                End If
                ' Lets pending window messages run so the new current cell is drawn before the
                ' handler returns.
                Application.DoEvents()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Double-click opens the same lookups as F4 on the same columns, including the Users_Check(11)
    ''' condition on column 6. This handler has no On Error guard.
    ''' </summary>
    Private Sub DG2_CellDoubleClick(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG2.CellDoubleClick
        If DG2.CurrentCell.ColumnIndex = 0 Then
            Activation_FrmAL6(DG2(0, DG2.CurrentRow.Index).Value, "", 0)
        ElseIf DG2.CurrentCell.ColumnIndex = 1 Then
            Activation_FrmAL6("", DG2(1, DG2.CurrentRow.Index).Value, 0)
        ElseIf DG2.CurrentCell.ColumnIndex = 2 Then
            Read_Text(ACombo2, "Stock_B", "Mensure")
            Activation_Item(2, 1)
            ACombo2.Text = DG2(2, DG2.CurrentRow.Index).Value

        ElseIf DG2.CurrentCell.ColumnIndex = 3 Then
            Read_Text(ACombo2, "Stock_B", "Color")
            Activation_Item(2, 1)
            ACombo2.Text = DG2(3, DG2.CurrentRow.Index).Value
        ElseIf DG2.CurrentCell.ColumnIndex = 4 Then
            Read_TSale(ACombo2)
            Activation_Item(2, 1)
            ACombo2.Text = DG2(4, DG2.CurrentRow.Index).Value
        ElseIf DG2.CurrentCell.ColumnIndex = 6 And Users_Check(11) = True Then
            Read_Type(ACombo2, DG2(0, DG2.CurrentRow.Index).Value)
            Activation_Item(2, 1)
            ACombo2.Text = DG2(6, DG2.CurrentRow.Index).Value
        End If
    End Sub

    ''' <summary>
    ''' A click while bDoNotEdit is set calls PSetCellValue for the last edited cell (LastCol,
    ''' LastRow) before the click takes effect.
    ''' </summary>
    Private Sub DG2_CellClick(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG2.CellClick
        If bDoNotEdit Then PSetCellValue(2, LastCol, LastRow)

    End Sub

    Private Sub DG2_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles DG2.KeyPress
        ' Every typed character is passed with the current column and row, so pEditGrid decides
        ' which keys start an edit.
        pEditGrid(2, e.KeyChar, DG2.CurrentCell.ColumnIndex, DG2.CurrentCell.RowIndex)
    End Sub
    ''' <summary>
    ''' Handles keys in Text4, the text editor shown over a DG4 cell.
    ''' </summary>
    Private Sub Text4_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles Text4.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
            Case Keys.Enter
                ' Enter first calls PSetCellValue for the edited cell, then returns focus to DG4
                ' and moves the current cell.
                PSetCellValue(4, LastCol, LastRow)
                DG4.Focus()
                ' The branch is chosen from LastCol, but the walk starts from DG4's current cell.
                If LastCol < DG4.ColumnCount - 1 Then
                    i = DG4.CurrentCell.ColumnIndex
                    While i < DG4.ColumnCount - 1
                        i = i + 1
                        If DG4.Columns(i).Visible = True Then
                            DG4.CurrentCell = DG4.Rows(DG4.CurrentRow.Index).Cells(i)
                            Exit While
                        End If
                    End While
                    ' This runs whenever i ends on the last column, even if the loop has just
                    ' selected it. With 6 columns, from column 4 with column 5 visible, the loop
                    ' selects column 5 with i = 5, and this line moves on to column 0 of the next
                    ' row.
                    If i = DG4.ColumnCount - 1 Then DG4.CurrentCell = DG4.Rows(DG4.CurrentRow.Index + 1).Cells(0)
                Else
                    ' MOVE DOWN
                    If DG4.CurrentRow.Index + 1 <> DG4.RowCount Then DG4.CurrentCell = DG4.Rows(DG4.CurrentRow.Index + 1).Cells(0)
                End If
            ' Escape does not call PSetCellValue: it clears bDoNotEdit, hides the editor and
            ' returns focus to the grid.
            Case Keys.Escape
                bDoNotEdit = False
                Text4.Visible = False
                DG4.Focus()

            ' Up and Down call PSetCellValue, then send the same arrow key to DG4 once it has
            ' focus, so the grid moves its own selection one row.
            Case Keys.Up
                PSetCellValue(4, LastCol, LastRow)
                DG4.Focus()
                SendKeys.Send("{Up}")
            Case Keys.Down
                PSetCellValue(4, LastCol, LastRow)
                DG4.Focus()
                SendKeys.Send("{Down}")
        End Select
    End Sub
    ''' <summary>
    ''' Handles keys in ACombo4, the DG4 drop-down, with the same Enter and Escape steps as Text4
    ''' but no Up or Down handling. Arrows stay in the combo box to move through its list.
    ''' </summary>
    Private Sub ACombo4_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles ACombo4.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
            Case Keys.Enter
                PSetCellValue(4, LastCol, LastRow)
                DG4.Focus()
                If LastCol < DG4.ColumnCount - 1 Then
                    i = DG4.CurrentCell.ColumnIndex
                    While i < DG4.ColumnCount - 1
                        i = i + 1
                        If DG4.Columns(i).Visible = True Then
                            DG4.CurrentCell = DG4.Rows(DG4.CurrentRow.Index).Cells(i)
                            Exit While
                        End If
                    End While
                    If i = DG4.ColumnCount - 1 Then DG4.CurrentCell = DG4.Rows(DG4.CurrentRow.Index + 1).Cells(0)
                Else
                    ' MOVE DOWN
                    If DG4.CurrentRow.Index + 1 <> DG4.RowCount Then DG4.CurrentCell = DG4.Rows(DG4.CurrentRow.Index + 1).Cells(0)
                End If
            Case Keys.Escape
                bDoNotEdit = False
                ACombo4.Visible = False
                DG4.Focus()
        End Select
    End Sub
    '******************************************************************************************
    '-------------------------------------DG4 Events----------------------------------------------
    '******************************************************************************************
    Private Sub DG4_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles DG4.KeyDown
        ' Errors in the branches below, such as no current cell, are skipped.
        On Error Resume Next
        If DG4.RowCount > 0 Then

            If e.KeyCode = Keys.F2 Then
                ' F2 calls pEditGrid for grid 4 with Chr(0) instead of a typed character.
                pEditGrid(4, Chr(0), DG4.CurrentCell.ColumnIndex, DG4.CurrentCell.RowIndex)
            ElseIf e.KeyCode = Keys.F3 And DG4.CurrentCell.RowIndex > 0 Then
                ' F3 copies the value from the row above in the same column, except on row 0.
                DG4(DG4.CurrentCell.ColumnIndex, DG4.CurrentRow.Index).Value = DG4(DG4.CurrentCell.ColumnIndex, DG4.CurrentRow.Index - 1).Value
            ElseIf e.KeyCode = Keys.F4 And DG4.CurrentCell.ColumnIndex = 0 Then
                ' DG4 uses lookup form FrmAL1 in place of FrmAL6, with the code or the name taken
                ' as in DG2.
                Activation_FrmAL1(DG4(0, DG4.CurrentRow.Index).Value, "", 0)
            ElseIf e.KeyCode = Keys.F4 And DG4.CurrentCell.ColumnIndex = 1 Then
                Activation_FrmAL1("", DG4(1, DG4.CurrentRow.Index).Value, 0)
            ElseIf e.KeyCode = Keys.F4 And DG4.CurrentCell.ColumnIndex = 3 Then
                ' The column 3 list always holds two entries, the current texts of Type1 and
                ' Type2, rebuilt each time it opens.
                ACombo4.Items.Clear()
                ACombo4.Items.Add(Type1.Text)
                ACombo4.Items.Add(Type2.Text)
                Activation_Item(4, 1)
                ACombo4.Text = DG4(3, DG4.CurrentRow.Index).Value

            ElseIf e.KeyCode = Keys.F5 Then
                ' F5 here copies only columns 0 to 5. CardG_Type, CardG_UPrice and CardG_Total
                ' keep whatever an earlier DG2 copy left in them.
                CardG_Code = DG4(0, DG4.CurrentRow.Index).Value
                CardG_Name = DG4(1, DG4.CurrentRow.Index).Value
                CardG_Mensure = DG4(2, DG4.CurrentRow.Index).Value
                CardG_Color = DG4(3, DG4.CurrentRow.Index).Value
                CardG_Note = DG4(4, DG4.CurrentRow.Index).Value
                CardG_Qty = Val(DG4(5, DG4.CurrentRow.Index).Value)
            ElseIf e.KeyCode = Keys.F6 Then
                ' F6 cuts columns 0 to 5. Unlike DG2, no SumNumbers call follows in F6, F7 or F8.
                CardG_Code = DG4(0, DG4.CurrentRow.Index).Value
                CardG_Name = DG4(1, DG4.CurrentRow.Index).Value
                CardG_Mensure = DG4(2, DG4.CurrentRow.Index).Value
                CardG_Color = DG4(3, DG4.CurrentRow.Index).Value
                CardG_Note = DG4(4, DG4.CurrentRow.Index).Value
                CardG_Qty = Val(DG4(5, DG4.CurrentRow.Index).Value)

                DG4(0, DG4.CurrentRow.Index).Value = ""
                DG4(1, DG4.CurrentRow.Index).Value = ""
                DG4(2, DG4.CurrentRow.Index).Value = ""
                DG4(3, DG4.CurrentRow.Index).Value = ""
                DG4(4, DG4.CurrentRow.Index).Value = ""
                DG4(5, DG4.CurrentRow.Index).Value = ""
            ElseIf e.KeyCode = Keys.F7 Then
                ' F7 writes the six shared CardG_ values back into columns 0 to 5 of the current
                ' row.
                DG4(0, DG4.CurrentRow.Index).Value = CardG_Code
                DG4(1, DG4.CurrentRow.Index).Value = CardG_Name
                DG4(2, DG4.CurrentRow.Index).Value = CardG_Mensure
                DG4(3, DG4.CurrentRow.Index).Value = CardG_Color
                DG4(4, DG4.CurrentRow.Index).Value = CardG_Note
                DG4(5, DG4.CurrentRow.Index).Value = CardG_Qty
            ElseIf e.KeyCode = Keys.F8 Then
                DG4.Rows.RemoveAt(DG4.CurrentRow.Index)
            ElseIf e.KeyCode = Keys.Enter Then
                ' Enter is suppressed and replaced by the walk to the next visible column.
                e.SuppressKeyPress = True
                If DG4.CurrentCell.ColumnIndex < DG4.ColumnCount - 1 Then
                    i = DG4.CurrentCell.ColumnIndex
                    While i < DG4.ColumnCount - 1
                        i = i + 1
                        If DG4.Columns(i).Visible = True Then
                            DG4.CurrentCell = DG4.Rows(DG4.CurrentRow.Index).Cells(i)
                            Exit While
                        End If
                    End While
                    ' As in Text4, landing on the last column, visible or not, moves on to column
                    ' 0 of the next row.
                    If i = DG4.ColumnCount - 1 Then DG4.CurrentCell = DG4.Rows(DG4.CurrentRow.Index + 1).Cells(0)
                Else
                    ' MOVE DOWN
                    If DG4.CurrentRow.Index + 1 <> DG4.RowCount Then DG4.CurrentCell = DG4.Rows(DG4.CurrentRow.Index + 1).Cells(0)
                End If
                ' Processes pending messages so the move is drawn at once.
                Application.DoEvents()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Double-click opens the same lookups as F4 for columns 0, 1 and 3.
    ''' </summary>
    Private Sub DG4_CellDoubleClick(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG4.CellDoubleClick
        If DG4.CurrentCell.ColumnIndex = 0 Then
            Activation_FrmAL1(DG4(0, DG4.CurrentRow.Index).Value, "", 0)

        ElseIf DG4.CurrentCell.ColumnIndex = 1 Then
            Activation_FrmAL1("", DG4(1, DG4.CurrentRow.Index).Value, 0)
        ElseIf DG4.CurrentCell.ColumnIndex = 3 Then
            ACombo4.Items.Clear()
            ACombo4.Items.Add(Type1.Text)
            ACombo4.Items.Add(Type2.Text)
            Activation_Item(4, 1)
            ACombo4.Text = DG4(3, DG4.CurrentRow.Index).Value
        End If
    End Sub

    ''' <summary>
    ''' A click while an edit is open calls PSetCellValue for DG4's last edited cell (LastCol,
    ''' LastRow).
    ''' </summary>
    Private Sub DG4_CellClick(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG4.CellClick
        If bDoNotEdit Then PSetCellValue(4, LastCol, LastRow)
    End Sub

    Private Sub DG4_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles DG4.KeyPress
        ' Passes each typed character to pEditGrid for grid 4.
        pEditGrid(4, e.KeyChar, DG4.CurrentCell.ColumnIndex, DG4.CurrentCell.RowIndex)
    End Sub

    '******************************************************************************************

    Private Sub DG2_CellFormatting(sender As System.Object, e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG2.CellFormatting, DG4.CellFormatting
        ' One handler serves both grids and sets both grids' row colors on every formatting call:
        ' rows alternate violet and white.
        DG2.DefaultCellStyle.BackColor = Color.Violet
        DG2.AlternatingRowsDefaultCellStyle.BackColor = Color.White
        DG4.DefaultCellStyle.BackColor = Color.Violet
        DG4.AlternatingRowsDefaultCellStyle.BackColor = Color.White


    End Sub

    Private Sub DG1_CellFormatting(sender As System.Object, e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG1.CellFormatting, DG3.CellFormatting
        ' DG1 and DG3 share this handler: rows alternate yellow and white.
        DG1.DefaultCellStyle.BackColor = Color.Yellow
        DG1.AlternatingRowsDefaultCellStyle.BackColor = Color.White

        DG3.DefaultCellStyle.BackColor = Color.Yellow
        DG3.AlternatingRowsDefaultCellStyle.BackColor = Color.White


    End Sub

    Private Sub SCode_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles SCode.KeyPress, SColor.KeyPress, Mensure.KeyPress, Type1.KeyPress, Type2.KeyPress, ACombo2.KeyPress, CodeG.KeyPress, NameG.KeyPress, Serial1.KeyPress, Serial2.KeyPress, Maker.KeyPress, Source.KeyPress, Origin.KeyPress, Quality.KeyPress, NameA.KeyPress, NameE.KeyPress, Place.KeyPress, Note.KeyPress, Text2.KeyPress
        ' The apostrophe key never reaches any of these boxes. KeyPress sees only typed
        ' characters, so text pasted into a box is not filtered.
        If e.KeyChar = "'" Then
            e.Handled = True
        End If
    End Sub

    Private Sub NumLow_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles NumLow.KeyPress, NumHigh.KeyPress
        ' Allows backspace (8), minus (45) and digits 0–9 (48–57), so only whole numbers can be
        ' typed. The minus sign is accepted at any position.
        If Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 45 Or (Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    Private Sub NH_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles NumType.KeyPress, PurF11.KeyPress, PurF12.KeyPress, NH.KeyPress, VAT.KeyPress, Gift.KeyPress, NumT.KeyPress, Sale01.KeyPress, Sale02.KeyPress, Sale03.KeyPress, Sale04.KeyPress, Sale05.KeyPress, Sale06.KeyPress, LSale1.KeyPress, OSale1.KeyPress, WSale1.KeyPress, ASale1.KeyPress, Pur01.KeyPress, Pur02.KeyPress, Pur03.KeyPress, Pur04.KeyPress, Pur05.KeyPress, Pur06.KeyPress, LSale2.KeyPress, OSale2.KeyPress, WSale2.KeyPress, ASale2.KeyPress, PurF21.KeyPress, PurF22.KeyPress, Pur11.KeyPress, Pur12.KeyPress, Pur13.KeyPress, Pur14.KeyPress, Pur15.KeyPress, Pur16.KeyPress, Sale11.KeyPress, Sale12.KeyPress, Sale13.KeyPress, Sale14.KeyPress, Sale15.KeyPress, Sale16.KeyPress, GCode.KeyPress

        ' Same rule plus the period (46), so these boxes accept decimals such as 12.5.
        If Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 45 Or Asc(e.KeyChar) = 46 Or (Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub


    Private Sub LColor_Click(sender As System.Object, e As System.EventArgs) Handles LColor.Click
        If ColorDialog1.ShowDialog = DialogResult.OK Then
            ' Style holds the chosen color as zero-padded R, G and B joined by "; ". For example,
            ' (5, 120, 255) gives "005; 120; 255".
            Style = Format(ColorDialog1.Color.R, "000") & "; " & Format(ColorDialog1.Color.G, "000") & "; " & Format(ColorDialog1.Color.B, "000")
            ' Format(B, "") turns the blue byte into its digits, and CInt turns them back, so the
            ' label takes the chosen color unchanged.
            LColor.BackColor = Color.FromArgb(ColorDialog1.Color.R, ColorDialog1.Color.G, CInt(Format(ColorDialog1.Color.B, "")))
        End If
    End Sub
    Private Sub FillDataSetAndView()
        ' Errors while loading are skipped. If no rows arrive, nn stays 0.
        On Error Resume Next
        Dim nn As Integer = 0
        ' A NumRec of 0 means there is no current record, so the navigation panel is hidden.
        If NumRec = 0 Then
            FlowLayoutPanel1.Visible = False
        Else
            ' Unsorted, the list keeps the query's order, so item n matches row n of the table and
            ' nn can be used as an index.
            Id_Number.Sorted = False

            ' An empty GSearch(1) gets a default query. SSP(1) is appended as extra conditions
            ' before Order By Code, and the query is stored back for later calls.
            If GSearch(1) = "" Then GSearch(1) = "SELECT Number FROM Stock_A Where Number > 0" & SSP(1) & " Order By Code"
            Read_To_DataSet(GSearch(1), "Stock_A", DS)

            For n = 0 To DS.Tables("Stock_A").Rows.Count - 1
                Id_Number.Items.Add(DS.Tables("Stock_A").Rows(n)("Number").ToString)
                ' Compares NumRec with the row number's text. A match records that row's index, so
                ' the list opens on the current record; with no match the first item is chosen.
                If NumRec = DS.Tables("Stock_A").Rows(n)("Number").ToString Then
                    nn = n
                End If
            Next
            ' The rows are cleared once copied, so the next Read_To_DataSet starts empty.
            DS.Clear()
            Id_Number.SelectedIndex = nn
        End If
    End Sub
    Private Sub ShowPosition()
        ' Shows the 1-based position, e.g. SelectedIndex 2 of 10 items gives "3  Of  10".
        SFindText.Text = Id_Number.SelectedIndex + 1 & "  Of  " & Id_Number.Items.Count
    End Sub
    Private Sub MoveFirst_Click(sender As System.Object, e As System.EventArgs) Handles MoveFirst.Click
        ' Each Move button follows the same order: select an item, update the position text, set
        ' NumRec from the selected number, then reload with Fill_Card(True).
        Id_Number.SelectedIndex = 0
        ShowPosition()
        NumRec = Id_Number.Text
        Fill_Card(True)
    End Sub

    Private Sub MovePrevious_Click(sender As System.Object, e As System.EventArgs) Handles MovePrevious.Click
        ' Only moves when not already at the first item.
        If Id_Number.SelectedIndex > 0 Then
            Id_Number.SelectedIndex = Id_Number.SelectedIndex - 1
            ShowPosition()
            NumRec = Id_Number.Text
            Fill_Card(True)
        End If
    End Sub

    Private Sub MoveNext_Click(sender As System.Object, e As System.EventArgs) Handles MoveNext.Click
        ' Only moves when not already at the last item.
        If Id_Number.SelectedIndex < Id_Number.Items.Count - 1 Then
            Id_Number.SelectedIndex = Id_Number.SelectedIndex + 1
            ShowPosition()
            NumRec = Id_Number.Text
            Fill_Card(True)
        End If
    End Sub
    Private Sub MoveLast_Click(sender As System.Object, e As System.EventArgs) Handles MoveLast.Click
        ' The last item is at Count - 1.
        Id_Number.SelectedIndex = Id_Number.Items.Count - 1
        ShowPosition()
        NumRec = Id_Number.Text
        Fill_Card(True)
    End Sub
End Class
