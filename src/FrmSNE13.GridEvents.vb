' Handles keyboard, mouse and click events for the DG grid and for the form's text boxes, labels
' and popup menu. F4 and double-clicks on a grid cell pick an action by column index: ACombo1 is
' filled by a reader routine and then Activation_Item(1) is called, or Activation_FrmAL6 is
' called, or the FrmPriceE dialog opens for column 12. F5 to F8 copy, cut, paste or delete rows
' and then call SumNumbers for indexes 1 and 2. Right-clicks on the grid or on Label11 and Label9
' choose which PopMnu items are visible and set the shared T_NumRec and tCode before the menu's
' click handlers open their forms. FillDataSetAndView loads matching record numbers into
' Id_Number, and ShowPosition reports the selected position in that list.
Partial Public Class FrmSNE13
    Inherits System.Windows.Forms.Form

    Private Sub DG_KeyDown(sender As Object, e As KeyEventArgs) Handles DG.KeyDown
        ' On Error Resume Next makes any failing statement be skipped, and execution continues
        ' with the next one, for example when a row index points past the last row.
        On Error Resume Next
        ' Every key branch needs at least one row, so on an empty grid no key does anything here.
        If DG.RowCount > 0 Then
            If e.KeyCode = Keys.F2 Then
                ' F2 sends Chr(0) to the same pEditGrid routine that
                ' typed characters reach through KeyPress. Exit Sub keeps the other key branches
                ' from running.
                Call pEditGrid(Chr(0), DG.CurrentCell.ColumnIndex, DG.CurrentCell.RowIndex) : Exit Sub
            End If
            ' F3 copies the value of the cell directly above in the same column; row 0 is excluded
            ' because it has no row above it.
            If e.KeyCode = Keys.F3 And DG.CurrentCell.RowIndex > 0 Then
                DG(DG.CurrentCell.ColumnIndex, DG.CurrentRow.Index).Value = DG(DG.CurrentCell.ColumnIndex, DG.CurrentRow.Index - 1).Value
            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 0 Then
                ' The F4 branches are chosen by column index: read ACombo1's list, call
                ' Activation_Item(1), then put the cell's current value into ACombo1.Text.
                Call Read_Stock(ACombo1) : Call Activation_Item(1) : ACombo1.Text = DG(0, DG.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 1 Then
                Call Read_SGroup(ACombo1) : Call Activation_Item(1) : ACombo1.Text = DG(1, DG.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 2 Then
                ' Columns 2, 3 and 4 all call Activation_FrmAL6 with column 1 as the third
                ' argument and 0 as the fourth; the first two arguments are column 2's value,
                ' column 3's value, or both empty.
                Call Activation_FrmAL6(DG(2, DG.CurrentRow.Index).Value, "", DG(1, DG.CurrentRow.Index).Value, 0)
            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 3 Then
                Call Activation_FrmAL6("", DG(3, DG.CurrentRow.Index).Value, DG(1, DG.CurrentRow.Index).Value, 0)
            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 4 Then
                Call Activation_FrmAL6("", "", DG(1, DG.CurrentRow.Index).Value, 0)
            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 5 And Users_Check(11) = True Then
                Call Read_Serial(ACombo1, DG(2, DG.CurrentRow.Index).Value) : Call Activation_Item(1) : ACombo1.Text = DG(5, DG.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 6 And Users_Check(11) = True Then
                Call Read_Text(ACombo1, "Stock_B", "Mensure") : Call Activation_Item(1) : ACombo1.Text = DG(6, DG.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 7 And Users_Check(11) = True Then
                Call Read_Text(ACombo1, "Stock_B", "Color") : Call Activation_Item(1) : ACombo1.Text = DG(7, DG.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 5 And Users_Check(11) = False Then
                Call Read_Text(ACombo1, "Stock_B", "Mensure") : Call Activation_Item(1) : ACombo1.Text = DG(5, DG.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 6 And Users_Check(11) = False Then
                Call Read_Text(ACombo1, "Stock_B", "Color") : Call Activation_Item(1) : ACombo1.Text = DG(6, DG.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 9 And Users_Check(11) = True Then
                Call Read_Type(ACombo1, DG(2, DG.CurrentRow.Index).Value) : Call Activation_Item(1) : ACombo1.Text = DG(9, DG.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.F4 And DG(2, DG.CurrentRow.Index).Value <> "" And DG.CurrentCell.ColumnIndex = 12 Then
                Dim FrmPriceE = New FrmPriceE
                ' The shared variables take column 2, column 9, SCode, SolM and SMoney before
                ' ShowDialog, so they hold this row's values while the dialog runs.
                gStr = DG(2, DG.CurrentRow.Index).Value : gStr1 = DG(9, DG.CurrentRow.Index).Value
                tCode = SCode.Text : tSolM = Val(SolM.Text) : tMoney = SMoney.Text
                If FrmPriceE.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
                    ' Val returns 0 when the text does not start with a number, so column 12
                    ' becomes 0 in that case; Sum_Qty then runs for the current cell.
                    DG(12, DG.CurrentRow.Index).Value = Val(CutS(FrmPriceE.List1.Text))
                    Sum_Qty(DG.CurrentCell.ColumnIndex, DG.CurrentRow.Index)
                End If
            ElseIf e.KeyCode = Keys.F5 Then
                Call Cmd_Copy(DG, SDate)
            ElseIf e.KeyCode = Keys.F6 Then
                ' The totals are recalculated only when Cmd_Cut returns True; Cmd_Past on F7
                ' follows the same rule.
                If Cmd_Cut(DG, SDate) = True Then Call SumNumbers(1, False) : Call SumNumbers(2, False)
            ElseIf e.KeyCode = Keys.F7 Then
                If Cmd_Past(DG, False) = True Then Call SumNumbers(1, False) : Call SumNumbers(2, False)
            ElseIf e.KeyCode = Keys.F8 Then
                ' F8 removes the current row without asking, then recalculates both totals.
                DG.Rows.RemoveAt(DG.CurrentRow.Index) : Call SumNumbers(1, False) : Call SumNumbers(2, False)
            ElseIf e.KeyCode = Keys.Enter Then
                ' SuppressKeyPress also stops the KeyPress event, so pEditGrid never receives the
                ' Enter character and the grid's own Enter move does not happen.
                e.SuppressKeyPress = True
                ' The code treats -1 from CCell as the end of the row: it then moves to the next
                ' row, at the column that CCell(DG, -1) gives.
                i = CCell(DG, DG.CurrentCell.ColumnIndex)
                If i = -1 Then
                    ' Columns 0 and 1 are saved before the move and copied into the new row if it
                    ' is blank there. For example, if row 3 holds "A" and "G1", pressing Enter at
                    ' its end fills a blank column 0 in row 4 with "A". Column 1 is carried over
                    ' only when Users_Group is not empty.
                    gStr = DG(0, DG.CurrentRow.Index).Value : gStr1 = DG(1, DG.CurrentRow.Index).Value
                    ' On the last row, Rows(index + 1) raises an error that is skipped, so the
                    ' current cell stays where it was.
                    DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(CCell(DG, -1))
                    If DG(0, DG.CurrentRow.Index).Value = "" Then DG(0, DG.CurrentRow.Index).Value = gStr
                    If DG(1, DG.CurrentRow.Index).Value = "" And Users_Group <> "" Then DG(1, DG.CurrentRow.Index).Value = gStr1
                Else
                    DG.CurrentCell = DG.Rows(DG.CurrentRow.Index).Cells(i)
                End If
                Application.DoEvents()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Does the same column-based lookups as the F4 branches of DG_KeyDown, including the
    ''' Users_Check(11) layout, but has no On Error handler and no row-count check.
    ''' </summary>
    Private Sub DG_CellDoubleClick(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG.CellDoubleClick
        If DG.CurrentCell Is Nothing Then Return
        If DG.CurrentCell.ColumnIndex = 0 Then
            Call Read_Stock(ACombo1) : Call Activation_Item(1) : ACombo1.Text = DG(0, DG.CurrentRow.Index).Value
        ElseIf DG.CurrentCell.ColumnIndex = 1 Then
            Call Read_SGroup(ACombo1) : Call Activation_Item(1) : ACombo1.Text = DG(1, DG.CurrentRow.Index).Value
        ElseIf DG.CurrentCell.ColumnIndex = 2 Then
            Call Activation_FrmAL6(DG(2, DG.CurrentRow.Index).Value, "", DG(1, DG.CurrentRow.Index).Value, 0)
        ElseIf DG.CurrentCell.ColumnIndex = 3 Then
            Call Activation_FrmAL6("", DG(3, DG.CurrentRow.Index).Value, DG(1, DG.CurrentRow.Index).Value, 0)
        ElseIf DG.CurrentCell.ColumnIndex = 4 Then
            Call Activation_FrmAL6("", "", DG(1, DG.CurrentRow.Index).Value, 0)
        ElseIf DG.CurrentCell.ColumnIndex = 5 And Users_Check(11) = True Then
            Call Read_Serial(ACombo1, DG(2, DG.CurrentRow.Index).Value) : Call Activation_Item(1) : ACombo1.Text = DG(5, DG.CurrentRow.Index).Value
        ElseIf DG.CurrentCell.ColumnIndex = 6 And Users_Check(11) = True Then
            Call Read_Text(ACombo1, "Stock_B", "Mensure") : Call Activation_Item(1) : ACombo1.Text = DG(6, DG.CurrentRow.Index).Value
        ElseIf DG.CurrentCell.ColumnIndex = 7 And Users_Check(11) = True Then
            Call Read_Text(ACombo1, "Stock_B", "Color") : Call Activation_Item(1) : ACombo1.Text = DG(7, DG.CurrentRow.Index).Value
        ElseIf DG.CurrentCell.ColumnIndex = 5 And Users_Check(11) = False Then
            Call Read_Text(ACombo1, "Stock_B", "Mensure") : Call Activation_Item(1) : ACombo1.Text = DG(5, DG.CurrentRow.Index).Value
        ElseIf DG.CurrentCell.ColumnIndex = 6 And Users_Check(11) = False Then
            Call Read_Text(ACombo1, "Stock_B", "Color") : Call Activation_Item(1) : ACombo1.Text = DG(6, DG.CurrentRow.Index).Value
        ElseIf DG.CurrentCell.ColumnIndex = 9 And Users_Check(11) = True Then
            Call Read_Type(ACombo1, DG(2, DG.CurrentRow.Index).Value) : Call Activation_Item(1) : ACombo1.Text = DG(9, DG.CurrentRow.Index).Value
        ElseIf DG(2, DG.CurrentRow.Index).Value <> "" And DG.CurrentCell.ColumnIndex = 12 Then
            Dim FrmPriceE = New FrmPriceE
            gStr = DG(2, DG.CurrentRow.Index).Value : gStr1 = DG(9, DG.CurrentRow.Index).Value
            tCode = SCode.Text : tSolM = Val(SolM.Text) : tMoney = SMoney.Text
            If FrmPriceE.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
                DG(12, DG.CurrentRow.Index).Value = Val(CutS(FrmPriceE.List1.Text))
                Sum_Qty(DG.CurrentCell.ColumnIndex, DG.CurrentRow.Index)
            End If
        End If
    End Sub

    Private Sub DG_CellClick(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG.CellClick
        ' When bDoNotEdit is True, a click calls PSetCellValue for the stored LastCol and LastRow,
        ' not for the clicked cell.
        If bDoNotEdit = True Then Call PSetCellValue(LastCol, LastRow)
    End Sub
    Private Sub DG_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles DG.KeyPress
        If DG.CurrentCell Is Nothing Then Exit Sub
        ' Every typed character goes to pEditGrid with the current column and row; F2 reaches the
        ' same routine with Chr(0).
        Call pEditGrid(e.KeyChar, DG.CurrentCell.ColumnIndex, DG.CurrentCell.RowIndex)
    End Sub

    Private Sub DG_CellFormatting(sender As Object, e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        ' Runs for each cell being formatted and reassigns the same grid-wide colours: light blue
        ' rows alternating with white.
        DG.DefaultCellStyle.BackColor = Color.LightBlue : DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub

    Private Sub DG_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles DG.MouseDown
        On Error Resume Next
        If e.Button = Windows.Forms.MouseButtons.Right Then
            ' A right-click first makes the clicked cell current, so the menu and the lookup apply
            ' to the row under the mouse; header hits have index -1 and are ignored.
            Dim hit As System.Windows.Forms.DataGridView.HitTestInfo = DG.HitTest(e.X, e.Y)
            If hit.RowIndex >= 0 And hit.ColumnIndex >= 0 Then DG.CurrentCell = DG.Item(hit.ColumnIndex, hit.RowIndex)
        End If
        If DG.RowCount = 0 Then Exit Sub
        ' Rows with an empty code in column 2 get no menu.
        If DG(2, DG.CurrentRow.Index).Value = "" Then Exit Sub
        If e.Button = Windows.Forms.MouseButtons.Right Then
            ' The grid menu shows ToolStripMenuItem2, Edit_E and Move_E and hides EditAC, MoveAC,
            ' ToolStripMenuItem1 and the separator; the Label11 and Label9 handlers set the
            ' opposite visibility.
            ToolStripMenuItem2.Visible = True
            ToolStripMenuItem1.Visible = False
            ToolStripSeparator12.Visible = False
            Edit_E.Visible = True
            Move_E.Visible = True
            EditAC.Visible = False
            MoveAC.Visible = False
            PopMnu.Show(MousePosition.X, MousePosition.Y)
            ' T_NumRec is reset to 0 and then set to the Number of the Stock_A row whose Code
            ' equals column 2; each DatabaseType branch runs the same lookup.
            T_NumRec = 0
            If DatabaseType = DBType.SqlServer Then
                ' Appending "" turns a Nothing cell value into an empty string, and single quotes
                ' are doubled inside the literal.
                GSQLCmd.CommandText = "SELECT * FROM [Stock_A] Where [Code] = '" & Replace(DG(2, DG.CurrentRow.Index).Value & "", "'", "''") & "'"
                GDR = GSQLCmd.ExecuteReader : GDR.Read()
                If GDR.HasRows = True Then T_NumRec = GDR("Number")
                GDR.Close()
            ElseIf DatabaseType = DBType.Access Then
                AccessCmd.CommandText = "SELECT * FROM [Stock_A] Where [Code] = '" & Replace(DG(2, DG.CurrentRow.Index).Value & "", "'", "''") & "'"
                AccessDR = AccessCmd.ExecuteReader : AccessDR.Read()
                If AccessDR.HasRows = True Then T_NumRec = AccessDR("Number")
                AccessDR.Close()
            ElseIf DatabaseType = DBType.MySQL Then
                ' MySQL also treats a backslash as an escape inside string literals, so
                ' backslashes are doubled before quotes are doubled.
                MySQLCmd.CommandText = "SELECT * FROM Stock_A Where Code = '" & Replace(Replace(DG(2, DG.CurrentRow.Index).Value & "", "\", "\\"), "'", "''") & "'"
                MyDR = MySQLCmd.ExecuteReader : MyDR.Read()
                ' If no stock row matches, T_NumRec stays 0.
                If MyDR.HasRows = True Then T_NumRec = MyDR("Number")
                MyDR.Close()
            End If
            ' tCode and tGroup keep this row's code and column 1 value for the menu handlers.
            tCode = DG(2, DG.CurrentRow.Index).Value : tGroup = DG(1, DG.CurrentRow.Index).Value
        End If
    End Sub

    Private Sub SName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Text1.KeyPress, ACombo1.KeyPress, NumInv.KeyPress, SName.KeyPress, Note.KeyPress, RMoney.KeyPress, NumOrder.KeyPress, CCode.KeyPress, Customer.KeyPress, SalesMan.KeyPress
        ' An apostrophe keystroke is discarded in every listed box.
        If e.KeyChar = "'" Then e.Handled = True
    End Sub

    Private Sub NumB_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles SCode.KeyPress
        ' Only Backspace (8), minus (45) and the digits 0 to 9 (48 to 57) reach SCode.
        If Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 45 Or (Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub
    Private Sub SolM_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles SolM.KeyPress, PayTime.KeyPress, Discount.KeyPress, SolH.KeyPress, SolOther.KeyPress, SolD.KeyPress
        ' Same filter as SCode, with the period (46) added so decimal values can be typed.
        If Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 45 Or Asc(e.KeyChar) = 46 Or (Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    Private Sub Label11_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Label11.MouseDown
        ' No menu appears while NumCode is 0; otherwise the menu is set up for EditAC and MoveAC,
        ' with NumCode and SCode as the target.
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
            T_NumRec = NumCode : tCode = SCode.Text
        End If
    End Sub
    Private Sub Label9_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Label9.MouseDown
        ' Same menu setup as Label11, but the target is taken from NCustomer and CCode.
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
            T_NumRec = NCustomer : tCode = CCode.Text
        End If
    End Sub
    Private Sub EditAC_Click(sender As System.Object, e As System.EventArgs) Handles EditAC.Click
        On Error Resume Next
        Dim FrmANE2 As New FrmANE2
        ' Slot 1 of New_Edit and Is_Save, and GSearch(2), are set before the form opens;
        ' Users_Check(10) chooses modeless Show or modal ShowDialog, as in the other menu
        ' handlers.
        New_Edit(1) = Users_EmpChk(12) : Is_Save(1) = False : GSearch(2) = ""
        If Users_Check(10) = True Then
            FrmANE2.Show(Me)
        Else
            FrmANE2.ShowDialog(Me)
        End If
    End Sub
    Private Sub MoveAC_Click(sender As System.Object, e As System.EventArgs) Handles MoveAC.Click
        Dim FrmIAE2 As New FrmIAE2
        If Users_Check(10) = True Then FrmIAE2.Show(Me) Else FrmIAE2.ShowDialog(Me)
    End Sub
    Private Sub Edit_E_Click(sender As System.Object, e As System.EventArgs) Handles Edit_E.Click
        On Error Resume Next
        Dim FrmANE6 As New FrmANE6
        ' Uses slot 3 of Is_Save and New_Edit and clears GSearch(1); New_Edit(3) comes from
        ' Users_CheckL, not Users_EmpChk.
        Is_Save(3) = False : GSearch(1) = "" : New_Edit(3) = Users_CheckL(12)
        If Users_Check(10) = True Then
            FrmANE6.Show(Me)
        Else
            FrmANE6.ShowDialog(Me)
        End If
    End Sub

    Private Sub Move_E_Click(sender As System.Object, e As System.EventArgs) Handles Move_E.Click
        ' tMensure and tColor are cleared before FrmBAE44 opens.
        Dim FrmBAE44 As New FrmBAE44 : tMensure = "" : tColor = ""
        If Users_Check(10) = True Then FrmBAE44.Show(Me) Else FrmBAE44.ShowDialog(Me)
    End Sub

    Private Sub Label21_Click(sender As System.Object, e As System.EventArgs) Handles Label21.Click
        On Error Resume Next
        If NumRec = 0 Then Exit Sub
        ' DS receives the Stock_F row for NumRec and its ACC_D_E rows of Type 0 where E_Maden plus
        ' E_Daen is not zero. These are passed to Print_Crystal with 155, and DS is then cleared
        ' for the next use.
        Read_To_DataSet("SELECT * FROM Stock_F Where [Number] = " & NumRec, "Stock_F", DS)
        Read_To_DataSet("SELECT * FROM ACC_D_E Where [Type] = 0 And [NumDoc] = " & NumRec & " And (E_Maden + E_Daen) <> 0 Order By E_Date, [Number]", "ACC_D_E", DS)
        ClassReportE.Print_Crystal(DS, 155, True)
        DS.Clear()
    End Sub

    Private Sub Label40_Click(sender As Object, e As System.EventArgs) Handles Label40.Click
        If NumRec = 0 Then Exit Sub
        Dim FrmSEE3 = New FrmSEE3
        ' tNumInv, F_Date and CardG_SP are set before the modal FrmSEE3 opens.
        tNumInv = NumRec : F_Date = SDate.Value : CardG_SP = True
        FrmSEE3.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' When NumRec is not zero, a query is built for the Stock_F numbers whose NoInvE equals NoInv,
    ''' or the text already in GSearch(3) is reused. Each False entry among Users_CheckL(76), (77)
    ''' and (78) adds a filter: SQL Server compares against the quoted 'False' or 'True', and other
    ''' databases compare against bare boolean literals.
    ''' </summary>
    Private Sub FillDataSetAndView()
        On Error Resume Next
        Dim n = 0
        If NumRec <> 0 Then
            ' Sorted is turned off so the list keeps the query's Date, NumB order, which keeps
            ' each item's index equal to its row number f.
            Id_Number.Sorted = False
            If GSearch(3) = "" Then
                GSearch(3) = "SELECT Number FROM Stock_F Where NoInvE = '" & Replace(NoInv, "'", "''") & "'"
                If Users_CheckL(76) = False And DatabaseType = DBType.SqlServer Then GSearch(3) = GSearch(3) & " And SP = 'False'"
                If Users_CheckL(76) = False And DatabaseType <> DBType.SqlServer Then GSearch(3) = GSearch(3) & " And SP = False"
                If Users_CheckL(77) = False And DatabaseType = DBType.SqlServer Then GSearch(3) = GSearch(3) & " And Send = 'False'"
                If Users_CheckL(77) = False And DatabaseType <> DBType.SqlServer Then GSearch(3) = GSearch(3) & " And Send = False"
                If Users_CheckL(78) = False And DatabaseType = DBType.SqlServer Then GSearch(3) = GSearch(3) & " And Send = 'True'"
                If Users_CheckL(78) = False And DatabaseType <> DBType.SqlServer Then GSearch(3) = GSearch(3) & " And Send = True"
                GSearch(3) = GSearch(3) & " Order By Date, NumB"
            End If
            Read_To_DataSet(GSearch(3), "Stock_F", DS)
            For f = 0 To DS.Tables("Stock_F").Rows.Count - 1
                Id_Number.Items.Add((DS.Tables("Stock_F").Rows(f)("Number").ToString))
                ' n records the index of the row matching NumRec; if no row matches, n stays 0 and
                ' the first item is selected.
                If NumRec = (DS.Tables("Stock_F").Rows(f)("Number").ToString) Then n = f
            Next f
            DS.Clear() : Id_Number.SelectedIndex = (n)
        Else
            FlowLayoutPanel1.Visible = False
            ' With no record, the panel is hidden and DG moves up to 179 and grows 25 pixels
            ' taller.
            DG.Top = 179 : DG.Height = DG.Height + 25
        End If
    End Sub
    Private Sub ShowPosition()
        ' For example, SelectedIndex 2 of 5 items shows "3  Of  5"; with no selection and no items
        ' it shows "0  Of  0".
        SFindText.Text = Id_Number.SelectedIndex + 1 & "  Of  " & Id_Number.Items.Count
    End Sub

End Class
