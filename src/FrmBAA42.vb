' Shows one grid row per stock document in Stock_F_G, filtered by date range, document type, item,
' customer, salesman and more, with totals of quantities, values and profit below the grid. On
' load the filter lists and combos are filled, Get_Fields builds the column metadata and Flex_Ref
' runs the first query. Each later refresh goes through Flex_Ref: Reading_Record turns the filter
' controls into the shared SWhere clause, and the grid query and the totals query both reuse
' SWhere and TSFilter so they cover the same documents. The SQL is written three times, once each
' for SQL Server, Access and MySQL, picked by DatabaseType. Double-click or Enter on a row reloads
' that document and opens the editing form that matches its CodeInv and NoInv.
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient
Public Class FrmBAA42
    ''' <summary>
    ''' Holds the change in GroupBox1's width during a resize, which is then added to the size or
    ''' position of the other controls.
    ''' </summary>
    Dim Xi As Integer
    ''' <summary>
    ''' Rows of the grid; Flex_Ref replaces it with a new table on every refresh, and FormClosing
    ''' clears it.
    ''' </summary>
    Dim DT As New DataTable
    Dim Ok As Boolean = False
    ''' <summary>
    ''' Kept False through Load so the SelectedIndex and combo changes made there do not each start
    ''' a refresh; set True just before the first Flex_Ref, after which change events refresh the
    ''' grid.
    ''' </summary>
    Dim Is_SP As Boolean = False

    ''' <summary>
    ''' Four parallel lists of column metadata: entry K of each one describes grid column K, so an
    ''' item must be added to all four at once or later columns get the wrong width and caption.
    ''' </summary>
    Dim Width_List As New ListBox
    Dim Field_List As New ListBox
    Dim Caption1_List As New ListBox
    Dim Caption2_List As New ListBox

    ''' <summary>
    ''' HAVING clause from the filter dialog, placed after Group By in both the grid query and the
    ''' inner totals query; empty means no HAVING.
    ''' </summary>
    Dim TSFilter As String
    ''' <summary>
    ''' SWhere is the WHERE clause rebuilt by Reading_Record on each refresh; STable is spliced
    ''' as-is into the SELECT list between Number and TypeE, and the shown code hands it to no
    ''' routine other than Read_Records.
    ''' </summary>
    Dim SWhere, STable As String
    ''' <summary>
    ''' Makes typed text fit inside a single-quoted SQL literal: each quote is doubled, so O'Neil
    ''' becomes O''Neil.
    ''' </summary>
    Private Function SqlText(ByVal S As String) As String
        ' Only for MySQL are backslashes doubled as well, so a\b is sent as a\\b.
        If DatabaseType = DBType.MySQL Then S = Replace(S, "\", "\\")
        Return Replace(S, "'", "''")
    End Function
    ''' <summary>
    ''' Writes the complete WHERE clause into SS (ByRef, called with SWhere); every condition after
    ''' the date range is joined with And, so the clause always starts with the date condition.
    ''' </summary>
    Private Sub Reading_Record(ByRef SS As String)
        On Error Resume Next
        Dim K, J As Integer
        ' Access needs # around date literals, while SQL Server and MySQL take quoted strings; all
        ' three use the R_Date format.
        If DatabaseType = DBType.SqlServer Then
            SS = " Where [Date] Between '" & Format(FDate.Value, R_Date) & "' And '" & Format(TDate.Value, R_Date) & "'"
        ElseIf DatabaseType = DBType.Access Then
            ' The condition is inclusive on both ends, as Between always is.
            SS = " Where [Date] Between #" & Format(FDate.Value, R_Date) & "# And #" & Format(TDate.Value, R_Date) & "#"
        ElseIf DatabaseType = DBType.MySQL Then
            SS = " Where [Date] Between '" & Format(FDate.Value, R_Date) & "' And '" & Format(TDate.Value, R_Date) & "'"
        End If
        ' Every unchecked entry in List1 excludes the document type with that exact NoInv text;
        ' checked entries add nothing.
        For K = 0 To List1.Items.Count - 1
            If Not List1.GetItemChecked(K) Then
                SS = SS & " And [NoInv] <> '" & List1.Items.Item(K) & "'"
            End If
        Next
        ' List2 is read the same way, so entries that Add_List1 put only into List2 as unchecked
        ' are always excluded unless they get checked.
        For J = 0 To List2.Items.Count - 1
            If Not List2.GetItemChecked(J) Then
                SS = SS & " And [NoInv] <> '" & List2.Items.Item(J) & "'"
            End If
        Next
        ' An empty box gives Like '%%', which matches any non-null value, so that condition
        ' filters nothing except rows whose column is NULL. CodeInv 4 and the 'نموذج صنع' rows are
        ' always left out, whatever the controls hold.
        SS = SS & " And ([Code] Like '%" & SqlText(SCode.Text) & "%' OR [Name] Like '%" & SqlText(SCode.Text) & "%')" & _
                  " And (CCode Like '%" & SqlText(CCode.Text) & "%' OR Customer Like '%" & SqlText(CCode.Text) & "%')" & _
                  " And SalesMan Like '%" & SqlText(SalesMan.Text) & "%'" & _
                  " And ([NumInv] Like '%" & SqlText(NumInv.Text) & "%' Or [NumOrder] Like '%" & SqlText(NumInv.Text) & "%')" & _
                  " And G_Name Like '%" & SqlText(BName.Text) & "%' And CodeInv <> 4 And NoInv <> 'نموذج صنع'"
        ' G_Code is compared as a string, so the range is lexical: with F_Code = '100' and T_Code
        ' empty, '99' still passes because '99' >= '100' as text.
        If Trim(F_Code.Text) <> "" And Trim(T_Code.Text) = "" Then
            SS = SS & " And G_Code >= '" & SqlText(F_Code.Text) & "'"
        ElseIf Trim(F_Code.Text) = "" And Trim(T_Code.Text) <> "" Then
            SS = SS & " And G_Code <= '" & SqlText(T_Code.Text) & "'"
        ElseIf Trim(F_Code.Text) <> "" And Trim(T_Code.Text) <> "" Then
            SS = SS & " And G_Code >= '" & SqlText(F_Code.Text) & "' And G_Code <= '" & SqlText(T_Code.Text) & "'"
        End If
        ' Each of the two Pay choices matches both its Arabic and its English stored value; any
        ' other Pay text adds no condition.
        If Pay.Text = "صالحة" Then
            SS = SS & " And ([Pay] = 'صالحة' Or [Pay] = 'Valid')"
        ElseIf Pay.Text = "تالفة" Then
            SS = SS & " And ([Pay] = 'تالفة' Or [Pay] = 'InValid')"
        End If
        ' When Users_Check(34) is False only rows with SP false are shown; SQL Server gets the
        ' literal 'False' while Access and MySQL get a bare boolean.
        If Not Users_Check(34) And DatabaseType = DBType.SqlServer Then
            SS = SS & " And [SP] = 'False'"
        ElseIf Not Users_Check(34) And DatabaseType <> DBType.SqlServer Then
            SS = SS & " And [SP] = False"
        End If
        ' These four combos add exact-match conditions, and only when they are not empty.
        If SGroup.Text <> "" Then SS = SS & " And [SGroup] = '" & SqlText(SGroup.Text) & "'"
        If SColor.Text <> "" Then SS = SS & " And [Color] = '" & SqlText(SColor.Text) & "'"
        If Mensure.Text <> "" Then SS = SS & " And [Mensure] = '" & SqlText(Mensure.Text) & "'"
        If SStock.Text <> "" Then SS = SS & " And [Stock] = '" & SqlText(SStock.Text) & "'"

        ' While Is_SP is False the clause matches only rows whose Number is 0.
        If Not Is_SP Then SS = SS & " And [Number] = 0"
        ' Replace_MySql runs last so it sees the finished clause, bracketed names included.
        If DatabaseType = DBType.MySQL Then SS = Replace_MySql(SS)
    End Sub
    ''' <summary>
    ''' Rebuilds the column metadata in the same order as the SELECT list in Flex_Ref: Number, then
    ''' the columns from Read_Records, then TypeE, Gather and SVAT.
    ''' </summary>
    Private Sub Get_Fields()
        On Error Resume Next
        Dim K As Integer
        Field_List.Items.Clear()
        Width_List.Items.Clear()
        Caption1_List.Items.Clear()
        Caption2_List.Items.Clear()

        ' Column 0 is Number with width 0; Open_Form reads the document number from this hidden
        ' column.
        Field_List.Items.Add("Number")
        Width_List.Items.Add("0")
        Caption1_List.Items.Add("")
        Caption2_List.Items.Add("")

        ' 27 is the same number that P02 and P08 put into T_NumRec before opening the filter and
        ' column dialogs.
        Call Read_Records(STable, Field_List, Caption1_List, Caption2_List, Width_List, 27)

        ' When Users_CheckL(0) is False the SG_SolRet column gets width 0; the same flag hides the
        ' profit labels in S_Enabled.
        For K = 0 To Field_List.Items.Count - 1
            If Not Users_CheckL(0) And Field_List.Items.Item(K) = "SG_SolRet" Then
                Width_List.Items.Item(K) = 0
            End If
        Next

        ' The three trailing columns are selected but shown with width 0.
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
    ''' Builds the column lists, then sizes the form against FrmMain; changing Width and Height
    ''' raises SizeChanged, which lays out the controls.
    ''' </summary>
    Private Sub Auto_Size()
        On Error Resume Next
        Get_Fields()
        Me.Top = 20 : Me.Left = 20
        Me.Width = FrmMain.ToolStrip1.Width - 40
        Me.Height = FrmMain.Height - 40

    End Sub
    ''' <summary>
    ''' Controls are moved or stretched by the change in GroupBox1's width. Example: if GroupBox1
    ''' goes from 960 to 1160, Xi is 200, DG and SCode grow by 200 and the right-hand labels and
    ''' date pickers move 200 to the right.
    ''' </summary>
    Private Sub FrmBAA42_SizeChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.SizeChanged
        On Error Resume Next

        ' Xi must be read before GroupBox1 is resized, so the difference can be taken afterwards.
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
        ' These combos are not stretched: they take F_Code's width and sit 125 pixels (122 + 3) to
        ' the left of their label, or the label sits 125 pixels to the right of its combo.
        SGroup.Width = F_Code.Width
        SGroup.Left = Label9.Left - 122 - 3

        Label8.Left = Label8.Left + Xi
        SStock.Width = F_Code.Width
        SStock.Left = Label8.Left - 122 - 3
        Pay.Width = F_Code.Width
        Label5.Left = Pay.Left + 122 + 3
        BName.Width = F_Code.Width
        Label12.Left = BName.Left + 122 + 3

        SubTotal.Width = SubTotal.Width + Xi
        ' 62 is a fixed margin subtracted along with the toolbar, filter box and totals strip so
        ' the grid fills what is left of the form.
        DG.Height = Me.Height - ToolStrip1.Height - GroupBox1.Height - SubTotal.Height - 62

        ' The six total labels share the strip equally; the Double result is converted to an
        ' Integer width, so a 1000-pixel strip gives each label 167.
        TQtyIn.Width = SubTotal.Width / 6
        TQtyOut.Width = SubTotal.Width / 6
        SumIn.Width = SubTotal.Width / 6
        SumOut.Width = SubTotal.Width / 6
        SumRet.Width = SubTotal.Width / 6
        NH.Width = SubTotal.Width / 6
    End Sub
    ''' <summary>
    ''' Sets which toolbar actions are available from the row count and the permission checks.
    ''' </summary>
    Private Sub S_Enabled()
        On Error Resume Next

        ' Printing, export and the P10 button need rows and permission 162; P11 needs rows and
        ' permission 161; with no rows all five are disabled.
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
        ' P08 is set after the If, so it follows Users_CheckL(0) whether or not the grid has rows.
        P08.Enabled = Users_CheckL(0)
        NH.Visible = Users_CheckL(0)
        SumRet.Visible = Users_CheckL(0)
    End Sub
    ''' <summary>
    ''' Runs the grid query and then the totals query. The totals query reuses the command object
    ''' the grid branch just created for the current database type, so the grid part has to run
    ''' first.
    ''' </summary>
    Private Sub Flex_Ref()
        On Error Resume Next
        Cursor = Cursors.WaitCursor
        Reading_Record(SWhere)

        ' The grid is detached from the old table before a new DataTable is made, so it is never
        ' bound to a table that is being replaced.
        DG.DataBindings.Clear()
        DG.DataMember = "" : DG.ClearSelection() : DG.DataSource = Nothing : DT = New DataTable
        If DatabaseType = DBType.SqlServer Then
            ' Grouping on the document columns gives one row per document. SVAT is VAT only where
            ' CodeInv is 6 and 0 elsewhere, and the same expression is repeated in Group By
            ' because SQL Server cannot group on the alias. TSFilter has to sit between Group By
            ' and Order By, since it is a HAVING clause.
            GSQLCmd = New SqlCommand("SELECT [Number], " & STable & ", [TypeE], [Gather], CASE WHEN [CodeInv] = 6 THEN [VAT] ELSE 0 END AS SVAT FROM Stock_F_G" & _
                                     SWhere & " Group By [Number], [Pay], [Rmoney], [Stock], [SGroup], [NoInv] , [NumInv], [Date], [Code], [Name], [SalesMan], [Ssend] , [TypeE], [Gather], CASE WHEN [CodeInv] = 6 THEN [VAT] ELSE 0 END" & _
                                     TSFilter & " Order By [Date], [Number]", GSQLConnection)
            ' The reader fills DT and is closed before any other command runs on the shared
            ' connection.
            GDR = GSQLCmd.ExecuteReader : DT.Load(GDR) : DG.DataSource = DT : GDR.Close()
            S_Enabled()
        ElseIf DatabaseType = DBType.Access Then
            AccessCmd = New OleDbCommand("SELECT [Number], " & STable & ", [TypeE], [Gather], IIf([CodeInv] = 6, [VAT], 0) AS SVAT FROM Stock_F_G" & _
                                                         SWhere & " Group By [Number], [Pay], [Rmoney], [Stock], [SGroup], [NoInv] , [NumInv], [Date], [Code], [Name], [SalesMan], [Ssend] , [TypeE], [Gather], IIf([CodeInv] = 6, [VAT], 0)" & _
                                                         TSFilter & " Order By [Date], [Number]", AccessConnection)
            AccessDR = AccessCmd.ExecuteReader : DT.Load(AccessDR) : DG.DataSource = DT : AccessDR.Close() : S_Enabled()
        ElseIf DatabaseType = DBType.MySQL Then
            MySQLCmd = New MySqlCommand("SELECT Number, " & STable & ", TypeE, Gather, CASE WHEN CodeInv = 6 THEN VAT ELSE 0 END AS SVAT FROM Stock_F_G" & _
                                                         SWhere & " Group By Number, Pay, Rmoney, Stock, SGroup, NoInv , NumInv, Date, Code, Name, SalesMan, Ssend , TypeE, Gather, CASE WHEN CodeInv = 6 THEN VAT ELSE 0 END" & _
                                                         TSFilter & " Order By Date, Number", MySQLConnection)
            MyDR = MySQLCmd.ExecuteReader : DT.Load(MyDR) : DG.DataSource = DT : MyDR.Close() : S_Enabled()
        End If
        ' Uses Field_List, Caption2_List and Width_List, so Get_Fields must have run at least once
        ' before any refresh.
        Call Flex_Size_Caption(DG, Field_List, Caption2_List, Width_List)

        ' The totals go back to 0 first, so an empty grid, or a totals query that does not finish,
        ' still shows zeros rather than the figures from the last refresh.
        TQtyIn.Text = "مجموع المشتريات : 0"
        SumIn.Text = "قيمة المشتريات : 0"
        TQtyOut.Text = "مجموع المبيعات : 0"
        SumOut.Text = "قيمة المبيعات : 0"
        SumRet.Text = "قيمة الربح : 0"
        NH.Text = "نسبة الربح : 0"
        ' The totals query runs only when the grid has rows.
        If DG.RowCount > 0 Then
            If DatabaseType = DBType.SqlServer Then
                ' Users_Check(33) decides whether the money columns are multiplied or divided by
                ' SolM; everything else in the two queries is the same.
                If Users_Check(33) Then
                    ' The inner query repeats the grid's WHERE, grouping and HAVING, so its rows
                    ' are the grid's documents, minus those with NoInv 'تصحيح'; the outer query
                    ' adds them up into one row. TotalIn takes only rows with QtyOut 0 and
                    ' TotalOut only rows with QtyIn 0, and both leave out CodeInv 7, so those rows
                    ' count towards quantities but not towards values.
                    GSQLCmd.CommandText = "Select Sum([SQtyIn]) AS SSQtyIn, Sum([SQtyOut]) AS SSQtyOut, Sum([SG_SolRet]) AS SumRet, Sum(TotalIn) AS STotalIn, Sum(TotalOut) AS STotalOut From (" & _
                                          "Select Sum([QtyIn]) AS SQtyIn, Sum([QtyOut]) AS SQtyOut, Sum([G_SolRet] * [SolM]) AS SG_SolRet, Sum(CASE WHEN [QtyOut] = 0 And CodeInv <> 7 THEN [GG_Total] * [SolM] ELSE 0 END) AS TotalIn, Sum(CASE WHEN [QtyIn] = 0 And CodeInv <> 7 THEN [GG_Total] * [SolM] ELSE 0 END) AS TotalOut, [Number], [Pay], [Rmoney], [Stock], SGroup , [NoInv], [NumInv], [Date], [Code], [Name], [SalesMan], [Ssend], [TypeE], [Gather], CASE WHEN [CodeInv] = 6 THEN [VAT] ELSE 0 END AS SVAT From Stock_F_G" & SWhere & " And [NoInv] <> 'تصحيح' Group By [Number], [Pay], [Rmoney], [Stock], SGroup, [NoInv], [NumInv], [Date], [Code], [Name], [SalesMan], [Ssend], [TypeE], [Gather], CASE WHEN [CodeInv] = 6 THEN [VAT] ELSE 0 END" & TSFilter & ") AS STable"
                Else
                    GSQLCmd.CommandText = "Select Sum([SQtyIn]) AS SSQtyIn, Sum([SQtyOut]) AS SSQtyOut, Sum([SG_SolRet]) AS SumRet, Sum(TotalIn) AS STotalIn, Sum(TotalOut) AS STotalOut From (" & _
                                          "Select Sum([QtyIn]) AS SQtyIn, Sum([QtyOut]) AS SQtyOut, Sum([G_SolRet] / [SolM]) AS SG_SolRet, Sum(CASE WHEN [QtyOut] = 0 And CodeInv <> 7 THEN [GG_Total] / [SolM] ELSE 0 END) AS TotalIn, Sum(CASE WHEN [QtyIn] = 0 And CodeInv <> 7 THEN [GG_Total] / [SolM] ELSE 0 END) AS TotalOut, [Number], [Pay], [Rmoney], [Stock], SGroup , [NoInv], [NumInv], [Date], [Code], [Name], [SalesMan], [Ssend], [TypeE], [Gather], CASE WHEN [CodeInv] = 6 THEN [VAT] ELSE 0 END AS SVAT From Stock_F_G" & SWhere & " And [NoInv] <> 'تصحيح' Group By [Number], [Pay], [Rmoney], [Stock], SGroup, [NoInv], [NumInv], [Date], [Code], [Name], [SalesMan], [Ssend], [TypeE], [Gather], CASE WHEN [CodeInv] = 6 THEN [VAT] ELSE 0 END" & TSFilter & ") AS STable"
                End If
                ' The aggregate query returns exactly one row, so a single Read is enough.
                GDR = GSQLCmd.ExecuteReader : GDR.Read()
                TQtyIn.Text = "مجموع المشتريات : " & Math.Round(GDR!SSQtyIn, Users_Digits) : SumIn.Text = "قيمة المشتريات : " & Math.Round(GDR!STotalIn, Users_Digits)
                TQtyOut.Text = "مجموع المبيعات : " & Math.Round(GDR!SSQtyOut, Users_Digits) : SumOut.Text = "قيمة المبيعات : " & Math.Round(GDR!STotalOut, Users_Digits)
                SumRet.Text = "قيمة الربح : " & Math.Round(GDR!SumRet, Users_Digits)
                ' The percentage is profit over cost, where cost is sales value minus profit:
                ' STotalOut 1200 and SumRet 200 give 1200 / 1000 - 1 = 0.2, shown as 20 %. A cost
                ' of zero shows 0 instead of dividing.
                If GDR!STotalOut - GDR!SumRet <> 0 Then
                    NH.Text = "نسبة الربح : " & Math.Round(((GDR!STotalOut / (GDR!STotalOut - GDR!SumRet)) - 1) * 100, Users_Digits) & " %"
                Else
                    NH.Text = "نسبة الربح : 0"
                End If
                GDR.Close()

            ElseIf DatabaseType = DBType.Access Then
                If Users_Check(33) Then
                    AccessCmd.CommandText = "Select Sum([SQtyIn]) AS SSQtyIn, Sum([SQtyOut]) AS SSQtyOut, Sum([SG_SolRet]) AS SumRet, Sum(TotalIn) AS STotalIn, Sum(TotalOut) AS STotalOut From (" & _
                                            "Select Sum([QtyIn]) AS SQtyIn, Sum([QtyOut]) AS SQtyOut, Sum([G_SolRet] * [SolM]) AS SG_SolRet, Sum(IIf ([QtyOut] = 0 And CodeInv <> 7, [GG_Total] * [SolM], 0)) AS TotalIn, Sum(IIf ([QtyIn] = 0 And CodeInv <> 7, [GG_Total] * [SolM], 0)) AS TotalOut, [Number], [Pay], [Rmoney], [Stock], SGroup , [NoInv], [NumInv], [Date], [Code], [Name], [SalesMan], [Ssend], [TypeE], [Gather], IIf([CodeInv] = 6, [VAT], 0) From Stock_F_G" & SWhere & " And [NoInv] <> 'تصحيح' Group By [Number], [Pay], [Rmoney], [Stock], SGroup, [NoInv], [NumInv], [Date], [Code], [Name], [SalesMan], [Ssend], [TypeE], [Gather], IIf([CodeInv] = 6, [VAT], 0)" & TSFilter & ")"
                Else
                    AccessCmd.CommandText = "Select Sum([SQtyIn]) AS SSQtyIn, Sum([SQtyOut]) AS SSQtyOut, Sum([SG_SolRet]) AS SumRet, Sum(TotalIn) AS STotalIn, Sum(TotalOut) AS STotalOut From (" & _
                                            "Select Sum([QtyIn]) AS SQtyIn, Sum([QtyOut]) AS SQtyOut, Sum([G_SolRet] / [SolM]) AS SG_SolRet, Sum(IIf ([QtyOut] = 0 And CodeInv <> 7, [GG_Total] / [SolM], 0)) AS TotalIn, Sum(IIf ([QtyIn] = 0 And CodeInv <> 7, [GG_Total] / [SolM], 0)) AS TotalOut, [Number], [Pay], [Rmoney], [Stock], SGroup , [NoInv], [NumInv], [Date], [Code], [Name], [SalesMan], [Ssend], [TypeE], [Gather], IIf([CodeInv] = 6, [VAT], 0) From Stock_F_G" & SWhere & " And [NoInv] <> 'تصحيح' Group By [Number], [Pay], [Rmoney], [Stock], SGroup, [NoInv], [NumInv], [Date], [Code], [Name], [SalesMan], [Ssend], [TypeE], [Gather], IIf([CodeInv] = 6, [VAT], 0)" & TSFilter & ")"
                End If
                AccessDR = AccessCmd.ExecuteReader : AccessDR.Read()
                TQtyIn.Text = "مجموع المشتريات : " & Math.Round(AccessDR!SSQtyIn, Users_Digits) : SumIn.Text = "قيمة المشتريات : " & Math.Round(AccessDR!STotalIn, Users_Digits)
                TQtyOut.Text = "مجموع المبيعات : " & Math.Round(AccessDR!SSQtyOut, Users_Digits) : SumOut.Text = "قيمة المبيعات : " & Math.Round(AccessDR!STotalOut, Users_Digits)
                SumRet.Text = "قيمة الربح : " & Math.Round(AccessDR!SumRet, Users_Digits)
                If AccessDR!STotalOut - AccessDR!SumRet <> 0 Then
                    NH.Text = "نسبة الربح : " & Math.Round(((AccessDR!STotalOut / (AccessDR!STotalOut - AccessDR!SumRet)) - 1) * 100, Users_Digits) & " %"
                Else
                    NH.Text = "نسبة الربح : 0"
                End If
                AccessDR.Close()
            ElseIf DatabaseType = DBType.MySQL Then
                If Users_Check(33) Then
                    MySQLCmd.CommandText = "Select Sum(SQtyIn) AS SSQtyIn, Sum(SQtyOut) AS SSQtyOut, Sum(SG_SolRet) AS SumRet, Sum(TotalIn) AS STotalIn, Sum(TotalOut) AS STotalOut From (" & _
                                           "Select Sum(QtyIn) AS SQtyIn, Sum(QtyOut) AS SQtyOut, Sum(G_SolRet * SolM) AS SG_SolRet, Sum(CASE WHEN QtyOut = 0 And CodeInv <> 7 THEN GG_Total * SolM ELSE 0 END) AS TotalIn, Sum(CASE WHEN QtyIn = 0 And CodeInv <> 7 THEN GG_Total * SolM ELSE 0 END) AS TotalOut, Number, Pay, Rmoney, Stock, SGroup, NoInv, NumInv, Date, Code, Name, SalesMan, Ssend, TypeE, Gather, CASE WHEN CodeInv = 6 THEN VAT ELSE 0 END AS SVAT From Stock_F_G" & SWhere & " And NoInv <> 'تصحيح' Group By Number, Pay, Rmoney, Stock, SGroup, NoInv, NumInv, Date, Code, Name, SalesMan, Ssend, TypeE, Gather, CASE WHEN CodeInv = 6 THEN VAT ELSE 0 END" & TSFilter & ") AS STable"
                Else
                    MySQLCmd.CommandText = "Select Sum(SQtyIn) AS SSQtyIn, Sum(SQtyOut) AS SSQtyOut, Sum(SG_SolRet) AS SumRet, Sum(TotalIn) AS STotalIn, Sum(TotalOut) AS STotalOut From (" & _
                                           "Select Sum(QtyIn) AS SQtyIn, Sum(QtyOut) AS SQtyOut, Sum(G_SolRet / SolM) AS SG_SolRet, Sum(CASE WHEN QtyOut = 0 And CodeInv <> 7 THEN GG_Total / SolM ELSE 0 END) AS TotalIn, Sum(CASE WHEN QtyIn = 0 And CodeInv <> 7 THEN GG_Total / SolM ELSE 0 END) AS TotalOut, Number, Pay, Rmoney, Stock, SGroup, NoInv, NumInv, Date, Code, Name, SalesMan, Ssend, TypeE, Gather, CASE WHEN CodeInv = 6 THEN VAT ELSE 0 END AS SVAT From Stock_F_G" & SWhere & " And NoInv <> 'تصحيح' Group By Number, Pay, Rmoney, Stock, SGroup, NoInv, NumInv, Date, Code, Name, SalesMan, Ssend, TypeE, Gather, CASE WHEN CodeInv = 6 THEN VAT ELSE 0 END" & TSFilter & ") AS STable"
                End If
                MyDR = MySQLCmd.ExecuteReader : MyDR.Read()
                TQtyIn.Text = "مجموع المشتريات : " & Math.Round(MyDR!SSQtyIn, Users_Digits) : SumIn.Text = "قيمة المشتريات : " & Math.Round(MyDR!STotalIn, Users_Digits)
                TQtyOut.Text = "مجموع المبيعات : " & Math.Round(MyDR!SSQtyOut, Users_Digits) : SumOut.Text = "قيمة المبيعات : " & Math.Round(MyDR!STotalOut, Users_Digits)
                SumRet.Text = "قيمة الربح : " & Math.Round(MyDR!SumRet, Users_Digits)
                If MyDR!STotalOut - MyDR!SumRet <> 0 Then
                    NH.Text = "نسبة الربح : " & Math.Round(((MyDR!STotalOut / (MyDR!STotalOut - MyDR!SumRet)) - 1) * 100, Users_Digits) & " %"
                Else
                    NH.Text = "نسبة الربح : 0"
                End If
                MyDR.Close()

            End If
        End If
        Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Runs for every cell as it is formatted and sets the grid-wide colours, so rows alternate
    ''' light green and white.
    ''' </summary>
    Private Sub DG_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        DG.DefaultCellStyle.BackColor = Color.LightGreen
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub
    ''' <summary>
    ''' Fills the two document-type check lists. The text of each entry is compared directly with
    ''' NoInv in Reading_Record, so it has to equal the stored value exactly.
    ''' </summary>
    Private Sub Add_List1()
        On Error Resume Next
        List1.Items.Clear()
        List2.Items.Clear()

        ' With Users_CheckL(61) the entries appear checked in both lists; without it they go only
        ' into List2, unchecked, and Reading_Record then always excludes them. Every block below
        ' follows the same pattern with its own check.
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
            List1.Items.Add("إخراج", True)
            List2.Items.Add("إخراج", True)
        Else
            List2.Items.Add("إخراج", False)
        End If
        If Users_EmpChk(31) Then
            List1.Items.Add("مر.إخراج", True)
            List2.Items.Add("مر.إخراج", True)
        Else
            List2.Items.Add("مر.إخراج", False)
        End If
        If Users_CheckL(51) Then
            List1.Items.Add("إدخال", True)
            List2.Items.Add("إدخال", True)
        Else
            List2.Items.Add("إدخال", False)
        End If
        If Users_CheckL(101) Then
            List1.Items.Add("نقاط البيع", True)
            List2.Items.Add("نقاط البيع", True)
        Else
            List2.Items.Add("نقاط البيع", False)
        End If
        If Users_CheckL(81) Then
            List1.Items.Add("تجميع", True)
            List1.Items.Add("تفكيك", True)
            List1.Items.Add("تصحيح", True)
            List2.Items.Add("تجميع", True)
            List2.Items.Add("تفكيك", True)
            List2.Items.Add("تصحيح", True)
        Else
            List2.Items.Add("تجميع", False)
            List2.Items.Add("تفكيك", False)
            List2.Items.Add("تصحيح", False)
        End If

        If Users_CheckL(91) Then
            List1.Items.Add("مناقلة", True)
            List2.Items.Add("مناقلة", True)
        Else
            List2.Items.Add("مناقلة", False)
        End If

        If Users_CheckL(121) Then
            List1.Items.Add("تحميل", True)
            List1.Items.Add("تفريغ", True)
            List2.Items.Add("تحميل", True)
            List2.Items.Add("تفريغ", True)
        Else
            List2.Items.Add("تحميل", False)
            List2.Items.Add("تفريغ", False)
        End If
        ' Setting SelectedIndex raises List1_SelectedValueChanged; during Load Is_SP is still
        ' False, so no refresh happens here.
        List1.SelectedIndex = 0
        List2.SelectedIndex = 0
    End Sub
    Private Sub FrmBAA42_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        ElseIf e.KeyCode = Keys.F5 Then
            Call Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' Order matters: the dates, lists and combos are filled while Is_SP is False so their change
    ''' events do nothing, then Auto_Size builds the column lists that Flex_Ref needs, and only then
    ''' is refreshing turned on.
    ''' </summary>
    Private Sub FrmBAA42_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Is_SP = False
        Call Get_Dates(FDate.Value, TDate.Value, "Stock_F")
        Call Add_List1()
        Call Read_Text(SalesMan, "Stock_F", "SalesMan")
        Call Read_Text(SColor, "Stock_B", "Color")
        Call Read_Text(Mensure, "Stock_B", "Mensure")
        Call Read_SGroup(SGroup)
        Call Read_Stock(SStock)
        TSFilter = ""
        ' TSFilter is cleared before Auto_Size and Flex_Ref so the first query has no HAVING
        ' clause.
        Call Auto_Size()
        Is_SP = True

        Call Flex_Ref()
    End Sub

    ''' <summary>
    ''' Empties the table bound to the grid as the form closes.
    ''' </summary>
    Private Sub FrmBAA42_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        DT.Clear()
    End Sub

    Private Sub P01_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P01.Click
        Me.Close()
    End Sub
    Private Sub P02_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P02.Click
        ' The filter dialog reads T_NumRec, the same 27 used by Get_Fields, and reports through
        ' PassGo and SFilter.
        T_NumRec = 27
        FrmFilterA.ShowDialog(Me)
        If PassGo Then
            ' Mid from position 6 drops the first five characters, so ' And [Number] > 5' becomes
            ' ' HAVING [Number] > 5'. An empty SFilter stays empty, which clears a HAVING clause
            ' set earlier.
            If SFilter <> "" Then SFilter = " HAVING " & Mid(SFilter, 6, Len(SFilter))

            TSFilter = SFilter
            Call Flex_Ref()
        End If
    End Sub

    Private Sub P06_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P06.Click
        ' Header and Footer are set before the print call, and the footer repeats the six total
        ' labels as they are shown.
        Header = "الحركة اليومية للمجموعات - خلال الفترة من " & FDate.Value & " ولغاية " & TDate.Value
        Footer = TQtyIn.Text & "    " & SumIn.Text & "    " & TQtyOut.Text & "    " & SumOut.Text & "    " & SumRet.Text & "    " & NH.Text
        Call ClassPrinterA.Print_DataGridView(DG)
    End Sub

    Private Sub P07_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P07.Click
        ' Gets the default date range again and refreshes.
        Call Get_Dates(FDate.Value, TDate.Value, "Stock_F")
        Call Flex_Ref()
    End Sub

    ''' <summary>
    ''' After the column dialog reports PassGo, Get_Fields reloads the column lists before the
    ''' refresh so widths and captions match the new layout.
    ''' </summary>
    Private Sub P08_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P08.Click
        T_NumRec = 27
        FrmFixedA.ShowDialog(Me)
        If PassGo Then
            Call Get_Fields()
            Call Flex_Ref()
        End If
    End Sub

    Private Sub P09_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P09.Click
        ExpExcelA.DG = DG
        ExpExcelA.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' Passes column 9 of the current row to FrmBAA45 through tGroup; column 0 is the hidden
    ''' Number, so the index counts from there.
    ''' </summary>
    Private Sub P11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P11.Click
        On Error Resume Next
        If DG.RowCount > 0 Then
            Dim F As New FrmBAA45
            DG.Focus() : tGroup = DG.Item(9, DG.CurrentRow.Index).Value
            ' Users_Check(10) chooses a modeless window over a modal one, here and in Open_Form.
            If Users_Check(10) Then
                F.Show(Me)
            Else
                F.ShowDialog(Me)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Ticking or selecting in List1 refreshes the grid, but only once Load has finished.
    ''' </summary>
    Private Sub List1_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles List1.SelectedValueChanged
        If Is_SP Then Call Flex_Ref()
    End Sub
    Private Sub SalesMan_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SalesMan.SelectedIndexChanged, _
            SColor.SelectedIndexChanged, Mensure.SelectedIndexChanged, Pay.SelectedIndexChanged, SGroup.SelectedIndexChanged, SStock.SelectedIndexChanged

        If Is_SP Then Call Flex_Ref()
    End Sub
    ''' <summary>
    ''' Enter in any of these boxes runs the query again with the current filters.
    ''' </summary>
    Private Sub SName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles BName.KeyDown, FDate.KeyDown, TDate.KeyDown, SalesMan.KeyDown, _
            NumInv.KeyDown, SColor.KeyDown, Mensure.KeyDown, Pay.KeyDown, SGroup.KeyDown, SStock.KeyDown
        If e.KeyCode = Keys.Enter Then
            Call Flex_Ref()
        End If
    End Sub

    Private Sub SCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SCode.KeyDown
        On Error Resume Next
        ' F4 opens the FrmALA2 lookup, seeded through tName with the text typed so far; tCode is
        ' cleared so only the name is used.
        If e.KeyCode = Keys.F4 And Users_EmpChk(11) Then
            Dim F As New FrmALA2 : Dim Chick As Integer
            tName = SCode.Text : tCode = ""
            Chick = F.ShowDialog(Me)
            ' Column 2 of the lookup grid is copied into SCode.
            If Chick = Windows.Forms.DialogResult.OK Or Chick = Windows.Forms.DialogResult.Yes Then SCode.Text = F.DG.Item(2, F.DG.CurrentRow.Index).Value
        ElseIf e.KeyCode = Keys.Enter Then
            Call Flex_Ref()
        End If
    End Sub

    Private Sub F_Code_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles F_Code.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.F4 And Users_CheckL(11) Then
            Dim F As New FrmALA6 : Dim Chick As Integer
            ' tGroup passes the chosen SGroup to FrmALA6, and the value copied back is from column
            ' 1 of its grid; T_Code_KeyDown below does the same for the upper bound.
            tCode = F_Code.Text : tName = "" : tGroup = SGroup.Text
            Chick = F.ShowDialog(Me) : If Chick = Windows.Forms.DialogResult.OK Or Chick = Windows.Forms.DialogResult.Yes Then F_Code.Text = F.DG.Item(1, F.DG.CurrentRow.Index).Value
        ElseIf e.KeyCode = Keys.Enter Then
            Call Flex_Ref()
        End If

    End Sub

    Private Sub T_Code_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles T_Code.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.F4 And Users_CheckL(11) Then
            Dim F As New FrmALA6 : Dim Chick As Integer
            tCode = T_Code.Text : tName = "" : tGroup = SGroup.Text
            Chick = F.ShowDialog(Me) : If Chick = Windows.Forms.DialogResult.OK Or Chick = Windows.Forms.DialogResult.Yes Then T_Code.Text = F.DG.Item(1, F.DG.CurrentRow.Index).Value
        ElseIf e.KeyCode = Keys.Enter Then
            Call Flex_Ref()
        End If
    End Sub

    Private Sub DG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        ' In a single-line If every statement after Then belongs to it. SuppressKeyPress stops the
        ' grid's default Enter move to the next row, so Open_Form reads the row the user is on.
        If e.KeyCode = Keys.Enter And DG.RowCount > 0 Then e.SuppressKeyPress = True : Call Open_Form()
    End Sub

    Private Sub DG_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG.CellDoubleClick
        If DG.RowCount > 0 Then Call Open_Form()
    End Sub
    ''' <summary>
    ''' Reads the selected document's row to set tNoInv, tNumInv (from CodeInv) and T_NumRec, then
    ''' opens the matching editing form, which works from those values.
    ''' </summary>
    Private Sub Open_Form()
        On Error Resume Next
        If DatabaseType = DBType.SqlServer Then
            ' Val turns the hidden Number cell into a number, and an empty cell becomes 0, so the
            ' SQL stays valid.
            GSQLCmd.CommandText = "SELECT * FROM [Stock_F_G] Where [Number] = " & Val(DG.Item(0, DG.CurrentRow.Index).Value)
            GDR = GSQLCmd.ExecuteReader : GDR.Read()
            ' When no row matches, the three values keep what they held before, and the Select
            ' below works on those.
            If GDR.HasRows Then
                tNoInv = GDR!NoInv : tNumInv = GDR!CodeInv : T_NumRec = GDR!Number
            End If
            ' Is_Save(3) is reset in every branch after the reader closes, whether or not a row
            ' was found.
            GDR.Close() : Is_Save(3) = False
        ElseIf DatabaseType = DBType.Access Then
            AccessCmd.CommandText = "SELECT * FROM [Stock_F_G] Where [Number] = " & Val(DG.Item(0, DG.CurrentRow.Index).Value)
            AccessDR = AccessCmd.ExecuteReader : AccessDR.Read()
            If AccessDR.HasRows Then
                tNoInv = AccessDR!NoInv : tNumInv = AccessDR!CodeInv : T_NumRec = AccessDR!Number
            End If
            AccessDR.Close() : Is_Save(3) = False
        ElseIf DatabaseType = DBType.MySQL Then
            MySQLCmd.CommandText = "SELECT * FROM Stock_F_G Where Number = " & Val(DG.Item(0, DG.CurrentRow.Index).Value)
            MyDR = MySQLCmd.ExecuteReader : MyDR.Read()
            If MyDR.HasRows Then
                tNoInv = MyDR!NoInv : tNumInv = MyDR!CodeInv : T_NumRec = MyDR!Number
            End If
            MyDR.Close() : Is_Save(3) = False
        End If
        ' The form is chosen first by CodeInv and then, inside codes 0, 2 and 7, by the NoInv
        ' text. Any other CodeInv, or a NoInv with no matching branch, opens no form.
        Select Case tNumInv
            ' Before each form is shown, its New_Edit slot gets that form's edit permission and
            ' its Is_Save slot is cleared; GSearch(3) is emptied as well.
            Case 0 'مبيعات
                If tNoInv = "مبيعات" Then
                    Dim SNA_11 As New FrmSNA11
                    New_Edit(9) = Users_CheckL(62) : Is_Save(9) = False : GSearch(3) = ""
                    If Users_Check(10) Then SNA_11.Show(Me) Else SNA_11.ShowDialog(Me)

                ElseIf tNoInv = "مر.مبيعات" Then
                    Dim SNA_12 As New FrmSNA12
                    New_Edit(10) = Users_CheckL(62) : Is_Save(10) = False : GSearch(3) = ""
                    If Users_Check(10) Then SNA_12.Show(Me) Else SNA_12.ShowDialog(Me)

                End If

            ' CodeInv 2 is shared by three document types, so the NoInv text picks the form.
            Case 2 'إخراج
                If tNoInv = "إخراج" Then
                    Dim SNA_13 As New FrmSNA13
                    New_Edit(11) = Users_CheckL(72) : Is_Save(11) = False : GSearch(3) = ""
                    If Users_Check(10) Then SNA_13.Show(Me) Else SNA_13.ShowDialog(Me)

                ElseIf tNoInv = "إدخال" Then
                    Dim SNA_14 As New FrmSNA14
                    New_Edit(13) = Users_CheckL(52) : Is_Save(13) = False : GSearch(3) = ""
                    If Users_Check(10) Then SNA_14.Show(Me) Else SNA_14.ShowDialog(Me)

                ElseIf tNoInv = "مر.إخراج" Then
                    Dim SNA_15 As New FrmSNA15
                    New_Edit(19) = Users_EmpChk(32) : Is_Save(19) = False : GSearch(3) = ""
                    If Users_Check(10) Then SNA_15.Show(Me) Else SNA_15.ShowDialog(Me)

                End If

            ' Code 6 opens FrmSNA3 whatever the NoInv text is.
            Case 6 'تصحيح
                Dim SNA_3 As New FrmSNA3
                Is_Save(15) = False : New_Edit(15) = Users_CheckL(82)
                If Users_Check(10) Then SNA_3.Show(Me) Else SNA_3.ShowDialog(Me)

            ' CodeInv 7 rows with NoInv 'مناقلة' open FrmSNA41, and any other CodeInv 7 row opens
            ' FrmSNA42, each with its own Is_Save and New_Edit slot.
            Case 7 'مناقلة
                If tNoInv = "مناقلة" Then
                    Dim SNA_41 As New FrmSNA41
                    Is_Save(16) = False : New_Edit(16) = Users_CheckL(92)
                    If Users_Check(10) Then SNA_41.Show(Me) Else SNA_41.ShowDialog(Me)
                Else
                    Dim SNA_42 As New FrmSNA42
                    Is_Save(20) = False : New_Edit(20) = Users_CheckL(122)
                    If Users_Check(10) Then SNA_42.Show(Me) Else SNA_42.ShowDialog(Me)
                End If
            ' Only New_Edit(18) is set for this code; Users_EmpChk(100) picks between the two
            ' forms.
            Case 8 'نقاط البيع
                New_Edit(18) = Users_CheckL(102)
                If Not Users_EmpChk(100) Then
                    Dim SNA_21 As New FrmSNA21
                    If Users_Check(10) Then SNA_21.Show(Me) Else SNA_21.ShowDialog(Me)
                Else
                    Dim SNA_22 As New FrmSNA22
                    If Users_Check(10) Then SNA_22.Show(Me) Else SNA_22.ShowDialog(Me)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Shift with a left click replaces List1 with what Change_CheckedListBox returns; other clicks
    ''' only pass the event on.
    ''' </summary>
    Private Sub List1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles List1.MouseDown
        ' Passes the event to the form's own OnMouseDown, so the form raises its MouseDown as
        ' well.
        MyBase.OnMouseDown(e)
        If e.Button = Windows.Forms.MouseButtons.Left Then
            If (Control.ModifierKeys And Keys.Shift) <> 0 Then
                List1 = Change_CheckedListBox(List1)
            End If
        End If
    End Sub

End Class
