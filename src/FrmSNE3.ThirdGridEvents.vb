' Handles input on the third item grid (DG3) and on a few shared text boxes of the form. Keys,
' double-clicks and right-clicks on DG3 lead to lookup helpers that fill the shared ACombo3
' drop-down or open FrmAL6, and to the copy, cut, paste and sum helpers for grid 3. Every action
' reads the current row and column. The meaning of columns 5 to 7 depends on Users_Check(11): when
' it is True, column 5 holds a serial, 6 the measure and 7 the color; otherwise 5 is the measure
' and 6 the color. The right-click path stores the item's Number, code and group in the shared
' T_NumRec, tCode and tGroup.
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient

Partial Public Class FrmSNE3
    Inherits System.Windows.Forms.Form

    Private Sub DG3_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles DG3.KeyDown
        ' Errors raised by the helpers, or by an empty current cell, are ignored and execution
        ' continues with the next statement.
        On Error Resume Next
        If DG3.RowCount > 0 Then
            If e.KeyCode = Keys.F2 Then
                ' F2 opens the editor on the current cell, passing a null character in place of a
                ' typed key.
                pEditGrid(3, Chr(0), DG3.CurrentCell.ColumnIndex, DG3.CurrentCell.RowIndex)
            ElseIf e.KeyCode = Keys.F3 And DG3.CurrentCell.RowIndex > 0 Then
                ' F3 copies the value of the cell directly above into the current cell; it does
                ' nothing on the first row.
                DG3.Item(DG3.CurrentCell.ColumnIndex, DG3.CurrentRow.Index).Value = DG3.Item(DG3.CurrentCell.ColumnIndex, DG3.CurrentRow.Index - 1).Value
            ElseIf e.KeyCode = Keys.F4 And DG3.CurrentCell.ColumnIndex = 0 Then
                ' F4 on a lookup column loads the matching list into ACombo3, shows it for grid 3
                ' and preselects the cell's current text. Columns 2 to 4 open FrmAL6 instead,
                ' passing the code, the name or nothing, together with the row's group.
                Read_Stock(ACombo3) : Activation_Item(3, 1) : ACombo3.Text = DG3.Item(0, DG3.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.F4 And DG3.CurrentCell.ColumnIndex = 1 Then
                Read_SGroup(ACombo3) : Activation_Item(3, 1) : ACombo3.Text = DG3.Item(1, DG3.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.F4 And DG3.CurrentCell.ColumnIndex = 2 Then
                Activation_FrmAL6(3, DG3.Item(2, DG3.CurrentRow.Index).Value, "", DG3.Item(1, DG3.CurrentRow.Index).Value, 0)
            ElseIf e.KeyCode = Keys.F4 And DG3.CurrentCell.ColumnIndex = 3 Then
                Activation_FrmAL6(3, "", DG3.Item(3, DG3.CurrentRow.Index).Value, DG3.Item(1, DG3.CurrentRow.Index).Value, 0)
            ElseIf e.KeyCode = Keys.F4 And DG3.CurrentCell.ColumnIndex = 4 Then
                Activation_FrmAL6(3, "", "", DG3.Item(1, DG3.CurrentRow.Index).Value, 0)
            ElseIf e.KeyCode = Keys.F4 And DG3.CurrentCell.ColumnIndex = 5 And Users_Check(11) = True Then
                ' Serials are read for the item code in column 2, so this lookup depends on the
                ' code already being filled in.
                Read_Serial(ACombo3, DG3.Item(2, DG3.CurrentRow.Index).Value) : Activation_Item(3, 1) : ACombo3.Text = DG3.Item(5, DG3.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.F4 And DG3.CurrentCell.ColumnIndex = 6 And Users_Check(11) = True Then
                Read_Text(ACombo3, "Stock_B", "Mensure") : Activation_Item(3, 1) : ACombo3.Text = DG3.Item(6, DG3.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.F4 And DG3.CurrentCell.ColumnIndex = 7 And Users_Check(11) = True Then
                Read_Text(ACombo3, "Stock_B", "Color") : Activation_Item(3, 1) : ACombo3.Text = DG3.Item(7, DG3.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.F4 And DG3.CurrentCell.ColumnIndex = 5 And Users_Check(11) = False Then
                Read_Text(ACombo3, "Stock_B", "Mensure") : Activation_Item(3, 1) : ACombo3.Text = DG3.Item(5, DG3.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.F4 And DG3.CurrentCell.ColumnIndex = 6 And Users_Check(11) = False Then
                Read_Text(ACombo3, "Stock_B", "Color") : Activation_Item(3, 1) : ACombo3.Text = DG3.Item(6, DG3.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.F5 Then
                Cmd_Copy_SN3(DG3, SDate)
            ElseIf e.KeyCode = Keys.F6 Then
                ' The totals are recomputed only when the cut or paste helper reports success.
                If Cmd_Cut_SN3(DG3, SDate) = True Then SumNumbers(3)
            ElseIf e.KeyCode = Keys.F7 Then
                If Cmd_Past_SN3(DG3, False) = True Then SumNumbers(3)
            ElseIf e.KeyCode = Keys.F8 Then
                ' F8 deletes the current row outright and refreshes the totals.
                DG3.Rows.RemoveAt(DG3.CurrentRow.Index) : SumNumbers(3)
            ElseIf e.KeyCode = Keys.Enter Then
                ' Suppressing the key stops the grid's own Enter handling, which would otherwise
                ' also move the current cell down a row.
                e.SuppressKeyPress = True
                ' CCell yields the column to move to next, or -1 when the row has no further
                ' column to visit.
                i = CCell(DG3, DG3.CurrentCell.ColumnIndex)
                If i = -1 Then
                    ' Stock and group of the row being left are kept so the next row can inherit
                    ' them. For example, leaving a row with stock A and group G onto an empty row
                    ' makes that row show A and G.
                    gStr = DG3.Item(0, DG3.CurrentRow.Index).Value : gStr1 = DG3.Item(1, DG3.CurrentRow.Index).Value
                    DG3.CurrentCell = DG3(CCell(DG3, -1), DG3.CurrentRow.Index + 1)
                    If DG3.Item(0, DG3.CurrentRow.Index).Value = "" Then DG3.Item(0, DG3.CurrentRow.Index).Value = gStr
                    ' The group is carried over only while Users_Group is non-empty.
                    If DG3.Item(1, DG3.CurrentRow.Index).Value = "" And Users_Group <> "" Then DG3.Item(1, DG3.CurrentRow.Index).Value = gStr1
                Else
                    DG3.CurrentCell = DG3(i, DG3.CurrentRow.Index)
                End If
                ' Lets the grid repaint the new current cell before the handler returns.
                Application.DoEvents()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Repeats the column-by-column F4 lookups of DG3_KeyDown for a double-click.
    ''' </summary>
    Private Sub DG3_CellDoubleClick(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG3.CellDoubleClick
        If DG3.CurrentCell Is Nothing Then Exit Sub
        If DG3.CurrentCell.ColumnIndex = 0 Then
            Read_Stock(ACombo3) : Activation_Item(3, 1) : ACombo3.Text = DG3.Item(0, DG3.CurrentRow.Index).Value
        ElseIf DG3.CurrentCell.ColumnIndex = 1 Then
            Read_SGroup(ACombo3) : Activation_Item(3, 1) : ACombo3.Text = DG3.Item(1, DG3.CurrentRow.Index).Value
        ElseIf DG3.CurrentCell.ColumnIndex = 2 Then
            Activation_FrmAL6(3, DG3.Item(2, DG3.CurrentRow.Index).Value, "", DG3.Item(1, DG3.CurrentRow.Index).Value, 0)
        ElseIf DG3.CurrentCell.ColumnIndex = 3 Then
            Activation_FrmAL6(3, "", DG3.Item(3, DG3.CurrentRow.Index).Value, DG3.Item(1, DG3.CurrentRow.Index).Value, 0)
        ElseIf DG3.CurrentCell.ColumnIndex = 4 Then
            Activation_FrmAL6(3, "", "", DG3.Item(1, DG3.CurrentRow.Index).Value, 0)
        ElseIf DG3.CurrentCell.ColumnIndex = 5 And Users_Check(11) = True Then
            Read_Serial(ACombo3, DG3.Item(2, DG3.CurrentRow.Index).Value) : Activation_Item(3, 1) : ACombo3.Text = DG3.Item(5, DG3.CurrentRow.Index).Value
        ElseIf DG3.CurrentCell.ColumnIndex = 6 And Users_Check(11) = True Then
            Read_Text(ACombo3, "Stock_B", "Mensure") : Activation_Item(3, 1) : ACombo3.Text = DG3.Item(6, DG3.CurrentRow.Index).Value
        ElseIf DG3.CurrentCell.ColumnIndex = 7 And Users_Check(11) = True Then
            Read_Text(ACombo3, "Stock_B", "Color") : Activation_Item(3, 1) : ACombo3.Text = DG3.Item(7, DG3.CurrentRow.Index).Value
        ElseIf DG3.CurrentCell.ColumnIndex = 5 And Users_Check(11) = False Then
            Read_Text(ACombo3, "Stock_B", "Mensure") : Activation_Item(3, 1) : ACombo3.Text = DG3.Item(5, DG3.CurrentRow.Index).Value
        ElseIf DG3.CurrentCell.ColumnIndex = 6 And Users_Check(11) = False Then
            Read_Text(ACombo3, "Stock_B", "Color") : Activation_Item(3, 1) : ACombo3.Text = DG3.Item(6, DG3.CurrentRow.Index).Value
        End If
    End Sub

    Private Sub DG3_CellClick(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG3.CellClick
        ' While bDoNotEdit is set, a click first calls PSetCellValue for grid 3 at the last
        ' remembered edit position, LastCol and LastRow.
        If bDoNotEdit Then PSetCellValue(3, LastCol, LastRow)
    End Sub


    Private Sub DG3_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles DG3.KeyPress
        If DG3.CurrentCell Is Nothing Then Exit Sub
        ' Every typed character, printable or not, is forwarded to pEditGrid for grid 3.
        pEditGrid(3, e.KeyChar, DG3.CurrentCell.ColumnIndex, DG3.CurrentCell.RowIndex)
    End Sub

    Private Sub DG3_CellFormatting(sender As Object, e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG3.CellFormatting
        ' Rows alternate between PeachPuff and white. The grid-wide styles are set here, not the
        ' style of the single cell passed in e.
        DG3.DefaultCellStyle.BackColor = Drawing.Color.PeachPuff
        DG3.AlternatingRowsDefaultCellStyle.BackColor = Drawing.Color.White
    End Sub

    Private Sub DG3_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles DG3.MouseDown
        On Error Resume Next
        ' The menu and the lookup act on the current row. A right-click first moves the current
        ' cell to the cell under the pointer.
        If DG3.RowCount = 0 Then Exit Sub
        Dim Hti As System.Windows.Forms.DataGridView.HitTestInfo = DG3.HitTest(e.X, e.Y)
        ' A right-click outside any cell leaves the current cell unchanged.
        If e.Button = Windows.Forms.MouseButtons.Right AndAlso Hti.RowIndex >= 0 AndAlso Hti.ColumnIndex >= 0 Then DG3.CurrentCell = DG3.Item(Hti.ColumnIndex, Hti.RowIndex)
        ' Rows without an item code in column 2 get no menu.
        If DG3.Item(2, DG3.CurrentRow.Index).Value = "" Then Exit Sub
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim point As System.Drawing.Point
            point = Control.MousePosition
            PopMnu.Show(point.X, point.Y)
            ' Reset so that a lookup that fails or finds nothing leaves 0 rather than the previous
            ' item's number.
            T_NumRec = 0

            If DatabaseType = DBType.SqlServer Then
                GSQLCmd.CommandText = "SELECT * FROM [Stock_A] Where [Code] = @Code"
                ' The code is bound as a parameter after CStr, so a Nothing cell is sent as an
                ' empty string.
                GSQLCmd.Parameters.Clear() : GSQLCmd.Parameters.AddWithValue("@Code", CStr(DG3.Item(2, DG3.CurrentRow.Index).Value))
                GDR = GSQLCmd.ExecuteReader() : GDR.Read()
                ' If no row matches, T_NumRec stays 0, while tCode and tGroup are
                ' still overwritten.
                If GDR.HasRows Then T_NumRec = GDR("Number")
                GDR.Close()
                GSQLCmd.Parameters.Clear()
            ElseIf DatabaseType = DBType.Access Then
                AccessCmd.CommandText = "SELECT * FROM [Stock_A] Where [Code] = ?"
                AccessCmd.Parameters.Clear() : AccessCmd.Parameters.AddWithValue("@Code", CStr(DG3.Item(2, DG3.CurrentRow.Index).Value))
                AccessDR = AccessCmd.ExecuteReader() : AccessDR.Read()
                If AccessDR.HasRows Then T_NumRec = AccessDR("Number")
                AccessDR.Close()
                AccessCmd.Parameters.Clear()
            ElseIf DatabaseType = DBType.MySQL Then
                MySQLCmd.CommandText = "SELECT * FROM Stock_A Where Code = @Code"
                MySQLCmd.Parameters.Clear() : MySQLCmd.Parameters.AddWithValue("@Code", CStr(DG3.Item(2, DG3.CurrentRow.Index).Value))
                MyDR = MySQLCmd.ExecuteReader() : MyDR.Read()
                If MyDR.HasRows Then T_NumRec = MyDR("Number")
                MyDR.Close()
                MySQLCmd.Parameters.Clear()
            End If
            tCode = DG3.Item(2, DG3.CurrentRow.Index).Value
            tGroup = DG3.Item(1, DG3.CurrentRow.Index).Value
            ' Under On Error Resume Next, any failure in the lookup above only surfaces here, and
            ' the menu already shown is then closed.
            If Err.Number <> 0 Then PopMnu.Close()
        End If
    End Sub


    Private Sub SName_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles Text1.KeyPress, ACombo2.KeyPress, Text2.KeyPress, ACombo1.KeyPress, Note.KeyPress, ACombo3.KeyPress, Text3.KeyPress
        ' Apostrophes are swallowed in all these boxes and never reach the text.
        If e.KeyChar = "'" Then e.Handled = True
    End Sub

    Private Sub SolOther_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles SolOther.KeyPress
        ' Accepts backspace (8), minus (45), period (46) and the digits 0 to 9; every other
        ' character is discarded.
        If Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 45 Or Asc(e.KeyChar) = 46 Or (Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57) Then
            e.Handled = False
        Else : e.Handled = True
        End If
    End Sub

    Private Sub NumB_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles NumInv.KeyPress
        ' Same filter as SolOther but without the period, so only whole numbers with an optional
        ' minus can be typed.
        If Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 45 Or (Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57) Then
            e.Handled = False
        Else : e.Handled = True
        End If
    End Sub

    Private Sub Edit_E_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Edit_E.Click
        On Error Resume Next
        Dim FrmNum As New FrmANE6
        ' The save flag for grid 3 and the first search string are cleared, and New_Edit(3) is set
        ' from Users_CheckL(12), before FrmANE6 opens.
        Is_Save(3) = False
        GSearch(1) = ""
        New_Edit(3) = Users_CheckL(12)
        ' Users_Check(10) selects a modeless window owned by this form; otherwise the call blocks
        ' until the child form closes.
        If Users_Check(10) = True Then
            FrmNum.Show(Me)
        Else
            FrmNum.ShowDialog(Me)
        End If
    End Sub

    Private Sub Move_E_Click(sender As System.Object, e As System.EventArgs) Handles Move_E.Click
        Dim MoveNum As New FrmBAE44
        ' Measure and color are emptied before FrmBAE44 opens.
        tMensure = "" : tColor = ""
        If Users_Check(10) = True Then
            MoveNum.Show(Me)
        Else
            MoveNum.ShowDialog(Me)
        End If
    End Sub
End Class
