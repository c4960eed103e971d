' Handles the input and navigation events of the FrmSNE16 form's item grid DG and the fields
' around it. Keystrokes and double-clicks on DG are routed by column to picker lists in ACombo1,
' to lookup forms or to the FrmPriceE price dialog. Edits flow back into grid cells and are
' followed by Sum_Qty or SumNumbers to refresh the totals. Right-clicks on the grid or on Label11
' choose which context-menu entries show, and they set the shared values T_NumRec, tCode and
' tGroup before an entry is chosen. A list of record numbers in Id_Number, loaded by
' FillDataSetAndView, drives first, previous, next and last navigation through Fill_Card.
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient
Imports System.Drawing.Printing

Partial Public Class FrmSNE16
    Inherits System.Windows.Forms.Form

    Private Sub DG_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        ' A failing statement is skipped and the handler carries on with the next one.
        On Error Resume Next
        If DG.RowCount <= 0 Then Exit Sub
        ' F2 passes Chr(0) in place of a typed character to the same routine that DG_KeyPress
        ' calls.
        If e.KeyCode = Keys.F2 Then
            pEditGrid(Chr(0), DG.CurrentCell.ColumnIndex, DG.CurrentCell.RowIndex)
        ElseIf e.KeyCode = Keys.F3 And DG.CurrentCell.RowIndex > 0 Then
            DG.Item(DG.CurrentCell.ColumnIndex, DG.CurrentRow.Index).Value = DG.Item(DG.CurrentCell.ColumnIndex, DG.CurrentRow.Index - 1).Value
        ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 0 Then
            Read_Stock(ACombo1)
            Activation_Item(1)
            ACombo1.Text = DG.Item(0, DG.CurrentRow.Index).Value
        ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 1 Then
            Read_SGroup(ACombo1)
            Activation_Item(1)
            ACombo1.Text = DG.Item(1, DG.CurrentRow.Index).Value
        ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 2 Then
            Activation_FrmAL6(DG.Item(2, DG.CurrentRow.Index).Value, "", DG.Item(1, DG.CurrentRow.Index).Value, 0)
        ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 3 Then
            Activation_FrmAL6("", DG.Item(3, DG.CurrentRow.Index).Value, DG.Item(1, DG.CurrentRow.Index).Value, 0)
        ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 4 Then
            Activation_FrmAL6("", "", DG.Item(1, DG.CurrentRow.Index).Value, 0)
        ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 6 And Users_Check(11) Then
            Read_Text(ACombo1, "Stock_B", "Mensure")
            Activation_Item(1.5)
            ACombo1.Text = DG.Item(6, DG.CurrentRow.Index).Value
        ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 7 And Users_Check(11) Then
            Read_Text(ACombo1, "Stock_B", "Color")
            Activation_Item(1.5)
            ACombo1.Text = DG.Item(7, DG.CurrentRow.Index).Value
        ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 5 And Not Users_Check(11) Then
            Read_Text(ACombo1, "Stock_B", "Mensure")
            Activation_Item(1.5)
            ACombo1.Text = DG.Item(5, DG.CurrentRow.Index).Value
        ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 6 And Not Users_Check(11) Then
            Read_Text(ACombo1, "Stock_B", "Color")
            Activation_Item(1.5)
            ACombo1.Text = DG.Item(6, DG.CurrentRow.Index).Value
        ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 9 And Users_Check(11) Then
            ' The type list is read for the row's code in column 2.
            Read_Type(ACombo1, DG.Item(2, DG.CurrentRow.Index).Value)
            Activation_Item(1.5)
            ACombo1.Text = DG.Item(9, DG.CurrentRow.Index).Value
        ElseIf e.KeyCode = Keys.F4 And DG.Item(2, DG.CurrentRow.Index).Value <> "" _
        And DG.CurrentCell.ColumnIndex = 12 Then
            Dim FrmE As New FrmPriceE()
            gStr = DG.Item(2, DG.CurrentRow.Index).Value
            gStr1 = DG.Item(9, DG.CurrentRow.Index).Value
            tCode = SCode.Text
            tSolM = Val(SolM.Text)
            tMoney = SMoney.Text
            If FrmE.ShowDialog(Me) = DialogResult.OK Then
                ' Only an OK result writes back. The chosen List1 text goes through CutS and Val
                ' into column 12, and then Sum_Qty recalculates from that cell's position.
                DG.Item(12, DG.CurrentRow.Index).Value = Val(CutS(FrmE.List1.Text))
                Sum_Qty(DG.CurrentCell.ColumnIndex, DG.CurrentRow.Index)
            End If
        ElseIf e.KeyCode = Keys.F5 Then
            ' F5 to F7 hand off to the shared copy, cut and paste helpers. Totals are recomputed
            ' only when cut or paste reports success.
            Cmd_Copy(DG, SDate)
        ElseIf e.KeyCode = Keys.F6 Then
            If Cmd_Cut(DG, SDate) Then SumNumbers()
        ElseIf e.KeyCode = Keys.F7 Then
            If Cmd_Past(DG, False) Then SumNumbers()
        ElseIf e.KeyCode = Keys.F8 Then
            ' F8 deletes the current row outright and then recomputes the totals.
            DG.Rows.RemoveAt(DG.CurrentRow.Index)
            SumNumbers()
        ElseIf e.KeyCode = Keys.Enter Then
            ' Enter is swallowed so the grid does not make its own move. CCell gives the next
            ' column to visit, or -1 when the row is finished.
            e.SuppressKeyPress = True
            i = CCell(DG, DG.CurrentCell.ColumnIndex)
            If i = -1 Then
                gStr = DG.Item(0, DG.CurrentRow.Index).Value
                gStr1 = DG.Item(1, DG.CurrentRow.Index).Value
                ' At the end of a row the cursor drops to the next row, at the column CCell
                ' returns for -1. An empty column 0 inherits the previous row's value, and column
                ' 1 is carried over only when Users_Group is not empty.
                DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(CCell(DG, -1))
                If DG.Item(0, DG.CurrentRow.Index).Value = "" Then DG.Item(0, DG.CurrentRow.Index).Value = gStr
                If DG.Item(1, DG.CurrentRow.Index).Value = "" And Users_Group <> "" Then DG.Item(1, DG.CurrentRow.Index).Value = gStr1
            Else
                DG.CurrentCell = DG.Rows(DG.CurrentRow.Index).Cells(i)
            End If
            ' Lets pending window messages run before the handler returns.
            Application.DoEvents()
        End If
    End Sub

    ''' <summary>
    ''' Repeats the F4 column routing of DG_KeyDown for a double-click, with the same layouts, the
    ''' same Users_Check(11) switch and the same price-dialog condition. A change to one list of
    ''' branches usually needs the same change in the other.
    ''' </summary>
    Private Sub DG_CellDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG.CellDoubleClick
        If DG.CurrentCell Is Nothing Then Exit Sub
        If DG.CurrentCell.ColumnIndex = 0 Then
            Read_Stock(ACombo1)
            Activation_Item(1)
            ACombo1.Text = DG.Item(0, DG.CurrentRow.Index).Value
        ElseIf DG.CurrentCell.ColumnIndex = 1 Then
            Read_SGroup(ACombo1)
            Activation_Item(1)
            ACombo1.Text = DG.Item(1, DG.CurrentRow.Index).Value
        ElseIf DG.CurrentCell.ColumnIndex = 2 Then
            Activation_FrmAL6(DG.Item(2, DG.CurrentRow.Index).Value, "", DG.Item(1, DG.CurrentRow.Index).Value, 0)
        ElseIf DG.CurrentCell.ColumnIndex = 3 Then
            Activation_FrmAL6("", DG.Item(3, DG.CurrentRow.Index).Value, DG.Item(1, DG.CurrentRow.Index).Value, 0)
        ElseIf DG.CurrentCell.ColumnIndex = 4 Then
            Activation_FrmAL6("", "", DG.Item(1, DG.CurrentRow.Index).Value, 0)
        ElseIf DG.CurrentCell.ColumnIndex = 6 And Users_Check(11) Then
            Read_Text(ACombo1, "Stock_B", "Mensure")
            Activation_Item(1.5)
            ACombo1.Text = DG.Item(6, DG.CurrentRow.Index).Value
        ElseIf DG.CurrentCell.ColumnIndex = 7 And Users_Check(11) Then
            Read_Text(ACombo1, "Stock_B", "Color")
            Activation_Item(1.5)
            ACombo1.Text = DG.Item(7, DG.CurrentRow.Index).Value
        ElseIf DG.CurrentCell.ColumnIndex = 5 And Not Users_Check(11) Then
            Read_Text(ACombo1, "Stock_B", "Mensure")
            Activation_Item(1.5)
            ACombo1.Text = DG.Item(5, DG.CurrentRow.Index).Value
        ElseIf DG.CurrentCell.ColumnIndex = 6 And Not Users_Check(11) Then
            Read_Text(ACombo1, "Stock_B", "Color")
            Activation_Item(1.5)
            ACombo1.Text = DG.Item(6, DG.CurrentRow.Index).Value
        ElseIf DG.CurrentCell.ColumnIndex = 9 And Users_Check(11) Then
            Read_Type(ACombo1, DG.Item(2, DG.CurrentRow.Index).Value)
            Activation_Item(1.5)
            ACombo1.Text = DG.Item(9, DG.CurrentRow.Index).Value
        ElseIf DG.Item(2, DG.CurrentRow.Index).Value <> "" _
        And DG.CurrentCell.ColumnIndex = 12 Then
            Dim FrmE As New FrmPriceE()
            gStr = DG.Item(2, DG.CurrentRow.Index).Value
            gStr1 = DG.Item(9, DG.CurrentRow.Index).Value
            tCode = SCode.Text
            tSolM = Val(SolM.Text)
            tMoney = SMoney.Text
            If FrmE.ShowDialog(Me) = DialogResult.OK Then
                DG.Item(12, DG.CurrentRow.Index).Value = Val(CutS(FrmE.List1.Text))
                Sum_Qty(DG.CurrentCell.ColumnIndex, DG.CurrentRow.Index)
            End If
        End If
    End Sub

    Private Sub DG_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG.CellClick
        ' While bDoNotEdit is set, a click hands the stored position LastCol, LastRow to
        ' PSetCellValue.
        If bDoNotEdit Then PSetCellValue(LastCol, LastRow)
    End Sub

    Private Sub DG_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DG.KeyPress
        If DG.CurrentCell Is Nothing Then Exit Sub
        ' Every typed character goes to pEditGrid together with the current cell's column and row.
        pEditGrid(e.KeyChar, DG.CurrentCell.ColumnIndex, DG.CurrentCell.RowIndex)
    End Sub

    Private Sub DG_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        ' These grid-wide colors give alternating turquoise and white rows. They are reassigned on
        ' every formatting event, and that event fires for each cell.
        DG.DefaultCellStyle.BackColor = Color.PaleTurquoise
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub

    Private Sub DG_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DG.MouseDown
        On Error Resume Next
        If DG.RowCount = 0 Then Exit Sub
        ' HitTest returns -1 indices over headers and empty space, so only a right-click on a real
        ' cell moves the current cell there. A left-click keeps the grid's own selection.
        Dim Hti As System.Windows.Forms.DataGridView.HitTestInfo = DG.HitTest(e.X, e.Y)
        If e.Button = MouseButtons.Right AndAlso Hti.RowIndex >= 0 AndAlso Hti.ColumnIndex >= 0 Then DG.CurrentCell = DG.Item(Hti.ColumnIndex, Hti.RowIndex)
        ' Rows without a code in column 2 get no menu.
        If DG.Item(2, DG.CurrentRow.Index).Value = "" Then Exit Sub
        If e.Button = MouseButtons.Right Then
            ' The item entries are shown and the account entries EditAC and MoveAC are hidden, the
            ' reverse of Label11_MouseDown.
            ToolStripMenuItem2.Visible = True
            ToolStripMenuItem1.Visible = False
            ToolStripSeparator12.Visible = False
            Edit_E.Visible = True
            Move_E.Visible = True
            EditAC.Visible = False
            MoveAC.Visible = False
            PopMnu.Show(MousePosition.X, MousePosition.Y)
            ' T_NumRec is reset first so that a code with no Stock_A row does not keep the
            ' previous item's number. The same parameterized lookup then runs against whichever
            ' database type is active.
            T_NumRec = 0
            If MdlConnection.DatabaseType = DBType.SqlServer Then
                GSQLCmd.CommandText = "SELECT * FROM [Stock_A] Where [Code] = @Code"
                GSQLCmd.Parameters.Clear()
                GSQLCmd.Parameters.AddWithValue("@Code", DG.Item(2, DG.CurrentRow.Index).Value.ToString())
                GDR = GSQLCmd.ExecuteReader()
                GDR.Read()
                ' If no item has this code, T_NumRec stays 0.
                If GDR.HasRows Then T_NumRec = GDR("Number")
                GDR.Close()
                GSQLCmd.Parameters.Clear()
            ElseIf MdlConnection.DatabaseType = DBType.Access Then
                AccessCmd.CommandText = "SELECT * FROM [Stock_A] Where [Code] = @Code"
                AccessCmd.Parameters.Clear()
                AccessCmd.Parameters.AddWithValue("@Code", DG.Item(2, DG.CurrentRow.Index).Value.ToString())
                AccessDR = AccessCmd.ExecuteReader()
                AccessDR.Read()
                If AccessDR.HasRows Then T_NumRec = AccessDR("Number")
                AccessDR.Close()
                AccessCmd.Parameters.Clear()
            ElseIf MdlConnection.DatabaseType = DBType.MySQL Then
                MySQLCmd.CommandText = "SELECT * FROM Stock_A Where Code = @Code"
                MySQLCmd.Parameters.Clear()
                MySQLCmd.Parameters.AddWithValue("@Code", DG.Item(2, DG.CurrentRow.Index).Value.ToString())
                MyDR = MySQLCmd.ExecuteReader()
                MyDR.Read()
                If MyDR.HasRows Then T_NumRec = MyDR("Number")
                MyDR.Close()
                MySQLCmd.Parameters.Clear()
            End If
            ' tCode and tGroup keep the right-clicked row's code and group for the menu actions.
            tCode = DG.Item(2, DG.CurrentRow.Index).Value
            tGroup = DG.Item(1, DG.CurrentRow.Index).Value
        End If
    End Sub

    Private Sub SName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles _
    SName.KeyPress, Customer.KeyPress, SalesMan.KeyPress, Note.KeyPress, RMoney.KeyPress, NumInv.KeyPress, ACombo1.KeyPress, Text1.KeyPress
        ' Swallows the apostrophe key in these text boxes, so text typed into them never holds a
        ' single quote.
        If e.KeyChar = "'" Then e.Handled = True
    End Sub

    Private Sub NumB_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles SCode.KeyPress
        ' Allows backspace (8), minus (45) and the digits 0 to 9 (48 to 57). Any other key is
        ' discarded.
        If Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 45 Or (Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    Private Sub SolM_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles SolM.KeyPress, Discount.KeyPress, SolH.KeyPress, PayTime.KeyPress
        ' Uses the same filter as NumB_KeyPress plus the period (46), so these fields can take
        ' input such as -12.5.
        If Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 45 Or Asc(e.KeyChar) = 46 Or (Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    Private Sub Label11_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Label11.MouseDown
        ' With a zero NumCode there is no account to act on, so no menu appears.
        If NumCode = 0 Then Exit Sub
        If e.Button = MouseButtons.Right Then
            ' Shows the account entries and hides the item entries. It then sets T_NumRec and
            ' tCode from the account fields rather than from a grid row.
            EditAC.Visible = True
            MoveAC.Visible = True
            Edit_E.Visible = False
            Move_E.Visible = False
            ToolStripMenuItem1.Visible = False
            ToolStripSeparator12.Visible = True
            ToolStripMenuItem2.Visible = False
            PopMnu.Show(MousePosition.X, MousePosition.Y)
            T_NumRec = NumCode
            tCode = SCode.Text
        End If
    End Sub

    Private Sub EditAC_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EditAC.Click
        On Error Resume Next
        Dim Frm As New FrmANE1()
        ' Slot 0 of New_Edit, Is_Save and GSearch is prepared before FrmANE1 opens.
        ' Users_Check(10) chooses a modeless window over a modal dialog.
        New_Edit(0) = Users_CheckL(2)
        Is_Save(0) = False
        GSearch(0) = ""
        If Users_Check(10) Then
            Frm.Show(Me)
        Else
            Frm.ShowDialog(Me)
        End If
    End Sub

    Private Sub MoveAC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveAC.Click
        Dim Frm As New FrmIAE1()
        If Users_Check(10) Then
            Frm.Show(Me)
        Else
            Frm.ShowDialog(Me)
        End If
    End Sub

    Private Sub Edit_E_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Edit_E.Click
        On Error Resume Next
        Dim Frm As New FrmANE6()
        ' Uses slot 3 of Is_Save and New_Edit and slot 1 of GSearch, with permission 12 feeding
        ' New_Edit.
        Is_Save(3) = False
        GSearch(1) = ""
        New_Edit(3) = Users_CheckL(12)
        If Users_Check(10) Then
            Frm.Show(Me)
        Else
            Frm.ShowDialog(Me)
        End If
    End Sub

    Private Sub Move_E_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Move_E.Click
        Dim Frm As New FrmBAE44()
        ' Measure and color are cleared, so no values from an earlier action remain in them when
        ' FrmBAE44 opens.
        tMensure = ""
        tColor = ""
        If Users_Check(10) Then
            Frm.Show(Me)
        Else
            Frm.ShowDialog(Me)
        End If
    End Sub

    Private Sub Label40_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label40.Click
        ' A nonzero NumRec counts as True, so the dialog opens only for a numbered record. The
        ' invoice number, the date and CardG_SP are set first.
        If NumRec Then
            Dim Frm As New FrmSEE3()
            tNumInv = NumRec
            F_Date = SDate.Value
            CardG_SP = True
            Frm.ShowDialog(Me)
        End If
    End Sub

    Private Sub FillDataSetAndView()
        On Error Resume Next
        Dim SelIndex As Integer = 0
        ' With no record there is nothing to navigate. The navigation panel is hidden, and the
        ' grid moves up to 179 and grows by 25 to use the freed space.
        If NumRec = 0 Then
            FlowLayoutPanel1.Visible = False
            DG.Top = 179
            DG.Height = DG.Height + 25
            Exit Sub
        End If
        ' Sorting stays off so that each list index matches the query's Date, NumB order, which
        ' the move buttons step through.
        Id_Number.Sorted = False
        ' The query is built only when GSearch(3) is empty, so a query stored there earlier is
        ' reused as it is. Quotes in NoInv are doubled.
        If GSearch(3) = "" Then
            GSearch(3) = "SELECT Number FROM Stock_F Where NoInv = '" & Replace(NoInv, "'", "''") & "'"
            ' Unless Users_CheckL(116) is set, rows with SP set are excluded. SQL Server gets the
            ' quoted string 'False', and the other databases get the bare keyword False.
            If Not Users_CheckL(116) And MdlConnection.DatabaseType = DBType.SqlServer Then GSearch(3) = GSearch(3) & " And SP = 'False'"
            If Not Users_CheckL(116) And MdlConnection.DatabaseType <> DBType.SqlServer Then GSearch(3) = GSearch(3) & " And SP = False"
            GSearch(3) = GSearch(3) & " Order By Date, NumB"
        End If
        Read_To_DataSet(GSearch(3), "Stock_F", DS)
        ' Every returned number is added as a string, and SelIndex records the position of the row
        ' equal to NumRec. For numbers 15, 22 and 31 with NumRec 22, SelIndex ends at 1. With no
        ' match it stays 0, the first row.
        For counter = 0 To DS.Tables("Stock_F").Rows.Count - 1
            Id_Number.Items.AddRange(New Object() {DS.Tables("Stock_F").Rows(counter).Item("Number").ToString})
            If NumRec = DS.Tables("Stock_F").Rows(counter).Item("Number").ToString Then SelIndex = counter
        Next counter
        ' The data set holds no rows once the list has been filled.
        DS.Clear()
        Id_Number.SelectedIndex = SelIndex
    End Sub

    Private Sub ShowPosition()
        ' Index 1 in a list of 3 displays as "2  Of  3".
        SFindText.Text = Id_Number.SelectedIndex + 1 & "  Of  " & Id_Number.Items.Count
    End Sub

    Private Sub MoveFirst_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveFirst.Click
        ' Each move button follows the same order: change the selection, refresh the position
        ' text, take NumRec from the selected number and reload with Fill_Card(True).
        If Id_Number.Items.Count = 0 Then Exit Sub
        Id_Number.SelectedIndex = 0
        ShowPosition()
        NumRec = Id_Number.Text
        Fill_Card(True)
    End Sub

    Private Sub MovePrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MovePrevious.Click
        ' The <= 0 test also covers -1, when nothing is selected.
        If Id_Number.SelectedIndex <= 0 Then Exit Sub
        Id_Number.SelectedIndex = Id_Number.SelectedIndex - 1
        ShowPosition()
        NumRec = Id_Number.Text
        Fill_Card(True)
    End Sub

    Private Sub MoveNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveNext.Click
        ' On an empty list Count - 1 is -1 and SelectedIndex is -1, so this test also stops the
        ' move.
        If Id_Number.SelectedIndex >= Id_Number.Items.Count - 1 Then Exit Sub
        Id_Number.SelectedIndex = Id_Number.SelectedIndex + 1
        ShowPosition()
        NumRec = Id_Number.Text
        Fill_Card(True)
    End Sub

    Private Sub MoveLast_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveLast.Click
        If Id_Number.Items.Count = 0 Then Exit Sub
        Id_Number.SelectedIndex = Id_Number.Items.Count - 1
        ShowPosition()
        NumRec = Id_Number.Text
        Fill_Card(True)
    End Sub

End Class
