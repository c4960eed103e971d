''' <summary>
''' Lists stock entry records from Stock_F in a grid, filtered by a date range, text boxes, combo
''' boxes and check boxes, and shows the record count with the totals of SolNet, SolPay and their
''' difference. Reading_Record builds the WHERE clause in the dialect of the active database.
''' Flex_Ref runs that clause plus the user's extra filter TSFilter, binds the result table DT to DG
''' and sums the totals, and S_Enabled then enables the toolbar buttons by row count and user
''' permission. Other buttons open an editor for a row, delete selected records along with their
''' linked account and stock rows, renumber every entry record, and print or export the grid. Is_SP
''' must be True before any refresh runs, and Load keeps it False while it fills the filter
''' controls.
''' </summary>
Public Class FrmSAA14
    ''' <summary>
    ''' Holds GroupBox1's old width in the resize handler and then the change in width, which is
    ''' applied to the other controls.
    ''' </summary>
    Dim Xi As Integer
    Dim DS As New DataSet
    ''' <summary>
    ''' Result table bound to DG; it is cleared and reloaded on each refresh, and single rows are
    ''' removed from its DefaultView after a delete.
    ''' </summary>
    Dim DT As New DataTable
    ''' <summary>
    ''' Refresh gate: Flex_Ref and the combo-box handler do nothing while this is False, which stops
    ''' queries while Load is still filling controls.
    ''' </summary>
    Dim Is_SP As Boolean = False
    ''' <summary>
    ''' The four lists run in parallel, one entry per grid column: column name, width and two
    ''' captions. Entry 0 is always Number.
    ''' </summary>
    Dim Width_List As New ListBox
    Dim Field_List As New ListBox
    Dim Caption1_List As New ListBox
    Dim Caption2_List As New ListBox
    ''' <summary>
    ''' Extra condition text from the filter dialog, appended directly after SWhere in every query;
    ''' it is empty after Load.
    ''' </summary>
    Dim TSFilter As String
    ''' <summary>
    ''' WHERE clause last built by Reading_Record; P03, P10 and the totals queries reuse it, so they
    ''' follow the most recent refresh.
    ''' </summary>
    Dim SWhere As String
    ''' <summary>
    ''' Passed to Read_Records and later inserted as the column list after [Number] in the grid's
    ''' SELECT.
    ''' </summary>
    Dim STable As String

    Private Function Sql_Text(ByVal S As String) As String
        ' MySQL treats a backslash in a string literal as an escape, so it is doubled before
        ' single quotes are doubled; O'Neil becomes O''Neil.
        If DatabaseType = DBType.MySQL Then S = Replace(S, "\", "\\")
        Return Replace(S, "'", "''")
    End Function

    Private Function Sql_Like(ByVal S As String) As String
        ' Inside LIKE a backslash is escaped twice, once for the string literal and once for the
        ' pattern, so one "\" becomes four.
        If DatabaseType = DBType.MySQL Then S = Replace(S, "\", "\\\\")
        Return Replace(S, "'", "''")
    End Function

    ''' <summary>
    ''' Writes the full WHERE clause into S1 (ByRef). Only the date delimiters differ by database:
    ''' quotes for SQL Server and MySQL, # for Access.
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
        ' Each box is wrapped in %...%, so an empty box gives '%%', which matches any non-NULL
        ' value. The NumInv box matches either NumInv or NumOrder, and the kind is fixed to entry
        ' records.
        S1 = S1 & " And [Code] Like '%" & Sql_Like(SCode.Text) & "%' And [Name] Like '%" & Sql_Like(SName.Text) & "%' And [Note] Like '%" _
            & Sql_Like(Note.Text) & "%' And [Customer] Like '%" & Sql_Like(Customer.Text) & "%' And [SalesMan] Like '%" & Sql_Like(SalesMan.Text) & _
            "%' And ([NumInv] Like '%" & Sql_Like(NumInv.Text) & "%' Or [NumOrder] Like '%" & Sql_Like(NumInv.Text) & "%') And [NoInv] = 'إدخال'" & SSP(5)
        ' Each Pay choice matches both its Arabic value and its English counterpart, so rows saved
        ' in either language are found.
        If Pay.Text = "صالحة" Then
            S1 = S1 & " And ([Pay] = 'صالحة' Or [Pay] = 'Valid')"
        ElseIf Pay.Text = "تالفة" Then
            S1 = S1 & " And ([Pay] = 'تالفة' Or [Pay] = 'InValid')"
        End If
        ' SQL Server compares these flag columns with the quoted strings 'True'/'False'; Access
        ' and MySQL use bare boolean literals, hence the paired lines.
        If Users_CheckL(57) = False And DatabaseType = DBType.SqlServer Then S1 = S1 & " And [Send] = 'False'"
        If Users_CheckL(57) = False And DatabaseType <> DBType.SqlServer Then S1 = S1 & " And [Send] = False"
        If Users_CheckL(58) = False And DatabaseType = DBType.SqlServer Then S1 = S1 & " And [Send] = 'True'"
        If Users_CheckL(58) = False And DatabaseType <> DBType.SqlServer Then S1 = S1 & " And [Send] = True"
        If CheckBox1.Checked = True And DatabaseType = DBType.SqlServer Then S1 = S1 & " And [Send] = 'True'"
        If CheckBox1.Checked = True And DatabaseType <> DBType.SqlServer Then S1 = S1 & " And [Send] = True"
        If CheckBox2.Checked = True And DatabaseType = DBType.SqlServer Then S1 = S1 & " And [Send] = 'False'"
        If CheckBox2.Checked = True And DatabaseType <> DBType.SqlServer Then S1 = S1 & " And [Send] = False"
        If CheckBox3.Checked = True And DatabaseType = DBType.SqlServer Then S1 = S1 & " And [Audit] = 'True'"
        If CheckBox3.Checked = True And DatabaseType <> DBType.SqlServer Then S1 = S1 & " And [Audit] = True"
        If CheckBox4.Checked = True And DatabaseType = DBType.SqlServer Then S1 = S1 & " And [Audit] = 'False'"
        If CheckBox4.Checked = True And DatabaseType <> DBType.SqlServer Then S1 = S1 & " And [Audit] = False"
        If CheckBox5.Checked = True And DatabaseType = DBType.SqlServer Then S1 = S1 & " And [SP] = 'True'"
        If CheckBox5.Checked = True And DatabaseType <> DBType.SqlServer Then S1 = S1 & " And [SP] = True"
        ' Keeps only records whose net value differs from the amount paid, meaning records not
        ' fully settled.
        If CheckBox6.Checked = True Then S1 = S1 & " And [SolNet] <> [SolPay]"
        If Is_SP = False Then S1 = S1 & " And [Number] = 0"
        ' The clause is written with bracketed names; for MySQL, Replace_MySql is applied to the
        ' finished text.
        If DatabaseType = DBType.MySQL Then S1 = Replace_MySql(S1)
    End Sub
    ''' <summary>
    ''' Rebuilds the column layout, and must run before Flex_Ref uses STable. Number goes in first
    ''' with width 0, so it is grid column 0; P03, P04 and DG_KeyDown read the record key from
    ''' column 0.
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
        Read_Records(STable, Field_List, Caption1_List, Caption2_List, Width_List, 8)
    End Sub

    ''' <summary>
    ''' Loads the column layout, then fits the form 20 pixels inside the main window. The SP check
    ''' box is shown only to users with permission 56.
    ''' </summary>
    Private Sub Auto_Size()
        On Error Resume Next
        Get_Fields()
        Top = 20
        Left = 20
        Width = FrmMain.ToolStrip1.Width - 40
        Height = FrmMain.Height - 40
        CheckBox5.Visible = Users_CheckL(56)
    End Sub

    Private Sub FrmSAA14_SizeChanged(sender As Object, e As EventArgs) Handles Me.SizeChanged
        On Error Resume Next
        ' Works by difference: with GroupBox1 at 800 and the form resized to 1000, the box becomes
        ' 960 and Xi becomes 160. Labels and short fields then move right by 160 and the wide text
        ' boxes grow by 160.
        Xi = GroupBox1.Width
        GroupBox1.Width = Width - 40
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
        Customer.Width = Customer.Width + Xi
        Label1.Left = Label1.Left + Xi
        SalesMan.Width = SalesMan.Width + Xi
        Label3.Left = Label3.Left + Xi
        Note.Width = Note.Width + Xi
        SubTotal.Width = SubTotal.Width + Xi
        ' The grid gets the height left over after the toolbar, filter group and totals bar, less
        ' a fixed 62-pixel margin.
        DG.Height = Height - ToolStrip1.Height - GroupBox1.Height - SubTotal.Height - 62
        ' The four totals labels share the totals bar equally, each taking a quarter of its width.
        TQty.Width = SubTotal.Width / 4
        STotal.Width = SubTotal.Width / 4
        SPaid.Width = SubTotal.Width / 4
        SBalance.Width = SubTotal.Width / 4
    End Sub
    ''' <summary>
    ''' P05 (new record) depends only on permission 53. The row-dependent buttons are enabled only
    ''' when the grid has rows.
    ''' </summary>
    Private Sub S_Enabled()
        On Error Resume Next
        P05.Enabled = Users_CheckL(53)
        If DG.RowCount > 0 Then
            P11.Enabled = Users_CheckL(0)
            P03.Enabled = Users_CheckL(54)
            P04.Enabled = Users_CheckL(52)
            P06.Enabled = Users_CheckL(55)
            P09.Enabled = Users_CheckL(55)
            P10.Enabled = Users_CheckL(55)
        Else
            P03.Enabled = False
            P04.Enabled = False
            P06.Enabled = False
            P08.Enabled = False
            P09.Enabled = False
            P10.Enabled = False
            P11.Enabled = False
        End If
        ' Set after the branch, so P08's final state depends only on Users_CheckL(0), whether or
        ' not there are rows.
        P08.Enabled = Users_CheckL(0)
    End Sub

    Private Sub Flex_Ref()
        On Error GoTo Flex_Err
        ' Guard for the Load sequence; until Is_SP is set, filter changes do not hit the database.
        If Is_SP = False Then Exit Sub
        Cursor = Cursors.WaitCursor
        Reading_Record(SWhere)
        ' The grid is fully unbound before DT is cleared and reloaded from a new reader.
        DG.DataBindings.Clear()
        DG.DataMember = ""
        DG.ClearSelection()
        DG.DataSource = Nothing
        DT.Clear()
        If DatabaseType = DBType.SqlServer Then
            GSQLCmd = New SqlClient.SqlCommand("SELECT [Number], " & STable & " FROM Stock_F" & SWhere & TSFilter & " Order By [Date], [NumB]", GSQLConnection)
            ' Keeps a Number-only copy of the same filter and order in the shared GSearch(3) slot.
            GSearch(3) = "SELECT [Number] FROM Stock_F" & SWhere & TSFilter & " Order By [Date], [NumB]"
            GDR = GSQLCmd.ExecuteReader
            DT.Load(GDR)
            DG.DataSource = DT
            GDR.Close()
            S_Enabled()
        ElseIf DatabaseType = DBType.Access Then
            AccessCmd = New OleDb.OleDbCommand("SELECT [Number], " & STable & " FROM Stock_F" & SWhere & TSFilter & " Order By [Date], [NumB]", AccessConnection)
            GSearch(3) = "SELECT [Number] FROM Stock_F" & SWhere & TSFilter & " Order By [Date], [NumB]"
            AccessDR = AccessCmd.ExecuteReader
            DT.Load(AccessDR)
            DG.DataSource = DT
            AccessDR.Close()
            S_Enabled()
        ElseIf DatabaseType = DBType.MySQL Then
            MySQLCmd = New MySql.Data.MySqlClient.MySqlCommand("SELECT Number, " & STable & " FROM Stock_F" & SWhere & TSFilter & " Order By Date, NumB", MySQLConnection)
            GSearch(3) = "SELECT Number FROM Stock_F" & SWhere & TSFilter & " Order By Date, NumB"
            MyDR = MySQLCmd.ExecuteReader
            DT.Load(MyDR)
            DG.DataSource = DT
            MyDR.Close()
            S_Enabled()
        End If
        ' Columns are sized and captioned only after binding, because the grid generates its
        ' columns from DT.
        Flex_Size_Caption(DG, Field_List, Caption2_List, Width_List)
        If DG.RowCount > 0 Then
            TQty.Text = "عدد المذكرات : " & DG.Rows.Count
            If DatabaseType = DBType.SqlServer Then
                ' Reuses the command just created, changing only its text, so both queries share
                ' the same filter. The balance is computed on the client as total minus paid, and
                ' each value is rounded to Users_Digits places.
                GSQLCmd.CommandText = "Select Sum([SolNet]) AS STotal, Sum([SolPay]) AS SSolPay From [Stock_F]" & SWhere & TSFilter
                GDR = GSQLCmd.ExecuteReader
                GDR.Read()
                STotal.Text = "إجمالي المذكرات : " & Math.Round(GDR("STotal"), Users_Digits)
                SPaid.Text = "إجمالي المسدد : " & Math.Round(GDR("SSolPay"), Users_Digits)
                SBalance.Text = "إجمالي المتبقي : " & Math.Round(GDR("STotal") - GDR("SSolPay"), Users_Digits)
                GDR.Close()
            ElseIf DatabaseType = DBType.Access Then
                AccessCmd.CommandText = "Select Sum([SolNet]) AS STotal, Sum([SolPay]) AS SSolPay From [Stock_F]" & SWhere & TSFilter
                AccessDR = AccessCmd.ExecuteReader
                AccessDR.Read()
                STotal.Text = "إجمالي المذكرات : " & Math.Round(AccessDR("STotal"), Users_Digits)
                SPaid.Text = "إجمالي المسدد : " & Math.Round(AccessDR("SSolPay"), Users_Digits)
                SBalance.Text = "إجمالي المتبقي : " & Math.Round(AccessDR("STotal") - AccessDR("SSolPay"), Users_Digits)
                AccessDR.Close()
            ElseIf DatabaseType = DBType.MySQL Then
                MySQLCmd.CommandText = "Select Sum(SolNet) AS STotal, Sum(SolPay) AS SSolPay From Stock_F" & SWhere & TSFilter
                MyDR = MySQLCmd.ExecuteReader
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
        Cursor = Cursors.Default
        Exit Sub

