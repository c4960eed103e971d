' Builds and shows a sales report per employee and date from the ACC_B, Employee, Stock_F_G and
' Stock_A tables, against SQL Server, Access or MySQL depending on DatabaseType. Reading_Record
' turns the filter controls into a WHERE clause, and Flex_Ref adds SELECT and GROUP BY fragments
' that depend on the mode options and permission checks. Flex_Ref binds the result to DG, labels
' and sizes the columns by a running index, then wraps the same SELECT in a totals query to fill
' the summary labels and a payout figure. Is_SP is shared state: it stops the change handlers from
' refreshing while Load or the cascading employee combos are refilling lists. The column indices
' saved during a refresh are what the P04, P08 and P11 buttons later read from the current row.
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient

Public Class FrmBAA32
    ''' <summary>
    ''' Xi holds the width change of GroupBox1 during a resize. YY is the running grid column index
    ''' in Flex_Ref, set to -1 so that the first increment addresses column 0.
    ''' </summary>
    Dim Xi As Integer, YY As Integer
    ''' <summary>
    ''' DT1 is bound when Option1 is checked and DT2 when Option2 is checked. Both are cleared on
    ''' every refresh and when the form closes.
    ''' </summary>
    Dim DT1 As New DataTable, DT2 As New DataTable
    ''' <summary>
    ''' Sales and Paid receive the summed SSSumOut and SSumPaid from the totals query. The payout
    ''' figure is computed from them.
    ''' </summary>
    Dim Sales As Double, Paid As Double
    ''' <summary>
    ''' While Is_SP is False, the gated change handlers skip refreshing, and Reading_Record adds a
    ''' Number = 0 filter.
    ''' </summary>
    Dim Ok As Boolean = False, Is_SP As Boolean = False
    ''' <summary>
    ''' These are grid column indices recorded in Flex_Ref and read by the row-opening buttons. They
    ''' keep their last value when a refresh omits those columns, and are 0 if no such refresh has
    ''' happened yet.
    ''' </summary>
    Dim NumCode As Integer, G_NumCode As Integer, NumGroup As Integer, NCode As Integer
    ''' <summary>
    ''' SQL fragments assembled by Flex_Ref. STable, SWhere and SGroupBy are kept after the refresh
    ''' and reused by the totals query and by P10.
    ''' </summary>
    Dim SWhere As String, STable As String, QtyROut1 As String, QtyROut2 As String
    Dim S3 As String, S4 As String, S5 As String, IsPaid As String, SumPaid As String
    Dim SumOut As String, SolRet As String, QtyOut1 As String, QtyOut2 As String, S1 As String
    Dim S2 As String, SGroupBy As String, Type1 As String, Type2 As String, QtyEOut1 As String, QtyEOut2 As String
    ''' <summary>
    ''' Escapes text for use inside a quoted SQL literal by doubling single quotes, so O'Neil
    ''' becomes O''Neil. On MySQL backslashes are doubled as well, so a\b becomes a\\b.
    ''' </summary>
    Private Function Sql_Text(ByVal S As String) As String
        Sql_Text = S
        If DatabaseType = DBType.MySQL Then Sql_Text = Replace(Sql_Text, "\", "\\")
        Sql_Text = Replace(Sql_Text, "'", "''")
    End Function
    ''' <summary>
    ''' Writes the WHERE clause into SS by reference. The date range comes first, using # delimiters
    ''' for Access and quotes for SQL Server and MySQL, with both dates formatted with R_Date.
    ''' </summary>
    Private Sub Reading_Record(ByRef SS As String)
        On Error Resume Next
        Dim I As Integer, J As Integer
        If DatabaseType = DBType.SqlServer Then
            SS = " Where [Date] Between '" & Format(FDate.Value, R_Date) & "' And '" & Format(TDate.Value, R_Date) & "'"
        ElseIf DatabaseType = DBType.Access Then
            SS = " Where [Date] Between #" & Format(FDate.Value, R_Date) & "# And #" & Format(TDate.Value, R_Date) & "#"
        ElseIf DatabaseType = DBType.MySQL Then
            SS = " Where [Date] Between '" & Format(FDate.Value, R_Date) & "' And '" & Format(TDate.Value, R_Date) & "'"
        End If

        ' Each unchecked entry in List1 excludes rows whose NoInv equals that entry's text.
        ' Checked entries add nothing.
        For I = 0 To List1.Items.Count - 1
            If List1.GetItemChecked(I) = False Then
                SS = SS & " And [NoInv] <> '" & List1.Items(I) & "'"
            End If
        Next
        ' List2 works the same way. Add_List1 puts every kind into List2 and leaves unchecked the
        ' kinds the user lacks permission for, so those kinds are excluded here unless they are
        ' checked.
        For J = 0 To List2.Items.Count - 1
            If List2.GetItemChecked(J) = False Then
                SS = SS & " And [NoInv] <> '" & List2.Items(J) & "'"
            End If
        Next
        ' Each Like is wrapped in %, so an empty text box matches any non-null value. The NumInv
        ' box matches either NumInv or NumOrder. Only CodeInv 0, 2 or 8 pass, and rows with the
        ' one fixed NoInv literal are dropped.
        SS = SS & " And Stock_F_G.Name Like '%" & Sql_Text(SCode.Text) & "%' And Stock_F_G.G_Name Like '%" & Sql_Text(CCode.Text) & "%' And (Stock_F_G.NumInv Like '%" & Sql_Text(NumInv.Text) & "%' Or Stock_F_G.NumOrder Like '%" & Sql_Text(NumInv.Text) & "%') And ([CodeInv] = 0 Or [CodeInv] = 2 Or [CodeInv] = 8) And [NoInv] <> 'إدخال'"
        ' The combo filters below are exact matches and are added only when the combo's text is
        ' not empty.
        If SStock.Text <> "" Then
            SS = SS & " And Stock_F_G.Stock = '" & Sql_Text(SStock.Text) & "'"
        End If
        If E_NameA.Text <> "" Then
            SS = SS & " And Employee.NameA = '" & Sql_Text(E_NameA.Text) & "'"
        End If
        If E_NameE.Text <> "" Then
            SS = SS & " And Employee.NameE = '" & Sql_Text(E_NameE.Text) & "'"
        End If
        If SGroup.Text <> "" Then
            SS = SS & " And Stock_F_G.SGroup = '" & Sql_Text(SGroup.Text) & "'"
        End If
        If E_JobType.Text <> "" Then
            SS = SS & " And Employee.JobType = '" & Sql_Text(E_JobType.Text) & "'"
        End If
        If SalesMan.Text <> "" Then
            SS = SS & " And Stock_F_G.SalesMan = '" & Sql_Text(SalesMan.Text) & "'"
        End If
        ' This applies only when a refresh runs while Is_SP is False. The gated handlers never
        ' refresh then, but the checkbox, option, key and P07 paths are not gated.
        If Is_SP = False Then
            SS = SS & " And Stock_F_G.Number = 0"
        End If

        ' For MySQL the finished clause goes through Replace_MySql. Flex_Ref does the same to
        ' STable and SGroupBy, so every part of the MySQL command passes through it.
        If DatabaseType = DBType.MySQL Then SS = Replace_MySql(SS)
    End Sub
    ''' <summary>
    ''' Places the form 20 pixels from the top and left. Its width is taken from FrmMain.ToolStrip1
    ''' and its height from FrmMain, each less 40.
    ''' </summary>
    Private Sub Auto_Size()
        On Error Resume Next
        Me.Top = 20
        Me.Left = 20
        Me.Width = FrmMain.ToolStrip1.Width - 40
        Me.Height = FrmMain.Height - 40
    End Sub
    ''' <summary>
    ''' Measures how much GroupBox1 grew (Xi = new width - old width), shifts the right-hand
    ''' controls by that amount and widens the stretchable ones. For example, a GroupBox1 going from
    ''' 960 to 1060 gives Xi = 100, and every shifted label moves 100 to the right. Because each
    ''' shift is relative, each control must be adjusted exactly once per event.
    ''' </summary>
    Private Sub FrmBAA32_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        On Error Resume Next
        Dim WidthCol As Integer
        Xi = GroupBox1.Width
        GroupBox1.Width = Me.Width - 40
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
        ' SGroup is not shifted. It is placed at a fixed 127 + 3 pixels left of Label9, which was
        ' just moved.
        SGroup.Left = Label9.Left - 127 - 3
        Label12.Width = Label12.Width + Xi
        SubTotal.Width = SubTotal.Width + Xi
        ' The grid takes the remaining height: form height minus the tool strip, the group box,
        ' the SubTotal strip and a 62-pixel margin.
        DG.Height = (Me.Height - ToolStrip1.Height - GroupBox1.Height) - SubTotal.Height - 62

        ' The six summary labels split the SubTotal width equally. The Double quotient is rounded
        ' when stored in the Integer, so 700 / 6 = 116.67 gives 117.
        WidthCol = SubTotal.Width / 6
        SQtyOut1.Width = WidthCol
        SQtyOut2.Width = WidthCol
        SQtyOut3.Width = WidthCol
        SSumPaid.Width = WidthCol
        SSumOut.Width = WidthCol
        SSolRet.Width = WidthCol
    End Sub
    ''' <summary>
    ''' Sets button availability from permissions when the grid has rows, and disables all of them
    ''' when it has none. P08 then also needs Label1 checked, and P04 and P11 need Option2, because
    ''' only those modes create the columns whose indices those buttons read.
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
        If Label1.Checked = False Then
            P08.Enabled = False
        End If
        If Option2.Checked = False Then
            P04.Enabled = False
        End If
        If Option2.Checked = False Then
            P11.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Refreshes the whole report: rebuilds the WHERE clause, unbinds the grid, composes the SELECT
    ''' and GROUP BY for the current modes and backend, loads the rows, labels and sizes the
    ''' columns, and runs the totals query for the summary strip.
    ''' </summary>
    Private Sub Flex_Ref()
        On Error Resume Next
        Me.Cursor = Cursors.WaitCursor
        Reading_Record(SWhere)
        ' The grid is unbound before the tables are cleared, so that clearing does not act on a
        ' bound view.
        DG.DataBindings.Clear()
        DG.DataMember = ""
        S1 = ""
        DG.ClearSelection()
        DG.DataSource = Nothing
        S2 = ""
        DT1.Clear()
        DT2.Clear()
        YY = -1
        S3 = ""
        S5 = ""
        ' Option2 adds four item group columns to both SELECT and GROUP BY. A non-empty S1 later
        ' switches on the matching header and width blocks.
        If Option2.Checked = True Then
            S1 = ", Stock_F_G.SGroup, Stock_F_G.G_NumCode, Stock_F_G.G_Code, Stock_F_G.G_Name"
        End If
        ' When Label1 is checked, the customer columns are grouped (S3) and selected plainly.
        ' Otherwise they are selected as Max aggregates. S2 is never empty, so the three customer
        ' columns always exist and their header block always runs; only the grouping changes.
        If Label1.Checked = True Then
            S3 = ", Stock_F_G.NumCode, Stock_F_G.Code, Stock_F_G.Name"
            S2 = ", Stock_F_G.NumCode AS A_NumCode, Stock_F_G.Code AS A_Code, Stock_F_G.Name AS A_Name"
        Else
            S2 = ", Max(Stock_F_G.NumCode) AS A_NumCode, Max(Stock_F_G.Code) AS A_Code, Max(Stock_F_G.Name) AS A_Name"
        End If
        ' The salesman column follows the same pattern: grouped when Label2 is checked, otherwise
        ' selected as Max. S4 always produces a G_SalesMan column.
        If Label2.Checked = True Then
            S4 = ", Stock_F_G.SalesMan AS G_SalesMan"
            S5 = ", Stock_F_G.SalesMan"
        Else
            S4 = ", Max(Stock_F_G.SalesMan) AS G_SalesMan"
        End If
        ' When Users_Check(11) is True, each quantity set counts only rows whose Type equals
        ' Stock_A.Type1 (first set) or Type2 (second set), and the unit column is blank when the
        ' types differ. Otherwise the unit columns show Type1 and Type2 as they are, the first set
        ' sums QtyOut and the second sums SerialOut.
        If Users_Check(11) = True Then
            If DatabaseType = DBType.SqlServer Or DatabaseType = DBType.MySQL Then
                Type1 = ", CASE WHEN Stock_A.Type1 = Stock_F_G.Type THEN Stock_A.Type1 ELSE '' END AS SType1"
                Type2 = ", CASE WHEN Stock_A.Type2 = Stock_F_G.Type THEN Stock_A.Type2 ELSE '' END AS SType2"
                ' Rows are classified as follows: QtyOut > 0 with UPrice <> 0 counts as sold,
                ' QtyOut < 0 with UPrice <> 0 counts as returned (so that sum is negative), and
                ' QtyIn = 0 with UPrice = 0 counts as free. For example, rows (5, price 10), (-2,
                ' price 10) and (3, price 0, QtyIn 0) give 5, -2 and 3.
                QtyOut1 = ", Round(Sum(CASE WHEN Stock_A.Type1 = Stock_F_G.Type And Stock_F_G.QtyOut > 0 And Stock_F_G.UPrice <> 0 THEN Stock_F_G.QtyOut ELSE 0 END), " & Users_Digits & ") AS SQtyOut1"
                QtyOut2 = ", Round(Sum(CASE WHEN Stock_A.Type2 = Stock_F_G.Type And Stock_F_G.QtyOut > 0 And Stock_F_G.UPrice <> 0 THEN Stock_F_G.QtyOut ELSE 0 END), " & Users_Digits & ") AS SQtyOut2"
                QtyROut1 = ", Round(Sum(CASE WHEN Stock_A.Type1 = Stock_F_G.Type And Stock_F_G.QtyOut < 0 And Stock_F_G.UPrice <> 0 THEN Stock_F_G.QtyOut ELSE 0 END), " & Users_Digits & ") AS SQtyROut1"
                QtyROut2 = ", Round(Sum(CASE WHEN Stock_A.Type2 = Stock_F_G.Type And Stock_F_G.QtyOut < 0 And Stock_F_G.UPrice <> 0 THEN Stock_F_G.QtyOut ELSE 0 END), " & Users_Digits & ") AS SQtyROut2"
                QtyEOut1 = ", Round(Sum(CASE WHEN Stock_A.Type1 = Stock_F_G.Type And Stock_F_G.QtyIn = 0 And Stock_F_G.UPrice = 0 THEN Stock_F_G.QtyOut ELSE 0 END), " & Users_Digits & ") AS SQtyEOut1"
                QtyEOut2 = ", Round(Sum(CASE WHEN Stock_A.Type2 = Stock_F_G.Type And Stock_F_G.QtyIn = 0 And Stock_F_G.UPrice = 0 THEN Stock_F_G.QtyOut ELSE 0 END), " & Users_Digits & ") AS SQtyEOut2"

                ' Non-aggregated select expressions must appear verbatim in GROUP BY. That is why
                ' the two CASE unit expressions are repeated here, and any change to Type1 or
                ' Type2 above must be copied here.
                SGroupBy = " Group By Employee.NameE, Employee.NameA" & S5 & ", Stock_F_G.Date" & S1 & S3 & ", CASE WHEN Stock_A.Type1 = Stock_F_G.Type THEN Stock_A.Type1 ELSE '' END, CASE WHEN Stock_A.Type2 = Stock_F_G.Type THEN Stock_A.Type2 ELSE '' END"
            ElseIf DatabaseType = DBType.Access Then
                ' Access has no CASE, so IIf expresses the same conditions with the same column
                ' aliases.
                Type1 = ", IIf(Stock_A.Type1 = Stock_F_G.Type, Stock_A.Type1, '') AS SType1"
                Type2 = ", IIf(Stock_A.Type2 = Stock_F_G.Type, Stock_A.Type2, '') AS SType2"
                QtyOut1 = ", Round(Sum(IIf(Stock_A.Type1 = Stock_F_G.Type And Stock_F_G.QtyOut > 0 And Stock_F_G.UPrice <> 0, Stock_F_G.QtyOut, 0)), " & Users_Digits & ") AS SQtyOut1"
                QtyOut2 = ", Round(Sum(IIf(Stock_A.Type2 = Stock_F_G.Type And Stock_F_G.QtyOut > 0 And Stock_F_G.UPrice <> 0, Stock_F_G.QtyOut, 0)), " & Users_Digits & ") AS SQtyOut2"
                QtyROut1 = ", Round(Sum(IIf(Stock_A.Type1 = Stock_F_G.Type And Stock_F_G.QtyOut < 0 And Stock_F_G.UPrice <> 0, Stock_F_G.QtyOut, 0)), " & Users_Digits & ") AS SQtyROut1"
                QtyROut2 = ", Round(Sum(IIf(Stock_A.Type2 = Stock_F_G.Type And Stock_F_G.QtyOut < 0 And Stock_F_G.UPrice <> 0, Stock_F_G.QtyOut, 0)), " & Users_Digits & ") AS SQtyROut2"
                QtyEOut1 = ", Round(Sum(IIf(Stock_A.Type1 = Stock_F_G.Type And Stock_F_G.QtyIn = 0 And Stock_F_G.UPrice = 0, Stock_F_G.QtyOut, 0)), " & Users_Digits & ") AS SQtyEOut1"
                QtyEOut2 = ", Round(Sum(IIf(Stock_A.Type2 = Stock_F_G.Type And Stock_F_G.QtyIn = 0 And Stock_F_G.UPrice = 0, Stock_F_G.QtyOut, 0)), " & Users_Digits & ") AS SQtyEOut2"

                SGroupBy = " Group By Employee.NameE, Employee.NameA" & S5 & ", Stock_F_G.Date" & S1 & S3 & ", IIf(Stock_A.Type1 = Stock_F_G.Type, Stock_A.Type1, ''), IIf(Stock_A.Type2 = Stock_F_G.Type, Stock_A.Type2, '')"
            End If
        Else
            Type1 = ", Stock_A.Type1 AS SType1"
            Type2 = ", Stock_A.Type2 AS SType2"
            If DatabaseType = DBType.SqlServer Or DatabaseType = DBType.MySQL Then
                QtyOut1 = ", Round(Sum(CASE WHEN Stock_F_G.QtyOut > 0 And Stock_F_G.UPrice <> 0 THEN Stock_F_G.QtyOut ELSE 0 END), " & Users_Digits & ") AS SQtyOut1"
                ' The second set applies the same sold, returned and free conditions to SerialOut
                ' instead of QtyOut.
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

            ' Without the type match, GROUP BY uses the raw Type1 and Type2 columns, matching the
            ' plain select aliases.
            SGroupBy = " Group By Employee.NameE, Employee.NameA" & S5 & ", Stock_F_G.Date" & S1 & S3 & ", Stock_A.Type1, Stock_A.Type2"
        End If
        ' SSumOut adds GG_Total for rows with QtyIn = 0, and SSumPaid adds it only where SolNet
        ' equals SolPay. Users_Check(33) decides whether GG_Total is multiplied or divided by
        ' SolM: GG_Total 150 with SolM 1.5 gives 225 when multiplied and 100 when divided.
        If DatabaseType = DBType.SqlServer Or DatabaseType = DBType.MySQL Then
            If Users_Check(33) = True Then
                SumOut = ", Round(Sum(CASE WHEN Stock_F_G.QtyIn = 0 THEN GG_Total * Stock_F_G.SolM ELSE 0 END), " & Users_Digits & ") AS SSumOut"
                SumPaid = ", Round(Sum(CASE WHEN Stock_F_G.SolNet = Stock_F_G.SolPay THEN GG_Total * Stock_F_G.SolM ELSE 0 END), " & Users_Digits & ") AS SSumPaid"
            Else
                SumOut = ", Round(Sum(CASE WHEN Stock_F_G.QtyIn = 0 THEN GG_Total / Stock_F_G.SolM ELSE 0 END), " & Users_Digits & ") AS SSumOut"
                SumPaid = ", Round(Sum(CASE WHEN Stock_F_G.SolNet = Stock_F_G.SolPay THEN GG_Total / Stock_F_G.SolM ELSE 0 END), " & Users_Digits & ") AS SSumPaid"
            End If
            ' The paid-status text expression is also appended to GROUP BY, since it is selected
            ' without aggregation.
            IsPaid = ", CASE WHEN Stock_F_G.SolNet = Stock_F_G.SolPay THEN 'مسددة' ELSE '' END AS IsPaid"
            SGroupBy = SGroupBy + ", CASE WHEN Stock_F_G.SolNet = Stock_F_G.SolPay THEN 'مسددة' ELSE '' END"
        ElseIf DatabaseType = DBType.Access Then
            If Users_Check(33) = True Then
                SumOut = ", Round(Sum(IIf(Stock_F_G.QtyIn = 0, GG_Total * Stock_F_G.SolM, 0)), " & Users_Digits & ") AS SSumOut"
                SumPaid = ", Round(Sum(IIf(Stock_F_G.SolNet = Stock_F_G.SolPay, GG_Total * Stock_F_G.SolM, 0)), " & Users_Digits & ") AS SSumPaid"
            Else
                SumOut = ", Round(Sum(IIf(Stock_F_G.QtyIn = 0, GG_Total / Stock_F_G.SolM, 0)), " & Users_Digits & ") AS SSumOut"
                SumPaid = ", Round(Sum(IIf(Stock_F_G.SolNet = Stock_F_G.SolPay, GG_Total / Stock_F_G.SolM, 0)), " & Users_Digits & ") AS SSumPaid"
            End If
            IsPaid = ", IIf(Stock_F_G.SolNet = Stock_F_G.SolPay, 'مسددة', '') AS IsPaid"
            SGroupBy = SGroupBy + ", IIf(Stock_F_G.SolNet = Stock_F_G.SolPay, 'مسددة', '')"
        End If

        ' The order of the columns here fixes every grid index used below: the four name and date
        ' columns, the four optional group columns, eight quantity and unit columns, SSumOut,
        ' three customer columns, IsPaid, SSumPaid, then E_Salary, B_FRased and B_Mos. That is 21
        ' columns, or 25 with the group columns.
        STable = "Employee.NameE AS E_NameE, Employee.NameA AS E_NameA" & S4 & ", Stock_F_G.Date" & S1 & QtyOut1 & QtyROut1 & QtyEOut1 & Type1 & QtyOut2 & QtyROut2 & QtyEOut2 & Type2 & SumOut & S2 & IsPaid & SumPaid & " , Max(Employee.Salary) AS E_Salary, Max(ACC_B.FRased) AS B_FRased, Max(ACC_B.Mos) AS B_Mos"
        ' All three backends use the same join: ACC_B to Employee on Code, to Stock_F_G on
        ' ACC_B.Name = SalesMan, and to Stock_A on G_NumCode = Number. Results are ordered by
        ' NameA, then Date.
        If DatabaseType = DBType.SqlServer Then
            GSQLCmd = New SqlCommand("SELECT " & STable & " FROM ((ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code) INNER JOIN Stock_F_G ON ACC_B.Name = Stock_F_G.SalesMan) INNER JOIN Stock_A ON Stock_F_G.G_NumCode = Stock_A.Number" & SWhere & SGroupBy & " Order By Employee.NameA, Stock_F_G.Date", GSQLConnection)
            ' Only the table for the checked option is loaded and bound. With neither option
            ' checked, the grid stays unbound.
            If Option1.Checked = True Then
                GDR = GSQLCmd.ExecuteReader
                DT1.Load(GDR)
                DG.DataSource = DT1
            ElseIf Option2.Checked = True Then
                GDR = GSQLCmd.ExecuteReader
                DT2.Load(GDR)
                DG.DataSource = DT2
            End If
            ' The reader is closed before the totals query reuses the same command and connection.
            ' S_Enabled runs after binding because it reads DG.RowCount.
            GDR.Close()

            S_Enabled()
        ElseIf DatabaseType = DBType.Access Then
            AccessCmd = New OleDbCommand("SELECT " & STable & " FROM ((ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code) INNER JOIN Stock_F_G ON ACC_B.Name = Stock_F_G.SalesMan) INNER JOIN Stock_A ON Stock_F_G.G_NumCode = Stock_A.Number" & SWhere & SGroupBy & " Order By Employee.NameA, Stock_F_G.Date", AccessConnection)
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
            ' The converted STable and SGroupBy are kept in the fields, so the totals query and
            ' P10 reuse the MySQL form.
            STable = Replace_MySql(STable)
            SGroupBy = Replace_MySql(SGroupBy)
            MySQLCmd = New MySqlCommand("SELECT " & STable & " FROM ((ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code) INNER JOIN Stock_F_G ON ACC_B.Name = Stock_F_G.SalesMan) INNER JOIN Stock_A ON Stock_F_G.G_NumCode = Stock_A.Number" & SWhere & SGroupBy & " Order By Employee.NameA, Stock_F_G.Date", MySQLConnection)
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

        ' Headers are assigned by walking YY through the same order as STable, one increment per
        ' column. Adding or moving a select fragment means updating this block and the width block
        ' below in the same order.
        YY = YY + 1
        DG.Columns(YY).HeaderText = "إسم المدير"
        YY = YY + 1
        DG.Columns(YY).HeaderText = "إسم المشرف"
        YY = YY + 1
        DG.Columns(YY).HeaderText = "إسم البائع"
        YY = YY + 1
        DG.Columns(YY).HeaderText = "التاريخ"
        ' These four headers exist only when Option2 added the group columns through S1.
        If S1 <> "" Then
            YY = YY + 1
            DG.Columns(YY).HeaderText = "المجموعة"
            YY = YY + 1
            DG.Columns(YY).HeaderText = "سجل المادة"
            YY = YY + 1
            DG.Columns(YY).HeaderText = "رمز المادة"
            YY = YY + 1
            DG.Columns(YY).HeaderText = "إسم المادة"
        End If
        ' Two sets of four headers follow, each in STable order: sold, returned, free, unit.
        YY = YY + 1
        DG.Columns(YY).HeaderText = "الكمية المباعة"
        YY = YY + 1
        DG.Columns(YY).HeaderText = "الكمية المرتجعة"
        YY = YY + 1
        DG.Columns(YY).HeaderText = "الكمية المجانية"
        YY = YY + 1
        DG.Columns(YY).HeaderText = "الوحدة"
        YY = YY + 1
        DG.Columns(YY).HeaderText = "الكمية المباعة"
        YY = YY + 1
        DG.Columns(YY).HeaderText = "الكمية المرتجعة"
        YY = YY + 1
        DG.Columns(YY).HeaderText = "الكمية المجانية"
        YY = YY + 1
        DG.Columns(YY).HeaderText = "الوحدة"
        YY = YY + 1
        DG.Columns(YY).HeaderText = "قيمة المبيع"
        ' S2 is always filled in Flex_Ref, so this block always runs and the column count stays
        ' aligned.
        If S2 <> "" Then
            YY = YY + 1
            DG.Columns(YY).HeaderText = "سجل الزبون"
            YY = YY + 1
            DG.Columns(YY).HeaderText = "رمز الزبون"
            YY = YY + 1
            DG.Columns(YY).HeaderText = "إسم الزبون"
        End If
        ' The last five columns are IsPaid, SSumPaid, E_Salary, B_FRased and B_Mos.
        YY = YY + 1
        DG.Columns(YY).HeaderText = "حالة التسديد"
        YY = YY + 1
        DG.Columns(YY).HeaderText = "مبلغ مسدد"
        YY = YY + 1
        DG.Columns(YY).HeaderText = "مبلغ الهدف"
        YY = YY + 1
        DG.Columns(YY).HeaderText = "نسبة العمولة"
        YY = YY + 1
        DG.Columns(YY).HeaderText = "طريقة حساب العمولة"

        ' A second pass restarts at column 0 and sets widths and visibility in the same order.
        ' Label10 shows or hides column 0, column 1 fills the spare width, and Label2 shows or
        ' hides column 2.
        If Label10.Checked = True Then
            YY = 0
            DG.Columns(YY).Width = 70
            YY = YY + 1
        Else
            YY = 0
            DG.Columns(YY).Visible = False
            YY = YY + 1
        End If
        DG.Columns(YY).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        If Label2.Checked = True Then
            YY = YY + 1
            DG.Columns(YY).Width = 70
        Else
            YY = YY + 1
            DG.Columns(YY).Visible = False
        End If
        YY = YY + 1
        DG.Columns(YY).Width = 100
        ' This pass records NumGroup (the SGroup column), G_NumCode (kept hidden) and NCode (the
        ' item code column) for P04, P11 and the grid open actions.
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
        ' Users_Check(9) decides whether the second quantity and unit set is shown or hidden.
        If Users_Check(9) = True Then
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
        ' With Label1 checked, A_NumCode stays hidden but its index is saved in NumCode for P08.
        ' Otherwise all three customer columns are hidden.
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
        ' IsPaid is shown. SSumPaid and the three trailing Max columns are hidden, but those three
        ' are still read by position for the payout.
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

        ' The summary labels are reset to zero first, so an empty result still shows zeros and no
        ' stale totals.
        Label12.Text = "معلومات البائع"
        SQtyOut1.Text = "كمية المبيعات : 0"
        SQtyOut2.Text = "كمية المرتجعات : 0"
        SQtyOut3.Text = "الكمية المجانية : 0"
        SSumOut.Text = "القيمة الإجمالية : 0"
        SSumPaid.Text = "إجمالي المقبوض : 0"
        SSolRet.Text = "استحقاق البائع : 0"

        ' The totals query wraps the unordered SELECT as a derived table and sums each aggregate
        ' column. SQL Server and MySQL need the AS STable alias, and the Access form of the query
        ' has none.
        If DG.RowCount > 0 Then
            If DatabaseType = DBType.SqlServer Then
                GSQLCmd.CommandText = "Select" & " Sum(SQtyOut1) AS SSQtyOut1, Sum(SQtyOut2) AS SSQtyOut2, Sum(SQtyROut1) AS SSQtyROut1, Sum(SQtyROut2) AS SSQtyROut2, Sum(SQtyEOut1) AS SSQtyEOut1, Sum(SQtyEOut2) AS SSQtyEOut2, Sum(SSumOut) AS SSSumOut, Sum(SSumPaid) AS SSumPaid" & " From (" & "SELECT " & STable & " FROM ((ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code) INNER JOIN Stock_F_G ON ACC_B.Name = Stock_F_G.SalesMan) INNER JOIN Stock_A ON Stock_F_G.G_NumCode = Stock_A.Number" & SWhere & SGroupBy & ") AS STable"
                GDR = GSQLCmd.ExecuteReader
                ' An aggregate over a derived table returns one row, so a single Read is enough.
                GDR.Read()
                Sales = GDR("SSSumOut")
                Paid = GDR("SSumPaid")
                ' The first set's totals fill the labels. SQtyOut2 shows returned quantity and
                ' SQtyOut3 shows free quantity. The second set is appended after " / " only when
                ' its rounded value is not zero, so 12 and 3 give "... : 12 / 3".
                SQtyOut1.Text = "كمية المبيعات : " & Math.Round(GDR("SSQtyOut1"), Users_Digits)
                SQtyOut2.Text = "كمية المرتجعات : " & Math.Round(GDR("SSQtyROut1"), Users_Digits)
                SQtyOut3.Text = "الكمية المجانية : " & Math.Round(GDR("SSQtyEOut1"), Users_Digits)
                SSumOut.Text = "القيمة الإجمالية : " & Math.Round(GDR("SSSumOut"), Users_Digits)
                SSumPaid.Text = "إجمالي المقبوض : " & Math.Round(GDR("SSumPaid"), Users_Digits)

                If Math.Round(GDR("SSQtyOut2"), Users_Digits) <> 0 Then
                    SQtyOut1.Text = SQtyOut1.Text & " / " & Math.Round(GDR("SSQtyOut2"), Users_Digits)
                End If
                If Math.Round(GDR("SSQtyROut2"), Users_Digits) <> 0 Then
                    SQtyOut2.Text = SQtyOut2.Text & " / " & Math.Round(GDR("SSQtyROut2"), Users_Digits)
                End If
                If Math.Round(GDR("SSQtyEOut2"), Users_Digits) <> 0 Then
                    SQtyOut3.Text = SQtyOut3.Text & " / " & Math.Round(GDR("SSQtyEOut2"), Users_Digits)
                End If
                GDR.Close()
            ElseIf DatabaseType = DBType.Access Then
                AccessCmd.CommandText = "Select" & " Sum(SQtyOut1) AS SSQtyOut1, Sum(SQtyOut2) AS SSQtyOut2, Sum(SQtyROut1) AS SSQtyROut1, Sum(SQtyROut2) AS SSQtyROut2, Sum(SQtyEOut1) AS SSQtyEOut1, Sum(SQtyEOut2) AS SSQtyEOut2, Sum(SSumOut) AS SSSumOut, Sum(SSumPaid) AS SSumPaid" & " From (" & "SELECT " & STable & " FROM ((ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code) INNER JOIN Stock_F_G ON ACC_B.Name = Stock_F_G.SalesMan) INNER JOIN Stock_A ON Stock_F_G.G_NumCode = Stock_A.Number" & SWhere & SGroupBy & ")"
                AccessDR = AccessCmd.ExecuteReader
                AccessDR.Read()
                Sales = AccessDR("SSSumOut")
                Paid = AccessDR("SSumPaid")
                SQtyOut1.Text = "كمية المبيعات : " & Math.Round(AccessDR("SSQtyOut1"), Users_Digits)
                SQtyOut2.Text = "كمية المرتجعات : " & Math.Round(AccessDR("SSQtyROut1"), Users_Digits)
                SQtyOut3.Text = "الكمية المجانية : " & Math.Round(AccessDR("SSQtyEOut1"), Users_Digits)
                SSumOut.Text = "القيمة الإجمالية : " & Math.Round(AccessDR("SSSumOut"), Users_Digits)
                SSumPaid.Text = "إجمالي المقبوض : " & Math.Round(AccessDR("SSumPaid"), Users_Digits)

                If Math.Round(AccessDR("SSQtyOut2"), Users_Digits) <> 0 Then
                    SQtyOut1.Text = SQtyOut1.Text & " / " & Math.Round(AccessDR("SSQtyOut2"), Users_Digits)
                End If
                If Math.Round(AccessDR("SSQtyROut2"), Users_Digits) <> 0 Then
                    SQtyOut2.Text = SQtyOut2.Text & " / " & Math.Round(AccessDR("SSQtyROut2"), Users_Digits)
                End If
                If Math.Round(AccessDR("SSQtyEOut2"), Users_Digits) <> 0 Then
                    SQtyOut3.Text = SQtyOut3.Text & " / " & Math.Round(AccessDR("SSQtyEOut2"), Users_Digits)
                End If
                AccessDR.Close()
            ElseIf DatabaseType = DBType.MySQL Then
                MySQLCmd.CommandText = "Select" & " Sum(SQtyOut1) AS SSQtyOut1, Sum(SQtyOut2) AS SSQtyOut2, Sum(SQtyROut1) AS SSQtyROut1, Sum(SQtyROut2) AS SSQtyROut2, Sum(SQtyEOut1) AS SSQtyEOut1, Sum(SQtyEOut2) AS SSQtyEOut2, Sum(SSumOut) AS SSSumOut, Sum(SSumPaid) AS SSumPaid" & " From (" & "SELECT " & STable & " FROM ((ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code) INNER JOIN Stock_F_G ON ACC_B.Name = Stock_F_G.SalesMan) INNER JOIN Stock_A ON Stock_F_G.G_NumCode = Stock_A.Number" & SWhere & SGroupBy & ") AS STable"
                MyDR = MySQLCmd.ExecuteReader
                MyDR.Read()
                Sales = MyDR("SSSumOut")
                Paid = MyDR("SSumPaid")
                SQtyOut1.Text = "كمية المبيعات : " & Math.Round(MyDR("SSQtyOut1"), Users_Digits)
                SQtyOut2.Text = "كمية المرتجعات : " & Math.Round(MyDR("SSQtyROut1"), Users_Digits)
                SQtyOut3.Text = "الكمية المجانية : " & Math.Round(MyDR("SSQtyEOut1"), Users_Digits)
                SSumOut.Text = "القيمة الإجمالية : " & Math.Round(MyDR("SSSumOut"), Users_Digits)
                SSumPaid.Text = "إجمالي المقبوض : " & Math.Round(MyDR("SSumPaid"), Users_Digits)

                If Math.Round(MyDR("SSQtyOut2"), Users_Digits) <> 0 Then
                    SQtyOut1.Text = SQtyOut1.Text & " / " & Math.Round(MyDR("SSQtyOut2"), Users_Digits)
                End If
                If Math.Round(MyDR("SSQtyROut2"), Users_Digits) <> 0 Then
                    SQtyOut2.Text = SQtyOut2.Text & " / " & Math.Round(MyDR("SSQtyROut2"), Users_Digits)
                End If
                If Math.Round(MyDR("SSQtyEOut2"), Users_Digits) <> 0 Then
                    SQtyOut3.Text = SQtyOut3.Text & " / " & Math.Round(MyDR("SSQtyEOut2"), Users_Digits)
                End If
                MyDR.Close()
            End If
            ' This runs only when a single salesman is filtered. The last three columns of row 0
            ' are read as the target, the rate and the mode.
            If SalesMan.Text <> "" Then
                Label12.Text = "مبلغ الهدف : " & Val(DG.Item(DG.ColumnCount - 3, 0).Value) & " - نسبة العمولة : " & Val(DG.Item(DG.ColumnCount - 2, 0).Value) & " % - "
                ' Mode 1 measures against Sales; any other value measures against Paid.
                If Val(DG.Item(DG.ColumnCount - 1, 0).Value) = 1 Then
                    Label12.Text = Label12.Text & "تحسب على المبيعات"
                Else
                    Label12.Text = Label12.Text & "تحسب على التحصيل"
                End If
                ' The payout is (total - target) * rate / 100, and only when the total exceeds the
                ' target; otherwise the label stays at 0. For example, Sales 12000, target 10000
                ' and rate 5 give 100.
                If Val(DG.Item(DG.ColumnCount - 1, 0).Value) = 1 And Sales > Val(DG.Item(DG.ColumnCount - 3, 0).Value) Then
                    SSolRet.Text = "استحقاق البائع : " & Math.Round(((Sales - Val(DG.Item(DG.ColumnCount - 3, 0).Value)) * Val(DG.Item(DG.ColumnCount - 2, 0).Value) / 100), Users_Digits)
                ElseIf Val(DG.Item(DG.ColumnCount - 1, 0).Value) <> 1 And Paid > Val(DG.Item(DG.ColumnCount - 3, 0).Value) Then
                    SSolRet.Text = "استحقاق البائع : " & Math.Round(((Paid - Val(DG.Item(DG.ColumnCount - 3, 0).Value)) * Val(DG.Item(DG.ColumnCount - 2, 0).Value) / 100), Users_Digits)
                End If
            End If
        End If

        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Runs on every cell format and resets the grid-wide colours: Cyan for rows and White for
    ''' alternating rows.
    ''' </summary>
    Private Sub DG_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        DG.DefaultCellStyle.BackColor = Color.Cyan
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub
    ''' <summary>
    ''' Rebuilds both invoice kind lists. List1 gets only the permitted kinds, checked. List2 gets
    ''' every kind, checked when permitted and unchecked otherwise, and Reading_Record excludes the
    ''' unchecked ones.
    ''' </summary>
    Private Sub Add_List1()
        On Error Resume Next
        List1.Items.Clear()
        List2.Items.Clear()
        If Users_CheckL(61) = True Then
            List1.Items.Add("مبيعات", CheckState.Checked)
            List1.Items.Add("مر.مبيعات", CheckState.Checked)
            List2.Items.Add("مبيعات", CheckState.Checked)
            List2.Items.Add("مر.مبيعات", CheckState.Checked)
        Else
            List2.Items.Add("مبيعات", CheckState.Unchecked)
            List2.Items.Add("مر.مبيعات", CheckState.Unchecked)
        End If
        If Users_CheckL(71) = True Then
            List1.Items.Add("إخراج", CheckState.Checked)
            List2.Items.Add("إخراج", CheckState.Checked)
        Else
            List2.Items.Add("إخراج", CheckState.Unchecked)
        End If
        If Users_EmpChk(31) = True Then
            List1.Items.Add("مر.إخراج", CheckState.Checked)
            List2.Items.Add("مر.إخراج", CheckState.Checked)
        Else
            List2.Items.Add("مر.إخراج", CheckState.Unchecked)
        End If
        If Users_CheckL(101) = True Then
            List1.Items.Add("نقاط البيع", CheckState.Checked)
            List2.Items.Add("نقاط البيع", CheckState.Checked)
        Else
            List2.Items.Add("نقاط البيع", CheckState.Unchecked)
        End If
        ' Setting SelectedIndex raises List1's SelectedValueChanged, which refreshes only when
        ' Is_SP is True. If List1 is empty, this assignment raises an error that On Error Resume
        ' Next skips.
        List1.SelectedIndex = 0
        List2.SelectedIndex = 0
    End Sub
    ''' <summary>
    ''' Escape closes the form and F5 refreshes. The F5 refresh is not gated by Is_SP.
    ''' </summary>
    Private Sub FrmBAA32_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        ElseIf e.KeyCode = Keys.F5 Then
            Call Flex_Ref()
        End If
    End Sub
    ''' <summary>
    ''' Load keeps Is_SP False while the dates and combos are filled, so their change events do not
    ''' refresh. Auto_Size triggers the resize layout, and then Is_SP is set True for exactly one
    ''' refresh.
    ''' </summary>
    Private Sub FrmBAA32_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Is_SP = False
        Get_Dates(FDate.Value, TDate.Value, "Stock_F")
        Call Add_List1()
        Read_Text(SalesMan, "Stock_F", "SalesMan")
        Read_Text_Where(E_NameA, "Employee", "NameA", " Where Mos = 0")
        Read_Text_Where(E_NameE, "Employee", "NameE", " Where Mos = 0")
        Read_SGroup(SGroup)
        Read_Stock(SStock)
        Auto_Size()
        Is_SP = True
        Flex_Ref()
    End Sub
    ''' <summary>
    ''' Empties both tables when the form closes, releasing the loaded rows.
    ''' </summary>
    Private Sub FrmBAA32_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        DT1.Clear()
        DT2.Clear()
    End Sub
    Private Sub P01_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P01.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Opens FrmANA6 for the current row's G_NumCode after setting the shared globals it relies on.
    ''' That column exists only in Option2 mode, which is why S_Enabled disables P04 otherwise.
    ''' Users_Check(10) chooses a modeless or a modal window.
    ''' </summary>
    Private Sub P04_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P04.Click
        On Error Resume Next
        If DG.RowCount = 0 Then Exit Sub
        Dim FrmANA6 As New FrmANA6
        DG.Focus()
        Is_Save(3) = False
        New_Edit(3) = P04.Enabled
        GSearch(1) = ""
        T_NumRec = Val(DG.Item(G_NumCode, DG.CurrentRow.Index).Value)
        If Users_Check(10) = True Then
            FrmANA6.Show(Me)
        Else
            FrmANA6.ShowDialog(Me)
        End If
    End Sub
    ''' <summary>
    ''' Sets the shared Header and Footer before printing the grid. The footer copies the summary
    ''' labels, so it reflects the last refresh.
    ''' </summary>
    Private Sub P06_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P06.Click
        Header = "كشف مبيعات المشرف - خلال الفترة من " & FDate.Value & " ولغاية " & TDate.Value
        Footer = SQtyOut1.Text & "    " & SQtyOut2.Text & "    " & SQtyOut3.Text & "    " & SSumOut.Text & "    " & SSumPaid.Text & "    " & SSolRet.Text
        ClassPrinterA.Print_DataGridView(DG)
    End Sub
    ''' <summary>
    ''' Restores the default date range through Get_Dates, then refreshes.
    ''' </summary>
    Private Sub P07_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P07.Click
        Call Get_Dates(FDate.Value, TDate.Value, "Stock_F")
        Flex_Ref()
    End Sub
    ''' <summary>
    ''' Opens FrmANA2 for the current row's A_NumCode through NumCode, and does nothing when that
    ''' value is 0.
    ''' </summary>
    Private Sub P08_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P08.Click
        On Error Resume Next
        If DG.RowCount = 0 Then Exit Sub
        Dim FrmANA2 As New FrmANA2
        New_Edit(1) = P08.Enabled
        GSearch(2) = ""
        tCodeR = ""
        DG.Focus()
        Is_Save(1) = False
        T_NumRec = Val(DG.Item(NumCode, DG.CurrentRow.Index).Value)
        If T_NumRec = 0 Then Exit Sub
        If Users_Check(10) = True Then
            FrmANA2.Show(Me)
        Else
            FrmANA2.ShowDialog(Me)
        End If
    End Sub
    ''' <summary>
    ''' Hands the grid itself to ExpExcelA and shows its dialog.
    ''' </summary>
    Private Sub P09_Click(sender As Object, e As EventArgs) Handles P09.Click
        ExpExcelA.DG = DG
        ExpExcelA.ShowDialog(Me)
    End Sub
    ''' <summary>
    ''' Rebuilds the report query from the stored STable, SWhere and SGroupBy, so it matches the
    ''' last refresh, including any MySQL conversion. The report number is 86 for Option1 and 87
    ''' otherwise.
    ''' </summary>
    Private Sub P10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P10.Click
        Dim DS As New DataSet, Sa As String
        Sa = "SELECT " & STable & " FROM ((ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code) INNER JOIN Stock_F_G ON ACC_B.Name = Stock_F_G.SalesMan) INNER JOIN Stock_A ON Stock_F_G.G_NumCode = Stock_A.Number" & SWhere & SGroupBy & " Order By Employee.NameA, Stock_F_G.Date"
        Read_To_DataSet(Sa, "FrmIA31", DS)
        If Option1.Checked = True Then
            ClassReportA.Print_Crystal(DS, 86, True)
            DS.Clear()
        Else
            ClassReportA.Print_Crystal(DS, 87, True)
            DS.Clear()
        End If
    End Sub
    ''' <summary>
    ''' Passes the current row's item code (NCode) and group (NumGroup) through the tCode and tGroup
    ''' globals, after clearing tColor and tMensure, then opens FrmBAA44.
    ''' </summary>
    Private Sub P11_Click(sender As Object, e As EventArgs) Handles P11.Click
        On Error Resume Next
        If DG.RowCount <= 0 Then Exit Sub
        Dim FrmBAA44 As New FrmBAA44
        DG.Focus()
        tColor = "" : tMensure = ""
        tCode = DG.Item(NCode, DG.CurrentRow.Index).Value
        tGroup = DG.Item(NumGroup, DG.CurrentRow.Index).Value
        If Users_Check(10) = True Then
            FrmBAA44.Show(Me)
        Else
            FrmBAA44.ShowDialog(Me)
        End If
    End Sub
    ''' <summary>
    ''' Toggling Label1, Label2 or Label10 changes the column layout, so it always refreshes without
    ''' checking Is_SP.
    ''' </summary>
    Private Sub Label1_CheckedChanged(sender As Object, e As EventArgs) Handles Label10.CheckedChanged, Label2.CheckedChanged, Label1.CheckedChanged
        Flex_Ref()
    End Sub
    Private Sub Option1_CheckedChanged(sender As Object, e As EventArgs) Handles Option1.CheckedChanged, Option2.CheckedChanged
        Flex_Ref()
    End Sub
    ''' <summary>
    ''' Gated by Is_SP, so the SelectedIndex set in Add_List1 during Load does not refresh.
    ''' </summary>
    Private Sub List1_SelectedValueChanged(sender As Object, e As EventArgs) Handles List1.SelectedValueChanged
        If Is_SP = True Then
            Flex_Ref()
        End If
    End Sub
    Private Sub SGroup_SelectedIndexChanged(sender As Object, e As EventArgs) Handles SGroup.SelectedIndexChanged, SStock.SelectedIndexChanged, SalesMan.SelectedIndexChanged
        If Is_SP = True Then
            Flex_Ref()
        End If
    End Sub
    ''' <summary>
    ''' Drops Is_SP while it clears and refills SalesMan, E_NameA and E_NameE, so their own handlers
    ''' neither refresh nor cascade. It then restores Is_SP and refreshes once.
    ''' </summary>
    Private Sub E_JobType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles E_JobType.SelectedIndexChanged
        On Error Resume Next
        Dim DS As DataSet
        If Is_SP = True Then
            Is_SP = False
            SalesMan.Text = ""
            E_NameA.Text = ""
            E_NameE.Text = ""
            ' An empty job type restores the full, unfiltered lists.
            If E_JobType.Text = "" Then
                Read_Text(SalesMan, "Stock_F", "SalesMan")
                Read_Text_Where(E_NameA, "Employee", "NameA", " Where Mos = 0")
                Read_Text_Where(E_NameE, "Employee", "NameE", " Where Mos = 0")
            Else
                Dim I As Integer
                DS = New DataSet
                SalesMan.Items.Clear()
                E_NameA.Items.Clear()
                E_NameE.Items.Clear()

                ' Each list is filled with distinct names of employees in the chosen job type
                ' where ACC_B.Allow = 1 and Employee.Mos = 0.
                Read_To_DataSet("SELECT [NameE] FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code Where ACC_B.Allow = 1 And Employee.Mos = 0 And Employee.JobType = '" & Sql_Text(E_JobType.Text) & "' Group By [NameE]", "ACC_B_E", DS)
                For I = 0 To DS.Tables("ACC_B_E").Rows.Count - 1
                    E_NameE.Items.Add(DS.Tables("ACC_B_E").Rows(I)("NameE").ToString)
                Next

                Read_To_DataSet("SELECT [NameA] FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code Where ACC_B.Allow = 1 And Employee.Mos = 0 And Employee.JobType = '" & Sql_Text(E_JobType.Text) & "' Group By [NameA]", "ACC_B_E", DS)
                For I = 0 To DS.Tables("ACC_B_E").Rows.Count - 1
                    E_NameA.Items.Add(DS.Tables("ACC_B_E").Rows(I)("NameA").ToString)
                Next

                Read_To_DataSet("SELECT [Name] FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code Where ACC_B.Allow = 1 And Employee.Mos = 0 And Employee.JobType = '" & Sql_Text(E_JobType.Text) & "' Group By [Name]", "ACC_B_E", DS)
                For I = 0 To DS.Tables("ACC_B_E").Rows.Count - 1
                    SalesMan.Items.Add(DS.Tables("ACC_B_E").Rows(I)("Name").ToString)
                Next

                DS.Clear()
            End If
            Is_SP = True
            Flex_Ref()
        End If
    End Sub
    ''' <summary>
    ''' Narrows SalesMan and E_NameA to the chosen E_NameE, or falls back to the job type filter
    ''' when E_NameE is cleared. When both are empty, the full lists return.
    ''' </summary>
    Private Sub E_NameE_SelectedIndexChanged(sender As Object, e As EventArgs) Handles E_NameE.SelectedIndexChanged
        On Error Resume Next
        Dim DS As DataSet
        If Is_SP = True Then
            Is_SP = False
            SalesMan.Text = ""
            E_NameA.Text = ""
            If E_JobType.Text = "" And E_NameE.Text = "" Then
                Read_Text(SalesMan, "Stock_F", "SalesMan")
                Read_Text_Where(E_NameA, "Employee", "NameA", " Where Mos = 0")
            Else
                Dim I As Integer
                DS = New DataSet
                SalesMan.Items.Clear()
                E_NameA.Items.Clear()
                If E_NameE.Text = "" Then
                    Read_To_DataSet("SELECT [NameA] FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code Where ACC_B.Allow = 1 And Employee.Mos = 0 And Employee.JobType = '" & Sql_Text(E_JobType.Text) & "' Group By [NameA]", "ACC_B_E", DS)
                    For I = 0 To DS.Tables("ACC_B_E").Rows.Count - 1
                        E_NameA.Items.Add(DS.Tables("ACC_B_E").Rows(I)("NameA").ToString)
                    Next
                    Read_To_DataSet("SELECT [Name] FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code Where ACC_B.Allow = 1 And Employee.Mos = 0 And Employee.JobType = '" & Sql_Text(E_JobType.Text) & "' Group By [Name]", "ACC_B_E", DS)
                    For I = 0 To DS.Tables("ACC_B_E").Rows.Count - 1
                        SalesMan.Items.Add(DS.Tables("ACC_B_E").Rows(I)("Name").ToString)
                    Next
                Else
                    Read_To_DataSet("SELECT [NameA] FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code Where ACC_B.Allow = 1 And Employee.Mos = 0 And Employee.NameE = '" & Sql_Text(E_NameE.Text) & "' Group By [NameA]", "ACC_B_E", DS)
                    For I = 0 To DS.Tables("ACC_B_E").Rows.Count - 1
                        E_NameA.Items.Add(DS.Tables("ACC_B_E").Rows(I)("NameA").ToString)
                    Next
                    Read_To_DataSet("SELECT [Name] FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code Where ACC_B.Allow = 1 And Employee.Mos = 0 And Employee.NameE = '" & Sql_Text(E_NameE.Text) & "' Group By [Name]", "ACC_B_E", DS)
                    For I = 0 To DS.Tables("ACC_B_E").Rows.Count - 1
                        SalesMan.Items.Add(DS.Tables("ACC_B_E").Rows(I)("Name").ToString)
                    Next
                End If
                DS.Clear()
            End If
            Is_SP = True
            Flex_Ref()
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds only SalesMan, using the most specific filter that is set: NameA first, then NameE,
    ''' then JobType.
    ''' </summary>
    Private Sub E_NameA_SelectedIndexChanged(sender As Object, e As EventArgs) Handles E_NameA.SelectedIndexChanged
        On Error Resume Next
        Dim DS As DataSet
        If Is_SP = True Then
            Is_SP = False
            SalesMan.Text = ""
            SalesMan.Items.Clear()
            If E_JobType.Text = "" And E_NameE.Text = "" And E_NameA.Text = "" Then
                Read_Text(SalesMan, "Stock_F", "SalesMan")
            Else
                Dim I As Integer
                DS = New DataSet
                If E_NameE.Text = "" And E_NameA.Text = "" Then
                    Read_To_DataSet("SELECT [Name] FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code Where ACC_B.Allow = 1 And Employee.Mos = 0 And Employee.JobType = '" & Sql_Text(E_JobType.Text) & "' Group By [Name]", "ACC_B_E", DS)
                ElseIf E_NameA.Text = "" Then
                    Read_To_DataSet("SELECT [Name] FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code Where ACC_B.Allow = 1 And Employee.Mos = 0 And Employee.NameE = '" & Sql_Text(E_NameE.Text) & "' Group By [Name]", "ACC_B_E", DS)
                Else
                    Read_To_DataSet("SELECT [Name] FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code Where ACC_B.Allow = 1 And Employee.Mos = 0 And Employee.NameA = '" & Sql_Text(E_NameA.Text) & "' Group By [Name]", "ACC_B_E", DS)
                End If
                For I = 0 To DS.Tables("ACC_B_E").Rows.Count - 1
                    SalesMan.Items.Add(DS.Tables("ACC_B_E").Rows(I)("Name").ToString)
                Next
                DS.Clear()
            End If
            Is_SP = True
            Flex_Ref()
        End If
    End Sub
    ''' <summary>
    ''' Enter in any filter field refreshes, even when the selection has not changed. This is not
    ''' gated by Is_SP.
    ''' </summary>
    Private Sub SName_KeyDown(sender As Object, e As KeyEventArgs) Handles SCode.KeyDown, CCode.KeyDown, NumInv.KeyDown, SalesMan.KeyDown, SGroup.KeyDown, SStock.KeyDown, E_JobType.KeyDown, E_NameE.KeyDown, E_NameA.KeyDown, FDate.KeyDown, TDate.KeyDown
        If e.KeyCode = Keys.Enter Then
            Flex_Ref()
        End If
    End Sub
    ''' <summary>
    ''' Enter on the grid behaves like P04 when P04 is enabled. SuppressKeyPress stops the grid's
    ''' own Enter handling.
    ''' </summary>
    Private Sub DG_KeyDown(sender As Object, e As KeyEventArgs) Handles DG.KeyDown
        If e.KeyCode = Keys.Enter And DG.RowCount > 0 And P04.Enabled = True Then
            Dim FrmANA6 As New FrmANA6
            e.SuppressKeyPress = True
            GSearch(1) = ""
            New_Edit(3) = P04.Enabled
            Is_Save(3) = False
            T_NumRec = Val(DG.Item(G_NumCode, DG.CurrentRow.Index).Value)
            If Users_Check(10) = True Then
                FrmANA6.Show(Me)
            Else
                FrmANA6.ShowDialog(Me)
            End If
        End If
    End Sub
    ''' <summary>
    ''' A double-click opens FrmANA6 the same way, under the same P04.Enabled condition.
    ''' </summary>
    Private Sub DG_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles DG.CellDoubleClick
        If DG.RowCount > 0 And P04.Enabled = True Then
            Dim FrmANA6 As New FrmANA6
            New_Edit(3) = P04.Enabled
            Is_Save(3) = False
            T_NumRec = Val(DG.Item(G_NumCode, DG.CurrentRow.Index).Value)
            If Users_Check(10) = True Then
                GSearch(1) = ""
                FrmANA6.Show(Me)
            Else
                GSearch(1) = ""
                FrmANA6.ShowDialog(Me)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Shift plus a left click passes List1 through Change_CheckedListBox and stores the returned
    ''' list back in List1. Other clicks only forward the event to the form's OnMouseDown.
    ''' </summary>
    Private Sub List1_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles List1.MouseDown
        MyBase.OnMouseDown(e)
        If e.Button = Windows.Forms.MouseButtons.Left AndAlso (Control.ModifierKeys And Keys.Shift) <> 0 Then
            List1 = Change_CheckedListBox(List1)
        End If
    End Sub
End Class
