Imports System.Data.SqlClient
Imports MySql.Data.MySqlClient
Imports System.Data.OleDb

''' <summary>
''' Lists the point-of-sale cash invoices held in Stock_F (rows with [CodeInv] = 8) in the grid DG,
''' and shows a count and money totals beneath it. The list is filtered by a date range, the text
''' boxes, the check boxes, user permissions and an optional extra filter. Reading_Record builds the
''' WHERE clause into SWhere, and Flex_Ref runs it with the column list in STable, binds the result
''' to DT, then runs a SUM query over the same clause for the footer labels. The filter controls
''' call Flex_Ref directly, and Is_SP holds it off until form load has set up dates and columns.
''' Editing, adding, deleting, renumbering, printing and export hang off the P buttons, which pass
''' their context to other forms through shared variables such as T_NumRec, New_Edit(18),
''' Is_Save(18) and PassGo.
''' </summary>
Public Class FrmSAE2
    ''' <summary>
    ''' Escapes a value for use inside a quoted SQL literal. Each single quote is doubled, so O'Neil
    ''' becomes O''Neil, and on MySQL each backslash is doubled too because MySQL treats it as an
    ''' escape character. Nothing becomes an empty string, so an empty text box yields Like '%%',
    ''' which matches any non-null value.
    ''' </summary>
    Private Function SqlText(ByVal S As String) As String
        If S Is Nothing Then Return ""
        S = S.Replace("'", "''")
        If DatabaseType = DBType.MySQL Then S = S.Replace("\", "\\")
        Return S
    End Function
    ''' <summary>
    ''' Builds the full WHERE clause into S1 from the form's controls and the user's permissions.
    ''' Flex_Ref passes SWhere here, so the clause is stored and reused by the totals queries, P03
    ''' and P13. Every condition is joined with And, so each one only narrows the result.
    ''' </summary>
    Private Sub Reading_Record(ByRef S1 As String)
        On Error Resume Next
        ' Both date bounds are inclusive and formatted with R_Date. Access needs # delimiters
        ' around date literals, while SQL Server and MySQL take quoted strings.
        If DatabaseType = DBType.SqlServer Then
            S1 = " Where [Date] >= '" & Format(FDate.Value, R_Date) & "' And [Date] <= '" & Format(TDate.Value, R_Date) & "'"
        ElseIf DatabaseType = DBType.Access Then
            S1 = " Where [Date] >= #" & Format(FDate.Value, R_Date) & "# And [Date] <= #" & Format(TDate.Value, R_Date) & "#"
        ElseIf DatabaseType = DBType.MySQL Then
            S1 = " Where [Date] >= '" & Format(FDate.Value, R_Date) & "' And [Date] <= '" & Format(TDate.Value, R_Date) & "'"
        End If
        ' Each text box becomes a contains-match, so an empty box filters out only null values.
        ' [CodeInv] = 8 restricts the list to this form's invoice kind, and the TPay text is
        ' matched against the [TPayE] column.
        S1 = S1 & " And [Code] Like '%" & SqlText(SCode.Text) & "%' And [Name] Like '%" & SqlText(SName.Text) & "%' And [Note] Like '%" & SqlText(Note.Text) & "%' And [CCode] Like '%" & SqlText(CCode.Text) & "%' And [Customer] Like '%" & SqlText(Customer.Text) & "%' And [NumInv] Like '%" & SqlText(NumInv.Text) & "%' And [TPayE] Like '%" & SqlText(TPay.Text) & "%' And [CodeInv] = 8" & SSP(10)
        ' With permission 107 off, unsent invoices are hidden; with permission 108 off, sent ones
        ' are hidden. With both off, both conditions apply and no row can match. SQL Server
        ' compares the flag against the quoted strings 'True' and 'False', the other engines
        ' against boolean literals.
        If Users_CheckL(107) = False And DatabaseType = DBType.SqlServer Then S1 = S1 & " And [Send] = 'False'"
        If Users_CheckL(107) = False And DatabaseType <> DBType.SqlServer Then S1 = S1 & " And [Send] = False"
        If Users_CheckL(108) = False And DatabaseType = DBType.SqlServer Then S1 = S1 & " And [Send] = 'True'"
        If Users_CheckL(108) = False And DatabaseType <> DBType.SqlServer Then S1 = S1 & " And [Send] = True"
        ' CheckBox1 and CheckBox2 narrow to sent or unsent, CheckBox3 and CheckBox4 to audited or
        ' not, and CheckBox5 to rows with [SP] set. Ticking both boxes of a pair yields an empty
        ' list.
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
        ' While Is_SP is False the clause also requires [Number] = 0.
        If Not Is_SP Then S1 = S1 & " And [Number] = 0"
        ' Applied last so it covers the whole assembled clause.
        If DatabaseType = DBType.MySQL Then S1 = Replace_MySql(S1)
    End Sub
    ''' <summary>
    ''' Rebuilds the four parallel lists that describe the grid columns. Index 0 is always Number
    ''' with width 0 and no captions, matching the [Number] column that Flex_Ref puts first in its
    ''' SELECT. Read_Records then appends the rest from layout set 124, with STable passed along.
    ''' Items at the same index in all four lists describe the same column, so the lists are cleared
    ''' and added to together.
    ''' </summary>
    Private Sub Get_Fields()
        On Error Resume Next
        Field_List.Items.Clear() : Width_List.Items.Clear() : Caption1_List.Items.Clear() : Caption2_List.Items.Clear()
        Field_List.Items.Add("Number") : Width_List.Items.Add("0") : Caption1_List.Items.Add("") : Caption2_List.Items.Add("")
        Read_Records(STable, Field_List, Caption1_List, Caption2_List, Width_List, 124)
    End Sub
    ''' <summary>
    ''' Reloads the column layout, then sizes the form to the main window's toolbar width and height
    ''' less a 20-pixel margin on each side, which raises SizeChanged when the size actually
    ''' changes. CheckBox5 is shown only to users with permission 106.
    ''' </summary>
    Private Sub Auto_Size()
        On Error Resume Next
        Get_Fields()
        Me.Top = 20 : Me.Left = 20
        Me.Width = FrmMain.ToolStrip1.Width - 40
        Me.Height = FrmMain.Height - 40
        CheckBox5.Visible = Users_CheckL(106)
    End Sub
    ''' <summary>
    ''' Keeps the layout anchored by hand. Xi is how far GroupBox1 grew or shrank, since its width
    ''' is always the form width minus 40, and that same delta moves the right-hand controls and
    ''' widens the stretchy ones. For example, a form going from 800 to 900 pixels takes GroupBox1
    ''' from 760 to 860, so Xi is 100: TPay and the check boxes move 100 right, and DG, SName,
    ''' Customer, Note and SubTotal get 100 wider.
    ''' </summary>
    Private Sub FrmSAE2_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        On Error Resume Next
        Xi = GroupBox1.Width : GroupBox1.Width = Me.Width - 40 : Xi = GroupBox1.Width - Xi
        DG.Width = DG.Width + Xi
        Label6.Left = Label6.Left + Xi
        TPay.Left = TPay.Left + Xi
        CheckBox1.Left = CheckBox1.Left + Xi
        CheckBox2.Left = CheckBox2.Left + Xi
        CheckBox3.Left = CheckBox3.Left + Xi
        CheckBox4.Left = CheckBox4.Left + Xi
        CheckBox5.Left = CheckBox5.Left + Xi
        SName.Width = SName.Width + Xi
        Customer.Width = Customer.Width + Xi
        Note.Width = Note.Width + Xi
        SubTotal.Width = SubTotal.Width + Xi
        ' The grid takes the height left after the toolbar, the filter group and the footer, less
        ' 62 pixels.
        DG.Height = Me.Height - ToolStrip1.Height - GroupBox1.Height - SubTotal.Height - 62
        ' The five footer labels split SubTotal equally. The division gives a fraction that is
        ' rounded on assignment, so a 503-pixel SubTotal gives each label 101 (100.6 rounded).
        TQty.Width = SubTotal.Width / 5
        STotal.Width = SubTotal.Width / 5
        Cash.Width = SubTotal.Width / 5
        Credit.Width = SubTotal.Width / 5
        Balance.Width = SubTotal.Width / 5
    End Sub
    ''' <summary>
    ''' Sets the toolbar buttons from user permissions. Adding (P05) depends only on permission 103,
    ''' while P03, P04, P06, P09, P10, P11 and P13 are all off whenever the grid is empty. Flex_Ref
    ''' and P03 call this after the grid changes.
    ''' </summary>
    Private Sub S_Enabled()
        On Error Resume Next
        P05.Enabled = Users_CheckL(103)
        If DG.RowCount > 0 Then
            P03.Enabled = Users_CheckL(104)
            P04.Enabled = Users_CheckL(102)
            P06.Enabled = Users_CheckL(105)
            P09.Enabled = Users_CheckL(105)
            P13.Enabled = Users_CheckL(105)
            P10.Enabled = Users_CheckL(0)
            P11.Enabled = Users_CheckL(0)
        Else
            P03.Enabled = 0 : P04.Enabled = 0 : P06.Enabled = 0 : P08.Enabled = 0 : P09.Enabled = 0 : P10.Enabled = 0 : P11.Enabled = 0 : P13.Enabled = 0
        End If
        ' Set after the branch, so P08 always follows Users_CheckL(0), whatever the row count.
        P08.Enabled = Users_CheckL(0)
    End Sub
    ''' <summary>
    ''' Width change of GroupBox1, computed in the SizeChanged handler.
    ''' </summary>
    Private Xi As Integer
    ''' <summary>
    ''' Scratch DataSet that Read_To_DataSet fills in the delete, renumber and report handlers; it
    ''' is cleared after each use.
    ''' </summary>
    Private DS As New DataSet
    ''' <summary>
    ''' Holds the grid rows; Flex_Ref reloads it and P03 removes deleted rows from its default view.
    ''' </summary>
    Private DT As New DataTable
    ''' <summary>
    ''' Guard for Flex_Ref. It is False while the form loads, so events raised during setup do not
    ''' query before dates and columns are ready.
    ''' </summary>
    Private Is_SP As Boolean = False
    ''' <summary>
    ''' Parallel column descriptors, filled by Get_Fields and read by Flex_Size_Caption; the same
    ''' index in each list is the same grid column.
    ''' </summary>
    Private Width_List As New ListBox
    Private Field_List As New ListBox
    Private Caption1_List As New ListBox
    Private Caption2_List As New ListBox
    ''' <summary>
    ''' Extra clause from the filter dialog (P02), appended after SWhere in every query; it is reset
    ''' to empty on load.
    ''' </summary>
    Private TSFilter As String
    ''' <summary>
    ''' Last WHERE clause built by Reading_Record. The totals queries and P13 reuse it, so they
    ''' cover the same rows as the grid.
    ''' </summary>
    Private SWhere As String
    ''' <summary>
    ''' Column list placed after [Number] in the grid SELECT; Get_Fields passes it to Read_Records.
    ''' </summary>
    Private STable As String
    ''' <summary>
    ''' Reloads the grid and footer. It rebuilds SWhere, unbinds the grid and empties DT, loads the
    ''' matching Stock_F rows ordered by date and [NumB], then reapplies column captions and widths.
    ''' The same command object is then reused for a SUM query over the same filter, after the
    ''' previous reader on that connection has been closed.
    ''' </summary>
    Private Sub Flex_Ref()
        On Error Resume Next
        If Is_SP = False Then Exit Sub
        Me.Cursor = Cursors.WaitCursor
        Reading_Record(SWhere)
        DG.DataBindings.Clear()
        DG.DataMember = ""
        DG.ClearSelection()
        DG.DataSource = Nothing
        DT.Clear()
        ' The three branches run the same query; only the connection objects and the identifier
        ' quoting differ, with MySQL using bare names.
        If DatabaseType = DBType.SqlServer Then
            GSQLCmd = New SqlCommand("SELECT [Number], " & STable & " FROM Stock_F" & SWhere & TSFilter & " Order By [Date], [NumB]", GSQLConnection)
            GDR = GSQLCmd.ExecuteReader
            DT.Load(GDR) : DG.DataSource = DT
            GDR.Close() : Call S_Enabled()
        ElseIf DatabaseType = DBType.Access Then
            AccessCmd = New OleDbCommand("SELECT [Number], " & STable & " FROM Stock_F" & SWhere & TSFilter & " Order By [Date], [NumB]", AccessConnection)
            AccessDR = AccessCmd.ExecuteReader
            DT.Load(AccessDR) : DG.DataSource = DT
            AccessDR.Close() : Call S_Enabled()
        ElseIf DatabaseType = DBType.MySQL Then
            MySQLCmd = New MySqlCommand("SELECT Number, " & STable & " FROM Stock_F" & SWhere & TSFilter & " Order By Date, NumB", MySQLConnection)
            MyDR = MySQLCmd.ExecuteReader
            DT.Load(MyDR) : DG.DataSource = DT
            MyDR.Close() : Call S_Enabled()
        End If
        ' Applies captions and widths from the parallel lists, where Number has width 0, while
        ' handlers still read the record key from column 0.
        Call Flex_Size_Caption(DG, Field_List, Caption2_List, Width_List)
        If DG.RowCount > 0 Then

            TQty.Text = "Invoices Total : " & DG.Rows.Count
            If DatabaseType = DBType.SqlServer Then
                ' Footer sums over the same filter as the grid: Cash is [Payment], Bank Paid is
                ' [SolPay] - [Payment], and Balance is [SolNet] - [SolPay]. An invoice with SolNet
                ' 100, SolPay 80 and Payment 50 gives Total 100, Cash 50, Bank 30 and Balance 20.
                ' Each value is rounded to Users_Digits places.
                GSQLCmd.CommandText = "Select Sum([SolNet]) AS STotal, Sum([Payment]) AS Cash, Sum([SolPay] - [Payment]) AS Credit, Sum([SolNet] - [SolPay]) AS Balance From [Stock_F]" & SWhere & TSFilter
                GDR = GSQLCmd.ExecuteReader : GDR.Read()
                STotal.Text = "Total Amount : " & Math.Round(GDR.Item("STotal"), Users_Digits)
                Cash.Text = "Cash Paid : " & Math.Round(GDR.Item("Cash"), Users_Digits)
                Credit.Text = "Bank Paid : " & Math.Round(GDR.Item("Credit"), Users_Digits)
                Balance.Text = "Total Balance : " & Math.Round(GDR.Item("Balance"), Users_Digits)
                GDR.Close()
            ElseIf DatabaseType = DBType.Access Then
                AccessCmd.CommandText = "Select Sum([SolNet]) AS STotal, Sum([Payment]) AS Cash, Sum([SolPay] - [Payment]) AS Credit, Sum([SolNet] - [SolPay]) AS Balance From [Stock_F]" & SWhere & TSFilter
                AccessDR = AccessCmd.ExecuteReader : AccessDR.Read()
                STotal.Text = "Total Amount : " & Math.Round(AccessDR.Item("STotal"), Users_Digits)
                Cash.Text = "Cash Paid : " & Math.Round(AccessDR.Item("Cash"), Users_Digits)
                Credit.Text = "Bank Paid : " & Math.Round(AccessDR.Item("Credit"), Users_Digits)
                Balance.Text = "Total Balance : " & Math.Round(AccessDR.Item("Balance"), Users_Digits)
                AccessDR.Close()
            ElseIf DatabaseType = DBType.MySQL Then
                MySQLCmd.CommandText = "Select Sum(SolNet) AS STotal, Sum(Payment) AS Cash, Sum(SolPay - Payment) AS Credit, Sum(SolNet - SolPay) AS Balance From Stock_F" & SWhere & TSFilter
                MyDR = MySQLCmd.ExecuteReader : MyDR.Read()
                STotal.Text = "Total Amount : " & Math.Round(MyDR.Item("STotal"), Users_Digits)
                Cash.Text = "Cash Paid : " & Math.Round(MyDR.Item("Cash"), Users_Digits)
                Credit.Text = "Bank Paid : " & Math.Round(MyDR.Item("Credit"), Users_Digits)
                Balance.Text = "Total Balance : " & Math.Round(MyDR.Item("Balance"), Users_Digits)
                MyDR.Close()
            End If
        Else
            ' With no rows the sums are skipped, and the Bank Paid and Balance labels are left
            ' without a number.
            TQty.Text = "Invoices Total : 0"
            STotal.Text = "Total Amount : 0"
            Cash.Text = "Cash Paid : 0"
            Credit.Text = "Bank Paid : "
            Balance.Text = "Total Balance : "
        End If
        ' Under On Error Resume Next, a failing query still falls through to here, so the cursor
        ' is restored either way.
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Sets the row colours for the whole grid on every cell-format event: powder blue for normal
    ''' rows and white for alternating rows.
    ''' </summary>
    Private Sub DG_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        DG.DefaultCellStyle.BackColor = System.Drawing.Color.PowderBlue
        DG.AlternatingRowsDefaultCellStyle.BackColor = System.Drawing.Color.White
    End Sub
    ''' <summary>
    ''' Escape closes the form and F5 reloads the grid.
    ''' </summary>
    Private Sub FrmSAE2_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        ElseIf e.KeyCode = Keys.F5 Then
            Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' Is_SP stays False while the dates, TPay and the layout are set, so handlers fired by those
    ''' changes, such as TPay's, make no query. Flex_Ref runs once at the end, after Is_SP is set
    ''' True.
    ''' </summary>
    Private Sub FrmSAE2_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Is_SP = False
        Call Get_Dates(FDate.Value, TDate.Value, "Stock_F") : TSFilter = ""
        ' TPay starts from To_English(Users_Kind), and its text feeds the [TPayE] filter.
        TPay.Text = To_English(Users_Kind)
        Call Auto_Size() : Is_SP = True : Call Flex_Ref()
    End Sub
    Private Sub FrmSAE2_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        DT.Clear()
    End Sub
    Private Sub P01_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P01.Click
        Me.Close()
    End Sub
    Private Sub P02_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P02.Click
        ' Opens the filter dialog for layout 124. When it reports success through PassGo, its
        ' SFilter text replaces TSFilter and the grid reloads.
        T_NumRec = 124 : FrmFilterE.ShowDialog(Me)
        If PassGo Then TSFilter = SFilter : Call Flex_Ref()
    End Sub

    ''' <summary>
    ''' Deletes every selected invoice with its linked records, after a confirmation if
    ''' Users_Check(1) is on. Each row's key comes from column 0 ([Number]), and tNumInv is the
    ''' invoice's [NumRec], the key of its ACC_D record. Any error stops the loop at that step, so
    ''' the remaining deletes and rows are skipped, and the error is shown once after the loop.
    ''' </summary>
    Private Sub P03_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P03.Click
        On Error Resume Next
        If Users_Check(1) Then T_NumRec = MsgBox(LMessage(6), vbCritical + vbYesNo, STitle) Else T_NumRec = vbYes
        If T_NumRec = vbYes Then
            Me.Cursor = Cursors.WaitCursor : Call Open_Net()
            Dim GRows As DataGridViewRow
            For Each GRows In DG.SelectedRows
                Err.Clear() : T_NumRec = DG.Item(0, GRows.Index).Value
                Call Read_To_DataSet("SELECT * FROM [Stock_F] Where [Number] = " & T_NumRec, "Stock_F", DS)
                tNumInv = DS.Tables("Stock_F").Rows(0).Item("NumRec").ToString : If Err.Number <> 0 Then Exit For
                ' Invoices with CPay set are kept, with a message, unless the user has permission
                ' 110.
                If Val(DS.Tables("Stock_F").Rows(0).Item("CPay").ToString) = True And Users_CheckL(110) = False Then
                    MsgBox("You can't delete, because it was exported", vbExclamation, STitle)
                    DS.Clear()
                Else
                    ' Balances are reversed first, while the invoice and its lines are still
                    ' stored. The deletes then remove the ACC_D record, the header, the Stock_I
                    ' lines, the Stock_J rows and the Stock_D rows whose [UPrice] holds the ACC_D
                    ' key, and voucher balances are removed last.
                    Call RemoveItemsAndAccountsBalance(T_NumRec, tNumInv, 0, 0) : If Err.Number <> 0 Then Exit For
                    Call Data_Delete("ACC_D", " Where [Number] = " & tNumInv) : If Err.Number <> 0 Then Exit For
                    Call Data_Delete("Stock_F", " Where [Number] = " & T_NumRec) : If Err.Number <> 0 Then Exit For
                    Call Data_Delete("Stock_I", " Where [Number] = " & T_NumRec) : If Err.Number <> 0 Then Exit For
                    Call Data_Delete("Stock_J", " Where [NumInv] = " & T_NumRec) : If Err.Number <> 0 Then Exit For
                    Call Data_Delete("Stock_D", " Where [NumInv] = 0 And [CodeA] = '' And [UPrice] = " & tNumInv) : If Err.Number <> 0 Then Exit For
                    Call RemoveVouchersBalance(T_NumRec) : If Err.Number <> 0 Then Exit For
                    DS.Clear()
                    ' The row is dropped from DT's view instead of reloading the whole grid.
                    Application.DoEvents() : DT.DefaultView.Delete(GRows.Index)
                End If
            Next
            ' Only an error that ended the loop is still in Err here, because Err.Clear runs at
            ' the start of each row.
            If Err.Number <> 0 Then MsgBox(Err.Description, vbCritical, STitle) : DS.Clear()
            Me.Cursor = Cursors.Default : Call S_Enabled() : Call Close_Net()
            '-------------------------------------------
            If DG.RowCount > 0 Then
                TQty.Text = "Invoices Total : " & DG.Rows.Count
                If DatabaseType = DBType.SqlServer Then
                    GSQLCmd.CommandText = "Select Sum([SolNet]) AS STotal, Sum([Payment]) AS Cash, Sum([SolPay] - [Payment]) AS Credit, Sum([SolNet] - [SolPay]) AS Balance From [Stock_F]" & SWhere & TSFilter
                    GDR = GSQLCmd.ExecuteReader : GDR.Read()
                    STotal.Text = "Total Amount : " & Math.Round(GDR.Item("STotal"), Users_Digits)
                    Cash.Text = "Cash Paid : " & Math.Round(GDR.Item("Cash"), Users_Digits)
                    Credit.Text = "Bank Paid : " & Math.Round(GDR.Item("Credit"), Users_Digits)
                    Balance.Text = "Total Balance : " & Math.Round(GDR.Item("Balance"), Users_Digits)
                    GDR.Close()
                ElseIf DatabaseType = DBType.Access Then
                    AccessCmd.CommandText = "Select Sum([SolNet]) AS STotal, Sum([Payment]) AS Cash, Sum([SolPay] - [Payment]) AS Credit, Sum([SolNet] - [SolPay]) AS Balance From [Stock_F]" & SWhere & TSFilter
                    AccessDR = AccessCmd.ExecuteReader : AccessDR.Read()
                    STotal.Text = "Total Amount : " & Math.Round(AccessDR.Item("STotal"), Users_Digits)
                    Cash.Text = "Cash Paid : " & Math.Round(AccessDR.Item("Cash"), Users_Digits)
                    Credit.Text = "Bank Paid : " & Math.Round(AccessDR.Item("Credit"), Users_Digits)
                    Balance.Text = "Total Balance : " & Math.Round(AccessDR.Item("Balance"), Users_Digits)
                    AccessDR.Close()
                ElseIf DatabaseType = DBType.MySQL Then
                    MySQLCmd.CommandText = "Select Sum(SolNet) AS STotal, Sum(Payment) AS Cash, Sum(SolPay - Payment) AS Credit, Sum(SolNet - SolPay) AS Balance From Stock_F" & SWhere & TSFilter
                    MyDR = MySQLCmd.ExecuteReader : MyDR.Read()
                    STotal.Text = "Total Amount : " & Math.Round(MyDR.Item("STotal"), Users_Digits)
                    Cash.Text = "Cash Paid : " & Math.Round(MyDR.Item("Cash"), Users_Digits)
                    Credit.Text = "Bank Paid : " & Math.Round(MyDR.Item("Credit"), Users_Digits)
                    Balance.Text = "Total Balance : " & Math.Round(MyDR.Item("Balance"), Users_Digits)
                    MyDR.Close()
                End If
            Else
                TQty.Text = "Invoices Total : 0"
                STotal.Text = "Total Amount : 0"
                Cash.Text = "Cash Paid : 0"
                Credit.Text = "Bank Paid : "
                Balance.Text = "Total Balance : "
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens the current invoice for editing, from a double click or the P04 button. T_NumRec is
    ''' set to the row's [Number], New_Edit(18) takes whether P04 is enabled, and Is_Save(18) is
    ''' reset so the editor can report a save. Users_EmpChk(100) chooses between FrmSNE21 and
    ''' FrmSNE22, and Users_Check(10) chooses between modeless and modal.
    ''' </summary>
    Private Sub P04_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DG.MouseDoubleClick, P04.Click
        On Error Resume Next
        If DG.RowCount = 0 Then Exit Sub
        Is_Save(18) = False : tNoInv = "POS Cash"
        DG.Focus() : New_Edit(18) = P04.Enabled : tTPay = TPay.Text
        T_NumRec = Val(DG.Item(0, DG.CurrentRow.Index).Value)
        If Users_EmpChk(100) = False Then
            Dim Obj As New FrmSNE21
            If Users_Check(10) = True Then Obj.Show(Me) Else Obj.ShowDialog(Me)
        Else
            Dim Obj As New FrmSNE22
            If Users_Check(10) = True Then Obj.Show(Me) Else Obj.ShowDialog(Me)
        End If
        ' When the editor is shown modeless, Show returns at once, so this check runs before the
        ' user can save and only sees a flag that is already set.
        If Is_Save(18) = True Then Call Flex_Ref()
    End Sub

    Private Sub P05_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P05.Click
        On Error Resume Next
        ' Same setup as editing, except T_NumRec = 0 and New_Edit(18) = True, which opens a blank
        ' invoice.
        tTPay = TPay.Text : New_Edit(18) = True : T_NumRec = 0 : Is_Save(18) = False : tNoInv = "POS Cash"
        If Users_EmpChk(100) = False Then
            Dim Obj As New FrmSNE21
            If Users_Check(10) = True Then Obj.Show(Me) Else Obj.ShowDialog(Me)
        Else
            Dim Obj As New FrmSNE22
            If Users_Check(10) = True Then Obj.Show(Me) Else Obj.ShowDialog(Me)
        End If
        If Is_Save(18) = True Then Call Flex_Ref()
    End Sub
    Private Sub P06_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P06.Click
        ' Header and Footer are set before the print call; the footer repeats the five summary
        ' labels.
        Header = "* Point of Sale Cash *"
        Footer = TQty.Text & "    " & STotal.Text & "    " & Cash.Text & "    " & Credit.Text & "    " & Balance.Text
        Call ClassPrinterE.Print_DataGridView(DG)
    End Sub
    Private Sub P07_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P07.Click
        ' Resets the date range with Get_Dates for Stock_F and reloads.
        Call Get_Dates(FDate.Value, TDate.Value, "Stock_F") : Call Flex_Ref()
    End Sub
    Private Sub P08_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P08.Click
        T_NumRec = 124 : FrmFixedE.ShowDialog(Me)
        ' After a confirmed layout change, the lists and STable are rebuilt before reloading,
        ' because the SELECT column list comes from them.
        If PassGo Then Call Get_Fields() : Call Flex_Ref()
    End Sub
    Private Sub P09_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P09.Click
        ' Hands the grid to the export form.
        ExpExcelE.DG = DG : ExpExcelE.ShowDialog(Me)
    End Sub

    Private Sub P10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P10.Click
        F_Date = FDate.Value : T_Date = TDate.Value
        ' Passes the current date range and FoFo = 8, the same value the list filters [CodeInv]
        ' on, to FrmCollE, and reloads if it reports success.
        FoFo = 8 : FrmCollE.ShowDialog(Me)
        If PassGo = True Then Call Flex_Ref()
    End Sub
    ''' <summary>
    ''' Renumbers every Stock_F row with [CodeInv] 0 or 8, in date then [NumB] order, and creates a
    ''' linked ACC_D record where none exists. T counts from 1 across all rows and becomes each
    ''' row's new [NumB], and AAA is the new invoice number. Any error ends the loop and is shown
    ''' once, and the grid reloads either way.
    ''' </summary>
    Private Sub P11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P11.Click
        On Error Resume Next
        Dim AAA As String = "" : If MsgBox(LMessage(19), vbQuestion + vbYesNo, STitle) <> vbYes Then Exit Sub
        Dim i As Integer, T As Integer, NB As Integer
        Me.Cursor = Cursors.WaitCursor : Call Open_Net()
        T = 1 : Call Read_To_DataSet("SELECT * FROM [Stock_F] Where [CodeInv] = 0 Or [CodeInv] = 8 Order By [Date], [NumB]", "Stock_F", DS)
        For i = 0 To DS.Tables("Stock_F").Rows.Count - 1
            Err.Clear()
            ' With Users_Check(4) on, AAA is built from the year, the part and the counter,
            ' padding T with the digit format when one is set. For example, year 1, part P, format
            ' 0000 and T = 12 give 1P0012, or 1P12 with no format. Otherwise the existing [NumInv]
            ' is kept.
            If Users_Check(4) Then
                If Users_ACC_T_Year <> 0 And tUsers_ACC_T_InvDigit <> "" Then
                    AAA = Users_ACC_T_Year & Users_ACC_T_Part & T.ToString(tUsers_ACC_T_InvDigit)
                ElseIf Users_ACC_T_Year = 0 And tUsers_ACC_T_InvDigit <> "" Then
                    AAA = Users_ACC_T_Part & T.ToString(tUsers_ACC_T_InvDigit)
                ElseIf Users_ACC_T_Year <> 0 And tUsers_ACC_T_InvDigit = "" Then
                    AAA = Users_ACC_T_Year & Users_ACC_T_Part & T
                Else
                    AAA = Users_ACC_T_Part & T
                End If
            Else
                AAA = DS.Tables("Stock_F").Rows(i).Item("NumInv").ToString
            End If
            ' Looks up the linked ACC_D record through the invoice's [NumRec]. The ACC_D table is
            ' cleared at the end of each pass, so the count below reflects the current row only.
            Call Read_To_DataSet("SELECT * FROM [ACC_D] Where [Number] = " & DS.Tables("Stock_F").Rows(i).Item("NumRec").ToString, "ACC_D", DS)
            If Err.Number <> 0 Then Exit For
            ' With no ACC_D record yet, a new empty one is added and filled from the invoice. Its
            ' [Code] is [CodeInv] + 5 (13 for 8, 5 for 0), its [NumInv] points back at the
            ' invoice's [Number], and NB becomes its [NumB].
            If DS.Tables("ACC_D").Rows.Count = 0 Then
                Call Read_NumB_ACC_D(DS.Tables("Stock_F").Rows(i).Item("NoInv").ToString, NB, TTi)
                If Err.Number <> 0 Then Exit For
                tNumInv = Add_Rec_Empty(12, "ACC_D")
                Call Data_UpDate("ACC_D", _
                     "[NumB] = " & NB & ", [NumRec] = '" & SqlText(AAA) & "', [Date] = '" & _
                     Format(CDate(DS.Tables("Stock_F").Rows(i).Item("Date").ToString), S_Date) & "', [NumInv] = " & _
                     DS.Tables("Stock_F").Rows(i).Item("Number").ToString & ", [Code] = " & _
                     (Val(DS.Tables("Stock_F").Rows(i).Item("CodeInv").ToString) + 5) & ", [NoInv] = '" & _
                     SqlText(DS.Tables("Stock_F").Rows(i).Item("NoInv").ToString) & "', [NoInvE] = '" & _
                     SqlText(DS.Tables("Stock_F").Rows(i).Item("NoInvE").ToString) & "', [Money] = '" & _
                     SqlText(DS.Tables("Stock_F").Rows(i).Item("Money").ToString) & "', [RMoney] = '" & _
                     SqlText(DS.Tables("Stock_F").Rows(i).Item("RMoney").ToString) & "', [SolM] = " & _
                     DS.Tables("Stock_F").Rows(i).Item("SolM").ToString & ", [Note] = '" & _
                     SqlText(DS.Tables("Stock_F").Rows(i).Item("Note").ToString) & "', [SSend] = '" & _
                     SqlText(DS.Tables("Stock_F").Rows(i).Item("SSend").ToString) & "', [SSendE] = '" & _
                     SqlText(DS.Tables("Stock_F").Rows(i).Item("SSendE").ToString) & "', [SP] = " & _
                     Change_To_String(CBool(DS.Tables("Stock_F").Rows(i).Item("SP").ToString)) & ", [Audit] = " & _
                     Change_To_String(CBool(DS.Tables("Stock_F").Rows(i).Item("Audit").ToString)) & ", [Send] = " & _
                     Change_To_String(CBool(DS.Tables("Stock_F").Rows(i).Item("Send").ToString)), _
                     " Where [Number] = " & tNumInv)
            Else
                ' For an existing record, only its number and note are updated, and the ACC_E rows
                ' whose [NumDoc] is the invoice's [Number] get the new number in [SNumDoc].
                tNumInv = DS.Tables("Stock_F").Rows(i).Item("NumRec").ToString
                Call Data_UpDate("ACC_D", "[NumRec] = '" & SqlText(AAA) & "', [Note] = '" & SqlText(DS.Tables("Stock_F").Rows(i).Item("Note").ToString) & "'", " Where [Number] = " & tNumInv)
                '-------------------------------------------
                Call Data_UpDate("ACC_E", "[SNumDoc] = '" & SqlText(AAA) & "'", " Where [NumDoc] = " & DS.Tables("Stock_F").Rows(i).Item("Number").ToString)
            End If
            If Err.Number <> 0 Then Exit For
            T_NumRec = DS.Tables("Stock_F").Rows(i).Item("Number").ToString
            ' The invoice takes the counter as [NumB], AAA as [NumInv], and tNumInv as [NumRec],
            ' which links it to the ACC_D record found or created above.
            Call Data_UpDate("Stock_F", "[NumB] = " & T & ", [NumInv] = '" & SqlText(AAA) & "', [NumRec] = " & tNumInv, _
                            " Where [Number] = " & T_NumRec)
            DS.Tables("ACC_D").Clear() : Application.DoEvents() : T = T + 1
        Next
        If Err.Number <> 0 Then MsgBox(Err.Description, vbCritical, STitle)
        DS.Clear() : Call Flex_Ref() : Call Close_Net() : Me.Cursor = Cursors.Default
    End Sub
    Private Sub P13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P13.Click
        ' Prints report 174 from Stock_F_G using the last built SWhere and TSFilter, so it covers
        ' the same filter as the grid.
        Call Read_To_DataSet("SELECT * FROM Stock_F_G" & SWhere & TSFilter & " Order By [Date], [NumB]", "Stock_F_G", DS)
        Call ClassReportE.Print_Crystal(DS, 174, True)
        DS.Clear()
    End Sub
    Private Sub SName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SName.KeyDown, SCode.KeyDown, Note.KeyDown, NumInv.KeyDown, Customer.KeyDown, CCode.KeyDown, FDate.KeyDown, TDate.KeyDown, TPay.KeyDown
        ' Enter in any filter box or date picker reloads the grid.
        If e.KeyCode = Keys.Return Then Call Flex_Ref()
    End Sub
    Private Sub CheckBox1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged, CheckBox2.CheckedChanged, CheckBox3.CheckedChanged, CheckBox4.CheckedChanged, CheckBox5.CheckedChanged
        ' Every check box change reloads at once; Flex_Ref ignores changes made during load.
        Call Flex_Ref()
    End Sub
    Private Sub TPay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TPay.SelectedIndexChanged
        ' Choosing another payment kind reloads the grid.
        Call Flex_Ref()
    End Sub
    Private Sub DG_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        On Error Resume Next
        ' Enter opens the current invoice the same way P04 does. SuppressKeyPress keeps the grid
        ' from also treating Enter as a move to the next row.
        If e.KeyCode = Keys.Return And DG.RowCount > 0 Then
            e.SuppressKeyPress = True : New_Edit(18) = P04.Enabled : tTPay = TPay.Text : Is_Save(18) = False : tNoInv = "POS Cash"
            T_NumRec = Val(DG.Item(0, DG.CurrentRow.Index).Value)
            If Users_EmpChk(100) = False Then
                Dim Obj As New FrmSNE21
                If Users_Check(10) = True Then Obj.Show(Me) Else Obj.ShowDialog(Me)
            Else
                Dim Obj As New FrmSNE22
                If Users_Check(10) = True Then Obj.Show(Me) Else Obj.ShowDialog(Me)
            End If
            If Is_Save(18) = True Then Call Flex_Ref()
        End If
    End Sub
End Class
