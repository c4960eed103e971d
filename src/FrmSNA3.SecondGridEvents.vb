' Handles keys, clicks and right-clicks on the second grid, DG2, and the Enter, Escape and arrow
' keys of the three inline editors (Text3, ACombo3, TDate3) used with the third grid, DG3. F4 and
' double-clicks choose an action by column: they either load ACombo2 through a Read_ routine or
' call Activation_FrmAL6. F5 to F8 copy, cut, paste or delete rows, and Enter moves to the column
' CCell returns or on to the next row. A right-click shows PopMnu and looks up the row's code in
' Stock_A under the active one of three database backends, leaving T_NumRec, tCode and tGroup set.
' Editing state is shared through bDoNotEdit, LastCol and LastRow, which PSetCellValue uses to
' write an editor's value back.
Imports Microsoft.VisualBasic.Compatibility
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports System
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports MySql.Data
Imports MySql.Data.MySqlClient
Imports CrystalDecisions
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports
Imports CrystalDecisions.CrystalReports.Engine
Partial Public Class FrmSNA3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Works only on a non-empty grid; under On Error Resume Next a step that raises, such as
    ''' Rows(Index + 1) past the last row, is skipped and execution continues at the next line.
    ''' </summary>
    Private Sub DG2_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG2.KeyDown
        On Error Resume Next
        If DG2.RowCount > 0 Then
            ' F2 reaches the same pEditGrid routine that typed characters reach through
            ' DG2_KeyPress.
            If e.KeyCode = Keys.F2 Then
                ' The character passed is Chr(0), which no typed key gives.
                Call pEditGrid(2, Chr(0), DG2.CurrentCell.ColumnIndex, DG2.CurrentCell.RowIndex)
            ElseIf e.KeyCode = Keys.F3 And DG2.CurrentCell.RowIndex > 0 Then
                ' F3 copies the same column's value from the row above; the RowIndex > 0 test
                ' leaves row 0 alone, as it has no row above. Example: on row 4, column 6, the
                ' cell takes row 3's column 6 value.
                DG2.Item(DG2.CurrentCell.ColumnIndex, DG2.CurrentRow.Index).Value = DG2.Item(DG2.CurrentCell.ColumnIndex, DG2.CurrentRow.Index - 1).Value

            ElseIf e.KeyCode = Keys.F4 And DG2.CurrentCell.ColumnIndex = 0 Then
            ' For columns 0 and 1 the list is loaded into ACombo2 first, then Activation_Item(2,
            ' 1) is called, and last the combo text is set to the cell's current value so editing
            ' starts from it.
            Read_Stock(ACombo2)
                Activation_Item(2, 1)
                ACombo2.Text = DG2.Item(0, DG2.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.F4 And DG2.CurrentCell.ColumnIndex = 1 Then

                Read_SGroup(ACombo2)

                Activation_Item(2, 1)
                ACombo2.Text = DG2.Item(1, DG2.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.F4 And DG2.CurrentCell.ColumnIndex = 2 Then

                ' Columns 2, 3 and 4 call Activation_FrmAL6 for grid 2 instead of using ACombo2:
                ' column 2 passes its own value as the second argument, column 3 as the third,
                ' column 4 passes neither, and all three pass the row's column 1 as the fourth.
                Activation_FrmAL6(2, DG2.Item(2, DG2.CurrentRow.Index).Value, "", DG2.Item(1, DG2.CurrentRow.Index).Value, 0)
            ElseIf e.KeyCode = Keys.F4 And DG2.CurrentCell.ColumnIndex = 3 Then

                Activation_FrmAL6(2, "", DG2.Item(3, DG2.CurrentRow.Index).Value, DG2.Item(1, DG2.CurrentRow.Index).Value, 0)
            ElseIf e.KeyCode = Keys.F4 And DG2.CurrentCell.ColumnIndex = 4 Then

                Activation_FrmAL6(2, "", "", DG2.Item(1, DG2.CurrentRow.Index).Value, 0)
            ElseIf e.KeyCode = Keys.F4 And DG2.CurrentCell.ColumnIndex = 5 And Users_Check(11) = True Then

                ' Users_Check(11) shifts the column layout: when True, columns 5, 6, 7 and 9 load
                ' Read_Serial, the Stock_B Mensure list, the Stock_B Color list and Read_Type;
                ' when False, Mensure and Color sit in columns 5 and 6, and columns 7 and 9 get no
                ' F4 action. Read_Serial and Read_Type take the row's column 2 value.
                Read_Serial(ACombo2, DG2.Item(2, DG2.CurrentRow.Index).Value)

                Activation_Item(2, 1)
                ACombo2.Text = DG2.Item(5, DG2.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.F4 And DG2.CurrentCell.ColumnIndex = 6 And Users_Check(11) = True Then
                Read_Text(ACombo2, "Stock_B", "Mensure")
                Activation_Item(2, 1)
                ACombo2.Text = DG2.Item(6, DG2.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.F4 And DG2.CurrentCell.ColumnIndex = 7 And Users_Check(11) = True Then
                Read_Text(ACombo2, "Stock_B", "Color")
                Activation_Item(2, 1)
                ACombo2.Text = DG2.Item(7, DG2.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.F4 And DG2.CurrentCell.ColumnIndex = 5 And Users_Check(11) = False Then
                Read_Text(ACombo2, "Stock_B", "Mensure")
                Activation_Item(2, 1)
                ACombo2.Text = DG2.Item(5, DG2.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.F4 And DG2.CurrentCell.ColumnIndex = 6 And Users_Check(11) = False Then
                Read_Text(ACombo2, "Stock_B", "Color")
                Activation_Item(2, 1)
                ACombo2.Text = DG2.Item(6, DG2.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.F4 And DG2.CurrentCell.ColumnIndex = 9 And Users_Check(11) = True Then
                Read_Type(ACombo2, DG2.Item(2, DG2.CurrentRow.Index).Value)
                Activation_Item(2, 1)
                ACombo2.Text = DG2.Item(9, DG2.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.F5 Then
                ' SumNumbers(2) runs after a cut or paste only when those calls return True, and
                ' always after F8 deletes the current row.
                Call Cmd_Copy_SN3(DG2, SDate)
            ElseIf e.KeyCode = Keys.F6 Then
                If Cmd_Cut_SN3(DG2, SDate) = True Then Call SumNumbers(2)
            ElseIf e.KeyCode = Keys.F7 Then
                If Cmd_Past_SN3(DG2, False) = True Then Call SumNumbers(2)
            ElseIf e.KeyCode = Keys.F8 Then
                DG2.Rows.RemoveAt(DG2.CurrentRow.Index)
                Call SumNumbers(2)
            ElseIf e.KeyCode = Keys.Enter Then
                ' Suppressing the key stops the grid's own Enter handling and the KeyPress event,
                ' so the cell does not move twice and pEditGrid never sees the Enter character.
                e.SuppressKeyPress = True
                ' The value CCell returns is used as the next column on this row; -1 instead saves
                ' columns 0 and 1, moves to the next row at column CCell(DG2, -1) and fills blank
                ' columns 0 and 1 there, column 1 only when Users_Group is set. Example: leaving a
                ' row holding A1 and G2 for an empty row gives the new row A1 and G2.
                i = CCell(DG2, DG2.CurrentCell.ColumnIndex)
                If i = -1 Then
                    gStr = DG2.Item(0, DG2.CurrentRow.Index).Value
                    gStr1 = DG2.Item(1, DG2.CurrentRow.Index).Value
                    DG2.CurrentCell = DG2.Rows(DG2.CurrentRow.Index + 1).Cells(CCell(DG2, -1))
                    ' A cell holding Nothing counts as blank too, since VB compares Nothing equal
                    ' to an empty string.
                    If DG2.Item(0, DG2.CurrentRow.Index).Value = "" Then DG2.Item(0, DG2.CurrentRow.Index).Value = gStr
                    If DG2.Item(1, DG2.CurrentRow.Index).Value = "" And Users_Group <> "" Then DG2.Item(1, DG2.CurrentRow.Index).Value = gStr1
                Else
                    DG2.CurrentCell = DG2.Rows(DG2.CurrentRow.Index).Cells(i)
                End If
                Application.DoEvents()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Double-clicking follows the F4 column map case for case, with no key test, and returns at
    ''' once when no cell is current.
    ''' </summary>
    Private Sub DG2_CellDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG2.CellDoubleClick
        If DG2.CurrentCell Is Nothing Then Exit Sub
        If DG2.CurrentCell.ColumnIndex = 0 Then
            Read_Stock(ACombo2)
            Activation_Item(2, 1)
            ACombo2.Text = DG2.Item(0, DG2.CurrentRow.Index).Value
        ElseIf DG2.CurrentCell.ColumnIndex = 1 Then

            Read_SGroup(ACombo2)

            Activation_Item(2, 1)
            ACombo2.Text = DG2.Item(1, DG2.CurrentRow.Index).Value
        ElseIf DG2.CurrentCell.ColumnIndex = 2 Then
            Activation_FrmAL6(2, DG2.Item(2, DG2.CurrentRow.Index).Value, "", DG2.Item(1, DG2.CurrentRow.Index).Value, 0)
        ElseIf DG2.CurrentCell.ColumnIndex = 3 Then
            Activation_FrmAL6(2, "", DG2.Item(3, DG2.CurrentRow.Index).Value, DG2.Item(1, DG2.CurrentRow.Index).Value, 0)
        ElseIf DG2.CurrentCell.ColumnIndex = 4 Then
            Activation_FrmAL6(2, "", "", DG2.Item(1, DG2.CurrentRow.Index).Value, 0)
        ElseIf DG2.CurrentCell.ColumnIndex = 5 And Users_Check(11) = True Then
            Read_Serial(ACombo2, DG2.Item(2, DG2.CurrentRow.Index).Value)
            Activation_Item(2, 1)
            ACombo2.Text = DG2.Item(5, DG2.CurrentRow.Index).Value
        ElseIf DG2.CurrentCell.ColumnIndex = 6 And Users_Check(11) = True Then
            Read_Text(ACombo2, "Stock_B", "Mensure")
            Activation_Item(2, 1)
            ACombo2.Text = DG2.Item(6, DG2.CurrentRow.Index).Value
        ElseIf DG2.CurrentCell.ColumnIndex = 7 And Users_Check(11) = True Then
            Read_Text(ACombo2, "Stock_B", "Color")
            Activation_Item(2, 1)
            ACombo2.Text = DG2.Item(7, DG2.CurrentRow.Index).Value
        ElseIf DG2.CurrentCell.ColumnIndex = 5 And Users_Check(11) = False Then
            Read_Text(ACombo2, "Stock_B", "Mensure")
            Activation_Item(2, 1)
            ACombo2.Text = DG2.Item(5, DG2.CurrentRow.Index).Value
        ElseIf DG2.CurrentCell.ColumnIndex = 6 And Users_Check(11) = False Then
            Read_Text(ACombo2, "Stock_B", "Color")
            Activation_Item(2, 1)
            ACombo2.Text = DG2.Item(6, DG2.CurrentRow.Index).Value
        ElseIf DG2.CurrentCell.ColumnIndex = 9 And Users_Check(11) = True Then
            Read_Type(ACombo2, DG2.Item(2, DG2.CurrentRow.Index).Value)
            Activation_Item(2, 1)
            ACombo2.Text = DG2.Item(9, DG2.CurrentRow.Index).Value
        End If
    End Sub
    Private Sub DG2_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG2.CellClick
        ' While an editor is open, the click first writes its value back to the cell at LastCol
        ' and LastRow, the one being edited, not the cell just clicked.
        If bDoNotEdit = True Then PSetCellValue(2, LastCol, LastRow)
    End Sub
    Private Sub DG2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DG2.KeyPress
        If DG2.CurrentCell Is Nothing Then Exit Sub
        Call pEditGrid(2, e.KeyChar, DG2.CurrentCell.ColumnIndex, DG2.CurrentCell.RowIndex)
    End Sub
    ''' <summary>
    ''' Runs for every cell formatted and reassigns the same two grid-wide colours each time, giving
    ''' rows that alternate pale green and white.
    ''' </summary>
    Private Sub DG2_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG2.CellFormatting
        DG2.DefaultCellStyle.BackColor = Color.PaleGreen
        DG2.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub

    ''' <summary>
    ''' On a right-click over a cell, that cell becomes current, PopMnu opens and the row's column 2
    ''' code is looked up; afterwards T_NumRec holds its Stock_A Number, and tCode and tGroup hold
    ''' columns 2 and 1.
    ''' </summary>
    Private Sub DG2_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DG2.MouseDown
        On Error GoTo PopMnuErr
        If DG2.RowCount = 0 Then Exit Sub
        Dim Hti As System.Windows.Forms.DataGridView.HitTestInfo = DG2.HitTest(e.X, e.Y)
        ' HitTest returns -1 indices over headers and empty space, so only a click on a real cell
        ' changes the current cell.
        If e.Button = Windows.Forms.MouseButtons.Right AndAlso Hti.RowIndex >= 0 AndAlso Hti.ColumnIndex >= 0 Then DG2.CurrentCell = DG2.Item(Hti.ColumnIndex, Hti.RowIndex)
        ' Rows with an empty code get no menu and no lookup; this test also runs for left clicks,
        ' which do nothing further.
        If DG2.Item(2, DG2.CurrentRow.Index).Value = "" Then Exit Sub
        If e.Button = Windows.Forms.MouseButtons.Right Then
            PopMnu.Show(MousePosition.X, MousePosition.Y)
            ' Resetting first keeps the previous row's number from surviving a lookup that finds
            ' nothing.
            T_NumRec = 0
            If DatabaseType = DBType.SqlServer Then
                ' Each backend has its own shared command and reader; parameters are cleared
                ' before and after, so the shared command carries none into other queries.
                GSQLCmd.Parameters.Clear()
                GSQLCmd.CommandText = "SELECT * FROM [Stock_A] Where [Code] = @Code"
                ' The code comes from the current row, which the right-click moved to the row
                ' under the pointer.
                GSQLCmd.Parameters.AddWithValue("@Code", CStr(DG2.Item(2, DG2.CurrentRow.Index).Value))
                GDR = GSQLCmd.ExecuteReader
                ' Read moves to the first matching row, so if several rows share the code only the
                ' first one's Number is used.
                GDR.Read()
                ' When no stock record matches, T_NumRec stays 0; tCode and tGroup
                ' below are still overwritten.
                If GDR.HasRows = True Then

                    T_NumRec = GDR.Item("Number")

                End If
                GDR.Close()
                GSQLCmd.Parameters.Clear()
            ElseIf DatabaseType = DBType.Access Then
                AccessCmd.Parameters.Clear()
                AccessCmd.CommandText = "SELECT * FROM [Stock_A] Where [Code] = ?"
                ' OleDb binds parameters by position to the ?, so the name given here plays no
                ' part in matching.
                AccessCmd.Parameters.AddWithValue("@Code", CStr(DG2.Item(2, DG2.CurrentRow.Index).Value))
                AccessDR = AccessCmd.ExecuteReader
                AccessDR.Read()
                If AccessDR.HasRows = True Then
                    T_NumRec = AccessDR.Item("Number")
                End If
                AccessDR.Close()
                AccessCmd.Parameters.Clear()
            ElseIf DatabaseType = DBType.MySQL Then

                MySQLCmd.Parameters.Clear()
                MySQLCmd.CommandText = "SELECT * FROM Stock_A Where Code = @Code"
                MySQLCmd.Parameters.AddWithValue("@Code", CStr(DG2.Item(2, DG2.CurrentRow.Index).Value))
                MyDR = MySQLCmd.ExecuteReader
                MyDR.Read()
                If MyDR.HasRows = True Then
                    T_NumRec = (MyDR.Item("Number"))
                End If
                MyDR.Close()
                MySQLCmd.Parameters.Clear()
            End If
            tCode = DG2.Item(2, DG2.CurrentRow.Index).Value
            tGroup = DG2.Item(1, DG2.CurrentRow.Index).Value
        End If
        Exit Sub
PopMnuErr:
        ' A failed lookup leaves no usable record number, so the menu is not left open.
        PopMnu.Close()
        ' The reader left open by the error is closed and the parameters cleared, because an open
        ' reader on the shared connection can make the next ExecuteReader fail.
        If DatabaseType = DBType.SqlServer Then
            If GDR IsNot Nothing AndAlso Not GDR.IsClosed Then GDR.Close()
            GSQLCmd.Parameters.Clear()
        ElseIf DatabaseType = DBType.Access Then
            If AccessDR IsNot Nothing AndAlso Not AccessDR.IsClosed Then AccessDR.Close()
            AccessCmd.Parameters.Clear()
        ElseIf DatabaseType = DBType.MySQL Then
            If MyDR IsNot Nothing AndAlso Not MyDR.IsClosed Then MyDR.Close()
            MySQLCmd.Parameters.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Enter, Up and Down write the editor's value back with PSetCellValue(3, LastCol, LastRow)
    ''' before focus returns to DG3; Escape clears bDoNotEdit and hides the editor without writing
    ''' back.
    ''' </summary>
    Private Sub Text3_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Text3.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
            Case Keys.Enter
                PSetCellValue(3, LastCol, LastRow)
                DG3.Focus()
                ' Enter then advances as it does in the grid: to the CCell column on this row, or
                ' to the next row with columns 0 and 1 carried down where blank.
                i = CCell(DG3, DG3.CurrentCell.ColumnIndex)
                If i = -1 Then
                    gStr = DG3.Item(0, DG3.CurrentRow.Index).Value
                    gStr1 = DG3.Item(1, DG3.CurrentRow.Index).Value
                    DG3.CurrentCell = DG3.Rows(DG3.CurrentRow.Index + 1).Cells(CCell(DG3, -1))
                    If DG3.Item(0, DG3.CurrentRow.Index).Value = "" Then DG3.Item(0, DG3.CurrentRow.Index).Value = gStr
                    If DG3.Item(1, DG3.CurrentRow.Index).Value = "" And Users_Group <> "" Then DG3.Item(1, DG3.CurrentRow.Index).Value = gStr1
                Else
                    DG3.CurrentCell = DG3.Rows(DG3.CurrentRow.Index).Cells(i)
                End If
            Case Keys.Escape
                bDoNotEdit = False
                Text3.Visible = False
                DG3.Focus()

            Case Keys.Up
                PSetCellValue(3, LastCol, LastRow)
                DG3.Focus()
                ' The arrow key is replayed to the grid with SendKeys after focus returns, so the
                ' grid moves its current row as if the key had been pressed there.
                SendKeys.Send("{Up}")
            Case Keys.Down
                PSetCellValue(3, LastCol, LastRow)
                DG3.Focus()
                SendKeys.Send("{Down}")
        End Select
    End Sub

    ''' <summary>
    ''' Same Enter and Escape handling as Text3; arrow keys are not caught here, so they stay with
    ''' the combo box.
    ''' </summary>
    Private Sub ACombo3_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ACombo3.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
            Case Keys.Enter
                PSetCellValue(3, LastCol, LastRow)
                DG3.Focus()
                i = CCell(DG3, DG3.CurrentCell.ColumnIndex)
                If i = -1 Then
                    gStr = DG3.Item(0, DG3.CurrentRow.Index).Value
                    gStr1 = DG3.Item(1, DG3.CurrentRow.Index).Value
                    DG3.CurrentCell = DG3.Rows(DG3.CurrentRow.Index + 1).Cells(CCell(DG3, -1))
                    If DG3.Item(0, DG3.CurrentRow.Index).Value = "" Then DG3.Item(0, DG3.CurrentRow.Index).Value = gStr
                    If DG3.Item(1, DG3.CurrentRow.Index).Value = "" And Users_Group <> "" Then DG3.Item(1, DG3.CurrentRow.Index).Value = gStr1
                Else
                    DG3.CurrentCell = DG3.Rows(DG3.CurrentRow.Index).Cells(i)
                End If
            Case Keys.Escape
                bDoNotEdit = False
                ACombo3.Visible = False
                DG3.Focus()
        End Select
    End Sub
    ''' <summary>
    ''' Same Enter and Escape handling for the date editor.
    ''' </summary>
    Private Sub TDate3_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TDate3.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
            Case Keys.Enter
                PSetCellValue(3, LastCol, LastRow)
                DG3.Focus()
                i = CCell(DG3, DG3.CurrentCell.ColumnIndex)
                If i = -1 Then
                    gStr = DG3.Item(0, DG3.CurrentRow.Index).Value
                    gStr1 = DG3.Item(1, DG3.CurrentRow.Index).Value
                    DG3.CurrentCell = DG3.Rows(DG3.CurrentRow.Index + 1).Cells(CCell(DG3, -1))
                    If DG3.Item(0, DG3.CurrentRow.Index).Value = "" Then DG3.Item(0, DG3.CurrentRow.Index).Value = gStr
                    If DG3.Item(1, DG3.CurrentRow.Index).Value = "" And Users_Group <> "" Then DG3.Item(1, DG3.CurrentRow.Index).Value = gStr1
                Else
                    DG3.CurrentCell = DG3.Rows(DG3.CurrentRow.Index).Cells(i)
                End If
            Case Keys.Escape
                bDoNotEdit = False
                TDate3.Visible = False
                DG3.Focus()
        End Select
    End Sub

End Class
