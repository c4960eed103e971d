' Handles keyboard and mouse input for grids DG1 and DG2 and for the overlay editors that sit on
' their cells: ACombo1 and TDate1 on grid 1, and Text2, ACombo2 and TDate2 on grid 2. When an
' overlay gets Enter, PSetCellValue writes its value back into the cell recorded in LastCol and
' LastRow. The cursor then moves to the column CCell returns; when CCell returns -1 it drops to
' the next row and copies columns 0 and 1 down. DG1 keys and double-clicks open lookups, either
' through the Read_* fillers plus Activation_Item or through FrmAL6. A right-click on DG1 looks up
' the row's stock number for PopMnu. The handlers share form-level state: gStr, gStr1, bDoNotEdit,
' LastCol and LastRow.
Partial Public Class FrmSNA3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Enter writes the combo's text into the cell noted by LastCol and LastRow through
    ''' PSetCellValue for grid 1. This happens before focus returns to DG1 and before the current
    ''' cell moves. Escape hides the combo without writing anything back.
    ''' </summary>
    Private Sub ACombo1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ACombo1.KeyDown
        ' Errors are skipped line by line. For example, on the last row Rows(Index + 1) is out of
        ' range, so the current cell stays where it is and the following lines run against that
        ' same row.
        On Error Resume Next
        Select Case e.KeyCode
            Case Keys.Enter                             'Enter
                PSetCellValue(1, LastCol, LastRow)
                DG1.Focus()
                ' CCell gives the column to move to from the current one, or -1 when the row is
                ' finished. In that case the cursor goes to the next row, at the column CCell
                ' gives for -1.
                i = CCell((DG1), DG1.CurrentCell.ColumnIndex)
                If i = -1 Then
                    ' Columns 0 and 1 of the finished row are saved before the move so they can be
                    ' copied into the next row.
                    gStr = DG1.Item(0, DG1.CurrentRow.Index).Value
                    gStr1 = DG1.Item(1, DG1.CurrentRow.Index).Value
                    DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index + 1).Cells(CCell((DG1), -1))
                    ' An empty column 0 in the new row takes the previous row's value. For
                    ' example, if row 3 holds "A", an empty row 4 gets "A". A cell holding Nothing
                    ' also compares equal to "" here.
                    If DG1.Item(0, DG1.CurrentRow.Index).Value = "" Then
                        DG1.Item(0, DG1.CurrentRow.Index).Value = gStr
                    End If
                    ' Column 1 is copied down only when Users_Group is non-empty.
                    If DG1.Item(1, DG1.CurrentRow.Index).Value = "" And Users_Group <> "" Then
                        DG1.Item(1, DG1.CurrentRow.Index).Value = gStr1
                    End If
                Else
                    ' Otherwise the cursor stays on the same row and jumps to the column CCell
                    ' returned.
                    DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index).Cells(i)
                End If
            Case Keys.Escape                           'Escape
                ' Escape drops the edit without writing it back. Clearing bDoNotEdit also keeps
                ' DG1_CellClick from writing it later.
                bDoNotEdit = False
                ACombo1.Visible = False
                DG1.Focus()
        End Select
    End Sub
    ''' <summary>
    ''' Same Enter and Escape handling as ACombo1_KeyDown, for the date overlay TDate1 on grid 1.
    ''' </summary>
    Private Sub TDate1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TDate1.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
            Case Keys.Enter                             'Enter
                PSetCellValue(1, LastCol, LastRow)
                DG1.Focus()
                i = CCell((DG1), DG1.CurrentCell.ColumnIndex)
                If i = -1 Then
                    gStr = DG1.Item(0, DG1.CurrentRow.Index).Value
                    gStr1 = DG1.Item(1, DG1.CurrentRow.Index).Value
                    DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index + 1).Cells(CCell((DG1), -1))
                    If DG1.Item(0, DG1.CurrentRow.Index).Value = "" Then
                        DG1.Item(0, DG1.CurrentRow.Index).Value = gStr
                    End If
                    If DG1.Item(1, DG1.CurrentRow.Index).Value = "" And Users_Group <> "" Then
                        DG1.Item(1, DG1.CurrentRow.Index).Value = gStr1
                    End If
                Else
                    DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index).Cells(i)
                End If
            Case Keys.Escape                           'Escape
                bDoNotEdit = False
                TDate1.Visible = False
                DG1.Focus()
        End Select
    End Sub
    ''' <summary>
    ''' Key commands for grid 1; all keys are ignored while the grid has no rows. F2 and Enter drive
    ''' editing and movement, and F3 copies the cell above. F4 opens a lookup chosen by the current
    ''' column. F5 to F7 call Cmd_Copy_SN3, Cmd_Cut_SN3 and Cmd_Past_SN3, and F8 removes the current
    ''' row.
    ''' </summary>
    Private Sub DG1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG1.KeyDown
        On Error Resume Next
        If DG1.RowCount > 0 Then
            If e.KeyCode = Keys.F2 Then           'Edit Grid
                ' Passes Chr(0) as the character, where DG1_KeyPress passes the key that was
                ' typed.
                pEditGrid(1, Chr(0), DG1.CurrentCell.ColumnIndex, DG1.CurrentCell.RowIndex)
            ElseIf e.KeyCode = Keys.F3 And DG1.CurrentCell.RowIndex > 0 Then 'Copy cell value from up
                ' Copies the value from the same column one row up. On the first row the condition
                ' fails and nothing happens.
                DG1.Item(DG1.CurrentCell.ColumnIndex, DG1.CurrentRow.Index).Value = DG1.Item(DG1.CurrentCell.ColumnIndex, DG1.CurrentRow.Index - 1).Value
            ElseIf e.KeyCode = Keys.F4 And DG1.CurrentCell.ColumnIndex = 0 Then
                ' On column 0 or 1, ACombo1 is filled through Read_Stock or Read_SGroup.
                ' Activation_Item then shows it, and the cell's current text is preselected.
                Read_Stock(ACombo1)
                Activation_Item(1, 1)
                ACombo1.Text = DG1.Item(0, DG1.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.F4 And DG1.CurrentCell.ColumnIndex = 1 Then
                Read_SGroup(ACombo1)
                Activation_Item(1, 1)
                ACombo1.Text = DG1.Item(1, DG1.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.F4 And DG1.CurrentCell.ColumnIndex = 2 Then       'Code
                ' On columns 2, 3 and 4, FrmAL6 is opened instead of the combo. It receives the
                ' row's code (column 2), its barcode (column 3) or neither, plus column 1 of the
                ' row.
                Activation_FrmAL6(1, DG1.Item(2, DG1.CurrentRow.Index).Value, "", DG1.Item(1, DG1.CurrentRow.Index).Value, 0)
            ElseIf e.KeyCode = Keys.F4 And DG1.CurrentCell.ColumnIndex = 3 Then       'BarCode
                Activation_FrmAL6(1, "", DG1.Item(3, DG1.CurrentRow.Index).Value, DG1.Item(1, DG1.CurrentRow.Index).Value, 0)
            ElseIf e.KeyCode = Keys.F4 And DG1.CurrentCell.ColumnIndex = 4 Then       'SalesMan
                Activation_FrmAL6(1, "", "", DG1.Item(1, DG1.CurrentRow.Index).Value, 0)
            ElseIf e.KeyCode = Keys.F4 And DG1.CurrentCell.ColumnIndex = 5 And Users_Check(11) = True Then  'Serial
                Read_Serial(ACombo1, DG1.Item(2, DG1.CurrentRow.Index).Value)         'Code
                Activation_Item(1, 1)
                ACombo1.Text = DG1.Item(5, DG1.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.F4 And DG1.CurrentCell.ColumnIndex = 6 And Users_Check(11) = True Then  'Mensure
                Read_Text(ACombo1, "Stock_B", "Mensure")
                Activation_Item(1, 1)
                ACombo1.Text = DG1.Item(6, DG1.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.F4 And DG1.CurrentCell.ColumnIndex = 7 And Users_Check(11) = True Then  'Color
                Read_Text(ACombo1, "Stock_B", "Color")
                Activation_Item(1, 1)
                ACombo1.Text = DG1.Item(7, DG1.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.F4 And DG1.CurrentCell.ColumnIndex = 5 And Users_Check(11) = False Then  'Mensure
                Read_Text(ACombo1, "Stock_B", "Mensure")
                Activation_Item(1, 1)
                ACombo1.Text = DG1.Item(5, DG1.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.F4 And DG1.CurrentCell.ColumnIndex = 6 And Users_Check(11) = False Then  'Color
                Read_Text(ACombo1, "Stock_B", "Color")
                Activation_Item(1, 1)
                ACombo1.Text = DG1.Item(6, DG1.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.F4 And DG1.CurrentCell.ColumnIndex = 9 And Users_Check(11) = True Then  'Type
                Read_Type(ACombo1, DG1.Item(2, DG1.CurrentRow.Index).Value)           'Code
                Activation_Item(1, 1)
                ACombo1.Text = DG1.Item(9, DG1.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.F5 Then
                ' F6 and F7 recompute grid 1 totals with SumNumbers(1) only when the cut or paste
                ' returns True. F5 does not call it.
                Cmd_Copy_SN3(DG1, SDate)
            ElseIf e.KeyCode = Keys.F6 Then           'Cut Grid 
                If Cmd_Cut_SN3(DG1, SDate) = True Then SumNumbers(1)
            ElseIf e.KeyCode = Keys.F7 Then           'Past Grid
                If Cmd_Past_SN3(DG1, False) = True Then SumNumbers(1)
            ElseIf e.KeyCode = Keys.F8 Then           'Delete Grid
                ' The current row is removed at once, with no confirmation, and the totals are
                ' recalculated.
                DG1.Rows.RemoveAt(DG1.CurrentRow.Index)
                SumNumbers(1)
            ElseIf e.KeyCode = Keys.Enter Then        'Enter
                ' SuppressKeyPress also marks the key as handled. The grid therefore skips its own
                ' Enter move and no KeyPress reaches DG1_KeyPress, so the CCell move below
                ' replaces the grid's own.
                e.SuppressKeyPress = True
                i = CCell((DG1), DG1.CurrentCell.ColumnIndex)
                If i = -1 Then
                    gStr = DG1.Item(0, DG1.CurrentRow.Index).Value
                    gStr1 = DG1.Item(1, DG1.CurrentRow.Index).Value
                    DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index + 1).Cells(CCell((DG1), -1))
                    If DG1.Item(0, DG1.CurrentRow.Index).Value = "" Then
                        DG1.Item(0, DG1.CurrentRow.Index).Value = gStr
                    End If
                    If DG1.Item(1, DG1.CurrentRow.Index).Value = "" And Users_Group <> "" Then
                        DG1.Item(1, DG1.CurrentRow.Index).Value = gStr1
                    End If
                Else
                    DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index).Cells(i)
                End If
                ' DoEvents processes pending messages, such as repaints, before the handler
                ' returns.
                Application.DoEvents()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Mouse version of the F4 lookups in DG1_KeyDown, with the same column mapping and the same
    ''' Users_Check(11) switch. It has no On Error Resume Next, so it checks for a missing current
    ''' cell first. Select Case True runs only the first case whose condition holds.
    ''' </summary>
    Private Sub DG1_CellDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG1.CellDoubleClick
        If DG1.CurrentCell Is Nothing Then Exit Sub
        Select Case True
            Case DG1.CurrentCell.ColumnIndex = 0
                Read_Stock(ACombo1)
                Activation_Item(1, 1)
                ACombo1.Text = DG1.Item(0, DG1.CurrentRow.Index).Value
            Case DG1.CurrentCell.ColumnIndex = 1
                Read_SGroup(ACombo1)
                Activation_Item(1, 1)
                ACombo1.Text = DG1.Item(1, DG1.CurrentRow.Index).Value
            Case DG1.CurrentCell.ColumnIndex = 2       'Code
                Activation_FrmAL6(1, DG1.Item(2, DG1.CurrentRow.Index).Value, "", DG1.Item(1, DG1.CurrentRow.Index).Value, 0)
            Case DG1.CurrentCell.ColumnIndex = 3       'BarCode
                Activation_FrmAL6(1, "", DG1.Item(3, DG1.CurrentRow.Index).Value, DG1.Item(1, DG1.CurrentRow.Index).Value, 0)
            Case DG1.CurrentCell.ColumnIndex = 4       'SalesMan
                Activation_FrmAL6(1, "", "", DG1.Item(1, DG1.CurrentRow.Index).Value, 0)
            Case DG1.CurrentCell.ColumnIndex = 5 And Users_Check(11) = True 'Serial
                Read_Serial(ACombo1, DG1.Item(2, DG1.CurrentRow.Index).Value)         'Code
                Activation_Item(1, 1)
                ACombo1.Text = DG1.Item(5, DG1.CurrentRow.Index).Value
            Case DG1.CurrentCell.ColumnIndex = 6 And Users_Check(11) = True 'Mensure
                Read_Text(ACombo1, "Stock_B", "Mensure")
                Activation_Item(1, 1)
                ACombo1.Text = DG1.Item(6, DG1.CurrentRow.Index).Value
            Case DG1.CurrentCell.ColumnIndex = 7 And Users_Check(11) = True 'Color
                Read_Text(ACombo1, "Stock_B", "Color")
                Activation_Item(1, 1)
                ACombo1.Text = DG1.Item(7, DG1.CurrentRow.Index).Value
            Case DG1.CurrentCell.ColumnIndex = 5 And Users_Check(11) = False 'Mensure
                Read_Text(ACombo1, "Stock_B", "Mensure")
                Activation_Item(1, 1)
                ACombo1.Text = DG1.Item(5, DG1.CurrentRow.Index).Value
            Case DG1.CurrentCell.ColumnIndex = 6 And Users_Check(11) = False 'Color
                Read_Text(ACombo1, "Stock_B", "Color")
                Activation_Item(1, 1)
                ACombo1.Text = DG1.Item(6, DG1.CurrentRow.Index).Value
            Case DG1.CurrentCell.ColumnIndex = 9 And Users_Check(11) = True 'Type
                Read_Type(ACombo1, DG1.Item(2, DG1.CurrentRow.Index).Value)           'Code
                Activation_Item(1, 1)
                ACombo1.Text = DG1.Item(9, DG1.CurrentRow.Index).Value
        End Select
    End Sub
    ''' <summary>
    ''' While bDoNotEdit is set, a click writes the pending overlay value into the cell at LastCol
    ''' and LastRow, so the edit is kept when the user moves with the mouse.
    ''' </summary>
    Private Sub DG1_CellClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG1.CellClick
        If bDoNotEdit Then PSetCellValue(1, LastCol, LastRow)
    End Sub
    ''' <summary>
    ''' Sends each typed character to pEditGrid with the current cell's position. The guard covers a
    ''' grid that has no current cell.
    ''' </summary>
    Private Sub DG1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DG1.KeyPress
        If DG1.CurrentCell Is Nothing Then Exit Sub
        pEditGrid(1, e.KeyChar, DG1.CurrentCell.ColumnIndex, DG1.CurrentCell.RowIndex)
    End Sub
    ''' <summary>
    ''' Sets the row colours again on every formatting event: pale turquoise rows, with every second
    ''' row white.
    ''' </summary>
    Private Sub DG1_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG1.CellFormatting
        DG1.DefaultCellStyle.BackColor = Color.PaleTurquoise
        DG1.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub
    Private Sub DG1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DG1.MouseDown
        On Error Resume Next
        If DG1.RowCount = 0 Then Exit Sub
        Dim Hti As System.Windows.Forms.DataGridView.HitTestInfo = DG1.HitTest(e.X, e.Y)
        ' A click on a header or outside the cells gives a negative index, so the current cell
        ' stays as it was.
        If e.Button = Windows.Forms.MouseButtons.Right AndAlso Hti.RowIndex >= 0 AndAlso Hti.ColumnIndex >= 0 Then DG1.CurrentCell = DG1.Item(Hti.ColumnIndex, Hti.RowIndex)
        ' Rows with an empty code stop here for any mouse button, so no menu appears.
        If DG1.Item(2, DG1.CurrentRow.Index).Value = "" Then Exit Sub
        ' A right-click first moves the current cell to the cell under the pointer, so the lookup
        ' uses that row.
        If e.Button = Windows.Forms.MouseButtons.Right Then
            ' The menu is shown first, and the lookup fills in the values afterwards.
            PopMnu.Show(MousePosition.X, MousePosition.Y)
            ' Reset so that a lookup that finds nothing leaves 0, not the previous row's number.
            T_NumRec = 0
            If DatabaseType = DBType.SqlServer Then
                GSQLCmd.CommandText = "SELECT * FROM [Stock_A] Where [Code] = @Code"
                ' Parameters are cleared before and after the query, so the shared command carries
                ' only this @Code.
                GSQLCmd.Parameters.Clear()
                GSQLCmd.Parameters.AddWithValue("@Code", DG1.Item(2, DG1.CurrentRow.Index).Value)
                GDR = GSQLCmd.ExecuteReader
                ' If no row matches, T_NumRec stays 0. If several match, the first
                ' one read is used.
                GDR.Read()
                If GDR.HasRows Then
                    T_NumRec = GDR("Number")
                End If
                GDR.Close()
                GSQLCmd.Parameters.Clear()
            ElseIf DatabaseType = DBType.Access Then
                AccessCmd.CommandText = "SELECT * FROM [Stock_A] Where [Code] = @Code"
                AccessCmd.Parameters.Clear()
                AccessCmd.Parameters.AddWithValue("@Code", DG1.Item(2, DG1.CurrentRow.Index).Value)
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
                MySQLCmd.Parameters.AddWithValue("@Code", DG1.Item(2, DG1.CurrentRow.Index).Value)
                MyDR = MySQLCmd.ExecuteReader
                MyDR.Read()
                If MyDR.HasRows Then
                    T_NumRec = MyDR("Number")
                End If
                MyDR.Close()
                MySQLCmd.Parameters.Clear()
            End If
            ' tCode and tGroup are set after the lookup, from columns 2 and 1 of the same row.
            tCode = DG1.Item(2, DG1.CurrentRow.Index).Value
            tGroup = DG1.Item(1, DG1.CurrentRow.Index).Value
            ' Err.Number is non-zero if any line since On Error Resume Next failed, such as the
            ' database read. In that case the menu is closed.
            If Err.Number <> 0 Then PopMnu.Close()
        End If
    End Sub
    ''' <summary>
    ''' Enter and Escape work as in ACombo1_KeyDown, but on grid 2 and with PSetCellValue(2, ...).
    ''' Up and Down also write the text box value back. They then return focus to DG2 and send the
    ''' arrow key, so the grid moves one row.
    ''' </summary>
    Private Sub Text2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Text2.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
            Case Keys.Enter                             'Enter
                PSetCellValue(2, LastCol, LastRow)
                DG2.Focus()
                i = CCell((DG2), DG2.CurrentCell.ColumnIndex)
                If i = -1 Then
                    gStr = DG2.Item(0, DG2.CurrentRow.Index).Value
                    gStr1 = DG2.Item(1, DG2.CurrentRow.Index).Value
                    ' Columns 0 and 1 are copied into the next row just as on grid 1.
                    DG2.CurrentCell = DG2.Rows(DG2.CurrentRow.Index + 1).Cells(CCell((DG2), -1))
                    If DG2.Item(0, DG2.CurrentRow.Index).Value = "" Then
                        DG2.Item(0, DG2.CurrentRow.Index).Value = gStr
                    End If
                    If DG2.Item(1, DG2.CurrentRow.Index).Value = "" And Users_Group <> "" Then
                        DG2.Item(1, DG2.CurrentRow.Index).Value = gStr1
                    End If
                Else
                    DG2.CurrentCell = DG2.Rows(DG2.CurrentRow.Index).Cells(i)
                End If
            Case Keys.Escape                           'Escape
                bDoNotEdit = False
                Text2.Visible = False
                DG2.Focus()
            Case Keys.Up                               'UpArrow
                PSetCellValue(2, LastCol, LastRow)
                DG2.Focus()
                ' SendKeys.Send queues the key for the focused control, so DG2.Focus has to come
                ' first.
                SendKeys.Send("{Up}")
            Case Keys.Down                             'DownArrow
                PSetCellValue(2, LastCol, LastRow)
                DG2.Focus()
                SendKeys.Send("{Down}")
        End Select
    End Sub
    ''' <summary>
    ''' Grid 2 version of ACombo1_KeyDown, for the ACombo2 overlay.
    ''' </summary>
    Private Sub ACombo2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ACombo2.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
            Case Keys.Enter                             'Enter
                PSetCellValue(2, LastCol, LastRow)
                DG2.Focus()
                i = CCell((DG2), DG2.CurrentCell.ColumnIndex)
                If i = -1 Then
                    gStr = DG2.Item(0, DG2.CurrentRow.Index).Value
                    gStr1 = DG2.Item(1, DG2.CurrentRow.Index).Value
                    DG2.CurrentCell = DG2.Rows(DG2.CurrentRow.Index + 1).Cells(CCell((DG2), -1))
                    If DG2.Item(0, DG2.CurrentRow.Index).Value = "" Then
                        DG2.Item(0, DG2.CurrentRow.Index).Value = gStr
                    End If
                    If DG2.Item(1, DG2.CurrentRow.Index).Value = "" And Users_Group <> "" Then
                        DG2.Item(1, DG2.CurrentRow.Index).Value = gStr1
                    End If
                Else
                    DG2.CurrentCell = DG2.Rows(DG2.CurrentRow.Index).Cells(i)
                End If
            Case Keys.Escape                           'Escape
                bDoNotEdit = False
                ACombo2.Visible = False
                DG2.Focus()
        End Select
    End Sub
    ''' <summary>
    ''' Grid 2 version of TDate1_KeyDown, for the TDate2 overlay.
    ''' </summary>
    Private Sub TDate2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TDate2.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
            Case Keys.Enter                             'Enter
                PSetCellValue(2, LastCol, LastRow)
                DG2.Focus()
                i = CCell((DG2), DG2.CurrentCell.ColumnIndex)
                If i = -1 Then
                    gStr = DG2.Item(0, DG2.CurrentRow.Index).Value
                    gStr1 = DG2.Item(1, DG2.CurrentRow.Index).Value
                    DG2.CurrentCell = DG2.Rows(DG2.CurrentRow.Index + 1).Cells(CCell((DG2), -1))
                    If DG2.Item(0, DG2.CurrentRow.Index).Value = "" Then
                        DG2.Item(0, DG2.CurrentRow.Index).Value = gStr
                    End If
                    If DG2.Item(1, DG2.CurrentRow.Index).Value = "" And Users_Group <> "" Then
                        DG2.Item(1, DG2.CurrentRow.Index).Value = gStr1
                    End If
                Else
                    DG2.CurrentCell = DG2.Rows(DG2.CurrentRow.Index).Cells(i)
                End If
            Case Keys.Escape                           'Escape
                bDoNotEdit = False
                TDate2.Visible = False
                DG2.Focus()
        End Select
    End Sub
End Class
