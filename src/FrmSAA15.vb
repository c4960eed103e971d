Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient

Public Class FrmSAA15
    ''' <summary>
    ''' Holds the group box's width before a resize, then the difference in width that the resize
    ''' handler applies to the other controls.
    ''' </summary>
    Dim Xi As Integer

    ''' <summary>
    ''' Scratch dataset used by delete, renumber and the report; each of them clears it after use.
    ''' </summary>
    Dim DS As New DataSet
    ''' <summary>
    ''' Backs the grid. Flex_Ref clears and reloads it, and P03 removes deleted rows through its
    ''' DefaultView.
    ''' </summary>
    Dim DT As New DataTable

    ''' <summary>
    ''' Gate for loading. While False, Flex_Ref returns at once and Reading_Record adds [Number] =
    ''' 0. Load keeps it False while it fills the controls, so their change events run no query.
    ''' </summary>
    Dim Is_SP As Boolean = False
    ''' <summary>
    ''' The four lists run in parallel: the same index gives one grid column's field name, width and
    ''' two captions. Get_Fields fills them, and Flex_Size_Caption uses the field, second caption
    ''' and width lists.
    ''' </summary>
    Dim Width_List As New ListBox
    Dim Field_List As New ListBox
    Dim Caption1_List As New ListBox
    Dim Caption2_List As New ListBox

    ''' <summary>
    ''' Extra condition text from the filter dialog. It is appended after SWhere in the grid, totals
    ''' and report queries, and is empty until P02 accepts a filter.
    ''' </summary>
    Dim TSFilter As String

    ''' <summary>
    ''' The last clause built by Reading_Record. The totals, the post-delete recount and the P10
    ''' report reuse it, so they cover the same rows as the grid.
    ''' </summary>
    Dim SWhere As String
    ''' <summary>
    ''' Used as the column list after [Number] in the grid query, and passed to Read_Records
    ''' together with the column lists.
    ''' </summary>
    Dim STable As String

    ''' <summary>
    ''' Builds the WHERE clause into S1, which is passed by reference, so Flex_Ref gets it through
    ''' SWhere. The date range uses quoted strings for SQL Server and MySQL and #...# literals for
    ''' Access. Each text box adds a Like '%text%' test with single quotes doubled. An empty box
    ''' gives '%%', which puts no limit on the text in that column. The NumInv box is checked
    ''' against both NumInv and NumOrder.
    ''' </summary>
    Private Sub Reading_Record(ByRef S1 As String)
        On Error Resume Next
        If DatabaseType = DBType.SqlServer Then
            S1 = " Where [Date] >= '" & Format(FDate.Value, R_Date) & "' And [Date] <= '" & Format(TDate.Value, R_Date) & "'"
        ElseIf DatabaseType = DBType.Access Then
            S1 = " Where [Date] >= #" & Format(FDate.Value, R_Date) & "# And [Date] <= #" & Format(TDate.Value, R_Date) & "#"
        ElseIf DatabaseType = DBType.MySQL Then
            S1 = " Where [Date] >= '" & Format(FDate.Value, R_Date) & "' And [Date] <= '" & Format(TDate.Value, R_Date) & "'"
        End If

        ' Only records carrying the fixed NoInv tag are listed, and the SSP(15) text is appended
        ' after that tag test.
        S1 = S1 & " And [Code] Like '%" & SCode.Text.Replace("'", "''") & "%' And [Name] Like '%" & SName.Text.Replace("'", "''") & "%' And [Note] Like '%" & Note.Text.Replace("'", "''") & "%' And [CCode] Like '%" & CCode.Text.Replace("'", "''") & "%' And [Customer] Like '%" & Customer.Text.Replace("'", "''") & "%' And [SalesMan] Like '%" & SalesMan.Text.Replace("'", "''") & "%' And ([NumInv] Like '%" & NumInv.Text.Replace("'", "''") & "%' Or [NumOrder] Like '%" & NumInv.Text.Replace("'", "''") & "%') And [NoInv] = 'مر.إخراج'" & SSP(15)
        ' Each choice matches either the Arabic label or the stored English value. Any other text
        ' in Pay adds no condition.
        If Pay.Text = "صالحة" Then
            S1 = S1 & " And ([Pay] = 'صالحة' Or [Pay] = 'Valid')"
        ElseIf Pay.Text = "تالفة" Then
            S1 = S1 & " And ([Pay] = 'تالفة' Or [Pay] = 'InValid')"
        End If

        ' Without right 37 only unsent records show, and without right 38 only sent ones. Lacking
        ' both adds both tests, so no row matches. SQL Server compares with the strings
        ' 'True'/'False', the other databases with boolean literals.
        If Not Users_EmpChk(37) And DatabaseType = DBType.SqlServer Then S1 = S1 & " And [Send] = 'False'"
        If Not Users_EmpChk(37) And DatabaseType <> DBType.SqlServer Then S1 = S1 & " And [Send] = False"
        If Not Users_EmpChk(38) And DatabaseType = DBType.SqlServer Then S1 = S1 & " And [Send] = 'True'"
        If Not Users_EmpChk(38) And DatabaseType <> DBType.SqlServer Then S1 = S1 & " And [Send] = True"

        ' CheckBox1 and CheckBox2 add opposite Send tests, so with both checked the grid comes
        ' back empty. CheckBox3 and CheckBox4 work the same way on Audit.
        If CheckBox1.Checked And DatabaseType = DBType.SqlServer Then S1 = S1 & " And [Send] = 'True'"
        If CheckBox1.Checked And DatabaseType <> DBType.SqlServer Then S1 = S1 & " And [Send] = True"

        If CheckBox2.Checked And DatabaseType = DBType.SqlServer Then S1 = S1 & " And [Send] = 'False'"
        If CheckBox2.Checked And DatabaseType <> DBType.SqlServer Then S1 = S1 & " And [Send] = False"

        If CheckBox3.Checked And DatabaseType = DBType.SqlServer Then S1 = S1 & " And [Audit] = 'True'"
        If CheckBox3.Checked And DatabaseType <> DBType.SqlServer Then S1 = S1 & " And [Audit] = True"

        If CheckBox4.Checked And DatabaseType = DBType.SqlServer Then S1 = S1 & " And [Audit] = 'False'"
        If CheckBox4.Checked And DatabaseType <> DBType.SqlServer Then S1 = S1 & " And [Audit] = False"

        If CheckBox5.Checked And DatabaseType = DBType.SqlServer Then S1 = S1 & " And [SP] = 'True'"
        If CheckBox5.Checked And DatabaseType <> DBType.SqlServer Then S1 = S1 & " And [SP] = True"

        ' Keeps only records whose net amount differs from the amount paid, that is, ones with a
        ' balance left.
        If CheckBox6.Checked Then S1 = S1 & " And [SolNet] <> [SolPay]"

        ' Before loading is enabled, [Number] = 0 is added to the clause.
        If Not Is_SP Then S1 = S1 & " And [Number] = 0"
        ' The clause is built in bracket syntax for every database and converted for MySQL only at
        ' this last step.
        If DatabaseType = DBType.MySQL Then S1 = Replace_MySql(S1)
    End Sub

    ''' <summary>
    ''' Rebuilds the column lists. Number always goes first, with width 0 and empty captions, to
    ''' match [Number] being selected first in Flex_Ref. That is why the handlers read the record
    ''' number from column 0. Read_Records with 11 then appends the remaining columns.
    ''' </summary>
    Private Sub Get_Fields()
        On Error Resume Next
        Field_List.Items.Clear()
        Width_List.Items.Clear()
        Caption1_List.Items.Clear()
        Caption2_List.Items.Clear()

        Field_List.Items.Add("Number")
        Width_List.Items.Add("0")
        Caption1_List.Items.Add("")
        Caption2_List.Items.Add("")
        Read_Records(STable, Field_List, Caption1_List, Caption2_List, Width_List, 11)
    End Sub

    ''' <summary>
    ''' Reloads the column lists, then places the form 20 pixels inside the main window. CheckBox5
    ''' is shown only to users with right 36.
    ''' </summary>
    Private Sub Auto_Size()
        On Error Resume Next
        Get_Fields()
        Me.Top = 20
        Me.Left = 20
        Me.Width = FrmMain.ToolStrip1.Width - 40
        Me.Height = FrmMain.Height - 40
        CheckBox5.Visible = Users_EmpChk(36)

    End Sub

    ''' <summary>
    ''' Xi ends up as the new group box width minus the old one. For example, a box 900 wide with a
    ''' form resized to 1240 becomes 1200, so Xi = 300: the labels and right-side fields move 300 to
    ''' the right, and the wide text fields and the grid grow by 300.
    ''' </summary>
    Private Sub FrmSAA15_SizeChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        On Error Resume Next
        Xi = GroupBox1.Width
        GroupBox1.Width = Me.Width - 40
        Xi = GroupBox1.Width - Xi

        DG.Width = DG.Width + Xi
        Label8.Left = Label8.Left + Xi
        FDate.Left = FDate.Left + Xi
        Label7.Left = Label7.Left + Xi
        TDate.Left = TDate.Left + Xi
        Label6.Left = Label6.Left + Xi
        Pay.Left = Pay.Left + Xi
        Label2.Left = Label2.Left + Xi
        NumInv.Left = NumInv.Left + Xi
        Label4.Left = Label4.Left + Xi
        SCode.Left = SCode.Left + Xi
        SName.Width = SName.Width + Xi
        Label5.Left = Label5.Left + Xi
        CCode.Left = CCode.Left + Xi
        Customer.Width = Customer.Width + Xi
        Label1.Left = Label1.Left + Xi
        SalesMan.Width = SalesMan.Width + Xi
        Label3.Left = Label3.Left + Xi
        Note.Width = Note.Width + Xi

        SubTotal.Width = SubTotal.Width + Xi

        ' The grid takes the height left after the tool strip, the group box, the totals strip and
        ' a fixed margin of 62.
        DG.Height = Me.Height - ToolStrip1.Height - GroupBox1.Height - SubTotal.Height - 62

        ' Each total label gets a quarter of the strip; a 1000-wide strip gives four labels of
        ' 250.
        TQty.Width = SubTotal.Width / 4
        STotal.Width = SubTotal.Width / 4
        SPaid.Width = SubTotal.Width / 4
        SBalance.Width = SubTotal.Width / 4
    End Sub

    ''' <summary>
    ''' P05 depends only on right 33. The row-dependent buttons are enabled only while the grid has
    ''' rows. P08 is set after the If, so it follows Users_CheckL(0) even when there are no rows,
    ''' overriding the False set in the Else.
    ''' </summary>
    Private Sub S_Enabled()
        On Error Resume Next

        P05.Enabled = Users_EmpChk(33)

        If DG.RowCount > 0 Then
            P11.Enabled = Users_CheckL(0)
            P03.Enabled = Users_EmpChk(34)
            P04.Enabled = Users_EmpChk(32)
            P06.Enabled = Users_EmpChk(35)
            P09.Enabled = Users_EmpChk(35)
            P10.Enabled = Users_EmpChk(35)
        Else
            P03.Enabled = False
            P04.Enabled = False
            P06.Enabled = False
            P08.Enabled = False
            P09.Enabled = False
            P10.Enabled = False
            P11.Enabled = False
        End If

        P08.Enabled = Users_CheckL(0)
    End Sub

    ''' <summary>
    ''' Reload order: build SWhere, detach the grid, empty DT, run the select for the active
    ''' database, load the reader into DT and rebind. Then size the columns, and finally compute the
    ''' totals with a second query on the same command object.
    ''' </summary>
    Private Sub Flex_Ref()
        On Error GoTo Flex_Err
        If Not Is_SP Then Exit Sub
        Me.Cursor = Cursors.WaitCursor
        Reading_Record(SWhere)

        ' The grid is detached before DT is emptied and refilled, and rebound only once the new
        ' rows are in.
        DG.DataBindings.Clear()
        DG.DataMember = ""
        DG.ClearSelection()
        DG.DataSource = Nothing
        DT.Clear()

        If DatabaseType = DBType.SqlServer Then
            GSQLCmd = New SqlCommand("SELECT [Number], " & STable & " FROM Stock_F" & SWhere & TSFilter & " Order By [Date], [NumB]", GSQLConnection)
            ' GSearch(3) keeps the same filter and order but selects only Number.
            GSearch(3) = "SELECT [Number] FROM Stock_F" & SWhere & TSFilter & " Order By [Date], [NumB]"

            GDR = GSQLCmd.ExecuteReader()
            DT.Load(GDR)
            DG.DataSource = DT
            GDR.Close()

            S_Enabled()

        ElseIf DatabaseType = DBType.Access Then
            AccessCmd = New OleDbCommand("SELECT [Number], " & STable & " FROM Stock_F" & SWhere & TSFilter & " Order By [Date], [NumB]", AccessConnection)

            GSearch(3) = "SELECT [Number] FROM Stock_F" & SWhere & TSFilter & " Order By [Date], [NumB]"
            AccessDR = AccessCmd.ExecuteReader()
            DT.Load(AccessDR)
            DG.DataSource = DT
            AccessDR.Close()

            S_Enabled()

        ElseIf DatabaseType = DBType.MySQL Then
            MySQLCmd = New MySqlCommand("SELECT Number, " & STable & " FROM Stock_F" & SWhere & TSFilter & " Order By Date, NumB", MySQLConnection)

            GSearch(3) = "SELECT Number FROM Stock_F" & SWhere & TSFilter & " Order By Date, NumB"
            MyDR = MySQLCmd.ExecuteReader()
            DT.Load(MyDR)
            DG.DataSource = DT
            MyDR.Close()

            S_Enabled()

        End If

        ' Captions and widths are applied after binding, because the grid columns exist only then.
        Flex_Size_Caption(DG, Field_List, Caption2_List, Width_List)

        ' TQty counts the grid rows. STotal is Sum(SolNet), SPaid is Sum(SolPay) and SBalance is
        ' their difference, each rounded to Users_Digits. Example: net amounts 150.456 and 49.5
        ' with 100 paid, at 2 digits, give 199.96, 100 and 99.96. The command object created in
        ' the matching branch above is reused with new CommandText.
        If DG.RowCount > 0 Then
            TQty.Text = "عدد المذكرات : " & DG.Rows.Count

            If DatabaseType = DBType.SqlServer Then
                ' Uses the same SWhere and TSFilter as the grid, so the sums cover exactly the
                ' listed rows.
                GSQLCmd.CommandText = "Select Sum([SolNet]) AS STotal, Sum([SolPay]) AS SSolPay From [Stock_F]" & SWhere & TSFilter
                GDR = GSQLCmd.ExecuteReader()
                GDR.Read()
                STotal.Text = "إجمالي المذكرات : " & Math.Round(GDR("STotal"), Users_Digits)
                SPaid.Text = "إجمالي المسدد : " & Math.Round(GDR("SSolPay"), Users_Digits)
                SBalance.Text = "إجمالي المتبقي : " & Math.Round(GDR("STotal") - GDR("SSolPay"), Users_Digits)
                GDR.Close()

            ElseIf DatabaseType = DBType.Access Then
                AccessCmd.CommandText = "Select Sum([SolNet]) AS STotal, Sum([SolPay]) AS SSolPay From [Stock_F]" & SWhere & TSFilter
                AccessDR = AccessCmd.ExecuteReader()
                AccessDR.Read()
                STotal.Text = "إجمالي المذكرات : " & Math.Round(AccessDR("STotal"), Users_Digits)
                SPaid.Text = "إجمالي المسدد : " & Math.Round(AccessDR("SSolPay"), Users_Digits)
                SBalance.Text = "إجمالي المتبقي : " & Math.Round(AccessDR("STotal") - AccessDR("SSolPay"), Users_Digits)
                AccessDR.Close()

            ElseIf DatabaseType = DBType.MySQL Then
                MySQLCmd.CommandText = "Select Sum(SolNet) AS STotal, Sum(SolPay) AS SSolPay From Stock_F" & SWhere & TSFilter
                MyDR = MySQLCmd.ExecuteReader()
                MyDR.Read()
                STotal.Text = "إجمالي المذكرات : " & Math.Round(MyDR("STotal"), Users_Digits)
                SPaid.Text = "إجمالي المسدد : " & Math.Round(MyDR("SSolPay"), Users_Digits)
                SBalance.Text = "إجمالي المتبقي : " & Math.Round(MyDR("STotal") - MyDR("SSolPay"), Users_Digits)
                MyDR.Close()

            End If
        Else
            ' With no rows the sum query is skipped and every total shows zero.
            TQty.Text = "عدد المذكرات : 0"
            STotal.Text = "إجمالي المذكرات : 0"
            SPaid.Text = "إجمالي المسدد : 0"
            SBalance.Text = "إجمالي المتبقي : 0"
        End If

        Me.Cursor = Cursors.Default
        Exit Sub

' Closes whichever reader is still open, so later commands on the shared connection can run. It
' then shows the row count with zero totals, re-evaluates the buttons and reports the error.
Flex_Err:
        If GDR IsNot Nothing AndAlso Not GDR.IsClosed Then GDR.Close()
        If AccessDR IsNot Nothing AndAlso Not AccessDR.IsClosed Then AccessDR.Close()
        If MyDR IsNot Nothing AndAlso Not MyDR.IsClosed Then MyDR.Close()
        TQty.Text = "عدد المذكرات : " & DG.Rows.Count
        STotal.Text = "إجمالي المذكرات : 0"
        SPaid.Text = "إجمالي المسدد : 0"
        SBalance.Text = "إجمالي المتبقي : 0"
        Call S_Enabled()
        Me.Cursor = Cursors.Default
        MsgBox(Err.Description, MsgBoxStyle.Exclamation, STitle)
    End Sub

    ''' <summary>
    ''' Every formatting event sets pink for normal rows and white for alternating rows.
    ''' </summary>
    Private Sub DG_CellFormatting(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        DG.DefaultCellStyle.BackColor = Color.LightPink
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub

    ''' <summary>
    ''' Escape closes the form and F5 reloads the grid.
    ''' </summary>
    Private Sub FrmSAA15_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        ElseIf e.KeyCode = Keys.F5 Then
            Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' Order matters here. The dates, the SalesMan choices and the column layout are set while
    ''' Is_SP is False, so change events fired during filling run no query. Then Is_SP is set to
    ''' True and the grid loads once.
    ''' </summary>
    Private Sub FrmSAA15_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Is_SP = False
        Get_Dates(FDate.Value, TDate.Value, "Stock_F")
        Read_Text(SalesMan, "Stock_F", "SalesMan")
        Auto_Size()
        TSFilter = ""

        Is_SP = True
        Flex_Ref()
    End Sub

    Private Sub FrmSAA15_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        DT.Clear()
    End Sub

    Private Sub P01_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P01.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' The shared T_NumRec value 11 goes to the filter dialog, and PassGo tells whether it was
    ''' accepted. On cancel the previous TSFilter stays in force.
    ''' </summary>
    Private Sub P02_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P02.Click
        T_NumRec = 11
        FrmFilterA.ShowDialog(Me)
        If PassGo Then
            TSFilter = SFilter
            Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' Deletes the selected rows. With Users_Check(1) the user confirms, and MsgBox returns 6 for
    ''' Yes. Otherwise 6 is assumed. T_NumRec holds the answer first and then each record number.
    ''' </summary>
    Private Sub P03_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P03.Click
        On Error GoTo P03_Err
        If Users_Check(1) Then
            T_NumRec = MsgBox(LMessage(6), MsgBoxStyle.Critical + MsgBoxStyle.YesNo, STitle)
        Else
            T_NumRec = 6
        End If

        If T_NumRec = 6 Then
            Me.Cursor = Cursors.WaitCursor
            Open_Net()

            Dim DGR As DataGridViewRow
            For Each DGR In DG.SelectedRows
                ' Column 0 holds Number, because Get_Fields puts it first.
                T_NumRec = DG(0, DGR.Index).Value
                Read_To_DataSet("SELECT * FROM [Stock_F] Where [Number] = " & T_NumRec, "Stock_F", DS)
                ' NumRec is the number of the linked ACC_D row, the link P11 writes. It keys the
                ' ACC_D and Stock_D deletes.
                tNumInv = CInt(DS.Tables("Stock_F").Rows(0).Item("NumRec").ToString)
                ' When CPay is set and the user lacks right 40, a message is shown and the record
                ' and its grid row are kept.
                If Val(DS.Tables("Stock_F").Rows(0).Item("CPay").ToString) = True And Not Users_EmpChk(40) Then
                    MsgBox("لا تستطيع حذف المذكرة لأنها مصدّرة", MsgBoxStyle.Exclamation, STitle)
                    DS.Clear()
                Else
                    ' Balances are reversed before any row is deleted. Then the ACC_D row, the
                    ' header, and the Stock_I and Stock_J rows keyed by record number are removed.
                    ' Stock_D rows are matched by UPrice = tNumInv, and voucher balances are
                    ' reversed last.
                    RemoveItemsAndAccountsBalance(T_NumRec, tNumInv, 0, 0)
                    Data_Delete("ACC_D", " Where [Number] = " & tNumInv)
                    Data_Delete("Stock_F", " Where [Number] = " & T_NumRec)
                    Data_Delete("Stock_I", " Where [Number] = " & T_NumRec)
                    Data_Delete("Stock_J", " Where [NumInv] = " & T_NumRec)
                    Data_Delete("Stock_D", " Where [NumInv] = 0 And [CodeA] = '' And [UPrice] = " & tNumInv)
                    RemoveVouchersBalance(T_NumRec)
                    DS.Clear()
                    Application.DoEvents()
                    ' The row is removed from DT's view by its grid index instead of reloading, so
                    ' the rest of the list stays as it is.
                    DT.DefaultView.Delete(DGR.Index)
                End If
            Next
            Me.Cursor = Cursors.Default
            Call S_Enabled()
            Close_Net()

            ' The totals are recomputed with the stored SWhere and TSFilter on the command objects
            ' left by the last Flex_Ref.
            If DG.RowCount > 0 Then
                TQty.Text = "عدد المذكرات : " & DG.Rows.Count

                If DatabaseType = DBType.SqlServer Then
                    GSQLCmd.CommandText = "Select Sum([SolNet]) AS STotal, Sum([SolPay]) AS SSolPay From [Stock_F]" & SWhere & TSFilter
                    GDR = GSQLCmd.ExecuteReader()
                    GDR.Read()
                    STotal.Text = "إجمالي المذكرات : " & Math.Round(GDR("STotal"), Users_Digits)
                    SPaid.Text = "إجمالي المسدد : " & Math.Round(GDR("SSolPay"), Users_Digits)
                    SBalance.Text = "إجمالي المتبقي : " & Math.Round(GDR("STotal") - GDR("SSolPay"), Users_Digits)
                    GDR.Close()

                ElseIf DatabaseType = DBType.Access Then
                    AccessCmd.CommandText = "Select Sum([SolNet]) AS STotal, Sum([SolPay]) AS SSolPay From [Stock_F]" & SWhere & TSFilter
                    AccessDR = AccessCmd.ExecuteReader()
                    AccessDR.Read()
                    STotal.Text = "إجمالي المذكرات : " & Math.Round(AccessDR("STotal"), Users_Digits)
                    SPaid.Text = "إجمالي المسدد : " & Math.Round(AccessDR("SSolPay"), Users_Digits)
                    SBalance.Text = "إجمالي المتبقي : " & Math.Round(AccessDR("STotal") - AccessDR("SSolPay"), Users_Digits)
                    AccessDR.Close()

                ElseIf DatabaseType = DBType.MySQL Then
                    MySQLCmd.CommandText = "Select Sum(SolNet) AS STotal, Sum(SolPay) AS SSolPay From Stock_F" & SWhere & TSFilter
                    MyDR = MySQLCmd.ExecuteReader()
                    MyDR.Read()
                    STotal.Text = "إجمالي المذكرات : " & Math.Round(MyDR("STotal"), Users_Digits)
                    SPaid.Text = "إجمالي المسدد : " & Math.Round(MyDR("SSolPay"), Users_Digits)
                    SBalance.Text = "إجمالي المتبقي : " & Math.Round(MyDR("STotal") - MyDR("SSolPay"), Users_Digits)
                    MyDR.Close()

                End If
            Else
                TQty.Text = "عدد المذكرات : 0"
                STotal.Text = "إجمالي المذكرات : 0"
                SPaid.Text = "إجمالي المسدد : 0"
                SBalance.Text = "إجمالي المتبقي : 0"
            End If
        End If
        Exit Sub
' Restores the cursor and closes the connection before showing the error.
P03_Err:
        Me.Cursor = Cursors.Default : Close_Net()
        MsgBox(Err.Description, MsgBoxStyle.Critical, STitle)
    End Sub

    ''' <summary>
    ''' Opens the current record, and also runs on a double-click. New_Edit(19) receives whether P04
    ''' is enabled. With Users_Check(10) the form opens non-modal; Show returns at once with
    ''' Is_Save(19) still False, so the grid reloads here only after the modal path.
    ''' </summary>
    Private Sub P04_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P04.Click, DG.MouseDoubleClick
        On Error Resume Next
        If DG.RowCount = 0 Then Exit Sub
        Dim FrmSNA15 As New FrmSNA15

        DG.Focus()
        New_Edit(19) = P04.Enabled
        Is_Save(19) = False
        T_NumRec = Val(DG(0, DG.CurrentRow.Index).Value)

        If Users_Check(10) Then
            FrmSNA15.Show(Me)
        Else
            FrmSNA15.ShowDialog(Me)
        End If

        If Is_Save(19) Then Flex_Ref()
    End Sub

    ''' <summary>
    ''' Opens the edit form for a new record: T_NumRec = 0 and New_Edit(19) = True. The reload
    ''' follows the same modal rule as P04.
    ''' </summary>
    Private Sub P05_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P05.Click
        On Error Resume Next
        Dim FrmSNA15 As New FrmSNA15
        Is_Save(19) = False
        New_Edit(19) = True
        T_NumRec = 0

        If Users_Check(10) Then
            FrmSNA15.Show(Me)
        Else
            FrmSNA15.ShowDialog(Me)
        End If
        If Is_Save(19) Then Flex_Ref()
    End Sub

    Private Sub P06_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P06.Click
        ' The printout's footer repeats the four totals now shown.
        Header = "* قائمة مذكرات مرتجعات إخراج المواد *"
        Footer = TQty.Text & "    " & STotal.Text & "    " & SPaid.Text & "    " & SBalance.Text
        ClassPrinterA.Print_DataGridView(DG)
    End Sub

    Private Sub P07_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P07.Click
        ' Resets the date range for Stock_F and reloads.
        Get_Dates(FDate.Value, TDate.Value, "Stock_F")
        Flex_Ref()
    End Sub

    Private Sub P08_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P08.Click
        ' Column setup dialog with the shared value 11. When it is accepted, the column lists are
        ' rebuilt before the reload.
        T_NumRec = 11
        FrmFixedA.ShowDialog(Me)
        If PassGo Then
            Get_Fields()
            Flex_Ref()
        End If
    End Sub

    Private Sub P09_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P09.Click
        ' Hands the grid itself to the export dialog.
        ExpExcelA.DG = DG
        ExpExcelA.ShowDialog(Me)
    End Sub

    Private Sub P10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P10.Click
        ' The report reads Stock_F_G with the grid's clause and order, then clears DS.
        Read_To_DataSet("SELECT * FROM Stock_F_G" & SWhere & TSFilter & " Order By [Date], [NumB]", "Stock_F_G", DS)
        ClassReportA.Print_Crystal(DS, 62, True)
        DS.Clear()
    End Sub

    ''' <summary>
    ''' Renumbers every record with the NoInv tag, ordered by Date and NumB, whatever the current
    ''' screen filters. NumB becomes 1, 2, 3 and so on. Each record's ACC_D row is created or
    ''' updated, and its number text is stored on both sides.
    ''' </summary>
    Private Sub P11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P11.Click
        On Error GoTo Renum_Err
        Dim SNumInv As String = ""
        ' This local Xi hides the field and counts NumB from 1.
        Dim Xi As Integer
        Dim NumBill As Integer
        Dim tNumRec As Integer

        If MsgBox(LMessage(19), MsgBoxStyle.Question + MsgBoxStyle.YesNo, STitle) = MsgBoxResult.Yes Then
            Me.Cursor = Cursors.WaitCursor
            Open_Net()

            Xi = 1
            Read_To_DataSet("SELECT * FROM [Stock_F] Where [NoInv] = 'مر.إخراج' Order By [Date], [NumB]", "Stock_F", DS)
            For i As Integer = 0 To DS.Tables("Stock_F").Rows.Count - 1
                ' With Users_Check(4) the number text is rebuilt. Example: year 7, part "A", digit
                ' format "0000" and record 17 give "72A0017". The year is left off when it is 0,
                ' and the number is not padded when the format is empty. Otherwise the existing
                ' NumInv is kept.
                If Users_Check(4) Then
                    tNumRec = CInt(DS.Tables("Stock_F").Rows(i).Item("Number").ToString)
                    If Users_ACC_T_Year <> 0 And tUsers_ACC_T_InvDigit <> "" Then
                        SNumInv = Users_ACC_T_Year & "2" & Users_ACC_T_Part & tNumRec.ToString(tUsers_ACC_T_InvDigit)
                    ElseIf Users_ACC_T_Year = 0 And tUsers_ACC_T_InvDigit <> "" Then
                        SNumInv = "2" & Users_ACC_T_Part & tNumRec.ToString(tUsers_ACC_T_InvDigit)
                    ElseIf Users_ACC_T_Year <> 0 And tUsers_ACC_T_InvDigit = "" Then
                        SNumInv = Users_ACC_T_Year & "2" & Users_ACC_T_Part & tNumRec
                    Else
                        SNumInv = Users_ACC_T_Part & tNumRec
                    End If
                Else
                    SNumInv = DS.Tables("Stock_F").Rows(i).Item("NumInv").ToString
                End If

                ' If no ACC_D row has this record's NumRec, a new row is created. It gets the next
                ' NumB, a row number from Add_Rec_Empty, fields copied from Stock_F, and Code =
                ' CodeInv + 5.
                Read_To_DataSet("SELECT * FROM [ACC_D] Where [Number] = " & DS.Tables("Stock_F").Rows(i).Item("NumRec").ToString, "ACC_D", DS)
                If DS.Tables("ACC_D").Rows.Count = 0 Then
                    Read_NumB_ACC_D(DS.Tables("Stock_F").Rows(i).Item("NoInv").ToString, NumBill, TTi)
                    tNumInv = Add_Rec_Empty(12, "ACC_D")
                    Data_UpDate("ACC_D", "[NumB] = " & NumBill & ", [NumRec] = '" & SNumInv.Replace("'", "''") & "', [Date] = '" & Format(CDate(DS.Tables("Stock_F").Rows(i).Item("Date").ToString), S_Date) & "', [NumInv] = " & DS.Tables("Stock_F").Rows(i).Item("Number").ToString & ", [Code] = " & Val(DS.Tables("Stock_F").Rows(i).Item("CodeInv").ToString) + 5 & ", [NoInv] = '" & DS.Tables("Stock_F").Rows(i).Item("NoInv").ToString.Replace("'", "''") & "', [NoInvE] = '" & DS.Tables("Stock_F").Rows(i).Item("NoInvE").ToString.Replace("'", "''") & "', [Money] = '" & DS.Tables("Stock_F").Rows(i).Item("Money").ToString.Replace("'", "''") & "', [RMoney] = '" & DS.Tables("Stock_F").Rows(i).Item("RMoney").ToString.Replace("'", "''") & "', [SolM] = " & DS.Tables("Stock_F").Rows(i).Item("SolM").ToString & ", [Note] = '" & DS.Tables("Stock_F").Rows(i).Item("Note").ToString.Replace("'", "''") & "', [SSend] = '" & DS.Tables("Stock_F").Rows(i).Item("SSend").ToString.Replace("'", "''") & "', [SSendE] = '" & DS.Tables("Stock_F").Rows(i).Item("SSendE").ToString.Replace("'", "''") & "', [SP] = " & Change_To_String(CBool(DS.Tables("Stock_F").Rows(i).Item("SP").ToString)) & ", [Send] = " & Change_To_String(CBool(DS.Tables("Stock_F").Rows(i).Item("Send").ToString)), " Where [Number] = " & tNumInv)
                Else
                    ' When the row exists, only its NumRec text and Note change, plus SNumDoc in
                    ' ACC_E for this record.
                    tNumInv = CInt(DS.Tables("Stock_F").Rows(i).Item("NumRec").ToString)
                    Data_UpDate("ACC_D", "[NumRec] = '" & SNumInv.Replace("'", "''") & "', [Note] = '" & DS.Tables("Stock_F").Rows(i).Item("Note").ToString.Replace("'", "''") & "'", " Where [Number] = " & tNumInv)
                    Data_UpDate("ACC_E", "[SNumDoc] = '" & SNumInv.Replace("'", "''") & "'", " Where [NumDoc] = " & DS.Tables("Stock_F").Rows(i).Item("Number").ToString)
                End If

                T_NumRec = CInt(DS.Tables("Stock_F").Rows(i).Item("Number").ToString)
                ' Writes the new sequence, the number text and the ACC_D link back to the record.
                Data_UpDate("Stock_F", "[NumB] = " & Xi & ", [NumInv] = '" & SNumInv.Replace("'", "''") & "', [NumRec] = " & tNumInv, " Where [Number] = " & T_NumRec)

                ' Cleared before the next record's ACC_D lookup.
                DS.Tables("ACC_D").Clear()
                Application.DoEvents()
                Xi = Xi + 1
            Next

            DS.Clear()
            ' The grid reloads while the connection is still open and is closed afterwards.
            Flex_Ref()
            Close_Net()
            Me.Cursor = Cursors.Default
        End If
        Exit Sub
Renum_Err:
        DS.Clear() : Close_Net() : Me.Cursor = Cursors.Default
        MsgBox(Err.Description, MsgBoxStyle.Critical, STitle)
    End Sub

    ''' <summary>
    ''' Changing the SalesMan or Pay selection reloads, except during Load.
    ''' </summary>
    Private Sub SalesMan_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SalesMan.SelectedIndexChanged, Pay.SelectedIndexChanged
        If Not Is_SP Then Exit Sub

        Flex_Ref()
    End Sub

    Private Sub SName_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SName.KeyDown, SCode.KeyDown, SalesMan.KeyDown, FDate.KeyDown, TDate.KeyDown, Note.KeyDown, NumInv.KeyDown, Customer.KeyDown, CCode.KeyDown, Pay.KeyDown
        ' Enter in any filter field reloads.
        If e.KeyCode = Keys.Enter Then Flex_Ref()
    End Sub

    ''' <summary>
    ''' Any check box change reloads. During Load, Flex_Ref itself returns early.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged, CheckBox2.CheckedChanged, CheckBox3.CheckedChanged, CheckBox4.CheckedChanged, CheckBox5.CheckedChanged, CheckBox6.CheckedChanged
        Flex_Ref()
    End Sub

    ''' <summary>
    ''' Enter on the grid opens the current record the same way P04 does. SuppressKeyPress stops the
    ''' grid from also moving to the next row.
    ''' </summary>
    Private Sub DG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter And DG.RowCount > 0 Then
            e.SuppressKeyPress = True
            Dim FrmSNA15 As New FrmSNA15

            New_Edit(19) = P04.Enabled
            Is_Save(19) = False
            T_NumRec = Val(DG(0, DG.CurrentRow.Index).Value)

            If Users_Check(10) Then
                FrmSNA15.Show(Me)
            Else
                FrmSNA15.ShowDialog(Me)
            End If

            If Is_Save(19) Then Flex_Ref()
        End If
    End Sub

End Class
