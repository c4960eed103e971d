' Handles keys and mouse input for SName, PayTime, SCode, DG and the editor controls Text1,
' ACombo1 and TDate. Those editors commit through PSetCellValue(LastCol, LastRow) and are hidden
' on Escape. Keys on DG open a lookup chosen by the current column, or run copy, cut, paste or
' delete followed by SumNumbers(1) and SumNumbers(2), or move to the cell chosen by CCell. The
' editors share that Enter navigation, which carries columns 0 and 1 into an empty next row.
' Shared values such as tCode, gStr, gStr1 and T_NumRec are set just before a dialog or the
' context menu is shown.
Partial Public Class FrmSNA14
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Enter moves on only once NumCode is non-zero. F4, or Enter while NumCode is 0, opens FrmALA1
    ''' with tCode and tName taken from the current fields, but only when Users_CheckL(1) is True.
    ''' Without that flag, Enter on a zero NumCode does nothing.
    ''' </summary>
    Private Sub SName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SName.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter And NumCode <> 0 Then
            SendKeys.Send("{TAB}" & "")
        ElseIf (e.KeyCode = Keys.F4 Or (e.KeyCode = Keys.Enter And NumCode = 0)) And Users_CheckL(1) = True Then
            Dim frm As New FrmALA1
            tCode = Me.SCode.Text : tName = Me.SName.Text
            ' ShowDialog's DialogResult is stored as an Integer. With any result other than OK or
            ' Yes, SCode is left unchanged.
            i = frm.ShowDialog(Me)
            If i = Windows.Forms.DialogResult.OK Or i = Windows.Forms.DialogResult.Yes Then Me.SCode.Text = frm.DG(1, frm.DG.CurrentRow.Index).Value
        Else
            Exit Sub
        End If
    End Sub
    Private Sub PayTime_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles PayTime.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter Then
            ' SendKeys only queues the TAB, so the two defaults below are written before focus
            ' moves. Each fills column 0 or 1 of the first line only when that cell is empty.
            SendKeys.Send("{TAB}") 'gui ky tu TAB
            If Me.DG(0, 0).Value = "" Then Me.DG(0, 0).Value = Users_Stock
            If Me.DG(1, 0).Value = "" Then Me.DG(1, 0).Value = Users_Group
        End If
    End Sub
    ''' <summary>
    ''' Enter commits through PSetCellValue and then moves the same way DG's own Enter does. Escape
    ''' hides Text1 without committing. Up and Down commit first and then pass the arrow key on to
    ''' DG.
    ''' </summary>
    Private Sub Text1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Text1.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
            Case Keys.Enter
                PSetCellValue(LastCol, LastRow)
                Me.DG.Focus()
                i = CCell(DG, DG.CurrentCell.ColumnIndex)
                ' When CCell returns -1, the cursor moves to the next row at column CCell(DG, -1),
                ' and that row's empty columns 0 and 1 take the values of the row just left.
                ' Column 1 is copied only while Users_Group is non-empty. On the last row,
                ' DG.Rows(index + 1) fails and the move is skipped, so the copies rewrite the same
                ' row's own values.
                If i = -1 Then
                    gStr = DG(0, DG.CurrentRow.Index).Value : gStr1 = DG(1, DG.CurrentRow.Index).Value
                    DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(CCell(DG, -1))
                    If DG(0, DG.CurrentRow.Index).Value = "" Then DG(0, DG.CurrentRow.Index).Value = gStr
                    If DG(1, DG.CurrentRow.Index).Value = "" And Users_Group <> "" Then DG(1, DG.CurrentRow.Index).Value = gStr1
                Else
                    DG.CurrentCell = DG.Rows(DG.CurrentRow.Index).Cells(i)
                End If
            Case Keys.Escape
                ' bDoNotEdit is reset so that a later DG_CellClick does not call PSetCellValue for
                ' this abandoned edit.
                bDoNotEdit = False
                Text1.Visible = False
                Me.DG.Focus()
            Case Keys.Up
                PSetCellValue(LastCol, LastRow)
                Me.DG.Focus()
                ' PSetCellValue runs for LastCol and LastRow before the arrow key changes DG's
                ' current row.
                SendKeys.Send("{Up}")
            Case Keys.Down
                PSetCellValue(LastCol, LastRow)
                Me.DG.Focus()
                SendKeys.Send("{Down}")
        End Select
    End Sub
    ''' <summary>
    ''' Same Enter and Escape handling as Text1. There are no Up and Down cases, so arrow keys stay
    ''' with ACombo1.
    ''' </summary>
    Private Sub ACombo1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ACombo1.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
            Case Keys.Enter
                PSetCellValue(LastCol, LastRow)
                Me.DG.Focus()
                i = CCell(DG, DG.CurrentCell.ColumnIndex)
                If i = -1 Then
                    gStr = DG(0, DG.CurrentRow.Index).Value : gStr1 = DG(1, DG.CurrentRow.Index).Value
                    DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(CCell(DG, -1))
                    If DG(0, DG.CurrentRow.Index).Value = "" Then DG(0, DG.CurrentRow.Index).Value = gStr
                    If DG(1, DG.CurrentRow.Index).Value = "" And Users_Group <> "" Then DG(1, DG.CurrentRow.Index).Value = gStr1
                Else
                    DG.CurrentCell = DG.Rows(DG.CurrentRow.Index).Cells(i)
                End If
            Case Keys.Escape
                bDoNotEdit = False
                ACombo1.Visible = False
                Me.DG.Focus()
        End Select
    End Sub
    ''' <summary>
    ''' Same Enter and Escape handling as Text1 and ACombo1; arrow keys are left to TDate.
    ''' </summary>
    Private Sub TDate_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TDate.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
            Case Keys.Enter
                PSetCellValue(LastCol, LastRow)
                Me.DG.Focus()
                i = CCell(DG, DG.CurrentCell.ColumnIndex)
                If i = -1 Then
                    gStr = DG(0, DG.CurrentRow.Index).Value : gStr1 = DG(1, DG.CurrentRow.Index).Value
                    DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(CCell(DG, -1))
                    If DG(0, DG.CurrentRow.Index).Value = "" Then DG(0, DG.CurrentRow.Index).Value = gStr
                    If DG(1, DG.CurrentRow.Index).Value = "" And Users_Group <> "" Then DG(1, DG.CurrentRow.Index).Value = gStr1
                Else
                    DG.CurrentCell = DG.Rows(DG.CurrentRow.Index).Cells(i)
                End If
            Case Keys.Escape
                bDoNotEdit = False
                TDate.Visible = False
                Me.DG.Focus()
        End Select
    End Sub
    Private Sub DG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        On Error Resume Next
        ' An empty grid has no CurrentRow, so every key is ignored until a row exists.
        If Me.DG.RowCount <= 0 Then Exit Sub
        If e.KeyCode = Keys.F2 Then
            ' F2 starts an edit of the current cell with Chr(0) in place of a typed character;
            ' DG_KeyPress passes the real character.
            pEditGrid(Chr(0), Me.DG.CurrentCell.ColumnIndex, Me.DG.CurrentCell.RowIndex)
            Exit Sub
        ElseIf e.KeyCode = Keys.F3 And Not DG.CurrentCell.RowIndex <= 0 Then      'COPY
            DG(DG.CurrentCell.ColumnIndex, Me.DG.CurrentRow.Index).Value = DG(DG.CurrentCell.ColumnIndex, Me.DG.CurrentRow.Index - 1).Value
        ElseIf e.KeyCode = Keys.F4 And Me.DG.CurrentCell.ColumnIndex = 0 Then      'Tim hang hoa
            Read_Stock(Me.ACombo1)
            Activation_Item(1)
            Me.ACombo1.Text = Me.DG(0, Me.DG.CurrentRow.Index).Value
        ElseIf e.KeyCode = Keys.F4 And Me.DG.CurrentCell.ColumnIndex = 1 Then      'Tim nhom hoa
            Read_SGroup(Me.ACombo1)
            Activation_Item(1)
            Me.ACombo1.Text = Me.DG(1, Me.DG.CurrentRow.Index).Value
        ElseIf e.KeyCode = Keys.F4 And Me.DG.CurrentCell.ColumnIndex = 2 Then      'Tim ma hang
            Activation_FrmAL6(Me.DG(2, DG.CurrentRow.Index).Value, "", Me.DG(1, DG.CurrentRow.Index).Value, 0)
        ElseIf e.KeyCode = Keys.F4 And Me.DG.CurrentCell.ColumnIndex = 3 Then      'Tim ten hang
            Activation_FrmAL6("", Me.DG(3, DG.CurrentRow.Index).Value, Me.DG(1, DG.CurrentRow.Index).Value, 0)
        ElseIf e.KeyCode = Keys.F4 And Me.DG.CurrentCell.ColumnIndex = 4 Then      'Tim ma vach
            Activation_FrmAL6("", "", Me.DG(1, DG.CurrentRow.Index).Value, 0)
        ElseIf e.KeyCode = Keys.F4 And Me.DG.CurrentCell.ColumnIndex = 5 And Users_Check(11) = True Then      'Tim lo hang
            Read_Serial(Me.ACombo1, Me.DG(2, DG.CurrentRow.Index).Value)
            Activation_Item(1)
            Me.ACombo1.Text = Me.DG(5, Me.DG.CurrentRow.Index).Value
        ElseIf e.KeyCode = Keys.F4 And Me.DG.CurrentCell.ColumnIndex = 6 And Users_Check(11) = True Then      'Tim Kho
            Read_Text(Me.ACombo1, "Stock_B", "Mensure")                   'Duyet Bang Kho
            Activation_Item(1)
            Me.ACombo1.Text = Me.DG(6, Me.DG.CurrentRow.Index).Value
        ElseIf e.KeyCode = Keys.F4 And Me.DG.CurrentCell.ColumnIndex = 7 And Users_Check(11) = True Then      'Tim mau
            Read_Text(Me.ACombo1, "Stock_B", "Color")                   'Duyet Bang Kho
            Activation_Item(1)
            Me.ACombo1.Text = Me.DG(7, Me.DG.CurrentRow.Index).Value
        ElseIf e.KeyCode = Keys.F4 And Me.DG.CurrentCell.ColumnIndex = 5 And Users_Check(11) = False Then      'Tim Kho
            Read_Text(Me.ACombo1, "Stock_B", "Mensure")                   'Duyet Bang Kho
            Activation_Item(1)
            Me.ACombo1.Text = Me.DG(5, Me.DG.CurrentRow.Index).Value
        ElseIf e.KeyCode = Keys.F4 And Me.DG.CurrentCell.ColumnIndex = 6 And Users_Check(11) = False Then      'Tim mau
            Read_Text(Me.ACombo1, "Stock_B", "Color")                   'Duyet Bang Kho
            Activation_Item(1)
            Me.ACombo1.Text = Me.DG(6, Me.DG.CurrentRow.Index).Value
        ElseIf e.KeyCode = Keys.F4 And Me.DG.CurrentCell.ColumnIndex = 9 And Users_Check(11) = True Then      'Tim Loai
            Read_Type(Me.ACombo1, Me.DG(2, DG.CurrentRow.Index).Value)
            Activation_Item(1)
            Me.ACombo1.Text = Me.DG(9, Me.DG.CurrentRow.Index).Value
        ElseIf e.KeyCode = Keys.F4 And Not (Me.DG(2, DG.CurrentRow.Index).Value = "") And DG.CurrentCell.ColumnIndex = 12 Then      'GIA
            Dim frm As New FrmPriceA
            gStr = Me.DG(2, Me.DG.CurrentRow.Index).Value : gStr1 = Me.DG(9, Me.DG.CurrentRow.Index).Value : tCode = Me.SCode.Text : tSolM = Val(Me.SolM.Text) : tMoney = Me.SMoney.Text
            If frm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                Me.DG(12, Me.DG.CurrentRow.Index).Value = Val(CutS(frm.List1.Text))           'Tra ve gia trong frmPriceA
                Sum_Qty(Me.DG.CurrentCell.ColumnIndex, Me.DG.CurrentRow.Index)
            End If
        ElseIf e.KeyCode = Keys.F5 Then                      'COPY
            Cmd_Copy(Me.DG, Me.SDate)
        ElseIf e.KeyCode = Keys.F6 Then                      'CUT
            ' Totals are recalculated only when Cmd_Cut or Cmd_Past returns True; a False result
            ' leaves them as they were.
            If Cmd_Cut(Me.DG, Me.SDate) = True Then
                SumNumbers(1, False) : SumNumbers(2, False)
            End If
        ElseIf e.KeyCode = Keys.F7 Then                      'PAST
            If Cmd_Past(Me.DG, False) = True Then
                SumNumbers(1, False) : SumNumbers(2, False)
            End If
        ElseIf e.KeyCode = Keys.F8 Then
            ' F8 removes the current line without any prompt and then recalculates both sums.
            Me.DG.Rows.RemoveAt(Me.DG.CurrentRow.Index) : SumNumbers(1, False) : SumNumbers(2, False) 'NUT DELETE
        ElseIf e.KeyCode = Keys.Enter Then
            ' SuppressKeyPress also stops the KeyPress event, so DG_KeyPress never sends Enter to
            ' pEditGrid. Unlike the editors, this path moves without calling PSetCellValue.
            e.SuppressKeyPress = True

            i = CCell(DG, DG.CurrentCell.ColumnIndex)
            If i = -1 Then
                gStr = DG(0, DG.CurrentRow.Index).Value : gStr1 = DG(1, DG.CurrentRow.Index).Value
                DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(CCell(DG, -1))
                If DG(0, DG.CurrentRow.Index).Value = "" Then DG(0, DG.CurrentRow.Index).Value = gStr
                If DG(1, DG.CurrentRow.Index).Value = "" And Users_Group <> "" Then DG(1, DG.CurrentRow.Index).Value = gStr1
            Else
                DG.CurrentCell = DG.Rows(DG.CurrentRow.Index).Cells(i)
            End If
            ' DoEvents processes pending messages, including those from the cell change, before
            ' the handler returns.
            Application.DoEvents()
        End If
    End Sub
    ''' <summary>
    ''' Opens the same column lookups and price dialog as F4 in DG_KeyDown, with the same
    ''' Users_Check(11) column mapping. There is no On Error Resume Next here, so an exception from
    ''' these calls is not suppressed.
    ''' </summary>
    Private Sub DG_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG.CellDoubleClick
        If Me.DG.CurrentCell Is Nothing Then Exit Sub
        If Me.DG.CurrentCell.ColumnIndex = 0 Then      'Tim hang hoa
            Read_Stock(Me.ACombo1)
            Activation_Item(1)
            Me.ACombo1.Text = Me.DG(0, Me.DG.CurrentRow.Index).Value
        ElseIf Me.DG.CurrentCell.ColumnIndex = 1 Then      'Tim nhom hoa
            Read_SGroup(Me.ACombo1)
            Activation_Item(1)
            Me.ACombo1.Text = Me.DG(1, Me.DG.CurrentRow.Index).Value
        ElseIf Me.DG.CurrentCell.ColumnIndex = 2 Then      'Tim ma hang
            Activation_FrmAL6(Me.DG(2, DG.CurrentRow.Index).Value, "", Me.DG(1, DG.CurrentRow.Index).Value, 0)
        ElseIf Me.DG.CurrentCell.ColumnIndex = 3 Then      'Tim ten hang
            Activation_FrmAL6("", Me.DG(3, DG.CurrentRow.Index).Value, Me.DG(1, DG.CurrentRow.Index).Value, 0)
        ElseIf Me.DG.CurrentCell.ColumnIndex = 4 Then      'Tim ma vach
            Activation_FrmAL6("", "", Me.DG(1, DG.CurrentRow.Index).Value, 0)
        ElseIf Me.DG.CurrentCell.ColumnIndex = 5 And Users_Check(11) = True Then      'Tim lo hang
            Read_Serial(Me.ACombo1, Me.DG(2, DG.CurrentRow.Index).Value)
            Activation_Item(1)
            Me.ACombo1.Text = Me.DG(5, Me.DG.CurrentRow.Index).Value
        ElseIf Me.DG.CurrentCell.ColumnIndex = 6 And Users_Check(11) = True Then      'Tim Kho
            Read_Text(Me.ACombo1, "Stock_B", "Mensure")                   'Duyet Bang Kho
            Activation_Item(1)
            Me.ACombo1.Text = Me.DG(6, Me.DG.CurrentRow.Index).Value
        ElseIf Me.DG.CurrentCell.ColumnIndex = 7 And Users_Check(11) = True Then      'Tim Mau
            Read_Text(Me.ACombo1, "Stock_B", "Color")                   'Duyet Bang Kho
            Activation_Item(1)
            Me.ACombo1.Text = Me.DG(7, Me.DG.CurrentRow.Index).Value
        ElseIf Me.DG.CurrentCell.ColumnIndex = 5 And Users_Check(11) = False Then      'Tim Kho
            Read_Text(Me.ACombo1, "Stock_B", "Mensure")                   'Duyet Bang Kho
            Activation_Item(1)
            Me.ACombo1.Text = Me.DG(5, Me.DG.CurrentRow.Index).Value
        ElseIf Me.DG.CurrentCell.ColumnIndex = 6 And Users_Check(11) = False Then      'Tim Mau
            Read_Text(Me.ACombo1, "Stock_B", "Color")                                  'Duyet Bang Kho
            Activation_Item(1)
            Me.ACombo1.Text = Me.DG(6, Me.DG.CurrentRow.Index).Value
        ElseIf Me.DG.CurrentCell.ColumnIndex = 9 And Users_Check(11) = True Then      'Tim Loai
            Read_Type(Me.ACombo1, Me.DG(2, DG.CurrentRow.Index).Value)
            Activation_Item(1)
            Me.ACombo1.Text = Me.DG(9, Me.DG.CurrentRow.Index).Value
        ElseIf Not (Me.DG(2, DG.CurrentRow.Index).Value = "") And DG.CurrentCell.ColumnIndex = 12 Then                                   'GIA
            Dim frm As New FrmPriceA
            gStr = Me.DG(2, Me.DG.CurrentRow.Index).Value : gStr1 = Me.DG(9, Me.DG.CurrentRow.Index).Value : tCode = Me.SCode.Text : tSolM = Val(Me.SolM.Text) : tMoney = Me.SMoney.Text
            If frm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                Me.DG(12, Me.DG.CurrentRow.Index).Value = Val(CutS(frm.List1.Text))           'Tra ve gia trong frmPriceA
                Sum_Qty(Me.DG.CurrentCell.ColumnIndex, Me.DG.CurrentRow.Index)
            End If
        Else
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' A click while bDoNotEdit is True commits the pending edit at LastCol and LastRow.
    ''' </summary>
    Private Sub DG_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG.CellClick
        If bDoNotEdit = True Then PSetCellValue(LastCol, LastRow)
    End Sub
    ''' <summary>
    ''' Every typed character is forwarded to pEditGrid for the current cell; nothing happens when
    ''' there is no current cell.
    ''' </summary>
    Private Sub DG_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DG.KeyPress
        If DG.CurrentCell Is Nothing Then Exit Sub
        pEditGrid(e.KeyChar, Me.DG.CurrentCell.ColumnIndex, Me.DG.CurrentCell.RowIndex)
    End Sub
    ''' <summary>
    ''' Raised for each formatted cell, and each time it sets the same grid-wide colours; e is not
    ''' used.
    ''' </summary>
    Private Sub DG_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        Me.DG.DefaultCellStyle.BackColor = Color.Chartreuse
        Me.DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub
    ''' <summary>
    ''' A right-click first makes the clicked cell current, so the menu and the lookup below act on
    ''' the row under the pointer. A click outside the cells, where an index is -1, keeps the old
    ''' current cell. Left clicks pass the two checks below but do nothing else.
    ''' </summary>
    Private Sub DG_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DG.MouseDown
        On Error Resume Next
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim hit As System.Windows.Forms.DataGridView.HitTestInfo = DG.HitTest(e.X, e.Y)
            If hit.RowIndex >= 0 And hit.ColumnIndex >= 0 Then DG.CurrentCell = DG.Item(hit.ColumnIndex, hit.RowIndex)
        End If
        If Me.DG.RowCount = 0 Then Exit Sub
        ' Lines without a code in column 2 get no menu.
        If Me.DG(2, DG.CurrentRow.Index).Value = "" Then Exit Sub
        If e.Button = MouseButtons.Right Then
            Me.ToolStripMenuItem2.Visible = True
            Me.ToolStripMenuItem1.Visible = False : Me.ToolStripSeparator12.Visible = False
            Me.Edit_E.Visible = True : Me.Move_E.Visible = True : Me.EditAC.Visible = False : Me.MoveAC.Visible = False
            ' The menu appears at the pointer's screen position before the lookup runs. T_NumRec
            ' is reset first so that a previous line's number is not kept.
            Me.PopMnu.Show(MousePosition.X, MousePosition.Y)
            T_NumRec = 0
            If DatabaseType = DBType.SqlServer Then
                GSQLCmd.CommandText = "SELECT * FROM [Stock_A] Where [Code] = @Code"
                GSQLCmd.Parameters.Clear()
                GSQLCmd.Parameters.AddWithValue("@Code", CStr(DG(2, DG.CurrentRow.Index).Value))
                GDR = GSQLCmd.ExecuteReader
                GDR.Read()
                ' Read is called before HasRows is checked. When no Stock_A row matches the code,
                ' T_NumRec stays 0.
                If GDR.HasRows = True Then T_NumRec = GDR.Item("Number")
                GDR.Close()
                GSQLCmd.Parameters.Clear()
            ElseIf DatabaseType = DBType.Access Then
                AccessCmd.CommandText = "SELECT * FROM [Stock_A] Where [Code] = @Code"
                AccessCmd.Parameters.Clear()
                AccessCmd.Parameters.AddWithValue("@Code", CStr(DG(2, DG.CurrentRow.Index).Value))
                AccessDR = AccessCmd.ExecuteReader
                AccessDR.Read()
                If AccessDR.HasRows = True Then T_NumRec = AccessDR.Item("Number")
                AccessDR.Close()
                AccessCmd.Parameters.Clear()
            ElseIf DatabaseType = DBType.MySQL Then
                MySQLCmd.CommandText = "SELECT * FROM Stock_A Where Code = @Code"
                MySQLCmd.Parameters.Clear()
                MySQLCmd.Parameters.AddWithValue("@Code", CStr(DG(2, DG.CurrentRow.Index).Value))
                MyDR = MySQLCmd.ExecuteReader
                MyDR.Read()
                If MyDR.HasRows = True Then T_NumRec = MyDR.Item("Number")
                MyDR.Close()
                MySQLCmd.Parameters.Clear()
            End If
            ' tCode and tGroup take this line's code and column 1 value whichever database branch
            ' ran, including when no branch matched.
            tCode = DG(2, DG.CurrentRow.Index).Value
            tGroup = DG(1, DG.CurrentRow.Index).Value
        End If
        Exit Sub
    End Sub
    ''' <summary>
    ''' One handler serves nine controls: a typed single quote is discarded, so it never enters
    ''' these fields from the keyboard.
    ''' </summary>
    Private Sub SName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Text1.KeyPress, ACombo1.KeyPress, NumInv.KeyPress, SName.KeyPress, Note.KeyPress, RMoney.KeyPress, NumOrder.KeyPress, Customer.KeyPress, SalesMan.KeyPress
        If e.KeyChar = "'" Then e.Handled = True
    End Sub
    Private Sub NumB_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles SCode.KeyPress
        ' Only Backspace (8), '-' (45) and the digits 0 to 9 (48 to 57) are accepted in SCode; any
        ' other key, such as 'A' (65), is discarded.
        If Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 45 Or (Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57) Then
            e.Handled = False
            Exit Sub
        Else
            e.Handled = True
            Exit Sub
        End If
    End Sub
End Class
