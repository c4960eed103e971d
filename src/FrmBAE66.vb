' Builds a grouped sales summary from Stock_F_G joined to Stock_A and shows it in the DG grid,
' with totals in the labels below it. Flex_Ref does the work: it calls Reading_Record to build the
' WHERE clause into SWhere, builds the select list in STable and the grouping in SGroupBy from the
' option buttons and permission flags, and runs the query on whichever of SQL Server, Access or
' MySQL DatabaseType names. It then labels and sizes the grid columns by position and runs a
' second aggregate query for the totals. SWhere, STable and SGroupBy stay in fields so P10 can
' re-run the same query for the printed report. Is_SP stays False while Form Load fills the filter
' controls, which keeps the combo and list handlers from refreshing too early.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports MySql.Data.MySqlClient
Public Class FrmBAE66
    ''' <summary>
    ''' Xi is how much GroupBox1 grew in the resize handler. YY is a running column index that
    ''' Flex_Ref uses to walk the grid columns in select-list order.
    ''' </summary>
    Dim Xi As Integer, YY As Integer
    ''' <summary>
    ''' There is one table per grouping option (Option1, Option2, Option3). Flex_Ref clears all
    ''' three but loads and binds only the one for the checked option.
    ''' </summary>
    Dim DT1 As New DataTable
    Dim DT2 As New DataTable
    Dim DT3 As New DataTable
    Dim Ok As Boolean = False
    ''' <summary>
    ''' Stays False until the last steps of Form Load. While it is False, the combo and List1
    ''' handlers skip Flex_Ref, and Reading_Record adds a G_NumCode = 0 condition.
    ''' </summary>
    Dim Is_SP As Boolean = False

    ''' <summary>
    ''' These strings hold query fragments that are kept between calls. S1 adds the Stock column, S2
    ''' adds Mensure and Color, S3 and S4 put Pay in the select list and Group By, and SWhere,
    ''' STable and SGroupBy hold the last query that was built.
    ''' </summary>
    Dim SWhere As String, STable As String, S3 As String, S4 As String, S1 As String
    Dim S2 As String, SGroupBy As String, Type1 As String, Type2 As String, SumIn2 As String, SumOut As String, SolRet As String, QtyOut1 As String, QtyOut2 As String
    ''' <summary>
    ''' Doubles each single quote so the text can sit inside a quoted SQL literal, so a'b becomes
    ''' a''b. For MySQL it also doubles backslashes, because MySQL treats a backslash inside a
    ''' string as an escape.
    ''' </summary>
    Private Function Sql_Text(ByVal S As String) As String
        S = Replace(S, "'", "''")
        If DatabaseType = DBType.MySQL Then S = Replace(S, "\", "\\")
        Return S
    End Function
    ''' <summary>
    ''' Builds the complete WHERE clause and writes it into SS by reference. It starts with an
    ''' inclusive date range formatted with R_Date: SQL Server and MySQL get quoted dates, while
    ''' Access needs # delimiters.
    ''' </summary>
    Private Sub Reading_Record(ByRef SS As String)
        ' Any failing statement is skipped and the next one runs, so an error leaves SS only
        ' partly built instead of raising.
        On Error Resume Next

        Dim K As Integer, I As Integer

        If DatabaseType = DBType.SqlServer Then
            SS = " Where [Date] Between '" & Format(FDate.Value, R_Date) & "' And '" & Format(TDate.Value, R_Date) & "'"
        ElseIf DatabaseType = DBType.Access Then
            SS = " Where [Date] Between #" & Format(FDate.Value, R_Date) & "# And #" & Format(TDate.Value, R_Date) & "#"
        ElseIf DatabaseType = DBType.MySQL Then
            SS = " Where [Date] Between '" & Format(FDate.Value, R_Date) & "' And '" & Format(TDate.Value, R_Date) & "'"
        End If
        ' Each unchecked entry in List1 adds a condition that excludes rows whose NoInvE equals
        ' that entry's text.
        For K = 0 To List1.Items.Count - 1
            If List1.GetItemChecked(K) = False Then
                SS = SS & " And [NoInvE] <> '" & List1.Items(K) & "'"
            End If
        Next

        ' List2 works the same way. A transaction type is therefore kept only if it is checked in
        ' every list that contains it.
        For I = 0 To List2.Items.Count - 1
            If List2.GetItemChecked(I) = False Then
                SS = SS & " And [NoInvE] <> '" & List2.Items(I) & "'"
            End If
        Next

        ' The Like '%text%' filters match any value containing the text, so an empty box matches
        ' every non-null value. The NumInv box is matched against either NumInv or NumOrder. Rows
        ' are limited to CodeInv 0, 2 or 8, and rows whose NoInv equals one fixed value are
        ' dropped.
        SS = SS & " And Stock_F_G.Name Like '%" & Sql_Text(SCode.Text) & "%' And G_Name Like '%" & Sql_Text(CCode.Text) & "%' And Stock_F_G.SalesMan Like '%" & Sql_Text(SalesMan.Text) & "%' And ([NumInv] Like '%" & Sql_Text(NumInv.Text) & "%' Or [NumOrder] Like '%" & Sql_Text(NumInv.Text) & "%') And ([CodeInv] = 0 Or [CodeInv] = 2 Or [CodeInv] = 8) And [NoInv] <> 'إدخال'"

        ' Code range: F_Code alone gives a lower bound, T_Code alone gives an upper bound, both
        ' give an inclusive range, and both empty add no code filter. The bounds are passed as
        ' quoted literals.
        If Trim(F_Code.Text) <> "" And Trim(T_Code.Text) = "" Then
            SS = SS & " And Stock_F_G.Code >= '" & Sql_Text(F_Code.Text) & "'"
        ElseIf Trim(F_Code.Text) = "" And Trim(T_Code.Text) <> "" Then
            SS = SS & " And Stock_F_G.Code <= '" & Sql_Text(T_Code.Text) & "'"
        ElseIf Trim(F_Code.Text) <> "" And Trim(T_Code.Text) <> "" Then
            SS = SS & " And Stock_F_G.Code >= '" & Sql_Text(F_Code.Text) & "' And Stock_F_G.Code <= '" & Sql_Text(T_Code.Text) & "'"
        End If
        ' "Valid" and "InValid" each accept two stored Pay values. Any other Pay text adds no Pay
        ' filter.
        If Pay.Text = "Valid" Then
            SS = SS & " And ([Pay] = 'صالحة' Or [Pay] = 'Valid')"
        ElseIf Pay.Text = "InValid" Then
            SS = SS & " And ([Pay] = 'تالفة' Or [Pay] = 'InValid')"
        End If
        ' Without permission 34, rows with SP set are hidden. SQL Server gets the quoted text
        ' 'False', while Access and MySQL get the bare boolean literal.
        If Users_Check(34) = False And DatabaseType = DBType.SqlServer Then
            SS = SS & " And Stock_F_G.SP = 'False'"
        ElseIf Users_Check(34) = False And DatabaseType <> DBType.SqlServer Then
            SS = SS & " And Stock_F_G.SP = False"
        End If
        ' Unlike the Like filters above, these combo filters are exact matches and are skipped
        ' when the combo is empty.
        If SGroup.Text <> "" Then
            SS = SS & " And Stock_F_G.SGroup = '" & Sql_Text(SGroup.Text) & "'"
        End If
        If SColor.Text <> "" Then
            SS = SS & " And Stock_F_G.Color = '" & Sql_Text(SColor.Text) & "'"
        End If
        If Mensure.Text <> "" Then
            SS = SS & " And Stock_F_G.Mensure = '" & Sql_Text(Mensure.Text) & "'"
        End If
        If SStock.Text <> "" Then
            SS = SS & " And [Stock] = '" & Sql_Text(SStock.Text) & "'"
        End If
        If Is_SP = False Then
            SS = SS & " And [G_NumCode] = 0"
        End If
        ' Replace_MySql runs only after every condition has been appended, so the whole clause
        ' gets the same rewrite for MySQL.
        If DatabaseType = DBType.MySQL Then
            SS = Replace_MySql(SS)
        End If
    End Sub
    ''' <summary>
    ''' Places the form 20 px from the top-left corner and sizes it from the main form's toolstrip
    ''' width and height minus 40. The size change then fires SizeChanged, which lays out the
    ''' controls.
    ''' </summary>
    Private Sub Auto_Size()
        On Error Resume Next
        Me.Top = 20
        Me.Left = 20
        Me.Width = FrmMain.ToolStrip1.Width - 40
        Me.Height = FrmMain.Height - 40
    End Sub
    ''' <summary>
    ''' Xi becomes GroupBox1's change in width. Controls on the right move by Xi, and the grid and
    ''' wide boxes grow by Xi. For example, if the form grows from 1000 to 1200 and GroupBox1 was
    ''' 960, GroupBox1 becomes 1160, Xi is 200, DG widens by 200 and List1 moves 200 px right.
    ''' </summary>
    Private Sub FrmBAE66_SizeChanged(sender As Object, e As System.EventArgs) Handles Me.SizeChanged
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
        ' These three combos copy F_Code's width. SStock is right-aligned to CCode's right edge,
        ' and Label8 sits 92 px (89 + 3) to the left of SStock.
        SGroup.Width = F_Code.Width
        SStock.Width = F_Code.Width
        Pay.Width = F_Code.Width
        SStock.Left = CCode.Right - SStock.Width
        Label8.Left = SStock.Left - 89 - 3

        Option1.Left = Option1.Left + Xi
        Option2.Left = Option2.Left + Xi
        Option3.Left = Option3.Left + Xi

        SubTotal.Width = SubTotal.Width + Xi

        ' The grid fills the form height minus the toolstrip, the group box, the totals bar and a
        ' 62 px margin.
        DG.Height = Me.Height - ToolStrip1.Height - GroupBox1.Height - SubTotal.Height - 62

        ' The four total labels split SubTotal's width equally.
        SQtyOut.Width = SubTotal.Width / 4
        SSumCost.Width = SubTotal.Width / 4
        SSumOut.Width = SubTotal.Width / 4
        SSolRet.Width = SubTotal.Width / 4

    End Sub
    ''' <summary>
    ''' The action buttons need both at least one grid row and the matching permission. The total
    ''' labels' visibility depends only on permissions, whether or not there are rows.
    ''' </summary>
    Private Sub S_Enabled()
        On Error Resume Next
        If DG.RowCount > 0 Then
            P08.Enabled = Users_EmpChk(12)
            P06.Enabled = Users_CheckL(166)
            P09.Enabled = Users_CheckL(166)
            P10.Enabled = Users_CheckL(166)
            P11.Enabled = Users_CheckL(153)
        Else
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
    ''' Main refresh. It rebuilds the query from the current filters, reloads the grid, re-applies
    ''' headers and widths by position and recomputes the totals. Every filter, option and key
    ''' handler on the form calls it.
    ''' </summary>
    Private Sub Flex_Ref()
        On Error Resume Next

        Me.Cursor = Cursors.WaitCursor

        ' SWhere must be built before the query is assembled, because the data query, the totals
        ' query and P10 all reuse it.
        Reading_Record(SWhere)
        ' The grid is unbound before the tables are cleared, so it does not keep showing rows from
        ' the previous load.
        DG.DataBindings.Clear()
        DG.DataMember = ""
        S1 = ""
        DG.ClearSelection()
        DG.DataSource = Nothing

        S2 = ""
        DT1.Clear()
        DT2.Clear()
        DT3.Clear()


        ' Column 0 is NumCode and is hidden, so header labelling starts by incrementing YY to 1.
        YY = 0
        ' When Label5 is checked, Pay is a grouped column and each group splits by Pay value.
        ' Otherwise Max(Pay) is selected, one row per group remains, and the column is hidden
        ' further down.
        If Label5.Checked = True Then
            S3 = ", [Pay]"
            S4 = ", [Pay]"
        Else
            S3 = ", Max([Pay]) AS [Pay]"
            S4 = ""
        End If

        ' Option1 groups by code and name only, Option2 also groups by Stock, and Option3 adds
        ' Stock, Mensure and Color. S1 and S2 control both the SQL and the later column positions.
        If Option2.Checked = True Then
            S1 = ", [Stock]"
        End If

        If Option3.Checked = True Then
            S1 = ", [Stock]"
            S2 = ", Stock_F_G.Mensure, Stock_F_G.Color"
        End If


        ' With permission 11, SType1 and SType2 show a type only when it equals the row's Type,
        ' and SQtyOut1 and SQtyOut2 sum QtyOut only for those rows. The same CASE or IIf
        ' expressions are repeated in Group By because they are grouped columns.
        If Users_Check(11) = True Then
            If DatabaseType = DBType.SqlServer Or DatabaseType = DBType.MySQL Then

                Type1 = ", CASE WHEN Stock_A.Type1 = Stock_F_G.Type THEN Stock_A.Type1 ELSE '' END AS SType1"
                Type2 = ", CASE WHEN Stock_A.Type2 = Stock_F_G.Type THEN Stock_A.Type2 ELSE '' END AS SType2"

                QtyOut1 = ", Round(Sum(CASE WHEN Stock_A.Type1 = Stock_F_G.Type And Stock_F_G.QtyIn = 0 THEN Stock_F_G.QtyOut ELSE 0 END), " & Users_Digits & ") AS SQtyOut1"
                QtyOut2 = ", Round(Sum(CASE WHEN Stock_A.Type2 = Stock_F_G.Type And Stock_F_G.QtyIn = 0 THEN Stock_F_G.QtyOut ELSE 0 END), " & Users_Digits & ") AS SQtyOut2"
                SGroupBy = " Group By NumCode, Stock_F_G.Code, Stock_F_G.Name" & S1 & ", Stock_F_G.SGroup" & S4 & S2 & ", CASE WHEN Stock_A.Type1 = Stock_F_G.Type THEN Stock_A.Type1 ELSE '' END, CASE WHEN Stock_A.Type2 = Stock_F_G.Type THEN Stock_A.Type2 ELSE '' END"
            ElseIf DatabaseType = DBType.Access Then

                Type1 = ", IIf(Stock_A.Type1 = Stock_F_G.Type, Stock_A.Type1, '') AS SType1"
                Type2 = ", IIf(Stock_A.Type2 = Stock_F_G.Type, Stock_A.Type2, '') AS SType2"

                QtyOut1 = ", Round(Sum(IIf(Stock_A.Type1 = Stock_F_G.Type And Stock_F_G.QtyIn = 0, Stock_F_G.QtyOut, 0)), " & Users_Digits & ") AS SQtyOut1"
                QtyOut2 = ", Round(Sum(IIf(Stock_A.Type2 = Stock_F_G.Type And Stock_F_G.QtyIn = 0, Stock_F_G.QtyOut, 0)), " & Users_Digits & ") AS SQtyOut2"
                SGroupBy = " Group By NumCode, Stock_F_G.Code, Stock_F_G.Name" & S1 & ", Stock_F_G.SGroup" & S4 & S2 & ", IIf(Stock_A.Type1 = Stock_F_G.Type, Stock_A.Type1, ''), IIf(Stock_A.Type2 = Stock_F_G.Type, Stock_A.Type2, '')"
            End If
        Else

            ' Without permission 11, the type names come straight from Stock_A. SQtyOut2 sums
            ' SerialOut rather than QtyOut, and in both cases only rows with QtyIn = 0 count.
            Type1 = ", Stock_A.Type1 AS SType1"
            Type2 = ", Stock_A.Type2 AS SType2"

            If DatabaseType = DBType.SqlServer Or DatabaseType = DBType.MySQL Then
                QtyOut1 = ", Round(Sum(CASE WHEN Stock_F_G.QtyIn = 0 THEN Stock_F_G.QtyOut ELSE 0 END), " & Users_Digits & ") AS SQtyOut1"
                QtyOut2 = ", Round(Sum(CASE WHEN Stock_F_G.QtyIn = 0 THEN Stock_F_G.SerialOut ELSE 0 END), " & Users_Digits & ") AS SQtyOut2"

            ElseIf DatabaseType = DBType.Access Then
                QtyOut1 = ", Round(Sum(IIf(Stock_F_G.QtyIn = 0, Stock_F_G.QtyOut, 0)), " & Users_Digits & ") AS SQtyOut1"
                QtyOut2 = ", Round(Sum(IIf(Stock_F_G.QtyIn = 0, Stock_F_G.SerialOut, 0)), " & Users_Digits & ") AS SQtyOut2"
            End If

            SGroupBy = " Group By NumCode, Stock_F_G.Code, Stock_F_G.Name" & S1 & ", Stock_F_G.SGroup" & S4 & S2 & ", Stock_A.Type1, Stock_A.Type2"
        End If


        ' Permission 33 decides whether GG_Total and G_SolRet are multiplied or divided by SolM.
        ' For example, with GG_Total 100, G_SolRet 30 and SolM 2, multiplying gives SSumOut 200,
        ' SSumIn2 140 and SSolRet 60, while dividing gives 50, 35 and 15. SSolRet sums every row,
        ' including rows where QtyIn is not 0.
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

        ' This order fixes the grid column positions: NumCode, Code, Name, optional Stock, SGroup,
        ' Pay, optional Mensure and Color, SQtyOut1, SType1, SQtyOut2, SType2, SSumOut, SSumIn2,
        ' SSolRet. The header and width passes below walk this same order with YY, so they must
        ' change together with it.
        STable = "NumCode , Stock_F_G.Code, Stock_F_G.Name" & S1 & ", Stock_F_G.SGroup" & S3 & S2 & QtyOut1 & Type1 & QtyOut2 & Type2 & SumOut & SumIn2 & SolRet

        ' Clearing Err first means the Err.Number check after the load reports only errors raised
        ' while querying.
        Err.Clear()
        If DatabaseType = DBType.SqlServer Then

            GSQLCmd = New SqlCommand("SELECT " & STable & " FROM Stock_F_G INNER JOIN Stock_A ON Stock_F_G.G_NumCode = Stock_A.Number" & SWhere & SGroupBy & " Order By Stock_F_G.Code, Stock_F_G.SGroup", GSQLConnection)
            ' Only the table for the checked option receives the rows and becomes the grid's data
            ' source.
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
            ' The reader must be closed before the totals query below runs on the same command.
            GDR.Close()
            If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Critical)
            S_Enabled()

        ElseIf DatabaseType = DBType.Access Then

            AccessCmd = New OleDbCommand("SELECT " & STable & " FROM Stock_F_G INNER JOIN Stock_A ON Stock_F_G.G_NumCode = Stock_A.Number" & SWhere & SGroupBy & " Order By Stock_F_G.Code, Stock_F_G.SGroup", AccessConnection)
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
            S_Enabled()

        ElseIf DatabaseType = DBType.MySQL Then

            ' For MySQL, STable and SGroupBy are stored in their rewritten form, so the totals
            ' query and P10 also use the MySQL text.
            STable = Replace_MySql(STable)
            SGroupBy = Replace_MySql(SGroupBy)

            MySQLCmd = New MySqlCommand("SELECT " & STable & " FROM Stock_F_G INNER JOIN Stock_A ON Stock_F_G.G_NumCode = Stock_A.Number" & SWhere & SGroupBy & " Order By Stock_F_G.Code, Stock_F_G.SGroup", MySQLConnection)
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
            S_Enabled()

        End If

        ' The headers follow the STable order. Pay is shown as "Products Status", SSumIn2 as
        ' "Sales Cost" and SSolRet as "Profit Value".
        YY = YY + 1
        DG.Columns(YY).HeaderText = "Customer Code"

        YY = YY + 1
        DG.Columns(YY).HeaderText = "Customer Name"

        If S1 <> "" Then
            YY = YY + 1
            DG.Columns(YY).HeaderText = "Warehouse"
        End If

        YY = YY + 1
        DG.Columns(YY).HeaderText = "Group"

        YY = YY + 1
        DG.Columns(YY).HeaderText = "Products Status"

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

        ' NumCode is hidden but still read from column 0 to open the selected record.
        DG.Columns(0).Visible = False

        ' The second pass restarts at column 1 and sets widths in the same order as the header
        ' pass.
        YY = 0

        YY = YY + 1
        DG.Columns(YY).Width = 70

        YY = YY + 1
        DG.Columns(YY).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        If S1 <> "" Then
            YY = YY + 1
            DG.Columns(YY).Width = 90
        End If

        YY = YY + 1
        DG.Columns(YY).Width = 90


        ' The Pay column is shown only when Pay is grouped. Otherwise it would hold only Max(Pay)
        ' for each group.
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
        ' Without permission 9, the second quantity and type pair is hidden instead of sized.
        If Users_Check(9) Then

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

        ' The totals are reset first, so an empty result shows zeros.
        SQtyOut.Text = "Sales Qty : 0"
        SSumOut.Text = "Sales Value : 0"
        SSumCost.Text = "Sales Cost : 0"
        SSolRet.Text = "Profit Value : 0"

        ' The totals query wraps the same SELECT as a derived table and sums its columns, without
        ' Order By. Access takes the subquery without an alias. The second quantity is appended
        ' only when it is non-zero: 120 and 0 show "Sales Qty : 120", while 120 and 5 show "Sales
        ' Qty : 120 / 5".
        If DG.RowCount > 0 Then

            If DatabaseType = DBType.SqlServer Then
                GSQLCmd.CommandText = "Select Sum(SQtyOut1) AS SSQtyOut1, Sum(SQtyOut2) AS SSQtyOut2, Sum(SSumIn2) AS SSSumIn2, Sum(SSumOut) AS SSSumOut, Sum(SSolRet) AS SSSolRet From (SELECT " & STable & " FROM Stock_F_G INNER JOIN Stock_A ON Stock_F_G.G_NumCode = Stock_A.Number" & SWhere & SGroupBy & ") AS STable"
                GDR = GSQLCmd.ExecuteReader
                GDR.Read()
                SQtyOut.Text = "Sales Qty : " & Math.Round(GDR("SSQtyOut1"), Users_Digits)
                SSumOut.Text = "Sales Value : " & Math.Round(GDR("SSSumOut"), Users_Digits)
                SSumCost.Text = "Sales Cost : " & Math.Round(GDR("SSSumIn2"), Users_Digits)
                SSolRet.Text = "Profit Value : " & Math.Round(GDR("SSSolRet"), Users_Digits)
                If Math.Round(GDR("SSQtyOut2"), Users_Digits) <> 0 Then SQtyOut.Text = SQtyOut.Text & " / " & Math.Round(GDR("SSQtyOut2"), Users_Digits)
                GDR.Close()

            ElseIf DatabaseType = DBType.Access Then
                AccessCmd.CommandText = "Select Sum(SQtyOut1) AS SSQtyOut1, Sum(SQtyOut2) AS SSQtyOut2, Sum(SSumIn2) AS SSSumIn2, Sum(SSumOut) AS SSSumOut, Sum(SSolRet) AS SSSolRet From (SELECT " & STable & " FROM Stock_F_G INNER JOIN Stock_A ON Stock_F_G.G_NumCode = Stock_A.Number" & SWhere & SGroupBy & ")"
                AccessDR = AccessCmd.ExecuteReader
                AccessDR.Read()
                SQtyOut.Text = "Sales Qty : " & Math.Round(AccessDR("SSQtyOut1"), Users_Digits)
                SSumOut.Text = "Sales Value : " & Math.Round(AccessDR("SSSumOut"), Users_Digits)
                SSumCost.Text = "Sales Cost : " & Math.Round(AccessDR("SSSumIn2"), Users_Digits)
                SSolRet.Text = "Profit Value : " & Math.Round(AccessDR("SSSolRet"), Users_Digits)
                If Math.Round(AccessDR("SSQtyOut2"), Users_Digits) <> 0 Then SQtyOut.Text = SQtyOut.Text & " / " & Math.Round(AccessDR("SSQtyOut2"), Users_Digits)
                AccessDR.Close()

            ElseIf DatabaseType = DBType.MySQL Then
                MySQLCmd.CommandText = "Select Sum(SQtyOut1) AS SSQtyOut1, Sum(SQtyOut2) AS SSQtyOut2, Sum(SSumIn2) AS SSSumIn2, Sum(SSumOut) AS SSSumOut, Sum(SSolRet) AS SSSolRet From (SELECT " & STable & " FROM Stock_F_G INNER JOIN Stock_A ON Stock_F_G.G_NumCode = Stock_A.Number" & SWhere & SGroupBy & ") AS STable"
                MyDR = MySQLCmd.ExecuteReader
                MyDR.Read()
                SQtyOut.Text = "Sales Qty : " & Math.Round(MyDR("SSQtyOut1"), Users_Digits)
                SSumOut.Text = "Sales Value : " & Math.Round(MyDR("SSSumOut"), Users_Digits)
                SSumCost.Text = "Sales Cost : " & Math.Round(MyDR("SSSumIn2"), Users_Digits)
                SSolRet.Text = "Profit Value : " & Math.Round(MyDR("SSSolRet"), Users_Digits)
                If Math.Round(MyDR("SSQtyOut2"), Users_Digits) <> 0 Then SQtyOut.Text = SQtyOut.Text & " / " & Math.Round(MyDR("SSQtyOut2"), Users_Digits)
                MyDR.Close()

            End If

        End If

        Me.Cursor = Cursors.Default

    End Sub
    ''' <summary>
    ''' Resets the grid-wide row colours each time any cell is formatted.
    ''' </summary>
    Private Sub DG_CellFormatting(sender As Object, e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        DG.DefaultCellStyle.BackColor = Color.Violet
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub
    ''' <summary>
    ''' List1 gets only the types the user's permissions allow, all checked. List2 gets every type,
    ''' checked only where allowed, so types that are not allowed start out excluded through
    ''' Reading_Record's List2 loop.
    ''' </summary>
    Private Sub Add_List1()
        On Error Resume Next
        List1.Items.Clear()
        List2.Items.Clear()

        If Users_CheckL(61) Then
            List1.Items.Add("Sales", True)
            List1.Items.Add("Returned Sales", True)
            List2.Items.Add("Sales", True)
            List2.Items.Add("Returned Sales", True)
        Else
            List2.Items.Add("Sales", False)
            List2.Items.Add("Returned Sales", False)
        End If

        If Users_CheckL(71) Then
            List1.Items.Add("Products Out", True)
            List2.Items.Add("Products Out", True)
        Else
            List2.Items.Add("Products Out", False)
        End If

        If Users_EmpChk(31) Then
            List1.Items.Add("Returned Out", True)
            List2.Items.Add("Returned Out", True)
        Else
            List2.Items.Add("Returned Out", False)
        End If

        If Users_CheckL(101) Then
            List1.Items.Add("POS Cash", True)
            List2.Items.Add("POS Cash", True)
        Else
            List2.Items.Add("POS Cash", False)
        End If
        ' This runs while Is_SP is False, so selecting the first item does not trigger a refresh.
        ' If List1 is empty, the error is skipped.
        List1.SelectedIndex = 0
        List2.SelectedIndex = 0
    End Sub
    Private Sub FrmBAE66_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        ' Escape closes the form and F5 refreshes the grid.
        If e.KeyCode = Keys.Escape Then Me.Close() Else If e.KeyCode = Keys.F5 Then Call Flex_Ref()

    End Sub
    ''' <summary>
    ''' Is_SP is set to False before the dates, lists and combos are filled, so their change events
    ''' do not query. After Auto_Size it is set to True and one Flex_Ref loads the grid.
    ''' </summary>
    Private Sub FrmBAE66_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load

        Is_SP = False

        Get_Dates(FDate.Value, TDate.Value, "Stock_F")
        Add_List1()

        Read_Text(SalesMan, "Stock_F", "SalesMan")
        Read_Text(SColor, "Stock_B", "Color")
        Read_Text(Mensure, "Stock_B", "Mensure")

        Read_SGroup(SGroup)

        Read_Stock(SStock)

        Auto_Size()
        Is_SP = True
        Call Flex_Ref()
    End Sub
    ''' <summary>
    ''' Empties the three tables when the form closes.
    ''' </summary>
    Private Sub FrmBAE66_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        DT1.Clear()
        DT2.Clear()
        DT3.Clear()
    End Sub

    Private Sub P01_Click(sender As Object, e As System.EventArgs) Handles P01.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Prints the grid with a header showing the date range and a footer built from the current
    ''' total labels.
    ''' </summary>
    Private Sub P06_Click(sender As Object, e As System.EventArgs) Handles P06.Click
        Header = "Customers & Groups Statement - From " & FDate.Value & " To " & TDate.Value
        Footer = SQtyOut.Text & "    " & SSumOut.Text & "    " & SSumCost.Text & "    " & SSolRet.Text
        ClassPrinterE.Print_DataGridView(Me.DG)
    End Sub

    ''' <summary>
    ''' Resets the date range through Get_Dates, then reloads.
    ''' </summary>
    Private Sub P07_Click(sender As Object, e As System.EventArgs) Handles P07.Click
        Get_Dates(FDate.Value, TDate.Value, "Stock_F")
        Flex_Ref()
    End Sub

    ''' <summary>
    ''' Opens FrmANE2 for the NumCode in column 0 of the current row, passed in T_NumRec. The shared
    ''' globals are set before the form is shown, and a NumCode of 0 opens nothing. Permission 10
    ''' opens the form modeless; otherwise it is modal.
    ''' </summary>
    Private Sub P08_Click(sender As Object, e As System.EventArgs) Handles P08.Click
        On Error Resume Next

        If DG.RowCount = 0 Then Exit Sub
        Dim FrmANE2 As New FrmANE2

        New_Edit(1) = P08.Enabled
        GSearch(2) = ""
        tCodeR = ""
        Me.DG.Focus()

        Is_Save(1) = False
        T_NumRec = Val(DG(0, DG.CurrentRow.Index).Value)
        If T_NumRec = 0 Then Exit Sub
        If Users_Check(10) = True Then
            FrmANE2.Show(Me)
        Else
            FrmANE2.ShowDialog(Me)
        End If

    End Sub

    ''' <summary>
    ''' Passes this grid to ExpExcelE and shows that dialog modally.
    ''' </summary>
    Private Sub P09_Click(sender As Object, e As System.EventArgs) Handles P09.Click
        My.Forms.ExpExcelE.DG = DG
        My.Forms.ExpExcelE.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' Re-runs the last query from Flex_Ref, with the same SWhere, STable and SGroupBy plus the
    ''' same ordering, into a DataSet table named "FrmIA63" for report 183.
    ''' </summary>
    Private Sub P10_Click(sender As Object, e As System.EventArgs) Handles P10.Click

        Dim DS As New DataSet
        Read_To_DataSet("SELECT " & STable & " FROM Stock_F_G INNER JOIN Stock_A ON Stock_F_G.G_NumCode = Stock_A.Number" & SWhere & SGroupBy & " Order By Stock_F_G.Code, Stock_F_G.SGroup", "FrmIA63", DS)

        ClassReportE.Print_Crystal(DS, 183, True)
        DS.Clear()

    End Sub

    ''' <summary>
    ''' Passes the Code in column 1 of the current row through tCode and opens FrmIAE2, modeless or
    ''' modal depending on permission 10.
    ''' </summary>
    Private Sub P11_Click(sender As Object, e As System.EventArgs) Handles P11.Click
        On Error Resume Next
        If DG.RowCount > 0 Then
            Dim FrmIAE2 As New FrmIAE2

            Me.DG.Focus()

            tCode = DG(1, DG.CurrentRow.Index).Value
            If Users_Check(10) = True Then
                FrmIAE2.Show(Me)
            Else
                FrmIAE2.ShowDialog(Me)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Switching Pay grouping rebuilds the query, because S3 and S4 and the Pay column's visibility
    ''' depend on it.
    ''' </summary>
    Private Sub Label5_CheckedChanged(sender As Object, e As System.EventArgs) Handles Label5.CheckedChanged
        Call Flex_Ref()
    End Sub

    ''' <summary>
    ''' Switching between radio buttons raises CheckedChanged on both the old and the new button, so
    ''' one switch runs Flex_Ref twice.
    ''' </summary>
    Private Sub Option1_CheckedChanged(sender As Object, e As System.EventArgs) Handles Option1.CheckedChanged, Option2.CheckedChanged, Option3.CheckedChanged
        Call Flex_Ref()
    End Sub

    ''' <summary>
    ''' Ignored until Form Load sets Is_SP to True.
    ''' </summary>
    Private Sub List1_SelectedValueChanged(sender As Object, e As System.EventArgs) Handles List1.SelectedValueChanged
        If Is_SP = True Then Call Flex_Ref()
    End Sub

    Private Sub SalesMan_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles SalesMan.SelectedIndexChanged, SColor.SelectedIndexChanged, Mensure.SelectedIndexChanged, SGroup.SelectedIndexChanged, SStock.SelectedIndexChanged, Pay.SelectedIndexChanged
        If Is_SP = True Then Call Flex_Ref()
    End Sub

    ''' <summary>
    ''' Enter in any filter box or combo runs the query.
    ''' </summary>
    Private Sub SName_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles FDate.KeyDown, TDate.KeyDown, SCode.KeyDown, CCode.KeyDown, SalesMan.KeyDown, NumInv.KeyDown, SColor.KeyDown, Mensure.KeyDown, SGroup.KeyDown, SStock.KeyDown, Pay.KeyDown
        If e.KeyCode = Keys.Enter Then Call Flex_Ref()
    End Sub

    ''' <summary>
    ''' F4 with permission 1 opens the FrmALE2 picker seeded with the current text. On OK or Yes it
    ''' copies column 1 of the picker's current row into F_Code without refreshing. Otherwise Enter
    ''' refreshes.
    ''' </summary>
    Private Sub F_Code_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles F_Code.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.F4 And Users_CheckL(1) Then
            Dim FrmALE2 As New FrmALE2

            tCode = F_Code.Text
            tName = ""
            Select Case FrmALE2.ShowDialog(Me)
                Case Windows.Forms.DialogResult.OK, Windows.Forms.DialogResult.Yes
                    F_Code.Text = FrmALE2.DG(1, FrmALE2.DG.CurrentRow.Index).Value
            End Select
        Else
            If e.KeyCode = Keys.Enter Then Call Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' Works the same way as F_Code_KeyDown but fills the upper bound of the code range.
    ''' </summary>
    Private Sub T_Code_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles T_Code.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.F4 And Users_CheckL(1) Then
            Dim FrmALE2 As New FrmALE2

            tCode = T_Code.Text
            tName = ""
            Select Case FrmALE2.ShowDialog(Me)
                Case Windows.Forms.DialogResult.OK, Windows.Forms.DialogResult.Yes
                    T_Code.Text = FrmALE2.DG(1, FrmALE2.DG.CurrentRow.Index).Value
            End Select
        Else
            If e.KeyCode = Keys.Enter Then Call Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' Enter opens the current row the same way as P08. SuppressKeyPress marks the key as handled.
    ''' </summary>
    Private Sub DG_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown

        If e.KeyCode = Keys.Enter And DG.RowCount > 0 Then
            Dim FrmANE2 As New FrmANE2

            e.SuppressKeyPress = True

            GSearch(2) = ""
            Is_Save(1) = False
            New_Edit(1) = P08.Enabled
            tCodeR = ""
            T_NumRec = Val(DG(0, DG.CurrentRow.Index).Value)

            If T_NumRec = 0 Then Exit Sub

            If Users_Check(10) = True Then
                FrmANE2.Show(Me)
            Else
                FrmANE2.ShowDialog(Me)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Double-clicking any cell opens the current row's record, using the same steps as Enter.
    ''' </summary>
    Private Sub DG_CellDoubleClick(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG.CellDoubleClick
        If DG.RowCount > 0 Then
            Dim FrmANE2 As New FrmANE2
            GSearch(2) = ""
            Is_Save(1) = False
            New_Edit(1) = P08.Enabled
            tCodeR = ""
            T_NumRec = Val(DG(0, DG.CurrentRow.Index).Value)

            If T_NumRec = 0 Then Exit Sub

            If Users_Check(10) = True Then
                FrmANE2.Show(Me)
            Else
                FrmANE2.ShowDialog(Me)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shift with a left click replaces List1 with the list returned by Change_CheckedListBox.
    ''' </summary>
    Private Sub List1_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles List1.MouseDown
        MyBase.OnMouseDown(e)
        If e.Button = Windows.Forms.MouseButtons.Left Then
            If (Control.ModifierKeys And Keys.Shift) <> 0 Then
                List1 = Change_CheckedListBox(List1)
            End If
        End If
    End Sub

End Class
