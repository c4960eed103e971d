' Builds and shows a sales report per employee over a date range, grouped by Employee.NameE and
' date and, depending on the check boxes and options, also by item group, item, salesman and
' NameA, then fills the summary labels and a commission figure. The filter controls feed
' Reading_Record, which writes the WHERE clause into SWhere. Flex_Ref adds the select list
' (STable) and GROUP BY (SGroupBy) for the active engine, loads the result into DT1 or DT2, and
' labels and sizes the grid's columns by position. These three strings stay in fields so the
' preview handler can rerun the same query. The column-index fields set during Flex_Ref are read
' later by the row drill-down handlers. Is_SP holds back refreshes while combo boxes are being
' loaded or refilled.
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient

Public Class FrmBAA33
    ''' <summary>
    ''' Xi is the change in GroupBox1's width during the last resize. YY is a running column index,
    ''' set to -1 before headers are written so the first increment gives column 0.
    ''' </summary>
    Dim Xi, YY As Integer
    ''' <summary>
    ''' DT1 holds the result when Option1 is checked and DT2 when Option2 is. Both are cleared at
    ''' the start of every refresh and when the form closes.
    ''' </summary>
    Dim DT1 As New DataTable
    Dim DT2 As New DataTable
    ''' <summary>
    ''' Sales and Paid hold the grand totals of SSumOut and SSumPaid for the commission figure.
    ''' Is_SP is False while lists are being filled, so the change handlers skip Flex_Ref. NumCode,
    ''' G_NumCode, NumGroup and NCode are grid column indices recorded during Flex_Ref for the row
    ''' handlers.
    ''' </summary>
    Private Sales, Paid As Double, Ok, Is_SP As Boolean, NumCode, G_NumCode, NumGroup As Integer, NCode As Integer
    ''' <summary>
    ''' Each string is an SQL fragment rebuilt by Flex_Ref. Most start with a comma, so they can be
    ''' appended to a select list or GROUP BY without checks, and an empty string simply drops that
    ''' part.
    ''' </summary>
    Dim IsPaid, SumPaid, SumOut, SolRet, QtyOut1, QtyOut2, S1, S2, SGroupBy As String
    ''' <summary>
    ''' SWhere, STable and SGroupBy, combined with the fixed four-table join, form the report query.
    ''' P10_Click reuses them exactly as they were last built.
    ''' </summary>
    Dim Type1, Type2, QtyEOut1, QtyEOut2, SWhere, STable, QtyROut1, QtyROut2 As String
    Dim S3, S4, S5, S6, S7 As String

    ''' <summary>
    ''' Escapes text for a single-quoted SQL literal by doubling each quote; for MySQL each
    ''' backslash is doubled as well. Example: a\b'c becomes a\\b''c under MySQL and a\b''c for the
    ''' other engines.
    ''' </summary>
    Private Function Sql_Value(ByVal S As String) As String
        If DatabaseType = DBType.MySQL Then S = Replace(S, "\", "\\")
        Return Replace(S, "'", "''")
    End Function

    ''' <summary>
    ''' Writes the WHERE clause into SS. It holds the date range with the delimiters of the active
    ''' engine, one exclusion per unchecked list entry, LIKE tests on item name, group name and
    ''' invoice or order number, and an equality test for each filter combo that has text.
    ''' </summary>
    Private Sub Reading_Record(ByRef SS As String)
        On Error Resume Next
        If DatabaseType = DBType.SqlServer Then
            ' SQL Server and MySQL take the dates as quoted strings, while Access takes
            ' #-delimited literals. Both bounds are formatted with R_Date, and Between includes
            ' both ends.
            SS = " Where [Date] Between '" & Format(FDate.Value, R_Date) & "' And '" & Format(TDate.Value, R_Date) & "'"
        ElseIf (DatabaseType = DBType.Access) Then
            SS = " Where [Date] Between #" & Format(FDate.Value, R_Date) & "# And #" & Format(TDate.Value, R_Date) & "#"
        ElseIf DatabaseType = DBType.MySQL Then
            SS = " Where [Date] Between '" & Format(FDate.Value, R_Date) & "' And '" & Format(TDate.Value, R_Date) & "'"
        End If

        Dim ICounter As Integer

        ' A document type that is unchecked in List1 or in List2 is excluded, so its rows remain
        ' only if it is checked in every list that holds it. List2 also carries unchecked entries
        ' for the types Add_List1 leaves out of List1, so those are always excluded.
        For ICounter = 0 To List1.Items.Count - 1
            If Not List1.GetItemChecked(ICounter) Then
                SS = SS & " And [NoInv] <> '" & List1.Items(ICounter) & "'"
            End If
        Next

        For ICounter = 0 To List2.Items.Count - 1
            If Not List2.GetItemChecked(ICounter) Then
                SS = SS & " And [NoInv] <> '" & List2.Items(ICounter) & "'"
            End If
        Next

        ' The three text-box filters are always added. An empty box gives '%%', which matches any
        ' non-null value. CodeInv is limited to 0, 2 or 8, and one fixed NoInv value is always
        ' excluded.
        SS = SS & " And Stock_F_G.Name Like '%" & Sql_Value(SCode.Text) & "%' And Stock_F_G.G_Name Like '%" & _
            Sql_Value(CCode.Text) & "%' And (Stock_F_G.NumInv Like '%" & Sql_Value(NumInv.Text) & "%' Or Stock_F_G.NumOrder Like '%" & _
            Sql_Value(NumInv.Text) & "%') And ([CodeInv] = 0 Or [CodeInv] = 2 Or [CodeInv] = 8) And [NoInv] <> 'إدخال'"

        ' The combo filters below are exact matches and are added only when the combo has text.
        If SStock.Text <> "" Then
            SS = SS & " And Stock_F_G.Stock = '" & Sql_Value(SStock.Text) & "'"
        End If

        If E_NameA.Text <> "" Then
            SS = SS & " And Employee.NameA = '" & Sql_Value(E_NameA.Text) & "'"
        End If

        If E_NameE.Text <> "" Then
            SS = SS & " And Employee.NameE = '" & Sql_Value(E_NameE.Text) & "'"
        End If

        If SGroup.Text <> "" Then
            SS = SS & " And Stock_F_G.SGroup = '" & Sql_Value(SGroup.Text) & "'"
        End If

        If E_JobType.Text <> "" Then
            SS = SS & " And Employee.JobType = '" & Sql_Value(E_JobType.Text) & "'"
        End If

        If SalesMan.Text <> "" Then
            SS = SS & " And Stock_F_G.SalesMan = '" & Sql_Value(SalesMan.Text) & "'"
        End If

        ' While Is_SP is False, the clause also keeps only rows whose Stock_F_G.Number is 0.
        If Is_SP = False Then
            SS = SS & " And Stock_F_G.Number = 0"
        End If

        ' For MySQL the finished clause goes through Replace_MySql, just as STable and SGroupBy do
        ' before the MySQL query is built.
        If DatabaseType = DBType.MySQL Then
            SS = Replace_MySql(SS)
        End If
    End Sub

    ''' <summary>
    ''' Places the form at 20,20 and sizes it from FrmMain, with 40 pixels less than its toolbar
    ''' width and its height.
    ''' </summary>
    Private Sub Auto_Size()
        On Error Resume Next

        Me.Top = 20 : Me.Left = 20
        Me.Width = FrmMain.ToolStrip1.Width - 40
        Me.Height = FrmMain.Height - 40
    End Sub

    ''' <summary>
    ''' Stretches GroupBox1 with the form and moves or widens its controls by the same amount.
    ''' Example: if GroupBox1 is 900 wide and the form is resized to 1040, its new width is 1000 and
    ''' Xi becomes 100. Each label and filter then shifts 100 pixels right, and the grid and the two
    ''' text boxes grow by 100.
    ''' </summary>
    Private Sub FrmBAA33_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        On Error Resume Next
        ' Xi holds the old width first, so the difference can be taken after the new width is set.
        Xi = GroupBox1.Width

        GroupBox1.Width = Me.Width - 40
        Xi = GroupBox1.Width - Xi

        DG.Width = DG.Width + Xi
        '---------------------------------------
        Label3.Left = Label3.Left + Xi
        FDate.Left = FDate.Left + Xi
        '---------------------------------------
        Label4.Left = Label4.Left + Xi
        TDate.Left = TDate.Left + Xi
        '---------------------------------------
        Label6.Left = Label6.Left + Xi
        NumInv.Left = NumInv.Left + Xi
        '---------------------------------------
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
        '---------------------------------------
        Label11.Left = Label11.Left + Xi
        CCode.Width = CCode.Width + Xi

        Label1.Left = Label1.Left + Xi
        SCode.Width = SCode.Width + Xi

        Label9.Left = Label9.Left + Xi
        ' SGroup is placed relative to Label9 instead of being shifted, so after every resize it
        ' sits 130 pixels to the left of that label.
        SGroup.Left = Label9.Left - 127 - 3
        '---------------------------------------
        Label12.Width = Label12.Width + Xi
        '---------------------------------------
        SubTotal.Width = SubTotal.Width + Xi
        ' The grid gets the height left over after the toolbar, the filter box, the summary strip
        ' and a 62-pixel margin.
        DG.Height = Me.Height - ToolStrip1.Height - GroupBox1.Height - SubTotal.Height - 62

        ' The six summary labels share the strip equally; a 1200-pixel strip gives each label 200
        ' pixels.
        SQtyOut1.Width = SubTotal.Width / 6
        SQtyOut2.Width = SubTotal.Width / 6
        SQtyOut3.Width = SubTotal.Width / 6
        SSumPaid.Width = SubTotal.Width / 6
        SSumOut.Width = SubTotal.Width / 6
        SSolRet.Width = SubTotal.Width / 6
    End Sub

    ''' <summary>
    ''' Enables the action buttons from the Users_CheckL and Users_EmpChk results when the grid has
    ''' rows, and disables them all when it is empty. It then disables P08 unless Label1 is checked,
    ''' and P04 and P11 unless Option2 is checked. Their handlers read NumCode, G_NumCode, NCode and
    ''' NumGroup, which Flex_Ref sets only in those modes.
    ''' </summary>
    Sub S_Enabled()
        On Error Resume Next

        If DG.RowCount > 0 Then
            P08.Enabled = Users_EmpChk(12) ' تعديل الفاتورة 
            P04.Enabled = Users_CheckL(12) ' سجل حركة مادة
            P06.Enabled = Users_CheckL(166) ' طباعة التقرير
            P09.Enabled = Users_CheckL(166) ' تصدير إلى أكسل
            P10.Enabled = Users_CheckL(166) ' معاينة تقرير
            P11.Enabled = Users_CheckL(161) ' عرض الكميات في المخازن
        Else
            P04.Enabled = False : P06.Enabled = False : P08.Enabled = False
            P09.Enabled = False : P10.Enabled = False : P11.Enabled = False
        End If

        If Label1.Checked = False Then P08.Enabled = False

        If Option2.Checked = False Then P04.Enabled = False
        If Option2.Checked = False Then P11.Enabled = False
    End Sub

    ''' <summary>
    ''' Rebuilds and runs the report in a fixed order. It builds SWhere, resets the grid and tables,
    ''' and picks grouping fragments from the check boxes. Next it builds the quantity and value
    ''' columns for the engine and runs the grouped query into DT1 or DT2. Finally it labels and
    ''' sizes the columns by position and runs a second query that sums the grouped rows for the
    ''' summary labels and commission.
    ''' </summary>
    Private Sub Flex_Ref()
        On Error Resume Next
        Me.Cursor = Cursors.WaitCursor
        ' SWhere is filled first because every later query appends it, including the totals query
        ' and the preview.
        Call Reading_Record(SWhere)

        ' The grid is unbound before DT1 and DT2 are cleared, so it never shows rows from the
        ' previous run.
        DG.DataBindings.Clear()
        DG.DataMember = "" : DG.ClearSelection()
        DG.DataSource = Nothing : S1 = ""
        S2 = "" : DT1.Clear() : DT2.Clear() : YY = -1 : S3 = "" : S5 = ""
        Sales = 0 : Paid = 0

        ' Option2 adds the group and item columns to both the select list and GROUP BY, so rows
        ' split per item. With Option1, S1 stays empty and rows are per employee, date and the
        ' other grouping keys.
        If Option2.Checked = True Then
            S1 = ", Stock_F_G.SGroup, Stock_F_G.G_NumCode, Stock_F_G.G_Code, Stock_F_G.G_Name"
        End If

        ' When Label1 is checked, the A_ columns are grouped keys because S3 goes into GROUP BY.
        ' Otherwise they are wrapped in Max, which keeps the query valid without splitting rows.
        ' Either way S2 is never empty.
        If Label1.Checked = True Then
            S3 = ", Stock_F_G.NumCode, Stock_F_G.Code, Stock_F_G.Name"
            S2 = ", Stock_F_G.NumCode AS A_NumCode, Stock_F_G.Code AS A_Code, Stock_F_G.Name AS A_Name"
        Else
            S2 = ", Max(Stock_F_G.NumCode) AS A_NumCode, Max(Stock_F_G.Code) AS A_Code, Max(Stock_F_G.Name) AS A_Name"
        End If

        ' Label2 and Label7 follow the same pattern for the salesman column (S4/S5) and the NameA
        ' column (S6/S7).
        If Label2.Checked = True Then
            S4 = ", Stock_F_G.SalesMan AS G_SalesMan"
            S5 = ", Stock_F_G.SalesMan"
        Else
            S4 = ", Max(Stock_F_G.SalesMan) AS G_SalesMan"
        End If

        If Label7.Checked = True Then
            S6 = ", Employee.NameA AS E_NameA"
            S7 = ", Employee.NameA"
        Else
            S6 = ", Max(Employee.NameA) AS E_NameA" : S7 = ""
        End If

        ' With Users_Check(11) the quantities are split by unit: the first set sums only rows
        ' whose Stock_F_G.Type equals Stock_A.Type1, and the second only rows matching Type2.
        ' SType1 and SType2 show the unit name or an empty string. The same expressions are
        ' repeated in GROUP BY because a non-aggregated select expression must appear there.
        If Users_Check(11) = True Then 'الوحدات الفرعية
            If DatabaseType = DBType.SqlServer Or DatabaseType = DBType.MySQL Then
                Type1 = ", CASE WHEN Stock_A.Type1 = Stock_F_G.Type THEN Stock_A.Type1 ELSE '' END" & _
                            " AS SType1"

                Type2 = ", CASE WHEN Stock_A.Type2 = Stock_F_G.Type THEN Stock_A.Type2 ELSE '' END" & _
                        " AS SType2"

                ' The Out sums take positive QtyOut on priced rows. The ROut sums take negative
                ' QtyOut on priced rows, so they are never positive. The EOut sums take rows with
                ' QtyIn = 0 and UPrice = 0. Each sum is rounded to Users_Digits places.
                QtyOut1 = ", Round(Sum(CASE WHEN Stock_A.Type1 = Stock_F_G.Type And Stock_F_G.QtyOut > 0 " & _
                            "And Stock_F_G.UPrice <> 0 THEN Stock_F_G.QtyOut ELSE 0 END), " & _
                            Users_Digits & ") AS SQtyOut1"

                QtyOut2 = ", Round(Sum(CASE WHEN Stock_A.Type2 = Stock_F_G.Type And Stock_F_G.QtyOut > 0 " & _
                             "And Stock_F_G.UPrice <> 0 THEN Stock_F_G.QtyOut ELSE 0 END), " & _
                             Users_Digits & ") AS SQtyOut2"

                QtyROut1 = ", Round(Sum(CASE WHEN Stock_A.Type1 = Stock_F_G.Type And Stock_F_G.QtyOut < 0 " & _
                            "And Stock_F_G.UPrice <> 0 THEN Stock_F_G.QtyOut ELSE 0 END), " & _
                            Users_Digits & ") AS SQtyROut1"

                QtyROut2 = ", Round(Sum(CASE WHEN Stock_A.Type2 = Stock_F_G.Type And Stock_F_G.QtyOut < 0 " & _
                            "And Stock_F_G.UPrice <> 0 THEN Stock_F_G.QtyOut ELSE 0 END), " & _
                            Users_Digits & ") AS SQtyROut2"

                QtyEOut1 = ", Round(Sum(CASE WHEN Stock_A.Type1 = Stock_F_G.Type And Stock_F_G.QtyIn = 0 " & _
                            "And Stock_F_G.UPrice = 0 THEN Stock_F_G.QtyOut ELSE 0 END), " & _
                            Users_Digits & ") AS SQtyEOut1"

                QtyEOut2 = ", Round(Sum(CASE WHEN Stock_A.Type2 = Stock_F_G.Type And Stock_F_G.QtyIn = 0 " & _
                            "And Stock_F_G.UPrice = 0 THEN Stock_F_G.QtyOut ELSE 0 END), " & _
                            Users_Digits & ") AS SQtyEOut2"

                SGroupBy = " Group By Employee.NameE" & S7 & S5 & ", Stock_F_G.Date" & S1 & S3 & _
                        ", CASE WHEN Stock_A.Type1 = Stock_F_G.Type THEN Stock_A.Type1 ELSE '' END" & _
                        ", CASE WHEN Stock_A.Type2 = Stock_F_G.Type THEN Stock_A.Type2 ELSE '' END"

            ElseIf DatabaseType = DBType.Access Then
                ' Access has no CASE, so the same tests are written with IIf and give the same
                ' results as the SQL Server and MySQL branch.
                Type1 = ", IIf(Stock_A.Type1 = Stock_F_G.Type, Stock_A.Type1, '') AS SType1"

                Type2 = ", IIf(Stock_A.Type2 = Stock_F_G.Type, Stock_A.Type2, '') AS SType2"

                QtyOut1 = ", Round(Sum(IIf(Stock_A.Type1 = Stock_F_G.Type And Stock_F_G.QtyOut > 0 And " & _
                            "Stock_F_G.UPrice <> 0, Stock_F_G.QtyOut, 0)), " & _
                            Users_Digits & ") AS SQtyOut1"

                QtyOut2 = ", Round(Sum(IIf(Stock_A.Type2 = Stock_F_G.Type And Stock_F_G.QtyOut > 0 And " & _
                                "Stock_F_G.UPrice <> 0, Stock_F_G.QtyOut, 0)), " & _
                                Users_Digits & ") AS SQtyOut2"

                QtyROut1 = ", Round(Sum(IIf(Stock_A.Type1 = Stock_F_G.Type And Stock_F_G.QtyOut < 0 And " & _
                            "Stock_F_G.UPrice <> 0, Stock_F_G.QtyOut, 0)), " & _
                            Users_Digits & ") AS SQtyROut1"

                QtyROut2 = ", Round(Sum(IIf(Stock_A.Type2 = Stock_F_G.Type And Stock_F_G.QtyOut < 0 And " & _
                                "Stock_F_G.UPrice <> 0, Stock_F_G.QtyOut, 0)), " & _
                                Users_Digits & ") AS SQtyROut2"

                QtyEOut1 = ", Round(Sum(IIf(Stock_A.Type1 = Stock_F_G.Type And Stock_F_G.QtyIn = 0 And " & _
                        "Stock_F_G.UPrice = 0, Stock_F_G.QtyOut, 0)), " & _
                        Users_Digits & ") AS SQtyEOut1"

                QtyEOut2 = ", Round(Sum(IIf(Stock_A.Type2 = Stock_F_G.Type And Stock_F_G.QtyIn = 0 And " & _
                        "Stock_F_G.UPrice = 0, Stock_F_G.QtyOut, 0)), " & _
                        Users_Digits & ") AS SQtyEOut2"

                SGroupBy = " Group By Employee.NameE" & S7 & S5 & ", Stock_F_G.Date" & S1 & S3 & _
                        ", IIf(Stock_A.Type1 = Stock_F_G.Type, Stock_A.Type1, '')" & _
                        ", IIf(Stock_A.Type2 = Stock_F_G.Type, Stock_A.Type2, '')"
            End If
        Else
            ' Without unit splitting, both unit names are shown as stored. The first quantity set
            ' sums QtyOut and the second sums SerialOut, using the same three row tests.
            Type1 = ", Stock_A.Type1 AS SType1" : Type2 = ", Stock_A.Type2 AS SType2"

            If DatabaseType = DBType.SqlServer Or DatabaseType = DBType.MySQL Then

                QtyOut1 = ", Round(Sum(CASE WHEN Stock_F_G.QtyOut > 0 And Stock_F_G.UPrice <> 0 THEN Stock_F_G.QtyOut" & _
                        " ELSE 0 END), " & Users_Digits & ") AS SQtyOut1"

                QtyOut2 = ", Round(Sum(CASE WHEN Stock_F_G.QtyOut > 0 And Stock_F_G.UPrice <> 0 THEN Stock_F_G.SerialOut" & _
                        " ELSE 0 END), " & Users_Digits & ") AS SQtyOut2"

                QtyROut1 = ", Round(Sum(CASE WHEN Stock_F_G.QtyOut < 0 And Stock_F_G.UPrice <> 0 THEN Stock_F_G.QtyOut" & _
                        " ELSE 0 END), " & Users_Digits & ") AS SQtyROut1"

                QtyROut2 = ", Round(Sum(CASE WHEN Stock_F_G.QtyOut < 0 And Stock_F_G.UPrice <> 0 THEN Stock_F_G.SerialOut" & _
                        " ELSE 0 END), " & Users_Digits & ") AS SQtyROut2"

                QtyEOut1 = ", Round(Sum(CASE WHEN Stock_F_G.QtyIn = 0 And Stock_F_G.UPrice = 0 THEN Stock_F_G.QtyOut" & _
                            " ELSE 0 END), " & Users_Digits & ") AS SQtyEOut1"

                QtyEOut2 = ", Round(Sum(CASE WHEN Stock_F_G.QtyIn = 0 And Stock_F_G.UPrice = 0 THEN Stock_F_G.SerialOut" & _
                            " ELSE 0 END), " & Users_Digits & ") AS SQtyEOut2"

            ElseIf DatabaseType = DBType.Access Then

                QtyOut1 = ", Round(Sum(IIf(Stock_F_G.QtyOut > 0 And Stock_F_G.UPrice <> 0, Stock_F_G.QtyOut, 0)), " & _
                        Users_Digits & ") AS SQtyOut1"

                QtyOut2 = ", Round(Sum(IIf(Stock_F_G.QtyOut > 0 And Stock_F_G.UPrice <> 0, Stock_F_G.SerialOut, 0)), " & _
                        Users_Digits & ") AS SQtyOut2"

                QtyROut1 = ", Round(Sum(IIf(Stock_F_G.QtyOut < 0 And Stock_F_G.UPrice <> 0, Stock_F_G.QtyOut, 0)), " & _
                        Users_Digits & ") AS SQtyROut1"

                QtyROut2 = ", Round(Sum(IIf(Stock_F_G.QtyOut < 0 And Stock_F_G.UPrice <> 0, Stock_F_G.SerialOut, 0)), " & _
                        Users_Digits & ") AS SQtyROut2"

                QtyEOut1 = ", Round(Sum(IIf(Stock_F_G.QtyIn = 0 And Stock_F_G.UPrice = 0, Stock_F_G.QtyOut, 0)), " & _
                            Users_Digits & ") AS SQtyEOut1"

                QtyEOut2 = ", Round(Sum(IIf(Stock_F_G.QtyIn = 0 And Stock_F_G.UPrice = 0, Stock_F_G.SerialOut, 0)), " & _
                            Users_Digits & ") AS SQtyEOut2"
            End If

            ' Here Stock_A.Type1 and Type2 are selected as plain columns, so they are grouped
            ' directly.
            SGroupBy = " Group By Employee.NameE" & S7 & S5 & ", Stock_F_G.Date" & S1 & S3 & ", Stock_A.Type1, Stock_A.Type2"
        End If

        ' SSumOut totals GG_Total over rows with QtyIn = 0, and SSumPaid totals it over rows where
        ' SolNet equals SolPay. With Users_Check(33), GG_Total is multiplied by SolM; otherwise it
        ' is divided by it. Example: GG_Total 50 and SolM 2 give 100 or 25.
        If DatabaseType = DBType.SqlServer Or DatabaseType = DBType.MySQL Then
            If Users_Check(33) = True Then ' عرض وحدات المواد بسعر المفرد
                SumOut = ", Round(Sum(CASE WHEN Stock_F_G.QtyIn = 0 THEN GG_Total * Stock_F_G.SolM ELSE 0 END), " & _
                        Users_Digits & ") AS SSumOut"

                SumPaid = ", Round(Sum(CASE WHEN Stock_F_G.SolNet = Stock_F_G.SolPay THEN GG_Total * Stock_F_G.SolM" & _
                        " ELSE 0 END), " & Users_Digits & ") AS SSumPaid"
            Else
                SumOut = ", Round(Sum(CASE WHEN Stock_F_G.QtyIn = 0 THEN GG_Total / Stock_F_G.SolM ELSE 0 END), " & _
                        Users_Digits & ") AS SSumOut"

                SumPaid = ", Round(Sum(CASE WHEN Stock_F_G.SolNet = Stock_F_G.SolPay THEN GG_Total / Stock_F_G.SolM" & _
                        " ELSE 0 END), " & Users_Digits & ") AS SSumPaid"
            End If

            ' IsPaid is a text column that is filled only when SolNet equals SolPay. Its
            ' expression is also added to GROUP BY, so paid and unpaid rows on the same date stay
            ' in separate rows.
            IsPaid = ", CASE WHEN Stock_F_G.SolNet = Stock_F_G.SolPay THEN 'مسددة' ELSE '' END AS IsPaid"

            SGroupBy = SGroupBy & ", CASE WHEN Stock_F_G.SolNet = Stock_F_G.SolPay THEN 'مسددة' ELSE '' END"

        ElseIf DatabaseType = DBType.Access Then
            If Users_Check(33) = True Then ' عرض وحدات المواد بسعر المفرد
                SumOut = ", Round(Sum(IIf(Stock_F_G.QtyIn = 0, GG_Total * Stock_F_G.SolM, 0))" & _
                        ", " & Users_Digits & ") AS SSumOut"

                SumPaid = ", Round(Sum(IIf(Stock_F_G.SolNet = Stock_F_G.SolPay, GG_Total * Stock_F_G.SolM, 0))" & _
                        ", " & Users_Digits & ") AS SSumPaid"
            Else
                SumOut = ", Round(Sum(IIf(Stock_F_G.QtyIn = 0, GG_Total / Stock_F_G.SolM, 0))" & _
                        ", " & Users_Digits & ") AS SSumOut"

                SumPaid = ", Round(Sum(IIf(Stock_F_G.SolNet = Stock_F_G.SolPay, GG_Total / Stock_F_G.SolM, 0))" & _
                        ", " & Users_Digits & ") AS SSumPaid"
            End If

            IsPaid = ", IIf(Stock_F_G.SolNet = Stock_F_G.SolPay, 'مسددة', '') AS IsPaid"

            SGroupBy = SGroupBy & ", IIf(Stock_F_G.SolNet = Stock_F_G.SolPay, 'مسددة', '')"
        End If

        ' This column order fixes every grid index used below: names and date, the optional group
        ' columns, the two quantity sets with their units, SSumOut, the A_ columns, IsPaid,
        ' SSumPaid, then salary, FRased and Mos. Those three must stay last because the commission
        ' code reads them as the last three columns. With S1 empty the result has 21 columns.
        STable = "Employee.NameE AS E_NameE" & S6 & S4 & ", Stock_F_G.Date" & S1 & QtyOut1 & QtyROut1 & QtyEOut1 & Type1 & _
                    QtyOut2 & QtyROut2 & QtyEOut2 & Type2 & SumOut & S2 & IsPaid & SumPaid & " , Max(Employee.Salary)" & _
                    " AS E_Salary, Max(ACC_B.FRased) AS B_FRased, Max(ACC_B.Mos) AS B_Mos"

        ' Errors raised while building the fragments are cleared, so the check after the query
        ' reports only failures from this point on.
        Err.Clear()
        If DatabaseType = DBType.SqlServer Then
            ' All three engines use the same join: ACC_B to Employee on Code, ACC_B to Stock_F_G
            ' where the ACC_B name equals SalesMan, and Stock_F_G to Stock_A on G_NumCode. Results
            ' are sorted by NameE and date.
            GSQLCmd = New SqlCommand("SELECT " & STable & " FROM ((ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code)" & _
                        " INNER JOIN Stock_F_G ON ACC_B.Name = Stock_F_G.SalesMan) INNER JOIN Stock_A" & _
                        " ON Stock_F_G.G_NumCode = Stock_A.Number" & SWhere & SGroupBy & " Order By Employee.NameE" & _
                        ", Stock_F_G.Date", GSQLConnection)

            ' The reader is closed before the totals query runs on the same connection, because an
            ' ADO.NET connection normally allows only one open reader.
            If Option1.Checked = True Then
                GDR = GSQLCmd.ExecuteReader()
                DT1.Load(GDR) : DG.DataSource = DT1
            ElseIf Option2.Checked = True Then
                GDR = GSQLCmd.ExecuteReader()
                DT2.Load(GDR) : DG.DataSource = DT2
            End If

            GDR.Close()
            Call S_Enabled()

        ElseIf DatabaseType = DBType.Access Then
            AccessCmd = New OleDbCommand("SELECT " & STable & " FROM ((ACC_B INNER JOIN Employee ON ACC_B.Code = " & _
                        "Employee.Code) INNER JOIN Stock_F_G ON ACC_B.Name = Stock_F_G.SalesMan) INNER JOIN Stock_A ON Stock_F_G.G_NumCode" & _
                        " = Stock_A.Number" & SWhere & SGroupBy & " Order By Employee.NameE, Stock_F_G.Date", AccessConnection)

            If Option1.Checked = True Then
                AccessDR = AccessCmd.ExecuteReader()
                DT1.Load(AccessDR) : DG.DataSource = DT1
            ElseIf Option2.Checked = True Then
                AccessDR = AccessCmd.ExecuteReader()
                DT2.Load(AccessDR) : DG.DataSource = DT2
            End If

            AccessDR.Close()
            Call S_Enabled()

        ElseIf DatabaseType = DBType.MySQL Then

            ' For MySQL, the select list and grouping go through Replace_MySql before the command
            ' is built. STable and SGroupBy keep that converted form for the totals query and the
            ' preview.
            STable = Replace_MySql(STable) : SGroupBy = Replace_MySql(SGroupBy)
            MySQLCmd = New MySqlCommand("SELECT " & STable & " FROM ((ACC_B INNER JOIN Employee ON ACC_B.Code = " & _
                        "Employee.Code) INNER JOIN Stock_F_G ON ACC_B.Name = Stock_F_G.SalesMan) INNER JOIN Stock_A" & _
                        " ON Stock_F_G.G_NumCode = Stock_A.Number" & SWhere & SGroupBy & " Order By Employee.NameE, " & _
                        "Stock_F_G.Date", MySQLConnection)

            If Option1.Checked = True Then
                MyDR = MySQLCmd.ExecuteReader()
                DT1.Load(MyDR) : DG.DataSource = DT1
            ElseIf Option2.Checked = True Then
                MyDR = MySQLCmd.ExecuteReader()
                DT2.Load(MyDR) : DG.DataSource = DT2
            End If

            MyDR.Close()
            Call S_Enabled()
        End If

        ' Under On Error Resume Next, a failed query only shows its message here, and the header
        ' and width steps below still run.
        If Err.Number <> 0 Then
            MsgBox(Err.Description)
            Err.Clear()
        End If
        '-----------------------------------------------------------------------------------------
        YY = YY + 1 : DG.Columns(YY).HeaderText = "إسم المدير"
        YY = YY + 1 : DG.Columns(YY).HeaderText = "إسم المشرف"
        YY = YY + 1 : DG.Columns(YY).HeaderText = "إسم البائع"
        YY = YY + 1 : DG.Columns(YY).HeaderText = "التاريخ"

        ' The four group and item headers are written only when Option2 has added S1's columns.
        If S1 <> "" Then
            YY = YY + 1 : DG.Columns(YY).HeaderText = "المجموعة"
            YY = YY + 1 : DG.Columns(YY).HeaderText = "سجل المادة"
            YY = YY + 1 : DG.Columns(YY).HeaderText = "رمز المادة"
            YY = YY + 1 : DG.Columns(YY).HeaderText = "إسم المادة"
        End If

        YY = YY + 1 : DG.Columns(YY).HeaderText = "الكمية المباعة"
        YY = YY + 1 : DG.Columns(YY).HeaderText = "الكمية المرتجعة"
        YY = YY + 1 : DG.Columns(YY).HeaderText = "الكمية المجانية"
        YY = YY + 1 : DG.Columns(YY).HeaderText = "الوحدة"

        YY = YY + 1 : DG.Columns(YY).HeaderText = "الكمية المباعة"
        YY = YY + 1 : DG.Columns(YY).HeaderText = "الكمية المرتجعة"
        YY = YY + 1 : DG.Columns(YY).HeaderText = "الكمية المجانية"
        YY = YY + 1 : DG.Columns(YY).HeaderText = "الوحدة"

        YY = YY + 1 : DG.Columns(YY).HeaderText = "قيمة المبيع"

        ' S2 is set in both branches above, so these three headers are always written.
        If S2 <> "" Then
            YY = YY + 1 : DG.Columns(YY).HeaderText = "سجل الزبون"
            YY = YY + 1 : DG.Columns(YY).HeaderText = "رمز الزبون"
            YY = YY + 1 : DG.Columns(YY).HeaderText = "إسم الزبون"
        End If

        YY = YY + 1 : DG.Columns(YY).HeaderText = "حالة التسديد"
        YY = YY + 1 : DG.Columns(YY).HeaderText = "مبلغ مسدد"

        ' The last three headers label the salary, FRased and Mos columns as target amount,
        ' commission rate and calculation method, matching how the commission code uses them.
        YY = YY + 1 : DG.Columns(YY).HeaderText = "مبلغ الهدف"
        YY = YY + 1 : DG.Columns(YY).HeaderText = "نسبة العمولة"
        YY = YY + 1 : DG.Columns(YY).HeaderText = "طريقة حساب العمولة"

        DG.Columns(0).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill

        ' Column 0 fills the spare width, so the width pass restarts at column 1. Unchecked name
        ' columns are hidden because they then hold Max values rather than group keys.
        If Label7.Checked = True Then
            YY = 1 : DG.Columns(YY).Width = 70
        Else
            YY = 1 : DG.Columns(YY).Visible = False
        End If

        If Label2.Checked = True Then
            YY = YY + 1 : DG.Columns(YY).Width = 70
        Else
            YY = YY + 1 : DG.Columns(YY).Visible = False
        End If

        YY = YY + 1 : DG.Columns(YY).Width = 100

        If S1 <> "" Then
            ' The indices of the group, G_NumCode and item-code columns are saved here for P11 and
            ' the item-history handlers.
            YY = YY + 1 : DG.Columns(YY).Width = 90 : NumGroup = YY
            YY = YY + 1 : DG.Columns(YY).Visible = False : G_NumCode = YY
            YY = YY + 1 : DG.Columns(YY).Width = 70 : NCode = YY
            YY = YY + 1 : DG.Columns(YY).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        End If

        YY = YY + 1 : DG.Columns(YY).Width = 70
        YY = YY + 1 : DG.Columns(YY).Width = 70
        YY = YY + 1 : DG.Columns(YY).Width = 70
        YY = YY + 1 : DG.Columns(YY).Width = 55

        ' Without Users_Check(9), the second quantity set and its unit column are hidden rather
        ' than removed, so the indices after them don't move.
        If Users_Check(9) = True Then
            YY = YY + 1 : DG.Columns(YY).Width = 70
            YY = YY + 1 : DG.Columns(YY).Width = 70
            YY = YY + 1 : DG.Columns(YY).Width = 70
            YY = YY + 1 : DG.Columns(YY).Width = 55
        Else
            YY = YY + 1 : DG.Columns(YY).Visible = False
            YY = YY + 1 : DG.Columns(YY).Visible = False
            YY = YY + 1 : DG.Columns(YY).Visible = False
            YY = YY + 1 : DG.Columns(YY).Visible = False
        End If

        YY = YY + 1 : DG.Columns(YY).Width = 80

        ' NumCode records the hidden A_NumCode column that P08_Click reads. When Label1 is
        ' unchecked, all three A_ columns are hidden.
        If Label1.Checked = True Then
            YY = YY + 1 : DG.Columns(YY).Visible = False : NumCode = YY
            YY = YY + 1 : DG.Columns(YY).Width = 70
            YY = YY + 1 : DG.Columns(YY).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        Else
            YY = YY + 1 : DG.Columns(YY).Visible = False
            YY = YY + 1 : DG.Columns(YY).Visible = False
            YY = YY + 1 : DG.Columns(YY).Visible = False
        End If

        ' After the IsPaid column, SSumPaid and the three trailing employee columns are hidden;
        ' the commission code still reads the last three.
        YY = YY + 1 : DG.Columns(YY).Width = 70

        YY = YY + 1 : DG.Columns(YY).Visible = False
        YY = YY + 1 : DG.Columns(YY).Visible = False
        YY = YY + 1 : DG.Columns(YY).Visible = False
        YY = YY + 1 : DG.Columns(YY).Visible = False

        Label12.Text = "معلومات البائع"

        ' The summary labels are reset to zero first, so they stay correct when the query returns
        ' no rows.
        SQtyOut1.Text = "كمية المبيعات : 0"
        SQtyOut2.Text = "كمية المرتجعات : 0"
        SQtyOut3.Text = "الكمية المجانية : 0"
        SSumOut.Text = "القيمة الإجمالية : 0"
        SSumPaid.Text = "إجمالي المقبوض : 0"
        SSolRet.Text = "استحقاق البائع : 0"

        ' The totals query wraps the grouped query as a derived table and sums its columns, so the
        ' totals follow the same filters and grouping as the grid. SQL Server and MySQL require an
        ' alias on the derived table; the Access branch omits it.
        If DG.RowCount > 0 Then

            If DatabaseType = DBType.SqlServer Then
                GSQLCmd.CommandText = "Select Sum(SQtyOut1) AS SSQtyOut1, Sum(SQtyOut2) AS SSQtyOut2, Sum(SQtyROut1)" & _
                            " AS SSQtyROut1, Sum(SQtyROut2) AS SSQtyROut2, Sum(SQtyEOut1) AS SSQtyEOut1, " & _
                             "Sum(SQtyEOut2) AS SSQtyEOut2, Sum(SSumOut) AS SSSumOut, Sum(SSumPaid) AS SSumPaid From" & _
                            " (SELECT " & STable & " FROM ((ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code)" & _
                            " INNER JOIN Stock_F_G ON ACC_B.Name = Stock_F_G.SalesMan) INNER JOIN Stock_A" & _
                            " ON Stock_F_G.G_NumCode = Stock_A.Number" & SWhere & SGroupBy & ") AS STable"

                ' An aggregate without GROUP BY returns exactly one row, so a single Read is
                ' enough.
                GDR = GSQLCmd.ExecuteReader() : GDR.Read()

                Sales = GDR.Item("SSSumOut") : Paid = GDR.Item("SSumPaid")

                SQtyOut1.Text = "كمية المبيعات : " & Math.Round(GDR.Item("SSQtyOut1"), Users_Digits)

                SQtyOut2.Text = "كمية المرتجعات : " & Math.Round(GDR.Item("SSQtyROut1"), Users_Digits)

                SQtyOut3.Text = "الكمية المجانية : " & Math.Round(GDR.Item("SSQtyEOut1"), Users_Digits)

                SSumOut.Text = "القيمة الإجمالية : " & Math.Round(GDR.Item("SSSumOut"), Users_Digits)
                SSumPaid.Text = "إجمالي المقبوض : " & Math.Round(GDR.Item("SSumPaid"), Users_Digits)

                ' The second-unit total is appended after a slash only when it is non-zero. For
                ' example, 12 in the first unit and 3 in the second shows as 12 / 3.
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
                AccessCmd.CommandText = "Select Sum(SQtyOut1) AS SSQtyOut1, Sum(SQtyOut2) AS SSQtyOut2, Sum(SQtyROut1)" & _
                            " AS SSQtyROut1, Sum(SQtyROut2) AS SSQtyROut2, Sum(SQtyEOut1) AS SSQtyEOut1, " & _
                             "Sum(SQtyEOut2) AS SSQtyEOut2, Sum(SSumOut) AS SSSumOut, Sum(SSumPaid) AS SSumPaid From" & _
                            " (SELECT " & STable & " FROM ((ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code)" & _
                            " INNER JOIN Stock_F_G ON ACC_B.Name = Stock_F_G.SalesMan) INNER JOIN Stock_A" & _
                            " ON Stock_F_G.G_NumCode = Stock_A.Number" & SWhere & SGroupBy & ")"

                AccessDR = AccessCmd.ExecuteReader() : AccessDR.Read()

                Sales = AccessDR.Item("SSSumOut") : Paid = AccessDR.Item("SSumPaid")

                SQtyOut1.Text = "كمية المبيعات : " & Math.Round(AccessDR.Item("SSQtyOut1"), Users_Digits)

                SQtyOut2.Text = "كمية المرتجعات : " & Math.Round(AccessDR.Item("SSQtyROut1"), Users_Digits)

                SQtyOut3.Text = "الكمية المجانية : " & Math.Round(AccessDR.Item("SSQtyEOut1"), Users_Digits)

                SSumOut.Text = "القيمة الإجمالية : " & Math.Round(AccessDR.Item("SSSumOut"), Users_Digits)
                SSumPaid.Text = "إجمالي المقبوض : " & Math.Round(AccessDR.Item("SSumPaid"), Users_Digits)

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
                MySQLCmd.CommandText = "Select Sum(SQtyOut1) AS SSQtyOut1, Sum(SQtyOut2) AS SSQtyOut2, Sum(SQtyROut1)" & _
                            " AS SSQtyROut1, Sum(SQtyROut2) AS SSQtyROut2, Sum(SQtyEOut1) AS SSQtyEOut1, " & _
                             "Sum(SQtyEOut2) AS SSQtyEOut2, Sum(SSumOut) AS SSSumOut, Sum(SSumPaid) AS SSumPaid From" & _
                            " (SELECT " & STable & " FROM ((ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code)" & _
                            " INNER JOIN Stock_F_G ON ACC_B.Name = Stock_F_G.SalesMan) INNER JOIN Stock_A" & _
                            " ON Stock_F_G.G_NumCode = Stock_A.Number" & SWhere & SGroupBy & ") AS STable"

                MyDR = MySQLCmd.ExecuteReader() : MyDR.Read()

                Sales = MyDR.Item("SSSumOut") : Paid = MyDR.Item("SSumPaid")

                SQtyOut1.Text = "كمية المبيعات : " & Math.Round(MyDR.Item("SSQtyOut1"), Users_Digits)

                SQtyOut2.Text = "كمية المرتجعات : " & Math.Round(MyDR.Item("SSQtyROut1"), Users_Digits)

                SQtyOut3.Text = "الكمية المجانية : " & Math.Round(MyDR.Item("SSQtyEOut1"), Users_Digits)

                SSumOut.Text = "القيمة الإجمالية : " & Math.Round(MyDR.Item("SSSumOut"), Users_Digits)
                SSumPaid.Text = "إجمالي المقبوض : " & Math.Round(MyDR.Item("SSumPaid"), Users_Digits)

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

            ' The commission line appears only when a salesman is selected. Target, rate and
            ' method are read from the last three columns of the first row.
            If SalesMan.Text <> "" Then
                Label12.Text = "مبلغ الهدف : " & Val(DG(DG.ColumnCount - 3, 0).Value) & " - نسبة العمولة : " & _
                         Val(DG(DG.ColumnCount - 2, 0).Value) & " % - "

                If Val(DG(DG.ColumnCount - 1, 0).Value()) = 1 Then
                    Label12.Text = Label12.Text & "تحسب على المبيعات"
                Else
                    Label12.Text = Label12.Text & "تحسب على التحصيل"
                End If

                ' Method 1 applies the rate to sales above the target; any other value applies it
                ' to the paid amount above the target. When the total doesn't exceed the target,
                ' the label keeps its zero. Example: target 1000, rate 5, method 1 and Sales 3000
                ' give (3000 - 1000) * 5 / 100 = 100.
                If Val(DG(DG.ColumnCount - 1, 0).Value()) = 1 And Sales > Val(DG(DG.ColumnCount - 3, 0).Value) Then
                    SSolRet.Text = "استحقاق البائع : " & Math.Round(((Sales - Val(DG(DG.ColumnCount - 3, 0).Value)) * Val(DG(DG.ColumnCount - 2, 0).Value())) / 100, Users_Digits)
                ElseIf Val(DG(DG.ColumnCount - 1, 0).Value()) <> 1 And Paid > Val(DG(DG.ColumnCount - 3, 0).Value) Then
                    SSolRet.Text = "استحقاق البائع : " & Math.Round(((Paid - Val(DG(DG.ColumnCount - 3, 0).Value)) * Val(DG(DG.ColumnCount - 2, 0).Value())) / 100, Users_Digits)
                End If

            End If

        End If

        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Sets the row colours on every formatting event: cyan for normal rows and white for
    ''' alternating rows.
    ''' </summary>
    Private Sub DG_CellFormatting(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        DG.DefaultCellStyle.BackColor = System.Drawing.Color.Cyan
        DG.AlternatingRowsDefaultCellStyle.BackColor = System.Drawing.Color.White
    End Sub

    ''' <summary>
    ''' Fills the two document-type lists. Each type whose Users_CheckL or Users_EmpChk test returns
    ''' True goes into both lists, checked. Each other type goes only into List2, unchecked, so
    ''' Reading_Record excludes it. Both lists are cleared first, so a second call doesn't duplicate
    ''' entries.
    ''' </summary>
    Private Sub Add_List1()
        On Error Resume Next
        List1.Items.Clear() : List2.Items.Clear()

        If Users_CheckL(61) = True Then ' مبيعات
            List1.Items.Add("مبيعات", True)
            List1.Items.Add("مر.مبيعات", True)

            List2.Items.Add("مبيعات", True)
            List2.Items.Add("مر.مبيعات", True)
        Else
            List2.Items.Add("مبيعات", False)
            List2.Items.Add("مر.مبيعات", False)
        End If

        If Users_CheckL(71) = True Then ' إخراج
            List1.Items.Add("إخراج", True)
            List2.Items.Add("إخراج", True)
        Else
            List2.Items.Add("إخراج", False)
        End If

        If Users_EmpChk(31) = True Then ' مر.إخراج
            List1.Items.Add("مر.إخراج", True)
            List2.Items.Add("مر.إخراج", True)
        Else
            List2.Items.Add("مر.إخراج", False)
        End If

        If Users_CheckL(101) = True Then ' نقاط البيع
            List1.Items.Add("نقاط البيع", True)
            List2.Items.Add("نقاط البيع", True)
        Else
            List2.Items.Add("نقاط البيع", False)
        End If

        ' Setting SelectedIndex raises List1's SelectedValueChanged, whose refresh runs only once
        ' Is_SP is True.
        List1.SelectedIndex = 0 : List2.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Escape closes the form, and F5 reruns the report with the current filters.
    ''' </summary>
    Private Sub FrmBAA33_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        ElseIf e.KeyCode = Keys.F5 Then
            Call Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' Is_SP stays False while dates, lists and combos are filled, so their change handlers don't
    ''' query over and over. It is then set True and a single refresh runs.
    ''' </summary>
    Private Sub FrmBAA33_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Is_SP = False

        Call Get_Dates(FDate.Value, TDate.Value, "Stock_F")
        Call Add_List1()

        Call Read_Text(SalesMan, "Stock_F", "SalesMan")
        Call Read_Text_Where(E_NameA, "Employee", "NameA", " Where Mos = 0")
        Call Read_Text_Where(E_NameE, "Employee", "NameE", " Where Mos = 0")

        Call Read_SGroup(SGroup) : Call Read_Stock(SStock)
        Call Auto_Size()

        Is_SP = True
        Call Flex_Ref()
    End Sub

    ''' <summary>
    ''' Clears both result tables when the form closes.
    ''' </summary>
    Private Sub FrmBAA33_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        DT1.Clear() : DT2.Clear()
    End Sub

    Private Sub P01_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P01.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Opens FrmANA6 for the current row, passing its G_NumCode value through T_NumRec and setting
    ''' Is_Save(3), New_Edit(3) and GSearch(1). Users_Check(10) decides between a modeless and a
    ''' modal window. G_NumCode is valid only in Option2 mode, and S_Enabled keeps P04 disabled
    ''' otherwise.
    ''' </summary>
    Private Sub P04_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P04.Click
        On Error Resume Next
        If DG.RowCount = 0 Then Exit Sub

        Dim frm As New FrmANA6
        DG.Focus() : Is_Save(3) = False
        New_Edit(3) = P04.Enabled : GSearch(1) = ""

        ' Val turns an empty or non-numeric cell into 0.
        T_NumRec = Val(DG(G_NumCode, DG.CurrentRow.Index).Value)

        If Users_Check(10) = True Then
            frm.Show(Me)
        Else
            frm.ShowDialog(Me)
        End If
    End Sub

    Private Sub P06_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P06.Click
        ' Header and Footer are set before Print_DataGridView is called. The footer copies the six
        ' summary labels as they were last shown.
        Header = "كشف مبيعات المدير - خلال الفترة من " & FDate.Value & " ولغاية " & TDate.Value

        Footer = SQtyOut1.Text & "    " & SQtyOut2.Text & "    " & SQtyOut3.Text & "    " & _
                        SSumOut.Text & "    " & SSumPaid.Text & "    " & SSolRet.Text

        Call ClassPrinterA.Print_DataGridView(DG)
    End Sub

    Private Sub P07_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P07.Click
        Call Get_Dates(FDate.Value, TDate.Value, "Stock_F") : Call Flex_Ref()
    End Sub

    ''' <summary>
    ''' Opens FrmANA2 for the current row's A_NumCode value and stops if that value is zero. NumCode
    ''' is valid only when Label1 was checked, and S_Enabled ties P08 to that.
    ''' </summary>
    Private Sub P08_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P08.Click
        On Error Resume Next
        If DG.RowCount = 0 Then Exit Sub

        Dim frm As New FrmANA2
        New_Edit(1) = P08.Enabled : GSearch(2) = "" : tCodeR = ""
        DG.Focus() : Is_Save(1) = False

        T_NumRec = Val(DG(NumCode, DG.CurrentRow.Index).Value)
        If T_NumRec = 0 Then Exit Sub

        If Users_Check(10) = True Then
            frm.Show(Me)
        Else
            frm.ShowDialog(Me)
        End If
    End Sub

    ''' <summary>
    ''' Hands the grid to ExpExcelA and shows it as a dialog.
    ''' </summary>
    Private Sub P09_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P09.Click
        ExpExcelA.DG = DG : ExpExcelA.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' Reruns the report query from the stored STable, SWhere and SGroupBy into table FrmIA31 and
    ''' passes it to ClassReportA.Print_Crystal, with 88 for Option1 and 89 otherwise. Because the
    ''' strings come from the last Flex_Ref, the preview matches the last refresh even if filters
    ''' have changed since.
    ''' </summary>
    Private Sub P10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P10.Click
        Dim DTTemp As New DataSet

        Call Read_To_DataSet("SELECT " & STable & " FROM ((ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code)" & _
                                " INNER JOIN Stock_F_G ON ACC_B.Name = Stock_F_G.SalesMan) INNER JOIN Stock_A" & _
                                " ON Stock_F_G.G_NumCode = Stock_A.Number" & SWhere & SGroupBy & " Order By Employee.NameE" & _
                                ", Stock_F_G.Date", "FrmIA31", DTTemp)

        If Option1.Checked = True Then
            Call ClassReportA.Print_Crystal(DTTemp, 88, True) : DTTemp.Clear()
        Else
            Call ClassReportA.Print_Crystal(DTTemp, 89, True) : DTTemp.Clear()
        End If

    End Sub

    ''' <summary>
    ''' Opens FrmBAA44 for the current row's item code and group, read from the NCode and NumGroup
    ''' columns that exist only in Option2 mode. tColor and tMensure are cleared first.
    ''' </summary>
    Private Sub P11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P11.Click
        On Error Resume Next
        If DG.RowCount > 0 Then

            Dim frm As New FrmBAA44
            DG.Focus() : tColor = "" : tMensure = ""

            tCode = DG(NCode, DG.CurrentRow.Index).Value
            tGroup = DG(NumGroup, DG.CurrentRow.Index).Value

            If Users_Check(10) = True Then
                frm.Show(Me)
            Else
                frm.ShowDialog(Me)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Any of the three grouping check boxes changes the select list and GROUP BY, so the report is
    ''' rebuilt at once.
    ''' </summary>
    Private Sub Label1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label7.CheckedChanged, _
                    Label2.CheckedChanged, Label1.CheckedChanged
        Call Flex_Ref()
    End Sub

    ''' <summary>
    ''' Switching between the two levels of detail rebuilds the report, including which table
    ''' receives the rows.
    ''' </summary>
    Private Sub Option1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Option1.CheckedChanged, _
                    Option2.CheckedChanged
        Call Flex_Ref()
    End Sub

    ''' <summary>
    ''' List checks are read by Reading_Record; this handler refreshes only after loading, when
    ''' Is_SP is True.
    ''' </summary>
    Private Sub List1_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles List1.SelectedValueChanged
        If Is_SP = True Then
            Call Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' The three exact-match combos refresh on a new selection, but only after loading, when Is_SP
    ''' is True.
    ''' </summary>
    Private Sub SGroup_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SGroup.SelectedIndexChanged, _
                    SStock.SelectedIndexChanged, SalesMan.SelectedIndexChanged
        If Is_SP = True Then
            Call Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' Refills the NameE, NameA and SalesMan combos to match the chosen job type, clearing their
    ''' text first. Is_SP is False meanwhile, so the change handlers of those combos skip their
    ''' work, and one refresh runs at the end. An empty job type reloads the full lists.
    ''' </summary>
    Private Sub E_JobType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles E_JobType.SelectedIndexChanged
        On Error Resume Next

        If Is_SP = True Then
            Is_SP = False : SalesMan.Text = "" : E_NameA.Text = "" : E_NameE.Text = ""

            If E_JobType.Text = "" Then
                Call Read_Text(SalesMan, "Stock_F", "SalesMan")
                Call Read_Text_Where(E_NameA, "Employee", "NameA", " Where Mos = 0")
                Call Read_Text_Where(E_NameE, "Employee", "NameE", " Where Mos = 0")
            Else
                Dim Tmp1 As New DataSet
                SalesMan.Items.Clear() : E_NameA.Items.Clear() : E_NameE.Items.Clear()

                ' Each list comes from ACC_B joined to Employee, limited to ACC_B.Allow = 1 and
                ' Employee.Mos = 0. The rows are grouped so each name appears once.
                Call Read_To_DataSet("SELECT [NameE] FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code " & _
                            "Where ACC_B.Allow = 1 And Employee.Mos = 0 And Employee.JobType = '" & Sql_Value(E_JobType.Text) & "' " & _
                            "Group By [NameE]", "ACC_B_E", Tmp1)

                For I As Integer = 0 To Tmp1.Tables("ACC_B_E").Rows.Count - 1
                    E_NameE.Items.Add(Tmp1.Tables("ACC_B_E").Rows(I)("NameE").ToString)
                Next

                Call Read_To_DataSet("SELECT [NameA] FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code " & _
                            "Where ACC_B.Allow = 1 And Employee.Mos = 0 And Employee.JobType = '" & Sql_Value(E_JobType.Text) & "' " & _
                            "Group By [NameA]", "ACC_B_E", Tmp1)

                For I As Integer = 0 To Tmp1.Tables("ACC_B_E").Rows.Count - 1
                    E_NameA.Items.Add(Tmp1.Tables("ACC_B_E").Rows(I)("NameA").ToString)
                Next

                Call Read_To_DataSet("SELECT [Name] FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code " & _
                            "Where ACC_B.Allow = 1 And Employee.Mos = 0 And Employee.JobType = '" & Sql_Value(E_JobType.Text) & "' " & _
                            "Group By [Name]", "ACC_B_E", Tmp1)

                For I As Integer = 0 To Tmp1.Tables("ACC_B_E").Rows.Count - 1
                    SalesMan.Items.Add(Tmp1.Tables("ACC_B_E").Rows(I)("Name").ToString)
                Next

                Tmp1.Clear()
            End If

            Is_SP = True : Call Flex_Ref()
        End If

    End Sub

    ''' <summary>
    ''' Narrows NameA and SalesMan by NameE when one is chosen, by job type when only that is set,
    ''' and reloads the full lists when both are empty.
    ''' </summary>
    Private Sub E_NameE_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles E_NameE.SelectedIndexChanged
        On Error Resume Next

        If Is_SP = True Then
            Is_SP = False : SalesMan.Text = "" : E_NameA.Text = ""

            If E_JobType.Text = "" And E_NameE.Text = "" Then

                Call Read_Text(SalesMan, "Stock_F", "SalesMan")
                Call Read_Text_Where(E_NameA, "Employee", "NameA", " Where Mos = 0")
            Else
                Dim Tmp1 As New DataSet
                SalesMan.Items.Clear() : E_NameA.Items.Clear()

                If E_NameE.Text = "" Then
                    Call Read_To_DataSet("SELECT [NameA] FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code " & _
                                "Where ACC_B.Allow = 1 And Employee.Mos = 0 And Employee.JobType = '" & Sql_Value(E_JobType.Text) & "' " & _
                                "Group By [NameA]", "ACC_B_E", Tmp1)

                    For I As Integer = 0 To Tmp1.Tables("ACC_B_E").Rows.Count - 1
                        E_NameA.Items.Add(Tmp1.Tables("ACC_B_E").Rows(I)("NameA").ToString)
                    Next

                    Call Read_To_DataSet("SELECT [Name] FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code " & _
                            "Where ACC_B.Allow = 1 And Employee.Mos = 0 And Employee.JobType = '" & Sql_Value(E_JobType.Text) & "' " & _
                                "Group By [Name]", "ACC_B_E", Tmp1)

                    For I As Integer = 0 To Tmp1.Tables("ACC_B_E").Rows.Count - 1
                        SalesMan.Items.Add(Tmp1.Tables("ACC_B_E").Rows(I)("Name").ToString)
                    Next
                Else
                    Call Read_To_DataSet("SELECT [NameA] FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code " & _
                            "Where ACC_B.Allow = 1 And Employee.Mos = 0 And Employee.NameE = '" & Sql_Value(E_NameE.Text) & "' " & _
                                "Group By [NameA]", "ACC_B_E", Tmp1)

                    For I As Integer = 0 To Tmp1.Tables("ACC_B_E").Rows.Count - 1
                        E_NameA.Items.Add(Tmp1.Tables("ACC_B_E").Rows(I)("NameA").ToString)
                    Next

                    Call Read_To_DataSet("SELECT [Name] FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code " & _
                            "Where ACC_B.Allow = 1 And Employee.Mos = 0 And Employee.NameE = '" & Sql_Value(E_NameE.Text) & "' " & _
                                "Group By [Name]", "ACC_B_E", Tmp1)

                    For I As Integer = 0 To Tmp1.Tables("ACC_B_E").Rows.Count - 1
                        SalesMan.Items.Add(Tmp1.Tables("ACC_B_E").Rows(I)("Name").ToString)
                    Next
                End If

                Tmp1.Clear()
            End If

            Is_SP = True : Call Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' Narrows SalesMan by the most specific filter that is set: NameA first, then NameE, then job
    ''' type. With all three empty, the full salesman list is reloaded.
    ''' </summary>
    Private Sub E_NameA_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles E_NameA.SelectedIndexChanged
        On Error Resume Next

        If Is_SP = True Then
            Is_SP = False : SalesMan.Text = "" : SalesMan.Items.Clear()

            If E_JobType.Text = "" And E_NameE.Text = "" And E_NameA.Text = "" Then
                Call Read_Text(SalesMan, "Stock_F", "SalesMan")
            Else
                Dim Tmp1 As New DataSet

                If E_NameE.Text = "" And E_NameA.Text = "" Then
                    Call Read_To_DataSet("SELECT [Name] FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code " & _
                                "Where ACC_B.Allow = 1 And Employee.Mos = 0 And Employee.JobType = '" & Sql_Value(E_JobType.Text) & "' " & _
                                "Group By [Name]", "ACC_B_E", Tmp1)
                ElseIf E_NameA.Text = "" Then
                    Call Read_To_DataSet("SELECT [Name] FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code " & _
                                "Where ACC_B.Allow = 1 And Employee.Mos = 0 And Employee.NameE = '" & Sql_Value(E_NameE.Text) & "' " & _
                                "Group By [Name]", "ACC_B_E", Tmp1)
                Else
                    Call Read_To_DataSet("SELECT [Name] FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code " & _
                                "Where ACC_B.Allow = 1 And Employee.Mos = 0 And Employee.NameA = '" & Sql_Value(E_NameA.Text) & "' " & _
                                "Group By [Name]", "ACC_B_E", Tmp1)
                End If

                For I As Integer = 0 To Tmp1.Tables("ACC_B_E").Rows.Count - 1
                    SalesMan.Items.Add(Tmp1.Tables("ACC_B_E").Rows(I)("Name").ToString)
                Next

                Tmp1.Clear()
            End If

            Is_SP = True : Call Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' Enter in any filter control refreshes the report. The text-box filters have no change
    ''' handler, so Enter or F5 is what applies them.
    ''' </summary>
    Private Sub SName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SCode.KeyDown, _
                    FDate.KeyDown, TDate.KeyDown, NumInv.KeyDown, CCode.KeyDown, SalesMan.KeyDown, E_JobType.KeyDown, _
                    E_NameE.KeyDown, E_NameA.KeyDown, SStock.KeyDown, SGroup.KeyDown

        If e.KeyCode = Keys.Enter Then
            Call Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' Enter on the grid opens the same window as P04, but only while P04 is enabled.
    ''' SuppressKeyPress stops the grid from also moving to the next row.
    ''' </summary>
    Private Sub DG_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles DG.KeyDown
        If e.KeyCode = Keys.Enter And DG.RowCount > 0 And P04.Enabled Then
            Dim frm As New FrmANA6
            e.SuppressKeyPress = True : GSearch(1) = "" : New_Edit(3) = P04.Enabled : Is_Save(3) = False

            T_NumRec = Val(DG(G_NumCode, DG.CurrentRow.Index).Value)

            If Users_Check(10) = True Then
                frm.Show(Me)
            Else
                frm.ShowDialog(Me)
            End If
        End If
    End Sub

    ''' <summary>
    ''' A double-click does the same, also gated on P04.Enabled so the G_NumCode index is valid.
    ''' </summary>
    Private Sub DG_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG.CellDoubleClick
        If DG.RowCount > 0 And P04.Enabled Then
            Dim frm As New FrmANA6
            New_Edit(3) = P04.Enabled : Is_Save(3) = False

            T_NumRec = Val(DG(G_NumCode, DG.CurrentRow.Index).Value)

            If Users_Check(10) = True Then
                GSearch(1) = "" : frm.Show(Me)
            Else
                GSearch(1) = "" : frm.ShowDialog(Me)
            End If
        End If
    End Sub

    ''' <summary>
    ''' A left click with Shift held replaces List1 with the list returned by Change_CheckedListBox.
    ''' MyBase.OnMouseDown raises the form's own MouseDown with these arguments.
    ''' </summary>
    Private Sub List1_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles List1.MouseDown
        MyBase.OnMouseDown(e)

        If e.Button = Windows.Forms.MouseButtons.Left Then
            If Control.ModifierKeys And Keys.Shift Then
                List1 = Change_CheckedListBox(List1)
            End If
        End If
    End Sub
End Class
