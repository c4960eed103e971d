''' <summary>
''' Lists stock movement documents from Stock_F_G for a date range and a set of filters, and shows
''' quantity, value and margin totals under the grid. Load fills the filter controls and builds the
''' column layout through Auto_Size and Get_Fields. It then sets Is_SP and calls Flex_Ref, which has
''' Reading_Record write the WHERE text into SWhere, loads the grouped rows into DT bound to DG, and
''' runs a second summing query for the total labels. TSFilter carries a HAVING clause from the
''' filter dialog into both queries. Is_SP stops selection events from refreshing until Load is
''' done. Open_Form looks up the current row's Number and opens the document form chosen by its
''' CodeInv and NoInv.
''' </summary>
Public Class FrmBAA43
    ''' <summary>
    ''' Scratch value for FrmBAA43_SizeChanged: it first holds the old GroupBox1 width and then the
    ''' change in width, which is applied to the other controls.
    ''' </summary>
    Private Xi As Integer
    ''' <summary>
    ''' One table kept for the life of the form; Flex_Ref unbinds and clears it before each load,
    ''' and FormClosing clears it.
    ''' </summary>
    Dim DT As New DataTable
    Dim Ok As Boolean = False
    ''' <summary>
    ''' False until Load has built the lists and layout. While false, the selection-change handlers
    ''' skip Flex_Ref and Reading_Record adds "[Number] = 0". Load sets it True just before the
    ''' first Flex_Ref.
    ''' </summary>
    Private Is_SP As Boolean = False
    ''' <summary>
    ''' Parallel lists used only as string arrays: item i of each describes the same grid column
    ''' (field, width, two captions). Get_Fields fills them and Flex_Size_Caption reads them, so
    ''' their order must match the SELECT column order in Flex_Ref.
    ''' </summary>
    Private Width_List, Field_List, Caption1_List, Caption2_List As New ListBox
    ''' <summary>
    ''' SWhere holds the WHERE text from Reading_Record. TSFilter holds an optional HAVING clause
    ''' that both queries place after GROUP BY. STable is passed to Read_Records and is also placed
    ''' as the column list between [Number] and [TypeE] in the grid query.
    ''' </summary>
    Private TSFilter, SWhere, STable As String

    ''' <summary>
    ''' Prepares user text for a single-quoted SQL literal by doubling each quote; on MySQL it also
    ''' doubles backslashes, because MySQL treats a backslash inside a string as an escape. Example:
    ''' O'Ne\l becomes O''Ne\l, or O''Ne\\l on MySQL.
    ''' </summary>
    Private Function Sql_Value(ByVal S As String) As String
        Sql_Value = Replace(S, "'", "''")
        If DatabaseType = DBType.MySQL Then Sql_Value = Replace(Sql_Value, "\", "\\")
    End Function
    ''' <summary>
    ''' Rebuilds the whole WHERE clause into SS (passed ByRef; Flex_Ref passes SWhere), so nothing
    ''' from an earlier call is kept. Under On Error Resume Next a failing step is skipped and the
    ''' later clauses are still appended.
    ''' </summary>
    Private Sub Reading_Record(ByRef SS As String)
        ' //////////////////////////////////////////////////////////////////
        On Error Resume Next
        ' //////////////////////////////////////////////////////////////////
        Dim J, H As Integer
        ' Both dates are formatted with R_Date. SQL Server and MySQL take them as quoted strings,
        ' Access as #-delimited literals. BETWEEN includes both end dates.
        If DatabaseType = DBType.SqlServer Then
            SS = " Where [Date] Between '" & Format(FDate.Value, R_Date) & "' And '" & Format(TDate.Value, R_Date) & "'"
        ElseIf DatabaseType = DBType.Access Then
            SS = " Where [Date] Between #" & Format(FDate.Value, R_Date) & "# And #" & Format(TDate.Value, R_Date) & "#"
        ElseIf DatabaseType = DBType.MySQL Then
            SS = " Where [Date] Between '" & Format(FDate.Value, R_Date) & "' And '" & Format(TDate.Value, R_Date) & "'"
        End If
        ' /////////////////////////////////////////////////
        For J = 0 To List1.Items.Count - 1
            ' Each unchecked type label adds a NoInv exclusion, and checked labels add nothing.
            ' List2 lists every type and Add_List1 checks only the permitted ones, so types the
            ' user may not see are always excluded through List2. List1 holds only permitted types
            ' for the user to switch off.
            If Not List1.GetItemChecked(J) Then
                SS = SS & " And [NoInv] <> '" & List1.Items(J) & "'"
            End If
        Next
        For H = 0 To List2.Items.Count - 1
            If Not List2.GetItemChecked(H) Then
                SS = SS & " And [NoInv] <> '" & List2.Items(H) & "'"
            End If
        Next
        ' /////////////////////////////////////////////////
        SS = SS + " And ([Code] Like '%" & Sql_Value(SCode.Text) & "%' OR [Name] Like '%" & Sql_Value(SCode.Text) & "%') And (CCode Like '%" & Sql_Value(CCode.Text) & "%' OR Customer Like '%" & Sql_Value(CCode.Text) & "%') And SalesMan Like '%" & Sql_Value(SalesMan.Text) & "%' And ([NumInv] Like '%" & Sql_Value(NumInv.Text) & "%' Or [NumOrder] Like '%" & Sql_Value(NumInv.Text) & "%') And G_Name Like '%" & Sql_Value(BName.Text) & "%' And CodeInv <> 4 And NoInv <> 'نموذج صنع'"
        ' /////////////////////////////////////////////////
        If Not Trim(F_Code.Text) = "" And Trim(T_Code.Text) = "" Then
            SS = SS & " And G_Code >= '" & Sql_Value(F_Code.Text) & "'"
        ElseIf Trim(F_Code.Text) = "" And Not Trim(T_Code.Text) = "" Then
            SS = SS & " And G_Code <= '" & Sql_Value(T_Code.Text) & "'"
        ElseIf Not Trim(F_Code.Text) = "" And Not Trim(T_Code.Text) = "" Then
            SS = SS & " And G_Code >= '" & Sql_Value(F_Code.Text) & "' And G_Code <= '" & Sql_Value(T_Code.Text) & "'"
        End If
        ' /////////////////////////////////////////////////
        If Pay.Text = "صالحة" Then
            SS = SS & " And ([Pay] = 'صالحة' Or [Pay] = 'Valid')"
        ElseIf Pay.Text = "تالفة" Then
            SS = SS & " And ([Pay] = 'تالفة' Or [Pay] = 'InValid')"
        End If
        ' /////////////////////////////////////////////////
        If Not Users_Check(34) And DatabaseType = DBType.SqlServer Then
            SS = SS & " And [SP] = 'False'"
        ElseIf Not Users_Check(34) And Not DatabaseType = DBType.SqlServer Then
            SS = SS & " And [SP] = False"
        End If
        ' These exact-match filters apply only when their combo box has text; an empty box adds no
        ' clause, unlike the LIKE filters above.
        If SGroup.Text <> "" Then
            SS = SS + " And [SGroup] = '" & Sql_Value(SGroup.Text) & "'"
        End If
        If SColor.Text <> "" Then
            SS = SS + " And [Color] = '" & Sql_Value(SColor.Text) & "'"
        End If
        If Mensure.Text <> "" Then
            SS = SS + " And [Mensure] = '" & Sql_Value(Mensure.Text) & "'"
        End If
        If SStock.Text <> "" Then
            SS = SS + " And [Stock] = '" & Sql_Value(SStock.Text) & "'"
        End If
        ' /////////////////////////////////////////////////
        If Is_SP = False Then
            SS = SS & " And [Number] = 0"
        End If
        ' /////////////////////////////////////////////////
        If DatabaseType = DBType.MySQL Then SS = Replace_MySql(SS)
    End Sub
    ''' <summary>
    ''' Builds the column layout in the order the grid query returns columns: Number first, then the
    ''' fields Read_Records loads for record set 28, then TypeE, Gather and SVAT. Each added column
    ''' gets width "0" and empty captions. P11_Click reads grid column 8 by index, so this order
    ''' matters to it.
    ''' </summary>
    Private Sub Get_Fields()
        On Error Resume Next
        Field_List.Items.Clear()
        Width_List.Items.Clear()
        Caption1_List.Items.Clear()
        Caption2_List.Items.Clear()
        ' /////////////////////////////
        Field_List.Items.Add("Number")
        Width_List.Items.Add("0")
        Caption1_List.Items.Add("")
        Caption2_List.Items.Add("")
        ' //////////////////////////////////////
        Call Read_Records(STable, Field_List, Caption1_List, Caption2_List, Width_List, 28)
        ' Without Users_CheckL(0) the SG_SolRet column gets width 0. S_Enabled uses the same check
        ' to hide SumRet and NH.
        For I As Integer = 0 To Field_List.Items.Count - 1
            If Not Users_CheckL(0) And Field_List.Items(I) = "SG_SolRet" Then
                Width_List.Items(I) = 0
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
    ''' Get_Fields runs first so the layout lists are ready before Load calls Flex_Ref. The form is
    ''' then placed at 20,20 and sized 40 pixels inside FrmMain, which raises SizeChanged and lays
    ''' out the controls.
    ''' </summary>
    Private Sub Auto_Size()
        ' //////////////////////////////////////////////////////////////////////
        On Error Resume Next
        ' //////////////////////////////////////////////////////////////////////
        Get_Fields()
        Me.Top = 20
        Me.Left = 20
        Me.Width = FrmMain.ToolStrip1.Width - 40
        Me.Height = FrmMain.Height - 40
        ' //////////////////////////////////////////////////////////////////////
    End Sub
    ''' <summary>
    ''' Relayout by difference: GroupBox1 is set to the form width minus 40, and the change in its
    ''' width (Xi) is added to the positions and widths of the other controls. Example: GroupBox1
    ''' from 900 to 1200 gives Xi = 300, so each shifted label moves 300 pixels right and DG grows
    ''' 300 wider. A shrink gives a negative Xi.
    ''' </summary>
    Private Sub FrmBAA43_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        ' //////////////////////////////////////////////////////////////////////
        On Error Resume Next
        ' //////////////////////////////////////////////////////////////////////
        Xi = GroupBox1.Width
        GroupBox1.Width = Me.Width - 40
        Xi = GroupBox1.Width - Xi
        DG.Width = DG.Width + Xi
        ' //////////////////////////////////////////////////////////////////////
        Label3.Left = Label3.Left + Xi
        FDate.Left = FDate.Left + Xi
        Label4.Left = Label4.Left + Xi
        TDate.Left = TDate.Left + Xi
        ' //////////////////////////////////////////////////////////////////////
        Label2.Left = Label2.Left + Xi
        SalesMan.Left = SalesMan.Left + Xi
        Label6.Left = Label6.Left + Xi
        NumInv.Left = NumInv.Left + Xi
        Label1.Left = Label1.Left + Xi
        ' //////////////////////////////////////////////////////////////////////
        SCode.Width = SCode.Width + Xi
        Label11.Left = Label11.Left + Xi
        ' //////////////////////////////////////////////////////////////////////
        CCode.Width = CCode.Width + Xi
        Label9.Left = Label9.Left + Xi
        ' //////////////////////////////////////////////////////////////////////
        SGroup.Width = F_Code.Width
        SGroup.Left = Label9.Left - 122 - 3
        Label8.Left = Label8.Left + Xi
        ' //////////////////////////////////////////////////////////////////////
        SStock.Width = F_Code.Width
        SStock.Left = Label8.Left - 122 - 3
        ' //////////////////////////////////////////////////////////////////////
        Pay.Width = F_Code.Width
        Label5.Left = Pay.Left + 122 + 3
        ' //////////////////////////////////////////////////////////////////////
        BName.Width = F_Code.Width
        Label12.Left = BName.Left + 122 + 3
        ' //////////////////////////////////////////////////////////////////////
        SubTotal.Width = SubTotal.Width + Xi
        ' The grid takes the height left after the tool strip, filter box and totals strip, less a
        ' fixed 62 pixels.
        DG.Height = Me.Height - ToolStrip1.Height - GroupBox1.Height - SubTotal.Height - 62
        ' //////////////////////////////////////////////////////////////////////
        TQtyIn.Width = SubTotal.Width / 6
        TQtyOut.Width = SubTotal.Width / 6
        SumIn.Width = SubTotal.Width / 6
        SumOut.Width = SubTotal.Width / 6
        SumRet.Width = SubTotal.Width / 6
        NH.Width = SubTotal.Width / 6
    End Sub
    ''' <summary>
    ''' Export, print and drill-down buttons depend on the grid having rows and on the user's
    ''' rights. P08 is set again after the If from Users_CheckL(0), so it does not depend on the row
    ''' count.
    ''' </summary>
    Private Sub S_Enabled()
        ' /////////////////////////////////////////////////////////
        ' //////////////////////////////////////////////////////////
        On Error Resume Next
        ' /////////////////////////////////////////////////////////
        If DG.RowCount > 0 Then
            P06.Enabled = Users_CheckL(162) : P09.Enabled = Users_CheckL(162)
            P10.Enabled = Users_CheckL(162)
            P11.Enabled = Users_CheckL(161)
        Else
            P06.Enabled = False : P08.Enabled = False
            P09.Enabled = False : P10.Enabled = False : P11.Enabled = False
        End If
        ' //////////////////////////////////////////////////////////
        P08.Enabled = Users_CheckL(0)
        ' The SumRet and NH labels follow the same Users_CheckL(0) check that hides the SG_SolRet
        ' column in Get_Fields.
        NH.Visible = Users_CheckL(0) : SumRet.Visible = Users_CheckL(0)
    End Sub
    ''' <summary>
    ''' Main refresh: rebuild SWhere, unbind and clear the grid, load the grouped rows, apply
    ''' captions and widths, reset the totals to 0 and, when rows exist, fill them from a summing
    ''' query. F5, Enter in the filters, the buttons and (after Load) selection changes all come
    ''' here.
    ''' </summary>
    Private Sub Flex_Ref()
        ' //////////////////////////////////////////////////////////////////////////////////////////////////////////////
        On Error Resume Next
        ' //////////////////////////////////////////////////////////////////////////////////////////////////////////////
        Me.Cursor = Cursors.WaitCursor : Reading_Record(SWhere)
        ' //////////////////////////////////////
        DG.DataBindings.Clear() : DG.DataMember = ""
        ' The grid is unbound before DT.Clear so the grid does not react to the rows being
        ' removed. Err.Clear means the check after the query reports only errors raised from here
        ' on.
        DG.ClearSelection() : DG.DataSource = Nothing : DT.Clear() : Err.Clear()
        ' //////////////////////////////////////
        If DatabaseType = DBType.SqlServer Then
            ' One SELECT per database, differing only in CASE versus IIf and in bracketed names.
            ' Rows that share the GROUP BY values (Number and the document header columns)
            ' collapse into one. SVAT is VAT when CodeInv is 6 and 0 otherwise. TSFilter follows
            ' GROUP BY, so it filters groups, and rows are sorted by Date, then Number.
            GSQLCmd = New SqlClient.SqlCommand("SELECT [Number], " & STable & ", [TypeE], [Gather], CASE WHEN [CodeInv] = 6 THEN [VAT] ELSE 0 END AS SVAT FROM Stock_F_G" & SWhere & " Group By [Number], [Pay], [Rmoney], [Stock], [NoInv] , [NumInv], [Date], [Code], [Name], [SalesMan], [Ssend] , [TypeE], [Gather], CASE WHEN [CodeInv] = 6 THEN [VAT] ELSE 0 END" & TSFilter & " Order By [Date], [Number]", GSQLConnection)
            ' The reader is closed after DT.Load because GSQLCmd is reused below for the totals
            ' query on the same connection.
            GDR = GSQLCmd.ExecuteReader : DT.Load(GDR) : DG.DataSource = DT : GDR.Close() : S_Enabled()
        ElseIf DatabaseType = DBType.Access Then
            AccessCmd = New OleDb.OleDbCommand("SELECT [Number], " & STable & ", [TypeE], [Gather], IIf([CodeInv] = 6, [VAT], 0) AS SVAT FROM Stock_F_G" & SWhere & " Group By [Number], [Pay], [Rmoney], [Stock], [NoInv] , [NumInv], [Date], [Code], [Name], [SalesMan], [Ssend] , [TypeE], [Gather], IIf([CodeInv] = 6, [VAT], 0)" & TSFilter & " Order By [Date], [Number]", AccessConnection)
            AccessDR = AccessCmd.ExecuteReader : DT.Load(AccessDR) : DG.DataSource = DT : AccessDR.Close() : S_Enabled()
        ElseIf DatabaseType = DBType.MySQL Then
            MySQLCmd = New MySql.Data.MySqlClient.MySqlCommand("SELECT Number, " & STable & ", TypeE, Gather, CASE WHEN CodeInv = 6 THEN VAT ELSE 0 END AS SVAT FROM Stock_F_G" & SWhere & " Group By Number, Pay, Rmoney, Stock, NoInv , NumInv, Date, Code, Name, SalesMan, Ssend , TypeE, Gather, CASE WHEN CodeInv = 6 THEN VAT ELSE 0 END" & TSFilter & " Order By Date, Number", MySQLConnection)
            MyDR = MySQLCmd.ExecuteReader : DT.Load(MyDR) : DG.DataSource = DT : MyDR.Close() : S_Enabled()
        End If
        ' Under On Error Resume Next a failed query leaves DT empty. The user sees the error text,
        ' and the method continues with an empty grid.
        If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Critical)
        ' //////////////////////////////////////
        Flex_Size_Caption(DG, Field_List, Caption2_List, Width_List)
        ' //////////////////////////////////////
        TQtyIn.Text = "مجموع المشتريات : " & "0"
        SumIn.Text = "قيمة المشتريات : " & "0"
        TQtyOut.Text = "مجموع المبيعات : " & "0"
        SumOut.Text = "قيمة المبيعات : " & "0"
        SumRet.Text = "قيمة الربح : " & "0"
        NH.Text = "نسبة الربح : " & "0"
        ' //////////////////////////////////////
        If DG.RowCount > 0 Then
            If DatabaseType = DBType.SqlServer Then
                ' The inner query groups like the grid query but also drops rows with NoInv
                ' 'تصحيح'. The outer query then sums the groups. Users_Check(33) chooses whether
                ' values are multiplied or divided by SolM. TotalIn takes GG_Total from lines with
                ' QtyOut = 0 and TotalOut from lines with QtyIn = 0, both leaving out CodeInv 7.
                ' Example: QtyIn 5, QtyOut 0, GG_Total 100, SolM 2 adds 200 to TotalIn when
                ' multiplying and 50 when dividing.
                If Users_Check(33) Then
                    GSQLCmd.CommandText = "Select Sum([SQtyIn]) AS SSQtyIn, Sum([SQtyOut]) AS SSQtyOut, Sum([SG_SolRet]) AS SumRet, Sum(TotalIn) AS STotalIn, Sum(TotalOut) AS STotalOut From (Select Sum([QtyIn]) AS SQtyIn, Sum([QtyOut]) AS SQtyOut, Sum([G_SolRet] * [SolM]) AS SG_SolRet, Sum(CASE WHEN [QtyOut] = 0 And CodeInv <> 7 THEN [GG_Total] * [SolM] ELSE 0 END) AS TotalIn, Sum(CASE WHEN [QtyIn] = 0 And CodeInv <> 7 THEN [GG_Total] * [SolM] ELSE 0 END) AS TotalOut, [Number], [Pay], [Rmoney], [Stock], [NoInv], [NumInv], [Date], [Code], [Name], [SalesMan], [Ssend], [TypeE], [Gather], CASE WHEN [CodeInv] = 6 THEN [VAT] ELSE 0 END AS SVAT From Stock_F_G" & SWhere & " And [NoInv] <> 'تصحيح' Group By [Number], [Pay], [Rmoney], [Stock], [NoInv], [NumInv], [Date], [Code], [Name], [SalesMan], [Ssend], [TypeE], [Gather], CASE WHEN [CodeInv] = 6 THEN [VAT] ELSE 0 END" & TSFilter & ") AS STable"
                Else
                    GSQLCmd.CommandText = "Select Sum([SQtyIn]) AS SSQtyIn, Sum([SQtyOut]) AS SSQtyOut, Sum([SG_SolRet]) AS SumRet, Sum(TotalIn) AS STotalIn, Sum(TotalOut) AS STotalOut From (Select Sum([QtyIn]) AS SQtyIn, Sum([QtyOut]) AS SQtyOut, Sum([G_SolRet] / [SolM]) AS SG_SolRet, Sum(CASE WHEN [QtyOut] = 0 And CodeInv <> 7 THEN [GG_Total] / [SolM] ELSE 0 END) AS TotalIn, Sum(CASE WHEN [QtyIn] = 0 And CodeInv <> 7 THEN [GG_Total] / [SolM] ELSE 0 END) AS TotalOut, [Number], [Pay], [Rmoney], [Stock], [NoInv], [NumInv], [Date], [Code], [Name], [SalesMan], [Ssend], [TypeE], [Gather], CASE WHEN [CodeInv] = 6 THEN [VAT] ELSE 0 END AS SVAT From Stock_F_G" & SWhere & " And [NoInv] <> 'تصحيح' Group By [Number], [Pay], [Rmoney], [Stock], [NoInv], [NumInv], [Date], [Code], [Name], [SalesMan], [Ssend], [TypeE], [Gather], CASE WHEN [CodeInv] = 6 THEN [VAT] ELSE 0 END" & TSFilter & ") AS STable"
                End If
                ' The query returns a single row of sums. If the sums come back null, Math.Round
                ' fails, the assignment is skipped under On Error Resume Next, and that label
                ' keeps its reset 0.
                GDR = GSQLCmd.ExecuteReader() : GDR.Read()
                TQtyIn.Text = "مجموع المشتريات : " & Math.Round(GDR("SSQtyIn"), Users_Digits)
                SumIn.Text = "قيمة المشتريات : " & Math.Round(GDR("STotalIn"), Users_Digits)
                TQtyOut.Text = "مجموع المبيعات : " & Math.Round(GDR("SSQtyOut"), Users_Digits)
                SumOut.Text = "قيمة المبيعات : " & Math.Round(GDR("STotalOut"), Users_Digits)
                SumRet.Text = "قيمة الربح : " & Math.Round(GDR("SumRet"), Users_Digits)
                ' The margin is STotalOut / (STotalOut − SumRet) − 1, in percent, so profit is
                ' measured against sales minus profit. Example: sales 1200 and profit 200 give
                ' 1200 / 1000 − 1 = 0.2, shown as 20 %. When the denominator is zero the label
                ' shows 0 and no division is done.
                If Not GDR("STotalOut") - GDR("SumRet") = 0 Then
                    NH.Text = "نسبة الربح : " & Math.Round((GDR("STotalOut") / (GDR("STotalOut") - GDR("SumRet")) - 1) * 100, Users_Digits) & " %"
                Else
                    NH.Text = "نسبة الربح : " & "0"
                End If
                GDR.Close()
            ElseIf DatabaseType = DBType.Access Then
                If Users_Check(33) Then
                    ' The same totals in Access syntax: IIf replaces CASE and the derived table
                    ' has no alias. The multiply or divide choice still follows Users_Check(33).
                    AccessCmd.CommandText = "Select Sum([SQtyIn]) AS SSQtyIn, Sum([SQtyOut]) AS SSQtyOut, Sum([SG_SolRet]) AS SumRet, Sum(TotalIn) AS STotalIn, Sum(TotalOut) AS STotalOut From (Select Sum([QtyIn]) AS SQtyIn, Sum([QtyOut]) AS SQtyOut, Sum([G_SolRet] * [SolM]) AS SG_SolRet, Sum(IIf ([QtyOut] = 0 And CodeInv <> 7, [GG_Total] * [SolM], 0)) AS TotalIn, Sum(IIf ([QtyIn] = 0 And CodeInv <> 7, [GG_Total] * [SolM], 0)) AS TotalOut, [Number], [Pay], [Rmoney], [Stock], [NoInv], [NumInv], [Date], [Code], [Name], [SalesMan], [Ssend], [TypeE], [Gather], IIf([CodeInv] = 6, [VAT], 0) From Stock_F_G" & SWhere & " And [NoInv] <> 'تصحيح' Group By [Number], [Pay], [Rmoney], [Stock], [NoInv], [NumInv], [Date], [Code], [Name], [SalesMan], [Ssend], [TypeE], [Gather], IIf([CodeInv] = 6, [VAT], 0)" & TSFilter & ")"
                Else
                    AccessCmd.CommandText = "Select Sum([SQtyIn]) AS SSQtyIn, Sum([SQtyOut]) AS SSQtyOut, Sum([SG_SolRet]) AS SumRet, Sum(TotalIn) AS STotalIn, Sum(TotalOut) AS STotalOut From (Select Sum([QtyIn]) AS SQtyIn, Sum([QtyOut]) AS SQtyOut, Sum([G_SolRet] / [SolM]) AS SG_SolRet, Sum(IIf ([QtyOut] = 0 And CodeInv <> 7, [GG_Total] / [SolM], 0)) AS TotalIn, Sum(IIf ([QtyIn] = 0 And CodeInv <> 7, [GG_Total] / [SolM], 0)) AS TotalOut, [Number], [Pay], [Rmoney], [Stock], [NoInv], [NumInv], [Date], [Code], [Name], [SalesMan], [Ssend], [TypeE], [Gather], IIf([CodeInv] = 6, [VAT], 0) From Stock_F_G" & SWhere & " And [NoInv] <> 'تصحيح' Group By [Number], [Pay], [Rmoney], [Stock], [NoInv], [NumInv], [Date], [Code], [Name], [SalesMan], [Ssend], [TypeE], [Gather], IIf([CodeInv] = 6, [VAT], 0)" & TSFilter & ")"
                End If
                AccessDR = AccessCmd.ExecuteReader() : AccessDR.Read()
                TQtyIn.Text = "مجموع المشتريات : " & Math.Round(AccessDR("SSQtyIn"), Users_Digits)
                SumIn.Text = "قيمة المشتريات : " & Math.Round(AccessDR("STotalIn"), Users_Digits)
                TQtyOut.Text = "مجموع المبيعات : " & Math.Round(AccessDR("SSQtyOut"), Users_Digits)
                SumOut.Text = "قيمة المبيعات : " & Math.Round(AccessDR("STotalOut"), Users_Digits)
                SumRet.Text = "قيمة الربح : " & Math.Round(AccessDR("SumRet"), Users_Digits)
                If Not AccessDR("STotalOut") - AccessDR("SumRet") = 0 Then
                    NH.Text = "نسبة الربح : " & Math.Round((AccessDR("STotalOut") / (AccessDR("STotalOut") - AccessDR("SumRet")) - 1) * 100, Users_Digits) & " %"
                Else
                    NH.Text = "نسبة الربح : " & "0"
                End If
                AccessDR.Close()
            ElseIf DatabaseType = DBType.MySQL Then
                If Users_Check(33) Then
                    ' The same totals in MySQL syntax, without brackets. SWhere has already been
                    ' through Replace_MySql in Reading_Record.
                    MySQLCmd.CommandText = "Select Sum(SQtyIn) AS SSQtyIn, Sum(SQtyOut) AS SSQtyOut, Sum(SG_SolRet) AS SumRet, Sum(TotalIn) AS STotalIn, Sum(TotalOut) AS STotalOut From (Select Sum(QtyIn) AS SQtyIn, Sum(QtyOut) AS SQtyOut, Sum(G_SolRet * SolM) AS SG_SolRet, Sum(CASE WHEN QtyOut = 0 And CodeInv <> 7 THEN GG_Total * SolM ELSE 0 END) AS TotalIn, Sum(CASE WHEN QtyIn = 0 And CodeInv <> 7 THEN GG_Total * SolM ELSE 0 END) AS TotalOut, Number, Pay, Rmoney, Stock, NoInv, NumInv, Date, Code, Name, SalesMan, Ssend, TypeE, Gather, CASE WHEN CodeInv = 6 THEN VAT ELSE 0 END AS SVAT From Stock_F_G" & SWhere & " And NoInv <> 'تصحيح' Group By Number, Pay, Rmoney, Stock, NoInv, NumInv, Date, Code, Name, SalesMan, Ssend, TypeE, Gather, CASE WHEN CodeInv = 6 THEN VAT ELSE 0 END" & TSFilter & ") AS STable"
                Else
                    MySQLCmd.CommandText = "Select Sum(SQtyIn) AS SSQtyIn, Sum(SQtyOut) AS SSQtyOut, Sum(SG_SolRet) AS SumRet, Sum(TotalIn) AS STotalIn, Sum(TotalOut) AS STotalOut From (Select Sum(QtyIn) AS SQtyIn, Sum(QtyOut) AS SQtyOut, Sum(G_SolRet / SolM) AS SG_SolRet, Sum(CASE WHEN QtyOut = 0 And CodeInv <> 7 THEN GG_Total / SolM ELSE 0 END) AS TotalIn, Sum(CASE WHEN QtyIn = 0 And CodeInv <> 7 THEN GG_Total / SolM ELSE 0 END) AS TotalOut, Number, Pay, Rmoney, Stock, NoInv, NumInv, Date, Code, Name, SalesMan, Ssend, TypeE, Gather, CASE WHEN CodeInv = 6 THEN VAT ELSE 0 END AS SVAT From Stock_F_G" & SWhere & " And NoInv <> 'تصحيح' Group By Number, Pay, Rmoney, Stock, NoInv, NumInv, Date, Code, Name, SalesMan, Ssend, TypeE, Gather, CASE WHEN CodeInv = 6 THEN VAT ELSE 0 END" & TSFilter & ") AS STable"
                End If
                MyDR = MySQLCmd.ExecuteReader() : MyDR.Read()
                TQtyIn.Text = "مجموع المشتريات : " & Math.Round(MyDR("SSQtyIn"), Users_Digits)
                SumIn.Text = "قيمة المشتريات : " & Math.Round(MyDR("STotalIn"), Users_Digits)
                TQtyOut.Text = "مجموع المبيعات : " & Math.Round(MyDR("SSQtyOut"), Users_Digits)
                SumOut.Text = "قيمة المبيعات : " & Math.Round(MyDR("STotalOut"), Users_Digits)
                SumRet.Text = "قيمة الربح : " & Math.Round(MyDR("SumRet"), Users_Digits)
                If Not MyDR("STotalOut") - MyDR("SumRet") = 0 Then
                    NH.Text = "نسبة الربح : " & Math.Round((MyDR("STotalOut") / (MyDR("STotalOut") - MyDR("SumRet")) - 1) * 100, Users_Digits) & " %"
                Else
                    NH.Text = "نسبة الربح : " & "0"
                End If
                MyDR.Close()
            End If
        End If
        ' //////////////////////////////////////
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Sets the grid's base and alternating row colours for the striped look. It runs on every cell
    ''' formatting event, and the values are the same each time.
    ''' </summary>
    Private Sub DG_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        ' //////////////////////////////////////////////////////////////
        DG.DefaultCellStyle.BackColor = Color.Aquamarine
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub
    ''' <summary>
    ''' Fills both type lists from the user's rights. List1 gets only the permitted types, all
    ''' checked, for the user to switch off. List2 gets every type, checked only when permitted.
    ''' Because Reading_Record excludes every unchecked label, types without permission are always
    ''' filtered out through List2. One type is gated by Users_EmpChk and the rest by Users_CheckL.
    ''' </summary>
    Private Sub Add_List1()
        ' ///////////////////////////////////////////////////////////////
        On Error Resume Next
        ' ///////////////////////////////////////////////////////////////
        List1.Items.Clear()
        List2.Items.Clear()
        ' /////////////////////////////////////////////////
        If Users_CheckL(61) Then
            List1.Items.Add("مبيعات", True)
            List1.Items.Add("مر.مبيعات", True)
            ' ////////////////////////////////////////////////
            List2.Items.Add("مبيعات", True)
            List2.Items.Add("مر.مبيعات", True)
        Else
            List2.Items.Add("مبيعات", False)
            List2.Items.Add("مر.مبيعات", False)
        End If
        ' /////////////////////////////////////////////////
        If Users_CheckL(71) Then
            List1.Items.Add("إخراج", True)
            ' ////////////////////////////////////////////////
            List2.Items.Add("إخراج", True)
        Else
            List2.Items.Add("إخراج", False)
        End If
        ' /////////////////////////////////////////////////
        If Users_EmpChk(31) Then
            List1.Items.Add("مر.إخراج", True)
            ' ////////////////////////////////////////////////
            List2.Items.Add("مر.إخراج", True)
        Else
            List2.Items.Add("مر.إخراج", False)
        End If
        ' /////////////////////////////////////////////////
        If Users_CheckL(51) Then
            List1.Items.Add("إدخال", True)
            ' ////////////////////////////////////////////////
            List2.Items.Add("إدخال", True)
        Else
            List2.Items.Add("إدخال", False)
        End If
        ' /////////////////////////////////////////////////
        If Users_CheckL(101) Then
            List1.Items.Add("نقاط البيع", True)
            ' ////////////////////////////////////////////////
            List2.Items.Add("نقاط البيع", True)
        Else
            List2.Items.Add("نقاط البيع", False)
        End If
        ' /////////////////////////////////////////////////
        If Users_CheckL(81) Then
            List1.Items.Add("تجميع", True)
            List1.Items.Add("تفكيك", True)
            List1.Items.Add("تصحيح", True)
            ' ////////////////////////////////////////////////
            List2.Items.Add("تجميع", True)
            List2.Items.Add("تفكيك", True)
            List2.Items.Add("تصحيح", True)
        Else
            List2.Items.Add("تجميع", False)
            List2.Items.Add("تفكيك", False)
            List2.Items.Add("تصحيح", False)
        End If
        ' /////////////////////////////////////////////////
        If Users_CheckL(91) Then
            List1.Items.Add("مناقلة", True)
            ' ////////////////////////////////////////////////
            List2.Items.Add("مناقلة", True)
        Else
            List2.Items.Add("مناقلة", False)
        End If
        ' /////////////////////////////////////////////////
        If Users_CheckL(121) Then
            List1.Items.Add("تحميل", True)
            List1.Items.Add("تفريغ", True)
            ' ////////////////////////////////////////////////
            List2.Items.Add("تحميل", True)
            List2.Items.Add("تفريغ", True)
        Else
            List2.Items.Add("تحميل", False)
            List2.Items.Add("تفريغ", False)
        End If
        ' ////////////////////////////////////////////////////////
        List1.SelectedIndex = 0
        List2.SelectedIndex = 0
    End Sub
    ''' <summary>
    ''' Escape closes the form and F5 reruns the query with the current filters.
    ''' </summary>
    Private Sub FrmBAA43_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        ElseIf e.KeyCode = Keys.F5 Then
            Flex_Ref()
        End If
    End Sub
    ''' <summary>
    ''' Order matters here. Is_SP stays false while the dates, type lists and combo boxes are
    ''' filled, so their change events do not each run a query. Auto_Size then builds the column
    ''' layout, and only after that is Is_SP set True and the first Flex_Ref run.
    ''' </summary>
    Private Sub FrmBAA43_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Is_SP = False : Call Get_Dates(FDate.Value, TDate.Value, "Stock_F")
        Call Add_List1() : Call Read_Text(SalesMan, "Stock_F", "SalesMan")
        Call Read_Text(SColor, "Stock_B", "Color")
        Call Read_Text(Mensure, "Stock_B", "Mensure")
        Call Read_SGroup(SGroup)
        Call Read_Stock(SStock)
        TSFilter = ""
        Call Auto_Size() : Is_SP = True : Flex_Ref()
    End Sub
    ''' <summary>
    ''' Empties the shared table when the form closes.
    ''' </summary>
    Private Sub FrmBAA43_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        DT.Clear()
    End Sub
    Private Sub P01_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P01.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' The filter dialog works on record set 28 through the shared T_NumRec. When it sets PassGo, a
    ''' non-empty SFilter loses its first five characters and gets a leading HAVING, and the result
    ''' is stored in TSFilter for both queries. An empty SFilter clears TSFilter. SFilter is changed
    ''' in place.
    ''' </summary>
    Private Sub P02_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P02.Click
        T_NumRec = 28 : FrmFilterA.ShowDialog(Me)
        If PassGo = True Then
            If Not SFilter = "" Then SFilter = " HAVING " & Mid(SFilter, 6, Len(SFilter))
            TSFilter = SFilter : Flex_Ref()
        End If
    End Sub
    ''' <summary>
    ''' The printer reads the shared Header and Footer values, so both are set before
    ''' Print_DataGridView. The footer joins the six total labels as they are shown.
    ''' </summary>
    Private Sub P06_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P06.Click
        Header = "الحركة اليومية للمستودعات - خلال الفترة من " & FDate.Value & " ولغاية " & TDate.Value
        Footer = TQtyIn.Text & "    " & SumIn.Text & "    " & TQtyOut.Text & "    " & SumOut.Text & "    " & SumRet.Text & "    " & NH.Text
        ClassPrinterA.Print_DataGridView(DG)
    End Sub
    ''' <summary>
    ''' Resets FDate and TDate through Get_Dates for Stock_F, then refreshes.
    ''' </summary>
    Private Sub P07_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P07.Click
        Call Get_Dates(FDate.Value, TDate.Value, "Stock_F") : Flex_Ref()
    End Sub
    ''' <summary>
    ''' After the field settings dialog for record set 28 reports PassGo, the layout lists are
    ''' rebuilt before the refresh, so the new widths and captions are applied.
    ''' </summary>
    Private Sub P08_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P08.Click
        T_NumRec = 28 : FrmFixedA.ShowDialog(Me)
        If PassGo = True Then Get_Fields() : Flex_Ref()
    End Sub
    ''' <summary>
    ''' The export dialog gets the grid itself through its DG member before it is shown.
    ''' </summary>
    Private Sub P09_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P09.Click
        ExpExcelA.DG = DG : ExpExcelA.ShowDialog(Me)
    End Sub
    ''' <summary>
    ''' Passes the current row's grid column 8 to FrmBAA46 through the shared tGroup, which is set
    ''' before the form is created. Users_Check(10) chooses a modeless window over a modal dialog,
    ''' as it does for every form opened here.
    ''' </summary>
    Private Sub P11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P11.Click
        ' ////////////////////////////////////////////////////////////////////////////////////
        On Error Resume Next
        ' ////////////////////////////////////////////////////////////////////////////////////
        If Not DG.RowCount = 0 Then
            Dim Tag1 As New FrmBAA46
            DG.Focus()
            tGroup = DG(8, DG.CurrentRow.Index).Value
            ' ////////////////////////////////////////////////////////////////////////////////////
            If Users_Check(10) Then
                Tag1.Show(Me)
            Else
                Tag1.ShowDialog(Me)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Refreshes on a change of selected type only after Load has finished.
    ''' </summary>
    Private Sub List1_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles List1.SelectedValueChanged
        If Is_SP = False Then
        Else
            Flex_Ref()
        End If
    End Sub
    ''' <summary>
    ''' One handler for the filter combo boxes; it refreshes only once Is_SP is set.
    ''' </summary>
    Private Sub SalesMan_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SalesMan.SelectedIndexChanged, SColor.SelectedIndexChanged, Mensure.SelectedIndexChanged, SGroup.SelectedIndexChanged, SStock.SelectedIndexChanged, Pay.SelectedIndexChanged
        If Is_SP = False Then
        Else
            Flex_Ref()
        End If
    End Sub
    ''' <summary>
    ''' Enter in any listed filter control applies all filters at once.
    ''' </summary>
    Private Sub SName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SalesMan.KeyDown, NumInv.KeyDown, SColor.KeyDown, Mensure.KeyDown, SGroup.KeyDown, SStock.KeyDown, BName.KeyDown, FDate.KeyDown, TDate.KeyDown, Pay.KeyDown
        If e.KeyCode = Keys.Enter Then Flex_Ref()
    End Sub
    ''' <summary>
    ''' F4 opens the item search, seeded through the shared tName with the current text and an empty
    ''' tCode. Only an OK or Yes result copies column 2 of the chosen search row back into SCode.
    ''' </summary>
    Private Sub SCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SCode.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.F4 And Users_EmpChk(11) Then
            ' /////////////////////////////////////////////////
            Dim See As Integer
            Dim Frm_Search As New FrmALA2
            tName = SCode.Text : tCode = ""
            ' /////////////////////////////////////////////////
            See = Frm_Search.ShowDialog(Me)
            ' /////////////////////////////////////////////////
            If See = Windows.Forms.DialogResult.OK Or See = Windows.Forms.DialogResult.Yes Then
                SCode.Text = Frm_Search.DG(2, Frm_Search.DG.CurrentRow.Index).Value
            End If
            ' /////////////////////////////////////////////////
        ElseIf e.KeyCode = Keys.Enter Then
            Flex_Ref()
        End If
    End Sub
    ''' <summary>
    ''' F4 opens the code search, seeded through the shared tCode and with tGroup set from SGroup.
    ''' On OK or Yes, column 1 of the chosen row becomes the lower bound of the code range.
    ''' </summary>
    Private Sub F_Code_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles F_Code.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.F4 And Users_CheckL(11) Then
            ' /////////////////////////////////////////////////
            Dim See As Integer
            Dim Frm_Search As New FrmALA6
            tCode = F_Code.Text : tName = ""
            tGroup = SGroup.Text
            ' /////////////////////////////////////////////////
            See = Frm_Search.ShowDialog(Me)
            ' /////////////////////////////////////////////////
            If See = Windows.Forms.DialogResult.OK Or See = Windows.Forms.DialogResult.Yes Then
                F_Code.Text = Frm_Search.DG(1, Frm_Search.DG.CurrentRow.Index).Value
            End If
            ' /////////////////////////////////////////////////
        ElseIf e.KeyCode = Keys.Enter Then
            Flex_Ref()
        End If
    End Sub
    ''' <summary>
    ''' Same as F_Code_KeyDown, but the chosen code becomes the upper bound of the range.
    ''' </summary>
    Private Sub T_Code_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles T_Code.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.F4 And Users_CheckL(11) Then
            ' /////////////////////////////////////////////////
            Dim See As Integer
            Dim Frm_Search As New FrmALA6
            tCode = T_Code.Text : tName = ""
            tGroup = SGroup.Text
            ' /////////////////////////////////////////////////
            See = Frm_Search.ShowDialog(Me)
            ' /////////////////////////////////////////////////
            If See = Windows.Forms.DialogResult.OK Or See = Windows.Forms.DialogResult.Yes Then
                T_Code.Text = Frm_Search.DG(1, Frm_Search.DG.CurrentRow.Index).Value
            End If
            ' /////////////////////////////////////////////////
        ElseIf e.KeyCode = Keys.Enter Then
            Flex_Ref()
        End If
    End Sub
    ''' <summary>
    ''' SuppressKeyPress stops the grid's own Enter handling, which would move to the next row,
    ''' before the current document is opened.
    ''' </summary>
    Private Sub DG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        If e.KeyCode = Keys.Enter And DG.RowCount > 0 Then
            ' ///////////////////////////////////////////////////////////////////////////////////////////////
            e.SuppressKeyPress = True
            Call Open_Form()
        End If
    End Sub
    ''' <summary>
    ''' A double click opens the current row's document, but only when the grid has rows.
    ''' </summary>
    Private Sub DG_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG.CellDoubleClick
        ' ///////////////////////////////////////////////////////////////////////////////////////////////
        If Not DG.RowCount = 0 Then Open_Form()
    End Sub
    ''' <summary>
    ''' Reads the row of Stock_F_G whose Number matches grid column 0 of the current row and stores
    ''' NoInv, CodeInv and Number in the shared tNoInv, tNumInv and T_NumRec before a document form
    ''' is created. Is_Save(3) is reset on every database.
    ''' </summary>
    Private Sub Open_Form()
        Dim Found As Boolean = False
        ' //////////////////////////////////////////////////////////////////////////////////////
        On Error Resume Next
        ' //////////////////////////////////////////////////////////////////////////////////////
        If DatabaseType = DBType.SqlServer Then
            Found = False
            ' Val turns the cell into a plain number for the literal; an empty or non-numeric cell
            ' gives 0.
            GSQLCmd.CommandText = "SELECT * FROM [Stock_F_G] Where [Number] = " & Val(DG(0, DG.CurrentRow.Index).Value)
            GDR = GSQLCmd.ExecuteReader() : GDR.Read()
            ' HasRows is checked after Read, so Found becomes True only when the Number exists.
            ' Under On Error Resume Next a failed query also leaves Found False.
            If GDR.HasRows Then
                tNoInv = GDR("NoInv") : tNumInv = GDR("CodeInv") : T_NumRec = GDR("Number") : Found = True
            End If
            GDR.Close()
            Is_Save(3) = False
        ElseIf DatabaseType = DBType.Access Then
            AccessCmd.CommandText = "SELECT * FROM [Stock_F_G] Where [Number] = " & Val(DG(0, DG.CurrentRow.Index).Value)
            AccessDR = AccessCmd.ExecuteReader() : AccessDR.Read()
            If AccessDR.HasRows Then
                tNoInv = AccessDR("NoInv") : tNumInv = AccessDR("CodeInv") : T_NumRec = AccessDR("Number") : Found = True
            End If
            AccessDR.Close()
            Is_Save(3) = False
        ElseIf DatabaseType = DBType.MySQL Then
            MySQLCmd.CommandText = "SELECT * FROM Stock_F_G Where Number = " & Val(DG(0, DG.CurrentRow.Index).Value)
            MyDR = MySQLCmd.ExecuteReader() : MyDR.Read()
            If MyDR.HasRows Then
                tNoInv = MyDR("NoInv") : tNumInv = MyDR("CodeInv") : T_NumRec = MyDR("Number") : Found = True
            End If
            MyDR.Close() : Is_Save(3) = False
        End If
        ' //////////////////////////////////////////////////////////////////////////////////////
        If Not Found Then Exit Sub
        ' CodeInv picks the document family and NoInv the form within it. Each branch sets its
        ' New_Edit and Is_Save slots from the matching right before showing the form. CodeInv 6
        ' opens one form whatever the label. For 7 any label other than 'مناقلة' opens FrmSNA42.
        ' For 8 Users_EmpChk(100) picks between two forms. A code or label that matches no branch
        ' opens nothing.
        Select Case tNumInv
            Case 0
                If tNoInv = "مبيعات" Then
                    Dim Tag9 As New FrmSNA11() : New_Edit(9) = Users_CheckL(62)
                    Is_Save(9) = False : GSearch(3) = ""
                    ' ////////////////////////////////////////////////////////////////////////////////////
                    If Users_Check(10) Then
                        Tag9.Show(Me)
                    Else
                        Tag9.ShowDialog(Me)
                    End If
                ElseIf tNoInv = "مر.مبيعات" Then
                    Dim Tag10 As New FrmSNA12() : New_Edit(10) = Users_CheckL(62)
                    Is_Save(10) = False : GSearch(3) = ""
                    ' ////////////////////////////////////////////////////////////////////////////////////
                    If Users_Check(10) Then
                        Tag10.Show(Me)
                    Else
                        Tag10.ShowDialog(Me)
                    End If
                End If
            Case 2
                If tNoInv = "إخراج" Then
                    Dim Tag11 As New FrmSNA13() : New_Edit(11) = Users_CheckL(72)
                    Is_Save(11) = False : GSearch(3) = ""
                    ' ////////////////////////////////////////////////////////////////////////////////////
                    If Users_Check(10) Then
                        Tag11.Show(Me)
                    Else
                        Tag11.ShowDialog(Me)
                    End If
                ElseIf tNoInv = "إدخال" Then
                    Dim Tag13 As New FrmSNA14() : New_Edit(13) = Users_CheckL(52)
                    Is_Save(13) = False : GSearch(3) = ""
                    ' ////////////////////////////////////////////////////////////////////////////////////
                    If Users_Check(10) Then
                        Tag13.Show(Me)
                    Else
                        Tag13.ShowDialog(Me)
                    End If
                ElseIf tNoInv = "مر.إخراج" Then
                    Dim Tag19 As New FrmSNA15() : New_Edit(19) = Users_EmpChk(32)
                    Is_Save(19) = False : GSearch(3) = ""
                    ' ////////////////////////////////////////////////////////////////////////////////////
                    If Users_Check(10) Then
                        Tag19.Show(Me)
                    Else
                        Tag19.ShowDialog(Me)
                    End If
                End If
            Case 6
                Dim Tag16 As New FrmSNA3() : Is_Save(15) = False
                New_Edit(15) = Users_CheckL(82)
                ' ////////////////////////////////////////////////////////////////////////////////////
                If Users_Check(10) Then
                    Tag16.Show(Me)
                Else
                    Tag16.ShowDialog(Me)
                End If
            Case 7
                If tNoInv = "مناقلة" Then
                    Dim Tag17 As New FrmSNA41() : Is_Save(16) = False
                    New_Edit(16) = Users_CheckL(92)
                    ' ////////////////////////////////////////////////////////////////////////////////////
                    If Users_Check(10) Then
                        Tag17.Show(Me)
                    Else
                        Tag17.ShowDialog(Me)
                    End If
                Else
                    Dim Tag21 As New FrmSNA42() : Is_Save(20) = False
                    New_Edit(20) = Users_CheckL(122)
                    ' ////////////////////////////////////////////////////////////////////////////////////
                    If Users_Check(10) Then
                        Tag21.Show(Me)
                    Else
                        Tag21.ShowDialog(Me)
                    End If
                End If
            Case 8
                New_Edit(18) = Users_CheckL(102)
                ' ////////////////////////////////////////////////////////////////////////////////////
                If Users_EmpChk(100) = False Then
                    Dim Tag23 As New FrmSNA21()
                    ' ////////////////////////////////////////////////////////////////////////////////////
                    If Users_Check(10) Then
                        Tag23.Show(Me)
                    Else
                        Tag23.ShowDialog(Me)
                    End If
                Else
                    Dim Tag23 As New FrmSNA22()
                    ' ////////////////////////////////////////////////////////////////////////////////////
                    If Users_Check(10) Then
                        Tag23.Show(Me)
                    Else
                        Tag23.ShowDialog(Me)
                    End If
                End If
        End Select
    End Sub
    ''' <summary>
    ''' A Shift + left click passes List1 to Change_CheckedListBox and uses the ListBox it returns
    ''' as List1. The base OnMouseDown call raises the form's MouseDown with these arguments.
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
