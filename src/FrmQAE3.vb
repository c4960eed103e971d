' Lists cheque entries from ACC_D_E in a grid, filtered by a cheque-date range and text boxes,
' with the cheque count and receivable and payable totals shown underneath. Reading_Record builds
' the WHERE clause into SWhere, and Flex_Ref runs it once for the grid rows and once more inside a
' summing query, in SQL Server, Access or MySQL dialect. Load sets the date pickers to the
' earliest and latest cheque dates before the first refresh, and P07 repeats that reset.
' Get_Fields fills four parallel list boxes that Flex_Size_Caption later uses to set column
' captions and widths.
Imports System.Data.SqlClient

Public Class FrmQAE3

    ''' <summary>
    ''' Width change of GroupBox1 during a resize, which every other anchored control is shifted or
    ''' widened by.
    ''' </summary>
    Private Xi As Integer
    ''' <summary>
    ''' DS only holds the temporary date-range read, DT holds the grid rows, SWhere is the clause
    ''' built by Reading_Record, and STable is the column list placed after NoInv in every SELECT.
    ''' </summary>
    Dim DS As New DataSet, DT As New DataTable, SWhere As String, STable As String
    ''' <summary>
    ''' While False, Reading_Record also requires [Number] = 0; Load sets it True before its first
    ''' refresh.
    ''' </summary>
    Dim Is_SP As Boolean = False

    ''' <summary>
    ''' Entries at the same index describe the same grid column, so the four lists must always be
    ''' filled together.
    ''' </summary>
    Private Width_List As New ListBox, Field_List As New ListBox, Caption1_List As New ListBox, Caption2_List As New ListBox

    ''' <summary>
    ''' Doubles single quotes so text sits inside a quoted literal, e.g. O'Neil becomes O''Neil;
    ''' MySQL also doubles backslashes, so a\b becomes a\\b.
    ''' </summary>
    Private Function Sql_Text(ByVal S As String) As String
        S = Replace(S, "'", "''")
        If DatabaseType = DBType.MySQL Then S = Replace(S, "\", "\\")
        Return S
    End Function

    ''' <summary>
    ''' Writes the clause into the caller's variable through ByRef, which Flex_Ref passes as SWhere.
    ''' </summary>
    Private Sub Reading_Record(ByRef S1 As String)
        On Error Resume Next
        ' CCode holds the cheque date as text, so empty values are excluded before any dialect
        ' tries to convert them to a date.
        S1 = " Where [SNumInv] = ' Cheques' And [Code] = 2 And [CCode] <> ''"
        If DatabaseType = DBType.SqlServer Then
            ' Style 103 reads CCode day first, as dd/mm/yyyy, matching the '%d/%m/%Y' pattern used
            ' for MySQL.
            S1 = S1 & " And convert(date, CCode, 103) >= '" & Format(FDate.Value, R_Date) & "' And convert(date, CCode, 103) <= '" & Format(TDate.Value, R_Date) & "'"
        Else
            If DatabaseType = DBType.Access Then
                S1 = S1 & " And CDate([CCode]) >= #" & Format(FDate.Value, "yyyy-MM-dd") & "# And CDate([CCode]) <= #" & Format(TDate.Value, "yyyy-MM-dd") & "#"
            ElseIf DatabaseType = DBType.MySQL Then
                S1 = S1 & " And STR_TO_DATE(CCode, '%d/%m/%Y') >= '" & Format(FDate.Value, R_Date) & "' And STR_TO_DATE(CCode, '%d/%m/%Y') <= '" & Format(TDate.Value, R_Date) & "'"
            End If
        End If
        ' Each text box becomes a contains match, so an empty box adds '%%' and does not narrow
        ' the result.
        S1 = S1 & " And E_Code Like '%" & Sql_Text(SCode.Text) & "%' And [Name] Like '%" & Sql_Text(SName.Text) & _
        "%' And E_Note Like '%" & Sql_Text(E_Note.Text) & "%' And [Customer] Like '%" & Sql_Text(Customer.Text) & "%'"
        ' Val returns 0 for empty or non-numeric text, so the NCustomer filter is added only for a
        ' nonzero number.
        If Val(NCustomer.Text) <> 0 Then S1 = S1 & " And [NCustomer] = " & Val(NCustomer.Text)
        If Not Is_SP Then S1 = S1 & " And [Number] = 0"
        If DatabaseType = DBType.MySQL Then
            ' Runs last so the finished clause, square brackets included, goes through
            ' Replace_MySql.
            S1 = Replace_MySql(S1)
        End If
    End Sub

    Private Sub Get_Fields()
        On Error Resume Next
        ' NoInv is inserted first because every query selects [NoInv] ahead of STable, keeping
        ' list positions aligned with grid columns; it gets width 0 and empty captions.
        Field_List.Items.Clear() : Width_List.Items.Clear() : Caption1_List.Items.Clear() : Caption2_List.Items.Clear()
        Field_List.Items.Add("NoInv") : Width_List.Items.Add("0") : Caption1_List.Items.Add("") : Caption2_List.Items.Add("")
        ' Appends the remaining columns for the same record number that P08 passes to FrmFixedE.
        Read_Records(STable, Field_List, Caption1_List, Caption2_List, Width_List, 112)
    End Sub

    Private Sub Auto_Size()
        On Error Resume Next
        ' Fields are loaded here so the lists are ready before Load's first Flex_Ref.
        Get_Fields()
        Me.Top = 20
        Me.Left = 20
        Me.Width = FrmMain.ToolStrip1.Width - 40
        Me.Height = FrmMain.Height - 40
    End Sub

    Private Sub FrmQAE3_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.SizeChanged
        On Error Resume Next
        ' Example: GroupBox1 at 800 and the form grown to 1040 makes the box 1000 wide and Xi 200,
        ' so the grid widens by 200 and the right-hand labels move 200 to the right.
        Xi = GroupBox1.Width : GroupBox1.Width = Me.Width - 40 : Xi = GroupBox1.Width - Xi
        DG.Width = DG.Width + Xi : Label2.Left = Label2.Left + Xi : NCustomer.Left = NCustomer.Left + Xi
        Label5.Left = Label5.Left + Xi : Customer.Left = Customer.Left + Xi
        SName.Width = SName.Width + Xi : E_Note.Width = E_Note.Width + Xi
        SubTotal.Width = SubTotal.Width + Xi
        DG.Height = Me.Height - ToolStrip1.Height - GroupBox1.Height - SubTotal.Height - 62
        ' The three summary labels split SubTotal's width evenly, e.g. 900 gives 300 each.
        TQty.Width = SubTotal.Width / 3 : Daen.Width = SubTotal.Width / 3 : Maden.Width = SubTotal.Width / 3
    End Sub

    Private Sub S_Enabled()
        On Error Resume Next
        If DG.RowCount > 0 Then
            ' Print and export need both rows in the grid and the permission checked by
            ' Users_CheckL(42).
            P06.Enabled = Users_CheckL(42) : P09.Enabled = Users_CheckL(42)
        Else
            P06.Enabled = False : P09.Enabled = False
        End If
        P08.Enabled = Users_CheckL(0)
    End Sub

    Private Sub Flex_Ref()
        On Error Resume Next
        Me.Cursor = Cursors.WaitCursor
        Reading_Record(SWhere)
        ' Detaches the grid before DT is cleared, then re-binds after the new load.
        DG.DataBindings.Clear() : DG.DataMember = "" : DG.ClearSelection() : DG.DataSource = Nothing : DT.Clear()
        ' Clears any earlier error so the message after the query reports only a failure of that
        ' query.
        Err.Clear()
        If DatabaseType = DBType.SqlServer Then
            ' The GROUP BY lists every selected column, collapsing identical rows into one line
            ' per cheque.
            GSQLCmd = New SqlCommand("SELECT [NoInv], " & STable & " FROM ACC_D_E" & SWhere & _
             " Group By [NoInv], [Customer], [Ccode], [Ncustomer], [E_Code], [Name], [E_Note], [Money], [Rmoney], [SolM], [Date], [SsendE] Order By convert(date, CCode, 103), [Customer]", GSQLConnection)
            GDR = GSQLCmd.ExecuteReader()
            DT.Load(GDR) : DG.DataSource = DT
            GDR.Close()
            If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Critical, STitle)
            S_Enabled()
        Else
            If DatabaseType = DBType.Access Then
                AccessCmd = New OleDb.OleDbCommand("SELECT [NoInv], " & STable & " FROM ACC_D_E" & SWhere & _
                " Group By [NoInv], [Customer], [Ccode], [Ncustomer], [E_Code], [Name], [E_Note], [Money], [Rmoney], [SolM], [Date], [SsendE] Order By CDate([CCode]), [Customer]", AccessConnection)
                AccessDR = AccessCmd.ExecuteReader()
                DT.Load(AccessDR) : DG.DataSource = DT
                AccessDR.Close()
                If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Critical, STitle)
                S_Enabled()
            Else
                If DatabaseType = DBType.MySQL Then
                    MySQLCmd = New MySql.Data.MySqlClient.MySqlCommand("SELECT NoInv, " & STable & " FROM ACC_D_E" & SWhere & _
                    " Group By NoInv, Customer, Ccode, Ncustomer, E_Code, Name, E_Note, Money, Rmoney, SolM, Date, SsendE Order By STR_TO_DATE(CCode, '%d/%m/%Y'), Customer", MySQLConnection)
                    MyDR = MySQLCmd.ExecuteReader()
                    DT.Load(MyDR) : DG.DataSource = DT
                    MyDR.Close()
                    If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Critical, STitle)
                    S_Enabled()
                End If
            End If
        End If
        ' Runs after binding so captions and widths apply to the freshly created columns.
        Flex_Size_Caption(DG, Field_List, Caption2_List, Width_List)
        If DG.RowCount > 0 Then
            ' Counts the rows the grid shows, which are the grouped rows.
            TQty.Text = "Cheques Total : " & DG.Rows.Count
            If DatabaseType = DBType.SqlServer Then
                ' Reuses the command object created by the grid query, replacing only its text and
                ' wrapping the same grouped select as a subquery so both totals cover exactly the
                ' listed rows.
                If Users_Check(33) Then
                    ' Users_Check(33) picks multiplying or dividing by SolM: NCustomer 100 with
                    ' SolM 2 adds 200 in this branch and 50 in the other; rows with the first
                    ' literal sum into SMaden and rows with the second into SDaen.
                    GSQLCmd.CommandText = "Select Sum(CASE WHEN [NoInv] = 'إيصال قبض' THEN [NCustomer] * [SolM] ELSE 0 END) AS SMaden, Sum(CASE WHEN [NoInv] = 'إيصال دفع' THEN [NCustomer] * [SolM] ELSE 0 END) AS SDaen From (SELECT [NoInv], " & STable & " FROM ACC_D_E" & SWhere & _
                    " Group By [NoInv], [Customer], [Ccode], [Ncustomer], [E_Code], [Name], [E_Note], [Money], [Rmoney], [SolM], [Date], [SsendE]) AS AA"
                Else
                    GSQLCmd.CommandText = "Select Sum(CASE WHEN [NoInv] = 'إيصال قبض' THEN [NCustomer] / [SolM] ELSE 0 END) AS SMaden, Sum(CASE WHEN [NoInv] = 'إيصال دفع' THEN [NCustomer] / [SolM] ELSE 0 END) AS SDaen From (SELECT [NoInv], " & STable & " FROM ACC_D_E" & SWhere & _
                    " Group By [NoInv], [Customer], [Ccode], [Ncustomer], [E_Code], [Name], [E_Note], [Money], [Rmoney], [SolM], [Date], [SsendE]) AS AA"
                End If
                GDR = GSQLCmd.ExecuteReader() : GDR.Read()
                ' The single result row is rounded to Users_Digits decimals for display.
                Maden.Text = "Receivable Total : " & Math.Round(GDR("SMaden"), Users_Digits)
                Daen.Text = "Payable Total : " & Math.Round(GDR("SDaen"), Users_Digits)
                GDR.Close()
            Else
                If DatabaseType = DBType.Access Then
                    If Users_Check(33) Then
                        AccessCmd.CommandText = "Select Sum(IIF([NoInv] = 'إيصال قبض', [NCustomer] * [SolM], 0)) AS SMaden, Sum(IIF([NoInv] = 'إيصال دفع', [NCustomer] * [SolM], 0)) AS SDaen From (SELECT [NoInv], " & STable & " FROM ACC_D_E" & SWhere & _
                        " Group By [NoInv], [Customer], [Ccode], [Ncustomer], [E_Code], [Name], [E_Note], [Money], [Rmoney], [SolM], [Date], [SsendE])"
                    Else
                        AccessCmd.CommandText = "Select Sum(IIF([NoInv] = 'إيصال قبض', [NCustomer] / [SolM], 0)) AS SMaden, Sum(IIF([NoInv] = 'إيصال دفع', [NCustomer] / [SolM], 0)) AS SDaen From (SELECT [NoInv], " & STable & " FROM ACC_D_E" & SWhere & _
                        " Group By [NoInv], [Customer], [Ccode], [Ncustomer], [E_Code], [Name], [E_Note], [Money], [Rmoney], [SolM], [Date], [SsendE])"
                    End If
                    AccessDR = AccessCmd.ExecuteReader() : AccessDR.Read()
                    Maden.Text = "Receivable Total : " & Math.Round(AccessDR("SMaden"), Users_Digits)
                    Daen.Text = "Payable Total : " & Math.Round(AccessDR("SDaen"), Users_Digits)
                    AccessDR.Close()
                Else
                    If DatabaseType = DBType.MySQL Then
                        If Users_Check(33) Then
                            MySQLCmd.CommandText = "Select Sum(CASE WHEN NoInv = 'إيصال قبض' THEN NCustomer * SolM ELSE 0 END) AS SMaden, Sum(CASE WHEN NoInv = 'إيصال دفع' THEN NCustomer * SolM ELSE 0 END) AS SDaen From (SELECT NoInv, " & STable & " FROM ACC_D_E" & SWhere & _
                            " Group By NoInv, Customer, Ccode, Ncustomer, E_Code, Name, E_Note, Money, Rmoney, SolM, Date, SsendE) AS AA"
                        Else
                            MySQLCmd.CommandText = "Select Sum(CASE WHEN NoInv = 'إيصال قبض' THEN NCustomer / SolM ELSE 0 END) AS SMaden, Sum(CASE WHEN NoInv = 'إيصال دفع' THEN NCustomer / SolM ELSE 0 END) AS SDaen From (SELECT NoInv, " & STable & " FROM ACC_D_E" & SWhere & _
                            " Group By NoInv, Customer, Ccode, Ncustomer, E_Code, Name, E_Note, Money, Rmoney, SolM, Date, SsendE) AS AA"
                        End If
                        MyDR = MySQLCmd.ExecuteReader() : MyDR.Read()
                        Maden.Text = "Receivable Total : " & Math.Round(MyDR("SMaden"), Users_Digits)
                        Daen.Text = "Payable Total : " & Math.Round(MyDR("SDaen"), Users_Digits)
                        MyDR.Close()
                    End If
                End If
            End If
        Else
            ' An empty result skips the summing query and shows zeros.
            TQty.Text = "Cheques Total : 0" : Maden.Text = "Receivable Total : 0" : Daen.Text = "Payable Total : 0"
        End If
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub DG_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        ' Setting both styles gives alternating cyan and white rows; it runs on every cell
        ' formatting event.
        DG.DefaultCellStyle.BackColor = Color.Cyan
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub

    Private Sub FrmQAE3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        ElseIf e.KeyCode = Keys.F5 Then
            ' F5 repeats the query with the current filters; Escape closes the form.
            Flex_Ref()
        End If
    End Sub

    Private Sub FrmQAE3_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next
        ' Is_SP is reset here and set True just before the first refresh.
        Is_SP = False : Auto_Size()
        If DatabaseType = DBType.SqlServer Then
            Read_To_DataSet("SELECT convert(date, CCode, 103) AS SDate FROM ACC_E Where SNumInv = ' Cheques' And CCode <> ''" & _
            " Order By convert(date, CCode, 103)", "ACC_E", DS)
        Else
            If DatabaseType = DBType.Access Then
                Read_To_DataSet("SELECT CDate([CCode]) AS SDate FROM ACC_E Where SNumInv = ' Cheques' And CCode <> ''" & _
                " Order By CDate([CCode])", "ACC_E", DS)
            Else
                If DatabaseType = DBType.MySQL Then
                    Read_To_DataSet("SELECT STR_TO_DATE(CCode, '%d/%m/%Y') AS SDate FROM ACC_E Where SNumInv = ' Cheques' And CCode <> ''" & _
                    " Order By STR_TO_DATE(CCode, '%d/%m/%Y')", "ACC_E", DS)
                End If
            End If
        End If
        ' The dates come out sorted, so the first row gives the earliest cheque date and the last
        ' row the latest; with no cheques both pickers fall back to today.
        If DS.Tables("ACC_E").Rows.Count > 0 Then
            FDate.Value = DS.Tables("ACC_E").Rows(0)("SDate").ToString()
            TDate.Value = DS.Tables("ACC_E").Rows(DS.Tables("ACC_E").Rows.Count - 1)("SDate").ToString()
        Else
            FDate.Value = Now.Date : TDate.Value = Now.Date
        End If
        ' Clearing DS keeps this read's rows from mixing with the next date read in P07.
        DS.Clear() : Is_SP = True : Flex_Ref()
    End Sub

    Private Sub FrmQAE3_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        DT.Clear()
    End Sub

    Private Sub P01_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P01.Click
        Me.Close()
    End Sub

    Private Sub P06_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P06.Click
        ' Header and Footer are set before printing, and the footer repeats the three summary
        ' labels.
        Header = "* Cheques List *" : Footer = TQty.Text & "    " & Maden.Text & "    " & Daen.Text
        ClassPrinterE.Print_DataGridView(DG)
    End Sub

    ''' <summary>
    ''' Resets the date range to span every cheque, as Load does, and refreshes with the other
    ''' filters unchanged.
    ''' </summary>
    Private Sub P07_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P07.Click
        On Error Resume Next
        If DatabaseType = DBType.SqlServer Then
            Read_To_DataSet("SELECT convert(date, CCode, 103) AS SDate FROM ACC_E Where SNumInv = ' Cheques' And CCode <> ''" & _
            " Order By convert(date, CCode, 103)", "ACC_E", DS)
        Else
            If DatabaseType = DBType.Access Then
                Read_To_DataSet("SELECT CDate([CCode]) AS SDate FROM ACC_E Where SNumInv = ' Cheques' And CCode <> ''" & _
                " Order By CDate([CCode])", "ACC_E", DS)
            Else
                If DatabaseType = DBType.MySQL Then
                    Read_To_DataSet("SELECT STR_TO_DATE(CCode, '%d/%m/%Y') AS SDate FROM ACC_E Where SNumInv = ' Cheques' And CCode <> ''" & _
                    " Order By STR_TO_DATE(CCode, '%d/%m/%Y')", "ACC_E", DS)
                End If
            End If
        End If
        If DS.Tables("ACC_E").Rows.Count > 0 Then
            FDate.Value = DS.Tables("ACC_E").Rows(0)("SDate").ToString()
            TDate.Value = DS.Tables("ACC_E").Rows(DS.Tables("ACC_E").Rows.Count - 1)("SDate").ToString()
        Else
            FDate.Value = Now.Date : TDate.Value = Now.Date
        End If
        DS.Clear() : Flex_Ref()
    End Sub

    Private Sub P08_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P08.Click
        T_NumRec = 112 : FrmFixedE.ShowDialog(Me)
        ' In a single-line If both statements depend on PassGo, so fields are reloaded and the
        ' grid refreshed only when the dialog sets it.
        If PassGo Then Get_Fields() : Flex_Ref()
    End Sub

    Private Sub P09_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P09.Click
        ' Hands the grid itself to the export dialog before showing it modally.
        ExpExcelE.DG = DG : ExpExcelE.ShowDialog(Me)
    End Sub

    Private Sub SName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SCode.KeyDown, SName.KeyDown, E_Note.KeyDown, Customer.KeyDown, FDate.KeyDown, TDate.KeyDown, NCustomer.KeyDown
        ' Pressing Enter in any filter box or date picker reruns the query.
        If e.KeyCode = Keys.Enter Then Flex_Ref()
    End Sub

End Class
