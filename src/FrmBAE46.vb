''' <summary>
''' Builds a warehouse statement from the user's choices of date range, stock, account, salesman,
''' currency and document types. MoveAC turns those choices into a SQL filter suffix, runs one
''' grouped query against whichever database type is active, and passes each result row to
''' Add_To_Ti. Add_To_Ti appends the row to a table in a temporary Jet database, converting amounts
''' into the chosen currency. When Check19 is set, MoveAC also walks a chain of older databases,
''' each naming the next in its Constants table, into a second temp table and renumbers it.
''' CmdOk_Click runs MoveAC first and only then copies the settings into shared globals and opens
''' FrmBNE46.
''' </summary>
Public Class FrmBAE46
    ''' <summary>
    ''' Currency conversion factor set by Add_To_Ti for the current row; it is only applied when the
    ''' row's currency differs from a concrete selected currency.
    ''' </summary>
    Dim R1 As Double
    ''' <summary>
    ''' Running row number written to each temp row and shown in the caption; reset per database so
    ''' later rows can be renumbered.
    ''' </summary>
    Dim CN As Integer
    ''' <summary>
    ''' Either ", SGroup" or empty; spliced into both the SELECT and GROUP BY lists so the grouping
    ''' stays valid either way.
    ''' </summary>
    Dim S As String
    ''' <summary>
    ''' WHERE suffix of " And ..." clauses appended after the date or Number condition of every
    ''' query in MoveAC.
    ''' </summary>
    Dim S1 As String
    Dim DS As New DataSet
    Dim DT1 As New DataTable
    Dim Adapt As New SqlClient.SqlDataAdapter
    ''' <summary>
    ''' Recordset on the current temp table; Add_To_Ti appends to whatever table MoveAC last opened
    ''' it on.
    ''' </summary>
    Dim TDataRc As New ADODB.Recordset
    Dim AAdapt As New OleDb.OleDbDataAdapter
    Dim MAdapt As New MySql.Data.MySqlClient.MySqlDataAdapter
    ''' <summary>
    ''' Hidden lists kept index-aligned with SMoney so a currency's rate and second value can be
    ''' picked by the same index.
    ''' </summary>
    Dim LRMoney, LSolM As New ListBox

    ''' <summary>
    ''' Copies row X of DT1 into TDataRc. Under On Error Resume Next a failing field assignment is
    ''' skipped and the row is still saved by Update.
    ''' </summary>
    Private Sub Add_To_Ti(ByVal Sam As Byte, ByVal X As Integer)
        On Error Resume Next

        With TDataRc
            .AddNew()
            CN += 1
            .Fields("Number").Value = CN
            .Fields("NumInv").Value = DT1.Rows(X).Item("Number").ToString
            .Fields("RecInv").Value = DT1.Rows(X).Item("NumInv").ToString
            .Fields("CodeInv").Value = DT1.Rows(X).Item("CodeInv").ToString
            .Fields("NoInv").Value = DT1.Rows(X).Item("NoInvE").ToString
            .Fields("Date").Value = DT1.Rows(X).Item("Date").ToString

            ' Same currency as selected: the amounts are copied unchanged and the form's rate and
            ' RMoney are stored.
            If DT1.Rows(X).Item("Money").ToString = SMoney.Text Then
                .Fields("Money").Value = SMoney.Text
                .Fields("RMoney").Value = RMoney.Text
                .Fields("SolM").Value = Val(SolM.Text)
                .Fields("Total").Value = DT1.Rows(X).Item("SGG_Total").ToString
                .Fields("SolRet").Value = DT1.Rows(X).Item("SG_SolRet").ToString

            Else
                ' Ratio direction depends on Users_Check(33). Example: row SolM 3.75 and form SolM
                ' 1 give R1 = 3.75 when it is True, or about 0.2667 otherwise. SolM_TextChanged
                ' keeps the form value from being zero.
                If Users_Check(33) = True Then
                    R1 = Val(DT1.Rows(X).Item("SolM").ToString) / Val(SolM.Text)
                Else
                    R1 = Val(SolM.Text) / Val(DT1.Rows(X).Item("SolM").ToString)
                End If

                ' "Different" keeps every row in its own currency, so R1 is not applied.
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
                    ' Converted totals are rounded to Users_Digits places. Example: SGG_Total 100
                    ' with R1 = 0.2667 and Users_Digits = 2 gives 26.67.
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
            ' SGroup is only present in DT1 when Check06 added it to the query through S.
            If Check06.Checked = True Then
                .Fields("SGroup").Value = DT1.Rows(X).Item("SGroup").ToString
            Else
                .Fields("SGroup").Value = ""
            End If
            ' The query groups at invoice level, so the item-level fields get neutral defaults.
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
            .Fields("QtyIn").Value = DT1.Rows(X).Item("SQtyIn").ToString
            .Fields("QtyOut").Value = DT1.Rows(X).Item("SQtyOut").ToString
            .Fields("SSend").Value = DT1.Rows(X).Item("SSendE").ToString
            .Fields("Date1").Value = DT1.Rows(X).Item("Date").ToString
            .Fields("Date2").Value = DT1.Rows(X).Item("Date").ToString
            .Fields("Rased1").Value = 0
            .Fields("Rased2").Value = 0
            .Update()
            ' Caption doubles as a progress counter; Application.DoEvents in the caller lets it
            ' repaint.
            Me.Text = "Warehouse Statement ..." & CN
        End With
    End Sub

    ''' <summary>
    ''' Fills the temp tables for the report. Any runtime error jumps to MoveAC_Err, which records
    ''' the first error and resumes, so the later steps and the dbTemp close still run.
    ''' </summary>
    Private Sub MoveAC()
        Dim FailErr As Exception = Nothing
        On Error GoTo MoveAC_Err
        Me.Cursor = Cursors.WaitCursor
        ' Clearing S1 and CN stops a second click from stacking filters or continuing the
        ' numbering.
        S1 = "" : CN = 0

        ' State 1 is the ADODB open state; the temp database is reopened fresh on each run.
        If dbTemp.State = 1 Then dbTemp.Close()
        dbTemp.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\Temp\Temp.mdb")
        TTi = Get_TableName()
        Create_Tables(TTi, 1)

        ' Unless Check09 is set, only rows whose SSend equals one specific stored value are kept.
        If Check09.Checked = False Then S1 &= " And [SSend] = 'مرحل'"
        ' Each unchecked entry in either list excludes that document type by its NoInvE text.
        ' List2 holds every type, so a type left unchecked there is excluded even if List1 lacks
        ' it.
        For I = 0 To List1.Items.Count - 1
            If List1.GetItemChecked(I) = False Then
                S1 &= " And [NoInvE] <> '" & List1.Items(I) & "'"
            End If
        Next

        For I = 0 To List2.Items.Count - 1
            If List2.GetItemChecked(I) = False Then
                S1 &= " And [NoInvE] <> '" & List2.Items(I) & "'"
            End If
        Next

        ' Unless Users_Check(34) is True, SP must be false. SQL Server compares it with the string
        ' 'False', and the other types compare it with the Boolean literal.
        If Users_Check(34) = False And DatabaseType = DBType.SqlServer Then
            S1 &= " And [SP] = 'False'"
        ElseIf Users_Check(34) = False And DatabaseType <> DBType.SqlServer Then
            S1 &= " And [SP] = False"
        End If

        ' Each Pay choice accepts either of two stored spellings; any other text adds no filter.
        If Pay.Text = "Valid" Then
            S1 &= " And ([Pay] = 'صالحة' Or [Pay] = 'Valid')"
        ElseIf Pay.Text = "InValid" Then
            S1 &= " And ([Pay] = 'تالفة' Or [Pay] = 'InValid')"
        End If

        If Check06.Checked = True Then
            S = ", SGroup"
        Else
            S = ""
        End If

        ' SName is only non-empty when SCode_TextChanged found the code in ACC_A, so an unknown
        ' code adds no account filter.
        If SName.Text <> "" Then
            S1 &= " And [Code] = '" & Replace(SCode.Text, "'", "''") & "'"
        End If

        If SGroup.Text <> "" Then
            S1 &= " And [SGroup] = '" & Replace(SGroup.Text, "'", "''") & "'"
        End If

        If SalesMan.Text <> "" Then
            S1 &= " And [SalesMan] = '" & Replace(SalesMan.Text, "'", "''") & "'"
        End If

        ' Stock is always filtered. SStock_SelectedIndexChanged disables OK when the selection
        ' leaves it empty.
        S1 &= " And [Stock] = '" & Replace(SStock.Text, "'", "''") & "'"

        S1 &= " And [NoInv] <> 'نموذج صنع' And [CodeInv] <> 4"

        ' S1 is written with bracketed names, so it goes through Replace_MySql before the MySQL
        ' query uses it.
        If DatabaseType = DBType.MySQL Then S1 = Replace_MySql(S1)

        Open_Rec(dbTemp, TDataRc, "Select * From [" & TTi & "]")

        If DatabaseType = DBType.SqlServer Then
            ' Sums quantities and totals per invoice, account and attribute combination in the
            ' date range. SVAT is VAT only for CodeInv 6. Dates are quoted here, wrapped in # for
            ' Access, and left unbracketed for MySQL.
            GSQLCmd = New SqlClient.SqlCommand("Select [Number], [NumInv], [CodeInv], NoInvE , [Date], [Money], [RMoney], [SolM], [Code], [Name], [CCode], [Customer], [Note], [Stock]" & S & ", [G_Note], Sum([QtyIn]) AS SQtyIn, Sum([QtyOut]) AS SQtyOut, Sum([GG_Total]) AS SGG_Total, Sum([G_SolRet]) AS SG_SolRet, SSendE , [TypeE], [Gather], CASE WHEN [CodeInv] = 6 THEN [VAT] ELSE 0 END AS SVAT, [SalesMan], [Pay] From Stock_F_G WHERE [Date] >= '" & Format(FDate.Value, R_Date) & "' And [Date] <= '" & Format(TDate.Value, R_Date) & "'" & S1 & " Group By [Number], [NumInv], [CodeInv], NoInvE , [Date], [Money], [RMoney], [SolM], [Code], [Name], [CCode], [Customer], [Note], [Stock]" _
                                             & S & ", [G_Note], SSendE , [TypeE], [Gather], CASE WHEN [CodeInv] = 6 THEN [VAT] ELSE 0 END, [SalesMan], [Pay] Order By [Date], [Number]", GSQLConnection)
            GDR = GSQLCmd.ExecuteReader

            ' Loading into the form-level DT1 lets Add_To_Ti read the rows by index.
            DT1.Load(GDR)
            GDR.Close()

        ElseIf DatabaseType = DBType.Access Then
            AccessCmd = New OleDb.OleDbCommand("Select [Number], [NumInv], [CodeInv], NoInvE , [Date], [Money], [RMoney], [SolM], [Code], [Name], [CCode], [Customer], [Note], [Stock]" & S & ", [G_Note], Sum([QtyIn]) AS SQtyIn, Sum([QtyOut]) AS SQtyOut, Sum([GG_Total]) AS SGG_Total, Sum([G_SolRet]) AS SG_SolRet, SSendE , [TypeE], [Gather], IIf([CodeInv] = 6, [VAT], 0) AS SVAT, [SalesMan], [Pay] From Stock_F_G WHERE [Date] >= #" & Format(FDate.Value, R_Date) & "# And [Date] <= #" & Format(TDate.Value, R_Date) & "#" & S1 & " Group By [Number], [NumInv], [CodeInv], NoInvE , [Date], [Money], [RMoney], [SolM], [Code], [Name], [CCode], [Customer], [Note], [Stock]" _
                                               & S & ", [G_Note], SSendE , [TypeE], [Gather], IIf([CodeInv] = 6, [VAT], 0), [SalesMan], [Pay] Order By [Date], [Number]", AccessConnection)
            AccessDR = AccessCmd.ExecuteReader
            DT1.Load(AccessDR)
            AccessDR.Close()
        ElseIf DatabaseType = DBType.MySQL Then
            MySQLCmd = New MySql.Data.MySqlClient.MySqlCommand("Select Number, NumInv, CodeInv, NoInvE, Date, Money, RMoney, SolM, Code, Name, CCode, Customer, Note, Stock" & S & ", G_Note, Sum(QtyIn) AS SQtyIn, Sum(QtyOut) AS SQtyOut, Sum(GG_Total) AS SGG_Total, Sum(G_SolRet) AS SG_SolRet, SSendE, TypeE, Gather, CASE WHEN CodeInv = 6 THEN VAT ELSE 0 END AS SVAT, SalesMan, Pay" & _
                " From Stock_F_G WHERE Date >= '" & Format(FDate.Value, R_Date) & "' And Date <= '" & Format(TDate.Value, R_Date) & "'" & S1 & " Group By Number, NumInv, CodeInv, NoInvE, Date, Money, RMoney, SolM, Code, Name, CCode, Customer, Note, Stock" & S & ", G_Note, SSendE, TypeE, Gather, CASE WHEN CodeInv = 6 THEN VAT ELSE 0 END, SalesMan, Pay Order By Date, Number", MySQLConnection)
            MyDR = MySQLCmd.ExecuteReader
            DT1.Load(MyDR)
            MyDR.Close()
        End If

        For J = 0 To DT1.Rows.Count - 1
            Add_To_Ti(1, J)
            Application.DoEvents()
        Next
        ' Clearing DT1 matters because the next Load would otherwise add to the rows already
        ' copied.
        DT1.Clear()
        TDataRc.Close()

        ' Starts from Users_DataBase and follows each database's SDataBase value until a name is
        ' empty or a connection fails.
        If Check19.Checked = True Then
            Dim BB As Integer = 0, OldDataBase As String = Users_DataBase
            While OldDataBase <> ""
                ' Numbering restarts per database; the pass under BB > 0 makes it continuous
                ' again.
                CN = 0
                OldGeneralConnection(OldDataBase, False)
                If PassGo = True Then
                    ' TTi1 is created once, on the first pass that connects, and collects rows
                    ' from every database in the chain.
                    If BB = 0 Then
                        TTi1 = Get_TableName()
                        Create_Tables(TTi1, 1)
                    End If

                    Open_Rec(dbTemp, TDataRc, "Select * From [" & TTi1 & "]")
                    If DatabaseType = DBType.SqlServer Then
                        ' Old databases are read with no date range; Number > 0 just anchors the
                        ' shared S1 suffix.
                        OldGSQLCmd = New SqlClient.SqlCommand("Select [Number], [NumInv], [CodeInv], NoInvE , [Date], [Money], [RMoney], [SolM], [Code], [Name], [CCode], [Customer], [Note], [Stock]" & S & ", [G_Note], Sum([QtyIn]) AS SQtyIn, Sum([QtyOut]) AS SQtyOut, Sum([GG_Total]) AS SGG_Total, Sum([G_SolRet]) AS SG_SolRet, SSendE , [TypeE], [Gather], CASE WHEN [CodeInv] = 6 THEN [VAT] ELSE 0 END AS SVAT, [SalesMan], [Pay] From Stock_F_G WHERE [Number] > 0" & S1 & " Group By [Number], [NumInv], [CodeInv], NoInvE , [Date], [Money], [RMoney], [SolM], [Code], [Name], [CCode], [Customer], [Note], [Stock]" _
                                       & S & ", [G_Note], SSendE , [TypeE], [Gather], CASE WHEN [CodeInv] = 6 THEN [VAT] ELSE 0 END, [SalesMan], [Pay] Order By [Date], [Number]", OldGSQLConnection)
                        OldGDR = OldGSQLCmd.ExecuteReader

                        DT1.Load(OldGDR)
                        OldGDR.Close()

                    ElseIf DatabaseType = DBType.Access Then
                        OldAccessCmd = New OleDb.OleDbCommand("Select [Number], [NumInv], [CodeInv], NoInvE , [Date], [Money], [RMoney], [SolM], [Code], [Name], [CCode], [Customer], [Note], [Stock]" & S & ", [G_Note], Sum([QtyIn]) AS SQtyIn, Sum([QtyOut]) AS SQtyOut, Sum([GG_Total]) AS SGG_Total, Sum([G_SolRet]) AS SG_SolRet, SSendE , [TypeE], [Gather], IIf([CodeInv] = 6, [VAT], 0) AS SVAT, [SalesMan], [Pay] From Stock_F_G WHERE [Number] > 0" & S1 & " Group By [Number], [NumInv], [CodeInv], NoInvE , [Date], [Money], [RMoney], [SolM], [Code], [Name], [CCode], [Customer], [Note], [Stock]" _
                                                & S & ", [G_Note], SSendE , [TypeE], [Gather], IIf([CodeInv] = 6, [VAT], 0), [SalesMan], [Pay] Order By [Date], [Number]", OldAccessConnection)
                        OldAccessDR = OldAccessCmd.ExecuteReader
                        DT1.Load(OldAccessDR)
                        OldAccessDR.Close()

                    ElseIf DatabaseType = DBType.MySQL Then
                        OldMySQLCmd = New MySql.Data.MySqlClient.MySqlCommand("Select Number, NumInv, CodeInv, NoInvE, Date, Money, RMoney, SolM, Code, Name, CCode, Customer, Note, Stock" & S & ", G_Note, Sum(QtyIn) AS SQtyIn, Sum(QtyOut) AS SQtyOut, Sum(GG_Total) AS SGG_Total, Sum(G_SolRet) AS SG_SolRet, SSendE, TypeE, Gather, CASE WHEN CodeInv = 6 THEN VAT ELSE 0 END AS SVAT, SalesMan, Pay" & _
                " From Stock_F_G WHERE Number > 0" & S1 & " Group By Number, NumInv, CodeInv, NoInvE, Date, Money, RMoney, SolM, Code, Name, CCode, Customer, Note, Stock" & S & ", G_Note, SSendE, TypeE, Gather, CASE WHEN CodeInv = 6 THEN VAT ELSE 0 END, SalesMan, Pay Order By Date, Number", OldMySQLConnection)
                        OldMyDR = OldMySQLCmd.ExecuteReader
                        DT1.Load(OldMyDR)
                        OldMyDR.Close()
                    End If

                    For J = 0 To DT1.Rows.Count - 1
                        Add_To_Ti(1, J)
                        Application.DoEvents()
                    Next
                    DT1.Clear()
                    TDataRc.Close()

                    BB += 1
                    ' A missing or empty next name only ends the walk; it fails no statement.
                    OldDataBase = "" : Dim Kept As Exception = FailErr
                    ' Only the first Constants row is read; its SDataBase names the next database
                    ' to visit.
                    If DatabaseType = DBType.SqlServer Then
                        OldGSQLCmd.CommandText = "SELECT * FROM [Constants]"
                        OldGDR = OldGSQLCmd.ExecuteReader
                        OldGDR.Read()
                        OldDataBase = OldGDR.Item("SDataBase")
                        OldGDR.Close()
                    ElseIf DatabaseType = DBType.Access Then
                        OldAccessCmd.CommandText = "SELECT * FROM [Constants]"
                        OldAccessDR = OldAccessCmd.ExecuteReader
                        OldAccessDR.Read()
                        OldDataBase = OldAccessDR.Item("SDataBase")
                        OldAccessDR.Close()
                    ElseIf DatabaseType = DBType.MySQL Then
                        OldMySQLCmd.CommandText = "SELECT * FROM Constants"
                        OldMyDR = OldMySQLCmd.ExecuteReader
                        OldMyDR.Read()
                        OldDataBase = OldMyDR.Item("SDataBase")
                        OldMyDR.Close()
                    End If
                    FailErr = Kept

                Else
                    ' A failed connection ends the walk and takes one off BB, so the renumbering
                    ' below runs only while BB stays positive.
                    OldDataBase = "" : BB -= 1
                End If
                ' All three old connections are closed whichever type was used, so the next
                ' OldGeneralConnection starts from closed connections.
                OldGSQLConnection.Close() : OldAccessConnection.Close() : OldMySQLConnection.Close()
            End While

            ' Renumbers TTi1 rows 1..n in Date, Number order. Example: two databases with 3 and 2
            ' rows stored 1,2,3,1,2; afterwards the numbers run 1 to 5 by date.
            If BB > 0 Then
                CN = 1
                Open_Rec(dbTemp, TDataRc, "Select * From [" & TTi1 & "] Order By [Date], [Number]")
                While TDataRc.EOF = False
                    TDataRc.Fields("Number").Value = CN
                    TDataRc.Update()
                    TDataRc.MoveNext()
                    Application.DoEvents() : CN += 1
                End While
                TDataRc.Close()
            End If
        End If

        dbTemp.Close()

        Me.Cursor = Cursors.Default
        If FailErr IsNot Nothing Then
            ' Handling is switched off first so the Throw reaches CmdOk_Click instead of landing
            ' in MoveAC_Err.
            On Error GoTo 0
            Throw FailErr
        End If
        Exit Sub

