' Builds a filtered, grouped sales statement from Stock_F_G joined to Stock_A and shows it in the
' DG grid, with totals in four labels underneath. Reading_Record turns the filter controls into a
' WHERE clause kept in SWhere. Flex_Ref then builds the SELECT list (STable) and GROUP BY
' (SGroupBy) in the SQL dialect of DatabaseType, loads the rows into one of three DataTables,
' labels columns by position, and runs a second query over the same SELECT for the totals.
' Printing, export and detail buttons reuse those shared fields and the grid's column order, so
' they reflect the last refresh. Is_SP holds off refreshes while Load is filling the filter lists.
Imports System.Runtime.InteropServices.Marshal
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports MySql.Data.MySqlClient

Public Class FrmBAE65
    ''' <summary>
    ''' Xi holds a width change in SizeChanged; YY is the running column index used in Flex_Ref when
    ''' setting headers and widths.
    ''' </summary>
    Dim Xi As Integer, YY As Integer

    ''' <summary>
    ''' One table per layout (Option1, Option2, Option3). DataTable.Clear removes rows but keeps
    ''' columns, so a shared table would collect the columns of every layout it had loaded.
    ''' </summary>
    Dim DT1 As New DataTable
    Dim DT2 As New DataTable
    Dim DT3 As New DataTable
    Dim Ok As Boolean = False

    ''' <summary>
    ''' Set False while Load fills the filter controls, so their change handlers skip Flex_Ref.
    ''' Reading_Record adds a G_NumCode = 0 condition whenever it is False.
    ''' </summary>
    Dim Is_SP As Boolean = False
    ''' <summary>
    ''' The WHERE, SELECT-list and GROUP BY fragments below are shared state written by Flex_Ref and
    ''' read again by the totals query and by P10.
    ''' </summary>
    Dim SWhere As String
    Dim STable As String, S3 As String, S4 As String
    Dim S1 As String, S2 As String, SGroupBy As String

    ''' <summary>
    ''' Dialect-specific aggregate column fragments that Flex_Ref rebuilds on every refresh before
    ''' joining them into STable.
    ''' </summary>
    Dim Type1 As String, Type2 As String, SumIn2 As String
    Dim SumOut As String, SolRet As String, QtyOut1 As String
    Dim QtyOut2 As String

    ''' <summary>
    ''' Writes the full WHERE clause into SS: the date range, the excluded invoice kinds, text
    ''' filters, a code range, status, and optional group, color, size and warehouse filters. The
    ''' clause is built from scratch each call, so nothing carries over from the last refresh.
    ''' </summary>
    Private Sub Reading_Record(ByRef SS As String)
        On Error Resume Next

        ' Access needs # around date literals, while SQL Server and MySQL take quoted strings.
        ' Both ends are formatted with R_Date and the range is inclusive (Between).
        If DatabaseType = DBType.SqlServer Then
            SS = " Where [Date] Between '" & Format(FDate.Value, R_Date) & "' And '" & Format(TDate.Value, R_Date) & "'"
        ElseIf DatabaseType = DBType.Access Then
            SS = " Where [Date] Between #" & Format(FDate.Value, R_Date) & "# And #" & Format(TDate.Value, R_Date) & "#"
        ElseIf DatabaseType = DBType.MySQL Then
            SS = " Where [Date] Between '" & Format(FDate.Value, R_Date) & "' And '" & Format(TDate.Value, R_Date) & "'"
        End If

        ' Every item left unchecked in either list adds an exclusion on NoInvE. List2 always holds
        ' all five kinds, so unchecking one there is enough to drop it.
        For I As Integer = 0 To List1.Items.Count - 1
            If List1.GetItemChecked(I) = False Then
                SS = SS & " And [NoInvE] <> '" & List1.Items(I) & "'"
            End If
        Next
        For I As Integer = 0 To List2.Items.Count - 1
            If List2.GetItemChecked(I) = False Then
                SS = SS & " And [NoInvE] <> '" & List2.Items(I) & "'"
            End If
        Next

        ' Single quotes in user text are doubled so they stay inside the literal, e.g. O'Neil
        ' becomes 'O''Neil'. Empty boxes give Like '%%', which matches any non-null value.
        ' NumInv.Text is tried against both NumInv and NumOrder. Only CodeInv 0, 2 or 8 pass.
        SS = SS & " And Stock_F_G.Name Like '%" & Replace(SCode.Text, "'", "''") & "%'" & _
                  " And G_Name Like '%" & Replace(CCode.Text, "'", "''") & "%'" & _
                  " And Stock_F_G.SalesMan Like '%" & Replace(SalesMan.Text, "'", "''") & "%'" & _
                  " And ([NumInv] Like '%" & Replace(NumInv.Text, "'", "''") & "%' Or [NumOrder] Like '%" & Replace(NumInv.Text, "'", "''") & "%') And ([CodeInv] = 0 Or [CodeInv] = 2 Or [CodeInv] = 8) And [NoInv] <> 'إدخال'"

        ' Either end of the code range may be left blank. G_Code is compared as text, so with
        ' F_Code "10" and T_Code "2" a code "150" passes, because "150" sorts between them.
        If Trim(F_Code.Text) <> "" And Trim(T_Code.Text) = "" Then
            SS = SS & " And G_Code >= '" & Replace(F_Code.Text, "'", "''") & "'"
        ElseIf Trim(F_Code.Text) = "" And Trim(T_Code.Text) <> "" Then
            SS = SS & " And G_Code <= '" & Replace(T_Code.Text, "'", "''") & "'"
        ElseIf Trim(F_Code.Text) <> "" And Trim(T_Code.Text) <> "" Then
            SS = SS & " And G_Code >= '" & Replace(F_Code.Text, "'", "''") & "' And G_Code <= '" & Replace(T_Code.Text, "'", "''") & "'"
        End If


        ' Each choice accepts either of two stored spellings of the status. Any other Pay text
        ' adds no condition.
        If Pay.Text = "Valid" Then
            SS = SS & " And ([Pay] = 'صالحة' Or [Pay] = 'Valid')"
        ElseIf Pay.Text = "InValid" Then
            SS = SS & " And ([Pay] = 'تالفة' Or [Pay] = 'InValid')"
        End If

        ' SQL Server gets SP compared with the string 'False'; Access and MySQL get a boolean
        ' literal. The condition is added only when Users_Check(34) is False.
        If Users_Check(34) = False And DatabaseType = DBType.SqlServer Then
            SS = SS & " And Stock_F_G.SP = 'False'"
        ElseIf Users_Check(34) = False And DatabaseType <> DBType.SqlServer Then
            SS = SS & " And Stock_F_G.SP = False"
        End If

        ' These four combo filters are exact matches and apply only when the box is not empty.
        If SGroup.Text <> "" Then
            SS = SS & " And Stock_F_G.SGroup = '" & Replace(SGroup.Text, "'", "''") & "'"
        End If
        If SColor.Text <> "" Then
            SS = SS & " And Stock_F_G.Color = '" & Replace(SColor.Text, "'", "''") & "'"
        End If
        If Mensure.Text <> "" Then
            SS = SS & " And Stock_F_G.Mensure = '" & Replace(Mensure.Text, "'", "''") & "'"
        End If
        If SStock.Text <> "" Then
            SS = SS & " And [Stock] = '" & Replace(SStock.Text, "'", "''") & "'"
        End If

        If Is_SP = False Then SS = SS & " And [G_NumCode] = 0"

        ' The finished clause is passed through Replace_MySql for MySQL only. Flex_Ref does the
        ' same to STable and SGroupBy.
        If DatabaseType = DBType.MySQL Then
            SS = Replace_MySql(SS)
        End If
    End Sub

    ''' <summary>
    ''' Places the form 20 px inside the main window's tool strip width and height.
    ''' </summary>
    Private Sub Auto_Size()
        On Error Resume Next

        Me.Top = 20
        Me.Left = 20
        Me.Width = FrmMain.ToolStrip1.Width - 40
        Me.Height = FrmMain.Height - 40
    End Sub

    ''' <summary>
    ''' Grows or shrinks right-hand controls by the change in GroupBox1's width. If it goes from 900
    ''' to 1000, Xi becomes 100: those controls shift right by 100 and the stretching ones widen by
    ''' 100.
    ''' </summary>
    Private Sub FrmBAE65_SizeChanged(sender As Object, e As EventArgs) Handles Me.SizeChanged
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
        SCode.Width = SCode.Width + Xi
        CCode.Width = CCode.Width + Xi
        ' These three combos take F_Code's width. SStock is then right-aligned with CCode, and
        ' Label8 sits 92 px to its left.
        SGroup.Width = F_Code.Width
        SStock.Width = F_Code.Width
        Pay.Width = F_Code.Width
        SStock.Left = CCode.Right - SStock.Width
        Label8.Left = SStock.Left - 89 - 3

        Option1.Left = Option1.Left + Xi
        Option2.Left = Option2.Left + Xi
        Option3.Left = Option3.Left + Xi

        SubTotal.Width = SubTotal.Width + Xi

        ' The grid takes the height left after the tool strip, filter box and totals bar, less a
        ' 62 px margin. The four total labels each get a quarter of the bar.
        DG.Height = Me.Height - ToolStrip1.Height - GroupBox1.Height - SubTotal.Height - 62
        SQtyOut.Width = SubTotal.Width / 4
        SSumCost.Width = SubTotal.Width / 4
        SSumOut.Width = SubTotal.Width / 4
        SSolRet.Width = SubTotal.Width / 4
    End Sub

    ''' <summary>
    ''' Enables the print, export, report and detail buttons only when the grid has rows, each also
    ''' subject to its own check. Total-label visibility is set separately and ignores the row
    ''' count.
    ''' </summary>
    Private Sub S_Enabled()
        On Error Resume Next

        If DG.RowCount > 0 Then
            P08.Enabled = Users_EmpChk(12)
            P06.Enabled = Users_CheckL(166)
            P09.Enabled = Users_CheckL(166)
            P10.Enabled = Users_CheckL(166)
            P11.Enabled = Users_CheckL(161)
        Else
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
    ''' Rebuilds the WHERE clause, SELECT list and GROUP BY, loads the result, formats columns, then
    ''' fills the totals. Errors are swallowed line by line and reported once through Err after each
    ''' query.
    ''' </summary>
    Private Sub Flex_Ref()
        On Error Resume Next

        Me.Cursor = Cursors.WaitCursor

        Reading_Record(SWhere)

        ' The grid is unbound and S1/S2 reset before the tables are emptied, so the option checks
        ' below start from a blank layout.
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

        ' Pay is always selected so column positions stay fixed. When Label5 is checked it is also
        ' grouped; otherwise Max([Pay]) collapses it to one value per group and the column is
        ' hidden further down.
        If Label5.Checked = True Then
            S3 = ", [Pay]"
            S4 = ", [Pay]"
        Else
            S3 = ", Max([Pay]) AS [Pay]"
            S4 = ""
        End If

        ' Option1 leaves S1 and S2 empty. Option2 adds a leading warehouse column, and Option3
        ' adds warehouse, size and color.
        If Option2.Checked = True Then
            S1 = "[Stock], "
        End If
        If Option3.Checked = True Then
            S1 = "[Stock], "
            S2 = ", Stock_F_G.Mensure, Stock_F_G.Color"
        End If

        ' When Users_Check(11) is True, each quantity column only counts rows whose Stock_F_G.Type
        ' matches Stock_A.Type1 or Type2. The Type column shows the matching type or an empty
        ' string. The same CASE/IIf expressions are repeated in GROUP BY because the query groups
        ' by the expression, not by its alias.
        If Users_Check(11) = True Then
            If DatabaseType = DBType.SqlServer Or DatabaseType = DBType.MySQL Then
                Type1 = ", CASE WHEN Stock_A.Type1 = Stock_F_G.Type THEN Stock_A.Type1 ELSE '' END AS SType1"
                Type2 = ", CASE WHEN Stock_A.Type2 = Stock_F_G.Type THEN Stock_A.Type2 ELSE '' END AS SType2"
                QtyOut1 = ", Round(Sum(CASE WHEN Stock_A.Type1 = Stock_F_G.Type And Stock_F_G.QtyIn = 0 THEN Stock_F_G.QtyOut ELSE 0 END), " & Users_Digits & ") AS SQtyOut1"
                QtyOut2 = ", Round(Sum(CASE WHEN Stock_A.Type2 = Stock_F_G.Type And Stock_F_G.QtyIn = 0 THEN Stock_F_G.QtyOut ELSE 0 END), " & Users_Digits & ") AS SQtyOut2"
                SGroupBy = " Group By " & S1 & "Stock_F_G.SGroup" & S4 & S2 & _
                           ", CASE WHEN Stock_A.Type1 = Stock_F_G.Type THEN Stock_A.Type1 ELSE '' END" & _
                           ", CASE WHEN Stock_A.Type2 = Stock_F_G.Type THEN Stock_A.Type2 ELSE '' END" & _
                           ", Stock_F_G.Code, Stock_F_G.Name, NumCode"
            ElseIf DatabaseType = DBType.Access Then
                Type1 = ", IIf(Stock_A.Type1 = Stock_F_G.Type, Stock_A.Type1, '') AS SType1"
                Type2 = ", IIf(Stock_A.Type2 = Stock_F_G.Type, Stock_A.Type2, '') AS SType2"
                QtyOut1 = ", Round(Sum(IIf(Stock_A.Type1 = Stock_F_G.Type And Stock_F_G.QtyIn = 0, Stock_F_G.QtyOut, 0)), " & Users_Digits & ") AS SQtyOut1"
                QtyOut2 = ", Round(Sum(IIf(Stock_A.Type2 = Stock_F_G.Type And Stock_F_G.QtyIn = 0, Stock_F_G.QtyOut, 0)), " & Users_Digits & ") AS SQtyOut2"
                SGroupBy = " Group By " & S1 & "Stock_F_G.SGroup" & S4 & S2 & _
                           ", IIf(Stock_A.Type1 = Stock_F_G.Type, Stock_A.Type1, '')" & _
                           ", IIf(Stock_A.Type2 = Stock_F_G.Type, Stock_A.Type2, '')" & _
                           ", Stock_F_G.Code, Stock_F_G.Name, NumCode"
            End If
        Else
            ' Otherwise the two Type columns come straight from Stock_A. The first quantity sums
            ' QtyOut and the second sums SerialOut, both only for rows with QtyIn = 0.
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
                       ", Stock_A.Type1, Stock_A.Type2" & _
                       ", Stock_F_G.Code, Stock_F_G.Name, NumCode"
        End If


        ' Users_Check(33) chooses whether the money columns are multiplied or divided by SolM.
        ' With GG_Total 100, G_SolRet 30 and SolM 2 in divide mode: SSumOut 50, SSumIn2 (100-30)/2
        ' = 35, SSolRet 30/2 = 15. SSolRet is not limited to QtyIn = 0 rows, unlike the other two.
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

        ' Column order here is what the header, width and index code below depends on: optional
        ' warehouse, group, Pay, optional size/color, quantity/type twice, three money columns,
        ' then Code, Name and NumCode last.
        STable = S1 & "Stock_F_G.SGroup" & S3 & S2 & QtyOut1 & Type1 & QtyOut2 & Type2 & _
                 SumOut & SumIn2 & SolRet & " , Stock_F_G.Code, Stock_F_G.Name, NumCode"

        ' Each dialect runs the same statement and loads it into the table for the current option.
        ' The reader is closed before the totals query reuses the command object.
        Err.Clear()
        If DatabaseType = DBType.SqlServer Then
            GSQLCmd = New SqlCommand("SELECT " & STable & " FROM Stock_F_G INNER JOIN Stock_A ON Stock_F_G.G_NumCode = Stock_A.Number" & _
                                     SWhere & SGroupBy & " Order By Stock_F_G.SGroup, Stock_F_G.Code", GSQLConnection)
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
            AccessCmd = New OleDbCommand("SELECT " & STable & " FROM Stock_F_G INNER JOIN Stock_A ON Stock_F_G.G_NumCode = Stock_A.Number" & _
                                         SWhere & SGroupBy & " Order By Stock_F_G.SGroup, Stock_F_G.Code", AccessConnection)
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
            ' STable and SGroupBy are stored after Replace_MySql, so the totals query and P10
            ' reuse the converted text.
            STable = Replace_MySql(STable)
            SGroupBy = Replace_MySql(SGroupBy)

            MySQLCmd = New MySql.Data.MySqlClient.MySqlCommand("SELECT " & STable & " FROM Stock_F_G INNER JOIN Stock_A ON Stock_F_G.G_NumCode = Stock_A.Number" & _
                                         SWhere & SGroupBy & " Order By Stock_F_G.SGroup, Stock_F_G.Code", MySQLConnection)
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

        ' Headers are set by position and must follow STable's order. NumCode, the last column,
        ' gets no header.
        If S1 <> "" Then
            YY = YY + 1 : DG.Columns(YY).HeaderText = "Warehouse"
        End If
        YY = YY + 1 : DG.Columns(YY).HeaderText = "Group"
        YY = YY + 1 : DG.Columns(YY).HeaderText = "Products Status"
        If S2 <> "" Then
            YY = YY + 1 : DG.Columns(YY).HeaderText = "Size"
            YY = YY + 1 : DG.Columns(YY).HeaderText = "Color"
        End If
        YY = YY + 1 : DG.Columns(YY).HeaderText = "Sales Qty"
        YY = YY + 1 : DG.Columns(YY).HeaderText = "Type"
        YY = YY + 1 : DG.Columns(YY).HeaderText = "Sales Qty"
        YY = YY + 1 : DG.Columns(YY).HeaderText = "Type"
        YY = YY + 1 : DG.Columns(YY).HeaderText = "Sales Value"
        YY = YY + 1 : DG.Columns(YY).HeaderText = "Sales Cost"
        YY = YY + 1 : DG.Columns(YY).HeaderText = "Profit Value"
        YY = YY + 1 : DG.Columns(YY).HeaderText = "Customer Code"
        YY = YY + 1 : DG.Columns(YY).HeaderText = "Customer Name"

        ' Widths walk the same order again. The Pay column is shown only when it is grouped, and
        ' the second quantity/type pair is hidden unless Users_Check(9) is True.
        YY = -1
        If S1 <> "" Then
            YY = YY + 1 : DG.Columns(YY).Width = 90
        End If
        YY = YY + 1 : DG.Columns(YY).Width = 90
        YY = YY + 1 : DG.Columns(YY).Width = 65
        DG.Columns(YY).Visible = Label5.Checked
        If S2 <> "" Then
            YY = YY + 1 : DG.Columns(YY).Width = 80
            YY = YY + 1 : DG.Columns(YY).Width = 80
        End If
        YY = YY + 1 : DG.Columns(YY).Width = 70
        YY = YY + 1 : DG.Columns(YY).Width = 55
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
        YY = YY + 1 : DG.Columns(YY).Width = 70
        YY = YY + 1 : DG.Columns(YY).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        YY = YY + 1 : DG.Columns(YY).Visible = False
        YY = YY + 1 : DG.Columns(YY).Visible = False
        YY = YY + 1 : DG.Columns(YY).Visible = False

        ' Totals default to 0 and stay that way when the grid is empty.
        SQtyOut.Text = "Sales Qty : 0"
        SSumOut.Text = "Sales Value : 0"
        SSumCost.Text = "Sales Cost : 0"
        SSolRet.Text = "Profit Value : 0"

        ' Totals come from wrapping the same SELECT as a derived table without its ORDER BY. SQL
        ' Server and MySQL need the AS STable alias, and Access takes the derived table without
        ' one.
        Err.Clear()
        If DG.RowCount > 0 Then
            If DatabaseType = DBType.SqlServer Then
                GSQLCmd.CommandText = "Select Sum(SQtyOut1) AS SSQtyOut1, Sum(SQtyOut2) AS SSQtyOut2, Sum(SSumIn2) AS SSSumIn2, Sum(SSumOut) AS SSSumOut, Sum(SSolRet) AS SSSolRet From (SELECT " & STable & " FROM Stock_F_G INNER JOIN Stock_A ON Stock_F_G.G_NumCode = Stock_A.Number" & SWhere & SGroupBy & ") AS STable"
                GDR = GSQLCmd.ExecuteReader
                GDR.Read()

                SQtyOut.Text = "Sales Qty : " & Math.Round(GDR("SSQtyOut1"), Users_Digits)
                SSumOut.Text = "Sales Value : " & Math.Round(GDR("SSSumOut"), Users_Digits)
                SSumCost.Text = "Sales Cost : " & Math.Round(GDR("SSSumIn2"), Users_Digits)
                SSolRet.Text = "Profit Value : " & Math.Round(GDR("SSSolRet"), Users_Digits)

                ' The second quantity total is added after a slash only when it rounds to a
                ' non-zero value.
                If Math.Round(GDR("SSQtyOut2"), Users_Digits) <> 0 Then
                    SQtyOut.Text = SQtyOut.Text & " / " & Math.Round(GDR("SSQtyOut2"), Users_Digits)
                End If

                GDR.Close()
            ElseIf DatabaseType = DBType.Access Then
                AccessCmd.CommandText = "Select Sum(SQtyOut1) AS SSQtyOut1, Sum(SQtyOut2) AS SSQtyOut2, Sum(SSumIn2) AS SSSumIn2, Sum(SSumOut) AS SSSumOut, Sum(SSolRet) AS SSSolRet From (SELECT " & STable & " FROM Stock_F_G INNER JOIN Stock_A ON Stock_F_G.G_NumCode = Stock_A.Number" & SWhere & SGroupBy & ")"
                AccessDR = AccessCmd.ExecuteReader
                AccessDR.Read()
                SQtyOut.Text = "Sales Qty : " & Math.Round(AccessDR("SSQtyOut1"), Users_Digits)
                SSumOut.Text = "Sales Value : " & Math.Round(AccessDR("SSSumOut"), Users_Digits)
                SSumCost.Text = "Sales Cost : " & Math.Round(AccessDR("SSSumIn2"), Users_Digits)
                SSolRet.Text = "Profit Value : " & Math.Round(AccessDR("SSSolRet"), Users_Digits)

                If Math.Round(AccessDR("SSQtyOut2"), Users_Digits) <> 0 Then
                    SQtyOut.Text = SQtyOut.Text & " / " & Math.Round(AccessDR("SSQtyOut2"), Users_Digits)
                End If
                AccessDR.Close()
            ElseIf DatabaseType = DBType.MySQL Then
                MySQLCmd.CommandText = "Select Sum(SQtyOut1) AS SSQtyOut1, Sum(SQtyOut2) AS SSQtyOut2, Sum(SSumIn2) AS SSSumIn2, Sum(SSumOut) AS SSSumOut, Sum(SSolRet) AS SSSolRet From (SELECT " & STable & " FROM Stock_F_G INNER JOIN Stock_A ON Stock_F_G.G_NumCode = Stock_A.Number" & SWhere & SGroupBy & ") AS STable"
                MyDR = MySQLCmd.ExecuteReader
                MyDR.Read()

                SQtyOut.Text = "Sales Qty : " & Math.Round(MyDR("SSQtyOut1"), Users_Digits)
                SSumOut.Text = "Sales Value : " & Math.Round(MyDR("SSSumOut"), Users_Digits)
                SSumCost.Text = "Sales Cost : " & Math.Round(MyDR("SSSumIn2"), Users_Digits)
                SSolRet.Text = "Profit Value : " & Math.Round(MyDR("SSSolRet"), Users_Digits)

                If Math.Round(MyDR("SSQtyOut2"), Users_Digits) <> 0 Then
                    SQtyOut.Text = SQtyOut.Text & " / " & Math.Round(MyDR("SSQtyOut2"), Users_Digits)
                End If

                MyDR.Close()
            End If
        End If

        ' Reports any error from the totals step once, then clears Err so it does not carry into
        ' later calls.
        If Err.Number <> 0 Then
            MsgBox(Err.Description, MsgBoxStyle.Critical)
            Err.Clear()
        End If

        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Runs for every cell painted, setting violet rows alternating with white.
    ''' </summary>
    Private Sub DG_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        DG.DefaultCellStyle.BackColor = Color.Violet
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub

    ''' <summary>
    ''' Fills the two invoice-kind lists that Reading_Record uses for exclusions. List1 gets only
    ''' the kinds its checks allow, always checked. List2 gets all five kinds, checked only where
    ''' allowed, so disallowed kinds are excluded by default.
    ''' </summary>
    Private Sub Add_List1()
        On Error Resume Next

        List1.Items.Clear()
        List2.Items.Clear()

        If Users_CheckL(61) = True Then
            List1.Items.Add("Sales", True)
            List1.Items.Add("Returned Sales", True)

            List2.Items.Add("Sales", True)
            List2.Items.Add("Returned Sales", True)
        Else
            List2.Items.Add("Sales", False)
            List2.Items.Add("Returned Sales", False)
        End If

        If Users_CheckL(71) = True Then
            List1.Items.Add("Products Out", True)
            List2.Items.Add("Products Out", True)
        Else
            List2.Items.Add("Products Out", False)
        End If
        If Users_EmpChk(31) = True Then
            List1.Items.Add("Returned Out", True)
            List2.Items.Add("Returned Out", True)
        Else
            List2.Items.Add("Returned Out", False)
        End If

        If Users_CheckL(101) = True Then
            List1.Items.Add("POS Cash", True)
            List2.Items.Add("POS Cash", True)
        Else
            List2.Items.Add("POS Cash", False)
        End If

        List1.SelectedIndex = 0
        List2.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Escape closes the form and F5 refreshes. The form only sees keys from child controls when
    ''' KeyPreview is on.
    ''' </summary>
    Private Sub FrmBAE65_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        ElseIf e.KeyCode = Keys.F5 Then
            Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' Is_SP stays False while the dates, lists and combos are filled, so their change events do
    ''' not each run a query. It is then set True and one Flex_Ref loads the grid.
    ''' </summary>
    Private Sub FrmBAE65_Load(sender As Object, e As EventArgs) Handles MyBase.Load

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
    ''' Empties the three tables so their rows are not kept after the form closes.
    ''' </summary>
    Private Sub FrmBAE65_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        DT1.Clear()
        DT2.Clear()
        DT3.Clear()
    End Sub

    Private Sub P01_Click(sender As Object, e As EventArgs) Handles P01.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Header and Footer are shared values read by ClassPrinterE. The footer copies the current
    ''' total labels.
    ''' </summary>
    Private Sub P06_Click(sender As Object, e As EventArgs) Handles P06.Click
        Header = "Groups & Customers Statement - From " & FDate.Value & " To " & TDate.Value
        Footer = SQtyOut.Text & "    " & SSumOut.Text & "    " & SSumCost.Text & "    " & SSolRet.Text
        ClassPrinterE.Print_DataGridView(DG)
    End Sub

    ''' <summary>
    ''' Resets the date range through Get_Dates and reloads.
    ''' </summary>
    Private Sub P07_Click(sender As Object, e As EventArgs) Handles P07.Click
        Get_Dates(FDate.Value, TDate.Value, "Stock_F")

        Flex_Ref()
    End Sub

    ''' <summary>
    ''' Opens the detail form for the current row. T_NumRec is read from the last grid column,
    ''' NumCode, and a zero value opens nothing. Users_Check(10) chooses modeless Show or modal
    ''' ShowDialog.
    ''' </summary>
    Private Sub P08_Click(sender As Object, e As EventArgs) Handles P08.Click
        On Error Resume Next

        If DG.RowCount = 0 Then Exit Sub

        Dim _FrmANE2 As New FrmANE2

        New_Edit(1) = P08.Enabled
        GSearch(2) = ""
        tCodeR = ""

        DG.Focus()
        Is_Save(1) = False
        T_NumRec = Val(DG.Item(DG.ColumnCount - 1, DG.CurrentRow.Index).Value)

        If T_NumRec = 0 Then Exit Sub

        If Users_Check(10) = True Then
            _FrmANE2.Show(Me)
        Else
            _FrmANE2.ShowDialog(Me)
        End If
    End Sub

    ''' <summary>
    ''' Hands the grid to the shared export dialog and shows it modally.
    ''' </summary>
    Private Sub P09_Click(sender As Object, e As EventArgs) Handles P09.Click
        ExpExcelE.DG = DG : ExpExcelE.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' Rebuilds the grid's query from the fields saved by the last Flex_Ref, so the report follows
    ''' the last refresh rather than any filter edited since.
    ''' </summary>
    Private Sub P10_Click(sender As Object, e As EventArgs) Handles P10.Click
        Dim DS As New DataSet

        Read_To_DataSet("SELECT " & STable & " FROM Stock_F_G INNER JOIN Stock_A ON Stock_F_G.G_NumCode = Stock_A.Number" & _
                         SWhere & SGroupBy & " Order By Stock_F_G.SGroup, Stock_F_G.Code", "FrmIA63", DS)

        ClassReportE.Print_Crystal(DS, 182, True)
        DS.Clear()
    End Sub

    ''' <summary>
    ''' Passes the current row's group to FrmBAE45 through tGroup. The group is column 0, or column
    ''' 1 when a warehouse column leads (S1 not empty).
    ''' </summary>
    Private Sub P11_Click(sender As Object, e As EventArgs) Handles P11.Click
        On Error Resume Next

        If DG.RowCount <= 0 Then Exit Sub

        Dim _FrmBAE45 As New FrmBAE45

        DG.Focus()
        If S1 = "" Then
            tGroup = DG(0, DG.CurrentRow.Index).Value
        Else
            tGroup = DG(1, DG.CurrentRow.Index).Value
        End If

        If Users_Check(10) = True Then
            _FrmBAE45.Show(Me)
        Else
            _FrmBAE45.ShowDialog(Me)
        End If
    End Sub

    ''' <summary>
    ''' Switching the Pay-grouping check changes GROUP BY, so the grid reloads.
    ''' </summary>
    Private Sub Label5_CheckedChanged(sender As Object, e As EventArgs) Handles Label5.CheckedChanged
        Flex_Ref()
    End Sub

    ''' <summary>
    ''' A radio switch raises CheckedChanged on both the old and the new button, so this runs
    ''' Flex_Ref twice per switch.
    ''' </summary>
    Private Sub Option1_CheckedChanged(sender As Object, e As EventArgs) Handles Option1.CheckedChanged, Option2.CheckedChanged, Option3.CheckedChanged
        Flex_Ref()
    End Sub

    ''' <summary>
    ''' Reloads on a change of selection in List1 once loading has finished.
    ''' </summary>
    Private Sub List1_SelectedValueChanged(sender As Object, e As EventArgs) Handles List1.SelectedValueChanged
        If Is_SP Then Flex_Ref()
    End Sub

    ''' <summary>
    ''' Any combo filter change reloads, but only after Load has set Is_SP.
    ''' </summary>
    Private Sub SalesMan_SelectedIndexChanged(sender As Object, e As EventArgs) Handles SalesMan.SelectedIndexChanged, _
        SColor.SelectedIndexChanged, Mensure.SelectedIndexChanged, SGroup.SelectedIndexChanged, SStock.SelectedIndexChanged, Pay.SelectedIndexChanged
        If Is_SP Then Flex_Ref()
    End Sub

    ''' <summary>
    ''' Enter in any of these filter controls reloads the grid.
    ''' </summary>
    Private Sub SName_KeyDown(sender As Object, e As KeyEventArgs) Handles FDate.KeyDown, TDate.KeyDown, NumInv.KeyDown, _
        SalesMan.KeyDown, SCode.KeyDown, CCode.KeyDown, SColor.KeyDown, Mensure.KeyDown, SGroup.KeyDown, SStock.KeyDown, Pay.KeyDown
        If e.KeyCode = Keys.Enter Then Flex_Ref()
    End Sub

    ''' <summary>
    ''' F4, when Users_CheckL(11) allows it, opens the FrmALE6 picker, seeded through tCode, tName
    ''' and tGroup. On OK or Yes, column 1 of the picker's current row becomes the lower code bound.
    ''' The picker is disposed either way.
    ''' </summary>
    Private Sub F_Code_KeyDown(sender As Object, e As KeyEventArgs) Handles F_Code.KeyDown
        On Error Resume Next

        If e.KeyCode = Keys.F4 And Users_CheckL(11) = True Then
            Dim FrmALE6 As New FrmALE6

            tCode = F_Code.Text : tName = "" : tGroup = SGroup.Text
            Dim RESULT As Integer = FrmALE6.ShowDialog(Me)

            If RESULT = DialogResult.OK Or RESULT = DialogResult.Yes Then
                F_Code.Text = FrmALE6.DG(1, FrmALE6.DG.CurrentRow.Index).Value
            End If
            FrmALE6.Dispose()
        ElseIf e.KeyCode = Keys.Enter Then
            Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' Same picker flow as F_Code_KeyDown, filling the upper code bound.
    ''' </summary>
    Private Sub T_Code_KeyDown(sender As Object, e As KeyEventArgs) Handles T_Code.KeyDown
        On Error Resume Next

        If e.KeyCode = Keys.F4 And Users_CheckL(11) = True Then
            Dim FrmALE6 As New FrmALE6

            tCode = T_Code.Text : tName = "" : tGroup = SGroup.Text
            Dim RESULT As Integer = FrmALE6.ShowDialog(Me)

            If RESULT = DialogResult.OK Or RESULT = DialogResult.Yes Then
                T_Code.Text = FrmALE6.DG(1, FrmALE6.DG.CurrentRow.Index).Value
            End If
            FrmALE6.Dispose()
        ElseIf e.KeyCode = Keys.Enter Then
            Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' Enter opens the same detail form as P08. SuppressKeyPress stops the grid's default Enter
    ''' handling, which would move to the next row.
    ''' </summary>
    Private Sub DG_KeyDown(sender As Object, e As KeyEventArgs) Handles DG.KeyDown
        If e.KeyCode = Keys.Enter And DG.RowCount > 0 Then
            Dim _FrmANE2 As New FrmANE2

            e.SuppressKeyPress = True

            New_Edit(1) = P08.Enabled
            GSearch(2) = ""
            tCodeR = ""

            DG.Focus()
            Is_Save(1) = False
            T_NumRec = Val(DG.Item(DG.ColumnCount - 1, DG.CurrentRow.Index).Value)

            If T_NumRec = 0 Then Exit Sub

            If Users_Check(10) = True Then
                _FrmANE2.Show(Me)
            Else
                _FrmANE2.ShowDialog(Me)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Double-click opens the detail form for the current row, with the same steps as P08.
    ''' </summary>
    Private Sub DG_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles DG.CellDoubleClick
        If DG.RowCount > 0 Then
            Dim _FrmANE2 As New FrmANE2

            New_Edit(1) = P08.Enabled
            GSearch(2) = ""
            tCodeR = ""

            DG.Focus()
            Is_Save(1) = False
            T_NumRec = Val(DG.Item(DG.ColumnCount - 1, DG.CurrentRow.Index).Value)

            If T_NumRec = 0 Then Exit Sub

            If Users_Check(10) = True Then
                _FrmANE2.Show(Me)
            Else
                _FrmANE2.ShowDialog(Me)
            End If
        End If
    End Sub

    ''' <summary>
    ''' A Shift+left click replaces List1 with the control returned by Change_CheckedListBox. A
    ''' plain click is left to the list's normal handling.
    ''' </summary>
    Private Sub List1_MouseDown(sender As Object, e As MouseEventArgs) Handles List1.MouseDown
        MyBase.OnMouseDown(e)
        If e.Button = MouseButtons.Left Then
            If (Control.ModifierKeys And Keys.Shift) <> 0 Then
                List1 = Change_CheckedListBox(List1)
            End If
        End If
    End Sub
End Class
