' Handles input on the third grid, DG3, the same way the second grid is handled. F2 and typed keys
' go to pEditGrid, F3 copies from the row above, F4 and double-clicks act by column, F5 to F8 edit
' rows, and Enter advances with columns 0 and 1 carried into a blank next row. A right-click looks
' up the row's code in Stock_A and leaves T_NumRec, tCode and tGroup set. Keystroke filters keep
' the apostrophe out of the text editors and limit SolOther and NumInv to numeric characters. Two
' menu handlers set shared flags and then open FrmANA6 or FrmBAA44, either modeless or modal.
Partial Public Class FrmSNA3
    Inherits System.Windows.Forms.Form

#Region "Grid"

    ''' <summary>
    ''' The column map matches DG2, including the Users_Check(11) shift of columns 5 to 7, except
    ''' that column 9 has no F4 action here.
    ''' </summary>
    Private Sub DG3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG3.KeyDown
        On Error Resume Next

        ' An empty grid returns at once, since every branch below reads CurrentCell or CurrentRow.
        If DG3.RowCount <= 0 Then Exit Sub
        If e.KeyCode = Keys.F2 Then
            Call pEditGrid(3, Chr(0), DG3.CurrentCell.ColumnIndex, DG3.CurrentCell.RowIndex)
        ElseIf e.KeyCode = Keys.F3 And DG3.CurrentCell.RowIndex > 0 Then
            ' Row 0 is excluded by the RowIndex > 0 test; other rows copy the same column's value
            ' from the row above.
            DG3.Item(DG3.CurrentCell.ColumnIndex, DG3.CurrentRow.Index).Value = DG3.Item(DG3.CurrentCell.ColumnIndex, DG3.CurrentRow.Index - 1).Value
        ElseIf e.KeyCode = Keys.F4 And DG3.CurrentCell.ColumnIndex = 0 Then
            Call Read_Stock(ACombo3)
            Activation_Item(3, 1)
            ACombo3.Text = DG3.Item(0, DG3.CurrentRow.Index).Value
        ElseIf e.KeyCode = Keys.F4 And DG3.CurrentCell.ColumnIndex = 1 Then
            Call Read_SGroup(ACombo3)
            Activation_Item(3, 1)
            ACombo3.Text = DG3.Item(1, DG3.CurrentRow.Index).Value
        ElseIf e.KeyCode = Keys.F4 And DG3.CurrentCell.ColumnIndex = 2 Then
            ' Columns 2, 3 and 4 call Activation_FrmAL6 for grid 3: the cell value goes in the
            ' second or third argument (column 4 passes neither) and the row's column 1 goes in
            ' the fourth.
            Call Activation_FrmAL6(3, DG3.Item(2, DG3.CurrentRow.Index).Value, "", DG3.Item(1, DG3.CurrentRow.Index).Value, 0)
        ElseIf e.KeyCode = Keys.F4 And DG3.CurrentCell.ColumnIndex = 3 Then
            Call Activation_FrmAL6(3, "", DG3.Item(3, DG3.CurrentRow.Index).Value, DG3.Item(1, DG3.CurrentRow.Index).Value, 0)
        ElseIf e.KeyCode = Keys.F4 And DG3.CurrentCell.ColumnIndex = 4 Then
            Call Activation_FrmAL6(3, "", "", DG3.Item(1, DG3.CurrentRow.Index).Value, 0)
        ElseIf e.KeyCode = Keys.F4 And DG3.CurrentCell.ColumnIndex = 5 And Users_Check(11) = True Then
            Call Read_Serial(ACombo3, DG3.Item(2, DG3.CurrentRow.Index).Value)
            Activation_Item(3, 1)
            ACombo3.Text = DG3.Item(5, DG3.CurrentRow.Index).Value
        ElseIf e.KeyCode = Keys.F4 And DG3.CurrentCell.ColumnIndex = 6 And Users_Check(11) = True Then
            Call Read_Text(ACombo3, "Stock_B", "Mensure")
            Activation_Item(3, 1)
            ACombo3.Text = DG3.Item(6, DG3.CurrentRow.Index).Value
        ElseIf e.KeyCode = Keys.F4 And DG3.CurrentCell.ColumnIndex = 7 And Users_Check(11) = True Then
            Call Read_Text(ACombo3, "Stock_B", "Color")
            Activation_Item(3, 1)
            ACombo3.Text = DG3.Item(7, DG3.CurrentRow.Index).Value
        ElseIf e.KeyCode = Keys.F4 And DG3.CurrentCell.ColumnIndex = 5 And Users_Check(11) = False Then
            Call Read_Text(ACombo3, "Stock_B", "Mensure")
            Activation_Item(3, 1)
            ACombo3.Text = DG3.Item(5, DG3.CurrentRow.Index).Value
        ElseIf e.KeyCode = Keys.F4 And DG3.CurrentCell.ColumnIndex = 6 And Users_Check(11) = False Then
            Call Read_Text(ACombo3, "Stock_B", "Color")
            Activation_Item(3, 1)
            ACombo3.Text = DG3.Item(6, DG3.CurrentRow.Index).Value

            'Copy Past Cut Delete Row
        ElseIf e.KeyCode = Keys.F5 Then
            Call Cmd_Copy_SN3(DG3, SDate)
        ElseIf e.KeyCode = Keys.F6 Then
            ' SumNumbers(3) runs only if the cut or paste returns True; the F8 delete below always
            ' runs it.
            If Cmd_Cut_SN3(DG3, SDate) Then SumNumbers(3)
            'Copy Past Cut Delete Row
        ElseIf e.KeyCode = Keys.F7 Then
            If Cmd_Past_SN3(DG3, False) Then SumNumbers(3)
        ElseIf e.KeyCode = Keys.F8 Then
            DG3.Rows.RemoveAt(DG3.CurrentRow.Index)
            SumNumbers(3)
            'Copy Past Cut Delete Row

        ElseIf e.KeyCode = Keys.Enter Then
            e.SuppressKeyPress = True
            ' As in DG2, a -1 from CCell moves to the next row and fills blank columns 0 and 1
            ' there (column 1 only when Users_Group is set); any other value selects that column
            ' on this row.
            i = CCell(DG3, DG3.CurrentCell.ColumnIndex)
            If i = -1 Then
                gStr = DG3.Item(0, DG3.CurrentRow.Index).Value
                gStr1 = DG3.Item(1, DG3.CurrentRow.Index).Value
                DG3.CurrentCell = DG3.Rows.Item(DG3.CurrentRow.Index + 1).Cells(CCell(DG3, -1))
                If DG3.Item(0, DG3.CurrentRow.Index).Value = "" Then DG3.Item(0, DG3.CurrentRow.Index).Value = gStr
                If DG3.Item(1, DG3.CurrentRow.Index).Value = "" And Users_Group <> "" Then DG3.Item(1, DG3.CurrentRow.Index).Value = gStr1
            Else
                DG3.CurrentCell = DG3.Rows.Item(DG3.CurrentRow.Index).Cells(i)
            End If
            Application.DoEvents()
        End If
    End Sub
    ''' <summary>
    ''' Double-click follows the F4 column map, including its Users_Check(11) cases, and exits when
    ''' no cell is current.
    ''' </summary>
    Private Sub DG3_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG3.CellDoubleClick
        If DG3.CurrentCell Is Nothing Then Exit Sub
        If DG3.CurrentCell.ColumnIndex = 0 Then
            Read_Stock(ACombo3)
            Activation_Item(3, 1)
            ACombo3.Text = DG3.Item(0, DG3.CurrentRow.Index).Value
        ElseIf DG3.CurrentCell.ColumnIndex = 1 Then
            Read_SGroup(ACombo3)
            Activation_Item(3, 1)
            ACombo3.Text = DG3.Item(1, DG3.CurrentRow.Index).Value
        ElseIf DG3.CurrentCell.ColumnIndex = 2 Then
            Activation_FrmAL6(3, DG3.Item(2, DG3.CurrentRow.Index).Value, "", DG3.Item(1, DG3.CurrentRow.Index).Value, 0)
        ElseIf DG3.CurrentCell.ColumnIndex = 3 Then
            Activation_FrmAL6(3, "", DG3.Item(3, DG3.CurrentRow.Index).Value, DG3.Item(1, DG3.CurrentRow.Index).Value, 0)
        ElseIf DG3.CurrentCell.ColumnIndex = 4 Then
            Activation_FrmAL6(3, "", "", DG3.Item(1, DG3.CurrentRow.Index).Value, 0)
        ElseIf DG3.CurrentCell.ColumnIndex = 5 And Users_Check(11) = True Then
            Read_Serial(ACombo3, DG3.Item(2, DG3.CurrentRow.Index).Value)
            Activation_Item(3, 1)
            ACombo3.Text = DG3.Item(5, DG3.CurrentRow.Index).Value
        ElseIf DG3.CurrentCell.ColumnIndex = 6 And Users_Check(11) = True Then
            Read_Text(ACombo3, "Stock_B", "Mensure")
            Activation_Item(3, 1)
            ACombo3.Text = DG3.Item(6, DG3.CurrentRow.Index).Value
        ElseIf DG3.CurrentCell.ColumnIndex = 7 And Users_Check(11) = True Then
            Read_Text(ACombo3, "Stock_B", "Color")
            Activation_Item(3, 1)
            ACombo3.Text = DG3.Item(7, DG3.CurrentRow.Index).Value
        ElseIf DG3.CurrentCell.ColumnIndex = 5 And Users_Check(11) = False Then
            Read_Text(ACombo3, "Stock_B", "Mensure")
            Activation_Item(3, 1)
            ACombo3.Text = DG3.Item(5, DG3.CurrentRow.Index).Value
        ElseIf DG3.CurrentCell.ColumnIndex = 6 And Users_Check(11) = False Then
            Read_Text(ACombo3, "Stock_B", "Color")
            Activation_Item(3, 1)
            ACombo3.Text = DG3.Item(6, DG3.CurrentRow.Index).Value
        End If
    End Sub

    Private Sub DG3_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG3.CellClick
        ' An open editor's value is written back to the cell at LastCol and LastRow, the one being
        ' edited, whichever cell was clicked.
        If bDoNotEdit = True Then Call PSetCellValue(3, LastCol, LastRow)
    End Sub
    Private Sub DG3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DG3.KeyPress
        If DG3.CurrentCell Is Nothing Then Exit Sub
        Call pEditGrid(3, e.KeyChar, DG3.CurrentCell.ColumnIndex, DG3.CurrentCell.RowIndex)
    End Sub

    Private Sub DG3_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG3.CellFormatting
        ' Same per-cell reassignment as DG2, with peach rows alternating with white to set this
        ' grid apart.
        DG3.DefaultCellStyle.BackColor = Color.PeachPuff
        DG3.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub
    ''' <summary>
    ''' The right-click lookup is the same as in DG2_MouseDown, but here errors resume at the next
    ''' line; Err.Number is checked once at the end and closes PopMnu if any step failed.
    ''' </summary>
    Private Sub DG3_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DG3.MouseDown
        On Error Resume Next
        If DG3.RowCount = 0 Then Exit Sub
        Dim Hti As System.Windows.Forms.DataGridView.HitTestInfo = DG3.HitTest(e.X, e.Y)
        If e.Button = Windows.Forms.MouseButtons.Right AndAlso Hti.RowIndex >= 0 AndAlso Hti.ColumnIndex >= 0 Then DG3.CurrentCell = DG3.Item(Hti.ColumnIndex, Hti.RowIndex)
        If DG3.Item(2, DG3.CurrentRow.Index).Value = "" Then Exit Sub
        If e.Button = Windows.Forms.MouseButtons.Right Then
            PopMnu.Show(MousePosition.X, MousePosition.Y)
            T_NumRec = 0

            If DatabaseType = DBType.SqlServer Then
                GSQLCmd.CommandText = "SELECT * FROM [Stock_A] Where [Code] = @Code"
                GSQLCmd.Parameters.Clear()
                ' Appending an empty string turns a Nothing cell value into an empty string, so
                ' the parameter always holds a string.
                GSQLCmd.Parameters.AddWithValue("@Code", DG3.Item(2, DG3.CurrentRow.Index).Value & "")
                GDR = GSQLCmd.ExecuteReader
                GDR.Read()
                ' If no Stock_A row matches the code, T_NumRec stays 0.
                If GDR.HasRows Then
                    T_NumRec = GDR("Number")
                End If
                GDR.Close()
                GSQLCmd.Parameters.Clear()
            ElseIf DatabaseType = DBType.Access Then
                AccessCmd.CommandText = "SELECT * FROM [Stock_A] Where [Code] = ?"
                AccessCmd.Parameters.Clear()
                AccessCmd.Parameters.AddWithValue("@Code", DG3.Item(2, DG3.CurrentRow.Index).Value & "")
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
                MySQLCmd.Parameters.AddWithValue("@Code", DG3.Item(2, DG3.CurrentRow.Index).Value & "")
                MyDR = MySQLCmd.ExecuteReader
                MyDR.Read()
                If MyDR.HasRows Then
                    T_NumRec = MyDR("Number")
                End If
                MyDR.Close()
                MySQLCmd.Parameters.Clear()
            End If

            tCode = DG3.Item(2, DG3.CurrentRow.Index).Value
            tGroup = DG3.Item(1, DG3.CurrentRow.Index).Value
            If Err.Number <> 0 Then PopMnu.Close()
        End If
    End Sub