' On any failure, open readers are closed so the shared connection can be used again, totals show
' 0, and buttons are re-evaluated before the error message is shown.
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
    ''' Runs for every cell painted and sets alternating row colours on the whole grid each time.
    ''' </summary>
    Private Sub DG_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        DG.DefaultCellStyle.BackColor = Color.Chartreuse
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub

    Private Sub FrmSAA14_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        ElseIf e.KeyCode = Keys.F5 Then
            Flex_Ref()
        End If
    End Sub

    Private Sub FrmSAA14_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Is_SP = False
        ' Is_SP stays False here, so filling the date pickers and the SalesMan list does not
        ' trigger refreshes; the single Flex_Ref runs once everything is set.
        Get_Dates(FDate.Value, TDate.Value, "Stock_F")
        Read_Text(SalesMan, "Stock_F", "SalesMan")
        Auto_Size()
        TSFilter = ""
        Is_SP = True
        Flex_Ref()
    End Sub

    Private Sub FrmSAA14_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        DT.Clear()
    End Sub

    Private Sub P01_Click(sender As Object, e As EventArgs) Handles P01.Click
        Me.Close()
    End Sub
    Private Sub P02_Click(sender As Object, e As EventArgs) Handles P02.Click
        ' T_NumRec is a shared global. Here it carries 8 to the filter dialog, which reports
        ' acceptance through PassGo and returns its condition in SFilter.
        T_NumRec = 8
        FrmFilterA.ShowDialog(Me)
        If PassGo = True Then
            TSFilter = SFilter
            Flex_Ref()
        End If
    End Sub
    Private Sub P03_Click(sender As Object, e As EventArgs) Handles P03.Click
        On Error GoTo P03_Err
        If Users_Check(1) = True Then
            ' Users with permission 1 are asked to confirm; 6 is the Yes result of MsgBox.
            ' Everyone else goes ahead as if they had answered Yes.
            T_NumRec = MsgBox(LMessage(6), MsgBoxStyle.Critical + MsgBoxStyle.YesNo, STitle)
        Else
            T_NumRec = 6
        End If
        If T_NumRec <> 6 Then Exit Sub
        Cursor = Cursors.WaitCursor
        Open_Net()
        Dim R As DataGridViewRow
        For Each R In DG.SelectedRows
            ' Column 0 holds Number (see Get_Fields). The record's NumRec is read first because it
            ' is the ACC_D key used by the linked deletes.
            T_NumRec = DG.Item(0, R.Index).Value
            Read_To_DataSet("SELECT * FROM [Stock_F] Where [Number] = " & T_NumRec, "Stock_F", DS)
            tNumInv = DS.Tables("Stock_F").Rows(0).Item("NumRec").ToString
            ' Records with CPay set are skipped unless the user has permission 60. DS is cleared
            ' so the next row's read starts from an empty set.
            If Val(DS.Tables("Stock_F").Rows(0).Item("CPay").ToString) = True And Users_CheckL(60) = False Then
                MsgBox("لا تستطيع حذف المذكرة لأنها مصدّرة", MsgBoxStyle.Exclamation, STitle)
                DS.Clear()
                Continue For
            End If
            ' Balances are removed first, while the record and its lines still exist. Then the
            ' ACC_D entry, the header, the item tables and the Stock_D rows keyed by this record's
            ' NumRec are deleted.
            RemoveItemsAndAccountsBalance(T_NumRec, tNumInv, 0, 0)
            Data_Delete("ACC_D", " Where [Number] = " & tNumInv)
            Data_Delete("Stock_F", " Where [Number] = " & T_NumRec)
            Data_Delete("Stock_I", " Where [Number] = " & T_NumRec)
            Data_Delete("Stock_J", " Where [NumInv] = " & T_NumRec)
            Data_Delete("Stock_D", " Where [NumInv] = 0 And [CodeA] = '' And [UPrice] = " & tNumInv)
            RemoveVouchersBalance(T_NumRec)
            DS.Clear()
            Application.DoEvents()
            ' Removes the row from the bound view so the grid matches the database without a full
            ' requery.
            DT.DefaultView.Delete(R.Index)
        Next R
        Cursor = Cursors.Default
        S_Enabled()
        Close_Net()
        If DG.RowCount > 0 Then
            TQty.Text = "عدد المذكرات : " & DG.Rows.Count
            If DatabaseType = DBType.SqlServer Then
                ' Totals are recomputed with the command object left by the last Flex_Ref and the
                ' same SWhere/TSFilter, so a Flex_Ref must have run before a delete.
                GSQLCmd.CommandText = "Select Sum([SolNet]) AS STotal, Sum([SolPay]) AS SSolPay From [Stock_F]" & SWhere & TSFilter
                GDR = GSQLCmd.ExecuteReader
                GDR.Read()
                STotal.Text = "إجمالي المذكرات : " & Math.Round(GDR("STotal"), Users_Digits)
                SPaid.Text = "إجمالي المسدد : " & Math.Round(GDR("SSolPay"), Users_Digits)
                SBalance.Text = "إجمالي المتبقي : " & Math.Round(GDR("STotal") - GDR("SSolPay"), Users_Digits)
                GDR.Close()
            ElseIf DatabaseType = DBType.Access Then
                AccessCmd.CommandText = "Select Sum([SolNet]) AS STotal, Sum([SolPay]) AS SSolPay From [Stock_F]" & SWhere & TSFilter
                AccessDR = AccessCmd.ExecuteReader
                AccessDR.Read()
                STotal.Text = "إجمالي المذكرات : " & Math.Round(AccessDR("STotal"), Users_Digits)
                SPaid.Text = "إجمالي المسدد : " & Math.Round(AccessDR("SSolPay"), Users_Digits)
                SBalance.Text = "إجمالي المتبقي : " & Math.Round(AccessDR("STotal") - AccessDR("SSolPay"), Users_Digits)
                AccessDR.Close()
            ElseIf DatabaseType = DBType.MySQL Then
                MySQLCmd.CommandText = "Select Sum(SolNet) AS STotal, Sum(SolPay) AS SSolPay From Stock_F" & SWhere & TSFilter
                MyDR = MySQLCmd.ExecuteReader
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
        Exit Sub
