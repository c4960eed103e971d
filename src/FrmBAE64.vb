' Builds a customer-by-product sales report that runs against SQL Server, Access or MySQL and
' shows it in the grid DG. Reading_Record turns the filter controls into a WHERE clause. Flex_Ref
' builds engine-specific SELECT and GROUP BY fragments, loads the result into one of three
' DataTables and labels and sizes the grid columns by position. It then sums the same grouped
' query a second time to fill the four totals labels. The WHERE, SELECT and GROUP BY strings are
' kept in fields, so the print and export buttons reuse whatever the last refresh built. Is_SP
' stops the filter-change handlers from refreshing until Load has filled every filter control.
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient

Public Class FrmBAE64
    ''' <summary>
    ''' Xi holds the GroupBox width change during a resize; YY is the running column index Flex_Ref
    ''' uses to label and size grid columns in the same order as the SELECT list.
    ''' </summary>
    Dim Xi As Integer, YY As Integer
    ''' <summary>
    ''' There is one table for each layout option (Option1, Option2, Option3); Flex_Ref clears all
    ''' three and then loads only the one matching the checked option.
    ''' </summary>
    Dim DT1 As New DataTable, DT2 As New DataTable, DT3 As New DataTable
    ''' <summary>
    ''' While Is_SP is False, Reading_Record restricts rows to G_NumCode = 0 and the selection
    ''' handlers skip refreshing; Load sets it True just before the first Flex_Ref.
    ''' </summary>
    Dim Ok As Boolean = False, Is_SP As Boolean = False
    ''' <summary>
    ''' SWhere, STable and SGroupBy are written by Flex_Ref and read again by P10_Click. S1 and S2
    ''' add warehouse, size and color columns, and S3 and S4 decide whether Pay is grouped or
    ''' aggregated.
    ''' </summary>
    Dim SWhere As String, STable As String, S3 As String, S4 As String, S1 As String, S2 As String, SGroupBy As String
    Dim Type1 As String, Type2 As String, SumIn2 As String, SumOut As String, SolRet As String
    Dim QtyOut1 As String, QtyOut2 As String
    ''' <summary>
    ''' Escapes user text for a quoted SQL literal by doubling each single quote, so a'b becomes
    ''' a''b. For MySQL it also doubles backslashes, because MySQL string literals treat backslash
    ''' as an escape character by default.
    ''' </summary>
    Private Function SqlText(ByVal S As String) As String
        S = Replace(S, "'", "''")
        If DatabaseType = DBType.MySQL Then S = Replace(S, "\", "\\")
        Return S
    End Function
    ''' <summary>
    ''' Fills SS with the full WHERE clause built from the date range, document-type lists, text
    ''' filters, code range, status, permissions and combo filters; On Error Resume Next means a
    ''' failing step leaves the clause partly built.
    ''' </summary>
    Private Sub Reading_Record(ByRef SS As String)
        On Error Resume Next
        Dim I As Integer, J As Integer
        If DatabaseType = DBType.SqlServer Then
            ' Dates are formatted with R_Date and quoted; Access needs # delimiters around date
            ' literals, while SQL Server and MySQL use single quotes.
            SS = " Where [Date] Between '" & Format(FDate.Value, R_Date) & "' And '" & Format(TDate.Value, R_Date) & "'"
        ElseIf DatabaseType = DBType.Access Then
            SS = " Where [Date] Between #" & Format(FDate.Value, R_Date) & "# And #" & Format(TDate.Value, R_Date) & "#"
        ElseIf DatabaseType = DBType.MySQL Then
            SS = " Where [Date] Between '" & Format(FDate.Value, R_Date) & "' And '" & Format(TDate.Value, R_Date) & "'"
        End If
        ' Each unchecked document type in either list becomes a NoInvE <> condition, so checking
        ' every item applies no type filter at all.
        For I = 0 To List1.Items.Count - 1
            If List1.GetItemChecked(I) = False Then SS = SS & " And [NoInvE] <> '" & List1.Items(I) & "'"
        Next
        For J = 0 To List2.Items.Count - 1
            If List2.GetItemChecked(J) = False Then SS = SS & " And [NoInvE] <> '" & List2.Items(J) & "'"
        Next
        ' The text boxes act as substring filters, so an empty box matches everything. NumInv is
        ' matched against both NumInv and NumOrder, and only CodeInv values 0, 2 and 8 are kept.
        SS = SS & " And Stock_F_G.Name Like '%" & SqlText(SCode.Text) & "%' And G_Name Like '%" & SqlText(CCode.Text) & "%' And Stock_F_G.SalesMan Like '%" & SqlText(SalesMan.Text) & "%' And ([NumInv] Like '%" & SqlText(NumInv.Text) & "%' Or [NumOrder] Like '%" & SqlText(NumInv.Text) & "%') And ([CodeInv] = 0 Or [CodeInv] = 2 Or [CodeInv] = 8) And [NoInv] <> 'إدخال'"
        ' The code bounds are string comparisons and either end may be left open; for example,
        ' F_Code "100" with T_Code empty keeps codes >= '100', which also includes '2' in text
        ' ordering.
        If Trim(F_Code.Text) <> "" And Trim(T_Code.Text) = "" Then
            SS = SS & " And Stock_F_G.Code >= '" & SqlText(F_Code.Text) & "'"
        ElseIf Trim(F_Code.Text) = "" And Trim(T_Code.Text) <> "" Then
            SS = SS & " And Stock_F_G.Code <= '" & SqlText(T_Code.Text) & "'"
        ElseIf Trim(F_Code.Text) <> "" And Trim(T_Code.Text) <> "" Then
            SS = SS & " And Stock_F_G.Code >= '" & SqlText(F_Code.Text) & "' And Stock_F_G.Code <= '" & SqlText(T_Code.Text) & "'"
        End If
        ' Each status choice matches either of two stored spellings of the same value; any other
        ' Pay text adds no status condition.
        If Pay.Text = "Valid" Then
            SS = SS & " And ([Pay] = 'صالحة' Or [Pay] = 'Valid')"
        ElseIf Pay.Text = "InValid" Then
            SS = SS & " And ([Pay] = 'تالفة' Or [Pay] = 'InValid')"
        End If
        ' Without permission flag 34, rows flagged SP are hidden. SQL Server is compared against
        ' the string 'False' and the other engines against the boolean literal.
        If Users_Check(34) = False And DatabaseType = DBType.SqlServer Then
            SS = SS & " And Stock_F_G.SP = 'False'"
        ElseIf Users_Check(34) = False And DatabaseType <> DBType.SqlServer Then
            SS = SS & " And Stock_F_G.SP = False"
        End If
        If SGroup.Text <> "" Then SS = SS & " And Stock_F_G.SGroup = '" & SqlText(SGroup.Text) & "'"
        If SColor.Text <> "" Then SS = SS & " And Stock_F_G.Color = '" & SqlText(SColor.Text) & "'"
        If Mensure.Text <> "" Then SS = SS & " And Stock_F_G.Mensure = '" & SqlText(Mensure.Text) & "'"
        If SStock.Text <> "" Then SS = SS & " And [Stock] = '" & SqlText(SStock.Text) & "'"
        If Is_SP = False Then SS = SS & " And [G_NumCode] = 0"
        ' MySQL gets the finished clause passed through Replace_MySql, as Flex_Ref does with
        ' STable and SGroupBy, so all three pieces are rewritten the same way.
        If DatabaseType = DBType.MySQL Then SS = Replace_MySql(SS)
    End Sub
    ''' <summary>
    ''' Fits the form inside the main window with a 20-pixel margin on each side; Load calls it, and
    ''' the resulting SizeChanged event relays out the child controls.
    ''' </summary>
    Private Sub Auto_Size()
        On Error Resume Next
        Me.Top = 20
        Me.Left = 20
        Me.Width = FrmMain.ToolStrip1.Width - 40
        Me.Height = FrmMain.Height - 40
    End Sub
    ''' <summary>
    ''' Lays out child controls from the change in GroupBox width rather than absolute positions.
    ''' For example, if the box was 900 wide and the form becomes 1040, the box becomes 1000, Xi is
    ''' 100, and every right-side control moves 100 pixels right.
    ''' </summary>
    Private Sub FrmBAE64_SizeChanged(sender As System.Object, e As System.EventArgs) Handles MyBase.SizeChanged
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
        ' The three combos are set to F_Code's width so they stay the same size, and SStock is
        ' then right-aligned to CCode with its label placed 92 pixels to its left.
        SGroup.Width = F_Code.Width
        SStock.Width = F_Code.Width
        Pay.Width = F_Code.Width
        SStock.Left = CCode.Right - SStock.Width
        Label8.Left = SStock.Left - 89 - 3
        Option1.Left = Option1.Left + Xi
        Option2.Left = Option2.Left + Xi
        Option3.Left = Option3.Left + Xi
        SubTotal.Width = SubTotal.Width + Xi
        ' The grid takes the height left after the toolbar, filter box and totals strip, and the
        ' four totals labels below each get a quarter of the strip.
        DG.Height = Me.Height - ToolStrip1.Height - GroupBox1.Height - SubTotal.Height - 62
        SQtyOut.Width = CInt(SubTotal.Width / 4)
        SSumCost.Width = CInt(SubTotal.Width / 4)
        SSumOut.Width = CInt(SubTotal.Width / 4)
        SSolRet.Width = CInt(SubTotal.Width / 4)
    End Sub
    ''' <summary>
    ''' Row-level buttons are enabled only when the grid has rows and the matching permission check
    ''' passes; each totals label is shown or hidden by its own permission regardless of row count.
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
    ''' Rebuilds the whole report. The column labels and widths set further down assume the exact
    ''' order of fields in STable, so any change to the SELECT list must be matched there.
    ''' </summary>
    Private Sub Flex_Ref()
        On Error Resume Next
        Me.Cursor = Cursors.WaitCursor
        Reading_Record(SWhere)
        ' Unbinding the grid and resetting S1 and S2 before reading the options ensures a layout
        ' switch does not keep columns from the previous query.
        DG.DataBindings.Clear()
        DG.DataMember = ""
        S1 = "" : DG.ClearSelection() : DG.DataSource = Nothing : S2 = ""
        DT1.Clear() : DT2.Clear() : DT3.Clear()
        YY = 0
        ' When Label5 is checked, Pay is selected and grouped, so one customer-product pair can
        ' split into several rows by status; otherwise Max([Pay]) folds them into one.
        If Label5.Checked = True Then
            S3 = ", [Pay]" : S4 = ", [Pay]"
        Else
            S3 = ", Max([Pay]) AS [Pay]" : S4 = ""
        End If
        If Option2.Checked = True Then S1 = ", [Stock]"
        If Option3.Checked = True Then S1 = ", [Stock]" : S2 = ", Stock_F_G.Mensure, Stock_F_G.Color"
        ' With permission flag 11, each type column shows the product's unit type only when it
        ' equals the line's Type, and each quantity sums only lines of that type. The GROUP BY
        ' repeats the same CASE or IIf expressions because every non-aggregated select expression
        ' must appear there.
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
            ' Without flag 11, both raw types are shown; the first quantity sums QtyOut and the
            ' second sums SerialOut, each only for lines where QtyIn is 0.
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
        ' Flag 33 chooses whether amounts are multiplied or divided by SolM. With GG_Total 100,
        ' G_SolRet 30 and SolM 2 on a line with QtyIn 0, value is 200 or 50, cost 140 or 35, and
        ' profit 60 or 15.
        If DatabaseType = DBType.SqlServer Or DatabaseType = DBType.MySQL Then
            If Users_Check(33) = True Then
                ' Value and cost count only lines with QtyIn 0, but profit sums G_SolRet over
                ' every matched line.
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
        ' The SELECT list order fixes the grid columns: NumCode at 0, then code, name, optional
        ' Stock, SGroup, product code and name, Pay, optional Mensure and Color, two quantity/type
        ' pairs, value, cost, profit, NameE and G_NumCode last.
        STable = "NumCode , Stock_F_G.Code, Stock_F_G.Name" & S1 & ", Stock_F_G.SGroup, [G_Code], [G_Name]" & S3 & S2 & QtyOut1 & Type1 & QtyOut2 & Type2 & SumOut & SumIn2 & SolRet & ", [NameE], [G_NumCode]"
        ' Err is cleared so the check after loading reports only an error raised by this query.
        Err.Clear()
        If DatabaseType = DBType.SqlServer Then
            GSQLCmd = New SqlCommand("SELECT " & STable & " FROM Stock_F_G INNER JOIN Stock_A ON Stock_F_G.G_NumCode = Stock_A.Number" & SWhere & SGroupBy & " Order By Stock_F_G.Code, Stock_F_G.SGroup, [G_Code]", GSQLConnection)
            If Option1.Checked = True Then
                ' Only the table for the checked option is loaded and bound; Option3 falls through
                ' to DT3.
                GDR = GSQLCmd.ExecuteReader() : DT1.Load(GDR) : DG.DataSource = DT1
            ElseIf Option2.Checked = True Then
                GDR = GSQLCmd.ExecuteReader() : DT2.Load(GDR) : DG.DataSource = DT2
            Else
                GDR = GSQLCmd.ExecuteReader() : DT3.Load(GDR) : DG.DataSource = DT3
            End If
            GDR.Close()
            If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Critical)
            S_Enabled()
        ElseIf DatabaseType = DBType.Access Then
            AccessCmd = New OleDbCommand("SELECT " & STable & " FROM Stock_F_G INNER JOIN Stock_A ON Stock_F_G.G_NumCode = Stock_A.Number" & SWhere & SGroupBy & " Order By Stock_F_G.Code, Stock_F_G.SGroup, [G_Code]", AccessConnection)
            If Option1.Checked = True Then
                AccessDR = AccessCmd.ExecuteReader() : DT1.Load(AccessDR) : DG.DataSource = DT1
            ElseIf Option2.Checked = True Then
                AccessDR = AccessCmd.ExecuteReader() : DT2.Load(AccessDR) : DG.DataSource = DT2
            Else
                AccessDR = AccessCmd.ExecuteReader() : DT3.Load(AccessDR) : DG.DataSource = DT3
            End If
            AccessDR.Close()
            If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Critical)
            S_Enabled()
        ElseIf DatabaseType = DBType.MySQL Then
            ' MySQL gets STable and SGroupBy rewritten in place, so the totals query below and P10
            ' reuse the rewritten text.
            STable = Replace_MySql(STable) : SGroupBy = Replace_MySql(SGroupBy)
            MySQLCmd = New MySqlCommand("SELECT " & STable & " FROM Stock_F_G INNER JOIN Stock_A ON Stock_F_G.G_NumCode = Stock_A.Number" & SWhere & SGroupBy & " Order By Stock_F_G.Code, Stock_F_G.SGroup, G_Code", MySQLConnection)
            If Option1.Checked = True Then
                MyDR = MySQLCmd.ExecuteReader() : DT1.Load(MyDR) : DG.DataSource = DT1
            ElseIf Option2.Checked = True Then
                MyDR = MySQLCmd.ExecuteReader() : DT2.Load(MyDR) : DG.DataSource = DT2
            Else
                MyDR = MySQLCmd.ExecuteReader() : DT3.Load(MyDR) : DG.DataSource = DT3
            End If
            MyDR.Close()
            If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Critical)
            S_Enabled()
        End If
        ' Headers are assigned by counting from column 1. Option1 gives 16 columns (0 to 15),
        ' Option2 adds the warehouse and gives 17, and Option3 adds warehouse, size and color for
        ' 19.
        YY = YY + 1
        DG.Columns(YY).HeaderText = "Customer Code"
        YY = YY + 1
        DG.Columns(YY).HeaderText = "Customer Name"
        If S1 <> "" Then
            YY = YY + 1
            DG.Columns(YY).HeaderText = "Warehouse"
        End If
        YY = YY + 1
        DG.Columns(YY).HeaderText = "Group"
        YY = YY + 1
        DG.Columns(YY).HeaderText = "Product Code"
        YY = YY + 1
        DG.Columns(YY).HeaderText = "Product Name"
        YY = YY + 1
        DG.Columns(YY).HeaderText = "Product Status"
        If S2 <> "" Then
            YY = YY + 1
            DG.Columns(YY).HeaderText = "Size"
            YY = YY + 1
            DG.Columns(YY).HeaderText = "Color"
        End If
        YY = YY + 1
        DG.Columns(YY).HeaderText = "Sales Qty"
        YY = YY + 1
        DG.Columns(YY).HeaderText = "Type"
        YY = YY + 1
        DG.Columns(YY).HeaderText = "Sales Qty"
        YY = YY + 1
        DG.Columns(YY).HeaderText = "Type"
        YY = YY + 1
        DG.Columns(YY).HeaderText = "Sales Value"
        YY = YY + 1
        DG.Columns(YY).HeaderText = "Sales Cost"
        YY = YY + 1
        DG.Columns(YY).HeaderText = "Profit Value"
        ' Column 0 holds NumCode, the record number P08 reads, so it is hidden but kept.
        DG.Columns(0).Visible = False
        YY = 0
        YY = YY + 1 : DG.Columns(YY).Width = 70
        YY = YY + 1 : DG.Columns(YY).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        If S1 <> "" Then
            YY = YY + 1 : DG.Columns(YY).Width = 90
        End If
        YY = YY + 1 : DG.Columns(YY).Width = 90
        YY = YY + 1 : DG.Columns(YY).Width = 70
        YY = YY + 1 : DG.Columns(YY).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        ' The status column is shown only when Label5 groups by Pay; otherwise it holds the Max
        ' value that was folded together.
        YY = YY + 1 : DG.Columns(YY).Width = 65 : DG.Columns(YY).Visible = Label5.Checked
        If S2 <> "" Then
            YY = YY + 1 : DG.Columns(YY).Width = 80
            YY = YY + 1 : DG.Columns(YY).Width = 80
        End If
        YY = YY + 1 : DG.Columns(YY).Width = 70
        YY = YY + 1 : DG.Columns(YY).Width = 55
        ' The second quantity and type pair is hidden without permission flag 9, but its values
        ' still go into the totals query.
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
        ' NameE and G_NumCode are hidden; P04 reads G_NumCode as the grid's last column.
        YY = YY + 1 : DG.Columns(YY).Visible = False
        YY = YY + 1 : DG.Columns(YY).Visible = False

        ' Labels are reset first, so an empty result or a failed totals query still shows zeros.
        SQtyOut.Text = "Sales Qty : 0"
        SSumOut.Text = "Sales Value : 0"
        SSumCost.Text = "Sales Cost : 0"
        SSolRet.Text = "Profit Value : 0"
        If DG.RowCount > 0 Then
            If DatabaseType = DBType.SqlServer Then
                ' Runs the grouped SELECT again as a derived table and sums its columns. SQL
                ' Server and MySQL need the AS STable alias here, while the Access form omits it,
                ' and ORDER BY is left out inside the subquery.
                GSQLCmd.CommandText = "Select Sum(SQtyOut1) AS SSQtyOut1, Sum(SQtyOut2) AS SSQtyOut2, Sum(SSumIn2) AS SSSumIn2, Sum(SSumOut) AS SSSumOut, Sum(SSolRet) AS SSSolRet From (SELECT " & STable & " FROM Stock_F_G INNER JOIN Stock_A ON Stock_F_G.G_NumCode = Stock_A.Number" & SWhere & SGroupBy & ") AS STable"
                GDR = GSQLCmd.ExecuteReader() : GDR.Read()
                SQtyOut.Text = "Sales Qty : " & Math.Round(GDR("SSQtyOut1"), Users_Digits)
                SSumOut.Text = "Sales Value : " & Math.Round(GDR("SSSumOut"), Users_Digits)
                SSumCost.Text = "Sales Cost : " & Math.Round(GDR("SSSumIn2"), Users_Digits)
                SSolRet.Text = "Profit Value : " & Math.Round(GDR("SSSolRet"), Users_Digits)
                ' The second quantity total is appended only when it rounds to non-zero. For
                ' example, totals of 12.3 and 4 give "Sales Qty : 12.3 / 4".
                If Math.Round(GDR("SSQtyOut2"), Users_Digits) <> 0 Then SQtyOut.Text = SQtyOut.Text & " / " & Math.Round(GDR("SSQtyOut2"), Users_Digits)
                GDR.Close()
            ElseIf DatabaseType = DBType.Access Then
                AccessCmd.CommandText = "Select Sum(SQtyOut1) AS SSQtyOut1, Sum(SQtyOut2) AS SSQtyOut2, Sum(SSumIn2) AS SSSumIn2, Sum(SSumOut) AS SSSumOut, Sum(SSolRet) AS SSSolRet From (SELECT " & STable & " FROM Stock_F_G INNER JOIN Stock_A ON Stock_F_G.G_NumCode = Stock_A.Number" & SWhere & SGroupBy & ")"
                AccessDR = AccessCmd.ExecuteReader() : AccessDR.Read()
                SQtyOut.Text = "Sales Qty : " & Math.Round(AccessDR("SSQtyOut1"), Users_Digits)
                SSumOut.Text = "Sales Value : " & Math.Round(AccessDR("SSSumOut"), Users_Digits)
                SSumCost.Text = "Sales Cost : " & Math.Round(AccessDR("SSSumIn2"), Users_Digits)
                SSolRet.Text = "Profit Value : " & Math.Round(AccessDR("SSSolRet"), Users_Digits)
                If Math.Round(AccessDR("SSQtyOut2"), Users_Digits) <> 0 Then SQtyOut.Text = SQtyOut.Text & " / " & Math.Round(AccessDR("SSQtyOut2"), Users_Digits)
                AccessDR.Close()
            ElseIf DatabaseType = DBType.MySQL Then
                MySQLCmd.CommandText = "Select Sum(SQtyOut1) AS SSQtyOut1, Sum(SQtyOut2) AS SSQtyOut2, Sum(SSumIn2) AS SSSumIn2, Sum(SSumOut) AS SSSumOut, Sum(SSolRet) AS SSSolRet From (SELECT " & STable & " FROM Stock_F_G INNER JOIN Stock_A ON Stock_F_G.G_NumCode = Stock_A.Number" & SWhere & SGroupBy & ") AS STable"
                MyDR = MySQLCmd.ExecuteReader() : MyDR.Read()
                SQtyOut.Text = "Sales Qty : " & Math.Round(MyDR("SSQtyOut1"), Users_Digits)
                SSumOut.Text = "Sales Value : " & Math.Round(MyDR("SSSumOut"), Users_Digits)
                SSumCost.Text = "Sales Cost : " & Math.Round(MyDR("SSSumIn2"), Users_Digits)
                SSolRet.Text = "Profit Value : " & Math.Round(MyDR("SSSolRet"), Users_Digits)
                If Math.Round(MyDR("SSQtyOut2"), Users_Digits) <> 0 Then SQtyOut.Text = SQtyOut.Text & " / " & Math.Round(MyDR("SSQtyOut2"), Users_Digits)
                MyDR.Close()
            End If
        End If
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' This runs on every cell format event and sets the grid-wide alternating row colors.
    ''' </summary>
    Private Sub DG_CellFormatting(sender As Object, e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        DG.DefaultCellStyle.BackColor = Color.Violet
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub
    ''' <summary>
    ''' Fills both document-type lists. List1 gets only the types the user may see, all checked.
    ''' List2 gets every type, and the types without permission are added unchecked, so
    ''' Reading_Record excludes them.
    ''' </summary>
    Private Sub Add_List1()
        On Error Resume Next
        List1.Items.Clear() : List2.Items.Clear()
        If Users_CheckL(61) = True Then
            List1.Items.Add("Sales", True) : List1.Items.Add("Returned Sales", True)
            List2.Items.Add("Sales", True) : List2.Items.Add("Returned Sales", True)
        Else
            List2.Items.Add("Sales", False) : List2.Items.Add("Returned Sales", False)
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
        ' Selecting index 0 raises List1's SelectedValueChanged; during Load, Is_SP is still
        ' False, so this does not trigger a refresh.
        List1.SelectedIndex = 0 : List2.SelectedIndex = 0
    End Sub
    ''' <summary>
    ''' Escape closes the form and F5 rebuilds the report.
    ''' </summary>
    Private Sub FrmBAE64_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        ElseIf e.KeyCode = Keys.F5 Then
            Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' The order matters. Is_SP stays False while dates, lists and combos are filled, so their
    ''' change events do not each run a query. Flex_Ref then runs once after Is_SP is set True.
    ''' </summary>
    Private Sub FrmBAE64_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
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
    ''' Clears all three tables on close so their rows are released along with the grid binding.
    ''' </summary>
    Private Sub FrmBAE64_FormClosing(sender As System.Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        DT1.Clear() : DT2.Clear() : DT3.Clear()
    End Sub
    Private Sub P01_Click(sender As System.Object, e As System.EventArgs) Handles P01.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Opens FrmANE6 for the current row. The record number is read from the last column
    ''' (G_NumCode) and handed over through the shared T_NumRec, and permission flag 10 chooses a
    ''' modeless or a modal window.
    ''' </summary>
    Private Sub P04_Click(sender As Object, e As System.EventArgs) Handles P04.Click
        On Error Resume Next
        If DG.RowCount = 0 Then Exit Sub
        Dim FrmANE6 = New FrmANE6
        DG.Focus() : Is_Save(3) = False : New_Edit(3) = P04.Enabled : GSearch(1) = ""
        T_NumRec = Val(DG(DG.ColumnCount - 1, DG.CurrentRow.Index).Value)
        If Users_Check(10) = True Then
            FrmANE6.Show(Me)
        Else
            FrmANE6.ShowDialog(Me)
        End If
    End Sub
    ''' <summary>
    ''' Prints the grid with a date-range header and a footer made from the current text of the four
    ''' totals labels.
    ''' </summary>
    Private Sub P06_Click(sender As Object, e As System.EventArgs) Handles P06.Click
        Header = "Customers & Products Statement - From " & FDate.Value & " To " & TDate.Value
        Footer = SQtyOut.Text & "    " & SSumOut.Text & "    " & SSumCost.Text & "    " & SSolRet.Text
        Print_DataGridView(DG)
    End Sub
    ''' <summary>
    ''' Resets the date range through Get_Dates and reloads the report.
    ''' </summary>
    Private Sub P07_Click(sender As System.Object, e As System.EventArgs) Handles P07.Click
        Get_Dates(FDate.Value, TDate.Value, "Stock_F") : Flex_Ref()
    End Sub
    ''' <summary>
    ''' Opens FrmANE2 for the current row's NumCode from hidden column 0; a zero or non-numeric
    ''' value gives T_NumRec 0, and nothing opens.
    ''' </summary>
    Private Sub P08_Click(sender As System.Object, e As System.EventArgs) Handles P08.Click
        On Error Resume Next
        If DG.RowCount = 0 Then Exit Sub
        Dim FrmANE2 = New FrmANE2
        New_Edit(1) = P08.Enabled : GSearch(2) = "" : tCodeR = ""
        DG.Focus() : Is_Save(1) = False
        T_NumRec = Val(DG(0, DG.CurrentRow.Index).Value)
        If T_NumRec = 0 Then Exit Sub
        If Users_Check(10) = True Then
            FrmANE2.Show(Me)
        Else
            FrmANE2.ShowDialog(Me)
        End If
    End Sub
    ''' <summary>
    ''' Hands the grid to the export dialog, which reads it directly.
    ''' </summary>
    Private Sub P09_Click(sender As System.Object, e As System.EventArgs) Handles P09.Click
        ExpExcelE.DG = DG
        ExpExcelE.ShowDialog(Me)
    End Sub
    ''' <summary>
    ''' Reruns the last SELECT from the stored SWhere, STable and SGroupBy fields, so it reflects
    ''' the filters as they stood at the last refresh, not any unapplied edits.
    ''' </summary>
    Private Sub P10_Click(sender As System.Object, e As System.EventArgs) Handles P10.Click
        Dim Ds As New DataSet
        Read_To_DataSet("SELECT " & STable & " FROM Stock_F_G INNER JOIN Stock_A ON Stock_F_G.G_NumCode = Stock_A.Number" & SWhere & SGroupBy & " Order By Stock_F_G.Code, Stock_F_G.SGroup, [G_Code]", "FrmIA63", Ds)
        Print_Crystal(Ds, 181, True) : Ds.Clear()
    End Sub
    ''' <summary>
    ''' Passes the current row's customer code (column 1) through the shared tCode to FrmIAE2.
    ''' </summary>
    Private Sub P11_Click(sender As System.Object, e As System.EventArgs) Handles P11.Click
        On Error Resume Next
        If DG.RowCount > 0 Then
            Dim FrmIAE2 = New FrmIAE2
            DG.Focus() : tCode = DG(1, DG.CurrentRow.Index).Value
            If Users_Check(10) = True Then
                FrmIAE2.Show(Me)
            Else
                FrmIAE2.ShowDialog(Me)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Toggling status grouping changes both the SELECT and GROUP BY, so the report is rebuilt at
    ''' once.
    ''' </summary>
    Private Sub Label5_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles Label5.CheckedChanged
        Flex_Ref()
    End Sub
    ''' <summary>
    ''' One handler serves all three layout options, since each option changes the selected columns
    ''' and the target table.
    ''' </summary>
    Private Sub Option1_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles Option1.CheckedChanged, Option2.CheckedChanged, Option3.CheckedChanged
        Flex_Ref()
    End Sub
    ''' <summary>
    ''' Checking or selecting a list item refreshes the report only after Load has finished.
    ''' </summary>
    Private Sub List1_SelectedValueChanged(sender As System.Object, e As System.EventArgs) Handles List1.SelectedValueChanged
        If Is_SP = True Then
            Flex_Ref()
        End If
    End Sub
    ''' <summary>
    ''' Combo selections refresh immediately once Load is done, while typed text in these combos
    ''' only applies on Enter through SName_KeyDown.
    ''' </summary>
    Private Sub SalesMan_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles SalesMan.SelectedIndexChanged, SGroup.SelectedIndexChanged, SColor.SelectedIndexChanged, Mensure.SelectedIndexChanged, SStock.SelectedIndexChanged, Pay.SelectedIndexChanged
        If Is_SP = True Then
            Flex_Ref()
        End If
    End Sub
    ''' <summary>
    ''' Text filters and dates are applied only when Enter is pressed in one of these controls.
    ''' </summary>
    Private Sub SName_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles SalesMan.KeyDown, SGroup.KeyDown, SColor.KeyDown, Mensure.KeyDown, CCode.KeyDown, SCode.KeyDown, NumInv.KeyDown, SStock.KeyDown, FDate.KeyDown, TDate.KeyDown, Pay.KeyDown
        If e.KeyCode = Keys.Enter Then
            Flex_Ref()
        End If
    End Sub
    ''' <summary>
    ''' F4, with permission, opens FrmALE2 as a picker seeded with the current text through tCode.
    ''' On OK or Yes, column 1 of the picker's current row is copied into F_Code, and the report is
    ''' not refreshed until Enter.
    ''' </summary>
    Private Sub F_Code_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles F_Code.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.F4 And Users_EmpChk(11) = True Then
            Dim FrmEmp As New FrmALE2
            tCode = F_Code.Text : tName = ""
            Dim Msg As Integer = FrmEmp.ShowDialog(Me)
            If Msg = vbOK Or Msg = vbYes Then
                F_Code.Text = FrmEmp.DG(1, FrmEmp.DG.CurrentRow.Index).Value
            End If
        ElseIf e.KeyCode = Keys.Enter Then
            Flex_Ref()
        End If
    End Sub
    ''' <summary>
    ''' Works the same way as F_Code_KeyDown, but for the upper bound of the code range.
    ''' </summary>
    Private Sub T_Code_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles T_Code.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.F4 And Users_EmpChk(11) = True Then
            Dim FrmEmp As New FrmALE2
            tCode = T_Code.Text : tName = ""
            Dim Msg As Integer = FrmEmp.ShowDialog(Me)
            If Msg = vbOK Or Msg = vbYes Then
                T_Code.Text = FrmEmp.DG(1, FrmEmp.DG.CurrentRow.Index).Value
            End If
        ElseIf e.KeyCode = Keys.Enter Then
            Flex_Ref()
        End If
    End Sub
    ''' <summary>
    ''' Enter opens the same record window as P08 without the permission-free path of P08's RowCount
    ''' check. SuppressKeyPress stops the grid from also moving to the next row.
    ''' </summary>
    Private Sub DG_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        If e.KeyCode = Keys.Enter And DG.RowCount > 0 Then
            Dim FrmANE2 = New FrmANE2 : e.SuppressKeyPress = True
            GSearch(2) = "" : Is_Save(1) = False : New_Edit(1) = P08.Enabled : tCodeR = ""
            T_NumRec = Val(DG(0, DG.CurrentRow.Index).Value)
            If T_NumRec = 0 Then Exit Sub
            If Users_Check(10) = True Then
                FrmANE2.Show(Me)
            Else
                FrmANE2.ShowDialog(Me)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Double-clicking any cell opens the current row's record in FrmANE2, the same way as pressing
    ''' Enter.
    ''' </summary>
    Private Sub DG_CellDoubleClick(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG.CellDoubleClick
        If DG.RowCount > 0 Then
            Dim FrmANE2 = New FrmANE2
            GSearch(2) = "" : Is_Save(1) = False : New_Edit(1) = P08.Enabled : tCodeR = ""
            T_NumRec = Val(DG(0, DG.CurrentRow.Index).Value)
            If T_NumRec = 0 Then Exit Sub
            If Users_Check(10) = True Then
                FrmANE2.Show(Me)
            Else
                FrmANE2.ShowDialog(Me)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Shift with a left click passes List1 to Change_CheckedListBox and assigns the returned list
    ''' back to the List1 field.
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