#End Region


#Region "Farsi"

    ''' <summary>
    ''' Drops the apostrophe keystroke in the listed text boxes, the combo editors of all three
    ''' grids and Note; every other key passes through.
    ''' </summary>
    Private Sub SName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Text1.KeyPress, ACombo1.KeyPress, Note.KeyPress, Text2.KeyPress, ACombo2.KeyPress, Text3.KeyPress, ACombo3.KeyPress
        If e.KeyChar = "'" Then e.Handled = True
    End Sub

#End Region


#Region "Bank"
    Private Sub SolOther_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles SolOther.KeyPress
        ' Accepts backspace (8), minus (45), period (46) and digits 48 to 57; setting Handled for
        ' anything else drops it, so typing 'a' (97) leaves the box unchanged.
        If Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 45 Or Asc(e.KeyChar) = 46 Or (Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    Private Sub NumB_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles NumInv.KeyPress
        ' Same filter without the period: '.' (46) falls to the else branch, leaving only digits,
        ' minus and backspace.
        If Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 45 Or (Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Shared flags for slot 3 are set before FrmANA6 opens: Is_Save(3) to False, GSearch(1)
    ''' cleared and New_Edit(3) from Users_CheckL(12); then Users_Check(10) chooses between a
    ''' modeless and a modal window, both owned by this form.
    ''' </summary>
    Private Sub Edit_E_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Edit_E.Click
        On Error Resume Next

        Dim frmC As New FrmANA6

        Is_Save(3) = False

        GSearch(1) = ""
        New_Edit(3) = Users_CheckL(12)
        If Users_Check(10) = True Then
            ' Show returns at once, while ShowDialog below blocks this handler until FrmANA6
            ' closes.
            frmC.Show(Me)
        Else
            frmC.ShowDialog(Me)
        End If
    End Sub

    ''' <summary>
    ''' tMensure and tColor are cleared before FrmBAA44 opens, with the same Users_Check(10) choice
    ''' between a modeless and a modal window.
    ''' </summary>
    Private Sub Move_E_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Move_E.Click
        Dim frmC As New FrmBAA44

        tMensure = ""
        tColor = ""
        If Users_Check(10) = True Then
            frmC.Show(Me)
        Else
            frmC.ShowDialog(Me)
        End If
    End Sub

End Class
