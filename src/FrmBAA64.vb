''' <summary>
''' Builds a filtered sales summary from Stock_F_G rows joined to Stock_A, grouped by party, item
''' and optionally store, size and colour. It runs the query on whichever backend DatabaseType
''' selects: SQL Server, Access or MySQL. Reading_Record turns the form's filters into the shared
''' WHERE string SWhere. Flex_Ref builds the select list STable and SGroupBy into fields, loads one
''' of three DataTables into the grid, sets headers and widths by column position, then reruns the
''' same query as a subquery to fill four total labels. Those fields keep the last refresh's query,
''' which the report button reuses. Is_SP stays False while Load fills the controls, so their change
''' events do not query until Load refreshes once.
''' </summary>
Public Class FrmBAA64
    ''' <summary>
    ''' Xi holds the width change of GroupBox1 during a resize. YY is the running column index while
    ''' Flex_Ref labels and sizes the grid columns.
    ''' </summary>
    Dim Xi, YY As Integer
    ''' <summary>
    ''' Each variable in this declaration gets its own table, one per grouping option. The options
    ''' give different column sets, so each table keeps a stable schema across refreshes.
    ''' </summary>
    Dim DT1, DT2, DT3 As New DataTable

    ''' <summary>
    ''' Is_SP gates the change-event refreshes until the form has loaded. While it is False,
    ''' Reading_Record also restricts rows to G_NumCode = 0.
    ''' </summary>
    Dim Ok, Is_SP As Boolean
    ''' <summary>
    ''' These SQL fragments stay on the form after Flex_Ref builds them, so P10_Click can rerun
    ''' exactly the last query that was shown.
    ''' </summary>
    Dim SWhere, STable, S3, S4, S1, S2, SGroupBy, Type1, Type2, SumIn2, SumOut, SolRet, QtyOut1, QtyOut2 As String

    ''' <summary>
    ''' Doubles single quotes so user text stays inside a quoted literal, e.g. O'Hara becomes
    ''' O''Hara. For MySQL, backslashes are doubled as well, because MySQL treats a backslash in a
    ''' string literal as an escape character.
    ''' </summary>
    Private Function SqlText(ByVal S As String) As String
        If DatabaseType = DBType.MySQL Then S = Replace(S, "\", "\\")
        Return Replace(S, "'", "''")
    End Function

    ''' <summary>
    ''' Writes the complete WHERE clause into SS, which Flex_Ref passes as SWhere. It starts with
    ''' the date range, then appends an AND condition for each active filter.
    ''' </summary>
    Private Sub Reading_Record(ByRef SS As String)
        On Error Resume Next
        Dim I As Integer
        If DatabaseType = DBType.SqlServer Then
            ' SQL Server and MySQL take the formatted dates as quoted strings, while Access needs
            ' # delimiters. BETWEEN includes both end dates.
            SS = " Where [Date] Between '" & Format(FDate.Value, R_Date) & "' And '" & Format(TDate.Value, R_Date) & "'"
        ElseIf DatabaseType = DBType.Access Then
            SS = " Where [Date] Between #" & Format(FDate.Value, R_Date) & "# And #" & Format(TDate.Value, R_Date) & "#"
        ElseIf DatabaseType = DBType.MySQL Then
            SS = " Where [Date] Between '" & Format(FDate.Value, R_Date) & "' And '" & Format(TDate.Value, R_Date) & "'"
        End If

        ' Each unchecked entry in either list adds an exclusion on NoInv. A type the user may not
        ' see is placed only in List2 and unchecked by Add_List1, so it is always excluded here.
        For I = 0 To List1.Items.Count - 1
            If List1.GetItemChecked(I) = False Then
                SS = SS & " And [NoInv] <> '" & List1.Items(I) & "'"
            End If
        Next

        For I = 0 To List2.Items.Count - 1
            If List2.GetItemChecked(I) = False Then
                SS = SS & " And [NoInv] <> '" & List2.Items(I) & "'"
            End If
        Next

        ' An empty text box gives LIKE '%%', which matches every non-null value, so blank fields
        ' do not narrow the result. The NumInv box is matched against either NumInv or NumOrder.
        ' Rows are limited to CodeInv 0, 2 or 8, and one fixed NoInv value is always excluded.
        SS = SS & " And Stock_F_G.Name Like '%" & SqlText(SCode.Text) & "%' And G_Name Like '%" & SqlText(CCode.Text) & "%' And Stock_F_G.SalesMan Like '%" & SqlText(SalesMan.Text) & "%' And ([NumInv] Like '%" & SqlText(NumInv.Text) & "%' Or [NumOrder] Like '%" & SqlText(NumInv.Text) & "%') And ([CodeInv] = 0 Or [CodeInv] = 2 Or [CodeInv] = 8) And [NoInv] <> 'إدخال'"

        ' Codes are compared as strings, so the range is lexical. For example, From 100 with To
        ' empty gives Code >= '100', and '9' also passes because '9' > '100'. When both boxes are
        ' filled, both bounds apply and are inclusive.
        If Trim(F_Code.Text) <> "" And Trim(T_Code.Text) = "" Then
            SS = SS & " And Stock_F_G.Code >= '" & SqlText(F_Code.Text) & "'"
        ElseIf Trim(F_Code.Text) = "" And Trim(T_Code.Text) <> "" Then
            SS = SS & " And Stock_F_G.Code <= '" & SqlText(T_Code.Text) & "'"
        ElseIf Trim(F_Code.Text) <> "" And Trim(T_Code.Text) <> "" Then
            SS = SS & " And Stock_F_G.Code >= '" & SqlText(F_Code.Text) & "' And Stock_F_G.Code <= '" & SqlText(T_Code.Text) & "'"
        End If

        ' Each choice accepts either the Arabic stored value or its English literal. Any other Pay
        ' text, including empty, adds no condition.
        If Pay.Text = "صالحة" Then
            SS = SS & " And ([Pay] = 'صالحة' Or [Pay] = 'Valid')"
        ElseIf Pay.Text = "تالفة" Then
            SS = SS & " And ([Pay] = 'تالفة' Or [Pay] = 'InValid')"
        End If


        ' Without right 34, rows whose SP flag is set are hidden. SQL Server compares against the
        ' string 'False', while Access and MySQL use the boolean literal.
        If (Users_Check(34) = False) And (DatabaseType = DBType.SqlServer) Then
            SS = SS & " And Stock_F_G.SP = 'False'"
        ElseIf (Users_Check(34) = False) And (DatabaseType <> DBType.SqlServer) Then
            SS = SS & " And Stock_F_G.SP = False"
        End If

        ' The combo filters below match exactly and apply only when the combo text is not empty.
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

        If Is_SP = False Then
            SS = SS & " And [G_NumCode] = 0"
        End If

        ' For MySQL only, the finished clause is passed through Replace_MySql. SQL Server and
        ' Access use the text exactly as built above.
        If DatabaseType = DBType.MySQL Then SS = Replace_MySql(SS)
    End Sub

    ''' <summary>
    ''' Fits the form inside the main window with a 20-pixel margin on the top and left.
    ''' </summary>
    Private Sub Auto_Size()
        On Error Resume Next
        Me.Top = 20
        Me.Left = 20
        Me.Width = FrmMain.ToolStrip1.Width - 40
        Me.Height = FrmMain.Height - 40
    End Sub

    ''' <summary>
    ''' Works by change rather than by absolute size. GroupBox1 is stretched to the new form width,
    ''' and Xi holds how far it grew. Wide controls grow by Xi and right-side labels and inputs
    ''' shift by Xi. For example, a form going from 1000 to 1100 wide makes GroupBox1 960→1060, so
    ''' Xi = 100.
    ''' </summary>
    Private Sub FrmBAA64_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        On Error Resume Next
        Xi = GroupBox1.Width
        GroupBox1.Width = Me.Width - 40
        Xi = GroupBox1.Width - Xi

        DG.Width = DG.Width + Xi

        Label3.Left = Label3.Left + Xi
        FDate.Left = FDate.Left + Xi
        Label4.Left = Label4.Left + Xi
        TDate.Left = TDate.Left + Xi
        Label2.Left = Label2.Left + Xi
        SalesMan.Left = SalesMan.Left + Xi
        Label6.Left = Label6.Left + Xi
        NumInv.Left = NumInv.Left + Xi
        Label1.Left = Label1.Left + Xi

        SCode.Width = SCode.Width + Xi
        Label11.Left = Label11.Left + Xi
        CCode.Width = CCode.Width + Xi
        Label9.Left = Label9.Left + Xi

        ' These combos are sized to F_Code and placed at fixed offsets from their labels, instead
        ' of being shifted by Xi.
        SGroup.Width = F_Code.Width
        SGroup.Left = Label9.Left - 122 - 3
        SStock.Width = F_Code.Width
        Label8.Left = SStock.Left + 122 + 3

        Pay.Width = F_Code.Width
        Label5.Left = Label5.Left + Xi
        Pay.Left = Label5.Left - 122 - 6

        SubTotal.Width = SubTotal.Width + Xi
        ' The grid height takes the space left after the toolbar, the filter box and the totals
        ' strip, less 62 pixels.
        DG.Height = Me.Height - ToolStrip1.Height - GroupBox1.Height - SubTotal.Height - 62

        ' The four totals split the strip equally. For example, an 800-pixel strip gives 200
        ' pixels to each.
        SQtyOut.Width = SubTotal.Width / 4
        SSumCost.Width = SubTotal.Width / 4
        SSumOut.Width = SubTotal.Width / 4
        SSolRet.Width = SubTotal.Width / 4
    End Sub

    ''' <summary>
    ''' Action buttons follow the user's rights only when the grid has rows; an empty grid disables
    ''' all of them. Visibility of the total labels depends only on the rights.
    ''' </summary>
    Private Sub S_Enabled()
        On Error Resume Next
        If DG.RowCount > 0 Then
            P08.Enabled = Users_EmpChk(12)

            P04.Enabled = Users_CheckL(12)

            P06.Enabled = Users_CheckL(166)
            P09.Enabled = Users_CheckL(166)
            P10.Enabled = Users_CheckL(166)
            P11.Enabled = Users_CheckL(153)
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
    ''' Rebuilds the whole grid from the current filters. The steps are: WHERE clause, grouping
    ''' choices, backend-specific select list, load, headers, widths, then totals. Errors are
    ''' swallowed line by line, and the one check after loading shows any query failure in a message
    ''' box.
    ''' </summary>
    Private Sub Flex_Ref()
        On Error Resume Next

        Cursor = Cursors.WaitCursor
        ' SWhere must be built first, because both the grid query and the totals query below embed
        ' it.
        Reading_Record(SWhere)
        DG.DataBindings.Clear()
        DG.DataMember = ""
        S1 = ""
        DG.ClearSelection()
        DG.DataSource = Nothing
        S2 = ""

        ' Clear removes rows but keeps columns. The grid was unbound above, so emptying the tables
        ' does not disturb it.
        DT1.Clear()
        DT2.Clear()
        DT3.Clear()

        YY = 0

        ' When Label5 is checked, Pay becomes a grouping column, so one item can split into
        ' several rows by Pay. Otherwise Max(Pay) keeps one row per group, and the Pay column is
        ' hidden later.
        If Label5.Checked = True Then
            S3 = ", [Pay]"
            S4 = ", [Pay]"
        Else
            S3 = ", Max([Pay]) AS [Pay]"
            S4 = ""
        End If

        ' Option2 adds the store column. Option3 adds the store plus size and colour. Option1 adds
        ' none, since S1 and S2 were reset above.
        If Option2.Checked = True Then
            S1 = ", [Stock]"
        End If

        If Option3.Checked = True Then
            S1 = ", [Stock]"
            S2 = ", Stock_F_G.Mensure, Stock_F_G.Color"
        End If

        ' With right 11, each quantity column sums QtyOut only for rows whose Type matches
        ' Stock_A.Type1 or Type2, and the unit name is blanked when it does not match. The same
        ' CASE or IIf expressions must appear in GROUP BY because they are selected unaggregated.
        If Users_Check(11) = True Then

            If DatabaseType = DBType.SqlServer Or DatabaseType = DBType.MySQL Then
                Type1 = ", CASE WHEN Stock_A.Type1 = Stock_F_G.Type THEN Stock_A.Type1 ELSE '' END AS SType1"
                Type2 = ", CASE WHEN Stock_A.Type2 = Stock_F_G.Type THEN Stock_A.Type2 ELSE '' END AS SType2"
                QtyOut1 = ", Round(Sum(CASE WHEN Stock_A.Type1 = Stock_F_G.Type And Stock_F_G.QtyIn = 0 THEN Stock_F_G.QtyOut ELSE 0 END), " & Users_Digits & ") AS SQtyOut1"
                QtyOut2 = ", Round(Sum(CASE WHEN Stock_A.Type2 = Stock_F_G.Type And Stock_F_G.QtyIn = 0 THEN Stock_F_G.QtyOut ELSE 0 END), " & Users_Digits & ") AS SQtyOut2"

                SGroupBy = " Group By NumCode, Stock_F_G.Code, Stock_F_G.Name" & S1 & ", Stock_F_G.SGroup, [G_Code], [G_Name]" & S4 & S2 & ", CASE WHEN Stock_A.Type1 = Stock_F_G.Type THEN Stock_A.Type1 ELSE '' END, CASE WHEN Stock_A.Type2 = Stock_F_G.Type THEN Stock_A.Type2 ELSE '' END, [NameE], [G_NumCode]"
            ElseIf DatabaseType = DBType.Access Then
                Type1 = ", IIf(Stock_A.Type1 = Stock_F_G.Type, Stock_A.Type1, '') AS SType1"
                Type2 = ", IIf(Stock_A.Type2 = Stock_F_G.Type, Stock_A.Type2, '') AS SType2"
                QtyOut1 = ", Round(Sum(IIf(Stock_A.Type1 = Stock_F_G.Type And Stock_F_G.QtyIn = 0, Stock_F_G.QtyOut, 0)), " & Users_Digits & ") AS SQtyOut1"
                QtyOut2 = ", Round(Sum(IIf(Stock_A.Type2 = Stock_F_G.Type And Stock_F_G.QtyIn = 0, Stock_F_G.QtyOut, 0)), " & Users_Digits & ") AS SQtyOut2"

                SGroupBy = " Group By NumCode, Stock_F_G.Code, Stock_F_G.Name" & S1 & ", Stock_F_G.SGroup, [G_Code], [G_Name]" & S4 & S2 & ", IIf(Stock_A.Type1 = Stock_F_G.Type, Stock_A.Type1, ''), IIf(Stock_A.Type2 = Stock_F_G.Type, Stock_A.Type2, ''), [NameE], [G_NumCode]"
            End If
        Else
            ' Without right 11, the unit names come straight from Stock_A. The second quantity
            ' then sums SerialOut instead of QtyOut.
            Type1 = ", Stock_A.Type1 AS SType1"
            Type2 = ", Stock_A.Type2 AS SType2"

            If DatabaseType = DBType.SqlServer Or DatabaseType = DBType.MySQL Then
                QtyOut1 = ", Round(Sum(CASE WHEN Stock_F_G.QtyIn = 0 THEN Stock_F_G.QtyOut ELSE 0 END), " & Users_Digits & ") AS SQtyOut1"
                QtyOut2 = ", Round(Sum(CASE WHEN Stock_F_G.QtyIn = 0 THEN Stock_F_G.SerialOut ELSE 0 END), " & Users_Digits & ") AS SQtyOut2"
            ElseIf DatabaseType = DBType.Access Then
                QtyOut1 = ", Round(Sum(IIf(Stock_F_G.QtyIn = 0, Stock_F_G.QtyOut, 0)), " & Users_Digits & ") AS SQtyOut1"
                QtyOut2 = ", Round(Sum(IIf(Stock_F_G.QtyIn = 0, Stock_F_G.SerialOut, 0)), " & Users_Digits & ") AS SQtyOut2"
            End If

            SGroupBy = " Group By NumCode, Stock_F_G.Code, Stock_F_G.Name" & S1 & ", Stock_F_G.SGroup, [G_Code], [G_Name]" & S4 & S2 & ", Stock_A.Type1, Stock_A.Type2, [NameE], [G_NumCode]"
        End If

        ' Right 33 chooses whether amounts are multiplied or divided by SolM. For example,
        ' GG_Total 120 with SolM 12 gives 1440 or 10. Sale value and cost count only rows with
        ' QtyIn = 0, while G_SolRet is summed over every matching row.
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
        ' The column order here fixes the positions used below. With no options it is 16 columns:
        ' NumCode first, NameE and G_NumCode last. Store, size and colour are inserted only when
        ' S1 or S2 is set. Every positional index in this file depends on this order.
        STable = "NumCode , Stock_F_G.Code, Stock_F_G.Name" & S1 & ", Stock_F_G.SGroup, [G_Code], [G_Name]" & S3 & S2 & QtyOut1 & Type1 & QtyOut2 & Type2 & SumOut & SumIn2 & SolRet & ", [NameE], [G_NumCode]"

        ' Because of On Error Resume Next, Err is cleared here so the check after loading reports
        ' only a failure from this query.
        Err.Clear()
        If DatabaseType = DBType.SqlServer Then
            ' Only the table for the chosen option is filled and bound, so each option's schema
            ' never mixes with another's.
            GSQLCmd = New SqlClient.SqlCommand("SELECT " & STable & " FROM Stock_F_G INNER JOIN Stock_A ON Stock_F_G.G_NumCode = Stock_A.Number" & SWhere & SGroupBy & " Order By Stock_F_G.Code, Stock_F_G.SGroup, [G_Code]", GSQLConnection)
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
            S_Enabled()
        ElseIf DatabaseType = DBType.Access Then
            AccessCmd = New OleDb.OleDbCommand("SELECT " & STable & " FROM Stock_F_G INNER JOIN Stock_A ON Stock_F_G.G_NumCode = Stock_A.Number" & SWhere & SGroupBy & " Order By Stock_F_G.Code, Stock_F_G.SGroup, [G_Code]", AccessConnection)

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
            ' SWhere was already converted in Reading_Record, so only the select list and GROUP BY
            ' need converting here. ORDER BY is written without brackets.
            STable = Replace_MySql(STable)
            SGroupBy = Replace_MySql(SGroupBy)

            MySQLCmd = New MySql.Data.MySqlClient.MySqlCommand("SELECT " & STable & " FROM Stock_F_G INNER JOIN Stock_A ON Stock_F_G.G_NumCode = Stock_A.Number" & SWhere & SGroupBy & " Order By Stock_F_G.Code, Stock_F_G.SGroup, G_Code", MySQLConnection)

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

        ' YY starts at 0, so the first header goes to column 1; column 0 (NumCode) is hidden
        ' below. The optional store, size and colour headers advance YY only when present, which
        ' keeps later indices aligned with STable.
        YY = YY + 1 : DG.Columns(YY).HeaderText = "رمز الزبون"
        YY = YY + 1 : DG.Columns(YY).HeaderText = "إسم الزبون"

        If S1 <> "" Then
            YY = YY + 1 : DG.Columns(YY).HeaderText = "المستودع"
        End If

        YY = YY + 1 : DG.Columns(YY).HeaderText = "المجموعة"
        YY = YY + 1 : DG.Columns(YY).HeaderText = "رمز المادة"
        YY = YY + 1 : DG.Columns(YY).HeaderText = "إسم المادة"
        YY = YY + 1 : DG.Columns(YY).HeaderText = "حالة المادة"

        If S2 <> "" Then
            YY = YY + 1 : DG.Columns(YY).HeaderText = "القياس"
            YY = YY + 1 : DG.Columns(YY).HeaderText = "اللون"
        End If

        ' The two quantity/unit pairs match SQtyOut1/SType1 and SQtyOut2/SType2.
        YY = YY + 1 : DG.Columns(YY).HeaderText = "كمية المبيع"
        YY = YY + 1 : DG.Columns(YY).HeaderText = "الوحدة"

        YY = YY + 1 : DG.Columns(YY).HeaderText = "كمية المبيع"
        YY = YY + 1 : DG.Columns(YY).HeaderText = "الوحدة"

        YY = YY + 1 : DG.Columns(YY).HeaderText = "قيمة المبيع"
        YY = YY + 1 : DG.Columns(YY).HeaderText = "كلفة المبيع"
        YY = YY + 1 : DG.Columns(YY).HeaderText = "ربح المادة"

        DG.Columns(0).Visible = False

        ' A second pass over the same order sets widths. The Pay column, at width 55, is visible
        ' only when Label5 is checked, matching whether Pay was grouped.
        YY = 0
        YY = YY + 1 : DG.Columns(YY).Width = 70
        YY = YY + 1 : DG.Columns(YY).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill

        If S1 <> "" Then
            YY = YY + 1 : DG.Columns(YY).Width = 90
        End If

        YY = YY + 1 : DG.Columns(YY).Width = 90
        YY = YY + 1 : DG.Columns(YY).Width = 70

        YY = YY + 1 : DG.Columns(YY).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        YY = YY + 1 : DG.Columns(YY).Width = 55 : DG.Columns(YY).Visible = Label5.Checked

        If S2 <> "" Then
            YY = YY + 1 : DG.Columns(YY).Width = 80
            YY = YY + 1 : DG.Columns(YY).Width = 80
        End If

        YY = YY + 1 : DG.Columns(YY).Width = 70
        YY = YY + 1 : DG.Columns(YY).Width = 55

        ' Without right 9, the second quantity and its unit stay in the table but are hidden.
        If Users_Check(9) = True Then
            YY = YY + 1 : DG.Columns(YY).Width = 70
            YY = YY + 1 : DG.Columns(YY).Width = 55
        Else
            YY = YY + 1 : DG.Columns(YY).Visible = False
            YY = YY + 1 : DG.Columns(YY).Visible = False
        End If

        YY = YY + 1 : DG.Columns(YY).Width = 80
        YY = YY + 1 : DG.Columns(YY).Width = 80
        YY = YY + 1 : DG.Columns(YY).Width = 70

        ' NameE and G_NumCode are hidden. G_NumCode is still read as the last column by P04_Click.
        YY = YY + 1 : DG.Columns(YY).Visible = False
        YY = YY + 1 : DG.Columns(YY).Visible = False

        ' The totals are reset first, so an empty result shows zeros instead of the previous
        ' values.
        SQtyOut.Text = "كمية المبيع : 0"
        SSumOut.Text = "قيمة المبيع : 0"
        SSumCost.Text = "كلفة المبيع : 0"
        SSolRet.Text = "قيمة الربح : 0"

        ' The totals wrap the grouped query as a derived table and sum its aliased columns, so
        ' they equal the sum of the rounded rows shown. SQL Server and MySQL need the AS STable
        ' alias; the Access text has none. The second quantity is appended after " / " only when
        ' it is not zero. For example, 25 and 3 give "…: 25 / 3".
        If DG.RowCount > 0 Then
            If DatabaseType = DBType.SqlServer Then
                GSQLCmd.CommandText = "Select Sum(SQtyOut1) AS SSQtyOut1, Sum(SQtyOut2) AS SSQtyOut2, Sum(SSumIn2) AS SSSumIn2, Sum(SSumOut) AS SSSumOut, Sum(SSolRet) AS SSSolRet From (SELECT " & STable & " FROM Stock_F_G INNER JOIN Stock_A ON Stock_F_G.G_NumCode = Stock_A.Number" & SWhere & SGroupBy & ") AS STable"
                GDR = GSQLCmd.ExecuteReader()
                GDR.Read()

                SQtyOut.Text = "كمية المبيع : " & Math.Round(GDR("SSQtyOut1"), Users_Digits)
                SSumOut.Text = "قيمة المبيع : " & Math.Round(GDR("SSSumOut"), Users_Digits)
                SSumCost.Text = "كلفة المبيع : " & Math.Round(GDR("SSSumIn2"), Users_Digits)
                SSolRet.Text = "قيمة الربح : " & Math.Round(GDR("SSSolRet"), Users_Digits)
                If Math.Round(GDR("SSQtyOut2"), Users_Digits) <> 0 Then SQtyOut.Text = SQtyOut.Text & " / " & Math.Round(GDR("SSQtyOut2"), Users_Digits)

                GDR.Close()
            ElseIf DatabaseType = DBType.Access Then
                AccessCmd.CommandText = "Select Sum(SQtyOut1) AS SSQtyOut1, Sum(SQtyOut2) AS SSQtyOut2, Sum(SSumIn2) AS SSSumIn2, Sum(SSumOut) AS SSSumOut, Sum(SSolRet) AS SSSolRet From (SELECT " & STable & " FROM Stock_F_G INNER JOIN Stock_A ON Stock_F_G.G_NumCode = Stock_A.Number" & SWhere & SGroupBy & ")"
                AccessDR = AccessCmd.ExecuteReader()
                AccessDR.Read()

                SQtyOut.Text = "كمية المبيع : " & Math.Round(AccessDR("SSQtyOut1"), Users_Digits)
                SSumOut.Text = "قيمة المبيع : " & Math.Round(AccessDR("SSSumOut"), Users_Digits)
                SSumCost.Text = "كلفة المبيع : " & Math.Round(AccessDR("SSSumIn2"), Users_Digits)
                SSolRet.Text = "قيمة الربح : " & Math.Round(AccessDR("SSSolRet"), Users_Digits)
                If Math.Round(AccessDR("SSQtyOut2"), Users_Digits) <> 0 Then SQtyOut.Text = SQtyOut.Text & " / " & Math.Round(AccessDR("SSQtyOut2"), Users_Digits)

                AccessDR.Close()
            ElseIf DatabaseType = DBType.MySQL Then
                MySQLCmd.CommandText = "Select Sum(SQtyOut1) AS SSQtyOut1, Sum(SQtyOut2) AS SSQtyOut2, Sum(SSumIn2) AS SSSumIn2, Sum(SSumOut) AS SSSumOut, Sum(SSolRet) AS SSSolRet From (SELECT " & STable & " FROM Stock_F_G INNER JOIN Stock_A ON Stock_F_G.G_NumCode = Stock_A.Number" & SWhere & SGroupBy & ") AS STable"
                MyDR = MySQLCmd.ExecuteReader()
                MyDR.Read()

                SQtyOut.Text = "كمية المبيع : " & Math.Round(MyDR("SSQtyOut1"), Users_Digits)
                SSumOut.Text = "قيمة المبيع : " & Math.Round(MyDR("SSSumOut"), Users_Digits)
                SSumCost.Text = "كلفة المبيع : " & Math.Round(MyDR("SSSumIn2"), Users_Digits)
                SSolRet.Text = "قيمة الربح : " & Math.Round(MyDR("SSSolRet"), Users_Digits)
                If Math.Round(MyDR("SSQtyOut2"), Users_Digits) <> 0 Then SQtyOut.Text = SQtyOut.Text & " / " & Math.Round(MyDR("SSQtyOut2"), Users_Digits)

                MyDR.Close()
            End If
        End If

        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' This runs for every formatted cell and resets the grid-wide colours each time: violet rows
    ''' alternating with white.
    ''' </summary>
    Private Sub DG_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        DG.DefaultCellStyle.BackColor = Color.Violet
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub

    ''' <summary>
    ''' Each permitted transaction type is added checked to both lists. A type the user may not see
    ''' goes only into List2, unchecked, so Reading_Record excludes it on every refresh. Setting
    ''' SelectedIndex here does not trigger a query during Load, because Is_SP is still False.
    ''' </summary>
    Private Sub Add_List1()
        On Error Resume Next

        List1.Items.Clear()
        List2.Items.Clear()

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

        ' This entry is gated by Users_EmpChk, while the others use Users_CheckL.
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

        List1.SelectedIndex = 0
        List2.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Escape closes the form and F5 reruns the query.
    ''' </summary>
    Private Sub FrmBAA64_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        ElseIf e.KeyCode = Keys.F5 Then
            Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' The order matters. Dates, lists and combos are filled while Is_SP is False, so their change
    ''' events skip Flex_Ref. Is_SP is set True only just before the single initial refresh.
    ''' </summary>
    Private Sub FrmBAA64_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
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
        Flex_Ref()
    End Sub

    ''' <summary>
    ''' Clears the three tables' rows when the form closes.
    ''' </summary>
    Private Sub FrmBAA64_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        DT1.Clear()
        DT2.Clear()
        DT3.Clear()
    End Sub

    Private Sub P01_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P01.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Opens FrmANA6 for the current row. It passes the value of the last column, G_NumCode,
    ''' through the shared T_NumRec and resets the shared flags that form reads. Right 10 chooses a
    ''' modeless window over a modal one.
    ''' </summary>
    Private Sub P04_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P04.Click
        On Error Resume Next
        If DG.RowCount = 0 Then Exit Sub

        Dim NewF As New FrmANA6
        DG.Focus()
        Is_Save(3) = False
        New_Edit(3) = P04.Enabled
        GSearch(1) = ""
        T_NumRec = Val(DG.Item(DG.ColumnCount - 1, DG.CurrentRow.Index).Value)

        If Users_Check(10) Then NewF.Show(Me) Else NewF.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' Header carries the date range and Footer carries the four total texts. Both are set before
    ''' the grid is printed.
    ''' </summary>
    Private Sub P06_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P06.Click
        Header = "كشف والزبائن والمواد - خلال الفترة من " & FDate.Value & " ولغاية " & TDate.Value
        Footer = SQtyOut.Text & "    " & SSumOut.Text & "    " & SSumCost.Text & "    " & SSolRet.Text
        ClassPrinterA.Print_DataGridView(DG)
    End Sub

    ''' <summary>
    ''' Reloads the date range, then refreshes.
    ''' </summary>
    Private Sub P07_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P07.Click
        Get_Dates(FDate.Value, TDate.Value, "Stock_F")
        Flex_Ref()
    End Sub

    ''' <summary>
    ''' Opens FrmANA2 for the current row's NumCode from hidden column 0. Val turns blank or
    ''' non-numeric text into 0, and a 0 stops without opening.
    ''' </summary>
    Private Sub P08_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P08.Click
        On Error Resume Next
        If DG.RowCount = 0 Then Exit Sub

        Dim NewF As New FrmANA2
        New_Edit(1) = P08.Enabled
        GSearch(2) = ""
        tCodeR = ""
        DG.Focus()
        Is_Save(1) = False
        T_NumRec = Val(DG.Item(0, DG.CurrentRow.Index).Value)
        If T_NumRec = 0 Then Exit Sub
        If Users_Check(10) Then NewF.Show(Me) Else NewF.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' Hands the grid itself to the Excel export dialog.
    ''' </summary>
    Private Sub P09_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P09.Click
        ExpExcelA.DG = DG
        ExpExcelA.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' Rebuilds the report data from STable, SWhere and SGroupBy as left by the last Flex_Ref.
    ''' Filter edits made since the last refresh are therefore not included.
    ''' </summary>
    Private Sub P10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P10.Click
        Dim DS = New DataSet()
        Read_To_DataSet("SELECT " & STable & " FROM Stock_F_G INNER JOIN Stock_A ON Stock_F_G.G_NumCode = Stock_A.Number" & SWhere & SGroupBy & " Order By Stock_F_G.Code, Stock_F_G.SGroup, [G_Code]", "FrmIA63", DS)
        ClassReportA.Print_Crystal(DS, 81, True) : DS.Clear()
    End Sub

    ''' <summary>
    ''' Passes the current row's column 1 value (Stock_F_G.Code) to FrmIAA2 through tCode.
    ''' </summary>
    Private Sub P11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P11.Click
        On Error Resume Next
        If DG.RowCount > 0 Then
            Dim NewF As New FrmIAA2
            DG.Focus()
            tCode = DG.Item(1, DG.CurrentRow.Index).Value
            If Users_Check(10) Then NewF.Show(Me) Else NewF.ShowDialog(Me)
        End If
    End Sub

    ''' <summary>
    ''' This toggle changes the grouping, so it refreshes immediately and is not gated by Is_SP.
    ''' </summary>
    Private Sub Label5_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label5.CheckedChanged
        Flex_Ref()
    End Sub

    ''' <summary>
    ''' One handler serves all three options, so every CheckedChanged of any of them, including a
    ''' button becoming unchecked, runs a refresh.
    ''' </summary>
    Private Sub Option1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Option3.CheckedChanged, Option2.CheckedChanged, Option1.CheckedChanged
        Flex_Ref()
    End Sub

    ''' <summary>
    ''' Runs only after Load, when Is_SP has been set True.
    ''' </summary>
    Private Sub List1_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles List1.SelectedValueChanged
        If Is_SP Then Flex_Ref()
    End Sub

    ''' <summary>
    ''' The combo filters share one handler and refresh only after Load.
    ''' </summary>
    Private Sub SalesMan_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SalesMan.SelectedIndexChanged, SStock.SelectedIndexChanged, SColor.SelectedIndexChanged, Mensure.SelectedIndexChanged, SGroup.SelectedIndexChanged, Pay.SelectedIndexChanged
        If Is_SP Then Flex_Ref()
    End Sub

    ''' <summary>
    ''' Typed text filters have no change handler. They take effect on Enter here, on F5, or through
    ''' any other refresh.
    ''' </summary>
    Private Sub SName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SCode.KeyDown, NumInv.KeyDown, SalesMan.KeyDown, SStock.KeyDown, SColor.KeyDown, Mensure.KeyDown, SGroup.KeyDown, FDate.KeyDown, TDate.KeyDown, CCode.KeyDown, Pay.KeyDown
        If e.KeyCode = Keys.Enter Then Flex_Ref()
    End Sub

    ''' <summary>
    ''' F4, with right 11, opens the FrmALA2 lookup seeded with the current text through tCode. On
    ''' OK or Yes it copies column 1 of that form's current row. DialogResult OK and Yes have the
    ''' same numeric values as MsgBoxResult Ok and Yes, 1 and 6. Enter refreshes.
    ''' </summary>
    Private Sub F_Code_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles F_Code.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.F4 And Users_EmpChk(11) Then
            Dim NewF As New FrmALA2

            tCode = F_Code.Text : tName = ""
            Dim X As Integer = NewF.ShowDialog(Me)

            If X = MsgBoxResult.Ok Or X = MsgBoxResult.Yes Then
                F_Code.Text = NewF.DG.Item(1, NewF.DG.CurrentRow.Index).Value
            End If
        ElseIf e.KeyCode = Keys.Enter Then
            Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' Same lookup as F_Code, but it fills the upper bound of the code range.
    ''' </summary>
    Private Sub T_Code_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles T_Code.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.F4 And Users_EmpChk(11) Then
            Dim NewF As New FrmALA2

            tCode = T_Code.Text : tName = ""
            Dim X As Integer = NewF.ShowDialog(Me)

            If X = MsgBoxResult.Ok Or X = MsgBoxResult.Yes Then
                T_Code.Text = NewF.DG.Item(1, NewF.DG.CurrentRow.Index).Value
            End If
        ElseIf e.KeyCode = Keys.Enter Then
            Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' Enter opens the same record form as P08. SuppressKeyPress stops the grid from also moving to
    ''' the next row.
    ''' </summary>
    Private Sub DG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        If e.KeyCode = Keys.Enter And DG.RowCount > 0 Then
            Dim NewF As New FrmANA2
            e.SuppressKeyPress = True
            GSearch(2) = ""
            Is_Save(1) = False
            New_Edit(1) = P08.Enabled
            tCodeR = ""
            T_NumRec = Val(DG.Item(0, DG.CurrentRow.Index).Value)
            If T_NumRec = 0 Then Exit Sub
            If Users_Check(10) Then NewF.Show(Me) Else NewF.ShowDialog(Me)
        End If
    End Sub

    ''' <summary>
    ''' A double-click behaves like Enter on the grid and opens the NumCode of the current row.
    ''' </summary>
    Private Sub DG_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG.CellDoubleClick
        If DG.RowCount > 0 Then
            Dim NewF As New FrmANA2
            GSearch(2) = ""
            Is_Save(1) = False
            New_Edit(1) = P08.Enabled
            tCodeR = ""
            T_NumRec = Val(DG.Item(0, DG.CurrentRow.Index).Value)
            If T_NumRec = 0 Then Exit Sub
            If Users_Check(10) Then NewF.Show(Me) Else NewF.ShowDialog(Me)
        End If
    End Sub

    ''' <summary>
    ''' Also raises the form's own MouseDown. With Shift held, List1 is replaced by what
    ''' Change_CheckedListBox returns for it.
    ''' </summary>
    Private Sub List1_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles List1.MouseDown
        MyBase.OnMouseDown(e)
        If e.Button = Windows.Forms.MouseButtons.Left Then     'زر اليسار
            If (Control.ModifierKeys And Keys.Shift) Then
                List1 = Change_CheckedListBox(List1)
            End If
        End If
    End Sub
End Class
