' Builds a filtered, grouped sales report per salesman and shows it in the DG grid with summary
' totals and a commission figure, then opens related forms, prints or exports from it.
' Reading_Record turns the filter controls into a WHERE clause. Flex_Ref builds the SELECT list
' and GROUP BY from the grouping check boxes and permissions, runs the query against SQL Server,
' Access or MySQL, and labels and sizes the columns by position. It then runs a second query over
' the same grouped rows for the totals. The SQL fragments and grid column positions that Flex_Ref
' records stay in fields and are read later by the print, report and drill-down handlers. Is_SP
' gates the selection-change handlers, so loading the form and refilling dependent combos end in
' one refresh instead of many.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient


Public Class FrmBAE33
    ''' <summary>
    ''' Xi is a scratch width difference used while resizing. YY is the running grid column index
    ''' that Flex_Ref steps through in the order the SELECT list produced the columns.
    ''' </summary>
    Private Xi As Integer, YY As Integer
    ''' <summary>
    ''' DT1 receives the result when Option1 is checked and DT2 when Option2 is checked. Both are
    ''' emptied at each refresh and when the form closes.
    ''' </summary>
    Dim DT1 As New DataTable, DT2 As New DataTable
    ''' <summary>
    ''' Sales and Paid hold the grand totals of sales value and paid value from the totals query;
    ''' the commission is computed from one of them.
    ''' </summary>
    Private Sales, Paid As Double, Ok As Boolean = False
    ''' <summary>
    ''' NumCode, G_NumCode, NumGroup and NCode are grid column indices recorded while Flex_Ref lays
    ''' out the columns, and are read later by the drill-down handlers. While Is_SP is False the
    ''' change handlers do not refresh, and Reading_Record keeps only rows whose Number is 0.
    ''' </summary>
    Private NumCode, G_NumCode, NumGroup, NCode As Integer, Is_SP As Boolean = False
    ''' <summary>
    ''' SQL fragments built by Flex_Ref. SWhere, STable and SGroupBy stay set after a refresh so the
    ''' totals query and P10 can rebuild the same statement.
    ''' </summary>
    Private IsPaid, SumPaid, SumOut, SolRet, QtyOut1, QtyOut2, S1, S2, SGroupBy, Type1, Type2 As String
    Private QtyEOut1, QtyEOut2, SWhere, STable, QtyROut1, QtyROut2, S3, S4, S5, S6, S7 As String
    ''' <summary>
    ''' Builds the WHERE clause into SS and replaces whatever it held. Date bounds are quoted text
    ''' for SQL Server and MySQL and #-delimited for Access, each formatted with R_Date.
    ''' </summary>
    Private Sub Reading_Record(ByRef SS As String)
        On Error Resume Next

        If DatabaseType = DBType.SqlServer Then
            SS = " Where [Date] Between '" & Format(FDate.Value, R_Date) _
                & "' And '" & Format(TDate.Value, R_Date) & "'"
        ElseIf DatabaseType = DBType.Access Then
            SS = " Where [Date] Between #" & Format(FDate.Value, R_Date) _
                & "# And #" & Format(TDate.Value, R_Date) & "#"
        ElseIf DatabaseType = DBType.MySQL Then
            SS = " Where [Date] Between '" & Format(FDate.Value, R_Date) _
                & "' And '" & Format(TDate.Value, R_Date) & "'"
        End If

        ' Every unchecked entry in either list adds an exclusion on NoInvE equal to that entry's
        ' text. With all entries checked, the lists add no type filter.
        For i As Integer = 0 To List1.Items.Count - 1
            If Not List1.GetItemChecked(i) Then
                SS = SS & " And [NoInvE] <> '" & List1.Items(i) & "'"
            End If
        Next
        For i As Integer = 0 To List2.Items.Count - 1
            If Not List2.GetItemChecked(i) Then
                SS = SS & " And [NoInvE] <> '" & List2.Items(i) & "'"
            End If
        Next
        ' Text filters are substring LIKE matches with single quotes doubled; an empty box gives
        ' '%%', which matches every non-null value. NumInv.Text is matched against either NumInv
        ' or NumOrder. Rows are also limited to CodeInv 0, 2 or 8 and to NoInv different from one
        ' fixed marker text.
        SS = SS & " And Stock_F_G.Name Like '%" & Replace(SCode.Text, "'", "''") & "%' " _
            & "And Stock_F_G.G_Name Like '%" & Replace(CCode.Text, "'", "''") & "%' " _
            & "And (Stock_F_G.NumInv Like '%" & Replace(NumInv.Text, "'", "''") & "%' " _
            & "Or Stock_F_G.NumOrder Like '%" & Replace(NumInv.Text, "'", "''") & "%') " _
            & "And ([CodeInv] = 0 Or [CodeInv] = 2 Or [CodeInv] = 8) And [NoInv] <> 'إدخال'"
        ' Combo filters are exact equality matches and are added only when the combo text is not
        ' empty.
        If SStock.Text <> "" Then SS = SS & " And Stock_F_G.Stock = '" & Replace(SStock.Text, "'", "''") & "'"
        If E_NameA.Text <> "" Then SS = SS & " And Employee.NameA = '" & Replace(E_NameA.Text, "'", "''") & "'"
        If E_NameE.Text <> "" Then SS = SS & " And Employee.NameE = '" & Replace(E_NameE.Text, "'", "''") & "'"
        If SGroup.Text <> "" Then SS = SS & " And Stock_F_G.SGroup = '" & Replace(SGroup.Text, "'", "''") & "'"
        If E_UserName.Text <> "" Then SS = SS & " And Employee.UserName = '" & Replace(E_UserName.Text, "'", "''") & "'"
        If SalesMan.Text <> "" Then SS = SS & " And Stock_F_G.SalesMan = '" & Replace(SalesMan.Text, "'", "''") & "'"
        If Is_SP = False Then SS = SS & " And Stock_F_G.Number = " & 0
        ' For MySQL the finished clause passes through Replace_MySql before it is returned in SS.
        If DatabaseType = DBType.MySQL Then SS = Replace_MySql(SS)
    End Sub
    ''' <summary>
    ''' Places the form at 20,20 and makes it 40 pixels smaller than the main form's toolbar width
    ''' and the main form's height.
    ''' </summary>
    Private Sub Auto_Size()
        On Error Resume Next

        Me.Top = 20
        Me.Left = 20
        Me.Width = FrmMain.ToolStrip1.Width - 40
        Me.Height = FrmMain.Height - 40
    End Sub
    ''' <summary>
    ''' Saves the old GroupBox1 width in Xi, resizes the group box to the form width less 40, then
    ''' turns Xi into the difference; other controls grow or shift by that amount. Example: a group
    ''' box of 800 and a form resized to 1000 gives a new width of 960 and Xi of 160, so DG, CCode,
    ''' SCode, Label12 and SubTotal widen by 160 and List1 and List2 move right by 160.
    ''' </summary>
    Private Sub FrmBAE33_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        Xi = GroupBox1.Width
        GroupBox1.Width = Me.Width - 40
        Xi = GroupBox1.Width - Xi
        DG.Width = DG.Width + Xi
        List1.Left = List1.Left + Xi
        List2.Left = List2.Left + Xi
        CCode.Width = CCode.Width + Xi
        SCode.Width = SCode.Width + Xi
        ' SStock stays right-aligned with CCode, and Label8 sits 92 pixels (89 plus a 3 pixel gap)
        ' to its left.
        SStock.Left = CCode.Right - SStock.Width
        Label8.Left = SStock.Left - 89 - 3
        Label12.Width = Label12.Width + Xi
        SubTotal.Width = SubTotal.Width + Xi
        ' The grid takes the height left after the toolbar, the filter group box and the totals
        ' strip, less 62 pixels.
        DG.Height = Me.Height - ToolStrip1.Height - GroupBox1.Height - SubTotal.Height - 62
        ' The six totals labels share the totals strip equally; a 900 pixel strip gives each label
        ' 150.
        SQtyOut1.Width = SubTotal.Width / 6
        SQtyOut2.Width = SubTotal.Width / 6
        SQtyOut3.Width = SubTotal.Width / 6
        SSumPaid.Width = SubTotal.Width / 6
        SSumOut.Width = SubTotal.Width / 6
        SSolRet.Width = SubTotal.Width / 6
    End Sub
    ''' <summary>
    ''' Enables the action buttons from permission checks only when the grid has rows, and disables
    ''' all of them otherwise.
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

        ' P08 reads the customer column whose index NumCode is recorded only when Label1 is
        ' checked, so P08 stays off otherwise.
        If Label1.Checked = False Then P08.Enabled = False

        ' P04 and P11 read the group columns (G_NumCode, NCode, NumGroup), which exist only when
        ' Option2 adds them, so both stay off otherwise.
        If Option2.Checked = False Then P04.Enabled = False

        If Option2.Checked = False Then P11.Enabled = False

    End Sub
    ''' <summary>
    ''' Rebuilds the whole report: WHERE clause, SELECT list, GROUP BY, grid binding, column headers
    ''' and widths, then the totals and commission labels. Every grid column is addressed by
    ''' position. The order of the pieces joined into STable therefore fixes the indices used by the
    ''' header, width, totals and drill-down code.
    ''' </summary>
    Private Sub Flex_Ref()
        ' With On Error Resume Next a failing statement is skipped and the next one runs. A failed
        ' query is reported and leaves the grid empty while the header, width and totals steps
        ' still run, and the cursor is reset either way.
        On Error Resume Next
        Me.Cursor = Cursors.WaitCursor
        ' SWhere is rebuilt first and is reused unchanged by the totals query and by P10.
        Call Reading_Record(SWhere)

        ' Unbinds the grid and empties both tables so old rows never mix with new ones. YY starts
        ' at -1 so the first increment addresses column 0.
        DG.DataBindings.Clear()
        DG.DataMember = ""
        S1 = ""
        DG.ClearSelection()
        DG.DataSource = Nothing
        S2 = ""
        DT1.Clear()
        DT2.Clear()
        YY = -1
        Sales = 0 : Paid = 0

        ' S3 and S5 are each set in only one branch below, so they are reset here; S1 and S2 were
        ' reset above.
        S3 = "" : S5 = ""
        ' With Option2 the group columns are both selected and grouped on, so rows are also split
        ' per product group.
        If Option2.Checked = True Then
            S1 = ", Stock_F_G.SGroup, Stock_F_G.G_NumCode, Stock_F_G.G_Code, Stock_F_G.G_Name"
        End If
        ' With Label1 checked the customer fields are grouped on (S3) and selected plainly (S2);
        ' otherwise they are wrapped in Max so they do not split rows. S2 is never empty, so the
        ' three customer columns always exist in the result.
        If Label1.Checked = True Then
            S3 = ", Stock_F_G.NumCode, Stock_F_G.Code, Stock_F_G.Name"
            S2 = ", Stock_F_G.NumCode AS A_NumCode, Stock_F_G.Code AS A_Code, Stock_F_G.Name AS A_Name"
        Else
            S2 = ", Max(Stock_F_G.NumCode) AS A_NumCode, Max(Stock_F_G.Code) AS A_Code, Max(Stock_F_G.Name) AS A_Name"
        End If
        ' Label2 does the same for SalesMan: S4 is the select item and S5 the group item, which
        ' stays empty when SalesMan is not grouped.
        If Label2.Checked = True Then
            S4 = ", Stock_F_G.SalesMan AS G_SalesMan" : S5 = ", Stock_F_G.SalesMan"
        Else
            S4 = ", Max(Stock_F_G.SalesMan) AS G_SalesMan"
        End If
        ' Label7 does the same for Employee.NameA through S6 and S7.
        If Label7.Checked = True Then
            S6 = ", Employee.NameA AS E_NameA"
            S7 = ", Employee.NameA"
        Else
            S6 = ", Max(Employee.NameA) AS E_NameA"
            S7 = ""
        End If
        ' When Users_Check(11) is True, each type column shows Stock_A.Type1 or Type2 only when
        ' the line's Type equals it, and each quantity sum counts only lines of the matching type.
        ' The type expressions are repeated in GROUP BY because they are not aggregated. Example:
        ' a line whose Type equals Type2, with QtyOut 5 and UPrice 10, adds 5 to SQtyOut2 and
        ' nothing to SQtyOut1.
        If Users_Check(11) = True Then
            If DatabaseType = DBType.SqlServer Or DatabaseType = DBType.MySQL Then
                Type1 = ", CASE WHEN Stock_A.Type1 = Stock_F_G.Type THEN Stock_A.Type1 ELSE '' END AS SType1"
                Type2 = ", CASE WHEN Stock_A.Type2 = Stock_F_G.Type THEN Stock_A.Type2 ELSE '' END AS SType2"
                ' Three buckets per type. Sold is QtyOut above 0 with a non-zero price, returned
                ' is QtyOut below 0 with a non-zero price, and free is QtyIn 0 with price 0. Each
                ' sum is rounded to Users_Digits places.
                QtyOut1 = ", Round(Sum(CASE WHEN Stock_A.Type1 = Stock_F_G.Type And Stock_F_G.QtyOut > 0 And Stock_F_G.UPrice <> 0 THEN Stock_F_G.QtyOut ELSE 0 END), " & Users_Digits & ") AS SQtyOut1"
                QtyOut2 = ", Round(Sum(CASE WHEN Stock_A.Type2 = Stock_F_G.Type And Stock_F_G.QtyOut > 0 And Stock_F_G.UPrice <> 0 THEN Stock_F_G.QtyOut ELSE 0 END), " & Users_Digits & ") AS SQtyOut2"
                QtyROut1 = ", Round(Sum(CASE WHEN Stock_A.Type1 = Stock_F_G.Type And Stock_F_G.QtyOut < 0 And Stock_F_G.UPrice <> 0 THEN Stock_F_G.QtyOut ELSE 0 END), " & Users_Digits & ") AS SQtyROut1"
                QtyROut2 = ", Round(Sum(CASE WHEN Stock_A.Type2 = Stock_F_G.Type And Stock_F_G.QtyOut < 0 And Stock_F_G.UPrice <> 0 THEN Stock_F_G.QtyOut ELSE 0 END), " & Users_Digits & ") AS SQtyROut2"
                QtyEOut1 = ", Round(Sum(CASE WHEN Stock_A.Type1 = Stock_F_G.Type And Stock_F_G.QtyIn = 0 And Stock_F_G.UPrice = 0 THEN Stock_F_G.QtyOut ELSE 0 END), " & Users_Digits & ") AS SQtyEOut1"
                QtyEOut2 = ", Round(Sum(CASE WHEN Stock_A.Type2 = Stock_F_G.Type And Stock_F_G.QtyIn = 0 And Stock_F_G.UPrice = 0 THEN Stock_F_G.QtyOut ELSE 0 END), " & Users_Digits & ") AS SQtyEOut2"
                SGroupBy = " Group By Employee.NameE" & S7 & S5 & ", Stock_F_G.Date" & S1 & S3 & ", CASE WHEN Stock_A.Type1 = Stock_F_G.Type THEN Stock_A.Type1 ELSE '' END, CASE WHEN Stock_A.Type2 = Stock_F_G.Type THEN Stock_A.Type2 ELSE '' END"

            ElseIf DatabaseType = DBType.Access Then
                ' Access uses IIf in place of CASE for the same expressions.
                Type1 = ", IIf(Stock_A.Type1 = Stock_F_G.Type, Stock_A.Type1, '') AS SType1"
                Type2 = ", IIf(Stock_A.Type2 = Stock_F_G.Type, Stock_A.Type2, '') AS SType2"
                QtyOut1 = ", Round(Sum(IIf(Stock_A.Type1 = Stock_F_G.Type And Stock_F_G.QtyOut > 0 And Stock_F_G.UPrice <> 0, Stock_F_G.QtyOut, 0)), " & Users_Digits & ") AS SQtyOut1"
                QtyOut2 = ", Round(Sum(IIf(Stock_A.Type2 = Stock_F_G.Type And Stock_F_G.QtyOut > 0 And Stock_F_G.UPrice <> 0, Stock_F_G.QtyOut, 0)), " & Users_Digits & ") AS SQtyOut2"
                QtyROut1 = ", Round(Sum(IIf(Stock_A.Type1 = Stock_F_G.Type And Stock_F_G.QtyOut < 0 And Stock_F_G.UPrice <> 0, Stock_F_G.QtyOut, 0)), " & Users_Digits & ") AS SQtyROut1"
                QtyROut2 = ", Round(Sum(IIf(Stock_A.Type2 = Stock_F_G.Type And Stock_F_G.QtyOut < 0 And Stock_F_G.UPrice <> 0, Stock_F_G.QtyOut, 0)), " & Users_Digits & ") AS SQtyROut2"
                QtyEOut1 = ", Round(Sum(IIf(Stock_A.Type1 = Stock_F_G.Type And Stock_F_G.QtyIn = 0 And Stock_F_G.UPrice = 0, Stock_F_G.QtyOut, 0)), " & Users_Digits & ") AS SQtyEOut1"
                QtyEOut2 = ", Round(Sum(IIf(Stock_A.Type2 = Stock_F_G.Type And Stock_F_G.QtyIn = 0 And Stock_F_G.UPrice = 0, Stock_F_G.QtyOut, 0)), " & Users_Digits & ") AS SQtyEOut2"
                SGroupBy = " Group By Employee.NameE" & S7 & S5 & ", Stock_F_G.Date" & S1 & S3 & ", IIf(Stock_A.Type1 = Stock_F_G.Type, Stock_A.Type1, ''), IIf(Stock_A.Type2 = Stock_F_G.Type, Stock_A.Type2, '')"
            End If
        Else
            ' Otherwise the raw Type1 and Type2 columns are selected and grouped on. The first set
            ' of sums counts QtyOut and the second set counts SerialOut, under the same three
            ' conditions.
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
            SGroupBy = " Group By Employee.NameE" & S7 & S5 & ", Stock_F_G.Date" & S1 & S3 & ", Stock_A.Type1, Stock_A.Type2"

        End If

        ' SSumOut totals GG_Total over lines with QtyIn 0; SSumPaid totals it only over lines
        ' where SolNet equals SolPay. Users_Check(33) chooses between multiplying and dividing
        ' GG_Total by SolM: GG_Total 200 with SolM 4 gives 800 or 50.
        If DatabaseType = DBType.SqlServer Or DatabaseType = DBType.MySQL Then
            If Users_Check(33) = True Then
                SumOut = ", Round(Sum(CASE WHEN Stock_F_G.QtyIn = 0 THEN GG_Total * Stock_F_G.SolM ELSE 0 END), " & Users_Digits & ") AS SSumOut"
                SumPaid = ", Round(Sum(CASE WHEN Stock_F_G.SolNet = Stock_F_G.SolPay THEN GG_Total * Stock_F_G.SolM ELSE 0 END), " & Users_Digits & ") AS SSumPaid"
            Else
                SumOut = ", Round(Sum(CASE WHEN Stock_F_G.QtyIn = 0 THEN GG_Total / Stock_F_G.SolM ELSE 0 END), " & Users_Digits & ") AS SSumOut"
                SumPaid = ", Round(Sum(CASE WHEN Stock_F_G.SolNet = Stock_F_G.SolPay THEN GG_Total / Stock_F_G.SolM ELSE 0 END), " & Users_Digits & ") AS SSumPaid"
            End If
            ' The IsPaid label is also grouped on, so paid and unpaid lines for the same salesman
            ' and date come out as separate rows.
            IsPaid = ", CASE WHEN Stock_F_G.SolNet = Stock_F_G.SolPay THEN 'Paid' ELSE '' END AS IsPaid"
            SGroupBy = SGroupBy & ", CASE WHEN Stock_F_G.SolNet = Stock_F_G.SolPay THEN 'Paid' ELSE '' END"

        ElseIf DatabaseType = DBType.Access Then
            If Users_Check(33) = True Then
                SumOut = ", Round(Sum(IIf(Stock_F_G.QtyIn = 0, GG_Total * Stock_F_G.SolM, 0)), " & Users_Digits & ") AS SSumOut"
                SumPaid = ", Round(Sum(IIf(Stock_F_G.SolNet = Stock_F_G.SolPay, GG_Total * Stock_F_G.SolM, 0)), " & Users_Digits & ") AS SSumPaid"
            Else
                SumOut = ", Round(Sum(IIf(Stock_F_G.QtyIn = 0, GG_Total / Stock_F_G.SolM, 0)), " & Users_Digits & ") AS SSumOut"
                SumPaid = ", Round(Sum(IIf(Stock_F_G.SolNet = Stock_F_G.SolPay, GG_Total / Stock_F_G.SolM, 0)), " & Users_Digits & ") AS SSumPaid"
            End If
            IsPaid = ", IIf(Stock_F_G.SolNet = Stock_F_G.SolPay, 'Paid', '') AS IsPaid"
            SGroupBy = SGroupBy & ", IIf(Stock_F_G.SolNet = Stock_F_G.SolPay, 'Paid', '')"

        End If

        ' Result and grid column order: NameE, NameA, SalesMan, Date, the four group columns when
        ' S1 is set, the first type set (sold, returned, free, type), the second set, sales value,
        ' three customer columns, IsPaid, paid value, then E_Salary, B_FRased and B_Mos. That
        ' makes 21 columns, or 25 with the group columns. The last three are read later by offset
        ' from the end.
        STable = "Employee.NameE AS E_NameE" & S6 & S4 & ", Stock_F_G.Date" & S1 _
            & QtyOut1 & QtyROut1 & QtyEOut1 & Type1 _
            & QtyOut2 & QtyROut2 & QtyEOut2 & Type2 _
            & SumOut & S2 & IsPaid & SumPaid & " , Max(Employee.Salary) AS E_Salary, Max(ACC_B.FRased) AS B_FRased, Max(ACC_B.Mos) AS B_Mos"

        ' Clears any error left over from building the strings, so the check after the query
        ' reports only a failure from running it.
        Err.Clear()
        If DatabaseType = DBType.SqlServer Then
            ' The inner joins keep only lines whose salesman name matches an ACC_B account linked
            ' to an Employee and whose G_NumCode matches a Stock_A row. Rows are ordered by NameE,
            ' then Date.
            MdlConnection.GSQLCmd = New SqlCommand("SELECT " & STable & " FROM ((ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code) " _
            & "INNER JOIN Stock_F_G ON ACC_B.Name = Stock_F_G.SalesMan) INNER JOIN Stock_A ON Stock_F_G.G_NumCode = Stock_A.Number" _
            & SWhere & SGroupBy _
            & " Order By Employee.NameE, Stock_F_G.Date", MdlConnection.GSQLConnection)

            ' The result goes into DT1 or DT2 depending on the option, and the grid is bound to
            ' that table.
            If Option1.Checked = True Then
                MdlConnection.GDR = MdlConnection.GSQLCmd.ExecuteReader
                DT1.Load(MdlConnection.GDR)
                DG.DataSource = DT1
            ElseIf Option2.Checked = True Then
                MdlConnection.GDR = MdlConnection.GSQLCmd.ExecuteReader
                DT2.Load(MdlConnection.GDR)
                DG.DataSource = DT2
            End If
            MdlConnection.GDR.Close()
            ' Button states are updated after binding because they depend on the grid's row count.
            Call S_Enabled()

        ElseIf DatabaseType = DBType.Access Then
            MdlConnection.AccessCmd = New OleDb.OleDbCommand("SELECT " & STable & " FROM ((ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code) " _
            & "INNER JOIN Stock_F_G ON ACC_B.Name = Stock_F_G.SalesMan) INNER JOIN Stock_A ON Stock_F_G.G_NumCode = Stock_A.Number" _
            & SWhere & SGroupBy _
            & " Order By Employee.NameE, Stock_F_G.Date", MdlConnection.AccessConnection)

            If Option1.Checked = True Then
                MdlConnection.AccessDR = MdlConnection.AccessCmd.ExecuteReader
                DT1.Load(MdlConnection.AccessDR)
                DG.DataSource = DT1
            ElseIf Option2.Checked = True Then
                MdlConnection.AccessDR = MdlConnection.AccessCmd.ExecuteReader
                DT2.Load(MdlConnection.AccessDR)
                DG.DataSource = DT2
            End If
            MdlConnection.AccessDR.Close()
            Call S_Enabled()
        ElseIf DatabaseType = DBType.MySQL Then
            ' STable and SGroupBy are overwritten with their Replace_MySql output, so the totals
            ' query and P10 reuse the converted text.
            STable = Replace_MySql(STable)
            SGroupBy = Replace_MySql(SGroupBy)
            MySQLCmd = New MySqlCommand("SELECT " & STable & " FROM ((ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code) " _
            & "INNER JOIN Stock_F_G ON ACC_B.Name = Stock_F_G.SalesMan) INNER JOIN Stock_A ON Stock_F_G.G_NumCode = Stock_A.Number" _
            & SWhere & SGroupBy _
            & " Order By Employee.NameE, Stock_F_G.Date", MdlConnection.MySQLConnection)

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
            Call S_Enabled()
        End If

        ' A failure is shown in a message box; the steps that follow still run on whatever the
        ' grid holds.
        If Err.Number <> 0 Then
            MsgBox(Err.Description)
            Err.Clear()
        End If

        ' Headers are assigned in result order, one YY step per column. The four group headers are
        ' inserted only when S1 added those columns.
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
        ' S2 is always set by this point, so the customer headers are always assigned.
        If S2 <> "" Then
            YY = YY + 1 : DG.Columns(YY).HeaderText = "Customer Number"
            YY = YY + 1 : DG.Columns(YY).HeaderText = "Customer Code"
            YY = YY + 1 : DG.Columns(YY).HeaderText = "Customer Name"
        End If
        YY = YY + 1 : DG.Columns(YY).HeaderText = "Payment Status"
        YY = YY + 1 : DG.Columns(YY).HeaderText = "Paid Value"
        YY = YY + 1 : DG.Columns(YY).HeaderText = "Target Value"
        YY = YY + 1 : DG.Columns(YY).HeaderText = "Commission Per"
        YY = YY + 1 : DG.Columns(YY).HeaderText = "commission Calculating"

        ' Column 0 fills the spare width; the width pass below restarts at column 1.
        DG.Columns(0).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill

        ' The NameA and SalesMan columns are shown at width 70 only when grouped on. Otherwise
        ' they are hidden, since they then carry only Max values.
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
        ' The positions of the group, group number and group code columns are recorded for P11,
        ' P04 and the grid's open handlers; the group number column is hidden. When S1 is empty
        ' these indices keep their values from an earlier refresh, which is why S_Enabled disables
        ' P04 and P11 without Option2.
        If S1 <> "" Then
            YY = YY + 1 : DG.Columns(YY).Width = 90 : NumGroup = YY
            YY = YY + 1 : DG.Columns(YY).Visible = False : G_NumCode = YY
            YY = YY + 1 : DG.Columns(YY).Width = 70 : NCode = YY
            YY = YY + 1 : DG.Columns(YY).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        End If
        YY = YY + 1 : DG.Columns(YY).Width = 70
        YY = YY + 1 : DG.Columns(YY).Width = 70
        YY = YY + 1 : DG.Columns(YY).Width = 70
        YY = YY + 1 : DG.Columns(YY).Width = 55
        ' The second type set is shown only when Users_Check(9) is True.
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
        ' With Label1 checked, the customer number column is hidden but its index is kept in
        ' NumCode for P08; otherwise all three customer columns are hidden.
        If Label1.Checked = True Then
            YY = YY + 1 : DG.Columns(YY).Visible = False : NumCode = YY
            YY = YY + 1 : DG.Columns(YY).Width = 70
            YY = YY + 1 : DG.Columns(YY).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        Else
            YY = YY + 1 : DG.Columns(YY).Visible = False
            YY = YY + 1 : DG.Columns(YY).Visible = False
            YY = YY + 1 : DG.Columns(YY).Visible = False
        End If
        ' IsPaid is shown. Paid value and the trailing salary, percentage and mode columns are
        ' hidden, but they stay in the grid for the commission step.
        YY = YY + 1 : DG.Columns(YY).Width = 70
        YY = YY + 1 : DG.Columns(YY).Visible = False
        YY = YY + 1 : DG.Columns(YY).Visible = False
        YY = YY + 1 : DG.Columns(YY).Visible = False
        YY = YY + 1 : DG.Columns(YY).Visible = False


        ' The summary labels are reset so that an empty result shows zeros rather than the
        ' previous totals.
        Label12.Text = "Salesman Informations"
        SQtyOut1.Text = "Sales Qty : 0"
        SQtyOut2.Text = "Returned Qty : 0"
        SQtyOut3.Text = "Free Qty : 0"
        SSumOut.Text = "Total Amount : 0"
        SSumPaid.Text = "Total Paid : 0"
        SSolRet.Text = "Commission : 0"
        ' The totals query wraps the grouped query as a derived table and sums its aliased
        ' columns, so the totals follow the grid's filters and grouping. The SQL Server and MySQL
        ' texts name the derived table, while the Access text leaves it unnamed. The command
        ' object from the grid query is reused with new text.
        If DG.RowCount > 0 Then
            If DatabaseType = DBType.SqlServer Then
                MdlConnection.GSQLCmd.CommandText = "Select Sum(SQtyOut1) AS SSQtyOut1, Sum(SQtyOut2) AS SSQtyOut2, " _
                    & "Sum(SQtyROut1) AS SSQtyROut1, Sum(SQtyROut2) AS SSQtyROut2, Sum(SQtyEOut1) AS SSQtyEOut1, " _
                    & "Sum(SQtyEOut2) AS SSQtyEOut2, Sum(SSumOut) AS SSSumOut, Sum(SSumPaid) AS SSumPaid From (SELECT " _
                    & STable & " FROM ((ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code) " _
                    & "INNER JOIN Stock_F_G ON ACC_B.Name = Stock_F_G.SalesMan) INNER JOIN Stock_A ON Stock_F_G.G_NumCode = Stock_A.Number" _
                    & SWhere & SGroupBy & ") AS STable"
                MdlConnection.GDR = MdlConnection.GSQLCmd.ExecuteReader
                MdlConnection.GDR.Read()
                ' Sales and Paid keep the totals before display rounding, for use in the
                ' commission. The first-set totals are always shown; a second-set total is
                ' appended after " / " only when it is non-zero after rounding, for example "Sales
                ' Qty : 120 / 10".
                Sales = GDR("SSSumOut") : Paid = GDR("SSumPaid")
                SQtyOut1.Text = "Sales Qty : " & Math.Round(GDR("SSQtyOut1"), Users_Digits)
                SQtyOut2.Text = "Returned Qty : " & Math.Round(GDR("SSQtyROut1"), Users_Digits)
                SQtyOut3.Text = "Free Qty : " & Math.Round(GDR("SSQtyEOut1"), Users_Digits)
                SSumOut.Text = "Total Amount : " & Math.Round(GDR("SSSumOut"), Users_Digits)
                SSumPaid.Text = "Total Paid : " & Math.Round(GDR("SSumPaid"), Users_Digits)
                If Math.Round(GDR("SSQtyOut2"), Users_Digits) <> 0 Then SQtyOut1.Text = SQtyOut1.Text & " / " & Math.Round(GDR("SSQtyOut2"), Users_Digits)
                If Math.Round(GDR("SSQtyROut2"), Users_Digits) <> 0 Then SQtyOut2.Text = SQtyOut2.Text & " / " & Math.Round(GDR("SSQtyROut2"), Users_Digits)
                If Math.Round(GDR("SSQtyEOut2"), Users_Digits) <> 0 Then SQtyOut3.Text = SQtyOut3.Text & " / " & Math.Round(GDR("SSQtyEOut2"), Users_Digits)
                MdlConnection.GDR.Close()

            ElseIf DatabaseType = DBType.Access Then
                MdlConnection.AccessCmd.CommandText = "Select Sum(SQtyOut1) AS SSQtyOut1, Sum(SQtyOut2) AS SSQtyOut2, " _
                    & "Sum(SQtyROut1) AS SSQtyROut1, Sum(SQtyROut2) AS SSQtyROut2, Sum(SQtyEOut1) AS SSQtyEOut1, " _
                    & "Sum(SQtyEOut2) AS SSQtyEOut2, Sum(SSumOut) AS SSSumOut, Sum(SSumPaid) AS SSumPaid From (SELECT " _
                    & STable & " FROM ((ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code) " _
                    & "INNER JOIN Stock_F_G ON ACC_B.Name = Stock_F_G.SalesMan) INNER JOIN Stock_A ON Stock_F_G.G_NumCode = Stock_A.Number" _
                    & SWhere & SGroupBy & ")"
                MdlConnection.AccessDR = MdlConnection.AccessCmd.ExecuteReader
                MdlConnection.AccessDR.Read()
                Sales = AccessDR("SSSumOut") : Paid = CDbl(AccessDR("SSumPaid"))
                SQtyOut1.Text = "Sales Qty : " & Math.Round(AccessDR("SSQtyOut1"), Users_Digits)
                SQtyOut2.Text = "Returned Qty : " & Math.Round(AccessDR("SSQtyROut1"), Users_Digits)
                SQtyOut3.Text = "Free Qty : " & Math.Round(AccessDR("SSQtyEOut1"), Users_Digits)
                SSumOut.Text = "Total Amount : " & Math.Round(AccessDR("SSSumOut"), Users_Digits)
                SSumPaid.Text = "Total Paid : " & Math.Round(AccessDR("SSumPaid"), Users_Digits)
                If Math.Round(AccessDR("SSQtyOut2"), Users_Digits) <> 0 Then SQtyOut1.Text = SQtyOut1.Text & " / " & Math.Round(AccessDR("SSQtyOut2"), Users_Digits)
                If Math.Round(AccessDR("SSQtyROut2"), Users_Digits) <> 0 Then SQtyOut2.Text = SQtyOut2.Text & " / " & Math.Round(AccessDR("SSQtyROut2"), Users_Digits)
                If Math.Round(AccessDR("SSQtyEOut2"), Users_Digits) <> 0 Then SQtyOut3.Text = SQtyOut3.Text & " / " & Math.Round(AccessDR("SSQtyEOut2"), Users_Digits)
                MdlConnection.AccessDR.Close()
            ElseIf DatabaseType = DBType.MySQL Then
                MySQLCmd.CommandText = "Select Sum(SQtyOut1) AS SSQtyOut1, Sum(SQtyOut2) AS SSQtyOut2, " _
                    & "Sum(SQtyROut1) AS SSQtyROut1, Sum(SQtyROut2) AS SSQtyROut2, Sum(SQtyEOut1) AS SSQtyEOut1, " _
                    & "Sum(SQtyEOut2) AS SSQtyEOut2, Sum(SSumOut) AS SSSumOut, Sum(SSumPaid) AS SSumPaid From (SELECT " _
                    & STable & " FROM ((ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code) " _
                    & "INNER JOIN Stock_F_G ON ACC_B.Name = Stock_F_G.SalesMan) INNER JOIN Stock_A ON Stock_F_G.G_NumCode = Stock_A.Number" _
                    & SWhere & SGroupBy & ") AS STable"
                MyDR = MySQLCmd.ExecuteReader
                MyDR.Read()
                Sales = CDbl(MyDR("SSSumOut")) : Paid = CDbl(MyDR("SSumPaid"))
                SQtyOut1.Text = "Sales Qty : " & Math.Round(MyDR("SSQtyOut1"), Users_Digits)
                SQtyOut2.Text = "Returned Qty : " & Math.Round(MyDR("SSQtyROut1"), Users_Digits)
                SQtyOut3.Text = "Free Qty : " & Math.Round(MyDR("SSQtyEOut1"), Users_Digits)
                SSumOut.Text = "Total Amount : " & Math.Round(MyDR("SSSumOut"), Users_Digits)
                SSumPaid.Text = "Total Paid : " & Math.Round(MyDR("SSumPaid"), Users_Digits)
                If Math.Round(MyDR("SSQtyOut2"), Users_Digits) <> 0 Then SQtyOut1.Text = SQtyOut1.Text & " / " & Math.Round(MyDR("SSQtyOut2"), Users_Digits)
                If Math.Round(MyDR("SSQtyROut2"), Users_Digits) <> 0 Then SQtyOut2.Text = SQtyOut2.Text & " / " & Math.Round(MyDR("SSQtyROut2"), Users_Digits)
                If Math.Round(MyDR("SSQtyEOut2"), Users_Digits) <> 0 Then SQtyOut3.Text = SQtyOut3.Text & " / " & Math.Round(MyDR("SSQtyEOut2"), Users_Digits)
                MyDR.Close()
            End If

            ' A commission is computed only when a salesman is selected. Target, percentage and
            ' mode come from the last three columns of the first grid row, and Val turns an empty
            ' or non-numeric cell into 0.
            If SalesMan.Text <> "" Then
                Label12.Text = "Target Value : " & Val(DG.Item(DG.ColumnCount - 3, 0).Value) _
                    & " - Commission Per : " & Val(DG.Item(DG.ColumnCount - 2, 0).Value) & " % - "
                ' Mode 1 bases the commission on the total sales value; any other value bases it
                ' on the total paid value.
                If Val(DG.Item(DG.ColumnCount - 1, 0).Value) = 1 Then
                    Label12.Text = Label12.Text & "Calculated By Sales"
                Else
                    Label12.Text = Label12.Text & "Calculated By Paid"
                End If

                ' Commission is the base amount above the target times the percentage, divided by
                ' 100; it stays 0 when the base does not exceed the target. Example: Sales 15000,
                ' target 10000 and 5 percent give (5000 × 5) / 100 = 250.
                If Val(DG.Item(DG.ColumnCount - 1, 0).Value) = 1 And Sales > Val(DG.Item(DG.ColumnCount - 3, 0).Value) Then
                    SSolRet.Text = "Commission : " & Math.Round(((Sales - Val(DG.Item(DG.ColumnCount - 3, 0).Value)) * Val(DG.Item(DG.ColumnCount - 2, 0).Value)) / 100, Users_Digits)
                ElseIf Val(DG.Item(DG.ColumnCount - 1, 0).Value) <> 1 And Paid > Val(DG.Item(DG.ColumnCount - 3, 0).Value) Then
                    SSolRet.Text = "Commission : " & Math.Round(((Paid - Val(DG.Item(DG.ColumnCount - 3, 0).Value)) * Val(DG.Item(DG.ColumnCount - 2, 0).Value)) / 100, Users_Digits)
                End If
            End If

        End If
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Runs on every cell formatting event and sets the grid's row colours, cyan rows alternating
    ''' with white.
    ''' </summary>
    Private Sub DG_CellFormatting(ByVal sender As Object, _
            ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) _
            Handles DG.CellFormatting
        DG.DefaultCellStyle.BackColor = Color.Cyan
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub
    ''' <summary>
    ''' Fills the two type lists that act as exclusion filters. List1 gets only the types the user's
    ''' permissions allow, all checked. List2 always gets all five, checked only where allowed, so
    ''' Reading_Record excludes any type without permission. Example: with Users_CheckL(71) False,
    ''' List2 holds "Products Out" unchecked, so rows with NoInvE "Products Out" are left out.
    ''' </summary>
    Private Sub Add_List1()
        On Error Resume Next
        List1.Items.Clear()
        List2.Items.Clear()

        If Users_CheckL(61) Then
            List1.Items.Add("Sales", True) : List1.Items.Add("Returned Sales", True)
            List2.Items.Add("Sales", True) : List2.Items.Add("Returned Sales", True)
        Else
            List2.Items.Add("Sales", False) : List2.Items.Add("Returned Sales", False)
        End If
        If Users_CheckL(71) Then
            List1.Items.Add("Products Out", True) : List2.Items.Add("Products Out", True)
        Else
            List2.Items.Add("Products Out", False)
        End If
        If Users_EmpChk(31) Then
            List1.Items.Add("Returned Out", True) : List2.Items.Add("Returned Out", True)
        Else
            List2.Items.Add("Returned Out", False)
        End If
        If Users_CheckL(101) Then
            List1.Items.Add("POS Cash", True) : List2.Items.Add("POS Cash", True)
        Else
            List2.Items.Add("POS Cash", False)
        End If

        ' Setting SelectedIndex raises List1_SelectedValueChanged; during Load Is_SP is still
        ' False, so no refresh runs yet.
        List1.SelectedIndex = 0
        List2.SelectedIndex = 0
    End Sub
    ''' <summary>
    ''' Escape closes the form and F5 rebuilds the report.
    ''' </summary>
    Private Sub FrmBAE33_KeyDown(ByVal sender As Object, _
            ByVal e As System.Windows.Forms.KeyEventArgs) _
            Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        ElseIf e.KeyCode = Keys.F5 Then
            Flex_Ref()
        End If
    End Sub
    ''' <summary>
    ''' Is_SP stays False while the date range and combos are filled, so their change events do not
    ''' each rebuild the report. It is set True just before the single Flex_Ref.
    ''' </summary>
    Private Sub FrmBAE33_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Is_SP = False
        Call Get_Dates(FDate.Value, TDate.Value, "Stock_F")
        Call Add_List1()
        Call Read_Text(SalesMan, "Stock_F", "SalesMan")
        Call Read_Text_Where(E_NameA, "Employee", "NameA", " Where Mos = 0")
        Call Read_Text_Where(E_NameE, "Employee", "NameE", " Where Mos = 0")
        Call Read_SGroup(SGroup)
        Call Read_Stock(SStock)
        Auto_Size()
        Is_SP = True
        Flex_Ref()
    End Sub

    ''' <summary>
    ''' Empties both result tables when the form closes.
    ''' </summary>
    Private Sub FrmBAE33_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        DT1.Clear()
        DT2.Clear()
    End Sub

    Private Sub P01_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P01.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Sets the shared globals that FrmANE6 reads, then opens it for the current row's group number
    ''' from the G_NumCode column. Users_Check(10) chooses a modeless window over a modal one.
    ''' </summary>
    Private Sub P04_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P04.Click
        On Error Resume Next
        If DG.RowCount = 0 Then Exit Sub
        Dim FrmANEE56 As New FrmANE6
        DG.Focus() : Is_Save(3) = False : New_Edit(3) = P04.Enabled() : GSearch(1) = "" : T_NumRec = Val(DG.Item(G_NumCode, DG.CurrentRow.Index).Value)

        If Users_Check(10) = True Then
            FrmANEE56.Show(Me)
        Else
            FrmANEE56.ShowDialog(Me)
        End If
    End Sub
    ''' <summary>
    ''' Prints the grid with a header holding the date range and a footer built from the current
    ''' summary labels.
    ''' </summary>
    Private Sub P06_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P06.Click
        Header = "Director Sales - " & "From " & FDate.Value & " To " & TDate.Value
        Footer = SQtyOut1.Text & "    " & SQtyOut2.Text & "    " & SQtyOut3.Text & "    " & SSumOut.Text & "    " & SSumPaid.Text & "    " & SSolRet.Text
        ClassPrinterE.Print_DataGridView(DG)
    End Sub

    ''' <summary>
    ''' Resets the date range through Get_Dates and rebuilds the report.
    ''' </summary>
    Private Sub P07_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P07.Click
        Call Get_Dates(FDate.Value, TDate.Value, "Stock_F")
        Flex_Ref()
    End Sub

    ''' <summary>
    ''' Opens FrmANE2 for the customer number in the NumCode column; a missing or zero number ends
    ''' the handler before the form is shown.
    ''' </summary>
    Private Sub P08_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P08.Click
        On Error Resume Next
        If DG.RowCount = 0 Then Exit Sub
        Dim FrmANE As New FrmANE2

        New_Edit(1) = P08.Enabled() : GSearch(2) = "" : tCodeR = ""
        DG.Focus() : Is_Save(1) = False : T_NumRec = Val(DG.Item(NumCode, DG.CurrentRow.Index).Value)
        If T_NumRec = 0 Then Exit Sub
        If Users_Check(10) Then
            FrmANE.Show(Me)
        Else
            FrmANE.ShowDialog(Me)
        End If
    End Sub
    ''' <summary>
    ''' Hands the grid to the Excel export dialog.
    ''' </summary>
    Private Sub P09_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P09.Click
        ExpExcelE.DG = DG
        ExpExcelE.ShowDialog(Me)
    End Sub
    ''' <summary>
    ''' Reruns the last grouped query from the stored STable, SWhere and SGroupBy into the DataSet
    ''' table FrmIA31, then prints it with report 188 under Option1 and 189 otherwise. The stored
    ''' strings come from the last Flex_Ref, so typed filters not yet applied with Enter are not
    ''' included.
    ''' </summary>
    Private Sub P10_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P10.Click
        Dim DataSet1 As New DataSet
        Call Read_To_DataSet("SELECT " & STable & " FROM ((ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code) " _
                & "INNER JOIN Stock_F_G ON ACC_B.Name = Stock_F_G.SalesMan) INNER JOIN Stock_A ON Stock_F_G.G_NumCode = Stock_A.Number" _
                & SWhere & SGroupBy _
                & " Order By Employee.NameE, Stock_F_G.Date", "FrmIA31", DataSet1)
        If Option1.Checked Then
            Call ClassReportE.Print_Crystal(DataSet1, 188, True)
            DataSet1.Clear()
        Else
            Call ClassReportE.Print_Crystal(DataSet1, 189, True)
            DataSet1.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Opens FrmBAE44 with tCode from the current row's group code column and tGroup from its group
    ''' column, both located through indices recorded by Flex_Ref.
    ''' </summary>
    Private Sub P11_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P11.Click
        On Error Resume Next
        If DG.RowCount > 0 Then
            Dim FrmAN As New FrmBAE44
            DG.Focus() : tColor = "" : tMensure = "" : tCode = DG.Item(NCode, DG.CurrentRow.Index).Value : tGroup = DG.Item(NumGroup, DG.CurrentRow.Index).Value
            If Users_Check(10) Then
                FrmAN.Show(Me)
            Else
                FrmAN.ShowDialog(Me)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Any of the three grouping check boxes rebuilds the report at once; this handler does not
    ''' check Is_SP.
    ''' </summary>
    Private Sub Label1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label7.CheckedChanged, Label2.CheckedChanged, Label1.CheckedChanged
        Flex_Ref()
    End Sub

    ''' <summary>
    ''' Both option buttons share this handler, so switching between them raises it once per button
    ''' and the report is rebuilt each time.
    ''' </summary>
    Private Sub Option1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Option2.CheckedChanged, Option1.CheckedChanged
        Flex_Ref()
    End Sub

    ''' <summary>
    ''' Changing the selected entry in List1 rebuilds the report once Is_SP is True.
    ''' </summary>
    Private Sub List1_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles List1.SelectedValueChanged
        If Is_SP = True Then Flex_Ref()
    End Sub
    ''' <summary>
    ''' A new choice in the salesman, stock or group combo rebuilds the report once Is_SP is True.
    ''' </summary>
    Private Sub SGroup_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SalesMan.SelectedIndexChanged, SStock.SelectedIndexChanged, SGroup.SelectedIndexChanged
        If Is_SP = True Then Flex_Ref()
    End Sub
    ''' <summary>
    ''' Cascades from the user name combo. Is_SP is set False first, so clearing and refilling the
    ''' dependent combos cannot trigger refreshes. An empty user name restores the full lists;
    ''' otherwise NameE, NameA and SalesMan are refilled with distinct values for that user's
    ''' employees that have ACC_B.Allow 1 and Mos 0. Is_SP is then restored and the report rebuilt
    ''' once.
    ''' </summary>
    Private Sub E_UserName_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles E_UserName.SelectedIndexChanged
        On Error Resume Next
        If Is_SP = True Then
            Is_SP = False
            SalesMan.Text = "" : E_NameA.Text = "" : E_NameE.Text = ""
            If E_UserName.Text = "" Then
                Call Read_Text(SalesMan, "Stock_F", "SalesMan")
                Call Read_Text_Where(E_NameA, "Employee", "NameA", " Where Mos = 0")
                Call Read_Text_Where(E_NameE, "Employee", "NameE", " Where Mos = 0")
            Else
                Dim DataSet1 As New DataSet
                SalesMan.Items.Clear() : E_NameA.Items.Clear() : E_NameE.Items.Clear()
                Call Read_To_DataSet("SELECT [NameE] FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code Where ACC_B.Allow = 1 And Employee.Mos = 0 And Employee.UserName = '" _
                    & Replace(E_UserName.Text, "'", "''") & "' Group By [NameE]", "ACC_B_E", DataSet1)
                For i As Integer = 0 To DataSet1.Tables("ACC_B_E").Rows.Count - 1
                    E_NameE.Items.Add(DataSet1.Tables("ACC_B_E").Rows(i)("NameE").ToString)
                Next

                Call Read_To_DataSet("SELECT [NameA] FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code Where ACC_B.Allow = 1 And Employee.Mos = 0 And Employee.UserName = '" _
                     & Replace(E_UserName.Text, "'", "''") & "' Group By [NameA]", "ACC_B_E", DataSet1)
                For i As Integer = 0 To DataSet1.Tables("ACC_B_E").Rows.Count - 1
                    E_NameA.Items.Add(DataSet1.Tables("ACC_B_E").Rows(i)("NameA").ToString)
                Next

                Call Read_To_DataSet("SELECT [Name] FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code Where ACC_B.Allow = 1 And Employee.Mos = 0 And Employee.UserName = '" _
                    & Replace(E_UserName.Text, "'", "''") & "' Group By [Name]", "ACC_B_E", DataSet1)
                For i As Integer = 0 To DataSet1.Tables("ACC_B_E").Rows.Count - 1
                    SalesMan.Items.Add(DataSet1.Tables("ACC_B_E").Rows(i)("Name").ToString)
                Next

                DataSet1.Clear()
            End If
            Is_SP = True
            Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' Narrows NameA and SalesMan by NameE when one is chosen, otherwise by the user name. With
    ''' both empty, the full lists are restored.
    ''' </summary>
    Private Sub E_NameE_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles E_NameE.SelectedIndexChanged
        On Error Resume Next
        If Is_SP = True Then
            Is_SP = False
            SalesMan.Text = "" : E_NameA.Text = ""
            If E_UserName.Text = "" And E_NameE.Text = "" Then
                Call Read_Text(SalesMan, "Stock_F", "SalesMan")
                Call Read_Text_Where(E_NameA, "Employee", "NameA", " Where Mos = 0")
            Else
                Dim DataSet1 As New DataSet
                SalesMan.Items.Clear() : E_NameA.Items.Clear()
                If E_NameE.Text = "" Then
                    Call Read_To_DataSet("SELECT [NameA] FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code Where ACC_B.Allow = 1 And Employee.Mos = 0 And Employee.UserName = '" _
                         & Replace(E_UserName.Text, "'", "''") & "' Group By [NameA]", "ACC_B_E", DataSet1)
                    For i As Integer = 0 To DataSet1.Tables("ACC_B_E").Rows.Count - 1
                        E_NameA.Items.Add(DataSet1.Tables("ACC_B_E").Rows(i)("NameA").ToString)
                    Next
                    Call Read_To_DataSet("SELECT [Name] FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code Where ACC_B.Allow = 1 And Employee.Mos = 0 And Employee.UserName = '" _
                        & Replace(E_UserName.Text, "'", "''") & "' Group By [Name]", "ACC_B_E", DataSet1)
                    For i As Integer = 0 To DataSet1.Tables("ACC_B_E").Rows.Count - 1
                        SalesMan.Items.Add(DataSet1.Tables("ACC_B_E").Rows(i)("Name").ToString)
                    Next
                Else
                    Call Read_To_DataSet("SELECT [NameA] FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code Where ACC_B.Allow = 1 And Employee.Mos = 0 And Employee.NameE = '" _
                         & Replace(E_NameE.Text, "'", "''") & "' Group By [NameA]", "ACC_B_E", DataSet1)
                    For i As Integer = 0 To DataSet1.Tables("ACC_B_E").Rows.Count - 1
                        E_NameA.Items.Add(DataSet1.Tables("ACC_B_E").Rows(i)("NameA").ToString)
                    Next
                    Call Read_To_DataSet("SELECT [Name] FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code Where ACC_B.Allow = 1 And Employee.Mos = 0 And Employee.NameE = '" _
                        & Replace(E_NameE.Text, "'", "''") & "' Group By [Name]", "ACC_B_E", DataSet1)
                    For i As Integer = 0 To DataSet1.Tables("ACC_B_E").Rows.Count - 1
                        SalesMan.Items.Add(DataSet1.Tables("ACC_B_E").Rows(i)("Name").ToString)
                    Next
                End If
                DataSet1.Clear()
            End If
            Is_SP = True
            Flex_Ref()
        End If

    End Sub

    ''' <summary>
    ''' Narrows SalesMan by the most specific choice made: NameA, else NameE, else the user name.
    ''' With all three empty, the full salesman list returns.
    ''' </summary>
    Private Sub E_NameA_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles E_NameA.SelectedIndexChanged
        On Error Resume Next
        If Is_SP = True Then
            Is_SP = False
            SalesMan.Text = "" : SalesMan.Items.Clear()
            If E_UserName.Text = "" And E_NameE.Text = "" And E_NameA.Text = "" Then
                Call Read_Text(SalesMan, "Stock_F", "SalesMan")
            Else
                Dim DataSet1 As New DataSet
                If E_NameE.Text = "" And E_NameA.Text = "" Then
                    Call Read_To_DataSet("SELECT [Name] FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code Where ACC_B.Allow = 1 And Employee.Mos = 0 And Employee.UserName = '" _
                        & Replace(E_UserName.Text, "'", "''") & "' Group By [Name]", "ACC_B_E", DataSet1)
                ElseIf E_NameA.Text = "" Then
                    Call Read_To_DataSet("SELECT [Name] FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code Where ACC_B.Allow = 1 And Employee.Mos = 0 And Employee.NameE = '" _
                        & Replace(E_NameE.Text, "'", "''") & "' Group By [Name]", "ACC_B_E", DataSet1)
                Else
                    Call Read_To_DataSet("SELECT [Name] FROM ACC_B INNER JOIN Employee ON ACC_B.Code = Employee.Code Where ACC_B.Allow = 1 And Employee.Mos = 0 And Employee.NameA = '" _
                        & Replace(E_NameA.Text, "'", "''") & "' Group By [Name]", "ACC_B_E", DataSet1)
                End If
                For i As Integer = 0 To DataSet1.Tables("ACC_B_E").Rows.Count - 1
                    SalesMan.Items.Add(DataSet1.Tables("ACC_B_E").Rows(i)("Name").ToString)
                Next
                DataSet1.Clear()
            End If
            Is_SP = True
            Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' Enter in any filter box or date picker rebuilds the report; this is how typed text filters
    ''' take effect.
    ''' </summary>
    Private Sub SName_KeyDown(ByVal sender As Object, _
        ByVal e As System.Windows.Forms.KeyEventArgs) _
        Handles SCode.KeyDown, NumInv.KeyDown, CCode.KeyDown, SalesMan.KeyDown, E_UserName.KeyDown, E_NameA.KeyDown, E_NameE.KeyDown, SGroup.KeyDown, SStock.KeyDown, TDate.KeyDown, FDate.KeyDown

        If e.KeyCode = Keys.Enter Then Flex_Ref()
    End Sub
    ''' <summary>
    ''' When P04 is enabled, Enter on a row opens the same form as P04. SuppressKeyPress stops the
    ''' grid from also moving to the next row.
    ''' </summary>
    Private Sub DG_KeyDown(ByVal sender As Object, _
            ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        If e.KeyCode = Keys.Enter And DG.RowCount > 0 And P04.Enabled = True Then
            Dim FrmANEE56 As New FrmANE6
            e.SuppressKeyPress = True : GSearch(1) = "" : New_Edit(3) = P04.Enabled() : Is_Save(3) = False : T_NumRec = Val(DG.Item(G_NumCode, DG.CurrentRow.Index).Value)
            If Users_Check(10) = True Then
                FrmANEE56.Show(Me)
            Else
                FrmANEE56.ShowDialog(Me)
            End If
        End If
    End Sub
    ''' <summary>
    ''' A double-click does the same as P04, under the same enabled check.
    ''' </summary>
    Private Sub DG_CellDoubleClick(ByVal sender As Object, _
            ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG.CellDoubleClick
        If DG.RowCount > 0 And P04.Enabled = True Then
            Dim FrmANEE56 As New FrmANE6
            New_Edit(3) = P04.Enabled() : Is_Save(3) = False : T_NumRec = Val(DG.Item(G_NumCode, DG.CurrentRow.Index).Value)
            If Users_Check(10) = True Then
                GSearch(1) = "" : FrmANEE56.Show(Me)
            Else
                GSearch(1) = "" : FrmANEE56.ShowDialog(Me)
            End If
        End If
    End Sub
    ''' <summary>
    ''' A Shift+left click passes List1 to Change_CheckedListBox and assigns the returned control
    ''' back to List1.
    ''' </summary>
    Private Sub List1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles List1.MouseDown
        MyBase.OnMouseDown(e)
        If e.Button = Windows.Forms.MouseButtons.Left Then
            If Control.ModifierKeys And Keys.Shift Then
                List1 = MdlConnection.Change_CheckedListBox(List1)
            End If
        End If
    End Sub

End Class
