' Routes keyboard and mouse input on the grid DG1, whose rows use columns 0 to 18. F4 and a
' double-click open a picker that fits the current column, either a list in ACombo1, the FrmAL6
' lookup or the FrmPriceA price dialog. F5, F6 and F7 copy, cut and paste one whole row through
' the shared CardG_ fields, and F8 deletes the row. Enter moves to the next input cell through
' CCell, while typed characters and F2 go to pEditGrid. After rows change, SumNumbers(1) and
' SumNumbers(2) are rerun, and a picked price triggers Sum_Qty.
Partial Public Class FrmSNA21
    Inherits System.Windows.Forms.Form

    Private Sub DG1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG1.KeyDown
        ' Any runtime error inside this handler is ignored and the next statement runs, so a
        ' failing branch can leave a row partly written.
        On Error Resume Next
        ' With no rows there is no current row to read, so every key is ignored.
        If DG1.RowCount > 0 Then
            If e.KeyCode = Keys.F2 Then
                ' F2 goes through the same pEditGrid path as typed characters, with Chr(0)
                ' standing for it.
                pEditGrid(Chr(0), DG1.CurrentCell.ColumnIndex, DG1.CurrentCell.RowIndex)
            ElseIf e.KeyCode = Keys.F3 And DG1.CurrentCell.RowIndex > 0 Then
                ' F3 copies the value of the cell directly above, in the same column; row 0 has
                ' nothing above it and is excluded.
                DG1.Item(DG1.CurrentCell.ColumnIndex, DG1.CurrentRow.Index).Value = DG1.Item(DG1.CurrentCell.ColumnIndex, DG1.CurrentRow.Index - 1).Value
            ElseIf e.KeyCode = Keys.F4 And DG1.CurrentCell.ColumnIndex = 0 Then
                ' Each F4 list picker follows the same three steps: refill ACombo1 for this
                ' column, call Activation_Item(1), then set ACombo1.Text to the cell's current
                ' value so the list starts on what is already there.
                Read_Stock(ACombo1)
                Activation_Item(1)
                ACombo1.Text = DG1.Item(0, DG1.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.F4 And DG1.CurrentCell.ColumnIndex = 1 Then
                Read_SGroup(ACombo1)
                Activation_Item(1)
                ACombo1.Text = DG1.Item(1, DG1.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.F4 And DG1.CurrentCell.ColumnIndex = 2 Then
                ' Columns 2, 3 and 4 open the FrmAL6 lookup instead of a combo. Column 2 passes
                ' the code, column 3 passes the name and column 4 passes neither, and each passes
                ' column 1 as the third argument.
                Activation_FrmAL6(DG1.Item(2, DG1.CurrentRow.Index).Value, "", DG1.Item(1, DG1.CurrentRow.Index).Value, 0)
            ElseIf e.KeyCode = Keys.F4 And DG1.CurrentCell.ColumnIndex = 3 Then
                Activation_FrmAL6("", DG1.Item(3, DG1.CurrentRow.Index).Value, DG1.Item(1, DG1.CurrentRow.Index).Value, 0)
            ElseIf e.KeyCode = Keys.F4 And DG1.CurrentCell.ColumnIndex = 4 Then
                Activation_FrmAL6("", "", DG1.Item(1, DG1.CurrentRow.Index).Value, 0)
            ElseIf e.KeyCode = Keys.F4 And DG1.CurrentCell.ColumnIndex = 5 And Users_Check(11) = True Then
                ' When Users_Check(11) is True, column 5 holds a serial taken from the row's code
                ' in column 2, and mensure and color sit in columns 6 and 7.
                Read_Serial(ACombo1, DG1.Item(2, DG1.CurrentRow.Index).Value)
                Activation_Item(1)
                ACombo1.Text = DG1.Item(5, DG1.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.F4 And DG1.CurrentCell.ColumnIndex = 6 And Users_Check(11) = True Then
                Read_Text(ACombo1, "Stock_B", "Mensure")
                Activation_Item(1)
                ACombo1.Text = DG1.Item(6, DG1.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.F4 And DG1.CurrentCell.ColumnIndex = 7 And Users_Check(11) = True Then
                Read_Text(ACombo1, "Stock_B", "Color")
                Activation_Item(1)
                ACombo1.Text = DG1.Item(7, DG1.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.F4 And DG1.CurrentCell.ColumnIndex = 5 And Users_Check(11) = False Then
                ' When Users_Check(11) is False there is no serial column, so mensure and color
                ' move left to columns 5 and 6.
                Read_Text(ACombo1, "Stock_B", "Mensure")
                Activation_Item(1)
                ACombo1.Text = DG1.Item(5, DG1.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.F4 And DG1.CurrentCell.ColumnIndex = 6 And Users_Check(11) = False Then
                Read_Text(ACombo1, "Stock_B", "Color")
                Activation_Item(1)
                ACombo1.Text = DG1.Item(6, DG1.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.F4 And DG1.CurrentCell.ColumnIndex = 9 And Users_Check(11) = True Then
                ' Column 9 gets a type list only in the serial layout, and it is filtered by the
                ' row's code in column 2.
                Read_Type(ACombo1, DG1.Item(2, DG1.CurrentRow.Index).Value)
                Activation_Item(1)
                ACombo1.Text = DG1.Item(9, DG1.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.F4 And DG1.Item(2, DG1.CurrentRow.Index).Value <> "" And DG1.CurrentCell.ColumnIndex = 12 Then
                ' The price picker opens only when column 2 already holds a code. Because VB's And
                ' does not short-circuit, both tests are always evaluated.
                Dim FPriceA As New FrmPriceA
                ' These shared values are set before ShowDialog so that, while the dialog is open,
                ' they hold this row's code, its column 9 value, SCode, the Val of SolM and the
                ' text of SMoney.
                gStr = DG1.Item(2, DG1.CurrentRow.Index).Value
                gStr1 = DG1.Item(9, DG1.CurrentRow.Index).Value
                tCode = SCode
                tSolM = Val(SolM.Text)
                tMoney = SMoney.Text
                If FPriceA.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                    ' Only an OK result writes a price. CutS trims the chosen list text and Val
                    ' then takes its leading number, so "12.5 x" becomes 12.5. Sum_Qty then
                    ' recomputes with the current column and row.
                    DG1.Item(12, DG1.CurrentRow.Index).Value = Val(CutS(FPriceA.List1.Text))
                    Call Sum_Qty(DG1.CurrentCell.ColumnIndex, DG1.CurrentRow.Index)
                End If
                ' The dialog is disposed whether it returned OK or not.
                FPriceA.Dispose()
            ElseIf e.KeyCode = Keys.F5 Then
                ' F5 copies the whole row into the CardG_ fields without changing the grid.
                ' Numeric columns go through Val, so an empty cell is stored as 0 and "3abc" as 3;
                ' text columns are kept as they are.
                CardG_Stock = DG1.Item(0, DG1.CurrentRow.Index).Value
                CardG_Group = DG1.Item(1, DG1.CurrentRow.Index).Value
                CardG_Code = DG1.Item(2, DG1.CurrentRow.Index).Value
                CardG_Name = DG1.Item(3, DG1.CurrentRow.Index).Value
                CardG_Money = DG1.Item(4, DG1.CurrentRow.Index).Value
                CardG_RMoney = DG1.Item(5, DG1.CurrentRow.Index).Value
                CardG_Mensure = DG1.Item(6, DG1.CurrentRow.Index).Value
                CardG_Color = DG1.Item(7, DG1.CurrentRow.Index).Value
                CardG_Qty = Val(DG1.Item(8, DG1.CurrentRow.Index).Value)
                CardG_Type = DG1.Item(9, DG1.CurrentRow.Index).Value
                CardG_Daen = Val(DG1.Item(10, DG1.CurrentRow.Index).Value)
                CardG_Maden = Val(DG1.Item(11, DG1.CurrentRow.Index).Value)
                CardG_UPrice = Val(DG1.Item(12, DG1.CurrentRow.Index).Value)
                CardG_Total = Val(DG1.Item(13, DG1.CurrentRow.Index).Value)
                CardG_SolM = Val(DG1.Item(14, DG1.CurrentRow.Index).Value)
                CardG_Note = DG1.Item(15, DG1.CurrentRow.Index).Value
                CardG_Stock1 = DG1.Item(16, DG1.CurrentRow.Index).Value
                CardG_NumNow = Val(DG1.Item(17, DG1.CurrentRow.Index).Value)
                CardG_Kg = DG1.Item(18, DG1.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.F6 Then
                ' F6 is a cut: the same 19 values are copied into CardG_ first and then cleared,
                ' so a later F7 on another row moves the row there.
                CardG_Stock = DG1.Item(0, DG1.CurrentRow.Index).Value
                CardG_Group = DG1.Item(1, DG1.CurrentRow.Index).Value
                CardG_Code = DG1.Item(2, DG1.CurrentRow.Index).Value
                CardG_Name = DG1.Item(3, DG1.CurrentRow.Index).Value
                CardG_Money = DG1.Item(4, DG1.CurrentRow.Index).Value
                CardG_RMoney = DG1.Item(5, DG1.CurrentRow.Index).Value
                CardG_Mensure = DG1.Item(6, DG1.CurrentRow.Index).Value
                CardG_Color = DG1.Item(7, DG1.CurrentRow.Index).Value
                CardG_Qty = Val(DG1.Item(8, DG1.CurrentRow.Index).Value)
                CardG_Type = DG1.Item(9, DG1.CurrentRow.Index).Value
                CardG_Daen = Val(DG1.Item(10, DG1.CurrentRow.Index).Value)
                CardG_Maden = Val(DG1.Item(11, DG1.CurrentRow.Index).Value)
                CardG_UPrice = Val(DG1.Item(12, DG1.CurrentRow.Index).Value)
                CardG_Total = Val(DG1.Item(13, DG1.CurrentRow.Index).Value)
                CardG_SolM = Val(DG1.Item(14, DG1.CurrentRow.Index).Value)
                CardG_Note = DG1.Item(15, DG1.CurrentRow.Index).Value
                CardG_Stock1 = DG1.Item(16, DG1.CurrentRow.Index).Value
                CardG_NumNow = Val(DG1.Item(17, DG1.CurrentRow.Index).Value)
                CardG_Kg = DG1.Item(18, DG1.CurrentRow.Index).Value

                ' Every column 0 to 18 is set to an empty string, which leaves a blank row in
                ' place rather than removing it.
                DG1.Item(0, DG1.CurrentRow.Index).Value = ""
                DG1.Item(1, DG1.CurrentRow.Index).Value = ""
                DG1.Item(2, DG1.CurrentRow.Index).Value = ""
                DG1.Item(3, DG1.CurrentRow.Index).Value = ""
                DG1.Item(4, DG1.CurrentRow.Index).Value = ""
                DG1.Item(5, DG1.CurrentRow.Index).Value = ""
                DG1.Item(6, DG1.CurrentRow.Index).Value = ""
                DG1.Item(7, DG1.CurrentRow.Index).Value = ""
                DG1.Item(8, DG1.CurrentRow.Index).Value = ""
                DG1.Item(9, DG1.CurrentRow.Index).Value = ""
                DG1.Item(10, DG1.CurrentRow.Index).Value = ""
                DG1.Item(11, DG1.CurrentRow.Index).Value = ""
                DG1.Item(12, DG1.CurrentRow.Index).Value = ""
                DG1.Item(13, DG1.CurrentRow.Index).Value = ""
                DG1.Item(14, DG1.CurrentRow.Index).Value = ""
                DG1.Item(15, DG1.CurrentRow.Index).Value = ""
                DG1.Item(16, DG1.CurrentRow.Index).Value = ""
                DG1.Item(17, DG1.CurrentRow.Index).Value = ""
                DG1.Item(18, DG1.CurrentRow.Index).Value = ""
                ' Both SumNumbers passes are rerun after the row's contents change, as they are
                ' after F7 and F8.
                Call SumNumbers(1, False)
                Call SumNumbers(2, False)
            ElseIf e.KeyCode = Keys.F7 Then
                ' F7 pastes the CardG_ values over the current row. Cleared numeric fields come
                ' back as 0, not as empty strings, because Val stored them that way.
                DG1.Item(0, DG1.CurrentRow.Index).Value = CardG_Stock
                DG1.Item(1, DG1.CurrentRow.Index).Value = CardG_Group
                DG1.Item(2, DG1.CurrentRow.Index).Value = CardG_Code
                DG1.Item(3, DG1.CurrentRow.Index).Value = CardG_Name
                DG1.Item(4, DG1.CurrentRow.Index).Value = CardG_Money
                DG1.Item(5, DG1.CurrentRow.Index).Value = CardG_RMoney
                DG1.Item(6, DG1.CurrentRow.Index).Value = CardG_Mensure
                DG1.Item(7, DG1.CurrentRow.Index).Value = CardG_Color
                DG1.Item(8, DG1.CurrentRow.Index).Value = CardG_Qty
                DG1.Item(9, DG1.CurrentRow.Index).Value = CardG_Type
                DG1.Item(10, DG1.CurrentRow.Index).Value = CardG_Daen
                DG1.Item(11, DG1.CurrentRow.Index).Value = CardG_Maden
                DG1.Item(12, DG1.CurrentRow.Index).Value = CardG_UPrice
                DG1.Item(13, DG1.CurrentRow.Index).Value = CardG_Total
                DG1.Item(14, DG1.CurrentRow.Index).Value = CardG_SolM
                DG1.Item(15, DG1.CurrentRow.Index).Value = CardG_Note
                DG1.Item(16, DG1.CurrentRow.Index).Value = CardG_Stock1
                DG1.Item(17, DG1.CurrentRow.Index).Value = CardG_NumNow
                DG1.Item(18, DG1.CurrentRow.Index).Value = CardG_Kg
                Call SumNumbers(1, False)
                Call SumNumbers(2, False)
            ElseIf e.KeyCode = Keys.F8 Then
                ' F8 removes the row outright, which shifts the indexes of every row below it.
                DG1.Rows.RemoveAt(DG1.CurrentRow.Index)
                Call SumNumbers(1, False)
                Call SumNumbers(2, False)
            ElseIf e.KeyCode = Keys.Enter Then
                ' Suppressing the key stops the grid's own Enter move, so the move below is the
                ' only one that happens.
                e.SuppressKeyPress = True
                ' CCell gives the next column to visit from the current one; -1 means the row is
                ' finished.
                i = CCell(DG1, DG1.CurrentCell.ColumnIndex)
                If i = -1 Then
                    ' Columns 0 and 1 of the finished row are saved in gStr and gStr1 so they can
                    ' prefill the next row.
                    gStr = DG1.Item(0, DG1.CurrentRow.Index).Value
                    gStr1 = DG1.Item(1, DG1.CurrentRow.Index).Value
                    ' On the last row, Index + 1 has no row to move to. The resulting error is
                    ' skipped, so the two lines below then act on the row that is still current.
                    DG1.CurrentCell = DG1.Item(CCell(DG1, -1), DG1.CurrentRow.Index + 1)
                    If DG1.Item(0, DG1.CurrentRow.Index).Value = "" Then DG1.Item(0, DG1.CurrentRow.Index).Value = gStr
                    ' Column 1 is carried forward only when Users_Group is non-empty; column 0 is
                    ' carried whenever the new row's cell is blank.
                    If DG1.Item(1, DG1.CurrentRow.Index).Value = "" And Users_Group <> "" Then DG1.Item(1, DG1.CurrentRow.Index).Value = gStr1
                Else
                    DG1.CurrentCell = DG1.Item(i, DG1.CurrentRow.Index)
                End If
                ' Lets pending window messages run so the new current cell is painted before the
                ' handler returns.
                Application.DoEvents()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Repeats the F4 column dispatch for mouse users, with the same Users_Check(11) layouts and
    ''' price dialog. There is no RowCount check and no On Error here, so an error in a picker call
    ''' is not suppressed.
    ''' </summary>
    Private Sub DG1_CellDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG1.CellDoubleClick
        ' Without a current cell, the CurrentRow reads below would fail.
        If DG1.CurrentCell Is Nothing Then Exit Sub
        If DG1.CurrentCell.ColumnIndex = 0 Then
            Read_Stock(ACombo1)
            Activation_Item(1)
            ACombo1.Text = DG1.Item(0, DG1.CurrentRow.Index).Value
        ElseIf DG1.CurrentCell.ColumnIndex = 1 Then
            Read_SGroup(ACombo1)
            Activation_Item(1)
            ACombo1.Text = DG1.Item(1, DG1.CurrentRow.Index).Value
        ElseIf DG1.CurrentCell.ColumnIndex = 2 Then
            Activation_FrmAL6(DG1.Item(2, DG1.CurrentRow.Index).Value, "", DG1.Item(1, DG1.CurrentRow.Index).Value, 0)
        ElseIf DG1.CurrentCell.ColumnIndex = 3 Then
            Activation_FrmAL6("", DG1.Item(3, DG1.CurrentRow.Index).Value, DG1.Item(1, DG1.CurrentRow.Index).Value, 0)
        ElseIf DG1.CurrentCell.ColumnIndex = 4 Then
            Activation_FrmAL6("", "", DG1.Item(1, DG1.CurrentRow.Index).Value, 0)
        ElseIf DG1.CurrentCell.ColumnIndex = 5 And Users_Check(11) = True Then
            Read_Serial(ACombo1, DG1.Item(2, DG1.CurrentRow.Index).Value)
            Activation_Item(1)
            ACombo1.Text = DG1.Item(5, DG1.CurrentRow.Index).Value
        ElseIf DG1.CurrentCell.ColumnIndex = 6 And Users_Check(11) = True Then
            Read_Text(ACombo1, "Stock_B", "Mensure")
            Activation_Item(1)
            ACombo1.Text = DG1.Item(6, DG1.CurrentRow.Index).Value
        ElseIf DG1.CurrentCell.ColumnIndex = 7 And Users_Check(11) = True Then
            Read_Text(ACombo1, "Stock_B", "Color")
            Activation_Item(1)
            ACombo1.Text = DG1.Item(7, DG1.CurrentRow.Index).Value
        ElseIf DG1.CurrentCell.ColumnIndex = 5 And Users_Check(11) = False Then
            Read_Text(ACombo1, "Stock_B", "Mensure")
            Activation_Item(1)
            ACombo1.Text = DG1.Item(5, DG1.CurrentRow.Index).Value
        ElseIf DG1.CurrentCell.ColumnIndex = 6 And Users_Check(11) = False Then
            Read_Text(ACombo1, "Stock_B", "Color")
            Activation_Item(1)
            ACombo1.Text = DG1.Item(6, DG1.CurrentRow.Index).Value
        ElseIf DG1.CurrentCell.ColumnIndex = 9 And Users_Check(11) = True Then
            Read_Type(ACombo1, DG1.Item(2, DG1.CurrentRow.Index).Value)
            Activation_Item(1)
            ACombo1.Text = DG1.Item(9, DG1.CurrentRow.Index).Value
        ElseIf DG1.Item(2, DG1.CurrentRow.Index).Value <> "" And DG1.CurrentCell.ColumnIndex = 12 Then
            Dim FPriceA As New FrmPriceA
            gStr = DG1.Item(2, DG1.CurrentRow.Index).Value
            gStr1 = DG1.Item(9, DG1.CurrentRow.Index).Value
            tCode = SCode
            tSolM = Val(SolM.Text)
            tMoney = SMoney.Text
            If FPriceA.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                DG1.Item(12, DG1.CurrentRow.Index).Value = Val(CutS(FPriceA.List1.Text))
                Call Sum_Qty(DG1.CurrentCell.ColumnIndex, DG1.CurrentRow.Index)
            End If
            FPriceA.Dispose()
        End If
    End Sub

    Private Sub DG1_CellClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG1.CellClick
        If bDoNotEdit = True Then
            ' While bDoNotEdit is set, a click calls PSetCellValue with the coordinates stored in
            ' LastCol and LastRow rather than the clicked cell's indexes.
            PSetCellValue(LastCol, LastRow)
        End If
    End Sub

    Private Sub DG1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DG1.KeyPress
        ' Each typed character is passed with the current cell's column and row to pEditGrid, the
        ' same routine that F2 calls.
        If DG1.CurrentCell Is Nothing Then Exit Sub
        pEditGrid(e.KeyChar, DG1.CurrentCell.ColumnIndex, DG1.CurrentCell.RowIndex)
    End Sub

End Class
