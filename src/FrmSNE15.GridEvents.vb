' Handles DG's keyboard and mouse events, the context-menu entries and the record navigation list
' for the same form. A key or double click in a given column loads ACombo1 with choices or opens a
' lookup form. The chosen value comes back through pEditGrid, PSetCellValue and the editor
' handlers in the form-events part. Right clicks on DG, Label11 or Label9 set T_NumRec and tCode
' before PopMnu's entries open the matching form. FillDataSetAndView fills Id_Number from Stock_F,
' and ShowPosition reports where NumRec sits in it.
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient
Partial Public Class FrmSNE15
    Inherits System.Windows.Forms.Form

    Private Sub DG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        On Error Resume Next
        ' With no rows, every key is ignored, since each branch below reads DG.CurrentRow.
        If DG.RowCount <= 0 Then Exit Sub
        If e.KeyCode = Keys.F2 Then
            ' F2 starts editing the current cell, passing Chr(0) in place of a typed character.
            pEditGrid(Chr(0), DG.CurrentCell.ColumnIndex, DG.CurrentCell.RowIndex)
        ElseIf e.KeyCode = Keys.F3 And DG.CurrentCell.RowIndex > 0 Then
            ' F3 copies the value from the same column of the row above; it is skipped on the
            ' first row, which has none above it.
            DG.Item(DG.CurrentCell.ColumnIndex, DG.CurrentRow.Index).Value = DG.Item(DG.CurrentCell.ColumnIndex, (DG.CurrentRow.Index) - 1).Value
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
            Read_Type(ACombo1, DG.Item(2, DG.CurrentRow.Index).Value)
            Activation_Item(1)
            ACombo1.Text = DG.Item(9, DG.CurrentRow.Index).Value
        ElseIf e.KeyCode = Keys.F4 And DG.Item(2, DG.CurrentRow.Index).Value <> "" And DG.CurrentCell.ColumnIndex = 12 Then
            Dim Fr As New FrmPriceE
            gStr = DG.Item(2, DG.CurrentRow.Index).Value
            gStr1 = DG.Item(9, DG.CurrentRow.Index).Value
            tCode = SCode.Text
            tSolM = Val(SolM.Text)
            tMoney = SMoney.Text
            If Fr.ShowDialog(Me) = DialogResult.OK Then
                DG.Item(12, DG.CurrentRow.Index).Value = Val(CutS(Fr.List1.Text))
                Sum_Qty(DG.CurrentCell.ColumnIndex, DG.CurrentRow.Index)
            End If
        ElseIf e.KeyCode = Keys.F5 Then
            ' F5 copies. F6 cuts and F7 pastes, and those two recompute both SumNumbers passes
            ' only when the call returns True.
            Cmd_Copy(DG, SDate)
        ElseIf e.KeyCode = Keys.F6 Then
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
            ' F8 deletes the current row without a prompt and then recomputes both totals.
            DG.Rows.RemoveAt(DG.CurrentRow.Index)
            SumNumbers(1, False)
            SumNumbers(2, False)
        ElseIf e.KeyCode = Keys.Return Then
            ' Enter is suppressed so DG does not also move down by itself. The handler then
            ' applies the editors' next-cell rule: a CCell result of -1 moves to the CCell(DG, -1)
            ' column of the next row and carries blank columns 0 and 1 from the row above.
            ' Application.DoEvents lets the move be processed before the handler returns.
            e.SuppressKeyPress = True
            i = CCell(DG, DG.CurrentCell.ColumnIndex)
            If i = -1 Then
                gStr = DG.Item(0, DG.CurrentRow.Index).Value
                gStr1 = DG.Item(1, DG.CurrentRow.Index).Value
                DG.CurrentCell = DG.Rows.Item(DG.CurrentRow.Index + 1).Cells(CCell(DG, -1))
                If DG.Item(0, DG.CurrentRow.Index).Value = "" Then DG.Item(0, DG.CurrentRow.Index).Value = gStr
                If DG.Item(1, DG.CurrentRow.Index).Value = "" And Users_Group <> "" Then DG.Item(1, DG.CurrentRow.Index).Value = gStr1
            Else
                DG.CurrentCell = DG.Rows.Item(DG.CurrentRow.Index).Cells(i)
            End If
            Application.DoEvents()
        End If
    End Sub

    Private Sub DG_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG.CellDoubleClick
        ' Double click mirrors the F4 branches of DG_KeyDown column for column, without the key
        ' test; the guard covers the case where DG has no current cell.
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
            Dim Fr As New FrmPriceE
            gStr = DG.Item(2, DG.CurrentRow.Index).Value
            gStr1 = DG.Item(9, DG.CurrentRow.Index).Value
            tCode = SCode.Text
            tSolM = Val(SolM.Text)
            tMoney = SMoney.Text
            If Fr.ShowDialog(Me) = DialogResult.OK Then
                DG.Item(12, DG.CurrentRow.Index).Value = Val(CutS(Fr.List1.Text))
                Sum_Qty(DG.CurrentCell.ColumnIndex, DG.CurrentRow.Index)
            End If
        End If
    End Sub

    Private Sub DG_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG.CellClick
        ' Clicking a cell while bDoNotEdit is True first writes the pending value to
        ' LastCol/LastRow, before the current cell changes.
        If bDoNotEdit = True Then PSetCellValue(LastCol, LastRow)
    End Sub

    Private Sub DG_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DG.KeyPress
        If DG.CurrentCell Is Nothing Then Exit Sub
        ' Every character typed on DG is handed to pEditGrid along with the current cell's
        ' position.
        pEditGrid(e.KeyChar, DG.CurrentCell.ColumnIndex, DG.CurrentCell.RowIndex)
    End Sub

    Private Sub DG_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        ' The row colours are set again on every formatting call: default rows pink, alternating
        ' rows white.
        DG.DefaultCellStyle.BackColor = Color.LightPink
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
        Dim R As Color
    End Sub

    Private Sub DG_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DG.MouseDown
        On Error Resume Next
        ' A right click first makes the cell under the pointer current. Hits on headers or empty
        ' space give a negative index and leave the current cell unchanged.
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim hit As System.Windows.Forms.DataGridView.HitTestInfo = DG.HitTest(e.X, e.Y)
            If hit.RowIndex >= 0 And hit.ColumnIndex >= 0 Then DG.CurrentCell = DG.Item(hit.ColumnIndex, hit.RowIndex)
        End If
        If DG.RowCount = 0 Then Exit Sub
        ' Only rows with a code in column 2 get the menu. The entries Edit_E and Move_E are shown
        ' and EditAC and MoveAC are hidden.
        If DG.Item(2, DG.CurrentRow.Index).Value = "" Then Exit Sub
        If e.Button = Windows.Forms.MouseButtons.Right Then
            ToolStripMenuItem2.Visible = True
            ToolStripMenuItem1.Visible = False
            ToolStripSeparator12.Visible = False
            Edit_E.Visible = True
            Move_E.Visible = True
            EditAC.Visible = False
            MoveAC.Visible = False
            PopMnu.Show(MousePosition.X, MousePosition.Y)
            ' T_NumRec is reset to 0 and then set to the Stock_A Number for the row's code, using
            ' one parameterized query per DatabaseType. Parameters are cleared before and after,
            ' so the shared commands carry none into later calls.
            T_NumRec = 0
            If (DatabaseType = DBType.SqlServer) Then
                GSQLCmd.CommandText = "SELECT * FROM [Stock_A] Where [Code] = @Code"
                GSQLCmd.Parameters.Clear()
                GSQLCmd.Parameters.AddWithValue("@Code", Convert.ToString(DG.Item(2, DG.CurrentRow.Index).Value))
                GDR = GSQLCmd.ExecuteReader
                GDR.Read()
                ' When no stock row matches the code, T_NumRec stays 0.
                If GDR.HasRows() Then T_NumRec = GDR.Item("Number")
                GDR.Close()
                GSQLCmd.Parameters.Clear()
            ElseIf (DatabaseType = DBType.Access) Then
                AccessCmd.CommandText = "SELECT * FROM [Stock_A] Where [Code] = ?"
                AccessCmd.Parameters.Clear()
                AccessCmd.Parameters.AddWithValue("?", Convert.ToString(DG.Item(2, DG.CurrentRow.Index).Value))
                AccessDR = AccessCmd.ExecuteReader
                AccessDR.Read()
                If AccessDR.HasRows() Then T_NumRec = AccessDR.Item("Number")
                AccessDR.Close()
                AccessCmd.Parameters.Clear()
            ElseIf (DatabaseType = DBType.MySQL) Then
                MySQLCmd.CommandText = "SELECT * FROM Stock_A Where Code = @Code"
                MySQLCmd.Parameters.Clear()
                MySQLCmd.Parameters.AddWithValue("@Code", Convert.ToString(DG.Item(2, DG.CurrentRow.Index).Value))
                MyDR = MySQLCmd.ExecuteReader
                MyDR.Read()
                If MyDR.HasRows() Then T_NumRec = MyDR.Item("Number")
                MyDR.Close()
                MySQLCmd.Parameters.Clear()
            End If
            ' tCode and tGroup take the row's column 2 and column 1 values.
            tCode = DG.Item(2, DG.CurrentRow.Index).Value
            tGroup = DG.Item(1, DG.CurrentRow.Index).Value
        End If
    End Sub

    Private Sub SName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Text1.KeyPress, ACombo1.KeyPress, NumInv.KeyPress, SName.KeyPress, Note.KeyPress, RMoney.KeyPress, NumOrder.KeyPress, CCode.KeyPress, Customer.KeyPress, SalesMan.KeyPress
        ' Typed single quotes are discarded in these boxes.
        If e.KeyChar = "'" Then e.Handled = True
    End Sub

    Private Sub NumB_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles SCode.KeyPress
        ' SCode accepts only Backspace (8), the minus sign (45) and the digits 0 to 9 (48 to 57);
        ' every other key is swallowed.
        If Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 45 Or (Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57) Then e.Handled = False Else e.Handled = True
    End Sub

    Private Sub SolM_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles SolM.KeyPress, PayTime.KeyPress, Discount.KeyPress, SolH.KeyPress, SolOther.KeyPress, SolD.KeyPress
        ' Same filter for these numeric fields, adding the decimal point (46).
        If Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 45 Or Asc(e.KeyChar) = 46 Or (Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57) Then e.Handled = False Else e.Handled = True
    End Sub

    Private Sub Label11_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Label11.MouseDown
        ' Nothing happens while NumCode is 0. Otherwise a right click shows only EditAC and MoveAC
        ' and sets T_NumRec and tCode to the SCode account.
        If NumCode = 0 Then Exit Sub
        If e.Button = Windows.Forms.MouseButtons.Right Then
            EditAC.Visible = True : MoveAC.Visible = True : Edit_E.Visible = False : Move_E.Visible = False : ToolStripMenuItem1.Visible = False : ToolStripSeparator12.Visible = True : ToolStripMenuItem2.Visible = False
            PopMnu.Show(MousePosition.X, MousePosition.Y)
            T_NumRec = NumCode
            tCode = SCode.Text
        End If
    End Sub

    Private Sub Label9_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Label9.MouseDown
        ' Same as Label11, but for the CCode account, using NCustomer.
        If NCustomer = 0 Then Exit Sub
        If e.Button = Windows.Forms.MouseButtons.Right Then
            EditAC.Visible = True : MoveAC.Visible = True : Edit_E.Visible = False : Move_E.Visible = False : ToolStripMenuItem1.Visible = False : ToolStripSeparator12.Visible = True : ToolStripMenuItem2.Visible = False
            PopMnu.Show(MousePosition.X, MousePosition.Y)
            T_NumRec = NCustomer
            tCode = CCode.Text
        End If
    End Sub

    Private Sub EditAC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditAC.Click
        On Error Resume Next
        Dim Fr As New FrmANE2
        ' New_Edit(1), Is_Save(1) and GSearch(2) are set before FrmANE2 opens. Users_Check(10)
        ' selects a modeless Show over a modal ShowDialog.
        New_Edit(1) = Users_EmpChk(12)
        Is_Save(1) = False
        GSearch(2) = ""
        If Users_Check(10) = True Then Fr.Show(Me) Else Fr.ShowDialog(Me)
    End Sub

    Private Sub MoveAC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveAC.Click
        Dim Fr As New FrmIAE2
        If Users_Check(10) = True Then Fr.Show(Me) Else Fr.ShowDialog(Me)
    End Sub

    Private Sub Edit_E_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Edit_E.Click
        On Error Resume Next
        Dim fr As New FrmANE6
        ' Same pattern for FrmANE6, using slot 3 and GSearch(1), with New_Edit(3) taken from
        ' Users_CheckL(12).
        Is_Save(3) = False
        GSearch(1) = ""
        New_Edit(3) = Users_CheckL(12)
        If Users_Check(10) = True Then fr.Show(Me) Else fr.ShowDialog(Me)
    End Sub

    Private Sub Move_E_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Move_E.Click
        Dim fr As New FrmBAE44
        ' tMensure and tColor are cleared before FrmBAE44 opens.
        tMensure = ""
        tColor = ""
        If Users_Check(10) = True Then fr.Show(Me) Else fr.ShowDialog(Me)
    End Sub

    Private Sub Label21_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label21.Click
        On Error Resume Next
        ' Nothing is printed while NumRec is 0. Otherwise the Stock_F row and the ACC_D_E rows of
        ' Type 0 for this NumDoc with nonzero E_Maden + E_Daen, ordered by E_Date then Number, are
        ' read into DS. They are passed to Print_Crystal with 155, and DS is cleared afterwards.
        If NumRec = 0 Then Exit Sub

        Read_To_DataSet("SELECT * FROM Stock_F Where [Number] = " & NumRec, "Stock_F", DS)
        Read_To_DataSet("SELECT * FROM ACC_D_E Where [Type] = 0 And [NumDoc] = " & NumRec & " And (E_Maden + E_Daen) <> 0 Order By E_Date, [Number]", "ACC_D_E", DS)
        ClassReportE.Print_Crystal(DS, 155, True)
        DS.Clear()
    End Sub

    Private Sub Label40_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label40.Click
        ' FrmSEE3 receives the record through tNumInv, F_Date and CardG_SP and opens modally.
        If NumRec <> 0 Then
            Dim F As New FrmSEE3
            tNumInv = NumRec
            F_Date = SDate.Value
            CardG_SP = True
            Call F.ShowDialog(Me)
        End If
    End Sub

    Private Sub FillDataSetAndView()
        On Error Resume Next
        Dim TxtPosi As Integer = 0

        ' With NumRec 0, no list is built. FlowLayoutPanel1 is hidden, and DG is moved up to 179
        ' and grows 25 to take the freed space.
        If NumRec <> 0 Then

            ' Sorting stays off so Id_Number keeps the query order, which the index kept in
            ' TxtPosi depends on.
            Id_Number.Sorted = False
            ' GSearch(3) is built only when empty, so a query already stored there is reused as
            ' is. It selects Stock_F numbers with the current NoInv and adds SP or Send conditions
            ' when Users_EmpChk(36), (37) or (38) is False. The booleans are written as quoted
            ' 'True'/'False' for SQL Server and bare True/False otherwise, and rows are ordered by
            ' Date then NumB.
            If GSearch(3) = "" Then
                GSearch(3) = "SELECT Number FROM Stock_F Where NoInvE = '" & Replace(NoInv, "'", "''") & "'"
                If Users_EmpChk(36) = False And DatabaseType = DBType.SqlServer Then GSearch(3) = GSearch(3) & " And SP = 'False'"
                If Users_EmpChk(36) = False And DatabaseType <> DBType.SqlServer Then GSearch(3) = GSearch(3) & " And SP = False"
                If Users_EmpChk(37) = False And DatabaseType = DBType.SqlServer Then GSearch(3) = GSearch(3) & " And Send = 'False'"
                If Users_EmpChk(37) = False And DatabaseType <> DBType.SqlServer Then GSearch(3) = GSearch(3) & " And Send = False"
                If Users_EmpChk(38) = False And DatabaseType = DBType.SqlServer Then GSearch(3) = GSearch(3) & " And Send = 'True'"
                If Users_EmpChk(38) = False And DatabaseType <> DBType.SqlServer Then GSearch(3) = GSearch(3) & " And Send = True"
                GSearch(3) = GSearch(3) & " Order By Date, NumB"
            End If

            Read_To_DataSet(GSearch(3), "Stock_F", DS)

            ' TxtPosi records where NumRec falls in the list: for Numbers 12, 15 and 19 with
            ' NumRec 15, it becomes 1. If NumRec is missing, it stays 0 and the first entry is
            ' selected.
            For n As Integer = 0 To DS.Tables("Stock_F").Rows.Count - 1
                Id_Number.Items.Add(DS.Tables("Stock_F").Rows(n).Item("Number").ToString)
                If NumRec = DS.Tables("Stock_F").Rows(n).Item("Number").ToString Then TxtPosi = n
            Next n
            DS.Clear()
            Id_Number.SelectedIndex = TxtPosi
        Else
            FlowLayoutPanel1.Visible = False
            DG.Top = 179
            DG.Height += 25
        End If
    End Sub

    Private Sub ShowPosition()
        ' Shows the 1-based position and the count, so the example above reads "2  Of  3". With an
        ' empty list, SelectedIndex is -1 and it shows "0  Of  0".
        SFindText.Text = Id_Number.SelectedIndex + 1 & "  Of  " & Id_Number.Items.Count
    End Sub

End Class
