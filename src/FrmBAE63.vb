' Builds and shows a sales report that groups outgoing stock movements by product and customer,
' with optional splits by warehouse, size and colour, and lets the user print or export it. Every
' refresh goes through Flex_Ref. Reading_Record turns the filter controls into a WHERE clause.
' Flex_Ref then builds the grouped SELECT for the active database (SQL Server, Access or MySQL),
' loads the result into one of three DataTables bound to DG, labels and sizes the columns by
' position, and runs a second query over the same text to fill the total labels. SWhere, STable
' and SGroupBy stay in fields so later actions can rerun the last query. Load fills the filters
' while Is_SP is False so their change events skip refreshing, then sets Is_SP True and refreshes
' once.
Imports System.Data.Sql
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Data.DataTable
Public Class FrmBAE63
    ''' <summary>
    ''' Xi holds how much GroupBox1's width changed during a resize. YY is a running column index
    ''' used while labelling and sizing the grid after each load.
    ''' </summary>
    Dim Xi, YY As Integer
    ''' <summary>
    ''' One table per grouping option (Option1, Option2, Option3). Only the table for the checked
    ''' option is filled and bound, but all three are cleared on each refresh.
    ''' </summary>
    Dim DT1, DT2, DT3 As New DataTable
    ''' <summary>
    ''' Is_SP gates refreshes raised by the list and combo events. While it is False, Reading_Record
    ''' adds a G_NumCode = 0 filter.
    ''' </summary>
    Dim Ok, Is_SP As Boolean
    ''' <summary>
    ''' Query fragments built by Reading_Record and Flex_Ref. SWhere, STable and SGroupBy are reused
    ''' by P10_Click. S1 and S2 also decide column positions in Flex_Ref and P11_Click.
    ''' </summary>
    Dim SWhere, STable, S3, S4, S1, S2, SGroupBy As String
    Dim Type1, Type2 As String
    ''' <summary>
    ''' Aggregate column expressions, rebuilt on each refresh for the current database and user
    ''' rights.
    ''' </summary>
    Dim SumIn2, SumOut, SolRet, QtyOut1, QtyOut2 As String

    ''' <summary>
    ''' Doubles single quotes so the text can sit inside a quoted SQL literal, e.g. O'Hara becomes
    ''' O''Hara. For MySQL, backslashes are doubled first, so a\b reaches the server as a\\b.
    ''' Percent and underscore are left as typed, so inside the LIKE filters they still act as
    ''' wildcards.
    ''' </summary>
    Private Function SqlText(ByVal S As String) As String
        If DatabaseType = DBType.MySQL Then S = Replace(S, "\", "\\")
        Return Replace(S, "'", "''")
    End Function
    ''' <summary>
    ''' Builds the WHERE clause into SS from the filter controls, joining every condition with AND.
    ''' An empty text box gives LIKE '%%', which matches any non-null value. Flex_Ref calls it with
    ''' the SWhere field.
    ''' </summary>
    Private Sub Reading_Record(ByRef SS As String)
        On Error Resume Next
        Dim i, x As Integer
        ' Both date bounds are inclusive. Access needs # delimiters, while the other two databases
        ' take quoted strings in the R_Date format.
        If DatabaseType = DBType.SqlServer Then
            SS = " Where [Date] Between '" & Format(FDate.Value, R_Date) & "' And '" & Format(TDate.Value, R_Date) & "'"
        ElseIf DatabaseType = DBType.Access Then
            SS = " Where [Date] Between #" & Format(FDate.Value, R_Date) & "# And #" & Format(TDate.Value, R_Date) & "#"
        ElseIf DatabaseType = DBType.MySQL Then
            SS = " Where [Date] Between '" & Format(FDate.Value, R_Date) & "' And '" & Format(TDate.Value, R_Date) & "'"
        End If
        ' Each unchecked entry in List1 or List2 excludes that movement type by its NoInvE text.
        ' Add_List1 adds every type to List2 but leaves it unchecked when the user lacks the
        ' matching right, so such types are excluded while they stay unchecked.
        For i = 0 To List1.Items.Count - 1
            If List1.GetItemChecked(i) = False Then
                SS = SS & " And [NoInvE] <> '" & List1.Items.Item(i) & "'"
            End If
        Next
        For x = 0 To List2.Items.Count - 1
            If List2.GetItemChecked(x) = False Then
                SS = SS & " And [NoInvE] <> '" & List2.Items.Item(x) & "'"
            End If
        Next
        ' Fixed clauses: product name, customer name, salesman, and invoice or order number are
        ' matched as substrings. CodeInv is limited to 0, 2 or 8, and one NoInv value is removed.
        SS = SS & " And Stock_F_G.Name Like '%" & SqlText(SCode.Text) & "%' And G_Name Like '%" & SqlText(CCode.Text) & "%' And Stock_F_G.SalesMan Like '%" & SqlText(SalesMan.Text) & "%' And ([NumInv] Like '%" & SqlText(NumInv.Text) & "%' Or [NumOrder] Like '%" & SqlText(NumInv.Text) & "%') And ([CodeInv] = 0 Or [CodeInv] = 2 Or [CodeInv] = 8) And [NoInv] <> 'إدخال'"
        ' Product code range: either bound may be blank, giving an open-ended range, and both
        ' blank adds no condition. Codes are compared as quoted values.
        If Trim(F_Code.Text) <> "" And Trim(T_Code.Text) = "" Then
            SS = SS & " And G_Code >= '" & SqlText(F_Code.Text) & "'"
        ElseIf Trim(F_Code.Text) = "" And Trim(T_Code.Text) <> "" Then
            SS = SS & " And G_Code <= '" & SqlText(T_Code.Text) & "'"
        ElseIf Trim(F_Code.Text) <> "" And Trim(T_Code.Text) <> "" Then
            SS = SS & " And G_Code >= '" & SqlText(F_Code.Text) & "' And G_Code <= '" & SqlText(T_Code.Text) & "'"
        End If
        ' The Pay filter matches either of the two listed values for the chosen state. Any other
        ' Pay text adds no condition.
        If Pay.Text = "Valid" Then
            SS = SS & " And ([Pay] = 'صالحة' Or [Pay] = 'Valid')"
        ElseIf Pay.Text = "InValid" Then
            SS = SS & " And ([Pay] = 'تالفة' Or [Pay] = 'InValid')"
        End If
        ' Without right 34, rows flagged SP are dropped. SQL Server receives the quoted literal
        ' 'False', while Access and MySQL receive the bare keyword.
        If Users_Check(34) = False And DatabaseType = DBType.SqlServer Then
            SS = SS & " And Stock_F_G.SP = 'False'"
        ElseIf Users_Check(34) = False And DatabaseType <> DBType.SqlServer Then
            SS = SS & " And Stock_F_G.SP = False"
        End If
        If SGroup.Text <> "" Then
            SS = SS & " And Stock_F_G.SGroup = '" & SqlText(SGroup.Text) & "'"
        End If
        If SColor.Text <> "" Then
            SS = SS & " And Stock_F_G.Color = '" & SqlText(SColor.Text) & "'"
        End If
        If Mensure.Text <> "" Then
            SS = SS & " And Stock_F_G.Mensure = '" & SqlText(Mensure.Text) & "'"
        End If
        If SStock.Text <> "" Then
            SS = SS & " And [Stock] = '" & SqlText(SStock.Text) & "'"
        End If
        ' Is_SP is True for every refresh after Load finishes, so this clause applies only to a
        ' refresh that runs before Load sets it.
        If Is_SP = False Then
            SS = SS & " And [G_NumCode] = 0"
        End If
        ' The conversion runs last so it sees the finished clause.
        If DatabaseType = DBType.MySQL Then
            SS = Replace_MySql(SS)
        End If
    End Sub
    ''' <summary>
    ''' Places the form 20 px inside the main window on each side, using the main toolstrip's width
    ''' for the horizontal extent.
    ''' </summary>
    Private Sub Auto_Size()
        On Error Resume Next
        Me.Top = 20
        Me.Left = 20
        Me.Width = FrmMain.ToolStrip1.Width - 40
        Me.Height = FrmMain.Height - 40
    End Sub
    ''' <summary>
    ''' Reflows the layout. Xi is how much GroupBox1 grew (negative if it shrank); right-hand
    ''' controls shift by Xi, while DG, SCode, CCode and SubTotal widen by it. Example: GroupBox1
    ''' going from 960 to 1160 wide gives Xi = 200, so List1 moves 200 px right and DG becomes 200
    ''' px wider.
    ''' </summary>
    Private Sub FrmBAE63_SizeChanged(sender As Object, e As System.EventArgs) Handles Me.SizeChanged
        On Error Resume Next
        Xi = GroupBox1.Width
        GroupBox1.Width = Me.Width - 40
        Xi = GroupBox1.Width - Xi
        DG.Width = DG.Width + Xi
        List1.Left = List1.Left + Xi
        List2.Left = List2.Left + Xi
        Label10.Left = Label10.Left + Xi
        F_Code.Left = F_Code.Left + Xi
        Label13.Left = Label13.Left + Xi
        T_Code.Left = T_Code.Left + Xi
        Label7.Left = Label7.Left + Xi
        Mensure.Left = Mensure.Left + Xi
        Label15.Left = Label15.Left + Xi
        SColor.Left = SColor.Left + Xi
        SCode.Width = SCode.Width + Xi
        CCode.Width = CCode.Width + Xi
        ' SGroup, SStock and Pay take F_Code's width. SStock is right-aligned with CCode, and
        ' Label8 is placed just left of it.
        SGroup.Width = F_Code.Width
        SStock.Width = F_Code.Width
        Pay.Width = F_Code.Width
        SStock.Left = CCode.Right - SStock.Width
        Label8.Left = SStock.Left - 89 - 3
        Option1.Left = Option1.Left + Xi
        Option2.Left = Option2.Left + Xi
        Option3.Left = Option3.Left + Xi
        SubTotal.Width = SubTotal.Width + Xi
        ' DG takes the height left over after the toolstrip, the filter box and the totals strip.
        DG.Height = Me.Height - ToolStrip1.Height - GroupBox1.Height - SubTotal.Height - 62
        ' The four total labels split SubTotal into equal quarters; for a 1000 px strip each gets
        ' 250 px.
        SQtyOut.Width = SubTotal.Width / 4
        SSumCost.Width = SubTotal.Width / 4
        SSumOut.Width = SubTotal.Width / 4
        SSolRet.Width = SubTotal.Width / 4
    End Sub
    ''' <summary>
    ''' Enables the row-dependent buttons by rights only when DG has rows, and disables them all
    ''' otherwise. Total-label visibility follows rights whether or not there are rows. Flex_Ref
    ''' calls this after each load.
    ''' </summary>
    Private Sub S_Enabled()
        On Error Resume Next
        If DG.RowCount > 0 Then
            P08.Enabled = Users_EmpChk(12)
            P04.Enabled = Users_CheckL(12)
            P06.Enabled = Users_CheckL(166)
            P09.Enabled = Users_CheckL(166)
            P10.Enabled = Users_CheckL(166)
            P11.Enabled = Users_CheckL(161)
        Else
            P04.Enabled = False
            P06.Enabled = False
            P08.Enabled = False
            P09.Enabled = False
            P10.Enabled = False
            P11.Enabled = False
        End If
        SQtyOut.Visible = Users_CheckL(16)
        SSumCost.Visible = Users_CheckL(17)
        SSumOut.Visible = Users_CheckL(18)
        SSolRet.Visible = Users_CheckL(0)
    End Sub
    ''' <summary>
    ''' Rebuilds the whole report: filter clause, grouped SELECT, binding, column headers and
    ''' widths, then the totals. The labelling code counts column positions, so the SELECT order in
    ''' STable and the header sequence below must change together.
    ''' </summary>
    Private Sub Flex_Ref()
        On Error Resume Next
        Me.Cursor = Cursors.WaitCursor
        Call Reading_Record(SWhere)
        ' DG is unbound and the tables cleared before reloading, so a different grouping option's
        ' column set replaces the old one instead of mixing with it.
        DG.DataBindings.Clear()
        DG.DataMember = ""
        S1 = ""
        DG.ClearSelection()
        DG.DataSource = Nothing
        S2 = ""
        DT1.Clear()
        DT2.Clear()
        DT3.Clear()
        YY = 0
        ' With Label5 checked, Pay is a grouping key and each Pay value gets its own row.
        ' Unchecked, Max([Pay]) keeps the column but collapses rows to one per group. The Pay
        ' column exists either way, so positions do not shift.
        If Label5.Checked = True Then
            S3 = ", [Pay]"
            S4 = ", [Pay]"
        Else
            S3 = ", Max([Pay]) AS [Pay]"
            S4 = ""
        End If
        ' Option2 adds a warehouse split, and Option3 adds warehouse plus size and colour. With
        ' Option1, S1 and S2 stay empty because they were reset above, so a prior option cannot
        ' leak through.
        If Option2.Checked = True Then
            S1 = ", [Stock]"
        End If
        If Option3.Checked = True Then
            S1 = ", [Stock]"
            S2 = ", Stock_F_G.Mensure, Stock_F_G.Color"
        End If
        ' With right 11, each type column is filled, and its quantity counted, only for rows whose
        ' Type equals that type in Stock_A. Without it, both types show as stored and the second
        ' quantity sums SerialOut instead of QtyOut. Quantities count only rows with QtyIn = 0.
        If Users_Check(11) = True Then
            If DatabaseType = DBType.SqlServer Or DatabaseType = DBType.MySQL Then
                Type1 = ", CASE WHEN Stock_A.Type1 = Stock_F_G.Type THEN Stock_A.Type1 ELSE '' END AS SType1"
                Type2 = ", CASE WHEN Stock_A.Type2 = Stock_F_G.Type THEN Stock_A.Type2 ELSE '' END AS SType2"
                QtyOut1 = ", Round(Sum(CASE WHEN Stock_A.Type1 = Stock_F_G.Type And Stock_F_G.QtyIn = 0 THEN Stock_F_G.QtyOut ELSE 0 END), " & Users_Digits & ") AS SQtyOut1"
                QtyOut2 = ", Round(Sum(CASE WHEN Stock_A.Type2 = Stock_F_G.Type And Stock_F_G.QtyIn = 0 THEN Stock_F_G.QtyOut ELSE 0 END), " & Users_Digits & ") AS SQtyOut2"
                ' Non-aggregated select expressions must appear in GROUP BY. So the CASE
                ' expressions are repeated here verbatim, and the keys follow the same optional
                ' S1, S4 and S2 parts as the select list.
                SGroupBy = " Group By [G_NumCode]" & S1 & ", Stock_F_G.SGroup, [G_Code], [G_Name]" & S4 & S2 & ", CASE WHEN Stock_A.Type1 = Stock_F_G.Type THEN Stock_A.Type1 ELSE '' END, CASE WHEN Stock_A.Type2 = Stock_F_G.Type THEN Stock_A.Type2 ELSE '' END, Stock_F_G.Code, Stock_F_G.Name, [NameE], NumCode"
            ElseIf DatabaseType = DBType.Access Then
                Type1 = ", IIf(Stock_A.Type1 = Stock_F_G.Type, Stock_A.Type1, '') AS SType1"
                Type2 = ", IIf(Stock_A.Type2 = Stock_F_G.Type, Stock_A.Type2, '') AS SType2"
                QtyOut1 = ", Round(Sum(IIf(Stock_A.Type1 = Stock_F_G.Type And Stock_F_G.QtyIn = 0, Stock_F_G.QtyOut, 0)), " & Users_Digits & ") AS SQtyOut1"
                QtyOut2 = ", Round(Sum(IIf(Stock_A.Type2 = Stock_F_G.Type And Stock_F_G.QtyIn = 0, Stock_F_G.QtyOut, 0)), " & Users_Digits & ") AS SQtyOut2"
                ' Access uses IIf where the other databases use CASE.
                SGroupBy = " Group By [G_NumCode]" & S1 & ", Stock_F_G.SGroup, [G_Code], [G_Name]" & S4 & S2 & ", IIf(Stock_A.Type1 = Stock_F_G.Type, Stock_A.Type1, ''), IIf(Stock_A.Type2 = Stock_F_G.Type, Stock_A.Type2, ''), Stock_F_G.Code, Stock_F_G.Name, [NameE], NumCode"
            End If
        Else
            Type1 = ", Stock_A.Type1 AS SType1"
            Type2 = ", Stock_A.Type2 AS SType2"
            If DatabaseType = DBType.SqlServer Or DatabaseType = DBType.MySQL Then
                QtyOut1 = ", Round(Sum(CASE WHEN Stock_F_G.QtyIn = 0 THEN Stock_F_G.QtyOut ELSE 0 END), " & Users_Digits & ") AS SQtyOut1"
                QtyOut2 = ", Round(Sum(CASE WHEN Stock_F_G.QtyIn = 0 THEN Stock_F_G.SerialOut ELSE 0 END), " & Users_Digits & ") AS SQtyOut2"
            ElseIf DatabaseType = DBType.Access Then
                QtyOut1 = ", Round(Sum(IIf(Stock_F_G.QtyIn = 0, Stock_F_G.QtyOut, 0)), " & Users_Digits & ") AS SQtyOut1"
                QtyOut2 = ", Round(Sum(IIf(Stock_F_G.QtyIn = 0, Stock_F_G.SerialOut, 0)), " & Users_Digits & ") AS SQtyOut2"
            End If
            SGroupBy = " Group By [G_NumCode]" & S1 & ", Stock_F_G.SGroup, [G_Code], [G_Name]" & S4 & S2 & ", Stock_A.Type1, Stock_A.Type2, Stock_F_G.Code, Stock_F_G.Name, [NameE], NumCode"
        End If
        ' Right 33 multiplies the money columns by SolM; otherwise they are divided by it. For one
        ' row with QtyIn = 0, GG_Total 100, G_SolRet 30 and SolM 2, multiplying gives SSumOut 200,
        ' SSumIn2 140 and SSolRet 60, while dividing gives 50, 35 and 15. SSolRet sums all
        ' matching rows, including those with a nonzero QtyIn.
        If DatabaseType = DBType.SqlServer Or DatabaseType = DBType.MySQL Then
            If Users_Check(33) = True Then
                SumOut = ", Round(Sum(CASE WHEN Stock_F_G.QtyIn = 0 THEN GG_Total * Stock_F_G.SolM ELSE 0 END), " & Users_Digits & ") AS SSumOut"
                SumIn2 = ", Round(Sum(CASE WHEN Stock_F_G.QtyIn = 0 THEN (GG_Total - G_SolRet) * Stock_F_G.SolM ELSE 0 END), " & Users_Digits & ") AS SSumIn2"
                SolRet = ", Round(Sum(G_SolRet * Stock_F_G.SolM), " & Users_Digits & ") AS SSolRet"
            Else
                SumOut = ", Round(Sum(CASE WHEN Stock_F_G.QtyIn = 0 THEN GG_Total / Stock_F_G.SolM ELSE 0 END), " & Users_Digits & ") AS SSumOut"
                SumIn2 = ", Round(Sum(CASE WHEN Stock_F_G.QtyIn = 0 THEN (GG_Total - G_SolRet) / Stock_F_G.SolM ELSE 0 END), " & Users_Digits & ") AS SSumIn2"
                SolRet = ", Round(Sum(G_SolRet / Stock_F_G.SolM), " & Users_Digits & ") AS SSolRet"
            End If
        ElseIf DatabaseType = DBType.Access Then
            If Users_Check(33) = True Then
                SumOut = ", Round(Sum(IIf(Stock_F_G.QtyIn = 0, GG_Total * Stock_F_G.SolM, 0)), " & Users_Digits & ") AS SSumOut"
                SumIn2 = ", Round(Sum(IIf(Stock_F_G.QtyIn = 0, (GG_Total - G_SolRet) * Stock_F_G.SolM, 0)), " & Users_Digits & ") AS SSumIn2"
                SolRet = ", Round(Sum(G_SolRet * Stock_F_G.SolM), " & Users_Digits & ") AS SSolRet"
            Else
                SumOut = ", Round(Sum(IIf(Stock_F_G.QtyIn = 0, GG_Total / Stock_F_G.SolM, 0)), " & Users_Digits & ") AS SSumOut"
                SumIn2 = ", Round(Sum(IIf(Stock_F_G.QtyIn = 0, (GG_Total - G_SolRet) / Stock_F_G.SolM, 0)), " & Users_Digits & ") AS SSumIn2"
                SolRet = ", Round(Sum(G_SolRet / Stock_F_G.SolM), " & Users_Digits & ") AS SSolRet"
            End If
        End If
        ' This order fixes DG's positions: 0 is G_NumCode, followed by optional Stock, SGroup,
        ' G_Code, G_Name, Pay, optional Mensure and Color, two quantity/type pairs, value, cost,
        ' profit, then Code, Name, NameE and NumCode.
        STable = "[G_NumCode]" & S1 & ", Stock_F_G.SGroup, [G_Code], [G_Name]" & S3 & S2 & QtyOut1 & Type1 & QtyOut2 & Type2 & SumOut & SumIn2 & SolRet & " , Stock_F_G.Code, Stock_F_G.Name, [NameE], NumCode"
        ' Cleared so the Err check after loading reports only a failure from this query, since On
        ' Error Resume Next lets execution carry on past it.
        Err.Clear()
        If DatabaseType = DBType.SqlServer Then
            GSQLCmd = New SqlCommand("SELECT " & STable & " FROM Stock_F_G INNER JOIN Stock_A ON Stock_F_G.G_NumCode = Stock_A.Number" & SWhere & SGroupBy & " Order By Stock_F_G.SGroup, [G_Code], Stock_F_G.Code", GSQLConnection)
            ' Only the table for the checked option is filled and bound.
            If Option1.Checked = True Then
                GDR = GSQLCmd.ExecuteReader
                DT1.Load(GDR)
                DG.DataSource = DT1
            ElseIf Option2.Checked = True Then
                GDR = GSQLCmd.ExecuteReader
                DT2.Load(GDR)
                DG.DataSource = DT2
            Else
                GDR = GSQLCmd.ExecuteReader
                DT3.Load(GDR)
                DG.DataSource = DT3
            End If
            GDR.Close()
            If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Critical)
            Call S_Enabled()
        ElseIf DatabaseType = DBType.Access Then
            AccessCmd = New OleDbCommand("SELECT " & STable & " FROM Stock_F_G INNER JOIN Stock_A ON Stock_F_G.G_NumCode = Stock_A.Number" & SWhere & SGroupBy & " Order By Stock_F_G.SGroup, [G_Code], Stock_F_G.Code", AccessConnection)
            If Option1.Checked = True Then
                AccessDR = AccessCmd.ExecuteReader
                DT1.Load(AccessDR)
                DG.DataSource = DT1
            ElseIf Option2.Checked = True Then
                AccessDR = AccessCmd.ExecuteReader
                DT2.Load(AccessDR)
                DG.DataSource = DT2
            Else
                AccessDR = AccessCmd.ExecuteReader
                DT3.Load(AccessDR)
                DG.DataSource = DT3
            End If
            AccessDR.Close()
            If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Critical)
            Call S_Enabled()
        ElseIf DatabaseType = DBType.MySQL Then
            ' Converted in place, so the totals query below and P10_Click reuse the MySQL form.
            STable = Replace_MySql(STable)
            SGroupBy = Replace_MySql(SGroupBy)
            MySQLCmd = New MySql.Data.MySqlClient.MySqlCommand("SELECT " & STable & " FROM Stock_F_G INNER JOIN Stock_A ON Stock_F_G.G_NumCode = Stock_A.Number" & SWhere & SGroupBy & " Order By Stock_F_G.SGroup, G_Code, Stock_F_G.Code", MySQLConnection)
            If Option1.Checked = True Then
                MyDR = MySQLCmd.ExecuteReader
                DT1.Load(MyDR)
                DG.DataSource = DT1
            ElseIf Option2.Checked = True Then
                MyDR = MySQLCmd.ExecuteReader
                DT2.Load(MyDR)
                DG.DataSource = DT2
            Else
                MyDR = MySQLCmd.ExecuteReader
                DT3.Load(MyDR)
                DG.DataSource = DT3
            End If
            MyDR.Close()
            If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Critical)
            Call S_Enabled()
        End If
        ' Headers are assigned by counting up from column 0, which stays hidden. With both splits,
        ' Customer Name lands on column 16, leaving NameE and NumCode at 17 and 18; with neither
        ' split, Customer Name is column 13.
        If S1 <> "" Then
            YY = YY + 1
            DG.Columns(YY).HeaderText = "Warehouse"
        End If
        YY = YY + 1
        DG.Columns(YY).HeaderText = "Group"
        YY = YY + 1
        DG.Columns(YY).HeaderText = "Product Code"
        YY = YY + 1
        DG.Columns(YY).HeaderText = "Product Name"
        YY = YY + 1
        DG.Columns(YY).HeaderText = "Product Status"
        If S2 <> "" Then
            YY = YY + 1
            DG.Columns(YY).HeaderText = "Size"
            YY = YY + 1
            DG.Columns(YY).HeaderText = "Color"
        End If
        YY = YY + 1
        DG.Columns(YY).HeaderText = "Sales Qty"
        YY = YY + 1
        DG.Columns(YY).HeaderText = "Type"
        YY = YY + 1
        DG.Columns(YY).HeaderText = "Sales Qty"
        YY = YY + 1
        DG.Columns(YY).HeaderText = "Type"
        YY = YY + 1
        DG.Columns(YY).HeaderText = "Sales Value"
        YY = YY + 1
        DG.Columns(YY).HeaderText = "Sales Cost"
        YY = YY + 1
        DG.Columns(YY).HeaderText = "Profit Value"
        YY = YY + 1
        DG.Columns(YY).HeaderText = "Customer Code"
        YY = YY + 1
        DG.Columns(YY).HeaderText = "Customer Name"

        ' Column 0 is G_NumCode, which the open actions read as the record key rather than show.
        DG.Columns(0).Visible = False

        ' A second pass sets widths over the same positions. Product Name and Customer Name fill
        ' the spare width, the Pay column shows only when grouping by Pay, and without right 9 the
        ' second quantity/type pair is hidden.
        YY = 0
        If S1 <> "" Then
            YY = YY + 1
            DG.Columns(YY).Width = 90
        End If
        YY = YY + 1
        DG.Columns(YY).Width = 90
        YY = YY + 1
        DG.Columns(YY).Width = 70
        YY = YY + 1
        DG.Columns(YY).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        YY = YY + 1
        DG.Columns(YY).Width = 65
        DG.Columns(YY).Visible = Label5.Checked
        If S2 <> "" Then
            YY = YY + 1
            DG.Columns(YY).Width = 80
            YY = YY + 1
            DG.Columns(YY).Width = 80
        End If
        YY = YY + 1
        DG.Columns(YY).Width = 70
        YY = YY + 1
        DG.Columns(YY).Width = 55
        If Users_Check(9) = True Then
            YY = YY + 1
            DG.Columns(YY).Width = 70
            YY = YY + 1
            DG.Columns(YY).Width = 55
        Else
            YY = YY + 1
            DG.Columns(YY).Visible = False
            YY = YY + 1
            DG.Columns(YY).Visible = False
        End If
        YY = YY + 1
        DG.Columns(YY).Width = 80
        YY = YY + 1
        DG.Columns(YY).Width = 80
        YY = YY + 1
        DG.Columns(YY).Width = 70
        YY = YY + 1
        DG.Columns(YY).Width = 70
        YY = YY + 1
        DG.Columns(YY).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        ' The trailing NameE and NumCode columns are hidden; P08_Click reads NumCode as the last
        ' column.
        YY = YY + 1
        DG.Columns(YY).Visible = False
        YY = YY + 1
        DG.Columns(YY).Visible = False

        ' Totals start at zero so an empty result shows zeros without running the sum query.
        SQtyOut.Text = "Sales Qty : " & 0
        SSumOut.Text = "Sales Value : " & 0
        SSumCost.Text = "Sales Cost : " & 0
        SSolRet.Text = "Profit Value : " & 0

        ' The totals wrap the same grouped query as a derived table and add up its rows, leaving
        ' out the ORDER BY. SQL Server and MySQL require an alias on a derived table. The second
        ' quantity is appended only when it is nonzero, e.g. "Sales Qty : 12 / 3".
        If DG.RowCount > 0 Then
            If DatabaseType = DBType.SqlServer Then
                GSQLCmd.CommandText = "Select Sum(SQtyOut1) AS SSQtyOut1, Sum(SQtyOut2) AS SSQtyOut2, Sum(SSumIn2) AS SSSumIn2, Sum(SSumOut) AS SSSumOut, Sum(SSolRet) AS SSSolRet From (SELECT " & STable & " FROM Stock_F_G INNER JOIN Stock_A ON Stock_F_G.G_NumCode = Stock_A.Number" & SWhere & SGroupBy & ") AS STable"
                GDR = GSQLCmd.ExecuteReader
                GDR.Read()
                SQtyOut.Text = "Sales Qty : " & Math.Round(GDR("SSQtyOut1"), Users_Digits)
                SSumOut.Text = "Sales Value : " & Math.Round(GDR("SSSumOut"), Users_Digits)
                SSumCost.Text = "Sales Cost : " & Math.Round(GDR("SSSumIn2"), Users_Digits)
                SSolRet.Text = "Profit Value : " & Math.Round(GDR("SSSolRet"), Users_Digits)
                If Math.Round(GDR("SSQtyOut2"), Users_Digits) <> 0 Then
                    SQtyOut.Text = SQtyOut.Text & " / " & Math.Round(GDR("SSQtyOut2"), Users_Digits)
                End If
                GDR.Close()
            ElseIf DatabaseType = DBType.Access Then
                AccessCmd.CommandText = "Select Sum(SQtyOut1) AS SSQtyOut1, Sum(SQtyOut2) AS SSQtyOut2, Sum(SSumIn2) AS SSSumIn2, Sum(SSumOut) AS SSSumOut, Sum(SSolRet) AS SSSolRet From (SELECT " & STable & " FROM Stock_F_G INNER JOIN Stock_A ON Stock_F_G.G_NumCode = Stock_A.Number" & SWhere & SGroupBy & ")"
                AccessDR = AccessCmd.ExecuteReader
                AccessDR.Read()
                SQtyOut.Text = "Sales Qty : " & Math.Round(AccessDR("SSQtyOut1"), Users_Digits)
                SSumOut.Text = "Sales Value : " & Math.Round(AccessDR("SSSumOut"), Users_Digits)
                SSumCost.Text = "Sales Cost : " & Math.Round(AccessDR("SSSumIn2"), Users_Digits)
                SSolRet.Text = "Profit Value : " & Math.Round(AccessDR("SSSolRet"), Users_Digits)
                If Math.Round(AccessDR("SSQtyOut2"), Users_Digits) <> 0 Then
                    SQtyOut.Text = SQtyOut.Text & " / " & Math.Round(AccessDR("SSQtyOut2"), Users_Digits)
                End If
                AccessDR.Close()
            ElseIf DatabaseType = DBType.MySQL Then
                MySQLCmd.CommandText = "Select Sum(SQtyOut1) AS SSQtyOut1, Sum(SQtyOut2) AS SSQtyOut2, Sum(SSumIn2) AS SSSumIn2, Sum(SSumOut) AS SSSumOut, Sum(SSolRet) AS SSSolRet From (SELECT " & STable & " FROM Stock_F_G INNER JOIN Stock_A ON Stock_F_G.G_NumCode = Stock_A.Number" & SWhere & SGroupBy & ") AS STable"
                MyDR = MySQLCmd.ExecuteReader
                MyDR.Read()
                SQtyOut.Text = "Sales Qty : " & Math.Round(MyDR("SSQtyOut1"), Users_Digits)
                SSumOut.Text = "Sales Value : " & Math.Round(MyDR("SSSumOut"), Users_Digits)
                SSumCost.Text = "Sales Cost : " & Math.Round(MyDR("SSSumIn2"), Users_Digits)
                SSolRet.Text = "Profit Value : " & Math.Round(MyDR("SSSolRet"), Users_Digits)
                If Math.Round(MyDR("SSQtyOut2"), Users_Digits) <> 0 Then
                    SQtyOut.Text = SQtyOut.Text & " / " & Math.Round(MyDR("SSQtyOut2"), Users_Digits)
                End If
                MyDR.Close()
            End If
        End If
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Reassigns the same two colours on every cell-format event, giving alternating violet and
    ''' white rows.
    ''' </summary>
    Private Sub DG_CellFormatting(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        DG.DefaultCellStyle.BackColor = Color.Violet
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub
    ''' <summary>
    ''' Fills both movement-type lists by rights. List1 gets only the permitted types, checked.
    ''' List2 gets every type, checked when permitted and unchecked when not, so Reading_Record
    ''' filters out the unpermitted ones.
    ''' </summary>
    Private Sub Add_List1()
        On Error Resume Next
        List1.Items.Clear()
        List2.Items.Clear()

        If Users_CheckL(61) = True Then
            List1.Items.Add("Sales", True)
            List1.Items.Add("Returned Sales", True)
            List2.Items.Add("Sales", True)
            List2.Items.Add("Returned Sales", True)
        Else
            List2.Items.Add("Sales", False)
            List2.Items.Add("Returned Sales", False)
        End If
        If Users_CheckL(71) = True Then
            List1.Items.Add("Products Out", True)
            List2.Items.Add("Products Out", True)
        Else
            List2.Items.Add("Products Out", False)
        End If
        If Users_EmpChk(31) = True Then
            List1.Items.Add("Returned Out", True)
            List2.Items.Add("Returned Out", True)
        Else
            List2.Items.Add("Returned Out", False)
        End If
        If Users_CheckL(101) = True Then
            List1.Items.Add("POS Cash", True)
            List2.Items.Add("POS Cash", True)
        Else
            List2.Items.Add("POS Cash", False)
        End If
        List1.SelectedIndex = 0
        List2.SelectedIndex = 0
    End Sub
    ''' <summary>
    ''' Escape closes the form and F5 refreshes it.
    ''' </summary>
    Private Sub FrmBAE63_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        ElseIf e.KeyCode = Keys.F5 Then
            Call Flex_Ref()
        End If
    End Sub
    ''' <summary>
    ''' Filters are filled while Is_SP is False so the combo and list change events skip refreshing.
    ''' A single refresh runs once everything is loaded.
    ''' </summary>
    Private Sub FrmBAE63_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Is_SP = False
        Call Get_Dates(FDate.Value, TDate.Value, "Stock_F")
        Call Add_List1()
        Call Read_Text(SalesMan, "Stock_F", "SalesMan")
        Call Read_Text(SColor, "Stock_B", "Color")
        Call Read_Text(Mensure, "Stock_B", "Mensure")
        Call Read_SGroup(SGroup)
        Call Read_Stock(SStock)
        Call Auto_Size()
        Is_SP = True
        Call Flex_Ref()
    End Sub
    ''' <summary>
    ''' Empties the three tables when the form closes.
    ''' </summary>
    Private Sub FrmBAE63_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        DT1.Clear()
        DT2.Clear()
        DT3.Clear()
    End Sub
    Private Sub P01_Click(sender As System.Object, e As System.EventArgs) Handles P01.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Sets the shared globals and opens FrmANE6 for the selected row, taking T_NumRec from hidden
    ''' column 0. Right 10 chooses a modeless window over a modal one.
    ''' </summary>
    Private Sub P04_Click(sender As System.Object, e As System.EventArgs) Handles P04.Click
        On Error Resume Next
        If DG.RowCount = 0 Then Exit Sub
        Dim FRM As New FrmANE6

        DG.Focus()
        Is_Save(3) = False
        New_Edit(3) = P04.Enabled
        GSearch(1) = ""
        T_NumRec = Val(DG.Item(0, DG.CurrentRow.Index).Value)
        If Users_Check(10) = True Then
            FRM.Show(Me)
        Else
            FRM.ShowDialog(Me)
        End If
    End Sub
    ''' <summary>
    ''' Prints DG with a title holding the date range and a footer built from the four total labels
    ''' as currently shown.
    ''' </summary>
    Private Sub P06_Click(sender As System.Object, e As System.EventArgs) Handles P06.Click
        Header = "Products & Customers Statement - From " & FDate.Value & " To " & TDate.Value
        Footer = SQtyOut.Text & "    " & SSumOut.Text & "    " & SSumCost.Text & "    " & SSolRet.Text
        Call ClassPrinterE.Print_DataGridView(DG)
    End Sub
    ''' <summary>
    ''' Reloads the default date range before refreshing.
    ''' </summary>
    Private Sub P07_Click(sender As System.Object, e As System.EventArgs) Handles P07.Click
        Call Get_Dates(FDate.Value, TDate.Value, "Stock_F")
        Call Flex_Ref()
    End Sub
    ''' <summary>
    ''' Takes T_NumRec from the last column, NumCode, and opens FrmANE2. A row whose NumCode is 0 or
    ''' not numeric opens nothing.
    ''' </summary>
    Private Sub P08_Click(sender As System.Object, e As System.EventArgs) Handles P08.Click
        On Error Resume Next
        If DG.RowCount = 0 Then Exit Sub
        Dim FRM As New FrmANE2

        New_Edit(1) = P08.Enabled
        GSearch(2) = ""
        tCodeR = ""
        DG.Focus()
        Is_Save(1) = False
        T_NumRec = Val(DG.Item(DG.ColumnCount - 1, DG.CurrentRow.Index).Value)
        If T_NumRec = 0 Then Exit Sub
        If Users_Check(10) = True Then
            FRM.Show(Me)
        Else
            FRM.ShowDialog(Me)
        End If
    End Sub
    Private Sub P09_Click(sender As System.Object, e As System.EventArgs) Handles P09.Click
        ExpExcelE.DG = DG
        ExpExcelE.ShowDialog(Me)
    End Sub
    ''' <summary>
    ''' Reruns the query text kept from the last refresh, so the report reflects the filters as they
    ''' were at that refresh, not any edited since.
    ''' </summary>
    Private Sub P10_Click(sender As System.Object, e As System.EventArgs) Handles P10.Click
        Dim DS As New DataSet
        Call Read_To_DataSet("SELECT " & STable & " FROM Stock_F_G INNER JOIN Stock_A ON Stock_F_G.G_NumCode = Stock_A.Number" & SWhere & SGroupBy & " Order By Stock_F_G.SGroup, [G_Code], Stock_F_G.Code", "FrmIA63", DS)
        Call ClassReportE.Print_Crystal(DS, 180, True)
        DS.Clear()
    End Sub
    ''' <summary>
    ''' Passes the selected row's product code and group to FrmBAE44, with colour and size cleared.
    ''' When the warehouse column is present, both sit one position further right: with Option1 the
    ''' group is column 1 and the code column 2, with Option2 they are 2 and 3.
    ''' </summary>
    Private Sub P11_Click(sender As System.Object, e As System.EventArgs) Handles P11.Click
        On Error Resume Next
        If DG.RowCount > 0 Then
            Dim FRM As New FrmBAE44

            DG.Focus()
            tColor = ""
            tMensure = ""
            If S1 = "" Then
                tCode = DG.Item(2, DG.CurrentRow.Index).Value
                tGroup = DG.Item(1, DG.CurrentRow.Index).Value
            Else
                tCode = DG.Item(3, DG.CurrentRow.Index).Value
                tGroup = DG.Item(2, DG.CurrentRow.Index).Value
            End If
            If Users_Check(10) = True Then
                FRM.Show(Me)
            Else
                FRM.ShowDialog(Me)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Toggling the Pay grouping refreshes immediately, without the Is_SP gate.
    ''' </summary>
    Private Sub Label5_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles Label5.CheckedChanged
        Call Flex_Ref()
    End Sub
    ''' <summary>
    ''' Changing the grouping option also refreshes without the Is_SP gate, because the column
    ''' layout changes.
    ''' </summary>
    Private Sub Option1_CheckedChanged(sender As Object, e As System.EventArgs) Handles Option1.CheckedChanged, Option2.CheckedChanged, Option3.CheckedChanged
        Call Flex_Ref()
    End Sub
    ''' <summary>
    ''' Gated by Is_SP so filling the lists during Load does not trigger refreshes.
    ''' </summary>
    Private Sub List1_SelectedValueChanged(sender As System.Object, e As System.EventArgs) Handles List1.SelectedValueChanged
        If Is_SP = True Then Call Flex_Ref()
    End Sub
    Private Sub SalesMan_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles SalesMan.SelectedIndexChanged, SColor.SelectedIndexChanged, Mensure.SelectedIndexChanged, SGroup.SelectedIndexChanged, SStock.SelectedIndexChanged, Pay.SelectedIndexChanged
        If Is_SP = True Then Call Flex_Ref()
    End Sub
    ''' <summary>
    ''' Pressing Enter in any filter box refreshes.
    ''' </summary>
    Private Sub SName_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles FDate.KeyDown, TDate.KeyDown, SCode.KeyDown, CCode.KeyDown, NumInv.KeyDown, SalesMan.KeyDown, SColor.KeyDown, Mensure.KeyDown, SGroup.KeyDown, SStock.KeyDown, Pay.KeyDown
        If e.KeyCode = Keys.Enter Then Call Flex_Ref()
    End Sub
    ''' <summary>
    ''' F4 with right 11 opens FrmALE6 seeded with the current code and group. On OK or Yes, column
    ''' 1 of its current row becomes the lower code bound.
    ''' </summary>
    Private Sub F_Code_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles F_Code.KeyDown
        On Error Resume Next
        Dim X As Integer
        If e.KeyCode = Keys.F4 And Users_CheckL(11) = True Then
            Dim FRM As New FrmALE6
            tCode = F_Code.Text
            tName = ""
            tGroup = SGroup.Text
            X = FRM.ShowDialog(Me)
            If X = Windows.Forms.DialogResult.OK Or X = Windows.Forms.DialogResult.Yes Then
                F_Code.Text = FRM.DG.Item(1, FRM.DG.CurrentRow.Index).Value
            End If
        ElseIf e.KeyCode = Keys.Enter Then
            Call Flex_Ref()
        End If
    End Sub
    ''' <summary>
    ''' Works like F_Code_KeyDown but fills the upper code bound.
    ''' </summary>
    Private Sub T_Code_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles T_Code.KeyDown
        On Error Resume Next
        Dim X As Integer
        If e.KeyCode = Keys.F4 And Users_CheckL(11) = True Then
            Dim FRM As New FrmALE6
            tCode = T_Code.Text
            tName = ""
            tGroup = SGroup.Text
            X = FRM.ShowDialog(Me)
            If X = Windows.Forms.DialogResult.OK Or X = Windows.Forms.DialogResult.Yes Then
                T_Code.Text = FRM.DG.Item(1, FRM.DG.CurrentRow.Index).Value
            End If
        ElseIf e.KeyCode = Keys.Enter Then
            Call Flex_Ref()
        End If
    End Sub
    ''' <summary>
    ''' Enter on a row opens FrmANE6 like P04_Click. SuppressKeyPress stops the key from also moving
    ''' DG to the next row.
    ''' </summary>
    Private Sub DG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        If e.KeyCode = Keys.Enter And DG.RowCount > 0 Then
            Dim FRM As New FrmANE6

            e.SuppressKeyPress = True
            GSearch(1) = ""
            New_Edit(3) = P04.Enabled
            Is_Save(3) = False
            T_NumRec = Val(DG.Item(0, DG.CurrentRow.Index).Value)
            If Users_Check(10) = True Then
                FRM.Show(Me)
            Else
                FRM.ShowDialog(Me)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Double-clicking opens the same record that Enter does.
    ''' </summary>
    Private Sub DG_CellDoubleClick(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG.CellDoubleClick
        If DG.RowCount > 0 Then
            Dim FRM As New FrmANE6

            New_Edit(3) = P04.Enabled
            Is_Save(3) = False
            T_NumRec = Val(DG.Item(0, DG.CurrentRow.Index).Value)
            If Users_Check(10) = True Then
                GSearch(1) = ""
                FRM.Show(Me)
            Else
                GSearch(1) = ""
                FRM.ShowDialog(Me)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Only a Shift+left click replaces List1 with the result of Change_CheckedListBox; other
    ''' clicks reach the list unchanged.
    ''' </summary>
    Private Sub List1_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles List1.MouseDown
        MyBase.OnMouseDown(e)
        If e.Button = MouseButtons.Left Then
            If (ModifierKeys And Keys.Shift) <> 0 Then
                List1 = Change_CheckedListBox(List1)
            End If
        End If
    End Sub
End Class
