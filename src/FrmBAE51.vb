''' <summary>
''' Profits by item (menu B51): the sales lines of the period (Stock_F_G) summed per item, with
''' the totals of sales, net quantity and profit, as FrmBAE53 lists them per salesman. FrmBAE52
''' (per customer) sums the invoices (Stock_F) with this form's code.
''' </summary>
Public Class FrmBAE51
    ''' <summary>
    ''' DS holds the single "Profits" table that Flex_Ref fills; Total_Of sums its columns. Flex_Ref
    ''' replaces DS with a new DataSet at each refresh, so no rows are kept from the previous query.
    ''' </summary>
    Dim DS As New DataSet
    ''' <summary>
    ''' Flex_Ref returns at once while this is False. Load fills the lists, the salesman box and the
    ''' dates before Get_Fields has built STable, and those changes raise events that call Flex_Ref.
    ''' The flag is set True only when Load is done.
    ''' </summary>
    Dim Is_SP As Boolean = False
    ''' <summary>
    ''' These four lists run in parallel: item i of each gives the field, the two captions and the
    ''' width of grid column i. Item 0 is the hidden placeholder that Get_Fields adds.
    ''' </summary>
    Dim Width_List As New ListBox, Field_List As New ListBox, Caption1_List As New ListBox, Caption2_List As New ListBox
    ''' <summary>
    ''' TSFilter is the HAVING clause from P02, placed after Group By. Reading_Record rebuilds
    ''' SWhere at each refresh. Get_Fields builds STable as the comma-separated list of column
    ''' expressions.
    ''' </summary>
    Dim TSFilter As String = "", SWhere As String = "", STable As String = ""
    ' The grid of the List table, the table summed, its grouping, the title and the second total
    ' (column and caption): FrmBAE52 sets its own.
    Protected NumList As Integer = 135, FTable As String = "Stock_F_G", SGroupBy As String = "[G_Code], [G_Name], [SGroup]"
    Protected FTitle As String = "Items & Profits", T2Field As String = "SQty", T2Text As String = "Net Quantity : "

    ''' <summary>
    ''' Makes text fit inside a single-quoted SQL literal by doubling each quote, so O'Neil becomes
    ''' O''Neil. On MySQL, where a backslash escapes inside strings, backslashes are doubled as
    ''' well.
    ''' </summary>
    Private Function Sql_Text(ByVal S As String) As String
        If DatabaseType = DBType.MySQL Then S = Replace(S, "\", "\\")
        Return Replace(S, "'", "''")
    End Function

    ''' <summary>
    ''' The sales, sales returns, goods out, returns out and cash sales of the period whose kinds are
    ''' left checked, of the account and salesman typed, paid (CheckBox1) or not (CheckBox2).
    ''' </summary>
    Private Sub Reading_Record(ByRef SS As String)
        ' If any step fails, SS keeps the clauses built so far and the query runs with them.
        On Error Resume Next
        ' Access needs dates between # marks; the other database types take them as quoted
        ' strings. Both use the R_Date format, and Between includes both end dates.
        If DatabaseType = DBType.Access Then
            SS = " Where [Date] Between #" & Format(FDate.Value, R_Date) & "# And #" & Format(TDate.Value, R_Date) & "#"
        Else
            SS = " Where [Date] Between '" & Format(FDate.Value, R_Date) & "' And '" & Format(TDate.Value, R_Date) & "'"
        End If
        ' A kind unchecked in either list is left out by its NoInvE text. Add_List1 puts kinds the
        ' user has no right to only in List2, unchecked. For example, without right 71, "Products
        ' Out" rows are always excluded.
        For I As Integer = 0 To List1.Items.Count - 1
            If Not List1.GetItemChecked(I) Then SS = SS & " And [NoInvE] <> '" & List1.Items(I) & "'"
        Next
        For I As Integer = 0 To List2.Items.Count - 1
            If Not List2.GetItemChecked(I) Then SS = SS & " And [NoInvE] <> '" & List2.Items(I) & "'"
        Next
        ' An empty box gives Like '%%', which matches every non-null value. Rows whose Code, Name
        ' or SalesMan is null never match. Only CodeInv 0, 2 and 8 are read.
        SS = SS & " And [Code] Like '%" & Sql_Text(SCode.Text) & "%' And [Name] Like '%" & Sql_Text(SName.Text) & "%'" & _
        " And [SalesMan] Like '%" & Sql_Text(SalesMan.Text) & "%' And ([CodeInv] = 0 Or [CodeInv] = 2 Or [CodeInv] = 8)" & _
        " And [NoInv] <> 'إدخال' And [NumCode] <> 0"
        ' With both boxes checked, the two conditions exclude each other and no row is left. With
        ' neither checked, payment is not tested.
        If CheckBox1.Checked Then SS = SS & " And [SolNet] = [SolPay]"
        If CheckBox2.Checked Then SS = SS & " And [SolNet] <> [SolPay]"
    End Sub

    ''' <summary>
    ''' A hidden first column, then the columns of grid NumList, each computed one by its
    ''' expression (Report_Column).
    ''' </summary>
    Private Sub Get_Fields()
        On Error Resume Next
        Field_List.Items.Clear() : Width_List.Items.Clear() : Caption1_List.Items.Clear() : Caption2_List.Items.Clear()
        ' The placeholder at index 0 lines up with the constant 0 that Flex_Ref selects first. Its
        ' width of 0 hides it.
        Field_List.Items.Add("0") : Width_List.Items.Add("0") : Caption1_List.Items.Add("") : Caption2_List.Items.Add("")
        Read_Records(STable, Field_List, Caption1_List, Caption2_List, Width_List, NumList)
        STable = ""
        ' Starts at 1 to skip the placeholder. Report_Column turns each field into its SQL
        ' expression, and they are joined with commas, so fields A and B give "exprA, exprB".
        For I As Integer = 1 To Field_List.Items.Count - 1
            STable = STable & IIf(I = 1, "", ", ") & Report_Column(NumList, Field_List.Items(I))
            ' Without Users_CheckL(0) the profit column is only hidden by a zero width. It is
            ' still queried, so Total_Of can sum it, and Flex_Ref hides SumRet as well.
            If Not Users_CheckL(0) And Field_List.Items(I) = "SSolRet" Then Width_List.Items(I) = 0
        Next
    End Sub

    Private Sub FrmBAE51_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        On Error Resume Next
        ' As FrmBAE53: the boxes keep to the left edge, the kind lists to the right.
        Dim Xi As Integer = GroupBox1.Width
        ' Xi becomes how much the group box grew. The lists and check boxes shift right by that
        ' amount, and the two text boxes widen by it.
        GroupBox1.Width = Me.Width - 40 : Xi = GroupBox1.Width - Xi : DG.Width = GroupBox1.Width
        List1.Left = List1.Left + Xi : List2.Left = List2.Left + Xi : CheckBox1.Left = CheckBox1.Left + Xi : CheckBox2.Left = CheckBox2.Left + Xi
        SName.Width = SName.Width + Xi : SalesMan.Width = SalesMan.Width + Xi
        ' The grid takes the height left under the tool strip and the group box and above the
        ' totals strip.
        DG.Height = Me.Height - ToolStrip1.Height - GroupBox1.Height - SubTotal.Height - 62
        ' The three total labels share the totals strip equally.
        Maden.Width = SubTotal.Width / 3 : Daen.Width = SubTotal.Width / 3 : SumRet.Width = SubTotal.Width / 3
    End Sub

    Private Sub Flex_Ref()
        On Error Resume Next
        If Not Is_SP Then Exit Sub
        Me.Cursor = Cursors.WaitCursor
        ' SWhere is rebuilt from the controls first, so the query always uses the current dates,
        ' kinds and boxes.
        Reading_Record(SWhere)
        ' The grid is unbound before DS is replaced, so it never shows a table that is being
        ' dropped.
        DG.DataSource = Nothing : DS = New DataSet
        ' The query is "SELECT 0, columns FROM FTable WHERE … GROUP BY SGroupBy HAVING … ORDER BY
        ' SGroupBy". TSFilter has to sit between Group By and Order By because it is a HAVING
        ' clause. For items, the rows are grouped by [G_Code], [G_Name], [SGroup].
        Read_To_DataSet("SELECT 0, " & STable & " FROM " & FTable & SWhere & " Group By " & SGroupBy & TSFilter & " Order By " & SGroupBy, "Profits", DS)
        DG.DataSource = DS.Tables("Profits")
        Flex_Size_Caption(DG, Field_List, Caption2_List, Width_List)
        ' Printing and Excel export need at least one row and right 164. Changing the columns
        ' needs Users_CheckL(0).
        P06.Enabled = DG.RowCount > 0 And Users_CheckL(164) : P09.Enabled = P06.Enabled
        P08.Enabled = Users_CheckL(0) : SumRet.Visible = Users_CheckL(0)
        ' The totals are computed from DS, so they cover exactly the rows of the query, with the
        ' HAVING filter applied.
        Maden.Text = "Sales Total : " & Total_Of("Maden")
        Daen.Text = T2Text & Total_Of(T2Field)
        SumRet.Text = "Profits Total : " & Total_Of("SSolRet")
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>The sum of a column of the shown rows, rounded; 0 when the grid lacks it.</summary>
    Private Function Total_Of(ByVal Column As String) As Double
        On Error Resume Next
        ' If Compute fails, for example because the grid has no such column, On Error Resume Next
        ' skips the line below and this 0 is returned.
        Total_Of = 0
        Total_Of = Math.Round(Val(DS.Tables("Profits").Compute("Sum([" & Column & "])", "").ToString), Users_Digits)
    End Function

    Private Sub DG_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        ' Sets the row colours on every formatting event: light green rows alternating with white
        ' ones.
        DG.DefaultCellStyle.BackColor = Color.LightGreen : DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub

    Private Sub Add_List1()
        On Error Resume Next
        List1.Items.Clear() : List2.Items.Clear()
        ' Each kind the user has the right for starts checked in both lists; each kind without it
        ' goes only into List2, unchecked. The kinds are always in the order Sales, Returned
        ' Sales, Products Out, Returned Out, POS Cash.
        If Users_CheckL(61) Then
            List1.Items.Add("Sales", True) : List1.Items.Add("Returned Sales", True)
            List2.Items.Add("Sales", True) : List2.Items.Add("Returned Sales", True)
        Else
            List2.Items.Add("Sales", False) : List2.Items.Add("Returned Sales", False)
        End If
        If Users_CheckL(71) Then
            List1.Items.Add("Products Out", True) : List2.Items.Add("Products Out", True)
        Else
            List2.Items.Add("Products Out", False)
        End If
        If Users_EmpChk(31) Then
            List1.Items.Add("Returned Out", True) : List2.Items.Add("Returned Out", True)
        Else
            List2.Items.Add("Returned Out", False)
        End If
        If Users_CheckL(101) Then
            List1.Items.Add("POS Cash", True) : List2.Items.Add("POS Cash", True)
        Else
            List2.Items.Add("POS Cash", False)
        End If
        ' This raises List1's change event, which does nothing while Load keeps Is_SP False. If
        ' List1 has no items, the error is skipped by On Error Resume Next.
        List1.SelectedIndex = 0 : List2.SelectedIndex = 0
    End Sub

    Private Sub FrmBAE51_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        ElseIf e.KeyCode = Keys.F5 Then
            Flex_Ref()
        End If
    End Sub

    Private Sub FrmBAE51_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Is_SP stays False until the period, the kind lists, the salesman list and STable are all
        ' ready. Then a single Flex_Ref runs. The size set below raises SizeChanged, which lays
        ' out the controls.
        Is_SP = False : Me.Text = FTitle
        Get_Dates(FDate.Value, TDate.Value, "Stock_F") : Add_List1()
        Read_Text(SalesMan, "Stock_F", "SalesMan") : TSFilter = "" : Get_Fields()
        Me.Top = 20 : Me.Left = 20
        Me.Width = FrmMain.ToolStrip1.Width - 40 : Me.Height = FrmMain.Height - 40
        Is_SP = True : Flex_Ref()
    End Sub

    Private Sub P01_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P01.Click
        Me.Close()
    End Sub

    Private Sub P02_Click(ByVal sender As Object, ByVal e As EventArgs) Handles P02.Click
        ' Mid(SFilter, 6) drops the first five characters and prefixes HAVING. A filter " And
        ' [SSolRet] > 0" becomes " HAVING [SSolRet] > 0". An empty filter clears TSFilter.
        T_NumRec = NumList : FrmFilterE.ShowDialog(Me)
        If PassGo = True Then
            If SFilter <> "" Then SFilter = " HAVING " & Mid(SFilter, 6, Len(SFilter))
            TSFilter = SFilter : Flex_Ref()
        End If
    End Sub

    Private Sub P06_Click(ByVal sender As Object, ByVal e As EventArgs) Handles P06.Click
        ' The footer repeats the three totals so the printout carries them.
        Header = FTitle & " - From " & FDate.Value & " To " & TDate.Value : Footer = Maden.Text & "    " & Daen.Text & "    " & SumRet.Text
        ClassPrinterE.Print_DataGridView(DG)
    End Sub

    Private Sub P07_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P07.Click
        ' Resets the period to the dates Get_Dates takes from Stock_F, then refreshes.
        Get_Dates(FDate.Value, TDate.Value, "Stock_F") : Flex_Ref()
    End Sub

    Private Sub P08_Click(ByVal sender As Object, ByVal e As EventArgs) Handles P08.Click
        T_NumRec = NumList : FrmFixedE.ShowDialog(Me)
        ' Get_Fields must rebuild STable before Flex_Ref, or the query would select the old
        ' columns.
        If PassGo = True Then Get_Fields() : Flex_Ref()
    End Sub

    Private Sub P09_Click(ByVal sender As Object, ByVal e As EventArgs) Handles P09.Click
        ExpExcelE.DG = DG : ExpExcelE.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' One handler refreshes the grid when the kind list selection, the salesman or either paid box
    ''' changes.
    ''' </summary>
    Private Sub List1_SelectedValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles List1.SelectedValueChanged, SalesMan.SelectedIndexChanged, CheckBox1.CheckedChanged, CheckBox2.CheckedChanged
        Flex_Ref()
    End Sub

    Private Sub SName_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles SalesMan.KeyDown, SName.KeyDown, SCode.KeyDown, FDate.KeyDown, TDate.KeyDown
        ' Enter in any criteria box or date picker runs the query.
        If e.KeyCode = Keys.Enter Then Flex_Ref()
    End Sub

    Private Sub List1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles List1.MouseDown
        ' Shift with a left click hands List1 to Change_CheckedListBox and replaces it with the
        ' result.
        If e.Button = MouseButtons.Left AndAlso (Control.ModifierKeys And Keys.Shift) <> 0 Then List1 = Change_CheckedListBox(List1)
    End Sub
End Class