MoveAC_Err:
        ' The first error is kept and the remaining steps still run, so the temp database is
        ' closed before it is reported to the caller.
        If FailErr Is Nothing Then FailErr = Err.GetException()
        Resume Next
    End Sub

    ''' <summary>
    ''' Builds the two type checklists. List1 gets only the types the Users_CheckL and Users_EmpChk
    ''' checks allow, all checked. List2 gets every type, checked only when allowed, so the
    ''' disallowed types are filtered out in MoveAC.
    ''' </summary>
    Private Sub Add_List1()
        On Error Resume Next
        List1.Items.Clear()
        List2.Items.Clear()

        If Users_CheckL(61) = True Then
            List1.Items.Add("Sales", True)
            List1.Items.Add("Returned Sales", True)
            List2.Items.Add("Sales", True)
            List2.Items.Add("Returned Sales", True)
        Else
            List2.Items.Add("Sales", False)
            List2.Items.Add("Returned Sales", False)
        End If

        If Users_CheckL(71) = True Then
            List1.Items.Add("Products Out", True)
            List2.Items.Add("Products Out", True)
        Else
            List2.Items.Add("Products Out", False)
        End If

        ' This type is gated by Users_EmpChk(31) rather than Users_CheckL.
        If Users_EmpChk(31) = True Then
            List1.Items.Add("Returned Out", True)
            List2.Items.Add("Returned Out", True)
        Else
            List2.Items.Add("Returned Out", False)
        End If

        If Users_CheckL(51) = True Then
            List1.Items.Add("Products In", True)
            List2.Items.Add("Products In", True)
        Else
            List2.Items.Add("Products In", False)
        End If

        If Users_CheckL(101) = True Then
            List1.Items.Add("POS Cash", True)
            List2.Items.Add("POS Cash", True)
        Else
            List2.Items.Add("POS Cash", False)
        End If

        If Users_CheckL(81) = True Then
            List1.Items.Add("Collection Of Items", True)
            List1.Items.Add("Dismantling Items", True)
            List1.Items.Add("Correction Items", True)
            List2.Items.Add("Collection Of Items", True)
            List2.Items.Add("Dismantling Items", True)
            List2.Items.Add("Correction Items", True)
        Else
            List2.Items.Add("Collection Of Items", False)
            List2.Items.Add("Dismantling Items", False)
            List2.Items.Add("Correction Items", False)
        End If

        If Users_CheckL(91) = True Then
            List1.Items.Add("Transfers Of Items", True)
            List2.Items.Add("Transfers Of Items", True)
        Else
            List2.Items.Add("Transfers Of Items", False)
        End If

        If Users_CheckL(121) = True Then
            List1.Items.Add("Loading", True)
            List1.Items.Add("Unloading", True)

            List2.Items.Add("Loading", True)
            List2.Items.Add("Unloading", True)
        Else
            List2.Items.Add("Loading", False)
            List2.Items.Add("Unloading", False)
        End If

        ' If List1 received no entries, the failing assignment is skipped by On Error Resume Next
        ' and List2 is still set.
        List1.SelectedIndex = 0 : List2.SelectedIndex = 0
    End Sub

    Private Sub FrmBAE46_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Sets the default date range and fills the salesman, group and stock lists from stored
        ' data.
        Get_Dates(FDate.Value, TDate.Value, "Stock_F")
        Read_Text(SalesMan, "Stock_F", "SalesMan") : Read_SGroup(SGroup) : Read_Stock(SStock)
        Add_List1()

        Read_Money(SMoney, LRMoney, LSolM)
        ' "Different" is added to all three parallel lists at once to keep their indexes aligned;
        ' its rate is 1 and its RMoney is empty.
        SMoney.Items.Add("Different") : LRMoney.Items.Add("") : LSolM.Items.Add("1")
        SMoney.Text = "Different"

        ' The stock defaults to the shared tGroup, which CmdOk_Click writes back after each
        ' successful run.
        SName.Text = "" : SalesMan.Text = "" : SStock.Text = tGroup
    End Sub

    Private Sub CmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdOk.Click
        Dim FrmBNE46 As New FrmBNE46
        ' The button stays disabled while MoveAC runs and is re-enabled in Finally, even when the
        ' error path exits early.
        CmdOk.Enabled = False
        Try
            MoveAC()
        Catch ex As Exception
            Me.Text = "Warehouse Statement ..."
            MsgBox(ex.Message)
            Exit Sub
        Finally
            CmdOk.Enabled = True
        End Try
        Me.Text = "Warehouse Statement ..."

        ' The report settings travel through shared globals, set only after the temp tables were
        ' built without error.
        tColor = SCode.Text & " - " & SName.Text
        tCodeR = SMoney.Text : tGroup = SStock.Text : F_Date = FDate.Value : T_Date = TDate.Value
        Checks(1) = Check01.Checked : Checks(2) = Check02.Checked : Checks(6) = Check06.Checked : Checks(10) = Check10.Checked : Checks(19) = Check19.Checked : tMensure = SalesMan.Text

        ' Users_Check(10) chooses a modeless report instead of a modal one.
        If Users_Check(10) = True Then
            FrmBNE46.Show(Me)
        Else
            FrmBNE46.ShowDialog(Me)
        End If
    End Sub

    Private Sub CmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Resolves the typed account code to its name in ACC_A. The table is cleared after each lookup
    ''' so the next one starts empty.
    ''' </summary>
    Private Sub SCode_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SCode.TextChanged
        On Error Resume Next
        If SCode.Text <> "" Then
            Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & Replace(SCode.Text, "'", "''") & "'", "ACC_A", DS)
            If DS.Tables("ACC_A").Rows.Count > 0 Then
                SName.Text = DS.Tables("ACC_A").Rows(0).Item("Name").ToString
            Else
                SName.Text = ""
            End If
            DS.Tables("ACC_A").Clear()
        Else
            SName.Text = ""
        End If
    End Sub

    Private Sub SCode_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SCode.KeyDown
        On Error Resume Next
        ' F4 opens the FrmALE2 picker when Users_EmpChk(11) allows it, passing the current code
        ' and name through tCode and tName.
        If e.KeyCode = Keys.F4 And Users_EmpChk(11) = True Then
            Dim FrmALE2 As New FrmALE2
            tCode = SCode.Text : tName = SName.Text

            Dim Rs As Integer = FrmALE2.ShowDialog(Me)
            If Rs = Windows.Forms.DialogResult.OK Or Rs = Windows.Forms.DialogResult.Yes Then
                ' Column 1 of the picker's current row becomes the code, and SCode_TextChanged
                ' then fills SName.
                SCode.Text = FrmALE2.DG.Item(1, FrmALE2.DG.CurrentRow.Index).Value
            End If
        End If
    End Sub

    Private Sub SMoney_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SMoney.SelectedIndexChanged
        ' Keeps rate and RMoney in step with the chosen currency. Example: selecting the third
        ' currency takes the third entry of LSolM and LRMoney.
        LRMoney.SelectedIndex = SMoney.SelectedIndex : LSolM.SelectedIndex = SMoney.SelectedIndex
        SolM.Text = LSolM.Text : RMoney.Text = LRMoney.Text
    End Sub

    Private Sub SolM_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SolM.TextChanged
        ' SolM is a divisor in Add_To_Ti, so zero or non-numeric text becomes 1. The re-raised
        ' event then stops because Val("1") is 1.
        If Val(SolM.Text) = 0 Then SolM.Text = 1
    End Sub

    Private Sub SStock_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SStock.SelectedIndexChanged
        If SStock.Text = "" Then CmdOk.Enabled = False Else CmdOk.Enabled = True
    End Sub

    Private Sub List1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles List1.MouseDown
        MyBase.OnMouseDown(e)

        ' A Shift+left click hands List1 to Change_CheckedListBox and stores the returned list
        ' back in List1.
        If e.Button = MouseButtons.Left Then
            If (ModifierKeys And Keys.Shift) <> 0 Then
                List1 = Change_CheckedListBox(List1)
            End If
        End If
    End Sub
End Class
