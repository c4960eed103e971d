' Handles the input side of a form that builds a list of stock items in the DG1 grid for an
' account chosen from ACC_A. Text in BBarCode is matched against Stock_A, and on Enter also
' against the Color column of Stock_C, and the match is passed to Add_To_DG1. Grid cells are
' edited through the floating Text1 and ACombo1 editors. These commit through PSetCellValue at
' LastCol and LastRow, then step the current cell using CCell. Function keys, double-clicks and
' popup-menu items open helper forms after setting shared fields such as gStr, gStr1, tCode,
' T_NumRec and New_Edit. Many handlers use On Error Resume Next, so a failing statement is skipped
' and the next one still runs.
Imports Microsoft.VisualBasic.Compatibility
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports MySql.Data.MySqlClient
Imports MySqlBackup
Imports System.Math
Imports System.Drawing.Printing

Partial Public Class FrmSNA22
    Inherits System.Windows.Forms.Form

    Private Sub BBarCode_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BBarCode.TextChanged
        On Error Resume Next
        ' Busy keeps the TextChanged that the rewritten text raises from adding the item itself.
        Static Busy As Boolean
        If Busy Then Exit Sub
        ' Items are added here while typing only when Users_Check(23) is False. When this path
        ' adds an item it empties the box, so a following Enter finds no text and BBarCode_KeyDown
        ' does nothing.
        If Users_Check(23) = False And Not BBarCode.Text = "" Then
            Busy = True : BBarCode.Text = Check_Scale_BarCode(BBarCode.Text) : Busy = False
            ' Single quotes are doubled so the typed text stays inside the SQL string literals
            ' below. For example, O'Neil becomes O''Neil.
            Dim BarCodeText As String = Replace(BBarCode.Text, "'", "''")
            ' One code is tested against five columns at once, so a serial, code or either name
            ' can identify the item.
            Read_To_DataSet("SELECT * FROM [Stock_A] Where [Serial1] = '" & BarCodeText & "' Or [Serial2] = '" & BarCodeText & "' Or [Code] = '" & BarCodeText & "' Or [NameA] = '" & BarCodeText & "' Or [NameE] = '" & BarCodeText & "'" & SSP(1), "Stock_A", DS)
            ' With no match the text is left in the box and not cleared, so further keystrokes can
            ' complete the code.
            If DS.Tables("Stock_A").Rows.Count = 0 Then Exit Sub
            Add_To_DG1("Stock_A", -1)
            DS.Clear()
            ' Clearing the text raises TextChanged again, outside the Busy guard. The empty-text
            ' test at the top stops that pass.
            BBarCode.Text = ""
            BBarCode.Focus()
        End If
    End Sub

    Private Sub BBarCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles BBarCode.KeyDown
        On Error Resume Next
        ' Both conditions are evaluated, because And does not short-circuit. An Enter in an empty
        ' box is ignored.
        If e.KeyCode = Keys.Enter And Not BBarCode.Text = "" Then
            BBarCode.Text = Check_Scale_BarCode(BBarCode.Text)
            Dim BarCodeText As String = Replace(BBarCode.Text, "'", "''")
            Read_To_DataSet("SELECT * FROM [Stock_A] Where [Serial1] = '" & BarCodeText & "' Or [Serial2] = '" & BarCodeText & "' Or [Code] = '" & BarCodeText & "' Or [NameA] = '" & BarCodeText & "' Or [NameE] = '" & BarCodeText & "'" & SSP(1), "Stock_A", DS)
            If DS.Tables("Stock_A").Rows.Count > 0 Then
                Add_To_DG1("Stock_A", -1)
            Else
                DS.Clear()
                ' The Stock_A lookup found nothing, so the same text is tried as a Color value in
                ' Stock_C.
                Read_To_DataSet("SELECT * FROM [Stock_C] Where [Color] = '" & BarCodeText & "'", "Stock_C", DS)
                If DS.Tables("Stock_C").Rows.Count > 0 Then
                    ' The first Stock_C row supplies the Code used to fetch the Stock_A item. Its
                    ' Type value is then passed to Add_To_DG1, where the direct match passes -1.
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(DS.Tables("Stock_C").Rows(0)("Code").ToString, "'", "''") & "'" & SSP(1), "Stock_A", DS)
                    Add_To_DG1("Stock_A", CInt(Val(DS.Tables("Stock_C").Rows(0)("Type").ToString)))
                Else
                    ' The beep is played in the background, so input is not held up. The box is
                    ' still cleared below.
                    My.Computer.Audio.Play(Application.StartupPath & "\Beep.Wav", AudioPlayMode.Background)
                End If
            End If
            ' The box is cleared and refocused whether or not anything was found, ready for the
            ' next scan.
            DS.Clear()
            BBarCode.Text = ""
            BBarCode.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Enter acts like Tab across these header fields. SName is also wired to SName_KeyDown, so an
    ''' Enter there runs both handlers.
    ''' </summary>
    Private Sub NumInv_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SDate.KeyDown, NumInv.KeyDown, Customer.KeyDown, SName.KeyDown, SalesMan.KeyDown, SolH.KeyDown, PayTime.KeyDown, SolOther.KeyDown, MVAT.KeyDown, TPay.KeyDown, TSale.KeyDown
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{TAB}")
        End If
    End Sub

    Private Sub SName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SName.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter And Not SCode = "" Then
            SendKeys.Send("{TAB}")
        ElseIf (e.KeyCode = Keys.F4 Or e.KeyCode = Keys.Enter And SCode = "") And Users_EmpChk(11) = True Then
            Dim FRM As New FrmALA2
            tCode = ""
            tName = ""
            i = FRM.ShowDialog(Me)
            If i = Windows.Forms.DialogResult.OK Or i = Windows.Forms.DialogResult.Yes Then
                Dim DS1 As New DataSet
                ' The account code is read from column 1 of the row that is current in the
                ' picker's grid.
                SCode = FRM.DG.Item(1, FRM.DG.CurrentRow.Index).Value
                ' Only ACC_A rows with Mos = 1 are accepted. If the code has no such row, the
                ' fields below keep their earlier values.
                Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & Replace(SCode, "'", "''") & "' And [Mos] = 1", "ACC_A", DS1)
                If DS1.Tables("ACC_A").Rows.Count > 0 Then
                    ' NumCode and Discount are zeroed first. If a conversion below fails under On
                    ' Error Resume Next, they stay 0 rather than keeping the previous account's
                    ' values.
                    NumCode = 0 : Discount = 0
                    NumCode = DS1.Tables("ACC_A").Rows(0)("Number").ToString
                    SName.Text = DS1.Tables("ACC_A").Rows(0)("Name").ToString
                    Discount = DS1.Tables("ACC_A").Rows(0)("Discount").ToString
                    TSale.Text = DS1.Tables("ACC_A").Rows(0)("TSale").ToString
                    ' SalesMan is overwritten only when the account has a non-empty KindR, so a
                    ' typed value survives otherwise.
                    If Not DS1.Tables("ACC_A").Rows(0)("KindR").ToString = "" Then SalesMan.Text = DS1.Tables("ACC_A").Rows(0)("KindR").ToString
                End If
                DS1.Clear()
            End If
            FRM.Dispose()
        End If
    End Sub

    Private Sub Text1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Text1.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
            Case Keys.Enter
                ' The pending value is written to the cell recorded in LastCol and LastRow before
                ' focus returns to the grid.
                PSetCellValue(LastCol, LastRow)
                DG1.Focus()
                i = CCell(DG1, DG1.CurrentCell.ColumnIndex)
                ' When CCell returns -1 there is no further column in this row. The cursor then
                ' moves to the next row at the column given by CCell(DG1, -1), and column 0 of
                ' that row inherits the previous row's value when it is empty.
                If i = -1 Then
                    gStr = DG1.Item(0, DG1.CurrentRow.Index).Value
                    DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index + 1).Cells(CCell(DG1, -1))
                    If DG1.Item(0, DG1.CurrentRow.Index).Value = "" Then DG1.Item(0, DG1.CurrentRow.Index).Value = gStr
                Else
                    DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index).Cells(i)
                End If
            Case Keys.Escape
                ' Escape hides the editor without calling PSetCellValue, so the typed value is
                ' discarded.
                bDoNotEdit = False
                Text1.Visible = False
                DG1.Focus()
            Case Keys.Up
                PSetCellValue(LastCol, LastRow)
                DG1.Focus()
                ' After the value is committed and focus is back on the grid, the arrow is re-sent
                ' so the grid itself moves the row.
                SendKeys.Send("{Up}")
            Case Keys.Down
                PSetCellValue(LastCol, LastRow)
                DG1.Focus()
                SendKeys.Send("{Down}")
        End Select
    End Sub

    Private Sub ACombo1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ACombo1.KeyDown
        On Error Resume Next
        ' This mirrors Text1_KeyDown, but Up and Down are not intercepted, so those keys reach the
        ' combo box itself.
        Select Case e.KeyCode
            Case Keys.Enter
                PSetCellValue(LastCol, LastRow)
                DG1.Focus()
                i = CCell(DG1, DG1.CurrentCell.ColumnIndex)
                If i = -1 Then
                    gStr = DG1.Item(0, DG1.CurrentRow.Index).Value
                    DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index + 1).Cells(CCell(DG1, -1))
                    If DG1.Item(0, DG1.CurrentRow.Index).Value = "" Then DG1.Item(0, DG1.CurrentRow.Index).Value = gStr
                Else
                    DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index).Cells(i)
                End If
            Case Keys.Escape
                bDoNotEdit = False
                ACombo1.Visible = False
                DG1.Focus()
        End Select
    End Sub

    Private Sub DG1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG1.KeyDown
        On Error Resume Next
        If DG1.RowCount > 0 Then
            If e.KeyCode = Keys.F2 Then
                ' F2 opens the editor on the cell's value, passing Chr(0).
                pEditGrid(Chr(0), DG1.CurrentCell.ColumnIndex, DG1.CurrentCell.RowIndex)
            ElseIf e.KeyCode = Keys.F3 And Not DG1.CurrentCell.RowIndex <= 0 Then
                ' F3 copies the same column from the row above. Row 0 is excluded because it has
                ' nothing above it.
                DG1.Item(DG1.CurrentCell.ColumnIndex, DG1.CurrentRow.Index).Value = DG1.Item(DG1.CurrentCell.ColumnIndex, DG1.CurrentRow.Index - 1).Value
            ElseIf e.KeyCode = Keys.F4 And DG1.CurrentCell.ColumnIndex = 3 Then
                ' The branches are tested in order, so F4 in column 3 always takes this branch.
                Activation_FrmAL6("", DG1.Item(3, DG1.CurrentRow.Index).Value, DG1.Item(1, DG1.CurrentRow.Index).Value, 0)
            ElseIf e.KeyCode = Keys.F4 And DG1.CurrentCell.ColumnIndex = 9 And Users_Check(11) = True Then
                ' The combo is filled by Read_Type from the item code in column 2, shown with
                ' Activation_Item(1), and preset to the cell's current column 9 value.
                Read_Type(ACombo1, DG1.Item(2, DG1.CurrentRow.Index).Value)
                Activation_Item(1)
                ACombo1.Text = DG1.Item(9, DG1.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.F4 And DG1.Item(2, DG1.CurrentRow.Index).Value <> "" And DG1.CurrentCell.ColumnIndex = 12 Then
                Dim FRM As New FrmPriceA
                ' The item code, the column 9 value, the account and currency values are placed in
                ' shared fields just before the price dialog opens.
                gStr = DG1.Item(2, DG1.CurrentRow.Index).Value
                gStr1 = DG1.Item(9, DG1.CurrentRow.Index).Value
                tCode = SCode
                tSolM = Val(SolM.Text)
                tMoney = SMoney.Text
                If FRM.ShowDialog(Me) = DialogResult.OK Then
                    ' The text chosen in List1 goes through CutS and then Val, so only its leading
                    ' number is stored as the column 12 value.
                    DG1.Item(12, DG1.CurrentRow.Index).Value = Val(CutS(FRM.List1.Text))
                    Sum_Qty(DG1.CurrentCell.ColumnIndex, DG1.CurrentRow.Index)
                End If
                FRM.Dispose()
            ElseIf e.KeyCode = Keys.F8 Then
                ' After a row is removed, SumNumbers is called for both 1 and 2 so that no total
                ' still counts the deleted line.
                DG1.Rows.RemoveAt(DG1.CurrentRow.Index)
                SumNumbers(1, False)
                SumNumbers(2, False)
            ElseIf e.KeyCode = Keys.Enter Then
                ' Suppressing the key press keeps the grid's own Enter move from running. It also
                ' stops DG1_KeyPress from passing the Enter character to pEditGrid.
                e.SuppressKeyPress = True
                i = CCell(DG1, DG1.CurrentCell.ColumnIndex)
                If i = -1 Then
                    gStr = DG1.Item(0, DG1.CurrentRow.Index).Value
                    DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index + 1).Cells(CCell(DG1, -1))
                    If DG1.Item(0, DG1.CurrentRow.Index).Value = "" Then DG1.Item(0, DG1.CurrentRow.Index).Value = gStr
                Else
                    DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index).Cells(i)
                End If
                Application.DoEvents()
            End If
        End If
    End Sub

    Private Sub DG1_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG1.CellDoubleClick
        ' Unlike the key handlers, this one has no On Error Resume Next, so it guards against
        ' having no current cell.
        If DG1.CurrentCell Is Nothing Then Exit Sub
        If DG1.CurrentCell.ColumnIndex = 3 Then
            Activation_FrmAL6("", DG1.Item(3, DG1.CurrentRow.Index).Value, DG1.Item(1, DG1.CurrentRow.Index).Value, 0)
        ElseIf DG1.CurrentCell.ColumnIndex = 9 And Users_Check(11) = True Then
            Read_Type(ACombo1, DG1.Item(2, DG1.CurrentRow.Index).Value)
            Activation_Item(1)
            ACombo1.Text = DG1.Item(9, DG1.CurrentRow.Index).Value
        ElseIf DG1.Item(2, DG1.CurrentRow.Index).Value <> "" And DG1.CurrentCell.ColumnIndex = 12 Then
            Dim FRM As New FrmPriceA
            gStr = DG1.Item(2, DG1.CurrentRow.Index).Value
            gStr1 = DG1.Item(9, DG1.CurrentRow.Index).Value
            tCode = SCode
            tSolM = Val(SolM.Text)
            tMoney = SMoney.Text
            If FRM.ShowDialog(Me) = DialogResult.OK Then
                DG1.Item(12, DG1.CurrentRow.Index).Value = Val(CutS(FRM.List1.Text))
                Sum_Qty(DG1.CurrentCell.ColumnIndex, DG1.CurrentRow.Index)
            End If
            FRM.Dispose()
        End If
    End Sub

    Private Sub DG1_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG1.CellClick
        ' A click while bDoNotEdit is True commits the value held for LastCol and LastRow before
        ' the newly clicked cell is used.
        If bDoNotEdit = True Then PSetCellValue(LastCol, LastRow)
    End Sub

    Private Sub DG1_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles DG1.KeyPress
        If DG1.CurrentCell Is Nothing Then Exit Sub
        ' Every typed character goes to pEditGrid with the current cell's position. F2 reaches the
        ' same method with Chr(0).
        pEditGrid(e.KeyChar, DG1.CurrentCell.ColumnIndex, DG1.CurrentCell.RowIndex)
    End Sub

    Private Sub DG1_CellFormatting(sender As Object, e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG1.CellFormatting
        DG1.DefaultCellStyle.BackColor = Color.PowderBlue
        DG1.AlternatingRowsDefaultCellStyle.BackColor = Color.White
        ' The footer shows the current row, not the cell being formatted. Because this runs for
        ' each formatted cell, the labels refresh whenever the grid repaints. The quantity is read
        ' from column 8 when Users_Check(11) is True and from column 7 otherwise.
        If Users_Check(11) = True Then
            ' With Users_CheckL(16) set, the "out of" figure from column 17 is appended to the
            ' quantity.
            If Users_CheckL(16) = True Then
                BQty.Text = "الكمية : " & Val(DG1.Item(8, DG1.CurrentRow.Index).Value) & "   -   من أصل : " & Val(DG1.Item(17, DG1.CurrentRow.Index).Value)
            Else
                BQty.Text = "الكمية : " & Val(DG1.Item(8, DG1.CurrentRow.Index).Value)
            End If
        Else
            If Users_CheckL(16) = True Then
                BQty.Text = "الكمية : " & Val(DG1.Item(7, DG1.CurrentRow.Index).Value) & "   -   من أصل : " & Val(DG1.Item(17, DG1.CurrentRow.Index).Value)
            Else
                BQty.Text = "الكمية : " & Val(DG1.Item(7, DG1.CurrentRow.Index).Value)
            End If
        End If
        BStock.Text = "المستودع : " & DG1.Item(0, DG1.CurrentRow.Index).Value
        BGroup.Text = "المجموعة : " & DG1.Item(1, DG1.CurrentRow.Index).Value
        BName.Text = "إسم المادة : " & DG1.Item(3, DG1.CurrentRow.Index).Value
        ' A non-empty column 16 value is appended to the name. The group label is then hidden, and
        ' the name label moves into its place and grows to 39 pixels high to use the freed space.
        If DG1.Item(16, DG1.CurrentRow.Index).Value <> "" Then
            BName.Text = BName.Text & " - " & DG1.Item(16, DG1.CurrentRow.Index).Value
            BGroup.Visible = False
            BName.Top = BGroup.Top
            BName.Height = 39
        Else
            BGroup.Visible = True
            BName.Top = BTotal.Top
            BName.Height = 18
        End If
        BUPrice.Text = "السعر الإفرادي : " & Val(DG1.Item(12, DG1.CurrentRow.Index).Value)
        BTotal.Text = "القيمة الإجمالية : " & Val(DG1.Item(13, DG1.CurrentRow.Index).Value)
    End Sub

    Private Sub DG1_MouseDown(sender As Object, e As MouseEventArgs) Handles DG1.MouseDown
        On Error Resume Next
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim hit As System.Windows.Forms.DataGridView.HitTestInfo = DG1.HitTest(e.X, e.Y)
            ' A right-click first moves the current cell under the pointer, so the checks and
            ' lookup below use the clicked row.
            If hit.RowIndex >= 0 And hit.ColumnIndex >= 0 Then DG1.CurrentCell = DG1.Item(hit.ColumnIndex, hit.RowIndex)
        End If
        If DG1.RowCount = 0 Then Exit Sub
        ' Rows without an item code in column 2 get no menu.
        If DG1.Item(2, DG1.CurrentRow.Index).Value = "" Then Exit Sub
        If e.Button = Windows.Forms.MouseButtons.Right Then
            ' Only the item entries are shown, and the account entries EditAC and MoveAC are
            ' hidden. Label5_MouseDown does the reverse.
            ToolStripMenuItem2.Visible = True
            ToolStripMenuItem1.Visible = False
            ToolStripSeparator12.Visible = False
            Edit_E.Visible = True
            Move_E.Visible = True
            EditAC.Visible = False
            MoveAC.Visible = False
            PopMnu.Show(MousePosition.X, MousePosition.Y)
            ' The menu's click handlers cannot run until this handler returns. So T_NumRec, tCode
            ' and tGroup are filled before any menu item acts, even though the menu is shown
            ' first.
            T_NumRec = 0
            If DatabaseType = DBType.SqlServer Then
                GSQLCmd.CommandText = "SELECT * FROM [Stock_A] Where [Code] = '" & Replace(DG1.Item(2, DG1.CurrentRow.Index).Value, "'", "''") & "'"
                GDR = GSQLCmd.ExecuteReader
                ' T_NumRec stays 0 when the code has no row.
                GDR.Read()
                If GDR.HasRows Then T_NumRec = GDR("Number")
                GDR.Close()
            ElseIf DatabaseType = DBType.Access Then
                AccessCmd.CommandText = "SELECT * FROM [Stock_A] Where [Code] = '" & Replace(DG1.Item(2, DG1.CurrentRow.Index).Value, "'", "''") & "'"
                AccessDR = AccessCmd.ExecuteReader
                AccessDR.Read()
                If AccessDR.HasRows Then T_NumRec = AccessDR("Number")
                AccessDR.Close()
            ElseIf DatabaseType = DBType.MySQL Then
                ' The MySQL form of the query drops the square brackets, which that server does
                ' not accept as identifier quotes.
                MySQLCmd.CommandText = "SELECT * FROM Stock_A Where Code = '" & Replace(DG1.Item(2, DG1.CurrentRow.Index).Value, "'", "''") & "'"
                MyDR = MySQLCmd.ExecuteReader
                MyDR.Read()
                If MyDR.HasRows Then T_NumRec = MyDR("Number")
                MyDR.Close()
            End If
            tCode = DG1.Item(2, DG1.CurrentRow.Index).Value
            tGroup = DG1.Item(1, DG1.CurrentRow.Index).Value
        End If
    End Sub

    Private Sub SName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Text1.KeyPress, NumInv.KeyPress, Customer.KeyPress, SName.KeyPress, SalesMan.KeyPress, Note.KeyPress
        ' The apostrophe is rejected in these boxes, including Text1, so typed grid edits cannot
        ' contain one either.
        If e.KeyChar = "'" Then e.Handled = True
    End Sub

    Private Sub SolH_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles SolH.KeyPress, SolOther.KeyPress, MVAT.KeyPress
        ' Only character code 8 (Backspace), 45 (minus), 46 (period) and 48 to 57 (digits) are
        ' accepted. And binds tighter than Or, so the digit range is tested as one condition.
        If Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 45 Or Asc(e.KeyChar) = 46 Or Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57 Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    Private Sub Label5_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Label5.MouseDown
        ' NumCode is 0 until an account has been loaded, for example by SName_KeyDown, so no
        ' account menu appears before that.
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
            ' The account's Number and code are placed in the same shared fields that
            ' DG1_MouseDown fills for items, so the menu items can read them.
            T_NumRec = NumCode
            tCode = SCode
        End If
    End Sub

    Private Sub EditAC_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EditAC.Click
        On Error Resume Next
        Dim FRM As New FrmANA2
        New_Edit(1) = Users_EmpChk(12)
        Is_Save(1) = False
        GSearch(2) = ""
        ' Users_Check(10) decides whether the form opens modeless with Show or modal with
        ' ShowDialog. The same choice is made in the three handlers that follow.
        If Users_Check(10) Then FRM.Show(Me) Else FRM.ShowDialog(Me)
    End Sub

    Private Sub MoveAC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveAC.Click
        Dim FRM As New FrmIAA2
        If Users_Check(10) Then FRM.Show(Me) Else FRM.ShowDialog(Me)
    End Sub

    Private Sub Edit_E_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Edit_E.Click
        On Error Resume Next
        Dim FRM As New FrmANA6
        Is_Save(3) = False
        GSearch(1) = ""
        ' The item editor uses slot 3 of New_Edit and Is_Save and slot 1 of GSearch. The account
        ' editor above uses slot 1 of New_Edit and Is_Save and slot 2 of GSearch.
        New_Edit(3) = Users_CheckL(12)
        If Users_Check(10) Then FRM.Show(Me) Else FRM.ShowDialog(Me)
    End Sub

    Private Sub Move_E_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Move_E.Click
        Dim FRM As New FrmBAA44
        ' tMensure and tColor are cleared before the form opens.
        tMensure = ""
        tColor = ""
        If Users_Check(10) Then FRM.Show(Me) Else FRM.ShowDialog(Me)
    End Sub

    Private Sub Label18_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label18.Click
        On Error Resume Next
        Dim FRM As New FrmKey
        ' The salesman text is limited to 50 characters in the key pad, and the note to 255. Both
        ' are copied back only on OK.
        FRM.Text1.MaxLength = 50
        FRM.Text1.Text = SalesMan.Text
        If FRM.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then SalesMan.Text = FRM.Text1.Text
        ' Focus returns to the barcode box whether the dialog was confirmed or not.
        BBarCode.Focus()
    End Sub

    Private Sub Label17_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label17.Click
        On Error Resume Next
        Dim FRM As New FrmKey
        FRM.Text1.MaxLength = 255
        FRM.Text1.Text = Note.Text
        If FRM.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then Note.Text = FRM.Text1.Text
        BBarCode.Focus()
    End Sub

    Private Sub Label20_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label20.Click
        On Error Resume Next
        Dim FRM As New FrmCalc
        ' The calculator keeps the sign in Label2, as "-" or empty. A non-empty Label1 on return
        ' selects percentage mode.
        If Val(SolH.Text) < 0 Then FRM.Label2.Text = "-" Else FRM.Label2.Text = ""
        FRM.Label1.Text = ""
        FRM.Text1.Text = SolH.Text
        If FRM.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            If FRM.Label1.Text = "" Then
                ' In amount mode the percentage is cleared and SolH takes the signed value. For
                ' example, Text1 "15" with Label2 "-" sets SolH to -15 and Discount to 0.
                Discount = 0
                If FRM.Label2.Text = "" Then SolH.Text = Val(FRM.Text1.Text) Else SolH.Text = -Val(FRM.Text1.Text)
            Else
                If FRM.Label2.Text = "" Then Discount = Val(FRM.Text1.Text) Else Discount = -Val(FRM.Text1.Text)
                ' The discount is a percentage of Total, rounded to Users_Digits. For example,
                ' Total 250 at 10 gives 25. A zero percentage sets SolH to 0.
                If Not Discount = 0 Then SolH.Text = Round(Val(Total.Text) * Discount / 100, Users_Digits) Else SolH.Text = 0
            End If
        End If
        BBarCode.Focus()
    End Sub

End Class
