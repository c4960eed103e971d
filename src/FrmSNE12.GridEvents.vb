' Handles keyboard, mouse and cell events for DG, three labels and several input boxes on
' FrmSNE12. In DG, function keys and Enter edit rows, copy, cut, paste and delete, and move the
' input point. F4 and double-click open a picker that depends on the column: ACombo1 is filled by
' a Read_ routine and shown with Activation_Item(1), or FrmAL6 or FrmPriceE is opened.
' Right-clicks on DG, Label11 and Label9 share PopMnu; each shows only its own items and first
' sets T_NumRec and tCode, which the menu handlers run with. NumRec drives printing, searching and
' the Id_Number list that FillDataSetAndView fills and ShowPosition reports.
Imports System.Data.SqlClient
Imports System.Drawing.Printing
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine

Partial Public Class FrmSNE12
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Record number of the entry on screen, an Integer by its % suffix; 0 makes Label21_Click and
    ''' Label40_Click do nothing and makes FillDataSetAndView hide FlowLayoutPanel1 instead of
    ''' filling Id_Number.
    ''' </summary>
    Dim NumRec%
    Private Sub DG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        ' Any failing statement is skipped and the handler carries on with the next one; for
        ' example, Enter on the last row, where there is no next row to move to.
        On Error Resume Next
        If DG.RowCount <= 0 Then Exit Sub
        If e.KeyCode = Keys.F2 Then
            ' F2 goes through the same pEditGrid routine that DG_KeyPress uses, passing Chr(0) in
            ' place of a typed character.
            pEditGrid(Chr(0), DG.CurrentCell.ColumnIndex, DG.CurrentCell.RowIndex)
        ElseIf e.KeyCode = Keys.F3 And DG.CurrentCell.RowIndex > 0 Then
            ' Copies the value from the row above in the same column; nothing happens on row 0.
            DG.Item(DG.CurrentCell.ColumnIndex, DG.CurrentRow.Index).Value = DG.Item(DG.CurrentCell.ColumnIndex, DG.CurrentRow.Index - 1).Value
        ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 0 Then
            ' Each picker branch fills ACombo1 through a Read_ routine, shows it with
            ' Activation_Item(1), then puts the cell's current value into ACombo1.Text.
            Read_Stock(ACombo1) : Call Activation_Item(1)
            ACombo1.Text = DG.Item(0, DG.CurrentRow.Index).Value
        ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 1 Then
            Read_SGroup(ACombo1) : Call Activation_Item(1)
            ACombo1.Text = DG.Item(1, DG.CurrentRow.Index).Value
        ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 2 Then
            ' Columns 2, 3 and 4 open FrmAL6: column 2 passes its own value first, column 3 passes
            ' its value second, and column 4 passes neither; all three pass column 1 as the third
            ' argument.
            Call Activation_FrmAL6(DG.Item(2, DG.CurrentRow.Index).Value, "", DG.Item(1, DG.CurrentRow.Index).Value, 0)
        ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 3 Then
            Call Activation_FrmAL6("", DG.Item(3, DG.CurrentRow.Index).Value, DG.Item(1, DG.CurrentRow.Index).Value, 0)
        ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 4 Then
            Call Activation_FrmAL6("", "", DG.Item(1, DG.CurrentRow.Index).Value, 0)
        ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 5 And Users_Check(11) Then
            Read_Serial(ACombo1, DG.Item(2, DG.CurrentRow.Index).Value) : Call Activation_Item(1)
            ACombo1.Text = DG.Item(5, DG.CurrentRow.Index).Value
        ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 6 And Users_Check(11) Then
            Read_Text(ACombo1, "Stock_B", "Mensure") : Call Activation_Item(1)
            ACombo1.Text = DG.Item(6, DG.CurrentRow.Index).Value
        ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 7 And Users_Check(11) Then
            Read_Text(ACombo1, "Stock_B", "Color") : Call Activation_Item(1)
            ACombo1.Text = DG.Item(7, DG.CurrentRow.Index).Value
        ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 5 And Not Users_Check(11) Then
            Read_Text(ACombo1, "Stock_B", "Mensure") : Call Activation_Item(1)
            ACombo1.Text = DG.Item(5, DG.CurrentRow.Index).Value
        ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 6 And Not Users_Check(11) Then
            Read_Text(ACombo1, "Stock_B", "Color") : Call Activation_Item(1)
            ACombo1.Text = DG.Item(6, DG.CurrentRow.Index).Value
        ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 9 And Users_Check(11) Then
            Read_Type(ACombo1, DG.Item(2, DG.CurrentRow.Index).Value) : Call Activation_Item(1)
            ACombo1.Text = DG.Item(9, DG.CurrentRow.Index).Value
        ElseIf e.KeyCode = Keys.F4 And DG.Item(2, DG.CurrentRow.Index).Value <> "" And DG.CurrentCell.ColumnIndex = 12 Then
            Dim FrmQ As New FrmPriceE

            gStr = DG.Item(2, DG.CurrentRow.Index).Value
            gStr1 = DG.Item(9, DG.CurrentRow.Index).Value

            ' gStr, gStr1, tCode, tSolM and tMoney are set before ShowDialog, so anything that
            ' reads them while the dialog is open sees this row and header; Val turns a
            ' non-numeric SolM into 0.
            tCode = SCode.Text : tSolM = Val(SolM.Text) : tMoney = SMoney.Text
            If FrmQ.ShowDialog(Me) = DialogResult.OK Then
                ' Val takes the leading number of CutS's result, for example "12.5 x" gives 12.5
                ' and text with no leading digits gives 0; Sum_Qty then runs for the changed cell.
                DG.Item(12, DG.CurrentRow.Index).Value = Val(CutS(FrmQ.List1.Text))
                Call Sum_Qty(DG.CurrentCell.ColumnIndex, DG.CurrentRow.Index)
            End If

        ElseIf e.KeyCode = Keys.F5 Then
            ' Copy changes no rows, so the totals are not recomputed.
            Call Cmd_Copy(DG, SDate)
        ElseIf e.KeyCode = Keys.F6 Then
            If Cmd_Cut(DG, SDate) Then
                ' Totals 1 and 2 are recomputed only when Cmd_Cut reports that rows changed; F7
                ' below follows the same rule for Cmd_Past.
                Call SumNumbers(1, False)
                Call SumNumbers(2, False)
            End If
        ElseIf e.KeyCode = Keys.F7 Then
            If Cmd_Past(DG, False) Then
                Call SumNumbers(1, False)
                Call SumNumbers(2, False)
            End If
        ElseIf e.KeyCode = Keys.F8 Then
            ' Deletes the current row at once, with no confirmation, and then recomputes both
            ' totals.
            DG.Rows.RemoveAt(DG.CurrentRow.Index)
            Call SumNumbers(1, False)
            Call SumNumbers(2, False)
        ElseIf e.KeyCode = Keys.Enter Then
            ' Suppressing the key stops the built-in move to the next row and keeps the Enter
            ' character out of DG_KeyPress.
            e.SuppressKeyPress = True
            ' CCell gives the next column to move to in this row, or -1 when the row is done.
            i = CCell(DG, DG.CurrentCell.ColumnIndex)
            If i = -1 Then
                ' The values are captured before the move, because CurrentRow points to the new
                ' row afterwards.
                gStr = DG.Item(0, DG.CurrentRow.Index).Value
                gStr1 = DG.Item(1, DG.CurrentRow.Index).Value
                ' Moves to the next row at the column CCell(DG, -1) returns, then fills that row's
                ' blanks from the row above: if row 3 column 0 holds "A" and row 4 column 0 is
                ' empty, row 4 gets "A".
                DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(CCell(DG, -1))
                If DG.Item(0, DG.CurrentRow.Index).Value = "" Then
                    DG.Item(0, DG.CurrentRow.Index).Value = gStr
                End If
                ' Column 1 is carried forward only when Users_Group is not empty.
                If DG.Item(1, DG.CurrentRow.Index).Value = "" And Users_Group <> "" Then
                    DG.Item(1, DG.CurrentRow.Index).Value = gStr1
                End If
            Else
                DG.CurrentCell = DG.Rows(DG.CurrentRow.Index).Cells(i)
            End If
            Application.DoEvents()
        End If
    End Sub
    ''' <summary>
    ''' Runs the same column dispatch as the F4 branches in DG_KeyDown, in the same order. It has no
    ''' On Error Resume Next, so a failing step raises an error from here.
    ''' </summary>
    Private Sub DG_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG.CellDoubleClick
        If DG.CurrentCell Is Nothing Then Exit Sub
        If DG.CurrentCell.ColumnIndex = 0 Then
            Read_Stock(ACombo1) : Call Activation_Item(1)
            ACombo1.Text = DG.Item(0, DG.CurrentRow.Index).Value
        ElseIf DG.CurrentCell.ColumnIndex = 1 Then
            Read_SGroup(ACombo1) : Call Activation_Item(1)
            ACombo1.Text = DG.Item(1, DG.CurrentRow.Index).Value
        ElseIf DG.CurrentCell.ColumnIndex = 2 Then
            Call Activation_FrmAL6(DG.Item(2, DG.CurrentRow.Index).Value, "", DG.Item(1, DG.CurrentRow.Index).Value, 0)
        ElseIf DG.CurrentCell.ColumnIndex = 3 Then
            Call Activation_FrmAL6("", DG.Item(3, DG.CurrentRow.Index).Value, DG.Item(1, DG.CurrentRow.Index).Value, 0)
        ElseIf DG.CurrentCell.ColumnIndex = 4 Then
            Call Activation_FrmAL6("", "", DG.Item(1, DG.CurrentRow.Index).Value, 0)
        ElseIf DG.CurrentCell.ColumnIndex = 5 And Users_Check(11) Then
            Read_Serial(ACombo1, DG.Item(2, DG.CurrentRow.Index).Value) : Call Activation_Item(1)
            ACombo1.Text = DG.Item(5, DG.CurrentRow.Index).Value
        ElseIf DG.CurrentCell.ColumnIndex = 6 And Users_Check(11) Then
            Read_Text(ACombo1, "Stock_B", "Mensure") : Call Activation_Item(1)
            ACombo1.Text = DG.Item(6, DG.CurrentRow.Index).Value
        ElseIf DG.CurrentCell.ColumnIndex = 7 And Users_Check(11) Then
            Read_Text(ACombo1, "Stock_B", "Color") : Call Activation_Item(1)
            ACombo1.Text = DG.Item(7, DG.CurrentRow.Index).Value
        ElseIf DG.CurrentCell.ColumnIndex = 5 And Not Users_Check(11) Then
            Read_Text(ACombo1, "Stock_B", "Mensure") : Call Activation_Item(1)
            ACombo1.Text = DG.Item(5, DG.CurrentRow.Index).Value
        ElseIf DG.CurrentCell.ColumnIndex = 6 And Not Users_Check(11) Then
            Read_Text(ACombo1, "Stock_B", "Color") : Call Activation_Item(1)
            ACombo1.Text = DG.Item(6, DG.CurrentRow.Index).Value
        ElseIf DG.CurrentCell.ColumnIndex = 9 And Users_Check(11) Then
            Read_Type(ACombo1, DG.Item(2, DG.CurrentRow.Index).Value) : Call Activation_Item(1)
            ACombo1.Text = DG.Item(9, DG.CurrentRow.Index).Value
        ElseIf DG.Item(2, DG.CurrentRow.Index).Value <> "" And DG.CurrentCell.ColumnIndex = 12 Then
            Dim FrmQ As New FrmPriceE

            gStr = DG.Item(2, DG.CurrentRow.Index).Value
            gStr1 = DG.Item(9, DG.CurrentRow.Index).Value

            tCode = SCode.Text : tSolM = Val(SolM.Text) : tMoney = SMoney.Text
            If FrmQ.ShowDialog(Me) = DialogResult.OK Then
                DG.Item(12, DG.CurrentRow.Index).Value = Val(CutS(FrmQ.List1.Text))
                Call Sum_Qty(DG.CurrentCell.ColumnIndex, DG.CurrentRow.Index)
            End If
        End If
    End Sub

    Private Sub DG_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG.CellClick
        ' While bDoNotEdit is set, each click applies PSetCellValue to the cell remembered in
        ' LastCol and LastRow.
        If bDoNotEdit = True Then Call PSetCellValue(LastCol, LastRow)
    End Sub

    Private Sub DG_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DG.KeyPress
        If DG.CurrentCell Is Nothing Then Exit Sub
        ' Each typed character goes to pEditGrid with the current cell's position; Enter never
        ' reaches here because DG_KeyDown suppresses it.
        pEditGrid(e.KeyChar, DG.CurrentCell.ColumnIndex, DG.CurrentCell.RowIndex)
    End Sub

    Private Sub DG_CellFormatting(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        ' Set on every formatting event, these styles make rows alternate between LightGreen and
        ' White.
        DG.DefaultCellStyle.BackColor = Color.LightGreen
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub

    Private Sub DG_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DG.MouseDown
        On Error Resume Next
        If DG.RowCount = 0 Then Exit Sub
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim Hit As DataGridView.HitTestInfo = DG.HitTest(e.X, e.Y)
            ' A right-click makes the clicked cell current first; clicks on headers or empty space
            ' give an index of -1 and leave the current cell as it is.
            If Hit.RowIndex >= 0 And Hit.ColumnIndex >= 0 Then DG.CurrentCell = DG.Item(Hit.ColumnIndex, Hit.RowIndex)
        End If
        ' Rows with an empty code in column 2 get no menu, and this check runs for every mouse
        ' button.
        If DG.Item(2, DG.CurrentRow.Index).Value = "" Then Exit Sub
        If e.Button = Windows.Forms.MouseButtons.Right Then
            ' PopMnu is shared with Label11 and Label9, so each handler sets the visibility of the
            ' items it uses before showing it; this one shows the stock items and hides the
            ' account items.
            ToolStripMenuItem2.Visible = True
            ToolStripMenuItem1.Visible = False
            ToolStripSeparator12.Visible = False
            Edit_E.Visible = True
            Move_E.Visible = True
            EditAC.Visible = False
            MoveAC.Visible = False
            PopMnu.Show(MousePosition.X, MousePosition.Y)
            ' The lookup runs in the same handler that shows the menu, so T_NumRec is set before
            ' any menu click can be handled.
            T_NumRec = 0
            ' DatabaseType picks the command set: 0 uses the SqlClient command with named
            ' parameters, 1 uses positional "?" placeholders, so only the order of the added
            ' parameters counts, and 2 uses MySQL. If no stock row matches, T_NumRec stays 0.
            If DatabaseType = DBType.SqlServer Then
                GSQLCmd.CommandText = "SELECT * FROM [Stock_A] Where [Code] = @Code"
                GSQLCmd.Parameters.Clear() : GSQLCmd.Parameters.AddWithValue("@Code", CStr(DG.Item(2, DG.CurrentRow.Index).Value))
                GDR = GSQLCmd.ExecuteReader : GDR.Read()
                If GDR.HasRows Then
                    T_NumRec = GDR.Item("Number")
                End If : GDR.Close() : GSQLCmd.Parameters.Clear()
            ElseIf DatabaseType = DBType.Access Then
                AccessCmd.CommandText = "SELECT * FROM [Stock_A] Where [Code] = ?"
                AccessCmd.Parameters.Clear() : AccessCmd.Parameters.AddWithValue("@Code", CStr(DG.Item(2, DG.CurrentRow.Index).Value))
                AccessDR = AccessCmd.ExecuteReader : AccessDR.Read()
                If AccessDR.HasRows Then
                    T_NumRec = AccessDR.Item("Number")
                End If : AccessDR.Close() : AccessCmd.Parameters.Clear()
            ElseIf DatabaseType = DBType.MySQL Then
                MySQLCmd.CommandText = "SELECT * FROM Stock_A Where Code = @Code"
                MySQLCmd.Parameters.Clear() : MySQLCmd.Parameters.AddWithValue("@Code", CStr(DG.Item(2, DG.CurrentRow.Index).Value))
                MyDR = MySQLCmd.ExecuteReader : MyDR.Read()
                If MyDR.HasRows Then T_NumRec = MyDR.Item("Number")
                MyDR.Close() : MySQLCmd.Parameters.Clear()
            End If
            ' tCode and tGroup take the row's code and group, for use by the stock menu items.
            tCode = DG.Item(2, DG.CurrentRow.Index).Value
            tGroup = DG.Item(1, DG.CurrentRow.Index).Value
        End If
    End Sub
    Private Sub SName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Text1.KeyPress, ACombo1.KeyPress, NumInv.KeyPress, SName.KeyPress, Note.KeyPress, RMoney.KeyPress, NumOrder.KeyPress, CCode.KeyPress, Customer.KeyPress, SalesMan.KeyPress
        ' Typed apostrophes are dropped in every listed box; KeyPress sees keystrokes only, so
        ' pasted text is not filtered here.
        If e.KeyChar = "'" Then e.Handled = True
    End Sub

    Private Sub NumB_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles SCode.KeyPress
        ' Allows only Backspace (8), '-' (45) and the digits 0 to 9 (48 to 57); each key is
        ' checked alone, so a value such as "1-2" can still be typed.
        If Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 45 Or (Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub
    Private Sub SolM_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles SolM.KeyPress, PayTime.KeyPress, Discount.KeyPress, SolH.KeyPress, SolOther.KeyPress, SolD.KeyPress
        ' Same filter as SCode plus '.' (46), for decimals; a second '.' is not blocked.
        If Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 45 Or Asc(e.KeyChar) = 46 Or (Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub
    Private Sub Label11_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Label11.MouseDown
        ' NumCode 0 means no account is loaded, so no menu is shown.
        If NumCode = 0 Then Exit Sub
        If e.Button = Windows.Forms.MouseButtons.Right Then
            ' Shows the account items and hides the stock items, the reverse of DG_MouseDown.
            EditAC.Visible = True : MoveAC.Visible = True
            Edit_E.Visible = False : Move_E.Visible = False
            ToolStripMenuItem1.Visible = False
            ToolStripSeparator12.Visible = True
            ToolStripMenuItem2.Visible = False
            PopMnu.Show(MousePosition.X, MousePosition.Y)
            ' The account's number and code are passed to the menu items through T_NumRec and
            ' tCode.
            T_NumRec = NumCode : tCode = SCode.Text
        End If
    End Sub

    Private Sub Label9_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Label9.MouseDown
        ' Same as Label11_MouseDown, but for the customer: NCustomer and CCode take the place of
        ' NumCode and SCode.
        If NCustomer = 0 Then Exit Sub
        If e.Button = Windows.Forms.MouseButtons.Right Then
            EditAC.Visible = True : MoveAC.Visible = True
            Edit_E.Visible = False : Move_E.Visible = False
            ToolStripMenuItem1.Visible = False
            ToolStripSeparator12.Visible = True
            ToolStripMenuItem2.Visible = False
            PopMnu.Show(MousePosition.X, MousePosition.Y)
            T_NumRec = NCustomer : tCode = CCode.Text
        End If
    End Sub

    Private Sub EditAC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditAC.Click
        On Error Resume Next
        Dim FrmL As New FrmANE2()

        ' Shared state is set before the form opens: New_Edit(1) from Users_EmpChk(12), Is_Save(1)
        ' cleared and GSearch(2) emptied.
        New_Edit(1) = Users_EmpChk(12) : Is_Save(1) = False : GSearch(2) = ""

        ' Users_Check(10) chooses a modeless window; otherwise the form opens modally and blocks
        ' this one. The other menu and label handlers below follow the same rule.
        If Users_Check(10) Then
            FrmL.Show(Me)
        Else
            FrmL.ShowDialog(Me)
        End If
    End Sub
    Private Sub MoveAC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveAC.Click
        Dim FrmI As New FrmIAE2()
        If Users_Check(10) Then
            FrmI.Show(Me)
        Else
            FrmI.ShowDialog(Me)
        End If
    End Sub

    Private Sub Edit_E_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Edit_E.Click
        On Error Resume Next
        Dim FrmL As New FrmANE6

        ' The stock editor uses slot 3 of Is_Save and New_Edit and slot 1 of GSearch, unlike the
        ' account editor.
        Is_Save(3) = False : GSearch(1) = "" : New_Edit(3) = Users_CheckL(12)

        If Users_Check(10) Then
            FrmL.Show(Me)
        Else
            FrmL.ShowDialog(Me)
        End If
    End Sub
    Private Sub Move_E_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Move_E.Click
        ' tMensure and tColor are cleared before FrmBAE44 opens, so no earlier size or color
        ' carries over.
        Dim Frm As New FrmBAE44 : tMensure = "" : tColor = ""
        If Users_Check(10) Then
            Frm.Show(Me)
        Else
            Frm.ShowDialog(Me)
        End If
    End Sub
    Private Sub Label21_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label21.Click
        On Error Resume Next
        If NumRec = 0 Then Exit Sub
        ' Loads the Stock_F record and its ACC_D_E entries of Type 0, leaving out entries where
        ' E_Maden plus E_Daen is 0, in date order, then prints them with report number 155.
        Read_To_DataSet("SELECT * FROM Stock_F Where [Number] = " & NumRec, "Stock_F", DS)
        Read_To_DataSet("SELECT * FROM ACC_D_E Where [Type] = 0 And [NumDoc] = " & NumRec & " And (E_Maden + E_Daen) <> 0 Order By E_Date, [Number]", "ACC_D_E", DS)
        ' DS is cleared after printing so the next load starts empty.
        Call ClassReportE.Print_Crystal(DS, 155, True) : DS.Clear()
    End Sub

    Private Sub Label40_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label40.Click
        If NumRec = 0 Then Exit Sub
        ' tNumInv, F_Date and CardG_SP are set before FrmSEE3 opens modally.
        Dim FrmSearch As New FrmSEE3() : tNumInv = NumRec : F_Date = SDate.Value : CardG_SP = True
        FrmSearch.ShowDialog(Me)
    End Sub

    Private Sub FillDataSetAndView()
        On Error Resume Next
        Dim ID As Integer = 0
        Dim i As Integer = 0
        If NumRec = 0 Then
            ' With no record, the navigation panel is hidden and DG moves up to 179 and grows 25
            ' pixels taller.
            FlowLayoutPanel1.Visible = False
            DG.Top = 179 : DG.Height += 25
            Exit Sub
        End If
        ' Sorting is turned off so that item positions follow the query's Date, NumB order and ID
        ' lines up with the row index.
        Id_Number.Sorted() = False
        ' GSearch(3) is built only when empty; a non-empty value is reused as the query.
        If GSearch(3) = "" Then
            ' Apostrophes in NoInv are doubled so they stay inside the SQL literal: O'Neil becomes
            ' 'O''Neil'.
            GSearch(3) = "SELECT Number FROM Stock_F Where NoInvE = " & "'" & Replace(NoInv, "'", "''") & "'"
            ' SQL Server gets the flags as quoted 'False' and 'True', and the other databases get
            ' bare False and True. Users_CheckL(66) unset excludes SP records; 67 unset adds Send
            ' = False; 68 unset adds Send = True.
            If Not Users_CheckL(66) And DatabaseType = DBType.SqlServer Then
                GSearch(3) = GSearch(3) & " And SP = 'False'"
            End If
            If Not Users_CheckL(66) And DatabaseType <> DBType.SqlServer Then
                GSearch(3) = GSearch(3) & " And SP = False"
            End If
            If Not Users_CheckL(67) And DatabaseType = DBType.SqlServer Then
                GSearch(3) = GSearch(3) & " And Send = 'False'"
            End If
            If Not Users_CheckL(67) And DatabaseType <> DBType.SqlServer Then
                GSearch(3) = GSearch(3) & " And Send = False"
            End If
            If Not Users_CheckL(68) And DatabaseType = DBType.SqlServer Then
                GSearch(3) = GSearch(3) & " And Send = 'True'"
            End If
            If Not Users_CheckL(68) And DatabaseType <> DBType.SqlServer Then
                GSearch(3) = GSearch(3) & " And Send = True"
            End If
            GSearch(3) = GSearch(3) & " Order By Date, NumB"
        End If
        Read_To_DataSet(GSearch(3), "Stock_F", DS)
        For i = 0 To DS.Tables("Stock_F").Rows.Count - 1
            Id_Number.Items.Add(DS.Tables("Stock_F").Rows(i).Item("Number").ToString)
            ' NumRec is compared with the text of each Number. If nothing matches, ID stays 0 and
            ' the first item is selected.
            If NumRec = DS.Tables("Stock_F").Rows(i).Item("Number").ToString Then ID = i
        Next i
        DS.Clear()
        ' With no rows, setting index 0 fails and On Error Resume Next skips it.
        Id_Number.SelectedIndex = ID
    End Sub

    Private Sub ShowPosition()
        ' Shows a 1-based position, for example index 2 of 7 items shows "3  Of  7", and "0  Of
        ' 7" when nothing is selected.
        SFindText.Text = Id_Number.SelectedIndex + 1 & "  Of  " & Id_Number.Items.Count
    End Sub

End Class