' Stops at the first failure. Records deleted before that point stay deleted, and the connection
' is closed.
P03_Err:
        Cursor = Cursors.Default : Close_Net()
        MsgBox(Err.Description, MsgBoxStyle.Critical, STitle)
    End Sub
    ''' <summary>
    ''' Also fires on a grid double-click. The editor is editable only if the edit button is
    ''' enabled, and it receives the row's Number through T_NumRec.
    ''' </summary>
    Private Sub P04_Click(sender As Object, e As EventArgs) Handles DG.MouseDoubleClick, P04.Click
        On Error Resume Next
        If DG.RowCount = 0 Then Exit Sub
        Dim Frm As New FrmSNA14
        DG.Focus()
        New_Edit(13) = P04.Enabled
        Is_Save(13) = False
        T_NumRec = Val(DG(0, DG.CurrentRow.Index).Value)
        ' With Show (permission 10) the next line runs at once, so the refresh happens only if
        ' Is_Save(13) is already True. With ShowDialog it runs after the editor closes.
        If Users_Check(10) = True Then Frm.Show(Me) Else Frm.ShowDialog(Me)
        If Is_Save(13) = True Then Flex_Ref()
    End Sub
    Private Sub P05_Click(sender As Object, e As EventArgs) Handles P05.Click
        On Error Resume Next
        Dim Frm As New FrmSNA14
        Is_Save(13) = False
        New_Edit(13) = True
        ' Passes 0 instead of a row Number, with New_Edit(13) True, to the same editor used for
        ' existing rows.
        T_NumRec = 0
        If Users_Check(10) = True Then Frm.Show(Me) Else Frm.ShowDialog(Me)
        If Is_Save(13) = True Then Flex_Ref()
    End Sub
    Private Sub P06_Click(sender As Object, e As EventArgs) Handles P06.Click
        Header = "* قائمة مذكرات إدخال المواد *"
        ' The footer repeats the count and totals labels exactly as they are shown on screen.
        Footer = TQty.Text & "    " & STotal.Text & "    " & SPaid.Text & "    " & SBalance.Text
        ClassPrinterA.Print_DataGridView(DG)
    End Sub
    Private Sub P07_Click(sender As Object, e As EventArgs) Handles P07.Click
        ' Resets the date pickers to the range given by Get_Dates, then reloads.
        Get_Dates(FDate.Value, TDate.Value, "Stock_F")
        Flex_Ref()
    End Sub
    Private Sub P08_Click(sender As Object, e As EventArgs) Handles P08.Click
        T_NumRec = 8
        FrmFixedA.ShowDialog(Me)
        If PassGo = True Then
            ' The layout dialog may change the columns, so the field lists and STable are rebuilt
            ' before the query that uses them.
            Get_Fields()
            Flex_Ref()
        End If
    End Sub
    Private Sub P09_Click(sender As Object, e As EventArgs) Handles P09.Click
        ExpExcelA.DG = DG
        ExpExcelA.ShowDialog(Me)
    End Sub
    Private Sub P10_Click(sender As Object, e As EventArgs) Handles P10.Click
        ' The report reads Stock_F_G with the current grid filter and order, so it matches the
        ' rows on screen.
        Read_To_DataSet("SELECT * FROM Stock_F_G" & SWhere & TSFilter & " Order By [Date], [NumB]", "Stock_F_G", DS)
        ClassReportA.Print_Crystal(DS, 60, True)
        DS.Clear()
    End Sub

    ''' <summary>
    ''' Renumbers every entry record, not just the filtered ones, in date and NumB order: the three
    ''' oldest get NumB 1, 2 and 3. Each record is kept linked to its ACC_D entry through NumRec.
    ''' </summary>
    Private Sub P11_Click(sender As Object, e As EventArgs) Handles P11.Click
        On Error GoTo Renum_Err
        Dim tNumRet As String = ""
        Dim tNumB, TT As Integer
        If MsgBox(LMessage(19), MsgBoxStyle.Question + MsgBoxStyle.YesNo, STitle) <> MsgBoxResult.Yes Then Exit Sub
        Cursor = Cursors.WaitCursor
        Open_Net()
        tNumB = 1
        Read_To_DataSet("SELECT * FROM [Stock_F] Where [NoInv] = 'إدخال' Order By [Date], [NumB]", "Stock_F", DS)
        For I As Integer = 0 To DS.Tables("Stock_F").Rows.Count - 1
            If Users_Check(4) = True Then
                If Users_ACC_T_Year <> 0 And tUsers_ACC_T_InvDigit <> "" Then
                    ' With tUsers_ACC_T_InvDigit "0000", counter 7 becomes "0007", placed after
                    ' the year, the digit 3 and Users_ACC_T_Part. Without Users_Check(4) the existing
                    ' NumInv is kept.
                    tNumRet = Users_ACC_T_Year & "3" & Users_ACC_T_Part & tNumB.ToString(tUsers_ACC_T_InvDigit)
                ElseIf Users_ACC_T_Year = 0 And tUsers_ACC_T_InvDigit <> "" Then
                    ' Without a year, the number starts at "3". In the last two branches the
                    ' counter is not padded, so 7 stays "7".
                    tNumRet = "3" & Users_ACC_T_Part & tNumB.ToString(tUsers_ACC_T_InvDigit)
                ElseIf Users_ACC_T_Year <> 0 And tUsers_ACC_T_InvDigit = "" Then
                    tNumRet = Users_ACC_T_Year & "3" & Users_ACC_T_Part & tNumB
                Else
                    tNumRet = Users_ACC_T_Part & tNumB
                End If
            Else
                tNumRet = DS.Tables("Stock_F").Rows(I).Item("NumInv").ToString
            End If
            ' Looks for the accounting entry whose Number equals this record's NumRec, then either
            ' creates one or updates the existing one.
            Read_To_DataSet("SELECT * FROM [ACC_D] Where [Number] = " & DS.Tables("Stock_F").Rows(I).Item("NumRec").ToString, "ACC_D", DS)
            If DS.Tables("ACC_D").Rows.Count = 0 Then
                ' TT becomes the NumB of the new ACC_D row, which takes its fields from the
                ' Stock_F record; its Code is CodeInv plus 5.
                Read_NumB_ACC_D(DS.Tables("Stock_F").Rows(I).Item("NoInv").ToString, TT, TTi)
                tNumInv = Add_Rec_Empty(12, "ACC_D")
                Data_UpDate("ACC_D", "[NumB] = " & TT & ", [NumRec] = '" & Sql_Text(tNumRet) & "', [Date] = '" & Format(CDate(DS.Tables("Stock_F").Rows(I).Item("Date").ToString), S_Date) & _
                            "', [NumInv] = " & DS.Tables("Stock_F").Rows(I).Item("Number").ToString & ", [Code] = " & Val(DS.Tables("Stock_F").Rows(I).Item("CodeInv").ToString) + 5 & _
                            ", [NoInv] = '" & Sql_Text(DS.Tables("Stock_F").Rows(I).Item("NoInv").ToString) & "', [NoInvE] = '" & Sql_Text(DS.Tables("Stock_F").Rows(I).Item("NoInvE").ToString) & _
                            "', [Money] = '" & Sql_Text(DS.Tables("Stock_F").Rows(I).Item("Money").ToString) & "', [RMoney] = '" & Sql_Text(DS.Tables("Stock_F").Rows(I).Item("RMoney").ToString) & _
                            "', [SolM] = " & DS.Tables("Stock_F").Rows(I).Item("SolM").ToString & ", [Note] = '" & Sql_Text(DS.Tables("Stock_F").Rows(I).Item("Note").ToString) & _
                            "', [SSend] = '" & Sql_Text(DS.Tables("Stock_F").Rows(I).Item("SSend").ToString) & "', [SSendE] = '" & Sql_Text(DS.Tables("Stock_F").Rows(I).Item("SSendE").ToString) & _
                            "', [SP] = " & Change_To_String(DS.Tables("Stock_F").Rows(I).Item("SP").ToString) & _
                            ", [Send] = " & Change_To_String(DS.Tables("Stock_F").Rows(I).Item("Send").ToString), " Where [Number] = " & tNumInv)
            Else
                tNumInv = DS.Tables("Stock_F").Rows(I).Item("NumRec").ToString
                ' For an existing entry, only its document number and note are refreshed, and
                ' ACC_E lines pointing at this record get the new number.
                Data_UpDate("ACC_D", "[NumRec] = '" & Sql_Text(tNumRet) & "', [Note] = '" & Sql_Text(DS.Tables("Stock_F").Rows(I).Item("Note").ToString) & "'", " Where [Number] = " & tNumInv)
                Data_UpDate("ACC_E", "[SNumDoc] = '" & Sql_Text(tNumRet) & "'", " Where [NumDoc] = " & DS.Tables("Stock_F").Rows(I).Item("Number").ToString)
            End If
            T_NumRec = DS.Tables("Stock_F").Rows(I).Item("Number").ToString
            ' Writes back the sequence number, the built NumInv and the ACC_D key. For a new
            ' entry, tNumInv is that entry's new Number.
            Data_UpDate("Stock_F", "[NumB] = " & tNumB & ", [NumInv] = '" & Sql_Text(tNumRet) & "', [NumRec] = " & tNumInv, " Where [Number] = " & T_NumRec)
            ' Clearing ACC_D means the next record's Rows.Count check starts from an empty table.
            DS.Tables("ACC_D").Clear()
            Application.DoEvents()
            tNumB += 1
        Next I
        DS.Clear()
        ' Reloads the grid while the connection is still open, then closes it.
        Flex_Ref()
        Close_Net()
        Cursor = Cursors.Default
        Exit Sub
