Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports MySql.Data.MySqlClient

Public Class FrmBAE48
    ''' <summary>
    ''' Records GroupBox1's width before the resize. It is then reused as the width change, which is
    ''' applied to the controls that sit to the right of or stretch with the group box.
    ''' </summary>
    Dim Xi As Integer
    ''' <summary>
    ''' Single table bound to DG. Flex_Ref empties it before every load and the form empties it on
    ''' close. Without the clear, DataTable.Load would append each new result to the previous rows.
    ''' </summary>
    Dim DT As New DataTable
    Private Ok As Boolean
    ''' <summary>
    ''' Stays False while Load fills the lists and combos, so the change handlers that test it skip
    ''' refreshing during setup. Reading_Record also adds an empty-Stock filter whenever it is
    ''' False.
    ''' </summary>
    Private Is_SP As Boolean = False
    ''' <summary>
    ''' Parallel lists filled by Read_Records: index i in each one describes the same grid column.
    ''' Get_Fields depends on this when it zeroes Width_List(i) for a matching Field_List(i).
    ''' </summary>
    Private Width_List As New ListBox, Field_List As New ListBox
    Private Caption1_List As New ListBox, Caption2_List As New ListBox
    ''' <summary>
    ''' SWhere holds the WHERE clause that Reading_Record rebuilds on each refresh. TSFilter holds
    ''' an optional HAVING clause from the filter dialog, appended after GROUP BY.
    ''' </summary>
    Dim TSFilter As String, SWhere As String
    ''' <summary>
    ''' STable is the SELECT column list, and Flex_Ref rewrites it in place. S1 is the filtered,
    ''' grouped query without ORDER BY, so it can also be nested as the derived table for the
    ''' totals. S2 is the ORDER BY part.
    ''' </summary>
    Private STable As String, S1 As String, S2 As String

    ''' <summary>
    ''' Doubles every single quote so text can sit inside a quoted literal, for example O'Neil
    ''' becomes O''Neil. On MySQL it also doubles backslashes, so C:\x becomes C:\\x.
    ''' </summary>
    Private Function Sql_Str(ByVal S As String) As String
        Sql_Str = Replace(S, "'", "''")
        If DatabaseType = DBType.MySQL Then Sql_Str = Replace(Sql_Str, "\", "\\")
    End Function

    ''' <summary>
    ''' Rebuilds SS from scratch, starting from the date range; every later condition is appended
    ''' with And. Under On Error Resume Next, a failing step is skipped and the rest of the clause
    ''' is still built.
    ''' </summary>
    Private Sub Reading_Record(ByRef SS As String)
        On Error Resume Next
        Dim II As Integer, IM As Integer

        ' The date literals are quoted for SQL Server and MySQL but wrapped in # for Access. All
        ' three use the R_Date format and an inclusive Between.
        If DatabaseType = DBType.SqlServer Then
            SS = " Where [Date] Between '" & Format(FDate.Value, R_Date) & "' And " & "'" & Format(TDate.Value, R_Date) & "'"
        ElseIf DatabaseType = DBType.Access Then
            SS = " Where [Date] Between #" & Format(FDate.Value, R_Date) & "# And " & "#" & Format(TDate.Value, R_Date) & "#"
        ElseIf DatabaseType = DBType.MySQL Then
            SS = " Where [Date] Between '" & Format(FDate.Value, R_Date) & "' And " & "'" & Format(TDate.Value, R_Date) & "'"
        End If

        ' Each unchecked entry excludes rows whose NoInvE equals its text; checked entries add
        ' nothing. List2 receives every movement type, and Add_List1 adds the ones whose rights
        ' check fails as unchecked, so those types are always excluded.
        For II = 0 To List1.Items.Count - 1
            If Not List1.GetItemChecked(II) Then SS = SS & " And [NoInvE] <> '" & List1.Items(II) & "'"
        Next

        For IM = 0 To List2.Items.Count - 1
            If Not List2.GetItemChecked(IM) Then SS = SS & " And [NoInvE] <> '" & List2.Items(IM) & "'"
        Next

        ' Every text box is matched as a substring with % on both sides, so an empty box gives
        ' '%%' and filters nothing, except that LIKE drops rows where that column is NULL. CodeInv
        ' <> 4 and the two NoInv values are always excluded.
        SS = SS & _
             " And ([Code] Like '%" & Sql_Str(SCode.Text) & "%' OR [Name] Like '%" & Sql_Str(SCode.Text) & "%')" & _
             " And (CCode Like '%" & Sql_Str(CCode.Text) & "%' OR Customer Like '%" & Sql_Str(CCode.Text) & "%')" & _
             " And SalesMan Like '%" & Sql_Str(SalesMan.Text) & "%'" & _
             " And ([NumInv] Like '%" & Sql_Str(NumInv.Text) & "%' Or [NumOrder] Like '%" & Sql_Str(NumInv.Text) & "%')" & _
             " And G_Name Like '%" & Sql_Str(BName.Text) & "%' And CodeInv <> 4 And NoInv <> 'نموذج صنع' And [NoInv] <> 'تصحيح'"

        ' Rows whose SGroup is '*' never appear in this report.
        SS = SS & " And [SGroup] <> '*'"

        ' Either bound of the code range may be left empty. For example, F_Code "100" with an
        ' empty T_Code gives G_Code >= '100'. The comparison is on text, so '9' sorts after '100'.
        If Trim(F_Code.Text) <> "" And Trim(T_Code.Text) = "" Then
            SS = SS & " And G_Code >= '" & Sql_Str(F_Code.Text) & "'"
        ElseIf Trim(F_Code.Text) = "" And Trim(T_Code.Text) <> "" Then
            SS = SS & " And G_Code <= '" & Sql_Str(T_Code.Text) & "'"
        ElseIf Trim(F_Code.Text) <> "" And Trim(T_Code.Text) <> "" Then
            SS = SS & " And G_Code >= '" & Sql_Str(F_Code.Text) & "' And G_Code <= '" & Sql_Str(T_Code.Text) & "'"
        End If

        ' Only the exact texts "Valid" and "InValid" add a condition, and each accepts two stored
        ' spellings. Any other Pay text, including an empty one, leaves Pay unfiltered.
        If Pay.Text = "Valid" Then
            SS = SS & " And ([Pay] = 'صالحة' Or [Pay] = 'Valid')"
        ElseIf Pay.Text = "InValid" Then
            SS = SS & " And ([Pay] = 'تالفة' Or [Pay] = 'InValid')"
        End If

        ' The SP restriction applies only when Users_Check(34) is false. SQL Server compares SP
        ' with the string 'False', while Access and MySQL use the boolean literal.
        If Not Users_Check(34) And DatabaseType = DBType.SqlServer Then
            SS = SS + " And [SP] = 'False'"
        ElseIf Not Users_Check(34) And DatabaseType <> DBType.SqlServer Then
            SS = SS + " And [SP] = False"
        End If
        ' The combo filters are exact-match and are added only when their text is non-empty.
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

        ' While Is_SP is False, only rows with an empty Stock value are kept.
        If Not Is_SP Then
            SS = SS & " And [Stock] = ''"
        End If

        ' The MySQL conversion runs last, once the whole clause with its bracketed names has been
        ' assembled.
        If DatabaseType = DBType.MySQL Then SS = Replace_MySql(SS)
    End Sub


    ''' <summary>
    ''' Reloads the column definitions for record 133 (the same number P02 and P08 put in T_NumRec),
    ''' then zeroes width entries to hide columns. Flex_Ref later passes Width_List to
    ''' Flex_Size_Caption.
    ''' </summary>
    Private Sub Get_Fields()
        On Error Resume Next
        Dim II As Integer

        Field_List.Items.Clear()
        Width_List.Items.Clear()
        Caption1_List.Items.Clear()
        Caption2_List.Items.Clear()

        Call Read_Records(STable, Field_List, Caption1_List, Caption2_List, Width_List, 133)

        For II = 0 To Field_List.Items.Count - 1
            ' The rights numbers here (17, 18, 0) match those S_Enabled uses for the visibility of
            ' the summary labels, so a hidden column also has its total hidden.
            If Not Users_CheckL(17) And Field_List.Items(II) = "SumIn1" Then Width_List.Items(II) = 0
            If Not Users_CheckL(17) And Field_List.Items(II) = "SumIn2" Then Width_List.Items(II) = 0
            If Not Users_CheckL(17) And Field_List.Items(II) = "SumIn3" Then Width_List.Items(II) = 0
            If Not Users_CheckL(18) And Field_List.Items(II) = "SumOut" Then Width_List.Items(II) = 0
            If Not Users_CheckL(0) And Field_List.Items(II) = "SG_SolRet" Then Width_List.Items(II) = 0
            ' Stock and Pay are hidden when their check boxes are off, in step with Flex_Ref
            ' dropping them from GROUP BY.
            If Not Label8.Checked And Field_List.Items(II) = "Stock" Then Width_List.Items(II) = 0
            If Not Label5.Checked And Field_List.Items(II) = "Pay" Then Width_List.Items(II) = 0
        Next
    End Sub

    ''' <summary>
    ''' Loads the fields first so the columns are known before the first query, then fits the form
    ''' inside FrmMain with a 20-pixel margin. Changing the size raises SizeChanged, which lays out
    ''' the controls.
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
    ''' Works by relative offsets. For example, if GroupBox1 was 900 wide and the form becomes 1240,
    ''' GroupBox1 becomes 1200, Xi is 300, DG widens by 300 and List1 moves 300 to the right.
    ''' Shrinking gives a negative Xi.
    ''' </summary>
    Private Sub FrmBAE48_SizeChanged(sender As Object, e As System.EventArgs) Handles Me.SizeChanged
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
        ' These four combos take F_Code's width. Pay and BName are right-aligned to CCode's right
        ' edge, and their labels sit 95 and 92 pixels to the left. BName uses Pay.Width, which is
        ' equal because both were just set to F_Code.Width.
        SGroup.Width = F_Code.Width
        Pay.Width = F_Code.Width
        Pay.Left = CCode.Right - Pay.Width
        Label5.Left = Pay.Left - 89 - 6

        SStock.Width = F_Code.Width
        BName.Width = F_Code.Width
        BName.Left = CCode.Right - Pay.Width
        Label12.Left = Pay.Left - 89 - 3

        SubTotal.Width = SubTotal.Width + Xi
        ' DG takes the height that remains below the tool strip and group box and above SubTotal,
        ' less a fixed 62-pixel allowance.
        DG.Height = Me.Height - ToolStrip1.Height - GroupBox1.Height - SubTotal.Height - 62

        ' Each of the five summary labels gets a fifth of SubTotal's width, with CInt rounding;
        ' for example, 1003 / 5 = 200.6 becomes 201.
        SumIn1.Width = CInt(SubTotal.Width / 5)
        SumIn2.Width = CInt(SubTotal.Width / 5)
        SumIn3.Width = CInt(SubTotal.Width / 5)
        SumOut.Width = CInt(SubTotal.Width / 5)
        SG_SolRet.Width = CInt(SubTotal.Width / 5)
    End Sub

    ''' <summary>
    ''' Buttons that act on the grid follow rights checks only when rows exist; otherwise all are
    ''' disabled.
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
        ' Because P08 is set after the If, its state depends only on Users_CheckL(0), whatever the
        ' row count.
        P08.Enabled = Users_CheckL(0)
        SumIn1.Visible = Users_CheckL(17)
        SumIn2.Visible = Users_CheckL(17)
        SumIn3.Visible = Users_CheckL(17)
        SumOut.Visible = Users_CheckL(18)
        SG_SolRet.Visible = Users_CheckL(0)
    End Sub

    ''' <summary>
    ''' Main refresh, called by every filter control. It rebuilds SWhere, empties the grid, rewrites
    ''' the column list and grouping for hidden Stock/Pay, runs the query on the active engine, and
    ''' then computes the totals from the same grouped query.
    ''' </summary>
    Private Sub Flex_Ref()
        On Error Resume Next

        Me.Cursor = Cursors.WaitCursor

        Call Reading_Record(SWhere)

        ' The grid is detached and DT emptied so that DT.Load starts from no rows.
        DG.DataBindings.Clear()
        DG.DataMember = ""
        DG.ClearSelection()
        DG.DataSource = Nothing
        DT.Clear()


        ' When Stock is not grouped, it is wrapped in Max so the select list stays valid. The
        ' result is stored back into STable. The " , " spacing keeps the rewritten text from
        ' matching "Stock, " again on later refreshes.
        If Label8.Checked = False Then
            STable = Replace(STable, "Stock, ", "Max(Stock) AS Stock , ")
            STable = Replace(STable, "[Stock], ", "Max([Stock]) AS [Stock] , ")
        End If
        If Label5.Checked = False Then
            STable = Replace(STable, "Pay, ", "Max(Pay) AS Pay , ")
            STable = Replace(STable, "[Pay], ", "Max([Pay]) AS [Pay] , ")
        End If


        ' ORDER BY is kept out of S1 so S1 can be nested as a derived table for the totals.
        ' TSFilter follows GROUP BY because it holds a HAVING clause.
        S1 = "SELECT " & STable & " FROM Stock_F_G" & SWhere & " Group By [Stock], [SGroup], [Pay]" & TSFilter
        S2 = " Order By [SGroup], [Stock]"

        ' Traced with both check boxes off: " Group By [Stock], [SGroup], [Pay]" loses "[Stock],
        ' ", then "[SGroup], [Pay]" becomes "[SGroup]". " Order By [SGroup], [Stock]" becomes "
        ' Order By [SGroup]".
        If Label8.Checked = False Then
            S1 = Replace(S1, "Stock, ", "")
            S1 = Replace(S1, "[Stock], ", "")
            S2 = Replace(S2, ", Stock", "")
            S2 = Replace(S2, ", [Stock]", "")
        End If

        If Label5.Checked = False Then
            S1 = Replace(S1, "Pay, ", "")
            S1 = Replace(S1, "[Pay], ", "")
            S1 = Replace(S1, "[SGroup], [Pay]", "[SGroup]")
        End If

        ' Cleared so that the Err check after loading reports only a failure from this query.
        ' Under Resume Next, execution continues past a failed call.
        Err.Clear()
        If DatabaseType = DBType.SqlServer Then
            GSQLCmd = New SqlCommand(S1 & S2, GSQLConnection)
            GDR = GSQLCmd.ExecuteReader
            DT.Load(GDR)
            DG.DataSource = DT
            GDR.Close()
            If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Critical)
            Call S_Enabled()
        ElseIf DatabaseType = DBType.Access Then
            AccessCmd = New OleDbCommand(S1 & S2, AccessConnection)
            AccessDR = AccessCmd.ExecuteReader
            DT.Load(AccessDR)
            DG.DataSource = DT
            AccessDR.Close()
            If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Critical)
            Call S_Enabled()
        ElseIf DatabaseType = DBType.MySQL Then
            ' S1 is stored in its converted form, so the totals query that nests it also uses
            ' MySQL syntax.
            S1 = Replace_MySql(S1)
            S2 = Replace_MySql(S2)
            MySQLCmd = New MySqlCommand(S1 & S2, MySQLConnection)
            MyDR = MySQLCmd.ExecuteReader
            DT.Load(MyDR)
            DG.DataSource = DT
            MyDR.Close()
            If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Critical)
            Call S_Enabled()
        End If

        ' The labels are reset first, so they show zero when there are no rows or the totals query
        ' fails.
        SumIn1.Text = "Purchases Value : 0"
        SumIn2.Text = "Sales Cost : 0"
        SumOut.Text = "Sales Value : 0"
        SumIn3.Text = "Balance Value : 0"
        SG_SolRet.Text = "Profit Value : 0"

        ' Captions and widths are applied after binding, once DG has generated its columns from
        ' DT.
        Call Flex_Size_Caption(DG, Field_List, Caption2_List, Width_List)

        ' Reuses the command object with new text and sums the five value columns over S1. The
        ' filters, grouping and HAVING are therefore the same as the grid's, and the totals equal
        ' the sum of the shown rows. SQL Server and MySQL need the derived-table alias; the Access
        ' form omits it.
        If DG.RowCount > 0 Then
            If DatabaseType = DBType.SqlServer Then
                GSQLCmd.CommandText = "Select Sum(SumIn1) AS SSumIn1, Sum(SumIn2) AS SSumIn2, Sum(SumIn3) AS SSumIn3, Sum(SumOut) AS SSumOut, Sum(SG_SolRet) AS SSG_SolRet" & _
                                      " From (" & S1 & ") AS STable"
                GDR = GSQLCmd.ExecuteReader
                GDR.Read()
                ' Each sum is rounded to Users_Digits. If a sum comes back NULL, Math.Round fails,
                ' the line is skipped, and that label keeps its zero text.
                SumIn1.Text = "Purchases Value : " & Math.Round(GDR("SSumIn1"), Users_Digits)
                SumIn2.Text = "Sales Cost : " & Math.Round(GDR("SSumIn2"), Users_Digits)
                SumOut.Text = "Sales Value : " & Math.Round(GDR("SSumOut"), Users_Digits)
                SumIn3.Text = "Balance Value : " & Math.Round(GDR("SSumIn3"), Users_Digits)
                SG_SolRet.Text = "Profit Value : " & Math.Round(GDR("SSG_SolRet"), Users_Digits)

                GDR.Close()
            ElseIf DatabaseType = DBType.Access Then
                AccessCmd.CommandText = "Select Sum(SumIn1) AS SSumIn1, Sum(SumIn2) AS SSumIn2, Sum(SumIn3) AS SSumIn3, Sum(SumOut) AS SSumOut, Sum(SG_SolRet) AS SSG_SolRet" & _
                                        " From (" & S1 & ")"
                AccessDR = AccessCmd.ExecuteReader
                AccessDR.Read()
                SumIn1.Text = "Purchases Value : " & Math.Round(AccessDR("SSumIn1"), Users_Digits)
                SumIn2.Text = "Sales Cost : " & Math.Round(AccessDR("SSumIn2"), Users_Digits)
                SumOut.Text = "Sales Value : " & Math.Round(AccessDR("SSumOut"), Users_Digits)
                SumIn3.Text = "Balance Value : " & Math.Round(AccessDR("SSumIn3"), Users_Digits)
                SG_SolRet.Text = "Profit Value : " & Math.Round(AccessDR("SSG_SolRet"), Users_Digits)

                AccessDR.Close()
            ElseIf DatabaseType = DBType.MySQL Then
                MySQLCmd.CommandText = "Select Sum(SumIn1) AS SSumIn1, Sum(SumIn2) AS SSumIn2, Sum(SumIn3) AS SSumIn3, Sum(SumOut) AS SSumOut, Sum(SG_SolRet) AS SSG_SolRet" & _
                                       " From (" & S1 & ") AS STable"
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
    ''' Sets the grid-wide colors (light green rows, white alternating rows) on every
    ''' cell-formatting event.
    ''' </summary>
    Private Sub DG_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        DG.DefaultCellStyle.BackColor = System.Drawing.Color.LightGreen
        DG.AlternatingRowsDefaultCellStyle.BackColor = System.Drawing.Color.White

    End Sub

    ''' <summary>
    ''' List1 gets only the movement types whose rights checks pass, all checked. List2 gets every
    ''' type, checked when allowed and unchecked otherwise; Reading_Record then excludes the
    ''' unchecked ones.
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

        ' Setting the selection raises List1's change event, but Is_SP is still False during Load,
        ' so no refresh runs. When List1 is empty, the error is skipped.
        List1.SelectedIndex = 0
        List2.SelectedIndex = 0
    End Sub

    Private Sub FrmBAE48_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        ElseIf e.KeyCode = Keys.F5 Then
            Call Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' The order matters: Is_SP is False while dates, lists and combos are filled, so their change
    ''' events don't query. Auto_Size then loads the fields and sizes the form, and only after that
    ''' does a single Flex_Ref run.
    ''' </summary>
    Private Sub FrmBAE48_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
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


    Private Sub FrmBAE48_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        DT.Clear()
    End Sub

    Private Sub P01_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P01.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' After the filter dialog confirms, SFilter keeps its characters from the sixth on, behind "
    ''' HAVING ". For example, " And X &gt; 1" would become " HAVING X &gt; 1". SFilter itself is
    ''' overwritten. An empty SFilter clears TSFilter.
    ''' </summary>
    Private Sub P02_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P02.Click
        T_NumRec = 133
        FrmFilterE.ShowDialog(Me)
        If PassGo Then
            If SFilter <> "" Then SFilter = " HAVING " + Mid(SFilter, 6, Len(SFilter))
            TSFilter = SFilter
            Call Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' Header and Footer are set from the current dates and summary labels before printing DG.
    ''' </summary>
    Private Sub P06_Click(sender As Object, e As System.EventArgs) Handles P06.Click
        Header = "Total Groups Movement - From " & FDate.Value & " To " & TDate.Value
        Footer = SumIn1.Text & "    " & SumIn2.Text & "    " & SumOut.Text & "    " & SumIn3.Text & "    " & SG_SolRet.Text
        Call ClassPrinterE.Print_DataGridView(DG)
    End Sub

    ''' <summary>
    ''' Resets the date range from Stock_F, then refreshes.
    ''' </summary>
    Private Sub P07_Click(sender As Object, e As System.EventArgs) Handles P07.Click
        Call Get_Dates(FDate.Value, TDate.Value, "Stock_F")
        Call Flex_Ref()
    End Sub

    ''' <summary>
    ''' After the layout dialog confirms, the fields are reloaded before the refresh so the new
    ''' widths and captions apply.
    ''' </summary>
    Private Sub P08_Click(sender As Object, e As System.EventArgs) Handles P08.Click
        T_NumRec = 133
        FrmFixedE.ShowDialog(Me)

        If PassGo Then
            Call Get_Fields()
            Call Flex_Ref()
        End If
    End Sub

    Private Sub P09_Click(sender As Object, e As System.EventArgs) Handles P09.Click
        ExpExcelE.DG = DG
        ExpExcelE.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' Passes column 1 of the current row as tGroup. FrmBAE45 opens modeless when Users_Check(10)
    ''' passes, otherwise modal.
    ''' </summary>
    Private Sub P11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P11.Click
        On Error Resume Next
        If DG.RowCount > 0 Then
            Dim GG As New FrmBAE45

            DG.Focus()
            tGroup = DG.Item(1, DG.CurrentRow.Index).Value
            If Users_Check(10) Then
                GG.Show(Me)
            Else
                GG.ShowDialog(Me)
            End If
        End If
    End Sub


    ''' <summary>
    ''' Shared by both check boxes. Get_Fields must run before Flex_Ref because the hidden columns
    ''' depend on these boxes.
    ''' </summary>
    Private Sub Label8_CheckedChanged(sender As Object, e As System.EventArgs) Handles Label8.CheckedChanged, Label5.CheckedChanged
        If Not Is_SP Then Exit Sub
        Call Get_Fields()
        Call Flex_Ref()
    End Sub


    Private Sub List1_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
                                            Handles List1.SelectedValueChanged
        If Not Is_SP Then Exit Sub
        Call Flex_Ref()
    End Sub

    ''' <summary>
    ''' Combos refresh on selection change, but only after Load has finished.
    ''' </summary>
    Private Sub SalesMan_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles SalesMan.SelectedIndexChanged, SColor.SelectedIndexChanged, Mensure.SelectedIndexChanged, SGroup.SelectedIndexChanged, SStock.SelectedIndexChanged, Pay.SelectedIndexChanged
        If Not Is_SP Then Exit Sub
        Call Flex_Ref()
    End Sub

    Private Sub SName_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles FDate.KeyDown, TDate.KeyDown, NumInv.KeyDown, SalesMan.KeyDown, BName.KeyDown, SColor.KeyDown, Mensure.KeyDown, SGroup.KeyDown, SStock.KeyDown, Pay.KeyDown
        If e.KeyCode = Keys.Enter Then Call Flex_Ref()
    End Sub

    ''' <summary>
    ''' F4 opens the FrmALE2 lookup seeded with the current text. On OK or Yes, the box takes column
    ''' 2 of the chosen row.
    ''' </summary>
    Private Sub SCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SCode.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.F4 And Users_EmpChk(11) Then
            Dim PP As New FrmALE2
            Dim Result As Integer

            tName = SCode.Text
            tCode = ""
            Result = PP.ShowDialog(Me)
            If Result = Windows.Forms.DialogResult.OK Or Result = Windows.Forms.DialogResult.Yes Then SCode.Text = PP.DG(2, PP.DG.CurrentRow.Index).Value
        ElseIf e.KeyCode = Keys.Enter Then
            Call Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' The F4 lookup is seeded with the current code and group and returns column 1 of the chosen
    ''' row. T_Code below works the same way.
    ''' </summary>
    Private Sub F_Code_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles F_Code.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.F4 And Users_CheckL(11) Then
            Dim PP As New FrmALE6
            Dim Result As Integer

            tCode = F_Code.Text
            tName = ""
            tGroup = SGroup.Text

            Result = PP.ShowDialog(Me)
            If Result = Windows.Forms.DialogResult.OK Or Result = Windows.Forms.DialogResult.Yes Then F_Code.Text = PP.DG(1, PP.DG.CurrentRow.Index).Value

        ElseIf e.KeyCode = Keys.Enter Then
            Call Flex_Ref()
        End If
    End Sub

    Private Sub T_Code_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles T_Code.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.F4 And Users_CheckL(11) Then
            Dim PP As New FrmALE6
            Dim Result As Integer

            tCode = T_Code.Text
            tName = ""
            tGroup = SGroup.Text

            Result = PP.ShowDialog(Me)
            If Result = Windows.Forms.DialogResult.OK Or Result = Windows.Forms.DialogResult.Yes Then T_Code.Text = PP.DG(1, PP.DG.CurrentRow.Index).Value

        ElseIf e.KeyCode = Keys.Enter Then
            Call Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' Suppresses every key's KeyPress in the grid.
    ''' </summary>
    Private Sub DG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        e.SuppressKeyPress = True
    End Sub

    ''' <summary>
    ''' Shift plus a left click passes List1 to Change_CheckedListBox and assigns the result back to
    ''' List1.
    ''' </summary>
    Private Sub List1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles List1.MouseDown
        MyBase.OnMouseDown(e)
        If (e.Button = System.Windows.Forms.MouseButtons.Left) Then
            If (Control.ModifierKeys And Keys.Shift) <> 0 Then
                List1 = Change_CheckedListBox(List1)
            End If
        End If
    End Sub
End Class
