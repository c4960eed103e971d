' Handles keyboard and mouse input on DG, several text boxes' key filtering, popup-menu actions
' and record navigation for FrmSNA5. Grid keys and double-clicks are routed by column index:
' lookup columns fill ACombo1 through a Read_ routine, call Activation_Item(1) and preset its
' text, columns 2 to 4 call Activation_FrmAL6, and column 12 opens FrmPriceA after loading shared
' globals. Right-clicks on DG, Label9 or Label11 set which PopMnu items are visible and set
' T_NumRec and tCode, which the menu click handlers leave in place when they open their forms.
' FillDataSetAndView loads Number values from Stock_F into Id_Number. The four Move buttons step
' through that list, setting NumRec before each Fill_Card(True) call.
Partial Public Class FrmSNA5
    Inherits System.Windows.Forms.Form


    Private Sub DG_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        ' With On Error Resume Next, an exception in any branch below is swallowed and execution
        ' carries on with the next statement, so a failed cell access does not stop the handler.
        On Error Resume Next
        If DG.RowCount <= 0 Then Exit Sub
        If e.KeyCode = Keys.F2 Then
            ' F2 reaches pEditGrid by the same route DG_KeyPress uses for a typed key, but passes
            ' Chr(0) instead of a real character.
            pEditGrid(Chr(0), DG.CurrentCell.ColumnIndex, DG.CurrentCell.RowIndex)
        ElseIf e.KeyCode = Keys.F3 And DG.CurrentCell.RowIndex > 0 Then
            ' F3 copies the value from the same column of the row above; the RowIndex > 0 test
            ' keeps row 0 out, since it has no row above.
            DG.Item(DG.CurrentCell.ColumnIndex, DG.CurrentRow.Index).Value = DG.Item(DG.CurrentCell.ColumnIndex, DG.CurrentRow.Index - 1).Value
        ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 0 Then
            ' The F4 branches are tested in order and the first match wins; each column's action
            ' matches the one in DG_CellDoubleClick, so a change to one mapping must be repeated
            ' there.
            Read_Stock(ACombo1)
            Activation_Item(1)
            ACombo1.Text = DG.Item(0, DG.CurrentRow.Index).Value
        ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 1 Then
            Read_SGroup(ACombo1)
            Activation_Item(1)
            ACombo1.Text = DG.Item(1, DG.CurrentRow.Index).Value
        ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 2 Then
            ' Columns 2 and 3 pass their own value as the first or second argument of
            ' Activation_FrmAL6, column 4 passes both empty, and column 1 is always the third
            ' argument.
            Activation_FrmAL6(DG.Item(2, DG.CurrentRow.Index).Value, "", DG.Item(1, DG.CurrentRow.Index).Value, 0)
        ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 3 Then
            Activation_FrmAL6("", DG.Item(3, DG.CurrentRow.Index).Value, DG.Item(1, DG.CurrentRow.Index).Value, 0)
        ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 4 Then
            Activation_FrmAL6("", "", DG.Item(1, DG.CurrentRow.Index).Value, 0)
        ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 5 And Users_Check(11) Then
            Read_Serial(ACombo1, DG.Item(2, DG.CurrentRow.Index).Value)
            Activation_Item(1)
            ACombo1.Text = DG.Item(5, DG.CurrentRow.Index).Value
        ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 6 And Users_Check(11) Then
            Read_Text(ACombo1, "Stock_B", "Mensure")
            Activation_Item(1)
            ACombo1.Text = DG.Item(6, DG.CurrentRow.Index).Value
        ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 7 And Users_Check(11) Then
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
        ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 9 And Users_Check(11) Then
            Read_Type(ACombo1, DG.Item(2, DG.CurrentRow.Index).Value)
            Activation_Item(1)
            ACombo1.Text = DG.Item(9, DG.CurrentRow.Index).Value
        ElseIf e.KeyCode = Keys.F4 And DG.Item(2, DG.CurrentRow.Index).Value <> "" And DG.CurrentCell.ColumnIndex = 12 Then
            Dim Frm As New FrmPriceA()
            gStr = DG.Item(2, DG.CurrentRow.Index).Value
            gStr1 = DG.Item(9, DG.CurrentRow.Index).Value
            tCode = SCode.Text
            tSolM = Val(SolM.Text)
            tMoney = SMoney.Text
            If Frm.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
                ' On OK, the list text goes through CutS and then Val, so text without a leading
                ' number stores 0, while for example "12.5 x" stores 12.5; Sum_Qty then
                ' recalculates for this column and row.
                DG.Item(12, DG.CurrentRow.Index).Value = Val(CutS(Frm.List1.Text))
                Sum_Qty(DG.CurrentCell.ColumnIndex, DG.CurrentRow.Index)
            End If
        ElseIf e.KeyCode = Keys.F5 Then
            Cmd_Copy(DG, SDate)
        ElseIf e.KeyCode = Keys.F6 Then
            ' Totals are recomputed only when Cmd_Cut or Cmd_Past return True; a plain copy with
            ' F5 changes nothing, so it needs no recount.
            If Cmd_Cut(DG, SDate) Then
                SumNumbers()
            End If
        ElseIf e.KeyCode = Keys.F7 Then
            If Cmd_Past(DG, False) Then
                SumNumbers()
            End If
        ElseIf e.KeyCode = Keys.F8 Then
            DG.Rows.RemoveAt(DG.CurrentRow.Index)

            ' SumNumbers runs after the removal so the totals no longer include the deleted row.
            SumNumbers()
        ElseIf e.KeyCode = Keys.Enter Then
            ' Suppressing the key press keeps Enter away from DG_KeyPress, so pEditGrid does not
            ' receive it, and stops the grid's default move-down.
            e.SuppressKeyPress = True
            ' CCell's result is used as the target column in the current row; -1 instead sends the
            ' cursor to the next row at column CCell(DG, -1).
            i = CCell(DG, DG.CurrentCell.ColumnIndex)
            If i = -1 Then
                ' Columns 0 and 1 are captured before the move because CurrentRow changes on the
                ' next line.
                gStr = DG.Item(0, DG.CurrentRow.Index).Value
                gStr1 = DG.Item(1, DG.CurrentRow.Index).Value
                DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(CCell(DG, -1))
                ' Empty cells in the new row inherit columns 0 and 1 from the row above, column 1
                ' only when Users_Group is nonempty. Example: if the row above has "A" in column 0
                ' and the new row's column 0 is empty, it becomes "A".
                If DG.Item(0, DG.CurrentRow.Index).Value = "" Then DG.Item(0, DG.CurrentRow.Index).Value = gStr
                If DG.Item(1, DG.CurrentRow.Index).Value = "" And (Users_Group <> "") Then DG.Item(1, DG.CurrentRow.Index).Value = gStr1
            Else
                DG.CurrentCell = DG.Rows(DG.CurrentRow.Index).Cells(i)
            End If
            ' DoEvents lets pending window messages, such as repainting after the cell move, be
            ' processed before the handler returns.
            Application.DoEvents()
        End If
    End Sub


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
        ElseIf DG.CurrentCell.ColumnIndex = 5 And Users_Check(11) Then
            Read_Serial(ACombo1, DG.Item(2, DG.CurrentRow.Index).Value)
            Activation_Item(1)
            ACombo1.Text = DG.Item(5, DG.CurrentRow.Index).Value
        ElseIf DG.CurrentCell.ColumnIndex = 6 And Users_Check(11) Then
            Read_Text(ACombo1, "Stock_B", "Mensure")
            Activation_Item(1)
            ACombo1.Text = DG.Item(6, DG.CurrentRow.Index).Value
        ElseIf DG.CurrentCell.ColumnIndex = 7 And Users_Check(11) Then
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
        ElseIf DG.CurrentCell.ColumnIndex = 9 And Users_Check(11) Then
            Read_Type(ACombo1, DG.Item(2, DG.CurrentRow.Index).Value)
            Activation_Item(1)
            ACombo1.Text = DG.Item(9, DG.CurrentRow.Index).Value
        ElseIf DG.Item(2, DG.CurrentRow.Index).Value <> "" And DG.CurrentCell.ColumnIndex = 12 Then
            Dim Frm As New FrmPriceA()
            gStr = DG.Item(2, DG.CurrentRow.Index).Value
            gStr1 = DG.Item(9, DG.CurrentRow.Index).Value
            tCode = SCode.Text
            tSolM = Val(SolM.Text)
            tMoney = SMoney.Text
            If Frm.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
                DG.Item(12, DG.CurrentRow.Index).Value = Val(CutS(Frm.List1.Text))
                Sum_Qty(DG.CurrentCell.ColumnIndex, DG.CurrentRow.Index)
            End If
        End If
    End Sub

    Private Sub DG_CellClick(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG.CellClick
        ' The stored LastCol and LastRow are passed, not the clicked cell in e, so the earlier
        ' cell is finalised when bDoNotEdit is set.
        If bDoNotEdit Then PSetCellValue(LastCol, LastRow)
    End Sub

    Private Sub DG_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles DG.KeyPress
        If DG.CurrentCell Is Nothing Then Exit Sub
        pEditGrid(e.KeyChar, DG.CurrentCell.ColumnIndex, DG.CurrentCell.RowIndex)
    End Sub


    Private Sub DG_CellFormatting(sender As Object, e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        ' CellFormatting fires for every painted cell, and each time the grid-wide styles are
        ' reassigned, giving PaleTurquoise rows that alternate with White.
        DG.DefaultCellStyle.BackColor = Color.PaleTurquoise
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub

    Private Sub DG_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles DG.MouseDown
        On Error Resume Next
        If e.Button = Windows.Forms.MouseButtons.Right Then
            ' A right-click first makes the cell under the pointer current, so the menu and the
            ' lookup below act on that row; header hits give index -1 and are skipped.
            Dim hit As System.Windows.Forms.DataGridView.HitTestInfo = DG.HitTest(e.X, e.Y)
            If hit.RowIndex >= 0 And hit.ColumnIndex >= 0 Then DG.CurrentCell = DG.Item(hit.ColumnIndex, hit.RowIndex)
        End If
        If DG.RowCount = 0 Then Exit Sub
        ' Rows whose column 2 is empty get no menu.
        If DG.Item(2, DG.CurrentRow.Index).Value = "" Then Exit Sub
        If e.Button = Windows.Forms.MouseButtons.Right Then
            ' The grid menu shows ToolStripMenuItem2, Edit_E and Move_E and hides EditAC, MoveAC,
            ' ToolStripMenuItem1 and the separator; the label handlers set the opposite pattern.
            ToolStripMenuItem2.Visible = True
            ToolStripMenuItem1.Visible = False
            ToolStripSeparator12.Visible = False
            Edit_E.Visible = True
            Move_E.Visible = True
            EditAC.Visible = False
            MoveAC.Visible = False
            PopMnu.Show(MousePosition.X, MousePosition.Y)
            ' T_NumRec is reset first and then filled from Stock_A's Number for the row's column 2
            ' code. The same lookup is written for each database type; the Access form uses a
            ' positional ? placeholder, so its single parameter is bound by position.
            T_NumRec = 0
            If DatabaseType = DBType.SqlServer Then
                GSQLCmd.CommandText = "SELECT * FROM [Stock_A] Where [Code] = @Code"
                GSQLCmd.Parameters.Clear()
                ' Prefixing "" turns a Nothing cell value into an empty string before binding.
                GSQLCmd.Parameters.AddWithValue("@Code", "" & DG.Item(2, DG.CurrentRow.Index).Value)
                GDR = GSQLCmd.ExecuteReader
                GDR.Read()
                ' If no stock row matches, T_NumRec stays 0.
                If GDR.HasRows() Then
                    T_NumRec = GDR("Number")
                End If
                ' The reader is closed and the parameters cleared because the same command and
                ' reader objects are used again by later queries.
                GDR.Close()
                GSQLCmd.Parameters.Clear()
            ElseIf DatabaseType = DBType.Access Then
                AccessCmd.CommandText = "SELECT * FROM [Stock_A] Where [Code] = ?"
                AccessCmd.Parameters.Clear()
                AccessCmd.Parameters.AddWithValue("@Code", "" & DG.Item(2, DG.CurrentRow.Index).Value)
                AccessDR = AccessCmd.ExecuteReader
                AccessDR.Read()
                If AccessDR.HasRows() Then
                    T_NumRec = AccessDR("Number")
                End If
                AccessDR.Close()
                AccessCmd.Parameters.Clear()
            ElseIf DatabaseType = DBType.MySQL Then
                MySQLCmd.CommandText = "SELECT * FROM Stock_A Where Code = @Code"
                MySQLCmd.Parameters.Clear()
                MySQLCmd.Parameters.AddWithValue("@Code", "" & DG.Item(2, DG.CurrentRow.Index).Value)
                MyDR = MySQLCmd.ExecuteReader
                MyDR.Read()
                If MyDR.HasRows() Then
                    T_NumRec = MyDR.Item("Number")
                End If
                MyDR.Close()
                MySQLCmd.Parameters.Clear()
            End If
            ' tCode and tGroup take the row's code and group for use by the menu items.
            tCode = DG.Item(2, DG.CurrentRow.Index).Value
            tGroup = DG.Item(1, DG.CurrentRow.Index).Value
        End If
    End Sub

    Private Sub SName_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles Text1.KeyPress, ACombo1.KeyPress, NumInv.KeyPress, SName.KeyPress, Note.KeyPress, RMoney.KeyPress, CCode.KeyPress, Customer.KeyPress, SalesMan.KeyPress
        ' Typed single quotes are dropped in all these boxes; text pasted in does not raise
        ' KeyPress and so is not filtered here.
        If e.KeyChar = "'" Then e.Handled = True
    End Sub

    Private Sub NumB_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles SCode.KeyPress
        ' SCode accepts backspace (8), minus (45) and digits 48 to 57. The minus is allowed at any
        ' position, so "1-2" is accepted as typed.
        If Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 45 Or (Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    Private Sub SolM_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles SolM.KeyPress, Discount.KeyPress, SolH.KeyPress, PayTime.KeyPress
        ' This group also accepts the period (46), so "1.5" can be typed in SolM or Discount, but
        ' not in SCode.
        If Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 45 Or Asc(e.KeyChar) = 46 Or (Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub


    Private Sub Label11_MouseDown(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles Label11.MouseDown
        ' NumCode 0 means nothing to act on; otherwise the label menu shows EditAC, MoveAC and the
        ' separator, and T_NumRec and tCode take NumCode and SCode.Text.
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


    Private Sub Label9_MouseDown(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles Label9.MouseDown
        ' Same pattern as Label11, using NCustomer and CCode.Text in place of NumCode and
        ' SCode.Text.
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

    Private Sub EditAC_Click(sender As System.Object, e As System.EventArgs) Handles EditAC.Click
        On Error Resume Next
        Dim Frm As New FrmANA2()
        ' New_Edit(1), Is_Save(1) and GSearch(2) are set before FrmANA2 is created and shown;
        ' Users_Check(10) chooses a modeless Show over a modal ShowDialog.
        New_Edit(1) = Users_EmpChk(12)
        Is_Save(1) = False
        GSearch(2) = ""
        If Users_Check(10) Then
            Frm.Show(Me)
        Else
            Frm.ShowDialog(Me)
        End If
    End Sub

    Private Sub MoveAC_Click(sender As System.Object, e As System.EventArgs) Handles MoveAC.Click
        Dim Frm As New FrmIAA2()
        If Users_Check(10) Then
            Frm.Show(Me)
        Else
            Frm.ShowDialog(Me)
        End If
    End Sub

    Private Sub Edit_E_Click(sender As System.Object, e As System.EventArgs) Handles Edit_E.Click
        On Error Resume Next
        Dim Frm As New FrmANA6()
        ' Edit_E uses slot 3 of Is_Save and New_Edit and clears GSearch(1), taking its flag from
        ' Users_CheckL(12) where EditAC uses Users_EmpChk(12).
        Is_Save(3) = False
        GSearch(1) = ""
        New_Edit(3) = Users_CheckL(12)
        If Users_Check(10) Then
            Frm.Show(Me)
        Else
            Frm.ShowDialog(Me)
        End If
    End Sub

    Private Sub Move_E_Click(sender As System.Object, e As System.EventArgs) Handles Move_E.Click
        Dim Frm As New FrmBAA44
        ' tMensure and tColor are cleared before FrmBAA44 is opened.
        tMensure = ""
        tColor = ""
        If Users_Check(10) Then
            Frm.Show(Me)
        Else
            Frm.ShowDialog(Me)
        End If
    End Sub

    Private Sub Label40_Click(sender As System.Object, e As System.EventArgs) Handles Label40.Click
        ' With NumRec 0 there is nothing to show; otherwise tNumInv, F_Date and CardG_SP are set
        ' before FrmSEA3 opens modally.
        If NumRec = 0 Then Exit Sub
        Dim rpt As New FrmSEA3
        tNumInv = NumRec
        F_Date = SDate.Value
        CardG_SP = True
        rpt.ShowDialog(Me)

    End Sub


    Private Sub FillDataSetAndView()
        On Error Resume Next
        Dim h As Integer = 0
        Dim i As Integer
        ' With no current record, the navigation panel is hidden, and DG moves up to top 179 and
        ' grows by 25 pixels to fill the space.
        If NumRec = 0 Then
            FlowLayoutPanel1.Visible = False
            DG.Top = 179
            DG.Height = DG.Height + 25
            Exit Sub
        End If
        ' Sorted is off so the list keeps the query's Date, NumB order instead of being re-sorted
        ' as strings.
        Id_Number.Sorted = False
        ' The query is built only when GSearch(3) is empty, so a preset GSearch(3) is used as it
        ' stands. Quotes in NoInv are doubled, and unless Users_CheckL(116) is true an SP filter
        ' is added, written 'False' for SQL Server and bare False otherwise.
        If GSearch(3) = "" Then
            GSearch(3) = "SELECT Number FROM Stock_F Where NoInv = '" & Replace(NoInv, "'", "''") & "'"
            If Users_CheckL(116) = False And DatabaseType = DBType.SqlServer Then GSearch(3) = GSearch(3) & " And SP = 'False'"
            If Users_CheckL(116) = False And DatabaseType <> DBType.SqlServer Then GSearch(3) = GSearch(3) & " And SP = False"
            GSearch(3) = GSearch(3) & " Order By Date, NumB"
        End If
        Read_To_DataSet(GSearch(3), "Stock_F", DS)
        For i = 0 To DS.Tables("Stock_F").Rows.Count - 1
            Id_Number.Items.Add(DS.Tables("Stock_F").Rows(i)("Number").ToString)
            ' h keeps the index of the row whose Number equals NumRec and stays 0 when none
            ' matches. Example: Numbers 5, 9 and 12 with NumRec 9 give h = 1.
            If NumRec = DS.Tables("Stock_F").Rows(i)("Number").ToString Then h = i
        Next
        ' DS's rows are cleared once they are copied into Id_Number, so no rows are left over for
        ' later fills into DS.
        DS.Clear()
        Id_Number.SelectedIndex = h
    End Sub


    Private Sub ShowPosition()
        ' The position is 1-based: index 1 of 3 items shows "2  Of  3".
        SFindText.Text = CStr(Id_Number.SelectedIndex + 1) & "  Of  " & CStr(Id_Number.Items.Count)
    End Sub

    Private Sub MoveFirst_Click(sender As System.Object, e As System.EventArgs) Handles MoveFirst.Click
        ' Each move follows the same order: select the index, update the position text, set NumRec
        ' from the selected text, then call Fill_Card(True), which runs after NumRec has been
        ' updated.
        If Id_Number.Items.Count = 0 Then Exit Sub
        Id_Number.SelectedIndex = 0
        ShowPosition()
        NumRec = Id_Number.Text
        Fill_Card(True)
    End Sub

    Private Sub MovePrevious_Click(sender As System.Object, e As System.EventArgs) Handles MovePrevious.Click
        ' An index of 0, or -1 when nothing is selected, stops the move back.
        If Id_Number.SelectedIndex <= 0 Then Exit Sub
        Id_Number.SelectedIndex = Id_Number.SelectedIndex - 1
        ShowPosition()
        NumRec = Id_Number.Text
        Fill_Card(True)
    End Sub

    Private Sub MoveNext_Click(sender As System.Object, e As System.EventArgs) Handles MoveNext.Click
        ' Stops at the last index; with an empty list, -1 >= -1 also exits.
        If Id_Number.SelectedIndex >= Id_Number.Items.Count - 1 Then Exit Sub
        Id_Number.SelectedIndex = Id_Number.SelectedIndex + 1
        ShowPosition()
        NumRec = Id_Number.Text
        Fill_Card(True)
    End Sub

    Private Sub MoveLast_Click(sender As System.Object, e As System.EventArgs) Handles MoveLast.Click
        If Id_Number.Items.Count = 0 Then Exit Sub
        ' For 4 items, the last index selected is 3.
        Id_Number.SelectedIndex = Id_Number.Items.Count - 1
        ShowPosition()
        NumRec = Id_Number.Text
        Fill_Card(True)
    End Sub

End Class
