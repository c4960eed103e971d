Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports MySql.Data.MySqlClient

Public Class FrmBAE43
    Private Xi As Integer
    Private DT As New DataTable
    Private Ok As Boolean = False
    ''' <summary>
    ''' Is_SP stays False while Load fills the filter boxes, so the change handlers skip refreshing
    ''' during that time. It also makes Reading_Record add a [Number] = 0 condition. Load sets it to
    ''' True just before the first Flex_Ref.
    ''' </summary>
    Private Is_SP As Boolean = False
    ''' <summary>
    ''' Width_List, Field_List, Caption1_List and Caption2_List are parallel lists, one entry per
    ''' grid column at the same index. Get_Fields fills them in the order of the grid query's select
    ''' list: Number, the configured fields, TypeE, Gather, SVAT.
    ''' </summary>
    Private Width_List As New ListBox
    Private Field_List As New ListBox
    Private Caption1_List As New ListBox
    Private Caption2_List As New ListBox
    ''' <summary>
    ''' TSFilter holds a HAVING clause built from the filter dialog and is appended right after the
    ''' Group By of both the grid query and the totals query. An empty string adds no condition.
    ''' </summary>
    Private TSFilter As String
    ''' <summary>
    ''' SWhere holds the WHERE clause rebuilt by Reading_Record on every refresh. The totals query
    ''' reuses it so that its sums cover the same rows as the grid.
    ''' </summary>
    Private SWhere As String
    ''' <summary>
    ''' STable is inserted verbatim into the grid query's select list, between [Number] and [TypeE],
    ''' and is passed as the first argument to Read_Records.
    ''' </summary>
    Private STable As String
    ''' <summary>
    ''' Sql_Text escapes a user value for use inside a quoted SQL literal. Single quotes are doubled
    ''' on every engine, e.g. O'Neil becomes O''Neil. Under MySQL backslashes are doubled too,
    ''' because MySQL treats a backslash as an escape character in string literals; A\B becomes
    ''' A\\B.
    ''' </summary>
    Private Function Sql_Text(ByVal S As String) As String
        S = Replace(S, "'", "''")
        If DatabaseType = DBType.MySQL Then S = Replace(S, "\", "\\")
        Return S
    End Function
    ''' <summary>
    ''' Reading_Record writes the full WHERE clause into SS by reference. It adds, in order: the
    ''' date range, excluded document types, LIKE text searches, the code range, the pay state, the
    ''' SP restriction, exact-match combo filters and the Number restriction, then converts the
    ''' result for MySQL. Any error is skipped, so a partial clause can come back.
    ''' </summary>
    Private Sub Reading_Record(ByRef SS As String)
        On Error Resume Next
        Dim I, J As Integer
        If DatabaseType = DBType.SqlServer Then
            ' Between includes both ends. Both dates are formatted with R_Date and quoted as
            ' strings.
            SS = " Where [Date] Between '" & Format(FDate.Value, R_Date) & "' And '" & Format(TDate.Value, R_Date) & "'"
        ElseIf DatabaseType = DBType.Access Then
            ' Access needs # delimiters around date literals instead of quotes.
            SS = " Where [Date] Between #" & Format(FDate.Value, R_Date) & "# And #" & Format(TDate.Value, R_Date) & "#"
        ElseIf DatabaseType = DBType.MySQL Then
            ' The MySQL clause keeps the bracketed names for now; Replace_MySql converts the whole
            ' clause at the end.
            SS = " Where [Date] Between '" & Format(FDate.Value, R_Date) & "' And '" & Format(TDate.Value, R_Date) & "'"
        End If
        ' Each unchecked item, in either list, excludes rows whose NoInvE equals the item's text,
        ' while checked items add nothing. With everything checked there is no type restriction.
        ' Because an item unchecked in either list is excluded, the types that Add_List1 puts only
        ' into List2 as unchecked are left out unless the user checks them.
        For I = 0 To List1.Items.Count - 1
            If Not List1.GetItemChecked(I) Then SS = SS & " And [NoInvE] <> '" & List1.Items(I) & "'"
        Next
        For J = 0 To List2.Items.Count - 1
            If Not List2.GetItemChecked(J) Then SS = SS & " And [NoInvE] <> '" & List2.Items(J) & "'"
        Next
        ' Every LIKE wraps the text as %text%, so an empty box gives '%%' and matches any non-null
        ' value. SCode searches Code or Name, CCode searches CCode or Customer, and NumInv
        ' searches NumInv or NumOrder. Rows with CodeInv 4, and rows whose NoInv equals the Arabic
        ' literal, are always dropped.
        SS = SS & " And ([Code] Like '%" & Sql_Text(SCode.Text) & "%' OR [Name] Like '%" & Sql_Text(SCode.Text) & "%')" & _
        " And (CCode Like '%" & Sql_Text(CCode.Text) & "%' OR Customer Like '%" & Sql_Text(CCode.Text) & "%')" & _
        " And SalesMan Like '%" & Sql_Text(SalesMan.Text) & "%'" & _
        " And ([NumInv] Like '%" & Sql_Text(NumInv.Text) & "%' Or [NumOrder] Like '%" & Sql_Text(NumInv.Text) & "%')" & _
        " And G_Name Like '%" & Sql_Text(BName.Text) & "%'" & _
        " And CodeInv <> 4 And NoInv <> 'نموذج صنع'"

        ' The Trim is only used to decide whether a bound is given; the untrimmed text is what
        ' goes into the SQL. A lower bound alone gives >=, an upper bound alone gives <=, and both
        ' give a closed range. The comparison is on strings, so '10' sorts before '9'.
        If Trim(F_Code.Text) <> "" And Trim(T_Code.Text) = "" Then
            SS = SS & " And G_Code >= '" & Sql_Text(F_Code.Text) & "'"
        ElseIf Trim(F_Code.Text) = "" And Trim(T_Code.Text) <> "" Then
            SS = SS & " And G_Code <= '" & Sql_Text(T_Code.Text) & "'"
        ElseIf Trim(F_Code.Text) <> "" And Trim(T_Code.Text) <> "" Then
            SS = SS & " And G_Code >= '" & Sql_Text(F_Code.Text) & "' And G_Code <= '" & Sql_Text(T_Code.Text) & "'"
        End If

        ' The Pay box accepts the stored value in either its English or its Arabic spelling. Any
        ' other text in the box, including empty, adds no pay condition.
        If Pay.Text = "Valid" Then
            SS = SS & " And ([Pay] = 'صالحة' Or [Pay] = 'Valid')"
        ElseIf Pay.Text = "InValid" Then
            SS = SS & " And ([Pay] = 'تالفة' Or [Pay] = 'InValid')"
        End If
        ' Users without right 34 see only rows whose SP is false. SQL Server compares against the
        ' string 'False', while the other engines use a boolean literal.
        If Not Users_Check(34) And DatabaseType = DBType.SqlServer Then SS = SS & " And [SP] = 'False'"
        If Not Users_Check(34) And DatabaseType <> DBType.SqlServer Then SS = SS & " And [SP] = False"
        ' These four filters use exact equality and apply only when their box is not empty.
        If SGroup.Text <> "" Then SS = SS & " And [SGroup] = '" & Sql_Text(SGroup.Text) & "'"
        If SColor.Text <> "" Then SS = SS & " And [Color] = '" & Sql_Text(SColor.Text) & "'"
        If Mensure.Text <> "" Then SS = SS & " And [Mensure] = '" & Sql_Text(Mensure.Text) & "'"
        If SStock.Text <> "" Then SS = SS & " And [Stock] = '" & Sql_Text(SStock.Text) & "'"

        If Not Is_SP Then SS = SS & " And [Number] = 0"
        ' Replace_MySql runs last so that it sees every part of the clause, including the
        ' bracketed names added above.
        If DatabaseType = DBType.MySQL Then SS = Replace_MySql(SS)
    End Sub
    ''' <summary>
    ''' Get_Fields rebuilds the four column lists. Number comes first with width 0, so it is hidden.
    ''' Read_Records then adds the configured fields for record set 128, the same number the filter
    ''' and fixed-column dialogs receive. TypeE, Gather and SVAT are appended last, also hidden,
    ''' matching the tail of the grid query's select list.
    ''' </summary>
    Private Sub Get_Fields()
        On Error Resume Next
        Field_List.Items.Clear()
        Width_List.Items.Clear()
        Caption1_List.Items.Clear()
        Caption2_List.Items.Clear()
        Field_List.Items.Add("Number")
        Width_List.Items.Add("0")
        Caption1_List.Items.Add("")
        Caption2_List.Items.Add("")
        Read_Records(STable, Field_List, Caption1_List, Caption2_List, Width_List, 128)
        For I As Integer = 0 To Field_List.Items.Count - 1
            ' Without right 0 the SG_SolRet column is hidden by giving it width 0. It stays in the
            ' list so that the column positions keep matching the query.
            If Not Users_CheckL(0) And Field_List.Items(I) = "SG_SolRet" Then Width_List.Items(I) = 0
        Next
        Field_List.Items.Add("TypeE")
        Width_List.Items.Add("0")
        Caption1_List.Items.Add("")
        Caption2_List.Items.Add("")
        Field_List.Items.Add("Gather")
        Width_List.Items.Add("0")
        Caption1_List.Items.Add("")
        Caption2_List.Items.Add("")
        Field_List.Items.Add("SVAT")
        Width_List.Items.Add("0")
        Caption1_List.Items.Add("")
        Caption2_List.Items.Add("")
    End Sub
    ''' <summary>
    ''' Auto_Size loads the column setup first, then places the form 20 pixels from the top-left
    ''' corner. The width is taken from FrmMain's toolbar and the height from FrmMain, each less 40.
    ''' </summary>
    Private Sub Auto_Size()
        On Error Resume Next
        Get_Fields()
        Me.Top = 20
        Me.Left = 20
        Me.Width = FrmMain.ToolStrip1.Width - 40
        Me.Height = FrmMain.Height - 40
    End Sub
    ''' <summary>
    ''' The handler turns the resize into a single delta. Xi first holds GroupBox1's old width and
    ''' then the change. Example: old width 900 with the form now 1040 gives a new width of 1000, so
    ''' Xi = 100. The grid then widens by 100 and the right-hand filter controls move 100 to the
    ''' right. Each event uses the group box's previous width, so repeated resizes add up correctly.
    ''' </summary>
    Private Sub FrmBAE43_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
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

        ' The two search boxes grow with the delta, while SGroup, Pay, SStock and BName copy
        ' F_Code's width. Pay and BName are right-aligned to CCode's right edge, and their labels
        ' sit 92 pixels to the left of Pay: 89 for the label plus a 3-pixel gap.
        SCode.Width = SCode.Width + Xi
        CCode.Width = CCode.Width + Xi
        SGroup.Width = F_Code.Width
        Pay.Width = F_Code.Width
        Pay.Left = CCode.Right - Pay.Width
        Label5.Left = Pay.Left - 89 - 3
        SStock.Width = F_Code.Width

        BName.Width = F_Code.Width
        BName.Left = CCode.Right - Pay.Width
        Label12.Left = Pay.Left - 89 - 3

        SubTotal.Width = SubTotal.Width + Xi
        ' The grid's height takes whatever the form height leaves after the toolbar, the filter
        ' group, the totals strip and a 62-pixel margin.
        DG.Height = Me.Height - ToolStrip1.Height - GroupBox1.Height - SubTotal.Height - 62
        ' The six totals labels each get a sixth of the strip; a 1200-pixel SubTotal gives 200
        ' pixels each.
        TQtyIn.Width = SubTotal.Width / 6
        TQtyOut.Width = SubTotal.Width / 6
        SumIn.Width = SubTotal.Width / 6
        SumOut.Width = SubTotal.Width / 6
        SumRet.Width = SubTotal.Width / 6
        NH.Width = SubTotal.Width / 6
    End Sub
    ''' <summary>
    ''' With rows present, the print, export and related buttons follow rights 162 and 161; with no
    ''' rows they are disabled. P08 is assigned again after the If, so its final state depends only
    ''' on Users_CheckL(0), the same right that shows the profit labels.
    ''' </summary>
    Private Sub S_Enabled()
        On Error Resume Next
        If DG.RowCount > 0 Then
            P06.Enabled = Users_CheckL(162)
            P09.Enabled = Users_CheckL(162)
            P10.Enabled = Users_CheckL(162)
            P11.Enabled = Users_CheckL(161)
        Else
            P06.Enabled = False
            P08.Enabled = False
            P09.Enabled = False
            P10.Enabled = False
            P11.Enabled = False
        End If
        P08.Enabled = Users_CheckL(0)
        NH.Visible = Users_CheckL(0)
        SumRet.Visible = Users_CheckL(0)
    End Sub
    ''' <summary>
    ''' Flex_Ref is the single refresh path. It rebuilds the WHERE clause, reloads DT and binds it
    ''' to the grid with the engine-specific query, applies the column setup and then fills the
    ''' totals labels from a second aggregate query. Errors do not stop it; any error from the load
    ''' is shown once in a message box.
    ''' </summary>
    Private Sub Flex_Ref()
        On Error Resume Next
        Cursor = Cursors.WaitCursor
        Reading_Record(SWhere)
        ' The grid is detached from DT before DT is cleared, so that the clear does not drive the
        ' bound grid.
        DG.DataBindings.Clear()
        DG.DataMember = ""
        DG.ClearSelection()
        DG.DataSource = Nothing
        ' Err is cleared here so that the message shown after the load reflects only the query
        ' below.
        DT.Clear() : Err.Clear()
        If DatabaseType = DBType.SqlServer Then
            ' SVAT is the row's VAT only when CodeInv is 6, and 0 otherwise. The same CASE is
            ' repeated in the Group By because SQL Server cannot group by a select alias. TSFilter
            ' lands after the Group By as its HAVING clause. Rows are ordered by date, then by
            ' number.
            GSQLCmd = New SqlClient.SqlCommand("SELECT [Number], " & STable & ", [TypeE], [Gather], CASE WHEN [CodeInv] = 6 THEN [VAT] ELSE 0 END AS SVAT FROM Stock_F_G" & SWhere & " Group By [Number], [Pay], [Rmoney], [Stock], [NoInvE], [NumInv], [Date], [Code], [Name], [SalesMan], [SsendE], [TypeE], [Gather], CASE WHEN [CodeInv] = 6 THEN [VAT] ELSE 0 END" & TSFilter & " Order By [Date], [Number]", GSQLConnection)
            GDR = GSQLCmd.ExecuteReader
            DT.Load(GDR)
            DG.DataSource = DT
            GDR.Close()
            S_Enabled()
        ElseIf DatabaseType = DBType.Access Then
            ' Access has no CASE expression, so IIf gives the same SVAT rule.
            AccessCmd = New OleDb.OleDbCommand("SELECT [Number], " & STable & ", [TypeE], [Gather], IIf([CodeInv] = 6, [VAT], 0) AS SVAT FROM Stock_F_G" & SWhere & " Group By [Number], [Pay], [Rmoney], [Stock], [NoInvE], [NumInv], [Date], [Code], [Name], [SalesMan], [SsendE], [TypeE], [Gather], IIf([CodeInv] = 6, [VAT], 0)" & TSFilter & " Order By [Date], [Number]", AccessConnection)
            AccessDR = AccessCmd.ExecuteReader
            DT.Load(AccessDR)
            DG.DataSource = DT
            AccessDR.Close()
            S_Enabled()
        ElseIf DatabaseType = DBType.MySQL Then
            ' The MySQL query uses unbracketed names; SWhere was already converted by
            ' Reading_Record.
            MySQLCmd = New MySql.Data.MySqlClient.MySqlCommand("SELECT Number, " & STable & ", TypeE, Gather, CASE WHEN CodeInv = 6 THEN VAT ELSE 0 END AS SVAT FROM Stock_F_G" & SWhere & " Group By Number, Pay, Rmoney, Stock, NoInvE, NumInv, Date, Code, Name, SalesMan, SsendE, TypeE, Gather, CASE WHEN CodeInv = 6 THEN VAT ELSE 0 END" & TSFilter & " Order By Date, Number", MySQLConnection)
            MyDR = MySQLCmd.ExecuteReader
            DT.Load(MyDR)
            DG.DataSource = DT
            MyDR.Close()
            S_Enabled()
        End If
        If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Critical)
        ' Column widths and captions are applied from the lists built in Get_Fields, after the
        ' data is bound.
        Flex_Size_Caption(DG, Field_List, Caption2_List, Width_List)
        ' All labels are reset to 0 first. An empty grid, or a failure in the totals query,
        ' therefore shows zeros rather than the previous figures.
        TQtyIn.Text = "Total Purchases : 0"
        SumIn.Text = "Purchases Value : 0"
        TQtyOut.Text = "Total Sales : 0"
        SumOut.Text = "Sales Value : 0"
        SumRet.Text = "Profit Value : 0"
        NH.Text = "Profit Ratio : 0"
        If DG.RowCount > 0 Then
            If DatabaseType = DBType.SqlServer Then
                If Users_Check(33) Then
                    ' The inner query groups the rows with the same filters as the grid, but by
                    ' NoInv and Ssend instead of NoInvE and SsendE, and it also drops the Arabic
                    ' NoInv literal. The outer query sums the groups. TotalIn sums GG_Total for
                    ' rows with no QtyOut and TotalOut for rows with no QtyIn; rows with CodeInv 7
                    ' add nothing to either. With right 33 values are multiplied by SolM,
                    ' otherwise divided: GG_Total 100 with SolM 4 gives 400 versus 25.
                    GSQLCmd.CommandText = "Select Sum([SQtyIn]) AS SSQtyIn, Sum([SQtyOut]) AS SSQtyOut, Sum([SG_SolRet]) AS SumRet, Sum(TotalIn) AS STotalIn, Sum(TotalOut) AS STotalOut From (Select Sum([QtyIn]) AS SQtyIn, Sum([QtyOut]) AS SQtyOut, Sum([G_SolRet] * [SolM]) AS SG_SolRet, Sum(CASE WHEN [QtyOut] = 0 And CodeInv <> 7 THEN [GG_Total] * [SolM] ELSE 0 END) AS TotalIn, Sum(CASE WHEN [QtyIn] = 0 And CodeInv <> 7 THEN [GG_Total] * [SolM] ELSE 0 END) AS TotalOut, [Number], [Pay], [Rmoney], [Stock], [NoInv], [NumInv], [Date], [Code], [Name], [SalesMan], [Ssend], [TypeE], [Gather], CASE WHEN [CodeInv] = 6 THEN [VAT] ELSE 0 END AS SVAT From Stock_F_G" & SWhere & " And [NoInv] <> 'تصحيح' Group By [Number], [Pay], [Rmoney], [Stock], [NoInv], [NumInv], [Date], [Code], [Name], [SalesMan], [Ssend], [TypeE], [Gather], CASE WHEN [CodeInv] = 6 THEN [VAT] ELSE 0 END" & TSFilter & ") AS STable"
                Else
                    GSQLCmd.CommandText = "Select Sum([SQtyIn]) AS SSQtyIn, Sum([SQtyOut]) AS SSQtyOut, Sum([SG_SolRet]) AS SumRet, Sum(TotalIn) AS STotalIn, Sum(TotalOut) AS STotalOut From (Select Sum([QtyIn]) AS SQtyIn, Sum([QtyOut]) AS SQtyOut, Sum([G_SolRet] / [SolM]) AS SG_SolRet, Sum(CASE WHEN [QtyOut] = 0 And CodeInv <> 7 THEN [GG_Total] / [SolM] ELSE 0 END) AS TotalIn, Sum(CASE WHEN [QtyIn] = 0 And CodeInv <> 7 THEN [GG_Total] / [SolM] ELSE 0 END) AS TotalOut, [Number], [Pay], [Rmoney], [Stock], [NoInv], [NumInv], [Date], [Code], [Name], [SalesMan], [Ssend], [TypeE], [Gather], CASE WHEN [CodeInv] = 6 THEN [VAT] ELSE 0 END AS SVAT From Stock_F_G" & SWhere & " And [NoInv] <> 'تصحيح' Group By [Number], [Pay], [Rmoney], [Stock], [NoInv], [NumInv], [Date], [Code], [Name], [SalesMan], [Ssend], [TypeE], [Gather], CASE WHEN [CodeInv] = 6 THEN [VAT] ELSE 0 END" & TSFilter & ") AS STable"
                End If
                GDR = GSQLCmd.ExecuteReader
                ' The aggregate always returns one row. A sum that comes back NULL makes its
                ' label's statement fail, and On Error Resume Next then keeps the reset text.
                GDR.Read()
                TQtyIn.Text = "Total Purchases : " & Math.Round(GDR("SSQtyIn"), Users_Digits)
                SumIn.Text = "Purchases Value : " & Math.Round(GDR("STotalIn"), Users_Digits)
                TQtyOut.Text = "Total Sales : " & Math.Round(GDR("SSQtyOut"), Users_Digits)
                SumOut.Text = "Sales Value : " & Math.Round(GDR("STotalOut"), Users_Digits)
                SumRet.Text = "Profit Value : " & Math.Round(GDR("SumRet"), Users_Digits)
                ' The ratio is computed as sales / (sales − profit) − 1, as a percent. Example:
                ' sales 1200 and profit 200 give 1200 / 1000 − 1 = 0.2, shown as 20 %. The guard
                ' avoids dividing by zero when profit equals sales.
                If GDR("STotalOut") - GDR("SumRet") <> 0 Then
                    NH.Text = "Profit Ratio : " & Math.Round(((GDR("STotalOut") / (GDR("STotalOut") - GDR("SumRet"))) - 1) * 100, Users_Digits) & " %"
                Else
                    NH.Text = "Profit Ratio : 0"
                End If
                GDR.Close()
            ElseIf DatabaseType = DBType.Access Then
                If Users_Check(33) Then
                    ' Access gives the derived table and the inner IIf column no alias; the outer
                    ' query reads only the aliased sums.
                    AccessCmd.CommandText = "Select Sum([SQtyIn]) AS SSQtyIn, Sum([SQtyOut]) AS SSQtyOut, Sum([SG_SolRet]) AS SumRet, Sum(TotalIn) AS STotalIn, Sum(TotalOut) AS STotalOut From (Select Sum([QtyIn]) AS SQtyIn, Sum([QtyOut]) AS SQtyOut, Sum([G_SolRet] * [SolM]) AS SG_SolRet, Sum(IIf ([QtyOut] = 0 And CodeInv <> 7, [GG_Total] * [SolM], 0)) AS TotalIn, Sum(IIf ([QtyIn] = 0 And CodeInv <> 7, [GG_Total] * [SolM], 0)) AS TotalOut, [Number], [Pay], [Rmoney], [Stock], [NoInv], [NumInv], [Date], [Code], [Name], [SalesMan], [Ssend], [TypeE], [Gather], IIf([CodeInv] = 6, [VAT], 0) From Stock_F_G" & SWhere & " And [NoInv] <> 'تصحيح' Group By [Number], [Pay], [Rmoney], [Stock], [NoInv], [NumInv], [Date], [Code], [Name], [SalesMan], [Ssend], [TypeE], [Gather], IIf([CodeInv] = 6, [VAT], 0)" & TSFilter & ")"
                Else
                    AccessCmd.CommandText = "Select Sum([SQtyIn]) AS SSQtyIn, Sum([SQtyOut]) AS SSQtyOut, Sum([SG_SolRet]) AS SumRet, Sum(TotalIn) AS STotalIn, Sum(TotalOut) AS STotalOut From (Select Sum([QtyIn]) AS SQtyIn, Sum([QtyOut]) AS SQtyOut, Sum([G_SolRet] / [SolM]) AS SG_SolRet, Sum(IIf ([QtyOut] = 0 And CodeInv <> 7, [GG_Total] / [SolM], 0)) AS TotalIn, Sum(IIf ([QtyIn] = 0 And CodeInv <> 7, [GG_Total] / [SolM], 0)) AS TotalOut, [Number], [Pay], [Rmoney], [Stock], [NoInv], [NumInv], [Date], [Code], [Name], [SalesMan], [Ssend], [TypeE], [Gather], IIf([CodeInv] = 6, [VAT], 0) From Stock_F_G" & SWhere & " And [NoInv] <> 'تصحيح' Group By [Number], [Pay], [Rmoney], [Stock], [NoInv], [NumInv], [Date], [Code], [Name], [SalesMan], [Ssend], [TypeE], [Gather], IIf([CodeInv] = 6, [VAT], 0)" & TSFilter & ")"
                End If
                AccessDR = AccessCmd.ExecuteReader
                AccessDR.Read()
                TQtyIn.Text = "Total Purchases : " & Math.Round(AccessDR("SSQtyIn"), Users_Digits)
                SumIn.Text = "Purchases Value : " & Math.Round(AccessDR("STotalIn"), Users_Digits)
                TQtyOut.Text = "Total Sales : " & Math.Round(AccessDR("SSQtyOut"), Users_Digits)
                SumOut.Text = "Sales Value : " & Math.Round(AccessDR("STotalOut"), Users_Digits)
                SumRet.Text = "Profit Value : " & Math.Round(AccessDR("SumRet"), Users_Digits)
                If AccessDR("STotalOut") - AccessDR("SumRet") <> 0 Then
                    NH.Text = "Profit Ratio : " & Math.Round(((AccessDR("STotalOut") / (AccessDR("STotalOut") - AccessDR("SumRet"))) - 1) * 100, Users_Digits) & " %"
                Else
                    NH.Text = "Profit Ratio : 0"
                End If
                AccessDR.Close()
            ElseIf DatabaseType = DBType.MySQL Then
                If Users_Check(33) Then
                    ' This is the same aggregate as the SQL Server branch, written without
                    ' brackets for MySQL.
                    MySQLCmd.CommandText = "Select Sum(SQtyIn) AS SSQtyIn, Sum(SQtyOut) AS SSQtyOut, Sum(SG_SolRet) AS SumRet, Sum(TotalIn) AS STotalIn, Sum(TotalOut) AS STotalOut From (Select Sum(QtyIn) AS SQtyIn, Sum(QtyOut) AS SQtyOut, Sum(G_SolRet * SolM) AS SG_SolRet, Sum(CASE WHEN QtyOut = 0 And CodeInv <> 7 THEN GG_Total * SolM ELSE 0 END) AS TotalIn, Sum(CASE WHEN QtyIn = 0 And CodeInv <> 7 THEN GG_Total * SolM ELSE 0 END) AS TotalOut, Number, Pay, Rmoney, Stock, NoInv, NumInv, Date, Code, Name, SalesMan, Ssend, TypeE, Gather, CASE WHEN CodeInv = 6 THEN VAT ELSE 0 END AS SVAT From Stock_F_G" & SWhere & " And NoInv <> 'تصحيح' Group By Number, Pay, Rmoney, Stock, NoInv, NumInv, Date, Code, Name, SalesMan, Ssend, TypeE, Gather, CASE WHEN CodeInv = 6 THEN VAT ELSE 0 END" & TSFilter & ") AS STable"
                Else
                    MySQLCmd.CommandText = "Select Sum(SQtyIn) AS SSQtyIn, Sum(SQtyOut) AS SSQtyOut, Sum(SG_SolRet) AS SumRet, Sum(TotalIn) AS STotalIn, Sum(TotalOut) AS STotalOut From (Select Sum(QtyIn) AS SQtyIn, Sum(QtyOut) AS SQtyOut, Sum(G_SolRet / SolM) AS SG_SolRet, Sum(CASE WHEN QtyOut = 0 And CodeInv <> 7 THEN GG_Total / SolM ELSE 0 END) AS TotalIn, Sum(CASE WHEN QtyIn = 0 And CodeInv <> 7 THEN GG_Total / SolM ELSE 0 END) AS TotalOut, Number, Pay, Rmoney, Stock, NoInv, NumInv, Date, Code, Name, SalesMan, Ssend, TypeE, Gather, CASE WHEN CodeInv = 6 THEN VAT ELSE 0 END AS SVAT From Stock_F_G" & SWhere & " And NoInv <> 'تصحيح' Group By Number, Pay, Rmoney, Stock, NoInv, NumInv, Date, Code, Name, SalesMan, Ssend, TypeE, Gather, CASE WHEN CodeInv = 6 THEN VAT ELSE 0 END" & TSFilter & ") AS STable"
                End If
                MyDR = MySQLCmd.ExecuteReader
                MyDR.Read()
                TQtyIn.Text = "Total Purchases : " & Math.Round(MyDR("SSQtyIn"), Users_Digits)
                SumIn.Text = "Purchases Value : " & Math.Round(MyDR("STotalIn"), Users_Digits)
                TQtyOut.Text = "Total Sales : " & Math.Round(MyDR("SSQtyOut"), Users_Digits)
                SumOut.Text = "Sales Value : " & Math.Round(MyDR("STotalOut"), Users_Digits)
                SumRet.Text = "Profit Value : " & Math.Round(MyDR("SumRet"), Users_Digits)
                If MyDR("STotalOut") - MyDR("SumRet") <> 0 Then
                    NH.Text = "Profit Ratio : " & Math.Round(((MyDR("STotalOut") / (MyDR("STotalOut") - MyDR("SumRet"))) - 1) * 100, Users_Digits) & " %"
                Else
                    NH.Text = "Profit Ratio : 0"
                End If
                MyDR.Close()
            End If
        End If
        Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' This runs on each cell format and resets the same two colours, giving aquamarine rows
    ''' alternating with white ones.
    ''' </summary>
    Private Sub DG_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        DG.DefaultCellStyle.BackColor = Color.Aquamarine
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub
    ''' <summary>
    ''' Add_List1 fills the two type lists. List2 always receives every type, in a fixed order. A
    ''' type the user has the right for goes into both lists as checked; without the right it
    ''' appears only in List2, unchecked, so Reading_Record excludes it.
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
        If Users_CheckL(51) Then
            List1.Items.Add("Products In", True)
            List2.Items.Add("Products In", True)
        Else
            List2.Items.Add("Products In", False)
        End If
        If Users_CheckL(101) Then
            List1.Items.Add("POS Cash", True)
            List2.Items.Add("POS Cash", True)
        Else
            List2.Items.Add("POS Cash", False)
        End If
        If Users_CheckL(81) Then
            List1.Items.Add("Collection Of Items", True)
            List1.Items.Add("Dismantling Items", True)
            List1.Items.Add("Correction Items", True)
            List2.Items.Add("Collection Of Items", True)
            List2.Items.Add("Dismantling Items", True)
            List2.Items.Add("Correction Items", True)
        Else
            List2.Items.Add("Collection Of Items", False)
            List2.Items.Add("Dismantling Items", False)
            List2.Items.Add("Correction Items", False)
        End If
        If Users_CheckL(91) Then
            List1.Items.Add("Transfers Of Items", True)
            List2.Items.Add("Transfers Of Items", True)
        Else
            List2.Items.Add("Transfers Of Items", False)
        End If
        If Users_CheckL(121) Then
            List1.Items.Add("Loading", True)
            List1.Items.Add("Unloading", True)
            List2.Items.Add("Loading", True)
            List2.Items.Add("Unloading", True)
        Else
            List2.Items.Add("Loading", False)
            List2.Items.Add("Unloading", False)
        End If
        ' If the user has no rights at all, List1 is empty; setting its index then raises an error
        ' that On Error Resume Next skips.
        List1.SelectedIndex = 0
        List2.SelectedIndex = 0
    End Sub
    Private Sub FrmBAE43_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Escape closes the form, and F5 reruns the query with the current filters.
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        ElseIf e.KeyCode = Keys.F5 Then
            Flex_Ref()
        End If
    End Sub
    ''' <summary>
    ''' Load fills the date range and all filter sources while Is_SP is False, so the change events
    ''' they fire do not query. Auto_Size builds the column lists before the first Flex_Ref, because
    ''' Flex_Ref needs them to size the grid.
    ''' </summary>
    Private Sub FrmBAE43_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Is_SP = False
        Get_Dates(FDate.Value, TDate.Value, "Stock_F")
        Add_List1()
        Read_Text(SalesMan, "Stock_F", "SalesMan")
        Read_Text(SColor, "Stock_B", "Color")
        Read_Text(Mensure, "Stock_B", "Mensure")
        Read_SGroup(SGroup)
        Read_Stock(SStock)
        TSFilter = ""
        Auto_Size()
        Is_SP = True
        Flex_Ref()
    End Sub
    Private Sub FrmBAE43_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' This empties the loaded rows when the form closes.
        DT.Clear()
    End Sub
    Private Sub P01_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P01.Click
        Me.Close()
    End Sub
    Private Sub P02_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P02.Click
        ' T_NumRec = 128 tells the filter dialog which field set to offer.
        T_NumRec = 128
        FrmFilterE.ShowDialog(Me)
        If PassGo Then
            ' The first five characters of SFilter are dropped and replaced by HAVING. For
            ' example, ' And [Qty] > 5' becomes ' HAVING [Qty] > 5'. An empty SFilter clears
            ' TSFilter.
            If SFilter <> "" Then SFilter = " HAVING " & Mid(SFilter, 6, Len(SFilter))
            TSFilter = SFilter
            Flex_Ref()
        End If
    End Sub

    Private Sub P06_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P06.Click
        ' The printout's header carries the date range, and its footer carries the six totals
        ' exactly as currently displayed.
        Header = "Daily Warehouses Statement - From " & FDate.Value & " To " & TDate.Value
        Footer = TQtyIn.Text & "    " & SumIn.Text & "    " & TQtyOut.Text & "    " & SumOut.Text & "    " & SumRet.Text & "    " & NH.Text
        ClassPrinterE.Print_DataGridView(DG)
    End Sub

    Private Sub P07_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P07.Click
        ' P07 restores the default date range from Stock_F and refreshes.
        Get_Dates(FDate.Value, TDate.Value, "Stock_F")
        Flex_Ref()
    End Sub
    Private Sub P08_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P08.Click
        T_NumRec = 128
        ' After the column-setup dialog reports success, Get_Fields must run before Flex_Ref so
        ' that the select list and the column lists agree.
        FrmFixedE.ShowDialog(Me)
        If PassGo Then
            Get_Fields()
            Flex_Ref()
        End If
    End Sub
    Private Sub P09_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P09.Click
        ' The export form receives this grid before it is shown.
        ExpExcelE.DG = DG
        ExpExcelE.ShowDialog(Me)
    End Sub
    Private Sub P11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P11.Click
        On Error Resume Next
        If DG.RowCount > 0 Then
            Dim frmPrinting As New FrmBAE46
            DG.Focus()
            ' Column 8 of the current row is passed to FrmBAE46 through tGroup. Right 10 chooses a
            ' modeless window over a modal one, the same choice every child form here makes.
            tGroup = DG.Item(8, DG.CurrentRow.Index).Value
            If Users_Check(10) Then
                frmPrinting.Show(Me)
            Else
                frmPrinting.ShowDialog(Me)
            End If
        End If
    End Sub
    Private Sub List1_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles List1.SelectedValueChanged
        ' Is_SP blocks refreshes while Load is still filling the lists.
        If Not Is_SP Then Exit Sub
        Flex_Ref()
    End Sub
    ''' <summary>
    ''' One handler refreshes for every filter combo box once Load has finished.
    ''' </summary>
    Private Sub SalesMan_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SGroup.SelectedIndexChanged, SColor.SelectedIndexChanged, Mensure.SelectedIndexChanged, SStock.SelectedIndexChanged, Pay.SelectedIndexChanged, SalesMan.SelectedIndexChanged
        If Not Is_SP Then Exit Sub
        Flex_Ref()
    End Sub
    Private Sub SName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles FDate.KeyDown, TDate.KeyDown, SGroup.KeyDown, SColor.KeyDown, Mensure.KeyDown, SStock.KeyDown, Pay.KeyDown, BName.KeyDown, NumInv.KeyDown, SalesMan.KeyDown
        ' Enter in any of these filter fields runs the query.
        If e.KeyCode = Keys.Enter Then Flex_Ref()
    End Sub
    Private Sub SCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SCode.KeyDown
        On Error Resume Next
        ' F4, with right 11, opens the item search seeded with SCode's text. On OK or Yes, column
        ' 2 of the chosen row is copied back into SCode.
        If e.KeyCode = Keys.F4 And Users_EmpChk(11) Then
            Dim frmSearchs As New FrmALE2
            tName = SCode.Text
            tCode = ""
            Select Case frmSearchs.ShowDialog(Me)
                Case Windows.Forms.DialogResult.OK, Windows.Forms.DialogResult.Yes
                    SCode.Text = frmSearchs.DG.Item(2, frmSearchs.DG.CurrentRow.Index).Value
            End Select
        ElseIf e.KeyCode = Keys.Enter Then
            Flex_Ref()
        End If
    End Sub
    Private Sub F_Code_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles F_Code.KeyDown
        On Error Resume Next
        ' F4 opens the code search seeded with this bound and the chosen group, and copies column
        ' 1 of the chosen row back into the box.
        If e.KeyCode = Keys.F4 And Users_CheckL(11) Then
            Dim frmSearchs As New FrmALE6
            tCode = F_Code.Text
            tName = ""
            tGroup = SGroup.Text
            Select Case frmSearchs.ShowDialog(Me)
                Case Windows.Forms.DialogResult.OK, Windows.Forms.DialogResult.Yes
                    F_Code.Text = frmSearchs.DG.Item(1, frmSearchs.DG.CurrentRow.Index).Value
            End Select
        ElseIf e.KeyCode = Keys.Enter Then
            Flex_Ref()
        End If
    End Sub
    Private Sub T_Code_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles T_Code.KeyDown
        On Error Resume Next
        ' The upper bound uses the same search and copy-back as the lower bound.
        If e.KeyCode = Keys.F4 And Users_CheckL(11) Then
            Dim frmSearchs As New FrmALE6
            tCode = T_Code.Text
            tName = ""
            tGroup = SGroup.Text
            Select Case frmSearchs.ShowDialog(Me)
                Case Windows.Forms.DialogResult.OK, Windows.Forms.DialogResult.Yes
                    T_Code.Text = frmSearchs.DG.Item(1, frmSearchs.DG.CurrentRow.Index).Value
            End Select
        ElseIf e.KeyCode = Keys.Enter Then
            Flex_Ref()
        End If
    End Sub
    Private Sub DG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        If e.KeyCode = Keys.Enter And DG.RowCount > 0 Then
            ' Suppressing the key keeps the grid from moving to the next row, so the row that gets
            ' opened is the one that was current.
            e.SuppressKeyPress = True
            Open_Form()
        End If
    End Sub
    Private Sub DG_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG.CellDoubleClick
        If DG.RowCount > 0 Then Open_Form()
    End Sub
    ''' <summary>
    ''' Open_Form looks up the current row's document by Number and copies its NoInvE, CodeInv and
    ''' Number into shared variables. It then opens the editing form that matches CodeInv and
    ''' NoInvE. Each branch first sets that form's New_Edit slot from the matching right, clears
    ''' Is_Save and, in the first two groups, clears GSearch(3).
    ''' </summary>
    Private Sub Open_Form()
        Dim Found As Boolean = False
        On Error Resume Next
        If DatabaseType = DBType.SqlServer Then
            ' Val turns a non-numeric cell into 0, so the lookup then searches for Number = 0.
            GSQLCmd.CommandText = "SELECT * FROM [Stock_F_G] Where [Number] = " & Val(DG.Item(0, DG.CurrentRow.Index).Value)
            GDR = GSQLCmd.ExecuteReader
            GDR.Read()
            If GDR.HasRows Then
                tNoInv = GDR("NoInvE")
                tNumInv = GDR("CodeInv")
                T_NumRec = GDR("Number")
                Found = True
            End If
            GDR.Close()
        ElseIf DatabaseType = DBType.Access Then
            AccessCmd.CommandText = "SELECT * FROM [Stock_F_G] Where [Number] = " & Val(DG.Item(0, DG.CurrentRow.Index).Value)
            AccessDR = AccessCmd.ExecuteReader
            AccessDR.Read()
            If AccessDR.HasRows Then
                tNoInv = AccessDR("NoInvE")
                tNumInv = AccessDR("CodeInv")
                T_NumRec = AccessDR("Number")
                Found = True
            End If
            AccessDR.Close()
        ElseIf DatabaseType = DBType.MySQL Then
            MySQLCmd.CommandText = "SELECT * FROM Stock_F_G Where Number = " & Val(DG.Item(0, DG.CurrentRow.Index).Value)
            MyDR = MySQLCmd.ExecuteReader
            MyDR.Read()
            If MyDR.HasRows Then
                tNoInv = MyDR("NoInvE")
                tNumInv = MyDR("CodeInv")
                T_NumRec = MyDR("Number")
                Found = True
            End If
            MyDR.Close()
        End If
        ' Found stays False when no row matched or the lookup failed, and nothing is opened.
        If Not Found Then Exit Sub
        ' Code 0 opens sales or returned sales, and code 2 opens products out, products in or
        ' returned out, each chosen by NoInvE. Code 6 always opens FrmSNE3. Codes not listed open
        ' nothing.
        Select Case tNumInv
            Case 0
                If tNoInv = "Sales" Then
                    Dim FrmChild As New FrmSNE11
                    New_Edit(9) = Users_CheckL(62)
                    Is_Save(9) = False
                    GSearch(3) = ""
                    If Users_Check(10) Then FrmChild.Show(Me) Else FrmChild.ShowDialog(Me)
                ElseIf tNoInv = "Returned Sales" Then
                    Dim FrmChild As New FrmSNE12
                    New_Edit(10) = Users_CheckL(62)
                    Is_Save(10) = False
                    GSearch(3) = ""
                    If Users_Check(10) Then FrmChild.Show(Me) Else FrmChild.ShowDialog(Me)
                End If
            Case 2
                If tNoInv = "Products Out" Then
                    Dim FrmChild As New FrmSNE13
                    New_Edit(11) = Users_CheckL(72)
                    Is_Save(11) = False
                    GSearch(3) = ""
                    If Users_Check(10) Then FrmChild.Show(Me) Else FrmChild.ShowDialog(Me)
                ElseIf tNoInv = "Products In" Then
                    Dim FrmChild As New FrmSNE14
                    New_Edit(13) = Users_CheckL(52)
                    Is_Save(13) = False
                    GSearch(3) = ""
                    If Users_Check(10) Then FrmChild.Show(Me) Else FrmChild.ShowDialog(Me)
                ElseIf tNoInv = "Returned Out" Then
                    Dim FrmChild As New FrmSNE15
                    New_Edit(19) = Users_EmpChk(32)
                    Is_Save(19) = False
                    GSearch(3) = ""
                    If Users_Check(10) Then FrmChild.Show(Me) Else FrmChild.ShowDialog(Me)
                End If
            Case 6
                Dim FrmChild As New FrmSNE3
                Is_Save(15) = False
                New_Edit(15) = Users_CheckL(82)
                If Users_Check(10) Then FrmChild.Show(Me) Else FrmChild.ShowDialog(Me)
            Case 7
                If tNoInv = "Transfers Of Items" Then
                    Dim FrmChild As New FrmSNE41
                    Is_Save(16) = False
                    New_Edit(16) = Users_CheckL(92)
                    If Users_Check(10) Then FrmChild.Show(Me) Else FrmChild.ShowDialog(Me)
                Else
                    Dim FrmChild As New FrmSNE42
                    Is_Save(20) = False
                    New_Edit(20) = Users_CheckL(122)
                    If Users_Check(10) Then FrmChild.Show(Me) Else FrmChild.ShowDialog(Me)
                End If
            Case 8
                ' For code 8, only New_Edit(18) is set. Right 100 picks FrmSNE22 over FrmSNE21.
                New_Edit(18) = Users_CheckL(102)
                If Not Users_EmpChk(100) Then
                    Dim FrmChild As New FrmSNE21
                    If Users_Check(10) Then FrmChild.Show(Me) Else FrmChild.ShowDialog(Me)
                Else
                    Dim FrmChild As New FrmSNE22
                    If Users_Check(10) Then FrmChild.Show(Me) Else FrmChild.ShowDialog(Me)
                End If
        End Select
    End Sub
    Private Sub List1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles List1.MouseDown
        MyBase.OnMouseDown(e)
        If e.Button = MouseButtons.Left Then
            ' Shift with a left click passes List1 to Change_CheckedListBox and assigns the list
            ' it returns back to List1.
            If (Control.ModifierKeys And Keys.Shift) <> 0 Then List1 = Change_CheckedListBox(List1)
        End If
    End Sub
End Class
