''' <summary>
''' Builds a salesman sales report for a date range and shows it in DG. Reading_Record turns the
''' filter controls into a WHERE clause. Flex_Ref combines that clause with SELECT and GROUP BY
''' fragments chosen per database type and per checked options, lays out DG's columns by position,
''' and then runs a summary query to fill the total labels and the commission. The fragments and
''' column indexes it keeps in fields are reused by the print, report and record-opening buttons, so
''' those buttons reflect the last refresh. The filter combo handlers narrow each other's item lists
''' and use Is_SP to stop nested refreshes while they repopulate.
''' </summary>
Public Class FrmBAE32
    ''' <summary>
    ''' Width change of GroupBox1 during one resize, applied to the other controls so they keep
    ''' their offsets.
    ''' </summary>
    Dim Xi As Integer
    ''' <summary>
    ''' Running column index while Flex_Ref labels and sizes DG columns; it starts at -1 so the
    ''' first increment reaches column 0.
    ''' </summary>
    Dim YY As Integer
    ''' <summary>
    ''' Holds the grid rows when Option1 is checked; DT2 holds them when Option2 is checked. Both
    ''' are cleared on every refresh and when the form closes.
    ''' </summary>
    Dim DT1 As New DataTable
    Dim DT2 As New DataTable
    ''' <summary>
    ''' Unrounded total sales value and total paid value from the summary query; the commission is
    ''' measured against one of them.
    ''' </summary>
    Private Sales As Double
    Private Paid As Double
    Private Ok As Boolean = False
    ''' <summary>
    ''' Guard flag: selection handlers refresh only while it is True, and handlers that refill the
    ''' filter lists set it False first so their own text changes don't start nested refreshes.
    ''' While it is False, Reading_Record also keeps only rows with Stock_F_G.Number = 0.
    ''' </summary>
    Private Is_SP As Boolean = False
    ''' <summary>
    ''' Column indexes recorded while Flex_Ref lays out the grid: NumCode only when Label1 is
    ''' checked, and G_NumCode, NumGroup and NCode only when the product columns are present. The
    ''' buttons read cells through them.
    ''' </summary>
    Private NumCode As Integer
    Private G_NumCode As Integer
    Private NumGroup As Integer
    Private NCode As Integer
    ''' <summary>
    ''' SQL fragments from the last refresh. The summary query and P10 reuse them unchanged, so a
    ''' report made later matches the grid, not the current filter controls.
    ''' </summary>
    Private SWhere As String
    Private STable As String
    Private QtyROut1, QtyROut2 As String
    ''' <summary>
    ''' Optional column fragments: S3 and S5 add the customer and salesman columns to the group by,
    ''' and S4 selects the salesman either grouped or through Max().
    ''' </summary>
    Private S3, S4, S5 As String
    Private IsPaid As String
    Private SumPaid As String
    Private SumOut As String
    Private SolRet As String
    Private QtyOut1 As String
    Private QtyOut2 As String
    ''' <summary>
    ''' S1 holds the product columns, which are both selected and grouped. S2 holds the customer
    ''' columns and is non-empty after every refresh.
    ''' </summary>
    Private S1 As String
    Private S2 As String
    Private SGroupBy As String
    Private Type1 As String
    Private Type2 As String
    Private QtyEOut1 As String
    Private QtyEOut2 As String

    ''' <summary>
    ''' Escapes a value for a single-quoted SQL literal by doubling each single quote, so O'Neil
    ''' becomes O''Neil. For MySQL each backslash is doubled too, because MySQL string literals
    ''' treat the backslash as an escape character.
    ''' </summary>
    Private Function Sql_Str(ByVal S As String) As String
        S = Replace(S, "'", "''")
        If DatabaseType = DBType.MySQL Then S = Replace(S, "\", "\\")
        Return S
    End Function

    ''' <summary>
    ''' Writes the report's WHERE clause into SS from the date range, the two checked lists and the
    ''' filter controls. Each equality filter is added only when its control has text. The name,
    ''' customer and invoice filters always apply as LIKE '%text%', which with empty text matches
    ''' any non-null value.
    ''' </summary>
    Private Sub Reading_Record(ByRef SS As String)
        On Error Resume Next
        Dim I As Integer
        Dim J As Integer
        ' Date literals differ per engine: SQL Server and MySQL take quoted strings and Access
        ' needs # delimiters. BETWEEN includes both ends of the range.
        If DatabaseType = DBType.SqlServer Then
            SS = " Where [Date] Between '" & Format(FDate.Value, R_Date) & "' And '" & Format(TDate.Value, R_Date) & "'"
        Else
            If DatabaseType = DBType.Access Then
                SS = " Where [Date] Between #" & Format(FDate.Value, R_Date) & "# And #" & Format(TDate.Value, R_Date) & "#"
            Else
                If DatabaseType = DBType.MySQL Then
                    SS = " Where [Date] Between '" & Format(FDate.Value, R_Date) & "' And '" & Format(TDate.Value, R_Date) & "'"
                End If
            End If
        End If
        ' Each unchecked entry in either list removes rows whose NoInvE equals that entry's text;
        ' for example, unchecking Sales adds And [NoInvE] <> 'Sales'. An entry unchecked in List2
        ' is excluded even when List1 doesn't hold it.
        For I = 0 To List1.Items.Count - 1
            If Not List1.GetItemChecked(I) Then
                SS = SS & " And [NoInvE] <> '" & List1.Items(I) & "'"
            End If
        Next I
        For J = 0 To List2.Items.Count - 1
            If Not List2.GetItemChecked(J) Then
                SS = SS & " And [NoInvE] <> '" & List2.Items(J) & "'"
            End If
        Next J
        ' The invoice box matches either NumInv or NumOrder. Rows are limited to CodeInv 0, 2 or
        ' 8, and rows with a fixed NoInv value are left out.
        SS = SS & " And Stock_F_G.Name Like '%" & Sql_Str(SCode.Text) & "%' And Stock_F_G.G_Name Like '%" & Sql_Str(CCode.Text) & "%' And (Stock_F_G.NumInv Like '%" & Sql_Str(NumInv.Text) & "%' Or Stock_F_G.NumOrder Like '%" & Sql_Str(NumInv.Text) & "%') And ([CodeInv] = 0 Or [CodeInv] = 2 Or [CodeInv] = 8) And [NoInv] <> 'إدخال'"
        If SStock.Text <> "" Then
            SS = SS & " And Stock_F_G.Stock = '" & Sql_Str(SStock.Text) & "'"
        End If

        If E_NameA.Text <> "" Then
            SS = SS & " And Employee.NameA = '" & Sql_Str(E_NameA.Text) & "'"
        End If
        If E_NameE.Text <> "" Then
            SS = SS & " And Employee.NameE = '" & Sql_Str(E_NameE.Text) & "'"
        End If

        If SGroup.Text <> "" Then
            SS = SS & " And Stock_F_G.SGroup = '" & Sql_Str(SGroup.Text) & "'"
        End If

        If E_UserName.Text <> "" Then
            SS = SS & " And Employee.UserName = '" & Sql_Str(E_UserName.Text) & "'"
        End If

        If SalesMan.Text <> "" Then
            SS = SS & " And Stock_F_G.SalesMan = '" & Sql_Str(SalesMan.Text) & "'"
        End If
        ' While Is_SP is False, only rows with Number = 0 are kept.
        If Not Is_SP Then SS = SS & " And Stock_F_G.Number = 0"

        ' For MySQL the finished clause goes through Replace_MySql, the same step Flex_Ref applies
        ' to its select and group fragments.
        If DatabaseType = DBType.MySQL Then SS = Replace_MySql(SS)
    End Sub

    ''' <summary>
    ''' Places the form 20 pixels in from the top-left corner and makes it 40 pixels smaller than
    ''' FrmMain's tool strip width and FrmMain's height.
    ''' </summary>
    Private Sub Auto_Size()
        On Error Resume Next
        Top = 20
        Left = 20
        Width = FrmMain.ToolStrip1.Width - 40
        Height = FrmMain.Height - 40
    End Sub

    ''' <summary>
    ''' Keeps the layout in step with the form. GroupBox1 tracks the form width minus 40, and the
    ''' change Xi is added to the widths or left edges of the controls around it. Example: if the
    ''' form grows by 100, then DG, CCode, SCode, Label12 and SubTotal grow by 100, and List1 and
    ''' List2 move right by 100.
    ''' </summary>
    Private Sub FrmBAE32_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        Xi = GroupBox1.Width
        GroupBox1.Width = Me.Width - 40
        Xi = GroupBox1.Width - Xi
        DG.Width = DG.Width + Xi
        List1.Left = List1.Left + Xi
        List2.Left = List2.Left + Xi
        CCode.Width = CCode.Width + Xi
        SCode.Width = SCode.Width + Xi
        ' SStock is right-aligned with CCode, and Label8 sits 92 pixels (89 plus a 3-pixel gap) to
        ' its left.
        SStock.Left = CCode.Right - SStock.Width
        Label8.Left = SStock.Left - 89 - 3
        Label12.Width = Label12.Width + Xi
        SubTotal.Width = SubTotal.Width + Xi
        ' DG takes the height left after the tool strip, the filter group and the total bar, less
        ' 62 pixels of margin.
        DG.Height = Me.Height - ToolStrip1.Height - GroupBox1.Height - SubTotal.Height - 62
        ' Each of the six total labels gets one sixth of SubTotal, so they divide the bar evenly.
        SQtyOut1.Width = SubTotal.Width / 6
        SQtyOut2.Width = SubTotal.Width / 6
        SQtyOut3.Width = SubTotal.Width / 6
        SSumPaid.Width = SubTotal.Width / 6
        SSumOut.Width = SubTotal.Width / 6
        SSolRet.Width = SubTotal.Width / 6
    End Sub

    ''' <summary>
    ''' Enables the action buttons only when the grid has rows and the matching Users_Check,
    ''' Users_CheckL or Users_EmpChk call allows it. P08 also needs Label1 checked, because NumCode
    ''' is set only when the customer columns are laid out. P04 and P11 need Option2, because
    ''' G_NumCode, NCode and NumGroup are set only when the product columns exist.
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
        If Not Label1.Checked Then P08.Enabled = False
        If Not Option2.Checked Then P04.Enabled = False
        If Not Option2.Checked Then P11.Enabled = False
    End Sub

    ''' <summary>
    ''' Rebuilds the grid in a fixed order: filter clause, select and group fragments, main query
    ''' into DT1 or DT2, column headers and widths by position, then totals and commission. Headers
    ''' and widths are assigned by index, so any change to the order of fragments in STable must be
    ''' matched in the header and width blocks below.
    ''' </summary>
    Private Sub Flex_Ref()
        On Error Resume Next
        Cursor = Cursors.WaitCursor
        Reading_Record(SWhere)
        ' Unbinds the grid and clears both tables before loading, so the grid doesn't keep columns
        ' from the previous option set.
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
        ' Option2 adds the product group and product columns to both the select list and the group
        ' by, giving one row per product per date.
        If Option2.Checked Then S1 = ", Stock_F_G.SGroup, Stock_F_G.G_NumCode, Stock_F_G.G_Code, Stock_F_G.G_Name"
        ' With Label1 checked, the customer columns are grouped on, giving one row per customer.
        ' Otherwise Max() collapses them to one value per group, so the select list stays valid
        ' without grouping on them. S2 is set in both branches, so the customer columns always
        ' exist.
        If Label1.Checked Then
            S3 = ", Stock_F_G.NumCode, Stock_F_G.Code, Stock_F_G.Name"
            S2 = ", Stock_F_G.NumCode AS A_NumCode, Stock_F_G.Code AS A_Code, Stock_F_G.Name AS A_Name"
        Else
            S2 = ", Max(Stock_F_G.NumCode) AS A_NumCode, Max(Stock_F_G.Code) AS A_Code, Max(Stock_F_G.Name) AS A_Name"
        End If
        ' Label2 does the same for the salesman column: grouped when checked, otherwise reduced by
        ' Max().
        If Label2.Checked Then
            S4 = ", Stock_F_G.SalesMan AS G_SalesMan"
            S5 = ", Stock_F_G.SalesMan"
        Else
            S4 = ", Max(Stock_F_G.SalesMan) AS G_SalesMan"
        End If

        ' When Users_Check(11) is True, the two quantity sets are split by type. Set 1 counts rows
        ' whose Stock_F_G.Type matches Stock_A.Type1, set 2 counts rows matching Type2, and each
        ' type column shows the type only where it matches.
        If Users_Check(11) Then
            If DatabaseType = DBType.SqlServer Or DatabaseType = DBType.MySQL Then
                Type1 = ", CASE WHEN Stock_A.Type1 = Stock_F_G.Type THEN Stock_A.Type1 ELSE '' END AS SType1"
                Type2 = ", CASE WHEN Stock_A.Type2 = Stock_F_G.Type THEN Stock_A.Type2 ELSE '' END AS SType2"

                ' Sales are positive QtyOut with a non-zero UPrice, returns are negative QtyOut
                ' with a non-zero UPrice, and free items have QtyIn = 0 and UPrice = 0. Example:
                ' rows (QtyOut 5, UPrice 10), (QtyOut -2, UPrice 10) and (QtyOut 3, QtyIn 0,
                ' UPrice 0) give 5, -2 and 3.
                QtyOut1 = ", Round(Sum(CASE WHEN Stock_A.Type1 = Stock_F_G.Type And Stock_F_G.QtyOut > 0 And Stock_F_G.UPrice <> 0 THEN Stock_F_G.QtyOut ELSE 0 END), " & Users_Digits & ") AS SQtyOut1"
                QtyOut2 = ", Round(Sum(CASE WHEN Stock_A.Type2 = Stock_F_G.Type And Stock_F_G.QtyOut > 0 And Stock_F_G.UPrice <> 0 THEN Stock_F_G.QtyOut ELSE 0 END), " & Users_Digits & ") AS SQtyOut2"
                QtyROut1 = ", Round(Sum(CASE WHEN Stock_A.Type1 = Stock_F_G.Type And Stock_F_G.QtyOut < 0 And Stock_F_G.UPrice <> 0 THEN Stock_F_G.QtyOut ELSE 0 END), " & Users_Digits & ") AS SQtyROut1"
                QtyROut2 = ", Round(Sum(CASE WHEN Stock_A.Type2 = Stock_F_G.Type And Stock_F_G.QtyOut < 0 And Stock_F_G.UPrice <> 0 THEN Stock_F_G.QtyOut ELSE 0 END), " & Users_Digits & ") AS SQtyROut2"
                QtyEOut1 = ", Round(Sum(CASE WHEN Stock_A.Type1 = Stock_F_G.Type And Stock_F_G.QtyIn = 0 And Stock_F_G.UPrice = 0 THEN Stock_F_G.QtyOut ELSE 0 END), " & Users_Digits & ") AS SQtyEOut1"
                QtyEOut2 = ", Round(Sum(CASE WHEN Stock_A.Type2 = Stock_F_G.Type And Stock_F_G.QtyIn = 0 And Stock_F_G.UPrice = 0 THEN Stock_F_G.QtyOut ELSE 0 END), " & Users_Digits & ") AS SQtyEOut2"
                ' The CASE expressions for the type columns are repeated in the group by because
                ' they are not aggregated in the select list.
                SGroupBy = " Group By Employee.NameE, Employee.NameA" & S5 & ", Stock_F_G.Date" & S1 & S3 & ", CASE WHEN Stock_A.Type1 = Stock_F_G.Type THEN Stock_A.Type1 ELSE '' END, CASE WHEN Stock_A.Type2 = Stock_F_G.Type THEN Stock_A.Type2 ELSE '' END"
            Else
                If DatabaseType = DBType.Access Then
                    ' Access has no CASE, so the same conditions are written with IIf.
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
            End If
        Else
            ' Without Users_Check(11), the type columns are shown as stored, and set 2 sums
            ' SerialOut instead of QtyOut under the same row conditions.
            Type1 = ", Stock_A.Type1 AS SType1"
            Type2 = ", Stock_A.Type2 AS SType2"
            If DatabaseType = DBType.SqlServer Or DatabaseType = DBType.MySQL Then
                QtyOut1 = ", Round(Sum(CASE WHEN Stock_F_G.QtyOut > 0 And Stock_F_G.UPrice <> 0 THEN Stock_F_G.QtyOut ELSE 0 END), " & Users_Digits & ") AS SQtyOut1"
                QtyOut2 = ", Round(Sum(CASE WHEN Stock_F_G.QtyOut > 0 And Stock_F_G.UPrice <> 0 THEN Stock_F_G.SerialOut ELSE 0 END), " & Users_Digits & ") AS SQtyOut2"
                QtyROut1 = ", Round(Sum(CASE WHEN Stock_F_G.QtyOut < 0 And Stock_F_G.UPrice <> 0 THEN Stock_F_G.QtyOut ELSE 0 END), " & Users_Digits & ") AS SQtyROut1"
                QtyROut2 = ", Round(Sum(CASE WHEN Stock_F_G.QtyOut < 0 And Stock_F_G.UPrice <> 0 THEN Stock_F_G.SerialOut ELSE 0 END), " & Users_Digits & ") AS SQtyROut2"
                QtyEOut1 = ", Round(Sum(CASE WHEN Stock_F_G.QtyIn = 0 And Stock_F_G.UPrice = 0 THEN Stock_F_G.QtyOut ELSE 0 END), " & Users_Digits & ") AS SQtyEOut1"
                QtyEOut2 = ", Round(Sum(CASE WHEN Stock_F_G.QtyIn = 0 And Stock_F_G.UPrice = 0 THEN Stock_F_G.SerialOut ELSE 0 END), " & Users_Digits & ") AS SQtyEOut2"
            Else
                If DatabaseType = DBType.Access Then
                    QtyOut1 = ", Round(Sum(IIf(Stock_F_G.QtyOut > 0 And Stock_F_G.UPrice <> 0, Stock_F_G.QtyOut, 0)), " & Users_Digits & ") AS SQtyOut1"
                    QtyOut2 = ", Round(Sum(IIf(Stock_F_G.QtyOut > 0 And Stock_F_G.UPrice <> 0, Stock_F_G.SerialOut, 0)), " & Users_Digits & ") AS SQtyOut2"
                    QtyROut1 = ", Round(Sum(IIf(Stock_F_G.QtyOut < 0 And Stock_F_G.UPrice <> 0, Stock_F_G.QtyOut, 0)), " & Users_Digits & ") AS SQtyROut1"
                    QtyROut2 = ", Round(Sum(IIf(Stock_F_G.QtyOut < 0 And Stock_F_G.UPrice <> 0, Stock_F_G.SerialOut, 0)), " & Users_Digits & ") AS SQtyROut2"
                    QtyEOut1 = ", Round(Sum(IIf(Stock_F_G.QtyIn = 0 And Stock_F_G.UPrice = 0, Stock_F_G.QtyOut, 0)), " & Users_Digits & ") AS SQtyEOut1"
                    QtyEOut2 = ", Round(Sum(IIf(Stock_F_G.QtyIn = 0 And Stock_F_G.UPrice = 0, Stock_F_G.SerialOut, 0)), " & Users_Digits & ") AS SQtyEOut2"
                End If
            End If
            SGroupBy = " Group By Employee.NameE, Employee.NameA" & S5 & ", Stock_F_G.Date" & S1 & S3 & ", Stock_A.Type1, Stock_A.Type2"
        End If
        ' Users_Check(33) decides whether GG_Total is multiplied or divided by SolM. Example:
        ' GG_Total 200 with SolM 4 adds 800 in the first case and 50 in the second. The sales
        ' value counts rows with QtyIn = 0, and the paid value counts rows whose SolNet equals
        ' SolPay.
        If DatabaseType = DBType.SqlServer Or DatabaseType = DBType.MySQL Then
            If Users_Check(33) Then
                SumOut = ", Round(Sum(CASE WHEN Stock_F_G.QtyIn = 0 THEN GG_Total * Stock_F_G.SolM ELSE 0 END), " & Users_Digits & ") AS SSumOut"
                SumPaid = ", Round(Sum(CASE WHEN Stock_F_G.SolNet = Stock_F_G.SolPay THEN GG_Total * Stock_F_G.SolM ELSE 0 END), " & Users_Digits & ") AS SSumPaid"
            Else
                SumOut = ", Round(Sum(CASE WHEN Stock_F_G.QtyIn = 0 THEN GG_Total / Stock_F_G.SolM ELSE 0 END), " & Users_Digits & ") AS SSumOut"
                SumPaid = ", Round(Sum(CASE WHEN Stock_F_G.SolNet = Stock_F_G.SolPay THEN GG_Total / Stock_F_G.SolM ELSE 0 END), " & Users_Digits & ") AS SSumPaid"
            End If
            ' Rows whose SolNet equals SolPay are labelled Paid. The label is also added to the
            ' group by, so a group splits into a paid row and an unpaid row when both kinds occur.
            IsPaid = ", CASE WHEN Stock_F_G.SolNet = Stock_F_G.SolPay THEN 'Paid' ELSE '' END AS IsPaid"
            SGroupBy = SGroupBy & ", CASE WHEN Stock_F_G.SolNet = Stock_F_G.SolPay THEN 'Paid' ELSE '' END"
        Else
            If DatabaseType = DBType.Access Then
                If Users_Check(33) Then
                    SumOut = ", Round(Sum(IIf(Stock_F_G.QtyIn = 0, GG_Total * Stock_F_G.SolM, 0)), " & Users_Digits & ") AS SSumOut"
                    SumPaid = ", Round(Sum(IIf(Stock_F_G.SolNet = Stock_F_G.SolPay, GG_Total * Stock_F_G.SolM, 0)), " & Users_Digits & ") AS SSumPaid"
                Else
                    SumOut = ", Round(Sum(IIf(Stock_F_G.QtyIn = 0, GG_Total / Stock_F_G.SolM, 0)), " & Users_Digits & ") AS SSumOut"
                    SumPaid = ", Round(Sum(IIf(Stock_F_G.SolNet = Stock_F_G.SolPay, GG_Total / Stock_F_G.SolM, 0)), " & Users_Digits & ") AS SSumPaid"
                End If
                IsPaid = ", IIf(Stock_F_G.SolNet = Stock_F_G.SolPay, 'Paid', '') AS IsPaid"
                SGroupBy = SGroupBy & ", IIf(Stock_F_G.SolNet = Stock_F_G.SolPay, 'Paid', '')"
            End If
        End If

        ' This column order fixes every index used below: names and salesman, Date, optional
        ' product columns, set 1 (sales, returned, free, type), set 2, sales value, customer
        ' columns, paid flag, paid value, and finally E_Salary, B_FRased and B_Mos. The commission
        ' step reads those last three by position.
        STable = "Employee.NameE AS E_NameE, Employee.NameA AS E_NameA" & S4 & ", Stock_F_G.Date" & S1 & QtyOut1 & QtyROut1 & QtyEOut1 & Type1 & QtyOut2 & QtyROut2 & QtyEOut2 & Type2 & SumOut & S2 & IsPaid & SumPaid & " , Max(Employee.Salary) AS E_Salary, Max(ACC_B.FRased) AS B_FRased, Max(ACC_B.Mos) AS B_Mos"

        If DatabaseType = DBType.SqlServer Then
            ' Salesmen are linked through ACC_B.Name = Stock_F_G.SalesMan and products through
            ' G_NumCode = Stock_A.Number. The inner joins drop rows that have no match in any of
            ' the joined tables.
            GSQLCmd = New SqlClient.SqlCommand("SELECT " & STable & " FROM ((ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code) INNER JOIN Stock_F_G ON ACC_B.Name = Stock_F_G.SalesMan) INNER JOIN Stock_A ON Stock_F_G.G_NumCode = Stock_A.Number" & SWhere & SGroupBy & " Order By Employee.NameA, Stock_F_G.Date", GSQLConnection)
            ' Option1 loads into DT1 and Option2 into DT2; when neither is checked, no new reader
            ' is executed.
            If Option1.Checked Then
                GDR = GSQLCmd.ExecuteReader
                DT1.Load(GDR)
                DG.DataSource = DT1
            Else
                If Option2.Checked Then
                    GDR = GSQLCmd.ExecuteReader
                    DT2.Load(GDR)
                    DG.DataSource = DT2
                End If
            End If
            GDR.Close()
            S_Enabled()
        Else
            If DatabaseType = DBType.Access Then
                AccessCmd = New OleDb.OleDbCommand("SELECT " & STable & " FROM ((ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code) INNER JOIN Stock_F_G ON ACC_B.Name = Stock_F_G.SalesMan) INNER JOIN Stock_A ON Stock_F_G.G_NumCode = Stock_A.Number" & SWhere & SGroupBy & " Order By Employee.NameA, Stock_F_G.Date", AccessConnection)
                If Option1.Checked Then
                    AccessDR = AccessCmd.ExecuteReader
                    DT1.Load(AccessDR)
                    DG.DataSource = DT1
                Else
                    If Option2.Checked Then
                        AccessDR = AccessCmd.ExecuteReader
                        DT2.Load(AccessDR)
                        DG.DataSource = DT2
                    End If
                End If
                AccessDR.Close()
                S_Enabled()
            Else
                If DatabaseType = DBType.MySQL Then
                    ' The MySQL fragments go through Replace_MySql before use, and the stored
                    ' STable and SGroupBy keep that form for the summary query and P10.
                    STable = Replace_MySql(STable)
                    SGroupBy = Replace_MySql(SGroupBy)
                    MySQLCmd = New MySql.Data.MySqlClient.MySqlCommand("SELECT " & STable & " FROM ((ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code) INNER JOIN Stock_F_G ON ACC_B.Name = Stock_F_G.SalesMan) INNER JOIN Stock_A ON Stock_F_G.G_NumCode = Stock_A.Number" & SWhere & SGroupBy & " Order By Employee.NameA, Stock_F_G.Date", MySQLConnection)
                    If Option1.Checked Then
                        MyDR = MySQLCmd.ExecuteReader
                        DT1.Load(MyDR)
                        DG.DataSource = DT1
                    Else
                        If Option2.Checked Then
                            MyDR = MySQLCmd.ExecuteReader
                            DT2.Load(MyDR)
                            DG.DataSource = DT2
                        End If
                    End If
                    MyDR.Close()
                    S_Enabled()
                End If
            End If
        End If
        ' Headers start at column 0 and follow STable's order. The product headers are set only
        ' when S1 is non-empty, matching the select list.
        YY = YY + 1 : DG.Columns(YY).HeaderText = "Director"
        YY = YY + 1 : DG.Columns(YY).HeaderText = "Supervisor"
        YY = YY + 1 : DG.Columns(YY).HeaderText = "Salesman"
        YY = YY + 1 : DG.Columns(YY).HeaderText = "Date"

        If S1 <> "" Then
            YY = YY + 1 : DG.Columns(YY).HeaderText = "Group"
            YY = YY + 1 : DG.Columns(YY).HeaderText = "Product Number"
            YY = YY + 1 : DG.Columns(YY).HeaderText = "Product Code"
            YY = YY + 1 : DG.Columns(YY).HeaderText = "Product Name"
        End If

        YY = YY + 1 : DG.Columns(YY).HeaderText = "Sales Qty"
        YY = YY + 1 : DG.Columns(YY).HeaderText = "Returned Qty"
        YY = YY + 1 : DG.Columns(YY).HeaderText = "Free Qty"
        YY = YY + 1 : DG.Columns(YY).HeaderText = "Type"
        YY = YY + 1 : DG.Columns(YY).HeaderText = "Sales Qty"
        YY = YY + 1 : DG.Columns(YY).HeaderText = "Returned Qty"
        YY = YY + 1 : DG.Columns(YY).HeaderText = "Free Qty"
        YY = YY + 1 : DG.Columns(YY).HeaderText = "Type"
        YY = YY + 1 : DG.Columns(YY).HeaderText = "Sales Value"

        ' S2 is never empty after the fragment step, so the three customer headers are always set.
        If S2 <> "" Then
            YY = YY + 1 : DG.Columns(YY).HeaderText = "Customer Number"
            YY = YY + 1 : DG.Columns(YY).HeaderText = "Customer Code"
            YY = YY + 1 : DG.Columns(YY).HeaderText = "Customer Name"
        End If

        YY = YY + 1 : DG.Columns(YY).HeaderText = "Payment Status"
        YY = YY + 1 : DG.Columns(YY).HeaderText = "Paid Value"
        ' The last three headers label E_Salary, B_FRased and B_Mos, the columns the commission
        ' step reads.
        YY = YY + 1 : DG.Columns(YY).HeaderText = "Target Value"
        YY = YY + 1 : DG.Columns(YY).HeaderText = "Commission Per"
        YY = YY + 1 : DG.Columns(YY).HeaderText = "commission Calculating"

        ' The width pass also works by position. Column 0 is shown at width 70 only when Label10
        ' is checked, and column 1 fills the free width.
        If Label10.Checked Then
            YY = 0 : DG.Columns(YY).Width = 70
            YY = YY + 1
        Else
            YY = 0 : DG.Columns(YY).Visible = False
            YY = YY + 1
        End If
        DG.Columns(YY).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill

        If Label2.Checked Then
            YY = YY + 1 : DG.Columns(YY).Width = 70
        Else
            YY = YY + 1 : DG.Columns(YY).Visible = False
        End If

        YY = YY + 1 : DG.Columns(YY).Width = 100

        ' When product columns exist, their indexes are stored: NumGroup for the group, G_NumCode
        ' (hidden) for the product number and NCode for the code. The product columns always start
        ' at index 4, so NumGroup is 4, G_NumCode is 5 and NCode is 6.
        If S1 <> "" Then
            YY = YY + 1 : DG.Columns(YY).Width = 90
            NumGroup = YY
            YY = YY + 1 : DG.Columns(YY).Visible = False
            G_NumCode = YY
            YY = YY + 1 : DG.Columns(YY).Width = 70
            NCode = YY
            YY = YY + 1
            DG.Columns(YY).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        End If


        YY = YY + 1 : DG.Columns(YY).Width = 70
        YY = YY + 1 : DG.Columns(YY).Width = 70
        YY = YY + 1 : DG.Columns(YY).Width = 70
        YY = YY + 1 : DG.Columns(YY).Width = 55

        ' Set 2 is shown only when Users_Check(9) is True. Otherwise its four columns stay in the
        ' table but hidden, so the later indexes don't change.
        If Users_Check(9) Then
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

        ' The customer number column is hidden, but its index is kept in NumCode for P08. Example:
        ' with Option2 and Label1 checked, NumCode is 17; without the product columns it is 13.
        If Label1.Checked Then
            YY = YY + 1 : DG.Columns(YY).Visible = False
            NumCode = YY
            YY = YY + 1 : DG.Columns(YY).Width = 70
            YY = YY + 1
            DG.Columns(YY).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        Else
            YY = YY + 1 : DG.Columns(YY).Visible = False
            YY = YY + 1 : DG.Columns(YY).Visible = False
            YY = YY + 1 : DG.Columns(YY).Visible = False
        End If

        ' The paid flag is shown at width 70; the paid value and the three trailing ACC_B and
        ' Employee columns are hidden.
        YY = YY + 1 : DG.Columns(YY).Width = 70
        YY = YY + 1 : DG.Columns(YY).Visible = False
        YY = YY + 1 : DG.Columns(YY).Visible = False
        YY = YY + 1 : DG.Columns(YY).Visible = False
        YY = YY + 1 : DG.Columns(YY).Visible = False

        ' The total labels are reset to zero first, so they read 0 when the grid is empty and the
        ' summary query is skipped.
        Label12.Text = "Salesman Informations"
        SQtyOut1.Text = "Sales Qty : 0"
        SQtyOut2.Text = "Returned Qty : 0"
        SQtyOut3.Text = "Free Qty : 0"
        SSumOut.Text = "Total Amount : 0"
        SSumPaid.Text = "Total Paid : 0"
        SSolRet.Text = "Commission : 0"

        ' The summary query wraps the same select, where and group by in a derived table and sums
        ' its columns, so the totals cover every group row, including those in hidden columns.
        ' Access is given the derived table without an alias.
        If DG.RowCount > 0 Then
            If DatabaseType = DBType.SqlServer Then
                GSQLCmd.CommandText = "Select Sum(SQtyOut1) AS SSQtyOut1, Sum(SQtyOut2) AS SSQtyOut2, Sum(SQtyROut1) AS SSQtyROut1, Sum(SQtyROut2) AS SSQtyROut2, Sum(SQtyEOut1) AS SSQtyEOut1, Sum(SQtyEOut2) AS SSQtyEOut2, Sum(SSumOut) AS SSSumOut, Sum(SSumPaid) AS SSumPaid From (SELECT " & STable & " FROM ((ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code) INNER JOIN Stock_F_G ON ACC_B.Name = Stock_F_G.SalesMan) INNER JOIN Stock_A ON Stock_F_G.G_NumCode = Stock_A.Number" & SWhere & SGroupBy & ") AS STable"
                GDR = GSQLCmd.ExecuteReader
                GDR.Read()
                ' Sales and Paid keep the unrounded totals for the commission step.
                Sales = GDR!SSSumOut
                Paid = GDR!SSumPaid
                SQtyOut1.Text = "Sales Qty : " & Math.Round(GDR!SSQtyOut1, Users_Digits)
                SQtyOut2.Text = "Returned Qty : " & Math.Round(GDR!SSQtyROut1, Users_Digits)
                SQtyOut3.Text = "Free Qty : " & Math.Round(GDR!SSQtyEOut1, Users_Digits)
                SSumOut.Text = "Total Amount : " & Math.Round(GDR!SSSumOut, Users_Digits)
                SSumPaid.Text = "Total Paid : " & Math.Round(GDR!SSumPaid, Users_Digits)
                ' A set 2 total is appended after " / " only when it rounds to a non-zero value,
                ' as in "Sales Qty : 120 / 15".
                If Math.Round(GDR!SSQtyOut2, Users_Digits) <> 0 Then SQtyOut1.Text = SQtyOut1.Text & " / " & Math.Round(GDR!SSQtyOut2, Users_Digits)
                If Math.Round(GDR!SSQtyROut2, Users_Digits) <> 0 Then SQtyOut2.Text = SQtyOut2.Text & " / " & Math.Round(GDR!SSQtyROut2, Users_Digits)
                If Math.Round(GDR!SSQtyEOut2, Users_Digits) <> 0 Then SQtyOut3.Text = SQtyOut3.Text & " / " & Math.Round(GDR!SSQtyEOut2, Users_Digits)
                GDR.Close()
            Else
                If DatabaseType = DBType.Access Then
                    AccessCmd.CommandText = "Select Sum(SQtyOut1) AS SSQtyOut1, Sum(SQtyOut2) AS SSQtyOut2, Sum(SQtyROut1) AS SSQtyROut1, Sum(SQtyROut2) AS SSQtyROut2, Sum(SQtyEOut1) AS SSQtyEOut1, Sum(SQtyEOut2) AS SSQtyEOut2, Sum(SSumOut) AS SSSumOut, Sum(SSumPaid) AS SSumPaid From (SELECT " & STable & " FROM ((ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code) INNER JOIN Stock_F_G ON ACC_B.Name = Stock_F_G.SalesMan) INNER JOIN Stock_A ON Stock_F_G.G_NumCode = Stock_A.Number" & SWhere & SGroupBy & ")"
                    AccessDR = AccessCmd.ExecuteReader
                    AccessDR.Read()
                    Sales = AccessDR!SSSumOut
                    Paid = AccessDR!SSumPaid
                    SQtyOut1.Text = "Sales Qty : " & Math.Round(AccessDR!SSQtyOut1, Users_Digits)
                    SQtyOut2.Text = "Returned Qty : " & Math.Round(AccessDR!SSQtyROut1, Users_Digits)
                    SQtyOut3.Text = "Free Qty : " & Math.Round(AccessDR!SSQtyEOut1, Users_Digits)
                    SSumOut.Text = "Total Amount : " & Math.Round(AccessDR!SSSumOut, Users_Digits)
                    SSumPaid.Text = "Total Paid : " & Math.Round(AccessDR!SSumPaid, Users_Digits)
                    If Math.Round(AccessDR!SSQtyOut2, Users_Digits) <> 0 Then SQtyOut1.Text = SQtyOut1.Text & " / " & Math.Round(AccessDR!SSQtyOut2, Users_Digits)
                    If Math.Round(AccessDR!SSQtyROut2, Users_Digits) <> 0 Then SQtyOut2.Text = SQtyOut2.Text & " / " & Math.Round(AccessDR!SSQtyROut2, Users_Digits)
                    If Math.Round(AccessDR!SSQtyEOut2, Users_Digits) <> 0 Then SQtyOut3.Text = SQtyOut3.Text & " / " & Math.Round(AccessDR!SSQtyEOut2, Users_Digits)
                    AccessDR.Close()
                Else
                    If DatabaseType = DBType.MySQL Then
                        MySQLCmd.CommandText = "Select Sum(SQtyOut1) AS SSQtyOut1, Sum(SQtyOut2) AS SSQtyOut2, Sum(SQtyROut1) AS SSQtyROut1, Sum(SQtyROut2) AS SSQtyROut2, Sum(SQtyEOut1) AS SSQtyEOut1, Sum(SQtyEOut2) AS SSQtyEOut2, Sum(SSumOut) AS SSSumOut, Sum(SSumPaid) AS SSumPaid From (SELECT " & STable & " FROM ((ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code) INNER JOIN Stock_F_G ON ACC_B.Name = Stock_F_G.SalesMan) INNER JOIN Stock_A ON Stock_F_G.G_NumCode = Stock_A.Number" & SWhere & SGroupBy & ") AS STable"
                        MyDR = MySQLCmd.ExecuteReader
                        MyDR.Read()
                        Sales = MyDR!SSSumOut
                        Paid = MyDR!SSumPaid
                        SQtyOut1.Text = "Sales Qty : " & Math.Round(MyDR!SSQtyOut1, Users_Digits)
                        SQtyOut2.Text = "Returned Qty : " & Math.Round(MyDR!SSQtyROut1, Users_Digits)
                        SQtyOut3.Text = "Free Qty : " & Math.Round(MyDR!SSQtyEOut1, Users_Digits)
                        SSumOut.Text = "Total Amount : " & Math.Round(MyDR!SSSumOut, Users_Digits)
                        SSumPaid.Text = "Total Paid : " & Math.Round(MyDR!SSumPaid, Users_Digits)
                        If Math.Round(MyDR!SSQtyOut2, Users_Digits) <> 0 Then SQtyOut1.Text = SQtyOut1.Text & " / " & Math.Round(MyDR!SSQtyOut2, Users_Digits)
                        If Math.Round(MyDR!SSQtyROut2, Users_Digits) <> 0 Then SQtyOut2.Text = SQtyOut2.Text & " / " & Math.Round(MyDR!SSQtyROut2, Users_Digits)
                        If Math.Round(MyDR!SSQtyEOut2, Users_Digits) <> 0 Then SQtyOut3.Text = SQtyOut3.Text & " / " & Math.Round(MyDR!SSQtyEOut2, Users_Digits)
                        MyDR.Close()
                    End If
                End If
            End If

            ' Commission is computed only when one salesman is selected, and only from the first
            ' grid row. The third-last column is the target and the second-last is the percent. A
            ' last column equal to 1 measures against Sales; any other value measures against
            ' Paid.
            If SalesMan.Text <> "" Then
                Label12.Text = "Target Value : " & Val(DG(DG.ColumnCount - 3, 0).Value) & " - Commission Per : " & Val(DG(DG.ColumnCount - 2, 0).Value) & " % - "
                If Val(DG(DG.ColumnCount - 1, 0).Value) = 1 Then
                    Label12.Text = Label12.Text & "Calculated By Sales"
                Else
                    Label12.Text = Label12.Text & "Calculated By Paid"
                End If

                ' Commission is the amount above the target times the percent. Example: Sales
                ' 12000, target 10000 and percent 5 give (12000 - 10000) * 5 / 100 = 100. When the
                ' total doesn't exceed the target, the label keeps "Commission : 0".
                If Val(DG(DG.ColumnCount - 1, 0).Value) = 1 And Sales > Val(DG(DG.ColumnCount - 3, 0).Value) Then
                    SSolRet.Text = "Commission : " & Math.Round((Sales - Val(DG(DG.ColumnCount - 3, 0).Value)) * Val(DG(DG.ColumnCount - 2, 0).Value) / 100, Users_Digits)
                Else
                    If Not Val(DG(DG.ColumnCount - 1, 0).Value) = 1 And Paid > Val(DG(DG.ColumnCount - 3, 0).Value) Then
                        SSolRet.Text = "Commission : " & Math.Round((Paid - Val(DG(DG.ColumnCount - 3, 0).Value)) * Val(DG(DG.ColumnCount - 2, 0).Value) / 100, Users_Digits)
                    End If
                End If
            End If
        End If

        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' On every cell formatting event, sets the grid's default back colour to cyan and the
    ''' alternating rows to white.
    ''' </summary>
    Private Sub DG_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        DG.DefaultCellStyle.BackColor = Color.Cyan
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub

    ''' <summary>
    ''' Fills the two checked lists of invoice kinds whose texts Reading_Record compares with
    ''' NoInvE. Each kind is added to List1, checked, only when its permission call returns True.
    ''' List2 always gets every kind, checked or unchecked by the same call, so a kind the user
    ''' lacks stays excluded through List2.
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
        ' Selecting the first item can raise List1's SelectedValueChanged event, but Is_SP is
        ' False during Load, so no refresh runs.
        List1.SelectedIndex = 0
        List2.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Escape closes the form, and F5 reruns the report with the current filters.
    ''' </summary>
    Private Sub FrmBAE32_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then Me.Close()
        If e.KeyCode = Keys.F5 Then Flex_Ref()
    End Sub

    ''' <summary>
    ''' Is_SP stays False while the date range and filter lists are filled, so their change events
    ''' don't each run the report. It is set True just before the single initial Flex_Ref.
    ''' </summary>
    Private Sub FrmBAE32_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Is_SP = False
        Get_Dates(FDate.Value, TDate.Value, "Stock_F")
        Add_List1()
        Read_Text(SalesMan, "Stock_F", "SalesMan")
        Read_Text_Where(E_NameA, "Employee", "NameA", " Where Mos = 0")
        Read_Text_Where(E_NameE, "Employee", "NameE", " Where Mos = 0")
        Read_SGroup(SGroup)
        Read_Stock(SStock)
        Auto_Size()
        Is_SP = True
        Flex_Ref()
    End Sub

    Private Sub FrmBAE32_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        DT1.Clear()
        DT2.Clear()
    End Sub

    Private Sub P01_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P01.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Opens FrmANE6 for the product in the current row, taking its number from the hidden
    ''' G_NumCode column. The shared Is_Save, New_Edit, Gsearch and T_NumRec values are set before
    ''' the form is shown, and Users_Check(10) picks a modeless window over a modal one.
    ''' </summary>
    Private Sub P04_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P04.Click
        On Error Resume Next
        If DG.RowCount = 0 Then Exit Sub
        Dim S_Form As New FrmANE6
        DG.Focus()
        Is_Save(3) = False
        New_Edit(3) = P04.Enabled
        Gsearch(1) = ""
        T_NumRec = Val(DG(G_NumCode, DG.CurrentRow.Index).Value)
        If Users_Check(10) Then
            S_Form.Show(Me)
        Else
            S_Form.ShowDialog(Me)
        End If
    End Sub

    Private Sub P06_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P06.Click
        ' Prints the grid with a header naming the date range and a footer built from the six
        ' total labels as Flex_Ref last filled them.
        Header = "Supervisor Sales - From " & FDate.Value & " To " & TDate.Value
        Footer = SQtyOut1.Text & "    " & SQtyOut2.Text & "    " & SQtyOut3.Text & "    " & SSumOut.Text & "    " & SSumPaid.Text & "    " & SSolRet.Text
        Print_DataGridView(DG)
    End Sub

    Private Sub P07_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P07.Click
        ' Resets FDate and TDate through Get_Dates and then reruns the report.
        Get_Dates(FDate.Value, TDate.Value, "Stock_F")
        Flex_Ref()
    End Sub

    ''' <summary>
    ''' Opens FrmANE2 for the customer in the current row, read from the column recorded in NumCode.
    ''' It stops when that value is 0, which Val also returns for an empty cell.
    ''' </summary>
    Private Sub P08_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P08.Click
        On Error Resume Next
        If DG.RowCount = 0 Then Exit Sub
        Dim S_Form As New FrmANE2
        New_Edit(1) = P08.Enabled
        Gsearch(2) = ""
        tCodeR = ""
        DG.Focus()
        Is_Save(1) = False
        T_NumRec = Val(DG(NumCode, DG.CurrentRow.Index).Value)
        If T_NumRec = 0 Then Exit Sub
        If Users_Check(10) Then
            S_Form.Show(Me)
        Else
            S_Form.ShowDialog(Me)
        End If
    End Sub

    Private Sub P09_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P09.Click
        ' Hands the grid to ExpExcelE and shows it modally.
        ExpExcelE.DG = DG
        ExpExcelE.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' Runs the stored select, where and group by again into a dataset under the table name FrmIA31
    ''' and sends it to Print_Crystal: report 186 for Option1, 187 otherwise. Because the fragments
    ''' come from the last refresh, filter edits that haven't been applied yet don't reach the
    ''' report.
    ''' </summary>
    Private Sub P10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P10.Click
        Dim SDS As New DataSet
        Read_To_DataSet("SELECT " & STable & " FROM ((ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code) INNER JOIN Stock_F_G ON ACC_B.Name = Stock_F_G.SalesMan) INNER JOIN Stock_A ON Stock_F_G.G_NumCode = Stock_A.Number" & SWhere & SGroupBy & " Order By Employee.NameA, Stock_F_G.Date", "FrmIA31", SDS)
        If Option1.Checked Then
            Print_Crystal(SDS, 186, True)
            SDS.Clear()
        Else
            Print_Crystal(SDS, 187, True)
            SDS.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Opens FrmBAE44 for the current row's product, passing its code from the NCode column and its
    ''' group from NumGroup. Both columns exist only when the product columns are laid out, which
    ''' S_Enabled ties to Option2.
    ''' </summary>
    Private Sub P11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P11.Click
        On Error Resume Next
        If DG.RowCount <= 0 Then Exit Sub
        Dim S_Form As New FrmBAE44
        DG.Focus()
        tColor = ""
        tMensure = ""
        tCode = DG(NCode, DG.CurrentRow.Index).Value
        tGroup = DG(NumGroup, DG.CurrentRow.Index).Value
        If Users_Check(10) Then
            S_Form.Show(Me)
        Else
            S_Form.ShowDialog(Me)
        End If
    End Sub

    ''' <summary>
    ''' Label1, Label2 and Label10 change the grouping or the visible columns, so each toggle reruns
    ''' the report without checking Is_SP.
    ''' </summary>
    Private Sub Label1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label2.CheckedChanged, Label10.CheckedChanged, Label1.CheckedChanged
        Flex_Ref()
    End Sub

    ''' <summary>
    ''' Switching option sets reloads the data into the other table with a different column layout.
    ''' </summary>
    Private Sub Option1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Option2.CheckedChanged, Option1.CheckedChanged
        Flex_Ref()
    End Sub

    ''' <summary>
    ''' A new selection in List1 reruns the report once Is_SP is True.
    ''' </summary>
    Private Sub List1_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles List1.SelectedValueChanged
        If Is_SP Then Flex_Ref()
    End Sub

    ''' <summary>
    ''' Picking a group, stock or salesman reruns the report, unless a filter handler is currently
    ''' repopulating the lists.
    ''' </summary>
    Private Sub SGroup_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SGroup.SelectedIndexChanged, SStock.SelectedIndexChanged, SalesMan.SelectedIndexChanged
        If Is_SP Then Flex_Ref()
    End Sub

    ''' <summary>
    ''' Cascading filter: a user name limits the director, supervisor and salesman lists to that
    ''' user's employees with ACC_B.Allow = 1 and Mos = 0, and an empty user name restores the full
    ''' lists. The dependent boxes are cleared because a value chosen earlier may not belong to the
    ''' new user.
    ''' </summary>
    Private Sub E_UserName_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles E_UserName.SelectedIndexChanged
        On Error Resume Next
        If Is_SP Then
            ' Is_SP is set False so that clearing and refilling the dependent boxes doesn't start
            ' a refresh for each change; it is restored before the single Flex_Ref at the end.
            Is_SP = False
            SalesMan.Text = ""
            E_NameA.Text = ""
            E_NameE.Text = ""
            If E_UserName.Text = "" Then
                Read_Text(SalesMan, "Stock_F", "SalesMan")
                Read_Text_Where(E_NameA, "Employee", "NameA", " Where Mos = 0")
                Read_Text_Where(E_NameE, "Employee", "NameE", " Where Mos = 0")
            Else
                Dim ST As New DataSet
                Dim I As Integer
                SalesMan.Items.Clear()
                E_NameA.Items.Clear()
                E_NameE.Items.Clear()
                ' Each query groups by its one name column, so each name is listed once.
                Read_To_DataSet("SELECT [NameE] FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code Where ACC_B.Allow = 1 And Employee.Mos = 0 And Employee.UserName = '" & Sql_Str(E_UserName.Text) & "' Group By [NameE]", "ACC_B_E", ST)
                For I = 0 To ST.Tables("ACC_B_E").Rows.Count - 1
                    E_NameE.Items.Add(ST.Tables("ACC_B_E").Rows(I)("NameE").ToString)
                Next
                Read_To_DataSet("SELECT [NameA] FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code Where ACC_B.Allow = 1 And Employee.Mos = 0 And Employee.UserName = '" & Sql_Str(E_UserName.Text) & "' Group By [NameA]", "ACC_B_E", ST)
                For I = 0 To ST.Tables("ACC_B_E").Rows.Count - 1
                    E_NameA.Items.Add(ST.Tables("ACC_B_E").Rows(I)("NameA").ToString)
                Next
                Read_To_DataSet("SELECT [Name] FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code Where ACC_B.Allow = 1 And Employee.Mos = 0 And Employee.UserName = '" & Sql_Str(E_UserName.Text) & "' Group By [Name]", "ACC_B_E", ST)
                For I = 0 To ST.Tables("ACC_B_E").Rows.Count - 1
                    SalesMan.Items.Add(ST.Tables("ACC_B_E").Rows(I)("Name").ToString)
                Next
                ST.Clear()
            End If
            Is_SP = True
            Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' Narrows NameA and SalesMan by the chosen NameE, or by the user name when NameE is empty;
    ''' with both empty, the full lists come back. E_UserName is left unchanged.
    ''' </summary>
    Private Sub E_NameE_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles E_NameE.SelectedIndexChanged
        On Error Resume Next
        If Is_SP Then
            Is_SP = False
            SalesMan.Text = ""
            E_NameA.Text = ""
            If E_UserName.Text = "" And E_NameE.Text = "" Then
                Read_Text(SalesMan, "Stock_F", "SalesMan")
                Read_Text_Where(E_NameA, "Employee", "NameA", " Where Mos = 0")
            Else
                Dim ST As New DataSet
                Dim I As Integer
                SalesMan.Items.Clear()
                E_NameA.Items.Clear()

                If E_NameE.Text = "" Then
                    Read_To_DataSet("SELECT [NameA] FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code Where ACC_B.Allow = 1 And Employee.Mos = 0 And Employee.UserName = '" & Sql_Str(E_UserName.Text) & "' Group By [NameA]", "ACC_B_E", ST)
                    For I = 0 To ST.Tables("ACC_B_E").Rows.Count - 1
                        E_NameA.Items.Add(ST.Tables("ACC_B_E").Rows(I)("NameA").ToString)
                    Next
                    Read_To_DataSet("SELECT [Name] FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code Where ACC_B.Allow = 1 And Employee.Mos = 0 And Employee.UserName = '" & Sql_Str(E_UserName.Text) & "' Group By [Name]", "ACC_B_E", ST)
                    For I = 0 To ST.Tables("ACC_B_E").Rows.Count - 1
                        SalesMan.Items.Add(ST.Tables("ACC_B_E").Rows(I)("Name").ToString)
                    Next
                Else
                    Read_To_DataSet("SELECT [NameA] FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code Where ACC_B.Allow = 1 And Employee.Mos = 0 And Employee.NameE = '" & Sql_Str(E_NameE.Text) & "' Group By [NameA]", "ACC_B_E", ST)
                    For I = 0 To ST.Tables("ACC_B_E").Rows.Count - 1
                        E_NameA.Items.Add(ST.Tables("ACC_B_E").Rows(I)("NameA").ToString)
                    Next
                    Read_To_DataSet("SELECT [Name] FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code Where ACC_B.Allow = 1 And Employee.Mos = 0 And Employee.NameE = '" & Sql_Str(E_NameE.Text) & "' Group By [Name]", "ACC_B_E", ST)
                    For I = 0 To ST.Tables("ACC_B_E").Rows.Count - 1
                        SalesMan.Items.Add(ST.Tables("ACC_B_E").Rows(I)("Name").ToString)
                    Next
                End If
                ST.Clear()
            End If
            Is_SP = True
            Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' Narrows only the salesman list, using the most specific filter that has text: NameA, then
    ''' NameE, then the user name. With all three empty, the full salesman list is reloaded.
    ''' </summary>
    Private Sub E_NameA_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles E_NameA.SelectedIndexChanged
        On Error Resume Next
        If Is_SP Then
            Is_SP = False
            SalesMan.Text = ""
            SalesMan.Items.Clear()
            If E_UserName.Text = "" And E_NameE.Text = "" And E_NameA.Text = "" Then
                Read_Text(SalesMan, "Stock_F", "SalesMan")
            Else
                Dim ST As New DataSet
                Dim I As Integer
                If E_NameE.Text = "" And E_NameA.Text = "" Then
                    Read_To_DataSet("SELECT [Name] FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code Where ACC_B.Allow = 1 And Employee.Mos = 0 And Employee.UserName = '" & Sql_Str(E_UserName.Text) & "' Group By [Name]", "ACC_B_E", ST)
                Else
                    If E_NameA.Text = "" Then
                        Read_To_DataSet("SELECT [Name] FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code Where ACC_B.Allow = 1 And Employee.Mos = 0 And Employee.NameE = '" & Sql_Str(E_NameE.Text) & "' Group By [Name]", "ACC_B_E", ST)
                    Else
                        Read_To_DataSet("SELECT [Name] FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code Where ACC_B.Allow = 1 And Employee.Mos = 0 And Employee.NameA = '" & Sql_Str(E_NameA.Text) & "' Group By [Name]", "ACC_B_E", ST)
                    End If
                End If
                For I = 0 To ST.Tables("ACC_B_E").Rows.Count - 1
                    SalesMan.Items.Add(ST.Tables("ACC_B_E").Rows(I)("Name").ToString)
                Next
                ST.Clear()
            End If
            Is_SP = True
            Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' Enter in any filter box or date picker reruns the report. Text filters such as SCode, CCode
    ''' and NumInv have no change handler, so this is how their edits are applied.
    ''' </summary>
    Private Sub SName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles E_UserName.KeyDown, E_NameE.KeyDown, E_NameA.KeyDown, SCode.KeyDown, CCode.KeyDown, NumInv.KeyDown, SGroup.KeyDown, SStock.KeyDown, SalesMan.KeyDown, FDate.KeyDown, TDate.KeyDown
        If e.KeyCode = Keys.Enter Then Flex_Ref()
    End Sub

    ''' <summary>
    ''' Enter on the grid opens the same product form as P04 when P04 is enabled. SuppressKeyPress
    ''' keeps the key from reaching the grid, so the row that opens is still the current row.
    ''' </summary>
    Private Sub DG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        If e.KeyCode = Keys.Enter And DG.RowCount > 0 And P04.Enabled Then
            Dim S_Form As New FrmANE6
            e.SuppressKeyPress = True : Gsearch(1) = ""
            New_Edit(3) = P04.Enabled : Is_Save(3) = False
            T_NumRec = Val(DG(G_NumCode, DG.CurrentRow.Index).Value)
            If Users_Check(10) Then S_Form.Show(Me) Else S_Form.ShowDialog(Me)
        End If
    End Sub

    ''' <summary>
    ''' A double-click does the same as P04, reading the product number from the current row.
    ''' </summary>
    Private Sub DG_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG.CellDoubleClick
        If DG.RowCount > 0 And P04.Enabled Then
            Dim S_Form As New FrmANE6
            New_Edit(3) = P04.Enabled : Is_Save(3) = False
            T_NumRec = Val(DG(G_NumCode, DG.CurrentRow.Index).Value)
            If Users_Check(10) Then
                Gsearch(1) = "" : S_Form.Show(Me)
            Else
                Gsearch(1) = "" : S_Form.ShowDialog(Me)
            End If
        End If
    End Sub

    ''' <summary>
    ''' A left click with Shift held hands List1 to Change_CheckedListBox and puts the returned list
    ''' back in its place.
    ''' </summary>
    Private Sub List1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles List1.MouseDown
        MyBase.OnMouseDown(e)
        If e.Button = Windows.Forms.MouseButtons.Left Then
            If (ModifierKeys And Keys.Shift) Then
                List1 = Change_CheckedListBox(List1)
            End If
        End If
    End Sub

End Class
