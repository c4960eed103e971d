' Handles editing in grid DG, its context menus and record navigation. Keys and double-clicks pick
' a helper by column: a list loaded into ACombo1 with Activation_Item(1), Activation_FrmAL6 for
' item columns, or the price dialog for column 12, while typed characters go to pEditGrid. F5 to
' F8 copy, cut, paste or delete rows and rerun SumNumbers. Right-clicks on the grid or on
' Label11/Label9 set up the one PopMnu for item or account actions and leave the target in
' T_NumRec and tCode for the forms those actions open. FillDataSetAndView lists the record numbers
' in Id_Number, and ShowPosition shows where the current one stands.
Partial Public Class FrmSNE11
    Inherits System.Windows.Forms.Form

    Private Sub DG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        On Error Resume Next
        ' Every shortcut needs at least one row. F2 starts editing with Chr(0) as the typed key,
        ' and F3 copies the value from the cell above, except in the first row.
        If DG.RowCount > 0 Then
            If e.KeyCode = Keys.F2 Then
                pEditGrid(Chr(0), DG.CurrentCell.ColumnIndex, DG.CurrentCell.RowIndex)
            ElseIf e.KeyCode = Keys.F3 And DG.CurrentCell.RowIndex > 0 Then
                DG.Item(DG.CurrentCell.ColumnIndex, DG.CurrentRow.Index).Value = DG.Item(DG.CurrentCell.ColumnIndex, DG.CurrentRow.Index - 1).Value
            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 0 Then
                ' F4 in column 0 or 1 loads the stock or group list into ACombo1, calls
                ' Activation_Item(1) and preselects the cell's current value.
                Call Read_Stock(ACombo1) : Call Activation_Item(1) : ACombo1.Text = DG.Item(0, DG.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 1 Then
                Call Read_SGroup(ACombo1) : Call Activation_Item(1) : ACombo1.Text = DG.Item(1, DG.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 2 Then
                ' Columns 2 to 4 all open Activation_FrmAL6 with the row's group from column 1.
                ' Column 2 passes its code, column 3 passes its value in the second argument, and
                ' column 4 passes neither.
                Call Activation_FrmAL6(DG.Item(2, DG.CurrentRow.Index).Value, "", DG.Item(1, DG.CurrentRow.Index).Value, 0)
            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 3 Then
                Call Activation_FrmAL6("", DG.Item(3, DG.CurrentRow.Index).Value, DG.Item(1, DG.CurrentRow.Index).Value, 0)

            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 4 Then
                Call Activation_FrmAL6("", "", DG.Item(1, DG.CurrentRow.Index).Value, 0)

            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 5 And Users_Check(11) = True Then
                Call Read_Serial(ACombo1, DG.Item(2, DG.CurrentRow.Index).Value) : Call Activation_Item(1) : ACombo1.Text = DG.Item(5, DG.CurrentRow.Index).Value

            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 6 And Users_Check(11) = True Then
                Call Read_Text(ACombo1, "Stock_B", "Mensure") : Call Activation_Item(1) : ACombo1.Text = DG.Item(6, DG.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 7 And Users_Check(11) = True Then
                Call Read_Text(ACombo1, "Stock_B", "Color") : Call Activation_Item(1) : ACombo1.Text = DG.Item(7, DG.CurrentRow.Index).Value

            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 5 And Users_Check(11) = False Then
                Call Read_Text(ACombo1, "Stock_B", "Mensure") : Call Activation_Item(1) : ACombo1.Text = DG.Item(5, DG.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 6 And Users_Check(11) = False Then
                Call Read_Text(ACombo1, "Stock_B", "Color") : Call Activation_Item(1) : ACombo1.Text = DG.Item(6, DG.CurrentRow.Index).Value

            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 9 And Users_Check(11) = True Then
                Call Read_Type(ACombo1, DG.Item(2, DG.CurrentRow.Index).Value) : Call Activation_Item(1) : ACombo1.Text = DG.Item(9, DG.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.F4 And DG.Item(2, DG.CurrentRow.Index).Value <> "" And DG.CurrentCell.ColumnIndex = 12 Then
                Dim FrmP As New FrmPriceE
                gStr = DG.Item(2, DG.CurrentRow.Index).Value
                gStr1 = DG.Item(9, DG.CurrentRow.Index).Value
                tCode = SCode.Text
                tSolM = Val(SolM.Text)
                tMoney = SMoney.Text
                If FrmP.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                    ' Val reads the leading number from the CutS result, so text that does not
                    ' start with a number stores 0. Sum_Qty then recalculates this row.
                    DG.Item(12, DG.CurrentRow.Index).Value = Val(CutS(FrmP.List1.Text))
                    Sum_Qty(DG.CurrentCell.ColumnIndex, DG.CurrentRow.Index)
                End If
                FrmP.Dispose()
            ElseIf e.KeyCode = Keys.F5 Then
                ' Copy leaves the totals alone; cut and paste rerun both SumNumbers passes only
                ' when they report success.
                Cmd_Copy(DG, SDate)
            ElseIf e.KeyCode = Keys.F6 Then
                If Cmd_Cut(DG, SDate) = True Then Call SumNumbers(1, False) : Call SumNumbers(2, False)
            ElseIf e.KeyCode = Keys.F7 Then
                If Cmd_Past(DG, False) = True Then Call SumNumbers(1, False) : Call SumNumbers(2, False)
            ElseIf e.KeyCode = Keys.F8 Then
                ' Deletes the current row at once, with no prompt, and recomputes both totals.
                DG.Rows.RemoveAt(DG.CurrentRow.Index) : Call SumNumbers(1, False) : Call SumNumbers(2, False)

            ElseIf e.KeyCode = Keys.Enter Then
                ' Suppressing the key stops the grid's own Enter move to the next row, so CCell
                ' alone picks the next cell. The row-carry steps match the overlay editors.
                e.SuppressKeyPress = True
                i = CCell(DG, DG.CurrentCell.ColumnIndex)
                If i = -1 Then
                    gStr = DG.Item(0, DG.CurrentRow.Index).Value
                    gStr1 = DG.Item(1, DG.CurrentRow.Index).Value
                    DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(CCell(DG, -1))
                    If DG.Item(0, DG.CurrentRow.Index).Value = "" Then DG.Item(0, DG.CurrentRow.Index).Value = gStr
                    If DG.Item(1, DG.CurrentRow.Index).Value = "" And Users_Group <> "" Then DG.Item(1, DG.CurrentRow.Index).Value = gStr1
                Else
                    DG.CurrentCell = DG.Rows(DG.CurrentRow.Index).Cells(i)
                End If
                ' DoEvents lets queued messages run so the new current cell takes effect before
                ' the handler returns.
                Application.DoEvents()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Double-click opens the same helpers as F4 for each column, with the same Users_Check(11)
    ''' layout; it only needs a current cell.
    ''' </summary>
    Private Sub DG_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG.CellDoubleClick
        If DG.CurrentCell Is Nothing Then Exit Sub
        If DG.CurrentCell.ColumnIndex = 0 Then
            Call Read_Stock(ACombo1) : Call Activation_Item(1) : ACombo1.Text = DG.Item(0, DG.CurrentRow.Index).Value

        ElseIf DG.CurrentCell.ColumnIndex = 1 Then
            Call Read_SGroup(ACombo1) : Call Activation_Item(1) : ACombo1.Text = DG.Item(1, DG.CurrentRow.Index).Value

        ElseIf DG.CurrentCell.ColumnIndex = 2 Then
            Call Activation_FrmAL6(DG.Item(2, DG.CurrentRow.Index).Value, "", DG.Item(1, DG.CurrentRow.Index).Value, 0)
        ElseIf DG.CurrentCell.ColumnIndex = 3 Then
            Call Activation_FrmAL6("", DG.Item(3, DG.CurrentRow.Index).Value, DG.Item(1, DG.CurrentRow.Index).Value, 0)

        ElseIf DG.CurrentCell.ColumnIndex = 4 Then
            Call Activation_FrmAL6("", "", DG.Item(1, DG.CurrentRow.Index).Value, 0)

        ElseIf DG.CurrentCell.ColumnIndex = 5 And Users_Check(11) = True Then
            Call Read_Serial(ACombo1, DG.Item(2, DG.CurrentRow.Index).Value) : Call Activation_Item(1) : ACombo1.Text = DG.Item(5, DG.CurrentRow.Index).Value

        ElseIf DG.CurrentCell.ColumnIndex = 6 And Users_Check(11) = True Then
            Call Read_Text(ACombo1, "Stock_B", "Mensure") : Call Activation_Item(1) : ACombo1.Text = DG.Item(6, DG.CurrentRow.Index).Value
        ElseIf DG.CurrentCell.ColumnIndex = 7 And Users_Check(11) = True Then
            Call Read_Text(ACombo1, "Stock_B", "Color") : Call Activation_Item(1) : ACombo1.Text = DG.Item(7, DG.CurrentRow.Index).Value

        ElseIf DG.CurrentCell.ColumnIndex = 5 And Users_Check(11) = False Then
            Call Read_Text(ACombo1, "Stock_B", "Mensure") : Call Activation_Item(1) : ACombo1.Text = DG.Item(5, DG.CurrentRow.Index).Value
        ElseIf DG.CurrentCell.ColumnIndex = 6 And Users_Check(11) = False Then
            Call Read_Text(ACombo1, "Stock_B", "Color") : Call Activation_Item(1) : ACombo1.Text = DG.Item(6, DG.CurrentRow.Index).Value

        ElseIf DG.CurrentCell.ColumnIndex = 9 And Users_Check(11) = True Then
            Call Read_Type(ACombo1, DG.Item(2, DG.CurrentRow.Index).Value) : Call Activation_Item(1) : ACombo1.Text = DG.Item(9, DG.CurrentRow.Index).Value


        ElseIf DG.Item(2, DG.CurrentRow.Index).Value <> "" And DG.CurrentCell.ColumnIndex = 12 Then
            Dim FrmP As New FrmPriceE
            gStr = DG.Item(2, DG.CurrentRow.Index).Value
            gStr1 = DG.Item(9, DG.CurrentRow.Index).Value
            tCode = SCode.Text
            tSolM = Val(SolM.Text)
            tMoney = SMoney.Text
            If FrmP.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                DG.Item(12, DG.CurrentRow.Index).Value = Val(CutS(FrmP.List1.Text))
                Sum_Qty(DG.CurrentCell.ColumnIndex, DG.CurrentRow.Index)
            End If
        End If
    End Sub

    Private Sub DG_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG.CellClick
        ' While an overlay edit is pending, a click anywhere in the grid first writes it into the
        ' last edited cell (LastCol/LastRow), not into the clicked cell.
        If bDoNotEdit = True Then PSetCellValue(LastCol, LastRow)
    End Sub

    Private Sub DG_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DG.KeyPress
        If DG.CurrentCell Is Nothing Then Exit Sub
        ' Every character typed in the grid goes to pEditGrid with the current cell's position.
        pEditGrid(e.KeyChar, DG.CurrentCell.ColumnIndex, DG.CurrentCell.RowIndex)
    End Sub

    ''' <summary>
    ''' Runs for each formatted cell and resets the grid-wide styles each time, so rows alternate
    ''' cyan and white.
    ''' </summary>
    Private Sub DG_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        DG.DefaultCellStyle.BackColor = Color.Cyan
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub

    Private Sub DG_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DG.MouseDown
        On Error Resume Next
        If DG.RowCount = 0 Then Exit Sub
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim Hit As DataGridView.HitTestInfo = DG.HitTest(e.X, e.Y)
            ' A right-click first makes the clicked cell current, so the menu and lookup act on
            ' that row. Clicks outside any cell leave the current cell as it was.
            If Hit.RowIndex >= 0 And Hit.ColumnIndex >= 0 Then DG.CurrentCell = DG.Item(Hit.ColumnIndex, Hit.RowIndex)
        End If
        ' Any click on a row without an item code in column 2 stops here, so the item menu appears
        ' only for filled rows.
        If DG.Item(2, DG.CurrentRow.Index).Value = "" Then Exit Sub
        If (e.Button = Windows.Forms.MouseButtons.Right) Then
            ' This sets the item mode of the shared menu: item edit and move entries are shown,
            ' and the account entries are hidden.
            ToolStripMenuItem2.Visible = True
            ToolStripMenuItem1.Visible = False
            ToolStripSeparator12.Visible = False
            Edit_E.Visible = True
            Move_E.Visible = True
            EditAC.Visible = False
            MoveAC.Visible = False
            PopMnu.Show(MousePosition.X, MousePosition.Y)
            ' The previous record number is cleared before the Stock_A lookup for this row's code.
            T_NumRec = 0
            If DatabaseType = DBType.SqlServer Then
                GSQLCmd.CommandText = "SELECT * FROM [Stock_A] Where [Code] = @Code"
                GSQLCmd.Parameters.Clear()
                GSQLCmd.Parameters.AddWithValue("@Code", CStr(DG.Item(2, DG.CurrentRow.Index).Value))
                GDR = GSQLCmd.ExecuteReader : GDR.Read()
                ' If no stock row has this code, T_NumRec stays 0.
                If GDR.HasRows Then T_NumRec = GDR!Number
                GDR.Close()
                GSQLCmd.Parameters.Clear()
            ElseIf DatabaseType = DBType.Access Then
                AccessCmd.CommandText = "SELECT * FROM [Stock_A] Where [Code] = ?"
                AccessCmd.Parameters.Clear()
                AccessCmd.Parameters.AddWithValue("@Code", CStr(DG.Item(2, DG.CurrentRow.Index).Value))
                AccessDR = AccessCmd.ExecuteReader : AccessDR.Read()
                If AccessDR.HasRows Then T_NumRec = AccessDR!Number
                AccessDR.Close()
                AccessCmd.Parameters.Clear()
            ElseIf DatabaseType = DBType.MySQL Then
                MySQLCmd.CommandText = "SELECT * FROM Stock_A Where Code = @Code"
                MySQLCmd.Parameters.Clear()
                MySQLCmd.Parameters.AddWithValue("@Code", CStr(DG.Item(2, DG.CurrentRow.Index).Value))
                MyDR = MySQLCmd.ExecuteReader : MyDR.Read()
                If MyDR.HasRows Then T_NumRec = MyDR!Number
                MyDR.Close()
                MySQLCmd.Parameters.Clear()
            End If
            ' The item code and group from this row are left in tCode and tGroup for the menu
            ' actions.
            tCode = DG.Item(2, DG.CurrentRow.Index).Value
            tGroup = DG.Item(1, DG.CurrentRow.Index).Value
        End If
    End Sub

    Private Sub SName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Customer.KeyPress, NumOrder.KeyPress, RMoney.KeyPress, Note.KeyPress, SName.KeyPress, ACombo1.KeyPress, SalesMan.KeyPress, Text1.KeyPress, NumInv.KeyPress, CCode.KeyPress
        ' A typed apostrophe is dropped in these text fields and grid editors.
        If e.KeyChar = "'" Then e.Handled = True
    End Sub

    Private Sub NumB_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles SCode.KeyPress
        ' The account code accepts only backspace (8), minus (45) and the digits 0 to 9 (48 to
        ' 57); every other key is dropped.
        If Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 45 Or (Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57) Then e.Handled = False Else e.Handled = True
    End Sub

    Private Sub SolM_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles SolM.KeyPress, SolD.KeyPress, SolH.KeyPress, Discount.KeyPress, PayTime.KeyPress, SolOther.KeyPress
        ' Money and day fields also accept the period (46), so "12.5" can be typed, but the letter
        ' in "12a" is dropped.
        If Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 45 Or Asc(e.KeyChar) = 46 Or (Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57) Then e.Handled = False Else e.Handled = True
    End Sub

    Private Sub Label11_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Label11.MouseDown
        ' A right-click on the account label works only once SCode has resolved (NumCode is not
        ' 0). It switches the menu to account mode and targets that account.
        If NumCode = 0 Then Exit Sub
        If (e.Button = Windows.Forms.MouseButtons.Right) Then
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
        ' Does the same for the customer label, targeting NCustomer and its code from CCode.
        If NCustomer = 0 Then Exit Sub
        If (e.Button = Windows.Forms.MouseButtons.Right) Then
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
        Dim F As New FrmANE2
        ' Shared flags are set before the account form opens: New_Edit(1) from Users_EmpChk(12),
        ' Is_Save(1) False and GSearch(2) cleared.
        New_Edit(1) = Users_EmpChk(12)
        Is_Save(1) = False
        GSearch(2) = ""
        ' Users_Check(10) opens the form modeless, so this handler returns at once; otherwise it
        ' waits for the form to close.
        If Users_Check(10) = True Then
            F.Show(Me) : Exit Sub
        Else
            F.ShowDialog(Me)
        End If
    End Sub

    Private Sub MoveAC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveAC.Click
        Dim F As New FrmIAE2
        If Users_Check(10) = True Then
            F.Show(Me) : Exit Sub
        Else
            F.ShowDialog(Me)
        End If
    End Sub

    Private Sub Edit_E_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Edit_E.Click
        On Error Resume Next
        Dim F As New FrmANE6
        Is_Save(3) = False
        GSearch(1) = ""
        ' The item form reads its flag from Users_CheckL(12), not from Users_EmpChk(12) as the
        ' account form does.
        New_Edit(3) = Users_CheckL(12)
        If Users_Check(10) = True Then
            F.Show(Me) : Exit Sub
        Else
            F.ShowDialog(Me)
        End If
    End Sub

    Private Sub Move_E_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Move_E.Click
        Dim F As New FrmBAE44
        ' The measure and color filters are cleared before the movement form opens.
        tMensure = ""
        tColor = ""
        If Users_Check(10) = True Then
            F.Show(Me) : Exit Sub
        Else
            F.ShowDialog(Me)
        End If
    End Sub

    Private Sub Label21_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label21.Click
        On Error Resume Next
        ' Printing needs a saved record (NumRec other than 0).
        If NumRec = 0 Then Exit Sub

        Call Read_To_DataSet("SELECT * FROM Stock_F Where [Number] = " & NumRec, "Stock_F", DS)
        ' The ledger rows for this document are those with Type 0 and a nonzero E_Maden + E_Daen,
        ' ordered by date and then number. Both reads go into the shared DS.
        Call Read_To_DataSet("SELECT * FROM ACC_D_E Where [Type] = 0 And [NumDoc] = " & NumRec & " And (E_Maden + E_Daen) <> 0 Order By E_Date, [Number]", "ACC_D_E", DS)
        ' With Resume Next, a failure in either read still reaches this check, which shows the
        ' error, clears DS and stops before printing.
        If Err.Number <> 0 Then MsgBox(Err.Description) : DS.Clear() : Exit Sub

        ClassReportE.Print_Crystal(DS, 155, True)
        ' DS is cleared so the next user of the shared DataSet starts empty.
        DS.Clear()
    End Sub

    Private Sub Label40_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label40.Click
        If NumRec = 0 Then Exit Sub
        Dim F As New FrmSEE3
        ' The record number, the invoice date and CardG_SP = True go through shared variables
        ' before FrmSEE3 opens modally.
        tNumInv = NumRec
        F_Date = SDate.Value
        CardG_SP = True
        F.ShowDialog(Me) : Exit Sub
    End Sub

    Private Sub FillDataSetAndView()
        On Error Resume Next
        Dim NPos As Integer = 0
        If NumRec = 0 Then
            ' A new invoice (NumRec 0) has no navigator: the panel is hidden, the grid moves to
            ' top 179 and grows by 25 pixels.
            FlowLayoutPanel1.Visible = False : DG.Top = 179 : DG.Height = DG.Height + 25
        Else
            ' Sorted stays False so the list keeps the query's Date, NumB order.
            Id_Number.Sorted = False
            ' The query is built only while GSearch(3) is empty, so once set it is reused. It
            ' lists numbers of this invoice kind (NoInv) and adds SP and Send filters when
            ' Users_CheckL(66), (67) or (68) is False.
            If GSearch(3) = "" Then
                GSearch(3) = "SELECT Number FROM Stock_F Where NoInvE = '" & Replace(NoInv, "'", "''") & "'"
                ' SQL Server gets the flag as the quoted text 'False' or 'True', while the other
                ' databases get a bare boolean literal.
                If Not Users_CheckL(66) And DatabaseType = DBType.SqlServer Then GSearch(3) = GSearch(3) & " And SP = 'False'"
                If Not Users_CheckL(66) And DatabaseType <> DBType.SqlServer Then GSearch(3) = GSearch(3) & " And SP = False"

                If Not Users_CheckL(67) And DatabaseType = DBType.SqlServer Then GSearch(3) = GSearch(3) & " And Send = 'False'"
                If Not Users_CheckL(67) And DatabaseType <> DBType.SqlServer Then GSearch(3) = GSearch(3) & " And Send = False"

                If Not Users_CheckL(68) And DatabaseType = DBType.SqlServer Then GSearch(3) = GSearch(3) & " And Send = 'True'"
                If Not Users_CheckL(68) And DatabaseType <> DBType.SqlServer Then GSearch(3) = GSearch(3) & " And Send = True"

                GSearch(3) = GSearch(3) & " Order By Date, NumB"
            End If
            Call Read_To_DataSet(GSearch(3), "Stock_F", DS)
            ' NPos is the list index of the current record and stays 0 if it is not in the list.
            ' Example: numbers 5, 9, 12 with NumRec 9 give NPos 1, and ShowPosition then shows "2
            ' Of  3".
            For R As Integer = 0 To DS.Tables("Stock_F").Rows.Count - 1
                Id_Number.Items.Add(DS.Tables("Stock_F").Rows(R).Item("Number").ToString)
                If NumRec = DS.Tables("Stock_F").Rows(R).Item("Number").ToString Then NPos = R
            Next : DS.Clear()
            Id_Number.SelectedIndex = NPos
        End If
    End Sub

    Private Sub ShowPosition()
        ' SelectedIndex is zero-based, so 1 is added; an empty list with no selection shows "0  Of
        ' 0".
        SFindText.Text = Id_Number.SelectedIndex + 1 & "  Of  " & Id_Number.Items.Count
    End Sub

End Class
