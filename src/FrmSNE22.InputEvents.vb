' Handles the form's input events. Barcode text is matched against Stock_A and the row is handed
' to Add_To_DG1 to add a grid line. The Text1 and ACombo1 overlays write back to the grid through
' PSetCellValue and then move the current cell with CCell. Grid keys and double clicks open
' pickers or delete lines, and label clicks open small dialogs whose result is copied back into
' fields. Values reach other forms through shared fields such as SCode, NumCode, Discount, tCode,
' gStr and T_NumRec, which are set right before a dialog or menu opens, and the barcode paths
' clear DS after each use.
Imports System.Data
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Shared
Imports System.Data.SqlClient
Imports MySql.Data.MySqlClient


Partial Public Class FrmSNE22
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Adds a line as soon as the text, after Check_Scale_BarCode rewrites it, matches Serial1,
    ''' Serial2, Code, NameA or NameE of a Stock_A row, with SSP(1) appended to the WHERE clause as
    ''' it is. With no match the text stays in the box, so typing can continue.
    ''' </summary>
    Private Sub BBarCode_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles BBarCode.TextChanged
        On Error Resume Next
        ' Busy keeps the TextChanged that the rewritten text raises from adding the item itself.
        Static Busy As Boolean
        If Busy Then Exit Sub
        ' When Users_Check(23) is true this handler does nothing, and items are added only by
        ' pressing Enter in BBarCode_KeyDown.
        If Users_Check(23) = False And BBarCode.Text <> "" Then
            Busy = True : BBarCode.Text = Check_Scale_BarCode(BBarCode.Text) : Busy = False
            ' Each quote in the text is doubled so it stays inside the SQL string literals.
            Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [Serial1] = '" & Replace(BBarCode.Text, "'", "''") & "' Or [Serial2] = '" & Replace(BBarCode.Text, "'", "''") & "' Or [Code] = '" & Replace(BBarCode.Text, "'", "''") & "' Or [NameA] = '" & Replace(BBarCode.Text, "'", "''") & "' Or [NameE] = '" & Replace(BBarCode.Text, "'", "''") & "'" & SSP(1), "Stock_A", DS)
            If DS.Tables("Stock_A").Rows.Count = 0 Then Exit Sub
            Call Add_To_DG1("Stock_A", -1)
            ' DS is cleared after the add because the following lookups test Rows.Count to decide
            ' whether anything matched.
            DS.Clear()
            ' Emptying the box raises TextChanged again, which then does nothing because the text
            ' is empty.
            BBarCode.Text = ""
            BBarCode.Focus()
        End If
    End Sub
    ''' <summary>
    ''' On Enter, tries the same five-column Stock_A match. Failing that, it treats the text as a
    ''' Stock_C Color and adds the Stock_A row for that color's Code. With neither match it plays
    ''' Beep.Wav from the application folder in the background. Every path ends with DS cleared and
    ''' the box emptied and focused.
    ''' </summary>
    Private Sub BBarCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles BBarCode.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter And BBarCode.Text <> "" Then
            BBarCode.Text = Check_Scale_BarCode(BBarCode.Text)
            Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [Serial1] = '" & Replace(BBarCode.Text, "'", "''") & "' Or [Serial2] = '" & Replace(BBarCode.Text, "'", "''") & "' Or [Code] = '" & Replace(BBarCode.Text, "'", "''") & "' Or [NameA] = '" & Replace(BBarCode.Text, "'", "''") & "' Or [NameE] = '" & Replace(BBarCode.Text, "'", "''") & "'" & SSP(1), "Stock_A", DS)
            If DS.Tables("Stock_A").Rows.Count > 0 Then
                Call Add_To_DG1("Stock_A", -1)
            Else
                ' DS is cleared first so the next reads start from empty tables.
                DS.Clear()
                Call Read_To_DataSet("SELECT * FROM [Stock_C] Where [Color] = '" & Replace(BBarCode.Text, "'", "''") & "'", "Stock_C", DS)
                If DS.Tables("Stock_C").Rows.Count > 0 Then
                    ' Only the first matching Stock_C row is used, both for the Code lookup here
                    ' and for the Type value on the next line.
                    Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(DS.Tables("Stock_C").Rows(0).Item("Code").ToString, "'", "''") & "'" & SSP(1), "Stock_A", DS)
                    ' Unlike the -1 used for a direct match, the Stock_C Type goes to Add_To_DG1,
                    ' and Val turns an empty or non-numeric Type into 0.
                    Call Add_To_DG1("Stock_A", Val(DS.Tables("Stock_C").Rows(0).Item("Type").ToString))
                Else
                    My.Computer.Audio.Play(Application.StartupPath & "\Beep.Wav", AudioPlayMode.Background)
                End If
            End If
            DS.Clear()
            BBarCode.Text = ""
            BBarCode.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Enter moves focus to the next control by sending Tab, for every header field listed. SName
    ''' is listed here and in SName_KeyDown, so both handlers run on each of its key presses.
    ''' </summary>
    Private Sub NumInv_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SDate.KeyDown, NumInv.KeyDown, Customer.KeyDown, SName.KeyDown, SalesMan.KeyDown, SolH.KeyDown, PayTime.KeyDown, MVAT.KeyDown, SolOther.KeyDown, TPay.KeyDown, TSale.KeyDown
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{TAB}")
        End If
    End Sub
    ''' <summary>
    ''' Opens the FrmALE2 picker. On OK or Yes, it reads the chosen code from column 1 of the
    ''' picker's current grid row. It then loads the ACC_A row with that Code and Mos = 1 to fill
    ''' NumCode, SName, Discount, TSale and, when KindR is not empty, SalesMan.
    ''' </summary>
    Private Sub SName_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SName.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter And SCode <> "" Then
            SendKeys.Send("{TAB}")
        Else
            ' The picker opens on F4, and on Enter while no customer code is set, but
            ' only if Users_EmpChk(11) allows it.
            If (e.KeyCode = Keys.F4 Or (e.KeyCode = Keys.Enter And SCode = "")) And Users_EmpChk(11) = True Then
                Dim F As New FrmALE2
                ' tCode and tName are shared fields, emptied here so nothing from an earlier
                ' dialog remains in them.
                tCode = ""
                tName = ""
                ' i is a shared field that other handlers in this form reuse, so the dialog result
                ' lasts only until the next of them sets it.
                i = F.ShowDialog(Me)
                If i = DialogResult.OK Or i = DialogResult.Yes Then
                    Dim dds As New DataSet
                    ' SCode takes the picked code even when no ACC_A row matches below; in that
                    ' case NumCode, SName and Discount keep their earlier values.
                    SCode = F.DG.Rows(F.DG.CurrentRow.Index).Cells(1).Value
                    Call Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & Replace(SCode, "'", "''") & "' And [Mos] = 1", "ACC_A", dds)
                    If dds.Tables("ACC_A").Rows.Count > 0 Then
                        ' NumCode and Discount are zeroed first. If converting the read text then
                        ' fails, On Error Resume Next skips the assignment and they stay 0 instead
                        ' of holding the previous account's values.
                        NumCode = 0 : Discount = 0
                        NumCode = dds.Tables("ACC_A").Rows(0).Item("Number").ToString
                        SName.Text = dds.Tables("ACC_A").Rows(0).Item("Name").ToString
                        Discount = dds.Tables("ACC_A").Rows(0).Item("Discount").ToString
                        TSale.Text = dds.Tables("ACC_A").Rows(0).Item("TSale").ToString
                        If dds.Tables("ACC_A").Rows(0).Item("KindR").ToString <> "" Then
                            SalesMan.Text = dds.Tables("ACC_A").Rows(0).Item("KindR").ToString
                        End If
                    End If
                    dds.Clear()
                End If
                ' The picker is disposed whatever its result was.
                F.Dispose()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Handles keys in the Text1 editor overlay. Enter writes the text into the cell at LastCol,
    ''' LastRow with PSetCellValue, then moves to the column CCell returns for the current one. A
    ''' return of -1 ends the row, so the cell moves to column CCell(DG1, -1) of the next row.
    ''' Escape hides the overlay without writing, and Up or Down write first and then pass the arrow
    ''' to the grid.
    ''' </summary>
    Private Sub Text1_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Text1.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
            Case Keys.Enter
                Call PSetCellValue(LastCol, LastRow)
                DG1.Focus()
                i = CCell(DG1, DG1.CurrentCell.ColumnIndex)
                If i = -1 Then
                    ' Column 0 of the current row is kept in gStr and copied into the next row
                    ' when that row's column 0 is empty, so a new line takes the previous line's
                    ' warehouse.
                    gStr = DG1.Item(0, DG1.CurrentRow.Index).Value
                    DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index + 1).Cells(CCell(DG1, -1))
                    If DG1.Item(0, DG1.CurrentRow.Index).Value = "" Then
                        DG1.Item(0, DG1.CurrentRow.Index).Value = gStr
                    End If
                Else
                    DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index).Cells(i)
                End If
            Case Keys.Escape
                bDoNotEdit = False
                Text1.Visible = False
                DG1.Focus()
            Case Keys.Up
                Call PSetCellValue(LastCol, LastRow)
                DG1.Focus()
                SendKeys.Send("{Up}")
            Case Keys.Down
                Call PSetCellValue(LastCol, LastRow)
                DG1.Focus()
                SendKeys.Send("{Down}")
        End Select
    End Sub
    ''' <summary>
    ''' Works like Text1_KeyDown for the ACombo1 overlay, but has no Up and Down cases, so arrow
    ''' keys stay with the combo box.
    ''' </summary>
    Private Sub ACombo1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ACombo1.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
            Case Keys.Enter
                Call PSetCellValue(LastCol, LastRow)
                DG1.Focus()
                i = CCell(DG1, DG1.CurrentCell.ColumnIndex)
                If i = -1 Then
                    gStr = DG1.Item(0, DG1.CurrentRow.Index).Value
                    DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index + 1).Cells(CCell(DG1, -1))
                    If DG1.Item(0, DG1.CurrentRow.Index).Value = "" Then
                        DG1.Item(0, DG1.CurrentRow.Index).Value = gStr
                    End If
                Else
                    DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index).Cells(i)
                End If
            Case Keys.Escape
                bDoNotEdit = False
                ACombo1.Visible = False
                DG1.Focus()
        End Select
    End Sub
    ''' <summary>
    ''' Acts only when the grid has rows. F2 opens the editor for the current cell, F3 copies the
    ''' value from the cell above (never on row 0), and F4 acts by column. F8 deletes the current
    ''' line, and Enter moves the current cell the same way the overlays do.
    ''' </summary>
    Private Sub DG1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG1.KeyDown
        On Error Resume Next
        If DG1.RowCount > 0 Then
            If e.KeyCode = Keys.F2 Then
                ' pEditGrid gets Chr(0) here, whereas DG1_KeyPress passes the typed character.
                Call pEditGrid(Chr(0), DG1.CurrentCell.ColumnIndex, DG1.CurrentCell.RowIndex)
            ElseIf e.KeyCode = Keys.F3 And DG1.CurrentCell.RowIndex > 0 Then
                DG1.Item(DG1.CurrentCell.ColumnIndex, DG1.CurrentRow.Index).Value = DG1.Item(DG1.CurrentCell.ColumnIndex, DG1.CurrentRow.Index - 1).Value
            ElseIf e.KeyCode = Keys.F4 And DG1.CurrentCell.ColumnIndex = 3 Then
                Activation_FrmAL6("", DG1.Item(3, DG1.CurrentRow.Index).Value, DG1.Item(1, DG1.CurrentRow.Index).Value, 0)
            ElseIf e.KeyCode = Keys.F4 And DG1.CurrentCell.ColumnIndex = 9 And Users_Check(11) = True Then
                ' Read_Type fills ACombo1 using the row's column 2 value, Activation_Item(1) shows
                ' it, and the cell's current column 9 value is preselected.
                Call Read_Type(ACombo1, DG1.Item(2, DG1.CurrentRow.Index).Value)
                Call Activation_Item(1)
                ACombo1.Text = DG1.Item(9, DG1.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.F4 And DG1.Item(2, DG1.CurrentRow.Index).Value <> "" And DG1.CurrentCell.ColumnIndex = 12 Then
                Dim f As New FrmPriceE
                ' The row's column 2 and 9 values, and SCode, SolM and SMoney, are copied into
                ' shared fields right before FrmPriceE opens; the form gets no arguments.
                gStr = DG1.Item(2, DG1.CurrentRow.Index).Value
                gStr1 = DG1.Item(9, DG1.CurrentRow.Index).Value
                tCode = SCode
                tSolM = Val(SolM.Text)
                tMoney = SMoney.Text
                If f.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                    ' Column 12 gets Val of CutS applied to the selected List1 text, so text that
                    ' Val cannot read gives 0. Sum_Qty is then called for this cell.
                    DG1.Item(12, DG1.CurrentRow.Index).Value = Val(CutS(f.List1.Text))
                    Call Sum_Qty(DG1.CurrentCell.ColumnIndex, DG1.CurrentRow.Index)
                End If
                f.Dispose()
            ElseIf e.KeyCode = Keys.F8 Then
                DG1.Rows.RemoveAt(DG1.CurrentRow.Index)
                ' Both SumNumbers calls follow the removal so the totals no longer count the
                ' deleted line.
                Call SumNumbers(1, False)
                Call SumNumbers(2, False)
            ElseIf e.KeyCode = Keys.Enter Then
                ' SuppressKeyPress stops the grid's own move down and the KeyPress event, so
                ' pEditGrid never receives the Enter and only the CCell move below happens.
                e.SuppressKeyPress = True
                i = CCell(DG1, DG1.CurrentCell.ColumnIndex)
                If i = -1 Then
                    gStr = DG1.Item(0, DG1.CurrentRow.Index).Value
                    DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index + 1).Cells(CCell(DG1, -1))
                    If DG1.Item(0, DG1.CurrentRow.Index).Value = "" Then
                        DG1.Item(0, DG1.CurrentRow.Index).Value = gStr
                    End If
                Else
                    DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index).Cells(i)
                End If
                ' DoEvents lets pending messages, such as the repaint for the new current cell,
                ' run before the handler returns.
                Application.DoEvents()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Mouse version of the F4 branches in DG1_KeyDown, with the same column tests in the same
    ''' order. It needs only a current cell, not the row count check.
    ''' </summary>
    Private Sub DG1_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG1.CellDoubleClick
        If DG1.CurrentCell Is Nothing Then Exit Sub
        If DG1.CurrentCell.ColumnIndex = 3 Then
            Activation_FrmAL6("", DG1.Item(3, DG1.CurrentRow.Index).Value, DG1.Item(1, DG1.CurrentRow.Index).Value, 0)
        ElseIf DG1.CurrentCell.ColumnIndex = 9 And Users_Check(11) = True Then
            Call Read_Type(ACombo1, DG1.Item(2, DG1.CurrentRow.Index).Value)
            Call Activation_Item(1)
            ACombo1.Text = DG1.Item(9, DG1.CurrentRow.Index).Value
        ElseIf DG1.Item(2, DG1.CurrentRow.Index).Value <> "" And DG1.CurrentCell.ColumnIndex = 12 Then
            Dim f As New FrmPriceE
            gStr = DG1.Item(2, DG1.CurrentRow.Index).Value
            gStr1 = DG1.Item(9, DG1.CurrentRow.Index).Value
            tCode = SCode
            tSolM = Val(SolM.Text)
            tMoney = SMoney.Text
            If f.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                DG1.Item(12, DG1.CurrentRow.Index).Value = Val(CutS(f.List1.Text))
                Call Sum_Qty(DG1.CurrentCell.ColumnIndex, DG1.CurrentRow.Index)
            End If
            f.Dispose()
        End If
    End Sub
    ''' <summary>
    ''' A click while bDoNotEdit is True, which Escape in the overlays resets to False, writes the
    ''' open editor's value to LastCol, LastRow before the grid moves on.
    ''' </summary>
    Private Sub DG1_CellClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG1.CellClick
        If bDoNotEdit = True Then
            Call PSetCellValue(LastCol, LastRow)
        End If
    End Sub
    ''' <summary>
    ''' Each typed character goes to pEditGrid together with the current column and row.
    ''' </summary>
    Private Sub DG1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DG1.KeyPress
        If DG1.CurrentCell Is Nothing Then Exit Sub
        Call pEditGrid(e.KeyChar, DG1.CurrentCell.ColumnIndex, DG1.CurrentCell.RowIndex)
    End Sub
    ''' <summary>
    ''' Runs for each cell being formatted, but fills the status labels from the current row, not
    ''' the formatted one. The quantity comes from column 8 when Users_Check(11) is true and from
    ''' column 7 otherwise. With Users_CheckL(16), the column 17 value is added after From.
    ''' </summary>
    Private Sub DG1_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG1.CellFormatting
        DG1.DefaultCellStyle.BackColor = Color.PowderBlue
        DG1.AlternatingRowsDefaultCellStyle.BackColor = Color.White
        If Users_Check(11) Then
            If Users_CheckL(16) = True Then
                BQty.Text = "Qty : " & Val(DG1.Item(8, DG1.CurrentRow.Index).Value) & "   -   From : " & Val(DG1.Item(17, DG1.CurrentRow.Index).Value)
            Else
                BQty.Text = "Qty : " & Val(DG1.Item(8, DG1.CurrentRow.Index).Value)
            End If
        Else
            If Users_CheckL(16) = True Then
                BQty.Text = "Qty : " & Val(DG1.Item(7, DG1.CurrentRow.Index).Value) & "   -   From : " & Val(DG1.Item(17, DG1.CurrentRow.Index).Value)
            Else
                BQty.Text = "Qty : " & Val(DG1.Item(7, DG1.CurrentRow.Index).Value)
            End If
        End If

        BStock.Text = "Warehouse : " & DG1.Item(0, DG1.CurrentRow.Index).Value
        BGroup.Text = "Group : " & DG1.Item(1, DG1.CurrentRow.Index).Value
        BName.Text = "Product Name : " & DG1.Item(3, DG1.CurrentRow.Index).Value
        ' When column 16 has text it is appended to the name, and BName takes BGroup's place at
        ' height 39. Otherwise BGroup shows, and BName sits at BTotal's top with height 18.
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
        ' Val shows 0 for an empty price or total cell.
        BUPrice.Text = "Unit Price : " & Val(DG1.Item(12, DG1.CurrentRow.Index).Value)
        BTotal.Text = "Total Amount : " & Val(DG1.Item(13, DG1.CurrentRow.Index).Value)
    End Sub
    ''' <summary>
    ''' A right click first makes the cell under the pointer current, so the menu and lookup below
    ''' use that row. For rows with a code in column 2, it shows PopMnu with Edit_E and Move_E. It
    ''' then reads the Stock_A Number for that code into T_NumRec through whichever connection
    ''' DatabaseType selects, and stores the code and column 1 in tCode and tGroup.
    ''' </summary>
    Private Sub DG1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DG1.MouseDown
        On Error Resume Next
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim hit As System.Windows.Forms.DataGridView.HitTestInfo = DG1.HitTest(e.X, e.Y)
            ' Clicks outside cells, such as on headers, give negative indexes and leave the
            ' current cell unchanged.
            If hit.RowIndex >= 0 And hit.ColumnIndex >= 0 Then DG1.CurrentCell = DG1.Item(hit.ColumnIndex, hit.RowIndex)
        End If
        ' Left clicks also pass these checks, but everything after them needs the right button.
        If DG1.RowCount = 0 Then Exit Sub
        If DG1.Item(2, DG1.CurrentRow.Index).Value = "" Then Exit Sub
        If e.Button = MouseButtons.Right Then
            ToolStripMenuItem2.Visible = True
            ToolStripMenuItem1.Visible = False
            ToolStripSeparator12.Visible = False
            Edit_E.Visible = True
            Move_E.Visible = True
            EditAC.Visible = False
            MoveAC.Visible = False
            ' PopMnu.Show returns without waiting, so T_NumRec, tCode and tGroup are filled before
            ' the user can pick a menu item.
            PopMnu.Show(MousePosition.X, MousePosition.Y)
            T_NumRec = 0
            If DatabaseType = DBType.SqlServer Then
                GSQLCmd.CommandText = "SELECT * FROM [Stock_A] Where [Code] = '" & Replace(CStr(DG1.Item(2, DG1.CurrentRow.Index).Value), "'", "''") & "'"
                GDR = GSQLCmd.ExecuteReader
                GDR.Read()
                ' If no row matches, T_NumRec stays 0.
                If GDR.HasRows Then
                    T_NumRec = GDR.Item("Number")
                End If
                GDR.Close()
            ElseIf DatabaseType = DBType.Access Then
                AccessCmd.CommandText = "SELECT * FROM [Stock_A] Where [Code] = '" & Replace(CStr(DG1.Item(2, DG1.CurrentRow.Index).Value), "'", "''") & "'"
                AccessDR = AccessCmd.ExecuteReader
                AccessDR.Read()
                If AccessDR.HasRows Then
                    T_NumRec = AccessDR.Item("Number")
                End If
                AccessDR.Close()
            ElseIf DatabaseType = DBType.MySQL Then
                ' The MySQL text drops the square brackets, which MySQL does not accept as
                ' identifier quotes.
                MySQLCmd.CommandText = "SELECT * FROM Stock_A Where Code = '" & Replace(CStr(DG1.Item(2, DG1.CurrentRow.Index).Value), "'", "''") & "'"
                MyDR = MySQLCmd.ExecuteReader
                MyDR.Read()
                If MyDR.HasRows Then
                    T_NumRec = MyDR.Item("Number")
                End If
                MyDR.Close()

            End If
            tCode = DG1.Item(2, DG1.CurrentRow.Index).Value
            tGroup = DG1.Item(1, DG1.CurrentRow.Index).Value
        End If
    End Sub

    Private Sub SName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Text1.KeyPress, NumInv.KeyPress, Customer.KeyPress, SName.KeyPress, SalesMan.KeyPress, Note.KeyPress
        ' A typed single quote is discarded in these text boxes.
        If e.KeyChar = "'" Then e.Handled = True
    End Sub


    Private Sub SolH_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles SolH.KeyPress, MVAT.KeyPress, SolOther.KeyPress
        ' Accepts only backspace (8), minus (45), dot (46) and digits 48 to 57; And binds tighter
        ' than Or, so the digit range test groups on its own.
        If Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 45 Or Asc(e.KeyChar) = 46 _
        Or Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57 Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub
    Private Sub Label5_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Label5.MouseDown
        ' Works only after an ACC_A row with a nonzero Number has been picked in SName_KeyDown. A
        ' right click shows EditAC and MoveAC instead of the grid items and puts NumCode and SCode
        ' into T_NumRec and tCode.
        If NumCode = 0 Then Exit Sub
        If e.Button = MouseButtons.Right Then
            EditAC.Visible = True
            MoveAC.Visible = True
            Edit_E.Visible = False
            Move_E.Visible = False
            ToolStripMenuItem1.Visible = False
            ToolStripSeparator12.Visible = True
            ToolStripMenuItem2.Visible = False
            PopMnu.Show(MousePosition.X, MousePosition.Y)
            T_NumRec = NumCode
            tCode = SCode
        End If
    End Sub
    Private Sub EditAC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditAC.Click
        On Error Resume Next
        Dim F As New FrmANE2
        ' New_Edit(1) comes from Users_EmpChk(12), and Is_Save(1) and GSearch(2) are reset before
        ' FrmANE2 opens. Users_Check(10) chooses between a modeless Show and a modal ShowDialog.
        New_Edit(1) = Users_EmpChk(12)
        Is_Save(1) = False
        GSearch(2) = ""
        If Users_Check(10) Then
            F.Show(Me)
        Else
            F.ShowDialog(Me)
        End If
    End Sub
    Private Sub MoveAC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveAC.Click
        ' Opens FrmIAE2 modeless or modal on the same Users_Check(10) test.
        Dim F As New FrmIAE2
        If Users_Check(10) Then
            F.Show(Me)
        Else
            F.ShowDialog(Me)
        End If
    End Sub
    Private Sub Edit_E_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Edit_E.Click
        On Error Resume Next
        ' Same pattern for FrmANE6, using Is_Save(3), GSearch(1), and New_Edit(3) taken from
        ' Users_CheckL(12).
        Dim F As New FrmANE6
        Is_Save(3) = False
        GSearch(1) = ""
        New_Edit(3) = Users_CheckL(12)
        If Users_Check(10) Then
            F.Show(Me)
        Else
            F.ShowDialog(Me)
        End If
    End Sub
    Private Sub Move_E_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Move_E.Click
        Dim F As New FrmBAE44
        ' Clears tMensure and tColor, then opens FrmBAE44 in the mode Users_Check(10) selects.
        tMensure = ""
        tColor = ""
        If Users_Check(10) Then
            F.Show(Me)
        Else
            F.ShowDialog(Me)
        End If
    End Sub

    Private Sub Label18_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label18.Click
        On Error Resume Next
        Dim F As New FrmKey
        ' FrmKey edits SalesMan with up to 50 characters. The new text is kept only on OK, and
        ' focus returns to BBarCode either way.
        F.Text1.MaxLength = 50
        F.Text1.Text = SalesMan.Text
        If F.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            SalesMan.Text = F.Text1.Text
        End If
        BBarCode.Focus()
    End Sub
    Private Sub Label17_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label17.Click
        On Error Resume Next
        Dim F As New FrmKey
        ' Same as Label18_Click, but for Note with a 255 character limit.
        F.Text1.MaxLength = 255
        F.Text1.Text = Note.Text
        If F.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            Note.Text = F.Text1.Text
        End If
        BBarCode.Focus()
    End Sub
    Private Sub Label20_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label20.Click
        On Error Resume Next
        ' FrmCalc edits SolH, with Label2 carrying the sign as "-" or empty and Text1 the value.
        ' An empty Label1 on return means a plain amount: Discount is cleared and SolH gets the
        ' signed value. Otherwise the value is a percentage kept in Discount, and SolH becomes
        ' that percentage of Total.
        Dim F As New FrmCalc
        ' Label2 starts as "-" when SolH holds a negative value.
        If Val(SolH.Text) < 0 Then
            F.Label2.Text = "-"
        Else
            F.Label2.Text = ""
        End If
        F.Label1.Text = ""
        F.Text1.Text = SolH.Text
        If F.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            If F.Label1.Text = "" Then
                Discount = 0
                If F.Label2.Text = "" Then
                    ' For example, Text1 12.5 with an empty Label2 sets SolH to 12.5, and with "-"
                    ' sets it to -12.5.
                    SolH.Text = Val(F.Text1.Text)
                Else
                    SolH.Text = -Val(F.Text1.Text)
                End If
            Else
                If F.Label2.Text = "" Then
                    Discount = Val(F.Text1.Text)
                Else
                    Discount = -Val(F.Text1.Text)
                End If
                ' The amount is rounded to Users_Digits, with Total 250 and Discount 10 giving 25.
                ' Math.Round rounds a midpoint to even, so Total 12.5 at 1% with 2 digits gives
                ' 0.12. A zero percentage sets SolH to 0.
                If Discount <> 0 Then SolH.Text = Math.Round(Val(Total.Text) * Discount / 100, Users_Digits) Else SolH.Text = 0
            End If
        End If
        BBarCode.Focus()
    End Sub
End Class
