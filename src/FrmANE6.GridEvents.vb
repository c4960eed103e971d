' Handles keyboard and mouse editing for the item grids DG2 and DG4, input filtering for the
' form's text boxes, a colour picker, and a record navigator. Function keys on a grid open a
' lookup or a combo editor for the current column, copy the cell above, copy, cut or paste a whole
' row through the shared CardG_ fields, or delete the row, and Enter moves focus to the next
' visible cell. Typed characters go to pEditGrid, and a clicked cell, or Enter, Up or Down in the
' DG4 editors, commits through PSetCellValue using the shared bDoNotEdit, LastCol and LastRow
' state. The navigator loads record numbers into the Id_Number list once, and each move button
' sets NumRec from the selected entry before calling Fill_Card(True).
Partial Public Class FrmANE6
    Inherits System.Windows.Forms.Form

#Region "DG2"
    Private Sub DG2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG2.KeyDown
        ' Errors in any branch are skipped rather than raised, so a key pressed with no current
        ' row or cell simply does nothing from the failing statement onward.
        On Error Resume Next
        If DG2.RowCount > 0 Then
            If e.KeyCode = Keys.F2 Then
                ' F2 passes Chr(0), which no typed key gives, through the same pEditGrid
                ' argument that KeyPress uses.
                pEditGrid(2, Chr(0), DG2.CurrentCell.ColumnIndex, DG2.CurrentCell.RowIndex)
            ElseIf e.KeyCode = Keys.F3 And DG2.CurrentCell.RowIndex > 0 Then
                DG2.Item(DG2.CurrentCell.ColumnIndex, DG2.CurrentRow.Index).Value = DG2.Item(DG2.CurrentCell.ColumnIndex, DG2.CurrentRow.Index - 1).Value
            ElseIf e.KeyCode = Keys.F4 And DG2.CurrentCell.ColumnIndex = 0 Then
                Activation_FrmAL6(DG2.Item(0, DG2.CurrentRow.Index).Value, "", 0)
            ElseIf e.KeyCode = Keys.F4 And DG2.CurrentCell.ColumnIndex = 1 Then
                Activation_FrmAL6("", DG2.Item(1, DG2.CurrentRow.Index).Value, 0)
            ElseIf e.KeyCode = Keys.F4 And DG2.CurrentCell.ColumnIndex = 2 Then
                Read_Text(ACombo2, "Stock_B", "Mensure")
                Activation_Item(2, 1)
                ACombo2.Text = DG2.Item(2, DG2.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.F4 And DG2.CurrentCell.ColumnIndex = 3 Then
                Read_Text(ACombo2, "Stock_B", "Color")
                Activation_Item(2, 1)
                ACombo2.Text = DG2.Item(3, DG2.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.F4 And DG2.CurrentCell.ColumnIndex = 4 Then
                Read_TSale(ACombo2)
                Activation_Item(2, 1)
                ACombo2.Text = DG2.Item(4, DG2.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.F4 And DG2.CurrentCell.ColumnIndex = 6 And Users_Check(11) = True Then
                Read_Type(ACombo2, DG2.Item(0, DG2.CurrentRow.Index).Value)
                Activation_Item(2, 1)
                ACombo2.Text = DG2.Item(6, DG2.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.F5 Then
                CardG_Code = DG2.Item(0, DG2.CurrentRow.Index).Value
                CardG_Name = DG2.Item(1, DG2.CurrentRow.Index).Value
                CardG_Mensure = DG2.Item(2, DG2.CurrentRow.Index).Value
                CardG_Color = DG2.Item(3, DG2.CurrentRow.Index).Value
                CardG_Note = DG2.Item(4, DG2.CurrentRow.Index).Value
                CardG_Qty = Val(DG2.Item(5, DG2.CurrentRow.Index).Value)
                CardG_Type = DG2.Item(6, DG2.CurrentRow.Index).Value
                CardG_UPrice = Val(DG2.Item(7, DG2.CurrentRow.Index).Value)
                CardG_Total = Val(DG2.Item(8, DG2.CurrentRow.Index).Value)
            ElseIf e.KeyCode = Keys.F6 Then
                CardG_Code = DG2.Item(0, DG2.CurrentRow.Index).Value
                CardG_Name = DG2.Item(1, DG2.CurrentRow.Index).Value
                CardG_Mensure = DG2.Item(2, DG2.CurrentRow.Index).Value
                CardG_Color = DG2.Item(3, DG2.CurrentRow.Index).Value
                CardG_Note = DG2.Item(4, DG2.CurrentRow.Index).Value
                CardG_Qty = Val(DG2.Item(5, DG2.CurrentRow.Index).Value)
                CardG_Type = DG2.Item(6, DG2.CurrentRow.Index).Value
                CardG_UPrice = Val(DG2.Item(7, DG2.CurrentRow.Index).Value)
                CardG_Total = Val(DG2.Item(8, DG2.CurrentRow.Index).Value)
                DG2.Item(0, DG2.CurrentRow.Index).Value = ""
                DG2.Item(1, DG2.CurrentRow.Index).Value = ""
                DG2.Item(2, DG2.CurrentRow.Index).Value = ""
                DG2.Item(3, DG2.CurrentRow.Index).Value = ""
                DG2.Item(4, DG2.CurrentRow.Index).Value = ""
                DG2.Item(5, DG2.CurrentRow.Index).Value = ""
                DG2.Item(6, DG2.CurrentRow.Index).Value = ""
                DG2.Item(7, DG2.CurrentRow.Index).Value = ""
                DG2.Item(8, DG2.CurrentRow.Index).Value = ""
                SumNumbers()
            ElseIf e.KeyCode = Keys.F7 Then
                DG2.Item(0, DG2.CurrentRow.Index).Value = CardG_Code
                DG2.Item(1, DG2.CurrentRow.Index).Value = CardG_Name
                DG2.Item(2, DG2.CurrentRow.Index).Value = CardG_Mensure
                DG2.Item(3, DG2.CurrentRow.Index).Value = CardG_Color
                DG2.Item(4, DG2.CurrentRow.Index).Value = CardG_Note
                DG2.Item(5, DG2.CurrentRow.Index).Value = CardG_Qty
                DG2.Item(6, DG2.CurrentRow.Index).Value = CardG_Type
                DG2.Item(7, DG2.CurrentRow.Index).Value = CardG_UPrice
                DG2.Item(8, DG2.CurrentRow.Index).Value = CardG_Total
                SumNumbers()
            ElseIf e.KeyCode = Keys.F8 Then
                ' F8 removes the current row and then calls SumNumbers.
                DG2.Rows.RemoveAt(DG2.CurrentRow.Index)
                SumNumbers()
            ElseIf e.KeyCode = Keys.Enter Then
                ' Suppressing the key stops the grid's own Enter handling, which would move down a
                ' row, and also keeps Enter from reaching KeyPress and pEditGrid.
                e.SuppressKeyPress = True
                ' When you press the ENTER key, it will go right.
                If DG2.CurrentCell.ColumnIndex < DG2.ColumnCount - 1 Then
                    ' The scan starts at the current column and stops at the first visible column
                    ' to its right. For example, from column 4 with column 5 hidden it lands on
                    ' column 6.
                    i = DG2.CurrentCell.ColumnIndex
                    While i < DG2.ColumnCount - 1
                        i += 1
                        If DG2.Columns.Item(i).Visible Then
                            DG2.CurrentCell = DG2.Rows(DG2.CurrentRow.Index).Cells(i)
                            Exit While
                        End If
                    End While

                    ' When no later visible column was found, focus moves on to the first cell of
                    ' the next row. On the last row that row index is out of range, On Error Resume
                    ' Next passes over the error, and the cell stays where it is.
                    If i = (DG2.ColumnCount - 1) And Not DG2.Columns.Item(i).Visible Then
                        DG2.CurrentCell = DG2.Rows(DG2.CurrentRow.Index + 1).Cells(0)
                    End If
                Else
                    ' Already in the last column, Enter wraps to column 0 of the next row. On the
                    ' last row nothing moves.
                    If DG2.CurrentRow.Index + 1 <> DG2.RowCount Then
                        DG2.CurrentCell = DG2.Rows(DG2.CurrentRow.Index + 1).Cells(0)
                    End If
                End If
                ' Lets the grid process the pending focus and selection messages before the
                ' handler returns.
                Application.DoEvents()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Gives a double-click the same lookups and combo editors as F4 for columns 0 to 4 and 6, with
    ''' the same Users_Check(11) condition on column 6. This handler has no row-count check and no
    ''' error suppression.
    ''' </summary>
    Private Sub DG2_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG2.CellDoubleClick
        Select Case True
            Case DG2.CurrentCell.ColumnIndex = 0
                Activation_FrmAL6(DG2.Item(0, DG2.CurrentRow.Index).Value, "", 0)
            Case DG2.CurrentCell.ColumnIndex = 1
                Activation_FrmAL6("", DG2.Item(1, DG2.CurrentRow.Index).Value, 0)
            Case DG2.CurrentCell.ColumnIndex = 2
                Read_Text(ACombo2, "Stock_B", "Mensure")
                Activation_Item(2, 1)
                ACombo2.Text = DG2.Item(2, DG2.CurrentRow.Index).Value
            Case DG2.CurrentCell.ColumnIndex = 3
                Read_Text(ACombo2, "Stock_B", "Color")
                Activation_Item(2, 1)
                ACombo2.Text = DG2.Item(3, DG2.CurrentRow.Index).Value
            Case DG2.CurrentCell.ColumnIndex = 4
                Read_TSale(ACombo2)
                Activation_Item(2, 1)
                ACombo2.Text = DG2.Item(4, DG2.CurrentRow.Index).Value
            Case DG2.CurrentCell.ColumnIndex = 6 And Users_Check(11) = True
                Read_Type(ACombo2, DG2.Item(0, DG2.CurrentRow.Index).Value)
                Activation_Item(2, 1)
                ACombo2.Text = DG2.Item(6, DG2.CurrentRow.Index).Value
        End Select
    End Sub

    ''' <summary>
    ''' While an editor is open (bDoNotEdit), a click anywhere in DG2 first commits it. LastCol and
    ''' LastRow are passed instead of the clicked cell's indexes.
    ''' </summary>
    Private Sub DG2_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG2.CellClick
        If bDoNotEdit Then
            PSetCellValue(2, LastCol, LastRow)
        End If
    End Sub

    ''' <summary>
    ''' Every typed character goes to pEditGrid with the grid number 2 and the current cell
    ''' position.
    ''' </summary>
    Private Sub DG2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DG2.KeyPress
        pEditGrid(2, e.KeyChar, DG2.CurrentCell.ColumnIndex, DG2.CurrentCell.RowIndex)
    End Sub

    Private Sub Text4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Text4.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
            Case Keys.Enter
                ' Commits the Text4 value for grid 4 before focus returns to DG4 and moves to the
                ' next visible column or row.
                PSetCellValue(4, LastCol, LastRow)
                DG4.Focus()
                ' Whether to move right is decided from LastCol, but the scan starts from DG4's
                ' current column.
                If LastCol < DG4.ColumnCount - 1 Then
                    i = DG4.CurrentCell.ColumnIndex
                    While i < DG4.ColumnCount - 1
                        i += 1
                        If DG4.Columns.Item(i).Visible Then
                            DG4.CurrentCell = DG4.Rows(DG4.CurrentRow.Index).Cells(i)
                            Exit While
                        End If
                    End While

                    ' This test does not check visibility, so once the scan index reaches the last
                    ' column, focus goes to column 0 of the next row even if the last column was
                    ' just selected.
                    If i = (DG4.ColumnCount - 1) Then
                        DG4.CurrentCell = DG4.Rows(DG4.CurrentRow.Index + 1).Cells(0)
                    End If
                Else
                    If DG4.CurrentRow.Index + 1 <> DG4.RowCount Then
                        DG4.CurrentCell = DG4.Rows(DG4.CurrentRow.Index + 1).Cells(0)
                    End If
                End If
            ' Escape hides Text4 and clears bDoNotEdit without calling PSetCellValue.
            Case Keys.Escape
                bDoNotEdit = False
                Text4.Visible = False
                DG4.Focus()
            Case Keys.Up
                PSetCellValue(4, LastCol, LastRow)
                DG4.Focus()
                ' DG4 is focused before SendKeys, so the arrow key goes to the grid and moves its
                ' current row after the commit.
                SendKeys.Send("{Up}")
            Case Keys.Down
                PSetCellValue(4, LastCol, LastRow)
                DG4.Focus()
                SendKeys.Send("{Down}")
        End Select
    End Sub

    ''' <summary>
    ''' Works like Text4_KeyDown for the ACombo4 editor, but it has no Up or Down case, so the arrow
    ''' keys stay with the combo box.
    ''' </summary>
    Private Sub ACombo4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ACombo4.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
            Case Keys.Enter
                PSetCellValue(4, LastCol, LastRow)
                DG4.Focus()
                If LastCol < DG4.ColumnCount - 1 Then
                    i = DG4.CurrentCell.ColumnIndex
                    While i < DG4.ColumnCount - 1
                        i += 1
                        If DG4.Columns.Item(i).Visible Then
                            DG4.CurrentCell = DG4.Rows(DG4.CurrentRow.Index).Cells(i)
                            Exit While
                        End If
                    End While

                    If i = (DG4.ColumnCount - 1) Then
                        DG4.CurrentCell = DG4.Rows(DG4.CurrentRow.Index + 1).Cells(0)
                    End If
                Else
                    If DG4.CurrentRow.Index + 1 <> DG4.RowCount Then
                        DG4.CurrentCell = DG4.Rows(DG4.CurrentRow.Index + 1).Cells(0)
                    End If
                End If
            Case Keys.Escape
                bDoNotEdit = False
                ACombo4.Visible = False
                DG4.Focus()
        End Select
    End Sub

    ''' <summary>
    ''' Follows the same key scheme as DG2_KeyDown, but it works on six columns, uses the FrmAL1
    ''' lookup, and never calls SumNumbers after a cut, paste or delete.
    ''' </summary>
    Private Sub DG4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG4.KeyDown
        On Error Resume Next
        If DG4.RowCount > 0 Then
            If e.KeyCode = Keys.F2 Then
                pEditGrid(4, Chr(0), DG4.CurrentCell.ColumnIndex, DG4.CurrentCell.RowIndex)
            ElseIf e.KeyCode = Keys.F3 And DG4.CurrentCell.RowIndex > 0 Then
                DG4.Item(DG4.CurrentCell.ColumnIndex, DG4.CurrentRow.Index).Value = DG4.Item(DG4.CurrentCell.ColumnIndex, DG4.CurrentRow.Index - 1).Value
            ElseIf e.KeyCode = Keys.F4 And DG4.CurrentCell.ColumnIndex = 0 Then
                Activation_FrmAL1(DG4.Item(0, DG4.CurrentRow.Index).Value, "", 0)
            ElseIf e.KeyCode = Keys.F4 And DG4.CurrentCell.ColumnIndex = 1 Then
                Activation_FrmAL1("", DG4.Item(1, DG4.CurrentRow.Index).Value, 0)
            ElseIf e.KeyCode = Keys.F4 And DG4.CurrentCell.ColumnIndex = 3 Then
                ACombo4.Items.Clear()
                ACombo4.Items.Add(Type1.Text)
                ACombo4.Items.Add(Type2.Text)
                Activation_Item(4, 1)
                ACombo4.Text = DG4.Item(3, DG4.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.F5 Then
                CardG_Code = DG4.Item(0, DG4.CurrentRow.Index).Value
                CardG_Name = DG4.Item(1, DG4.CurrentRow.Index).Value
                CardG_Mensure = DG4.Item(2, DG4.CurrentRow.Index).Value
                CardG_Color = DG4.Item(3, DG4.CurrentRow.Index).Value
                CardG_Note = DG4.Item(4, DG4.CurrentRow.Index).Value
                CardG_Qty = Val(DG4.Item(5, DG4.CurrentRow.Index).Value)
            ElseIf e.KeyCode = Keys.F6 Then
                CardG_Code = DG4.Item(0, DG4.CurrentRow.Index).Value
                CardG_Name = DG4.Item(1, DG4.CurrentRow.Index).Value
                CardG_Mensure = DG4.Item(2, DG4.CurrentRow.Index).Value
                CardG_Color = DG4.Item(3, DG4.CurrentRow.Index).Value
                CardG_Note = DG4.Item(4, DG4.CurrentRow.Index).Value
                CardG_Qty = Val(DG4.Item(5, DG4.CurrentRow.Index).Value)
                DG4.Item(0, DG4.CurrentRow.Index).Value = ""
                DG4.Item(1, DG4.CurrentRow.Index).Value = ""
                DG4.Item(2, DG4.CurrentRow.Index).Value = ""
                DG4.Item(3, DG4.CurrentRow.Index).Value = ""
                DG4.Item(4, DG4.CurrentRow.Index).Value = ""
                DG4.Item(5, DG4.CurrentRow.Index).Value = ""
            ElseIf e.KeyCode = Keys.F7 Then
                DG4.Item(0, DG4.CurrentRow.Index).Value = CardG_Code
                DG4.Item(1, DG4.CurrentRow.Index).Value = CardG_Name
                DG4.Item(2, DG4.CurrentRow.Index).Value = CardG_Mensure
                DG4.Item(3, DG4.CurrentRow.Index).Value = CardG_Color
                DG4.Item(4, DG4.CurrentRow.Index).Value = CardG_Note
                DG4.Item(5, DG4.CurrentRow.Index).Value = CardG_Qty
            ElseIf e.KeyCode = Keys.F8 Then
                DG4.Rows.RemoveAt(DG4.CurrentRow.Index)
            ElseIf e.KeyCode = Keys.Enter Then
                e.SuppressKeyPress = True
                ' When you press the ENTER key, it will go right.
                If DG4.CurrentCell.ColumnIndex < DG4.ColumnCount - 1 Then
                    i = DG4.CurrentCell.ColumnIndex
                    While i < DG4.ColumnCount - 1
                        i += 1
                        If DG4.Columns.Item(i).Visible Then
                            DG4.CurrentCell = DG4.Rows(DG4.CurrentRow.Index).Cells(i)
                            Exit While
                        End If
                    End While

                    ' As in the DG4 editors, reaching the last column index wraps to the next row
                    ' without checking whether that column is visible.
                    If i = (DG4.ColumnCount - 1) Then
                        DG4.CurrentCell = DG4.Rows(DG4.CurrentRow.Index + 1).Cells(0)
                    End If
                Else
                    If DG4.CurrentRow.Index + 1 <> DG4.RowCount Then
                        DG4.CurrentCell = DG4.Rows(DG4.CurrentRow.Index + 1).Cells(0)
                    End If
                End If
                Application.DoEvents()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Matches DG4's F4 actions for columns 0, 1 and 3.
    ''' </summary>
    Private Sub DG4_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG4.CellDoubleClick
        Select Case True
            Case DG4.CurrentCell.ColumnIndex = 0
                Activation_FrmAL1(DG4.Item(0, DG4.CurrentRow.Index).Value, "", 0)
            Case DG4.CurrentCell.ColumnIndex = 1
                Activation_FrmAL1("", DG4.Item(1, DG4.CurrentRow.Index).Value, 0)
            Case DG4.CurrentCell.ColumnIndex = 3
                ACombo4.Items.Clear()
                ACombo4.Items.Add(Type1.Text)
                ACombo4.Items.Add(Type2.Text)
                Activation_Item(4, 1)
                ACombo4.Text = DG4.Item(3, DG4.CurrentRow.Index).Value
        End Select
    End Sub

    ''' <summary>
    ''' Commits an open DG4 editor at LastCol and LastRow when the grid is clicked.
    ''' </summary>
    Private Sub DG4_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG4.CellClick
        If bDoNotEdit Then
            PSetCellValue(4, LastCol, LastRow)
        End If
    End Sub

    Private Sub DG4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DG4.KeyPress
        pEditGrid(4, e.KeyChar, DG4.CurrentCell.ColumnIndex, DG4.CurrentCell.RowIndex)
    End Sub

    ''' <summary>
    ''' Runs for every formatted cell of DG2 or DG4 and reapplies violet rows alternating with white
    ''' on both grids, whichever grid raised the event.
    ''' </summary>
    Private Sub DG2_CellFormatting(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG2.CellFormatting, DG4.CellFormatting
        DG2.DefaultCellStyle.BackColor = Color.Violet
        DG2.AlternatingRowsDefaultCellStyle.BackColor = Color.White
        DG4.DefaultCellStyle.BackColor = Color.Violet
        DG4.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub

    ''' <summary>
    ''' Does the same for DG1 and DG3 with yellow alternating with white.
    ''' </summary>
    Private Sub DG1_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG1.CellFormatting, DG3.CellFormatting
        DG1.DefaultCellStyle.BackColor = Color.Yellow
        DG1.AlternatingRowsDefaultCellStyle.BackColor = Color.White
        DG3.DefaultCellStyle.BackColor = Color.Yellow
        DG3.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub
#End Region
    Private Sub SCode_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles _
    SCode.KeyPress, NameA.KeyPress, NameE.KeyPress, Type1.KeyPress, Mensure.KeyPress, Type2.KeyPress, ACombo2.KeyPress, NameG.KeyPress,
    Source.KeyPress, Serial1.KeyPress, Maker.KeyPress, Quality.KeyPress, Place.KeyPress, Serial2.KeyPress, Text2.KeyPress, Note.KeyPress, SColor.KeyPress,
    Origin.KeyPress, CodeG.KeyPress
        ' Drops the apostrophe keystroke in all the listed text boxes by marking it handled. Every
        ' other character passes through.
        If e.KeyChar = "'" Then e.Handled = True
    End Sub

    Private Sub NumLow_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles NumLow.KeyPress, NumHigh.KeyPress
        ' Only backspace (8), minus (45) and the digits 0 to 9 (48 to 57) get through, so NumLow
        ' and NumHigh take signed whole numbers typed by hand.
        If Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 45 Or (Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    Private Sub NH_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles PurF11.KeyPress, PurF12.KeyPress, NH.KeyPress, PurF21.KeyPress, NumT.KeyPress, PurF22.KeyPress,
        Pur01.KeyPress, Pur02.KeyPress, Pur03.KeyPress, Pur04.KeyPress, Pur05.KeyPress, Pur06.KeyPress, Gift.KeyPress,
        Pur11.KeyPress, Pur12.KeyPress, Pur13.KeyPress, Pur14.KeyPress, Pur15.KeyPress, Pur16.KeyPress, NumType.KeyPress,
        LSale1.KeyPress, LSale2.KeyPress, WSale1.KeyPress, WSale2.KeyPress, ASale1.KeyPress, ASale2.KeyPress, VAT.KeyPress,
        OSale1.KeyPress, OSale2.KeyPress, GCode.KeyPress,
        Sale01.KeyPress, Sale02.KeyPress, Sale03.KeyPress, Sale04.KeyPress, Sale05.KeyPress, Sale06.KeyPress,
        Sale11.KeyPress, Sale12.KeyPress, Sale13.KeyPress, Sale14.KeyPress, Sale15.KeyPress, Sale16.KeyPress
        ' Same filter as NumLow_KeyPress, plus the full stop (46), so these price and quantity
        ' boxes also accept decimals. Nothing stops a second point or minus sign.
        If Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 45 Or Asc(e.KeyChar) = 46 Or (Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    Private Sub LColor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LColor.Click
        If ColorDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' Style holds the chosen colour as three zero-padded components. For example, R=5,
            ' G=120, B=255 gives "005; 120; 255".
            Style = Format(ColorDialog1.Color.R, "000") & "; " & Format(ColorDialog1.Color.G, "000") & "; " & Format(ColorDialog1.Color.B, "000")
            ' Format with an empty pattern turns the blue byte into its plain number text, and
            ' CInt converts it back, so the label shows the chosen RGB colour with full opacity.
            LColor.BackColor = Color.FromArgb(ColorDialog1.Color.R, ColorDialog1.Color.G, CInt(Format(ColorDialog1.Color.B, "")))
        End If
    End Sub

    ''' <summary>
    ''' Fills Id_Number with the record numbers of the current search and selects the entry equal to
    ''' NumRec, which gives the move buttons their order and starting point. When NumRec is 0, the
    ''' navigation panel is hidden instead.
    ''' </summary>
    Private Sub FillDataSetAndView()
        Dim x, PosRec As Integer 'حقول مؤقتة 
        On Error Resume Next
        PosRec = 0
        If NumRec <> 0 Then
            'Fill All The Items Into a ListBox Into the Numbers
            'Items in order Of The Entry ID name
            Id_Number.Sorted = False
            ' When GSearch(1) is empty, a default query is built and stored there: numbers above
            ' 0, narrowed by the SSP(1) text appended to the WHERE clause, ordered by code. Later
            ' calls reuse the stored query.
            If GSearch(1) = "" Then
                GSearch(1) = "SELECT Number FROM Stock_A Where Number > 0" & SSP(1) & " Order By Code"
            End If
            Read_To_DataSet(GSearch(1), "Stock_A", DS)

            ' Each number is added in query order. PosRec ends as the index of the last row equal
            ' to NumRec, or stays 0 if none matches.
            For x = 0 To DS.Tables("Stock_A").Rows.Count - 1 Step 1

                Id_Number.Items.Add(DS.Tables("Stock_A").Rows(x).Item("Number").ToString)
                If NumRec = (DS.Tables("Stock_A").Rows(x).Item("Number").ToString) Then
                    PosRec = x
                End If
            Next
            ' DS is cleared after the loop, so the numbers live only in Id_Number from here on.
            DS.Clear()
            Id_Number.SelectedIndex = PosRec
        Else
            FlowLayoutPanel1.Visible = False
        End If
    End Sub

    Private Sub ShowPosition()
        ' Shows a one-based position. For example, SelectedIndex 2 in a list of 10 shows "3  Of
        ' 10".
        SFindText.Text = CStr((Id_Number.SelectedIndex) + 1) & "  Of  " & CStr(Id_Number.Items.Count)
    End Sub

    ''' <summary>
    ''' Each move button follows the same order: change the selected index, update the position
    ''' text, set NumRec from the newly selected number, then load the card with Fill_Card(True).
    ''' </summary>
    Private Sub MoveFirst_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MoveFirst.Click
        Id_Number.SelectedIndex = 0
        ShowPosition()
        NumRec = CInt(Id_Number.Text)
        Fill_Card(True)
    End Sub

    Private Sub MovePrevious_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MovePrevious.Click
        ' Previous and Next check the list bounds first, so at either end the click changes
        ' nothing and the card is not reloaded.
        If Id_Number.SelectedIndex > 0 Then
            Id_Number.SelectedIndex -= 1
            ShowPosition()
            NumRec = CInt(Id_Number.Text)
            Fill_Card(True)
        End If
    End Sub

    Private Sub MoveNext_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MoveNext.Click
        If Id_Number.SelectedIndex < Id_Number.Items.Count - 1 Then
            Id_Number.SelectedIndex += 1
            ShowPosition()
            NumRec = CInt(Id_Number.Text)
            Fill_Card(True)
        End If
    End Sub

    Private Sub MoveLast_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MoveLast.Click
        ' For an empty list this sets SelectedIndex to -1, and CInt of the empty Id_Number text
        ' then raises an error, because this handler has no error suppression.
        Id_Number.SelectedIndex = Id_Number.Items.Count - 1
        ShowPosition()
        NumRec = CInt(Id_Number.Text)
        Fill_Card(True)
    End Sub
End Class
