' Handles input on the second and third grids and on the editor controls of the third. On DG2,
' typed keys and F2 go to pEditGrid, F4 or a double-click opens a lookup for the column, F5–F8
' copy, cut, paste or delete, and Enter moves the cursor using Module7.CCell. Right-click selects
' the clicked cell, shows PopMnu and reads the item's Number from Stock_A into T_NumRec, with
' tCode and tGroup, for the configured database type. For DG3, the Text3, ACombo3 and TDate3
' editors commit with PSetCellValue(3, LastCol, LastRow) on Enter and hide on Escape. They share
' bDoNotEdit, LastCol and LastRow with the editing code.
Partial Public Class FrmSNE3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' All keys are ignored while DG2 has no rows.
    ''' </summary>
    Private Sub DG2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG2.KeyDown
        On Error Resume Next

        If DG2.RowCount <= 0 Then Exit Sub

        If e.KeyCode = Keys.F2 Then
            ' pEditGrid receives Chr(0) for F2, a character no typed key gives.
            Call pEditGrid(2, Chr(0), DG2.CurrentCell.ColumnIndex, DG2.CurrentCell.RowIndex)
        ElseIf e.KeyCode = Keys.F3 And DG2.CurrentCell.RowIndex > 0 Then
            ' F3 copies the value from the cell above in the same column; the first row is
            ' excluded.
            DG2.Item(DG2.CurrentCell.ColumnIndex, DG2.CurrentRow.Index).Value = DG2.Item(DG2.CurrentCell.ColumnIndex, DG2.CurrentRow.Index - 1).Value
        ElseIf e.KeyCode = Keys.F4 And DG2.CurrentCell.ColumnIndex = 0 Then
            ' Each F4 lookup fills ACombo2 through a Read_ routine, shows it with
            ' Activation_Item(2, 1), then presets it to the cell's current value. The column
            ' layout shifts with Users_Check(11): True puts Serial at 5, Mensure at 6, Color at 7
            ' and Type at 9; False puts Mensure at 5 and Color at 6.
            Call Read_Stock(ACombo2)
            Call Activation_Item(2, 1)
            ACombo2.Text = DG2.Item(0, DG2.CurrentRow.Index).Value
        ElseIf e.KeyCode = Keys.F4 And DG2.CurrentCell.ColumnIndex = 1 Then
            Call Read_SGroup(ACombo2)
            Call Activation_Item(2, 1)
            ACombo2.Text = DG2.Item(1, DG2.CurrentRow.Index).Value
        ElseIf e.KeyCode = Keys.F4 And DG2.CurrentCell.ColumnIndex = 2 Then
            ' Columns 2, 3 and 4 open the FrmAL6 picker with the column 2 value, the column 3
            ' value or neither, plus the group from column 1.
            Call Activation_FrmAL6(2, DG2.Item(2, DG2.CurrentRow.Index).Value, "", DG2.Item(1, DG2.CurrentRow.Index).Value, 0)
        ElseIf e.KeyCode = Keys.F4 And DG2.CurrentCell.ColumnIndex = 3 Then
            Call Activation_FrmAL6(2, "", DG2.Item(3, DG2.CurrentRow.Index).Value, DG2.Item(1, DG2.CurrentRow.Index).Value, 0)
        ElseIf e.KeyCode = Keys.F4 And DG2.CurrentCell.ColumnIndex = 4 Then
            Call Activation_FrmAL6(2, "", "", DG2.Item(1, DG2.CurrentRow.Index).Value, 0)
        ElseIf e.KeyCode = Keys.F4 And DG2.CurrentCell.ColumnIndex = 5 And Users_Check(11) = True Then
            Call Read_Serial(ACombo2, DG2.Item(2, DG2.CurrentRow.Index).Value)
            Call Activation_Item(2, 1)
            ACombo2.Text = DG2.Item(5, DG2.CurrentRow.Index).Value
        ElseIf e.KeyCode = Keys.F4 And DG2.CurrentCell.ColumnIndex = 6 And Users_Check(11) = True Then
            Call Read_Text(ACombo2, "Stock_B", "Mensure")
            Call Activation_Item(2, 1)
            ACombo2.Text = DG2.Item(6, DG2.CurrentRow.Index).Value
        ElseIf e.KeyCode = Keys.F4 And DG2.CurrentCell.ColumnIndex = 7 And Users_Check(11) = True Then
            Call Read_Text(ACombo2, "Stock_B", "Color")
            Call Activation_Item(2, 1)
            ACombo2.Text = DG2.Item(7, DG2.CurrentRow.Index).Value
        ElseIf e.KeyCode = Keys.F4 And DG2.CurrentCell.ColumnIndex = 5 And Users_Check(11) = False Then
            Call Read_Text(ACombo2, "Stock_B", "Mensure")
            Call Activation_Item(2, 1)
            ACombo2.Text = DG2.Item(5, DG2.CurrentRow.Index).Value
        ElseIf e.KeyCode = Keys.F4 And DG2.CurrentCell.ColumnIndex = 6 And Users_Check(11) = False Then
            Call Read_Text(ACombo2, "Stock_B", "Color")
            Call Activation_Item(2, 1)
            ACombo2.Text = DG2.Item(6, DG2.CurrentRow.Index).Value
        ElseIf e.KeyCode = Keys.F4 And DG2.CurrentCell.ColumnIndex = 9 And Users_Check(11) = True Then
            Call Read_Type(ACombo2, DG2.Item(2, DG2.CurrentRow.Index).Value)
            Call Activation_Item(2, 1)
            ACombo2.Text = DG2.Item(9, DG2.CurrentRow.Index).Value
        ElseIf e.KeyCode = Keys.F5 Then
            Call Cmd_Copy_SN3(DG2, SDate)
        ElseIf e.KeyCode = Keys.F6 Then
            If Cmd_Cut_SN3(DG2, SDate) = True Then Call SumNumbers(2)
        ElseIf e.KeyCode = Keys.F7 Then
            If Cmd_Past_SN3(DG2, False) = True Then Call SumNumbers(2)
        ElseIf e.KeyCode = Keys.F8 Then
            ' F8 removes the current row without the confirmation CmdDel2 asks for, then rebuilds
            ' the totals.
            DG2.Rows.RemoveAt(DG2.CurrentRow.Index) : Call SumNumbers(2)
        ElseIf e.KeyCode = Keys.Enter Then
            ' Suppressing the key stops the grid's own Enter handling, so only the column move
            ' below takes effect.
            e.SuppressKeyPress = True
            ' A result of -1 from CCell moves to the next row at column CCell(DG2, -1). The new
            ' row then inherits columns 0 and 1 from the row left if they are empty; column 1 is
            ' inherited only when Users_Group is set. Any other result moves along the same row.
            i = Module7.CCell(DG2, DG2.CurrentCell.ColumnIndex)
            If i = -1 Then
                gStr = DG2.Item(0, DG2.CurrentRow.Index).Value
                gStr1 = DG2.Item(1, DG2.CurrentRow.Index).Value
                DG2.CurrentCell = DG2.Rows(DG2.CurrentRow.Index + 1).Cells(Module7.CCell(DG2, -1))
                If DG2.Item(0, DG2.CurrentRow.Index).Value = "" Then DG2.Item(0, DG2.CurrentRow.Index).Value = gStr
                If DG2.Item(1, DG2.CurrentRow.Index).Value = "" And Users_Group <> "" Then DG2.Item(1, DG2.CurrentRow.Index).Value = gStr1
            Else
                DG2.CurrentCell = DG2.Rows(DG2.CurrentRow.Index).Cells(i)
            End If
            Application.DoEvents()
        End If

    End Sub

    ''' <summary>
    ''' Double-click opens the same lookups as F4, chosen by the same column and Users_Check(11)
    ''' rules.
    ''' </summary>
    Private Sub DG2_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG2.CellDoubleClick
        If DG2.CurrentCell Is Nothing Then Exit Sub
        If DG2.CurrentCell.ColumnIndex = 0 Then
            Call Read_Stock(ACombo2)
            Call Activation_Item(2, 1)
            ACombo2.Text = DG2.Item(0, DG2.CurrentRow.Index).Value
        ElseIf DG2.CurrentCell.ColumnIndex = 1 Then
            Call Read_SGroup(ACombo2)
            Call Activation_Item(2, 1)
            ACombo2.Text = DG2.Item(1, DG2.CurrentRow.Index).Value
        ElseIf DG2.CurrentCell.ColumnIndex = 2 Then
            Call Activation_FrmAL6(2, DG2.Item(2, DG2.CurrentRow.Index).Value, "", DG2.Item(1, DG2.CurrentRow.Index).Value, 0)
        ElseIf DG2.CurrentCell.ColumnIndex = 3 Then
            Call Activation_FrmAL6(2, "", DG2.Item(3, DG2.CurrentRow.Index).Value, DG2.Item(1, DG2.CurrentRow.Index).Value, 0)
        ElseIf DG2.CurrentCell.ColumnIndex = 4 Then
            Call Activation_FrmAL6(2, "", "", DG2.Item(1, DG2.CurrentRow.Index).Value, 0)
        ElseIf DG2.CurrentCell.ColumnIndex = 5 And Users_Check(11) = True Then
            Call Read_Serial(ACombo2, DG2.Item(2, DG2.CurrentRow.Index).Value)
            Call Activation_Item(2, 1)
            ACombo2.Text = DG2.Item(5, DG2.CurrentRow.Index).Value
        ElseIf DG2.CurrentCell.ColumnIndex = 6 And Users_Check(11) = True Then
            Call Read_Text(ACombo2, "Stock_B", "Mensure")
            Call Activation_Item(2, 1)
            ACombo2.Text = DG2.Item(6, DG2.CurrentRow.Index).Value
        ElseIf DG2.CurrentCell.ColumnIndex = 7 And Users_Check(11) = True Then
            Call Read_Text(ACombo2, "Stock_B", "Color")
            Call Activation_Item(2, 1)
            ACombo2.Text = DG2.Item(7, DG2.CurrentRow.Index).Value
        ElseIf DG2.CurrentCell.ColumnIndex = 5 And Users_Check(11) = False Then
            Call Read_Text(ACombo2, "Stock_B", "Mensure")
            Call Activation_Item(2, 1)
            ACombo2.Text = DG2.Item(5, DG2.CurrentRow.Index).Value
        ElseIf DG2.CurrentCell.ColumnIndex = 6 And Users_Check(11) = False Then
            Call Read_Text(ACombo2, "Stock_B", "Color")
            Call Activation_Item(2, 1)
            ACombo2.Text = DG2.Item(6, DG2.CurrentRow.Index).Value
        ElseIf DG2.CurrentCell.ColumnIndex = 9 And Users_Check(11) = True Then
            Call Read_Type(ACombo2, DG2.Item(2, DG2.CurrentRow.Index).Value)
            Call Activation_Item(2, 1)
            ACombo2.Text = DG2.Item(9, DG2.CurrentRow.Index).Value
        End If

    End Sub

    Private Sub DG2_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG2.CellClick
        ' While bDoNotEdit is set (the Escape handlers clear it when hiding an editor), a click
        ' first commits the pending edit to LastCol and LastRow.
        If bDoNotEdit Then
            Call PSetCellValue(2, LastCol, LastRow)
        End If
    End Sub

    Private Sub DG2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DG2.KeyPress
        If DG2.CurrentCell Is Nothing Then Exit Sub
        ' Every typed character goes to pEditGrid with grid index 2 and the current cell's
        ' position.
        Call pEditGrid(2, e.KeyChar, DG2.CurrentCell.ColumnIndex, DG2.CurrentCell.RowIndex)
    End Sub


    Private Sub DG2_CellFormatting(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG2.CellFormatting
        ' Sets the grid-wide row colours on every formatting event: PaleGreen rows alternating
        ' with White.
        DG2.DefaultCellStyle.BackColor = Color.PaleGreen
        DG2.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub

    Private Sub DG2_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DG2.MouseDown
        On Error Resume Next

        If DG2.RowCount = 0 Then Exit Sub
        Dim Hti As System.Windows.Forms.DataGridView.HitTestInfo = DG2.HitTest(e.X, e.Y)
        ' A right-click moves the current cell to the clicked cell, so the menu acts on that row;
        ' a click outside any cell leaves the current cell as it was.
        If e.Button = Windows.Forms.MouseButtons.Right AndAlso Hti.RowIndex >= 0 AndAlso Hti.ColumnIndex >= 0 Then DG2.CurrentCell = DG2.Item(Hti.ColumnIndex, Hti.RowIndex)

        ' No menu or lookup happens for rows whose item code in column 2 is empty.
        If DG2.Item(2, DG2.CurrentRow.Index).Value = "" Then Exit Sub

        ' Show the context menu, but only when you right-click.
        If e.Button = System.Windows.Forms.MouseButtons.Right Then

            ' Show context menu.
            PopMnu.Show(MousePosition.X, MousePosition.Y)
            ' T_NumRec is reset so a code missing from Stock_A leaves 0.
            T_NumRec = 0

            ' The same lookup is run for each backend. SQL Server and MySQL bind the named @Code
            ' parameter; the Access query uses the positional ? placeholder.
            If (DatabaseType = DBType.SqlServer) Then

                GSQLCmd.CommandText = "SELECT * FROM [Stock_A] Where [Code] = @Code"
                GSQLCmd.Parameters.Clear()
                GSQLCmd.Parameters.AddWithValue("@Code", CStr(DG2.Item(2, DG2.CurrentRow.Index).Value))

                GDR = GSQLCmd.ExecuteReader
                ' If no row matches, T_NumRec stays 0, while tCode and
                ' tGroup below are still overwritten.
                GDR.Read()
                ' Only the first matching row's Number is taken.
                If GDR.HasRows Then
                    T_NumRec = GDR.Item("Number")
                End If
                GDR.Close()
                GSQLCmd.Parameters.Clear()

            ElseIf (DatabaseType = DBType.Access) Then

                AccessCmd.CommandText = "SELECT * FROM [Stock_A] Where [Code] = ?"
                AccessCmd.Parameters.Clear()
                AccessCmd.Parameters.AddWithValue("@Code", CStr(DG2.Item(2, DG2.CurrentRow.Index).Value))

                AccessDR = AccessCmd.ExecuteReader
                AccessDR.Read()
                If AccessDR.HasRows Then
                    T_NumRec = AccessDR.Item("Number")
                End If
                AccessDR.Close()
                AccessCmd.Parameters.Clear()

            ElseIf (DatabaseType = DBType.MySQL) Then

                MySQLCmd.CommandText = "SELECT * FROM Stock_A Where Code = @Code"
                MySQLCmd.Parameters.Clear()
                MySQLCmd.Parameters.AddWithValue("@Code", CStr(DG2.Item(2, DG2.CurrentRow.Index).Value))

                MyDR = MySQLCmd.ExecuteReader
                MyDR.Read()
                If MyDR.HasRows Then
                    T_NumRec = MyDR.Item("Number")
                End If
                MyDR.Close()
                MySQLCmd.Parameters.Clear()

            End If

            tCode = DG2.Item(2, DG2.CurrentRow.Index).Value
            tGroup = DG2.Item(1, DG2.CurrentRow.Index).Value
            ' Err.Number is non-zero if any step since the handler began failed under On Error
            ' Resume Next, and then the menu is closed again.
            If Err.Number <> 0 Then PopMnu.Close()

        End If
    End Sub

    ''' <summary>
    ''' Enter commits Text3's value, returns focus to DG3 and advances the same way as DG2's Enter.
    ''' Up and Down commit first, then send the arrow key to the grid to change row.
    ''' </summary>
    Private Sub Text3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Text3.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
            Case Keys.Enter

                Call PSetCellValue(3, LastCol, LastRow)

                DG3.Focus()

                ' Same advance as DG2: a CCell result of -1 wraps to the next row and carries
                ' columns 0 and 1 down.
                i = Module7.CCell(DG3, DG3.CurrentCell.ColumnIndex)
                If i = -1 Then
                    gStr = DG3.Item(0, DG3.CurrentRow.Index).Value
                    gStr1 = DG3.Item(1, DG3.CurrentRow.Index).Value
                    DG3.CurrentCell = DG3.Rows(DG3.CurrentRow.Index + 1).Cells(Module7.CCell(DG3, -1))

                    If DG3.Item(0, DG3.CurrentRow.Index).Value = "" Then DG3.Item(0, DG3.CurrentRow.Index).Value = gStr
                    If DG3.Item(1, DG3.CurrentRow.Index).Value = "" And Users_Group <> "" Then DG3.Item(1, DG3.CurrentRow.Index).Value = gStr1
                Else
                    DG3.CurrentCell = DG3.Rows(DG3.CurrentRow.Index).Cells(i)
                End If
            Case Keys.Escape
                ' Escape drops the edit without calling PSetCellValue.
                bDoNotEdit = False
                Text3.Visible = False
                DG3.Focus()

            Case Keys.Up
                Call PSetCellValue(3, LastCol, LastRow)
                DG3.Focus()
                SendKeys.Send("{Up}")

            Case Keys.Down

                Call PSetCellValue(3, LastCol, LastRow)
                DG3.Focus()
                SendKeys.Send("{Down}")

        End Select


    End Sub

    ''' <summary>
    ''' Follows the Text3 pattern without the Up and Down cases, so arrow keys are left to ACombo3
    ''' itself.
    ''' </summary>
    Private Sub ACombo3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ACombo3.KeyDown
        On Error Resume Next

        Select Case e.KeyCode
            Case Keys.Enter

                Call PSetCellValue(3, LastCol, LastRow)

                DG3.Focus()

                i = Module7.CCell(DG3, DG3.CurrentCell.ColumnIndex)
                If i = -1 Then
                    gStr = DG3.Item(0, DG3.CurrentRow.Index).Value
                    gStr1 = DG3.Item(1, DG3.CurrentRow.Index).Value
                    DG3.CurrentCell = DG3.Rows(DG3.CurrentRow.Index + 1).Cells(Module7.CCell(DG3, -1))

                    If DG3.Item(0, DG3.CurrentRow.Index).Value = "" Then DG3.Item(0, DG3.CurrentRow.Index).Value = gStr
                    If DG3.Item(1, DG3.CurrentRow.Index).Value = "" And Users_Group <> "" Then DG3.Item(1, DG3.CurrentRow.Index).Value = gStr1
                Else
                    DG3.CurrentCell = DG3.Rows(DG3.CurrentRow.Index).Cells(i)
                End If
            Case Keys.Escape
                bDoNotEdit = False
                ACombo3.Visible = False
                DG3.Focus()
        End Select

    End Sub


    ''' <summary>
    ''' Follows the ACombo3 pattern for the date editor: Enter commits and advances, and Escape
    ''' hides without saving.
    ''' </summary>
    Private Sub TDate3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TDate3.KeyDown
        On Error Resume Next

        Select Case e.KeyCode
            Case Keys.Enter

                Call PSetCellValue(3, LastCol, LastRow)

                DG3.Focus()

                i = Module7.CCell(DG3, DG3.CurrentCell.ColumnIndex)
                If i = -1 Then
                    gStr = DG3.Item(0, DG3.CurrentRow.Index).Value
                    gStr1 = DG3.Item(1, DG3.CurrentRow.Index).Value
                    DG3.CurrentCell = DG3.Rows(DG3.CurrentRow.Index + 1).Cells(Module7.CCell(DG3, -1))

                    If DG3.Item(0, DG3.CurrentRow.Index).Value = "" Then DG3.Item(0, DG3.CurrentRow.Index).Value = gStr
                    If DG3.Item(1, DG3.CurrentRow.Index).Value = "" And Users_Group <> "" Then DG3.Item(1, DG3.CurrentRow.Index).Value = gStr1
                Else
                    DG3.CurrentCell = DG3.Rows(DG3.CurrentRow.Index).Cells(i)
                End If
            Case Keys.Escape
                bDoNotEdit = False
                TDate3.Visible = False
                DG3.Focus()
        End Select

    End Sub

End Class
