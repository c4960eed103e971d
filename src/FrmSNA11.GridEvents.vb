' Partial form class whose handlers turn key presses, clicks and right-clicks on DG into lookups,
' pick-list editing, row copy, cut, paste and delete, price selection and context menus, and whose
' key filters restrict what can be typed into the header text boxes. Handlers pass work on through
' shared globals (gStr, gStr1, tCode, tSolM, tMoney, T_NumRec, tGroup and the GSearch, New_Edit
' and Is_Save arrays), which must be set before the dialog or menu that follows is opened. The
' column index of the current cell selects the action, and Users_Check(11) shifts which columns 5
' to 7 mean. FillDataSetAndView builds and caches the query that fills Id_Number with record
' numbers, and ShowPosition reports the selected position in that list.
Partial Public Class FrmSNA11
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' F-keys and Enter act on the current cell. F4 uses the same column mapping as
    ''' DG_CellDoubleClick, so a change to one branch should be made in both handlers. Any error in
    ''' the handler is skipped by On Error Resume Next.
    ''' </summary>
    Private Sub DG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        On Error Resume Next
        If DG.RowCount <= 0 Then Exit Sub
        If e.KeyCode = Keys.F2 Then
            ' Chr(0) stands in for a typed character, so F2 enters the same pEditGrid path as
            ' DG_KeyPress but with no key to insert.
            pEditGrid(Chr(0), DG.CurrentCell.ColumnIndex, DG.CurrentCell.RowIndex)
        ElseIf e.KeyCode = Keys.F3 And DG.CurrentCell.RowIndex > 0 Then
            ' F3 copies the value from the row above in the same column. The RowIndex > 0 test
            ' stops it on the first row, which has no row above.
            DG.Item(DG.CurrentCell.ColumnIndex, DG.CurrentRow.Index).Value = DG.Item(DG.CurrentCell.ColumnIndex, DG.CurrentRow.Index - 1).Value
        ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 0 Then
            ' Columns 0 and 1 fill ACombo1 from a list, open it with Activation_Item(1), and then
            ' preset its text to the cell's current value, so the existing entry is selected
            ' first.
            Read_Stock(ACombo1)
            Activation_Item(1)
            ACombo1.Text = DG.Item(0, DG.CurrentRow.Index).Value
        ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 1 Then
            Read_SGroup(ACombo1)
            Activation_Item(1)
            ACombo1.Text = DG.Item(1, DG.CurrentRow.Index).Value
        ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 2 Then
            ' Columns 2, 3 and 4 open FrmAL6 with the column 2 value, the column 3 value or
            ' neither as the first two arguments. All three pass the column 1 value.
            Activation_FrmAL6(DG.Item(2, DG.CurrentRow.Index).Value, "", DG.Item(1, DG.CurrentRow.Index).Value, 0)
        ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 3 Then
            Activation_FrmAL6("", DG.Item(3, DG.CurrentRow.Index).Value, DG.Item(1, DG.CurrentRow.Index).Value, 0)
        ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 4 Then
            Activation_FrmAL6("", "", DG.Item(1, DG.CurrentRow.Index).Value, 0)
        ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 5 And Users_Check(11) = True Then
            Read_Serial(ACombo1, DG.Item(2, DG.CurrentRow.Index).Value)
            Activation_Item(1)
            ACombo1.Text = DG.Item(5, DG.CurrentRow.Index).Value
        ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 6 And Users_Check(11) = True Then
            Read_Text(ACombo1, "Stock_B", "Mensure")
            Activation_Item(1)
            ACombo1.Text = DG.Item(6, DG.CurrentRow.Index).Value
        ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 7 And Users_Check(11) = True Then
            Read_Text(ACombo1, "Stock_B", "Color")
            Activation_Item(1)
            ACombo1.Text = DG.Item(7, DG.CurrentRow.Index).Value
        ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 5 And Users_Check(11) = False Then
            Read_Text(ACombo1, "Stock_B", "Mensure")
            Activation_Item(1)
            ACombo1.Text = DG.Item(5, DG.CurrentRow.Index).Value
        ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 6 And Users_Check(11) = False Then
            Read_Text(ACombo1, "Stock_B", "Color")
            Activation_Item(1)
            ACombo1.Text = DG.Item(6, DG.CurrentRow.Index).Value
        ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 9 And Users_Check(11) = True Then
            ' Column 9 is only handled when Users_Check(11) is True. Its list is filtered by the
            ' code in column 2.
            Read_Type(ACombo1, DG.Item(2, DG.CurrentRow.Index).Value)
            Activation_Item(1)
            ACombo1.Text = DG.Item(9, DG.CurrentRow.Index).Value
        ElseIf e.KeyCode = Keys.F4 And DG.Item(2, DG.CurrentRow.Index).Value <> "" And DG.CurrentCell.ColumnIndex = 12 Then
            Dim FrmPriceA As New FrmPriceA
            gStr = DG.Item(2, DG.CurrentRow.Index).Value
            gStr1 = DG.Item(9, DG.CurrentRow.Index).Value
            tCode = SCode.Text
            tSolM = Val(SolM.Text)
            tMoney = SMoney.Text
            If FrmPriceA.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                ' Val keeps only the leading number of CutS's result. For example, "12.5 abc"
                ' gives 12.5, and text with no leading digits gives 0. Sum_Qty then recomputes for
                ' the changed cell.
                DG.Item(12, DG.CurrentRow.Index).Value = Val(CutS(FrmPriceA.List1.Text))
                Sum_Qty(DG.CurrentCell.ColumnIndex, DG.CurrentRow.Index)
            End If
            FrmPriceA.Dispose()
        ElseIf e.KeyCode = Keys.F5 Then
            Cmd_Copy(DG, SDate)
        ElseIf e.KeyCode = Keys.F6 Then
            ' Cmd_Cut and Cmd_Past return True only when the grid changed, and only then are
            ' totals 1 and 2 recomputed. Cmd_Copy changes nothing, so F5 does not re-sum.
            If Cmd_Cut(DG, SDate) = True Then
                SumNumbers(1, False)
                SumNumbers(2, False)
            End If
        ElseIf e.KeyCode = Keys.F7 Then
            If Cmd_Past(DG, False) = True Then
                SumNumbers(1, False)
                SumNumbers(2, False)
            End If
        ElseIf e.KeyCode = Keys.F8 Then
            ' F8 deletes the current row without asking, and both totals are recomputed at once so
            ' they never include the deleted row.
            DG.Rows.RemoveAt(DG.CurrentRow.Index)
            SumNumbers(1, False)
            SumNumbers(2, False)
        ElseIf e.KeyCode = Keys.Enter Then
            ' SuppressKeyPress stops the grid's own Enter handling, so the CCell result alone
            ' decides where the cursor goes.
            e.SuppressKeyPress = True
            i = CCell(DG, DG.CurrentCell.ColumnIndex)
            ' A result of -1 means the cursor wraps to the next row, at the column given by
            ' CCell(DG, -1). Columns 0 and 1 are saved first so that blank cells in the new row
            ' can inherit them.
            If i = -1 Then
                gStr = DG.Item(0, DG.CurrentRow.Index).Value
                gStr1 = DG.Item(1, DG.CurrentRow.Index).Value
                DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(CCell(DG, -1))
                If DG.Item(0, DG.CurrentRow.Index).Value = "" Then DG.Item(0, DG.CurrentRow.Index).Value = gStr
                ' Column 1 is only carried down when Users_Group is not empty. Column 0 is carried
                ' down whenever the new cell is blank.
                If DG.Item(1, DG.CurrentRow.Index).Value = "" And Users_Group <> "" Then DG.Item(1, DG.CurrentRow.Index).Value = gStr1
            Else
                ' Any other result moves the cursor within the same row to column i.
                DG.CurrentCell = DG.Rows(DG.CurrentRow.Index).Cells(i)
            End If
            Application.DoEvents()
        End If
    End Sub
    ''' <summary>
    ''' Double-clicking mirrors the F4 column mapping of DG_KeyDown, but without a key test. The
    ''' check for Nothing covers clicks that land when no cell is current.
    ''' </summary>
    Private Sub DG_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG.CellDoubleClick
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
        ElseIf DG.CurrentCell.ColumnIndex = 5 And Users_Check(11) = True Then
            Read_Serial(ACombo1, DG.Item(2, DG.CurrentRow.Index).Value)
            Activation_Item(1)
            ACombo1.Text = DG.Item(5, DG.CurrentRow.Index).Value
        ElseIf DG.CurrentCell.ColumnIndex = 6 And Users_Check(11) = True Then
            Read_Text(ACombo1, "Stock_B", "Mensure")
            Activation_Item(1)
            ACombo1.Text = DG.Item(6, DG.CurrentRow.Index).Value
        ElseIf DG.CurrentCell.ColumnIndex = 7 And Users_Check(11) = True Then
            Read_Text(ACombo1, "Stock_B", "Color")
            Activation_Item(1)
            ACombo1.Text = DG.Item(7, DG.CurrentRow.Index).Value
        ElseIf DG.CurrentCell.ColumnIndex = 5 And Users_Check(11) = False Then
            Read_Text(ACombo1, "Stock_B", "Mensure")
            Activation_Item(1)
            ACombo1.Text = DG.Item(5, DG.CurrentRow.Index).Value
        ElseIf DG.CurrentCell.ColumnIndex = 6 And Users_Check(11) = False Then
            Read_Text(ACombo1, "Stock_B", "Color")
            Activation_Item(1)
            ACombo1.Text = DG.Item(6, DG.CurrentRow.Index).Value
        ElseIf DG.CurrentCell.ColumnIndex = 9 And Users_Check(11) = True Then
            Read_Type(ACombo1, DG.Item(2, DG.CurrentRow.Index).Value)
            Activation_Item(1)
            ACombo1.Text = DG.Item(9, DG.CurrentRow.Index).Value
        ElseIf DG.Item(2, DG.CurrentRow.Index).Value <> "" And DG.CurrentCell.ColumnIndex = 12 Then
            Dim FrmPriceA As New FrmPriceA
            gStr = DG.Item(2, DG.CurrentRow.Index).Value
            gStr1 = DG.Item(9, DG.CurrentRow.Index).Value
            tCode = SCode.Text
            tSolM = Val(SolM.Text)
            tMoney = SMoney.Text
            ' On OK, column 12 receives the numeric part of the chosen list text, and Sum_Qty
            ' recomputes for that cell.
            If FrmPriceA.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                DG.Item(12, DG.CurrentRow.Index).Value = Val(CutS(FrmPriceA.List1.Text))
                Sum_Qty(DG.CurrentCell.ColumnIndex, DG.CurrentRow.Index)
            End If
        End If
    End Sub
    Private Sub DG_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG.CellClick
        ' While bDoNotEdit is set, any click first applies PSetCellValue to the last remembered
        ' column and row (LastCol, LastRow), not to the clicked cell.
        If bDoNotEdit Then
            PSetCellValue(LastCol, LastRow)
        End If
    End Sub
    Private Sub DG_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DG.KeyPress
        If DG.CurrentCell Is Nothing Then Exit Sub
        ' Every typed character goes to pEditGrid together with the current cell's position.
        ' Without a current cell nothing happens.
        pEditGrid(e.KeyChar, DG.CurrentCell.ColumnIndex, DG.CurrentCell.RowIndex)
    End Sub
    Private Sub DG_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        ' The styles are set again on every formatting event, and the effect is that rows
        ' alternate between cyan and white.
        DG.DefaultCellStyle.BackColor = Color.Cyan
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub
    Private Sub DG_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DG.MouseDown
        On Error Resume Next
        If DG.RowCount = 0 Then Exit Sub
        ' A right-click first makes the clicked cell current, so the row read below is the one
        ' under the mouse. Clicks outside any cell give negative indexes and leave the current
        ' cell unchanged.
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim Hit As DataGridView.HitTestInfo = DG.HitTest(e.X, e.Y)
            If Hit.RowIndex >= 0 And Hit.ColumnIndex >= 0 Then DG.CurrentCell = DG.Item(Hit.ColumnIndex, Hit.RowIndex)
        End If
        ' Rows with an empty column 2 get no menu, whichever button is pressed.
        If DG.Item(2, DG.CurrentRow.Index).Value = "" Then Exit Sub
        If e.Button = Windows.Forms.MouseButtons.Right Then
            ' The grid menu shows Edit_E and Move_E and hides the account items EditAC and MoveAC.
            ' The label handlers below set the reverse.
            ToolStripMenuItem2.Visible = True
            ToolStripMenuItem1.Visible = False
            ToolStripSeparator12.Visible = False
            Edit_E.Visible = True
            Move_E.Visible = True
            EditAC.Visible = False
            MoveAC.Visible = False
            PopMnu.Show(MousePosition.X, MousePosition.Y)
            ' T_NumRec is reset first, so a code with no Stock_A row leaves 0 rather than the
            ' previous record's number.
            T_NumRec = 0
            If DatabaseType = DBType.SqlServer Then
                ' All three provider branches run the same parameterised lookup on the code in
                ' column 2. Parameters are cleared before and after so that the shared command
                ' object carries nothing into its next use.
                GSQLCmd.CommandText = "SELECT * FROM [Stock_A] Where [Code] = @Code"
                GSQLCmd.Parameters.Clear()
                GSQLCmd.Parameters.AddWithValue("@Code", CStr(DG.Item(2, DG.CurrentRow.Index).Value))
                GDR = GSQLCmd.ExecuteReader()
                ' Read is called once, so when several rows share the code, only the first row's
                ' Number is used.
                GDR.Read()
                ' When no stock row matches the code, T_NumRec stays 0.
                If GDR.HasRows Then T_NumRec = GDR.Item("Number")
                GDR.Close()
                GSQLCmd.Parameters.Clear()
            ElseIf DatabaseType = DBType.Access Then
                AccessCmd.CommandText = "SELECT * FROM [Stock_A] Where [Code] = @Code"
                AccessCmd.Parameters.Clear()
                AccessCmd.Parameters.AddWithValue("@Code", CStr(DG.Item(2, DG.CurrentRow.Index).Value))
                AccessDR = AccessCmd.ExecuteReader()
                AccessDR.Read()
                If AccessDR.HasRows Then T_NumRec = AccessDR.Item("Number")
                AccessDR.Close()
                AccessCmd.Parameters.Clear()
            ElseIf DatabaseType = DBType.MySQL Then
                MySQLCmd.CommandText = "SELECT * FROM Stock_A Where Code = @Code"
                MySQLCmd.Parameters.Clear()
                MySQLCmd.Parameters.AddWithValue("@Code", CStr(DG.Item(2, DG.CurrentRow.Index).Value))
                MyDR = MySQLCmd.ExecuteReader()
                MyDR.Read()
                If MyDR.HasRows Then T_NumRec = MyDR.Item("Number")
                MyDR.Close()
                MySQLCmd.Parameters.Clear()
            End If
            ' tCode and tGroup take the code from column 2 and the value from column 1 for
            ' whichever menu item is chosen next.
            tCode = DG.Item(2, DG.CurrentRow.Index).Value
            tGroup = DG.Item(1, DG.CurrentRow.Index).Value
        End If
    End Sub
    Private Sub SName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles _
  Text1.KeyPress, ACombo1.KeyPress, NumInv.KeyPress, SName.KeyPress, Note.KeyPress, RMoney.KeyPress, NumOrder.KeyPress, _
  CCode.KeyPress, Customer.KeyPress, SalesMan.KeyPress
        ' An apostrophe is swallowed in all ten fields, so their text never contains one.
        If e.KeyChar = "'" Then e.Handled = True
    End Sub
    Private Sub NumB_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles SCode.KeyPress
        ' And binds tighter than Or, so the accepted characters are backspace (8), hyphen (45) or
        ' a digit 0 to 9 (48 to 57). A decimal point is rejected here.
        If Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 45 Or Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57 Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub
    Private Sub SolM_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles SolM.KeyPress, PayTime.KeyPress, Discount.KeyPress, _
    SolH.KeyPress, SolOther.KeyPress, SolD.KeyPress
        ' Same filter as NumB_KeyPress, but a period (46) is also allowed. For example, "-12.5"
        ' can be typed, while "1,5" loses its comma.
        If Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 45 Or Asc(e.KeyChar) = 46 Or Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57 Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    Private Sub Label11_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Label11.MouseDown
        ' The account menu is only offered when NumCode is non-zero. T_NumRec and tCode then take
        ' the header's number and the text of SCode.
        If NumCode = 0 Then Exit Sub
        If e.Button = Windows.Forms.MouseButtons.Right Then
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
    Private Sub Label9_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Label9.MouseDown
        ' Same as Label11_MouseDown, but for NCustomer and CCode.
        If NCustomer = 0 Then Exit Sub
        If e.Button = Windows.Forms.MouseButtons.Right Then
            EditAC.Visible = True
            MoveAC.Visible = True
            Edit_E.Visible = False
            Move_E.Visible = False
            ToolStripMenuItem1.Visible = False
            ToolStripSeparator12.Visible = True
            ToolStripMenuItem2.Visible = False
            PopMnu.Show(MousePosition.X, MousePosition.Y)
            T_NumRec = NCustomer
            tCode = CCode.Text
        End If
    End Sub
    Private Sub EditAC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditAC.Click
        On Error Resume Next
        Dim FrmANA2 As New FrmANA2
        ' New_Edit(1), Is_Save(1) and GSearch(2) are set before FrmANA2 opens. Users_Check(10)
        ' chooses between a modeless window owned by this form and a modal dialog.
        New_Edit(1) = Users_EmpChk(12)
        Is_Save(1) = False
        GSearch(2) = ""
        If Users_Check(10) Then
            FrmANA2.Show(Me)
        Else
            FrmANA2.ShowDialog(Me)
        End If
    End Sub
    Private Sub MoveAC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveAC.Click
        Dim FrmIAA2 As New FrmIAA2
        If Users_Check(10) Then
            FrmIAA2.Show(Me)
        Else
            FrmIAA2.ShowDialog(Me)
        End If
    End Sub
    Private Sub Edit_E_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Edit_E.Click
        On Error Resume Next
        Dim FrmANA6 As New FrmANA6
        ' Slot 3 of Is_Save and New_Edit and slot 1 of GSearch are set up here, before FrmANA6
        ' opens, in the same modeless or modal way.
        Is_Save(3) = False
        GSearch(1) = ""
        New_Edit(3) = Users_CheckL(12)
        If Users_Check(10) Then
            FrmANA6.Show(Me)
        Else
            FrmANA6.ShowDialog(Me)
        End If
    End Sub
    Private Sub Move_E_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Move_E.Click
        Dim FrmBAA44 As New FrmBAA44
        ' tMensure and tColor are cleared before FrmBAA44 opens.
        tMensure = ""
        tColor = ""
        If Users_Check(10) Then
            FrmBAA44.Show(Me)
        Else
            FrmBAA44.ShowDialog(Me)
        End If
    End Sub
    Private Sub Label21_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label21.Click
        On Error Resume Next
        ' Nothing is printed for an unsaved document (NumRec = 0).
        If NumRec = 0 Then Exit Sub
        Read_To_DataSet("SELECT * FROM Stock_F Where [Number] = " & NumRec, "Stock_F", DS)
        ' Only entries of Type 0 for this document are loaded, and those whose E_Maden plus E_Daen
        ' is 0 are left out. The rest are ordered by E_Date, then Number.
        Read_To_DataSet("SELECT * FROM ACC_D_E Where [Type] = 0 And [NumDoc] = " & NumRec & " And (E_Maden + E_Daen) <> 0 Order By E_Date, [Number]", "ACC_D_E", DS)
        ' Under On Error Resume Next, a failed load shows its message, and DS is cleared so no
        ' partial data stays for the next use.
        If Err.Number <> 0 Then MsgBox(Err.Description) : DS.Clear() : Exit Sub
        Print_Crystal(DS, 55, True)
        ' DS is cleared after printing, so the next Read_To_DataSet starts from empty tables.
        DS.Clear()
    End Sub
    Private Sub Label40_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label40.Click
        If NumRec = 0 Then Exit Sub
        Dim FrmSEA3 As New FrmSEA3
        ' tNumInv, F_Date and CardG_SP = True are set before the modal FrmSEA3 opens.
        tNumInv = NumRec
        F_Date = SDate.Value
        CardG_SP = True
        FrmSEA3.ShowDialog(Me)
    End Sub
    Private Sub FillDataSetAndView()
        On Error Resume Next
        Dim Index As Integer = 0
        If NumRec <> 0 Then
            ' Sorting is turned off so that the item positions follow the query order. This lets
            ' Index, taken from row j, select the matching item.
            Id_Number.Sorted = False
            ' The query is built only when GSearch(3) is empty, so a query set elsewhere, or built
            ' on an earlier call, is reused as it stands.
            If GSearch(3) = "" Then
                ' Single quotes in NoInv are doubled so the value stays inside its SQL string
                ' literal.
                GSearch(3) = "SELECT Number FROM Stock_F Where NoInv = '" & Replace(NoInv, "'", "''") & "'"
                ' SQL Server compares SP and Send with quoted 'True' and 'False', while the other
                ' databases use the bare boolean keywords. Permissions 66, 67 and 68 each add a
                ' filter only when they are False.
                If Users_CheckL(66) = False And DatabaseType = DBType.SqlServer Then GSearch(3) = GSearch(3) & " And SP = 'False'"
                If Users_CheckL(66) = False And DatabaseType <> DBType.SqlServer Then GSearch(3) = GSearch(3) & " And SP = False"
                If Users_CheckL(67) = False And DatabaseType = DBType.SqlServer Then GSearch(3) = GSearch(3) & " And Send = 'False'"
                If Users_CheckL(67) = False And DatabaseType <> DBType.SqlServer Then GSearch(3) = GSearch(3) & " And Send = False"
                If Users_CheckL(68) = False And DatabaseType = DBType.SqlServer Then GSearch(3) = GSearch(3) & " And Send = 'True'"
                If Users_CheckL(68) = False And DatabaseType <> DBType.SqlServer Then GSearch(3) = GSearch(3) & " And Send = True"
                GSearch(3) = GSearch(3) & " Order By Date, NumB"
            End If
            Read_To_DataSet(GSearch(3), "Stock_F", DS)
            For j As Integer = 0 To DS.Tables("Stock_F").Rows.Count - 1
                Id_Number.Items.Add(DS.Tables("Stock_F").Rows(j).Item("Number").ToString)
                ' Index stays 0 when NumRec is not in the results, so the first item is selected.
                If NumRec = (DS.Tables("Stock_F").Rows(j).Item("Number").ToString) Then Index = j
            Next
            DS.Clear()
            Id_Number.SelectedIndex = Index
        Else
            ' With no current record the panel is hidden, DG moves up to 179, and its height grows
            ' by 25.
            FlowLayoutPanel1.Visible = False
            DG.Top = 179
            DG.Height = DG.Height + 25
        End If
    End Sub
    Private Sub ShowPosition()
        ' The position is shown one-based. For example, SelectedIndex 2 with 5 items gives "3  Of
        ' 5", and no selection (-1) gives "0  Of  5".
        SFindText.Text = Id_Number.SelectedIndex + 1 & "  Of  " & Id_Number.Items.Count
    End Sub
End Class
