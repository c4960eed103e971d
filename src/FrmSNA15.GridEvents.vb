' Handles the keyboard, mouse and click events of the item grid DG and of several header labels on
' the form. F-keys copy, cut, paste or delete rows, and Enter moves to the next cell given by
' CCell. F4 or a double click opens a picker for the current column. Right-clicks fill the shared
' values T_NumRec, tCode and tGroup and show PopMnu. The PopMnu item handlers then open other
' forms that read those shared values. FillDataSetAndView loads the record numbers behind the
' navigator Id_Number, and ShowPosition reports which one is selected.
Imports System.Data.OleDb
Imports CrystalDecisions.CrystalReports.Engine
Imports MySql.Data.MySqlClient

Partial Public Class FrmSNA15
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' With On Error Resume Next, any statement that throws is skipped and the next one runs. For
    ''' example, when Enter is pressed on the last row, Rows(Index + 1) does not exist, so that
    ''' assignment is skipped and the rest of the branch still runs against the current row. Nothing
    ''' happens at all when the grid has no rows.
    ''' </summary>
    Private Sub DG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        On Error Resume Next
        If DG.RowCount > 0 Then
            If e.KeyCode = Keys.F2 Then
                ' F2 passes Chr(0) to pEditGrid, the same routine DG_KeyPress calls with the typed
                ' character.
                pEditGrid(Chr(0), DG.CurrentCell.ColumnIndex, DG.CurrentCell.RowIndex)
            ElseIf e.KeyCode = Keys.F3 And DG.CurrentCell.RowIndex > 0 Then
                ' F3 copies the value from the cell directly above in the same column. The
                ' RowIndex > 0 test keeps row 0 out, since it has nothing above it.
                DG.Item(DG.CurrentCell.ColumnIndex, DG.CurrentRow.Index).Value = DG.Item(DG.CurrentCell.ColumnIndex, DG.CurrentRow.Index - 1).Value
            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 0 Then
                ' F4 on column 0 follows a fixed order. ACombo1 is filled through Read_Stock
                ' first, then Activation_Item(1) is called, and only then is the combo text set to
                ' the cell's current value.
                Read_Stock(ACombo1)
                Activation_Item(1)
                ACombo1.Text = DG.Item(0, DG.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 1 Then
                Read_SGroup(ACombo1)
                Activation_Item(1)
                ACombo1.Text = DG.Item(1, DG.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 2 Then
                ' Columns 2, 3 and 4 open Activation_FrmAL6 with either the code, the name or
                ' neither. Each call also passes the column 1 value of the current row.
                Activation_FrmAL6(DG.Item(2, DG.CurrentRow.Index).Value, "", DG.Item(1, DG.CurrentRow.Index).Value, 0)
            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 3 Then
                Activation_FrmAL6("", DG.Item(3, DG.CurrentRow.Index).Value, DG.Item(1, DG.CurrentRow.Index).Value, 0)
            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 4 Then
                Activation_FrmAL6("", "", DG.Item(1, DG.CurrentRow.Index).Value, 0)
            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 5 And Users_Check(11) Then
                ' Columns 5 to 9 hold different fields depending on Users_Check(11), matching how
                ' Ref fills them. With the flag set, column 5 is Serial, 6 is Mensure, 7 is Color
                ' and 9 is Type. Without it, column 5 is Mensure and 6 is Color. These F4 branches
                ' pick their picker to match that layout.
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
            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 5 And Not Users_Check(11) Then
                Read_Text(ACombo1, "Stock_B", "Mensure")
                Activation_Item(1)
                ACombo1.Text = DG.Item(5, DG.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 6 And Not Users_Check(11) Then
                Read_Text(ACombo1, "Stock_B", "Color")
                Activation_Item(1)
                ACombo1.Text = DG.Item(6, DG.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 9 And Users_Check(11) Then
                ' Column 9 gets a Type picker only when Users_Check(11) is set. Otherwise Ref
                ' fills column 9 with Qty, so F4 there does nothing.
                Read_Type(ACombo1, DG.Item(2, DG.CurrentRow.Index).Value)
                Activation_Item(1)
                ACombo1.Text = DG.Item(9, DG.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.F4 And DG.Item(2, DG.CurrentRow.Index).Value <> "" And DG.CurrentCell.ColumnIndex = 12 Then
                ' The price picker for column 12 (UPrice) runs only when column 2 holds a code.
                ' Its inputs go through the shared values gStr, gStr1, tCode, tSolM and tMoney,
                ' which must be set before ShowDialog.
                Dim FrmX As New FrmPriceA
                gStr = DG.Item(2, DG.CurrentRow.Index).Value
                gStr1 = DG.Item(9, DG.CurrentRow.Index).Value
                tCode = SCode.Text
                tSolM = Val(SolM.Text)
                tMoney = SMoney.Text
                If FrmX.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
                    ' On OK, the text selected in List1 is run through CutS and then Val, and the
                    ' result is stored in column 12. Sum_Qty is then called with the current
                    ' column and row.
                    DG.Item(12, DG.CurrentRow.Index).Value = Val(CutS(FrmX.List1.Text))
                    Sum_Qty(DG.CurrentCell.ColumnIndex, DG.CurrentRow.Index)
                End If
            ElseIf e.KeyCode = Keys.F5 Then
                ' F6 and F7 recalculate the totals through SumNumbers(1) and SumNumbers(2) only
                ' when Cmd_Cut or Cmd_Past returns True. F5 only copies, so no recalculation
                ' follows it.
                Cmd_Copy(DG, SDate)
            ElseIf e.KeyCode = Keys.F6 Then
                If Cmd_Cut(DG, SDate) Then
                    SumNumbers(1, False)
                    SumNumbers(2, False)
                End If
            ElseIf e.KeyCode = Keys.F7 Then
                If Cmd_Past(DG, False) Then
                    SumNumbers(1, False)
                    SumNumbers(2, False)
                End If
            ElseIf e.KeyCode = Keys.F8 Then
                ' F8 removes the current row without asking and then recalculates both SumNumbers
                ' totals.
                DG.Rows.RemoveAt(DG.CurrentRow.Index)
                SumNumbers(1, False)
                SumNumbers(2, False)
            ElseIf e.KeyCode = Keys.Enter Then
                ' SuppressKeyPress stops the grid from applying its own Enter handling, so the
                ' cell chosen by CCell is the only move. CCell returns -1 when the current column
                ' is the last one to visit, and the code then jumps to the next row.
                e.SuppressKeyPress = True
                i = CCell(DG, DG.CurrentCell.ColumnIndex)
                If i = -1 Then
                    ' Columns 0 and 1 are captured before CurrentCell moves, because CurrentRow
                    ' refers to the new row afterwards. For example, if row 3 has "Main" in column
                    ' 0 and Enter is pressed at the row's end, an empty column 0 in row 4 becomes
                    ' "Main". Column 1 is carried over only when Users_Group is not empty.
                    gStr = DG.Item(0, DG.CurrentRow.Index).Value
                    gStr1 = DG.Item(1, DG.CurrentRow.Index).Value
                    DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(CCell(DG, -1))
                    If DG.Item(0, DG.CurrentRow.Index).Value = "" Then DG.Item(0, DG.CurrentRow.Index).Value = gStr
                    If DG.Item(1, DG.CurrentRow.Index).Value = "" And Users_Group <> "" Then DG.Item(1, DG.CurrentRow.Index).Value = gStr1
                Else
                    DG.CurrentCell = DG.Rows(DG.CurrentRow.Index).Cells(i)
                End If
                ' DoEvents lets the grid process pending messages after the cell change.
                Application.DoEvents()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Mirrors the F4 branches of DG_KeyDown column by column. This handler has no On Error, and
    ''' the CurrentCell check is its only guard.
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
            Dim FrmX As New FrmPriceA
            gStr = DG.Item(2, DG.CurrentRow.Index).Value
            gStr1 = DG.Item(9, DG.CurrentRow.Index).Value
            tCode = SCode.Text
            tSolM = Val(SolM.Text)
            tMoney = SMoney.Text
            If FrmX.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
                DG.Item(12, DG.CurrentRow.Index).Value = Val(CutS(FrmX.List1.Text))
                Sum_Qty(DG.CurrentCell.ColumnIndex, DG.CurrentRow.Index)
            End If
        End If
    End Sub

    Private Sub DG_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG.CellClick
        ' When bDoNotEdit is set, any click calls PSetCellValue with the stored LastCol and
        ' LastRow, not with the clicked cell.
        If bDoNotEdit Then Call PSetCellValue(LastCol, LastRow)
    End Sub
    Private Sub DG_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DG.KeyPress
        If DG.CurrentCell Is Nothing Then Exit Sub
        ' Every typed character is forwarded to pEditGrid together with the current column and
        ' row.
        Call pEditGrid(e.KeyChar, DG.CurrentCell.ColumnIndex, DG.CurrentCell.RowIndex)
    End Sub
    Private Sub DG_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        ' Sets the default and alternating back colours on every formatting call, which gives rows
        ' alternating between pink and white.
        DG.DefaultCellStyle.BackColor = Color.LightPink
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub
    Private Sub DG_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DG.MouseDown
        ' A right-click first moves CurrentCell to the cell under the pointer, so the lookup below
        ' reads the row that was clicked. Clicks on headers, where the index is negative, leave
        ' the selection unchanged.
        On Error Resume Next
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim hit As System.Windows.Forms.DataGridView.HitTestInfo = DG.HitTest(e.X, e.Y)
            If hit.RowIndex >= 0 And hit.ColumnIndex >= 0 Then DG.CurrentCell = DG.Item(hit.ColumnIndex, hit.RowIndex)
        End If
        ' Stops when there are no rows or column 2 holds no code. Because this check comes after
        ' the right-click selection, it tests the clicked row.
        If DG.RowCount = 0 OrElse DG.Item(2, DG.CurrentRow.Index).Value = "" Then Exit Sub
        If e.Button = Windows.Forms.MouseButtons.Right Then
            ' Shows only the item-related menu entries (Edit_E, Move_E, ToolStripMenuItem2) and
            ' hides the account entries that the label handlers use.
            ToolStripMenuItem2.Visible = True
            ToolStripMenuItem1.Visible = False
            ToolStripSeparator12.Visible = False
            Edit_E.Visible = True
            Move_E.Visible = True
            EditAC.Visible = False
            MoveAC.Visible = False
            PopMnu.Show(MousePosition.X, MousePosition.Y)
            ' T_NumRec is reset to 0 before the lookup, so a code that is not found in Stock_A
            ' leaves 0 for the menu handlers.
            T_NumRec = 0
            If DatabaseType = DBType.SqlServer Then
                ' Appending "" turns an unset cell value into an empty string. Single quotes are
                ' doubled so the code fits inside the SQL literal.
                GSQLCmd.CommandText = "SELECT * FROM [Stock_A] Where [Code] = '" & Replace(DG.Item(2, DG.CurrentRow.Index).Value & "", "'", "''") & "'"
                GDR = GSQLCmd.ExecuteReader
                GDR.Read()
                ' When no Stock_A row matches, T_NumRec stays 0.
                If GDR.HasRows = True Then
                    T_NumRec = GDR.Item("Number")
                End If
                GDR.Close()
            ElseIf DatabaseType = DBType.Access Then
                AccessCmd.CommandText = "SELECT * FROM [Stock_A] Where [Code] = '" & Replace(DG.Item(2, DG.CurrentRow.Index).Value & "", "'", "''") & "'"
                AccessDR = AccessCmd.ExecuteReader
                AccessDR.Read()
                If AccessDR.HasRows = True Then
                    T_NumRec = AccessDR.Item("Number")
                End If
                AccessDR.Close()
            ElseIf DatabaseType = DBType.MySQL Then
                ' The MySQL branch also doubles backslashes before doubling quotes, because MySQL
                ' treats a backslash as an escape character inside string literals.
                MySQLCmd.CommandText = "SELECT * FROM Stock_A Where Code = '" & Replace(Replace(DG.Item(2, DG.CurrentRow.Index).Value & "", "\", "\\"), "'", "''") & "'"
                MyDR = MySQLCmd.ExecuteReader
                MyDR.Read()
                If MyDR.HasRows = True Then
                    T_NumRec = MyDR.Item("Number")
                End If
                MyDR.Close()
            End If
            ' tCode and tGroup are taken from the clicked row for whichever menu item is chosen
            ' next.
            tCode = DG.Item(2, DG.CurrentRow.Index).Value
            tGroup = DG.Item(1, DG.CurrentRow.Index).Value
        End If
    End Sub
    Private Sub SName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Text1.KeyPress, ACombo1.KeyPress, NumInv.KeyPress, SName.KeyPress, Note.KeyPress, RMoney.KeyPress, NumOrder.KeyPress, CCode.KeyPress, Customer.KeyPress, SalesMan.KeyPress
        ' Shared by many text boxes. It discards the apostrophe character (Chr(39)) by marking the
        ' key as handled.
        If e.KeyChar = Chr(39) Then e.Handled = True
    End Sub
    Private Sub NumB_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles SCode.KeyPress
        ' Allows only backspace (8), minus (45) and the digits 0 to 9 (48 to 57) in SCode. Every
        ' other character is discarded.
        If Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 45 Or (Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub
    Private Sub SolM_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles SolM.KeyPress, PayTime.KeyPress, Discount.KeyPress, SolH.KeyPress, SolOther.KeyPress, SolD.KeyPress
        ' Same filter as for SCode, but it also allows the period (46) so decimal values can be
        ' typed.
        If Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 45 Or Asc(e.KeyChar) = 46 Or (Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub
    Private Sub Label11_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Label11.MouseDown
        ' Does nothing while NumCode is 0. Otherwise a right-click shows the EditAC and MoveAC
        ' entries and passes NumCode and SCode through T_NumRec and tCode.
        If NumCode = 0 Then : Exit Sub : End If
        If e.Button = Windows.Forms.MouseButtons.Right Then
            EditAC.Visible = True : MoveAC.Visible = True : Edit_E.Visible = False : Move_E.Visible = False
            ToolStripMenuItem1.Visible = False : ToolStripSeparator12.Visible = True : ToolStripMenuItem2.Visible = False
            PopMnu.Show(MousePosition.X, MousePosition.Y)
            T_NumRec = NumCode
            tCode = SCode.Text
        End If
    End Sub
    Private Sub Label9_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Label9.MouseDown
        ' Same as Label11_MouseDown, but it is driven by NCustomer and CCode.
        If NCustomer = 0 Then : Exit Sub : End If
        If e.Button = Windows.Forms.MouseButtons.Right Then
            EditAC.Visible = True : MoveAC.Visible = True : Edit_E.Visible = False : Move_E.Visible = False
            ToolStripMenuItem1.Visible = False : ToolStripSeparator12.Visible = True : ToolStripMenuItem2.Visible = False
            PopMnu.Show(MousePosition.X, MousePosition.Y)
            T_NumRec = NCustomer
            tCode = CCode.Text
        End If
    End Sub
    Private Sub EditAC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditAC.Click
        On Error Resume Next
        Dim FrmX As New FrmANA2
        ' The shared values New_Edit(1), Is_Save(1) and GSearch(2) are set before FrmANA2 opens.
        ' Users_Check(10) decides between a modeless Show and a modal ShowDialog. With Show, this
        ' handler returns at once.
        New_Edit(1) = Users_EmpChk(12) : Is_Save(1) = False : GSearch(2) = ""
        If Users_Check(10) = True Then
            FrmX.Show(Me)
        Else
            FrmX.ShowDialog(Me)
        End If
    End Sub
    Private Sub MoveAC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveAC.Click
        ' Opens FrmIAA2 modeless or modal, using the same Users_Check(10) rule as the other menu
        ' handlers.
        Dim FrmX As New FrmIAA2
        If Users_Check(10) = True Then
            FrmX.Show(Me)
        Else
            FrmX.ShowDialog(Me)
        End If
    End Sub
    Private Sub Edit_E_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Edit_E.Click
        On Error Resume Next
        Dim FrmX As New FrmANA6
        ' Uses slot 3 of Is_Save and New_Edit and slot 1 of GSearch, while EditAC_Click uses slots
        ' 1 and 2.
        Is_Save(3) = False : GSearch(1) = ""
        New_Edit(3) = Users_CheckL(12)
        If Users_Check(10) = True Then
            FrmX.Show(Me)
        Else
            FrmX.ShowDialog(Me)
        End If
    End Sub
    Private Sub Move_E_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Move_E.Click
        Dim FrmX As New FrmBAA44
        ' tMensure and tColor are cleared before FrmBAA44 opens.
        tMensure = "" : tColor = ""
        If Users_Check(10) = True Then
            FrmX.Show(Me)
        Else
            FrmX.ShowDialog(Me)
        End If
    End Sub
    Private Sub Label21_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label21.Click
        On Error Resume Next
        ' Does nothing until a record is loaded (NumRec is not 0).
        If NumRec = 0 Then Exit Sub
        Read_To_DataSet("SELECT * FROM Stock_F Where [Number] = " & NumRec, "Stock_F", DS)
        ' Only ACC_D_E entries with Type 0 for this document are loaded, and only those where
        ' E_Maden plus E_Daen is not zero.
        Read_To_DataSet("SELECT * FROM ACC_D_E Where [Type] = 0 And [NumDoc] = " & NumRec & " And (E_Maden + E_Daen) <> 0 Order By E_Date, [Number]", "ACC_D_E", DS)
        ' DS.Clear empties the loaded tables after printing, so the next report does not add its
        ' rows to these.
        Call ClassReportA.Print_Crystal(DS, 55, True) : DS.Clear()
    End Sub
    Private Sub Label40_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label40.Click
        If NumRec = 0 Then Exit Sub
        Dim FrmX As New FrmSEA3
        ' tNumInv, F_Date and CardG_SP must be set before the modal FrmSEA3 opens.
        tNumInv = NumRec : F_Date = SDate.Value : CardG_SP = True
        FrmX.ShowDialog(Me)
    End Sub
    Private Sub FillDataSetAndView()
        On Error Resume Next
        Dim cnt, Pos As Integer
        Pos = 0
        ' With no record loaded, the navigation panel is hidden, and DG moves to top 179 and gains
        ' 25 pixels of height to use the freed space.
        If NumRec = 0 Then
            FlowLayoutPanel1.Visible = False : DG.Top = 179 : DG.Height += 25
        Else
            ' Sorted = False keeps the query's Date, NumB order, so the list index matches the
            ' DataTable row index used for Pos.
            Id_Number.Sorted = False
            ' The query is built only when GSearch(3) is empty, so a query set earlier is reused
            ' as it stands. SQL Server is compared against the strings 'True' and 'False', while
            ' the other databases use the boolean literals.
            If GSearch(3) = "" Then
                GSearch(3) = "SELECT Number FROM Stock_F Where NoInv = '" & Replace(NoInv & "", "'", "''") & "'"
                If Users_EmpChk(36) = False And DatabaseType = DBType.SqlServer Then GSearch(3) = GSearch(3) & " And SP = 'False'"
                If Users_EmpChk(36) = False And DatabaseType <> DBType.SqlServer Then GSearch(3) = GSearch(3) & " And SP = False"

                If Users_EmpChk(37) = False And DatabaseType = DBType.SqlServer Then GSearch(3) = GSearch(3) & " And Send = 'False'"
                If Users_EmpChk(37) = False And DatabaseType <> DBType.SqlServer Then GSearch(3) = GSearch(3) & " And Send = False"
                If Users_EmpChk(38) = False And DatabaseType = DBType.SqlServer Then GSearch(3) = GSearch(3) & " And Send = 'True'"
                If Users_EmpChk(38) = False And DatabaseType <> DBType.SqlServer Then GSearch(3) = GSearch(3) & " And Send = True"
                GSearch(3) = GSearch(3) & " Order By Date, NumB"
            End If
            Read_To_DataSet(GSearch(3), "Stock_F", DS)
            For cnt = 0 To DS.Tables("Stock_F").Rows.Count - 1
                Id_Number.Items.Add(DS.Tables("Stock_F").Rows(cnt).Item("Number").ToString)
                ' Pos records where the current NumRec falls and stays 0 if it is not found. For
                ' example, with loaded numbers 5, 9 and 12 and NumRec 9, Pos becomes 1 and the
                ' navigator selects the second entry.
                If NumRec = DS.Tables("Stock_F").Rows(cnt).Item("Number").ToString Then Pos = cnt
            Next : DS.Clear()

            Id_Number.SelectedIndex = Pos
        End If
    End Sub
    Private Sub ShowPosition()
        ' Converts the zero-based index to a one-based position. For example, SelectedIndex 1 of 3
        ' items shows "2  Of  3".
        SFindText.Text = Id_Number.SelectedIndex + 1 & "  Of  " & Id_Number.Items.Count
    End Sub
End Class
