' Builds a stock-movement statement for one item group from a filter form, then opens FrmBNA45 to
' show it. MoveAC turns the chosen options into a shared " And ..." fragment in S1. It queries
' Stock_F_G, grouped per invoice, from whichever database type is active, and loads the rows into
' DT1. Add_To_Ti then copies each row into a temporary table in a Jet .mdb through the TDataRc
' recordset. When Check19 is ticked, older databases are walked through their Constants.SDataBase
' links into a second table, which is then renumbered. CmdOk_Click runs MoveAC first and hands the
' choices to the report through shared globals.
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports ADODB
Public Class FrmBAA45
    ''' <summary>
    ''' R1 is the currency conversion ratio for the current row. S1 accumulates the WHERE fragment
    ''' shared by every query in MoveAC.
    ''' </summary>
    Dim R1 As Double, S1 As String
    ''' <summary>
    ''' Running counter written to the Number field of each temp row; MoveAC resets it before each
    ''' source is loaded.
    ''' </summary>
    Dim CN As Integer
    ''' <summary>
    ''' Set by MoveAC when an error occurred or the temp recordset did not open; CmdOk_Click reads
    ''' it to abort.
    ''' </summary>
    Dim MoveFailed As Boolean
    ''' <summary>
    ''' DS is used only for the account-name lookup. DT1 is reused as the row buffer for every query
    ''' and is cleared after each load.
    ''' </summary>
    Dim DS As New DataSet, DT1 As New DataTable
    Dim Adapt As New SqlDataAdapter, TDataRc As New Recordset
    Dim AAdapt As New OleDbDataAdapter
    Dim MAdapt As New MySql.Data.MySqlClient.MySqlDataAdapter
    ''' <summary>
    ''' Hidden lists filled in step with SMoney, so the same index gives a currency's RMoney text
    ''' and its SolM factor.
    ''' </summary>
    Dim LRMoney As New ListBox, LSolM As New ListBox

    ''' <summary>
    ''' Escapes a value for a single-quoted SQL literal by doubling quotes, e.g. O'Neil becomes
    ''' O''Neil.
    ''' </summary>
    Private Function Sql_Text(ByVal Value As String) As String
        Sql_Text = Replace(Value, "'", "''")
        ' MySQL also treats a backslash as an escape inside string literals, so it is doubled
        ' there too: a\b becomes a\\b.
        If DatabaseType = DBType.MySQL Then Sql_Text = Replace(Sql_Text, "\", "\\")
    End Function

    ''' <summary>
    ''' Appends one temp-table row from DT1 row X. Under On Error Resume Next, a field that fails to
    ''' convert or assign is skipped and Update is still attempted. The Sam argument is not read
    ''' here.
    ''' </summary>
    Private Sub Add_To_Ti(ByVal Sam As Byte, ByVal X As Integer)
        On Error Resume Next
        With TDataRc
            .AddNew()

            ' CN numbers rows in insertion order, and the queries order by Date then Number, so
            ' the temp Number runs 1..n chronologically within one source.
            CN = CN + 1
            .Fields("Number").value = CN
            .Fields("NumInv").value = DT1.Rows(X).Item("Number").ToString
            .Fields("RecInv").value = DT1.Rows(X).Item("NumInv").ToString
            .Fields("CodeInv").value = DT1.Rows(X).Item("CodeInv").ToString
            .Fields("NoInv").value = DT1.Rows(X).Item("NoInv").ToString
            .Fields("Date").value = DT1.Rows(X).Item("Date").ToString

            ' A row already in the selected currency is copied unchanged and tagged with the
            ' form's RMoney and SolM.
            If DT1.Rows(X).Item("Money").ToString = SMoney.Text Then
                .Fields("Money").value = SMoney.Text
                .Fields("RMoney").value = RMoney.Text
                .Fields("SolM").value = Val(SolM.Text)
                .Fields("Total").value = DT1.Rows(X).Item("SGG_Total").ToString
                .Fields("SolRet").value = DT1.Rows(X).Item("SG_SolRet").ToString
            Else
                ' Users_Check(33) picks the ratio's direction. For example, with row SolM 1500 and
                ' form SolM 1, the ratio is 1500/1 = 1500 when the flag is set, so a total of 10
                ' becomes 15000. Otherwise it is 1/1500. The form's SolM cannot be 0 because
                ' SolM_TextChanged forces it to 1. A row SolM of 0 makes the Double division give
                ' Infinity rather than raise.
                If Users_Check(33) Then
                    R1 = Val(DT1.Rows(X).Item("SolM").ToString) / Val(SolM.Text)
                Else
                    R1 = Val(SolM.Text) / Val(DT1.Rows(X).Item("SolM").ToString)
                End If

                ' With the extra entry added in FrmBAA45_Load selected, each row keeps its own
                ' currency and amounts, and R1 is not used.
                If SMoney.Text = "مختلفة" Then
                    .Fields("Money").value = DT1.Rows(X).Item("Money").ToString
                    .Fields("RMoney").value = DT1.Rows(X).Item("RMoney").ToString
                    .Fields("SolM").value = DT1.Rows(X).Item("SolM").ToString
                    .Fields("Total").value = DT1.Rows(X).Item("SGG_Total").ToString
                    .Fields("SolRet").value = DT1.Rows(X).Item("SG_SolRet").ToString
                Else
                    .Fields("Money").value = SMoney.Text
                    .Fields("RMoney").value = RMoney.Text
                    .Fields("SolM").value = Val(SolM.Text)
                    ' The string total is implicitly converted to Double, multiplied by R1, and
                    ' rounded to Users_Digits places.
                    .Fields("Total").value = Math.Round(DT1.Rows(X).Item("SGG_Total").ToString * R1, Users_Digits)
                    .Fields("SolRet").value = Math.Round(DT1.Rows(X).Item("SG_SolRet").ToString * R1, Users_Digits)
                End If
            End If

            .Fields("CodeA").value = DT1.Rows(X).Item("Code").ToString
            .Fields("NameA").value = DT1.Rows(X).Item("Name").ToString
            .Fields("CCode").value = DT1.Rows(X).Item("CCode").ToString
            .Fields("Customer").value = DT1.Rows(X).Item("Customer").ToString

            .Fields("SalesMan").value = DT1.Rows(X).Item("SalesMan").ToString
            .Fields("Pay").value = DT1.Rows(X).Item("Pay").ToString

            .Fields("NoteA").value = DT1.Rows(X).Item("Note").ToString
            .Fields("Stock").value = DT1.Rows(X).Item("Stock").ToString

            .Fields("SGroup").value = DT1.Rows(X).Item("SGroup").ToString

            ' The rows are invoice-level sums, so the item-level columns are filled with neutral
            ' values.
            .Fields("NumCodeI").value = 0
            .Fields("UPrice").value = 0

            .Fields("CodeI").value = ""
            .Fields("NameI").value = ""
            .Fields("Type").value = ""
            .Fields("Serial").value = ""
            .Fields("Note").value = DT1.Rows(X).Item("G_Note").ToString
            .Fields("Mensure").value = ""
            .Fields("Color").value = ""

            .Fields("Discount").value = 0
            .Fields("VAT").value = 0

            .Fields("QtyIn").value = DT1.Rows(X).Item("SQtyIn").ToString
            .Fields("QtyOut").value = DT1.Rows(X).Item("SQtyOut").ToString

            .Fields("SSend").value = DT1.Rows(X).Item("SSend").ToString
            ' Both date columns take the invoice date, and the balance columns start at zero.
            .Fields("Date1").value = DT1.Rows(X).Item("Date").ToString
            .Fields("Date2").value = DT1.Rows(X).Item("Date").ToString
            .Fields("Rased1").value = 0
            .Fields("Rased2").value = 0

            .Update()

            ' The caption shows CN as a progress count while rows are being copied.
            Text = "حركة مجموعة محددة ..." & CN
        End With
    End Sub

    ''' <summary>
    ''' Fills the temp tables for the report. It resets state, opens Temp.mdb, builds S1, loads and
    ''' copies the current-period rows into TTi, and then optionally does the same for older
    ''' databases into TTi1. Errors are suppressed and only recorded in MoveFailed.
    ''' </summary>
    Private Sub MoveAC()
        On Error Resume Next

        Cursor = Cursors.WaitCursor

        S1 = ""
        CN = 0
        ' Err is cleared here so the later Err.Number test reflects only errors raised during this
        ' run.
        MoveFailed = False : Err.Clear()
        ' dbTemp is closed before reopening so an earlier run that left it open does not make Open
        ' fail.
        If dbTemp.State = ADODB.ObjectStateEnum.adStateOpen Then dbTemp.Close()
        dbTemp.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\Temp\Temp.mdb")
        '---------------------------------------------------------------------------
        TTi = Get_TableName()
        ' Get_TableName gives the temp table name for this run, and Create_Tables creates it
        ' before Open_Rec opens a recordset on it.
        Create_Tables(TTi, 1)

        ' With Check09 unticked, only rows whose SSend equals that literal are included.
        If Not Check09.Checked Then
            S1 = S1 & " And [SSend] = 'مرحل'"
        End If
        '-------------------------
        Dim i As Integer, J As Integer
        ' Any type left unchecked in either list is excluded by its NoInv label, so one unchecked
        ' copy is enough to drop it.
        For i = 0 To List1.Items.Count - 1
            If Not List1.GetItemChecked(i) Then S1 = S1 & " And [NoInv] <> '" & List1.Items(i) & "'"
        Next i
        For i = 0 To List2.Items.Count - 1
            If Not List2.GetItemChecked(i) Then S1 = S1 & " And [NoInv] <> '" & List2.Items(i) & "'"
        Next i
        '---------------------------------------------------
        If Not Users_Check(34) And DatabaseType = DBType.SqlServer Then
            S1 = S1 & " And [SP] = 'False'"
        ElseIf Not Users_Check(34) And Not DatabaseType = DBType.SqlServer Then
            S1 = S1 & " And [SP] = False"
        End If

        ' Each Pay choice matches either its Arabic or its English stored label. Any other Pay
        ' text adds no filter.
        If Pay.Text = "صالحة" Then
            S1 = S1 & " And ([Pay] = 'صالحة' Or [Pay] = 'Valid')"
        ElseIf Pay.Text = "تالفة" Then
            S1 = S1 & " And ([Pay] = 'تالفة' Or [Pay] = 'InValid')"
        End If

        ' The account filter depends on SName, which SCode_TextChanged fills only when the code
        ' exists in ACC_A. A code with no matching account therefore adds no filter.
        If SName.Text <> "" Then S1 = S1 & " And [Code] = '" & Sql_Text(SCode.Text) & "'"
        If SStock.Text <> "" Then S1 = S1 & " And [Stock] = '" & Sql_Text(SStock.Text) & "'"

        If SalesMan.Text <> "" Then S1 = S1 & " And [SalesMan] = '" & Sql_Text(SalesMan.Text) & "'"

        ' The group is always filtered, which is why SGroup_SelectedIndexChanged disables OK for
        ' an empty group.
        S1 = S1 & " And [SGroup] = '" & Sql_Text(SGroup.Text) & "'"
        ' One NoInv label and CodeInv 4 are always excluded.
        S1 = S1 & " And [NoInv] <> 'نموذج صنع' And [CodeInv] <> 4"
        '-----------------------------------------------------------
        If DatabaseType = DBType.MySQL Then S1 = Replace_MySql(S1)
        '-----------------------------------------------------------
        Open_Rec(dbTemp, TDataRc, "Select * From [" & TTi & "]")
        If DatabaseType = DBType.SqlServer Then
            ' Every non-aggregated column appears in the GROUP BY, so each result row is one
            ' invoice line set with quantities and totals summed. The SVAT expression is repeated
            ' there because the grouped expression must match the selected one. SVAT is VAT only
            ' for CodeInv 6, otherwise 0.
            GSQLCmd = New SqlCommand("Select [Number], [NumInv], [CodeInv], [NoInv], [Date], [Money]" & _
                                     ", [RMoney], [SolM], [Code], [Name], [CCode], [Customer], [Note]" & _
                                     ", [Stock], SGroup , [G_Note], Sum([QtyIn]) AS SQtyIn" & _
                                     ", Sum([QtyOut]) AS SQtyOut, Sum([GG_Total]) AS SGG_Total" & _
                                     ", Sum([G_SolRet]) AS SG_SolRet, [SSend], [TypeE], [Gather]" & _
                                     ", CASE WHEN [CodeInv] = 6 THEN [VAT] ELSE 0 END AS SVAT" & _
                                     ", [SalesMan], [Pay]" & _
                                     " From Stock_F_G WHERE [Date] >= '" & Format(FDate.Value, R_Date) & _
                                     "' And [Date] <= '" & Format(TDate.Value, R_Date) & "'" & S1 & _
                                     " Group By [Number], [NumInv], [CodeInv], [NoInv], [Date]" & _
                                     ", [Money], [RMoney], [SolM], [Code], [Name]" & _
                                     ", [CCode], [Customer], [Note], [Stock], SGroup" & _
                                     " , [G_Note], [SSend], [TypeE], [Gather], CASE WHEN [CodeInv] = 6 THEN [VAT] ELSE 0 END" & _
                                     ", [SalesMan], [Pay]" & _
                                     " Order By [Date], [Number]", GSQLConnection)
            ' Load fills DT1 from the open reader, and the reader is closed right after so the
            ' shared connection is free for the next command.
            GDR = GSQLCmd.ExecuteReader
            DT1.Load(GDR)
            GDR.Close()
        ElseIf DatabaseType = DBType.Access Then
            ' Same query in Access syntax: the dates are delimited with # and IIf stands in for
            ' CASE.
            AccessCmd = New OleDbCommand("Select [Number], [NumInv], [CodeInv]" & _
                                         ", [NoInv], [Date], [Money], [RMoney], [SolM]" & _
                                         ", [Code], [Name], [CCode], [Customer], [Note]" & _
                                         ", [Stock], SGroup , [G_Note]" & _
                                         ", Sum([QtyIn]) AS SQtyIn, Sum([QtyOut]) AS SQtyOut" & _
                                         ", Sum([GG_Total]) AS SGG_Total" & _
                                         ", Sum([G_SolRet]) AS SG_SolRet, [SSend], [TypeE], [Gather]" & _
                                         ", IIf([CodeInv] = 6, [VAT], 0) AS SVAT" & _
                                         ", [SalesMan], [Pay]" & _
                                         " From Stock_F_G WHERE [Date] >= #" & Format(FDate.Value, R_Date) & _
                                         "# And [Date] <= #" & Format(TDate.Value, R_Date) & "#" & S1 & _
                                         " Group By [Number], [NumInv], [CodeInv]" & _
                                         ", [NoInv], [Date], [Money], [RMoney], [SolM]" & _
                                         ", [Code], [Name], [CCode], [Customer], [Note]" & _
                                         ", [Stock], SGroup , [G_Note]" & _
                                         ", [SSend], [TypeE], [Gather], IIf([CodeInv] = 6, [VAT], 0)" & _
                                         ", [SalesMan], [Pay]" & _
                                         " Order By [Date], [Number]", AccessConnection)
            AccessDR = AccessCmd.ExecuteReader
            DT1.Load(AccessDR)
            AccessDR.Close()
        ElseIf DatabaseType = DBType.MySQL Then
            ' Same query in MySQL syntax, with unbracketed names and quoted dates.
            MySQLCmd = New MySql.Data.MySqlClient.MySqlCommand("Select Number, NumInv, CodeInv" & _
                                                               ", NoInv , Date, Money, RMoney, SolM" & _
                                                               ", Code, Name, CCode, Customer, Note" & _
                                                               ", Stock, SGroup, G_Note" & _
                                                               ", Sum(QtyIn) AS SQtyIn, Sum(QtyOut) AS SQtyOut" & _
                                                               ", Sum(GG_Total) AS SGG_Total" & _
                                                               ", Sum(G_SolRet) AS SG_SolRet, SSend , TypeE, Gather" & _
                                                               ", CASE WHEN CodeInv = 6 THEN VAT ELSE 0 END AS SVAT" & _
                                                               ", SalesMan, Pay" & _
                                                               " From Stock_F_G WHERE Date >= '" & Format(FDate.Value, R_Date) & _
                                                               "' And Date <= '" & Format(TDate.Value, R_Date) & "'" & S1 & _
                                                               " Group By Number, NumInv, CodeInv" & _
                                                               ", NoInv , Date, Money, RMoney, SolM" & _
                                                               ", Code, Name, CCode, Customer, Note" & _
                                                               ", Stock, SGroup, G_Note, SSend , TypeE, Gather" & _
                                                               ", CASE WHEN CodeInv = 6 THEN VAT ELSE 0 END" & _
                                                               ", SalesMan, Pay Order By Date, Number", MySQLConnection)
            MyDR = MySQLCmd.ExecuteReader
            DT1.Load(MyDR)
            MyDR.Close()
        End If
        ' adStateOpen is 1, so this also flags a temp recordset that failed to open. The copy loop
        ' still runs afterwards.
        If Err.Number <> 0 Or TDataRc.State <> 1 Then MoveFailed = True

        For J = 0 To DT1.Rows.Count - 1
            Add_To_Ti(1, J)
            ' DoEvents keeps the window repainting the caption counter during long copies. CmdOk
            ' stays disabled meanwhile, so the run cannot be restarted.
            Application.DoEvents()
        Next J
        ' Clear removes the rows but keeps DT1's columns, so the next Load reuses the same schema.
        DT1.Clear()
        TDataRc.Close()

        '---------------------------------------------------
        '  نقل الحركات من قواعد البيانات القديمة
        If Check19.Checked Then
            ' KK counts the older databases read successfully. The first success creates TTi1, a
            ' table separate from TTi.
            Dim KK As Integer = 0
            Dim DB As String = Users_DataBase
            While DB <> ""
                ' CN restarts for each database, so the numbers overlap across sources until the
                ' renumbering pass below.
                CN = 0
                ' OldGeneralConnection opens the Old* connections for DB and reports through
                ' PassGo whether it succeeded.
                OldGeneralConnection(DB, False)
                If PassGo Then
                    If KK = 0 Then
                        TTi1 = Get_TableName()
                        Create_Tables(TTi1, 1)
                    End If

                    Err.Clear()
                    Open_Rec(dbTemp, TDataRc, "Select * From [" & TTi1 & "]")
                    If DatabaseType = DBType.SqlServer Then
                        ' The older databases use no date range. Number > 0 stands in as the
                        ' leading condition so S1's " And ..." fragment can follow.
                        OldGSQLCmd = New SqlCommand("Select [Number], [NumInv], [CodeInv], [NoInv]" & _
                                                    ", [Date], [Money], [RMoney], [SolM], [Code], [Name]" & _
                                                    ", [CCode], [Customer], [Note], [Stock], SGroup" & _
                                                    " , [G_Note], Sum([QtyIn]) AS SQtyIn, Sum([QtyOut]) AS SQtyOut" & _
                                                    ", Sum([GG_Total]) AS SGG_Total" & _
                                                    ", Sum([G_SolRet]) AS SG_SolRet, [SSend], [TypeE], [Gather]" & _
                                                    ", CASE WHEN [CodeInv] = 6 THEN [VAT] ELSE 0 END AS SVAT" & _
                                                    ", [SalesMan], [Pay] From Stock_F_G WHERE [Number] > 0" & S1 & _
                                                    " Group By [Number], [NumInv], [CodeInv], [NoInv], [Date]" & _
                                                    ", [Money], [RMoney], [SolM], [Code], [Name], [CCode]" & _
                                                    ", [Customer], [Note], [Stock], SGroup" & _
                                                    " , [G_Note], [SSend], [TypeE], [Gather]" & _
                                                    ", CASE WHEN [CodeInv] = 6 THEN [VAT] ELSE 0 END" & _
                                                    ", [SalesMan], [Pay]" & _
                                                    " Order By [Date], [Number]", OldGSQLConnection)
                        OldGDR = OldGSQLCmd.ExecuteReader
                        DT1.Load(OldGDR)
                        OldGDR.Close()
                    ElseIf DatabaseType = DBType.Access Then
                        OldAccessCmd = New OleDbCommand("Select [Number], [NumInv], [CodeInv]" & _
                                                        ", [NoInv], [Date], [Money], [RMoney], [SolM]" & _
                                                        ", [Code], [Name], [CCode], [Customer], [Note]" & _
                                                        ", [Stock], SGroup , [G_Note]" & _
                                                        ", Sum([QtyIn]) AS SQtyIn, Sum([QtyOut]) AS SQtyOut" & _
                                                        ", Sum([GG_Total]) AS SGG_Total" & _
                                                        ", Sum([G_SolRet]) AS SG_SolRet, [SSend], [TypeE], [Gather]" & _
                                                        ", IIf([CodeInv] = 6, [VAT], 0) AS SVAT" & _
                                                        ", [SalesMan], [Pay]" & _
                                                        " From Stock_F_G WHERE [Number] > 0" & S1 & _
                                                        " Group By [Number], [NumInv], [CodeInv]" & _
                                                        ", [NoInv], [Date], [Money], [RMoney], [SolM]" & _
                                                        ", [Code], [Name], [CCode], [Customer], [Note]" & _
                                                        ", [Stock], SGroup , [G_Note]" & _
                                                        ", [SSend], [TypeE], [Gather], IIf([CodeInv] = 6, [VAT], 0)" & _
                                                        ", [SalesMan], [Pay]" & _
                                                        " Order By [Date], [Number]", OldAccessConnection)
                        OldAccessDR = OldAccessCmd.ExecuteReader
                        DT1.Load(OldAccessDR)
                        OldAccessDR.Close()
                    ElseIf DatabaseType = DBType.MySQL Then
                        OldMySQLCmd = New MySql.Data.MySqlClient.MySqlCommand("Select Number, NumInv, CodeInv" & _
                                                                              ", NoInv , Date, Money, RMoney, SolM" & _
                                                                              ", Code, Name, CCode, Customer, Note" & _
                                                                              ", Stock, SGroup, G_Note" & _
                                                                              ", Sum(QtyIn) AS SQtyIn, Sum(QtyOut) AS SQtyOut" & _
                                                                              ", Sum(GG_Total) AS SGG_Total" & _
                                                                              ", Sum(G_SolRet) AS SG_SolRet, SSend , TypeE, Gather" & _
                                                                              ", CASE WHEN CodeInv = 6 THEN VAT ELSE 0 END AS SVAT" & _
                                                                              ", SalesMan, Pay" & _
                                                                              " From Stock_F_G WHERE Number > 0" & S1 & _
                                                                              " Group By Number, NumInv, CodeInv" & _
                                                                              ", NoInv , Date, Money, RMoney, SolM" & _
                                                                              ", Code, Name, CCode, Customer, Note" & _
                                                                              ", Stock, SGroup, G_Note, SSend , TypeE, Gather" & _
                                                                              ", CASE WHEN CodeInv = 6 THEN VAT ELSE 0 END" & _
                                                                              ", SalesMan, Pay Order By Date, Number", OldMySQLConnection)
                        OldMyDR = OldMySQLCmd.ExecuteReader
                        DT1.Load(OldMyDR)
                        OldMyDR.Close()
                    End If
                    ' MoveFailed is only ever set here, never cleared, so a failure in any older
                    ' database fails the whole run.
                    If Err.Number <> 0 Or TDataRc.State <> 1 Then MoveFailed = True

                    For J = 0 To DT1.Rows.Count - 1
                        Add_To_Ti(1, J)
                        Application.DoEvents()
                    Next J
                    DT1.Clear()
                    TDataRc.Close()

                    KK = KK + 1
                    ' DB is emptied first, so if the Constants read below fails under On Error
                    ' Resume Next, the loop ends instead of repeating the same database.
                    DB = ""
                    If DatabaseType = DBType.SqlServer Then
                        ' The Old command object is reused to read Constants.SDataBase, which
                        ' names the next older database in the chain. An empty value ends the
                        ' loop.
                        OldGSQLCmd.CommandText = "SELECT * FROM [Constants]"
                        OldGDR = OldGSQLCmd.ExecuteReader()
                        OldGDR.Read()
                        DB = OldGDR.Item("SDataBase")
                        OldGDR.Close()
                    ElseIf DatabaseType = DBType.Access Then
                        OldAccessCmd.CommandText = "SELECT * FROM [Constants]"
                        OldAccessDR = OldAccessCmd.ExecuteReader()
                        OldAccessDR.Read()
                        DB = OldAccessDR.Item("SDataBase")
                        OldAccessDR.Close()
                    ElseIf DatabaseType = DBType.MySQL Then
                        OldMySQLCmd.CommandText = "SELECT * FROM Constants"
                        OldMyDR = OldMySQLCmd.ExecuteReader()
                        OldMyDR.Read()
                        DB = OldMyDR.Item("SDataBase")
                        OldMyDR.Close()
                    End If
                Else
                    DB = ""
                    ' A failed connection ends the walk and lowers KK. If the very first
                    ' connection fails, KK becomes -1 and the renumbering is skipped, since TTi1
                    ' was never created.
                    KK = KK - 1
                End If
                ' All three Old connections are closed on each pass, whatever the database type.
                OldGSQLConnection.Close()
                OldAccessConnection.Close()
                OldMySQLConnection.Close()
            End While

            ' Renumbers TTi1 from 1 in Date, Number order across all sources. For example, rows
            ' numbered 1..3 from one database and 1..2 from another become 1..5 by date.
            If KK > 0 Then
                CN = 1
                Open_Rec(dbTemp, TDataRc, "Select * From [" & TTi1 & "] Order By [Date], [Number]")
                While Not TDataRc.EOF
                    TDataRc.Fields("Number").Value = CN
                    TDataRc.Update()
                    TDataRc.MoveNext()
                    Application.DoEvents()

                    CN = CN + 1
                End While
                TDataRc.Close()
            End If
        End If
        '---------------------------------------------------
        dbTemp.Close()

        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Fills the two transaction-type lists. List1 holds only the types the user's permissions
    ''' allow, all checked. List2 holds every type, checked only when permitted. MoveAC excludes
    ''' whatever is unchecked in either list.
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
        ' This entry is gated by Users_EmpChk rather than Users_CheckL.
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
        ' A single permission controls three types together, and 121 below controls two.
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

        ' Selecting index 0 assumes each list has at least one item. List2 always has them, and an
        ' error on an empty List1 is suppressed.
        List1.SelectedIndex = 0
        List2.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Sets defaults. The date range comes from Stock_F, and the group is restored from tGroup,
    ''' which CmdOk_Click saves.
    ''' </summary>
    Private Sub FrmBAA45_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '-----------------------------------------------------
        Get_Dates(Me.FDate.Value, Me.TDate.Value, "Stock_F")
        Read_Text(Me.SalesMan, "Stock_F", "SalesMan")
        '----------------------------------------------------
        Read_SGroup(Me.SGroup)
        Read_Stock(Me.SStock)
        '-----------------------------------------------------
        Add_List1()
        ' Read_Money fills SMoney and the two hidden lists at matching indexes. The extra entry is
        ' then appended to all three at the same index, with an empty RMoney and a factor of 1.
        Read_Money(Me.SMoney, LRMoney, LSolM)
        Me.SMoney.Items.Add("مختلفة")
        LRMoney.Items.Add("")
        LSolM.Items.Add("1")
        '------------------------------------------------------
        Me.SMoney.Text = "مختلفة"
        Me.SName.Text = ""
        Me.SalesMan.Text = ""
        Me.SGroup.Text = tGroup
    End Sub

    ''' <summary>
    ''' Runs the data load, stops on failure, and then publishes the choices to globals read by
    ''' FrmBNA45.
    ''' </summary>
    Private Sub CmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdOk.Click
        Dim FNew1 As New FrmBNA45

        ' OK is disabled during the load because DoEvents inside MoveAC would otherwise let a
        ' second click start another load.
        CmdOk.Enabled = False
        MoveAC()
        CmdOk.Enabled = True
        Me.Text = "حركة مجموعة محددة ..."
        If MoveFailed Then
            MsgBox("تعذر تحميل بيانات الكشف.", MsgBoxStyle.Critical)
            ' Setting DialogResult to None keeps the form open after the error, even if the button
            ' closes the form by default.
            Me.DialogResult = Windows.Forms.DialogResult.None
            Exit Sub
        End If

        ' These shared globals carry the account, currency, group, dates, options and salesman to
        ' the report form.
        tColor = Me.SCode.Text & " - " & Me.SName.Text
        tCodeR = SMoney.Text
        tGroup = SGroup.Text

        F_Date = FDate.Value
        T_Date = TDate.Value
        Checks(1) = Check01.Checked
        Checks(2) = Check02.Checked
        Checks(6) = Check06.Checked
        Checks(10) = Check10.Checked
        Checks(19) = Check19.Checked
        tMensure = SalesMan.Text

        ' Users_Check(10) chooses a modeless report. Only the modal path disposes the report form
        ' here.
        If Users_Check(10) Then
            FNew1.Show(Me)
        Else
            FNew1.ShowDialog(Me)
            FNew1.Dispose()
        End If
    End Sub

    Private Sub CmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Resolves the typed account code to its name. MoveAC relies on SName being non-empty before
    ''' it filters by account.
    ''' </summary>
    Private Sub SCode_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SCode.TextChanged
        On Error Resume Next

        If SCode.Text <> "" Then
            Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & Sql_Text(SCode.Text) & "'", "ACC_A", DS)
            If DS.Tables("ACC_A").Rows.Count > 0 Then
                SName.Text = DS.Tables("ACC_A").Rows(0).Item("Name").ToString
            Else
                SName.Text = ""
            End If
            ' The cached table is emptied so the next lookup does not see rows left from this one.
            DS.Tables("ACC_A").Clear()
        Else
            SName.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' F4, with permission 11, opens the FrmALA2 account picker. tCode and tName pass it the
    ''' current values.
    ''' </summary>
    Private Sub SCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SCode.KeyDown
        On Error Resume Next

        If e.KeyCode = Keys.F4 And Users_EmpChk(11) Then
            Dim FNew As New FrmALA2, ERG As Integer
            tCode = SCode.Text
            tName = SName.Text
            ERG = FNew.ShowDialog(Me)
            ' Setting SCode here runs SCode_TextChanged, which fills SName.
            If ERG = Windows.Forms.DialogResult.OK Or ERG = Windows.Forms.DialogResult.Yes Then
                ' The code is taken from column 1 of the picker grid's current row.
                SCode.Text = FNew.DG.Item(1, FNew.DG.CurrentRow.Index).Value
            End If
        End If
    End Sub

    ''' <summary>
    ''' Keeps the hidden lists on the same index as SMoney, then shows that currency's factor and
    ''' RMoney text in the text boxes.
    ''' </summary>
    Private Sub SMoney_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SMoney.SelectedIndexChanged
        LRMoney.SelectedIndex = SMoney.SelectedIndex
        LSolM.SelectedIndex = SMoney.SelectedIndex
        SolM.Text = LSolM.Text
        RMoney.Text = LRMoney.Text
    End Sub

    ''' <summary>
    ''' Any value that Val reads as 0, including blank or non-numeric text, becomes 1, which keeps
    ''' Add_To_Ti's divisor non-zero. Setting the text fires this handler once more and stops at
    ''' Val("1") = 1.
    ''' </summary>
    Private Sub SolM_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SolM.TextChanged
        If Val(SolM.Text) = 0 Then SolM.Text = 1
    End Sub

    ''' <summary>
    ''' An empty group disables OK, because MoveAC always filters by group.
    ''' </summary>
    Private Sub SGroup_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SGroup.SelectedIndexChanged
        If SGroup.Text = "" Then
            Me.CmdOk.Enabled = False
        Else
            Me.CmdOk.Enabled = True
        End If
    End Sub

    Private Sub List1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles List1.MouseDown

        MyBase.OnMouseDown(e)

        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            ' The bitwise And tests only the Shift flag, so Shift plus other modifiers still
            ' counts. List1 is then replaced by what Change_CheckedListBox returns.
            If (System.Windows.Forms.Control.ModifierKeys And System.Windows.Forms.Keys.Shift) <> 0 Then
                List1 = Change_CheckedListBox(List1)
            End If
        End If

    End Sub
End Class
