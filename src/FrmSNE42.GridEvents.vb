' Handles keyboard, mouse and click input on the DG line grid, plus two menu commands that open
' other forms. Function keys act on the current row. F2 starts editing and F3 copies the value
' from the row above. F4 or a double-click opens a lookup list or search form for the current
' column. F5, F6 and F7 copy, cut and paste a whole row through the shared CardG_* fields, and F8
' removes the row. A right-click selects the cell under the pointer, shows PopMnu, and looks up
' the stock number for the row's code in whichever database DatabaseType selects, keeping it with
' the code and group in form-level fields.
Imports System.Drawing.Printing
Imports Microsoft.VisualBasic.Compatibility.VB6

Imports Analog
Imports System.Management
Imports System.Data.SQLite
Imports MySql.Data.MySqlClient
Partial Public Class FrmSNE42
    Inherits System.Windows.Forms.Form

    'Variable definitions

    Private Sub DG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        ' Any runtime error in this handler is skipped and the next statement runs, so a key may
        ' quietly do nothing. This covers a missing current row or a cell value that cannot
        ' convert.
        On Error Resume Next
        If DG.RowCount > 0 Then

            ' VB's And evaluates both sides, so the key, column and permission tests below never
            ' short-circuit.
            If e.KeyCode = Keys.F2 Then
                ' F2 passes Chr(0), so a typed "q" (also 113) is not taken for it.
                Call pEditGrid(Chr(0), DG.CurrentCell.ColumnIndex, DG.CurrentCell.RowIndex)
            ElseIf e.KeyCode = Keys.F3 And DG.CurrentCell.RowIndex > 0 Then
                ' F3 copies the value from the same column one row up. The row > 0 test excludes
                ' the first row, which has nothing above it.
                DG.Item(DG.CurrentCell.ColumnIndex, DG.CurrentRow.Index).Value = DG.Item(DG.CurrentCell.ColumnIndex, DG.CurrentRow.Index - 1).Value
            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 0 Then
                ' F4 on column 0 fills ACombo1 with the group list, activates it through
                ' Activation_Item(1) and preselects the cell's current group.
                Call Read_SGroup(ACombo1)
                Call Activation_Item(1)
                ACombo1.Text = DG.Item(0, DG.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 1 Then
                ' Columns 1, 2 and 3 open the FrmAL6 search with the code, the name or neither as
                ' its first two arguments. Each call passes the row's group from column 0.
                Call Activation_FrmAL6(DG.Item(1, DG.CurrentRow.Index).Value, "", DG.Item(0, DG.CurrentRow.Index).Value, 0)
            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 2 Then
                Call Activation_FrmAL6("", DG.Item(2, DG.CurrentRow.Index).Value, DG.Item(0, DG.CurrentRow.Index).Value, 0)
            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 3 Then
                Call Activation_FrmAL6("", "", DG.Item(0, DG.CurrentRow.Index).Value, 0)
            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 4 And Users_Check(11) Then 'Serial
                ' With Users_Check(11) set, columns 4, 5, 6 and 8 hold serial, measure, colour and
                ' type, the layout Ref fills. The serial and type lists are read for the row's
                ' code in column 1.
                Call Read_Serial(ACombo1, DG.Item(1, DG.CurrentRow.Index).Value)
                Call Activation_Item(1)
                ACombo1.Text = DG.Item(4, DG.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 5 And Users_Check(11) Then
                Call Read_Text(ACombo1, "Stock_B", "Mensure")
                Call Activation_Item(1)
                ACombo1.Text = DG.Item(5, DG.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 6 And Users_Check(11) Then
                Call Read_Text(ACombo1, "Stock_B", "Color")
                Call Activation_Item(1)
                ACombo1.Text = DG.Item(6, DG.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 4 And Not Users_Check(11) Then
                ' Without Users_Check(11), the grid puts measure in column 4 and colour in column
                ' 5, and the lookup follows that order. Columns 6 to 8 then get no F4 list.
                Call Read_Text(ACombo1, "Stock_B", "Mensure")
                Call Activation_Item(1)
                ACombo1.Text = DG.Item(4, DG.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 5 And Not Users_Check(11) Then
                Call Read_Text(ACombo1, "Stock_B", "Color")
                Call Activation_Item(1)
                ACombo1.Text = DG.Item(5, DG.CurrentRow.Index).Value


            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 8 And Users_Check(11) Then 'Type
                Call Read_Type(ACombo1, DG.Item(1, DG.CurrentRow.Index).Value)
                Call Activation_Item(1)
                ACombo1.Text = DG.Item(8, DG.CurrentRow.Index).Value

            ElseIf e.KeyCode = Keys.F5 Then
                ' F5 copies columns 0 to 14 by position into the CardG_* fields that F7 writes
                ' back. Columns 7, 12, 13 and 14 go through Val, so non-numeric text becomes 0.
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
                ' An empty date cell falls back to the form's SDate value, so the copied row
                ' carries both dates in R_Date format.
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

            ElseIf e.KeyCode = Keys.F6 Then 'delete row
                ' F6 is a cut: it takes the same copy as F5, then blanks all fifteen cells,
                ' leaving an empty row in place rather than removing it.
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
                ' The summary is recomputed because the blanked row no longer holds values.
                Call SumNumbers()

            ElseIf e.KeyCode = Keys.F7 Then
                ' F7 pastes the last F5 or F6 copy over the current row, overwriting every column
                ' from 0 to 14 by position.
                DG.Item(0, DG.CurrentRow.Index).Value = CardG_Group
                DG.Item(1, DG.CurrentRow.Index).Value = CardG_Code
                DG.Item(2, DG.CurrentRow.Index).Value = CardG_Name
                DG.Item(3, DG.CurrentRow.Index).Value = CardG_Money
                DG.Item(4, DG.CurrentRow.Index).Value = CardG_RMoney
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
                Call SumNumbers()
            ElseIf e.KeyCode = Keys.F8 Then
                ' F8 deletes the grid row itself. Header numbers set by Ref stay on their rows and
                ' are not renumbered here.
                DG.Rows.RemoveAt(DG.CurrentRow.Index)
                Call SumNumbers()
            ElseIf e.KeyCode = Keys.Enter Then
                ' Enter is suppressed so the grid's own move-down does not run. Instead, CCell
                ' picks the next column to visit from the current one.
                e.SuppressKeyPress = True
                i = CCell(DG, DG.CurrentCell.ColumnIndex)
                ' A result of -1 from CCell means this row has no later column. The cursor then
                ' wraps to the next row at the column CCell gives for a start of -1. On the last
                ' grid row that move fails and the error is skipped.
                If i = -1 Then
                    DG.CurrentCell = DG.Rows.Item(DG.CurrentRow.Index + 1).Cells(CCell(DG, -1))
                Else
                    DG.CurrentCell = DG.Rows.Item(DG.CurrentRow.Index).Cells(i)
                End If
                ' DoEvents lets the grid process the cell change and repaint before the handler
                ' returns.
                System.Windows.Forms.Application.DoEvents()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Double-click repeats the F4 column lookups without needing the key. This handler has no
    ''' error trap, so only a null current cell is guarded.
    ''' </summary>
    Private Sub DG_CellDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG.CellDoubleClick
        If DG.CurrentCell Is Nothing Then Exit Sub
        If DG.CurrentCell.ColumnIndex = 0 Then
            Call Read_SGroup(ACombo1)
            Call Activation_Item(1)
            ACombo1.Text = DG.Item(0, DG.CurrentRow.Index).Value
        ElseIf DG.CurrentCell.ColumnIndex = 1 Then
            Call Activation_FrmAL6(DG.Item(1, DG.CurrentRow.Index).Value, "", DG.Item(0, DG.CurrentRow.Index).Value, 0)
        ElseIf DG.CurrentCell.ColumnIndex = 2 Then
            Call Activation_FrmAL6("", DG.Item(2, DG.CurrentRow.Index).Value, DG.Item(0, DG.CurrentRow.Index).Value, 0)
        ElseIf DG.CurrentCell.ColumnIndex = 3 Then
            Call Activation_FrmAL6("", "", DG.Item(0, DG.CurrentRow.Index).Value, 0)
        ElseIf DG.CurrentCell.ColumnIndex = 4 And Users_Check(11) Then
            Call Read_Serial(ACombo1, DG.Item(1, DG.CurrentRow.Index).Value)
            Call Activation_Item(1)
            ACombo1.Text = DG.Item(4, DG.CurrentRow.Index).Value
        ElseIf DG.CurrentCell.ColumnIndex = 5 And Users_Check(11) Then
            Call Read_Text(ACombo1, "Stock_B", "Mensure")
            Call Activation_Item(1)
            ACombo1.Text = DG.Item(5, DG.CurrentRow.Index).Value
        ElseIf DG.CurrentCell.ColumnIndex = 6 And Users_Check(11) Then
            Call Read_Text(ACombo1, "Stock_B", "Color")
            Call Activation_Item(1)
            ACombo1.Text = DG.Item(6, DG.CurrentRow.Index).Value
        ElseIf DG.CurrentCell.ColumnIndex = 4 And Not Users_Check(11) Then
            Call Read_Text(ACombo1, "Stock_B", "Mensure")
            Call Activation_Item(1)
            ACombo1.Text = DG.Item(4, DG.CurrentRow.Index).Value
        ElseIf DG.CurrentCell.ColumnIndex = 5 And Not Users_Check(11) Then
            Call Read_Text(ACombo1, "Stock_B", "Color")
            Call Activation_Item(1)
            ACombo1.Text = DG.Item(5, DG.CurrentRow.Index).Value


        ElseIf DG.CurrentCell.ColumnIndex = 8 And Users_Check(11) Then
            Call Read_Type(ACombo1, DG.Item(1, DG.CurrentRow.Index).Value)
            Call Activation_Item(1)
            ACombo1.Text = DG.Item(8, DG.CurrentRow.Index).Value
        End If
    End Sub

    Private Sub DG_CellClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG.CellClick
        ' With bDoNotEdit set, any click first hands the last remembered column and row to
        ' PSetCellValue.
        If bDoNotEdit Then Call PSetCellValue(LastCol, LastRow)
    End Sub
    Private Sub DG_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DG.KeyPress
        If DG.CurrentCell Is Nothing Then Exit Sub
        ' Every typed character goes to pEditGrid with the current cell's position. F2 in KeyDown
        ' uses the same routine with Chr(0).
        Call pEditGrid(e.KeyChar, DG.CurrentCell.ColumnIndex, DG.CurrentCell.RowIndex)
    End Sub

    Private Sub DG_CellFormatting(ByVal sender As Object, ByVal e As DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        ' This runs for every cell formatted and resets the grid-wide colours each time, so rows
        ' alternate between Chartreuse and White.
        DG.DefaultCellStyle.BackColor = Color.Chartreuse
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub

    Private Sub DG_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DG.MouseDown
        On Error Resume Next
        If DG.RowCount = 0 Then Exit Sub
        If e.Button = Windows.Forms.MouseButtons.Right Then
            ' A right-click first moves the current cell to the one under the pointer. Hits on
            ' headers or empty space give negative indexes and leave the current cell alone.
            Dim hit As System.Windows.Forms.DataGridView.HitTestInfo = DG.HitTest(e.X, e.Y)
            If hit.RowIndex >= 0 And hit.ColumnIndex >= 0 Then DG.CurrentCell = DG.Item(hit.ColumnIndex, hit.RowIndex)
        End If
        ' Rows with an empty code in column 1 get no menu and no lookup.
        If DG.Item(1, DG.CurrentRow.Index).Value = "" Then Exit Sub
        If e.Button = Windows.Forms.MouseButtons.Right Then
            ' The menu is shown before the lookup runs. If no stock row matches the code,
            ' T_NumRec stays 0.
            PopMnu.Show(MousePosition.X, MousePosition.Y)
            T_NumRec = 0
            ' Three branches run the same parameterised query against SQL Server, Access or MySQL.
            ' Only the branch matching DatabaseType runs; any other value leaves T_NumRec at 0.
            If DatabaseType = DBType.SqlServer Then
                GSQLCmd.CommandText = "SELECT * FROM [Stock_A] Where [Code] = @Code"
                GSQLCmd.Parameters.Clear()
                GSQLCmd.Parameters.AddWithValue("@Code", Convert.ToString(DG.Item(1, DG.CurrentRow.Index).Value))
                GDR = GSQLCmd.ExecuteReader
                ' Only one row is read, so with duplicate codes the Number of whichever row the
                ' database returns first is kept.
                GDR.Read()
                If GDR.HasRows Then
                    T_NumRec = GDR("Number")
                Else
                End If
                ' The reader is closed and the parameters cleared so the command object can run
                ' its next query.
                GDR.Close()
                GSQLCmd.Parameters.Clear()
            ElseIf DatabaseType = DBType.Access Then
                AccessCmd.CommandText = "SELECT * FROM [Stock_A] Where [Code] = @Code"
                AccessCmd.Parameters.Clear()
                AccessCmd.Parameters.AddWithValue("@Code", Convert.ToString(DG.Item(1, DG.CurrentRow.Index).Value))
                AccessDR = AccessCmd.ExecuteReader
                AccessDR.Read()
                If AccessDR.HasRows Then
                    T_NumRec = AccessDR("Number")
                Else
                End If
                AccessDR.Close()
                AccessCmd.Parameters.Clear()
            ElseIf DatabaseType = DBType.MySQL Then
                MySQLCmd.CommandText = "SELECT * FROM Stock_A Where Code = @Code"
                MySQLCmd.Parameters.Clear()
                MySQLCmd.Parameters.AddWithValue("@Code", Convert.ToString(DG.Item(1, DG.CurrentRow.Index).Value))
                MyDR = MySQLCmd.ExecuteReader
                MyDR.Read()
                If MyDR.HasRows Then
                    T_NumRec = MyDR("Number")
                Else
                End If
                MyDR.Close()
                MySQLCmd.Parameters.Clear()
            End If
            ' The row's code and group are kept in tCode and tGroup alongside T_NumRec for later
            ' use.
            tCode = DG.Item(1, DG.CurrentRow.Index).Value
            tGroup = DG.Item(0, DG.CurrentRow.Index).Value
        End If
    End Sub

    Private Sub SName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Note.KeyPress, Text1.KeyPress, ACombo1.KeyPress, NumOrder.KeyPress, SalesMan.KeyPress
        ' A typed single quote is swallowed in these five boxes, so none of them receives one from
        ' the keyboard.
        If e.KeyChar = "'" Then e.Handled = True
    End Sub

    Private Sub NumB_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles NumInv.KeyPress
        ' Only Backspace (8), minus (45) and the digits 48 to 57 reach NumInv. For example, a
        ' typed "A" (65) is rejected.
        If Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 45 Or (Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    Private Sub Edit_E_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Edit_E.Click
        On Error Resume Next
        Dim v As New FrmANE6
        ' The slot-3 flags are reset before FrmANE6 opens: not saved and an empty search text. The
        ' edit mode is taken from Users_CheckL(12).
        Is_Save(3) = False
        GSearch(1) = ""
        New_Edit(3) = Users_CheckL(12)
        ' Users_Check(10) chooses a modeless window owned by this form. Otherwise the form opens
        ' modally and blocks until it is closed.
        If Users_Check(10) Then v.Show(Me) Else v.ShowDialog(Me)
    End Sub

    Private Sub Move_E_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Move_E.Click
        Dim v As New FrmBAE44
        ' tMensure and tColor are cleared so FrmBAE44 starts with no measure or colour carried
        ' over.
        tMensure = ""
        tColor = ""
        If Users_Check(10) Then v.Show(Me) Else v.ShowDialog(Me)
    End Sub
End Class
