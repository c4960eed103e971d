' Handles the item grid and record navigation on this form. Keystrokes and double-clicks on a grid
' cell open a lookup chosen by column, and right-clicks open a context menu for either the row's
' item or the header account. Lookups either fill the shared combo ACombo1 and show it through
' Activation_Item, or open a separate form with values handed over through shared variables such
' as gStr, gStr1, tCode and T_NumRec. The columns holding measure, color and type shift depending
' on Users_Check(11), so each lookup tests that flag together with the column index.
' FillDataSetAndView loads record numbers into Id_Number, and the Move buttons pick from that list
' and reload the form with Fill_Card.
Partial Public Class FrmSNA16
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Dispatches keys by the current cell. F2 starts editing with no typed character, F3 copies
    ''' the value from the row above, F4 opens a lookup for the column, F5 to F8 copy, cut, paste
    ''' and delete rows, and Enter moves to the next input cell.
    ''' </summary>
    Private Sub DG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        ' On Error Resume Next
        If DG.RowCount = 0 Then Exit Sub
        If e.KeyCode = Keys.F2 Then
            pEditGrid(Chr(0), DG.CurrentCell.ColumnIndex, DG.CurrentCell.RowIndex)
        ElseIf e.KeyCode = Keys.F3 And DG.CurrentCell.RowIndex > 0 Then
            DG.Item(DG.CurrentCell.ColumnIndex, DG.CurrentRow.Index).Value = DG.Item(DG.CurrentCell.ColumnIndex, DG.CurrentRow.Index - 1).Value
        ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 0 Then
            ' Columns 0 and 1 load the stock or group names into ACombo1 and preset it to the
            ' cell's current text.
            Read_Stock(ACombo1)
            Activation_Item(1)
            ACombo1.Text = DG.Item(0, DG.CurrentRow.Index).Value
        ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 1 Then
            Read_SGroup(ACombo1)
            Activation_Item(1)
            ACombo1.Text = DG.Item(1, DG.CurrentRow.Index).Value
        ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 2 Then
            ' Columns 2, 3 and 4 open the item search with the code, the name or neither, always
            ' scoped to the row's group in column 1.
            Activation_FrmAL6(DG.Item(2, DG.CurrentRow.Index).Value, "", DG.Item(1, DG.CurrentRow.Index).Value, 0)
        ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 3 Then
            Activation_FrmAL6("", DG.Item(3, DG.CurrentRow.Index).Value, DG.Item(1, DG.CurrentRow.Index).Value, 0)
        ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 4 Then
            Activation_FrmAL6("", "", DG.Item(1, DG.CurrentRow.Index).Value, 0)
        ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 6 And Users_Check(11) Then
            Read_Text(ACombo1, "Stock_B", "Mensure")
            Activation_Item(1)
            ACombo1.Text = DG.Item(6, DG.CurrentRow.Index).Value
        ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 7 And Users_Check(11) Then
            Read_Text(ACombo1, "Stock_B", "Color")
            Activation_Item(1)
            ACombo1.Text = DG.Item(7, DG.CurrentRow.Index).Value
        ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 5 And Not Users_Check(11) Then
            Read_Text(ACombo1, "Stock_B", "Mensure")
            Activation_Item(1)
            ACombo1.Text = DG.Item(5, DG.CurrentRow.Index).Value
        ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 6 And Not Users_Check(11) Then
            Read_Text(ACombo1, "Stock_B", "Color")
            Activation_Item(1)
            ACombo1.Text = DG.Item(6, DG.CurrentRow.Index).Value
        ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 9 And Users_Check(11) Then
            Read_Type(ACombo1, DG.Item(2, DG.CurrentRow.Index).Value)
            Activation_Item(1)
            ACombo1.Text = DG.Item(9, DG.CurrentRow.Index).Value
        ElseIf e.KeyCode = Keys.F4 And DG.Item(2, DG.CurrentRow.Index).Value <> "" And DG.CurrentCell.ColumnIndex = 12 Then
            Dim F44 As New FrmPriceA
            gStr = DG.Item(2, DG.CurrentRow.Index).Value
            gStr1 = DG.Item(9, DG.CurrentRow.Index).Value
            tCode = SCode.Text
            tSolM = Val(SolM.Text)
            tMoney = SMoney.Text
            If F44.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                DG.Item(12, DG.CurrentRow.Index).Value = Val(CutS(F44.List1.Text))
                Sum_Qty(DG.CurrentCell.ColumnIndex, DG.CurrentRow.Index)
            End If
        ElseIf e.KeyCode = Keys.F5 Then
            Cmd_Copy(DG, SDate)
        ElseIf e.KeyCode = Keys.F6 Then
            ' Cut and paste report whether the grid changed, and the totals are recomputed only
            ' then, while deleting a row with F8 always recomputes.
            If Cmd_Cut(DG, SDate) Then SumNumbers()
        ElseIf e.KeyCode = Keys.F7 Then
            If Cmd_Past(DG, False) Then SumNumbers()
        ElseIf e.KeyCode = Keys.F8 Then
            DG.Rows.RemoveAt(DG.CurrentRow.Index)
            SumNumbers()
        ElseIf e.KeyCode = Keys.Enter Then
            ' Suppressing the key stops the grid's own Enter handling from also moving down a row.
            e.SuppressKeyPress = True
            ' CCell returns the next input column of the row, or -1 after the last one. i is not
            ' declared in this method, so this writes a variable shared beyond it.
            i = CCell(DG, DG.CurrentCell.ColumnIndex)
            If i = -1 Then
                gStr = DG.Item(0, DG.CurrentRow.Index).Value
                gStr1 = DG.Item(1, DG.CurrentRow.Index).Value
                ' At the end of a row, the stock and group are kept and the cursor moves to the
                ' first input cell of the next row. An empty stock or group there is then filled
                ' from the row just left, with the group carried over only when Users_Group is not
                ' empty. On the last row the cursor stays put, so the checks test the same row.
                If DG.CurrentRow.Index + 1 < DG.RowCount Then DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(CCell(DG, -1))
                If DG.Item(0, DG.CurrentRow.Index).Value = "" Then DG.Item(0, DG.CurrentRow.Index).Value = gStr
                If DG.Item(1, DG.CurrentRow.Index).Value = "" And Users_Group <> "" Then DG.Item(1, DG.CurrentRow.Index).Value = gStr1
            Else
                DG.CurrentCell = DG.Rows(DG.CurrentRow.Index).Cells(i)
            End If
            System.Windows.Forms.Application.DoEvents()
        End If
    End Sub

    ''' <summary>
    ''' Same column dispatch as F4 in DG_KeyDown, run by a double-click on the current cell.
    ''' </summary>
    Private Sub DG_CellDoubleClick(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG.CellDoubleClick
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
            Activation_Item(1)
            ACombo1.Text = DG.Item(6, DG.CurrentRow.Index).Value
        ElseIf DG.CurrentCell.ColumnIndex = 7 And Users_Check(11) Then
            Read_Text(ACombo1, "Stock_B", "Color")
            Activation_Item(1)
            ACombo1.Text = DG.Item(7, DG.CurrentRow.Index).Value
        ElseIf DG.CurrentCell.ColumnIndex = 5 And Not Users_Check(11) Then
            Read_Text(ACombo1, "Stock_B", "Mensure")
            Activation_Item(1)
            ACombo1.Text = DG.Item(5, DG.CurrentRow.Index).Value
        ElseIf DG.CurrentCell.ColumnIndex = 6 And Not Users_Check(11) Then
            Read_Text(ACombo1, "Stock_B", "Color")
            Activation_Item(1)
            ACombo1.Text = DG.Item(6, DG.CurrentRow.Index).Value
        ElseIf DG.CurrentCell.ColumnIndex = 9 And Users_Check(11) Then
            Read_Type(ACombo1, DG.Item(2, DG.CurrentRow.Index).Value)
            Activation_Item(1)
            ACombo1.Text = DG.Item(9, DG.CurrentRow.Index).Value
        ElseIf DG.Item(2, DG.CurrentRow.Index).Value <> "" And DG.CurrentCell.ColumnIndex = 12 Then
            Dim F44 As New FrmPriceA
            gStr = DG.Item(2, DG.CurrentRow.Index).Value
            gStr1 = DG.Item(9, DG.CurrentRow.Index).Value
            tCode = SCode.Text
            tSolM = Val(SolM.Text)
            tMoney = SMoney.Text
            If F44.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                DG.Item(12, DG.CurrentRow.Index).Value = Val(CutS(F44.List1.Text))
                Sum_Qty(DG.CurrentCell.ColumnIndex, DG.CurrentRow.Index)
            End If
        End If
    End Sub

    Private Sub DG_CellClick(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG.CellClick
        ' When bDoNotEdit is set, a click first runs PSetCellValue on the cell recorded in LastCol
        ' and LastRow.
        If bDoNotEdit Then PSetCellValue(LastCol, LastRow)
    End Sub

    Private Sub DG_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles DG.KeyPress
        If DG.CurrentCell Is Nothing Then Exit Sub
        ' Every typed character goes to pEditGrid with the current cell, while F2 in DG_KeyDown
        ' passes Chr(0) to start editing without one.
        pEditGrid(e.KeyChar, DG.CurrentCell.ColumnIndex, DG.CurrentCell.RowIndex)
    End Sub

    Private Sub DG_CellFormatting(sender As Object, e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        ' Runs for every formatted cell and reassigns the grid-wide styles, giving alternate rows
        ' turquoise and white.
        DG.DefaultCellStyle.BackColor = Color.PaleTurquoise
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub

    Private Sub DG_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles DG.MouseDown
        ' On Error Resume Next
        If DG.RowCount = 0 Then Exit Sub
        Dim Hti As System.Windows.Forms.DataGridView.HitTestInfo = DG.HitTest(e.X, e.Y)
        ' A right-click first makes the clicked cell current, so the code and group read below
        ' come from the row under the mouse rather than the one selected before.
        If e.Button = Windows.Forms.MouseButtons.Right AndAlso Hti.RowIndex >= 0 AndAlso Hti.ColumnIndex >= 0 Then DG.CurrentCell = DG.Item(Hti.ColumnIndex, Hti.RowIndex)
        ' Rows with no code in column 2, such as the blank rows Ref appends, get no menu.
        If DG.Item(2, DG.CurrentRow.Index).Value = "" Then Exit Sub
        If e.Button = Windows.Forms.MouseButtons.Right Then
            ' Shows the item entries Edit_E and Move_E and hides the account entries that
            ' Label11_MouseDown shows.
            ToolStripMenuItem2.Visible = True
            ToolStripMenuItem1.Visible = False
            ToolStripSeparator12.Visible = False
            Edit_E.Visible = True
            Move_E.Visible = True
            EditAC.Visible = False
            MoveAC.Visible = False

            ' Show the context Menu at current mouse position
            PopMnu.Show(MousePosition.X, MousePosition.Y)
            ' Looks up the Stock_A Number for the row's code, using the command object of
            ' whichever database type is active.
            T_NumRec = 0
            If DatabaseType = DBType.SqlServer Then
                GSQLCmd.CommandText = "SELECT * FROM [Stock_A] Where [Code] = @Code"
                GSQLCmd.Parameters.Clear()
                GSQLCmd.Parameters.AddWithValue("@Code", CStr(DG.Item(2, DG.CurrentRow.Index).Value))
                GDR = GSQLCmd.ExecuteReader
                GDR.Read()
                ' If no stock row matches, T_NumRec stays 0.
                If GDR.HasRows Then
                    T_NumRec = GDR("Number")
                End If
                GDR.Close()
                GSQLCmd.Parameters.Clear()
            ElseIf DatabaseType = DBType.Access Then
                ' OleDb binds parameters by position, so the name given to AddWithValue is ignored
                ' and the single ? takes the code.
                AccessCmd.CommandText = "SELECT * FROM [Stock_A] Where [Code] = ?"
                AccessCmd.Parameters.Clear()
                AccessCmd.Parameters.AddWithValue("@Code", CStr(DG.Item(2, DG.CurrentRow.Index).Value))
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
                MySQLCmd.Parameters.AddWithValue("@Code", CStr(DG.Item(2, DG.CurrentRow.Index).Value))
                MyDR = MySQLCmd.ExecuteReader
                MyDR.Read()
                If MyDR.HasRows Then
                    T_NumRec = MyDR("Number")
                End If
                MyDR.Close()
                MySQLCmd.Parameters.Clear()
            End If
            ' tCode and tGroup keep the clicked row's code and group in shared variables after the
            ' menu opens.
            tCode = DG.Item(2, DG.CurrentRow.Index).Value
            tGroup = DG.Item(1, DG.CurrentRow.Index).Value
        End If
    End Sub

    Private Sub SName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ACombo1.KeyPress, NumInv.KeyPress, SName.KeyPress, Customer.KeyPress, SalesMan.KeyPress, RMoney.KeyPress, Note.KeyPress, Text1.KeyPress
        ' Blocks the single quote in these text inputs, so typed text cannot contain it.
        If e.KeyChar = "'" Then e.Handled = True
    End Sub

    Private Sub NumB_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles SCode.KeyPress
        ' Allows only backspace (8), minus (45) and the digits 0 to 9 (48 to 57), and any other
        ' key is discarded.
        If Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 45 Or (Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    Private Sub SolM_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles SolM.KeyPress, Discount.KeyPress, PayTime.KeyPress, SolH.KeyPress
        ' Same as NumB_KeyPress but also allows the period (46), so these inputs accept decimals.
        If Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 45 Or Asc(e.KeyChar) = 46 Or (Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    Private Sub Label11_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Label11.MouseDown
        If NumCode = 0 Then
            Exit Sub
        End If
        ' Shows the account entries EditAC and MoveAC and hides the item ones, with T_NumRec
        ' taking NumCode and tCode taking the header code.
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

    Private Sub EditAC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditAC.Click
        ' On Error Resume Next
        Dim F31 As New FrmANA1
        ' Before FrmANA1 opens, slot 0 of the shared New_Edit, Is_Save and GSearch arrays is
        ' reset. Users_Check(10) decides between a modeless and a modal window.
        New_Edit(0) = Users_CheckL(2)
        Is_Save(0) = False
        GSearch(0) = ""
        If Users_Check(10) Then
            F31.Show(Me)
        Else
            F31.ShowDialog(Me)
        End If
    End Sub

    Private Sub MoveAC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveAC.Click
        Dim F32 As New FrmIAA1
        If Users_Check(10) Then
            F32.Show(Me)
        Else
            F32.ShowDialog(Me)
        End If
    End Sub

    Private Sub Edit_E_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Edit_E.Click
        ' On Error Resume Next
        Dim F31 As New FrmANA6
        Is_Save(3) = False
        GSearch(1) = ""
        New_Edit(3) = Users_CheckL(12)
        If Users_Check(10) Then
            F31.Show(Me)
        Else
            F31.ShowDialog(Me)
        End If
    End Sub

    Private Sub Move_E_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Move_E.Click
        Dim F32 As New FrmBAA44
        tMensure = ""
        tColor = ""
        If Users_Check(10) Then
            F32.Show(Me)
        Else
            F32.ShowDialog(Me)
        End If
    End Sub

    Private Sub Label40_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label40.Click
        ' Needs a loaded record. The record number, the date and CardG_SP = True reach FrmSEA3
        ' through shared variables.
        If NumRec = 0 Then Exit Sub
        Dim F3 As New FrmSEA3
        tNumInv = NumRec
        F_Date = SDate.Value
        CardG_SP = True
        F3.ShowDialog(Me)
    End Sub

    Private Sub FillDataSetAndView()
        ' On Error Resume Next
        Dim i As Integer, Last_ItemID As Integer = 0
        ' With no record there is nothing to navigate, so the panel is hidden and the grid moves
        ' up to 179 and grows by 25 to take its space.
        If NumRec = 0 Then FlowLayoutPanel1.Visible = False : DG.Top = 179 : DG.Height += 25 : Exit Sub
        ' Unsorted keeps the query's Date, NumB order, so list indexes follow the record order.
        Id_Number.Sorted = False
        ' The query is built only when GSearch(3) is empty, so a query already placed there is
        ' reused as is. NoInv is escaped by SqlLiteralText. Without Users_CheckL(116), rows with
        ' SP set are left out, compared as the text 'False' on SQL Server and as a boolean literal
        ' elsewhere.
        If GSearch(3) = "" Then
            GSearch(3) = "SELECT Number FROM Stock_F Where NoInv = '" & SqlLiteralText(NoInv) & "'"
            If Not Users_CheckL(116) And DatabaseType = DBType.SqlServer Then GSearch(3) &= " And SP = 'False'"
            If Not Users_CheckL(116) And DatabaseType <> DBType.SqlServer Then GSearch(3) &= " And SP = False"
            GSearch(3) &= " Order By Date, NumB"
        End If
        Read_To_DataSet(GSearch(3), "Stock_F", DS)
        For i = 0 To DS.Tables("Stock_F").Rows.Count - 1
            Id_Number.Items.Add(DS.Tables("Stock_F").Rows(i)("Number").ToString)
            ' Last_ItemID ends as the index of the current NumRec, or 0 when it is not in the
            ' list, so selecting it keeps the form on the current record.
            If NumRec = DS.Tables("Stock_F").Rows(i)("Number").ToString Then Last_ItemID = i
        Next
        DS.Clear()
        Id_Number.SelectedIndex = Last_ItemID
    End Sub

    Private Function SqlLiteralText(ByVal Value As String) As String
        If Value Is Nothing Then Return ""
        ' MySQL treats a backslash as an escape inside quoted strings, so it is doubled there.
        ' Quotes are doubled for every type, so O'Neil becomes O''Neil.
        If DatabaseType = DBType.MySQL Then Value = Value.Replace("\", "\\")
        Return Value.Replace("'", "''")
    End Function

    Private Sub ShowPosition()
        ' SelectedIndex is zero-based, so the third of ten records shows as 3  Of  10.
        SFindText.Text = Id_Number.SelectedIndex + 1 & "  Of  " & Id_Number.Items.Count
    End Sub

    Private Sub MoveFirst_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveFirst.Click
        If Id_Number.Items.Count = 0 Then Exit Sub
        Id_Number.SelectedIndex = 0
        ShowPosition()
        ' Each move takes the record number from the selected list text and reloads the form
        ' through Fill_Card. Previous and Next do nothing at the ends of the list.
        NumRec = Id_Number.Text
        Fill_Card(True)
    End Sub

    Private Sub MovePrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MovePrevious.Click
        If Id_Number.SelectedIndex > 0 Then
            Id_Number.SelectedIndex = Id_Number.SelectedIndex - 1
            ShowPosition()
            NumRec = Id_Number.Text
            Fill_Card(True)
        End If
    End Sub

    Private Sub MoveNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveNext.Click
        If Id_Number.SelectedIndex < Id_Number.Items.Count - 1 Then
            Id_Number.SelectedIndex = Id_Number.SelectedIndex + 1
            ShowPosition()
            NumRec = Id_Number.Text
            Fill_Card(True)
        End If
    End Sub

    Private Sub MoveLast_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveLast.Click
        If Id_Number.Items.Count = 0 Then Exit Sub
        Id_Number.SelectedIndex = Id_Number.Items.Count - 1
        ShowPosition()
        NumRec = Id_Number.Text
        Fill_Card(True)
    End Sub

End Class