Renum_Err:
        DS.Clear() : Close_Net() : Cursor = Cursors.Default
        MsgBox(Err.Description, MsgBoxStyle.Critical, STitle)
    End Sub

    ''' <summary>
    ''' Also handles Pay. The Is_SP guard stops reloads while Load fills the SalesMan list.
    ''' </summary>
    Private Sub SalesMan_SelectedIndexChanged(sender As Object, e As EventArgs) Handles SalesMan.SelectedIndexChanged, Pay.SelectedIndexChanged
        If Is_SP = False Then Exit Sub
        Flex_Ref()
    End Sub

    ''' <summary>
    ''' Text filters apply only when Enter is pressed, not on every keystroke.
    ''' </summary>
    Private Sub SName_KeyDown(sender As Object, e As KeyEventArgs) Handles SName.KeyDown, SCode.KeyDown, Note.KeyDown, NumInv.KeyDown, Customer.KeyDown, FDate.KeyDown, TDate.KeyDown, Pay.KeyDown, SalesMan.KeyDown
        If e.KeyCode = Keys.Enter Then Flex_Ref()
    End Sub

    ''' <summary>
    ''' Each check box toggle re-runs the query at once.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox1.CheckedChanged, CheckBox2.CheckedChanged, CheckBox3.CheckedChanged, CheckBox4.CheckedChanged, CheckBox5.CheckedChanged, CheckBox6.CheckedChanged
        Flex_Ref()
    End Sub

    Private Sub DG_KeyDown(sender As Object, e As KeyEventArgs) Handles DG.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter And DG.RowCount > 0 Then
            ' Suppressing Enter keeps the grid from moving down a row, so CurrentRow is still the
            ' row the user chose when the editor opens, as in P04.
            e.SuppressKeyPress = True
            Dim Frm As New FrmSNA14
            New_Edit(13) = P04.Enabled
            Is_Save(13) = False
            T_NumRec = Val(DG(0, DG.CurrentRow.Index).Value)
            If Users_Check(10) = True Then Frm.Show(Me) Else Frm.ShowDialog(Me)
            If Is_Save(13) = True Then Flex_Ref()
        End If
    End Sub

End Class
