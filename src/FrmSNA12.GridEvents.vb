' Handles keyboard, mouse and click events for the item grid DG, its side labels and the form's
' text boxes. F-keys and double-clicks either fill ACombo1 with a column-specific list and show it
' through Activation_Item(1), open the FrmAL6 lookup, or open FrmPriceA to pick a unit price. Grid
' edits, copy, cut, paste and delete end in SumNumbers(1) and SumNumbers(2) to re-total.
' Right-clicks store T_NumRec, tCode and tGroup in shared variables and show PopMnu with a chosen
' set of items, whose click handlers then open further forms. FillDataSetAndView loads the record
' numbers sharing NoInv into Id_Number for navigation, and ShowPosition reports the place in that
' list.
Imports System.Data.OleDb

Partial Public Class FrmSNA12
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Acts only when the grid has rows. Under On Error Resume Next a failing statement is skipped
    ''' and the next one runs. The meaning of columns 5–9 depends on Users_Check(11), as in Ref:
    ''' when true, columns 5, 6 and 7 hold serial, measure and colour; when false, columns 5 and 6
    ''' hold measure and colour. That is why the same F4 column number leads to different lists
    ''' below.
    ''' </summary>
    Private Sub DG_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        On Error Resume Next

        If DG.RowCount > 0 Then
            If e.KeyCode = Keys.F2 Then
                ' F2 calls the same pEditGrid routine that DG_KeyPress uses, but passes Chr(0) in
                ' place of a typed character.
                pEditGrid(Chr(0), DG.CurrentCell.ColumnIndex, DG.CurrentCell.RowIndex)

            ElseIf e.KeyCode = Keys.F3 And DG.CurrentCell.RowIndex > 0 Then
                ' F3 copies the cell directly above into the current cell. The RowIndex > 0 test
                ' keeps row 0 from reading row -1.
                DG(DG.CurrentCell.ColumnIndex, DG.CurrentRow.Index).Value = DG(DG.CurrentCell.ColumnIndex, DG.CurrentRow.Index - 1).Value

            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 0 Then
                ' Each picker branch follows the same order: load the list into ACombo1, show it
                ' with Activation_Item(1), then preselect the cell's current value.
                Read_Stock(ACombo1)
                Activation_Item(1)
                ACombo1.Text = DG(0, DG.CurrentRow.Index).Value

            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 1 Then
                Read_SGroup(ACombo1)
                Activation_Item(1)
                ACombo1.Text = DG(1, DG.CurrentRow.Index).Value

            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 2 Then
                ' Columns 2, 3 and 4 open the FrmAL6 lookup. They pass the row's code (column 2),
                ' its name (column 3) or neither, together with the group from column 1.
                Activation_FrmAL6(DG(2, DG.CurrentRow.Index).Value, "", DG(1, DG.CurrentRow.Index).Value, 0)

            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 3 Then
                Activation_FrmAL6("", DG(3, DG.CurrentRow.Index).Value, DG(1, DG.CurrentRow.Index).Value, 0)

            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 4 Then
                Activation_FrmAL6("", "", DG(1, DG.CurrentRow.Index).Value, 0)

            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 5 And Users_Check(11) Then
                Read_Serial(ACombo1, DG(2, DG.CurrentRow.Index).Value)
                Activation_Item(1)
                ACombo1.Text = DG(5, DG.CurrentRow.Index).Value

            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 6 And Users_Check(11) Then
                Read_Text(ACombo1, "Stock_B", "Mensure")
                Activation_Item(1)
                ACombo1.Text = DG(6, DG.CurrentRow.Index).Value

            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 7 And Users_Check(11) Then
                Read_Text(ACombo1, "Stock_B", "Color")
                Activation_Item(1)
                ACombo1.Text = DG(7, DG.CurrentRow.Index).Value

            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 5 And Users_Check(11) = False Then
                Read_Text(ACombo1, "Stock_B", "Mensure")
                Activation_Item(1)
                ACombo1.Text = DG(5, DG.CurrentRow.Index).Value

            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 6 And Users_Check(11) = False Then
                Read_Text(ACombo1, "Stock_B", "Color")
                Activation_Item(1)
                ACombo1.Text = DG(6, DG.CurrentRow.Index).Value

            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 9 And Users_Check(11) Then
                Read_Type(ACombo1, DG(2, DG.CurrentRow.Index).Value)
                Activation_Item(1)
                ACombo1.Text = DG(9, DG.CurrentRow.Index).Value

            ElseIf e.KeyCode = Keys.F4 And DG(2, DG.CurrentRow.Index).Value <> "" And DG.CurrentCell.ColumnIndex = 12 Then
                Dim ChoseBatch As New FrmPriceA

                gStr = DG(2, DG.CurrentRow.Index).Value
                gStr1 = DG(9, DG.CurrentRow.Index).Value
                tCode = SCode.Text
                tSolM = Val(SolM.Text)
                tMoney = SMoney.Text

                If ChoseBatch.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                    ' On OK, the selected List1 text is passed through CutS and converted by Val,
                    ' which yields 0 when the text has no leading number. Sum_Qty then
                    ' recalculates from the edited cell.
                    DG(12, DG.CurrentRow.Index).Value = Val(CutS(ChoseBatch.List1.Text))
                    Sum_Qty(DG.CurrentCell.ColumnIndex, DG.CurrentRow.Index)
                End If

            ElseIf e.KeyCode = Keys.F5 Then
                ' Copy leaves the rows unchanged, so no re-total follows.
                Cmd_Copy(DG, SDate)

            ElseIf e.KeyCode = Keys.F6 Then
                ' Re-totals only when Cmd_Cut reports that rows actually changed; paste below
                ' follows the same rule.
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
                ' F8 removes the current row without confirmation, then re-totals both sums.
                DG.Rows.RemoveAt(DG.CurrentRow.Index)
                SumNumbers(1, False)
                SumNumbers(2, False)

            ElseIf e.KeyCode = Keys.Enter Then
                ' SuppressKeyPress stops the grid's own move-down on Enter. CCell gives the next
                ' column to visit in this row, or -1 when none is left.
                e.SuppressKeyPress = True

                i = CCell(Me.DG, DG.CurrentCell.ColumnIndex)

                ' On wrapping to the next row, the stock (column 0) and group (column 1) of the
                ' row being left are carried into empty cells. The group is carried only when
                ' Users_Group is non-empty. Ref appends 50 blank rows, so a following row is
                ' normally present.
                If i = -1 Then
                    gStr = DG(0, DG.CurrentRow.Index).Value
                    gStr1 = DG(1, DG.CurrentRow.Index).Value

                    DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(CCell(DG, -1))
                    ' An unset cell compares equal to "" here, so new rows receive the carried
                    ' values.
                    If DG(0, DG.CurrentRow.Index).Value = "" Then
                        DG(0, DG.CurrentRow.Index).Value = gStr
                    End If
                    If DG(1, DG.CurrentRow.Index).Value = "" And Users_Group <> "" Then
                        DG(1, DG.CurrentRow.Index).Value = gStr1
                    End If
                Else
                    DG.CurrentCell = DG.Rows(DG.CurrentRow.Index).Cells(i)
                End If

                ' Processes pending window messages so the moved current cell is shown before the
                ' handler returns.
                System.Windows.Forms.Application.DoEvents()
            End If
        End If
    End Sub


    ''' <summary>
    ''' Gives the same column actions as F4 in DG_KeyDown, without the RowCount test and without On
    ''' Error Resume Next. The two branch lists must be kept in step.
    ''' </summary>
    Private Sub DG_CellDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG.CellDoubleClick
        If DG.CurrentCell Is Nothing Then Exit Sub

        If DG.CurrentCell.ColumnIndex = 0 Then
            Read_Stock(ACombo1)
            Activation_Item(1)
            ACombo1.Text = DG(0, DG.CurrentRow.Index).Value

        ElseIf DG.CurrentCell.ColumnIndex = 1 Then
            Read_SGroup(ACombo1)
            Activation_Item(1)
            ACombo1.Text = DG(1, DG.CurrentRow.Index).Value

        ElseIf DG.CurrentCell.ColumnIndex = 2 Then
            Activation_FrmAL6(DG(2, DG.CurrentRow.Index).Value, "", DG(1, DG.CurrentRow.Index).Value, 0)

        ElseIf DG.CurrentCell.ColumnIndex = 3 Then
            Activation_FrmAL6("", DG(3, DG.CurrentRow.Index).Value, DG(1, DG.CurrentRow.Index).Value, 0)

        ElseIf DG.CurrentCell.ColumnIndex = 4 Then
            Activation_FrmAL6("", "", DG(1, DG.CurrentRow.Index).Value, 0)

        ElseIf DG.CurrentCell.ColumnIndex = 5 And Users_Check(11) Then
            Read_Serial(ACombo1, DG(2, DG.CurrentRow.Index).Value)
            Activation_Item(1)
            ACombo1.Text = DG(5, DG.CurrentRow.Index).Value

        ElseIf DG.CurrentCell.ColumnIndex = 6 And Users_Check(11) Then
            Read_Text(ACombo1, "Stock_B", "Mensure")
            Activation_Item(1)
            ACombo1.Text = DG(6, DG.CurrentRow.Index).Value

        ElseIf DG.CurrentCell.ColumnIndex = 7 And Users_Check(11) Then
            Read_Text(ACombo1, "Stock_B", "Color")
            Activation_Item(1)
            ACombo1.Text = DG(7, DG.CurrentRow.Index).Value

        ElseIf DG.CurrentCell.ColumnIndex = 5 And Users_Check(11) = False Then
            Read_Text(ACombo1, "Stock_B", "Mensure")
            Activation_Item(1)
            ACombo1.Text = DG(5, DG.CurrentRow.Index).Value

        ElseIf DG.CurrentCell.ColumnIndex = 6 And Users_Check(11) = False Then
            Read_Text(ACombo1, "Stock_B", "Color")
            Activation_Item(1)
            ACombo1.Text = DG(6, DG.CurrentRow.Index).Value

        ElseIf DG.CurrentCell.ColumnIndex = 9 And Users_Check(11) Then
            Read_Type(ACombo1, DG(2, DG.CurrentRow.Index).Value)
            Activation_Item(1)
            ACombo1.Text = DG(9, DG.CurrentRow.Index).Value

        ElseIf DG(2, DG.CurrentRow.Index).Value <> "" And DG.CurrentCell.ColumnIndex = 12 Then
            Dim ChoseBatch As New FrmPriceA

            gStr = DG(2, DG.CurrentRow.Index).Value
            gStr1 = DG(9, DG.CurrentRow.Index).Value
            tCode = SCode.Text
            tSolM = Val(SolM.Text)
            tMoney = SMoney.Text

            If ChoseBatch.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                DG(12, DG.CurrentRow.Index).Value = Val(CutS(ChoseBatch.List1.Text))
                Sum_Qty(DG.CurrentCell.ColumnIndex, DG.CurrentRow.Index)
            End If
        End If
    End Sub

    ''' <summary>
    ''' While bDoNotEdit is set, any click first calls PSetCellValue for the remembered LastCol and
    ''' LastRow.
    ''' </summary>
    Private Sub DG_CellClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG.CellClick
        If bDoNotEdit Then
            PSetCellValue(LastCol, LastRow)
        End If
    End Sub

    ''' <summary>
    ''' Every typed character goes to pEditGrid together with the current cell's position.
    ''' </summary>
    Private Sub DG_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DG.KeyPress
        If DG.CurrentCell Is Nothing Then Exit Sub
        pEditGrid(e.KeyChar, DG.CurrentCell.ColumnIndex, DG.CurrentCell.RowIndex)
    End Sub


    ''' <summary>
    ''' Runs on every cell format. It sets light green for rows and white for alternate rows.
    ''' </summary>
    Private Sub DG_CellFormatting(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        DG.DefaultCellStyle.BackColor = Color.LightGreen
        DG.AlternatingRowsDefaultCellStyle.BackColor = System.Drawing.Color.White
    End Sub

    ''' <summary>
    ''' A right-click first moves the current cell to the clicked cell; HitTest returns -1 outside
    ''' cells, hence the &gt;= 0 test. Rows with no code in column 2 get no menu. The menu shows the
    ''' item entries Edit_E and Move_E and hides the account entries.
    ''' </summary>
    Private Sub DG_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DG.MouseDown
        On Error Resume Next

        If DG.RowCount = 0 Then Exit Sub
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim hit As System.Windows.Forms.DataGridView.HitTestInfo = DG.HitTest(e.X, e.Y)
            If hit.RowIndex >= 0 And hit.ColumnIndex >= 0 Then DG.CurrentCell = DG(hit.ColumnIndex, hit.RowIndex)
        End If
        If DG(2, DG.CurrentRow.Index).Value = "" Then Exit Sub

        If e.Button = Windows.Forms.MouseButtons.Right Then
            ToolStripMenuItem2.Visible = True
            ToolStripMenuItem1.Visible = False
            ToolStripSeparator12.Visible = False
            Edit_E.Visible = True
            Move_E.Visible = True
            EditAC.Visible = False
            MoveAC.Visible = False

            ' PopMnu.Show returns without waiting for a choice, so the stock lookup below still
            ' runs before any menu item click is handled.
            PopMnu.Show(MousePosition.X, MousePosition.Y)
            T_NumRec = 0

            ' Each database branch runs the same lookup of Stock_A by the row's code, using that
            ' provider's command and reader. T_NumRec receives the matching Number.
            If DatabaseType = DBType.SqlServer Then
                GSQLCmd.Parameters.Clear()
                GSQLCmd.Parameters.AddWithValue("@Code", DG(2, DG.CurrentRow.Index).Value)
                GSQLCmd.CommandText = "SELECT * FROM [Stock_A] Where [Code] = @Code"
                GDR = GSQLCmd.ExecuteReader
                GDR.Read()
                ' HasRows stays True after Read. When no stock row matches, T_NumRec stays 0.
                If GDR.HasRows Then
                    T_NumRec = GDR!Number
                End If
                GDR.Close()
                GSQLCmd.Parameters.Clear()

            ElseIf DatabaseType = DBType.Access Then
                AccessCmd.Parameters.Clear()
                AccessCmd.Parameters.AddWithValue("@Code", DG(2, DG.CurrentRow.Index).Value)
                ' OleDb binds ? placeholders by position, so the parameter name has no effect and
                ' only the order of AddWithValue calls matters.
                AccessCmd.CommandText = "SELECT * FROM [Stock_A] Where [Code] = ?"
                AccessDR = AccessCmd.ExecuteReader
                AccessDR.Read()
                If AccessDR.HasRows Then
                    T_NumRec = AccessDR!Number
                End If
                AccessDR.Close()
                AccessCmd.Parameters.Clear()

            ElseIf DatabaseType = DBType.MySQL Then
                MySQLCmd.Parameters.Clear()
                MySQLCmd.Parameters.AddWithValue("@Code", DG(2, DG.CurrentRow.Index).Value)
                MySQLCmd.CommandText = "SELECT * FROM Stock_A Where Code = @Code"
                MyDR = MySQLCmd.ExecuteReader
                MyDR.Read()
                If MyDR.HasRows Then
                    T_NumRec = MyDR!Number
                End If
                MyDR.Close()
                MySQLCmd.Parameters.Clear()
            End If

            ' tCode and tGroup are left for the forms opened from the menu.
            tCode = DG(2, DG.CurrentRow.Index).Value
            tGroup = DG(1, DG.CurrentRow.Index).Value
        End If
    End Sub


    ''' <summary>
    ''' Setting Handled drops a typed single quote in all of these boxes; every other character
    ''' passes through.
    ''' </summary>
    Private Sub SName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles _
           ACombo1.KeyPress, RMoney.KeyPress, SName.KeyPress, CCode.KeyPress, Customer.KeyPress, _
           SalesMan.KeyPress, Note.KeyPress, NumInv.KeyPress, NumOrder.KeyPress, Text1.KeyPress
        If e.KeyChar = "'" Then e.Handled = True
    End Sub

    Private Sub NumB_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles SCode.KeyPress
        ' SCode accepts only backspace (8), minus (45) and digits (48–57). For example, "-120" can
        ' be typed, but "12.5" stops at the period.
        If Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 45 Or (Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    Private Sub SolM_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles _
            SolM.KeyPress, _
            SolH.KeyPress, _
            SolD.KeyPress, _
            Discount.KeyPress, _
            PayTime.KeyPress, _
            SolOther.KeyPress
        ' Same as SCode, with the period (46) also allowed for decimals. "-12.5" is accepted,
        ' while a comma is rejected.
        If Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 45 Or Asc(e.KeyChar) = 46 Or (Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    Private Sub Label11_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Label11.MouseDown
        ' The account menu appears only once an account number NumCode is known. It swaps the
        ' visible items to EditAC and MoveAC and passes that number and SCode.
        If NumCode = 0 Then Exit Sub
        If e.Button = Windows.Forms.MouseButtons.Right Then
            EditAC.Visible = True : MoveAC.Visible = True : Edit_E.Visible = False : Move_E.Visible = False : ToolStripMenuItem1.Visible = False : ToolStripSeparator12.Visible = True : ToolStripMenuItem2.Visible = False
            PopMnu.Show(MousePosition.X, MousePosition.Y)
            T_NumRec = NumCode
            tCode = SCode.Text
        End If
    End Sub


    Private Sub Label9_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Label9.MouseDown
        ' Same as Label11, but for the customer: it uses NCustomer and the customer code in CCode.
        If NCustomer = 0 Then Exit Sub
        If e.Button = Windows.Forms.MouseButtons.Right Then
            EditAC.Visible = True : MoveAC.Visible = True : Edit_E.Visible = False : Move_E.Visible = False : ToolStripMenuItem1.Visible = False : ToolStripSeparator12.Visible = True : ToolStripMenuItem2.Visible = False
            PopMnu.Show(MousePosition.X, MousePosition.Y)
            T_NumRec = NCustomer
            tCode = CCode.Text
        End If
    End Sub


    Private Sub EditAC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditAC.Click
        ' Resets slot 1 of the shared New_Edit, Is_Save and GSearch(2) before FrmANA2 opens.
        ' Users_Check(10) chooses a modeless Show over a modal ShowDialog here and in the three
        ' handlers that follow.
        On Error Resume Next
        Dim ShowF As New FrmANA2
        New_Edit(1) = Users_EmpChk(12)
        Is_Save(1) = False
        GSearch(2) = ""
        If Users_Check(10) Then
            ShowF.Show(Me)
        Else
            ShowF.ShowDialog(Me)
        End If
    End Sub


    Private Sub MoveAC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveAC.Click
        Dim ShowF As New FrmIAA2
        If Users_Check(10) Then
            ShowF.Show(Me)
        Else
            ShowF.ShowDialog(Me)
        End If
    End Sub

    Private Sub Edit_E_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Edit_E.Click
        On Error Resume Next
        ' Uses slot 3 of New_Edit and Is_Save and clears GSearch(1) for FrmANA6. Its permission
        ' comes from Users_CheckL(12) rather than Users_EmpChk.
        Dim ShowF As New FrmANA6
        Is_Save(3) = False
        GSearch(1) = ""
        New_Edit(3) = Users_CheckL(12)
        If Users_Check(10) Then
            ShowF.Show(Me)
        Else
            ShowF.ShowDialog(Me)
        End If
    End Sub


    Private Sub Move_E_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Move_E.Click
        Dim ShowF As New FrmBAA44
        ' Clears tMensure and tColor so FrmBAA44 starts without a measure or colour filter.
        tMensure = "" : tColor = ""
        If Users_Check(10) Then
            ShowF.Show(Me)
        Else
            ShowF.ShowDialog(Me)
        End If
    End Sub

    Private Sub Label21_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label21.Click
        On Error Resume Next
        ' Needs a saved record. It loads the Stock_F header and the non-zero ACC_D_E lines of type
        ' 0 for this document into DS, then prints report 55.
        If NumRec = 0 Then Exit Sub

        Read_To_DataSet("SELECT * FROM Stock_F Where [Number] = " & NumRec, "Stock_F", DS)
        Read_To_DataSet("SELECT * FROM ACC_D_E Where [Type] = 0 And [NumDoc] = " & NumRec & " And (E_Maden + E_Daen) <> 0 Order By E_Date, [Number]", "ACC_D_E", DS)

        ClassReportA.Print_Crystal(DS, 55, True)
        ' Clearing DS keeps these rows out of the next Read_To_DataSet call.
        DS.Clear()
    End Sub

    Private Sub Label40_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label40.Click
        If NumRec = 0 Then Exit Sub

        Dim ShowF As New FrmSEA3
        ' FrmSEA3 is opened modally after the invoice number, date and CardG_SP flag are placed in
        ' shared variables.
        tNumInv = NumRec : F_Date = SDate.Value : CardG_SP = True
        ShowF.ShowDialog(Me)
    End Sub


    Private Sub FillDataSetAndView()
        On Error Resume Next

        Dim i1, i2 As Integer

        i2 = 0 : i1 = 0
        If NumRec <> Nothing Then
            Id_Number.Sorted = False

            ' The query is built only when GSearch(3) is empty, then reused. Permissions 66, 67
            ' and 68 add filters on SP and Send. SQL Server compares these flags with the strings
            ' 'False' and 'True'; other databases use boolean literals.
            If GSearch(3) = "" Then
                GSearch(3) = "SELECT Number FROM Stock_F Where NoInv = '" & Replace(NoInv, "'", "''") & "'"
                If Users_CheckL(66) = False And DatabaseType = DBType.SqlServer Then GSearch(3) = GSearch(3) & " And SP = 'False'"
                If Users_CheckL(66) = False And DatabaseType <> DBType.SqlServer Then GSearch(3) = GSearch(3) & " And SP = False"
                If Users_CheckL(67) = False And DatabaseType = DBType.SqlServer Then GSearch(3) = GSearch(3) & " And Send = 'False'"
                If Users_CheckL(67) = False And DatabaseType <> DBType.SqlServer Then GSearch(3) = GSearch(3) & " And Send = False"
                If Users_CheckL(68) = False And DatabaseType = DBType.SqlServer Then GSearch(3) = GSearch(3) & " And Send = 'True'"
                If Users_CheckL(68) = False And DatabaseType <> DBType.SqlServer Then GSearch(3) = GSearch(3) & " And Send = True"

                GSearch(3) = GSearch(3) & " Order By Date, NumB"
            End If

            Read_To_DataSet(GSearch(3), "Stock_F", DS)

            ' i2 remembers the list position of NumRec, comparing it with each Number as text. It
            ' stays 0 when no row matches, so the first entry is selected.
            For i1 = 0 To DS.Tables("Stock_F").Rows.Count - 1 Step 1
                Id_Number.Items.Add(DS.Tables("Stock_F").Rows(i1).Item("Number").ToString)
                If NumRec = DS.Tables("Stock_F").Rows(i1).Item("Number").ToString Then i2 = i1
            Next i1

            DS.Clear()
            Id_Number.SelectedIndex = i2
        Else
            ' With no saved record, the navigation panel is hidden. The grid moves up to 179 and
            ' gains 25 pixels of height.
            FlowLayoutPanel1.Visible = False
            DG.Top = 179 : DG.Height = DG.Height + 25
        End If
    End Sub


    Private Sub ShowPosition()
        ' Shows a one-based position, e.g. SelectedIndex 2 with 5 items gives "3  Of  5".
        SFindText.Text = Id_Number.SelectedIndex + 1 & "  " & "Of" & "  " & Id_Number.Items.Count
    End Sub

End Class
