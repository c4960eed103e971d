' Handles keys, clicks and double-clicks on the DG1 grid of FrmSNE21. Function keys open a picker
' for the current column, copy the cell above, or cut, copy, paste and delete a whole row of
' nineteen columns through the shared CardG_ variables. For most picker columns, ACombo1 is filled
' by a Read_ routine, shown with Activation_Item(1), then given the cell's current text. The price
' column 12 opens FrmPriceE modally and writes the chosen price back before Sum_Qty runs. Row
' edits that change values call SumNumbers(1, False) and SumNumbers(2, False), and Users_Check(11)
' decides which columns hold serial, measure, colour and type.
Imports SALES.Module7

Imports System.Data.SqlClient
Imports sd = System.Drawing
Imports sw = System.Windows.Forms

Partial Public Class FrmSNE21
    Inherits System.Windows.Forms.Form

    Private Sub DG1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG1.KeyDown
        ' Any statement that raises an error is skipped and the handler carries on with the next
        ' one, so a failing lookup or a null cell value does not stop the key handling.
        On Error Resume Next
        ' On an empty grid every key is ignored here.
        If DG1.RowCount > 0 Then
            If e.KeyCode = Keys.F2 Then
                ' F2 goes through the same editor entry as typed characters, with Chr(0)
                ' standing for it.
                pEditGrid(Chr(0), DG1.CurrentCell.ColumnIndex, DG1.CurrentCell.RowIndex)
            ElseIf e.KeyCode = Keys.F3 And DG1.CurrentCell.RowIndex > 0 Then
                ' F3 copies the value from the same column of the row above; the RowIndex > 0 test
                ' keeps row 0 out, since it has no row above.
                DG1.Item(DG1.CurrentCell.ColumnIndex, DG1.CurrentRow.Index).Value = DG1.Item(DG1.CurrentCell.ColumnIndex, DG1.CurrentRow.Index - 1).Value
            ElseIf e.KeyCode = Keys.F4 And DG1.CurrentCell.ColumnIndex = 0 Then
                ' F4 on column 0 offers the stock list in ACombo1, preselecting the cell's current
                ' value.
                Read_Stock(ACombo1)
                Activation_Item(1)
                ACombo1.Text = DG1.Item(0, DG1.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.F4 And DG1.CurrentCell.ColumnIndex = 1 Then
                Read_SGroup(ACombo1)
                Activation_Item(1)
                ACombo1.Text = DG1.Item(1, DG1.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.F4 And DG1.CurrentCell.ColumnIndex = 2 Then
                ' Columns 2, 3 and 4 all open Activation_FrmAL6 with the row's group from column 1
                ' and a last argument of 0; column 2 passes the code, column 3 passes the name,
                ' and column 4 passes neither.
                Activation_FrmAL6(DG1.Item(2, DG1.CurrentRow.Index).Value, "", DG1.Item(1, DG1.CurrentRow.Index).Value, 0)
            ElseIf e.KeyCode = Keys.F4 And DG1.CurrentCell.ColumnIndex = 3 Then
                Activation_FrmAL6("", DG1.Item(3, DG1.CurrentRow.Index).Value, DG1.Item(1, DG1.CurrentRow.Index).Value, 0)
            ElseIf e.KeyCode = Keys.F4 And DG1.CurrentCell.ColumnIndex = 4 Then
                Activation_FrmAL6("", "", DG1.Item(1, DG1.CurrentRow.Index).Value, 0)
            ElseIf e.KeyCode = Keys.F4 And DG1.CurrentCell.ColumnIndex = 5 And Users_Check(11) Then
                ' When Users_Check(11) is true, column 5 lists values from Read_Serial for the
                ' row's code, and measure and colour sit in columns 6 and 7; when it is false,
                ' measure and colour move to columns 5 and 6.
                Read_Serial(ACombo1, DG1.Item(2, DG1.CurrentRow.Index).Value)
                Activation_Item(1)
                ACombo1.Text = DG1.Item(5, DG1.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.F4 And DG1.CurrentCell.ColumnIndex = 6 And Users_Check(11) Then
                Read_Text(ACombo1, "Stock_B", "Mensure")
                Activation_Item(1)
                ACombo1.Text = DG1.Item(6, DG1.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.F4 And DG1.CurrentCell.ColumnIndex = 7 And Users_Check(11) Then
                Read_Text(ACombo1, "Stock_B", "Color")
                Activation_Item(1)
                ACombo1.Text = DG1.Item(7, DG1.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.F4 And DG1.CurrentCell.ColumnIndex = 5 And Users_Check(11) = False Then
                Read_Text(ACombo1, "Stock_B", "Mensure")
                Activation_Item(1)
                ACombo1.Text = DG1.Item(5, DG1.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.F4 And DG1.CurrentCell.ColumnIndex = 6 And Users_Check(11) = False Then
                Read_Text(ACombo1, "Stock_B", "Color")
                Activation_Item(1)
                ACombo1.Text = DG1.Item(6, DG1.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.F4 And DG1.CurrentCell.ColumnIndex = 9 And Users_Check(11) Then
                ' Column 9 is a picker only when Users_Check(11) is true, and its list comes from
                ' Read_Type for the row's code.
                Read_Type(ACombo1, DG1.Item(2, DG1.CurrentRow.Index).Value)
                Activation_Item(1)
                ACombo1.Text = DG1.Item(9, DG1.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.F4 And DG1.Item(2, DG1.CurrentRow.Index).Value <> "" And DG1.CurrentCell.ColumnIndex = 12 Then
                ' The price picker opens only when the row already has a code in column 2. VB's
                ' And does not short-circuit, so both tests are evaluated either way.
                With New FrmPriceE
                    ' The code, the type from column 9, SCode, the numeric value of SolM and the
                    ' text of SMoney are placed in shared variables before the dialog is shown.
                    gStr = DG1.Item(2, DG1.CurrentRow.Index).Value
                    gStr1 = DG1.Item(9, DG1.CurrentRow.Index).Value
                    tCode = SCode
                    tSolM = Val(SolM.Text)
                    tMoney = SMoney.Text
                    If .ShowDialog(Me) = sw.DialogResult.OK Then
                        ' Val reads the leading number of the cut text, so "12.5 x" gives 12.5,
                        ' and text with no leading number gives 0. Sum_Qty then recomputes the row
                        ' from the changed column.
                        DG1.Item(12, DG1.CurrentRow.Index).Value = Val(CutS(.List1.Text))
                        Sum_Qty(DG1.CurrentCell.ColumnIndex, DG1.CurrentRow.Index)
                    End If
                    ' A form shown with ShowDialog is not disposed when it closes, so it is
                    ' released here explicitly.
                    .Dispose()
                End With
            ElseIf e.KeyCode = Keys.F5 Then
                ' F5 copies the whole row into the CardG_ buffer without changing the grid.
                ' Columns 8, 10 to 14 and 17 pass through Val, so a blank cell is stored as 0.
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
                CardG_UPrice = Val(DG1.Item(12, DG1.CurrentRow.Index).Value) 'Price
                CardG_Total = Val(DG1.Item(13, DG1.CurrentRow.Index).Value)
                CardG_SolM = Val(DG1.Item(14, DG1.CurrentRow.Index).Value) 'S Money
                CardG_Note = DG1.Item(15, DG1.CurrentRow.Index).Value 'Note
                CardG_Stock1 = DG1.Item(16, DG1.CurrentRow.Index).Value
                CardG_NumNow = Val(DG1.Item(17, DG1.CurrentRow.Index).Value)
                CardG_Kg = DG1.Item(18, DG1.CurrentRow.Index).Value 'Kg
            ElseIf e.KeyCode = Keys.F6 Then
                ' F6 is a cut: it copies the row exactly as F5 does, then blanks all nineteen
                ' cells. The row itself stays in the grid.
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
                CardG_UPrice = Val(DG1.Item(12, DG1.CurrentRow.Index).Value) 'Price
                CardG_Total = Val(DG1.Item(13, DG1.CurrentRow.Index).Value)
                CardG_SolM = Val(DG1.Item(14, DG1.CurrentRow.Index).Value) 'S Money
                CardG_Note = DG1.Item(15, DG1.CurrentRow.Index).Value 'Note
                CardG_Stock1 = DG1.Item(16, DG1.CurrentRow.Index).Value
                CardG_NumNow = Val(DG1.Item(17, DG1.CurrentRow.Index).Value)
                CardG_Kg = DG1.Item(18, DG1.CurrentRow.Index).Value 'Kg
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
                ' The totals are recalculated because the blanked row no longer contributes.
                SumNumbers(1, False)
                SumNumbers(2, False)
            ElseIf e.KeyCode = Keys.F7 Then
                ' F7 pastes the buffer into the current row, overwriting all nineteen cells.
                ' Numeric columns come back as numbers, so a cell that was blank when copied
                ' returns as 0.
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
                DG1.Item(12, DG1.CurrentRow.Index).Value = CardG_UPrice 'Price
                DG1.Item(13, DG1.CurrentRow.Index).Value = CardG_Total
                DG1.Item(14, DG1.CurrentRow.Index).Value = CardG_SolM 'S Money
                DG1.Item(15, DG1.CurrentRow.Index).Value = CardG_Note 'Note
                DG1.Item(16, DG1.CurrentRow.Index).Value = CardG_Stock1
                DG1.Item(17, DG1.CurrentRow.Index).Value = CardG_NumNow
                DG1.Item(18, DG1.CurrentRow.Index).Value = CardG_Kg 'Kg
                SumNumbers(1, False)
                SumNumbers(2, False)
            ElseIf e.KeyCode = Keys.F8 Then
                ' F8 deletes the current row outright, and the totals are recalculated afterwards.
                DG1.Rows.RemoveAt(DG1.CurrentRow.Index)
                SumNumbers(1, False)
                SumNumbers(2, False)
            ElseIf e.KeyCode = Keys.Enter Then
                ' Suppressing the key press stops the grid's own Enter handling from moving down a
                ' row and keeps Enter from reaching DG1_KeyPress and pEditGrid.
                e.SuppressKeyPress = True
                ' CCell gives the column to move to after the current one; the code treats -1 as
                ' the end of the row.
                i = CCell(DG1, DG1.CurrentCell.ColumnIndex)
                If i = -1 Then
                    ' The stock and group of the row being left are remembered, so an empty next
                    ' row starts with the same stock, and with the same group only when
                    ' Users_Group is not empty.
                    gStr = DG1.Item(0, DG1.CurrentRow.Index).Value
                    gStr1 = DG1.Item(1, DG1.CurrentRow.Index).Value
                    ' CCell(DG1, -1) gives the column where the next row starts. If there is no
                    ' next row, Rows(index + 1) raises an error, which On Error Resume Next skips.
                    DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index + 1).Cells(CCell(DG1, -1))
                    If DG1.Item(0, DG1.CurrentRow.Index).Value = "" Then DG1.Item(0, DG1.CurrentRow.Index).Value = gStr
                    If DG1.Item(1, DG1.CurrentRow.Index).Value = "" And Users_Group <> "" Then DG1.Item(1, DG1.CurrentRow.Index).Value = gStr1
                Else
                    DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index).Cells(i)
                End If
                ' DoEvents lets the grid process the change of current cell before the handler
                ' returns.
                Application.DoEvents()
            End If
        End If
    End Sub

    ''' <summary>
    ''' A double-click runs the same column pickers as F4, without the F4 guards of On Error Resume
    ''' Next and RowCount &gt; 0. It uses the grid's current cell rather than the clicked position
    ''' in e.
    ''' </summary>
    Private Sub DG1_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG1.CellDoubleClick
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
        ElseIf DG1.CurrentCell.ColumnIndex = 5 And Users_Check(11) Then
            Read_Serial(ACombo1, DG1.Item(2, DG1.CurrentRow.Index).Value)
            Activation_Item(1)
            ACombo1.Text = DG1.Item(5, DG1.CurrentRow.Index).Value
        ElseIf DG1.CurrentCell.ColumnIndex = 6 And Users_Check(11) Then
            Read_Text(ACombo1, "Stock_B", "Mensure")
            Activation_Item(1)
            ACombo1.Text = DG1.Item(6, DG1.CurrentRow.Index).Value
        ElseIf DG1.CurrentCell.ColumnIndex = 7 And Users_Check(11) Then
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
        ElseIf DG1.CurrentCell.ColumnIndex = 9 And Users_Check(11) Then
            Read_Type(ACombo1, DG1.Item(2, DG1.CurrentRow.Index).Value)
            Activation_Item(1)
            ACombo1.Text = DG1.Item(9, DG1.CurrentRow.Index).Value
        ElseIf DG1.Item(2, DG1.CurrentRow.Index).Value <> "" And DG1.CurrentCell.ColumnIndex = 12 Then
            With New FrmPriceE
                gStr = DG1.Item(2, DG1.CurrentRow.Index).Value
                gStr1 = DG1.Item(9, DG1.CurrentRow.Index).Value
                tCode = SCode
                tSolM = Val(SolM.Text)
                tMoney = SMoney.Text
                If .ShowDialog(Me) = sw.DialogResult.OK Then
                    DG1.Item(12, DG1.CurrentRow.Index).Value = Val(CutS(.List1.Text))
                    Sum_Qty(DG1.CurrentCell.ColumnIndex, DG1.CurrentRow.Index)
                End If
                .Dispose()
            End With
        End If
    End Sub

    ''' <summary>
    ''' While bDoNotEdit is set, a click calls PSetCellValue with the stored LastCol and LastRow,
    ''' not with the clicked cell from e.
    ''' </summary>
    Private Sub DG1_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG1.CellClick
        If bDoNotEdit Then PSetCellValue(LastCol, LastRow)
    End Sub

    ''' <summary>
    ''' Every typed character goes to pEditGrid with the current column and row, the same entry
    ''' point F2 uses with Chr(0). Enter never reaches it because DG1_KeyDown suppresses that key
    ''' press.
    ''' </summary>
    Private Sub DG1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DG1.KeyPress
        If DG1.CurrentCell Is Nothing Then Exit Sub
        pEditGrid(e.KeyChar, DG1.CurrentCell.ColumnIndex, DG1.CurrentCell.RowIndex)
    End Sub

End Class
