' Handles keyboard, mouse and click events for the DG grid, plus two menu clicks that open other
' forms. Each DG row has 15 columns, indexed 0 to 14. F4 and double-click open a lookup chosen by
' column and by Users_Check(11). F5, F6 and F7 copy, cut and paste a whole row through the shared
' CardG_* fields, so F7 pastes whatever the last F5 or F6 stored. A right-click shows PopMnu,
' looks up the row's code in Stock_A on whichever backend DatabaseType names, and leaves T_NumRec,
' tCode and tGroup set.
Partial Public Class FrmSNA42
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Because of On Error Resume Next, a statement that fails is skipped and the next one runs. A
    ''' branch can therefore finish only part of its work instead of raising; reading a cell while
    ''' CurrentRow is Nothing is one such case.
    ''' </summary>
    Private Sub DG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        On Error Resume Next
        If DG.RowCount > 0 Then
            ' Keys are tested in order and only the first match runs. F3 copies the cell directly
            ' above into the current cell, and only when the row index is above 0, so the first
            ' row cannot take a copy. In the F4 branches `And` does not short-circuit, so
            ' Users_Check(11) is evaluated on every F4 test that names it.
            If e.KeyCode = Keys.F2 Then
                ' F2 goes through the same pEditGrid path as typed keys, with Chr(0)
                ' standing for it.
                pEditGrid(Chr(0), DG.CurrentCell.ColumnIndex, DG.CurrentCell.RowIndex)
            ElseIf e.KeyCode = Keys.F3 And DG.CurrentCell.RowIndex > 0 Then
                '-------------------------------------------------------------
                DG(DG.CurrentCell.ColumnIndex, DG.CurrentRow.Index).Value = DG(DG.CurrentCell.ColumnIndex, DG.CurrentRow.Index - 1).Value
                '-------------------------------------------------------------
            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 0 Then
                '-------------------------------------------------------------
                Read_SGroup(ACombo1)
                ' ACombo1 goes to Read_SGroup first, and its Text is set last from column 0. The
                ' cell's current value is therefore what ACombo1 shows after the Read and
                ' Activation_Item calls.
                Activation_Item(1)
                ACombo1.Text = DG(0, DG.CurrentRow.Index).Value
                '-------------------------------------------------------------
            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 1 Then
                '-------------------------------------------------------------
                Activation_FrmAL6(DG(1, DG.CurrentRow.Index).Value, "", DG(0, DG.CurrentRow.Index).Value, 0)
                '-------------------------------------------------------------
            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 2 Then
                '-------------------------------------------------------------
                Activation_FrmAL6("", DG(2, DG.CurrentRow.Index).Value, DG(0, DG.CurrentRow.Index).Value, 0)
                '-------------------------------------------------------------
            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 3 Then
                '-------------------------------------------------------------
                Activation_FrmAL6("", "", DG(0, DG.CurrentRow.Index).Value, 0)
                '-------------------------------------------------------------
            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 4 And Users_Check(11) = True Then
                '-------------------------------------------------------------
                Read_Serial(ACombo1, DG(1, DG.CurrentRow.Index).Value)
                ' With Users_Check(11) True, column 4 uses Read_Serial and gets the row's code
                ' from column 1, not the column 4 value. Columns 5 and 6 then take the Mensure and
                ' Color lookups.
                Activation_Item(1)
                ACombo1.Text = DG(4, DG.CurrentRow.Index).Value
                '-------------------------------------------------------------
            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 5 And Users_Check(11) = True Then
                '-------------------------------------------------------------
                Read_Text(ACombo1, "Stock_B", "Mensure")
                Activation_Item(1)
                ACombo1.Text = DG(5, DG.CurrentRow.Index).Value
                '-------------------------------------------------------------
            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 6 And Users_Check(11) = True Then
                '-------------------------------------------------------------
                Read_Text(ACombo1, "Stock_B", "Color")
                Activation_Item(1)
                ACombo1.Text = DG(6, DG.CurrentRow.Index).Value
                '-------------------------------------------------------------
            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 4 And Users_Check(11) = False Then
                '-------------------------------------------------------------
                Read_Text(ACombo1, "Stock_B", "Mensure")
                ' With Users_Check(11) False, Mensure moves to column 4 and Color to column 5, one
                ' column left of where they sit when it is True. In that case columns 6 and 8 have
                ' no F4 lookup. Column 7 has none in either case.
                Activation_Item(1)
                ACombo1.Text = DG(4, DG.CurrentRow.Index).Value
                '-------------------------------------------------------------
            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 5 And Users_Check(11) = False Then
                '-------------------------------------------------------------
                Read_Text(ACombo1, "Stock_B", "Color")
                Activation_Item(1)
                ACombo1.Text = DG(5, DG.CurrentRow.Index).Value
                '-------------------------------------------------------------
            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 8 And Users_Check(11) = True Then
                '-------------------------------------------------------------
                Read_Type(ACombo1, DG(1, DG.CurrentRow.Index).Value)
                ' The Read_Type lookup exists only when Users_Check(11) is True. Like Read_Serial,
                ' it is keyed by the row's column 1 value.
                Activation_Item(1)
                ACombo1.Text = DG(8, DG.CurrentRow.Index).Value
                '-------------------------------------------------------------
            ElseIf e.KeyCode = Keys.F5 Then
                '-------------------------------------------------------------
                CardG_Group = DG(0, DG.CurrentRow.Index).Value
                ' F5 copies all 15 columns of the current row into the CardG_* fields and leaves
                ' the row unchanged. A later F7 on any row writes these values back in the same
                ' column order.
                CardG_Code = DG(1, DG.CurrentRow.Index).Value
                CardG_Name = DG(2, DG.CurrentRow.Index).Value
                CardG_Money = DG(3, DG.CurrentRow.Index).Value
                CardG_RMoney = DG(4, DG.CurrentRow.Index).Value
                CardG_Mensure = DG(5, DG.CurrentRow.Index).Value
                CardG_Color = DG(6, DG.CurrentRow.Index).Value
                ' Qty, UPrice, Total and Kg go through Val, which reads leading digits only. For
                ' example, "12abc" is stored as 12, and empty or non-numeric text becomes 0.
                CardG_Qty = Val(DG(7, DG.CurrentRow.Index).Value)
                CardG_Type = DG(8, DG.CurrentRow.Index).Value
                CardG_Note = DG(9, DG.CurrentRow.Index).Value

                ' A Nothing cell value also compares equal to "" in VB, so both empty and unset
                ' date cells fall back to SDate's date, formatted with R_Date.
                If DG(10, DG.CurrentRow.Index).Value = "" Then
                    CardG_Date1 = Format(SDate.Value, R_Date)
                Else
                    CardG_Date1 = Format(DG(10, DG.CurrentRow.Index).Value, R_Date)
                End If

                If DG(11, DG.CurrentRow.Index).Value = "" Then
                    CardG_Date2 = Format(SDate.Value, R_Date)
                Else
                    CardG_Date2 = Format(DG(11, DG.CurrentRow.Index).Value, R_Date)
                End If

                CardG_UPrice = Val(DG(12, DG.CurrentRow.Index).Value)
                CardG_Total = Val(DG(13, DG.CurrentRow.Index).Value)
                CardG_Kg = Val(DG(14, DG.CurrentRow.Index).Value)
                '-------------------------------------------------------------
            ElseIf e.KeyCode = Keys.F6 Then
                '-------------------------------------------------------------
                CardG_Group = DG(0, DG.CurrentRow.Index).Value
                ' F6 stores the row exactly as F5 does and then blanks every column. This makes it
                ' a cut, but the row itself stays in DG.
                CardG_Code = DG(1, DG.CurrentRow.Index).Value
                CardG_Name = DG(2, DG.CurrentRow.Index).Value
                CardG_Money = DG(3, DG.CurrentRow.Index).Value
                CardG_RMoney = DG(4, DG.CurrentRow.Index).Value
                CardG_Mensure = DG(5, DG.CurrentRow.Index).Value
                CardG_Color = DG(6, DG.CurrentRow.Index).Value
                CardG_Qty = Val(DG(7, DG.CurrentRow.Index).Value)
                CardG_Type = DG(8, DG.CurrentRow.Index).Value
                CardG_Note = DG(9, DG.CurrentRow.Index).Value

                If DG(10, DG.CurrentRow.Index).Value = "" Then
                    CardG_Date1 = Format(SDate.Value, R_Date)
                Else
                    CardG_Date1 = Format(DG(10, DG.CurrentRow.Index).Value, R_Date)
                End If

                If DG(11, DG.CurrentRow.Index).Value = "" Then
                    CardG_Date2 = Format(SDate.Value, R_Date)
                Else
                    CardG_Date2 = Format(DG(11, DG.CurrentRow.Index).Value, R_Date)
                End If

                CardG_UPrice = Val(DG(12, DG.CurrentRow.Index).Value)
                CardG_Total = Val(DG(13, DG.CurrentRow.Index).Value)
                CardG_Kg = Val(DG(14, DG.CurrentRow.Index).Value)

                DG(0, DG.CurrentRow.Index).Value = ""
                DG(1, DG.CurrentRow.Index).Value = ""
                DG(2, DG.CurrentRow.Index).Value = ""
                DG(3, DG.CurrentRow.Index).Value = ""
                DG(4, DG.CurrentRow.Index).Value = ""
                DG(5, DG.CurrentRow.Index).Value = ""
                DG(6, DG.CurrentRow.Index).Value = ""
                DG(7, DG.CurrentRow.Index).Value = ""
                DG(8, DG.CurrentRow.Index).Value = ""
                DG(9, DG.CurrentRow.Index).Value = ""
                DG(10, DG.CurrentRow.Index).Value = ""
                DG(11, DG.CurrentRow.Index).Value = ""
                DG(12, DG.CurrentRow.Index).Value = ""
                DG(13, DG.CurrentRow.Index).Value = ""
                DG(14, DG.CurrentRow.Index).Value = ""

                ' After the row is blanked, SumNumbers is called, just as it is after F7 fills a
                ' row and F8 removes one.
                SumNumbers()
                '-------------------------------------------------------------
            ElseIf e.KeyCode = Keys.F7 Then
                '-------------------------------------------------------------
                DG(0, DG.CurrentRow.Index).Value = CardG_Group
                ' F7 writes back what F5 or F6 stored, not the original cell text. A Qty that was
                ' "12abc" comes back as 12, and a date cell that was empty at copy time comes back
                ' with SDate's formatted date.
                DG(1, DG.CurrentRow.Index).Value = CardG_Code
                DG(2, DG.CurrentRow.Index).Value = CardG_Name
                DG(3, DG.CurrentRow.Index).Value = CardG_Money
                DG(4, DG.CurrentRow.Index).Value = CardG_RMoney
                DG(5, DG.CurrentRow.Index).Value = CardG_Mensure
                DG(6, DG.CurrentRow.Index).Value = CardG_Color
                DG(7, DG.CurrentRow.Index).Value = CardG_Qty
                DG(8, DG.CurrentRow.Index).Value = CardG_Type
                DG(9, DG.CurrentRow.Index).Value = CardG_Note
                DG(10, DG.CurrentRow.Index).Value = CardG_Date1
                DG(11, DG.CurrentRow.Index).Value = CardG_Date2
                DG(12, DG.CurrentRow.Index).Value = CardG_UPrice
                DG(13, DG.CurrentRow.Index).Value = CardG_Total
                DG(14, DG.CurrentRow.Index).Value = CardG_Kg

                SumNumbers()
                '-------------------------------------------------------------
            ElseIf e.KeyCode = Keys.F8 Then
                ' F8 removes the current row with no prompt. SumNumbers runs afterwards so the
                ' totals follow the new row count.
                DG.Rows.RemoveAt(DG.CurrentRow.Index)
                SumNumbers()
                '-------------------------------------------------------------
            ElseIf e.KeyCode = Keys.Enter Then
                ' SuppressKeyPress also stops the KeyPress event, so pEditGrid never receives the
                ' Enter key. The grid's own Enter handling, which would move the focus down a row,
                ' is also blocked.
                e.SuppressKeyPress = True
                ' `i` is declared outside this method, so the result lands in a variable shared
                ' with the rest of the class. When CCell returns -1, the focus moves to the next
                ' row at column CCell(DG, -1). Any other result moves the focus to that column on
                ' the same row.
                i = CCell(DG, DG.CurrentCell.ColumnIndex)
                If i = -1 Then
                    ' On the last row, Rows(Index + 1) is out of range. The error is skipped under
                    ' On Error Resume Next, so the current cell stays where it was.
                    DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(CCell(DG, -1))
                Else
                    DG.CurrentCell = DG.Rows(DG.CurrentRow.Index).Cells(i)
                End If
                ' Processes pending messages so the new current cell is handled before this event
                ' returns.
                Application.DoEvents()
                '-------------------------------------------------------------
            End If
        End If
    End Sub

    ''' <summary>
    ''' Mirrors the F4 branches, but has no row-count check and no error trap, so a failure here is
    ''' raised. Read_Serial gets column 1 here, as F4 does.
    ''' </summary>
    Private Sub DG_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG.CellDoubleClick
        ' The branch is chosen by CurrentCell, not by e's indices. A double-click on a header
        ' leaves CurrentCell unchanged, so the lookup runs for the cell that was already current.
        If DG.CurrentCell Is Nothing Then Exit Sub
        If DG.CurrentCell.ColumnIndex = 0 Then
            '-------------------------------------------------------------
            Read_SGroup(ACombo1)
            Activation_Item(1)
            ACombo1.Text = DG(0, DG.CurrentRow.Index).Value
            '-------------------------------------------------------------
        ElseIf DG.CurrentCell.ColumnIndex = 1 Then
            '-------------------------------------------------------------
            Activation_FrmAL6(DG(1, DG.CurrentRow.Index).Value, "", DG(0, DG.CurrentRow.Index).Value, 0)
            '-------------------------------------------------------------
        ElseIf DG.CurrentCell.ColumnIndex = 2 Then
            '-------------------------------------------------------------
            Activation_FrmAL6("", DG(2, DG.CurrentRow.Index).Value, DG(0, DG.CurrentRow.Index).Value, 0)
            '-------------------------------------------------------------
        ElseIf DG.CurrentCell.ColumnIndex = 3 Then
            '-------------------------------------------------------------
            Activation_FrmAL6("", "", DG(0, DG.CurrentRow.Index).Value, 0)
            '-------------------------------------------------------------
        ElseIf DG.CurrentCell.ColumnIndex = 4 And Users_Check(11) = True Then
            '-------------------------------------------------------------
            Read_Serial(ACombo1, DG(1, DG.CurrentRow.Index).Value)
            Activation_Item(1)
            ACombo1.Text = DG(4, DG.CurrentRow.Index).Value
            '-------------------------------------------------------------
        ElseIf DG.CurrentCell.ColumnIndex = 5 And Users_Check(11) = True Then
            '-------------------------------------------------------------
            Read_Text(ACombo1, "Stock_B", "Mensure")
            Activation_Item(1)
            ACombo1.Text = DG(5, DG.CurrentRow.Index).Value
            '-------------------------------------------------------------
        ElseIf DG.CurrentCell.ColumnIndex = 6 And Users_Check(11) = True Then
            '-------------------------------------------------------------
            Read_Text(ACombo1, "Stock_B", "Color")
            Activation_Item(1)
            ACombo1.Text = DG(6, DG.CurrentRow.Index).Value
            '-------------------------------------------------------------
        ElseIf DG.CurrentCell.ColumnIndex = 4 And Users_Check(11) = False Then
            '-------------------------------------------------------------
            Read_Text(ACombo1, "Stock_B", "Mensure")
            Activation_Item(1)
            ACombo1.Text = DG(4, DG.CurrentRow.Index).Value
            '-------------------------------------------------------------
        ElseIf DG.CurrentCell.ColumnIndex = 5 And Users_Check(11) = False Then
            '-------------------------------------------------------------
            Read_Text(ACombo1, "Stock_B", "Color")
            Activation_Item(1)
            ACombo1.Text = DG(5, DG.CurrentRow.Index).Value
            '-------------------------------------------------------------
        ElseIf DG.CurrentCell.ColumnIndex = 8 And Users_Check(11) = True Then
            '-------------------------------------------------------------
            Read_Type(ACombo1, DG(1, DG.CurrentRow.Index).Value)
            Activation_Item(1)
            ACombo1.Text = DG(8, DG.CurrentRow.Index).Value
            '-------------------------------------------------------------
        End If
    End Sub

    ''' <summary>
    ''' PSetCellValue receives LastCol and LastRow, not the clicked cell from e, so it acts on the
    ''' previously recorded position. It runs only while bDoNotEdit is True.
    ''' </summary>
    Private Sub DG_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG.CellClick
        If bDoNotEdit = True Then
            Call PSetCellValue(LastCol, LastRow)
        End If
    End Sub

    ''' <summary>
    ''' Every typed character goes to pEditGrid together with the current cell's coordinates. Enter
    ''' never arrives here because KeyDown suppresses it.
    ''' </summary>
    Private Sub DG_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DG.KeyPress
        If DG.CurrentCell Is Nothing Then Exit Sub
        pEditGrid(e.KeyChar, DG.CurrentCell.ColumnIndex, DG.CurrentCell.RowIndex)
    End Sub

    ''' <summary>
    ''' The row colors are reassigned on every formatting event, which fires for each cell that is
    ''' formatted. They always get the same two values, Chartreuse for default rows and White for
    ''' alternating rows.
    ''' </summary>
    Private Sub DG_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        DG.DefaultCellStyle.BackColor = Color.Chartreuse
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub

    ''' <summary>
    ''' A right-click first makes the row under the pointer current, so the lookup acts on it.
    ''' </summary>
    Private Sub DG_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DG.MouseDown
        ' Errors are skipped here as they are in DG_KeyDown. A left click passes the checks below
        ' but does nothing, because every action needs the right button.
        On Error Resume Next
        If DG.RowCount = 0 Then
            Exit Sub
        End If
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim hit As System.Windows.Forms.DataGridView.HitTestInfo = DG.HitTest(e.X, e.Y)
            ' A hit outside any cell, such as a header, returns -1 for the row or the column, and
            ' the current cell is then left unchanged.
            If hit.RowIndex >= 0 And hit.ColumnIndex >= 0 Then DG.CurrentCell = DG.Item(hit.ColumnIndex, hit.RowIndex)
        End If

        ' A row whose code column (1) is empty or Nothing gets no menu and no lookup.
        If DG(1, DG.CurrentRow.Index).Value = "" Then
            Exit Sub
        End If

        If e.Button = MouseButtons.Right Then
            ' PopMnu is shown before the Stock_A query runs.
            PopMnu.Show(MousePosition.X, MousePosition.Y)
            T_NumRec = 0
            '------------------------------------------------------------------------
            If DatabaseType = DBType.SqlServer Then

                ' All three backends run the same query keyed by CStr of column 1. The parameters
                ' are cleared both before and after, so the shared command object keeps no
                ' leftover parameters between uses.
                GSQLCmd.CommandText = "SELECT * FROM [Stock_A] Where [Code] = @Code"
                GSQLCmd.Parameters.Clear()
                GSQLCmd.Parameters.AddWithValue("@Code", CStr(DG(1, DG.CurrentRow.Index).Value))
                GDR = GSQLCmd.ExecuteReader
                ' HasRows, not the result of Read, decides whether Number is read. Item is
                ' therefore only accessed when at least one row exists.
                GDR.Read()
                ' When no Stock_A row matches, T_NumRec stays 0. When several rows match, the
                ' first one read is used.
                If GDR.HasRows Then
                    T_NumRec = GDR.Item("Number")
                End If
                GDR.Close()
                GSQLCmd.Parameters.Clear()

            ElseIf DatabaseType = DBType.Access Then

                ' This branch follows the SQL Server branch step for step, using the Access
                ' command and reader objects.
                AccessCmd.CommandText = "SELECT * FROM [Stock_A] Where [Code] = @Code"
                AccessCmd.Parameters.Clear()
                AccessCmd.Parameters.AddWithValue("@Code", CStr(DG(1, DG.CurrentRow.Index).Value))
                AccessDR = AccessCmd.ExecuteReader
                AccessDR.Read()
                If AccessDR.HasRows Then
                    T_NumRec = AccessDR.Item("Number")
                End If
                AccessDR.Close()
                AccessCmd.Parameters.Clear()

            ElseIf DatabaseType = DBType.MySQL Then

                ' This branch is the MySQL form of the same lookup: it has no bracketed
                ' identifiers but follows the same steps.
                MySQLCmd.CommandText = "SELECT * FROM Stock_A Where Code = @Code"
                MySQLCmd.Parameters.Clear()
                MySQLCmd.Parameters.AddWithValue("@Code", CStr(DG(1, DG.CurrentRow.Index).Value))
                MyDR = MySQLCmd.ExecuteReader
                MyDR.Read()
                If MyDR.HasRows Then
                    T_NumRec = MyDR.Item("Number")
                End If
                MyDR.Close()
                MySQLCmd.Parameters.Clear()

            End If

            ' tCode and tGroup are set from columns 1 and 0 even when DatabaseType matches none of
            ' the three branches; in that case T_NumRec stays 0.
            tCode = DG(1, DG.CurrentRow.Index).Value
            tGroup = DG(0, DG.CurrentRow.Index).Value
        End If
    End Sub

    ''' <summary>
    ''' Drops the apostrophe when it is typed into any of these five controls. Only typed keys pass
    ''' through KeyPress.
    ''' </summary>
    Private Sub SName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Note.KeyPress, Text1.KeyPress, ACombo1.KeyPress, NumOrder.KeyPress, SalesMan.KeyPress
        '---------------------------------------------------
        If e.KeyChar = "'" Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Only Backspace (8), the minus sign (45) and the digits 0 to 9 (48 to 57) are accepted. The
    ''' minus sign is allowed at any position, so "12-3" can be typed.
    ''' </summary>
    Private Sub NumB_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles NumInv.KeyPress
        '---------------------------------------------------
        If Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 45 Or (Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Is_Save(3), GSearch(1) and New_Edit(3) are set before FrmANA6 is shown, so they already hold
    ''' these values when it opens. When Users_Check(10) is True the form opens modeless, owned by
    ''' this form; otherwise it opens modal.
    ''' </summary>
    Private Sub Edit_E_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Edit_E.Click
        On Error Resume Next
        Dim FrmANA6 As New FrmANA6
        Is_Save(3) = False
        GSearch(1) = ""
        New_Edit(3) = Users_CheckL(12)
        If Users_Check(10) = True Then
            FrmANA6.Show(Me)
        Else
            FrmANA6.ShowDialog(Me)
        End If
    End Sub

    ''' <summary>
    ''' tMensure and tColor are cleared before FrmBAA44 opens. Users_Check(10) chooses between
    ''' modeless and modal here, as it does in Edit_E_Click.
    ''' </summary>
    Private Sub Move_E_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Move_E.Click
        Dim FrmBAA44 As New FrmBAA44
        tMensure = ""
        tColor = ""
        If Users_Check(10) = True Then
            FrmBAA44.Show(Me)
        Else
            FrmBAA44.ShowDialog(Me)
        End If
    End Sub
End Class
