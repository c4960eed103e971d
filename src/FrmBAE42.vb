' Loads rows from Stock_F_G into the grid DG, filtered by the form's controls and grouped per row,
' then shows purchase, sales and profit totals beneath it. The same path runs against SQL Server,
' Access or MySQL, chosen by DatabaseType. Reading_Record turns the filter controls into a WHERE
' clause held in SWhere. Get_Fields builds four parallel column lists whose order matches the
' SELECT list. Flex_Ref runs the grid query, then an aggregate query over the same WHERE and
' HAVING text. Filter changes call Flex_Ref only once Is_SP is True, which the Load handler sets
' after every control is filled.
Imports System.Data.SqlClient
Imports MySql.Data.MySqlClient
Imports System.Data.OleDb

Public Class FrmBAE42
    ''' <summary>
    ''' Scratch value for the resize handler: it holds GroupBox1's old width, then the change in
    ''' width that the other controls are shifted by.
    ''' </summary>
    Dim Xi As Integer
    ''' <summary>
    ''' Holds the grid's rows. Flex_Ref replaces it with a new table on each refresh rather than
    ''' clearing it, so columns from an earlier layout do not carry over.
    ''' </summary>
    Dim DT As New DataTable
    Dim Ok As Boolean = False
    ''' <summary>
    ''' Gate for refreshes. While it is False, the selection-change handlers return early, and
    ''' Reading_Record adds "[Number] = 0" to the clause. Load keeps it False while it fills the
    ''' lists and combos.
    ''' </summary>
    Dim Is_SP As Boolean = False
    ''' <summary>
    ''' These four hidden ListBoxes are parallel lists. Item i in each describes the same grid
    ''' column (field name, width, two captions), and their order must stay aligned with the column
    ''' order of the grid query.
    ''' </summary>
    Dim Width_List As New ListBox
    Dim Field_List As New ListBox
    Dim Caption1_List As New ListBox
    Dim Caption2_List As New ListBox
    ''' <summary>
    ''' HAVING clause from the filter dialog, or an empty string. Both queries in Flex_Ref append it
    ''' after GROUP BY.
    ''' </summary>
    Dim TSFilter As String
    ''' <summary>
    ''' WHERE clause rebuilt by Reading_Record on every refresh. Both the grid query and the totals
    ''' query use it.
    ''' </summary>
    Dim SWhere As String
    ''' <summary>
    ''' Column text given to Read_Records and spliced directly into the SELECT list of the grid
    ''' query.
    ''' </summary>
    Dim STable As String
    ''' <summary>
    ''' Doubles single quotes so typed text can sit inside a quoted SQL literal: O'Neil becomes
    ''' O''Neil. For MySQL it also doubles backslashes, so a\b becomes a\\b.
    ''' </summary>
    Private Function Sql_Str(ByVal S As String) As String
        Sql_Str = Replace(S, "'", "''")
        If DatabaseType = DBType.MySQL Then Sql_Str = Replace(Sql_Str, "\", "\\")
    End Function
    ''' <summary>
    ''' Builds the WHERE clause into SS, passed by reference (Flex_Ref passes SWhere). It starts
    ''' with a date range whose literal style depends on the provider: quotes for SQL Server and
    ''' MySQL, # delimiters for Access. Every later condition is appended with " And ", so the date
    ''' clause must come first.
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
        ' Each unchecked entry in either list excludes its document type by NoInvE. Add_List1 puts
        ' types that Users_CheckL denies into List2 unchecked only, so those types are always
        ' excluded. An entry present in both lists may add the same condition twice, which changes
        ' nothing in the result.
        For I = 0 To List1.Items.Count - 1
            If List1.GetItemChecked(I) = False Then
                SS &= " And [NoInvE] <> '" & List1.Items(I) & "'"
            End If
        Next
        For J = 0 To List2.Items.Count - 1
            If List2.GetItemChecked(J) = False Then
                SS &= " And [NoInvE] <> '" & List2.Items(J) & "'"
            End If
        Next
        ' Free-text boxes match with LIKE '%text%', so an empty box matches any value. SCode
        ' searches both Code and Name, CCode both CCode and Customer, and NumInv both NumInv and
        ' NumOrder.
        SS &= " And ([Code] Like '%" & Sql_Str(SCode.Text) & "%' OR [Name] Like '%" & Sql_Str(SCode.Text) & "%')" _
                 & " And (CCode Like '%" & Sql_Str(CCode.Text) & "%' OR Customer Like '%" & Sql_Str(CCode.Text) & "%')" _
                 & " And SalesMan Like '%" & Sql_Str(SalesMan.Text) & "%'" _
                 & " And ([NumInv] Like '%" & Sql_Str(NumInv.Text) & "%' Or [NumOrder] Like '%" & Sql_Str(NumInv.Text) & "%')" _
                 & " And G_Name Like '%" & Sql_Str(BName.Text) & "%'" _
                 & " And CodeInv <> 4 And NoInv <> 'نموذج صنع'"
        ' Item code bounds are optional and independent. With only F_Code = "100", rows need
        ' G_Code >= '100'. With both set, the range is inclusive at each end. Comparison is on
        ' strings, so '9' sorts after '100'.
        If Trim(F_Code.Text) <> "" And Trim(T_Code.Text) = "" Then
            SS &= " And G_Code >= '" & Sql_Str(F_Code.Text) & "'"
        ElseIf Trim(F_Code.Text) = "" And Trim(T_Code.Text) <> "" Then
            SS &= " And G_Code <= '" & Sql_Str(T_Code.Text) & "'"
        ElseIf Trim(F_Code.Text) <> "" And Trim(T_Code.Text) <> "" Then
            SS &= " And G_Code >= '" & Sql_Str(F_Code.Text) & "' And G_Code <= '" & Sql_Str(T_Code.Text) & "'"
        End If
        ' The Pay filter accepts either the English word or the matching non-English literal
        ' stored in the column. Any other Pay text adds no condition.
        If Pay.Text = "Valid" Then
            SS &= " And ([Pay] = 'صالحة' Or [Pay] = 'Valid')"
        ElseIf Pay.Text = "InValid" Then
            SS &= " And ([Pay] = 'تالفة' Or [Pay] = 'InValid')"
        End If
        ' When Users_Check(34) is False, rows are limited to SP false. SQL Server receives the
        ' value as the quoted string 'False'; Access and MySQL receive a bare boolean.
        If Users_Check(34) = False And DatabaseType = DBType.SqlServer Then
            SS &= " And [SP] = 'False'"
        ElseIf Users_Check(34) = False And DatabaseType <> DBType.SqlServer Then
            SS &= " And [SP] = False"
        End If
        ' The combo filters use exact equality and apply only when the text is non-empty.
        If SGroup.Text <> "" Then
            SS = SS & " And [SGroup] = '" & Sql_Str(SGroup.Text) & "'"
        End If
        If SColor.Text <> "" Then
            SS = SS & " And [Color] = '" & Sql_Str(SColor.Text) & "'"
        End If
        If Mensure.Text <> "" Then
            SS = SS & " And [Mensure] = '" & Sql_Str(Mensure.Text) & "'"
        End If
        If SStock.Text <> "" Then
            SS = SS & " And [Stock] = '" & Sql_Str(SStock.Text) & "'"
        End If
        If Is_SP = False Then
            SS &= " And [Number] = 0"
        End If
        ' The clause is written with square-bracketed names throughout. For MySQL it is passed to
        ' Replace_MySql before use, and the MySQL queries in Flex_Ref use unbracketed names.
        If DatabaseType = DBType.MySQL Then
            SS = Replace_MySql(SS)
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds the parallel column lists. Number is placed first with width 0. Read_Records then
    ''' fills in entries for record set 127, the same number P02 and P08 put in T_NumRec. TypeE,
    ''' Gather and SVAT are added last, each with width 0. This order mirrors the grid SELECT:
    ''' Number, STable, TypeE, Gather, SVAT.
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
        Read_Records(STable, Field_List, Caption1_List, Caption2_List, Width_List, 127)
        Dim i As Integer
        ' When Users_CheckL(0) is False, the SG_SolRet column is given width 0. S_Enabled hides
        ' the profit labels under the same condition.
        For i = 0 To Field_List.Items.Count - 1
            If Users_CheckL(0) = False And Field_List.Items(i) = "SG_SolRet" Then
                Width_List.Items(i) = 0
            End If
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
    ''' Loads the column layout, then fills the space under the main window's tool strip. Setting
    ''' Width and Height raises SizeChanged, which lays out the child controls.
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
    ''' Stretches the filter panel to the form's width and moves or widens the other controls by the
    ''' same amount. For example, if GroupBox1 was 800 wide and the form becomes 1000, the panel
    ''' becomes 960 and Xi becomes 160. DG then widens by 160, and the right-hand controls move 160
    ''' to the right.
    ''' </summary>
    Private Sub FrmBAE42_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        On Error Resume Next
        Xi = GroupBox1.Width
        GroupBox1.Width = Me.Width - 40
        Xi = GroupBox1.Width - Xi
        DG.Width += Xi
        List1.Left += Xi
        List2.Left += Xi
        Label10.Left += Xi
        F_Code.Left += Xi
        Label13.Left += Xi
        T_Code.Left += Xi
        Label7.Left += Xi
        Mensure.Left += Xi
        Label15.Left += Xi
        SColor.Left += Xi
        SCode.Width += Xi
        CCode.Width += Xi
        ' These combos take F_Code's width and are aligned to CCode's right edge, so they do not
        ' depend on Xi. Label5 and Label12 sit a fixed 92 pixels to the left of Pay.
        SGroup.Width = F_Code.Width
        Pay.Width = F_Code.Width
        Pay.Left = CCode.Right - Pay.Width
        Label5.Left = Pay.Left - 89 - 3
        SStock.Width = F_Code.Width
        BName.Width = F_Code.Width
        BName.Left = CCode.Right - Pay.Width
        Label12.Left = Pay.Left - 89 - 3
        SubTotal.Width += Xi
        ' The grid takes the height left after the tool strip, the filter panel and the totals
        ' strip, minus a 62-pixel margin.
        DG.Height = Me.Height - ToolStrip1.Height - GroupBox1.Height - SubTotal.Height - 62
        ' The six total labels each take a sixth of SubTotal's width. With SubTotal at 900, each
        ' label is 150 wide.
        TQtyIn.Width = SubTotal.Width / 6
        TQtyOut.Width = SubTotal.Width / 6
        SumIn.Width = SubTotal.Width / 6
        SumOut.Width = SubTotal.Width / 6
        SumRet.Width = SubTotal.Width / 6
        NH.Width = SubTotal.Width / 6
    End Sub
    ''' <summary>
    ''' Turns the toolbar buttons on from Users_CheckL, and only when the grid has rows.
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
        ' P08 is set here outside the row test, so this line overrides the False set above when
        ' the grid is empty.
        P08.Enabled = Users_CheckL(0)

        NH.Visible = Users_CheckL(0)
        SumRet.Visible = Users_CheckL(0)
    End Sub
    ''' <summary>
    ''' Refreshes the grid and the totals. The order matters: the WHERE clause is rebuilt first,
    ''' then the grid is unbound, then the query is run. On Error Resume Next means a failing step
    ''' is skipped, so the labels can stay at the zero text written below.
    ''' </summary>
    Private Sub Flex_Ref()
        On Error Resume Next
        Me.Cursor = Cursors.WaitCursor
        Reading_Record(SWhere)
        ' The grid is unbound before DT is replaced, so a changed column choice leaves no old
        ' columns behind.
        DG.DataBindings.Clear()
        DG.DataMember = ""
        DG.ClearSelection()
        DG.DataSource = Nothing
        DT = New DataTable
        If DatabaseType = DBType.SqlServer Then
            ' The GROUP BY collapses detail rows that share the listed columns into one grid row.
            ' SVAT takes VAT only where CodeInv is 6, otherwise 0, and the same expression is
            ' repeated in GROUP BY. TSFilter comes after GROUP BY, which is why P02 turns the
            ' filter into a HAVING clause.
            GSQLCmd = New SqlCommand("SELECT [Number], " & STable & ", [TypeE], [Gather], " _
                                     & "CASE WHEN [CodeInv] = 6 THEN [VAT] ELSE 0 END AS SVAT " _
                                     & "FROM Stock_F_G" & SWhere _
                                     & " Group By [Number], [Pay], [Rmoney], [Stock], [SGroup], [NoInvE], [NumInv], [Date], [Code], [Name], [SalesMan], [SsendE], [TypeE], [Gather], " _
                                     & "CASE WHEN [CodeInv] = 6 THEN [VAT] ELSE 0 END" _
                                     & TSFilter _
                                     & " Order By [Date], [Number]", GSQLConnection)
            GDR = GSQLCmd.ExecuteReader
            DT.Load(GDR)
            DG.DataSource = DT
            ' DataTable.Load has already read every row, so the reader can be closed after
            ' binding. It must be closed before this command object runs the totals query below.
            GDR.Close()
            S_Enabled()
        ElseIf DatabaseType = DBType.Access Then
            AccessCmd = New OleDbCommand("SELECT [Number], " & STable & ", [TypeE], [Gather], " _
                                         & "IIf([CodeInv] = 6, [VAT], 0) AS SVAT " _
                                         & "FROM Stock_F_G" & SWhere _
                                         & " Group By [Number], [Pay], [Rmoney], [Stock], [SGroup], [NoInvE], [NumInv], [Date], [Code], [Name], [SalesMan], [SsendE], [TypeE], [Gather], " _
                                         & "IIf([CodeInv] = 6, [VAT], 0)" _
                                         & TSFilter _
                                         & " Order By [Date], [Number]", AccessConnection)
            AccessDR = AccessCmd.ExecuteReader
            DT.Load(AccessDR)
            DG.DataSource = DT
            AccessDR.Close()
            S_Enabled()
        ElseIf DatabaseType = DBType.MySQL Then
            MySQLCmd = New MySqlCommand("SELECT Number, " & STable & ", TypeE, Gather, " _
                                        & "CASE WHEN CodeInv = 6 THEN VAT ELSE 0 END AS SVAT " _
                                        & "FROM Stock_F_G" & SWhere _
                                        & " Group By Number, Pay, Rmoney, Stock, SGroup, NoInvE, NumInv, Date, Code, Name, SalesMan, SsendE, TypeE, Gather, " _
                                        & "CASE WHEN CodeInv = 6 THEN VAT ELSE 0 END" _
                                        & TSFilter _
                                        & " Order By Date, Number", MySQLConnection)
            MyDR = MySQLCmd.ExecuteReader
            DT.Load(MyDR)
            DG.DataSource = DT
            MyDR.Close()
            S_Enabled()
        End If
        ' Applies widths and captions to the grid columns by position from the parallel lists,
        ' using Caption2_List.
        Flex_Size_Caption(DG, Field_List, Caption2_List, Width_List)
        ' The labels are reset to zero first, so an empty grid or a failed totals query does not
        ' leave old figures behind.
        TQtyIn.Text = "Total Purchases : 0"
        SumIn.Text = "Purchases Value : 0"
        TQtyOut.Text = "Total Sales : 0"
        SumOut.Text = "Sales Value : 0"
        SumRet.Text = "Profit Value : 0"
        NH.Text = "Profit Ratio : 0"
        If DG.RowCount > 0 Then
            If DatabaseType = DBType.SqlServer Then
                If Users_Check(33) = True Then
                    ' The totals query wraps a grouped query built like the grid one, but it uses
                    ' NoInv and Ssend where the grid uses NoInvE and SsendE, and it drops rows
                    ' whose NoInv equals the literal shown. Inside, TotalIn sums GG_Total on rows
                    ' with QtyOut = 0, and TotalOut on rows with QtyIn = 0, both skipping CodeInv
                    ' 7. The outer SELECT sums the per-group figures into one row.
                    GSQLCmd.CommandText = "Select Sum([SQtyIn]) AS SSQtyIn, Sum([SQtyOut]) AS SSQtyOut, Sum([SG_SolRet]) AS SumRet, Sum(TotalIn) AS STotalIn, Sum(TotalOut) AS STotalOut " _
                                          & "From (Select Sum([QtyIn]) AS SQtyIn, Sum([QtyOut]) AS SQtyOut, Sum([G_SolRet] * [SolM]) AS SG_SolRet, Sum(CASE WHEN [QtyOut] = 0 And CodeInv <> 7 THEN [GG_Total] * [SolM] ELSE 0 END) AS TotalIn, Sum(CASE WHEN [QtyIn] = 0 And CodeInv <> 7 THEN [GG_Total] * [SolM] ELSE 0 END) AS TotalOut, [Number], [Pay], [Rmoney], [Stock], SGroup , [NoInv], [NumInv], [Date], [Code], [Name], [SalesMan], [Ssend], [TypeE], [Gather], " _
                                          & "CASE WHEN [CodeInv] = 6 THEN [VAT] ELSE 0 END AS SVAT From Stock_F_G" & SWhere & " And [NoInv] <> 'تصحيح' " _
                                          & "Group By [Number], [Pay], [Rmoney], [Stock], SGroup, [NoInv], [NumInv], [Date], [Code], [Name], [SalesMan], [Ssend], [TypeE], [Gather], " _
                                          & "CASE WHEN [CodeInv] = 6 THEN [VAT] ELSE 0 END" _
                                          & TSFilter & ") AS STable"
                Else
                    ' This branch is the same query, but G_SolRet and GG_Total are divided by SolM
                    ' instead of multiplied, selected by Users_Check(33).
                    GSQLCmd.CommandText = "Select Sum([SQtyIn]) AS SSQtyIn, Sum([SQtyOut]) AS SSQtyOut, Sum([SG_SolRet]) AS SumRet, Sum(TotalIn) AS STotalIn, Sum(TotalOut) AS STotalOut " _
                                          & "From (Select Sum([QtyIn]) AS SQtyIn, Sum([QtyOut]) AS SQtyOut, Sum([G_SolRet] / [SolM]) AS SG_SolRet, Sum(CASE WHEN [QtyOut] = 0 And CodeInv <> 7 THEN [GG_Total] / [SolM] ELSE 0 END) AS TotalIn, Sum(CASE WHEN [QtyIn] = 0 And CodeInv <> 7 THEN [GG_Total] / [SolM] ELSE 0 END) AS TotalOut, [Number], [Pay], [Rmoney], [Stock], SGroup , [NoInv], [NumInv], [Date], [Code], [Name], [SalesMan], [Ssend], [TypeE], [Gather], " _
                                          & "CASE WHEN [CodeInv] = 6 THEN [VAT] ELSE 0 END AS SVAT From Stock_F_G" & SWhere & " And [NoInv] <> 'تصحيح' " _
                                          & "Group By [Number], [Pay], [Rmoney], [Stock], SGroup, [NoInv], [NumInv], [Date], [Code], [Name], [SalesMan], [Ssend], [TypeE], [Gather], " _
                                          & "CASE WHEN [CodeInv] = 6 THEN [VAT] ELSE 0 END" _
                                          & TSFilter & ") AS STable"
                End If
                ' The aggregate query returns a single row, so one Read positions the reader on
                ' it.
                GDR = GSQLCmd.ExecuteReader
                GDR.Read()

                TQtyIn.Text = "Total Purchases : " & Math.Round(GDR("SSQtyIn"), Users_Digits)
                SumIn.Text = "Purchases Value : " & Math.Round(GDR("STotalIn"), Users_Digits)
                TQtyOut.Text = "Total Sales : " & Math.Round(GDR("SSQtyOut"), Users_Digits)
                SumOut.Text = "Sales Value : " & Math.Round(GDR("STotalOut"), Users_Digits)
                SumRet.Text = "Profit Value : " & Math.Round(GDR("SumRet"), Users_Digits)

                ' The profit ratio treats sales minus profit as cost. For example, with STotalOut
                ' = 150 and SumRet = 50: 150 / (150 - 50) = 1.5, minus 1, times 100 gives 50 %.
                ' When sales equal profit the divisor would be 0, so the label shows 0 instead.
                If GDR("STotalOut") - GDR("SumRet") <> 0 Then
                    NH.Text = "Profit Ratio : " & Math.Round(((GDR("STotalOut") / (GDR("STotalOut") - GDR("SumRet"))) - 1) * 100, Users_Digits) & " %"
                Else
                    NH.Text = "Profit Ratio : 0"
                End If
                GDR.Close()
            ElseIf DatabaseType = DBType.Access Then
                If Users_Check(33) = True Then
                    ' The Access version uses IIf in place of CASE. Its derived table has no alias
                    ' and its VAT expression has no alias, but the summed columns match the SQL
                    ' Server query.
                    AccessCmd.CommandText = "Select Sum([SQtyIn]) AS SSQtyIn, Sum([SQtyOut]) AS SSQtyOut, Sum([SG_SolRet]) AS SumRet, Sum(TotalIn) AS STotalIn, Sum(TotalOut) AS STotalOut " _
                                            & "From (Select Sum([QtyIn]) AS SQtyIn, Sum([QtyOut]) AS SQtyOut, Sum([G_SolRet] * [SolM]) AS SG_SolRet, Sum(IIf ([QtyOut] = 0 And CodeInv <> 7, [GG_Total] * [SolM], 0)) AS TotalIn, Sum(IIf ([QtyIn] = 0 And CodeInv <> 7, [GG_Total] * [SolM], 0)) AS TotalOut, [Number], [Pay], [Rmoney], [Stock], SGroup , [NoInv], [NumInv], [Date], [Code], [Name], [SalesMan], [Ssend], [TypeE], [Gather], " _
                                            & "IIf([CodeInv] = 6, [VAT], 0) From Stock_F_G" & SWhere & " And [NoInv] <> 'تصحيح' " _
                                            & "Group By [Number], [Pay], [Rmoney], [Stock], SGroup, [NoInv], [NumInv], [Date], [Code], [Name], [SalesMan], [Ssend], [TypeE], [Gather], " _
                                            & "IIf([CodeInv] = 6, [VAT], 0)" _
                                            & TSFilter & ")"
                Else
                    AccessCmd.CommandText = "Select Sum([SQtyIn]) AS SSQtyIn, Sum([SQtyOut]) AS SSQtyOut, Sum([SG_SolRet]) AS SumRet, Sum(TotalIn) AS STotalIn, Sum(TotalOut) AS STotalOut " _
                                            & "From (Select Sum([QtyIn]) AS SQtyIn, Sum([QtyOut]) AS SQtyOut, Sum([G_SolRet] / [SolM]) AS SG_SolRet, Sum(IIf ([QtyOut] = 0 And CodeInv <> 7, [GG_Total] / [SolM], 0)) AS TotalIn, Sum(IIf ([QtyIn] = 0 And CodeInv <> 7, [GG_Total] / [SolM], 0)) AS TotalOut, [Number], [Pay], [Rmoney], [Stock], SGroup , [NoInv], [NumInv], [Date], [Code], [Name], [SalesMan], [Ssend], [TypeE], [Gather], " _
                                            & "IIf([CodeInv] = 6, [VAT], 0) From Stock_F_G" & SWhere & " And [NoInv] <> 'تصحيح' " _
                                            & "Group By [Number], [Pay], [Rmoney], [Stock], SGroup, [NoInv], [NumInv], [Date], [Code], [Name], [SalesMan], [Ssend], [TypeE], [Gather], " _
                                            & "IIf([CodeInv] = 6, [VAT], 0)" _
                                            & TSFilter & ")"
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
                If Users_Check(33) = True Then
                    ' The MySQL version of the same two-level totals query, with unbracketed
                    ' names. It multiplies by SolM when Users_Check(33) is True.
                    MySQLCmd.CommandText = "Select Sum(SQtyIn) AS SSQtyIn, Sum(SQtyOut) AS SSQtyOut, Sum(SG_SolRet) AS SumRet, Sum(TotalIn) AS STotalIn, Sum(TotalOut) AS STotalOut " _
                                            & "From (Select Sum(QtyIn) AS SQtyIn, Sum(QtyOut) AS SQtyOut, Sum(G_SolRet * SolM) AS SG_SolRet, Sum(CASE WHEN QtyOut = 0 And CodeInv <> 7 THEN GG_Total * SolM ELSE 0 END) AS TotalIn, Sum(CASE WHEN QtyIn = 0 And CodeInv <> 7 THEN GG_Total * SolM ELSE 0 END) AS TotalOut, Number, Pay, Rmoney, Stock, SGroup, NoInv, NumInv, Date, Code, Name, SalesMan, Ssend, TypeE, Gather, " _
                                            & "CASE WHEN CodeInv = 6 THEN VAT ELSE 0 END AS SVAT From Stock_F_G" & SWhere & " And NoInv <> 'تصحيح' " _
                                            & "Group By Number, Pay, Rmoney, Stock, SGroup, NoInv, NumInv, Date, Code, Name, SalesMan, Ssend, TypeE, Gather, " _
                                            & "CASE WHEN CodeInv = 6 THEN VAT ELSE 0 END" _
                                            & TSFilter & ") AS STable"
                Else
                    ' Divides by SolM when Users_Check(33) is False.
                    MySQLCmd.CommandText = "Select Sum(SQtyIn) AS SSQtyIn, Sum(SQtyOut) AS SSQtyOut, Sum(SG_SolRet) AS SumRet, Sum(TotalIn) AS STotalIn, Sum(TotalOut) AS STotalOut " _
                                            & "From (Select Sum(QtyIn) AS SQtyIn, Sum(QtyOut) AS SQtyOut, Sum(G_SolRet / SolM) AS SG_SolRet, Sum(CASE WHEN QtyOut = 0 And CodeInv <> 7 THEN GG_Total / SolM ELSE 0 END) AS TotalIn, Sum(CASE WHEN QtyIn = 0 And CodeInv <> 7 THEN GG_Total / SolM ELSE 0 END) AS TotalOut, Number, Pay, Rmoney, Stock, SGroup, NoInv, NumInv, Date, Code, Name, SalesMan, Ssend, TypeE, Gather, " _
                                            & "CASE WHEN CodeInv = 6 THEN VAT ELSE 0 END AS SVAT From Stock_F_G" & SWhere & " And NoInv <> 'تصحيح' " _
                                            & "Group By Number, Pay, Rmoney, Stock, SGroup, NoInv, NumInv, Date, Code, Name, SalesMan, Ssend, TypeE, Gather, " _
                                            & "CASE WHEN CodeInv = 6 THEN VAT ELSE 0 END" _
                                            & TSFilter & ") AS STable"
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
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Sets the grid's row colours: light green, with white on alternating rows. It runs on every
    ''' cell format event.
    ''' </summary>
    Private Sub DG_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        DG.DefaultCellStyle.BackColor = Color.LightGreen
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub
    ''' <summary>
    ''' Fills both type lists from scratch. List1 gets only the types whose check passes, all
    ''' checked. List2 gets every type, checked or unchecked to match the check, so Reading_Record
    ''' excludes the types that are not allowed.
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
        If Users_CheckL(51) = True Then
            List1.Items.Add("Products In", True)
            List2.Items.Add("Products In", True)
        Else
            List2.Items.Add("Products In", False)
        End If
        If Users_CheckL(101) = True Then
            List1.Items.Add("POS Cash", True)
            List2.Items.Add("POS Cash", True)
        Else
            List2.Items.Add("POS Cash", False)
        End If
        If Users_CheckL(81) = True Then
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
        If Users_CheckL(91) = True Then
            List1.Items.Add("Transfers Of Items", True)
            List2.Items.Add("Transfers Of Items", True)
        Else
            List2.Items.Add("Transfers Of Items", False)
        End If
        If Users_CheckL(121) = True Then
            List1.Items.Add("Loading", True)
            List1.Items.Add("Unloading", True)
            List2.Items.Add("Loading", True)
            List2.Items.Add("Unloading", True)
        Else
            List2.Items.Add("Loading", False)
            List2.Items.Add("Unloading", False)
        End If
        ' Selecting index 0 raises List1.SelectedValueChanged. During Load, Is_SP is still False
        ' at this point, so no refresh runs.
        List1.SelectedIndex = 0
        List2.SelectedIndex = 0
    End Sub
    Private Sub FrmBAE42_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        ElseIf e.KeyCode = Keys.F5 Then
            Flex_Ref()
        End If
    End Sub
    ''' <summary>
    ''' Order of steps: default dates and list and combo contents are filled while Is_SP is False,
    ''' so selection events do not query early. The HAVING filter is then cleared and the layout
    ''' loaded. Finally Is_SP is set True and a single refresh runs.
    ''' </summary>
    Private Sub FrmBAE42_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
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
    ''' <summary>
    ''' Empties the table bound to the grid when the form closes.
    ''' </summary>
    Private Sub FrmBAE42_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        DT.Clear()
    End Sub
    Private Sub P01_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P01.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Opens the filter dialog for record set 127. On PassGo the dialog's SFilter replaces
    ''' TSFilter. Mid from position 6 drops the first five characters, so " And [Qty] &gt; 5"
    ''' becomes " HAVING [Qty] &gt; 5". An empty SFilter clears the HAVING clause.
    ''' </summary>
    Private Sub P02_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P02.Click
        T_NumRec = 127
        FrmFilterE.ShowDialog(Me)
        If PassGo = True Then
            If SFilter <> "" Then
                SFilter = " HAVING " & Mid(SFilter, 6, Len(SFilter))
            End If
            TSFilter = SFilter
            Flex_Ref()
        End If
    End Sub
    ''' <summary>
    ''' Header and Footer are shared values the printer class reads. The footer repeats the six
    ''' total labels exactly as currently shown.
    ''' </summary>
    Private Sub P06_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P06.Click
        Header = "Daily Groups Statement - From " & FDate.Value & " To " & TDate.Value
        Footer = TQtyIn.Text & "    " & SumIn.Text & "    " & TQtyOut.Text & "    " & SumOut.Text & "    " & SumRet.Text & "    " & NH.Text
        ClassPrinterE.Print_DataGridView(DG)
    End Sub
    ''' <summary>
    ''' Resets the date range to the defaults from Get_Dates, then refreshes.
    ''' </summary>
    Private Sub P07_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P07.Click
        Get_Dates(FDate.Value, TDate.Value, "Stock_F")
        Flex_Ref()
    End Sub
    ''' <summary>
    ''' After the column-layout dialog is accepted, the parallel lists must be rebuilt before the
    ''' refresh, because the grid SELECT and the column sizing both read them.
    ''' </summary>
    Private Sub P08_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P08.Click
        T_NumRec = 127
        FrmFixedE.ShowDialog(Me)
        If PassGo = True Then
            Get_Fields()
            Flex_Ref()
        End If
    End Sub
    Private Sub P09_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P09.Click
        ExpExcelE.DG = DG
        ExpExcelE.ShowDialog(Me)
    End Sub
    ''' <summary>
    ''' Passes the value in column index 9 of the current row through tGroup to a new FrmBAE45.
    ''' Users_Check(10) decides whether it opens modeless (Show) or modal (ShowDialog), the same
    ''' rule every form opened here follows.
    ''' </summary>
    Private Sub P11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P11.Click
        On Error Resume Next
        If DG.RowCount > 0 Then
            Dim FrmS As New FrmBAE45
            DG.Focus()
            tGroup = DG(9, DG.CurrentRow.Index).Value
            If Users_Check(10) = True Then
                FrmS.Show(Me)
            Else
                FrmS.ShowDialog(Me)
            End If
        End If
    End Sub
    Private Sub List1_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles List1.SelectedValueChanged
        If Is_SP = False Then Exit Sub
        Flex_Ref()
    End Sub
    ''' <summary>
    ''' One handler refreshes for any of the six combos once Is_SP is True.
    ''' </summary>
    Private Sub SalesMan_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SalesMan.SelectedIndexChanged, SColor.SelectedIndexChanged, Mensure.SelectedIndexChanged, SGroup.SelectedIndexChanged, SStock.SelectedIndexChanged, Pay.SelectedIndexChanged
        If Is_SP = False Then Exit Sub
        Flex_Ref()
    End Sub
    ''' <summary>
    ''' Enter in any of these date, text or combo controls refreshes the grid without waiting for a
    ''' selection change.
    ''' </summary>
    Private Sub SName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles FDate.KeyDown, TDate.KeyDown, NumInv.KeyDown,
                                            SalesMan.KeyDown, SColor.KeyDown, Mensure.KeyDown, SGroup.KeyDown, SStock.KeyDown, Pay.KeyDown, BName.KeyDown
        If e.KeyCode = Keys.Enter Then
            Flex_Ref()
        End If
    End Sub
    ''' <summary>
    ''' F4, when Users_EmpChk(11) allows it, opens the FrmALE2 lookup seeded through tName with the
    ''' typed text. On OK or Yes, SCode takes the value in column 2 of that form's selected row.
    ''' Enter refreshes.
    ''' </summary>
    Private Sub SCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SCode.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.F4 And Users_EmpChk(11) = True Then
            Dim I As New FrmALE2
            tName = SCode.Text
            tCode = ""
            Dim II As Short = I.ShowDialog(Me)
            If II = Windows.Forms.DialogResult.OK Or II = Windows.Forms.DialogResult.Yes Then
                SCode.Text = I.DG(2, I.DG.CurrentRow.Index).Value
            End If
        ElseIf e.KeyCode = Keys.Enter Then
            Flex_Ref()
        End If
    End Sub
    ''' <summary>
    ''' F4 opens the FrmALE6 lookup seeded with the typed code and the current SGroup text through
    ''' the shared tCode, tName and tGroup values. On OK or Yes, the value in column 1 of the chosen
    ''' row becomes the lower code bound.
    ''' </summary>
    Private Sub F_Code_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles F_Code.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.F4 And Users_CheckL(11) = True Then
            Dim I As New FrmALE6
            tCode = F_Code.Text
            tName = ""
            tGroup = SGroup.Text
            Dim II As Short = I.ShowDialog(Me)
            If II = Windows.Forms.DialogResult.OK Or II = Windows.Forms.DialogResult.Yes Then
                F_Code.Text = I.DG(1, I.DG.CurrentRow.Index).Value
            End If
        ElseIf e.KeyCode = Keys.Enter Then
            Flex_Ref()
        End If
    End Sub
    ''' <summary>
    ''' Mirrors F_Code_KeyDown, but the chosen code becomes the upper bound T_Code.
    ''' </summary>
    Private Sub T_Code_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles T_Code.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.F4 And Users_CheckL(11) = True Then
            Dim I As New FrmALE6
            tCode = T_Code.Text
            tName = ""
            tGroup = SGroup.Text
            Dim II As Short = I.ShowDialog(Me)
            If II = Windows.Forms.DialogResult.OK Or II = Windows.Forms.DialogResult.Yes Then
                T_Code.Text = I.DG(1, I.DG.CurrentRow.Index).Value
            End If
        ElseIf e.KeyCode = Keys.Enter Then
            Flex_Ref()
        End If
    End Sub
    ''' <summary>
    ''' SuppressKeyPress stops the grid from moving to the next row on Enter, so Open_Form reads the
    ''' row the user pressed Enter on.
    ''' </summary>
    Private Sub DG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        If e.KeyCode = Keys.Enter And DG.RowCount > 0 Then
            e.SuppressKeyPress = True
            Open_Form()
        End If
    End Sub
    Private Sub DG_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG.CellDoubleClick
        If DG.RowCount > 0 Then
            Open_Form()
        End If
    End Sub
    ''' <summary>
    ''' Reads the document behind the current row by its Number, taken from grid column 0, the
    ''' hidden Number column. It stores NoInvE, CodeInv and Number in the shared tNoInv, tNumInv and
    ''' T_NumRec, then picks an editor form from CodeInv and NoInvE. If no row matches, tNumInv and
    ''' tNoInv keep whatever values they held before. The query reuses the shared command object, so
    ''' only CommandText changes.
    ''' </summary>
    Private Sub Open_Form()
        On Error Resume Next
        If DatabaseType = DBType.SqlServer Then
            GSQLCmd.CommandText = "SELECT * FROM [Stock_F_G] Where [Number] = " & Val(DG(0, DG.CurrentRow.Index).Value)
            GDR = GSQLCmd.ExecuteReader()
            GDR.Read()
            If GDR.HasRows Then
                tNoInv = GDR("NoInvE")
                tNumInv = CInt(GDR("CodeInv"))
                T_NumRec = CInt(GDR("Number"))
            End If
            GDR.Close()
        ElseIf DatabaseType = DBType.Access Then
            AccessCmd.CommandText = "SELECT * FROM [Stock_F_G] Where [Number] = " & Val(DG(0, DG.CurrentRow.Index).Value)
            AccessDR = AccessCmd.ExecuteReader()
            AccessDR.Read()
            If AccessDR.HasRows Then
                tNoInv = AccessDR("NoInvE")
                tNumInv = CInt(AccessDR("CodeInv"))
                T_NumRec = CInt(AccessDR("Number"))
            End If
            AccessDR.Close()
        ElseIf DatabaseType = DBType.MySQL Then
            MySQLCmd.CommandText = "SELECT * FROM Stock_F_G Where Number = " & Val(DG(0, DG.CurrentRow.Index).Value)
            MyDR = MySQLCmd.ExecuteReader()
            MyDR.Read()
            If MyDR.HasRows Then
                tNoInv = MyDR("NoInvE")
                tNumInv = CInt(MyDR("CodeInv"))
                T_NumRec = CInt(MyDR("Number"))
            End If
            MyDR.Close()
        End If
        ' CodeInv 0 and 2 are split further by NoInvE. For 6 and 8, NoInvE is not checked. For 7,
        ' any NoInvE other than "Transfers Of Items" opens FrmSNE42. Any other code opens nothing.
        ' Before showing a form, the matching New_Edit slot is set from a check and the Is_Save
        ' slot is set False.
        Select Case tNumInv
            Case 0
                If tNoInv = "Sales" Then
                    Dim FrmS As New FrmSNE11
                    New_Edit(9) = Users_CheckL(62)
                    Is_Save(9) = False
                    GSearch(3) = ""
                    If Users_Check(10) = True Then
                        FrmS.Show(Me)
                    Else
                        FrmS.ShowDialog(Me)
                    End If
                ElseIf tNoInv = "Returned Sales" Then
                    Dim FrmS As New FrmSNE12
                    New_Edit(10) = Users_CheckL(62)
                    Is_Save(10) = False
                    GSearch(3) = ""
                    If Users_Check(10) = True Then
                        FrmS.Show(Me)
                    Else
                        FrmS.ShowDialog(Me)
                    End If
                End If
            Case 2
                If tNoInv = "Products Out" Then
                    Dim FrmS As New FrmSNE13
                    New_Edit(11) = Users_CheckL(72)
                    Is_Save(11) = False
                    GSearch(3) = ""
                    If Users_Check(10) = True Then
                        FrmS.Show(Me)
                    Else
                        FrmS.ShowDialog(Me)
                    End If
                ElseIf tNoInv = "Products In" Then
                    Dim FrmS As New FrmSNE14
                    New_Edit(13) = Users_CheckL(52)
                    Is_Save(13) = False
                    GSearch(3) = ""
                    If Users_Check(10) = True Then
                        FrmS.Show(Me)
                    Else
                        FrmS.ShowDialog(Me)
                    End If
                ElseIf tNoInv = "Returned Out" Then
                    Dim FrmS As New FrmSNE15
                    New_Edit(19) = Users_EmpChk(32)
                    Is_Save(19) = False
                    GSearch(3) = ""
                    If Users_Check(10) = True Then
                        FrmS.Show(Me)
                    Else
                        FrmS.ShowDialog(Me)
                    End If
                End If
            Case 6
                Dim FrmS As New FrmSNE3
                Is_Save(15) = False
                New_Edit(15) = Users_CheckL(82)
                If Users_Check(10) = True Then
                    FrmS.Show(Me)
                Else
                    FrmS.ShowDialog(Me)
                End If
            Case 7
                If tNoInv = "Transfers Of Items" Then
                    Dim FrmS As New FrmSNE41
                    Is_Save(16) = False
                    New_Edit(16) = Users_CheckL(92)
                    If Users_Check(10) = True Then
                        FrmS.Show(Me)
                    Else
                        FrmS.ShowDialog(Me)
                    End If
                Else
                    Dim FrmS As New FrmSNE42
                    Is_Save(20) = False
                    New_Edit(20) = Users_CheckL(122)
                    If Users_Check(10) = True Then
                        FrmS.Show(Me)
                    Else
                        FrmS.ShowDialog(Me)
                    End If
                End If
            ' For CodeInv 8, New_Edit(18) is set first, and Users_EmpChk(100) then chooses between
            ' two forms.
            Case 8
                New_Edit(18) = Users_CheckL(102)
                If Users_EmpChk(100) = False Then
                    Dim FrmS As New FrmSNE21
                    If Users_Check(10) = True Then
                        FrmS.Show(Me)
                    Else
                        FrmS.ShowDialog(Me)
                    End If
                Else
                    Dim FrmS As New FrmSNE22
                    If Users_Check(10) = True Then
                        FrmS.Show(Me)
                    Else
                        FrmS.ShowDialog(Me)
                    End If
                End If
        End Select
    End Sub
    ''' <summary>
    ''' MyBase.OnMouseDown raises the form's own MouseDown with the list's event data. A left click
    ''' while Shift is held replaces List1 with the list returned by Change_CheckedListBox.
    ''' </summary>
    Private Sub List1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles List1.MouseDown
        MyBase.OnMouseDown(e)
        If e.Button = Windows.Forms.MouseButtons.Left Then
            If (System.Windows.Forms.Control.ModifierKeys And System.Windows.Forms.Keys.Shift) Then
                List1 = Change_CheckedListBox(List1)
            End If
        End If
    End Sub
End Class
