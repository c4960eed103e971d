' Handles keyboard and mouse input for the grid DG and its floating editors Text1, ACombo1 and
' TDate. Each editor commits its value through PSetCellValue at LastCol/LastRow, gives focus back
' to the grid and advances the current cell. Grid keys and double-clicks open pickers, or copy,
' cut, paste and delete rows. The cell-advance logic is repeated in four handlers: CCell picks the
' target column, and on -1 the caret wraps to the next row, which inherits the previous row's
' columns 0 and 10 where they are empty. A right-click looks up the row's code in Stock_A and
' fills T_NumRec, tCode and tGroup, and the Load handler reads T_NumRec into NumRec.
Partial Public Class FrmSNE41
    Inherits System.Windows.Forms.Form

    '------------------------------------------------------------------------------------------------------------------------
    Private Sub FrmSNE41_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Focusing a button and queueing Enter presses it through its normal click path. The
        ' Enabled checks stop F10 and F9 from acting while Save or New is disabled, but F12 has no
        ' such check. The form receives these keys while a child control has focus only when
        ' KeyPreview is on.
        If e.KeyCode = Keys.F10 And CmdSave.Enabled Then
            CmdSave.Focus()
            SendKeys.Send("{Enter}")
        ElseIf e.KeyCode = Keys.F9 And CmdNew.Enabled Then
            CmdNew.Focus()
            SendKeys.Send("{Enter}")
        ElseIf e.KeyCode = Keys.F12 Then
            CmdExit.Focus()
            SendKeys.Send("{Enter}")
        End If
    End Sub
    Private Sub FrmSNE41_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        dano = False
        ' NumRec is copied from the shared T_NumRec, which DG_MouseDown sets from Stock_A's
        ' Number. Ref later loads the Stock_G lines whose Number equals NumRec.
        NumRec = T_NumRec
        SFind = ""
        ' Auto_Size fills Field_List, Width_List and the caption lists through Get_Fields, so
        ' those lists exist before Fill_Card runs.
        Call Auto_Size()
        Call Fill_Card(True)
    End Sub
    Private Sub NumInv_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles NumInv.KeyDown
        ' Enter acts as Tab and moves focus to the next control.
        If e.KeyCode = Keys.Enter Then SendKeys.Send("{TAB}")
    End Sub
    Private Sub SDate_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SDate.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{TAB}")
            ' Only empty cells of row 0 are filled: columns 0 and 10 get Users_Stock and column 1
            ' gets Users_Group, so values the user already entered are kept.
            If DG.Item(0, 0).Value = "" Then DG.Item(0, 0).Value = Users_Stock
            If DG.Item(1, 0).Value = "" Then DG.Item(1, 0).Value = Users_Group
            If DG.Item(10, 0).Value = "" Then DG.Item(10, 0).Value = Users_Stock
        End If
    End Sub
    Private Sub Text1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Text1.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
            Case Keys.Enter
                ' The value is written to the cell recorded in LastCol/LastRow before the current
                ' cell changes, so it lands in the cell that was being edited.
                Call PSetCellValue(LastCol, LastRow)
                DG.Focus()
                i = CCell(DG, DG.CurrentCell.ColumnIndex)
                ' When CCell returns -1, the caret moves to the next row at column CCell(DG, -1);
                ' otherwise it moves to column i in the same row. Example: leaving row 3, where
                ' column 0 is A and column 10 is B, moves to row 4, and an empty column 0 there
                ' becomes A.
                If i = -1 Then
                    gStr = DG.Item(0, DG.CurrentRow.Index).Value
                    gStr1 = DG.Item(10, DG.CurrentRow.Index).Value
                    ' gStr and gStr1 are read before this assignment, because afterwards
                    ' CurrentRow refers to the new row.
                    DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(CCell(DG, -1))
                    If DG.Item(0, DG.CurrentRow.Index).Value = "" Then DG.Item(0, DG.CurrentRow.Index).Value = gStr
                    ' Column 10 is copied down only when Users_Group is non-empty, while column 0
                    ' is copied regardless.
                    If DG.Item(10, DG.CurrentRow.Index).Value = "" And Users_Group <> "" Then DG.Item(10, DG.CurrentRow.Index).Value = gStr1
                Else
                    DG.CurrentCell = DG.Rows(DG.CurrentRow.Index).Cells(i)
                End If
            Case Keys.Escape
                ' Escape hides the editor without calling PSetCellValue, so the typed value is
                ' dropped. Clearing bDoNotEdit also stops DG_CellClick from committing it later.
                bDoNotEdit = False
                Text1.Visible = False
                DG.Focus()
            Case Keys.Up
                Call PSetCellValue(LastCol, LastRow)
                DG.Focus()
                ' Up and Down commit first, then replay the arrow key on the grid so the selection
                ' moves one row.
                SendKeys.Send("{Up}")
            Case Keys.Down
                Call PSetCellValue(LastCol, LastRow)
                DG.Focus()
                SendKeys.Send("{Down}")
        End Select

    End Sub
    ''' <summary>
    ''' Same commit-and-advance flow as Text1_KeyDown, for the combo editor. It has no Up or Down
    ''' case, so arrow keys keep their usual effect in the combo.
    ''' </summary>
    Private Sub ACombo1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ACombo1.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
        Case Keys.Enter
            Call PSetCellValue(LastCol, LastRow)
            DG.Focus()
            i = CCell(DG, DG.CurrentCell.ColumnIndex)
            If i = -1 Then
                gStr = DG.Item(0, DG.CurrentRow.Index).Value
                gStr1 = DG.Item(10, DG.CurrentRow.Index).Value
                DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(CCell(DG, -1))
                If DG.Item(0, DG.CurrentRow.Index).Value = "" Then DG.Item(0, DG.CurrentRow.Index).Value = gStr
                If DG.Item(10, DG.CurrentRow.Index).Value = "" And Users_Group <> "" Then DG.Item(10, DG.CurrentRow.Index).Value = gStr1
            Else
                DG.CurrentCell = DG.Rows(DG.CurrentRow.Index).Cells(i)
            End If
        Case Keys.Escape
            bDoNotEdit = False
            ACombo1.Visible = False
            DG.Focus()
        End Select
    End Sub
    ''' <summary>
    ''' Same flow for the date editor, handling only Enter and Escape.
    ''' </summary>
    Private Sub TDate_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TDate.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
        Case Keys.Enter
            Call PSetCellValue(LastCol, LastRow)
            DG.Focus()
            i = CCell(DG, DG.CurrentCell.ColumnIndex)
            If i = -1 Then
                gStr = DG.Item(0, DG.CurrentRow.Index).Value
                gStr1 = DG.Item(10, DG.CurrentRow.Index).Value
                DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(CCell(DG, -1))
                If DG.Item(0, DG.CurrentRow.Index).Value = "" Then DG.Item(0, DG.CurrentRow.Index).Value = gStr
                If DG.Item(10, DG.CurrentRow.Index).Value = "" And Users_Group <> "" Then DG.Item(10, DG.CurrentRow.Index).Value = gStr1
            Else
                DG.CurrentCell = DG.Rows(DG.CurrentRow.Index).Cells(i)
            End If
        Case Keys.Escape
            bDoNotEdit = False
            TDate.Visible = False
            DG.Focus()
        End Select
    End Sub
    Private Sub DG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        On Error Resume Next
        ' Every shortcut below requires the grid to have at least one row.
        If DG.RowCount > 0 Then
            If e.KeyCode = Keys.F2 Then
                ' F2 enters pEditGrid with Chr(0) as the character, the same entry point
                ' DG_KeyPress uses with the real typed key.
                Call pEditGrid(Chr(0), DG.CurrentCell.ColumnIndex, DG.CurrentCell.RowIndex)
            ElseIf e.KeyCode = Keys.F3 And DG.CurrentCell.RowIndex > 0 Then
                ' F3 copies the value from the same column of the row above. The RowIndex > 0 test
                ' makes it do nothing on the first row.
                DG.Item(DG.CurrentCell.ColumnIndex, DG.CurrentRow.Index).Value = DG.Item(DG.CurrentCell.ColumnIndex, DG.CurrentRow.Index - 1).Value
            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 0 Then
                ' F4 matches DG_CellDoubleClick column by column. Columns 0 and 10 load stock
                ' names and column 1 loads groups. Columns 2–4 open Activation_FrmAL6 with the
                ' code, the name or neither, plus the row's column 1. Columns 5–9 depend on
                ' Users_Check(11), which sets where Serial, Mensure and Color sit, as in DG_Size
                ' and Ref.
                Call Read_Stock(ACombo1)
                ' The list is loaded first, then Activation_Item(1) is called, then the cell's
                ' current value is copied into ACombo1.Text, so the combo's text matches the cell.
                Call Activation_Item(1)
                ACombo1.Text = DG.Item(0, DG.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 1 Then
                Call Read_SGroup(ACombo1)
                Call Activation_Item(1)
                ACombo1.Text = DG.Item(1, DG.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 2 Then
                Call Activation_FrmAL6(DG.Item(2, DG.CurrentRow.Index).Value, "", DG.Item(1, DG.CurrentRow.Index).Value, 0)
            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 3 Then
                Call Activation_FrmAL6("", DG.Item(3, DG.CurrentRow.Index).Value, DG.Item(1, DG.CurrentRow.Index).Value, 0)
            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 4 Then
                Call Activation_FrmAL6("", "", DG.Item(1, DG.CurrentRow.Index).Value, 0)
            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 5 And Users_Check(11) = True Then
                ' Read_Serial here, and Read_Type at column 9, receive the row's code from column
                ' 2.
                Call Read_Serial(ACombo1, DG.Item(2, DG.CurrentRow.Index).Value)
                Call Activation_Item(1)
                ACombo1.Text = DG.Item(5, DG.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 6 And Users_Check(11) = True Then
                Call Read_Text(ACombo1, "Stock_B", "Mensure")
                Call Activation_Item(1)
                ACombo1.Text = DG.Item(6, DG.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 7 And Users_Check(11) = True Then
                Call Read_Text(ACombo1, "Stock_B", "Color")
                Call Activation_Item(1)
                ACombo1.Text = DG.Item(7, DG.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 5 And Users_Check(11) = False Then
                Call Read_Text(ACombo1, "Stock_B", "Mensure")
                Call Activation_Item(1)
                ACombo1.Text = DG.Item(5, DG.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 6 And Users_Check(11) = False Then
                Call Read_Text(ACombo1, "Stock_B", "Color")
                Call Activation_Item(1)
                ACombo1.Text = DG.Item(6, DG.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 9 And Users_Check(11) = True Then
                Call Read_Type(ACombo1, DG.Item(2, DG.CurrentRow.Index).Value)
                Call Activation_Item(1)
                ACombo1.Text = DG.Item(9, DG.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 10 Then
                Call Read_Stock(ACombo1)
                Call Activation_Item(1)
                ACombo1.Text = DG.Item(10, DG.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.F5 Then
                ' F5–F7 delegate to the Cmd_*_SN4 helpers. Totals are recomputed with SumNumbers
                ' only when cut or paste returns True.
                Call Cmd_Copy_SN4(DG, SDate)
            ElseIf e.KeyCode = Keys.F6 Then
                If Cmd_Cut_SN4(DG, SDate) Then Call SumNumbers()
            ElseIf e.KeyCode = Keys.F7 Then
                If Cmd_Past_SN4(DG, False) Then Call SumNumbers()
            ElseIf e.KeyCode = Keys.F8 Then
                ' F8 removes the current row at once, with no prompt, and then refreshes the
                ' totals.
                DG.Rows.RemoveAt(DG.CurrentRow.Index)
                Call SumNumbers()
            ElseIf e.KeyCode = Keys.Enter Then
                ' SuppressKeyPress cancels the grid's own Enter move and keeps the Enter character
                ' from reaching DG_KeyPress, so only the CCell-driven move below happens.
                e.SuppressKeyPress = True
                i = CCell(DG, DG.CurrentCell.ColumnIndex)
                If i = -1 Then
                    gStr = DG.Item(0, DG.CurrentRow.Index).Value
                    gStr1 = DG.Item(10, DG.CurrentRow.Index).Value
                    DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(CCell(DG, -1))
                    If DG.Item(0, DG.CurrentRow.Index).Value = "" Then DG.Item(0, DG.CurrentRow.Index).Value = gStr
                    If DG.Item(10, DG.CurrentRow.Index).Value = "" And Users_Group <> "" Then DG.Item(10, DG.CurrentRow.Index).Value = gStr1
                Else
                    DG.CurrentCell = DG.Rows(DG.CurrentRow.Index).Cells(i)
                End If
                Application.DoEvents()
            End If
        End If
    End Sub
    Private Sub DG_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG.CellDoubleClick
        ' Unlike DG_KeyDown there is no row-count test here, so this Nothing check is what guards
        ' an empty grid.
        If DG.CurrentCell Is Nothing Then Exit Sub
        If DG.CurrentCell.ColumnIndex = 0 Then
            Call Read_Stock(ACombo1)
            Call Activation_Item(1)
            ACombo1.Text = DG.Item(0, DG.CurrentRow.Index).Value
        ElseIf DG.CurrentCell.ColumnIndex = 1 Then
            Call Read_SGroup(ACombo1)
            Call Activation_Item(1)
            ACombo1.Text = DG.Item(1, DG.CurrentRow.Index).Value
        ElseIf DG.CurrentCell.ColumnIndex = 2 Then
            Call Activation_FrmAL6(DG.Item(2, DG.CurrentRow.Index).Value, "", DG.Item(1, DG.CurrentRow.Index).Value, 0)
        ElseIf DG.CurrentCell.ColumnIndex = 3 Then
            Call Activation_FrmAL6("", DG.Item(3, DG.CurrentRow.Index).Value, DG.Item(1, DG.CurrentRow.Index).Value, 0)
        ElseIf DG.CurrentCell.ColumnIndex = 4 Then
            Call Activation_FrmAL6("", "", DG.Item(1, DG.CurrentRow.Index).Value, 0)
        ElseIf DG.CurrentCell.ColumnIndex = 5 And Users_Check(11) = True Then
            Call Read_Serial(ACombo1, DG.Item(2, DG.CurrentRow.Index).Value)
            Call Activation_Item(1)
            ACombo1.Text = DG.Item(5, DG.CurrentRow.Index).Value
        ElseIf DG.CurrentCell.ColumnIndex = 6 And Users_Check(11) = True Then
            Call Read_Text(ACombo1, "Stock_B", "Mensure")
            Call Activation_Item(1)
            ACombo1.Text = DG.Item(6, DG.CurrentRow.Index).Value
        ElseIf DG.CurrentCell.ColumnIndex = 7 And Users_Check(11) = True Then
            Call Read_Text(ACombo1, "Stock_B", "Color")
            Call Activation_Item(1)
            ACombo1.Text = DG.Item(7, DG.CurrentRow.Index).Value
        ElseIf DG.CurrentCell.ColumnIndex = 5 And Users_Check(11) = False Then
            Call Read_Text(ACombo1, "Stock_B", "Mensure")
            Call Activation_Item(1)
            ACombo1.Text = DG.Item(5, DG.CurrentRow.Index).Value
        ElseIf DG.CurrentCell.ColumnIndex = 6 And Users_Check(11) = False Then
            Call Read_Text(ACombo1, "Stock_B", "Color")
            Call Activation_Item(1)
            ACombo1.Text = DG.Item(6, DG.CurrentRow.Index).Value
        ElseIf DG.CurrentCell.ColumnIndex = 9 And Users_Check(11) = True Then
            Call Read_Type(ACombo1, DG.Item(2, DG.CurrentRow.Index).Value)
            Call Activation_Item(1)
            ACombo1.Text = DG.Item(9, DG.CurrentRow.Index).Value
        ElseIf DG.CurrentCell.ColumnIndex = 10 Then
            Call Read_Stock(ACombo1)
            Call Activation_Item(1)
            ACombo1.Text = DG.Item(10, DG.CurrentRow.Index).Value
         End If
    End Sub
    Private Sub DG_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG.CellClick
        ' Clicking in the grid commits a pending editor value to LastCol/LastRow. It runs only
        ' while bDoNotEdit is set, and the Escape paths clear that flag.
        If bDoNotEdit Then Call PSetCellValue(LastCol, LastRow)
    End Sub
    Private Sub DG_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DG.KeyPress
        If DG.CurrentCell Is Nothing Then Exit Sub
        ' Any typed character starts editing through pEditGrid, which receives the character
        ' together with the current column and row.
        Call pEditGrid(e.KeyChar, DG.CurrentCell.ColumnIndex, DG.CurrentCell.RowIndex)
    End Sub
    Private Sub DG_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        ' DefaultCellStyle colours every row and the alternating style overrides odd-indexed rows.
        ' Rows 0, 2 and 4 show chartreuse, and rows 1, 3 and 5 show white.
        DG.DefaultCellStyle.BackColor = Color.Chartreuse
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub
    Private Sub DG_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DG.MouseDown
        On Error Resume Next
        ' A right-click first moves the current cell to the clicked cell, so the lookup uses the
        ' row under the pointer. Header hits have a negative index and leave the current cell
        ' unchanged.
        If DG.RowCount = 0 Then Exit Sub
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim hit As System.Windows.Forms.DataGridView.HitTestInfo = DG.HitTest(e.X, e.Y)
            If hit.RowIndex >= 0 And hit.ColumnIndex >= 0 Then DG.CurrentCell = DG.Item(hit.ColumnIndex, hit.RowIndex)
        End If
        ' Rows with an empty code in column 2 get neither the menu nor the lookup.
        If DG.Item(2, DG.CurrentRow.Index).Value = "" Then Exit Sub
        If e.Button = Windows.Forms.MouseButtons.Right Then
            ' PopMnu.Show returns without waiting, so the lookup below finishes before any menu
            ' item can be chosen.
            PopMnu.Show(MousePosition.X, MousePosition.Y)
            T_NumRec = 0
            ' The same parameterised query runs on whichever backend DatabaseType names. SQL
            ' Server and Access use bracketed names, while MySQL uses bare ones.
            If DatabaseType = DBType.SqlServer Then
                GSQLCmd.Parameters.Clear()
                GSQLCmd.CommandText = "SELECT * FROM [Stock_A] Where [Code] = @Code"
                GSQLCmd.Parameters.AddWithValue("@Code", DG.Item(2, DG.CurrentRow.Index).Value)
                ' Read moves to the first result row before HasRows is checked. If several Stock_A
                ' rows share the code, only the first row's Number is kept.
                GDR = GSQLCmd.ExecuteReader()
                GDR.Read()
                ' T_NumRec changes only when a Stock_A row matches the code; otherwise it stays 0.
                If GDR.HasRows = True Then T_NumRec = CInt(GDR.Item("Number"))
                GDR.Close()
                GSQLCmd.Parameters.Clear()
            ElseIf DatabaseType = DBType.Access Then
                AccessCmd.Parameters.Clear()
                AccessCmd.CommandText = "SELECT * FROM [Stock_A] Where [Code] = @Code"
                AccessCmd.Parameters.AddWithValue("@Code", DG.Item(2, DG.CurrentRow.Index).Value)
                AccessDR = AccessCmd.ExecuteReader()
                AccessDR.Read()
                If AccessDR.HasRows = True Then T_NumRec = CInt(AccessDR.Item("Number"))
                AccessDR.Close()
                AccessCmd.Parameters.Clear()
            ElseIf DatabaseType = DBType.MySQL Then
                MySQLCmd.Parameters.Clear()
                MySQLCmd.CommandText = "SELECT * FROM Stock_A Where Code = @Code"
                MySQLCmd.Parameters.AddWithValue("@Code", DG.Item(2, DG.CurrentRow.Index).Value)
                MyDR = MySQLCmd.ExecuteReader()
                MyDR.Read()
                If MyDR.HasRows = True Then T_NumRec = CInt(MyDR.Item("Number"))
                MyDR.Close()
                MySQLCmd.Parameters.Clear()
            End If
            ' The row's code and its column 1 value are kept in the shared tCode and tGroup.
            tCode = DG.Item(2, DG.CurrentRow.Index).Value
            tGroup = DG.Item(1, DG.CurrentRow.Index).Value
        End If
    End Sub
    Private Sub SName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ACombo1.KeyPress, Text1.KeyPress, Note.KeyPress
        ' Typed apostrophes are discarded in ACombo1, Text1 and Note.
        If e.KeyChar = "'" Then e.Handled = True
    End Sub
    Private Sub NumB_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles NumInv.KeyPress
        ' Only Backspace (8), minus (45) and digits 48–57 pass. For example, typing 'a' (97) is
        ' swallowed.
        If Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 45 Or (Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57) Then e.Handled = False Else e.Handled = True
    End Sub
    Private Sub Edit_E_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Edit_E.Click
        On Error Resume Next
        ' Is_Save(3) and GSearch(1) are reset, and New_Edit(3) is taken from Users_CheckL(12),
        ' before FrmANE6 is shown. Users_Check(10) picks a modeless Show or a modal ShowDialog,
        ' both owned by this form.
        Dim MyForm = New FrmANE6
        Is_Save(3) = False
        GSearch(1) = ""
        New_Edit(3) = Users_CheckL(12)
        If Users_Check(10) = True Then
            MyForm.Show(Me)
        Else
            MyForm.ShowDialog(Me)
        End If
    End Sub
    Private Sub Move_E_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Move_E.Click
        ' tMensure and tColor are cleared before FrmBAE44 opens, which is modeless or modal by the
        ' same Users_Check(10) rule.
        Dim Myform = New FrmBAE44
        tMensure = ""
        tColor = ""
        If Users_Check(10) = True Then Myform.Show(Me) Else Myform.ShowDialog(Me)
     End Sub
End Class
