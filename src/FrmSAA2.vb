' Lists the invoices in Stock_F whose CodeInv is 8 in a grid and shows their totals beneath it.
' The rows can be narrowed by a date range, text boxes, check boxes and user rights.
' Reading_Record builds one WHERE clause into SWhere, and Flex_Ref runs it with TSFilter against
' SQL Server, Access or MySQL according to DatabaseType, loads DT, binds it to the grid and then
' runs an aggregate query with the same clause to fill the total labels. Is_SP stays False while
' Load sets the dates and sizes the form, so control events raised during setup do not query. The
' toolbar handlers pass work to dialogs through shared variables such as T_NumRec, PassGo and
' Is_Save(18), and refresh the grid when the dialog reports a change.
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine

Public Class FrmSAA2
    ''' <summary>
    ''' Width change of GroupBox1 measured in the latest SizeChanged; positive when the form grew,
    ''' negative when it shrank.
    ''' </summary>
    Private Xi As Integer
    ''' <summary>
    ''' Scratch DataSet reused by delete, renumber and print; it is cleared after each use so the
    ''' next Read_To_DataSet starts from empty tables.
    ''' </summary>
    Private DS As New DataSet
    ''' <summary>
    ''' Table bound to the grid; Flex_Ref clears and reloads this same instance, and P03 removes
    ''' rows through its DefaultView without querying again.
    ''' </summary>
    Private DT As New DataTable
    ''' <summary>
    ''' Refresh gate: Flex_Ref exits at once while this is False, which Load uses to keep setup
    ''' events from querying.
    ''' </summary>
    Private Is_SP As Boolean = False

    ''' <summary>
    ''' Four parallel lists where one index describes one grid column: field name, width and two
    ''' captions.
    ''' </summary>
    Private Width_List As New ListBox
    Private Field_List As New ListBox
    Private Caption1_List As New ListBox
    Private Caption2_List As New ListBox

    ''' <summary>
    ''' Extra condition text appended after SWhere; empty on load and replaced by SFilter only when
    ''' the filter dialog sets PassGo.
    ''' </summary>
    Private TSFilter As String
    ''' <summary>
    ''' Rebuilt on every refresh and reused by the totals queries and P13, so the printout and the
    ''' totals match the rows shown.
    ''' </summary>
    Private SWhere As String
    ''' <summary>
    ''' Column list spliced into the grid SELECT after "[Number], "; Get_Fields passes it to
    ''' Read_Records.
    ''' </summary>
    Private STable As String

    ''' <summary>
    ''' Escapes text for use inside a quoted SQL literal by doubling single quotes; on MySQL
    ''' backslashes are doubled first as well. For example, O'Neil becomes O''Neil, and on MySQL a\b
    ''' becomes a\\b.
    ''' </summary>
    Private Function Sql_Text(ByVal S As String) As String
        If DatabaseType = DBType.MySQL Then S = Replace(S, "\", "\\")
        Return Replace(S, "'", "''")
    End Function

    ''' <summary>
    ''' Writes the full WHERE clause into S1, which is passed ByRef and is normally SWhere. Access
    ''' date literals need # delimiters, while the other engines take quoted text in R_Date format.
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

        ' Each text box becomes Like '%text%', so an empty box gives '%%', which matches any
        ' non-null value. Rows with NULL in that column still drop out. CodeInv = 8 restricts the
        ' list to this invoice kind.
        S1 = S1 & " And [Code] Like '%" & Sql_Text(SCode.Text) & "%' And [Name] Like '%" & Sql_Text(SName.Text) & "%'" & " And [Note] Like '%" & Sql_Text(Note.Text) & "%'" & " And [CCode] Like '%" & Sql_Text(CCode.Text) & "%'" & " And [Customer] Like '%" & Sql_Text(Customer.Text) & "%'" & " And [NumInv] Like '%" & Sql_Text(NumInv.Text) & "%'" & " And [TPay] Like '%" & Sql_Text(TPay.Text) & "%' And [CodeInv] = 8" & SSP(10)

        ' Users lacking right 107 see only unsent invoices, and users lacking right 108 see only
        ' sent ones. SQL Server compares against quoted 'True'/'False', while the other engines
        ' take bare booleans.
        If Users_CheckL(107) = False And DatabaseType = DBType.SqlServer Then S1 = S1 & " And [Send] = 'False'"
        If Users_CheckL(107) = False And DatabaseType <> DBType.SqlServer Then S1 = S1 & " And [Send] = False"
        If Users_CheckL(108) = False And DatabaseType = DBType.SqlServer Then S1 = S1 & " And [Send] = 'True'"
        If Users_CheckL(108) = False And DatabaseType <> DBType.SqlServer Then S1 = S1 & " And [Send] = True"

        ' Each ticked box adds one more condition. Ticking both boxes of a pair, such as 1 and 2
        ' on [Send], adds two conditions that no row can meet together.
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

        ' When Is_SP is False, the clause also requires [Number] = 0.
        If Is_SP = False Then S1 = S1 & " And [Number] = 0"

        ' The clause is built with square-bracket names, so on MySQL it goes through
        ' Replace_MySql; the MySQL SELECT in Flex_Ref is written without brackets.
        If DatabaseType = DBType.MySQL Then S1 = Replace_MySql(S1)

    End Sub

    ''' <summary>
    ''' Rebuilds the column lists from scratch. Index 0 is seeded with Number, width "0" and empty
    ''' captions to line up with the [Number] column that every grid SELECT puts first.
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

        ' Appends the configured columns after Number. The value 24 is the same one P02 and P08
        ' put into T_NumRec before opening their dialogs.
        Read_Records(STable, Field_List, Caption1_List, Caption2_List, Width_List, 24)

    End Sub

    ''' <summary>
    ''' Loads the column setup, then places the form 20 pixels in from the main window's corner. The
    ''' form is 40 pixels narrower than the main toolbar and 40 pixels shorter than the main window.
    ''' </summary>
    Private Sub Auto_Size()
        On Error Resume Next

        Get_Fields()

        Me.Top = 20 : Me.Left = 20
        Me.Width = FrmMain.ToolStrip1.Width - 40
        Me.Height = FrmMain.Height - 40

        ' The SP check box appears only for users holding right 106.
        CheckBox5.Visible = Users_CheckL(106)

    End Sub

    ''' <summary>
    ''' Resizes by the change in width rather than by absolute values, so repeated resizes add up.
    ''' Example: GroupBox1 is 900 wide and the form becomes 1040, so the group box gets 1000 and Xi
    ''' is 100. The grid and three text boxes then widen by 100, and the controls on the right shift
    ''' 100 to the right.
    ''' </summary>
    Private Sub FrmSAA2_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        On Error Resume Next

        Xi = GroupBox1.Width
        GroupBox1.Width = Me.Width - 40
        Xi = GroupBox1.Width - Xi

        DG.Width = DG.Width + Xi

        Label8.Left = Label8.Left + Xi
        FDate.Left = FDate.Left + Xi
        Label7.Left = Label7.Left + Xi
        TDate.Left = TDate.Left + Xi
        Label2.Left = Label2.Left + Xi
        NumInv.Left = NumInv.Left + Xi
        Label4.Left = Label4.Left + Xi
        SCode.Left = SCode.Left + Xi
        SName.Width = SName.Width + Xi
        Label5.Left = Label5.Left + Xi
        CCode.Left = CCode.Left + Xi
        Customer.Width = Customer.Width + Xi
        Label3.Left = Label3.Left + Xi
        Note.Width = Note.Width + Xi

        SubTotal.Width = SubTotal.Width + Xi

        ' The grid takes the height left after the toolbar, the filter group and the totals strip,
        ' less a 62-pixel margin.
        DG.Height = Me.Height - ToolStrip1.Height - GroupBox1.Height - SubTotal.Height - 62

        ' The five total labels each take a fifth of the strip. The Double result is converted to
        ' an Integer width, so a width of 1003 gives 200.6, which becomes 201.
        TQty.Width = SubTotal.Width / 5
        STotal.Width = SubTotal.Width / 5
        Cash.Width = SubTotal.Width / 5
        Credit.Width = SubTotal.Width / 5
        Balance.Width = SubTotal.Width / 5

    End Sub

    ''' <summary>
    ''' Button P05 follows right 103 in all cases. The row-dependent buttons follow their rights
    ''' only while the grid has rows. P08 is set again after the If, so it follows right 0 even when
    ''' the grid is empty.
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
            P03.Enabled = False
            P04.Enabled = False
            P06.Enabled = False
            P08.Enabled = False
            P09.Enabled = False
            P10.Enabled = False
            P11.Enabled = False
            P13.Enabled = False

        End If
        P08.Enabled = Users_CheckL(0)
    End Sub

    Private Sub Flex_Ref()
        On Error Resume Next
        ' Calls made during Load, before Is_SP turns True, do nothing.
        If Is_SP = False Then Exit Sub
        Cursor = Cursors.WaitCursor

        Call Reading_Record(SWhere)

        ' The grid is detached and DT emptied before the reload, and DT is bound again once the
        ' reader has filled it.
        DG.DataBindings.Clear()
        DG.DataMember = ""
        DG.ClearSelection()
        DG.DataSource = Nothing
        DT.Clear()

        If DatabaseType = DBType.SqlServer Then

            ' [Number] always comes first, because the handlers read the invoice key from column
            ' 0. Rows sort by date and then NumB.
            GSQLCmd = New SqlCommand("SELECT [Number], " & STable & " FROM Stock_F" & SWhere & TSFilter & " Order By [Date], [NumB]", GSQLConnection)
            GDR = GSQLCmd.ExecuteReader
            ' The reader is closed before this command object is reused for the totals query
            ' below.
            DT.Load(GDR)
            DG.DataSource = DT
            GDR.Close()
            Call S_Enabled()
        ElseIf DatabaseType = DBType.Access Then

            AccessCmd = New OleDbCommand("SELECT [Number], " & STable & " FROM Stock_F" & SWhere & TSFilter & " Order By [Date], [NumB]", AccessConnection)
            AccessDR = AccessCmd.ExecuteReader
            DT.Load(AccessDR)
            DG.DataSource = DT
            AccessDR.Close()
            Call S_Enabled()
        ElseIf DatabaseType = DBType.MySQL Then

            MySQLCmd = New MySql.Data.MySqlClient.MySqlCommand("SELECT Number, " & STable & " FROM Stock_F" & SWhere & TSFilter & " Order By Date, NumB", MySQLConnection)
            MyDR = MySQLCmd.ExecuteReader
            DT.Load(MyDR)
            DG.DataSource = DT
            MyDR.Close()
            Call S_Enabled()
        End If

        ' Applies the widths and captions from the lists to the new columns; column 0 gets width
        ' "0" from Get_Fields.
        Call Flex_Size_Caption(DG, Field_List, Caption2_List, Width_List)

        ' The totals come from one aggregate query. With SolNet 100, SolPay 80 and Payment 50 on a
        ' single invoice, the labels show 100, 50, 30 and 20, each rounded to Users_Digits places.
        If DG.RowCount > 0 Then

            TQty.Text = "عدد الفواتير : " & DG.Rows.Count
            If DatabaseType = DBType.SqlServer Then

                ' Only CommandText changes, so the query runs through the command and connection
                ' the grid load used.
                GSQLCmd.CommandText = "Select Sum([SolNet]) AS STotal, Sum([Payment]) AS Cash, Sum([SolPay] - [Payment]) AS Credit, Sum([SolNet] - [SolPay]) AS Balance From [Stock_F]" & SWhere & TSFilter
                GDR = GSQLCmd.ExecuteReader
                GDR.Read()

                STotal.Text = "إجمالي الفواتير : " & Math.Round(GDR("STotal"), Users_Digits)
                Cash.Text = "المسدد نقدي : " & Math.Round(GDR("Cash"), Users_Digits)
                Credit.Text = "المسدد بنك : " & Math.Round(GDR("Credit"), Users_Digits)
                Balance.Text = "المبلغ المتبقي : " & Math.Round(GDR("Balance"), Users_Digits)

                GDR.Close()
            ElseIf DatabaseType = DBType.Access Then

                AccessCmd.CommandText = "Select Sum([SolNet]) AS STotal, Sum([Payment]) AS Cash, Sum([SolPay] - [Payment]) AS Credit, Sum([SolNet] - [SolPay]) AS Balance From [Stock_F]" & SWhere & TSFilter
                AccessDR = AccessCmd.ExecuteReader
                AccessDR.Read()

                STotal.Text = "إجمالي الفواتير : " & Math.Round(AccessDR("STotal"), Users_Digits)
                Cash.Text = "المسدد نقدي : " & Math.Round(AccessDR("Cash"), Users_Digits)
                Credit.Text = "المسدد بنك : " & Math.Round(AccessDR("Credit"), Users_Digits)
                Balance.Text = "المبلغ المتبقي : " & Math.Round(AccessDR("Balance"), Users_Digits)

                AccessDR.Close()
            ElseIf DatabaseType = DBType.MySQL Then

                MySQLCmd.CommandText = "Select Sum(SolNet) AS STotal, Sum(Payment) AS Cash, Sum(SolPay - Payment) AS Credit, Sum(SolNet - SolPay) AS Balance From Stock_F" & SWhere & TSFilter
                MyDR = MySQLCmd.ExecuteReader
                MyDR.Read()

                STotal.Text = "إجمالي الفواتير : " & Math.Round(MyDR("STotal"), Users_Digits)
                Cash.Text = "المسدد نقدي : " & Math.Round(MyDR("Cash"), Users_Digits)
                Credit.Text = "المسدد بنك : " & Math.Round(MyDR("Credit"), Users_Digits)
                Balance.Text = "المبلغ المتبقي : " & Math.Round(MyDR("Balance"), Users_Digits)

                MyDR.Close()
            End If
        Else

            ' With no rows, no aggregate query runs and the labels are reset directly.
            TQty.Text = "عدد الفواتير : 0"

            STotal.Text = "إجمالي الفواتير : 0"
            Cash.Text = "المسدد نقدي : 0"
            Credit.Text = "المسدد بنك : "
            Balance.Text = "المبلغ المتبقي : "

        End If

        Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Runs for every cell being formatted and reassigns the same two colours, giving alternating
    ''' powder-blue and white rows.
    ''' </summary>
    Private Sub DG_CellFormatting(ByVal sender As Object, _
        ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) _
        Handles DG.CellFormatting

        DG.DefaultCellStyle.BackColor = Color.PowderBlue
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White

    End Sub

    ''' <summary>
    ''' Escape closes the form and F5 reloads with the current filters.
    ''' </summary>
    Private Sub FrmSAA2_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        ElseIf e.KeyCode = Keys.F5 Then
            Call Flex_Ref()
        End If
    End Sub

    Private Sub FrmSAA2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Is_SP stays False while the dates and TPay are set, so their change events do not query.
        ' TPay starts at the user's Users_Kind.
        Is_SP = False
        Call Get_Dates(FDate.Value, TDate.Value, "Stock_F")
        TSFilter = ""
        TPay.Text = Users_Kind
        Call Auto_Size()
        ' Refreshing is enabled only after the sizes and column lists are ready.
        Is_SP = True
        Call Flex_Ref()

    End Sub

    Private Sub FrmSAA2_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        DT.Clear()
    End Sub

    Private Sub P01_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P01.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' T_NumRec = 24 is set before the filter dialog opens. The filter is kept only when the dialog
    ''' sets PassGo, and SFilter then becomes TSFilter.
    ''' </summary>
    Private Sub P02_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P02.Click
        T_NumRec = 24
        FrmFilterA.ShowDialog(Me)
        If PassGo = True Then
            TSFilter = SFilter
            Call Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' Deletes every selected invoice. The user is asked to confirm only when Users_Check(1) is
    ''' set; otherwise the delete goes ahead. T_NumRec first holds the answer and is then reused for
    ''' each invoice number.
    ''' </summary>
    Private Sub P03_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P03.Click
        On Error Resume Next
        If Users_Check(1) = True Then
            T_NumRec = MsgBox(LMessage(6), MsgBoxStyle.YesNo + MsgBoxStyle.Critical, STitle)
        Else
            T_NumRec = vbYes
        End If
        If T_NumRec = vbYes Then
            Cursor = Cursors.WaitCursor

            Call Open_Net()

            Dim DRow As DataGridViewRow
            ' Err is cleared for each row so the checks below reflect only this invoice. The key
            ' comes from column 0, and NumRec from the Stock_F row gives the linked ACC_D number
            ' in tNumInv.
            For Each DRow In DG.SelectedRows

                Err.Clear() : T_NumRec = DG.Item(0, DRow.Index).Value
                Call Read_To_DataSet("SELECT * FROM [Stock_F] Where [Number] = " & T_NumRec, "Stock_F", DS)
                tNumInv = DS.Tables("Stock_F").Rows(0).Item("NumRec").ToString : If Err.Number <> 0 Then Exit For
                ' When the CPay test passes and the user lacks right 110, this invoice is left in
                ' place with a message and the loop moves on.
                If Val(DS.Tables("Stock_F").Rows(0).Item("CPay").ToString) = True And Users_CheckL(110) = False Then
                    MsgBox("لا تستطيع حذف الفاتورة لأنها مصدّرة", MsgBoxStyle.Exclamation, STitle)
                    DS.Clear()
                    Continue For
                End If

                ' Balances are reversed first, while the invoice rows still exist. Then come ACC_D
                ' by tNumInv, Stock_F and Stock_I by number, Stock_J by NumInv, Stock_D lines
                ' matched on UPrice = tNumInv, and finally the vouchers. The first error ends the
                ' whole loop.
                RemoveItemsAndAccountsBalance(T_NumRec, tNumInv, 0, 0) : If Err.Number <> 0 Then Exit For
                Data_Delete("ACC_D", " Where [Number] = " & tNumInv) : If Err.Number <> 0 Then Exit For
                Data_Delete("Stock_F", " Where [Number] = " & T_NumRec) : If Err.Number <> 0 Then Exit For
                Data_Delete("Stock_I", " Where [Number] = " & T_NumRec) : If Err.Number <> 0 Then Exit For
                Data_Delete("Stock_J", " Where [NumInv] = " & T_NumRec) : If Err.Number <> 0 Then Exit For
                Data_Delete("Stock_D", " Where [NumInv] = 0 And [CodeA] = '' And [UPrice] = " & tNumInv) : If Err.Number <> 0 Then Exit For

                Call RemoveVouchersBalance(T_NumRec) : If Err.Number <> 0 Then Exit For
                DS.Clear()
                Application.DoEvents()

                ' Removes the deleted invoice from the bound view, so the grid updates without
                ' another query.
                DT.DefaultView.Delete(DRow.Index)

            Next
            If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Critical, STitle) : DS.Clear()

            Cursor = Cursors.Default
            Call S_Enabled()
            Call Close_Net()
            ' Totals are recomputed with the saved SWhere and TSFilter, using the same queries as
            ' Flex_Ref.
            If DG.RowCount > 0 Then

                TQty.Text = "عدد الفواتير : " & DG.Rows.Count
                If DatabaseType = DBType.SqlServer Then

                    GSQLCmd.CommandText = "Select Sum([SolNet]) AS STotal, Sum([Payment]) AS Cash, Sum([SolPay] - [Payment]) AS Credit, Sum([SolNet] - [SolPay]) AS Balance From [Stock_F]" & SWhere & TSFilter
                    GDR = GSQLCmd.ExecuteReader
                    GDR.Read()

                    STotal.Text = "إجمالي الفواتير : " & Math.Round(GDR("STotal"), Users_Digits)
                    Cash.Text = "المسدد نقدي : " & Math.Round(GDR("Cash"), Users_Digits)
                    Credit.Text = "المسدد بنك : " & Math.Round(GDR("Credit"), Users_Digits)
                    Balance.Text = "المبلغ المتبقي : " & Math.Round(GDR("Balance"), Users_Digits)

                    GDR.Close()
                ElseIf DatabaseType = DBType.Access Then

                    AccessCmd.CommandText = "Select Sum([SolNet]) AS STotal, Sum([Payment]) AS Cash, Sum([SolPay] - [Payment]) AS Credit, Sum([SolNet] - [SolPay]) AS Balance From [Stock_F]" & SWhere & TSFilter
                    AccessDR = AccessCmd.ExecuteReader
                    AccessDR.Read()

                    STotal.Text = "إجمالي الفواتير : " & Math.Round(AccessDR("STotal"), Users_Digits)
                    Cash.Text = "المسدد نقدي : " & Math.Round(AccessDR("Cash"), Users_Digits)
                    Credit.Text = "المسدد بنك : " & Math.Round(AccessDR("Credit"), Users_Digits)
                    Balance.Text = "المبلغ المتبقي : " & Math.Round(AccessDR("Balance"), Users_Digits)

                    AccessDR.Close()
                ElseIf DatabaseType = DBType.MySQL Then

                    MySQLCmd.CommandText = "Select Sum(SolNet) AS STotal, Sum(Payment) AS Cash, Sum(SolPay - Payment) AS Credit, Sum(SolNet - SolPay) AS Balance From Stock_F" & SWhere & TSFilter
                    MyDR = MySQLCmd.ExecuteReader
                    MyDR.Read()

                    STotal.Text = "إجمالي الفواتير : " & Math.Round(MyDR("STotal"), Users_Digits)
                    Cash.Text = "المسدد نقدي : " & Math.Round(MyDR("Cash"), Users_Digits)
                    Credit.Text = "المسدد بنك : " & Math.Round(MyDR("Credit"), Users_Digits)
                    Balance.Text = "المبلغ المتبقي : " & Math.Round(MyDR("Balance"), Users_Digits)

                    MyDR.Close()
                End If
            Else

                TQty.Text = "عدد الفواتير : 0"

                STotal.Text = "إجمالي الفواتير : 0"
                Cash.Text = "المسدد نقدي : 0"
                Credit.Text = "المسدد بنك : "
                Balance.Text = "المبلغ المتبقي : "

            End If
        End If

    End Sub

    ''' <summary>
    ''' Opens the current invoice for editing; a double-click on the grid runs this too.
    ''' New_Edit(18) copies P04's enabled state into the editor. Users_EmpChk(100) picks which
    ''' editor form opens, and Users_Check(10) chooses a modeless or modal window. A modeless Show
    ''' returns at once, so Is_Save(18) is still False at the check below and the grid does not
    ''' refresh from here.
    ''' </summary>
    Private Sub P04_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P04.Click, DG.MouseDoubleClick
        On Error Resume Next
        If DG.RowCount = 0 Then Exit Sub
        Is_Save(18) = False
        tNoInv = "نقاط البيع"
        DG.Focus()

        New_Edit(18) = P04.Enabled
        tTPay = TPay.Text
        T_NumRec = Val(DG.Item(0, DG.CurrentRow.Index).Value)
        If Users_EmpChk(100) = False Then
            Dim F As New FrmSNA21

            If Users_Check(10) = True Then
                F.Show(Me)
            Else
                F.ShowDialog(Me)
            End If
        Else
            Dim F As New FrmSNA22

            If Users_Check(10) = True Then
                F.Show(Me)
            Else
                F.ShowDialog(Me)
            End If
        End If
        If Is_Save(18) = True Then Call Flex_Ref()

    End Sub

    ''' <summary>
    ''' Opens an empty editor for a new invoice, marked by T_NumRec = 0 and New_Edit(18) = True. The
    ''' grid refreshes only if a modal editor set Is_Save(18).
    ''' </summary>
    Private Sub P05_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P05.Click
        On Error Resume Next
        tTPay = TPay.Text
        New_Edit(18) = True
        T_NumRec = 0
        Is_Save(18) = False
        tNoInv = "نقاط البيع"

        If Users_EmpChk(100) = False Then
            Dim F As New FrmSNA21

            If Users_Check(10) = True Then
                F.Show(Me)
            Else
                F.ShowDialog(Me)
            End If
        Else
            Dim F As New FrmSNA22

            If Users_Check(10) = True Then
                F.Show(Me)
            Else
                F.ShowDialog(Me)
            End If
        End If
        If Is_Save(18) = True Then Call Flex_Ref()

    End Sub

    ''' <summary>
    ''' Prints the grid with a fixed header and a footer made from the five total labels.
    ''' </summary>
    Private Sub P06_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P06.Click
        Header = "* قائمة فواتير نقاط البيع *"
        Footer = TQty.Text & "    " & STotal.Text & "    " & Cash.Text & "    " & Credit.Text & "    " & Balance.Text
        Call Print_DataGridView(DG)
    End Sub

    ''' <summary>
    ''' Resets the date range through Get_Dates and reloads.
    ''' </summary>
    Private Sub P07_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P07.Click
        Call Get_Dates(FDate.Value, TDate.Value, "Stock_F")
        Call Flex_Ref()
    End Sub

    ''' <summary>
    ''' After the column dialog accepts, the lists are rebuilt before the reload so the captions
    ''' match the new column set.
    ''' </summary>
    Private Sub P08_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P08.Click
        T_NumRec = 24
        FrmFixedA.ShowDialog(Me)
        If PassGo = True Then
            Call Get_Fields()
            Call Flex_Ref()
        End If
    End Sub

    Private Sub P09_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P09.Click
        ExpExcelA.DG = DG
        ExpExcelA.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' Passes the shown date range and kind 8, the same CodeInv value this list filters on, to the
    ''' collection dialog, then reloads if it reports a change.
    ''' </summary>
    Private Sub P10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P10.Click
        F_Date = FDate.Value
        T_Date = TDate.Value
        FoFo = 8
        FrmCollA.ShowDialog(Me)
        If PassGo = True Then Call Flex_Ref()

    End Sub

    ''' <summary>
    ''' Renumbers every Stock_F invoice with CodeInv 0 or 8 in date and NumB order, ignoring the
    ''' grid's filters. It assigns NumB values 1, 2, 3 and so on, and links or creates the matching
    ''' ACC_D rows.
    ''' </summary>
    Private Sub P11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P11.Click
        On Error Resume Next
        Dim tACC_NumRecA As String = ""
        If MsgBox(LMessage(19), MsgBoxStyle.YesNo + MsgBoxStyle.Question, STitle) = vbYes Then
            Cursor = Cursors.WaitCursor

            Call Open_Net()

            Dim T_ACC_NumBA As Integer = 1
            Call Read_To_DataSet("SELECT * FROM [Stock_F] Where [CodeInv] = 0 Or [CodeInv] = 8 Order By [Date], [NumB]", "Stock_F", DS)

            For J = 0 To DS.Tables("Stock_F").Rows.Count - 1
                Err.Clear()
                ' With Users_Check(4), the number is built from year, part and counter, and the
                ' counter is formatted with tUsers_ACC_T_InvDigit. For example, with year 0, part
                ' "S" and format "000", the seventh row gets "S007"; with no format string it gets
                ' "S7". Without that right, the existing NumInv is kept.
                If Users_Check(4) = True Then
                    If Users_ACC_T_Year <> 0 And tUsers_ACC_T_InvDigit <> "" Then
                        tACC_NumRecA = Users_ACC_T_Year & Users_ACC_T_Part & T_ACC_NumBA.ToString(tUsers_ACC_T_InvDigit)
                    ElseIf Users_ACC_T_Year = 0 And tUsers_ACC_T_InvDigit <> "" Then
                        tACC_NumRecA = Users_ACC_T_Part & T_ACC_NumBA.ToString(tUsers_ACC_T_InvDigit)
                    ElseIf Users_ACC_T_Year <> 0 And tUsers_ACC_T_InvDigit = "" Then
                        tACC_NumRecA = Users_ACC_T_Year & Users_ACC_T_Part & T_ACC_NumBA
                    Else
                        tACC_NumRecA = Users_ACC_T_Part & T_ACC_NumBA
                    End If
                Else
                    tACC_NumRecA = DS.Tables("Stock_F").Rows(J).Item("NumInv").ToString
                End If
                ' Looks up the linked ACC_D row through the invoice's NumRec.
                Call Read_To_DataSet("SELECT * FROM [ACC_D] Where [Number] = " & DS.Tables("Stock_F").Rows(J).Item("NumRec").ToString, "ACC_D", DS)
                If Err.Number <> 0 Then Exit For

                Dim ACC_NumB As Integer
                If DS.Tables("ACC_D").Rows.Count = 0 Then

                    ' When no ACC_D row exists, one is created and filled from the invoice, with
                    ' Code set to CodeInv + 5 (5 or 13). Its new number then goes into tNumInv.
                    Call Read_NumB_ACC_D(DS.Tables("Stock_F").Rows(J).Item("NoInv").ToString, ACC_NumB, TTi)
                    If Err.Number <> 0 Then Exit For

                    tNumInv = Add_Rec_Empty(12, "ACC_D")
                    Data_UpDate("ACC_D", "[NumB] = " & ACC_NumB & ", [NumRec] = '" & Sql_Text(tACC_NumRecA) & "', [Date] = '" & Format(CDate(DS.Tables("Stock_F").Rows(J).Item("Date").ToString), S_Date) & "', [NumInv] = " & DS.Tables("Stock_F").Rows(J).Item("Number").ToString & ", [Code] = " & Val(DS.Tables("Stock_F").Rows(J).Item("CodeInv").ToString) + 5 & ", [NoInv] = '" & Sql_Text(DS.Tables("Stock_F").Rows(J).Item("NoInv").ToString) & "', [NoInvE] = '" & Sql_Text(DS.Tables("Stock_F").Rows(J).Item("NoInvE").ToString) & "', [Money] = '" & Sql_Text(DS.Tables("Stock_F").Rows(J).Item("Money").ToString) & "', [RMoney] = '" & Sql_Text(DS.Tables("Stock_F").Rows(J).Item("RMoney").ToString) & "', [SolM] = " & DS.Tables("Stock_F").Rows(J).Item("SolM").ToString & ", [Note] = '" & Sql_Text(DS.Tables("Stock_F").Rows(J).Item("Note").ToString) & "', [SSend] = '" & Sql_Text(DS.Tables("Stock_F").Rows(J).Item("SSend").ToString) & "', [SSendE] = '" & Sql_Text(DS.Tables("Stock_F").Rows(J).Item("SSendE").ToString) & "', [SP] = " & Change_To_String(DS.Tables("Stock_F").Rows(J).Item("SP").ToString) & ", [Send] = " & Change_To_String(DS.Tables("Stock_F").Rows(J).Item("Send").ToString), " Where [Number] = " & tNumInv)
                Else

                    ' When the ACC_D row exists, its NumRec and Note are updated, along with
                    ' SNumDoc on ACC_E rows that point at this invoice.
                    tNumInv = DS.Tables("Stock_F").Rows(J).Item("NumRec").ToString
                    Data_UpDate("ACC_D", "[NumRec] = '" & Sql_Text(tACC_NumRecA) & "', [Note] = '" & Sql_Text(DS.Tables("Stock_F").Rows(J).Item("Note").ToString) & "'", " Where [Number] = " & tNumInv)
                    Data_UpDate("ACC_E", "[SNumDoc] = '" & Sql_Text(tACC_NumRecA) & "'", " Where [NumDoc] = " & DS.Tables("Stock_F").Rows(J).Item("Number").ToString)
                End If
                If Err.Number <> 0 Then Exit For

                T_NumRec = DS.Tables("Stock_F").Rows(J).Item("Number").ToString
                ' Writes the new sequence, the number text and the ACC_D link back onto the
                ' invoice.
                Data_UpDate("Stock_F", "[NumB] = " & T_ACC_NumBA & ", [NumInv] = '" & Sql_Text(tACC_NumRecA) & "', [NumRec] = " & tNumInv, " Where [Number] = " & T_NumRec)

                ' DS is reused on the next pass, so the ACC_D table is emptied to keep one
                ' invoice's rows out of the next lookup.
                DS.Tables("ACC_D").Clear()
                Application.DoEvents()
                T_ACC_NumBA = T_ACC_NumBA + 1
            Next
            If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Critical, STitle)
            DS.Clear()

            ' The grid reloads before Close_Net runs.
            Call Flex_Ref()

            Call Close_Net()

            Cursor = Cursors.Default

        End If
    End Sub

    ''' <summary>
    ''' Prints with Crystal Reports from Stock_F_G using the same clause and filter as the grid, so
    ''' the report covers the rows shown.
    ''' </summary>
    Private Sub P13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P13.Click
        Call Read_To_DataSet("SELECT * FROM Stock_F_G" & SWhere & TSFilter & " Order By [Date], [NumB]", "Stock_F_G", DS)
        Call Print_Crystal(DS, 74, True)
        DS.Clear()
    End Sub

    ''' <summary>
    ''' Enter in any filter field reloads with the new values.
    ''' </summary>
    Private Sub SName_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SCode.KeyDown, SName.KeyDown, FDate.KeyDown, TDate.KeyDown, Customer.KeyDown, Note.KeyDown, NumInv.KeyDown, CCode.KeyDown, TPay.KeyDown
        If e.KeyCode = Keys.Enter Then Call Flex_Ref()
    End Sub

    ''' <summary>
    ''' Each check box toggle reloads at once.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged, CheckBox2.CheckedChanged, CheckBox3.CheckedChanged, CheckBox4.CheckedChanged, CheckBox5.CheckedChanged
        Call Flex_Ref()
    End Sub

    Private Sub TPay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TPay.SelectedIndexChanged
        Call Flex_Ref()
    End Sub

    ''' <summary>
    ''' Enter opens the current invoice the same way P04 does. SuppressKeyPress keeps the grid's own
    ''' Enter handling from moving to the next row, so the editor opens the row that was current.
    ''' </summary>
    Private Sub DG_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter And DG.RowCount > 0 Then
            e.SuppressKeyPress = True
            New_Edit(18) = P04.Enabled
            tTPay = TPay.Text
            Is_Save(18) = False
            tNoInv = "نقاط البيع"
            T_NumRec = Val(DG.Item(0, DG.CurrentRow.Index).Value)

            If Users_EmpChk(100) = False Then
                Dim F As New FrmSNA21

                If Users_Check(10) = True Then
                    F.Show(Me)
                Else
                    F.ShowDialog(Me)
                End If
            Else
                Dim F As New FrmSNA22

                If Users_Check(10) = True Then
                    F.Show(Me)
                Else
                    F.ShowDialog(Me)
                End If
            End If
            If Is_Save(18) = True Then Call Flex_Ref()
        End If
    End Sub
End Class
