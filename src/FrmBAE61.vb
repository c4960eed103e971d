Public Class FrmBAE61
    ''' <summary>
    ''' Width change of GroupBox1 in the last resize, used to shift and stretch the controls by the
    ''' same amount.
    ''' </summary>
    Dim Xi As Integer
    Dim DT As New DataTable
    Dim Ok As Boolean = False
    ''' <summary>
    ''' False only during FrmBAE61_Load; the event handlers skip refreshing while it is False, and
    ''' Reading_Record adds the G_NumCode = 0 condition only while it is False.
    ''' </summary>
    Dim Is_SP As Boolean = False

    Dim Width_List As New ListBox                      'قائمة بعرض العواميد
    Dim Field_List As New ListBox                      'قائمة بأسماء عواميد الجدول
    Dim Caption1_List As New ListBox               'قائمة بوصف العواميد عربى
    Dim Caption2_List As New ListBox                'قائمة بوصف العواميد إنجليزى

    ''' <summary>
    ''' Extra condition from the filter dialog (P02), appended right after the HAVING condition in
    ''' Flex_Ref.
    ''' </summary>
    Dim TSFilter As String
    Dim SWhere As String
    ''' <summary>
    ''' Column list used as the SELECT list in Flex_Ref; Flex_Ref rewrites it in place, so the
    ''' rewrites stay until Get_Fields loads the fields again.
    ''' </summary>
    Dim STable As String
    ''' <summary>
    ''' S1 is the grouped query without ORDER BY, so the totals query can use it as a subquery; S2
    ''' holds the ORDER BY.
    ''' </summary>
    Dim S1 As String
    Dim S2 As String

    Dim SParams As New List(Of Object)

    Private Function P_Add(ByVal V As Object) As String
        SParams.Add(V)
        Return "@P" & (SParams.Count - 1)
    End Function

    Private Sub Add_Params(ByVal Cmd As System.Data.Common.DbCommand)
        For K As Integer = 0 To SParams.Count - 1
            Dim Prm As System.Data.Common.DbParameter = Cmd.CreateParameter()
            Prm.ParameterName = "@P" & K
            Prm.Value = SParams(K)
            Cmd.Parameters.Add(Prm)
        Next
    End Sub

    ''' <summary>
    ''' Writes the WHERE clause into SS (SWhere). Dates and list exclusions are written into the SQL
    ''' text, and typed text goes through P_Add. The SQL Server and MySQL branches quote dates with
    ''' apostrophes, while Access uses # delimiters.
    ''' </summary>
    Private Sub Reading_Record(ByRef SS As String)
        On Error Resume Next
        Dim I As Integer, J As Integer

        ' Clearing first restarts the numbering at @P0 on every refresh; without it the
        ' placeholders would not match the names Add_Params creates.
        SParams.Clear()

        If DatabaseType = DBType.SqlServer Then
            SS = " Where [Date] Between '" & Format(FDate.Value, R_Date) & "' And '" & Format(TDate.Value, R_Date) & "'"
        ElseIf DatabaseType = DBType.Access Then
            SS = " Where [Date] Between #" & Format(FDate.Value, R_Date) & "# And #" & Format(TDate.Value, R_Date) & "#"
        ElseIf DatabaseType = DBType.MySQL Then
            SS = " Where [Date] Between '" & Format(FDate.Value, R_Date) & "' And '" & Format(TDate.Value, R_Date) & "'"
        End If

        ' Each unchecked type in List1 or List2 adds an exclusion on NoInvE, so a type shows only
        ' when it is checked in every list that contains it.
        For I = 0 To List1.Items.Count - 1
            If Not List1.GetItemChecked(I) Then SS &= " And [NoInvE] <> '" & List1.Items(I) & "'"
        Next

        For I = 0 To List2.Items.Count - 1
            If Not List2.GetItemChecked(I) Then SS &= " And [NoInvE] <> '" & List2.Items(I) & "'"
        Next

        ' Each text box is wrapped in % on both sides. An empty box gives "%%", which matches
        ' every non-null value, so an empty filter lets rows through. Code/Name, CCode/Customer
        ' and NumInv/NumOrder are each matched against either of two columns.
        SS &= " And ([Code] Like " & P_Add("%" & SCode.Text & "%") & " OR [Name] Like " & P_Add("%" & SCode.Text & "%") & ")" & _
                    " And (CCode Like " & P_Add("%" & CCode.Text & "%") & " OR Customer Like " & P_Add("%" & CCode.Text & "%") & ")" & _
                    " And SalesMan Like " & P_Add("%" & SalesMan.Text & "%") & " And ([NumInv] Like " & P_Add("%" & NumInv.Text & "%") & " Or [NumOrder] Like " & P_Add("%" & NumInv.Text & "%") & ")" & _
                    " And G_Name Like " & P_Add("%" & BName.Text & "%") & " And CodeInv <> 4 And NoInv <> 'نموذج صنع' And [NoInv] <> 'تصحيح'"
        SS &= " And [SGroup] <> '*'"

        ' Code range: only From gives G_Code >= From, only To gives G_Code <= To, and both give an
        ' inclusive range. Blanks are checked after Trim, but the untrimmed text is what gets
        ' passed.
        If Trim(F_Code.Text) <> "" And Trim(T_Code.Text) = "" Then
            SS &= " And G_Code >= " & P_Add(F_Code.Text)
        ElseIf Trim(F_Code.Text) = "" And Trim(T_Code.Text) <> "" Then
            SS &= " And G_Code <= " & P_Add(T_Code.Text)
        ElseIf Trim(F_Code.Text) <> "" And Trim(T_Code.Text) <> "" Then
            SS &= " And G_Code >= " & P_Add(F_Code.Text) & " And G_Code <= " & P_Add(T_Code.Text)
        End If

        ' Pay values are matched in both their Arabic and English spellings.
        If Pay.Text = "Valid" Then
            SS &= " And ([Pay] = 'صالحة' Or [Pay] = 'Valid')"
        ElseIf Pay.Text = "InValid" Then
            SS &= " And ([Pay] = 'تالفة' Or [Pay] = 'InValid')"
        End If

        ' Without permission 34, SP rows are left out. SQL Server compares with the string 'False'
        ' and the other engines with a boolean literal.
        If Not Users_Check(34) And DatabaseType = DBType.SqlServer Then        'عرض الأرصدة خارج المخزن
            SS &= " And [SP] = 'False'"
        ElseIf Not Users_Check(34) And DatabaseType <> DBType.SqlServer Then
            SS &= " And [SP] = False"
        End If

        If SGroup.Text <> "" Then SS &= " And [SGroup] = " & P_Add(SGroup.Text)
        If SColor.Text <> "" Then SS &= " And [Color] = " & P_Add(SColor.Text)
        If Mensure.Text <> "" Then SS &= " And [Mensure] = " & P_Add(Mensure.Text)
        If SStock.Text <> "" Then SS &= " And [Stock] = " & P_Add(SStock.Text)

        ' Is_SP is True for every refresh after Load, so this condition is added only while it is
        ' still False.
        If Not Is_SP Then SS &= " And [G_NumCode] = 0"

        If DatabaseType = DBType.MySQL Then SS = Replace_MySql(SS)
    End Sub

    ''' <summary>
    ''' Reloads the column definitions of report 140 into the four parallel lists, then hides
    ''' columns by setting their width to 0.
    ''' </summary>
    Private Sub Get_Fields()
        On Error Resume Next
        Field_List.Items.Clear()
        Width_List.Items.Clear()
        Caption1_List.Items.Clear()
        Caption2_List.Items.Clear()

        Read_Records(STable, Field_List, Caption1_List, Caption2_List, Width_List, 140)

        ' G_NumCode is appended last with width 0 and empty captions. This keeps the lists aligned
        ' with the ", [G_NumCode]" that Flex_Ref adds at the end of the SELECT, and the grid
        ' handlers read that last, hidden column as the record number.
        Field_List.Items.Add("G_NumCode")
        Width_List.Items.Add("0")
        Caption1_List.Items.Add("")
        Caption2_List.Items.Add("")

        Dim I As Integer
        For I = 0 To Field_List.Items.Count - 1
            ' Value columns are hidden when the user lacks the matching permission. Type is hidden
            ' when Users_Check(11) is False, which matches Flex_Ref folding Type with Max().
            If Not Users_CheckL(17) And Field_List.Items(I) = "SumIn1" Then Width_List.Items(I) = 0
            If Not Users_CheckL(17) And Field_List.Items(I) = "SumIn2" Then Width_List.Items(I) = 0
            If Not Users_CheckL(17) And Field_List.Items(I) = "SumIn3" Then Width_List.Items(I) = 0
            If Not Users_CheckL(18) And Field_List.Items(I) = "SumOut" Then Width_List.Items(I) = 0
            If Not Users_CheckL(0) And Field_List.Items(I) = "SG_SolRet" Then Width_List.Items(I) = 0
            If Not Users_Check(11) And Field_List.Items(I) = "Type" Then Width_List.Items(I) = 0

            ' An unchecked box hides its column here, while Flex_Ref drops the same column from
            ' the grouping.
            If Not Label8.Checked And Field_List.Items(I) = "Stock" Then Width_List.Items(I) = 0
            If Not Label7.Checked And Field_List.Items(I) = "Mensure" Then Width_List.Items(I) = 0
            If Not Label15.Checked And Field_List.Items(I) = "Color" Then Width_List.Items(I) = 0
            If Not Label5.Checked And Field_List.Items(I) = "Pay" Then Width_List.Items(I) = 0
        Next
    End Sub

    ''' <summary>
    ''' Setting Width and Height raises SizeChanged, which lays out the controls for the new size.
    ''' </summary>
    Private Sub Auto_Size()
        On Error Resume Next
        Get_Fields()

        Me.Top = 20 : Me.Left = 20
        Me.Width = FrmMain.ToolStrip1.Width - 40
        Me.Height = FrmMain.Height - 40
    End Sub

    ''' <summary>
    ''' Right-aligned controls move and stretchable ones grow by the change in GroupBox1 width.
    ''' Example: GroupBox1 at 800 with the form at 1000 gives a new width of 960 and Xi = 160, so DG
    ''' widens by 160 and List1 moves 160 to the right.
    ''' </summary>
    Private Sub FrmBAE61_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        On Error Resume Next
        Xi = GroupBox1.Width
        GroupBox1.Width = Me.Width - 40
        Xi = GroupBox1.Width - Xi

        DG.Width = DG.Width + Xi
        List1.Left = List1.Left + Xi
        List2.Left = List2.Left + Xi
        Label14.Left = Label14.Left + Xi
        Text1.Left = Text1.Left + Xi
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
        ' These combos take F_Code's width and line up against CCode's right edge, with their
        ' labels placed a fixed distance to their left.
        SGroup.Width = F_Code.Width
        Pay.Width = F_Code.Width
        Pay.Left = CCode.Right - Pay.Width
        Label5.Left = Pay.Left - 89 - 6

        SStock.Width = F_Code.Width

        BName.Width = F_Code.Width
        BName.Left = CCode.Right - Pay.Width
        Label12.Left = Pay.Left - 89 - 3

        SubTotal.Width = SubTotal.Width + Xi
        ' The grid takes the height left after the toolbar, the filter box and the totals strip,
        ' with a 62-pixel margin.
        DG.Height = Me.Height - ToolStrip1.Height - GroupBox1.Height - SubTotal.Height - 62

        ' The five total labels split the totals strip into equal fifths.
        SumIn1.Width = SubTotal.Width / 5
        SumIn2.Width = SubTotal.Width / 5
        SumIn3.Width = SubTotal.Width / 5
        SumOut.Width = SubTotal.Width / 5
        SG_SolRet.Width = SubTotal.Width / 5
    End Sub

    ''' <summary>
    ''' Buttons that act on a row are enabled only when the grid has rows and the user has the
    ''' permission for them.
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

        ' P08 is set after the branch, so its state depends only on permission 0, whatever the row
        ' count.
        P08.Enabled = Users_CheckL(0)
        SumIn1.Visible = Users_CheckL(17)
        SumIn2.Visible = Users_CheckL(17)
        SumIn3.Visible = Users_CheckL(17)
        SumOut.Visible = Users_CheckL(18)
        SG_SolRet.Visible = Users_CheckL(0)
    End Sub

    ''' <summary>
    ''' Rebuilds the WHERE clause, rewrites the column list for the grouping, runs the query on the
    ''' active engine, sizes the columns, then fills the totals.
    ''' </summary>
    Private Sub Flex_Ref()
        On Error Resume Next
        Me.Cursor = Cursors.WaitCursor

        Reading_Record(SWhere)

        DG.DataBindings.Clear()
        DG.DataMember = ""
        DG.ClearSelection()
        DG.DataSource = Nothing

        DT = New DataTable

        ' A hidden grouping column is wrapped in Max() so it can stay in a grouped SELECT. The
        ' alias is followed by " , " with a space, so the "Type, " removals below do not match it.
        ' A second refresh finds no plain "Type, " left, so nothing is wrapped twice.
        If Not Users_Check(11) Then
            STable = Replace(STable, "Type, ", "Max(Type) AS Type , ", , , CompareMethod.Binary)
            STable = Replace(STable, "[Type], ", "Max([Type]) AS [Type] , ", , , CompareMethod.Binary)
        End If

        If Not Label8.Checked Then
            STable = Replace(STable, "Stock, ", "Max(Stock) AS Stock , ", , , CompareMethod.Binary)
            STable = Replace(STable, "[Stock], ", "Max([Stock]) AS [Stock] , ", , , CompareMethod.Binary)
        End If

        If Not Label7.Checked Then
            STable = Replace(STable, "Mensure, ", "Max(Mensure) AS Mensure , ", , , CompareMethod.Binary)
            STable = Replace(STable, "[Mensure], ", "Max([Mensure]) AS [Mensure] , ", , , CompareMethod.Binary)
        End If

        If Not Label15.Checked Then
            STable = Replace(STable, "Color, ", "Max(Color) AS Color , ", , , CompareMethod.Binary)
            STable = Replace(STable, "[Color], ", "Max([Color]) AS [Color] , ", , , CompareMethod.Binary)
        End If

        If Not Label5.Checked Then
            STable = Replace(STable, "Pay, ", "Max(Pay) AS Pay , ", , , CompareMethod.Binary)
            STable = Replace(STable, "[Pay], ", "Max([Pay]) AS [Pay] , ", , , CompareMethod.Binary)
        End If

        ' Val on empty or non-numeric Text1 gives 0, so the HAVING bound becomes Count([Number])
        ' <= 0. TSFilter is appended after it and so extends the HAVING clause.
        S1 = "SELECT " & STable & ", [G_NumCode] FROM Stock_F_G" & SWhere & _
                             " Group By [Stock], [SGroup], [G_Code], [G_Name], [Color], [Mensure], [Type], [Pay], [G_NumCode] Having Count([Number]) <= " & Val(Text1.Text) & TSFilter
        S2 = " Order By [SGroup], [G_Code], [Stock], [Type]"

        ' Removes a hidden column from the GROUP BY (and from ORDER BY for Type and Stock).
        ' Example: with Label5 unchecked, "[Type], [Pay], [G_NumCode]" becomes "[Type],
        ' [G_NumCode]", while "Max([Pay]) AS [Pay] , " stays in the SELECT list.
        If Not Users_Check(11) Then
            S1 = Replace(S1, "Type, ", "", , , CompareMethod.Binary)
            S1 = Replace(S1, "[Type], ", "", , , CompareMethod.Binary)
            S2 = Replace(S2, ", Type", "", , , CompareMethod.Binary)
            S2 = Replace(S2, ", [Type]", "", , , CompareMethod.Binary)
        End If

        If Not Label8.Checked Then
            S1 = Replace(S1, "Stock, ", "", , , CompareMethod.Binary)
            S1 = Replace(S1, "[Stock], ", "", , , CompareMethod.Binary)
            S2 = Replace(S2, ", Stock", "", , , CompareMethod.Binary)
            S2 = Replace(S2, ", [Stock]", "", , , CompareMethod.Binary)
        End If

        If Not Label7.Checked Then
            S1 = Replace(S1, "Mensure, ", "", , , CompareMethod.Binary)
            S1 = Replace(S1, "[Mensure], ", "", , , CompareMethod.Binary)
        End If

        If Not Label15.Checked Then
            S1 = Replace(S1, "Color, ", "", , , CompareMethod.Binary)
            S1 = Replace(S1, "[Color], ", "", , , CompareMethod.Binary)
        End If

        If Not Label5.Checked Then
            S1 = Replace(S1, "Pay, ", "", , , CompareMethod.Binary)
            S1 = Replace(S1, "[Pay], ", "", , , CompareMethod.Binary)
        End If

        ' Errors are passed over by On Error Resume Next, so Err is cleared here and checked after
        ' the load to show any failure from building or running the query.
        Err.Clear()
        If DatabaseType = DBType.SqlServer Then
            GSQLCmd = New SqlClient.SqlCommand(S1 & S2, GSQLConnection)
            Add_Params(GSQLCmd)
            GDR = GSQLCmd.ExecuteReader
            DT.Load(GDR)
            DG.DataSource = DT
            GDR.Close()

            If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Critical)
            S_Enabled()

        ElseIf DatabaseType = DBType.Access Then
            AccessCmd = New OleDb.OleDbCommand(S1 & S2, AccessConnection)
            Add_Params(AccessCmd)
            AccessDR = AccessCmd.ExecuteReader
            DT.Load(AccessDR)
            DG.DataSource = DT
            AccessDR.Close()

            If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Critical)
            S_Enabled()

        ElseIf DatabaseType = DBType.MySQL Then
            ' For MySQL, S1 goes through Replace_MySql here as well; its WHERE part already went
            ' through it in Reading_Record.
            S1 = Replace_MySql(S1)
            S2 = Replace_MySql(S2)
            MySQLCmd = New MySql.Data.MySqlClient.MySqlCommand(S1 & S2, MySQLConnection)
            Add_Params(MySQLCmd)
            MyDR = MySQLCmd.ExecuteReader
            DT.Load(MyDR)
            DG.DataSource = DT
            MyDR.Close()

            If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Critical)
            S_Enabled()

        End If

        ' Totals are reset first so an empty result or a failed totals query still shows zeros.
        SumIn1.Text = "Purchases Value : 0"
        SumIn2.Text = "Sales Cost : 0"
        SumOut.Text = "Sales Value : 0"
        SumIn3.Text = "Balance Value : 0"
        SG_SolRet.Text = "Profit Value : 0"

        ' Applies captions and widths from the parallel lists; a width of 0 hides the column.
        Flex_Size_Caption(DG, Field_List, Caption2_List, Width_List)

        If DG.RowCount > 0 Then
            If DatabaseType = DBType.SqlServer Then
                ' Reuses the same command, so the @P parameters added earlier are still attached.
                ' S1, without ORDER BY, becomes a derived table; SQL Server and MySQL need the
                ' alias for it, and the Access version omits it.
                GSQLCmd.CommandText = "Select Sum(SumIn1) AS SSumIn1, Sum(SumIn2) AS SSumIn2, Sum(SumIn3) AS SSumIn3, Sum(SumOut) AS SSumOut, Sum(SG_SolRet) AS SSG_SolRet From (" & S1 & ") AS STable"
                GDR = GSQLCmd.ExecuteReader
                GDR.Read()
                ' Each sum is rounded to Users_Digits decimal places before display.
                SumIn1.Text = "Purchases Value : " & Math.Round(GDR("SSumIn1"), Users_Digits)
                SumIn2.Text = "Sales Cost : " & Math.Round(GDR("SSumIn2"), Users_Digits)
                SumOut.Text = "Sales Value : " & Math.Round(GDR("SSumOut"), Users_Digits)
                SumIn3.Text = "Balance Value : " & Math.Round(GDR("SSumIn3"), Users_Digits)
                SG_SolRet.Text = "Profit Value : " & Math.Round(GDR("SSG_SolRet"), Users_Digits)
                GDR.Close()

            ElseIf DatabaseType = DBType.Access Then
                AccessCmd.CommandText = "Select Sum(SumIn1) AS SSumIn1, Sum(SumIn2) AS SSumIn2, Sum(SumIn3) AS SSumIn3, Sum(SumOut) AS SSumOut, Sum(SG_SolRet) AS SSG_SolRet From (" & S1 & ")"
                AccessDR = AccessCmd.ExecuteReader
                AccessDR.Read()
                SumIn1.Text = "Purchases Value : " & Math.Round(AccessDR("SSumIn1"), Users_Digits)
                SumIn2.Text = "Sales Cost : " & Math.Round(AccessDR("SSumIn2"), Users_Digits)
                SumOut.Text = "Sales Value : " & Math.Round(AccessDR("SSumOut"), Users_Digits)
                SumIn3.Text = "Balance Value : " & Math.Round(AccessDR("SSumIn3"), Users_Digits)
                SG_SolRet.Text = "Profit Value : " & Math.Round(AccessDR("SSG_SolRet"), Users_Digits)
                AccessDR.Close()

            ElseIf DatabaseType = DBType.MySQL Then
                MySQLCmd.CommandText = "Select Sum(SumIn1) AS SSumIn1, Sum(SumIn2) AS SSumIn2, Sum(SumIn3) AS SSumIn3, Sum(SumOut) AS SSumOut, Sum(SG_SolRet) AS SSG_SolRet From (" & S1 & ") AS STable"
                MyDR = MySQLCmd.ExecuteReader
                MyDR.Read()
                SumIn1.Text = "Purchases Value : " & Math.Round(MyDR("SSumIn1"), Users_Digits)
                SumIn2.Text = "Sales Cost : " & Math.Round(MyDR("SSumIn2"), Users_Digits)
                SumOut.Text = "Sales Value : " & Math.Round(MyDR("SSumOut"), Users_Digits)
                SumIn3.Text = "Balance Value : " & Math.Round(MyDR("SSumIn3"), Users_Digits)
                SG_SolRet.Text = "Profit Value : " & Math.Round(MyDR("SSG_SolRet"), Users_Digits)
                MyDR.Close()

            End If
        End If
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Runs for every cell that is formatted and sets the row colours for the whole grid each time.
    ''' </summary>
    Private Sub DG_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        DG.DefaultCellStyle.BackColor = Color.Violet
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub

    ''' <summary>
    ''' List1 gets only the transaction types the user may see, all checked. List2 gets every type,
    ''' checked only where permitted, so types without permission stay unchecked there and are
    ''' excluded by Reading_Record.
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
            List2.Items.Add("Collection Of Items", True)
            List2.Items.Add("Dismantling Items", True)

        Else
            List2.Items.Add("Collection Of Items", False)
            List2.Items.Add("Dismantling Items", False)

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

        ' If the user has none of the permissions, List1 is empty and setting SelectedIndex to 0
        ' raises an error, which On Error Resume Next passes over.
        List1.SelectedIndex = 0
        List2.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Escape closes the form and F5 reruns the query.
    ''' </summary>
    Private Sub FrmBAE61_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then Me.Close() : Exit Sub

        If e.KeyCode = Keys.F5 Then Flex_Ref()
    End Sub

    ''' <summary>
    ''' Steps must stay in this order: fill dates, lists and combos while Is_SP is False so their
    ''' change events do nothing, set up the columns and size, then set Is_SP True and run the first
    ''' refresh.
    ''' </summary>
    Private Sub FrmBAE61_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Is_SP = False
        Get_Dates(FDate.Value, TDate.Value, "Stock_F")

        Add_List1()

        Read_Text(SalesMan, "Stock_F", "SalesMan")
        Read_Text(SColor, "Stock_B", "Color")
        Read_Text(Mensure, "Stock_B", "Mensure")

        Read_SGroup(SGroup) : Read_Stock(SStock)

        TSFilter = ""
        Auto_Size()

        Is_SP = True
        Flex_Ref()
    End Sub

    Private Sub FrmBAE61_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        DT.Clear()
    End Sub

    Private Sub P01_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P01.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' T_NumRec tells the filter dialog which report (140) it is for. When it returns PassGo, its
    ''' SFilter becomes the HAVING extension and the grid reloads.
    ''' </summary>
    Private Sub P02_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P02.Click
        T_NumRec = 140
        FrmFilterE.ShowDialog(Me)

        If PassGo Then
            TSFilter = SFilter
            Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' Opens the record in the grid's last, hidden column (G_NumCode) in FrmANE6. The shared flags
    ''' are set before the form is shown, modeless when Users_Check(10) allows it and modal
    ''' otherwise.
    ''' </summary>
    Private Sub P04_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P04.Click
        On Error Resume Next
        If DG.RowCount = 0 Then Exit Sub

        Dim I As New FrmANE6

        New_Edit(3) = P04.Enabled
        GSearch(1) = ""

        DG.Focus()
        Is_Save(3) = False
        T_NumRec = Val(DG.Item(DG.ColumnCount - 1, DG.CurrentRow.Index).Value)

        If Users_Check(10) Then
            I.Show(Me)
        Else
            I.ShowDialog(Me)
        End If
    End Sub

    ''' <summary>
    ''' The header and footer are set through shared values before printing, with the footer taken
    ''' from the current total labels.
    ''' </summary>
    Private Sub P06_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P06.Click
        Header = "Freeze Products - From " & FDate.Value & " To " & TDate.Value
        Footer = SumIn1.Text & "    " & SumIn2.Text & "    " & SumOut.Text & "    " & SumIn3.Text & "    " & SG_SolRet.Text
        ClassPrinterE.Print_DataGridView(DG)
    End Sub

    ''' <summary>
    ''' Resets the date range from Stock_F and reloads.
    ''' </summary>
    Private Sub P07_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P07.Click
        Get_Dates(FDate.Value, TDate.Value, "Stock_F")
        Flex_Ref()
    End Sub

    ''' <summary>
    ''' After the column setup dialog for report 140 confirms with PassGo, the fields are reloaded
    ''' so new widths and captions apply.
    ''' </summary>
    Private Sub P08_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P08.Click
        T_NumRec = 140
        FrmFixedE.ShowDialog(Me)

        If PassGo Then
            Get_Fields()
            Flex_Ref()
        End If
    End Sub

    Private Sub P09_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P09.Click
        ExpExcelE.DG = DG : ExpExcelE.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' Passes the cells at column indexes 2 and 1 of the current row as code and group, so it
    ''' depends on the column order of the field list.
    ''' </summary>
    Private Sub P11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P11.Click
        On Error Resume Next
        If DG.RowCount <= 0 Then Exit Sub

        Dim I As New FrmBAE44
        DG.Focus()
        tColor = "" : tMensure = "" : tCode = DG.Item(2, DG.CurrentRow.Index).Value
        tGroup = DG.Item(1, DG.CurrentRow.Index).Value

        If Users_Check(10) Then
            I.Show(Me)
        Else
            I.ShowDialog(Me)
        End If
    End Sub

    ''' <summary>
    ''' Each of the four checkboxes adds or removes a grouping column. Get_Fields runs first so the
    ''' widths match the new states before the query is rebuilt.
    ''' </summary>
    Private Sub Label8_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label8.CheckedChanged, Label7.CheckedChanged, _
                                                                                             Label15.CheckedChanged, Label5.CheckedChanged
        If Not Is_SP Then Exit Sub
        Get_Fields()
        Flex_Ref()
    End Sub

    ''' <summary>
    ''' Reloads when the selected item changes, not when an item is checked.
    ''' </summary>
    Private Sub List1_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles List1.SelectedValueChanged
        If Not Is_SP Then Exit Sub
        Flex_Ref()
    End Sub

    Private Sub SalesMan_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SalesMan.SelectedIndexChanged, _
                                                    SColor.SelectedIndexChanged, Mensure.SelectedIndexChanged, SGroup.SelectedIndexChanged, SStock.SelectedIndexChanged, Pay.SelectedIndexChanged
        If Not Is_SP Then Exit Sub
        Flex_Ref()
    End Sub

    Private Sub SName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SalesMan.KeyDown, SColor.KeyDown, Mensure.KeyDown, SGroup.KeyDown, SStock.KeyDown, NumInv.KeyDown, BName.KeyDown, FDate.KeyDown, TDate.KeyDown, Text1.KeyDown, Pay.KeyDown
        If e.KeyCode = Keys.Enter Then Flex_Ref()
    End Sub

    ''' <summary>
    ''' F4, with permission, opens a lookup seeded with the typed text; on OK or Yes it copies
    ''' column 2 of the chosen row into SCode. Enter reloads.
    ''' </summary>
    Private Sub SCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SCode.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.F4 And Users_EmpChk(11) Then
            Dim I As New FrmALE2
            tName = SCode.Text : tCode = ""
            Dim J As Integer = I.ShowDialog(Me)
            If J = Windows.Forms.DialogResult.OK Or J = Windows.Forms.DialogResult.Yes Then SCode.Text = I.DG.Item(2, I.DG.CurrentRow.Index).Value

        ElseIf e.KeyCode = Keys.Enter Then
            Flex_Ref()

        End If
    End Sub

    ''' <summary>
    ''' F4 opens the item lookup seeded with the code and the current group; on OK or Yes it takes
    ''' column 1 of the chosen row as the lower bound. T_Code below does the same for the upper
    ''' bound.
    ''' </summary>
    Private Sub F_Code_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles F_Code.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.F4 And Users_CheckL(11) Then
            Dim I As New FrmALE6
            tCode = F_Code.Text : tName = "" : tGroup = SGroup.Text
            Dim J As Integer = I.ShowDialog(Me)
            If J = Windows.Forms.DialogResult.OK Or J = Windows.Forms.DialogResult.Yes Then F_Code.Text = I.DG.Item(1, I.DG.CurrentRow.Index).Value

        ElseIf e.KeyCode = Keys.Enter Then
            Flex_Ref()

        End If
    End Sub

    Private Sub T_Code_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles T_Code.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.F4 And Users_CheckL(11) Then
            Dim I As New FrmALE6
            tCode = T_Code.Text : tName = "" : tGroup = SGroup.Text
            Dim J As Integer = I.ShowDialog(Me)
            If J = Windows.Forms.DialogResult.OK Or J = Windows.Forms.DialogResult.Yes Then T_Code.Text = I.DG.Item(1, I.DG.CurrentRow.Index).Value

        ElseIf e.KeyCode = Keys.Enter Then
            Flex_Ref()

        End If
    End Sub

    ''' <summary>
    ''' Enter opens the current row's record like P04. SuppressKeyPress stops the grid from also
    ''' handling Enter, which would move it to the next row.
    ''' </summary>
    Private Sub DG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        If e.KeyCode = Keys.Enter And DG.RowCount > 0 Then
            Dim I As New FrmANE6
            e.SuppressKeyPress = True

            GSearch(1) = ""
            T_NumRec = Val(DG.Item(DG.ColumnCount - 1, DG.CurrentRow.Index).Value)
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
    ''' Same as P04, but GSearch(1) is cleared on both branches before showing the form.
    ''' </summary>
    Private Sub DG_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG.CellDoubleClick
        If DG.RowCount > 0 Then
            Dim I As New FrmANE6

            T_NumRec = Val(DG.Item(DG.ColumnCount - 1, DG.CurrentRow.Index).Value)
            New_Edit(3) = P04.Enabled
            Is_Save(3) = False

            If Users_Check(10) Then GSearch(1) = "" : I.Show(Me) : Exit Sub
            GSearch(1) = "" : I.ShowDialog(Me)
        End If
    End Sub

    ''' <summary>
    ''' A Shift+left click replaces List1 with what Change_CheckedListBox returns.
    ''' </summary>
    Private Sub List1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles List1.MouseDown
        MyBase.OnMouseDown(e)
        If e.Button = Windows.Forms.MouseButtons.Left Then
            If (Control.ModifierKeys And Keys.Shift) <> 0 Then List1 = Change_CheckedListBox(List1)
        End If
    End Sub
End Class
