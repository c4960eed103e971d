' Builds a group statement into a temporary Access table. The form collects a date range, stock,
' salesman, account, group, currency and document types; MoveAC turns these into one WHERE suffix
' and runs a grouped query on Stock_F_G through whichever of SQL Server, Access or MySQL is
' active. Add_To_Ti writes each result row into the temp table through an ADODB recordset,
' converting money by rate when needed. With Check19 set, the same filter runs against a chain of
' older databases into a second temp table, which is then renumbered. CmdOk_Click runs all of
' this, copies the selections into shared variables and opens FrmBNE45.
Imports ADODB
Imports Analog
Imports MySql.Data
Imports System.Data.SqlClient
Imports System.Data.SqlTypes

Public Class FrmBAE45
    ''' <summary>
    ''' Conversion ratio between a row's rate and the selected rate, recomputed by Add_To_Ti for
    ''' each row whose currency differs from the selection.
    ''' </summary>
    Private R1 As Double
    ''' <summary>
    ''' WHERE suffix built once per run in MoveAC; every piece starts with " And ", so it can follow
    ''' any base condition. It is reused unchanged for the older databases.
    ''' </summary>
    Private S1 As String
    ''' <summary>
    ''' Running record counter. It is written to each record's Number field and shown in the
    ''' caption, and it restarts at zero for each database read.
    ''' </summary>
    Private CN As Integer
    ''' <summary>
    ''' Set by MoveAC when an error is pending or the recordset is not open; CmdOk_Click checks it
    ''' to stop before opening the report.
    ''' </summary>
    Private MoveFailed As Boolean
    Private DS As New DataSet
    ''' <summary>
    ''' Holds one database's query result at a time; MoveAC clears its rows after copying them so
    ''' the next Load does not append to stale data.
    ''' </summary>
    Private DT1 As New DataTable
    Private Adapt As New SqlDataAdapter
    ''' <summary>
    ''' ADODB recordset on the current temp table; Add_To_Ti appends to it only while MoveAC holds
    ''' it open.
    ''' </summary>
    Private TDataRc As New ADODB.Recordset
    Private AAdapt As New OleDb.OleDbDataAdapter
    Private MAdapt As New MySql.Data.MySqlClient.MySqlDataAdapter
    ''' <summary>
    ''' Hidden lists kept index-aligned with SMoney, one exchange text and one rate per currency
    ''' entry, so a single index selects all three.
    ''' </summary>
    Private LRMoney As New ListBox
    Private LSolM As New ListBox

    ''' <summary>
    ''' Escapes a value for a quoted SQL literal by doubling single quotes, so "it's" becomes
    ''' "it''s". On MySQL, backslashes are doubled first as well, so "a\b" becomes "a\\b".
    ''' </summary>
    Private Function SqlText(ByVal Value As String) As String
        If DatabaseType = DBType.MySQL Then Value = Replace(Value, "\", "\\")
        Return Replace(Value, "'", "''")
    End Function

    ''' <summary>
    ''' Appends DT1 row X to TDataRc as one temp-table record. Header fields are copied as text,
    ''' item-level fields are blanked or zeroed because rows are grouped per document, and money
    ''' follows one of three cases. With On Error Resume Next, a field that fails is skipped and
    ''' Update still runs.
    ''' </summary>
    Private Sub Add_To_Ti(ByVal Sam As Byte, ByVal X As Integer)
        On Error Resume Next

        With TDataRc
            .AddNew()
            CN = CN + 1
            .Fields("Number").Value = CN
            .Fields("NumInv").Value = DT1.Rows(X).Item("Number").ToString
            .Fields("RecInv").Value = DT1.Rows(X).Item("NumInv").ToString
            .Fields("CodeInv").Value = DT1.Rows(X).Item("CodeInv").ToString
            .Fields("NoInv").Value = DT1.Rows(X).Item("NoInvE").ToString
            .Fields("Date").Value = DT1.Rows(X).Item("Date").ToString
            ' Case 1: the row is already in the selected currency, so totals are copied unchanged
            ' and stamped with the selected exchange text and rate.
            If DT1.Rows(X).Item("Money").ToString = SMoney.Text Then
                .Fields("Money").Value = SMoney.Text
                .Fields("RMoney").Value = RMoney.Text
                .Fields("SolM").Value = Val(SolM.Text)
                .Fields("Total").Value = DT1.Rows(X).Item("SGG_Total").ToString
                .Fields("SolRet").Value = DT1.Rows(X).Item("SG_SolRet").ToString
            Else
                ' Users_Check(33) picks the direction of the ratio. With a row rate of 3.75 and a
                ' selected rate of 1, R1 is 3.75 when set and about 0.2667 when not, so a row
                ' total of 100 becomes 375 or about 26.67, rounded to Users_Digits.
                If Users_Check(33) = True Then
                    R1 = Val(DT1.Rows(X).Item("SolM").ToString) / Val(SolM.Text)
                Else
                    R1 = Val(SolM.Text) / Val(DT1.Rows(X).Item("SolM").ToString)
                End If
                ' Case 2: with "Different" selected, each row keeps its own currency, rate and
                ' totals. Case 3: otherwise, the totals and returns are scaled by R1 into the
                ' selected currency.
                If SMoney.Text = "Different" Then
                    .Fields("Money").Value = DT1.Rows(X).Item("Money").ToString
                    .Fields("RMoney").Value = DT1.Rows(X).Item("RMoney").ToString
                    .Fields("SolM").Value = DT1.Rows(X).Item("SolM").ToString
                    .Fields("Total").Value = DT1.Rows(X).Item("SGG_Total").ToString
                    .Fields("SolRet").Value = DT1.Rows(X).Item("SG_SolRet").ToString
                Else
                    .Fields("Money").Value = SMoney.Text
                    .Fields("RMoney").Value = RMoney.Text
                    .Fields("SolM").Value = Val(SolM.Text)
                    .Fields("Total").Value = Math.Round(CDbl(DT1.Rows(X).Item("SGG_Total").ToString) * R1, Users_Digits)
                    .Fields("SolRet").Value = Math.Round(CDbl(DT1.Rows(X).Item("SG_SolRet").ToString) * R1, Users_Digits)
                End If
            End If

            .Fields("CodeA").Value = DT1.Rows(X).Item("Code").ToString
            .Fields("NameA").Value = DT1.Rows(X).Item("Name").ToString
            .Fields("CCode").Value = DT1.Rows(X).Item("CCode").ToString
            .Fields("Customer").Value = DT1.Rows(X).Item("Customer").ToString
            .Fields("SalesMan").Value = DT1.Rows(X).Item("SalesMan").ToString
            .Fields("Pay").Value = DT1.Rows(X).Item("Pay").ToString
            .Fields("NoteA").Value = DT1.Rows(X).Item("Note").ToString
            .Fields("Stock").Value = DT1.Rows(X).Item("Stock").ToString
            .Fields("SGroup").Value = DT1.Rows(X).Item("SGroup").ToString

            .Fields("NumCodeI").Value = 0
            .Fields("UPrice").Value = 0
            .Fields("CodeI").Value = ""
            .Fields("NameI").Value = ""
            .Fields("Type").Value = ""
            .Fields("Serial").Value = ""
            .Fields("Note").Value = DT1.Rows(X).Item("G_Note").ToString
            .Fields("Mensure").Value = ""
            .Fields("Color").Value = ""
            .Fields("Discount").Value = 0
            .Fields("VAT").Value = 0

            ' Quantities come from the summed query columns, not from any single item line.
            .Fields("QtyIn").Value = DT1.Rows(X).Item("SQtyIn").ToString
            .Fields("QtyOut").Value = DT1.Rows(X).Item("SQtyOut").ToString

            .Fields("SSend").Value = DT1.Rows(X).Item("SSendE").ToString
            ' Both date fields receive the document date.
            .Fields("Date1").Value = DT1.Rows(X).Item("Date").ToString
            .Fields("Date2").Value = DT1.Rows(X).Item("Date").ToString

            .Fields("Rased1").Value = 0
            .Fields("Rased2").Value = 0
            .Update()

            ' The caption shows progress because MoveAC calls DoEvents after each row, letting the
            ' form repaint.
            Text = "Group Statement ..." & CN
        End With
    End Sub


    ''' <summary>
    ''' Fills the temp table for the current database and, if Check19 is set, a second table for the
    ''' chain of older databases. The error state and the recordset state decide MoveFailed. Errors
    ''' are suppressed, so MoveFailed is the only signal CmdOk_Click gets.
    ''' </summary>
    Private Sub MoveAC()
        On Error Resume Next
        Me.Cursor = Cursors.WaitCursor
        S1 = ""
        CN = 0
        ' Clearing Err here keeps an error from an earlier run from marking this run as failed.
        MoveFailed = False : Err.Clear()
        If dbTemp.State = 1 Then dbTemp.Close()
        dbTemp.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\Temp\Temp.mdb")

        TTi = Get_TableName()
        Create_Tables(TTi, 1)

        ' Unless Check09 is ticked, only rows whose SSend holds the fixed marker value are
        ' included.
        If Check09.Checked = False Then S1 = S1 & " And [SSend] = 'مرحل'"

        ' Every unchecked entry in either list adds an exclusion on NoInvE. Both lists are
        ' scanned, so an entry unchecked in one list is excluded even if it is checked in the
        ' other.
        For X = 0 To List1.Items.Count - 1
            If List1.GetItemChecked(X) = False Then S1 = S1 & " And [NoInvE] <> '" & List1.Items(X) & "'"
        Next
        For X = 0 To List2.Items.Count - 1
            If List2.GetItemChecked(X) = False Then S1 = S1 & " And [NoInvE] <> '" & List2.Items(X) & "'"
        Next

        ' Without permission 34, rows with SP set are left out. SQL Server compares against the
        ' text 'False', the other engines against a boolean literal.
        If Users_Check(34) = False And DatabaseType = DBType.SqlServer Then
            S1 = S1 & " And [SP] = 'False'"
        ElseIf Users_Check(34) = False And DatabaseType <> DBType.SqlServer Then
            S1 = S1 & " And [SP] = False"
        End If


        ' Each choice matches either of two stored spellings of the same Pay value; any other text
        ' adds no filter.
        If Pay.Text = "Valid" Then S1 = S1 & " And ([Pay] = 'صالحة' Or [Pay] = 'Valid')" _
        Else If Pay.Text = "InValid" Then S1 = S1 & " And ([Pay] = 'تالفة' Or [Pay] = 'InValid')"

        ' The account filter applies only when SName is filled, which SCode_TextChanged does only
        ' when the code is found in ACC_A.
        If SName.Text <> "" Then S1 = S1 & " And [Code] = '" & SqlText(SCode.Text) & "'"
        If SStock.Text <> "" Then S1 = S1 & " And [Stock] = '" & SqlText(SStock.Text) & "'"
        If SalesMan.Text <> "" Then S1 = S1 & " And [SalesMan] = '" & SqlText(SalesMan.Text) & "'"
        ' The group filter is always added, which is why SGroup_SelectedIndexChanged disables OK
        ' while the group is empty.
        S1 = S1 & " And [SGroup] = '" & SqlText(SGroup.Text) & "'"

        S1 = S1 & " And [NoInv] <> 'نموذج صنع' And [CodeInv] <> 4"
        If DatabaseType = DBType.MySQL Then S1 = Replace_MySql(S1)

        ' The recordset must be open before rows are loaded, because Add_To_Ti appends to it with
        ' AddNew.
        Open_Rec(dbTemp, TDataRc, "Select * From [" & TTi & "]")
        If DatabaseType = DBType.SqlServer Then
            ' Groups by document header, account and party columns while summing quantities,
            ' totals and returns, giving one row per document and account. VAT is kept only for
            ' CodeInv 6. The date range uses quoted literals here and # delimiters in the Access
            ' branch.
            GSQLCmd = New SqlClient.SqlCommand("Select [Number], [NumInv], [CodeInv], NoInvE , [Date], [Money], [RMoney], [SolM], [Code], [Name], [CCode], [Customer], [Note], [Stock], SGroup , [G_Note], Sum([QtyIn]) AS SQtyIn, Sum([QtyOut]) AS SQtyOut, Sum([GG_Total]) AS SGG_Total, Sum([G_SolRet]) AS SG_SolRet, SSendE , [TypeE], [Gather], CASE WHEN [CodeInv] = 6 THEN [VAT] ELSE 0 END AS SVAT, [SalesMan], [Pay] From Stock_F_G WHERE [Date] >= '" & Format(FDate.Value, R_Date) & "' And [Date] <= '" & Format(TDate.Value, R_Date) & "'" & S1 & " Group By [Number], [NumInv], [CodeInv], NoInvE , [Date], [Money], [RMoney], [SolM], [Code], [Name], [CCode], [Customer], [Note], [Stock], SGroup , [G_Note], SSendE , [TypeE], [Gather], CASE WHEN [CodeInv] = 6 THEN [VAT] ELSE 0 END, [SalesMan], [Pay] Order By [Date], [Number]", GSQLConnection)
            GDR = GSQLCmd.ExecuteReader()
            DT1.Load(GDR)
            GDR.Close()
        ElseIf DatabaseType = DBType.Access Then
            AccessCmd = New OleDb.OleDbCommand("Select [Number], [NumInv], [CodeInv], NoInvE , [Date], [Money], [RMoney], [SolM], [Code], [Name], [CCode], [Customer], [Note], [Stock], SGroup , [G_Note], Sum([QtyIn]) AS SQtyIn, Sum([QtyOut]) AS SQtyOut, Sum([GG_Total]) AS SGG_Total, Sum([G_SolRet]) AS SG_SolRet, SSendE , [TypeE], [Gather], IIf([CodeInv] = 6, [VAT], 0) AS SVAT, [SalesMan], [Pay] From Stock_F_G WHERE [Date] >= #" & Format(FDate.Value, R_Date) & "# And [Date] <= #" & Format(TDate.Value, R_Date) & "#" & S1 & " Group By [Number], [NumInv], [CodeInv], NoInvE , [Date], [Money], [RMoney], [SolM], [Code], [Name], [CCode], [Customer], [Note], [Stock], SGroup , [G_Note], SSendE , [TypeE], [Gather], IIf([CodeInv] = 6, [VAT], 0), [SalesMan], [Pay] Order By [Date], [Number]", AccessConnection)
            AccessDR = AccessCmd.ExecuteReader()
            DT1.Load(AccessDR)
            AccessDR.Close()
        ElseIf DatabaseType = DBType.MySQL Then
            MySQLCmd = New MySql.Data.MySqlClient.MySqlCommand("Select Number, NumInv, CodeInv, NoInvE, Date, Money, RMoney, SolM, Code, Name, CCode, Customer, Note, Stock, SGroup, G_Note, Sum(QtyIn) AS SQtyIn, Sum(QtyOut) AS SQtyOut, Sum(GG_Total) AS SGG_Total, Sum(G_SolRet) AS SG_SolRet, SSendE, TypeE, Gather, CASE WHEN CodeInv = 6 THEN VAT ELSE 0 END AS SVAT, SalesMan, Pay From Stock_F_G WHERE Date >= '" & Format(FDate.Value, R_Date) & "' And Date <= '" & Format(TDate.Value, R_Date) & "'" & S1 & " Group By Number, NumInv, CodeInv, NoInvE, Date, Money, RMoney, SolM, Code, Name, CCode, Customer, Note, Stock, SGroup, G_Note, SSendE, TypeE, Gather, CASE WHEN CodeInv = 6 THEN VAT ELSE 0 END, SalesMan, Pay Order By Date, Number", MySQLConnection)
            MyDR = MySQLCmd.ExecuteReader()
            DT1.Load(MyDR)
            MyDR.Close()
        End If
        ' Err.Number holds the last suppressed error, so any failure in opening or querying marks
        ' the run as failed.
        If Err.Number <> 0 Or TDataRc.State <> 1 Then MoveFailed = True

        For X = 0 To DT1.Rows.Count - 1
            Add_To_Ti(1, X)
            Application.DoEvents()
        Next
        ' Clear removes rows but keeps DT1's columns, so later Loads reuse the same schema.
        DT1.Clear()
        TDataRc.Close()


        ' Walks the database chain: it starts at Users_DataBase, and each database's
        ' Constants.SDataBase names the next one. The walk stops at an empty name or a failed
        ' connection (PassGo false). Older databases are read without the date range, using only
        ' S1 after "[Number] > 0".
        If Check19.Checked = True Then
            Dim Z As Integer = 0, Y As String = Users_DataBase
            Do While Y <> ""
                CN = 0
                OldGeneralConnection(Y, False)
                If PassGo = True Then
                    ' TTi1 is created only on the first successful pass, so every older database
                    ' writes into the same table.
                    If Z = 0 Then
                        TTi1 = Get_TableName()
                        Create_Tables(TTi1, 1)
                    End If
                    Err.Clear()
                    Open_Rec(dbTemp, TDataRc, "Select * From [" & TTi1 & "]")
                    If DatabaseType = DBType.SqlServer Then
                        OldGSQLCmd = New SqlClient.SqlCommand("Select [Number], [NumInv], [CodeInv], NoInvE , [Date], [Money], [RMoney], [SolM], [Code], [Name], [CCode], [Customer], [Note], [Stock], SGroup , [G_Note], Sum([QtyIn]) AS SQtyIn, Sum([QtyOut]) AS SQtyOut, Sum([GG_Total]) AS SGG_Total, Sum([G_SolRet]) AS SG_SolRet, SSendE , [TypeE], [Gather], CASE WHEN [CodeInv] = 6 THEN [VAT] ELSE 0 END AS SVAT, [SalesMan], [Pay] From Stock_F_G WHERE [Number] > 0" & S1 & " Group By [Number], [NumInv], [CodeInv], NoInvE , [Date], [Money], [RMoney], [SolM], [Code], [Name], [CCode], [Customer], [Note], [Stock], SGroup , [G_Note], SSendE , [TypeE], [Gather], CASE WHEN [CodeInv] = 6 THEN [VAT] ELSE 0 END, [SalesMan], [Pay] Order By [Date], [Number]", OldGSQLConnection)
                        OldGDR = OldGSQLCmd.ExecuteReader()
                        DT1.Load(OldGDR)
                        OldGDR.Close()
                    ElseIf DatabaseType = DBType.Access Then
                        OldAccessCmd = New OleDb.OleDbCommand("Select [Number], [NumInv], [CodeInv], NoInvE , [Date], [Money], [RMoney], [SolM], [Code], [Name], [CCode], [Customer], [Note], [Stock], SGroup , [G_Note], Sum([QtyIn]) AS SQtyIn, Sum([QtyOut]) AS SQtyOut, Sum([GG_Total]) AS SGG_Total, Sum([G_SolRet]) AS SG_SolRet, SSendE , [TypeE], [Gather], IIf([CodeInv] = 6, [VAT], 0) AS SVAT, [SalesMan], [Pay] From Stock_F_G WHERE [Number] > 0" & S1 & " Group By [Number], [NumInv], [CodeInv], NoInvE , [Date], [Money], [RMoney], [SolM], [Code], [Name], [CCode], [Customer], [Note], [Stock], SGroup , [G_Note], SSendE , [TypeE], [Gather], IIf([CodeInv] = 6, [VAT], 0), [SalesMan], [Pay] Order By [Date], [Number]", OldAccessConnection)
                        OldAccessDR = OldAccessCmd.ExecuteReader()
                        DT1.Load(OldAccessDR)
                        OldAccessDR.Close()
                    ElseIf DatabaseType = DBType.MySQL Then
                        OldMySQLCmd = New MySql.Data.MySqlClient.MySqlCommand("Select Number, NumInv, CodeInv, NoInvE, Date, Money, RMoney, SolM, Code, Name, CCode, Customer, Note, Stock, SGroup, G_Note, Sum(QtyIn) AS SQtyIn, Sum(QtyOut) AS SQtyOut, Sum(GG_Total) AS SGG_Total, Sum(G_SolRet) AS SG_SolRet, SSendE, TypeE, Gather, CASE WHEN CodeInv = 6 THEN VAT ELSE 0 END AS SVAT, SalesMan, Pay From Stock_F_G WHERE Number > 0" & S1 & " Group By Number, NumInv, CodeInv, NoInvE, Date, Money, RMoney, SolM, Code, Name, CCode, Customer, Note, Stock, SGroup, G_Note, SSendE, TypeE, Gather, CASE WHEN CodeInv = 6 THEN VAT ELSE 0 END, SalesMan, Pay Order By Date, Number", OldMySQLConnection)
                        OldMyDR = OldMySQLCmd.ExecuteReader()
                        DT1.Load(OldMyDR)
                        OldMyDR.Close()
                    End If
                    ' The same failure rule as for the current database, checked separately for
                    ' each older one.
                    If Err.Number <> 0 Or TDataRc.State <> 1 Then MoveFailed = True
                    For X = 0 To DT1.Rows.Count - 1
                        Add_To_Ti(1, X)
                        Application.DoEvents()
                    Next
                    DT1.Clear()
                    TDataRc.Close()
                    ' Z counts successful passes. Y is reset so that a missing SDataBase value
                    ' ends the loop instead of repeating the same database.
                    Z = Z + 1
                    Y = ""
                    If DatabaseType = DBType.SqlServer Then
                        OldGSQLCmd.CommandText = "SELECT * FROM [Constants]"
                        OldGDR = OldGSQLCmd.ExecuteReader
                        OldGDR.Read()
                        Y = OldGDR("SDataBase")
                        OldGDR.Close()
                    ElseIf DatabaseType = DBType.Access Then
                        OldAccessCmd.CommandText = "SELECT * FROM [Constants]"
                        OldAccessDR = OldAccessCmd.ExecuteReader
                        OldAccessDR.Read()
                        Y = OldAccessDR("SDataBase")
                        OldAccessDR.Close()
                    ElseIf DatabaseType = DBType.MySQL Then
                        OldMySQLCmd.CommandText = "SELECT * FROM Constants"
                        OldMyDR = OldMySQLCmd.ExecuteReader
                        OldMyDR.Read()
                        Y = OldMyDR("SDataBase")
                        OldMyDR.Close()
                    End If
                Else
                    Y = ""
                    ' A failed connection ends the loop and lowers Z by one, so if the first
                    ' database fails, Z ends at -1 and no renumbering happens.
                    Z = Z - 1
                End If
                ' All three old connections are closed on every pass, whichever engine was used.
                OldGSQLConnection.Close()
                OldAccessConnection.Close()
                OldMySQLConnection.Close()
            Loop

            ' Each database restarted CN at 1, so the numbers collide across databases. Rewriting
            ' Number in Date, Number order gives one sequence: two rows from one database and
            ' three from another become 1 to 5 by date.
            If Z > 0 Then
                CN = 1
                Open_Rec(dbTemp, TDataRc, "Select * From [" & TTi1 & "] Order By [Date], [Number]")
                Do While TDataRc.EOF = False
                    TDataRc.Fields("Number").Value = CN
                    TDataRc.Update()
                    TDataRc.MoveNext()
                    Application.DoEvents()
                    CN = CN + 1
                Loop
                TDataRc.Close()
            End If
        End If

        dbTemp.Close()
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Fills both checklists with document types. List1 gets only the types the user may see, all
    ''' checked. List2 gets every type, checked only where permitted, so forbidden types start
    ''' unchecked and MoveAC excludes them.
    ''' </summary>
    Private Sub Add_List1()
        On Error Resume Next
        List1.Items.Clear()
        List2.Items.Clear()

        If Users_CheckL(61) = True Then
            List1.Items.Add("Sales", True) : List1.Items.Add("Returned Sales", True)
            List2.Items.Add("Sales", True) : List2.Items.Add("Returned Sales", True)
        Else
            List2.Items.Add("Sales", False) : List2.Items.Add("Returned Sales", False)
        End If

        If Users_CheckL(71) = True Then
            List1.Items.Add("Products Out", True) : List2.Items.Add("Products Out", True)
        Else
            List2.Items.Add("Products Out", False)
        End If

        If Users_EmpChk(31) = True Then
            List1.Items.Add("Returned Out", True) : List2.Items.Add("Returned Out", True)
        Else
            List2.Items.Add("Returned Out", False)
        End If

        If Users_CheckL(51) = True Then
            List1.Items.Add("Products In", True) : List2.Items.Add("Products In", True)
        Else
            List2.Items.Add("Products In", False)
        End If

        If Users_CheckL(101) = True Then
            List1.Items.Add("POS Cash", True) : List2.Items.Add("POS Cash", True)
        Else
            List2.Items.Add("POS Cash", False)
        End If

        If Users_CheckL(81) = True Then
            List1.Items.Add("Collection Of Items", True) : List1.Items.Add("Dismantling Items", True) : List1.Items.Add("Correction Items", True)
            List2.Items.Add("Collection Of Items", True) : List2.Items.Add("Dismantling Items", True) : List2.Items.Add("Correction Items", True)
        Else
            List2.Items.Add("Collection Of Items", False) : List2.Items.Add("Dismantling Items", False) : List2.Items.Add("Correction Items", False)
        End If

        If Users_CheckL(91) = True Then
            List1.Items.Add("Transfers Of Items", True) : List2.Items.Add("Transfers Of Items", True)
        Else
            List2.Items.Add("Transfers Of Items", False)
        End If

        If Users_CheckL(121) = True Then
            List1.Items.Add("Loading", True) : List1.Items.Add("Unloading", True)
            List2.Items.Add("Loading", True) : List2.Items.Add("Unloading", True)
        Else
            List2.Items.Add("Loading", False) : List2.Items.Add("Unloading", False)
        End If

        ' Selecting index 0 assumes at least one entry exists; List2 always receives every type,
        ' and the error handler absorbs a failure on List1.
        List1.SelectedIndex = 0 : List2.SelectedIndex = 0
    End Sub


    Private Sub FrmBAE45_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Get_Dates(FDate.Value, TDate.Value, "Stock_F")
        Read_Text(SalesMan, "Stock_F", "SalesMan")
        Read_SGroup(SGroup)
        Read_Stock(SStock)

        Add_List1()

        ' Read_Money fills SMoney and the two hidden lists; the next line adds one entry to each,
        ' keeping them index-aligned.
        Read_Money(SMoney, LRMoney, LSolM)

        ' "Different" pairs with an empty exchange text and a rate of 1, and selecting it makes
        ' Add_To_Ti keep each row's own currency.
        SMoney.Items.Add("Different") : LRMoney.Items.Add("") : LSolM.Items.Add("1")
        SMoney.Text = "Different"

        SName.Text = "" : SalesMan.Text = ""
        SGroup.Text = tGroup

    End Sub

    ''' <summary>
    ''' The button stays disabled while MoveAC runs because its DoEvents calls would otherwise let a
    ''' second click start a nested run.
    ''' </summary>
    Private Sub CmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdOk.Click
        Dim F As New FrmBNE45
        CmdOk.Enabled = False
        MoveAC()
        CmdOk.Enabled = True
        Text = "Group Statement ..."
        If MoveFailed Then
            MsgBox("The statement data could not be loaded.", MsgBoxStyle.Critical)
            ' DialogResult None keeps the form open when it was shown as a dialog, so the user can
            ' change the choices and retry.
            Me.DialogResult = Windows.Forms.DialogResult.None
            Exit Sub
        End If
        ' The selections are copied into shared variables and the Checks array before FrmBNE45 is
        ' created and shown.
        tColor = SCode.Text & " - " & SName.Text
        tCodeR = SMoney.Text : tGroup = SGroup.Text : F_Date = FDate.Value : T_Date = TDate.Value
        Checks(1) = Check01.Checked : Checks(2) = Check02.Checked : Checks(6) = Check06.Checked
        Checks(10) = Check10.Checked : Checks(19) = Check19.Checked
        tMensure = SalesMan.Text
        ' Users_Check(10) shows the report modeless, leaving it undisposed here; otherwise it is
        ' shown modally and disposed when it closes.
        If Users_Check(10) = True Then
            F.Show(Me)
        Else
            F.ShowDialog(Me)
            F.Dispose()
        End If
    End Sub

    Private Sub CmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCancel.Click
        Close()
    End Sub

    ''' <summary>
    ''' Resolves the typed account code to its name through ACC_A. The name is cleared whenever the
    ''' code is empty or unknown, which also turns off the account filter in MoveAC.
    ''' </summary>
    Private Sub SCode_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SCode.TextChanged
        On Error Resume Next
        If SCode.Text <> "" Then
            Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & SqlText(SCode.Text) & "'", "ACC_A", DS)
            If DS.Tables("ACC_A").Rows.Count > 0 Then
                SName.Text = DS.Tables("ACC_A").Rows(0)("Name").ToString
            Else : SName.Text = ""
            End If
            ' The table is emptied so the next lookup in the shared DS starts with no rows.
            DS.Tables("ACC_A").Clear()
        Else : SName.Text = ""
        End If
    End Sub

    Private Sub SCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SCode.KeyDown
        On Error Resume Next
        ' F4 opens the FrmALE2 picker only with permission 11, pre-filled through tCode and tName.
        ' On OK or Yes, column 1 of the picked row goes into SCode, which fires SCode_TextChanged
        ' to fill the name.
        If e.KeyCode = Keys.F4 And Users_EmpChk(11) = True Then
            Dim F As New FrmALE2, R As Integer
            tCode = Me.SCode.Text : tName = Me.SName.Text
            R = F.ShowDialog(Me)
            If R = DialogResult.OK Or R = DialogResult.Yes Then SCode.Text = F.DG.Item(1, F.DG.CurrentRow.Index).Value
        End If
    End Sub

    Private Sub SMoney_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SMoney.SelectedIndexChanged
        ' Moving both hidden lists to SMoney's index picks the matching exchange text and rate for
        ' the chosen currency.
        LRMoney.SelectedIndex = SMoney.SelectedIndex : LSolM.SelectedIndex = SMoney.SelectedIndex
        SolM.Text = LSolM.Text : RMoney.Text = LRMoney.Text
    End Sub

    Private Sub SolM_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SolM.TextChanged
        ' Keeps the rate from being zero or non-numeric, since Add_To_Ti divides by it when
        ' Users_Check(33) is set. Writing 1 fires this handler again, and it stops there because
        ' Val gives 1.
        If Val(SolM.Text) = 0 Then SolM.Text = 1
    End Sub

    Private Sub SGroup_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SGroup.SelectedIndexChanged
        If SGroup.Text = "" Then
            CmdOk.Enabled = False
        Else : CmdOk.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' A Shift+left click hands List1 to Change_CheckedListBox and replaces the control with the
    ''' list it returns.
    ''' </summary>
    Private Sub List1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles List1.MouseDown
        MyBase.OnMouseDown(e)
        If e.Button = Windows.Forms.MouseButtons.Left Then
            If (ModifierKeys And Keys.Shift) <> 0 Then
                List1 = Change_CheckedListBox(List1)
            End If
        End If
    End Sub
End Class
