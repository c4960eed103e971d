' Handles keyboard and mouse input on the item grid DG, its overlay editors Text1, ACombo1 and
' TDate, and the supplier fields. Typing or F2 in DG goes to pEditGrid. Each overlay's Enter or
' arrow key, or a later DG click, writes back through PSetCellValue(LastCol, LastRow) before focus
' returns to DG. Enter moves by CCell; a -1 result sends the cursor to the next row and copies
' empty stock and group cells there from the row above. F4 and double-click open the list or
' lookup for the current column, and row edits call SumNumbers for both grids.
Imports ADODB
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient.MySqlConnection
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports Microsoft.SqlServer.Management.Smo
Imports Microsoft.SqlServer.Management.Common
Imports System.Data.SqlClient

Partial Public Class FrmSNE14
    Inherits System.Windows.Forms.Form

#Region "Variables"
    Private Sub SName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SName.KeyDown
        On Error Resume Next
        ' Enter with NumCode not 0 just tabs on to the next control.
        If e.KeyCode = Keys.Enter And NumCode <> 0 Then
            SendKeys.Send("{TAB}")
            Exit Sub
        End If


        ' F4, or Enter with NumCode 0, opens the FrmALE1 lookup only when Users_CheckL(1) is True,
        ' passing the current code and name through tCode and tName. With the check off, Enter on
        ' an unset supplier does nothing.
        If (e.KeyCode = Keys.F4 Or (e.KeyCode = Keys.Enter And NumCode = 0)) And Users_CheckL(1) = True Then
            Dim FrmA As New FrmALE1
            tCode = SCode.Text
            tName = SName.Text
            ' The code is read from column 1 of the lookup's current row.
            i = FrmA.ShowDialog(Me)
            ' Both OK and Yes count as a selection; any other result leaves SCode unchanged.
            If i = Windows.Forms.DialogResult.OK Or i = Windows.Forms.DialogResult.Yes Then
                SCode.Text = FrmA.DG(1, FrmA.DG.CurrentRow.Index).Value
            Else
                Exit Sub
            End If
        End If


    End Sub
    Private Sub PayTime_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles PayTime.KeyDown
        On Error Resume Next

        ' Leaving the payment-days field seeds the first grid row with the user's default stock
        ' and group when those cells are empty.
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{TAB}")
            If DG(0, 0).Value = "" Then DG(0, 0).Value = Users_Stock
            If DG(1, 0).Value = "" Then DG(1, 0).Value = Users_Group
        End If

    End Sub
    ''' <summary>
    ''' F2 is ignored here. Enter commits and moves on, Escape hides the editor without writing
    ''' back, and Up or Down commit and then repeat the arrow in the grid.
    ''' </summary>
    Private Sub Text1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Text1.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
            Case Keys.F2
                Exit Sub
            Case Keys.Enter
                PSetCellValue(LastCol, LastRow)
                DG.Focus()
                ' A -1 from CCell means there is no further column in this row. The cursor then
                ' goes to the next row at column CCell(DG, -1).
                i = CCell(DG, DG.CurrentCell.ColumnIndex)
                If i = -1 Then
                    ' The finished row's stock and group are saved first so the new row can
                    ' inherit them; the group is copied only when Users_Group is set.
                    gStr = DG(0, DG.CurrentRow.Index).Value
                    gStr1 = DG(1, DG.CurrentRow.Index).Value
                    DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(CCell(DG, -1))
                    If DG(0, DG.CurrentRow.Index).Value = "" Then DG(0, DG.CurrentRow.Index).Value = gStr
                    If DG(1, DG.CurrentRow.Index).Value = "" And Users_Group <> "" Then DG(1, DG.CurrentRow.Index).Value = gStr1
                Else
                    DG.CurrentCell = DG.Rows(DG.CurrentRow.Index).Cells(i)
                End If

            Case Keys.Escape
                ' Clearing bDoNotEdit before hiding the editor keeps the next DG click from
                ' writing the abandoned value back.
                bDoNotEdit = False
                Text1.Visible = False
                DG.Focus()

            Case Keys.Up
                ' Focus returns to DG before SendKeys so the arrow moves the grid's current row,
                ' not the editor's caret.
                PSetCellValue(LastCol, LastRow)
                DG.Focus()
                SendKeys.Send("{Up}")
            Case Keys.Down
                PSetCellValue(LastCol, LastRow)
                DG.Focus()
                SendKeys.Send("{Down}")
        End Select
    End Sub
    ''' <summary>
    ''' Same Enter and Escape handling as Text1 for the drop-down overlay; arrow keys stay with the
    ''' combo.
    ''' </summary>
    Private Sub ACombo1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ACombo1.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
            Case Keys.F2
                Exit Sub
            Case Keys.Enter
                PSetCellValue(LastCol, LastRow)
                DG.Focus()
                i = CCell(DG, DG.CurrentCell.ColumnIndex)
                If i = -1 Then
                    gStr = DG(0, DG.CurrentRow.Index).Value
                    gStr1 = DG(1, DG.CurrentRow.Index).Value
                    DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(CCell(DG, -1))
                    If DG(0, DG.CurrentRow.Index).Value = "" Then DG(0, DG.CurrentRow.Index).Value = gStr
                    If DG(1, DG.CurrentRow.Index).Value = "" And Users_Group <> "" Then DG(1, DG.CurrentRow.Index).Value = gStr1
                Else
                    DG.CurrentCell = DG.Rows(DG.CurrentRow.Index).Cells(i)
                End If


            Case Keys.Escape
                bDoNotEdit = False
                ACombo1.Visible = False
                DG.Focus()
        End Select
    End Sub
    ''' <summary>
    ''' Same Enter and Escape handling for the date overlay; arrow keys stay with the date picker.
    ''' </summary>
    Private Sub TDate_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TDate.KeyDown
        On Error Resume Next

        Select Case e.KeyCode
            Case Keys.F2
                Exit Sub
            Case Keys.Enter
                PSetCellValue(LastCol, LastRow)
                DG.Focus()
                i = CCell(DG, DG.CurrentCell.ColumnIndex)
                If i = -1 Then
                    gStr = DG(0, DG.CurrentRow.Index).Value
                    gStr1 = DG(1, DG.CurrentRow.Index).Value
                    DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(CCell(DG, -1))
                    If DG(0, DG.CurrentRow.Index).Value = "" Then DG(0, DG.CurrentRow.Index).Value = gStr
                    If DG(1, DG.CurrentRow.Index).Value = "" And Users_Group <> "" Then DG(1, DG.CurrentRow.Index).Value = gStr1
                Else
                    DG.CurrentCell = DG.Rows(DG.CurrentRow.Index).Cells(i)
                End If

            Case Keys.Escape
                bDoNotEdit = False
                TDate.Visible = False
                DG.Focus()
        End Select
    End Sub
    Private Sub DG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        On Error Resume Next
        ' With no rows there is no current cell, so every shortcut below is skipped.
        If DG.RowCount <= 0 Then Exit Sub
        If e.KeyCode = Keys.F2 Then
            ' F2 starts editing the current cell with Chr(0), that is, with no typed first
            ' character.
            pEditGrid(Chr(0), DG.CurrentCell.ColumnIndex, DG.CurrentCell.RowIndex)
            Exit Sub
        End If

        ' F3 copies the value from the same column in the row above; the first row has nothing
        ' above and is skipped.
        If e.KeyCode = Keys.F3 And DG.CurrentCell.RowIndex > 0 Then
            DG(DG.CurrentCell.ColumnIndex, DG.CurrentRow.Index).Value = DG(DG.CurrentCell.ColumnIndex, DG.CurrentRow.Index - 1).Value
            Exit Sub
        End If

        ' F4 picks by column. Column 0 lists stocks and column 1 lists groups in ACombo1. Columns
        ' 2, 3 and 4 open the item lookup by code, by name or by group alone, each passing the
        ' row's group from column 1.
        If e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 0 Then Read_Stock(ACombo1) : Activation_Item(1) : ACombo1.Text = DG(0, DG.CurrentRow.Index).Value : Exit Sub

        If e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 1 Then Read_SGroup(ACombo1) : Activation_Item(1) : ACombo1.Text = DG(1, DG.CurrentRow.Index).Value : Exit Sub

        If e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 2 Then Activation_FrmAL6(DG(2, DG.CurrentRow.Index).Value, "", DG(1, DG.CurrentRow.Index).Value, 0) : Exit Sub
        If e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 3 Then Activation_FrmAL6("", DG(3, DG.CurrentRow.Index).Value, DG(1, DG.CurrentRow.Index).Value, 0) : Exit Sub
        If e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 4 Then Activation_FrmAL6("", "", DG(1, DG.CurrentRow.Index).Value, 0) : Exit Sub
        'F4
        If e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 5 And Users_Check(11) = True Then Read_Serial(ACombo1, DG(2, DG.CurrentRow.Index).Value) : Activation_Item(1) : ACombo1.Text = DG(5, DG.CurrentRow.Index).Value : Exit Sub
        ' With Users_Check(11) on, column 5 lists serials for the row's item code, and measure and
        ' color sit in columns 6 and 7. With it off, measure and color move to columns 5 and 6.
        If e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 6 And Users_Check(11) = True Then Read_Text(ACombo1, "Stock_B", "Mensure") : Activation_Item(1) : ACombo1.Text = DG(6, DG.CurrentRow.Index).Value : Exit Sub
        If e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 7 And Users_Check(11) = True Then Read_Text(ACombo1, "Stock_B", "Color") : Activation_Item(1) : ACombo1.Text = DG(7, DG.CurrentRow.Index).Value : Exit Sub
        'F4
        If e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 5 And Users_Check(11) = False Then Read_Text(ACombo1, "Stock_B", "Mensure") : Activation_Item(1) : ACombo1.Text = DG(5, DG.CurrentRow.Index).Value : Exit Sub
        If e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 6 And Users_Check(11) = False Then Read_Text(ACombo1, "Stock_B", "Color") : Activation_Item(1) : ACombo1.Text = DG(6, DG.CurrentRow.Index).Value : Exit Sub

        ' Column 9 offers the item's types only when Users_Check(11) is on; otherwise F4 there
        ' does nothing.
        If e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 9 And Users_Check(11) = True Then Read_Type(ACombo1, DG(2, DG.CurrentRow.Index).Value) : Activation_Item(1) : ACombo1.Text = DG(9, DG.CurrentRow.Index).Value : Exit Sub

        ' The price picker needs an item code in column 2. It gets the code and column 9 through
        ' gStr and gStr1, and the supplier, rate and currency through tCode, tSolM and tMoney. On
        ' OK the chosen text goes through CutS and Val into column 12, and Sum_Qty recalculates
        ' from that cell.
        If e.KeyCode = Keys.F4 And DG(2, DG.CurrentRow.Index).Value <> "" And DG.CurrentCell.ColumnIndex = 12 Then
            Dim Frm As New FrmPriceE
            gStr = DG(2, DG.CurrentRow.Index).Value
            gStr1 = DG(9, DG.CurrentRow.Index).Value
            tCode = SCode.Text
            tSolM = Val(SolM.Text)
            tMoney = SMoney.Text
            If Frm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                DG(12, DG.CurrentRow.Index).Value = Val(CutS(Frm.List1.Text))
                Sum_Qty(DG.CurrentCell.ColumnIndex, DG.CurrentRow.Index)
            End If
            Exit Sub
        End If

        If e.KeyCode = Keys.F5 Then Cmd_Copy(DG, SDate) : Exit Sub
        ' In this single-line form, both totals and Exit Sub run only when the cut or paste
        ' returns True. Otherwise the key falls through to the later checks, none of which match
        ' it.
        If e.KeyCode = Keys.F6 Then If Cmd_Cut(DG, SDate) = True Then SumNumbers(1, False) : SumNumbers(2, False) : Exit Sub
        If e.KeyCode = Keys.F7 Then If Cmd_Past(DG, False) = True Then SumNumbers(1, False) : SumNumbers(2, False) : Exit Sub

        If e.KeyCode = Keys.F8 Then        'Delete Row
            DG.Rows.RemoveAt(DG.CurrentRow.Index)
            SumNumbers(1, False)
            SumNumbers(2, False)
            Exit Sub
        End If


        If e.KeyCode = Keys.Enter Then
            ' Suppressing the key stops the grid's own move down, so only the CCell navigation
            ' below applies.
            e.SuppressKeyPress = True
            i = CCell(DG, DG.CurrentCell.ColumnIndex)
            If i = -1 Then
                gStr = DG(0, DG.CurrentRow.Index).Value
                gStr1 = DG(1, DG.CurrentRow.Index).Value
                DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(CCell(DG, -1))
                If DG(0, DG.CurrentRow.Index).Value = "" Then DG(0, DG.CurrentRow.Index).Value = gStr
                If DG(1, DG.CurrentRow.Index).Value = "" And Users_Group <> "" Then DG(1, DG.CurrentRow.Index).Value = gStr1
            Else
                DG.CurrentCell = DG.Rows(DG.CurrentRow.Index).Cells(i)
            End If
            Application.DoEvents()
        End If

    End Sub
    ''' <summary>
    ''' Double-click opens the same per-column lists and lookups as F4 in DG_KeyDown, with the same
    ''' Users_Check(11) layout, so a change to one should be mirrored in the other.
    ''' </summary>
    Private Sub DG_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG.CellDoubleClick
        ' Without a current cell, as in an empty grid, nothing opens.
        If DG.CurrentCell Is Nothing Then Exit Sub
        If DG.CurrentCell.ColumnIndex = 0 Then Read_Stock(ACombo1) : Activation_Item(1) : ACombo1.Text = DG(0, DG.CurrentRow.Index).Value : Exit Sub
        If DG.CurrentCell.ColumnIndex = 1 Then Read_SGroup(ACombo1) : Activation_Item(1) : ACombo1.Text = DG(1, DG.CurrentRow.Index).Value : Exit Sub
        If DG.CurrentCell.ColumnIndex = 2 Then Activation_FrmAL6(DG(2, DG.CurrentRow.Index).Value, "", DG(1, DG.CurrentRow.Index).Value, 0) : Exit Sub
        If DG.CurrentCell.ColumnIndex = 3 Then Activation_FrmAL6("", DG(3, DG.CurrentRow.Index).Value, DG(1, DG.CurrentRow.Index).Value, 0) : Exit Sub
        If DG.CurrentCell.ColumnIndex = 4 Then Activation_FrmAL6("", "", DG(1, DG.CurrentRow.Index).Value, 0) : Exit Sub

        If DG.CurrentCell.ColumnIndex = 5 And Users_Check(11) = True Then Read_Serial(ACombo1, DG(2, DG.CurrentRow.Index).Value) : Activation_Item(1) : ACombo1.Text = DG(5, DG.CurrentRow.Index).Value : Exit Sub
        If DG.CurrentCell.ColumnIndex = 6 And Users_Check(11) = True Then Read_Text(ACombo1, "Stock_B", "Mensure") : Activation_Item(1) : ACombo1.Text = DG(6, DG.CurrentRow.Index).Value : Exit Sub
        If DG.CurrentCell.ColumnIndex = 7 And Users_Check(11) = True Then Read_Text(ACombo1, "Stock_B", "Color") : Activation_Item(1) : ACombo1.Text = DG(7, DG.CurrentRow.Index).Value : Exit Sub

        If DG.CurrentCell.ColumnIndex = 5 And Users_Check(11) = False Then Read_Text(ACombo1, "Stock_B", "Mensure") : Activation_Item(1) : ACombo1.Text = DG(5, DG.CurrentRow.Index).Value : Exit Sub
        If DG.CurrentCell.ColumnIndex = 6 And Users_Check(11) = False Then Read_Text(ACombo1, "Stock_B", "Color") : Activation_Item(1) : ACombo1.Text = DG(6, DG.CurrentRow.Index).Value : Exit Sub

        If DG.CurrentCell.ColumnIndex = 9 And Users_Check(11) = True Then Read_Type(ACombo1, DG(2, DG.CurrentRow.Index).Value) : Activation_Item(1) : ACombo1.Text = DG(9, DG.CurrentRow.Index).Value : Exit Sub

        If DG(2, DG.CurrentRow.Index).Value <> "" And DG.CurrentCell.ColumnIndex = 12 Then
            Dim Frm As New FrmPriceE
            gStr = DG(2, DG.CurrentRow.Index).Value
            gStr1 = DG(9, DG.CurrentRow.Index).Value
            tCode = SCode.Text
            tSolM = Val(SolM.Text)
            tMoney = SMoney.Text
            If Frm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                DG(12, DG.CurrentRow.Index).Value = Val(CutS(Frm.List1.Text))
                Sum_Qty(DG.CurrentCell.ColumnIndex, DG.CurrentRow.Index)
            End If
            Exit Sub
        End If
    End Sub
    Private Sub DG_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG.CellClick
        ' A click while an overlay is still editing commits its pending value to the cell it was
        ' opened on.
        If bDoNotEdit = True Then PSetCellValue(LastCol, LastRow)
    End Sub
    Private Sub DG_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DG.KeyPress
        If DG.CurrentCell Is Nothing Then Exit Sub
        ' A character typed on the grid becomes the first character of an edit of the current
        ' cell.
        pEditGrid(e.KeyChar, DG.CurrentCell.ColumnIndex, DG.CurrentCell.RowIndex)
    End Sub
    Private Sub DG_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        ' Runs on every formatting call and sets the colors for the whole grid, so rows alternate
        ' between chartreuse and white.
        DG.DefaultCellStyle.BackColor = Color.Chartreuse
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub
    ''' <summary>
    ''' Right-click first makes the row under the pointer current. It needs an item code in
    ''' column 2.
    ''' </summary>
    Private Sub DG_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DG.MouseDown
        On Error Resume Next
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim hit As System.Windows.Forms.DataGridView.HitTestInfo = DG.HitTest(e.X, e.Y)
            ' A right-click on a header or an empty area gives a negative index and leaves the
            ' current cell unchanged.
            If hit.RowIndex >= 0 And hit.ColumnIndex >= 0 Then DG.CurrentCell = DG.Item(hit.ColumnIndex, hit.RowIndex)
        End If
        If DG.RowCount = 0 Then Exit Sub
        ' Left clicks also reach this point but open nothing further.
        If DG(2, DG.CurrentRow.Index).Value = "" Then Exit Sub
        If e.Button = Windows.Forms.MouseButtons.Right Then
            ' Of the shared popup's entries, only the item-related ones are shown; the others are
            ' hidden.
            ToolStripMenuItem2.Visible = True
            ToolStripMenuItem1.Visible = False
            ToolStripSeparator12.Visible = False
            Edit_E.Visible = True
            Move_E.Visible = True
            EditAC.Visible = False
            MoveAC.Visible = False
            PopMnu.Show(MousePosition.X, MousePosition.Y)
            ' T_NumRec is reset first so an earlier item's number cannot carry over to this row.
            T_NumRec = 0
            If DatabaseType = DBType.SqlServer Then
                GSQLCmd.CommandText = "SELECT * FROM [Stock_A] Where [Code] = @Code"
                GSQLCmd.Parameters.Clear()
                GSQLCmd.Parameters.AddWithValue("@Code", DG(2, DG.CurrentRow.Index).Value)
                GDR = GSQLCmd.ExecuteReader
                GDR.Read()
                ' When no record matches, T_NumRec stays 0.
                If GDR.HasRows Then T_NumRec = GDR.Item("Number")
                GDR.Close()
                GSQLCmd.Parameters.Clear()
            ElseIf DatabaseType = DBType.Access Then
                AccessCmd.CommandText = "SELECT * FROM [Stock_A] Where [Code] = ?"
                AccessCmd.Parameters.Clear()
                AccessCmd.Parameters.AddWithValue("@Code", DG(2, DG.CurrentRow.Index).Value)
                AccessDR = AccessCmd.ExecuteReader
                AccessDR.Read()
                If AccessDR.HasRows Then T_NumRec = AccessDR.Item("Number")
                AccessDR.Close()
                AccessCmd.Parameters.Clear()
            ElseIf DatabaseType = DBType.MySQL Then
                MySQLCmd.CommandText = "SELECT * FROM Stock_A Where Code = @Code"
                MySQLCmd.Parameters.Clear()
                MySQLCmd.Parameters.AddWithValue("@Code", DG(2, DG.CurrentRow.Index).Value)
                MyDR = MySQLCmd.ExecuteReader
                MyDR.Read()
                If MyDR.HasRows Then T_NumRec = MyDR.Item("Number")
                MyDR.Close()
                MySQLCmd.Parameters.Clear()
            End If
            tCode = DG(2, DG.CurrentRow.Index).Value
            tGroup = DG(1, DG.CurrentRow.Index).Value
        End If

    End Sub

    Private Sub SName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Text1.KeyPress, ACombo1.KeyPress, NumInv.KeyPress, SName.KeyPress, Note.KeyPress, RMoney.KeyPress, NumOrder.KeyPress, Customer.KeyPress, SalesMan.KeyPress
        ' Swallows the apostrophe in every field listed, including the overlays Text1 and ACombo1;
        ' all other keys pass.
        If e.KeyChar = "'" Then e.Handled = True
    End Sub

    Private Sub NumB_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles SCode.KeyPress
        ' SCode accepts only backspace, the minus sign and the characters '0' to '9' (codes 48 to
        ' 57); for example A (65) is swallowed.
        If Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 45 Or (Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57) Then
            ' 8=Backspace  45=-
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub
#End Region

End Class
