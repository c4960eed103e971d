''' <summary>
''' Shows a date-bounded, grouped report of item movements from Stock_F_G in DG, with five summed
''' totals below it. The report is filtered by the text boxes, combo boxes, code range and the
''' checked movement-type lists. Flex_Ref drives every refresh: Reading_Record builds SWhere,
''' Flex_Ref adjusts STable and strips hidden columns from GROUP BY and ORDER BY, then runs the
''' query on SQL Server, Access or MySQL and sums the same query for the totals. Load runs
''' Get_Fields through Auto_Size before the first Flex_Ref. Is_SP keeps change handlers from
''' querying while Load fills the controls.
''' </summary>
Public Class FrmBAA62

    ''' <summary>
    ''' Xi holds the width change of GroupBox1 between SizeChanged calls; DT is replaced by a new
    ''' table on each Flex_Ref and bound to DG.
    ''' </summary>
    Dim Xi As Integer, DT As New DataTable
    ''' <summary>
    ''' Is_SP stays False while Load fills combos and lists, so their change events skip Flex_Ref;
    ''' Load sets it True just before the first refresh.
    ''' </summary>
    Dim Ok As Boolean = False, Is_SP As Boolean = False
    Dim Width_List As New ListBox, Field_List As New ListBox, Caption1_List As New ListBox
    Dim Caption2_List As New ListBox
    ''' <summary>
    ''' SWhere receives the WHERE clause from Reading_Record, STable is the select list, S1 is the
    ''' grouped query without ordering, S2 its ORDER BY, and TSFilter holds the extra condition from
    ''' the filter dialog.
    ''' </summary>
    Dim TSFilter, SWhere, STable As String, S1, S2 As String

    ''' <summary>
    ''' Doubles single quotes so text can sit inside a quoted SQL literal, e.g. O'Neil becomes
    ''' O''Neil; on MySQL backslashes are doubled too, so a\b becomes a\\b. Nothing is returned
    ''' unchanged.
    ''' </summary>
    Private Function Sql_Text(ByVal S As String) As String
        If S Is Nothing Then Return S
        If DatabaseType = DBType.MySQL Then S = S.Replace("\", "\\")
        Return S.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Builds the full WHERE clause into SS, which Flex_Ref passes as SWhere. Conditions are only
    ''' appended after the date test, so their order does not change the result.
    ''' </summary>
    Private Sub Reading_Record(ByRef SS As String)
        On Error Resume Next
        Dim I, J As Integer

        ' Each database needs its own date literal: quoted strings for SQL Server and MySQL, #
        ' delimiters for Access, all formatted with R_Date.
        If DatabaseType = DBType.SqlServer Then
            SS = " Where [Date] Between '" & Format(FDate.Value, R_Date) & "' And '" & Format(TDate.Value, R_Date) & "'"
        ElseIf DatabaseType = DBType.Access Then
            SS = " Where [Date] Between #" & Format(FDate.Value, R_Date) & "# And #" & Format(TDate.Value, R_Date) & "#"
        ElseIf DatabaseType = DBType.MySQL Then
            SS = " Where [Date] Between '" & Format(FDate.Value, R_Date) & "' And '" & Format(TDate.Value, R_Date) & "'"
        End If

        ' Every unchecked entry in List1 or List2 excludes that movement type by NoInv. List2 also
        ' holds the types the user lacks rights to, left unchecked, so those are always excluded.
        For I = 0 To List1.Items.Count - 1
            If Not List1.GetItemChecked(I) Then
                SS = SS + " And [NoInv] <> '" & List1.Items(I) & "'"
            End If
        Next

        For J = 0 To List2.Items.Count - 1
            If Not List2.GetItemChecked(J) Then
                SS = SS + " And [NoInv] <> '" & List2.Items(J) & "'"
            End If
        Next

        ' Each box is matched with Like '%text%', so an empty box matches any non-null value. For
        ' example, SCode "AB" keeps rows whose Code or Name contains AB. CodeInv 4 and the two
        ' fixed NoInv values are always excluded.
        SS = SS + " And ([Code] Like '%" & Sql_Text(SCode.Text) & "%' OR [Name] Like '%" & Sql_Text(SCode.Text) & "%') And (CCode Like '%" & Sql_Text(CCode.Text) & "%' OR Customer Like '%" & Sql_Text(CCode.Text) & "%') And SalesMan Like '%" & Sql_Text(SalesMan.Text) & "%' And ([NumInv] Like '%" & Sql_Text(NumInv.Text) & "%' Or [NumOrder] Like '%" & Sql_Text(NumInv.Text) & "%') And G_Name Like '%" & Sql_Text(BName.Text) & "%' And CodeInv <> 4 And NoInv <> 'نموذج صنع' And [NoInv] <> 'تصحيح'"

        SS = SS + " And [SGroup] <> '*'"

        ' Either bound of the code range may be left empty. The comparison is on strings, so with
        ' F_Code "2" the code "10" is excluded because "10" sorts before "2".
        If Trim(F_Code.Text) <> "" And Trim(T_Code.Text) = "" Then
            SS = SS + " And G_Code >= '" & Sql_Text(F_Code.Text) & "'"
        ElseIf Trim(F_Code.Text) = "" And Trim(T_Code.Text) <> "" Then
            SS = SS + " And G_Code <= '" & Sql_Text(T_Code.Text) & "'"
        ElseIf Trim(F_Code.Text) <> "" And Trim(T_Code.Text) <> "" Then
            SS = SS + " And G_Code >= '" & Sql_Text(F_Code.Text) & "' And G_Code <= '" & Sql_Text(T_Code.Text) & "'"
        End If

        ' Pay is matched against both the Arabic stored value and its English counterpart; any
        ' other Pay text adds no condition.
        If Pay.Text = "صالحة" Then

            SS = SS + " And ([Pay] = 'صالحة' Or [Pay] = 'Valid')"

        ElseIf Pay.Text = "تالفة" Then

            SS = SS + " And ([Pay] = 'تالفة' Or [Pay] = 'InValid')"

        End If

        ' When Users_Check(34) is false, rows with SP set are hidden; SQL Server compares against
        ' the string 'False', the other databases against the boolean literal.
        If Not Users_Check(34) And DatabaseType = DBType.SqlServer Then

            SS = SS + " And [SP] = 'False'"

        ElseIf Not Users_Check(34) And DatabaseType <> DBType.SqlServer Then

            SS = SS + " And [SP] = False"

        End If

        ' These combo filters are exact matches and apply only when the combo is not empty.
        If SGroup.Text <> "" Then
            SS = SS + " And [SGroup] = '" & Sql_Text(SGroup.Text) & "'"
        End If

        If SColor.Text <> "" Then
            SS = SS + " And [Color] = '" & Sql_Text(SColor.Text) & "'"
        End If

        If Mensure.Text <> "" Then
            SS = SS + " And [Mensure] = '" & Sql_Text(Mensure.Text) & "'"
        End If

        If SStock.Text <> "" Then
            SS = SS + " And [Stock] = '" & Sql_Text(SStock.Text) & "'"
        End If

        ' This condition applies only while Is_SP is False; Load sets Is_SP to True before its
        ' first Flex_Ref.
        If Not Is_SP Then
            SS = SS + " And [G_NumCode] = 0"
        End If

        ' On MySQL the finished clause is passed through Replace_MySql; Flex_Ref also passes S1,
        ' which contains this clause, through it again.
        If DatabaseType = DBType.MySQL Then

            SS = Replace_MySql(SS)

        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the four parallel lists through Read_Records, which is given STable, the lists and
    ''' 40, and then hides columns by setting their width to 0.
    ''' </summary>
    Private Sub Get_Fields()
        On Error Resume Next
        Dim I As Integer

        Field_List.Items.Clear()
        Width_List.Items.Clear()
        Caption1_List.Items.Clear()
        Caption2_List.Items.Clear()

        Call Read_Records(STable, Field_List, Caption1_List, Caption2_List, Width_List, 40)

        ' G_NumCode is added as the last, zero-width column, matching the trailing [G_NumCode] in
        ' Flex_Ref's SELECT. P04, DG_KeyDown and DG_CellDoubleClick read the grid's last column
        ' into T_NumRec.
        Field_List.Items.Add("G_NumCode")
        Width_List.Items.Add("0")
        Caption1_List.Items.Add("")
        Caption2_List.Items.Add("")

        ' A column is hidden if the user lacks the matching right, or if its checkbox is cleared;
        ' Flex_Ref folds those same checkbox columns into Max() or drops them from grouping.
        For I = 0 To Field_List.Items.Count - 1

            If Not Users_CheckL(17) And Field_List.Items(I) = "SumIn1" Then Width_List.Items(I) = 0
            If Not Users_CheckL(17) And Field_List.Items(I) = "SumIn2" Then Width_List.Items(I) = 0
            If Not Users_CheckL(17) And Field_List.Items(I) = "SumIn3" Then Width_List.Items(I) = 0
            If Not Users_CheckL(18) And Field_List.Items(I) = "SumOut" Then Width_List.Items(I) = 0
            If Not Users_CheckL(0) And Field_List.Items(I) = "SG_SolRet" Then Width_List.Items(I) = 0
            If Not Users_Check(11) And Field_List.Items(I) = "Type" Then Width_List.Items(I) = 0

            If Not Label8.Checked And Field_List.Items(I) = "Stock" Then Width_List.Items(I) = 0
            If Not Label7.Checked And Field_List.Items(I) = "Mensure" Then Width_List.Items(I) = 0
            If Not Label15.Checked And Field_List.Items(I) = "Color" Then Width_List.Items(I) = 0
            If Not Label5.Checked And Field_List.Items(I) = "Pay" Then Width_List.Items(I) = 0


        Next

    End Sub

    ''' <summary>
    ''' Rebuilds the field lists, then places the form 20 pixels in from the top-left and sizes it
    ''' to FrmMain less 40 in each direction.
    ''' </summary>
    Private Sub Auto_Size()
        On Error Resume Next

        Call Get_Fields()

        Me.Top = 20
        Me.Left = 20
        Me.Width = FrmMain.ToolStrip1.Width - 40
        Me.Height = FrmMain.Height - 40

    End Sub


    ''' <summary>
    ''' Stretches GroupBox1 to the form width less 40 and shifts or widens controls by the change
    ''' Xi. For example, if GroupBox1 was 900 wide and the form becomes 1000, it becomes 960, Xi is
    ''' 60, and each label moves 60 pixels right.
    ''' </summary>
    Private Sub FrmBAA62_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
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
        ' These combos take F_Code's width and sit a fixed offset left of their label, so the
        ' label's position decides where they go.
        SGroup.Width = F_Code.Width
        SGroup.Left = (Label9.Left - 122 - 3)
        Label8.Left = Label8.Left + Xi
        SStock.Width = F_Code.Width
        SStock.Left = (Label8.Left - 122 - 6)

        Pay.Width = F_Code.Width
        Label5.Left = Pay.Left + 122 + 6

        BName.Width = F_Code.Width
        Label12.Left = BName.Left + 122 + 3

        SubTotal.Width = SubTotal.Width + Xi
        ' The grid takes the height left after the tool strip, group box and totals strip, less a
        ' fixed 62.
        DG.Height = Me.Height - ToolStrip1.Height - GroupBox1.Height - SubTotal.Height - 62
        ' The five totals split SubTotal equally; the Double result is rounded into Width, e.g.
        ' 1003 / 5 = 200.6 becomes 201.
        SumIn1.Width = SubTotal.Width / 5
        SumIn2.Width = SubTotal.Width / 5
        SumIn3.Width = SubTotal.Width / 5
        SumOut.Width = SubTotal.Width / 5
        SG_SolRet.Width = SubTotal.Width / 5

    End Sub

    ''' <summary>
    ''' Enables the row-based actions only when the grid has rows and the user holds the matching
    ''' right. It then shows each total label only to users allowed to see that figure.
    ''' </summary>
    Private Sub S_Enabled()

        On Error Resume Next

        If DG.RowCount > 0 Then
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

        ' P08 is set after the If, so its state depends only on Users_CheckL(0), even when the
        ' grid is empty.
        P08.Enabled = Users_CheckL(0)
        SumIn1.Visible = Users_CheckL(17)
        SumIn2.Visible = Users_CheckL(17)
        SumIn3.Visible = Users_CheckL(17)
        SumOut.Visible = Users_CheckL(18)
        SG_SolRet.Visible = Users_CheckL(0)

    End Sub

    ''' <summary>
    ''' Refreshes the report. It builds the WHERE clause, resets the grid binding and rewrites
    ''' STable. It then assembles S1 and S2, loads the rows and finally sums S1 for the totals.
    ''' </summary>
    Private Sub Flex_Ref()
        On Error Resume Next

        Me.Cursor = Cursors.WaitCursor

        Call Reading_Record(SWhere)

        DG.DataBindings.Clear()
        DG.DataMember = ""
        DG.ClearSelection()

        DG.DataSource = Nothing
        DT = New DataTable

        ' A column hidden by a right or a cleared checkbox is wrapped in Max() so it no longer has
        ' to be grouped. The replacement ends in " , " with a space, so a later call does not
        ' match it again, and the removals below do not touch it.
        If Not Users_Check(11) Then
            STable = Replace(STable, "Type, ", "Max(Type) AS Type , ")
            STable = Replace(STable, "[Type], ", "Max([Type]) AS [Type] , ")
        End If

        If Not Label8.Checked Then
            STable = Replace(STable, "Stock, ", "Max(Stock) AS Stock , ")
            STable = Replace(STable, "[Stock], ", "Max([Stock]) AS [Stock] , ")
        End If

        If Not Label7.Checked Then
            STable = Replace(STable, "Mensure, ", "Max(Mensure) AS Mensure , ")
            STable = Replace(STable, "[Mensure], ", "Max([Mensure]) AS [Mensure] , ")
        End If

        If Not Label15.Checked Then
            STable = Replace(STable, "Color, ", "Max(Color) AS Color , ")
            STable = Replace(STable, "[Color], ", "Max([Color]) AS [Color] , ")
        End If

        If Not Label5.Checked Then
            STable = Replace(STable, "Pay, ", "Max(Pay) AS Pay , ")
            STable = Replace(STable, "[Pay], ", "Max([Pay]) AS [Pay] , ")
        End If

        ' Rows are grouped per item. Only groups with more than Val(Text1.Text) records are kept;
        ' an empty Text1 gives 0, so any group with at least one record passes. TSFilter is
        ' appended directly to the Having condition.
        S1 = "SELECT " & STable & ", [G_NumCode] FROM Stock_F_G" & SWhere & " Group By [Stock], [SGroup], [G_Code], [G_Name], [Color], [Mensure], [Type], [Pay], [G_NumCode] Having Count([Number]) > " & Val(Text1.Text) & TSFilter

        S2 = " Order By [SGroup], [G_Code], [Stock], [Type]"

        ' Removes hidden columns from GROUP BY and ORDER BY. For example, with Type hidden,
        ' "[Mensure], [Type], [Pay]" becomes "[Mensure], [Pay]", while "Max([Type]) AS [Type] ,"
        ' survives because of its space before the comma.
        If Not Users_Check(11) Then
            S1 = Replace(S1, "Type, ", "")
            S1 = Replace(S1, "[Type], ", "")
            S2 = Replace(S2, ", Type", "")
            S2 = Replace(S2, ", [Type]", "")
        End If

        If Not Label8.Checked Then
            S1 = Replace(S1, "Stock, ", "")
            S1 = Replace(S1, "[Stock], ", "")
            S2 = Replace(S2, ", Stock", "")
            S2 = Replace(S2, ", [Stock]", "")
        End If

        ' Mensure, Color and Pay do not appear in S2, so only S1 needs their removal.
        If Not Label7.Checked Then
            S1 = Replace(S1, "Mensure, ", "")
            S1 = Replace(S1, "[Mensure], ", "")
        End If

        If Not Label15.Checked Then
            S1 = Replace(S1, "Color, ", "")
            S1 = Replace(S1, "[Color], ", "")
        End If

        If Not Label5.Checked Then
            S1 = Replace(S1, "Pay, ", "")
            S1 = Replace(S1, "[Pay], ", "")
        End If

        ' Under On Error Resume Next, Err must be cleared here so the Err.Number test below
        ' reports only errors from running the query.
        Err.Clear()

        ' Each branch runs S1 + S2 on its own connection, loads the reader into DT, binds it,
        ' closes the reader and then updates the buttons through S_Enabled.
        If DatabaseType = DBType.SqlServer Then

            GSQLCmd = New SqlClient.SqlCommand(S1 + S2, GSQLConnection)
            GDR = GSQLCmd.ExecuteReader
            DT.Load(GDR)
            DG.DataSource = DT
            GDR.Close()
            If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Critical)
            S_Enabled()

        ElseIf DatabaseType = DBType.Access Then

            AccessCmd = New OleDb.OleDbCommand(S1 + S2, AccessConnection)
            AccessDR = AccessCmd.ExecuteReader
            DT.Load(AccessDR)
            DG.DataSource = DT
            AccessDR.Close()
            If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Critical)
            S_Enabled()

        ElseIf DatabaseType = DBType.MySQL Then
            ' The MySQL branch passes both parts through Replace_MySql before building the
            ' command.
            S1 = Replace_MySql(S1)
            S2 = Replace_MySql(S2)
            MySQLCmd = New MySql.Data.MySqlClient.MySqlCommand(S1 + S2, MySQLConnection)

            MyDR = MySQLCmd.ExecuteReader
            DT.Load(MyDR)
            DG.DataSource = DT
            MyDR.Close()
            If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Critical)
            S_Enabled()
        End If

        ' Totals are reset first, so they read 0 when the query returns no rows and the summing
        ' step is skipped.
        SumIn1.Text = "قيمة المشتريات : 0"
        SumIn2.Text = "كلفة المبيعات : 0"
        SumOut.Text = "قيمة المبيعات : 0"
        SumIn3.Text = "قيمة المتبقي : 0"
        SG_SolRet.Text = "قيمة الربح : 0"

        ' Applies captions and widths from the index-aligned lists to DG's columns, so hidden
        ' columns get width 0.
        Call Flex_Size_Caption(DG, Field_List, Caption2_List, Width_List)

        If DG.RowCount > 0 Then

            If DatabaseType = DBType.SqlServer Then

                ' The totals reuse the same command object and connection and wrap S1, without
                ' ORDER BY, as a derived table. SQL Server and MySQL require the alias STable; the
                ' Access form below has none. Each sum is rounded to Users_Digits places.
                GSQLCmd.CommandText = "Select Sum(SumIn1) AS SSumIn1, Sum(SumIn2) AS SSumIn2, Sum(SumIn3) AS SSumIn3, Sum(SumOut) AS SSumOut, Sum(SG_SolRet) AS SSG_SolRet " & _
                    "From (" & S1 & ") AS STable"

                GDR = GSQLCmd.ExecuteReader
                GDR.Read()

                SumIn1.Text = "قيمة المشتريات : " & Math.Round(GDR("SSumIn1"), Users_Digits)
                SumIn2.Text = "كلفة المبيعات : " & Math.Round(GDR("SSumIn2"), Users_Digits)
                SumOut.Text = "قيمة المبيعات : " & Math.Round(GDR("SSumOut"), Users_Digits)
                SumIn3.Text = "قيمة المتبقي : " & Math.Round(GDR("SSumIn3"), Users_Digits)
                SG_SolRet.Text = "قيمة الربح : " & Math.Round(GDR("SSG_SolRet"), Users_Digits)
                GDR.Close()

            ElseIf DatabaseType = DBType.Access Then

                AccessCmd.CommandText = "Select Sum(SumIn1) AS SSumIn1, Sum(SumIn2) AS SSumIn2, Sum(SumIn3) AS SSumIn3, Sum(SumOut) AS SSumOut, Sum(SG_SolRet) AS SSG_SolRet " & _
                    "From (" & S1 & ")"

                AccessDR = AccessCmd.ExecuteReader
                AccessDR.Read()

                SumIn1.Text = "قيمة المشتريات : " & Math.Round(AccessDR("SSumIn1"), Users_Digits)
                SumIn2.Text = "كلفة المبيعات : " & Math.Round(AccessDR("SSumIn2"), Users_Digits)
                SumOut.Text = "قيمة المبيعات : " & Math.Round(AccessDR("SSumOut"), Users_Digits)
                SumIn3.Text = "قيمة المتبقي : " & Math.Round(AccessDR("SSumIn3"), Users_Digits)
                SG_SolRet.Text = "قيمة الربح : " & Math.Round(AccessDR("SSG_SolRet"), Users_Digits)
                AccessDR.Close()

            ElseIf DatabaseType = DBType.MySQL Then

                MySQLCmd.CommandText = "Select Sum(SumIn1) AS SSumIn1, Sum(SumIn2) AS SSumIn2, Sum(SumIn3) AS SSumIn3, Sum(SumOut) AS SSumOut, Sum(SG_SolRet) AS SSG_SolRet " & _
                    "From (" & S1 & ") AS STable"

                MyDR = MySQLCmd.ExecuteReader
                MyDR.Read()

                SumIn1.Text = "قيمة المشتريات : " & Math.Round(MyDR("SSumIn1"), Users_Digits)
                SumIn2.Text = "كلفة المبيعات : " & Math.Round(MyDR("SSumIn2"), Users_Digits)
                SumOut.Text = "قيمة المبيعات : " & Math.Round(MyDR("SSumOut"), Users_Digits)
                SumIn3.Text = "قيمة المتبقي : " & Math.Round(MyDR("SSumIn3"), Users_Digits)
                SG_SolRet.Text = "قيمة الربح : " & Math.Round(MyDR("SSG_SolRet"), Users_Digits)
                MyDR.Close()

            End If

        End If

        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Sets the grid-wide back colors on each formatting event: violet rows alternating with white.
    ''' </summary>
    Private Sub DG_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        DG.DefaultCellStyle.BackColor = Color.Violet
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub

    ''' <summary>
    ''' Fills List1 with only the movement types the user may see, all checked. List2 gets every
    ''' type, checked if allowed and unchecked otherwise. Reading_Record excludes every unchecked
    ''' entry of either list, so disallowed types never appear.
    ''' </summary>
    Private Sub Add_List1()
        On Error Resume Next
        List1.Items.Clear()
        List2.Items.Clear()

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

        ' This entry is governed by Users_EmpChk rather than Users_CheckL.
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
            List2.Items.Add("تجميع", True)
            List2.Items.Add("تفكيك", True)
        Else
            List2.Items.Add("تجميع", False)
            List2.Items.Add("تفكيك", False)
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

        ' Selecting index 0 raises List1's SelectedValueChanged; during Load Is_SP is False, so no
        ' refresh runs.
        List1.SelectedIndex = 0
        List2.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Escape closes the form and F5 reruns the query.
    ''' </summary>
    Private Sub FrmBAA62_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        If e.KeyCode = Keys.Escape Then
            Me.Close()
        ElseIf e.KeyCode = Keys.F5 Then
            Call Flex_Ref()
        End If

    End Sub

    ''' <summary>
    ''' Dates, lists and combos are filled while Is_SP is False so their change events do not query.
    ''' Auto_Size then prepares the fields before Is_SP is set and the first refresh runs.
    ''' </summary>
    Private Sub FrmBAA62_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Is_SP = False
        Call Get_Dates(FDate.Value, TDate.Value, "Stock_F")

        Call Add_List1()

        Call Read_Text(SalesMan, "Stock_F", "SalesMan")
        Call Read_Text(SColor, "Stock_B", "Color")
        Call Read_Text(Mensure, "Stock_B", "Mensure")

        Call Read_SGroup(SGroup)
        Call Read_Stock(SStock)

        TSFilter = ""

        Call Auto_Size()

        Is_SP = True
        Call Flex_Ref()
    End Sub

    ''' <summary>
    ''' Clears the rows of the bound table on close.
    ''' </summary>
    Private Sub FrmBAA62_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        DT.Clear()
    End Sub

    Private Sub P01_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P01.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Sets T_NumRec to 40 before the filter dialog. When PassGo is set afterwards, the dialog's
    ''' SFilter is kept in TSFilter and used by every later refresh.
    ''' </summary>
    Private Sub P02_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P02.Click
        T_NumRec = 40
        FrmFilterA.ShowDialog(Me)

        If PassGo Then
            TSFilter = SFilter
            Call Flex_Ref()
        End If

    End Sub

    ''' <summary>
    ''' Opens FrmANA6 for the current row. The hidden G_NumCode in the last column goes into
    ''' T_NumRec, and the shared flags are set before the form is shown. Users_Check(10) chooses a
    ''' modeless or a modal window.
    ''' </summary>
    Private Sub P04_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P04.Click
        On Error Resume Next

        If DG.RowCount = 0 Then Exit Sub

        Dim I As New FrmANA6

        New_Edit(3) = P04.Enabled
        GSearch(1) = ""
        DG.Focus()
        Is_Save(3) = False
        T_NumRec = Val(DG(DG.ColumnCount - 1, DG.CurrentRow.Index).Value)

        If Users_Check(10) Then
            I.Show(Me)
        Else
            I.ShowDialog(Me)
        End If

    End Sub

    ''' <summary>
    ''' Header and Footer are set before printing so the printout carries the date range and the
    ''' current totals.
    ''' </summary>
    Private Sub P06_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P06.Click

        Header = "المواد الأكثر حركة - خلال الفترة من " & FDate.Value & " ولغاية " & TDate.Value
        Footer = SumIn1.Text & "    " & SumIn2.Text & "    " & SumOut.Text & "    " & SumIn3.Text _
         & "    " & SG_SolRet.Text

        ClassPrinterA.Print_DataGridView(DG)
    End Sub

    ''' <summary>
    ''' Resets the date range through Get_Dates and then refreshes.
    ''' </summary>
    Private Sub P07_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P07.Click
        Call Get_Dates(FDate.Value, TDate.Value, "Stock_F")
        Call Flex_Ref()
    End Sub

    ''' <summary>
    ''' After the column dialog succeeds, the field lists are rebuilt before refreshing so captions
    ''' and widths match the new STable.
    ''' </summary>
    Private Sub P08_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P08.Click
        T_NumRec = 40

        FrmFixedA.ShowDialog(Me)

        If PassGo Then
            Call Get_Fields()
            Call Flex_Ref()
        End If

    End Sub

    ''' <summary>
    ''' Hands the grid to the export dialog.
    ''' </summary>
    Private Sub P09_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P09.Click
        ExpExcelA.DG = DG
        ExpExcelA.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' Passes the current row's values from columns 2 and 1 as tCode and tGroup. This depends on
    ''' STable's column order; hidden columns are wrapped in Max rather than removed, so those
    ''' positions do not shift.
    ''' </summary>
    Private Sub P11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P11.Click
        On Error Resume Next
        If DG.RowCount > 0 Then

            Dim I As New FrmBAA44()

            DG.Focus()
            tColor = ""
            tMensure = ""
            tCode = DG(2, DG.CurrentRow.Index).Value
            tGroup = DG(1, DG.CurrentRow.Index).Value

            If Users_Check(10) Then
                I.Show(Me)
            Else
                I.ShowDialog(Me)
            End If

        End If
    End Sub

    ''' <summary>
    ''' One handler serves all four column checkboxes. The lists are rebuilt first so the hidden
    ''' widths match the grouping Flex_Ref then applies.
    ''' </summary>
    Private Sub Label8_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label15.CheckedChanged, Label5.CheckedChanged, Label7.CheckedChanged, Label8.CheckedChanged
        If Not Is_SP Then Exit Sub

        Call Get_Fields()
        Call Flex_Ref()

    End Sub

    ''' <summary>
    ''' Refreshes when List1's selection changes, unless Is_SP is False.
    ''' </summary>
    Private Sub List1_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles List1.SelectedValueChanged
        If Not Is_SP Then Exit Sub
        Call Flex_Ref()
    End Sub

    ''' <summary>
    ''' One handler refreshes for any of these combos once Load has finished.
    ''' </summary>
    Private Sub SalesMan_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Pay.SelectedIndexChanged, SalesMan.SelectedIndexChanged, SColor.SelectedIndexChanged, Mensure.SelectedIndexChanged, SGroup.SelectedIndexChanged, SStock.SelectedIndexChanged
        If Not Is_SP Then Exit Sub
        Call Flex_Ref()
    End Sub

    ''' <summary>
    ''' Enter in any of these fields reruns the query.
    ''' </summary>
    Private Sub SName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles NumInv.KeyDown, FDate.KeyDown, TDate.KeyDown, SalesMan.KeyDown, Text1.KeyDown, BName.KeyDown, Pay.KeyDown, SColor.KeyDown, Mensure.KeyDown, SGroup.KeyDown, SStock.KeyDown
        If e.KeyCode = Keys.Enter Then
            Call Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' F4 opens the FrmALA2 lookup preset with the typed text in tName, if Users_EmpChk(11) allows
    ''' it. On OK or Yes, column 2 of the chosen row replaces SCode's text.
    ''' </summary>
    Private Sub SCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SCode.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.F4 And Users_EmpChk(11) Then
            Dim I As New FrmALA2
            tName = SCode.Text
            tCode = ""
            Dim S As Integer = I.ShowDialog(Me)
            If S = Windows.Forms.DialogResult.OK Or S = Windows.Forms.DialogResult.Yes Then
                SCode.Text = I.DG(2, I.DG.CurrentRow.Index).Value
            End If
        ElseIf e.KeyCode = Keys.Enter Then
            Call Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' F4 opens the FrmALA6 lookup with the typed code and the current SGroup; on OK or Yes, column
    ''' 1 of the chosen row becomes the lower code bound.
    ''' </summary>
    Private Sub F_Code_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles F_Code.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.F4 And Users_CheckL(11) Then
            Dim I As New FrmALA6
            tCode = F_Code.Text
            tName = ""
            tGroup = SGroup.Text
            Dim S As Integer = I.ShowDialog(Me)
            If S = Windows.Forms.DialogResult.OK Or S = Windows.Forms.DialogResult.Yes Then
                F_Code.Text = I.DG(1, I.DG.CurrentRow.Index).Value
            End If
        ElseIf e.KeyCode = Keys.Enter Then
            Call Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' Same lookup as F_Code_KeyDown, filling the upper code bound instead.
    ''' </summary>
    Private Sub T_Code_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles T_Code.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.F4 And Users_CheckL(11) Then
            Dim I As New FrmALA6
            tCode = T_Code.Text
            tName = ""
            tGroup = SGroup.Text
            Dim S As Integer = I.ShowDialog(Me)
            If S = Windows.Forms.DialogResult.OK Or S = Windows.Forms.DialogResult.Yes Then
                T_Code.Text = I.DG(1, I.DG.CurrentRow.Index).Value
            End If
        ElseIf e.KeyCode = Keys.Enter Then
            Call Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' Suppressing the key stops the grid from moving to the next row on Enter, so CurrentRow is
    ''' still the row the user chose when T_NumRec is read.
    ''' </summary>
    Private Sub DG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        If e.KeyCode = Keys.Enter And DG.RowCount > 0 Then
            Dim I As New FrmANA6

            e.SuppressKeyPress = True
            GSearch(1) = ""

            T_NumRec = Val(DG(DG.ColumnCount - 1, DG.CurrentRow.Index).Value)
            New_Edit(3) = P04.Enabled
            Is_Save(3) = False

            If Users_Check(10) Then
                I.Show(Me)
            Else
                I.ShowDialog(Me)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Double-click opens the same form as P04, keyed by the current row's hidden G_NumCode.
    ''' </summary>
    Private Sub DG_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG.CellDoubleClick
        If DG.RowCount > 0 Then
            Dim I As New FrmANA6

            T_NumRec = Val(DG(DG.ColumnCount - 1, DG.CurrentRow.Index).Value)
            New_Edit(3) = P04.Enabled
            Is_Save(3) = False

            If Users_Check(10) Then

                GSearch(1) = ""
                I.Show(Me)
            Else

                GSearch(1) = ""
                I.ShowDialog(Me)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Raises the form's own MouseDown. A Shift+left click passes List1 to Change_CheckedListBox
    ''' and assigns the result back to List1.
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
