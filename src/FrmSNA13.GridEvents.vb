' Handles DG's editing keys and clicks, the context menus on DG and on the account labels, key
' filters for text and amount fields, and the record-position list. DG_KeyDown and
' DG_CellDoubleClick map the current column to a picker. Columns 0, 1, 5–7 and 9 fill ACombo1 and
' show it through Activation_Item(1), columns 2–4 call Activation_FrmAL6, and column 12 opens
' FrmPriceA. Values travel to the forms opened here through shared fields such as tCode, tGroup,
' gStr, gStr1 and T_NumRec, which are set before the form or menu is used. FillDataSetAndView
' loads the Stock_F numbers for the current NoInv into Id_Number and selects NumRec, and
' ShowPosition reports that selection.
Partial Public Class FrmSNA13
    Inherits System.Windows.Forms.Form

    '===========================================================================================Grid
    '===========================================================================================Grid
    '---------------------------------------
    '---------------------------------------
    '============================================================================================KeyDown Grid
    Private Sub DG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
    Handles DG.KeyDown
        On Error Resume Next
        ' Every branch reads the current row, so an empty DG returns at once.
        If DG.RowCount = 0 Then Return
        If e.KeyCode = Keys.F2 Then
            ' F2 starts editing with Chr(0) as the key; DG_KeyPress uses the same entry point with
            ' the typed character.
            pEditGrid(Chr(0), DG.CurrentCell.ColumnIndex, DG.CurrentCell.RowIndex)
        ElseIf e.KeyCode = Keys.F3 And DG.CurrentCell.RowIndex > 0 Then
            DG.Item(DG.CurrentCell.ColumnIndex, DG.CurrentRow.Index).Value = DG.Item(DG.CurrentCell.ColumnIndex, DG.CurrentRow.Index - 1).Value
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
        ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 5 And Not Users_Check(11) Then
            Read_Text(ACombo1, "Stock_B", "Mensure")
            Activation_Item(1)
            ACombo1.Text = DG.Item(5, DG.CurrentRow.Index).Value
        ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 6 And Not Users_Check(11) Then
            Read_Text(ACombo1, "Stock_B", "Color")
            Activation_Item(1)
            ACombo1.Text = DG.Item(6, DG.CurrentRow.Index).Value
        ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 9 And Users_Check(11) Then
            Read_Type(ACombo1, DG.Item(2, DG.CurrentRow.Index).Value)
            Activation_Item(1)
            ACombo1.Text = DG.Item(9, DG.CurrentRow.Index).Value
        ElseIf e.KeyCode = Keys.F4 And DG.Item(2, DG.CurrentRow.Index).Value <> "" And DG.CurrentCell.ColumnIndex = 12 Then
            Dim FrmPrice As New FrmPriceA
            gStr = DG.Item(2, DG.CurrentRow.Index).Value
            gStr1 = DG.Item(9, DG.CurrentRow.Index).Value
            tCode = SCode.Text
            tSolM = Val(SolM.Text)
            tMoney = SMoney.Text
            If FrmPrice.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                DG.Item(12, DG.CurrentRow.Index).Value = Val(CutS(FrmPrice.List1.Text))
                Sum_Qty(DG.CurrentCell.ColumnIndex, DG.CurrentRow.Index)
            End If
        ElseIf e.KeyCode = Keys.F5 Then
            Cmd_Copy(DG, SDate)
        ElseIf e.KeyCode = Keys.F6 Then
            ' Cut and paste recalculate only when they report success; F5 only copies, so totals
            ' are unchanged.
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
            ' F8 removes the current row without asking and then recalculates both passes.
            DG.Rows.RemoveAt(DG.CurrentRow.Index)
            SumNumbers(1, False)
            SumNumbers(2, False)
        ElseIf e.KeyCode = Keys.Enter Then
            ' SuppressKeyPress stops DataGridView's own Enter behaviour, which moves down a row,
            ' so CCell chooses the next cell instead.
            e.SuppressKeyPress = True
            i = CCell(DG, DG.CurrentCell.ColumnIndex)
            If i = -1 Then
                ' Columns 0 and 1 of the finished row are kept so the new row can inherit them
                ' when those cells are empty.
                gStr = DG.Item(0, DG.CurrentRow.Index).Value
                gStr1 = DG.Item(1, DG.CurrentRow.Index).Value
                DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(CCell(DG, -1))
                If DG.Item(0, DG.CurrentRow.Index).Value = "" Then
                    DG.Item(0, DG.CurrentRow.Index).Value = gStr
                End If
                If DG.Item(1, DG.CurrentRow.Index).Value = "" And Users_Group <> "" Then
                    DG.Item(1, DG.CurrentRow.Index).Value = gStr1
                End If
            Else
                DG.CurrentCell = DG.Rows(DG.CurrentRow.Index).Cells(i)
            End If
            Application.DoEvents()
        End If
    End Sub
    '============================================================================================DoubleClick Grid
    Private Sub DG_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) _
    Handles DG.CellDoubleClick
        ' This uses the same column map and branch order as the F4 keys in DG_KeyDown, but it
        ' only returns when there is no current cell and errors are not suppressed.
        If DG.CurrentCell Is Nothing Then Return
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
            Dim FrmPrice As New FrmPriceA
            gStr = DG.Item(2, DG.CurrentRow.Index).Value
            gStr1 = DG.Item(9, DG.CurrentRow.Index).Value
            tCode = SCode.Text
            tSolM = Val(SolM.Text)
            tMoney = SMoney.Text
            If FrmPrice.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                DG.Item(12, DG.CurrentRow.Index).Value = Val(CutS(FrmPrice.List1.Text))
                Sum_Qty(DG.CurrentCell.ColumnIndex, DG.CurrentRow.Index)
            End If
        End If
    End Sub
    '============================================================================================
    Private Sub DG_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG.CellClick
        ' While bDoNotEdit is true, clicking a cell first writes the open editor's value back to
        ' LastCol, LastRow.
        If bDoNotEdit Then
            PSetCellValue(LastCol, LastRow)
        End If
    End Sub
    '============================================================================================KeyPress Grid
    Private Sub DG_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) _
    Handles DG.KeyPress
        ' A typed character starts editing the current cell through pEditGrid; without a current
        ' cell nothing happens.
        If DG.CurrentCell Is Nothing Then Exit Sub
        pEditGrid(e.KeyChar, DG.CurrentCell.ColumnIndex, DG.CurrentCell.RowIndex)
    End Sub
    '============================================================================================CellFormatting Grid
    Private Sub DG_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) _
    Handles DG.CellFormatting
        ' The same two row colours are set on every formatting call, giving light-blue and white
        ' alternating rows.
        DG.DefaultCellStyle.BackColor = Color.LightBlue
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub
    '============================================================================================MouseDown Grid
    Private Sub DG_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
    Handles DG.MouseDown
        On Error Resume Next
        ' A right click first makes the clicked cell current, so the menu and lookup below act on
        ' the row under the mouse. Clicks on headers give index -1 and leave the current cell
        ' unchanged.
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim hit As System.Windows.Forms.DataGridView.HitTestInfo = DG.HitTest(e.X, e.Y)
            If hit.RowIndex >= 0 And hit.ColumnIndex >= 0 Then DG.CurrentCell = DG.Item(hit.ColumnIndex, hit.RowIndex)
        End If
        If DG.RowCount = 0 Then Return
        ' Rows without an item code in column 2 get no menu.
        If DG.Item(2, DG.CurrentRow.Index).Value = "" Then Return
        If e.Button = Windows.Forms.MouseButtons.Right Then
            ' The item menu shows Edit_E and Move_E and hides the account items EditAC and MoveAC;
            ' Label11 and Label9 show the opposite set.
            ToolStripMenuItem2.Visible = True
            ToolStripMenuItem1.Visible = False
            ToolStripSeparator12.Visible = False
            Edit_E.Visible = True
            Move_E.Visible = True
            EditAC.Visible = False
            MoveAC.Visible = False
            PopMnu.Show(MousePosition.X, MousePosition.Y)
            T_NumRec = 0
            If DatabaseType = DBType.SqlServer Then
                GSQLCmd.CommandText = "SELECT * FROM [Stock_A] Where [Code] = '" & Replace(CStr(DG.Item(2, DG.CurrentRow.Index).Value), "'", "''") & "'"
                GDR = GSQLCmd.ExecuteReader
                GDR.Read()
                ' If no stock row matches, T_NumRec stays 0. If
                ' several rows match, the first one is used.
                If GDR.HasRows Then
                    T_NumRec = GDR("Number")
                End If
                GDR.Close()
            ElseIf DatabaseType = DBType.Access Then
                AccessCmd.CommandText = "SELECT * FROM [Stock_A] Where [Code] = '" & Replace(CStr(DG.Item(2, DG.CurrentRow.Index).Value), "'", "''") & "'"
                AccessDR = AccessCmd.ExecuteReader
                AccessDR.Read()
                If AccessDR.HasRows Then
                    T_NumRec = AccessDR("Number")
                End If
                AccessDR.Close()
            ElseIf DatabaseType = DBType.MySQL Then
                ' Backslashes are doubled for MySQL before quotes, as in NumInv_KeyDown.
                MySQLCmd.CommandText = "SELECT * FROM Stock_A Where Code = '" & Replace(Replace(CStr(DG.Item(2, DG.CurrentRow.Index).Value), "\", "\\"), "'", "''") & "'"
                MyDR = MySQLCmd.ExecuteReader
                MyDR.Read()
                If MyDR.HasRows Then
                    T_NumRec = MyDR("Number")
                End If
                MyDR.Close()
            End If

            ' tCode and tGroup carry the row's item code and column-1 value to whichever form the
            ' menu opens.
            tCode = DG.Item(2, DG.CurrentRow.Index).Value
            tGroup = DG.Item(1, DG.CurrentRow.Index).Value
        End If
    End Sub
    '============================================================================================KeyPress DName
    Private Sub SName_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) _
    Handles Text1.KeyPress, ACombo1.KeyPress, NumInv.KeyPress, SName.KeyPress, Note.KeyPress, RMoney.KeyPress, NumOrder.KeyPress, CCode.KeyPress, Customer.KeyPress, SalesMan.KeyPress
        ' A typed single quote is discarded in these fields; only keystrokes pass through this
        ' handler.
        If e.KeyChar = "'" Then
            e.Handled = True
        End If
    End Sub
    '============================================================================================KeyPress NumB
    Private Sub NumB_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) _
    Handles SCode.KeyPress
        ' SCode accepts only Backspace (8), minus (45) and digits 48–57, so "-120" can be typed
        ' but "12.5" cannot.
        If Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 45 Or (Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub
    '============================================================================================KeyPress Sum
    Private Sub SolM_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) _
    Handles SolM.KeyPress, PayTime.KeyPress, Discount.KeyPress, SolH.KeyPress, SolOther.KeyPress, SolD.KeyPress
        ' Amount fields also accept the period (46), so "12.5" or "-3" can be typed. Val stops at
        ' a second period, reading "1.2.3" as 1.2.
        If Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 45 Or Asc(e.KeyChar) = 46 Or (Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub
    '=================================================================================================================
    Private Sub Label11_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
    Handles Label11.MouseDown
        ' The account menu appears only for a looked-up SCode account. T_NumRec and tCode then
        ' pass that account to EditAC or MoveAC.
        If NumCode = 0 Then Return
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
    '=================================================================================================================
    Private Sub Label9_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
    Handles Label9.MouseDown
        ' This is the same menu for the customer: NCustomer and CCode replace NumCode and SCode.
        If NCustomer = 0 Then Return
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
    '=================================================================================================================
    Private Sub EditAC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles EditAC.Click
        On Error Resume Next
        Dim FrmAccount As New FrmANA2
        ' New_Edit(1), Is_Save(1) and GSearch(2) are set before FrmANA2 is shown. Users_Check(10)
        ' selects a modeless Show; otherwise ShowDialog blocks this form until FrmANA2 closes.
        New_Edit(1) = Users_EmpChk(12)
        Is_Save(1) = False
        GSearch(2) = ""
        If Users_Check(10) Then
            FrmAccount.Show(Me)
        Else
            FrmAccount.ShowDialog(Me)
        End If
    End Sub
    '=================================================================================================================
    Private Sub MoveAC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles MoveAC.Click
        ' This uses the same Users_Check(10) choice between modeless and modal display, for
        ' FrmIAA2.
        Dim FrmAccount As New FrmIAA2
        If Users_Check(10) Then
            FrmAccount.Show(Me)
        Else
            FrmAccount.ShowDialog(Me)
        End If
    End Sub
    '=================================================================================================================
    Private Sub Edit_E_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles Edit_E.Click
        On Error Resume Next
        Dim FrmExpend As New FrmANA6
        ' This follows the EditAC pattern but uses slot 3, GSearch(1) and Users_CheckL(12) for
        ' FrmANA6.
        Is_Save(3) = False
        GSearch(1) = ""
        New_Edit(3) = Users_CheckL(12)
        If Users_Check(10) Then
            FrmExpend.Show(Me)
        Else
            FrmExpend.ShowDialog(Me)
        End If
    End Sub
    '=================================================================================================================
    Private Sub Move_E_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles Move_E.Click
        Dim FrmAccount As New FrmBAA44
        ' tMensure and tColor are emptied before FrmBAA44 is shown.
        tMensure = ""
        tColor = ""
        If Users_Check(10) Then
            FrmAccount.Show(Me)
        Else
            FrmAccount.ShowDialog(Me)
        End If
    End Sub
    '=================================================================================================================
    Private Sub Label21_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles Label21.Click
        On Error Resume Next
        ' Nothing is printed for NumRec 0. Otherwise the Stock_F row and the ACC_D_E lines with
        ' Type 0 for this document and nonzero E_Maden + E_Daen, ordered by E_Date then Number, go
        ' into the shared DS. DS is passed to Print_Crystal with 55 and True, then cleared.
        If NumRec = 0 Then Return
        Read_To_DataSet("SELECT * FROM Stock_F Where [Number] = " & NumRec, "Stock_F", DS)
        Read_To_DataSet("SELECT * FROM ACC_D_E Where [Type] = 0 And [NumDoc] = " & NumRec & " And (E_Maden + E_Daen) <> 0 Order By E_Date, [Number]", "ACC_D_E", DS)
        ClassReportA.Print_Crystal(DS, 55, True)
        DS.Clear()
    End Sub
    Private Sub Label40_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles Label40.Click
        ' FrmSEA3 opens only for a loaded record (NumRec not 0). NumRec is passed in tNumInv and
        ' SDate in F_Date, with CardG_SP set true.
        If NumRec <> 0 Then
            Dim FrmSerials As New FrmSEA3
            tNumInv = NumRec
            F_Date = SDate.Value
            CardG_SP = True
            FrmSerials.ShowDialog(Me)
        End If
    End Sub
    '=================================================================================================================
    Private Sub FillDataSetAndView()
        '------------------------------------------------No Record Historys
        On Error Resume Next
        Dim tId As Integer = 0
        If NumRec <> 0 Then
            ' Sorting is turned off so positions in Id_Number follow the query order (Date, NumB),
            ' which tId relies on.
            Id_Number.Sorted = False
            ' The query is built once and kept in GSearch(3); later calls reuse it until
            ' GSearch(3) is emptied. Each false Users_CheckL flag adds a filter: 76 adds SP false,
            ' 77 Send false and 78 Send true. SQL Server gets the quoted text 'False'/'True', the
            ' other providers bare booleans.
            If GSearch(3) = "" Then
                GSearch(3) = "SELECT Number FROM Stock_F Where NoInv = '" & Replace(NoInv, "'", "''") & "'"
                If Not Users_CheckL(76) And DatabaseType = DBType.SqlServer Then
                    GSearch(3) = GSearch(3) & " And SP = 'False'"
                End If
                If Not Users_CheckL(76) And DatabaseType <> DBType.SqlServer Then
                    GSearch(3) = GSearch(3) & " And SP = False"
                End If
                If Not Users_CheckL(77) And DatabaseType = DBType.SqlServer Then
                    GSearch(3) = GSearch(3) & " And Send = 'False'"
                End If
                If Not Users_CheckL(77) And DatabaseType <> DBType.SqlServer Then
                    GSearch(3) = GSearch(3) & " And Send = False"
                End If
                If Not Users_CheckL(78) And DatabaseType = DBType.SqlServer Then
                    GSearch(3) = GSearch(3) & " And Send = 'True'"
                End If
                If Not Users_CheckL(78) And DatabaseType <> DBType.SqlServer Then
                    GSearch(3) = GSearch(3) & " And Send = True"
                End If
                GSearch(3) = GSearch(3) & " Order By Date, NumB"
            End If
            Read_To_DataSet(GSearch(3), "Stock_F", DS)
            ' tId holds the position whose Number equals NumRec, and stays 0, selecting the first
            ' entry, when none matches. Numbers 7, 9 and 12 with NumRec 9 give tId 1.
            For j As Integer = 0 To DS.Tables("Stock_F").Rows.Count - 1
                Id_Number.Items.Add(DS.Tables("Stock_F").Rows(j).Item("Number").ToString)
                If NumRec = DS.Tables("Stock_F").Rows(j).Item("Number").ToString Then
                    tId = j
                End If
            Next
            ' The shared DS is cleared, since Label21_Click fills the same DataSet.
            DS.Clear()
            Id_Number.SelectedIndex = tId
        Else
            ' With NumRec 0 there are no positions to browse. The panel is hidden, and DG moves up
            ' to top 179 and grows by 25 to take its space.
            FlowLayoutPanel1.Visible = False
            DG.Top = 179
            DG.Height += 25
        End If
    End Sub
    '=================================================================================================================
    Private Sub ShowPosition()
        ' The position is shown 1-based: SelectedIndex 1 of 3 items reads "2  Of  3", and no
        ' selection (-1) reads "0  Of  3".
        SFindText.Text = Id_Number.SelectedIndex + 1 & "  Of  " & Id_Number.Items.Count
    End Sub

End Class
