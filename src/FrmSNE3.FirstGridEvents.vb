' Keyboard and mouse handlers for grids DG1 and DG2 and for the pop-up editors ACombo1, TDate1,
' Text2, ACombo2 and TDate2 that edit their cells. When an editor gets Enter, it commits its value
' through PSetCellValue using the shared LastCol and LastRow, then moves to the cell CCell picks.
' When CCell reports the row is finished, columns 0 and 1 are carried down into the next row. DG1
' keys and double-clicks open lookups chosen by column, and the layout of columns 5 to 9 depends
' on Users_Check(11). A right-click on DG1 shows PopMnu and looks up the row's code in Stock_A for
' whichever database type is active, filling T_NumRec, tCode and tGroup.
Partial Public Class FrmSNE3
    Inherits System.Windows.Forms.Form

    Private Sub ACombo1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ACombo1.KeyDown
        ' On Error Resume Next skips any failing step and carries on; for example, on the last row
        ' the move to Rows(index + 1) fails, the current cell stays put, and the blank checks
        ' below then run against that same row.
        On Error Resume Next
        Select Case e.KeyCode
            Case Keys.Enter
                ' Commits the editor's text to the cell recorded in LastCol and LastRow before
                ' focus returns to the grid, so the value lands in the cell that was opened for
                ' editing even though the current cell moves next.
                PSetCellValue(1, LastCol, LastRow)
                DG1.Focus()
                '*** keep entry code and group code
                i = CCell(DG1, DG1.CurrentCell.ColumnIndex)
                If i = -1 Then
                    ' Columns 0 and 1 are read before CurrentCell changes because DG1.CurrentRow
                    ' follows the move; reading them afterwards would copy from the new row.
                    gStr = DG1.Item(0, DG1.CurrentRow.Index).Value
                    gStr1 = DG1.Item(1, DG1.CurrentRow.Index).Value
                    DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index + 1).Cells(CCell(DG1, -1))
                    ' A cell holding Nothing also compares equal to "" in Visual Basic, so both
                    ' empty and never-set cells receive the carried value; filled cells are left
                    ' alone.
                    If DG1.Item(0, DG1.CurrentRow.Index).Value = "" Then
                        DG1.Item(0, DG1.CurrentRow.Index).Value = gStr
                    End If
                    ' Column 1 is carried only when Users_Group is non-empty; otherwise the new
                    ' row keeps whatever column 1 already holds.
                    If DG1.Item(1, DG1.CurrentRow.Index).Value = "" And Users_Group <> "" Then
                        DG1.Item(1, DG1.CurrentRow.Index).Value = gStr1
                    End If
                Else
                    ' CCell returned a column in the same row, so only the column changes.
                    DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index).Cells(i)
                End If
            Case Keys.Escape
                ' Escape discards the editor's text: nothing is committed, bDoNotEdit is cleared
                ' and the editor is hidden.
                bDoNotEdit = False
                ACombo1.Visible = False
                DG1.Focus()
        End Select
    End Sub

    Private Sub TDate1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TDate1.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
            Case Keys.Enter
                ' Same commit-and-advance sequence as ACombo1_KeyDown, for the date editor on DG1.
                PSetCellValue(1, LastCol, LastRow)
                DG1.Focus()
                '*** keep entry code and group code
                i = CCell(DG1, DG1.CurrentCell.ColumnIndex)
                If i = -1 Then
                    gStr = DG1.Item(0, DG1.CurrentRow.Index).Value
                    gStr1 = DG1.Item(1, DG1.CurrentRow.Index).Value
                    DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index + 1).Cells(CCell(DG1, -1))
                    If DG1.Item(0, DG1.CurrentRow.Index).Value = "" Then
                        DG1.Item(0, DG1.CurrentRow.Index).Value = gStr
                    End If
                    If DG1.Item(1, DG1.CurrentRow.Index).Value = "" And Users_Group <> "" Then
                        DG1.Item(1, DG1.CurrentRow.Index).Value = gStr1
                    End If
                Else
                    DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index).Cells(i)
                End If
            Case Keys.Escape
                bDoNotEdit = False
                TDate1.Visible = False
                DG1.Focus()
        End Select
    End Sub

    Private Sub DG1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG1.KeyDown
        On Error Resume Next
        ' Every key is ignored on an empty grid, so the branches below can rely on a current row
        ' existing.
        If (DG1.RowCount > 0) Then


            If e.KeyCode = Keys.F2 Then
                ' F2 starts editing the current cell through pEditGrid with Chr(0) in place of a
                ' typed character, whereas DG1_KeyPress passes the actual key.
                pEditGrid(1, Chr(0), DG1.CurrentCell.ColumnIndex, DG1.CurrentCell.RowIndex)
                'RECALL LAST CELL FROM ABOVE  F3
            ElseIf e.KeyCode = Keys.F3 And DG1.CurrentCell.RowIndex > 0 Then
                ' F3 copies the value from the same column one row up; on row 0 the condition
                ' fails, no later branch matches F3, and the key does nothing.
                DG1.Item(DG1.CurrentCell.ColumnIndex, DG1.CurrentRow.Index).Value = DG1.Item(DG1.CurrentCell.ColumnIndex, DG1.CurrentRow.Index - 1).Value
                'STOCK F4
            ElseIf e.KeyCode = Keys.F4 And DG1.CurrentCell.ColumnIndex = 0 Then
                ' F4 picks a lookup by the current column: columns 0 and 1 fill ACombo1 with
                ' Read_Stock or Read_SGroup and preset it with the cell's text, while columns 2 to
                ' 4 call Activation_FrmAL6 with the code, the barcode or neither, each time
                ' alongside the group from column 1.
                Read_Stock(ACombo1)
                Activation_Item(1, 1)
                ACombo1.Text = DG1.Item(0, DG1.CurrentRow.Index).Value
                'STOCK GROUP F4
            ElseIf e.KeyCode = Keys.F4 And DG1.CurrentCell.ColumnIndex = 1 Then
                Read_SGroup(ACombo1)
                Activation_Item(1, 1)
                ACombo1.Text = DG1.Item(1, DG1.CurrentRow.Index).Value
                'STOCK ENTRY CODE F4
            ElseIf e.KeyCode = Keys.F4 And DG1.CurrentCell.ColumnIndex = 2 Then
                Activation_FrmAL6(1, DG1.Item(2, DG1.CurrentRow.Index).Value, "", DG1.Item(1, DG1.CurrentRow.Index).Value, 0)
                'STOCK BARCODE F4
            ElseIf e.KeyCode = Keys.F4 And DG1.CurrentCell.ColumnIndex = 3 Then
                Activation_FrmAL6(1, "", DG1.Item(3, DG1.CurrentRow.Index).Value, DG1.Item(1, DG1.CurrentRow.Index).Value, 0)
                'STOCK NAME F4
            ElseIf e.KeyCode = Keys.F4 And DG1.CurrentCell.ColumnIndex = 4 Then
                Activation_FrmAL6(1, "", "", DG1.Item(1, DG1.CurrentRow.Index).Value, 0)
                'STOCK SERIAL F4
            ElseIf e.KeyCode = Keys.F4 And DG1.CurrentCell.ColumnIndex = 5 And Users_Check(11) = True Then
                ' With Users_Check(11) True, column 5 is the serial list keyed on the row's code
                ' in column 2 and the Mensure and Color lists sit in columns 6 and 7; with it
                ' False those two lists move to columns 5 and 6, handled by the branches further
                ' down.
                Read_Serial(ACombo1, DG1.Item(2, DG1.CurrentRow.Index).Value)
                Activation_Item(1, 1)
                ACombo1.Text = DG1.Item(5, DG1.CurrentRow.Index).Value
                'STOCK LEN F4 AND USER
            ElseIf e.KeyCode = Keys.F4 And DG1.CurrentCell.ColumnIndex = 6 And Users_Check(11) = True Then
                Read_Text(ACombo1, "Stock_B", "Mensure")
                Activation_Item(1, 1)
                ACombo1.Text = DG1.Item(6, DG1.CurrentRow.Index).Value
                'STOCK COLOR F4 AND USER
            ElseIf e.KeyCode = Keys.F4 And DG1.CurrentCell.ColumnIndex = 7 And Users_Check(11) = True Then
                Read_Text(ACombo1, "Stock_B", "Color")
                Activation_Item(1, 1)
                ACombo1.Text = DG1.Item(7, DG1.CurrentRow.Index).Value
                'STOCK LEN F4 AND USER
            ElseIf e.KeyCode = Keys.F4 And DG1.CurrentCell.ColumnIndex = 5 And Users_Check(11) = False Then
                Read_Text(ACombo1, "Stock_B", "Mensure")
                Activation_Item(1, 1)
                ACombo1.Text = DG1.Item(5, DG1.CurrentRow.Index).Value
                'STOCK COLOR F4 AND USER
            ElseIf e.KeyCode = Keys.F4 And DG1.CurrentCell.ColumnIndex = 6 And Users_Check(11) = False Then
                Read_Text(ACombo1, "Stock_B", "Color")
                Activation_Item(1, 1)
                ACombo1.Text = DG1.Item(6, DG1.CurrentRow.Index).Value
                'STOCK TYPE F4 AND USER
            ElseIf e.KeyCode = Keys.F4 And DG1.CurrentCell.ColumnIndex = 9 And Users_Check(11) = True Then
                ' Column 9 has a lookup only when Users_Check(11) is True; Read_Type is keyed by
                ' the code in column 2.
                Read_Type(ACombo1, DG1.Item(2, DG1.CurrentRow.Index).Value)
                Activation_Item(1, 1)
                ACombo1.Text = DG1.Item(9, DG1.CurrentRow.Index).Value
                'KENOTOMIA
            ElseIf e.KeyCode = Keys.F5 Then
                ' F5 only calls Cmd_Copy_SN3; F6 and F7 recompute the totals with SumNumbers(1)
                ' only when Cmd_Cut_SN3 or Cmd_Past_SN3 return True.
                Cmd_Copy_SN3(DG1, SDate)
            ElseIf e.KeyCode = Keys.F6 Then
                If Cmd_Cut_SN3(DG1, SDate) = True Then SumNumbers(1)
            ElseIf e.KeyCode = Keys.F7 Then
                If Cmd_Past_SN3(DG1, False) = True Then SumNumbers(1)
            ElseIf e.KeyCode = Keys.F8 Then
                ' F8 deletes the current row without asking and immediately recomputes the totals.
                DG1.Rows.RemoveAt(DG1.CurrentRow.Index)
                SumNumbers(1)
            ElseIf e.KeyCode = Keys.Enter Then    ' EDO PROSTHIKI
                ' Suppressing the key press stops the grid's own Enter handling, which would move
                ' down a row, so only the CCell navigation below applies.
                e.SuppressKeyPress = True
                '*** keep entry code and group code
                i = CCell(DG1, DG1.CurrentCell.ColumnIndex)
                If i = -1 Then
                    gStr = DG1.Item(0, DG1.CurrentRow.Index).Value
                    gStr1 = DG1.Item(1, DG1.CurrentRow.Index).Value
                    DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index + 1).Cells(CCell(DG1, -1))
                    If DG1.Item(0, DG1.CurrentRow.Index).Value = "" Then
                        DG1.Item(0, DG1.CurrentRow.Index).Value = gStr
                    End If
                    If DG1.Item(1, DG1.CurrentRow.Index).Value = "" And Users_Group <> "" Then
                        DG1.Item(1, DG1.CurrentRow.Index).Value = gStr1
                    End If
                Else
                    DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index).Cells(i)
                End If
                ' DoEvents lets the grid process the CurrentCell change and repaint before the
                ' handler returns.
                Application.DoEvents()
            End If
        End If
    End Sub

    Private Sub DG1_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG1.CellDoubleClick
        ' Double-click mirrors the F4 lookups column for column; it has no empty-grid check of its
        ' own but exits when no cell is current.
        If DG1.CurrentCell Is Nothing Then Exit Sub
        If DG1.CurrentCell.ColumnIndex = 0 Then
            Read_Stock(ACombo1)
            Activation_Item(1, 1)
            ACombo1.Text = DG1.Item(0, DG1.CurrentRow.Index).Value
        ElseIf DG1.CurrentCell.ColumnIndex = 1 Then
            Read_SGroup(ACombo1)
            Activation_Item(1, 1)
            ACombo1.Text = DG1.Item(1, DG1.CurrentRow.Index).Value
        ElseIf DG1.CurrentCell.ColumnIndex = 2 Then
            Activation_FrmAL6(1, DG1.Item(2, DG1.CurrentRow.Index).Value, "", DG1.Item(1, DG1.CurrentRow.Index).Value, 0)
        ElseIf DG1.CurrentCell.ColumnIndex = 3 Then
            Activation_FrmAL6(1, "", DG1.Item(3, DG1.CurrentRow.Index).Value, DG1.Item(1, DG1.CurrentRow.Index).Value, 0)
        ElseIf DG1.CurrentCell.ColumnIndex = 4 Then
            Activation_FrmAL6(1, "", "", DG1.Item(1, DG1.CurrentRow.Index).Value, 0)
        ElseIf DG1.CurrentCell.ColumnIndex = 5 And Users_Check(11) = True Then
            Read_Serial(ACombo1, DG1.Item(2, DG1.CurrentRow.Index).Value)
            Activation_Item(1, 1)
            ACombo1.Text = DG1.Item(5, DG1.CurrentRow.Index).Value
        ElseIf DG1.CurrentCell.ColumnIndex = 6 And Users_Check(11) = True Then
            Read_Text(ACombo1, "Stock_B", "Mensure")
            Activation_Item(1, 1)
            ACombo1.Text = DG1.Item(6, DG1.CurrentRow.Index).Value
        ElseIf DG1.CurrentCell.ColumnIndex = 7 And Users_Check(11) = True Then
            Read_Text(ACombo1, "Stock_B", "Color")
            Activation_Item(1, 1)
            ACombo1.Text = DG1.Item(7, DG1.CurrentRow.Index).Value
        ElseIf DG1.CurrentCell.ColumnIndex = 5 And Users_Check(11) = False Then
            Read_Text(ACombo1, "Stock_B", "Mensure")
            Activation_Item(1, 1)
            ACombo1.Text = DG1.Item(5, DG1.CurrentRow.Index).Value
        ElseIf DG1.CurrentCell.ColumnIndex = 6 And Users_Check(11) = False Then
            Read_Text(ACombo1, "Stock_B", "Color")
            Activation_Item(1, 1)
            ACombo1.Text = DG1.Item(6, DG1.CurrentRow.Index).Value
        ElseIf DG1.CurrentCell.ColumnIndex = 9 And Users_Check(11) = True Then
            Read_Type(ACombo1, DG1.Item(2, DG1.CurrentRow.Index).Value)
            Activation_Item(1, 1)
            ACombo1.Text = DG1.Item(9, DG1.CurrentRow.Index).Value
        End If
    End Sub

    Private Sub DG1_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG1.CellClick

        ' When bDoNotEdit is set, a click commits the pending editor value to LastCol and LastRow,
        ' as Enter in an editor does.
        If bDoNotEdit Then PSetCellValue(1, LastCol, LastRow)
    End Sub

    Private Sub DG1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DG1.KeyPress
        If DG1.CurrentCell Is Nothing Then Exit Sub
        ' Each typed character is forwarded with the current cell's coordinates, so pEditGrid
        ' receives the keystroke that starts an edit.
        pEditGrid(1, e.KeyChar, DG1.CurrentCell.ColumnIndex, DG1.CurrentCell.RowIndex)
    End Sub


    Private Sub DG1_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG1.CellFormatting
        ' Runs for every cell formatted and only resets grid-wide styles, so rows alternate
        ' between PaleTurquoise and white.
        DG1.DefaultCellStyle.BackColor = Color.PaleTurquoise
        DG1.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub


    Private Sub DG1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DG1.MouseDown
        ' IF IS RIGTH BUTTON CLICKED IN BARCODE COLLUM
        On Error Resume Next
        If Me.DG1.RowCount = 0 Then Exit Sub
        Dim Hti As System.Windows.Forms.DataGridView.HitTestInfo = DG1.HitTest(e.X, e.Y)
        ' A right-click first moves the current cell to the cell under the pointer, so the checks
        ' and lookup below work on the clicked row; hits on headers or empty space give negative
        ' indexes and leave the current cell unchanged.
        If e.Button = Windows.Forms.MouseButtons.Right AndAlso Hti.RowIndex >= 0 AndAlso Hti.ColumnIndex >= 0 Then DG1.CurrentCell = DG1.Item(Hti.ColumnIndex, Hti.RowIndex)
        ' The check uses the current row, which a right-click has moved to the row under the pointer.
        If DG1.Item(2, DG1.CurrentRow.Index).Value = "" Then Exit Sub
        ' The menu appears at MousePosition, which is in screen coordinates, unlike e.X and e.Y,
        ' which are relative to the grid.
        If e.Button = Windows.Forms.MouseButtons.Right Then
            PopMnu.Show(MousePosition.X, MousePosition.Y)
            ' T_NumRec is reset before the lookup so a code missing from Stock_A leaves 0 rather
            ' than the previous row's number.
            T_NumRec = 0
            If DatabaseType = DBType.SqlServer Then
                ' Each database branch runs the same parameterised query; appending "" turns a
                ' Nothing cell into an empty string, and only the first matching row's Number is
                ' read.
                GSQLCmd.CommandText = "SELECT * FROM [Stock_A] Where [Code] = @Code"
                GSQLCmd.Parameters.Clear()
                GSQLCmd.Parameters.AddWithValue("@Code", DG1.Item(2, DG1.CurrentRow.Index).Value & "")
                GDR = GSQLCmd.ExecuteReader
                GDR.Read()
                ' When no stock row matches, T_NumRec stays 0.
                If GDR.HasRows Then
                    T_NumRec = GDR("Number")
                End If
                ' Closing the reader and clearing the parameters leaves GSQLCmd free for its next
                ' query.
                GDR.Close()
                GSQLCmd.Parameters.Clear()
            ElseIf DatabaseType = DBType.Access Then
                AccessCmd.CommandText = "SELECT * FROM [Stock_A] Where [Code] = @Code"
                AccessCmd.Parameters.Clear()
                AccessCmd.Parameters.AddWithValue("@Code", DG1.Item(2, DG1.CurrentRow.Index).Value & "")
                AccessDR = AccessCmd.ExecuteReader
                AccessDR.Read()
                If AccessDR.HasRows Then
                    T_NumRec = AccessDR("Number")
                End If
                AccessDR.Close()
                AccessCmd.Parameters.Clear()
            ElseIf DatabaseType = DBType.MySQL Then
                MySQLCmd.CommandText = "SELECT * FROM Stock_A Where Code = @Code"
                MySQLCmd.Parameters.Clear()
                MySQLCmd.Parameters.AddWithValue("@Code", DG1.Item(2, DG1.CurrentRow.Index).Value & "")
                MyDR = MySQLCmd.ExecuteReader
                MyDR.Read()
                If MyDR.HasRows Then
                    T_NumRec = MyDR("Number")
                End If
                MyDR.Close()
                MySQLCmd.Parameters.Clear()
            End If

            ' tCode and tGroup keep the clicked row's code and group after the handler returns.
            tCode = DG1.Item(2, DG1.CurrentRow.Index).Value
            tGroup = DG1.Item(1, DG1.CurrentRow.Index).Value
            ' Any error that On Error Resume Next skipped during the lookup, such as a failed
            ' query, closes the menu that was already shown.
            If Err.Number <> 0 Then PopMnu.Close()
        End If


    End Sub


    Private Sub Text2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Text2.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
            Case Keys.Enter
                ' Same commit-and-advance sequence as the DG1 editors, writing into DG2 through
                ' PSetCellValue(2, ...).
                PSetCellValue(2, LastCol, LastRow)
                DG2.Focus()
                '*** keep entry code and group code
                i = CCell(DG2, DG2.CurrentCell.ColumnIndex)
                If i = -1 Then
                    gStr = DG2.Item(0, DG2.CurrentRow.Index).Value
                    gStr1 = DG2.Item(1, DG2.CurrentRow.Index).Value
                    DG2.CurrentCell = DG2.Rows(DG2.CurrentRow.Index + 1).Cells(CCell(DG2, -1))
                    If DG2.Item(0, DG2.CurrentRow.Index).Value = "" Then
                        DG2.Item(0, DG2.CurrentRow.Index).Value = gStr
                    End If
                    If DG2.Item(1, DG2.CurrentRow.Index).Value = "" And Users_Group <> "" Then
                        DG2.Item(1, DG2.CurrentRow.Index).Value = gStr1
                    End If
                Else
                    DG2.CurrentCell = DG2.Rows(DG2.CurrentRow.Index).Cells(i)
                End If

            Case Keys.Escape
                bDoNotEdit = False
                Text2.Visible = False
                DG2.Focus()
            Case Keys.Up
                ' Up and Down commit the text, give focus back to DG2 and only then send the arrow
                ' key, so the grid rather than the text box receives it and moves one row.
                PSetCellValue(2, LastCol, LastRow)
                DG2.Focus()
                SendKeys.Send("{Up}")
            Case Keys.Down
                PSetCellValue(2, LastCol, LastRow)
                DG2.Focus()
                SendKeys.Send("{Down}")
        End Select
    End Sub

    ''' <summary>
    ''' Same Enter and Escape handling as Text2_KeyDown for DG2, without the arrow keys.
    ''' </summary>
    Private Sub ACombo2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ACombo2.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
            Case Keys.Enter
                PSetCellValue(2, LastCol, LastRow)
                DG2.Focus()
                '*** keep entry code and group code
                i = CCell(DG2, DG2.CurrentCell.ColumnIndex)
                If i = -1 Then
                    gStr = DG2.Item(0, DG2.CurrentRow.Index).Value
                    gStr1 = DG2.Item(1, DG2.CurrentRow.Index).Value
                    DG2.CurrentCell = DG2.Rows(DG2.CurrentRow.Index + 1).Cells(CCell(DG2, -1))
                    If DG2.Item(0, DG2.CurrentRow.Index).Value = "" Then
                        DG2.Item(0, DG2.CurrentRow.Index).Value = gStr
                    End If
                    If DG2.Item(1, DG2.CurrentRow.Index).Value = "" And Users_Group <> "" Then
                        DG2.Item(1, DG2.CurrentRow.Index).Value = gStr1
                    End If
                Else
                    DG2.CurrentCell = DG2.Rows(DG2.CurrentRow.Index).Cells(i)
                End If
            Case Keys.Escape
                bDoNotEdit = False
                ACombo2.Visible = False
                DG2.Focus()
        End Select
    End Sub

    ''' <summary>
    ''' Same Enter and Escape handling as ACombo2_KeyDown, for the date editor on DG2.
    ''' </summary>
    Private Sub TDate2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TDate2.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
            Case Keys.Enter
                PSetCellValue(2, LastCol, LastRow)
                DG2.Focus()
                '*** keep entry code and group code
                i = CCell(DG2, DG2.CurrentCell.ColumnIndex)
                If i = -1 Then
                    gStr = DG2.Item(0, DG2.CurrentRow.Index).Value
                    gStr1 = DG2.Item(1, DG2.CurrentRow.Index).Value
                    DG2.CurrentCell = DG2.Rows(DG2.CurrentRow.Index + 1).Cells(CCell(DG2, -1))
                    If DG2.Item(0, DG2.CurrentRow.Index).Value = "" Then
                        DG2.Item(0, DG2.CurrentRow.Index).Value = gStr
                    End If
                    If DG2.Item(1, DG2.CurrentRow.Index).Value = "" And Users_Group <> "" Then
                        DG2.Item(1, DG2.CurrentRow.Index).Value = gStr1
                    End If
                Else
                    DG2.CurrentCell = DG2.Rows(DG2.CurrentRow.Index).Cells(i)
                End If
            Case Keys.Escape
                bDoNotEdit = False
                TDate2.Visible = False
                DG2.Focus()
        End Select
    End Sub

End Class
