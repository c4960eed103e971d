Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient
Imports System.Windows.Forms
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine
''' <summary>
''' Shows a per-salesman summary grid from the Stock_F table for a date range, with three totals
''' underneath. On load the form fills the dates, the two checked lists of document kinds and the
''' salesman box, sizes itself and calls Flex_Ref; after that, most filter controls and keys call
''' Flex_Ref again. Flex_Ref has Reading_Record rebuild the WHERE text in SWhere from the controls,
''' runs a query grouped by SalesMan over the field text in STable plus any HAVING text in TSFilter,
''' binds the result to DG, then sums that same grouping for the totals. Each query is built three
''' ways, chosen by DatabaseType.
''' </summary>
Public Class FrmBAE53
    ''' <summary>
    ''' Holds how much GroupBox1's width changed in the last resize, so the other controls can move
    ''' by the same amount.
    ''' </summary>
    Dim Xi As Integer
    Dim DT As New DataTable
    Dim Ok As Boolean = False
    ''' <summary>
    ''' Stays False during Load so the list and salesman change events do not run Flex_Ref before
    ''' the form is set up.
    ''' </summary>
    Dim Is_SP As Boolean = False
    ''' <summary>
    ''' The four lists run in parallel: the same index in each describes one grid column.
    ''' </summary>
    Dim Width_List As New ListBox
    Dim Field_List As New ListBox
    Dim Caption1_List As New ListBox
    Dim Caption2_List As New ListBox
    ''' <summary>
    ''' TSFilter is either empty or a full " HAVING ..." clause; SWhere is rebuilt by Reading_Record
    ''' on every refresh.
    ''' </summary>
    Dim TSFilter As String, SWhere As String, STable As String
    ''' <summary>
    ''' Builds the WHERE clause into SS from the dates, the two kind lists, the text boxes and the
    ''' check boxes.
    ''' </summary>
    Private Sub Reading_Record(ByRef SS As String)
        On Error Resume Next
        Dim I As Integer, J As Integer
        If DatabaseType = DBType.SqlServer Then
            SS = " Where [Date] Between '" & Format$(FDate.Value, R_Date) & "' And '" & Format$(TDate.Value, R_Date) & "'"
        ElseIf DatabaseType = DBType.Access Then
            ' Access needs # around date literals, where the other two databases take quoted
            ' strings.
            SS = " Where [Date] Between #" & Format$(FDate.Value, R_Date) & "# And #" & Format$(TDate.Value, R_Date) & "#"
        ElseIf DatabaseType = DBType.MySQL Then
            ' Brackets are kept here as for SQL Server, and the whole string goes through
            ' Replace_MySql at the end.
            SS = " Where [Date] Between '" & Format$(FDate.Value, R_Date) & "' And '" & Format$(TDate.Value, R_Date) & "'"
        End If
        ' Each unchecked item adds an exclusion, so unchecking "POS Cash" appends " And [NoInvE]
        ' <> 'POS Cash'". Kinds the user has no right to are put in List2 unchecked, so they are
        ' always excluded.
        For I = 0 To List1.Items.Count - 1
            If Not List1.GetItemChecked(I) Then
                SS = SS & " And [NoInvE] <> '" & List1.Items.Item(I) & "'"
            End If
        Next
        For J = 0 To List2.Items.Count - 1
            If Not List2.GetItemChecked(J) Then
                SS = SS & " And [NoInvE] <> '" & List2.Items.Item(J) & "'"
            End If
        Next
        ' With an empty box the pattern is '%%', which matches any non-null value. Rows are also
        ' limited to CodeInv 0, 2 or 8, a nonzero NumCode and a NoInv different from the fixed
        ' literal.
        SS = SS & " And [Code] Like '%" & Sql_Text(SCode.Text) & "%' And [Name] Like '%" & Sql_Text(SName.Text) & "%'" & _
        " And [SalesMan] Like '%" & Sql_Text(SalesMan.Text) & "%' And ([CodeInv] = 0 Or [CodeInv] = 2 Or [CodeInv] = 8)" & _
        " And [NoInv] <> 'إدخال' And [NumCode] <> 0"
        ' CheckBox1 keeps rows where SolNet equals SolPay and CheckBox2 keeps the rest, so with
        ' both checked no row can pass.
        If CheckBox1.Checked Then SS = SS & " And [SolNet] = [SolPay]"
        If CheckBox2.Checked Then SS = SS & " And [SolNet] <> [SolPay]"
        If DatabaseType = DBType.MySQL Then SS = Replace_MySql(SS)
    End Sub
    ''' <summary>
    ''' Doubles single quotes so typed text stays inside its literal, for example O'Neil becomes
    ''' O''Neil. For MySQL, backslashes are doubled as well. Nothing gives an empty string.
    ''' </summary>
    Private Function Sql_Text(ByVal S As String) As String
        If S Is Nothing Then Return ""
        If DatabaseType = DBType.MySQL Then S = S.Replace("\", "\\")
        Return S.Replace("'", "''")
    End Function
    Private Sub Get_Fields()
        On Error Resume Next
        Field_List.Items.Clear() : Width_List.Items.Clear() : Caption1_List.Items.Clear() : Caption2_List.Items.Clear()
        ' The index 0 entry has width 0 and lines up with the constant 0 that every grid query
        ' selects first.
        Field_List.Items.Add("Sum(0)") : Width_List.Items.Add("0") : Caption1_List.Items.Add("") : Caption2_List.Items.Add("")
        Read_Records(STable, Field_List, Caption1_List, Caption2_List, Width_List, 115)
        For I As Integer = 0 To Field_List.Items.Count - 1
            ' If Users_CheckL(0) is false, the SSolRet column gets width 0. S_Enabled hides the
            ' SumRet label under the same check.
            If Not Users_CheckL(0) And Field_List.Items.Item(I) = "SSolRet" Then Width_List.Items.Item(I) = 0
        Next
    End Sub
    Private Sub Auto_Size()
        On Error Resume Next
        Get_Fields()
        Me.Top = 20 : Me.Left = 20
        ' The form is sized against FrmMain, leaving a 20-pixel margin.
        Me.Width = FrmMain.ToolStrip1.Width - 40 : Me.Height = FrmMain.Height - 40
    End Sub
    Private Sub FrmBAE53_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        On Error Resume Next
        ' Takes the old width, sets the new one and keeps the difference. For example, a change
        ' from 960 to 1160 gives Xi = 200, so DG grows by 200 and the lists and check boxes move
        ' right by 200.
        Xi = GroupBox1.Width
        GroupBox1.Width = Me.Width - 40 : Xi = GroupBox1.Width - Xi
        DG.Width = DG.Width + Xi : List1.Left = List1.Left + Xi : List2.Left = List2.Left + Xi
        CheckBox1.Left = CheckBox1.Left + Xi : CheckBox2.Left = CheckBox2.Left + Xi
        SName.Width = SName.Width + Xi : SalesMan.Width = SalesMan.Width + Xi : SubTotal.Width = SubTotal.Width + Xi
        ' DG takes whatever height is left after the toolbar, the group box, the totals strip and
        ' a fixed 62-pixel margin.
        DG.Height = Me.Height - ToolStrip1.Height - GroupBox1.Height - SubTotal.Height - 62
        Maden.Width = SubTotal.Width / 3 : Daen.Width = SubTotal.Width / 3 : SumRet.Width = SubTotal.Width / 3
    End Sub
    Private Sub S_Enabled()
        On Error Resume Next
        ' P08 is set again after the If from Users_CheckL(0), so the False given it in the Else
        ' branch does not last.
        If DG.RowCount > 0 Then
            P06.Enabled = Users_CheckL(164) : P09.Enabled = Users_CheckL(164) : P10.Enabled = Users_CheckL(164)
        Else
            P08.Enabled = False : P09.Enabled = False : P10.Enabled = False : P06.Enabled = False
        End If
        P08.Enabled = Users_CheckL(0) : SumRet.Visible = Users_CheckL(0)
    End Sub
    Private Sub Flex_Ref()
        On Error GoTo Flex_Ref_Err
        Me.Cursor = Cursors.WaitCursor
        ' SWhere has to be rebuilt before the query text uses it. The grid is unbound and DT
        ' emptied so the new load does not mix with the old rows.
        Reading_Record(SWhere) : DG.DataBindings.Clear() : DG.DataMember = "" : DG.ClearSelection() : DG.DataSource = Nothing : DT.Clear()
        If DatabaseType = DBType.SqlServer Then
            ' With TSFilter set, the text reads like "... Group By [SalesMan] HAVING ... Order By
            ' [SalesMan]", so the filter acts on the grouped values.
            GSQLCmd = New SqlCommand("SELECT 0, " & STable & " FROM Stock_F" & SWhere & " Group By [SalesMan]" & TSFilter & " Order By [SalesMan]", GSQLConnection)
            GDR = GSQLCmd.ExecuteReader() : DT.Load(GDR) : DG.DataSource = DT : GDR.Close() : S_Enabled()
        ElseIf DatabaseType = DBType.Access Then
            AccessCmd = New OleDbCommand("SELECT 0, " & STable & " FROM Stock_F" & SWhere & " Group By [SalesMan]" & TSFilter & " Order By [SalesMan]", AccessConnection)
            AccessDR = AccessCmd.ExecuteReader() : DT.Load(AccessDR) : DG.DataSource = DT : AccessDR.Close() : S_Enabled()
        ElseIf DatabaseType = DBType.MySQL Then
            ' Same query as above, with no brackets around SalesMan.
            MySQLCmd = New MySqlCommand("SELECT 0, " & STable & " FROM Stock_F" & SWhere & " Group By SalesMan" & TSFilter & " Order By SalesMan", MySQLConnection)
            MyDR = MySQLCmd.ExecuteReader() : DT.Load(MyDR) : DG.DataSource = DT : MyDR.Close() : S_Enabled()
        End If
        Flex_Size_Caption(DG, Field_List, Caption2_List, Width_List)
        Maden.Text = "Sales Total : 0" : Daen.Text = "Payments Total : 0" : SumRet.Text = "Profits Total : 0"
        ' With no rows, the labels keep the zero text set just above.
        If DG.RowCount > 0 Then
            If DatabaseType = DBType.SqlServer Then
                ' Reuses the command object once the first reader is closed. The outer select sums
                ' the grouped rows, so the inner field text must yield columns named Maden, Daen
                ' and SSolRet.
                GSQLCmd.CommandText = "Select Sum(Maden) AS SMaden, Sum(Daen) AS SDaen, Sum(SSolRet) AS SumRet From (SELECT " & STable & " FROM Stock_F" & SWhere & " Group By [SalesMan]" & TSFilter & ") AS STable"
                GDR = GSQLCmd.ExecuteReader() : GDR.Read()
                ' Rounded to Users_Digits places. A null sum raises an error, which goes to
                ' Flex_Ref_Err.
                Maden.Text = "Sales Total : " & Math.Round(GDR("SMaden"), Users_Digits)
                Daen.Text = "Payments Total : " & Math.Round(GDR("SDaen"), Users_Digits)
                SumRet.Text = "Profits Total : " & Math.Round(GDR("SumRet"), Users_Digits) : GDR.Close()
            ElseIf DatabaseType = DBType.Access Then
                AccessCmd.CommandText = "Select Sum(Maden) AS SMaden, Sum(Daen) AS SDaen, Sum(SSolRet) AS SumRet From (SELECT " & STable & " FROM Stock_F" & SWhere & " Group By [SalesMan]" & TSFilter & ")"
                AccessDR = AccessCmd.ExecuteReader() : AccessDR.Read()
                Maden.Text = "Sales Total : " & Math.Round(AccessDR("SMaden"), Users_Digits)
                Daen.Text = "Payments Total : " & Math.Round(AccessDR("SDaen"), Users_Digits)
                SumRet.Text = "Profits Total : " & Math.Round(AccessDR("SumRet"), Users_Digits) : AccessDR.Close()
            ElseIf DatabaseType = DBType.MySQL Then
                MySQLCmd.CommandText = "Select Sum(Maden) AS SMaden, Sum(Daen) AS SDaen, Sum(SSolRet) AS SumRet From (SELECT " & STable & " FROM Stock_F" & SWhere & " Group By SalesMan" & TSFilter & ") AS STable"
                MyDR = MySQLCmd.ExecuteReader() : MyDR.Read()
                Maden.Text = "Sales Total : " & Math.Round(MyDR("SMaden"), Users_Digits)
                Daen.Text = "Payments Total : " & Math.Round(MyDR("SDaen"), Users_Digits)
                SumRet.Text = "Profits Total : " & Math.Round(MyDR("SumRet"), Users_Digits) : MyDR.Close()
            End If
        End If
        Me.Cursor = Cursors.Default
        Exit Sub
' Restores the cursor and closes whichever shared reader is still open, so later commands on that
' connection can run, then shows the error text.
Flex_Ref_Err:
        Me.Cursor = Cursors.Default
        If GDR IsNot Nothing AndAlso Not GDR.IsClosed Then GDR.Close()
        If AccessDR IsNot Nothing AndAlso Not AccessDR.IsClosed Then AccessDR.Close()
        If MyDR IsNot Nothing AndAlso Not MyDR.IsClosed Then MyDR.Close()
        MsgBox(Err.Description, MsgBoxStyle.Critical)
    End Sub
    Private Sub DG_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        DG.DefaultCellStyle.BackColor = Color.LightGreen : DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub
    ''' <summary>
    ''' List1 gets only the kinds the user has a right to, all checked. List2 always gets every
    ''' kind, checked only where the right exists. Both sales kinds share right 61, and Returned Out
    ''' is checked with Users_EmpChk(31).
    ''' </summary>
    Private Sub Add_List1()
        On Error Resume Next
        List1.Items.Clear() : List2.Items.Clear()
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
        ' This raises SelectedValueChanged, but Is_SP is still False during Load, so no refresh
        ' follows.
        List1.SelectedIndex = 0 : List2.SelectedIndex = 0
    End Sub
    Private Sub FrmBAE53_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        ElseIf e.KeyCode = Keys.F5 Then
            Flex_Ref()
        End If
    End Sub
    Private Sub FrmBAE53_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Dates, lists and the salesman box must be filled, and the fields loaded by Auto_Size,
        ' before Is_SP allows events to refresh and Flex_Ref runs.
        Is_SP = False : Get_Dates(FDate.Value, TDate.Value, "Stock_F") : Add_List1()
        Read_Text(SalesMan, "Stock_F", "SalesMan") : TSFilter = "" : Auto_Size() : Is_SP = True : Flex_Ref()
    End Sub
    Private Sub FrmBAE53_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        DT.Clear()
    End Sub
    Private Sub P01_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P01.Click
        Me.Close()
    End Sub
    Private Sub P02_Click(ByVal sender As Object, ByVal e As EventArgs) Handles P02.Click
        ' The dialog returns through the shared PassGo and SFilter. Mid from 6 drops the first
        ' five characters, so a filter starting with " And " becomes a HAVING on the rest.
        T_NumRec = 115 : FrmFilterE.ShowDialog(Me)
        If PassGo = True Then
            If SFilter <> "" Then SFilter = " HAVING " & Mid(SFilter, 6, Len(SFilter))
            TSFilter = SFilter : Flex_Ref()
        End If
    End Sub
    Private Sub P06_Click(ByVal sender As Object, ByVal e As EventArgs) Handles P06.Click
        ' Header and Footer are shared values read when printing, and the footer repeats the three
        ' total labels.
        Header = "Salesmen & Profits - From " & FDate.Value & " To " & TDate.Value : Footer = Maden.Text & "    " & Daen.Text & "    " & SumRet.Text
        ClassPrinterE.Print_DataGridView(DG)
    End Sub
    Private Sub P07_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P07.Click
        ' Resets the date range the same way Load does, then refreshes.
        Get_Dates(FDate.Value, TDate.Value, "Stock_F") : Flex_Ref()
    End Sub
    Private Sub P08_Click(ByVal sender As Object, ByVal e As EventArgs) Handles P08.Click
        T_NumRec = 115 : FrmFixedE.ShowDialog(Me)
        ' The column lists are rebuilt before the refresh because the grid layout is taken from
        ' them.
        If PassGo = True Then Get_Fields() : Flex_Ref()
    End Sub
    Private Sub P09_Click(ByVal sender As Object, ByVal e As EventArgs) Handles P09.Click
        ExpExcelE.DG = DG : ExpExcelE.ShowDialog(Me)
    End Sub
    Private Sub List1_SelectedValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles List1.SelectedValueChanged
        If Not Is_SP Then Exit Sub
        Flex_Ref()
    End Sub
    ''' <summary>
    ''' Serves both check boxes and has no Is_SP check, so it refreshes on every change.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CheckBox1.CheckedChanged, CheckBox2.CheckedChanged
        Flex_Ref()
    End Sub
    Private Sub SalesMan_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SalesMan.SelectedIndexChanged
        If Not Is_SP Then Exit Sub
        Flex_Ref()
    End Sub
    ''' <summary>
    ''' Enter in any of these boxes or date pickers reruns the query with the current filters.
    ''' </summary>
    Private Sub SName_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles SalesMan.KeyDown, SName.KeyDown, SCode.KeyDown, FDate.KeyDown, TDate.KeyDown
        If e.KeyCode = Keys.Enter Then Flex_Ref()
    End Sub
    ''' <summary>
    ''' Shift with the left button sends List1 to Change_CheckedListBox and puts the result back
    ''' into List1.
    ''' </summary>
    Private Sub List1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles List1.MouseDown
        MyBase.OnMouseDown(e)
        If e.Button = System.Windows.Forms.MouseButtons.Left AndAlso _
            (Control.ModifierKeys And System.Windows.Forms.Keys.Shift) <> 0 Then List1 = Change_CheckedListBox(List1)
    End Sub
End Class
