' Builds a grouped sales-by-item-and-customer report over Stock_F_G joined to Stock_A, for SQL
' Server, Access or MySQL depending on DatabaseType, and shows it in the grid DG with totals in
' four summary labels. Reading_Record turns the filter controls into a WHERE clause. Flex_Ref then
' assembles the matching SELECT and GROUP BY text from the grouping options and permission checks,
' runs it, and labels and sizes the columns by walking a running index. The text fields STable,
' SWhere, SGroupBy and S1 are shared state left by the last refresh, and the report and
' item-lookup buttons read them afterwards. Most filter controls refresh on change or Enter, and
' Is_SP stops combo-box changes from refreshing while Load is still filling them.
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient

Public Class FrmBAA63
    ''' <summary>
    ''' Xi holds the width change applied in the resize handler; YY is the running column index used
    ''' while labelling and sizing grid columns.
    ''' </summary>
    Dim Xi, YY As Integer
    ''' <summary>
    ''' One table per grouping option (Option1, Option2, anything else), so each layout loads into
    ''' its own DataTable; Flex_Ref clears all three before every query.
    ''' </summary>
    Dim DT1 As New DataTable
    Dim DT2 As New DataTable
    Dim DT3 As New DataTable
    ''' <summary>
    ''' Is_SP is False during Load while combo boxes are filled, which keeps their change handlers
    ''' from refreshing; Reading_Record also adds a G_NumCode = 0 filter whenever it is False.
    ''' </summary>
    Dim Ok As Boolean = False, Is_SP As Boolean = False

    Dim SWhere As String
    ''' <summary>
    ''' These clause fragments persist after Flex_Ref returns and are reused by P10 and P11, so they
    ''' describe the last refresh, not the current control values.
    ''' </summary>
    Dim STable, S3, S4, S1, S2, SGroupBy As String
    Dim Type1, Type2, SumIn2, SumOut, SolRet As String
    Dim QtyOut1, QtyOut2 As String

    ''' <summary>
    ''' Builds the WHERE clause into SS (ByRef; Flex_Ref passes SWhere), starting from the date
    ''' range and appending ANDed filters. Under On Error Resume Next a failing step is skipped and
    ''' the clause built so far is kept.
    ''' </summary>
    Private Sub Reading_Record(ByRef SS As String)
        On Error Resume Next

        ' Access needs # delimiters around dates; the other two engines take quoted strings, all
        ' formatted with R_Date.
        If DatabaseType = DBType.SqlServer Then
            SS = " Where [Date] Between '" & Format(FDate.Value, R_Date) & "' And '" & Format(TDate.Value, R_Date) & "'"
        ElseIf DatabaseType = DBType.Access Then
            SS = " Where [Date] Between #" & Format(FDate.Value, R_Date) & "# And #" & Format(TDate.Value, R_Date) & "#"
        ElseIf DatabaseType = DBType.MySQL Then
            SS = " Where [Date] Between '" & Format(FDate.Value, R_Date) & "' And '" & Format(TDate.Value, R_Date) & "'"
        End If

        ' Every unchecked invoice kind in either list is excluded by NoInv; a kind unchecked in
        ' both lists just adds the same condition twice, which changes nothing.
        For I As Integer = 0 To List1.Items.Count - 1
            If List1.GetItemChecked(I) = False Then
                SS = SS & " And [NoInv] <> '" & List1.Items(I) & "'"
            End If
        Next I
        For I As Integer = 0 To List2.Items.Count - 1
            If List2.GetItemChecked(I) = False Then
                SS = SS & " And [NoInv] <> '" & List2.Items(I) & "'"
            End If
        Next I

        ' Text filters use Like '%...%', so an empty box matches every row, and the invoice-number
        ' box is matched against NumInv or NumOrder. Only CodeInv 0, 2 or 8 are kept, and one
        ' fixed NoInv value is always excluded.
        SS = SS & " And Stock_F_G.Name Like '%" & Sql_Text(SCode.Text) & _
            "%' And G_Name Like '%" & Sql_Text(CCode.Text) & _
            "%' And Stock_F_G.SalesMan Like '%" & Sql_Text(SalesMan.Text) & _
            "%' And ([NumInv] Like '%" & Sql_Text(NumInv.Text) & _
            "%' Or [NumOrder] Like '%" & Sql_Text(NumInv.Text) & "%') And ([CodeInv] = 0 Or [CodeInv] = 2 Or [CodeInv] = 8) And [NoInv] <> 'إدخال'"

        ' Code range: only a lower bound, only an upper bound, or both. Example: F_Code "100" with
        ' T_Code empty gives G_Code >= '100'. Bounds are quoted, so the comparison is on text.
        If Trim(F_Code.Text) <> "" And Trim(T_Code.Text) = "" Then
            SS = SS & " And G_Code >= '" & Sql_Text(F_Code.Text) & "'"
        ElseIf Trim(F_Code.Text) = "" And Trim(T_Code.Text) <> "" Then
            SS = SS & " And G_Code <= '" & Sql_Text(T_Code.Text) & "'"
        ElseIf Trim(F_Code.Text) <> "" And Trim(T_Code.Text) <> "" Then
            SS = SS & " And G_Code >= '" & Sql_Text(F_Code.Text) & "' And G_Code <= '" & Sql_Text(T_Code.Text) & "'"
        End If

        ' Each Pay choice matches the stored Arabic word or its English counterpart ('Valid' /
        ' 'InValid'); any other Pay text adds no filter.
        If Pay.Text = "صالحة" Then
            SS = SS & " And ([Pay] = 'صالحة' Or [Pay] = 'Valid')"
        ElseIf Pay.Text = "تالفة" Then
            SS = SS & " And ([Pay] = 'تالفة' Or [Pay] = 'InValid')"
        End If


        ' When Users_Check(34) is False, rows flagged SP are hidden; SQL Server gets the value as
        ' the quoted string 'False', Access and MySQL as a boolean literal.
        If Users_Check(34) = False And DatabaseType = DBType.SqlServer Then
            SS = SS & " And Stock_F_G.SP = 'False'"
        ElseIf Users_Check(34) = False And DatabaseType <> DBType.SqlServer Then
            SS = SS & " And Stock_F_G.SP = False"
        End If
        ' Exact-match filters are added only when their combo box has text.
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


        ' For MySQL the finished clause goes through Replace_MySql, the same helper Flex_Ref
        ' applies to STable and SGroupBy.
        If DatabaseType = DBType.MySQL Then
            SS = Replace_MySql(SS)
        End If
    End Sub
    ''' <summary>
    ''' Escapes text for embedding inside single-quoted literals by turning each ' into ''. For
    ''' MySQL, backslashes are doubled first because MySQL treats backslash as an escape character
    ''' inside strings; doing it before the quote step leaves the added quotes untouched. A Nothing
    ''' input returns an empty string.
    ''' </summary>
    Private Function Sql_Text(ByVal S As String) As String
        If S Is Nothing Then Return ""
        If DatabaseType = DBType.MySQL Then
            S = S.Replace("\", "\\")
        End If
        Return S.Replace("'", "''")
    End Function
    ''' <summary>
    ''' Places the form at 20,20 and sizes it 40 pixels smaller than the main window's toolbar width
    ''' and height, which in turn raises SizeChanged and runs the layout handler.
    ''' </summary>
    Private Sub Auto_Size()
        On Error Resume Next
        Me.Top = 20
        Me.Left = 20
        Me.Width = FrmMain.ToolStrip1.Width - 40
        Me.Height = FrmMain.Height - 40
    End Sub
    ''' <summary>
    ''' Right-anchored layout: Xi is the change in GroupBox1's width, and each listed control is
    ''' moved right or widened by that amount. Example: widening the form by 100 widens GroupBox1 by
    ''' 100, so FDate.Left grows by 100 and SCode becomes 100 wider.
    ''' </summary>
    Private Sub FrmBAA63_SizeChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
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
        ' SGroup, SStock and Pay take F_Code's width and are placed a fixed 125 or 128 pixels from
        ' their labels instead of moving by Xi.
        SGroup.Width = F_Code.Width
        SGroup.Left = Label9.Left - 122 - 3
        SStock.Width = F_Code.Width
        Label8.Left = SStock.Left + 122 + 3
        Pay.Width = F_Code.Width
        Label5.Left = Label5.Left + Xi
        Pay.Left = Label5.Left - 122 - 6

        SubTotal.Width = SubTotal.Width + Xi
        ' The grid takes the height left after the toolbar, filter box and totals strip, minus a
        ' 62 pixel margin.
        DG.Height = Me.Height - ToolStrip1.Height - GroupBox1.Height - SubTotal.Height - 62


        ' The four total labels share the strip equally; the Double quotient is rounded to an
        ' Integer width, so 810 / 4 = 202.5 becomes 202.
        SQtyOut.Width = SubTotal.Width / 4
        SSumCost.Width = SubTotal.Width / 4
        SSumOut.Width = SubTotal.Width / 4
        SSolRet.Width = SubTotal.Width / 4
    End Sub
    ''' <summary>
    ''' Action buttons are enabled only when the grid has rows and the matching permission check
    ''' passes; the total labels' visibility depends only on their checks, not on row count.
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
    ''' Rebuilds SWhere, composes the column list, GROUP BY and aggregate expressions in the right
    ''' dialect, and loads the result into the DataTable for the current option. It then sets
    ''' headers, widths and totals. Under On Error Resume Next a failing step continues to the next
    ''' one, so the cursor is still reset at the end.
    ''' </summary>
    Private Sub Flex_Ref()
        On Error Resume Next

        Me.Cursor = Cursors.WaitCursor

        Reading_Record(SWhere)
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

        ' With Label5 checked, Pay is both selected and grouped, so an item splits into one row
        ' per Pay value; otherwise Max([Pay]) keeps one row per item and customer. Either way a
        ' Pay column sits at the same position.
        If Label5.Checked = True Then
            S3 = ", [Pay]"
            S4 = ", [Pay]"
        Else
            S3 = ", Max([Pay]) AS [Pay]"
            S4 = ""
        End If
        ' Option2 adds a Stock column (S1); Option3 adds Stock plus Mensure and Color (S2);
        ' Option1 adds neither. These flags later shift every column index.
        If Option2.Checked = True Then
            S1 = ", [Stock]"
        End If
        If Option3.Checked = True Then
            S1 = ", [Stock]"
            S2 = ", Stock_F_G.Mensure, Stock_F_G.Color"
        End If

        ' When Users_Check(11) is True, each quantity counts only rows whose Type equals the
        ' item's Type1 or Type2, and a unit column is blank when it does not match. Otherwise
        ' SQtyOut1 sums QtyOut, SQtyOut2 sums SerialOut, and both unit names are shown as stored.
        ' Only rows with QtyIn = 0 are counted.
        If Users_Check(11) = True Then
            If DatabaseType = DBType.SqlServer Or DatabaseType = DBType.MySQL Then

                Type1 = ", CASE WHEN Stock_A.Type1 = Stock_F_G.Type THEN Stock_A.Type1 ELSE '' END AS SType1"
                Type2 = ", CASE WHEN Stock_A.Type2 = Stock_F_G.Type THEN Stock_A.Type2 ELSE '' END AS SType2"

                QtyOut1 = ", Round(Sum(CASE WHEN Stock_A.Type1 = Stock_F_G.Type And Stock_F_G.QtyIn = 0 THEN Stock_F_G.QtyOut ELSE 0 END), " & Users_Digits & ") AS SQtyOut1"
                QtyOut2 = ", Round(Sum(CASE WHEN Stock_A.Type2 = Stock_F_G.Type And Stock_F_G.QtyIn = 0 THEN Stock_F_G.QtyOut ELSE 0 END), " & Users_Digits & ") AS SQtyOut2"

                ' Every non-aggregate select column must appear in GROUP BY, so the CASE
                ' expressions are repeated verbatim here; S4 is empty when Pay is aggregated by
                ' Max.
                SGroupBy = " Group By [G_NumCode]" & S1 & ", Stock_F_G.SGroup, [G_Code], [G_Name]" & S4 & S2 & ", CASE WHEN Stock_A.Type1 = Stock_F_G.Type THEN Stock_A.Type1 ELSE '' END, CASE WHEN Stock_A.Type2 = Stock_F_G.Type THEN Stock_A.Type2 ELSE '' END, Stock_F_G.Code, Stock_F_G.Name, [NameE], NumCode"
            ElseIf DatabaseType = DBType.Access Then

                ' Access has no CASE, so IIf expresses the same choices.
                Type1 = ", IIf(Stock_A.Type1 = Stock_F_G.Type, Stock_A.Type1, '') AS SType1"
                Type2 = ", IIf(Stock_A.Type2 = Stock_F_G.Type, Stock_A.Type2, '') AS SType2"

                QtyOut1 = ", Round(Sum(IIf(Stock_A.Type1 = Stock_F_G.Type And Stock_F_G.QtyIn = 0, Stock_F_G.QtyOut, 0)), " & Users_Digits & ") AS SQtyOut1"
                QtyOut2 = ", Round(Sum(IIf(Stock_A.Type2 = Stock_F_G.Type And Stock_F_G.QtyIn = 0, Stock_F_G.QtyOut, 0)), " & Users_Digits & ") AS SQtyOut2"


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

        ' Users_Check(33) picks multiplying or dividing each amount by SolM. Example with GG_Total
        ' 100, G_SolRet 30, SolM 2: multiplying gives SSumOut 200, SSumIn2 140, SSolRet 60;
        ' dividing gives 50, 35, 15. SSumOut and SSumIn2 count only QtyIn = 0 rows, while SSolRet
        ' counts all rows.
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


        ' This order fixes the grid indexes: 0 G_NumCode, optional Stock, SGroup, G_Code, G_Name,
        ' Pay, and optional Mensure and Color. Then come the two quantity/unit pairs, the three
        ' amounts, and Code, Name, NameE, NumCode. With Option1 that is 16 columns, 0 to 15.
        STable = "[G_NumCode]" & S1 & ", Stock_F_G.SGroup, [G_Code], [G_Name]" & S3 & S2 & QtyOut1 & Type1 & QtyOut2 & Type2 & SumOut & SumIn2 & SolRet & " , Stock_F_G.Code, Stock_F_G.Name, [NameE], NumCode"


        ' Cleared here so the Err.Number test after loading reports only errors raised while
        ' running the query.
        Err.Clear()
        If DatabaseType = DBType.SqlServer Then

            GSQLCmd = New SqlClient.SqlCommand("SELECT " & STable & " FROM Stock_F_G INNER JOIN Stock_A ON Stock_F_G.G_NumCode = Stock_A.Number" & SWhere & _
                                                SGroupBy & " Order By Stock_F_G.SGroup, [G_Code], Stock_F_G.Code", GSQLConnection)
            ' The same reader loads whichever DataTable matches the selected option, and that
            ' table becomes the grid source.
            If Option1.Checked = True Then
                GDR = GSQLCmd.ExecuteReader()
                DT1.Load(GDR)
                DG.DataSource = DT1
            ElseIf Option2.Checked = True Then
                GDR = GSQLCmd.ExecuteReader()
                DT2.Load(GDR)
                DG.DataSource = DT2
            Else
                GDR = GSQLCmd.ExecuteReader()
                DT3.Load(GDR)
                DG.DataSource = DT3
            End If
            GDR.Close()
            ' The error is shown but execution continues, so headers and totals are still
            ' attempted on whatever was loaded.
            If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Critical)
            S_Enabled()


        ElseIf DatabaseType = DBType.Access Then

            AccessCmd = New OleDbCommand("SELECT " & STable & " FROM Stock_F_G INNER JOIN Stock_A ON Stock_F_G.G_NumCode = Stock_A.Number" & SWhere & _
                                            SGroupBy & " Order By Stock_F_G.SGroup, [G_Code], Stock_F_G.Code", AccessConnection)
            If Option1.Checked = True Then
                AccessDR = AccessCmd.ExecuteReader()
                DT1.Load(AccessDR)
                DG.DataSource = DT1
            ElseIf Option2.Checked = True Then
                AccessDR = AccessCmd.ExecuteReader()
                DT2.Load(AccessDR)
                DG.DataSource = DT2
            Else
                AccessDR = AccessCmd.ExecuteReader()
                DT3.Load(AccessDR)
                DG.DataSource = DT3
            End If
            AccessDR.Close()
            If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Critical)
            S_Enabled()


        ElseIf DatabaseType = DBType.MySQL Then

            ' For MySQL, STable and SGroupBy are replaced in place, so the later totals query and
            ' P10 reuse the replaced text, and this Order By names G_Code without brackets.
            STable = Replace_MySql(STable)

            SGroupBy = Replace_MySql(SGroupBy)

            MySQLCmd = New MySqlCommand("SELECT " & STable & " FROM Stock_F_G INNER JOIN Stock_A ON Stock_F_G.G_NumCode = Stock_A.Number" & SWhere & _
                                        SGroupBy & " Order By Stock_F_G.SGroup, G_Code, Stock_F_G.Code", MySQLConnection)

            If Option1.Checked = True Then
                MyDR = MySQLCmd.ExecuteReader()
                DT1.Load(MyDR)
                DG.DataSource = DT1
            ElseIf Option2.Checked = True Then
                MyDR = MySQLCmd.ExecuteReader()
                DT2.Load(MyDR)
                DG.DataSource = DT2
            Else
                MyDR = MySQLCmd.ExecuteReader()
                DT3.Load(MyDR)
                DG.DataSource = DT3
            End If
            MyDR.Close()
            If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Critical)
            S_Enabled()
        End If

        ' Headers follow the select-list order starting after hidden column 0, and each optional
        ' block advances YY only when its fragment was added. Example: with Option2 the group
        ' header lands on column 2 instead of 1.
        If S1 <> "" Then
            YY = YY + 1
            DG.Columns(YY).HeaderText = "المستودع"
        End If
        YY = YY + 1
        DG.Columns(YY).HeaderText = "المجموعة"

        YY = YY + 1
        DG.Columns(YY).HeaderText = "رمز المادة"

        YY = YY + 1
        DG.Columns(YY).HeaderText = "إسم المادة"

        YY = YY + 1
        DG.Columns(YY).HeaderText = "حالة المادة"

        If S2 <> "" Then
            YY = YY + 1
            DG.Columns(YY).HeaderText = "القياس"

            YY = YY + 1
            DG.Columns(YY).HeaderText = "اللون"
        End If


        ' Two quantity/unit pairs (SQtyOut1/SType1, SQtyOut2/SType2) follow, then the three
        ' amounts in SSumOut, SSumIn2, SSolRet order, then the customer Code and Name.
        YY = YY + 1
        DG.Columns(YY).HeaderText = "كمية المبيع"

        YY = YY + 1
        DG.Columns(YY).HeaderText = "الوحدة"

        YY = YY + 1
        DG.Columns(YY).HeaderText = "كمية المبيع"

        YY = YY + 1
        DG.Columns(YY).HeaderText = "الوحدة"

        YY = YY + 1
        DG.Columns(YY).HeaderText = "قيمة المبيع"

        YY = YY + 1
        DG.Columns(YY).HeaderText = "كلفة المبيع"

        YY = YY + 1
        DG.Columns(YY).HeaderText = "ربح المادة"

        YY = YY + 1
        DG.Columns(YY).HeaderText = "رمز الزبون"

        YY = YY + 1
        DG.Columns(YY).HeaderText = "إسم الزبون"


        ' G_NumCode stays in the grid, hidden, because the edit handlers read the record number
        ' from column 0.
        DG.Columns(0).Visible = False

        ' Second pass over the same order to set widths; YY restarts at 0 so the indexes match the
        ' header pass.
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
        ' The Pay column is shown only when Label5 groups by Pay.
        DG.Columns(YY).Width = 55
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


        ' With Users_Check(9) False the second quantity/unit pair is hidden entirely.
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

        ' NameE and NumCode stay hidden; P08 reads NumCode from the last column.
        YY = YY + 1
        DG.Columns(YY).Visible = False

        YY = YY + 1
        DG.Columns(YY).Visible = False


        ' Totals are reset to zero first, so an empty result or a failed totals query leaves zeros
        ' showing.
        SQtyOut.Text = "كمية المبيع : 0"
        SSumOut.Text = "قيمة المبيع : 0"
        SSumCost.Text = "كلفة المبيع : 0"
        SSolRet.Text = "قيمة الربح : 0"

        ' Totals come from summing the same grouped query used as a derived table, so they add up
        ' the same rounded per-row values the grid shows. The Access form of the query omits the
        ' table alias.
        If DG.RowCount > 0 Then
            If DatabaseType = DBType.SqlServer Then

                GSQLCmd.CommandText = "Select Sum(SQtyOut1) AS SSQtyOut1, Sum(SQtyOut2) AS SSQtyOut2, Sum(SSumIn2) AS SSSumIn2, Sum(SSumOut) AS SSSumOut, Sum(SSolRet) AS SSSolRet From (SELECT " & STable & " FROM Stock_F_G INNER JOIN Stock_A ON Stock_F_G.G_NumCode = Stock_A.Number" & SWhere & _
                    SGroupBy & ") AS STable"

                GDR = GSQLCmd.ExecuteReader()
                GDR.Read()

                SQtyOut.Text = "كمية المبيع : " & Math.Round(GDR("SSQtyOut1"), Users_Digits)
                SSumOut.Text = "قيمة المبيع : " & Math.Round(GDR("SSSumOut"), Users_Digits)
                SSumCost.Text = "كلفة المبيع : " & Math.Round(GDR("SSSumIn2"), Users_Digits)
                SSolRet.Text = "قيمة الربح : " & Math.Round(GDR("SSSolRet"), Users_Digits)

                ' The second quantity is appended only when nonzero. Example: SQtyOut2 total 3
                ' makes the text end in "12 / 3"; otherwise only the first quantity shows.
                If Math.Round(GDR("SSQtyOut2"), Users_Digits) <> 0 Then
                    SQtyOut.Text = SQtyOut.Text & " / " & Math.Round(GDR("SSQtyOut2"), Users_Digits)
                End If

                GDR.Close()


            ElseIf DatabaseType = DBType.Access Then

                AccessCmd.CommandText = "Select Sum(SQtyOut1) AS SSQtyOut1, Sum(SQtyOut2) AS SSQtyOut2, Sum(SSumIn2) AS SSSumIn2, Sum(SSumOut) AS SSSumOut, Sum(SSolRet) AS SSSolRet From (SELECT " & STable & " FROM Stock_F_G INNER JOIN Stock_A ON Stock_F_G.G_NumCode = Stock_A.Number" & SWhere & _
                    SGroupBy & ")"

                AccessDR = AccessCmd.ExecuteReader()
                AccessDR.Read()

                SQtyOut.Text = "كمية المبيع : " & Math.Round(AccessDR("SSQtyOut1"), Users_Digits)
                SSumOut.Text = "قيمة المبيع : " & Math.Round(AccessDR("SSSumOut"), Users_Digits)
                SSumCost.Text = "كلفة المبيع : " & Math.Round(AccessDR("SSSumIn2"), Users_Digits)
                SSolRet.Text = "قيمة الربح : " & Math.Round(AccessDR("SSSolRet"), Users_Digits)

                If Math.Round(AccessDR("SSQtyOut2"), Users_Digits) <> 0 Then
                    SQtyOut.Text = SQtyOut.Text & " / " & Math.Round(AccessDR("SSQtyOut2"), Users_Digits)
                End If

                AccessDR.Close()

            ElseIf DatabaseType = DBType.MySQL Then

                MySQLCmd.CommandText = "Select Sum(SQtyOut1) AS SSQtyOut1, Sum(SQtyOut2) AS SSQtyOut2, Sum(SSumIn2) AS SSSumIn2, Sum(SSumOut) AS SSSumOut, Sum(SSolRet) AS SSSolRet From (SELECT " & STable & " FROM Stock_F_G INNER JOIN Stock_A ON Stock_F_G.G_NumCode = Stock_A.Number" & SWhere & _
                    SGroupBy & ") AS STable"


                MyDR = MySQLCmd.ExecuteReader()
                MyDR.Read()

                SQtyOut.Text = "كمية المبيع : " & Math.Round(MyDR("SSQtyOut1"), Users_Digits)
                SSumOut.Text = "قيمة المبيع : " & Math.Round(MyDR("SSSumOut"), Users_Digits)
                SSumCost.Text = "كلفة المبيع : " & Math.Round(MyDR("SSSumIn2"), Users_Digits)
                SSolRet.Text = "قيمة الربح : " & Math.Round(MyDR("SSSolRet"), Users_Digits)

                If Math.Round(MyDR("SSQtyOut2"), Users_Digits) <> 0 Then
                    SQtyOut.Text = SQtyOut.Text & " / " & Math.Round(MyDR("SSQtyOut2"), Users_Digits)
                End If

                MyDR.Close()

            End If
        End If
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Sets the grid-wide row and alternating-row colors each time a cell is formatted.
    ''' </summary>
    Private Sub DG_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        DG.DefaultCellStyle.BackColor = Color.Violet
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub
    ''' <summary>
    ''' Fills both invoice-kind lists. List1 gets only the kinds whose permission check passes, all
    ''' checked. List2 gets every kind, checked only when permitted, so an unpermitted kind is
    ''' unchecked there and Reading_Record excludes it.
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

        ' Selecting index 0 raises List1's SelectedValueChanged, but Is_SP is still False during
        ' Load, so no refresh runs. If List1 ends up empty, the error from index 0 is skipped by
        ' On Error Resume Next.
        List1.SelectedIndex = 0
        List2.SelectedIndex = 0
    End Sub
    ''' <summary>
    ''' Escape closes the form; F5 refreshes with the current filters.
    ''' </summary>
    Private Sub FrmBAA63_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
            Exit Sub
        ElseIf e.KeyCode = Keys.F5 Then
            Flex_Ref()
        End If
    End Sub
    ''' <summary>
    ''' Load order matters: Is_SP stays False while the dates, lists and combo boxes are filled, so
    ''' their change events skip Flex_Ref. Then it is set True and a single refresh runs with the
    ''' final filters.
    ''' </summary>
    Private Sub FrmBAA63_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Is_SP = False

        ' Get_Dates receives both pickers' values with the table name Stock_F.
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
    ''' Empties the three cached tables on close.
    ''' </summary>
    Private Sub FrmBAA63_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        DT1.Clear()
        DT2.Clear()
        DT3.Clear()
    End Sub
    Private Sub P01_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P01.Click
        Me.Close()
        Exit Sub
    End Sub
    ''' <summary>
    ''' Opens FrmANA6 for the selected row, passing the record number from hidden column 0 through
    ''' T_NumRec and the edit flag through New_Edit(3). Users_Check(10) chooses modeless Show over a
    ''' modal dialog.
    ''' </summary>
    Private Sub P04_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P04.Click
        On Error Resume Next
        If DG.RowCount = 0 Then
            Exit Sub
        End If
        Dim FrmANA6 As New FrmANA6

        DG.Focus()
        Is_Save(3) = False
        New_Edit(3) = P04.Enabled
        GSearch(1) = ""
        T_NumRec = Val(DG(0, DG.CurrentRow.Index).Value)
        If Users_Check(10) = True Then
            FrmANA6.Show(Me)
        Else
            FrmANA6.ShowDialog(Me)
        End If
    End Sub
    Private Sub P06_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P06.Click
        ' The print header carries the date range; the footer repeats the four total labels' text
        ' as last set by Flex_Ref.
        Header = "كشف المواد والزبائن - خلال الفترة من " & FDate.Value & " ولغاية " & TDate.Value
        Footer = SQtyOut.Text & "    " & SSumOut.Text & "    " & SSumCost.Text & "    " & SSolRet.Text
        Call ClassPrinterA.Print_DataGridView(DG)
    End Sub
    Private Sub P07_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P07.Click
        ' Re-reads the date range through Get_Dates, then refreshes.
        Get_Dates(FDate.Value, TDate.Value, "Stock_F")
        Flex_Ref()
    End Sub
    ''' <summary>
    ''' Opens FrmANA2 with the record number from the last column (NumCode); Val turns a zero or
    ''' non-numeric value into 0, which exits without opening.
    ''' </summary>
    Private Sub P08_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P08.Click
        On Error Resume Next
        If DG.RowCount = 0 Then
            Exit Sub
        End If
        Dim FrmANA2 As New FrmANA2

        New_Edit(1) = P08.Enabled
        GSearch(2) = ""
        tCodeR = ""
        DG.Focus()
        Is_Save(1) = False
        T_NumRec = Val(DG(DG.ColumnCount - 1, DG.CurrentRow.Index).Value)
        If T_NumRec = 0 Then
            Exit Sub
        End If

        If Users_Check(10) = True Then
            FrmANA2.Show(Me)
        Else
            FrmANA2.ShowDialog(Me)
        End If
    End Sub
    Private Sub P09_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P09.Click
        ' Hands the grid to ExpExcelA before showing it modally.
        ExpExcelA.DG = DG
        ExpExcelA.ShowDialog(Me)
    End Sub
    ''' <summary>
    ''' Reruns the last refresh's query text into a DataSet named FrmIA63 for the report, so it
    ''' reflects the filters as of the last Flex_Ref, not edits made since.
    ''' </summary>
    Private Sub P10_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P10.Click
        Dim MyDS As New DataSet
        Read_To_DataSet("SELECT " & STable & " FROM Stock_F_G INNER JOIN Stock_A ON Stock_F_G.G_NumCode = Stock_A.Number" & SWhere & _
                        SGroupBy & " Order By Stock_F_G.SGroup, [G_Code], Stock_F_G.Code", "FrmIA63", MyDS)

        ClassReportA.Print_Crystal(MyDS, 80, True)
        MyDS.Clear()
    End Sub
    ''' <summary>
    ''' Opens FrmBAA44 for the selected item, passing its group and code through tGroup and tCode
    ''' with color and mensure cleared. When a Stock column is present (S1 set), both values sit one
    ''' column further right.
    ''' </summary>
    Private Sub P11_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P11.Click
        On Error Resume Next

        If DG.RowCount > 0 Then

            Dim FrmBAA44 As New FrmBAA44

            DG.Focus()
            tColor = ""
            tMensure = ""

            If S1 = "" Then

                tCode = DG(2, DG.CurrentRow.Index).Value
                tGroup = DG(1, DG.CurrentRow.Index).Value

            Else

                tCode = DG(3, DG.CurrentRow.Index).Value
                tGroup = DG(2, DG.CurrentRow.Index).Value

            End If

            If Users_Check(10) = True Then
                FrmBAA44.Show(Me)
            Else
                FrmBAA44.ShowDialog(Me)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Pay grouping and the option buttons refresh immediately without the Is_SP guard. A radio
    ''' switch raises CheckedChanged on both the old and new button, so one switch can refresh
    ''' twice.
    ''' </summary>
    Private Sub Label5_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label5.CheckedChanged
        Flex_Ref()
    End Sub
    Private Sub Option1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Option1.CheckedChanged, Option2.CheckedChanged, Option3.CheckedChanged
        Flex_Ref()
    End Sub
    ''' <summary>
    ''' Refreshes only after Load has finished, when Is_SP is True.
    ''' </summary>
    Private Sub List1_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles List1.SelectedValueChanged
        If Is_SP Then
            Flex_Ref()
        End If
    End Sub
    Private Sub SalesMan_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SalesMan.SelectedIndexChanged, SColor.SelectedIndexChanged, SStock.SelectedIndexChanged, SGroup.SelectedIndexChanged, Mensure.SelectedIndexChanged, Pay.SelectedIndexChanged
        If Is_SP Then
            Flex_Ref()
        End If
    End Sub
    ''' <summary>
    ''' Text, combo and date filters apply when Enter is pressed.
    ''' </summary>
    Private Sub SName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SalesMan.KeyDown, SColor.KeyDown, SStock.KeyDown, SGroup.KeyDown, Mensure.KeyDown, NumInv.KeyDown, SCode.KeyDown, CCode.KeyDown, Pay.KeyDown, FDate.KeyDown, TDate.KeyDown
        If e.KeyCode = Keys.Enter Then
            Flex_Ref()
        End If
    End Sub
    ''' <summary>
    ''' F4, when Users_CheckL(11) passes, opens the FrmALA6 lookup seeded with the current code and
    ''' group; Enter refreshes instead.
    ''' </summary>
    Private Sub F_Code_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles F_Code.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.F4 And Users_CheckL(11) = True Then

            Dim FrmALA6 As New FrmALA6

            tCode = F_Code.Text
            tName = ""
            tGroup = SGroup.Text

            ' Both OK and Yes count as a selection.
            Dim HH As Integer = FrmALA6.ShowDialog(Me)

            ' The chosen code is taken from column 1 of the lookup grid.
            If HH = Windows.Forms.DialogResult.OK Or HH = Windows.Forms.DialogResult.Yes Then

                F_Code.Text = FrmALA6.DG(1, FrmALA6.DG.CurrentRow.Index).Value

            End If

        ElseIf e.KeyCode = Keys.Enter Then

            Flex_Ref()

        End If
    End Sub
    ''' <summary>
    ''' Same lookup as F_Code_KeyDown, filling the upper bound of the code range.
    ''' </summary>
    Private Sub T_Code_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles T_Code.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.F4 And Users_CheckL(11) = True Then

            Dim FrmALA6 As New FrmALA6

            tCode = T_Code.Text
            tName = ""
            tGroup = SGroup.Text

            Dim HH As Integer = FrmALA6.ShowDialog(Me)

            If HH = Windows.Forms.DialogResult.OK Or HH = Windows.Forms.DialogResult.Yes Then

                T_Code.Text = FrmALA6.DG(1, FrmALA6.DG.CurrentRow.Index).Value

            End If

        ElseIf e.KeyCode = Keys.Enter Then

            Flex_Ref()

        End If
    End Sub
    ''' <summary>
    ''' Enter opens FrmANA6 like P04; SuppressKeyPress stops the grid from also moving to the next
    ''' row.
    ''' </summary>
    Private Sub DG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        If e.KeyCode = Keys.Enter And DG.RowCount > 0 Then
            Dim FrmANA6 As New FrmANA6

            e.SuppressKeyPress = True
            GSearch(1) = ""
            New_Edit(3) = P04.Enabled
            Is_Save(3) = False
            T_NumRec = Val(DG(0, DG.CurrentRow.Index).Value)
            If Users_Check(10) = True Then
                FrmANA6.Show(Me)
            Else
                FrmANA6.ShowDialog(Me)
            End If
        End If
    End Sub
    ''' <summary>
    ''' A double-click opens the same FrmANA6 view for the current row.
    ''' </summary>
    Private Sub DG_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG.CellDoubleClick
        If DG.RowCount > 0 Then

            Dim FrmANA6 As New FrmANA6

            New_Edit(3) = P04.Enabled
            Is_Save(3) = False
            T_NumRec = Val(DG(0, DG.CurrentRow.Index).Value)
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
    ''' A Shift plus left click passes List1 through Change_CheckedListBox and stores the returned
    ''' list back in List1.
    ''' </summary>
    Private Sub List1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles List1.MouseDown
        MyBase.OnMouseDown(e)
        If e.Button = Windows.Forms.MouseButtons.Left Then
            If (Control.ModifierKeys And Keys.Shift) <> 0 Then
                List1 = Change_CheckedListBox(List1)
            End If
        End If
    End Sub
End Class
