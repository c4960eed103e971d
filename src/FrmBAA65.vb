' Builds and shows a grouped sales report from Stock_F_G joined to Stock_A for a date range, with
' filters, per-group totals, printing, export and drill-down to single records. Load fills the
' filter lists while Is_SP is False and then calls Flex_Ref. Flex_Ref calls Reading_Record for the
' WHERE text, assembles the SELECT and GROUP BY fragments into form fields, loads the grid, labels
' columns by position and runs a second query for the footer totals. P10 reuses those same fields
' later. Every query is written three ways, for SQL Server, Access and MySQL, chosen by
' DatabaseType.
Imports System.Data
Imports System.Data.SqlClient

Public Class FrmBAA65
    ''' <summary>
    ''' Xi holds the change in GroupBox1's width during a resize. YY is a moving column index used
    ''' when the grid's columns are labelled and sized.
    ''' </summary>
    Private Xi As Integer
    Private YY As Integer
    ''' <summary>
    ''' There is one table per grouping option (Option1, Option2, Option3), so switching options
    ''' loads into a different table, and each one is cleared before a refresh.
    ''' </summary>
    Dim DT1 As New DataTable
    Dim DT2 As New DataTable
    Dim DT3 As New DataTable
    Dim Ok As Boolean = False
    ''' <summary>
    ''' Is_SP stays False while Load fills the combo boxes, so the guarded change handlers do not
    ''' run a query for each item added. While it is False, Reading_Record also adds G_NumCode = 0.
    ''' </summary>
    Private Is_SP As Boolean = False


    ''' <summary>
    ''' SWhere, STable and SGroupBy keep the last query built by Flex_Ref. P10_Click runs them again
    ''' as they are, so a report shows the last refresh, not filter edits made since.
    ''' </summary>
    Dim SWhere As String
    Dim STable As String
    ''' <summary>
    ''' S3 and S4 hold the Pay column fragments for the select list and the group-by list. S1 adds
    ''' the Stock column, and S2 adds measure and color.
    ''' </summary>
    Dim S3 As String
    Dim S4 As String
    Dim S1 As String
    Dim S2 As String
    Dim SGroupBy As String
    Dim Type1 As String
    Dim Type2 As String
    Dim SumIn2 As String
    Dim SumOut As String
    Dim SolRet As String
    Dim QtyOut1 As String
    Dim QtyOut2 As String
    ''' <summary>
    ''' Doubles single quotes so typed text stays inside a quoted SQL literal. For MySQL it also
    ''' doubles backslashes, because MySQL treats a backslash as an escape in string literals.
    ''' </summary>
    Private Function Sql_Text(ByVal S As String) As String
        S = Replace(S, "'", "''")
        If DatabaseType = DBType.MySQL Then S = Replace(S, "\", "\\")
        Return S
    End Function
    ''' <summary>
    ''' Writes the full WHERE clause into SS from the form's filter controls. With On Error Resume
    ''' Next, a failing step is skipped, and SS keeps whatever was built up to that point.
    ''' </summary>
    Private Sub Reading_Record(ByRef SS As String)
        On Error Resume Next
        Dim I As Integer, S As Integer
        If DatabaseType = DBType.SqlServer Then
            ' Access needs date literals wrapped in #, while SQL Server and MySQL take quoted
            ' strings. All three use the R_Date format.
            SS = " Where [Date] Between '" & Format(FDate.Value, R_Date) & "' And '" & Format(TDate.Value, R_Date) & "'"
        ElseIf DatabaseType = DBType.Access Then
            SS = " Where [Date] Between #" & Format(FDate.Value, R_Date) & "# And #" & Format(TDate.Value, R_Date) & "#"
        ElseIf DatabaseType = DBType.MySQL Then
            SS = " Where [Date] Between '" & Format(FDate.Value, R_Date) & "' And '" & Format(TDate.Value, R_Date) & "'"
        End If
        ' Each unchecked entry in List1 or List2 removes that document type through NoInv. An
        ' entry unchecked in either list is excluded. List item text goes into the SQL without
        ' Sql_Text.
        For I = 0 To List1.Items.Count - 1
            If Not List1.GetItemChecked(I) Then
                SS = SS & " And [NoInv] <> '" & List1.Items(I) & "'"
            End If
        Next
        For S = 0 To List2.Items.Count - 1
            If Not List2.GetItemChecked(S) Then
                SS = SS & " And [NoInv] <> '" & List2.Items(S) & "'"
            End If
        Next
        ' Empty text boxes give Like '%%', which matches any non-null value, so a blank filter
        ' adds no restriction. NumInv is matched against both NumInv and NumOrder. Only CodeInv
        ' values 0, 2 and 8 are kept.
        SS = SS & " And Stock_F_G.Name Like '%" & Sql_Text(SCode.Text) & _
        "%' And G_Name Like '%" & Sql_Text(CCode.Text) & _
        "%' And Stock_F_G.SalesMan Like '%" & Sql_Text(SalesMan.Text) & _
        "%' And ([NumInv] Like '%" & Sql_Text(NumInv.Text) & _
        "%' Or [NumOrder] Like '%" & Sql_Text(NumInv.Text) & "%') And ([CodeInv] = 0 Or [CodeInv] = 2 Or [CodeInv] = 8) And [NoInv] <> 'إدخال'"
        ' The code range is open at whichever end is blank. For example, F_Code "100" with T_Code
        ' blank gives G_Code >= '100', and both blank adds nothing.
        If Trim(F_Code.Text) <> "" And Trim(T_Code.Text) = "" Then
            SS = SS & " And G_Code >= '" & Sql_Text(F_Code.Text) & "'"
        ElseIf Trim(F_Code.Text) = "" And Trim(T_Code.Text) <> "" Then
            SS = SS & " And G_Code <= '" & Sql_Text(T_Code.Text) & "'"
        ElseIf Trim(F_Code.Text) <> "" And Trim(T_Code.Text) <> "" Then
            SS = SS & " And G_Code >= '" & Sql_Text(F_Code.Text) & "' And G_Code <= '" & Sql_Text(T_Code.Text) & "'"
        End If
        ' Each Pay choice matches both the Arabic value and its English pair ('Valid' or
        ' 'InValid'). Any other Pay text adds no Pay filter.
        If Pay.Text = "صالحة" Then
            SS = SS & " And ([Pay] = 'صالحة' Or [Pay] = 'Valid')"
        ElseIf Pay.Text = "تالفة" Then
            SS = SS & " And ([Pay] = 'تالفة' Or [Pay] = 'InValid')"
        End If
        ' Without permission 34, SP rows are hidden. SQL Server compares its column to the string
        ' 'False', while Access and MySQL use the bare boolean False.
        If Not Users_Check(34) And DatabaseType = DBType.SqlServer Then
            SS = SS & " And Stock_F_G.SP = 'False'"
        ElseIf Not Users_Check(34) And Not DatabaseType = DBType.SqlServer Then
            SS = SS & " And Stock_F_G.SP = False"
        End If
        If Not SGroup.Text = "" Then
            SS = SS & " And Stock_F_G.SGroup = '" & Sql_Text(SGroup.Text) & "'"
        End If
        If Not SColor.Text = "" Then
            SS = SS & " And Stock_F_G.Color = '" & Sql_Text(SColor.Text) & "'"
        End If
        If Not Mensure.Text = "" Then
            SS = SS & " And Stock_F_G.Mensure = '" & Sql_Text(Mensure.Text) & "'"
        End If
        If Not SStock.Text = "" Then
            SS = SS & " And [Stock] = '" & Sql_Text(SStock.Text) & "'"
        End If
        If Not Is_SP Then
            SS = SS & " And [G_NumCode] = 0"
        End If
        ' For MySQL the finished clause is passed through Replace_MySql before use.
        If DatabaseType = DBType.MySQL Then
            SS = Replace_MySql(SS)
        End If
    End Sub
    ''' <summary>
    ''' Places the form near the top-left of the main window and sizes it from the main toolstrip's
    ''' width and the main form's height. Errors are ignored.
    ''' </summary>
    Private Sub Auto_Size()
        On Error Resume Next
        Me.Top = 20 : Me.Left = 20
        Me.Width = FrmMain.ToolStrip1.Width - 40 : Me.Height = FrmMain.Height - 40
    End Sub
    ''' <summary>
    ''' Measures how much GroupBox1 grew when it is stretched to the form width, then moves the
    ''' labels and inputs by that amount and widens the grid and text boxes. For example, if
    ''' GroupBox1 goes from 960 to 1060, Xi is 100, DG grows by 100 and Label3 moves 100 to the
    ''' right.
    ''' </summary>
    Private Sub FrmBAA65_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.SizeChanged
        On Error Resume Next
        Xi = GroupBox1.Width
        GroupBox1.Width = Me.Width - 40
        Xi = GroupBox1.Width - Xi
        DG.Width = DG.Width + Xi : Label3.Left = Label3.Left + Xi
        FDate.Left = FDate.Left + Xi : Label4.Left = Label4.Left + Xi
        TDate.Left = TDate.Left + Xi : Label2.Left = Label2.Left + Xi
        SalesMan.Left = SalesMan.Left + Xi : Label6.Left = Label6.Left + Xi
        NumInv.Left = NumInv.Left + Xi : Label1.Left = Label1.Left + Xi
        SCode.Width = SCode.Width + Xi : Label11.Left = Label11.Left + Xi
        CCode.Width = CCode.Width + Xi : Label9.Left = Label9.Left + Xi
        ' SGroup, SStock and Pay are given F_Code's width, and each is placed 122 plus a small gap
        ' away from its label rather than shifted by Xi.
        SGroup.Width = F_Code.Width : SGroup.Left = Label9.Left - 122 - 3
        SStock.Width = F_Code.Width : Label8.Left = SStock.Left + 122 + 3
        Pay.Width = F_Code.Width : Label5.Left = Label5.Left + Xi : Pay.Left = Label5.Left - 122 - 6
        SubTotal.Width = SubTotal.Width + Xi
        ' The grid fills the height left after the toolstrip, the filter box and the subtotal
        ' strip, less a 62-pixel margin.
        DG.Height = Me.Height - ToolStrip1.Height - GroupBox1.Height - SubTotal.Height - 62
        ' The four total labels each take a quarter of the subtotal strip's width.
        SQtyOut.Width = SubTotal.Width / 4
        SSumCost.Width = SubTotal.Width / 4
        SSumOut.Width = SubTotal.Width / 4
        SSolRet.Width = SubTotal.Width / 4
    End Sub
    ''' <summary>
    ''' Enables print, export, report and drill-down buttons only when the grid has rows and the
    ''' user holds the matching permission. The visibility of each total label follows its own
    ''' permission, whether or not there are rows.
    ''' </summary>
    Private Sub S_Enabled()
        On Error Resume Next
        If DG.RowCount > 0 Then
            P08.Enabled = Users_EmpChk(12)
            P06.Enabled = Users_CheckL(166)
            P09.Enabled = Users_CheckL(166) : P10.Enabled = Users_CheckL(166)
            P11.Enabled = Users_CheckL(161)
        Else
            P06.Enabled = False
            P08.Enabled = False : P09.Enabled = False : P10.Enabled = False
            P11.Enabled = False
        End If
        SQtyOut.Visible = Users_CheckL(16)
        SSumCost.Visible = Users_CheckL(17)
        SSumOut.Visible = Users_CheckL(18)
        SSolRet.Visible = Users_CheckL(0)
    End Sub
    ''' <summary>
    ''' Rebuilds the whole report. The grid is unbound and all three tables are cleared first, so
    ''' stale rows or columns cannot remain.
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
        YY = -1
        ' When Label5 is checked, Pay is both selected and grouped on, so each Pay value gets its
        ' own row. Otherwise Max([Pay]) folds the Pay values into one row per group.
        If Label5.Checked Then
            S3 = ", [Pay]" : S4 = ", [Pay]"
        Else
            S3 = ", Max([Pay]) AS [Pay]" : S4 = ""
        End If
        ' Option1 leaves S1 and S2 empty, grouping by group only. Option2 adds Stock. Option3 adds
        ' Stock, Mensure and Color.
        If Option2.Checked Then
            S1 = "[Stock], "
        End If
        If Option3.Checked Then
            S1 = "[Stock], "
            S2 = ", Stock_F_G.Mensure, Stock_F_G.Color"
        End If
        ' With permission 11, a unit type is shown, and its quantity summed, only on rows whose
        ' Stock_F_G.Type matches Stock_A.Type1 or Type2. The same CASE or IIf expressions must be
        ' repeated in GROUP BY because the database cannot group by a select alias. Without
        ' permission 11, both types are shown as they are, QtyOut1 sums QtyOut and QtyOut2 sums
        ' SerialOut. QtyIn = 0 limits the quantities to outgoing rows.
        If Users_Check(11) Then
            If DatabaseType = DBType.SqlServer Or DatabaseType = DBType.MySQL Then
                Type1 = ", CASE WHEN Stock_A.Type1 = Stock_F_G.Type THEN Stock_A.Type1 ELSE '' END AS SType1"
                Type2 = ", CASE WHEN Stock_A.Type2 = Stock_F_G.Type THEN Stock_A.Type2 ELSE '' END AS SType2"
                QtyOut1 = ", Round(Sum(CASE WHEN Stock_A.Type1 = Stock_F_G.Type And Stock_F_G.QtyIn = 0 THEN Stock_F_G.QtyOut ELSE 0 END), " & Users_Digits & ") AS SQtyOut1"
                QtyOut2 = ", Round(Sum(CASE WHEN Stock_A.Type2 = Stock_F_G.Type And Stock_F_G.QtyIn = 0 THEN Stock_F_G.QtyOut ELSE 0 END), " & Users_Digits & ") AS SQtyOut2"
                SGroupBy = " Group By " & S1 & "Stock_F_G.SGroup" & S4 & S2 & _
                ", CASE WHEN Stock_A.Type1 = Stock_F_G.Type THEN Stock_A.Type1 ELSE '' END, CASE WHEN Stock_A.Type2 = Stock_F_G.Type THEN Stock_A.Type2 ELSE '' END, Stock_F_G.Code, Stock_F_G.Name, NumCode"
            ElseIf DatabaseType = DBType.Access Then
                Type1 = ", IIf(Stock_A.Type1 = Stock_F_G.Type, Stock_A.Type1, '') AS SType1"
                Type2 = ", IIf(Stock_A.Type2 = Stock_F_G.Type, Stock_A.Type2, '') AS SType2"
                QtyOut1 = ", Round(Sum(IIf(Stock_A.Type1 = Stock_F_G.Type And Stock_F_G.QtyIn = 0, Stock_F_G.QtyOut, 0)), " & Users_Digits & ") AS SQtyOut1"
                QtyOut2 = ", Round(Sum(IIf(Stock_A.Type2 = Stock_F_G.Type And Stock_F_G.QtyIn = 0, Stock_F_G.QtyOut, 0)), " & Users_Digits & ") AS SQtyOut2"
                SGroupBy = " Group By " & S1 & "Stock_F_G.SGroup" & S4 & S2 & _
                ", IIf(Stock_A.Type1 = Stock_F_G.Type, Stock_A.Type1, ''), IIf(Stock_A.Type2 = Stock_F_G.Type, Stock_A.Type2, ''), Stock_F_G.Code, Stock_F_G.Name, NumCode"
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
            SGroupBy = " Group By " & S1 & "Stock_F_G.SGroup" & S4 & S2 & _
            ", Stock_A.Type1, Stock_A.Type2, Stock_F_G.Code, Stock_F_G.Name, NumCode"
        End If
        ' Permission 33 chooses whether values are multiplied or divided by SolM. SSumIn2 is
        ' GG_Total minus G_SolRet and SSolRet is G_SolRet. For example, with GG_Total 150,
        ' G_SolRet 30 and SolM 1, a row adds 150 to SSumOut, 120 to SSumIn2 and 30 to SSolRet.
        ' SSolRet is not limited to QtyIn = 0.
        If DatabaseType = DBType.SqlServer Or DatabaseType = DBType.MySQL Then
            If Users_Check(33) Then
                SumOut = ", Round(Sum(CASE WHEN Stock_F_G.QtyIn = 0 THEN GG_Total * Stock_F_G.SolM ELSE 0 END), " & Users_Digits & ") AS SSumOut" : _
                SumIn2 = ", Round(Sum(CASE WHEN Stock_F_G.QtyIn = 0 THEN (GG_Total - G_SolRet) * Stock_F_G.SolM ELSE 0 END), " & Users_Digits & ") AS SSumIn2" : _
                SolRet = ", Round(Sum(G_SolRet * Stock_F_G.SolM), " & Users_Digits & ") AS SSolRet"
            Else
                SumOut = ", Round(Sum(CASE WHEN Stock_F_G.QtyIn = 0 THEN GG_Total / Stock_F_G.SolM ELSE 0 END), " & Users_Digits & ") AS SSumOut" : _
                SumIn2 = ", Round(Sum(CASE WHEN Stock_F_G.QtyIn = 0 THEN (GG_Total - G_SolRet) / Stock_F_G.SolM ELSE 0 END), " & Users_Digits & ") AS SSumIn2" : _
                SolRet = ", Round(Sum(G_SolRet / Stock_F_G.SolM), " & Users_Digits & ") AS SSolRet"
            End If
        ElseIf DatabaseType = DBType.Access Then
            If Users_Check(33) Then
                SumOut = ", Round(Sum(IIf(Stock_F_G.QtyIn = 0, GG_Total * Stock_F_G.SolM, 0)), " & Users_Digits & ") AS SSumOut" : _
                SumIn2 = ", Round(Sum(IIf(Stock_F_G.QtyIn = 0, (GG_Total - G_SolRet) * Stock_F_G.SolM, 0)), " & Users_Digits & ") AS SSumIn2" : _
                SolRet = ", Round(Sum(G_SolRet * Stock_F_G.SolM), " & Users_Digits & ") AS SSolRet"
            Else
                SumOut = ", Round(Sum(IIf(Stock_F_G.QtyIn = 0, GG_Total / Stock_F_G.SolM, 0)), " & Users_Digits & ") AS SSumOut" : _
                SumIn2 = ", Round(Sum(IIf(Stock_F_G.QtyIn = 0, (GG_Total - G_SolRet) / Stock_F_G.SolM, 0)), " & Users_Digits & ") AS SSumIn2" : _
                SolRet = ", Round(Sum(G_SolRet / Stock_F_G.SolM), " & Users_Digits & ") AS SSolRet"
            End If
        End If
        ' The order of fields in the select list fixes the grid's column positions. The header and
        ' width code below depends on it, and so does the last column, NumCode, used for
        ' drill-down.
        STable = S1 & "Stock_F_G.SGroup" & S3 & S2 & QtyOut1 & Type1 & QtyOut2 & Type2 & SumOut & SumIn2 & SolRet & _
        " , Stock_F_G.Code, Stock_F_G.Name, NumCode"
        ' Errors are cleared here so that the message box below reports only a failure of the main
        ' query.
        Err.Clear()
        If DatabaseType = DBType.SqlServer Then
            GSQLCmd = New SqlCommand("SELECT " & STable & " FROM Stock_F_G INNER JOIN Stock_A ON Stock_F_G.G_NumCode = Stock_A.Number" & _
            SWhere & SGroupBy & " Order By Stock_F_G.SGroup, Stock_F_G.Code", GSQLConnection)
            If Option1.Checked Then
                GDR = GSQLCmd.ExecuteReader
                DT1.Load(GDR) : DG.DataSource = DT1
            ElseIf Option2.Checked Then
                GDR = GSQLCmd.ExecuteReader
                DT2.Load(GDR) : DG.DataSource = DT2
            Else
                GDR = GSQLCmd.ExecuteReader
                DT3.Load(GDR) : DG.DataSource = DT3
            End If
            If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Critical)
            GDR.Close() : S_Enabled()
        ElseIf DatabaseType = DBType.Access Then
            AccessCmd = New OleDb.OleDbCommand("SELECT " & STable & " FROM Stock_F_G INNER JOIN Stock_A ON Stock_F_G.G_NumCode = Stock_A.Number" & _
            SWhere & SGroupBy & " Order By Stock_F_G.SGroup, Stock_F_G.Code", AccessConnection)
            If Option1.Checked Then
                AccessDR = AccessCmd.ExecuteReader
                DT1.Load(AccessDR) : DG.DataSource = DT1
            ElseIf Option2.Checked Then
                AccessDR = AccessCmd.ExecuteReader
                DT2.Load(AccessDR) : DG.DataSource = DT2
            Else
                AccessDR = AccessCmd.ExecuteReader
                DT3.Load(AccessDR) : DG.DataSource = DT3
            End If
            If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Critical)
            AccessDR.Close() : S_Enabled()
        ElseIf DatabaseType = DBType.MySQL Then
            ' For MySQL, the select and group-by text are rewritten by Replace_MySql. The
            ' rewritten text stays in the fields, so the totals query and P10 use it.
            STable = Replace_MySql(STable)
            SGroupBy = Replace_MySql(SGroupBy)
            MySQLCmd = New MySql.Data.MySqlClient.MySqlCommand("SELECT " & STable & " FROM Stock_F_G INNER JOIN Stock_A ON Stock_F_G.G_NumCode = Stock_A.Number" & _
            SWhere & SGroupBy & " Order By Stock_F_G.SGroup, Stock_F_G.Code", MySQLConnection)
            If Option1.Checked Then
                MyDR = MySQLCmd.ExecuteReader
                DT1.Load(MyDR) : DG.DataSource = DT1
            ElseIf Option2.Checked Then
                MyDR = MySQLCmd.ExecuteReader
                DT2.Load(MyDR) : DG.DataSource = DT2
            Else
                MyDR = MySQLCmd.ExecuteReader
                DT3.Load(MyDR) : DG.DataSource = DT3
            End If
            If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Critical)
            MyDR.Close() : S_Enabled()
        End If
        ' Headers are set by position, counting up from -1. The Stock column is counted only when
        ' S1 is set, and the two measure and color columns only when S2 is set. NumCode, the last
        ' column, gets no header.
        If S1 <> "" Then
            YY = YY + 1
            DG.Columns(YY).HeaderText = "المستودع"
        End If
        YY = YY + 1 : DG.Columns(YY).HeaderText = "المجموعة"
        YY = YY + 1 : DG.Columns(YY).HeaderText = "حالة المواد"
        If S2 <> "" Then
            YY = YY + 1 : DG.Columns(YY).HeaderText = "القياس"
            YY = YY + 1 : DG.Columns(YY).HeaderText = "اللون"
        End If
        YY = YY + 1 : DG.Columns(YY).HeaderText = "كمية المبيع"
        YY = YY + 1 : DG.Columns(YY).HeaderText = "الوحدة"
        YY = YY + 1 : DG.Columns(YY).HeaderText = "كمية المبيع"
        YY = YY + 1 : DG.Columns(YY).HeaderText = "الوحدة"
        YY = YY + 1 : DG.Columns(YY).HeaderText = "قيمة المبيع"
        YY = YY + 1 : DG.Columns(YY).HeaderText = "كلفة المبيع"
        YY = YY + 1 : DG.Columns(YY).HeaderText = "ربح المجموعة"
        YY = YY + 1 : DG.Columns(YY).HeaderText = "رمز الزبون"
        YY = YY + 1 : DG.Columns(YY).HeaderText = "إسم الزبون"
        YY = -1
        If S1 <> "" Then
            YY = YY + 1 : DG.Columns(YY).Width = 90
        End If
        YY = YY + 1 : DG.Columns(YY).Width = 90
        ' The Pay column stays visible only when Label5 is checked, because otherwise it holds
        ' only the Max value.
        YY = YY + 1 : DG.Columns(YY).Width = 55 : DG.Columns(YY).Visible = Label5.Checked
        If S2 <> "" Then
            YY = YY + 1 : DG.Columns(YY).Width = 80
            YY = YY + 1 : DG.Columns(YY).Width = 80
        End If
        YY = YY + 1 : DG.Columns(YY).Width = 70
        YY = YY + 1 : DG.Columns(YY).Width = 55
        ' Without permission 9, the second quantity and its unit column are hidden but still take
        ' their positions.
        If Users_Check(9) Then
            YY = YY + 1 : DG.Columns(YY).Width = 70
            YY = YY + 1 : DG.Columns(YY).Width = 55
        Else
            YY = YY + 1 : DG.Columns(YY).Visible = False
            YY = YY + 1 : DG.Columns(YY).Visible = False
        End If
        YY = YY + 1 : DG.Columns(YY).Width = 80
        YY = YY + 1 : DG.Columns(YY).Width = 80
        YY = YY + 1 : DG.Columns(YY).Width = 70
        YY = YY + 1 : DG.Columns(YY).Width = 70
        ' The name column fills the remaining width. The final NumCode column is hidden but still
        ' read by the drill-down handlers.
        YY = YY + 1 : DG.Columns(YY).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        YY = YY + 1 : DG.Columns(YY).Visible = False
        ' The totals start at 0 and stay at 0 when there are no rows or the totals query fails.
        SQtyOut.Text = "كمية المبيع : 0" : SSumOut.Text = "قيمة المبيع : 0"
        SSumCost.Text = "كلفة المبيع : 0" : SSolRet.Text = "قيمة الربح : 0"
        Err.Clear()
        If DG.RowCount > 0 Then
            If DatabaseType = DBType.SqlServer Then
                ' Runs the same grouped query, without ORDER BY, as a derived table and sums its
                ' columns, so the footer matches the grid rows. SQL Server and MySQL need the
                ' alias on the derived table, and the Access version leaves it off.
                GSQLCmd.CommandText = "Select Sum(SQtyOut1) AS SSQtyOut1, Sum(SQtyOut2) AS SSQtyOut2" + _
                ", Sum(SSumIn2) AS SSSumIn2, Sum(SSumOut) AS SSSumOut, Sum(SSolRet) AS SSSolRet" + _
                " From (SELECT " & STable & " FROM Stock_F_G INNER JOIN Stock_A ON Stock_F_G.G_NumCode = Stock_A.Number" & _
                SWhere & SGroupBy + ") AS STable"
                GDR = GSQLCmd.ExecuteReader
                GDR.Read()
                SQtyOut.Text = "كمية المبيع : " & Math.Round(GDR("SSQtyOut1"), Users_Digits)
                SSumOut.Text = "قيمة المبيع : " & Math.Round(GDR("SSSumOut"), Users_Digits)
                SSumCost.Text = "كلفة المبيع : " & Math.Round(GDR("SSSumIn2"), Users_Digits)
                SSolRet.Text = "قيمة الربح : " & Math.Round(GDR("SSSolRet"), Users_Digits)
                ' The second quantity total is appended after " / " only when it rounds to a value
                ' other than zero.
                If Math.Round(GDR("SSQtyOut2"), Users_Digits) <> 0 Then
                    SQtyOut.Text = SQtyOut.Text & " / " & Math.Round(GDR("SSQtyOut2"), Users_Digits)
                End If
                GDR.Close()
            ElseIf DatabaseType = DBType.Access Then
                AccessCmd.CommandText = "Select Sum(SQtyOut1) AS SSQtyOut1, Sum(SQtyOut2) AS SSQtyOut2" + _
                ", Sum(SSumIn2) AS SSSumIn2, Sum(SSumOut) AS SSSumOut, Sum(SSolRet) AS SSSolRet" + _
                " From (SELECT " & STable & " FROM Stock_F_G INNER JOIN Stock_A ON Stock_F_G.G_NumCode = Stock_A.Number" & _
                SWhere & SGroupBy + ")"
                AccessDR = AccessCmd.ExecuteReader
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
                MySQLCmd.CommandText = "Select Sum(SQtyOut1) AS SSQtyOut1, Sum(SQtyOut2) AS SSQtyOut2" + _
                ", Sum(SSumIn2) AS SSSumIn2, Sum(SSumOut) AS SSSumOut, Sum(SSolRet) AS SSSolRet" + _
                " From (SELECT " & STable & " FROM Stock_F_G INNER JOIN Stock_A ON Stock_F_G.G_NumCode = Stock_A.Number" & _
                SWhere & SGroupBy + ") AS STable"
                MyDR = MySQLCmd.ExecuteReader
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
        If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Critical)
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Sets the grid's row and alternating row background colors, and does this on each cell
    ''' formatting event.
    ''' </summary>
    Private Sub DG_CellFormatting(ByVal sender As Object, ByVal e As DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        DG.DefaultCellStyle.BackColor = Color.Violet
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub
    ''' <summary>
    ''' Fills both document-type lists by permission. List1 gets only the permitted types, all
    ''' checked. List2 always gets all four types, checked only where permitted, so Reading_Record
    ''' excludes the unpermitted types unless they are checked in List2.
    ''' </summary>
    Private Sub Add_List1()
        On Error Resume Next
        List1.Items.Clear() : List2.Items.Clear()
        If Users_CheckL(61) Then
            List1.Items.Add("مبيعات", True)
            List1.Items.Add("مر.مبيعات", True)
            List2.Items.Add("مبيعات", True)
            List2.Items.Add("مر.مبيعات", True)
        Else
            List2.Items.Add("مبيعات", False)
            List2.Items.Add("مر.مبيعات", False)
        End If
        If Users_CheckL(71) Then
            List1.Items.Add("إخراج", True) : List2.Items.Add("إخراج", True)
        Else
            List2.Items.Add("إخراج", False)
        End If
        If Users_EmpChk(31) Then
            List1.Items.Add("مر.إخراج", True) : List2.Items.Add("مر.إخراج", True)
        Else
            List2.Items.Add("مر.إخراج", False)
        End If
        If Users_CheckL(101) Then
            List1.Items.Add("نقاط البيع", True) : List2.Items.Add("نقاط البيع", True)
        Else
            List2.Items.Add("نقاط البيع", False)
        End If
        ' The first entry is selected in each list. While Is_SP is True, that selection change
        ' triggers a refresh.
        List1.SelectedIndex = 0 : List2.SelectedIndex = 0
    End Sub
    Private Sub FrmBAA65_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        ElseIf e.KeyCode = Keys.F5 Then
            Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' Is_SP goes True only after the combo boxes are filled, so the single Flex_Ref at the end is
    ''' the only query during Load.
    ''' </summary>
    Private Sub FrmBAA65_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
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

    Private Sub FrmBAA65_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        DT1.Clear()
        DT2.Clear()
        DT3.Clear()
    End Sub

    Private Sub P01_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P01.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Header and Footer are set before the grid is printed. The footer carries the four total
    ''' labels as they are shown.
    ''' </summary>
    Private Sub P06_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P06.Click
        Header = "كشف المجموعات والزبائن - خلال الفترة من " & FDate.Value & " ولغاية " & TDate.Value
        Footer = SQtyOut.Text & "    " & SSumOut.Text & "    " & SSumCost.Text & "    " & SSolRet.Text
        ClassPrinterA.Print_DataGridView(DG)
    End Sub

    ''' <summary>
    ''' Resets the date range through Get_Dates and then refreshes.
    ''' </summary>
    Private Sub P07_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P07.Click
        Get_Dates(FDate.Value, TDate.Value, "Stock_F") : Flex_Ref()
    End Sub

    ''' <summary>
    ''' Opens FrmANA2 for the current row. The record number comes from the hidden last column. A
    ''' value of zero, or an empty grid, opens nothing. Permission 10 opens it modeless, otherwise
    ''' modal.
    ''' </summary>
    Private Sub P08_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P08.Click
        On Error Resume Next
        If DG.RowCount = 0 Then Exit Sub
        Dim Frm As New FrmANA2
        ' Shared values are set before the form opens: New_Edit(1) mirrors whether P08 is enabled,
        ' and the search and code values are cleared.
        New_Edit(1) = P08.Enabled : GSearch(2) = "" : tCodeR = ""
        DG.Focus() : Is_Save(1) = False
        T_NumRec = Val(DG(DG.ColumnCount - 1, DG.CurrentRow.Index).Value)
        If T_NumRec = 0 Then Exit Sub
        If Users_Check(10) Then
            Frm.Show(Me)
        Else
            Frm.ShowDialog(Me)
        End If
    End Sub

    Private Sub P09_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P09.Click
        ExpExcelA.DG = DG : ExpExcelA.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' Runs the saved query into a DataSet and passes it, with the number 82, to the Crystal report
    ''' printer.
    ''' </summary>
    Private Sub P10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P10.Click
        Dim DS1 As New DataSet
        Read_To_DataSet("SELECT " & STable & " FROM Stock_F_G INNER JOIN Stock_A ON Stock_F_G.G_NumCode = Stock_A.Number" & _
        SWhere & SGroupBy & " Order By Stock_F_G.SGroup, Stock_F_G.Code", "FrmIA63", DS1)
        ClassReportA.Print_Crystal(DS1, 82, True)
        DS1.Clear()
    End Sub

    ''' <summary>
    ''' Passes the current row's group to FrmBAA45 through tGroup. The group is in column 0, or in
    ''' column 1 when the Stock column (S1) comes first.
    ''' </summary>
    Private Sub P11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P11.Click
        On Error Resume Next
        If DG.RowCount > 0 Then
            Dim Frm As New FrmBAA45
            DG.Focus()
            If S1 = "" Then
                tGroup = DG(0, DG.CurrentRow.Index).Value
            Else
                tGroup = DG(1, DG.CurrentRow.Index).Value
            End If
            If Users_Check(10) Then
                Frm.Show(Me)
            Else
                Frm.ShowDialog(Me)
            End If
        End If
    End Sub

    Private Sub Label5_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label5.CheckedChanged
        Flex_Ref()
    End Sub
    ''' <summary>
    ''' Any change of grouping option rebuilds the report, and this handler has no Is_SP guard.
    ''' </summary>
    Private Sub Option1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
    Option1.CheckedChanged, Option2.CheckedChanged, Option3.CheckedChanged
        Flex_Ref()
    End Sub

    Private Sub List1_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles List1.SelectedValueChanged
        If Is_SP Then Flex_Ref()
    End Sub

    ''' <summary>
    ''' Combo changes refresh only when Is_SP is True, which skips the changes made while Load fills
    ''' them.
    ''' </summary>
    Private Sub SalesMan_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
    SStock.SelectedIndexChanged, SalesMan.SelectedIndexChanged, SGroup.SelectedIndexChanged, Mensure.SelectedIndexChanged, SColor.SelectedIndexChanged, Pay.SelectedIndexChanged
        If Is_SP Then Flex_Ref()
    End Sub

    ''' <summary>
    ''' Enter in a filter box refreshes the report. Typed text is not applied until then.
    ''' </summary>
    Private Sub SName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _
    CCode.KeyDown, NumInv.KeyDown, SGroup.KeyDown, SStock.KeyDown, SalesMan.KeyDown, SCode.KeyDown, SColor.KeyDown, Mensure.KeyDown, Pay.KeyDown, FDate.KeyDown, TDate.KeyDown
        If e.KeyCode = Keys.Enter Then Flex_Ref()
    End Sub

    ''' <summary>
    ''' F4 with permission 11 opens the FrmALA6 picker, preset with the current code and group. On
    ''' OK or Yes, column 1 of the picked row becomes the lower code bound. Enter refreshes.
    ''' </summary>
    Private Sub F_Code_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles F_Code.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.F4 And Users_CheckL(11) Then
            Dim Frm As New FrmALA6
            tCode = F_Code.Text : tName = "" : tGroup = SGroup.Text
            Select Case Frm.ShowDialog(Me)
                Case DialogResult.OK, DialogResult.Yes
                    F_Code.Text = Frm.DG(1, Frm.DG.CurrentRow.Index).Value
            End Select
            Frm.Dispose()
        ElseIf e.KeyCode = Keys.Enter Then
            Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' This mirrors F_Code_KeyDown for the upper code bound.
    ''' </summary>
    Private Sub T_Code_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles T_Code.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.F4 And Users_CheckL(11) Then
            Dim Frm As New FrmALA6
            tCode = T_Code.Text : tName = "" : tGroup = SGroup.Text
            Select Case Frm.ShowDialog(Me)
                Case DialogResult.OK, DialogResult.Yes
                    T_Code.Text = Frm.DG(1, Frm.DG.CurrentRow.Index).Value
            End Select
            Frm.Dispose()
        ElseIf e.KeyCode = Keys.Enter Then
            Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' Enter on the grid drills into the current record, as P08 does. The key press is suppressed
    ''' so the grid does not move to the next row.
    ''' </summary>
    Private Sub DG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        If e.KeyCode = Keys.Enter And DG.RowCount > 0 Then
            Dim Frm As New FrmANA2
            e.SuppressKeyPress = True
            New_Edit(1) = P08.Enabled : GSearch(2) = "" : tCodeR = ""
            DG.Focus() : Is_Save(1) = False
            T_NumRec = Val(DG(DG.ColumnCount - 1, DG.CurrentRow.Index).Value)
            If T_NumRec = 0 Then Exit Sub
            If Users_Check(10) Then
                Frm.Show(Me)
            Else
                Frm.ShowDialog(Me)
            End If
        End If
    End Sub

    ''' <summary>
    ''' A double-click drills into the current row, using the same steps as P08.
    ''' </summary>
    Private Sub DG_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG.CellDoubleClick
        If DG.RowCount > 0 Then
            Dim Frm As New FrmANA2
            New_Edit(1) = P08.Enabled : GSearch(2) = "" : tCodeR = ""
            DG.Focus() : Is_Save(1) = False
            T_NumRec = Val(DG(DG.ColumnCount - 1, DG.CurrentRow.Index).Value)
            If T_NumRec = 0 Then Exit Sub
            If Users_Check(10) Then
                Frm.Show(Me)
            Else
                Frm.ShowDialog(Me)
            End If
        End If
    End Sub
    ''' <summary>
    ''' A Shift+left click on List1 passes the list to Change_CheckedListBox, and List1 is replaced
    ''' by what that call returns.
    ''' </summary>
    Private Sub List1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles List1.MouseDown
        MyBase.OnMouseDown(e)
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            If Control.ModifierKeys And Keys.Shift Then
                List1 = Change_CheckedListBox(List1)
            End If
        End If
    End Sub
End Class
