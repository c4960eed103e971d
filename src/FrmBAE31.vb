' Builds a grouped sales report per salesman and date on SQL Server, Access or MySQL, shows it,
' totals it and works out a commission figure. The filter controls feed Reading_Record, which
' writes the WHERE clause into SWhere. Flex_Ref then assembles the SELECT list and GROUP BY from
' the options and the Users_Check results, runs the query through the provider chosen by
' DatabaseType, binds DT1 or DT2, and sets headers, widths and visibility by column position. A
' second query sums the grouped rows for the summary labels. The cascading employee filters and
' most selection handlers share the Is_SP flag, so that refilling one list does not start a
' refresh before the whole cascade is done.
Imports MySql.Data.MySqlClient
Imports System.Data.OleDb
Imports System.Data.SqlClient

Public Class FrmBAE31
    ''' <summary>
    ''' Xi holds the width change during a resize. YY is the running column index that Flex_Ref
    ''' steps through while it labels and sizes columns in query order.
    ''' </summary>
    Dim Xi As Integer, YY As Integer
    ''' <summary>
    ''' DT1 receives the result when Option1 is checked and DT2 when Option2 is checked. Both are
    ''' emptied at the start of every Flex_Ref and again when the form closes.
    ''' </summary>
    Dim DT1 As New DataTable, DT2 As New DataTable
    ''' <summary>
    ''' Sales and Paid hold the unrounded SSumOut and SSumPaid totals from the totals query; the
    ''' commission step compares one of them with the target value.
    ''' </summary>
    Dim Sales As Double
    Dim Paid As Double
    Dim Ok As Boolean = False
    ''' <summary>
    ''' While this is False, Reading_Record adds Stock_F_G.Number = 0 and the gated selection
    ''' handlers skip refreshing. The employee cascade handlers set it False while they rebuild
    ''' lists.
    ''' </summary>
    Dim Is_SP As Boolean = False
    ''' <summary>
    ''' NumCode, G_NumCode, NumGroup and NCode are column indexes that Flex_Ref records during its
    ''' width pass. Each is set only when its column is present and otherwise keeps its older value,
    ''' so S_Enabled keeps the buttons that read them disabled in those layouts.
    ''' </summary>
    Dim NumCode As Integer
    Dim G_NumCode As Integer
    Dim NumGroup As Integer
    Dim NCode As Integer

    ''' <summary>
    ''' SWhere, STable and SGroupBy keep the last built WHERE clause, SELECT list and GROUP BY, so
    ''' the totals query and P10 can rerun the same query that is on screen.
    ''' </summary>
    Dim SWhere As String
    Dim STable As String
    ''' <summary>
    ''' The Qty, Sum, Type and IsPaid strings are SELECT-list fragments. Each starts with a comma
    ''' and is rebuilt on every refresh for the current database and checks.
    ''' </summary>
    Dim QtyROut1 As String
    Dim QtyROut2 As String
    Dim S3 As String
    Dim S4 As String
    Dim IsPaid As String
    Dim SumPaid As String
    Dim SumOut As String
    Dim SolRet As String
    Dim QtyOut1 As String
    Dim QtyOut2 As String
    ''' <summary>
    ''' S1 adds the group and product columns (Option2), S3 adds the customer grouping keys
    ''' (Label1), and S2 adds the customer columns, either plain or wrapped in Max().
    ''' </summary>
    Dim S1 As String
    Dim S2 As String
    Dim SGroupBy As String

    Dim Type1 As String
    Dim Type2 As String
    Dim QtyEOut1 As String
    Dim QtyEOut2 As String

    ''' <summary>
    ''' Doubles each single quote so that typed text stays inside a quoted SQL literal; for example
    ''' O'Neil becomes O''Neil.
    ''' </summary>
    Private Function SqlText(ByVal Value As String) As String
        Return Replace(Value, "'", "''")
    End Function

    ''' <summary>
    ''' Writes the complete WHERE clause into SS by reference, so the caller's variable (SWhere in
    ''' Flex_Ref) is replaced on each call. The date bounds come from FDate and TDate formatted with
    ''' R_Date, and every other condition is appended with And.
    ''' </summary>
    Private Sub Reading_Record(ByRef SS As String)
        On Error Resume Next

        Dim i As Integer
        If DatabaseType = DBType.SqlServer Then
            ' SQL Server and MySQL take the dates as quoted strings, while Access needs #...# date
            ' literals. Between includes both end dates.
            SS = " Where [Date] Between '" & Format(FDate.Value, R_Date) & "' And '" & Format(TDate.Value, R_Date) & "'"
        ElseIf DatabaseType = DBType.Access Then
            SS = " Where [Date] Between #" & Format(FDate.Value, R_Date) & "# And #" & Format(TDate.Value, R_Date) & "#"
        ElseIf DatabaseType = DBType.MySQL Then
            SS = " Where [Date] Between '" & Format(FDate.Value, R_Date) & "' And '" & Format(TDate.Value, R_Date) & "'"
        End If


        ' Every unchecked entry in either list excludes rows whose NoInvE equals that entry's
        ' text, so checking more entries widens the result.
        For i = 0 To List1.Items.Count - 1
            If List1.GetItemChecked(i) = False Then SS &= " And [NoInvE] <> '" & List1.Items.Item(i) & "'"
        Next
        For i = 0 To List2.Items.Count - 1
            If List2.GetItemChecked(i) = False Then SS &= " And [NoInvE] <> '" & List2.Items.Item(i) & "'"
        Next

        ' The product, group and number boxes use Like '%text%', so an empty box matches every
        ' non-null value. The number box matches either NumInv or NumOrder. Only CodeInv 0, 2 or 8
        ' pass, and one fixed NoInv value is excluded.
        SS = SS & " And Stock_F_G.Name Like '%" & SqlText(SCode.Text) & "%'" _
        & " And Stock_F_G.G_Name Like '%" & SqlText(CCode.Text) & "%'" _
        & " And (Stock_F_G.NumInv Like '%" & SqlText(NumInv.Text) & "%'" _
        & " Or Stock_F_G.NumOrder Like '%" & SqlText(NumInv.Text) & "%')" _
        & " And ([CodeInv] = 0 Or [CodeInv] = 2 Or [CodeInv] = 8) And [NoInv] <> 'إدخال'"

        ' Each combo box adds an exact-match condition only when it has text, so clearing a box
        ' removes that filter.
        If SStock.Text <> "" Then SS &= " And Stock_F_G.Stock = '" & SqlText(SStock.Text) & "'"
        If E_NameA.Text <> "" Then SS &= " And Employee.NameA = '" & SqlText(E_NameA.Text) & "'"
        If E_NameE.Text <> "" Then SS &= " And Employee.NameE = '" & SqlText(E_NameE.Text) & "'"
        If SGroup.Text <> "" Then SS &= " And Stock_F_G.SGroup = '" & SqlText(SGroup.Text) & "'"
        If E_UserName.Text <> "" Then SS &= " And Employee.UserName = '" & SqlText(E_UserName.Text) & "'"
        If SalesMan.Text <> "" Then SS &= " And Stock_F_G.SalesMan = '" & SqlText(SalesMan.Text) & "'"
        ' Load sets Is_SP to True before its refresh, so this condition applies only to refreshes
        ' that run while Is_SP is False.
        If Is_SP = False Then SS &= " And Stock_F_G.Number = 0"

        ' The bracketed names above are written once for all databases; for MySQL the finished
        ' clause is passed through Replace_MySql before use.
        If DatabaseType = DBType.MySQL Then SS = Replace_MySql(SS)

    End Sub

    ''' <summary>
    ''' Places the form 20 pixels from the top-left and sizes it 40 pixels smaller than the main
    ''' toolbar's width and the main window's height.
    ''' </summary>
    Private Sub Auto_Size()
        On Error Resume Next
        Me.Top = 20
        Me.Left = 20
        Me.Width = FrmMain.ToolStrip1.Width - 40
        Me.Height = FrmMain.Height - 40
    End Sub

    Private Sub FrmBAE31_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        On Error Resume Next
        ' Xi ends as the change in GroupBox1's width. If the form becomes 1000 wide and the box
        ' was 900 wide, the box becomes 960 and Xi is 60.
        Xi = GroupBox1.Width
        GroupBox1.Width = Me.Width - 40
        Xi = GroupBox1.Width - Xi

        ' Controls on the right side move by Xi and the wide inputs grow by Xi, so the layout
        ' follows the new width relative to its previous state.
        DG.Width = DG.Width + Xi
        List1.Left = List1.Left + Xi
        List2.Left = List2.Left + Xi
        CCode.Width = CCode.Width + Xi
        SCode.Width = SCode.Width + Xi
        ' SStock is right-aligned with CCode, and Label8 sits 92 pixels to its left. Both are
        ' computed only after CCode has grown.
        SStock.Left = CCode.Right - SStock.Width
        Label8.Left = SStock.Left - 89 - 3

        Label12.Width = Label12.Width + Xi
        SubTotal.Width = SubTotal.Width + Xi
        ' The height left after the toolbar, the filter box, the summary strip and a 62-pixel
        ' margin goes to the result area.
        DG.Height = Me.Height - ToolStrip1.Height - GroupBox1.Height - SubTotal.Height - 62

        ' The six summary labels share SubTotal's width equally; with SubTotal 600 wide, each gets
        ' 100.
        SQtyOut1.Width = SubTotal.Width / 6
        SQtyOut2.Width = SubTotal.Width / 6
        SQtyOut3.Width = SubTotal.Width / 6
        SSumPaid.Width = SubTotal.Width / 6
        SSumOut.Width = SubTotal.Width / 6
        SSolRet.Width = SubTotal.Width / 6
    End Sub

    ''' <summary>
    ''' Enables the action buttons from the permission results only when rows exist, then disables
    ''' the ones whose columns are absent. P08 needs the customer columns (Label1); P04 and P11 need
    ''' the group and product columns that Option2 adds. This keeps NumCode, G_NumCode and NCode
    ''' current whenever their buttons can be used.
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

        If Label1.Checked = False Then P08.Enabled = False
        If Option2.Checked = False Then P04.Enabled = False
        If Option2.Checked = False Then P11.Enabled = False

    End Sub

    ''' <summary>
    ''' Rebuilds the whole view in a fixed order: build the WHERE clause, clear bindings and tables,
    ''' choose the SELECT fragments, run and bind the query, set headers and widths by position, and
    ''' finally run the totals query, which reuses SWhere, STable and SGroupBy. Under On Error
    ''' Resume Next a failing statement is skipped and the rest still runs.
    ''' </summary>
    Private Sub Flex_Ref()
        On Error Resume Next
        Me.Cursor = Cursors.WaitCursor
        Call Reading_Record(SWhere)

        DG.DataBindings.Clear()
        DG.DataMember = ""
        S1 = ""
        DG.ClearSelection()
        DG.DataSource = Nothing
        S2 = ""
        ' Both tables are emptied before Load so that rows from the previous refresh do not mix
        ' with the new ones.
        DT1.Clear()
        DT2.Clear()
        ' Starting at -1 lets each header step increment first, so the first header lands on
        ' column 0.
        YY = -1
        S3 = ""

        ' Option2 adds four group and product columns right after Date. The header and width
        ' passes test S1 so that they step over these columns the same way.
        If Option2.Checked = True Then S1 = ", Stock_F_G.SGroup, Stock_F_G.G_NumCode, Stock_F_G.G_Code, Stock_F_G.G_Name"
        ' With Label1 checked, the customer columns become grouping keys (S3 in GROUP BY), giving
        ' one row per customer. Otherwise Max() collapses them so the GROUP BY stays valid, and
        ' each row shows the largest value in its group.
        If Label1.Checked = True Then
            S3 = ", Stock_F_G.NumCode, Stock_F_G.Code, Stock_F_G.Name"
            S2 = ", Stock_F_G.NumCode AS A_NumCode, Stock_F_G.Code AS A_Code, Stock_F_G.Name AS A_Name"
        Else
            S2 = ", Max(Stock_F_G.NumCode) AS A_NumCode, Max(Stock_F_G.Code) AS A_Code, Max(Stock_F_G.Name) AS A_Name"
        End If

        ' When Users_Check(11) is True, the two quantity sets are split by whether the row's Type
        ' equals Stock_A.Type1 or Stock_A.Type2, and both sets sum QtyOut. The shown type is blank
        ' when it does not match. Because these CASE/IIf expressions are not aggregated, the same
        ' expressions are repeated in GROUP BY.
        If Users_Check(11) Then
            If DatabaseType = DBType.SqlServer Or DatabaseType = DBType.MySQL Then
                Type1 = ", CASE WHEN Stock_A.Type1 = Stock_F_G.Type THEN Stock_A.Type1 ELSE '' END AS SType1"
                Type2 = ", CASE WHEN Stock_A.Type2 = Stock_F_G.Type THEN Stock_A.Type2 ELSE '' END AS SType2"
                ' Sales count only positive QtyOut at a nonzero UPrice, returns only negative
                ' QtyOut at a nonzero UPrice, and free quantity is QtyOut wherever QtyIn and
                ' UPrice are both 0. A row with QtyOut -3 and UPrice 5 adds -3 to SQtyROut1 and
                ' nothing to SQtyOut1.
                QtyOut1 = ", Round(Sum(CASE WHEN Stock_A.Type1 = Stock_F_G.Type And Stock_F_G.QtyOut > 0 And Stock_F_G.UPrice <> 0 THEN Stock_F_G.QtyOut ELSE 0 END), " & Users_Digits & ") AS SQtyOut1"
                QtyOut2 = ", Round(Sum(CASE WHEN Stock_A.Type2 = Stock_F_G.Type And Stock_F_G.QtyOut > 0 And Stock_F_G.UPrice <> 0 THEN Stock_F_G.QtyOut ELSE 0 END), " & Users_Digits & ") AS SQtyOut2"
                QtyROut1 = ", Round(Sum(CASE WHEN Stock_A.Type1 = Stock_F_G.Type And Stock_F_G.QtyOut < 0 And Stock_F_G.UPrice <> 0 THEN Stock_F_G.QtyOut ELSE 0 END), " & Users_Digits & ") AS SQtyROut1"
                QtyROut2 = ", Round(Sum(CASE WHEN Stock_A.Type2 = Stock_F_G.Type And Stock_F_G.QtyOut < 0 And Stock_F_G.UPrice <> 0 THEN Stock_F_G.QtyOut ELSE 0 END), " & Users_Digits & ") AS SQtyROut2"
                QtyEOut1 = ", Round(Sum(CASE WHEN Stock_A.Type1 = Stock_F_G.Type And Stock_F_G.QtyIn = 0 And Stock_F_G.UPrice = 0 THEN Stock_F_G.QtyOut ELSE 0 END), " & Users_Digits & ") AS SQtyEOut1"
                QtyEOut2 = ", Round(Sum(CASE WHEN Stock_A.Type2 = Stock_F_G.Type And Stock_F_G.QtyIn = 0 And Stock_F_G.UPrice = 0 THEN Stock_F_G.QtyOut ELSE 0 END), " & Users_Digits & ") AS SQtyEOut2"
                SGroupBy = " Group By Employee.NameE, Employee.NameA, Stock_F_G.SalesMan, Stock_F_G.Date" & S1 & S3 _
                & ", CASE WHEN Stock_A.Type1 = Stock_F_G.Type THEN Stock_A.Type1 ELSE '' END" _
                & ", CASE WHEN Stock_A.Type2 = Stock_F_G.Type THEN Stock_A.Type2 ELSE '' END" _
                & ", Employee.Salary, ACC_B.FRased, ACC_B.Mos"
            ElseIf DatabaseType = DBType.Access Then
                ' Access has no CASE expression, so the same conditions are written with IIf.
                Type1 = ", IIf(Stock_A.Type1 = Stock_F_G.Type, Stock_A.Type1, '') AS SType1"
                Type2 = ", IIf(Stock_A.Type2 = Stock_F_G.Type, Stock_A.Type2, '') AS SType2"
                QtyOut1 = ", Round(Sum(IIf(Stock_A.Type1 = Stock_F_G.Type And Stock_F_G.QtyOut > 0 And Stock_F_G.UPrice <> 0, Stock_F_G.QtyOut, 0)), " & Users_Digits & ") AS SQtyOut1"
                QtyOut2 = ", Round(Sum(IIf(Stock_A.Type2 = Stock_F_G.Type And Stock_F_G.QtyOut > 0 And Stock_F_G.UPrice <> 0, Stock_F_G.QtyOut, 0)), " & Users_Digits & ") AS SQtyOut2"
                QtyROut1 = ", Round(Sum(IIf(Stock_A.Type1 = Stock_F_G.Type And Stock_F_G.QtyOut < 0 And Stock_F_G.UPrice <> 0, Stock_F_G.QtyOut, 0)), " & Users_Digits & ") AS SQtyROut1"
                QtyROut2 = ", Round(Sum(IIf(Stock_A.Type2 = Stock_F_G.Type And Stock_F_G.QtyOut < 0 And Stock_F_G.UPrice <> 0, Stock_F_G.QtyOut, 0)), " & Users_Digits & ") AS SQtyROut2"
                QtyEOut1 = ", Round(Sum(IIf(Stock_A.Type1 = Stock_F_G.Type And Stock_F_G.QtyIn = 0 And Stock_F_G.UPrice = 0, Stock_F_G.QtyOut, 0)), " & Users_Digits & ") AS SQtyEOut1"
                QtyEOut2 = ", Round(Sum(IIf(Stock_A.Type2 = Stock_F_G.Type And Stock_F_G.QtyIn = 0 And Stock_F_G.UPrice = 0, Stock_F_G.QtyOut, 0)), " & Users_Digits & ") AS SQtyEOut2"
                SGroupBy = " Group By Employee.NameE, Employee.NameA, Stock_F_G.SalesMan, Stock_F_G.Date" & S1 & S3 _
                & ", IIf(Stock_A.Type1 = Stock_F_G.Type, Stock_A.Type1, '')" _
                & ", IIf(Stock_A.Type2 = Stock_F_G.Type, Stock_A.Type2, '')" _
                & ", Employee.Salary, ACC_B.FRased, ACC_B.Mos"
            End If
        Else
            ' Otherwise both type columns show Stock_A's values as they are, and the second
            ' quantity set applies the same conditions to SerialOut instead of QtyOut.
            Type1 = ", Stock_A.Type1 AS SType1"
            Type2 = ", Stock_A.Type2 AS SType2"
            If DatabaseType = DBType.SqlServer Or DatabaseType = DBType.MySQL Then
                QtyOut1 = ", Round(Sum(CASE WHEN Stock_F_G.QtyOut > 0 And Stock_F_G.UPrice <> 0 THEN Stock_F_G.QtyOut ELSE 0 END), " & Users_Digits & ") AS SQtyOut1"
                QtyOut2 = ", Round(Sum(CASE WHEN Stock_F_G.QtyOut > 0 And Stock_F_G.UPrice <> 0 THEN Stock_F_G.SerialOut ELSE 0 END), " & Users_Digits & ") AS SQtyOut2"
                QtyROut1 = ", Round(Sum(CASE WHEN Stock_F_G.QtyOut < 0 And Stock_F_G.UPrice <> 0 THEN Stock_F_G.QtyOut ELSE 0 END), " & Users_Digits & ") AS SQtyROut1"
                QtyROut2 = ", Round(Sum(CASE WHEN Stock_F_G.QtyOut < 0 And Stock_F_G.UPrice <> 0 THEN Stock_F_G.SerialOut ELSE 0 END), " & Users_Digits & ") AS SQtyROut2"
                QtyEOut1 = ", Round(Sum(CASE WHEN Stock_F_G.QtyIn = 0 And Stock_F_G.UPrice = 0 THEN Stock_F_G.QtyOut ELSE 0 END), " & Users_Digits & ") AS SQtyEOut1"
                QtyEOut2 = ", Round(Sum(CASE WHEN Stock_F_G.QtyIn = 0 And Stock_F_G.UPrice = 0 THEN Stock_F_G.SerialOut ELSE 0 END), " & Users_Digits & ") AS SQtyEOut2"
            ElseIf DatabaseType = DBType.Access Then
                QtyOut1 = ", Round(Sum(IIf(Stock_F_G.QtyOut > 0 And Stock_F_G.UPrice <> 0, Stock_F_G.QtyOut, 0)), " & Users_Digits & ") AS SQtyOut1"
                QtyOut2 = ", Round(Sum(IIf(Stock_F_G.QtyOut > 0 And Stock_F_G.UPrice <> 0, Stock_F_G.SerialOut, 0)), " & Users_Digits & ") AS SQtyOut2"
                QtyROut1 = ", Round(Sum(IIf(Stock_F_G.QtyOut < 0 And Stock_F_G.UPrice <> 0, Stock_F_G.QtyOut, 0)), " & Users_Digits & ") AS SQtyROut1"
                QtyROut2 = ", Round(Sum(IIf(Stock_F_G.QtyOut < 0 And Stock_F_G.UPrice <> 0, Stock_F_G.SerialOut, 0)), " & Users_Digits & ") AS SQtyROut2"
                QtyEOut1 = ", Round(Sum(IIf(Stock_F_G.QtyIn = 0 And Stock_F_G.UPrice = 0, Stock_F_G.QtyOut, 0)), " & Users_Digits & ") AS SQtyEOut1"
                QtyEOut2 = ", Round(Sum(IIf(Stock_F_G.QtyIn = 0 And Stock_F_G.UPrice = 0, Stock_F_G.SerialOut, 0)), " & Users_Digits & ") AS SQtyEOut2"
            End If
            ' Type1 and Type2 are plain columns here, so they are grouped directly.
            SGroupBy = " Group By Employee.NameE, Employee.NameA, Stock_F_G.SalesMan, Stock_F_G.Date" & S1 & S3 & ", Stock_A.Type1, Stock_A.Type2, Employee.Salary, ACC_B.FRased, ACC_B.Mos"
        End If

        If DatabaseType = DBType.SqlServer Or DatabaseType = DBType.MySQL Then
            ' Users_Check(33) decides whether GG_Total is multiplied or divided by SolM: with
            ' GG_Total 200 and SolM 4, a row adds 800 or 50. The value counts toward SSumOut only
            ' when QtyIn is 0, and toward SSumPaid only when SolNet equals SolPay.
            If Users_Check(33) = True Then
                SumOut = ", Round(Sum(CASE WHEN Stock_F_G.QtyIn = 0 THEN GG_Total * Stock_F_G.SolM ELSE 0 END), " & Users_Digits & ") AS SSumOut"
                SumPaid = ", Round(Sum(CASE WHEN Stock_F_G.SolNet = Stock_F_G.SolPay THEN GG_Total * Stock_F_G.SolM ELSE 0 END), " & Users_Digits & ") AS SSumPaid"
            Else
                SumOut = ", Round(Sum(CASE WHEN Stock_F_G.QtyIn = 0 THEN GG_Total / Stock_F_G.SolM ELSE 0 END), " & Users_Digits & ") AS SSumOut"
                SumPaid = ", Round(Sum(CASE WHEN Stock_F_G.SolNet = Stock_F_G.SolPay THEN GG_Total / Stock_F_G.SolM ELSE 0 END), " & Users_Digits & ") AS SSumPaid"
            End If
            ' IsPaid is 'Paid' when SolNet equals SolPay. It is also a grouping key, so paid and
            ' unpaid lines of the same salesman and date come out as separate rows.
            IsPaid = ", CASE WHEN Stock_F_G.SolNet = Stock_F_G.SolPay THEN 'Paid' ELSE '' END AS IsPaid"
            SGroupBy &= ", CASE WHEN Stock_F_G.SolNet = Stock_F_G.SolPay THEN 'Paid' ELSE '' END"
        ElseIf DatabaseType = DBType.Access Then
            If Users_Check(33) = True Then
                SumOut = ", Round(Sum(IIf(Stock_F_G.QtyIn = 0, GG_Total * Stock_F_G.SolM, 0)), " & Users_Digits & ") AS SSumOut"
                SumPaid = ", Round(Sum(IIf(Stock_F_G.SolNet = Stock_F_G.SolPay, GG_Total * Stock_F_G.SolM, 0)), " & Users_Digits & ") AS SSumPaid"
            Else
                SumOut = ", Round(Sum(IIf(Stock_F_G.QtyIn = 0, GG_Total / Stock_F_G.SolM, 0)), " & Users_Digits & ") AS SSumOut"
                SumPaid = ", Round(Sum(IIf(Stock_F_G.SolNet = Stock_F_G.SolPay, GG_Total / Stock_F_G.SolM, 0)), " & Users_Digits & ") AS SSumPaid"
            End If
            IsPaid = ", IIf(Stock_F_G.SolNet = Stock_F_G.SolPay, 'Paid', '') AS IsPaid"
            SGroupBy &= ", IIf(Stock_F_G.SolNet = Stock_F_G.SolPay, 'Paid', '')"
        End If

        ' This column order fixes every index used later: E_NameE 0, E_NameA 1, G_SalesMan 2, Date
        ' 3, the optional four S1 columns, two sets of sales, returned, free and type, SSumOut,
        ' three customer columns, IsPaid, SSumPaid, then E_Salary, B_FRased and B_Mos as the last
        ' three. That is 21 columns without S1 and 25 with it.
        STable = "Employee.NameE AS E_NameE, Employee.NameA AS E_NameA, Stock_F_G.SalesMan AS G_SalesMan, Stock_F_G.Date" _
        & S1 & QtyOut1 & QtyROut1 & QtyEOut1 & Type1 _
        & QtyOut2 & QtyROut2 & QtyEOut2 & Type2 _
        & SumOut & S2 & IsPaid & SumPaid _
        & " , Employee.Salary AS E_Salary, ACC_B.FRased AS B_FRased, ACC_B.Mos AS B_Mos"
        If DatabaseType = DBType.SqlServer Then

            ' Joins the account, employee, movement and item tables; sorting by salesman and then
            ' date sets the row order shown.
            GSQLCmd = New SqlCommand("SELECT " & STable & " FROM ((ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code)" _
            & " INNER JOIN Stock_F_G ON ACC_B.Name = Stock_F_G.SalesMan)" _
            & " INNER JOIN Stock_A ON Stock_F_G.G_NumCode = Stock_A.Number" _
            & SWhere & SGroupBy & " Order By Stock_F_G.SalesMan, Stock_F_G.Date", GSQLConnection)
            ' Only the table matching the checked option is loaded and bound.
            If Option1.Checked = True Then
                GDR = GSQLCmd.ExecuteReader
                DT1.Load(GDR)
                DG.DataSource = DT1
            ElseIf Option2.Checked = True Then
                GDR = GSQLCmd.ExecuteReader
                DT2.Load(GDR)
                DG.DataSource = DT2
            End If
            ' The reader is closed here, before the totals query below runs another command on the
            ' same connection.
            GDR.Close()
            ' S_Enabled runs after binding because it depends on the new row count.
            S_Enabled()

        ElseIf DatabaseType = DBType.Access Then
            AccessCmd = New OleDbCommand("SELECT " & STable & " FROM ((ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code)" _
            & " INNER JOIN Stock_F_G ON ACC_B.Name = Stock_F_G.SalesMan)" _
            & " INNER JOIN Stock_A ON Stock_F_G.G_NumCode = Stock_A.Number" _
            & SWhere & SGroupBy & " Order By Stock_F_G.SalesMan, Stock_F_G.Date", AccessConnection)
            If Option1.Checked = True Then
                AccessDR = AccessCmd.ExecuteReader
                DT1.Load(AccessDR)
                DG.DataSource = DT1
            ElseIf Option2.Checked = True Then
                AccessDR = AccessCmd.ExecuteReader
                DT2.Load(AccessDR)
                DG.DataSource = DT2
            End If
            AccessDR.Close()
            S_Enabled()

        ElseIf DatabaseType = DBType.MySQL Then
            ' For MySQL the SELECT list and GROUP BY are also converted with Replace_MySql; SWhere
            ' was already converted in Reading_Record. The converted strings stay in the fields
            ' for the totals query and P10.
            STable = Replace_MySql(STable)
            SGroupBy = Replace_MySql(SGroupBy)
            MySQLCmd = New MySqlCommand("SELECT " & STable & " FROM ((ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code)" _
            & " INNER JOIN Stock_F_G ON ACC_B.Name = Stock_F_G.SalesMan)" _
            & " INNER JOIN Stock_A ON Stock_F_G.G_NumCode = Stock_A.Number" _
            & SWhere & SGroupBy & " Order By Stock_F_G.SalesMan, Stock_F_G.Date", MySQLConnection)
            If Option1.Checked = True Then
                MyDR = MySQLCmd.ExecuteReader
                DT1.Load(MyDR)
                DG.DataSource = DT1
            ElseIf Option2.Checked = True Then
                MyDR = MySQLCmd.ExecuteReader
                DT2.Load(MyDR)
                DG.DataSource = DT2
            End If
            MyDR.Close()
            S_Enabled()

        End If


        ' Headers are assigned in SELECT order by stepping YY, so any change to the column order
        ' in STable must be mirrored here and in the width pass below.
        YY = YY + 1
        ' E_NameE gets the header Director, and E_NameA gets Supervisor.
        DG.Columns(YY).HeaderText = "Director"

        YY = YY + 1
        DG.Columns(YY).HeaderText = "Supervisor"

        YY = YY + 1
        DG.Columns(YY).HeaderText = "Salesman"

        YY = YY + 1
        DG.Columns(YY).HeaderText = "Date"

        If S1 <> "" Then
            YY = YY + 1
            DG.Columns(YY).HeaderText = "Group"

            YY = YY + 1
            DG.Columns(YY).HeaderText = "Product Number"

            YY = YY + 1
            DG.Columns(YY).HeaderText = "Product Code"

            YY = YY + 1
            DG.Columns(YY).HeaderText = "Product Name"
        End If

        ' First quantity set, followed by its type column.
        YY = YY + 1
        DG.Columns(YY).HeaderText = "Sales Qty"

        YY = YY + 1
        DG.Columns(YY).HeaderText = "Returned Qty"

        YY = YY + 1
        DG.Columns(YY).HeaderText = "Free Qty"

        YY = YY + 1
        DG.Columns(YY).HeaderText = "Type"

        ' Second quantity set, whose contents depend on the Users_Check(11) branch above.
        YY = YY + 1
        DG.Columns(YY).HeaderText = "Sales Qty"

        YY = YY + 1
        DG.Columns(YY).HeaderText = "Returned Qty"

        YY = YY + 1
        DG.Columns(YY).HeaderText = "Free Qty"

        YY = YY + 1
        DG.Columns(YY).HeaderText = "Type"

        YY = YY + 1
        DG.Columns(YY).HeaderText = "Sales Value"

        ' S2 is set in both branches of the Label1 test, so the three customer columns are always
        ' present and this block always runs.
        If S2 <> "" Then
            YY = YY + 1
            DG.Columns(YY).HeaderText = "Customer Number"

            YY = YY + 1
            DG.Columns(YY).HeaderText = "Customer Code"

            YY = YY + 1
            DG.Columns(YY).HeaderText = "Customer Name"
        End If


        YY = YY + 1
        DG.Columns(YY).HeaderText = "Payment Status"

        YY = YY + 1
        DG.Columns(YY).HeaderText = "Paid Value"

        ' These last three headers belong to E_Salary, B_FRased and B_Mos; the commission step
        ' reads those columns at ColumnCount minus 3, 2 and 1.
        YY = YY + 1
        DG.Columns(YY).HeaderText = "Target Value"

        YY = YY + 1
        DG.Columns(YY).HeaderText = "Commission Per"

        YY = YY + 1
        DG.Columns(YY).HeaderText = "commission Calculating"

        ' Second pass over the same positions: YY restarts at 0 and each column gets a width, Fill
        ' mode or is hidden. Label10 decides whether E_NameE is shown.
        If Label10.Checked = True Then
            YY = 0
            DG.Columns(YY).Width = 70
        Else
            YY = 0
            DG.Columns(YY).Visible = False
        End If

        ' Label7 decides whether E_NameE's neighbour E_NameA is shown. In both branches YY then
        ' moves to the salesman column, which fills the spare width.
        If Label7.Checked = True Then
            YY = YY + 1
            DG.Columns(YY).Width = 70

            YY = YY + 1
        Else
            YY = YY + 1
            DG.Columns(YY).Visible = False

            YY = YY + 1
        End If
        DG.Columns(YY).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill

        YY = YY + 1
        DG.Columns(YY).Width = 100

        ' With S1 present, the group column is 4, the hidden G_NumCode column is 5 and the code
        ' column is 6. These indexes are saved for P04, P11 and the row events.
        If S1 <> "" Then
            YY = YY + 1
            DG.Columns(YY).Width = 90
            NumGroup = YY

            YY = YY + 1
            DG.Columns(YY).Visible = False
            G_NumCode = YY

            YY = YY + 1
            DG.Columns(YY).Width = 70
            NCode = YY

            YY = YY + 1
            DG.Columns(YY).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        End If

        YY = YY + 1
        DG.Columns(YY).Width = 70

        YY = YY + 1
        DG.Columns(YY).Width = 70

        YY = YY + 1
        DG.Columns(YY).Width = 70

        YY = YY + 1
        DG.Columns(YY).Width = 55

        ' Users_Check(9) decides whether the second quantity set is visible. Its four columns are
        ' stepped over either way, so later indexes stay aligned.
        If Users_Check(9) Then
            YY = YY + 1
            DG.Columns(YY).Width = 70

            YY = YY + 1
            DG.Columns(YY).Width = 70

            YY = YY + 1
            DG.Columns(YY).Width = 70

            YY = YY + 1
            DG.Columns(YY).Width = 55
        Else
            YY = YY + 1
            DG.Columns(YY).Visible = False

            YY = YY + 1
            DG.Columns(YY).Visible = False

            YY = YY + 1
            DG.Columns(YY).Visible = False

            YY = YY + 1
            DG.Columns(YY).Visible = False
        End If

        YY = YY + 1
        DG.Columns(YY).Width = 80

        ' With Label1 checked, the customer number column is hidden but its index is kept in
        ' NumCode for P08: 13 without S1 and 17 with S1. Without Label1, all three Max() columns
        ' are hidden.
        If Label1.Checked = True Then
            YY = YY + 1
            DG.Columns(YY).Visible = False
            NumCode = YY

            YY = YY + 1
            DG.Columns(YY).Width = 70

            YY = YY + 1
            DG.Columns(YY).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        Else
            YY = YY + 1
            DG.Columns(YY).Visible = False

            YY = YY + 1
            DG.Columns(YY).Visible = False

            YY = YY + 1
            DG.Columns(YY).Visible = False
        End If
        ' IsPaid is shown. SSumPaid and the three salary and rate columns are hidden, yet the
        ' commission step still reads the last three.
        YY = YY + 1
        DG.Columns(YY).Width = 70

        YY = YY + 1
        DG.Columns(YY).Visible = False

        YY = YY + 1
        DG.Columns(YY).Visible = False

        YY = YY + 1
        DG.Columns(YY).Visible = False

        YY = YY + 1
        DG.Columns(YY).Visible = False

        ' The labels are reset to zero first, so they stay at zero when there are no rows or the
        ' totals query yields nothing.
        Label12.Text = "Salesman Informations"
        SQtyOut1.Text = "Sales Qty : 0"
        SQtyOut2.Text = "Returned Qty : 0"
        SQtyOut3.Text = "Free Qty : 0"
        SSumOut.Text = "Total Amount : 0"
        SSumPaid.Text = "Total Paid : 0"
        SSolRet.Text = "Commission : 0"

        ' The totals query wraps the grouped query as a derived table and sums its per-group
        ' values, so the totals match the sum of the rows shown. SQL Server and MySQL give the
        ' derived table the alias STable; the Access form has none.
        If DG.RowCount > 0 Then
            If DatabaseType = DBType.SqlServer Then
                GSQLCmd.CommandText = "Select Sum(SQtyOut1) AS SSQtyOut1, Sum(SQtyOut2) AS SSQtyOut2, Sum(SQtyROut1) AS SSQtyROut1, Sum(SQtyROut2) AS SSQtyROut2, Sum(SQtyEOut1) AS SSQtyEOut1, Sum(SQtyEOut2) AS SSQtyEOut2, Sum(SSumOut) AS SSSumOut, Sum(SSumPaid) AS SSumPaid From (SELECT " & STable & " FROM ((ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code)" _
                & " INNER JOIN Stock_F_G ON ACC_B.Name = Stock_F_G.SalesMan)" _
                & " INNER JOIN Stock_A ON Stock_F_G.G_NumCode = Stock_A.Number" _
                & SWhere & SGroupBy & ") AS STable"
                GDR = GSQLCmd.ExecuteReader
                GDR.Read()
                ' Sales and Paid keep the unrounded totals for the commission step.
                Sales = GDR.Item("SSSumOut")
                Paid = GDR.Item("SSumPaid")
                SQtyOut1.Text = "Sales Qty : " & Math.Round(GDR.Item("SSQtyOut1"), Users_Digits)
                SQtyOut2.Text = "Returned Qty : " & Math.Round(GDR.Item("SSQtyROut1"), Users_Digits)
                SQtyOut3.Text = "Free Qty : " & Math.Round(GDR.Item("SSQtyEOut1"), Users_Digits)
                SSumOut.Text = "Total Amount : " & Math.Round(GDR.Item("SSSumOut"), Users_Digits)
                SSumPaid.Text = "Total Paid : " & Math.Round(GDR.Item("SSumPaid"), Users_Digits)
                ' The second-set figure is appended after a slash only when it rounds to something
                ' other than zero, for example Sales Qty : 15 / 3.
                If Math.Round(GDR.Item("SSQtyOut2"), Users_Digits) <> 0 Then
                    SQtyOut1.Text = SQtyOut1.Text & " / " & Math.Round(GDR.Item("SSQtyOut2"), Users_Digits)
                End If
                If Math.Round(GDR.Item("SSQtyROut2"), Users_Digits) <> 0 Then
                    SQtyOut2.Text = SQtyOut2.Text & " / " & Math.Round(GDR.Item("SSQtyROut2"), Users_Digits)
                End If
                If Math.Round(GDR.Item("SSQtyEOut2"), Users_Digits) <> 0 Then
                    SQtyOut3.Text = SQtyOut3.Text & " / " & Math.Round(GDR.Item("SSQtyEOut2"), Users_Digits)
                End If

                GDR.Close()

            ElseIf DatabaseType = DBType.Access Then
                AccessCmd.CommandText = "Select Sum(SQtyOut1) AS SSQtyOut1, Sum(SQtyOut2) AS SSQtyOut2, Sum(SQtyROut1) AS SSQtyROut1, Sum(SQtyROut2) AS SSQtyROut2, Sum(SQtyEOut1) AS SSQtyEOut1, Sum(SQtyEOut2) AS SSQtyEOut2, Sum(SSumOut) AS SSSumOut, Sum(SSumPaid) AS SSumPaid From (SELECT " & STable & " FROM ((ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code)" _
                & " INNER JOIN Stock_F_G ON ACC_B.Name = Stock_F_G.SalesMan)" _
                & " INNER JOIN Stock_A ON Stock_F_G.G_NumCode = Stock_A.Number" _
                & SWhere & SGroupBy & ")"
                AccessDR = AccessCmd.ExecuteReader
                AccessDR.Read()
                Sales = AccessDR.Item("SSSumOut")
                Paid = AccessDR.Item("SSumPaid")
                SQtyOut1.Text = "Sales Qty : " & Math.Round(AccessDR.Item("SSQtyOut1"), Users_Digits)
                SQtyOut2.Text = "Returned Qty : " & Math.Round(AccessDR.Item("SSQtyROut1"), Users_Digits)
                SQtyOut3.Text = "Free Qty : " & Math.Round(AccessDR.Item("SSQtyEOut1"), Users_Digits)
                SSumOut.Text = "Total Amount : " & Math.Round(AccessDR.Item("SSSumOut"), Users_Digits)
                SSumPaid.Text = "Total Paid : " & Math.Round(AccessDR.Item("SSumPaid"), Users_Digits)
                If Math.Round(AccessDR.Item("SSQtyOut2"), Users_Digits) <> 0 Then
                    SQtyOut1.Text = SQtyOut1.Text & " / " & Math.Round(AccessDR.Item("SSQtyOut2"), Users_Digits)
                End If
                If Math.Round(AccessDR.Item("SSQtyROut2"), Users_Digits) <> 0 Then
                    SQtyOut2.Text = SQtyOut2.Text & " / " & Math.Round(AccessDR.Item("SSQtyROut2"), Users_Digits)
                End If
                If Math.Round(AccessDR.Item("SSQtyEOut2"), Users_Digits) <> 0 Then
                    SQtyOut3.Text = SQtyOut3.Text & " / " & Math.Round(AccessDR.Item("SSQtyEOut2"), Users_Digits)
                End If

                AccessDR.Close()

            ElseIf DatabaseType = DBType.MySQL Then
                MySQLCmd.CommandText = "Select Sum(SQtyOut1) AS SSQtyOut1, Sum(SQtyOut2) AS SSQtyOut2, Sum(SQtyROut1) AS SSQtyROut1, Sum(SQtyROut2) AS SSQtyROut2, Sum(SQtyEOut1) AS SSQtyEOut1, Sum(SQtyEOut2) AS SSQtyEOut2, Sum(SSumOut) AS SSSumOut, Sum(SSumPaid) AS SSumPaid From (SELECT " & STable & " FROM ((ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code)" _
                & " INNER JOIN Stock_F_G ON ACC_B.Name = Stock_F_G.SalesMan)" _
                & " INNER JOIN Stock_A ON Stock_F_G.G_NumCode = Stock_A.Number" _
                & SWhere & SGroupBy & ") AS STable"

                MyDR = MySQLCmd.ExecuteReader
                MyDR.Read()
                Sales = MyDR.Item("SSSumOut")
                Paid = MyDR.Item("SSumPaid")
                SQtyOut1.Text = "Sales Qty : " & Math.Round(MyDR.Item("SSQtyOut1"), Users_Digits)
                SQtyOut2.Text = "Returned Qty : " & Math.Round(MyDR.Item("SSQtyROut1"), Users_Digits)
                SQtyOut3.Text = "Free Qty : " & Math.Round(MyDR.Item("SSQtyEOut1"), Users_Digits)
                SSumOut.Text = "Total Amount : " & Math.Round(MyDR.Item("SSSumOut"), Users_Digits)
                SSumPaid.Text = "Total Paid : " & Math.Round(MyDR.Item("SSumPaid"), Users_Digits)
                If Math.Round(MyDR.Item("SSQtyOut2"), Users_Digits) <> 0 Then
                    SQtyOut1.Text = SQtyOut1.Text & " / " & Math.Round(MyDR.Item("SSQtyOut2"), Users_Digits)
                End If
                If Math.Round(MyDR.Item("SSQtyROut2"), Users_Digits) <> 0 Then
                    SQtyOut2.Text = SQtyOut2.Text & " / " & Math.Round(MyDR.Item("SSQtyROut2"), Users_Digits)
                End If
                If Math.Round(MyDR.Item("SSQtyEOut2"), Users_Digits) <> 0 Then
                    SQtyOut3.Text = SQtyOut3.Text & " / " & Math.Round(MyDR.Item("SSQtyEOut2"), Users_Digits)
                End If

                MyDR.Close()

            End If

            ' Commission is computed only when one salesman is chosen, because the target, rate
            ' and method come from the last three columns of the first row. A B_Mos of 1 bases it
            ' on Sales; any other value bases it on Paid. With Sales 12000, target 10000 and rate
            ' 5, the label shows (12000 - 10000) * 5 / 100 = 100. At or below the target it stays
            ' at 0.
            If SalesMan.Text <> "" Then
                Label12.Text = "Target Value : " & Val(DG(DG.ColumnCount - 3, 0).Value) _
                & " - Commission Per : " & Val(DG(DG.ColumnCount - 2, 0).Value) & " % - "
                If Val(DG(DG.ColumnCount - 1, 0).Value) = 1 Then
                    Label12.Text &= "Calculated By Sales"
                Else
                    Label12.Text &= "Calculated By Paid"
                End If
                If Val(DG(DG.ColumnCount - 1, 0).Value) = 1 And Sales > Val(DG(DG.ColumnCount - 3, 0).Value) Then
                    SSolRet.Text = "Commission : " & Math.Round(((Sales - Val(DG(DG.ColumnCount - 3, 0).Value)) * Val(DG(DG.ColumnCount - 2, 0).Value)) / 100, Users_Digits)

                ElseIf Val(DG(DG.ColumnCount - 1, 0).Value) <> 1 And Paid > Val(DG(DG.ColumnCount - 3, 0).Value) Then
                    SSolRet.Text = "Commission : " & Math.Round(((Paid - Val(DG(DG.ColumnCount - 3, 0).Value)) * Val(DG(DG.ColumnCount - 2, 0).Value)) / 100, Users_Digits)
                End If

            End If
        End If

        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Reapplies the row colours on every formatting event: cyan for normal rows and white for
    ''' alternating rows.
    ''' </summary>
    Private Sub DG_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        DG.DefaultCellStyle.BackColor = System.Drawing.Color.Cyan
        DG.AlternatingRowsDefaultCellStyle.BackColor = System.Drawing.Color.White
    End Sub


    ''' <summary>
    ''' Fills both check lists with the document kinds. A kind goes into List1 only when its check
    ''' passes, but it always goes into List2, checked when its check passes and unchecked
    ''' otherwise. Because Reading_Record excludes every unchecked entry, kinds whose check fails
    ''' are filtered out of the report.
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

        ' During Load, Is_SP is still False, so the selection change raised here does not start a
        ' refresh.
        List1.SelectedIndex = 0
        List2.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Escape closes the form, and F5 reruns Flex_Ref with the current filters.
    ''' </summary>
    Private Sub FrmBAE31_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        ElseIf e.KeyCode = Keys.F5 Then
            Call Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' Is_SP stays False while the dates, lists and combo boxes are filled, so change events raised
    ''' meanwhile do not refresh. It is then set True and exactly one refresh runs.
    ''' </summary>
    Private Sub FrmBAE31_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Is_SP = False
        ' The initial date range comes from Get_Dates for Stock_F.
        Call Get_Dates(FDate.Value, TDate.Value, "Stock_F")

        Call Add_List1()

        Call Read_Text(SalesMan, "Stock_F", "SalesMan")

        Call Read_Text_Where(E_NameA, "Employee", "NameA", " Where Mos = 0")
        Call Read_Text_Where(E_NameE, "Employee", "NameE", " Where Mos = 0")

        Call Read_SGroup(SGroup)
        Call Read_Stock(SStock)


        Call Auto_Size()
        Is_SP = True
        Call Flex_Ref()
    End Sub

    ''' <summary>
    ''' Empties both result tables when the form closes.
    ''' </summary>
    Private Sub FrmBAE31_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        DT1.Clear()
        DT2.Clear()
    End Sub

    Private Sub P01_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P01.Click
        Me.Close()
    End Sub

    Private Sub P04_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P04.Click
        On Error Resume Next
        ' Opens FrmANE6 for the current row's G_NumCode value; that index is current because P04
        ' is enabled only when Option2 has added the group columns. Users_Check(10) decides
        ' between a modeless Show and ShowDialog.
        If DG.RowCount = 0 Then Exit Sub

        Dim frm As New FrmANE6
        DG.Focus()
        ' These shared values are set before the form is shown.
        Is_Save(3) = False
        New_Edit(3) = P04.Enabled
        GSearch(1) = ""
        T_NumRec = Val(DG(G_NumCode, DG.CurrentRow.Index).Value)

        If Users_Check(10) Then
            frm.Show(Me)
        Else
            frm.ShowDialog(Me)
        End If

    End Sub

    Private Sub P06_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P06.Click
        ' The printed header carries the date range, and the footer repeats the six summary labels
        ' as they currently read.
        Header = "Salesman Sales - From " & Me.FDate.Value & " To " & Me.TDate.Value
        Footer = Me.SQtyOut1.Text & "    " & Me.SQtyOut2.Text & "    " & Me.SQtyOut3.Text _
        & "    " & Me.SSumOut.Text & "    " & Me.SSumPaid.Text & "    " & Me.SSolRet.Text
        Call ClassPrinterE.Print_DataGridView(DG)
    End Sub

    Private Sub P07_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P07.Click
        ' Resets the date range from Stock_F before refreshing.
        Call Get_Dates(FDate.Value, TDate.Value, "Stock_F")
        Call Flex_Ref()
    End Sub

    Private Sub P08_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P08.Click
        On Error Resume Next
        ' Takes the customer number from the hidden NumCode column. Val gives 0 for a blank cell,
        ' and no form opens in that case.
        If DG.RowCount = 0 Then Exit Sub

        Dim frm As New FrmANE2
        New_Edit(1) = P08.Enabled
        GSearch(2) = ""
        tCodeR = ""
        DG.Focus()
        Is_Save(1) = False
        T_NumRec = Val(DG(NumCode, DG.CurrentRow.Index).Value)
        If T_NumRec <> 0 Then
            If Users_Check(10) Then
                frm.Show(Me)
            Else
                frm.ShowDialog(Me)
            End If
        End If
    End Sub

    Private Sub P09_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P09.Click
        ' Hands the current control to ExpExcelE and shows it modally.
        ExpExcelE.DG = DG
        ExpExcelE.ShowDialog(Me)
    End Sub

    Private Sub P10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P10.Click
        ' Reruns the last built query from the stored STable, SWhere and SGroupBy into the FrmIA31
        ' table. It passes the data to ClassReportE.Print_Crystal with 184 for Option1 and 185
        ' otherwise, then clears the data set.
        Dim DSReportU As New DataSet
        Call Read_To_DataSet("SELECT " & STable & " FROM ((ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code)" _
        & " INNER JOIN Stock_F_G ON ACC_B.Name = Stock_F_G.SalesMan)" _
        & " INNER JOIN Stock_A ON Stock_F_G.G_NumCode = Stock_A.Number" _
        & SWhere & SGroupBy & " Order By Stock_F_G.SalesMan, Stock_F_G.Date", "FrmIA31", DSReportU)
        If Option1.Checked = True Then
            Call ClassReportE.Print_Crystal(DSReportU, 184, True)
            DSReportU.Clear()
        Else
            Call ClassReportE.Print_Crystal(DSReportU, 185, True)
            DSReportU.Clear()
        End If

    End Sub

    Private Sub P11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P11.Click
        On Error Resume Next
        ' Passes the current row's product code (NCode column) and group (NumGroup column) to
        ' FrmBAE44 through tCode and tGroup, clearing tColor and tMensure first.
        If DG.RowCount > 0 Then
            Dim frm As New FrmBAE44
            DG.Focus()
            tColor = ""
            tMensure = ""
            tCode = DG(NCode, DG.CurrentRow.Index).Value
            tGroup = DG(NumGroup, DG.CurrentRow.Index).Value
            If Users_Check(10) Then
                frm.Show(Me)
            Else
                frm.ShowDialog(Me)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Label1, Label10 and Label7 change which columns are queried or shown, so each change reruns
    ''' Flex_Ref. This handler is not gated by Is_SP.
    ''' </summary>
    Private Sub Label1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label1.CheckedChanged, Label10.CheckedChanged, Label7.CheckedChanged
        Call Flex_Ref()
    End Sub

    ''' <summary>
    ''' Switching options changes the target table and whether the group columns are added.
    ''' </summary>
    Private Sub Option1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Option1.CheckedChanged, Option2.CheckedChanged
        Call Flex_Ref()
    End Sub

    ''' <summary>
    ''' Gated by Is_SP so that list fills during Load and during the cascades do not trigger
    ''' refreshes.
    ''' </summary>
    Private Sub List1_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles List1.SelectedValueChanged
        If Is_SP Then Call Flex_Ref()
    End Sub

    Private Sub SGroup_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SGroup.SelectedIndexChanged, SalesMan.SelectedIndexChanged, SStock.SelectedIndexChanged
        If Is_SP Then Call Flex_Ref()
    End Sub

    ''' <summary>
    ''' Narrows the NameE, NameA and SalesMan lists to employees with Allow 1, Mos 0 and the chosen
    ''' UserName; a blank UserName reloads the full lists. Is_SP is cleared so that clearing and
    ''' refilling the other combo boxes does not fire their handlers, then restored for a single
    ''' refresh.
    ''' </summary>
    Private Sub E_UserName_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles E_UserName.SelectedIndexChanged
        On Error Resume Next
        If Is_SP Then
            Is_SP = False
            SalesMan.Text = ""
            E_NameA.Text = ""
            E_NameE.Text = ""
            Dim DT As DataSet
            Dim i As Integer
            If E_UserName.Text = "" Then
                Call Read_Text(SalesMan, "Stock_F", "SalesMan")
                Call Read_Text_Where(E_NameA, "Employee", "NameA", " Where Mos = 0")
                Call Read_Text_Where(E_NameE, "Employee", "NameE", " Where Mos = 0")
            Else
                DT = New DataSet
                SalesMan.Items.Clear()
                E_NameA.Items.Clear()
                E_NameE.Items.Clear()

                ' Each list comes from its own grouped query, so every name appears only once.
                Call Read_To_DataSet("SELECT [NameE] FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code Where ACC_B.Allow = 1 And Employee.Mos = 0 And Employee.UserName = '" & SqlText(E_UserName.Text) & "' Group By [NameE]", "ACC_B_E", DT)
                For i = 0 To DT.Tables("ACC_B_E").Rows.Count - 1
                    E_NameE.Items.Add(DT.Tables("ACC_B_E").Rows(i).Item("NameE").ToString)
                Next
                Call Read_To_DataSet("SELECT [NameA] FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code Where ACC_B.Allow = 1 And Employee.Mos = 0 And Employee.UserName = '" & SqlText(E_UserName.Text) & "' Group By [NameA]", "ACC_B_E", DT)
                For i = 0 To DT.Tables("ACC_B_E").Rows.Count - 1
                    E_NameA.Items.Add(DT.Tables("ACC_B_E").Rows(i).Item("NameA").ToString)
                Next

                Call Read_To_DataSet("SELECT [Name] FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code Where ACC_B.Allow = 1 And Employee.Mos = 0 And Employee.UserName = '" & SqlText(E_UserName.Text) & "' Group By [Name]", "ACC_B_E", DT)
                For i = 0 To DT.Tables("ACC_B_E").Rows.Count - 1
                    SalesMan.Items.Add(DT.Tables("ACC_B_E").Rows(i).Item("Name").ToString)
                Next
                DT.Clear()
            End If
            Is_SP = True
            Call Flex_Ref()
        End If
    End Sub

    Private Sub E_NameE_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles E_NameE.SelectedIndexChanged
        On Error Resume Next
        If Is_SP Then
            Is_SP = False
            SalesMan.Text = ""
            E_NameA.Text = ""
            Dim DT As DataSet
            Dim i As Integer
            ' There are three cases. With nothing chosen, the full lists are reloaded. With NameE
            ' blank, NameA and SalesMan are narrowed by UserName. With a NameE chosen, they are
            ' narrowed by that NameE.
            If E_UserName.Text = "" And E_NameE.Text = "" Then
                Call Read_Text(SalesMan, "Stock_F", "SalesMan")
                Call Read_Text_Where(E_NameA, "Employee", "NameA", " Where Mos = 0")
            Else
                DT = New DataSet
                SalesMan.Items.Clear()
                E_NameA.Items.Clear()
                If E_NameE.Text = "" Then
                    Call Read_To_DataSet("SELECT [NameA] FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code Where ACC_B.Allow = 1 And Employee.Mos = 0 And Employee.UserName = '" & SqlText(E_UserName.Text) & "' Group By [NameA]", "ACC_B_E", DT)
                    For i = 0 To DT.Tables("ACC_B_E").Rows.Count - 1
                        E_NameA.Items.Add(DT.Tables("ACC_B_E").Rows(i).Item("NameA").ToString)
                    Next
                    Call Read_To_DataSet("SELECT [Name] FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code Where ACC_B.Allow = 1 And Employee.Mos = 0 And Employee.UserName = '" & SqlText(E_UserName.Text) & "' Group By [Name]", "ACC_B_E", DT)
                    For i = 0 To DT.Tables("ACC_B_E").Rows.Count - 1
                        SalesMan.Items.Add(DT.Tables("ACC_B_E").Rows(i).Item("Name").ToString)
                    Next
                Else
                    Call Read_To_DataSet("SELECT [NameA] FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code Where ACC_B.Allow = 1 And Employee.Mos = 0 And Employee.NameE = '" & SqlText(E_NameE.Text) & "' Group By [NameA]", "ACC_B_E", DT)
                    For i = 0 To DT.Tables("ACC_B_E").Rows.Count - 1
                        E_NameA.Items.Add(DT.Tables("ACC_B_E").Rows(i).Item("NameA").ToString)
                    Next
                    Call Read_To_DataSet("SELECT [Name] FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code Where ACC_B.Allow = 1 And Employee.Mos = 0 And Employee.NameE = '" & SqlText(E_NameE.Text) & "' Group By [Name]", "ACC_B_E", DT)
                    For i = 0 To DT.Tables("ACC_B_E").Rows.Count - 1
                        SalesMan.Items.Add(DT.Tables("ACC_B_E").Rows(i).Item("Name").ToString)
                    Next
                End If
                DT.Clear()
            End If
            Is_SP = True
            Call Flex_Ref()
        End If
    End Sub

    Private Sub E_NameA_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles E_NameA.SelectedIndexChanged
        On Error Resume Next
        If Is_SP Then
            Is_SP = False
            SalesMan.Text = ""
            SalesMan.Items.Clear()
            Dim DT As DataSet
            Dim i As Integer
            ' Only SalesMan is rebuilt here, filtered by the most specific filled box: NameA
            ' first, then NameE, then UserName. When all three are blank, every salesman from
            ' Stock_F is reloaded.
            If E_UserName.Text = "" And E_NameE.Text = "" And E_NameA.Text = "" Then
                Call Read_Text(SalesMan, "Stock_F", "SalesMan")
            Else
                DT = New DataSet
                If E_NameE.Text = "" And E_NameA.Text = "" Then
                    Call Read_To_DataSet("SELECT [Name] FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code Where ACC_B.Allow = 1 And Employee.Mos = 0 And Employee.UserName = '" & SqlText(E_UserName.Text) & "' Group By [Name]", "ACC_B_E", DT)
                ElseIf E_NameA.Text = "" Then
                    Call Read_To_DataSet("SELECT [Name] FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code Where ACC_B.Allow = 1 And Employee.Mos = 0 And Employee.NameE = '" & SqlText(E_NameE.Text) & "' Group By [Name]", "ACC_B_E", DT)
                Else
                    Call Read_To_DataSet("SELECT [Name] FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code Where ACC_B.Allow = 1 And Employee.Mos = 0 And Employee.NameA = '" & SqlText(E_NameA.Text) & "' Group By [Name]", "ACC_B_E", DT)
                End If
                For i = 0 To DT.Tables("ACC_B_E").Rows.Count - 1
                    SalesMan.Items.Add(DT.Tables("ACC_B_E").Rows(i).Item("Name").ToString)
                Next
                DT.Clear()
            End If
            Is_SP = True
            Call Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' Enter in any filter box or date picker reruns the query; this is how typed filters such as
    ''' SCode, CCode and NumInv take effect.
    ''' </summary>
    Private Sub SName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SalesMan.KeyDown, E_NameA.KeyDown, E_NameE.KeyDown, E_UserName.KeyDown, SCode.KeyDown, CCode.KeyDown, NumInv.KeyDown, FDate.KeyDown, TDate.KeyDown, SGroup.KeyDown, SStock.KeyDown
        If e.KeyCode = Keys.Enter Then Call Flex_Ref()
    End Sub

    Private Sub DG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        ' Enter opens FrmANE6 for the current row just as P04 does, and only while P04 is enabled.
        ' SuppressKeyPress keeps the key from being passed on to the control.
        If e.KeyCode = Keys.Enter And DG.RowCount > 0 And P04.Enabled Then
            Dim frm As New FrmANE6
            e.SuppressKeyPress = True
            GSearch(1) = ""
            New_Edit(3) = P04.Enabled
            Is_Save(3) = False
            T_NumRec = Val(DG(G_NumCode, DG.CurrentRow.Index).Value)
            If Users_Check(10) Then
                frm.Show(Me)
            Else
                frm.ShowDialog(Me)
            End If
        End If
    End Sub

    Private Sub DG_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG.CellDoubleClick
        ' A double-click does the same as P04, under the same enabled test.
        If DG.RowCount > 0 And P04.Enabled Then
            Dim frm As New FrmANE6
            New_Edit(3) = P04.Enabled
            Is_Save(3) = False
            T_NumRec = Val(DG(G_NumCode, DG.CurrentRow.Index).Value)
            If Users_Check(10) Then
                GSearch(1) = ""
                frm.Show(Me)
            Else
                GSearch(1) = ""
                frm.ShowDialog(Me)
            End If
        End If
    End Sub

    Private Sub List1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles List1.MouseDown
        ' On a Shift+left click, List1 is replaced with whatever Change_CheckedListBox returns for
        ' it.
        MyBase.OnMouseDown(e)
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            If (Control.ModifierKeys And Keys.Shift) <> 0 Then
                List1 = Change_CheckedListBox(List1)
            End If
        End If
    End Sub
End Class
