' Reports each salesman's outgoing stock lines over a date range, grouped by manager, supervisor,
' salesman and date, optionally split by item (Option2) and by customer (Label1), and works out
' the salesman's commission from the totals. The filter controls and the two checked lists feed
' Reading_Record, which builds the WHERE text. Flex_Ref adds SELECT and GROUP BY fragments for the
' active database type, loads the rows into DT1 or DT2, and labels and sizes DG's columns by
' position. It then runs a second query over the same SELECT to fill the summary labels. The
' column positions it records (NumGroup, G_NumCode, NCode, NumCode) are read later by the handlers
' that open other forms, and the query parts it leaves in SWhere, STable and SGroupBy are reused
' by P10; Is_SP gates the change handlers so that list refills during load or cascading filter
' changes end in a single refresh.
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient
Imports System.Data.SqlClient
Public Class FrmBAA31

    ''' <summary>
    ''' Xi holds the width change of GroupBox1 during a resize; YY is the running column index while
    ''' Flex_Ref walks DG's columns.
    ''' </summary>
    Dim Xi, YY As Integer
    ''' <summary>
    ''' DT1 receives the rows for the Option1 view and DT2 those for the Option2 view; Flex_Ref
    ''' clears both before each load.
    ''' </summary>
    Dim DT1 As New DataTable
    Dim DT2 As New DataTable
    ''' <summary>
    ''' Sales and Paid hold the summed SSumOut and SSumPaid of the last refresh and are compared
    ''' with the target amount to work out the commission.
    ''' </summary>
    Dim Sales As Double
    Dim Paid As Double
    Dim Ok As Boolean = False
    ''' <summary>
    ''' Refresh gate: the change handlers call Flex_Ref only while this is True, and while it is
    ''' False Reading_Record adds Stock_F_G.Number = 0 to the filter.
    ''' </summary>
    Dim Is_SP As Boolean = False
    ''' <summary>
    ''' Column indexes recorded by Flex_Ref for the columns whose values the open-form handlers read
    ''' from the current row; they are assigned only when the matching view adds those columns.
    ''' </summary>
    Dim NumCode, G_NumCode As Integer
    Dim NumGroup, NCode As Integer
    ''' <summary>
    ''' Query parts of the most recent refresh; P10 sends them again unchanged, so it prints what
    ''' the last Flex_Ref selected rather than what the filters show now.
    ''' </summary>
    Dim SWhere As String
    Dim STable As String
    ''' <summary>
    ''' SELECT fragments for the per-unit quantity sums (sold, returned and free, for two units),
    ''' rebuilt for the active database on each refresh.
    ''' </summary>
    Dim QtyROut1, QtyROut2 As String
    ''' <summary>
    ''' IsPaid, SumPaid and SumOut hold the fragments for the paid marker, the paid amount and the
    ''' sale value; S1, S2 and S3 hold the optional item and customer column lists.
    ''' </summary>
    Dim S3, S4, IsPaid As String
    Dim SumPaid, SumOut, SolRet As String
    Dim QtyOut1, QtyOut2 As String
    Dim S1, S2 As String
    Dim SGroupBy As String
    ''' <summary>
    ''' Unit-name fragments selected as SType1 and SType2.
    ''' </summary>
    Dim Type1, Type2 As String
    Dim QtyEOut1, QtyEOut2 As String

    ''' <summary>
    ''' Escapes text for a quoted SQL literal: each single quote is doubled, so O'Neil becomes
    ''' O''Neil. For MySQL each backslash is also doubled, since MySQL treats the backslash as an
    ''' escape character inside strings.
    ''' </summary>
    Private Function Sql_Text(ByVal S As String) As String
        S = Replace(S, "'", "''")
        If DatabaseType = DBType.MySQL Then S = Replace(S, "\", "\\")
        Return S
    End Function

    ''' <summary>
    ''' Builds the WHERE clause into SS; both the report query and the summary query use it. Date
    ''' bounds are quoted for SQL Server and MySQL but use # delimiters for Access. Each unchecked
    ''' entry in either list excludes that NoInv value. The Like filters wrap the typed text in %,
    ''' so an empty box matches every non-null value. Only CodeInv 0, 2 or 8 pass.
    ''' </summary>
    Private Sub Reading_Record(ByRef SS As String)

        ' A failing statement is skipped, so SS keeps whatever had been built up to that point.
        On Error Resume Next

        If DatabaseType = DBType.SqlServer Then
            SS = " Where [Date] Between '" & Format(FDate.Value, R_Date) & "' And '" & Format(TDate.Value, R_Date) & "'"
        ElseIf DatabaseType = DBType.Access Then
            SS = " Where [Date] Between #" & Format(FDate.Value, R_Date) & "# And #" & Format(TDate.Value, R_Date) & "#"
        ElseIf DatabaseType = DBType.MySQL Then
            SS = " Where [Date] Between '" & Format(FDate.Value, R_Date) & "' And '" & Format(TDate.Value, R_Date) & "'"
        End If

        Dim i As Integer
        For i = 0 To List1.Items.Count - 1
            If List1.GetItemChecked(i) = False Then SS = SS & " And [NoInv] <> '" & List1.Items.Item(i) & "'"
        Next

        For i = 0 To List2.Items.Count - 1
            If List2.GetItemChecked(i) = False Then SS = SS & " And [NoInv] <> '" & List2.Items.Item(i) & "'"
        Next

        ' SCode matches Stock_F_G.Name, which the headers label as the customer name, and CCode
        ' matches G_Name, labelled as the item name. The NumInv text matches either NumInv or
        ' NumOrder.
        SS = SS & " And Stock_F_G.Name Like '%" & Sql_Text(SCode.Text) & "%' And Stock_F_G.G_Name Like '%" & Sql_Text(CCode.Text) _
                        & "%' And (Stock_F_G.NumInv Like '%" & Sql_Text(NumInv.Text) _
                        & "%' Or Stock_F_G.NumOrder Like '%" & Sql_Text(NumInv.Text) _
                        & "%') And ([CodeInv] = 0 Or [CodeInv] = 2 Or [CodeInv] = 8) And [NoInv] <> 'إدخال'"

        ' Stock, manager, supervisor, group, job type and salesman are exact matches, added only
        ' when their box has text.
        If SStock.Text <> "" Then SS = SS & " And Stock_F_G.Stock = '" & Sql_Text(SStock.Text) & "'"

        If E_NameA.Text <> "" Then SS = SS & " And Employee.NameA = '" & Sql_Text(E_NameA.Text) & "'"
        If E_NameE.Text <> "" Then SS = SS & " And Employee.NameE = '" & Sql_Text(E_NameE.Text) & "'"

        If SGroup.Text <> "" Then SS = SS & " And Stock_F_G.SGroup = '" & Sql_Text(SGroup.Text) & "'"
        If E_JobType.Text <> "" Then SS = SS & " And Employee.JobType = '" & Sql_Text(E_JobType.Text) & "'"

        If SalesMan.Text <> "" Then SS = SS & " And Stock_F_G.SalesMan = '" & Sql_Text(SalesMan.Text) & "'"

        If Is_SP = False Then SS = SS & " And Stock_F_G.Number = 0"

        ' For MySQL the finished clause goes through Replace_MySql, so SWhere already holds that
        ' form when Flex_Ref reuses it in the summary query and P10.
        If DatabaseType = DBType.MySQL Then SS = Replace_MySql(SS)

    End Sub

    ''' <summary>
    ''' Places the form 20 px from the top-left and sizes it to FrmMain's toolbar width and window
    ''' height, each less 40; any resulting size change then runs FrmBAA31_SizeChanged.
    ''' </summary>
    Private Sub Auto_Size()
        On Error Resume Next

        Me.Top = 20
        Me.Left = 20
        Me.Width = FrmMain.ToolStrip1.Width - 40
        Me.Height = FrmMain.Height - 40

    End Sub

    ''' <summary>
    ''' Keeps the layout in step with the form width. GroupBox1 is set to the form width less 40,
    ''' and Xi becomes the difference between its new and old width. Controls on the right are moved
    ''' by Xi, and DG, the two name filters, Label12 and SubTotal are widened by Xi. For example, a
    ''' form growing from 1000 to 1200 px takes GroupBox1 from 960 to 1160, so Xi = 200 and each
    ''' moved control shifts 200 px right.
    ''' </summary>
    Private Sub FrmBAA31_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged

        On Error Resume Next

        Xi = GroupBox1.Width
        GroupBox1.Width = Me.Width - 40

        ' Xi must be read both before and after the width change; otherwise every shift would be
        ' the full width instead of the growth.
        Xi = GroupBox1.Width - Xi
        DG.Width = DG.Width + Xi

        Label3.Left = Label3.Left + Xi
        FDate.Left = FDate.Left + Xi
        Label4.Left = Label4.Left + Xi
        TDate.Left = TDate.Left + Xi

        Label6.Left = Label6.Left + Xi
        NumInv.Left = NumInv.Left + Xi

        Option1.Left = Option1.Left + Xi
        Option2.Left = Option2.Left + Xi

        Label5.Left = Label5.Left + Xi
        E_JobType.Left = E_JobType.Left + Xi

        Label2.Left = Label2.Left + Xi
        SalesMan.Left = SalesMan.Left + Xi
        Label7.Left = Label7.Left + Xi

        E_NameA.Left = E_NameA.Left + Xi
        Label10.Left = Label10.Left + Xi

        E_NameE.Left = E_NameE.Left + Xi
        Label11.Left = Label11.Left + Xi

        CCode.Width = CCode.Width + Xi
        Label1.Left = Label1.Left + Xi

        SCode.Width = SCode.Width + Xi
        Label9.Left = Label9.Left + Xi

        ' SGroup is not shifted by Xi but placed a fixed 130 px left of Label9, so it follows
        ' Label9 once Label9 has moved.
        SGroup.Left = Label9.Left - 127 - 3
        Label12.Width = Label12.Width + Xi

        SubTotal.Width = SubTotal.Width + Xi
        ' DG takes the height left below the toolbar and filter box and above SubTotal, less a 62
        ' px margin.
        DG.Height = Me.Height - ToolStrip1.Height - GroupBox1.Height - _
                    SubTotal.Height - 62

        ' The six summary labels each take a sixth of SubTotal's width, rounded by CInt; for
        ' example, 900 px gives 150 each.
        SQtyOut1.Width = CInt(SubTotal.Width / 6)
        SQtyOut2.Width = CInt(SubTotal.Width / 6)
        SQtyOut3.Width = CInt(SubTotal.Width / 6)
        SSumPaid.Width = CInt(SubTotal.Width / 6)
        SSumOut.Width = CInt(SubTotal.Width / 6)
        SSolRet.Width = CInt(SubTotal.Width / 6)

    End Sub

    ''' <summary>
    ''' Sets which actions are available. With rows present, each action follows its permission
    ''' check; with no rows, all are off. View rules then override: P08 reads the NumCode column,
    ''' which exists only when Label1 is checked, and P04 and P11 read G_NumCode, NCode and
    ''' NumGroup, which exist only in the Option2 view.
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
    ''' Rebuilds the whole report. It resets DG and both tables, composes the SELECT and GROUP BY
    ''' fragments for the active database and chosen view, and loads the result. It then sets
    ''' headers and widths by column position and finally fills the summary labels and the
    ''' commission line. Both column walks below assume the exact select order of STable, so any
    ''' fragment added, removed or reordered there must be mirrored in both.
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
        DT1.Clear() : DT2.Clear()
        ' YY starts at -1 so that the first increment lands on column 0.
        YY = -1
        S3 = ""

        ' Option2 adds the item group and item columns (S1) to both SELECT and GROUP BY, which
        ' gives one row per item.
        If Option2.Checked = True Then
            S1 = ", Stock_F_G.SGroup, Stock_F_G.G_NumCode, Stock_F_G.G_Code, Stock_F_G.G_Name"
        End If
        ' With Label1, the customer columns are added to GROUP BY (S3) and selected plainly,
        ' giving one row per customer. Otherwise they are selected through Max, so they do not
        ' split the groups and show the largest value within each group. S2 is therefore never
        ' empty, and the customer headers below are always written.
        If Label1.Checked = True Then
            S3 = ", Stock_F_G.NumCode, Stock_F_G.Code, Stock_F_G.Name"
            S2 = ", Stock_F_G.NumCode AS A_NumCode, Stock_F_G.Code AS A_Code, Stock_F_G.Name AS A_Name"
        Else
            S2 = ", Max(Stock_F_G.NumCode) AS A_NumCode, Max(Stock_F_G.Code) AS A_Code, Max(Stock_F_G.Name) AS A_Name"
        End If

        ' With Users_Check(11), each line's QtyOut is credited to whichever of the item's two
        ' units (Stock_A.Type1 or Type2) equals the line's Type, and each unit column shows that
        ' unit name or is empty. The unit expressions are repeated word for word in GROUP BY
        ' because they are selected without aggregation.
        If Users_Check(11) = True Then

            If DatabaseType = DBType.SqlServer Or DatabaseType = DBType.MySQL Then

                Type1 = ", CASE WHEN Stock_A.Type1 = Stock_F_G.Type THEN Stock_A.Type1 ELSE '' END AS SType1"
                Type2 = ", CASE WHEN Stock_A.Type2 = Stock_F_G.Type THEN Stock_A.Type2 ELSE '' END AS SType2"

                ' Sold means QtyOut > 0 with a non-zero price, returned means QtyOut < 0 with a
                ' non-zero price, and free means QtyIn = 0 with a zero price. For example, a line
                ' with QtyOut 5, UPrice 0 and QtyIn 0 counts only as free, while QtyOut -2 with
                ' UPrice 3 counts only as returned.
                QtyOut1 = ", Round(Sum(CASE WHEN Stock_A.Type1 = Stock_F_G.Type And Stock_F_G.QtyOut > 0 And Stock_F_G.UPrice <> 0 THEN Stock_F_G.QtyOut ELSE 0 END), " & Users_Digits & ") AS SQtyOut1"
                QtyOut2 = ", Round(Sum(CASE WHEN Stock_A.Type2 = Stock_F_G.Type And Stock_F_G.QtyOut > 0 And Stock_F_G.UPrice <> 0 THEN Stock_F_G.QtyOut ELSE 0 END), " & Users_Digits & ") AS SQtyOut2"

                QtyROut1 = ", Round(Sum(CASE WHEN Stock_A.Type1 = Stock_F_G.Type And Stock_F_G.QtyOut < 0 And Stock_F_G.UPrice <> 0 THEN Stock_F_G.QtyOut ELSE 0 END), " & Users_Digits & ") AS SQtyROut1"
                QtyROut2 = ", Round(Sum(CASE WHEN Stock_A.Type2 = Stock_F_G.Type And Stock_F_G.QtyOut < 0 And Stock_F_G.UPrice <> 0 THEN Stock_F_G.QtyOut ELSE 0 END), " & Users_Digits & ") AS SQtyROut2"

                QtyEOut1 = ", Round(Sum(CASE WHEN Stock_A.Type1 = Stock_F_G.Type And Stock_F_G.QtyIn = 0 And Stock_F_G.UPrice = 0 THEN Stock_F_G.QtyOut ELSE 0 END), " & Users_Digits & ") AS SQtyEOut1"
                QtyEOut2 = ", Round(Sum(CASE WHEN Stock_A.Type2 = Stock_F_G.Type And Stock_F_G.QtyIn = 0 And Stock_F_G.UPrice = 0 THEN Stock_F_G.QtyOut ELSE 0 END), " & Users_Digits & ") AS SQtyEOut2"

                SGroupBy = " Group By Employee.NameE, Employee.NameA, Stock_F_G.SalesMan, Stock_F_G.Date" & S1 & S3 & ", CASE WHEN Stock_A.Type1 = Stock_F_G.Type THEN Stock_A.Type1 ELSE '' END, CASE WHEN Stock_A.Type2 = Stock_F_G.Type THEN Stock_A.Type2 ELSE '' END, Employee.Salary, ACC_B.FRased, ACC_B.Mos"

            ElseIf DatabaseType = DBType.Access Then

                ' The same fragments for Access, which uses IIf in place of CASE WHEN.
                Type1 = ", IIf(Stock_A.Type1 = Stock_F_G.Type, Stock_A.Type1, '') AS SType1"
                Type2 = ", IIf(Stock_A.Type2 = Stock_F_G.Type, Stock_A.Type2, '') AS SType2"

                QtyOut1 = ", Round(Sum(IIf(Stock_A.Type1 = Stock_F_G.Type And Stock_F_G.QtyOut > 0 And Stock_F_G.UPrice <> 0, Stock_F_G.QtyOut, 0)), " & Users_Digits & ") AS SQtyOut1"
                QtyOut2 = ", Round(Sum(IIf(Stock_A.Type2 = Stock_F_G.Type And Stock_F_G.QtyOut > 0 And Stock_F_G.UPrice <> 0, Stock_F_G.QtyOut, 0)), " & Users_Digits & ") AS SQtyOut2"
                QtyROut1 = ", Round(Sum(IIf(Stock_A.Type1 = Stock_F_G.Type And Stock_F_G.QtyOut < 0 And Stock_F_G.UPrice <> 0, Stock_F_G.QtyOut, 0)), " & Users_Digits & ") AS SQtyROut1"
                QtyROut2 = ", Round(Sum(IIf(Stock_A.Type2 = Stock_F_G.Type And Stock_F_G.QtyOut < 0 And Stock_F_G.UPrice <> 0, Stock_F_G.QtyOut, 0)), " & Users_Digits & ") AS SQtyROut2"

                QtyEOut1 = ", Round(Sum(IIf(Stock_A.Type1 = Stock_F_G.Type And Stock_F_G.QtyIn = 0 And Stock_F_G.UPrice = 0, Stock_F_G.QtyOut, 0)), " & Users_Digits & ") AS SQtyEOut1"
                QtyEOut2 = ", Round(Sum(IIf(Stock_A.Type2 = Stock_F_G.Type And Stock_F_G.QtyIn = 0 And Stock_F_G.UPrice = 0, Stock_F_G.QtyOut, 0)), " & Users_Digits & ") AS SQtyEOut2"

                SGroupBy = " Group By Employee.NameE, Employee.NameA, Stock_F_G.SalesMan, Stock_F_G.Date" & S1 & S3 & ", IIf(Stock_A.Type1 = Stock_F_G.Type, Stock_A.Type1, ''), IIf(Stock_A.Type2 = Stock_F_G.Type, Stock_A.Type2, ''), Employee.Salary, ACC_B.FRased, ACC_B.Mos"

            End If
        Else

            ' Without Users_Check(11), both unit names come straight from Stock_A. The first set
            ' of sums adds QtyOut and the second adds SerialOut, under the same sold, returned and
            ' free conditions.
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

            SGroupBy = " Group By Employee.NameE, Employee.NameA, Stock_F_G.SalesMan, Stock_F_G.Date" & S1 & S3 & ", Stock_A.Type1, Stock_A.Type2, Employee.Salary, ACC_B.FRased, ACC_B.Mos"

        End If

        ' Sale value counts only lines with QtyIn = 0, and the paid amount counts lines whose
        ' SolNet equals SolPay. Users_Check(33) chooses whether GG_Total is multiplied or divided
        ' by SolM; for example, GG_Total 100 with SolM 4 gives 400 or 25.
        If DatabaseType = DBType.SqlServer Or DatabaseType = DBType.MySQL Then
            If Users_Check(33) = True Then
                SumOut = ", Round(Sum(CASE WHEN Stock_F_G.QtyIn = 0 THEN GG_Total * Stock_F_G.SolM ELSE 0 END), " & Users_Digits & ") AS SSumOut"
                SumPaid = ", Round(Sum(CASE WHEN Stock_F_G.SolNet = Stock_F_G.SolPay THEN GG_Total * Stock_F_G.SolM ELSE 0 END), " & Users_Digits & ") AS SSumPaid"
            Else
                SumOut = ", Round(Sum(CASE WHEN Stock_F_G.QtyIn = 0 THEN GG_Total / Stock_F_G.SolM ELSE 0 END), " & Users_Digits & ") AS SSumOut"
                SumPaid = ", Round(Sum(CASE WHEN Stock_F_G.SolNet = Stock_F_G.SolPay THEN GG_Total / Stock_F_G.SolM ELSE 0 END), " & Users_Digits & ") AS SSumPaid"
            End If
            ' The paid marker is selected unaggregated, so the same expression is appended to
            ' GROUP BY; rows therefore split by whether the line is fully paid.
            IsPaid = ", CASE WHEN Stock_F_G.SolNet = Stock_F_G.SolPay THEN 'مسددة' ELSE '' END AS IsPaid"
            SGroupBy = SGroupBy & ", CASE WHEN Stock_F_G.SolNet = Stock_F_G.SolPay THEN 'مسددة' ELSE '' END"

        ElseIf DatabaseType = DBType.Access Then
            If Users_Check(33) = True Then
                SumOut = ", Round(Sum(IIf(Stock_F_G.QtyIn = 0, GG_Total * Stock_F_G.SolM, 0)), " & Users_Digits & ") AS SSumOut"
                SumPaid = ", Round(Sum(IIf(Stock_F_G.SolNet = Stock_F_G.SolPay, GG_Total * Stock_F_G.SolM, 0)), " & Users_Digits & ") AS SSumPaid"
            Else
                SumOut = ", Round(Sum(IIf(Stock_F_G.QtyIn = 0, GG_Total / Stock_F_G.SolM, 0)), " & Users_Digits & ") AS SSumOut"
                SumPaid = ", Round(Sum(IIf(Stock_F_G.SolNet = Stock_F_G.SolPay, GG_Total / Stock_F_G.SolM, 0)), " & Users_Digits & ") AS SSumPaid"
            End If
            IsPaid = ", IIf(Stock_F_G.SolNet = Stock_F_G.SolPay, 'مسددة', '') AS IsPaid"
            SGroupBy = SGroupBy & ", IIf(Stock_F_G.SolNet = Stock_F_G.SolPay, 'مسددة', '')"
        End If

        ' Column order here fixes every index used below: 4 name and date columns, the 4 optional
        ' item columns, two blocks of sold, returned, free and unit, the sale value, 3 customer
        ' columns, paid status, paid amount and the three commission fields. That is 21 columns
        ' without Option2 and 25 with it, and the last three are always Salary, FRased and Mos.
        STable = "Employee.NameE AS E_NameE, Employee.NameA AS E_NameA, Stock_F_G.SalesMan AS G_SalesMan, Stock_F_G.Date" & _
                    S1 & QtyOut1 & QtyROut1 & QtyEOut1 & Type1 & QtyOut2 & QtyROut2 & QtyEOut2 & Type2 & SumOut & S2 & _
                    IsPaid & SumPaid & " , Employee.Salary AS E_Salary, ACC_B.FRased AS B_FRased, ACC_B.Mos AS B_Mos"

        If DatabaseType = DBType.SqlServer Then

            ' Joins salesman accounts to employees by code and to stock lines by salesman name,
            ' and each line to its item record by G_NumCode. Ordering by salesman and date keeps
            ' each salesman's rows together.
            GSQLCmd = New SqlCommand("SELECT " & STable & " FROM ((ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code) INNER JOIN Stock_F_G ON ACC_B.Name = Stock_F_G.SalesMan) INNER JOIN Stock_A ON Stock_F_G.G_NumCode = Stock_A.Number" & SWhere & SGroupBy _
                                    & " Order By Stock_F_G.SalesMan, Stock_F_G.Date", GSQLConnection)

            ' The checked option decides which table is filled and bound, so each view keeps its
            ' own table.
            If Option1.Checked = True Then
                GDR = GSQLCmd.ExecuteReader
                DT1.Load(GDR)
                DG.DataSource = DT1
            ElseIf Option2.Checked = True Then
                GDR = GSQLCmd.ExecuteReader
                DT2.Load(GDR)
                DG.DataSource = DT2
            End If
            ' The reader is closed before the summary query below reuses the same command and
            ' connection.
            GDR.Close()
            S_Enabled()

        ElseIf DatabaseType = DBType.Access Then

            AccessCmd = New OleDbCommand("SELECT " & STable & " FROM ((ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code) INNER JOIN Stock_F_G ON ACC_B.Name = Stock_F_G.SalesMan) INNER JOIN Stock_A ON Stock_F_G.G_NumCode = Stock_A.Number" & SWhere & SGroupBy _
                                    & " Order By Stock_F_G.SalesMan, Stock_F_G.Date", AccessConnection)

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

            ' For MySQL, the SELECT and GROUP BY parts are passed through Replace_MySql and stored
            ' back, so the summary query and P10 reuse the converted text.
            STable = Replace_MySql(STable) : SGroupBy = Replace_MySql(SGroupBy)
            MySQLCmd = New MySqlCommand("SELECT " & STable & " FROM ((ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code) INNER JOIN Stock_F_G ON ACC_B.Name = Stock_F_G.SalesMan) INNER JOIN Stock_A ON Stock_F_G.G_NumCode = Stock_A.Number" & SWhere & SGroupBy _
                                    & " Order By Stock_F_G.SalesMan, Stock_F_G.Date", MySQLConnection)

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

        ' Headers are assigned by position in STable order: names and date, the optional item
        ' columns, two quantity and unit blocks, sale value, customer columns, paid status and
        ' amount, then target amount, commission rate and commission method.
        YY += 1

        DG.Columns(YY).HeaderText = "إسم المدير" : YY += 1
        DG.Columns(YY).HeaderText = "إسم المشرف" : YY += 1
        DG.Columns(YY).HeaderText = "إسم البائع" : YY += 1
        DG.Columns(YY).HeaderText = "التاريخ"

        If S1 <> "" Then
            YY += 1 : DG.Columns(YY).HeaderText = "المجموعة"
            YY += 1 : DG.Columns(YY).HeaderText = "سجل المادة"
            YY += 1 : DG.Columns(YY).HeaderText = "رمز المادة"
            YY += 1 : DG.Columns(YY).HeaderText = "إسم المادة"
        End If

        YY += 1 : DG.Columns(YY).HeaderText = "الكمية المباعة"
        YY += 1 : DG.Columns(YY).HeaderText = "الكمية المرتجعة"
        YY += 1 : DG.Columns(YY).HeaderText = "الكمية المجانية"
        YY += 1 : DG.Columns(YY).HeaderText = "الوحدة"

        YY += 1 : DG.Columns(YY).HeaderText = "الكمية المباعة"
        YY += 1 : DG.Columns(YY).HeaderText = "الكمية المرتجعة"
        YY += 1 : DG.Columns(YY).HeaderText = "الكمية المجانية"
        YY += 1 : DG.Columns(YY).HeaderText = "الوحدة"

        YY += 1 : DG.Columns(YY).HeaderText = "قيمة المبيع"

        If S2 <> "" Then
            YY += 1 : DG.Columns(YY).HeaderText = "سجل الزبون"
            YY += 1 : DG.Columns(YY).HeaderText = "رمز الزبون"
            YY += 1 : DG.Columns(YY).HeaderText = "إسم الزبون"
        End If

        YY += 1 : DG.Columns(YY).HeaderText = "حالة التسديد"
        YY += 1 : DG.Columns(YY).HeaderText = "مبلغ مسدد"

        YY += 1 : DG.Columns(YY).HeaderText = "مبلغ الهدف"
        YY += 1 : DG.Columns(YY).HeaderText = "نسبة العمولة"
        YY += 1 : DG.Columns(YY).HeaderText = "طريقة حساب العمولة"

        ' The width pass walks the same positions again: Label10 shows or hides column 0, and
        ' Label7 shows or hides column 1.
        If Label10.Checked = True Then
            YY = 0 : DG.Columns(YY).Width = 70
        Else
            YY = 0 : DG.Columns(YY).Visible = False
        End If

        If Label7.Checked = True Then
            YY += 1 : DG.Columns(YY).Width = 70 : YY += 1
        Else
            YY += 1 : DG.Columns(YY).Visible = False : YY += 1
        End If
        ' After the Label7 branch YY is at column 2, the salesman name, which takes all spare
        ' width.
        DG.Columns(YY).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill

        YY += 1 : DG.Columns(YY).Width = 100

        ' The item columns' positions are saved here for P04, P11 and the DG shortcuts. With the
        ' fixed columns before them, they are group at 4, G_NumCode at 5 (hidden) and item code at
        ' 6, with the item name filling spare width.
        If S1 <> "" Then
            YY += 1 : DG.Columns(YY).Width = 90 : NumGroup = YY
            YY += 1 : DG.Columns(YY).Visible = False : G_NumCode = YY
            YY += 1 : DG.Columns(YY).Width = 70 : NCode = YY
            YY += 1 : DG.Columns(YY).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        End If

        ' Sold, returned and free quantities and the unit name for the first unit.
        YY += 1 : DG.Columns(YY).Width = 70
        YY += 1 : DG.Columns(YY).Width = 70
        YY += 1 : DG.Columns(YY).Width = 70
        YY += 1 : DG.Columns(YY).Width = 55

        ' The second unit's block is shown only with Users_Check(9); otherwise its four columns
        ' are hidden but still counted.
        If Users_Check(9) = True Then
            YY += 1 : DG.Columns(YY).Width = 70
            YY += 1 : DG.Columns(YY).Width = 70
            YY += 1 : DG.Columns(YY).Width = 70
            YY += 1 : DG.Columns(YY).Width = 55
        Else
            YY += 1 : DG.Columns(YY).Visible = False
            YY += 1 : DG.Columns(YY).Visible = False
            YY += 1 : DG.Columns(YY).Visible = False
            YY += 1 : DG.Columns(YY).Visible = False
        End If

        ' Sale value column.
        YY += 1 : DG.Columns(YY).Width = 80

        ' Customer columns are visible only when Label1 splits rows by customer. NumCode records
        ' the hidden customer record column that P08 reads.
        If Label1.Checked = True Then
            YY += 1 : DG.Columns(YY).Visible = False : NumCode = YY
            YY += 1 : DG.Columns(YY).Width = 70
            YY += 1 : DG.Columns(YY).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        Else
            YY += 1 : DG.Columns(YY).Visible = False
            YY += 1 : DG.Columns(YY).Visible = False
            YY += 1 : DG.Columns(YY).Visible = False
        End If

        ' Paid status stays visible. The paid amount and the three commission fields are hidden
        ' but can still be read, which the commission lines below rely on.
        YY += 1 : DG.Columns(YY).Width = 70
        YY += 1 : DG.Columns(YY).Visible = False
        YY += 1 : DG.Columns(YY).Visible = False
        YY += 1 : DG.Columns(YY).Visible = False
        YY += 1 : DG.Columns(YY).Visible = False

        ' Summary labels are reset to zero first, so an empty result leaves zeros and shows no
        ' commission.
        Label12.Text = "معلومات البائع"
        SQtyOut1.Text = "كمية المبيعات : 0"
        SQtyOut2.Text = "كمية المرتجعات : 0"
        SQtyOut3.Text = "الكمية المجانية : 0"
        SSumOut.Text = "القيمة الإجمالية : 0"
        SSumPaid.Text = "إجمالي المقبوض : 0"
        SSolRet.Text = "استحقاق البائع : 0"

        ' The summary wraps the same SELECT as a derived table and sums its columns, so the totals
        ' match exactly the grouped rows shown. SQL Server and MySQL require an alias on a derived
        ' table, hence AS STable.
        If DG.RowCount > 0 Then
            If DatabaseType = DBType.SqlServer Then
                GSQLCmd.CommandText = "Select Sum(SQtyOut1) AS SSQtyOut1, Sum(SQtyOut2) AS SSQtyOut2, Sum(SQtyROut1) AS SSQtyROut1, Sum(SQtyROut2) AS SSQtyROut2, Sum(SQtyEOut1) AS SSQtyEOut1, Sum(SQtyEOut2) AS SSQtyEOut2, Sum(SSumOut) AS SSSumOut, Sum(SSumPaid) AS SSumPaid From (SELECT " & STable & " FROM ((ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code) INNER JOIN Stock_F_G ON ACC_B.Name = Stock_F_G.SalesMan) INNER JOIN Stock_A ON Stock_F_G.G_NumCode = Stock_A.Number" & SWhere & SGroupBy & ") AS STable"
                GDR = GSQLCmd.ExecuteReader
                GDR.Read()
                ' Sales and Paid keep the unrounded sums for the commission calculation, while the
                ' labels show values rounded to Users_Digits.
                Sales = GDR.Item("SSSumOut")
                Paid = GDR.Item("SSumPaid")
                SQtyOut1.Text = "كمية المبيعات : " & Math.Round(GDR.Item("SSQtyOut1"), Users_Digits)
                SQtyOut2.Text = "كمية المرتجعات : " & Math.Round(GDR.Item("SSQtyROut1"), Users_Digits)
                SQtyOut3.Text = "الكمية المجانية : " & Math.Round(GDR.Item("SSQtyEOut1"), Users_Digits)
                SSumOut.Text = "القيمة الإجمالية : " & Math.Round(GDR.Item("SSSumOut"), Users_Digits)
                SSumPaid.Text = "إجمالي المقبوض : " & Math.Round(GDR.Item("SSumPaid"), Users_Digits)
                ' Second-unit totals are appended after a slash only when they round to a non-zero
                ' value.
                If Math.Round(GDR.Item("SSQtyOut2"), Users_Digits) <> 0 Then SQtyOut1.Text = SQtyOut1.Text & " / " & Math.Round(GDR.Item("SSQtyOut2"), Users_Digits)
                If Math.Round(GDR.Item("SSQtyROut2"), Users_Digits) <> 0 Then SQtyOut2.Text = SQtyOut2.Text & " / " & Math.Round(GDR.Item("SSQtyROut2"), Users_Digits)
                If Math.Round(GDR.Item("SSQtyEOut2"), Users_Digits) <> 0 Then SQtyOut3.Text = SQtyOut3.Text & " / " & Math.Round(GDR.Item("SSQtyEOut2"), Users_Digits)
                GDR.Close()

            ElseIf DatabaseType = DBType.Access Then
                ' Access runs the same summary without an alias on the derived table.
                AccessCmd.CommandText = "Select Sum(SQtyOut1) AS SSQtyOut1, Sum(SQtyOut2) AS SSQtyOut2, Sum(SQtyROut1) AS SSQtyROut1, Sum(SQtyROut2) AS SSQtyROut2, Sum(SQtyEOut1) AS SSQtyEOut1, Sum(SQtyEOut2) AS SSQtyEOut2, Sum(SSumOut) AS SSSumOut, Sum(SSumPaid) AS SSumPaid From (SELECT " & STable & " FROM ((ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code) INNER JOIN Stock_F_G ON ACC_B.Name = Stock_F_G.SalesMan) INNER JOIN Stock_A ON Stock_F_G.G_NumCode = Stock_A.Number" & SWhere & SGroupBy & ")"
                AccessDR = AccessCmd.ExecuteReader
                AccessDR.Read()
                Sales = AccessDR.Item("SSSumOut")
                Paid = AccessDR.Item("SSumPaid")
                SQtyOut1.Text = "كمية المبيعات : " & Math.Round(AccessDR.Item("SSQtyOut1"), Users_Digits)
                SQtyOut2.Text = "كمية المرتجعات : " & Math.Round(AccessDR.Item("SSQtyROut1"), Users_Digits)
                SQtyOut3.Text = "الكمية المجانية : " & Math.Round(AccessDR.Item("SSQtyEOut1"), Users_Digits)
                SSumOut.Text = "القيمة الإجمالية : " & Math.Round(AccessDR.Item("SSSumOut"), Users_Digits)
                SSumPaid.Text = "إجمالي المقبوض : " & Math.Round(AccessDR.Item("SSumPaid"), Users_Digits)
                If Math.Round(AccessDR.Item("SSQtyOut2"), Users_Digits) <> 0 Then SQtyOut1.Text = SQtyOut1.Text & " / " & Math.Round(AccessDR.Item("SSQtyOut2"), Users_Digits)
                If Math.Round(AccessDR.Item("SSQtyROut2"), Users_Digits) <> 0 Then SQtyOut2.Text = SQtyOut2.Text & " / " & Math.Round(AccessDR.Item("SSQtyROut2"), Users_Digits)
                If Math.Round(AccessDR.Item("SSQtyEOut2"), Users_Digits) <> 0 Then SQtyOut3.Text = SQtyOut3.Text & " / " & Math.Round(AccessDR.Item("SSQtyEOut2"), Users_Digits)

                AccessDR.Close()

            ElseIf DatabaseType = DBType.MySQL Then
                MySQLCmd.CommandText = "Select Sum(SQtyOut1) AS SSQtyOut1, Sum(SQtyOut2) AS SSQtyOut2, Sum(SQtyROut1) AS SSQtyROut1, Sum(SQtyROut2) AS SSQtyROut2, Sum(SQtyEOut1) AS SSQtyEOut1, Sum(SQtyEOut2) AS SSQtyEOut2, Sum(SSumOut) AS SSSumOut, Sum(SSumPaid) AS SSumPaid From (SELECT " & STable & " FROM ((ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code) INNER JOIN Stock_F_G ON ACC_B.Name = Stock_F_G.SalesMan) INNER JOIN Stock_A ON Stock_F_G.G_NumCode = Stock_A.Number" & SWhere & SGroupBy & ") AS STable"
                MyDR = MySQLCmd.ExecuteReader
                MyDR.Read()
                Sales = CType(MyDR.Item("SSSumOut"), Double)
                Paid = CType(MyDR.Item("SSumPaid"), Double)
                SQtyOut1.Text = "كمية المبيعات : " & Math.Round(MyDR.Item("SSQtyOut1"), Users_Digits)
                SQtyOut2.Text = "كمية المرتجعات : " & Math.Round(MyDR.Item("SSQtyROut1"), Users_Digits)
                SQtyOut3.Text = "الكمية المجانية : " & Math.Round(MyDR.Item("SSQtyEOut1"), Users_Digits)
                SSumOut.Text = "القيمة الإجمالية : " & Math.Round(MyDR.Item("SSSumOut"), Users_Digits)
                SSumPaid.Text = "إجمالي المقبوض : " & Math.Round(MyDR.Item("SSumPaid"), Users_Digits)
                If Math.Round(MyDR.Item("SSQtyOut2"), Users_Digits) <> 0 Then SQtyOut1.Text = SQtyOut1.Text & " / " & Math.Round(MyDR.Item("SSQtyOut2"), Users_Digits)
                If Math.Round(MyDR.Item("SSQtyROut2"), Users_Digits) <> 0 Then SQtyOut2.Text = SQtyOut2.Text & " / " & Math.Round(MyDR.Item("SSQtyROut2"), Users_Digits)
                If Math.Round(MyDR.Item("SSQtyEOut2"), Users_Digits) <> 0 Then SQtyOut3.Text = SQtyOut3.Text & " / " & Math.Round(MyDR.Item("SSQtyEOut2"), Users_Digits)

                MyDR.Close()
            End If

            ' Commission is shown only when a single salesman is filtered, because it reads the
            ' target amount, rate and method from the last three columns of row 0. Method 1 pays
            ' on sales and any other value pays on collections; only the excess over the target
            ' earns the rate. For example, Sales 12000, target 10000 and rate 5 give (12000 -
            ' 10000) * 5 / 100 = 100; at or below the target the label stays at 0.
            If SalesMan.Text <> "" Then
                Label12.Text = "مبلغ الهدف : " & Val(DG.Item(DG.ColumnCount - 3, 0).Value) & " - نسبة العمولة : " & Val(DG.Item(DG.ColumnCount - 2, 0).Value) & " % - "
                If Val(DG.Item(DG.ColumnCount - 1, 0).Value) = 1 Then Label12.Text = Label12.Text & "تحسب على المبيعات" Else Label12.Text = Label12.Text & "تحسب على التحصيل"
                If Val(DG.Item(DG.ColumnCount - 1, 0).Value) = 1 And Sales > Val(DG.Item(DG.ColumnCount - 3, 0).Value) Then
                    SSolRet.Text = "استحقاق البائع : " & Math.Round(((Sales - Val(DG.Item(DG.ColumnCount - 3, 0).Value)) * Val(DG.Item(DG.ColumnCount - 2, 0).Value)) / 100, Users_Digits)
                ElseIf Val(DG.Item(DG.ColumnCount - 1, 0).Value) <> 1 And Paid > Val(DG.Item(DG.ColumnCount - 3, 0).Value) Then
                    SSolRet.Text = "استحقاق البائع : " & Math.Round(((Paid - Val(DG.Item(DG.ColumnCount - 3, 0).Value)) * Val(DG.Item(DG.ColumnCount - 2, 0).Value)) / 100, Users_Digits)
                End If
            End If

        End If
        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Sets the row colours on every formatting event: non-alternating rows cyan, alternating rows
    ''' white.
    ''' </summary>
    Private Sub DG_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting

        DG.DefaultCellStyle.BackColor = Color.Cyan
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White

    End Sub

    ''' <summary>
    ''' Fills the two checked lists of transaction types. List1 gets only the types the user's
    ''' permissions allow, all checked, while List2 always gets all five types, checked only when
    ''' permitted. Reading_Record excludes every unchecked entry of either list, so a type without
    ''' permission is excluded from the report by default. The first two entries share permission
    ''' 61.
    ''' </summary>
    Private Sub Add_List1()

        On Error Resume Next

        List1.Items.Clear() : List2.Items.Clear()

        If Users_CheckL(61) = True Then
            List1.Items.Add("مبيعات", True)
            List1.Items.Add("مر.مبيعات", True)
            List2.Items.Add("مبيعات", True)
            List2.Items.Add("مر.مبيعات", True)
        Else
            List2.Items.Add("مبيعات", False)
            List2.Items.Add("مر.مبيعات", False)
        End If

        If Users_CheckL(71) = True Then
            List1.Items.Add("إخراج", True)
            List2.Items.Add("إخراج", True)
        Else
            List2.Items.Add("إخراج", False)
        End If

        If Users_EmpChk(31) = True Then
            List1.Items.Add("مر.إخراج", True)
            List2.Items.Add("مر.إخراج", True)
        Else
            List2.Items.Add("مر.إخراج", False)
        End If

        If Users_CheckL(101) = True Then
            List1.Items.Add("نقاط البيع", True)
            List2.Items.Add("نقاط البيع", True)
        Else
            List2.Items.Add("نقاط البيع", False)
        End If

        ' Setting the selection raises List1's SelectedValueChanged; during Load Is_SP is still
        ' False at this point, so no refresh runs yet.
        List1.SelectedIndex = 0 : List2.SelectedIndex = 0

    End Sub

    ''' <summary>
    ''' Escape closes the form and F5 reruns the report.
    ''' </summary>
    Private Sub FrmBAA31_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        If e.KeyCode = Keys.Escape Then Me.Close()
        If e.KeyCode = Keys.F5 Then Flex_Ref()

    End Sub

    ''' <summary>
    ''' Loads the filter lists with Is_SP False so their change events do not each rerun the report,
    ''' sizes the form, then opens the gate and builds the report once.
    ''' </summary>
    Private Sub FrmBAA31_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Is_SP = False

        Get_Dates(FDate.Value, TDate.Value, "Stock_F")

        Add_List1()
        Read_Text(SalesMan, "Stock_F", "SalesMan")
        Read_Text_Where(E_NameA, "Employee", "NameA", " Where Mos = 0")
        Read_Text_Where(E_NameE, "Employee", "NameE", " Where Mos = 0")
        Read_SGroup(SGroup)
        Read_Stock(SStock)

        Call Auto_Size()

        Is_SP = True

        Flex_Ref()

    End Sub

    ''' <summary>
    ''' Empties both result tables as the form closes.
    ''' </summary>
    Private Sub FrmBAA31_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        DT1.Clear() : DT2.Clear()
    End Sub

    Private Sub P01_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P01.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Opens FrmANA6 for the current row's item record, taken from the G_NumCode column, which
    ''' exists only in the Option2 view where P04 can be enabled. The shared flags Is_Save(3),
    ''' New_Edit(3) and GSearch(1) are set first, and New_Edit(3) takes P04's enabled state.
    ''' Users_Check(10) chooses a modeless Show or a modal ShowDialog.
    ''' </summary>
    Private Sub P04_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P04.Click

        On Error Resume Next

        If DG.RowCount = 0 Then Exit Sub
        Dim F As New FrmANA6

        ' الحركات المختارة
        DG.Focus()

        Is_Save(3) = False
        New_Edit(3) = P04.Enabled
        GSearch(1) = ""

        ' Val turns an empty or non-numeric cell into 0.
        T_NumRec = Val(DG.Item(G_NumCode, DG.CurrentRow.Index).Value)
        If Users_Check(10) = True Then F.Show(Me) Else F.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' Prints DG with a header built from the date range and a footer that joins the six summary
    ''' label texts.
    ''' </summary>
    Private Sub P06_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P06.Click

        Header = "كشف مبيعات البائع - خلال الفترة من " & FDate.Value & " ولغاية " & TDate.Value
        Footer = SQtyOut1.Text & "    " & SQtyOut2.Text & "    " & SQtyOut3.Text & "    " & SSumOut.Text & "    " & SSumPaid.Text & "    " & SSolRet.Text

        Call Print_DataGridView(DG)

    End Sub

    ''' <summary>
    ''' Runs Get_Dates on the two date controls with Stock_F, then rebuilds the report.
    ''' </summary>
    Private Sub P07_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P07.Click
        Call Get_Dates(FDate.Value, TDate.Value, "Stock_F") : Flex_Ref()
    End Sub

    ''' <summary>
    ''' Opens FrmANA2 for the current row's customer record from the NumCode column, which exists
    ''' only when Label1 is checked. A value of 0, which Val gives for an empty cell, opens nothing.
    ''' </summary>
    Private Sub P08_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P08.Click
        On Error Resume Next

        If DG.RowCount = 0 Then Exit Sub
        Dim F As New FrmANA2

        ' الحركة المختارة
        New_Edit(1) = P08.Enabled

        GSearch(2) = ""
        tCodeR = ""
        DG.Focus()

        Is_Save(1) = False
        T_NumRec = Val(DG.Item(NumCode, DG.CurrentRow.Index).Value)
        If T_NumRec = 0 Then Exit Sub
        If Users_Check(10) = True Then F.Show(Me) Else F.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' Hands DG to ExpExcelA and shows it modally.
    ''' </summary>
    Private Sub P09_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P09.Click

        ExpExcelA.DG = DG
        ExpExcelA.ShowDialog(Me)

    End Sub

    ''' <summary>
    ''' Loads the last refresh's SELECT, WHERE and GROUP BY into DS under the table name FrmIA31. It
    ''' prints with Print_Crystal using 84 for the Option1 view and 85 otherwise; filter changes
    ''' made since the last refresh are not included.
    ''' </summary>
    Private Sub P10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P10.Click

        Dim DS As New DataSet
        Read_To_DataSet("SELECT " & STable & " FROM ((ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code) INNER JOIN Stock_F_G ON ACC_B.Name = Stock_F_G.SalesMan) INNER JOIN Stock_A ON Stock_F_G.G_NumCode = Stock_A.Number" & SWhere & SGroupBy & " Order By Stock_F_G.SalesMan, Stock_F_G.Date", "FrmIA31", DS)

        If Option1.Checked = True Then
            Call Print_Crystal(DS, 84, True)
            DS.Clear()
        Else
            Call Print_Crystal(DS, 85, True)
            DS.Clear()
        End If

    End Sub

    ''' <summary>
    ''' Opens FrmBAA44 for the current row's item. The item code (NCode column) and group (NumGroup
    ''' column) are passed in tCode and tGroup, with tColor and tMensure cleared. Both columns exist
    ''' only in the Option2 view, the only view in which P11 can be enabled.
    ''' </summary>
    Private Sub P11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P11.Click

        On Error Resume Next

        If DG.RowCount > 0 Then
            Dim F As New FrmBAA44
            DG.Focus()
            tColor = ""
            tMensure = ""
            tCode = DG.Item(NCode, DG.CurrentRow.Index).Value
            tGroup = DG.Item(NumGroup, DG.CurrentRow.Index).Value
            If Users_Check(10) = True Then F.Show(Me) Else F.ShowDialog(Me)
        End If
    End Sub

    ''' <summary>
    ''' Label1, Label10 and Label7 each change which columns exist or show, so any toggle rebuilds
    ''' the report; unlike the combo handlers, this one does not check Is_SP.
    ''' </summary>
    Private Sub Label1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label1.CheckedChanged, Label10.CheckedChanged, Label7.CheckedChanged
        Call Flex_Ref()
    End Sub

    ''' <summary>
    ''' Switching the view changes the column set, so a change in either option rebuilds the report.
    ''' </summary>
    Private Sub Option1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Option2.CheckedChanged, Option1.CheckedChanged
        Call Flex_Ref()
    End Sub

    Private Sub List1_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles List1.SelectedValueChanged
        If Is_SP = True Then Call Flex_Ref()
    End Sub

    ''' <summary>
    ''' Choosing a stock, group or salesman reruns the report only while the gate is open.
    ''' </summary>
    Private Sub SGroup_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SStock.SelectedIndexChanged, SGroup.SelectedIndexChanged, SalesMan.SelectedIndexChanged
        If Is_SP = True Then Flex_Ref()
    End Sub

    ''' <summary>
    ''' Narrows the manager, supervisor and salesman lists to the chosen job type. The gate is
    ''' closed while the three boxes are cleared and refilled, so their own change handlers do not
    ''' refresh, then opened again for one final refresh. An empty job type restores the full lists.
    ''' </summary>
    Private Sub E_JobType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles E_JobType.SelectedIndexChanged

        On Error Resume Next

        If Is_SP = True Then

            Is_SP = False
            SalesMan.Text = ""
            E_NameA.Text = "" : E_NameE.Text = ""

            If E_JobType.Text = "" Then
                Read_Text(SalesMan, "Stock_F", "SalesMan")
                Read_Text_Where(E_NameA, "Employee", "NameA", " Where Mos = 0")
                Read_Text_Where(E_NameE, "Employee", "NameE", " Where Mos = 0")
            Else

                Dim DS As New DataSet, i As Integer
                SalesMan.Items.Clear()
                E_NameA.Items.Clear()
                E_NameE.Items.Clear()

                ' Only accounts with ACC_B.Allow = 1 and employees with Mos = 0 are listed, and
                ' GROUP BY leaves each name once.
                Read_To_DataSet("SELECT [NameE] FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code Where ACC_B.Allow = 1 And Employee.Mos = 0 And Employee.JobType = '" & Sql_Text(E_JobType.Text) & "' Group By [NameE]", "ACC_B_E", DS)
                For i = 0 To DS.Tables("ACC_B_E").Rows.Count - 1
                    E_NameE.Items.Add(DS.Tables("ACC_B_E").Rows.Item(i).Item("NameE").ToString)
                Next

                Read_To_DataSet("SELECT [NameA] FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code Where ACC_B.Allow = 1 And Employee.Mos = 0 And Employee.JobType = '" & Sql_Text(E_JobType.Text) & "' Group By [NameA]", "ACC_B_E", DS)
                For i = 0 To DS.Tables("ACC_B_E").Rows.Count - 1
                    E_NameA.Items.Add(DS.Tables("ACC_B_E").Rows.Item(i).Item("NameA").ToString)
                Next

                Read_To_DataSet("SELECT [Name] FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code Where ACC_B.Allow = 1 And Employee.Mos = 0 And Employee.JobType = '" & Sql_Text(E_JobType.Text) & "' Group By [Name]", "ACC_B_E", DS)
                For i = 0 To DS.Tables("ACC_B_E").Rows.Count - 1
                    SalesMan.Items.Add(DS.Tables("ACC_B_E").Rows.Item(i).Item("Name").ToString)
                Next
                DS.Clear()
            End If
            ' The gate is reopened before the refresh so that later selections act again.
            Is_SP = True
            Flex_Ref()
        End If

    End Sub

    ''' <summary>
    ''' Cascades a manager choice. The supervisor and salesman lists are narrowed to the chosen
    ''' NameE, or to the job type when NameE is empty but a job type is set; with neither, the full
    ''' lists return. The manager list itself is left as it is, and the gate again limits the work
    ''' to one final refresh.
    ''' </summary>
    Private Sub E_NameE_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles E_NameE.SelectedIndexChanged

        On Error Resume Next

        If Is_SP = True Then

            Is_SP = False
            SalesMan.Text = ""
            E_NameA.Text = ""

            If E_JobType.Text = "" And E_NameE.Text = "" Then
                Read_Text(SalesMan, "Stock_F", "SalesMan")
                Read_Text_Where(E_NameA, "Employee", "NameA", " Where Mos = 0")
            Else

                Dim DS As New DataSet, i As Integer

                SalesMan.Items.Clear()
                E_NameA.Items.Clear()

                If E_NameE.Text = "" Then

                    Read_To_DataSet("SELECT [NameA] FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code Where ACC_B.Allow = 1 And Employee.Mos = 0 And Employee.JobType = '" & Sql_Text(E_JobType.Text) & "' Group By [NameA]", "ACC_B_E", DS)
                    For i = 0 To DS.Tables("ACC_B_E").Rows.Count - 1
                        E_NameA.Items.Add(DS.Tables("ACC_B_E").Rows.Item(i).Item("NameA").ToString)
                    Next

                    Read_To_DataSet("SELECT [Name] FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code Where ACC_B.Allow = 1 And Employee.Mos = 0 And Employee.JobType = '" & Sql_Text(E_JobType.Text) & "' Group By [Name]", "ACC_B_E", DS)
                    For i = 0 To DS.Tables("ACC_B_E").Rows.Count - 1
                        SalesMan.Items.Add(DS.Tables("ACC_B_E").Rows.Item(i).Item("Name").ToString)
                    Next
                Else

                    Read_To_DataSet("SELECT [NameA] FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code Where ACC_B.Allow = 1 And Employee.Mos = 0 And Employee.NameE = '" & Sql_Text(E_NameE.Text) & "' Group By [NameA]", "ACC_B_E", DS)
                    For i = 0 To DS.Tables("ACC_B_E").Rows.Count - 1
                        E_NameA.Items.Add(DS.Tables("ACC_B_E").Rows.Item(i).Item("NameA").ToString)
                    Next

                    Read_To_DataSet("SELECT [Name] FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code Where ACC_B.Allow = 1 And Employee.Mos = 0 And Employee.NameE = '" & Sql_Text(E_NameE.Text) & "' Group By [Name]", "ACC_B_E", DS)
                    For i = 0 To DS.Tables("ACC_B_E").Rows.Count - 1
                        SalesMan.Items.Add(DS.Tables("ACC_B_E").Rows.Item(i).Item("Name").ToString)
                    Next
                End If

                DS.Clear()
            End If

            Is_SP = True
            Flex_Ref()
        End If

    End Sub

    ''' <summary>
    ''' Refills only the salesman list from the most specific choice available: supervisor name
    ''' first, then manager name, then job type. With none chosen, the full salesman list returns,
    ''' and one refresh follows.
    ''' </summary>
    Private Sub E_NameA_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles E_NameA.SelectedIndexChanged

        On Error Resume Next

        If Is_SP = True Then

            Is_SP = False
            SalesMan.Text = ""
            SalesMan.Items.Clear()

            If E_JobType.Text = "" And E_NameE.Text = "" And E_NameA.Text = "" Then
                Read_Text(SalesMan, "Stock_F", "SalesMan")
            Else

                Dim DS As New DataSet, i As Integer

                If E_NameE.Text = "" And E_NameA.Text = "" Then
                    Read_To_DataSet("SELECT [Name] FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code Where ACC_B.Allow = 1 And Employee.Mos = 0 And Employee.JobType = '" & Sql_Text(E_JobType.Text) & "' Group By [Name]", "ACC_B_E", DS)
                ElseIf E_NameA.Text = "" Then
                    Read_To_DataSet("SELECT [Name] FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code Where ACC_B.Allow = 1 And Employee.Mos = 0 And Employee.NameE = '" & Sql_Text(E_NameE.Text) & "' Group By [Name]", "ACC_B_E", DS)
                Else
                    Read_To_DataSet("SELECT [Name] FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code Where ACC_B.Allow = 1 And Employee.Mos = 0 And Employee.NameA = '" & Sql_Text(E_NameA.Text) & "' Group By [Name]", "ACC_B_E", DS)
                End If

                For i = 0 To DS.Tables("ACC_B_E").Rows.Count - 1
                    SalesMan.Items.Add(DS.Tables("ACC_B_E").Rows.Item(i).Item("Name").ToString)
                Next

                DS.Clear()
            End If

            Is_SP = True
            Flex_Ref()
        End If

    End Sub

    ''' <summary>
    ''' Enter in any filter box reruns the report; this is how typed filters such as SCode, CCode
    ''' and NumInv take effect.
    ''' </summary>
    Private Sub SName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SCode.KeyDown, CCode.KeyDown, NumInv.KeyDown, FDate.KeyDown, TDate.KeyDown, SalesMan.KeyDown, SGroup.KeyDown, SStock.KeyDown, E_JobType.KeyDown, E_NameE.KeyDown, E_NameA.KeyDown
        If e.KeyCode = Keys.Enter Then
            Call Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' Enter on a row opens FrmANA6 like P04, under the same enabled state and shared flags;
    ''' SuppressKeyPress keeps the key from being processed further by DG.
    ''' </summary>
    Private Sub DG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        If e.KeyCode = Keys.Enter And DG.RowCount > 0 And P04.Enabled = True Then
            Dim F As New FrmANA6
            e.SuppressKeyPress = True
            GSearch(1) = ""
            New_Edit(3) = P04.Enabled
            Is_Save(3) = False
            T_NumRec = Val(DG.Item(G_NumCode, DG.CurrentRow.Index).Value)
            If Users_Check(10) = True Then F.Show(Me) Else F.ShowDialog(Me)
        End If
    End Sub

    ''' <summary>
    ''' Double-clicking any cell opens FrmANA6 for the current row, with the same checks and shared
    ''' flags as P04; GSearch(1) is cleared in both branches.
    ''' </summary>
    Private Sub DG_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG.CellDoubleClick
        If DG.RowCount > 0 And P04.Enabled = True Then
            Dim F As New FrmANA6
            New_Edit(3) = P04.Enabled
            Is_Save(3) = False
            T_NumRec = Val(DG.Item(G_NumCode, DG.CurrentRow.Index).Value)
            If Users_Check(10) = True Then
                GSearch(1) = ""
                F.Show(Me)
            Else
                GSearch(1) = ""
                F.ShowDialog(Me)
            End If
        End If
    End Sub

    ''' <summary>
    ''' A Shift+left click replaces List1 with the list returned by Change_CheckedListBox(List1);
    ''' other clicks are left to List1's normal handling.
    ''' </summary>
    Private Sub List1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles List1.MouseDown
        MyBase.OnMouseDown(e)
        If e.Button = MouseButtons.Left Then
            If ((ModifierKeys And Keys.Shift) <> 0) Then
                List1 = Change_CheckedListBox(List1)
            End If
        End If
    End Sub

End Class
