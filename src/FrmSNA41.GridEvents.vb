' Handles the keyboard and mouse events of FrmSNA41's grid DG and its header fields, turning them
' into calls on the form's editing code. Load sets NumRec from T_NumRec and calls Fill_Card. Typed
' keys and F2 go to pEditGrid, while F4 and double-click open a list or the Activation_FrmAL6
' picker. Enter in an overlay editor commits through PSetCellValue(LastCol, LastRow) and then
' moves on using CCell, where -1 means the end of a row. A right-click stores the row's item in
' the globals T_NumRec, tCode and tGroup, and the popup menu items open other forms.
Partial Class FrmSNA41
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' F10, F9 and F12 focus a button and send Enter to press it; Save and New work only while
    ''' enabled, Exit always.
    ''' </summary>
    Private Sub FrmSNA41_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.F10 And CmdSave.Enabled = True Then
            CmdSave.Focus()
            SendKeys.Send("{Enter}")
        ElseIf e.KeyCode = Keys.F9 And CmdNew.Enabled = True Then
            CmdNew.Focus()
            SendKeys.Send("{Enter}")
        ElseIf e.KeyCode = Keys.F12 Then
            CmdExit.Focus()
            SendKeys.Send("{Enter}")
        End If

    End Sub

    Private Sub FrmSNA41_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' dano stays False until Fill_Card finishes loading, and NumRec must be supplied through
        ' T_NumRec before the form loads.
        dano = False
        NumRec = T_NumRec
        SFind = ""
        Auto_Size()
        ' True forces the grid refresh and totals regardless of Users_Check(24).
        Fill_Card(True)
    End Sub

    Private Sub NumInv_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles NumInv.KeyDown
        If e.KeyCode = Keys.Return Then
            SendKeys.Send("{TAB}")
        End If
    End Sub

    Private Sub SDate_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SDate.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Return Then
            SendKeys.Send("{TAB}")
            ' Leaving the date seeds the first row's columns 0 and 10 with Users_Stock and column
            ' 1 with Users_Group, but only where they are still empty.
            If DG.Item(0, 0).Value = "" Then DG.Item(0, 0).Value = Users_Stock
            If DG.Item(1, 0).Value = "" Then DG.Item(1, 0).Value = Users_Group
            If DG.Item(10, 0).Value = "" Then DG.Item(10, 0).Value = Users_Stock
        End If
    End Sub


    Private Sub Text1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Text1.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
            Case Keys.Return
                ' Enter writes the editor's value into the cell recorded in LastCol and LastRow,
                ' not necessarily the grid's current cell.
                PSetCellValue(LastCol, LastRow)
                DG.Focus()
                ' CCell gives the next column to visit, or -1 at the end of the row, in which case
                ' the cursor goes to the next row at column CCell(DG, -1).
                i = CCell(DG, DG.CurrentCell.ColumnIndex)
                If i = -1 Then
                    ' Columns 0 and 10 are read before the move because CurrentRow changes with
                    ' it. They are copied to the new row only where empty, and column 10 only when
                    ' Users_Group is not empty.
                    gStr = DG.Item(0, DG.CurrentRow.Index).Value 'ÇáãÎÒä ÚÇã
                    gStr1 = DG.Item(10, DG.CurrentRow.Index).Value '. ãÎÒä ÑÆíÓí "
                    DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(CCell(DG, -1))
                    If DG.Item(0, DG.CurrentRow.Index).Value = "" Then DG.Item(0, DG.CurrentRow.Index).Value = gStr
                    If DG.Item(10, DG.CurrentRow.Index).Value = "" And Users_Group <> "" Then DG.Item(10, DG.CurrentRow.Index).Value = gStr1
                Else : DG.CurrentCell = DG.Rows(DG.CurrentRow.Index).Cells(i)
                End If
            Case Keys.Escape
                ' Escape hides the editor without writing its value, and clearing bDoNotEdit stops
                ' DG_CellClick from committing it later.
                bDoNotEdit = False
                Text1.Visible = False
                DG.Focus()
            Case Keys.Up
                ' Up and Down commit the value first, then let the grid move to the neighbouring
                ' row.
                PSetCellValue(LastCol, LastRow)
                DG.Focus()
                SendKeys.Send("{Up}")
            Case Keys.Down
                PSetCellValue(LastCol, LastRow)
                DG.Focus()
                SendKeys.Send("{Down}")
        End Select
    End Sub

    ''' <summary>
    ''' Uses the same Enter and Escape handling as Text1_KeyDown, but has no Up/Down case, so arrow
    ''' keys stay with the combo box.
    ''' </summary>
    Private Sub ACombo1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ACombo1.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
            Case Keys.Return
                PSetCellValue(LastCol, LastRow)
                DG.Focus()
                i = CCell(DG, DG.CurrentCell.ColumnIndex)
                If i = -1 Then
                    gStr = DG.Item(0, DG.CurrentRow.Index).Value 'ÇáãÎÒä ÚÇã
                    gStr1 = DG.Item(10, DG.CurrentRow.Index).Value '. ãÎÒä ÑÆíÓí "
                    DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(CCell(DG, -1))
                    If DG.Item(0, DG.CurrentRow.Index).Value = "" Then DG.Item(0, DG.CurrentRow.Index).Value = gStr
                    If DG.Item(10, DG.CurrentRow.Index).Value = "" And Users_Group <> "" Then DG.Item(10, DG.CurrentRow.Index).Value = gStr1
                Else : DG.CurrentCell = DG.Rows(DG.CurrentRow.Index).Cells(i)
                End If
            Case Keys.Escape
                bDoNotEdit = False
                ACombo1.Visible = False
                DG.Focus()
        End Select
    End Sub

    ''' <summary>
    ''' Uses the same Enter and Escape handling for the date picker.
    ''' </summary>
    Private Sub TDate_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TDate.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
            Case Keys.Return
                PSetCellValue(LastCol, LastRow)
                DG.Focus()
                i = CCell(DG, DG.CurrentCell.ColumnIndex)
                If i = -1 Then
                    gStr = DG.Item(0, DG.CurrentRow.Index).Value 'ÇáãÎÒä ÚÇã
                    gStr1 = DG.Item(10, DG.CurrentRow.Index).Value '. ãÎÒä ÑÆíÓí "
                    DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(CCell(DG, -1))
                    If DG.Item(0, DG.CurrentRow.Index).Value = "" Then DG.Item(0, DG.CurrentRow.Index).Value = gStr
                    If DG.Item(10, DG.CurrentRow.Index).Value = "" And Users_Group <> "" Then DG.Item(10, DG.CurrentRow.Index).Value = gStr1
                Else : DG.CurrentCell = DG.Rows(DG.CurrentRow.Index).Cells(i)
                End If
            Case Keys.Escape
                bDoNotEdit = False
                TDate.Visible = False
                DG.Focus()
        End Select
    End Sub

    Private Sub DG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        On Error Resume Next
        ' All keys are ignored while the grid has no rows.
        If DG.RowCount > 0 Then
            If e.KeyCode = Keys.F2 Then
                ' Chr(0) tells pEditGrid to open the editor preloaded with the cell's current
                ' value.
                pEditGrid(Chr(0), DG.CurrentCell.ColumnIndex, DG.CurrentCell.RowIndex)

            ElseIf e.KeyCode = Keys.F3 And DG.CurrentCell.RowIndex > 0 Then 'äÓÎ ÇáãÄäÌÑÉ Ãáì ÇáÊí ÊÞÓåÇ
                ' F3 copies the value from the cell above in the same column; it does nothing on
                ' the first row.
                DG.Item(DG.CurrentCell.ColumnIndex, DG.CurrentRow.Index).Value = DG.Item(DG.CurrentCell.ColumnIndex, DG.CurrentRow.Index - 1).Value

            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 0 Then 'Èíä ÃÓãÇÁ ÇáãÎÇÒä
                Read_Stock(ACombo1)
                ' F4 on columns 0 and 1 fills ACombo1 with stores or groups and preloads the
                ' cell's value.
                Activation_Item(1) : ACombo1.Text = DG.Item(0, DG.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 1 Then 'Èíä ÃÓãÇÁ ÇáãÌãæÚÇÊ
                Read_SGroup(ACombo1)
                Activation_Item(1) : ACombo1.Text = DG.Item(1, DG.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 2 Then 'Èíä ÃÓãÇÁ ÇáÕäÇÝ
                ' F4 on columns 2, 3 or 4 opens the item picker seeded with the row's code, its
                ' name or neither, plus its group; the 0 row argument is replaced inside the
                ' picker method.
                Activation_FrmAL6(DG.Item(2, DG.CurrentRow.Index).Value, "", DG.Item(1, DG.CurrentRow.Index).Value, 0)
            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 3 Then 'Èíä ÃÓãÇÁ ÇáÕäÇÝ
                Activation_FrmAL6("", DG.Item(3, DG.CurrentRow.Index).Value, DG.Item(1, DG.CurrentRow.Index).Value, 0)
            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 4 Then 'Èíä ÃÓãÇÁ ÇáÕäÇÝ
                Activation_FrmAL6("", "", DG.Item(1, DG.CurrentRow.Index).Value, 0)
            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 5 And Users_Check(11) = True Then
                Read_Serial(ACombo1, DG.Item(2, DG.CurrentRow.Index).Value)

                Activation_Item(1) : ACombo1.Text = DG.Item(5, DG.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 6 And Users_Check(11) = True Then
                Read_Text(ACombo1, "Stock_B", "Mensure")

                Activation_Item(1) : ACombo1.Text = DG.Item(6, DG.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 7 And Users_Check(11) = True Then
                Read_Text(ACombo1, "Stock_B", "Color")

                Activation_Item(1) : ACombo1.Text = DG.Item(7, DG.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 5 And Users_Check(11) = False Then
                Read_Text(ACombo1, "Stock_B", "Mensure")

                Activation_Item(1) : ACombo1.Text = DG.Item(5, DG.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 6 And Users_Check(11) = False Then
                Read_Text(ACombo1, "Stock_B", "Color")

                Activation_Item(1) : ACombo1.Text = DG.Item(6, DG.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 9 And Users_Check(11) = True Then
                Read_Type(ACombo1, DG.Item(2, DG.CurrentRow.Index).Value)
                Activation_Item(1) : ACombo1.Text = DG.Item(9, DG.CurrentRow.Index).Value

            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 10 Then
                '''Èíä ÃÓãÇÁ ÇáãÎÇÒä
                Read_Stock(ACombo1)
                Activation_Item(1) : ACombo1.Text = DG.Item(10, DG.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.F5 Then
                '' äÓÎ ÇáÁØÑ
                Cmd_Copy_SN4(DG, SDate)
            ElseIf e.KeyCode = Keys.F6 Then
                '' ÞØÚ ÇáÃØÑ
                If Cmd_Cut_SN4(DG, SDate) Then SumNumbers()

            ElseIf e.KeyCode = Keys.F7 Then
                '' áÕÞ ÇáÃØÑ
                If Cmd_Past_SN4(DG, False) Then SumNumbers()
            ElseIf e.KeyCode = Keys.F8 Then
                '' ãÓÍ ÇáÝÇÊæÑÉ
                DG.Rows.RemoveAt(DG.CurrentRow.Index)
                ' Totals are recomputed after deleting the current row; cut and paste recompute
                ' them only when their calls return True.
                SumNumbers()
            ElseIf e.KeyCode = Keys.Return Then 'Enter ' äÞá ÇáãÄÔÑ Ãáì ÇáÎáíÉ ÇáÊí ÊáíåÇ
                ' SuppressKeyPress stops the grid's own Enter handling and any KeyPress, so only
                ' the navigation below moves the cursor.
                e.SuppressKeyPress = True
                i = CCell(DG, DG.CurrentCell.ColumnIndex)
                If i = -1 Then
                    gStr = DG.Item(0, DG.CurrentRow.Index).Value 'ÇáãÎÒä ÚÇã
                    gStr1 = DG.Item(10, DG.CurrentRow.Index).Value '. ãÎÒä ÑÆíÓí "
                    DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(CCell(DG, -1))
                    If DG.Item(0, DG.CurrentRow.Index).Value = "" Then DG.Item(0, DG.CurrentRow.Index).Value = gStr
                    If DG.Item(10, DG.CurrentRow.Index).Value = "" And Users_Group <> "" Then DG.Item(10, DG.CurrentRow.Index).Value = gStr1
                Else : DG.CurrentCell = DG.Rows(DG.CurrentRow.Index).Cells(i)
                End If
                ' DoEvents lets the grid repaint at the new cell before the handler returns.
                Application.DoEvents()
            End If

        End If
    End Sub


    ''' <summary>
    ''' Mirrors the F4 branches of DG_KeyDown, but needs only a current cell rather than the
    ''' RowCount check.
    ''' </summary>
    Private Sub DG_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG.CellDoubleClick
        If DG.CurrentCell Is Nothing Then Exit Sub
        If DG.CurrentCell.ColumnIndex = 0 Then
            Read_Stock(ACombo1)
            Activation_Item(1) : ACombo1.Text = DG.Item(0, DG.CurrentRow.Index).Value
        ElseIf DG.CurrentCell.ColumnIndex = 1 Then
            Read_SGroup(ACombo1)
            Activation_Item(1) : ACombo1.Text = DG.Item(1, DG.CurrentRow.Index).Value
        ElseIf DG.CurrentCell.ColumnIndex = 2 Then
            Activation_FrmAL6(DG.Item(2, DG.CurrentRow.Index).Value, "", DG.Item(1, DG.CurrentRow.Index).Value, 0)
        ElseIf DG.CurrentCell.ColumnIndex = 3 Then
            Activation_FrmAL6("", DG.Item(3, DG.CurrentRow.Index).Value, DG.Item(1, DG.CurrentRow.Index).Value, 0)
        ElseIf DG.CurrentCell.ColumnIndex = 4 Then
            Activation_FrmAL6("", "", DG.Item(1, DG.CurrentRow.Index).Value, 0)
        ElseIf DG.CurrentCell.ColumnIndex = 5 And Users_Check(11) = True Then
            Read_Serial(ACombo1, DG.Item(2, DG.CurrentRow.Index).Value)
            Activation_Item(1) : ACombo1.Text = DG.Item(5, DG.CurrentRow.Index).Value
        ElseIf DG.CurrentCell.ColumnIndex = 6 And Users_Check(11) = True Then
            Read_Text(ACombo1, "Stock_B", "Mensure")
            Activation_Item(1) : ACombo1.Text = DG.Item(6, DG.CurrentRow.Index).Value
        ElseIf DG.CurrentCell.ColumnIndex = 7 And Users_Check(11) = True Then
            Read_Text(ACombo1, "Stock_B", "Color")
            Activation_Item(1) : ACombo1.Text = DG.Item(7, DG.CurrentRow.Index).Value
        ElseIf DG.CurrentCell.ColumnIndex = 5 And Users_Check(11) = False Then
            Read_Text(ACombo1, "Stock_B", "Mensure")
            Activation_Item(1) : ACombo1.Text = DG.Item(5, DG.CurrentRow.Index).Value
        ElseIf DG.CurrentCell.ColumnIndex = 6 And Users_Check(11) = False Then
            Read_Text(ACombo1, "Stock_B", "Color")
            Activation_Item(1) : ACombo1.Text = DG.Item(6, DG.CurrentRow.Index).Value
        ElseIf DG.CurrentCell.ColumnIndex = 9 And Users_Check(11) = True Then
            Read_Type(ACombo1, DG.Item(2, DG.CurrentRow.Index).Value)
            Activation_Item(1) : ACombo1.Text = DG.Item(9, DG.CurrentRow.Index).Value
        ElseIf DG.CurrentCell.ColumnIndex = 10 Then
            Read_Stock(ACombo1)
            Activation_Item(1) : ACombo1.Text = DG.Item(10, DG.CurrentRow.Index).Value
        End If
    End Sub

    Private Sub DG_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG.CellClick
        ' When bDoNotEdit is set, a click commits the pending edit to LastCol and LastRow, the
        ' cell being edited, rather than to the clicked cell.
        If bDoNotEdit Then PSetCellValue(LastCol, LastRow)
    End Sub

    Private Sub DG_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DG.KeyPress
        If DG.CurrentCell Is Nothing Then Exit Sub
        ' Every typed character, including control characters such as 22 for Ctrl+V, goes to
        ' pEditGrid; Enter and Escape are ignored there.
        pEditGrid(e.KeyChar, DG.CurrentCell.ColumnIndex, DG.CurrentCell.RowIndex)

    End Sub

    Private Sub DG_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        ' Runs for each formatted cell and reapplies the same row colours every time.
        DG.DefaultCellStyle.BackColor = Color.Chartreuse
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub

    Private Sub DG_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DG.MouseDown
        On Error Resume Next
        If DG.RowCount = 0 Then Exit Sub
        If e.Button = Windows.Forms.MouseButtons.Right Then
            ' A right-click first moves the current cell to the clicked one, so the checks below
            ' use that row.
            Dim hit As System.Windows.Forms.DataGridView.HitTestInfo = DG.HitTest(e.X, e.Y)
            If hit.RowIndex >= 0 And hit.ColumnIndex >= 0 Then DG.CurrentCell = DG.Item(hit.ColumnIndex, hit.RowIndex)
        End If
        ' Rows with no item code in column 2 get no menu; for any other button nothing further
        ' happens here anyway.
        If DG.Item(2, DG.CurrentRow.Index).Value = "" Then Exit Sub
        If e.Button = Windows.Forms.MouseButtons.Right Then
            PopMnu.Show(MousePosition.X, MousePosition.Y)
            ' Resetting first stops an earlier row's number from surviving when this lookup finds
            ' nothing or fails.
            T_NumRec = 0
            If DatabaseType = DBType.SqlServer Then
                GSQLCmd.CommandText = "SELECT * FROM [Stock_A] Where [Code] = @Code"
                GSQLCmd.Parameters.Clear()
                GSQLCmd.Parameters.AddWithValue("@Code", DG.Item(2, DG.CurrentRow.Index).Value)
                GDR = GSQLCmd.ExecuteReader
                GDR.Read()
                ' If no Stock_A row matches, T_NumRec stays 0.
                If GDR.HasRows Then T_NumRec = GDR("Number")
                GDR.Close()
                GSQLCmd.Parameters.Clear()
            ElseIf DatabaseType = DBType.Access Then
                AccessCmd.CommandText = "SELECT * FROM [Stock_A] Where [Code] = ?"
                AccessCmd.Parameters.Clear()
                AccessCmd.Parameters.AddWithValue("@Code", DG.Item(2, DG.CurrentRow.Index).Value)
                AccessDR = AccessCmd.ExecuteReader
                AccessDR.Read()
                If AccessDR.HasRows Then T_NumRec = AccessDR("Number")
                AccessDR.Close()
                AccessCmd.Parameters.Clear()
            ElseIf DatabaseType = DBType.MySQL Then
                MySQLCmd.CommandText = "SELECT * FROM Stock_A Where Code = @Code"
                MySQLCmd.Parameters.Clear()
                MySQLCmd.Parameters.AddWithValue("@Code", DG.Item(2, DG.CurrentRow.Index).Value)
                MyDR = MySQLCmd.ExecuteReader
                MyDR.Read()
                If MyDR.HasRows Then T_NumRec = MyDR("Number")
                MyDR.Close()
                MySQLCmd.Parameters.Clear()
            End If
            ' The code and group are left in globals alongside T_NumRec.
            tCode = DG.Item(2, DG.CurrentRow.Index).Value 'ÇáÕäÝ
            tGroup = DG.Item(1, DG.CurrentRow.Index).Value
        End If
    End Sub

    Private Sub SName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Text1.KeyPress, ACombo1.KeyPress, Note.KeyPress
        ' Blocks the apostrophe in these boxes, the character that delimits SQL string literals
        ' such as the 'X' in the Stock_A query.
        If e.KeyChar = "'" Then e.Handled = True
    End Sub
    Private Sub NumB_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles NumInv.KeyPress
        ' NumInv accepts only backspace (8), minus (45) and digits (48 to 57); for example '-' and
        ' '7' pass, while 'A' is dropped.
        If Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 45 Or (Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57) Then e.Handled = False Else e.Handled = True
    End Sub

    Private Sub Edit_E_Click(ByVal sender As _
    System.Object, ByVal e As System.EventArgs) Handles Edit_E.Click
        On Error Resume Next
        Dim Frm As New FrmANA6
        ' Is_Save(3) and GSearch(1) are reset, and New_Edit(3) is set from permission 12, before
        ' the form opens.
        Is_Save(3) = False : GSearch(1) = ""
        New_Edit(3) = Users_CheckL(12)
        ' Users_Check(10) chooses a modeless window over a modal dialog.
        If Users_Check(10) = True Then Frm.Show(Me) Else Frm.ShowDialog(Me)
    End Sub

    Private Sub Move_E_Click(ByVal sender As _
    System.Object, ByVal e As System.EventArgs) Handles Move_E.Click
        Dim Frm As New FrmBAA44
        tMensure = "" : tColor = ""
        If Users_Check(10) = True Then Frm.Show(Me) Else Frm.ShowDialog(Me)
    End Sub
End Class
