' Handles the invoice grid's keys, clicks and right-click menu, filters keystrokes in the header
' text boxes, and steps through the invoices that share an invoice number. Lookup keys and
' double-clicks fill ACombo1 through a Read_* helper, open it with Activation_Item(1) and
' preselect the cell's text. Other branches open dialogs after first setting shared variables such
' as gStr, gStr1, tCode, T_NumRec and GSearch for those dialogs. FillDataSetAndView loads the
' Id_Number list, and the Move buttons walk that list, copying each number into NumRec before
' Fill_Card(True) reloads the form.
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient

Partial Public Class FrmSNE5
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Dispatches on the function key and the current column. Because of On Error Resume Next, a
    ''' statement that fails inside any branch is skipped and the remaining statements still run.
    ''' </summary>
    Private Sub DG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        On Error Resume Next
        ' An empty grid has no CurrentRow, so this exits before any branch reads it.
        If DG.RowCount = 0 Then Exit Sub
        'Edit Grid
        If e.KeyCode = Keys.F2 Then
            ' F2 goes through the same pEditGrid path as typed keys, with Chr(0) as the key
            ' character.
            pEditGrid(Chr(0), DG.CurrentCell.ColumnIndex, DG.CurrentCell.RowIndex)
            'Copy Last Row
        ElseIf e.KeyCode = Keys.F3 And DG.CurrentCell.RowIndex > 0 Then
            ' F3 copies the value from the same column one row above; the RowIndex > 0 test keeps
            ' the top row from reading row -1.
            DG.Item(DG.CurrentCell.ColumnIndex, DG.CurrentRow.Index).Value = DG.Item(DG.CurrentCell.ColumnIndex, DG.CurrentRow.Index - 1).Value
            'Stock
        ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 0 Then
            ' F4 on column 0 loads the stock list into ACombo1, shows the picker and preselects
            ' the cell's current text; the following ACombo1 branches use the same three steps
            ' with other lists.
            Read_Stock(ACombo1)
            Activation_Item(1)
            ACombo1.Text = DG.Item(0, DG.CurrentRow.Index).Value
            'StockGroup
        ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 1 Then
            Read_SGroup(ACombo1)
            Activation_Item(1)
            ACombo1.Text = DG.Item(1, DG.CurrentRow.Index).Value
            'Fill_A
        ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 2 Then
            ' Columns 2, 3 and 4 open the same search, passing the code, the name or neither, and
            ' always the group from column 1.
            Activation_FrmAL6(DG.Item(2, DG.CurrentRow.Index).Value, "", DG.Item(1, DG.CurrentRow.Index).Value, 0)
            'Fill_Name
        ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 3 Then
            Activation_FrmAL6("", DG.Item(3, DG.CurrentRow.Index).Value, DG.Item(1, DG.CurrentRow.Index).Value, 0)
        ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 4 Then
            Activation_FrmAL6("", "", DG.Item(1, DG.CurrentRow.Index).Value, 0)
            'Number_S
        ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 5 And Users_Check(11) Then
            ' With Users_Check(11) on, columns 5, 6, 7 and 9 hold serial, Mensure, Color and type.
            ' With it off, Mensure and Color sit in columns 5 and 6. Serial and type lists are
            ' filtered by the item code in column 2.
            Read_Serial(ACombo1, DG.Item(2, DG.CurrentRow.Index).Value)
            Activation_Item(1)
            ACombo1.Text = DG.Item(5, DG.CurrentRow.Index).Value
            'Mensure
        ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 6 And Users_Check(11) Then
            Read_Text(ACombo1, "Stock_B", "Mensure")
            Activation_Item(1)
            ACombo1.Text = DG.Item(6, DG.CurrentRow.Index).Value
            'Color
        ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 7 And Users_Check(11) Then
            Read_Text(ACombo1, "Stock_B", "Color")
            Activation_Item(1)
            ACombo1.Text = DG.Item(7, DG.CurrentRow.Index).Value
        ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 5 And Not Users_Check(11) Then
            Read_Text(ACombo1, "Stock_B", "Mensure")
            Activation_Item(1)
            ACombo1.Text = DG.Item(5, DG.CurrentRow.Index).Value
            'Color
        ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 6 And Not Users_Check(11) Then
            Read_Text(ACombo1, "Stock_B", "Color")
            Activation_Item(1)
            ACombo1.Text = DG.Item(6, DG.CurrentRow.Index).Value
            'Type
        ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 9 And Users_Check(11) Then
            Read_Type(ACombo1, DG.Item(2, DG.CurrentRow.Index).Value)
            Activation_Item(1)
            ACombo1.Text = DG.Item(9, DG.CurrentRow.Index).Value
            'F_PriceL
        ElseIf e.KeyCode = Keys.F4 And DG.Item(2, DG.CurrentRow.Index).Value <> "" And DG.CurrentCell.ColumnIndex = 12 Then
            ' The price picker opens only for column 12 with a code in column 2. Code, type, SolM
            ' and currency go into shared variables before the dialog opens.
            Dim FRM As New FrmPriceE
            gStr = DG.Item(2, DG.CurrentRow.Index).Value
            gStr1 = DG.Item(9, DG.CurrentRow.Index).Value
            tCode = SCode.Text : tSolM = Val(SolM.Text) : tMoney = SMoney.Text
            If FRM.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
                ' On OK, the number parsed from Val(CutS(...)) of the chosen list text goes into
                ' column 12, and Sum_Qty recalculates from that cell.
                DG.Item(12, DG.CurrentRow.Index).Value = Val(CutS(FRM.List1.Text))
                Sum_Qty(DG.CurrentCell.ColumnIndex, DG.CurrentRow.Index)
            End If
            'Copy
        ElseIf e.KeyCode = Keys.F5 Then
            ' Copy, cut and paste work on the whole grid; totals are recomputed only when Cmd_Cut
            ' or Cmd_Past returns True.
            Cmd_Copy(DG, SDate)
            'Cut
        ElseIf e.KeyCode = Keys.F6 Then
            If Cmd_Cut(DG, SDate) Then SumNumbers()
            'Past
        ElseIf e.KeyCode = Keys.F7 Then
            If Cmd_Past(DG, False) Then SumNumbers()
            'Delete
        ElseIf e.KeyCode = Keys.F8 Then
            ' F8 deletes the current row and recomputes the totals at once.
            DG.Rows.RemoveAt(DG.CurrentRow.Index) : SumNumbers()
        ElseIf e.KeyCode = Keys.Enter Then
            ' SuppressKeyPress stops the grid's own move down, so CCell decides the next cell. For
            ' example, if CCell returns 4, the cursor goes to column 4 of the same row. A return
            ' of -1 means no further column, so the cursor goes to the next row at CCell(DG, -1).
            e.SuppressKeyPress = True
            i = CCell(DG, DG.CurrentCell.ColumnIndex)
            If i = -1 Then
                ' Columns 0 and 1 are captured before moving, so that an empty new row takes them
                ' over. Column 1 is copied only when Users_Group is not empty.
                gStr = DG.Item(0, DG.CurrentRow.Index).Value
                gStr1 = DG.Item(1, DG.CurrentRow.Index).Value
                DG.CurrentCell = DG.Rows.Item(DG.CurrentRow.Index + 1).Cells(CCell(DG, -1))
                If DG.Item(0, DG.CurrentRow.Index).Value = "" Then DG.Item(0, DG.CurrentRow.Index).Value = gStr
                If DG.Item(1, DG.CurrentRow.Index).Value = "" And Users_Group <> "" Then DG.Item(1, DG.CurrentRow.Index).Value = gStr1
            Else
                DG.CurrentCell = DG.Rows.Item(DG.CurrentRow.Index).Cells(i)
            End If
            ' Processes pending window messages, such as repainting the moved selection, before
            ' the handler returns.
            Application.DoEvents()
        End If
    End Sub

    ''' <summary>
    ''' Mirrors the F4 branches of DG_KeyDown without a key test. There is no On Error Resume Next
    ''' here, so an error in a lookup is raised to the caller.
    ''' </summary>
    Private Sub DG_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG.CellDoubleClick
        If DG.CurrentCell Is Nothing Then Exit Sub
        'Stock
        If DG.CurrentCell.ColumnIndex = 0 Then
            Read_Stock(ACombo1)
            Activation_Item(1)
            ACombo1.Text = DG.Item(0, DG.CurrentRow.Index).Value
            'StockGroup
        ElseIf DG.CurrentCell.ColumnIndex = 1 Then
            Read_SGroup(ACombo1)
            Activation_Item(1)
            ACombo1.Text = DG.Item(1, DG.CurrentRow.Index).Value
            'Fill_A
        ElseIf DG.CurrentCell.ColumnIndex = 2 Then
            Activation_FrmAL6(DG.Item(2, DG.CurrentRow.Index).Value, "", DG.Item(1, DG.CurrentRow.Index).Value, 0)
            'Fill_Name
        ElseIf DG.CurrentCell.ColumnIndex = 3 Then
            Activation_FrmAL6("", DG.Item(3, DG.CurrentRow.Index).Value, DG.Item(1, DG.CurrentRow.Index).Value, 0)
        ElseIf DG.CurrentCell.ColumnIndex = 4 Then
            Activation_FrmAL6("", "", DG.Item(1, DG.CurrentRow.Index).Value, 0)
            'Number_S
        ElseIf DG.CurrentCell.ColumnIndex = 5 And Users_Check(11) Then
            Read_Serial(ACombo1, DG.Item(2, DG.CurrentRow.Index).Value)
            Activation_Item(1)
            ACombo1.Text = DG.Item(5, DG.CurrentRow.Index).Value
            'Mensure
        ElseIf DG.CurrentCell.ColumnIndex = 6 And Users_Check(11) Then
            Read_Text(ACombo1, "Stock_B", "Mensure")
            Activation_Item(1)
            ACombo1.Text = DG.Item(6, DG.CurrentRow.Index).Value
            'Color
        ElseIf DG.CurrentCell.ColumnIndex = 7 And Users_Check(11) Then
            Read_Text(ACombo1, "Stock_B", "Color")
            Activation_Item(1)
            ACombo1.Text = DG.Item(7, DG.CurrentRow.Index).Value
        ElseIf DG.CurrentCell.ColumnIndex = 5 And Not Users_Check(11) Then
            Read_Text(ACombo1, "Stock_B", "Mensure")
            Activation_Item(1)
            ACombo1.Text = DG.Item(5, DG.CurrentRow.Index).Value
            'Color
        ElseIf DG.CurrentCell.ColumnIndex = 6 And Not Users_Check(11) Then
            Read_Text(ACombo1, "Stock_B", "Color")
            Activation_Item(1)
            ACombo1.Text = DG.Item(6, DG.CurrentRow.Index).Value
            'Type2
        ElseIf DG.CurrentCell.ColumnIndex = 9 And Users_Check(11) Then
            Read_Type(ACombo1, DG.Item(2, DG.CurrentRow.Index).Value)
            Activation_Item(1)
            ACombo1.Text = DG.Item(9, DG.CurrentRow.Index).Value
            'F_Price
        ElseIf DG.Item(2, DG.CurrentRow.Index).Value <> "" And DG.CurrentCell.ColumnIndex = 12 Then
            Dim FRM As New FrmPriceE
            gStr = DG.Item(2, DG.CurrentRow.Index).Value
            gStr1 = DG.Item(9, DG.CurrentRow.Index).Value
            tCode = SCode.Text : tSolM = Val(SolM.Text) : tMoney = SMoney.Text
            If FRM.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
                DG.Item(12, DG.CurrentRow.Index).Value = Val(CutS(FRM.List1.Text))
                Sum_Qty(DG.CurrentCell.ColumnIndex, DG.CurrentRow.Index)
            End If
        End If
    End Sub

    ''' <summary>
    ''' While bDoNotEdit is set, any click first applies PSetCellValue to the stored LastCol and
    ''' LastRow position.
    ''' </summary>
    Private Sub DG_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG.CellClick
        If bDoNotEdit = True Then PSetCellValue(LastCol, LastRow)
    End Sub

    Private Sub DG_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DG.KeyPress
        If DG.CurrentCell Is Nothing Then Exit Sub
        ' Each typed character is handed to pEditGrid together with the current column and row.
        pEditGrid(e.KeyChar, DG.CurrentCell.ColumnIndex, DG.CurrentCell.RowIndex)
    End Sub

    Private Sub DG_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        ' Re-sets the same two colors on every formatting event, which gives rows alternating
        ' between turquoise and white.
        DG.DefaultCellStyle.BackColor = Color.PaleTurquoise
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub

    Private Sub DG_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DG.MouseDown
        On Error Resume Next
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim hit As System.Windows.Forms.DataGridView.HitTestInfo = DG.HitTest(e.X, e.Y)
            ' A right-click first moves the current cell to the clicked cell, so the menu and
            ' lookup act on that row. Header or empty-area hits have a negative index and leave
            ' the selection as it was.
            If hit.RowIndex >= 0 And hit.ColumnIndex >= 0 Then DG.CurrentCell = DG.Item(hit.ColumnIndex, hit.RowIndex)
        End If
        If DG.RowCount = 0 Then Exit Sub
        ' Rows without an item code in column 2 get no menu.
        If DG.Item(2, DG.CurrentRow.Index).Value = "" Then Exit Sub
        If e.Button = MouseButtons.Right Then
            ' Shows the item entries (Edit_E, Move_E, ToolStripMenuItem2) and hides the account
            ' entries that the label handlers show.
            ToolStripMenuItem2.Visible = True : ToolStripMenuItem1.Visible = False : ToolStripSeparator12.Visible = False
            Edit_E.Visible = True : Move_E.Visible = True
            EditAC.Visible = False : MoveAC.Visible = False
            PopMnu.Show(MousePosition.X, MousePosition.Y)
            ' ContextMenuStrip.Show does not block, so the lookup below runs while the menu is
            ' open. T_NumRec starts at 0 for each right-click.
            T_NumRec = 0
            'Read Records Check
            If DatabaseType = DBType.SqlServer Then
                ' Each provider runs the same parameterized Stock_A lookup by code. Appending ""
                ' turns an empty cell's Nothing into an empty string.
                GSQLCmd.CommandText = "SELECT * FROM [Stock_A] Where [Code] = @Code"
                GSQLCmd.Parameters.Clear() : GSQLCmd.Parameters.AddWithValue("@Code", DG.Item(2, DG.CurrentRow.Index).Value & "")
                GDR = GSQLCmd.ExecuteReader() : GDR.Read()
                ' T_NumRec only changes when the code is found. Otherwise it stays 0.
                If GDR.HasRows Then T_NumRec = GDR.Item("Number")
                GDR.Close() : GSQLCmd.Parameters.Clear()
            ElseIf DatabaseType = DBType.Access Then
                AccessCmd.CommandText = "SELECT * FROM [Stock_A] Where [Code] = ?"
                ' OleDb binds ? placeholders by position, so the parameter name has no effect
                ' here.
                AccessCmd.Parameters.Clear() : AccessCmd.Parameters.AddWithValue("@Code", DG.Item(2, DG.CurrentRow.Index).Value & "")
                AccessDR = AccessCmd.ExecuteReader() : AccessDR.Read()
                If AccessDR.HasRows Then T_NumRec = AccessDR.Item("Number")
                ' Closing the reader and clearing the parameters leaves the shared command ready
                ' for its next caller.
                AccessDR.Close() : AccessCmd.Parameters.Clear()
            ElseIf DatabaseType = DBType.MySQL Then
                MySQLCmd.CommandText = "SELECT * FROM Stock_A Where Code = @Code"
                MySQLCmd.Parameters.Clear() : MySQLCmd.Parameters.AddWithValue("@Code", DG.Item(2, DG.CurrentRow.Index).Value & "")
                MyDR = MySQLCmd.ExecuteReader() : MyDR.Read()
                If MyDR.HasRows Then T_NumRec = MyDR.Item("Number")
                MyDR.Close() : MySQLCmd.Parameters.Clear()
            End If
            ' The item's code and group stay in shared variables with T_NumRec for the menu action
            ' chosen next.
            tCode = DG.Item(2, DG.CurrentRow.Index).Value : tGroup = DG.Item(1, DG.CurrentRow.Index).Value
        End If
    End Sub

    Private Sub SName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles _
        Note.KeyPress, NumInv.KeyPress, SName.KeyPress, CCode.KeyPress, _
        Customer.KeyPress, RMoney.KeyPress, ACombo1.KeyPress, Text1.KeyPress, SalesMan.KeyPress
        ' Blocks the single quote in these text boxes.
        If e.KeyChar = "'" Then e.Handled = True
    End Sub

    Private Sub NumB_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles SCode.KeyPress
        ' SCode accepts only backspace (8), minus (45) and the digits 48 to 57; every other key is
        ' marked handled and dropped.
        If Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 45 Or (Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57) Then e.Handled = False Else e.Handled = True
    End Sub

    Private Sub SolM_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles SolM.KeyPress, SolH.KeyPress, Discount.KeyPress, PayTime.KeyPress
        ' Same filter as SCode plus the period (46), so these fields accept decimal values.
        If Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 45 Or Asc(e.KeyChar) = 46 Or (Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57) Then e.Handled = False Else e.Handled = True
    End Sub

    Private Sub Label11_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Label11.MouseDown
        ' Right-click on this label shows the account entries for the record in NumCode, and is
        ' ignored while NumCode is 0.
        If NumCode = 0 Then Exit Sub
        If e.Button = MouseButtons.Right Then
            EditAC.Visible = True : MoveAC.Visible = True : Edit_E.Visible = False
            Move_E.Visible = False : ToolStripMenuItem1.Visible = False
            ToolStripSeparator12.Visible = True : ToolStripMenuItem2.Visible = False
            PopMnu.Show(MousePosition.X, MousePosition.Y)
            T_NumRec = NumCode : tCode = SCode.Text
        End If
    End Sub

    Private Sub Label9_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Label9.MouseDown
        ' Same as Label11_MouseDown, but for the customer: it uses NCustomer and CCode.
        If NCustomer = 0 Then Exit Sub
        If e.Button = MouseButtons.Right Then
            EditAC.Visible = True : MoveAC.Visible = True : Edit_E.Visible = False
            Move_E.Visible = False : ToolStripMenuItem1.Visible = False
            ToolStripSeparator12.Visible = True : ToolStripMenuItem2.Visible = False
            PopMnu.Show(MousePosition.X, MousePosition.Y)
            T_NumRec = NCustomer : tCode = CCode.Text
        End If
    End Sub

    Private Sub EditAC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditAC.Click
        On Error Resume Next
        Dim FRM As New FrmANE1
        ' Sets the edit mode, save flag and search text for FrmANE1 before it opens.
        ' Users_Check(10) chooses a modeless Show over a modal ShowDialog, and the other menu
        ' handlers follow the same rule.
        New_Edit(1) = Users_EmpChk(12) : Is_Save(1) = False : GSearch(2) = ""
        If Users_Check(10) Then FRM.Show(Me) Else FRM.ShowDialog(Me)
    End Sub

    Private Sub MoveAC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveAC.Click
        Dim FRM As New FrmIAE2
        If Users_Check(10) Then FRM.Show(Me) Else FRM.ShowDialog(Me)
    End Sub

    Private Sub Edit_E_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Edit_E.Click
        On Error Resume Next
        Dim FRM As New FrmANE6
        ' Unlike EditAC, the edit mode here comes from Users_CheckL(12).
        Is_Save(3) = False : GSearch(1) = "" : New_Edit(3) = Users_CheckL(12)
        If Users_Check(10) Then FRM.Show(Me) Else FRM.ShowDialog(Me)
    End Sub

    Private Sub Move_E_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Move_E.Click
        Dim FRM As New FrmBAE44
        ' Clears the Mensure and Color filters so FrmBAE44 opens without them.
        tMensure = "" : tColor = ""
        If Users_Check(10) Then FRM.Show(Me) Else FRM.ShowDialog(Me)
    End Sub

    Private Sub Label40_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label40.Click
        If NumRec = 0 Then Exit Sub
        Dim FRM As New FrmSEE3
        ' Passes the invoice number and date with CardG_SP set to True, then waits on the modal
        ' dialog.
        tNumInv = NumRec : F_Date = SDate.Value : CardG_SP = True
        FRM.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' Fills Id_Number with the Number of every Stock_F row sharing NoInv, in Date then NumB order,
    ''' and selects the entry equal to NumRec. If no entry matches, Num stays 0 and the first entry
    ''' is selected. For example, if the list is 1203, 1207, 1211 and NumRec is 1207, then Num is 1
    ''' and ShowPosition shows "2  Of  3".
    ''' </summary>
    Private Sub FillDataSetAndView()
        On Error Resume Next
        Dim Num As Integer = 0
        If NumRec <> 0 Then
            ' Sorted is turned off so the list keeps the query's order.
            Id_Number.Sorted = False
            ' The query is built only when GSearch(3) is empty; otherwise the stored text is
            ' reused as it is.
            If GSearch(3) = "" Then
                ' Quotes in NoInv are escaped before it goes into the SQL:
                ' MySqlHelper.EscapeString for MySQL, doubled single quotes for the others.
                Dim InvText As String = If(DatabaseType = DBType.MySQL, MySqlHelper.EscapeString(NoInv & ""), (NoInv & "").Replace("'", "''"))
                GSearch(3) = "SELECT Number FROM Stock_F Where NoInv = '" & InvText & "'"
                ' Without permission 116, rows with SP set are left out. SQL Server compares
                ' against the text 'False', and the other providers use a boolean literal.
                If Not Users_CheckL(116) And DatabaseType = DBType.SqlServer Then GSearch(3) = GSearch(3) & " And SP = 'False'"
                If Not Users_CheckL(116) And DatabaseType <> DBType.SqlServer Then GSearch(3) = GSearch(3) & " And SP = False"
                GSearch(3) = GSearch(3) & " Order By Date, NumB"
            End If
            Read_To_DataSet(GSearch(3), "Stock_F", DS)
            For n As Integer = 0 To DS.Tables("Stock_F").Rows.Count - 1
                Id_Number.Items.Add(DS.Tables("Stock_F").Rows(n).Item("Number").ToString)
                If NumRec = DS.Tables("Stock_F").Rows(n).Item("Number").ToString Then Num = n
            Next
            ' The DataSet is cleared after the list is filled, so the next Read_To_DataSet starts
            ' empty.
            DS.Clear()
            Id_Number.SelectedIndex = Num
        Else
            ' With no saved record, the navigation panel is hidden and the grid moves up and grows
            ' by 25 pixels to fill the space.
            FlowLayoutPanel1.Visible = False : DG.Top = 179 : DG.Height = DG.Height + 25
        End If
    End Sub

    Private Sub ShowPosition()
        ' Shows the 1-based position, for example "1  Of  3" for index 0.
        SFindText.Text = Id_Number.SelectedIndex + 1 & "  Of  " & Id_Number.Items.Count
    End Sub

    Private Sub MoveFirst_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveFirst.Click
        If Id_Number.Items.Count = 0 Then Exit Sub
        Id_Number.SelectedIndex = 0 : ShowPosition()
        ' Each navigation button selects an entry, refreshes the position text, copies the
        ' selected number into NumRec and reloads through Fill_Card(True).
        NumRec = Id_Number.Text : Fill_Card(True)
    End Sub

    Private Sub MovePrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MovePrevious.Click
        ' The bound checks keep Previous and Next inside the list; First and Last only need a
        ' non-empty list.
        If Id_Number.SelectedIndex > 0 Then
            Id_Number.SelectedIndex = Id_Number.SelectedIndex - 1 : ShowPosition()
            NumRec = Id_Number.Text : Fill_Card(True)
        End If
    End Sub

    Private Sub MoveNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveNext.Click
        If Id_Number.SelectedIndex < Id_Number.Items.Count - 1 Then
            Id_Number.SelectedIndex = Id_Number.SelectedIndex + 1 : ShowPosition()
            NumRec = Id_Number.Text : Fill_Card(True)
        End If
    End Sub

    Private Sub MoveLast_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveLast.Click
        If Id_Number.Items.Count = 0 Then Exit Sub
        Id_Number.SelectedIndex = Id_Number.Items.Count - 1 : ShowPosition()
        NumRec = Id_Number.Text : Fill_Card(True)
    End Sub
End Class
