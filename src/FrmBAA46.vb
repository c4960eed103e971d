' Builds a stock-movement report for one chosen stock: it turns the form's filters into a WHERE
' fragment and runs a grouped query on Stock_F_G for whichever of SQL Server, Access or MySQL is
' active. Each result row is copied through an ADODB recordset into a new table in a local Jet
' temp database. When Check19 is checked, it also follows a chain of databases, each naming the
' next in its Constants table, and gathers their rows into a second temp table that is renumbered
' by date. CmdOk runs MoveAC, then on success stores the selections in shared variables and opens
' FrmBNA46. S, S1 and DT1 are reused for every database queried, CN numbers the rows written, and
' MoveFailed tells CmdOk whether to open the viewer.
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient
Public Class FrmBAA46
    ''' <summary>
    ''' R1 is the currency ratio for the current row, CN the running row number, S the optional
    ''' SGroup column text and S1 the accumulated filter conditions; DT1 holds one query result at a
    ''' time and is cleared after its rows are copied.
    ''' </summary>
    Dim R1 As Double, CN As Integer, S As String, S1 As String, DS As New DataSet, DT1 As New DataTable
    ''' <summary>
    ''' TDataRc is opened on the temp table that Add_To_Ti appends to.
    ''' </summary>
    Dim Adapt As New SqlDataAdapter, TDataRc As New ADODB.Recordset, AAdapt As New OleDbDataAdapter
    ''' <summary>
    ''' LRMoney and LSolM are hidden lists kept index-aligned with SMoney, so one index yields a
    ''' currency together with its RMoney and SolM values.
    ''' </summary>
    Dim MAdapt As New MySqlDataAdapter, LRMoney As New ListBox, LSolM As New ListBox
    ''' <summary>
    ''' Set by MoveAC and read by CmdOk_Click to decide whether the viewer is opened.
    ''' </summary>
    Dim MoveFailed As Boolean
    ''' <summary>
    ''' Appends DT1 row X to TDataRc as a new record numbered with the next CN. Under On Error
    ''' Resume Next, a field assignment that fails is passed over and the remaining fields are still
    ''' written.
    ''' </summary>
    Private Sub Add_To_Ti(ByVal Sam As Byte, ByVal X As Integer)
        On Error Resume Next
        With TDataRc
            .AddNew()
            ' CN is incremented before use and MoveAC resets it to 0, so the first row of a run
            ' gets Number 1.
            CN = CN + 1
            .Fields("Number").Value = CN
            ' The temp table's NumInv receives the source Number, and RecInv receives the source
            ' NumInv.
            .Fields("NumInv").Value = DT1.Rows(X).Item("Number").ToString
            .Fields("RecInv").Value = DT1.Rows(X).Item("NumInv").ToString
            .Fields("CodeInv").Value = DT1.Rows(X).Item("CodeInv").ToString
            .Fields("NoInv").Value = DT1.Rows(X).Item("NoInv").ToString
            .Fields("Date").Value = DT1.Rows(X).Item("Date").ToString
            ' A row already in the selected currency is copied unconverted, but it takes the
            ' currency, RMoney and SolM shown on the form.
            If DT1.Rows(X).Item("Money").ToString = SMoney.Text Then
                .Fields("Money").Value = SMoney.Text
                .Fields("RMoney").Value = RMoney.Text
                .Fields("SolM").Value = Val(SolM.Text)
                .Fields("Total").Value = DT1.Rows(X).Item("SGG_Total").ToString
                .Fields("SolRet").Value = DT1.Rows(X).Item("SG_SolRet").ToString
            Else
                ' Users_Check(33) sets the direction of the ratio. With a row SolM of 1500 and
                ' SolM.Text of 1, the flag gives R1 = 1500 and a total of 10 becomes 15000;
                ' without the flag R1 = 1/1500.
                If Users_Check(33) Then
                    R1 = Val(DT1.Rows(X).Item("SolM").ToString) / Val(SolM.Text)
                Else
                    R1 = Val(SolM.Text) / Val(DT1.Rows(X).Item("SolM").ToString)
                End If
                ' This is the entry appended to SMoney at load, which is also the default. Each
                ' row then keeps its own currency, rate and amounts, and R1 is not applied.
                If SMoney.Text = "مختلفة" Then
                    .Fields("Money").Value = DT1.Rows(X).Item("Money").ToString
                    .Fields("RMoney").Value = DT1.Rows(X).Item("RMoney").ToString
                    .Fields("SolM").Value = DT1.Rows(X).Item("SolM").ToString
                    .Fields("Total").Value = DT1.Rows(X).Item("SGG_Total").ToString
                    .Fields("SolRet").Value = DT1.Rows(X).Item("SG_SolRet").ToString
                Else
                    .Fields("Money").Value = SMoney.Text
                    .Fields("RMoney").Value = RMoney.Text
                    .Fields("SolM").Value = Val(SolM.Text)
                    ' For example, an SGG_Total of 12.5 with R1 = 0.2 and Users_Digits = 2 stores
                    ' 2.5.
                    .Fields("Total").Value = Math.Round(DT1.Rows(X).Item("SGG_Total").ToString * R1, Users_Digits)
                    .Fields("SolRet").Value = Math.Round(DT1.Rows(X).Item("SG_SolRet").ToString * R1, Users_Digits)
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
            ' The query selects SGroup only when Check06 is checked (through S), so the column is
            ' read only in that case.
            If Check06.Checked Then
                .Fields("SGroup").Value = DT1.Rows(X).Item("SGroup").ToString
            Else
                .Fields("SGroup").Value = ""
            End If

            ' The query groups without item columns, so the item-level fields are filled with
            ' zeros and blanks.
            .Fields("NumCodeI").Value = 0
            .Fields("UPrice").Value = 0
            .Fields("CodeI").Value = ""
            .Fields("NameI").Value = ""
            .Fields("Type").Value = ""
            .Fields("Serial").Value = ""
            ' Note takes the row's G_Note, while NoteA above takes the row's Note.
            .Fields("Note").Value = DT1.Rows(X).Item("G_Note").ToString
            .Fields("Mensure").Value = ""
            .Fields("Color").Value = ""
            .Fields("Discount").Value = 0
            .Fields("VAT").Value = 0
            ' These are the summed quantities produced by the grouped query.
            .Fields("QtyIn").Value = DT1.Rows(X).Item("SQtyIn").ToString
            .Fields("QtyOut").Value = DT1.Rows(X).Item("SQtyOut").ToString
            .Fields("SSend").Value = DT1.Rows(X).Item("SSend").ToString
            ' Both date fields receive the document date.
            .Fields("Date1").Value = DT1.Rows(X).Item("Date").ToString
            .Fields("Date2").Value = DT1.Rows(X).Item("Date").ToString
            .Fields("Rased1").Value = 0
            .Fields("Rased2").Value = 0
            ' Update commits the record, and the title shows the running count as progress.
            .Update()
            Me.Text = "حركة مستودع محدد ..." & CN
        End With
    End Sub
    ''' <summary>
    ''' Fills the temp table(s) for the current filters. It runs on the UI thread and calls DoEvents
    ''' while copying; on a first-stage error it shows a message, sets MoveFailed and returns early.
    ''' </summary>
    Private Sub MoveAC()
        On Error Resume Next
        Me.Cursor = Cursors.WaitCursor
        S1 = ""
        CN = 0
        ' The temp connection is closed if open, so each run starts on a fresh connection to
        ' Temp.mdb.
        If dbTemp.State = 1 Then dbTemp.Close()
        dbTemp.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\Temp\Temp.mdb")
        ' Each run gets a new table, created by Create_Tables with layout 1, in the global TTi.
        TTi = Get_TableName()
        Create_Tables(TTi, 1)
        ' Unless Check09 is checked, only rows whose SSend equals the fixed marker text are kept.
        If Not Check09.Checked Then S1 &= " And [SSend] = 'مرحل'"
        Dim J As Integer, I As Integer, X As Integer
        ' Each unchecked item in either list excludes rows whose NoInv equals that item's text. A
        ' kind added to List2 unchecked is therefore excluded unless the user checks it.
        For J = 0 To List1.Items.Count - 1
            If Not List1.GetItemChecked(J) Then S1 &= " And [NoInv] <> '" & List1.Items(J) & "'"
        Next
        For I = 0 To List2.Items.Count - 1
            If Not List2.GetItemChecked(I) Then S1 &= " And [NoInv] <> '" & List2.Items(I) & "'"
        Next
        ' Without Users_Check(34), rows are restricted by SP. SQL Server compares it to the string
        ' 'False' and the other engines to the boolean literal; with the right, there is no SP
        ' filter.
        If Not Users_Check(34) And DatabaseType = DBType.SqlServer Then
            S1 &= " And [SP] = 'False'"
        ElseIf Not Users_Check(34) And DatabaseType <> DBType.SqlServer Then
            S1 &= " And [SP] = False"
        End If
        ' Each Pay choice matches either of two stored labels; any other Pay text adds no filter.
        If Pay.Text = "صالحة" Then
            S1 &= " And ([Pay] = 'صالحة' Or [Pay] = 'Valid')"
        ElseIf Pay.Text = "تالفة" Then
            S1 &= " And ([Pay] = 'تالفة' Or [Pay] = 'InValid')"
        End If
        ' S is inserted into both the select list and the Group By, so the two stay in step.
        If Check06.Checked Then S = ", SGroup" Else S = ""
        ' SName is filled only when SCode matches an account (see SCode_TextChanged), so the code
        ' filter applies only to a resolved code. Quotes are doubled before the text is embedded.
        If SName.Text <> "" Then S1 &= " And [Code] = '" & Replace(SCode.Text, "'", "''") & "'"
        If SGroup.Text <> "" Then S1 &= " And [SGroup] = '" & Replace(SGroup.Text, "'", "''") & "'"
        If SalesMan.Text <> "" Then S1 &= " And [SalesMan] = '" & Replace(SalesMan.Text, "'", "''") & "'"
        ' The stock filter is always added; CmdOk is enabled only once a stock is selected.
        S1 &= " And [Stock] = '" & Replace(SStock.Text, "'", "''") & "'"
        ' One NoInv text and CodeInv 4 are always excluded.
        S1 &= " And [NoInv] <> 'نموذج صنع' And [CodeInv] <> 4"
        ' S1 is built with bracketed names; on MySQL it goes through Replace_MySql, and the MySQL
        ' statements below are written without brackets.
        If DatabaseType = DBType.MySQL Then S1 = Replace_MySql(S1)
        ' Opens the recordset on the new, empty table so Add_To_Ti can append to it.
        Open_Rec(dbTemp, TDataRc, "Select * From [" & TTi & "]")
        ' The three branches run the same query. They differ in date delimiters (# for Access),
        ' IIf versus CASE, and bracketing. Quantities and totals are summed per document and
        ' account line, and SVAT carries VAT only when CodeInv is 6.
        If DatabaseType = DBType.SqlServer Then
            GSQLCmd = New SqlCommand("Select [Number], [NumInv], [CodeInv], [NoInv], [Date], [Money], [RMoney], [SolM], [Code], [Name], [CCode], [Customer], [Note], [Stock]" _
                                     & S & ", [G_Note], Sum([QtyIn]) AS SQtyIn, Sum([QtyOut]) AS SQtyOut, Sum([GG_Total]) AS SGG_Total, Sum([G_SolRet]) AS SG_SolRet, [SSend], [TypeE], [Gather], CASE WHEN [CodeInv] = 6 THEN [VAT] ELSE 0 END AS SVAT, [SalesMan], [Pay] From Stock_F_G" _
                                     & " WHERE [Date] >= '" & Format(FDate.Value, R_Date) & "'" _
                                     & " And [Date] <= '" & Format(TDate.Value, R_Date) & "'" _
                                     & S1 & " Group By [Number], [NumInv], [CodeInv], [NoInv], [Date], [Money], [RMoney], [SolM], [Code], [Name], [CCode], [Customer], [Note], [Stock]" _
                                     & S & ", [G_Note], [SSend], [TypeE], [Gather], CASE WHEN [CodeInv] = 6 THEN [VAT] ELSE 0 END, [SalesMan], [Pay] Order By [Date], [Number]", GSQLConnection)
            GDR = GSQLCmd.ExecuteReader()
            DT1.Load(GDR)
            GDR.Close()
        ElseIf DatabaseType = DBType.Access Then
            AccessCmd = New OleDbCommand("Select [Number], [NumInv], [CodeInv], [NoInv], [Date], [Money], [RMoney], [SolM], [Code], [Name], [CCode], [Customer], [Note], [Stock]" _
                                         & S & ", [G_Note], Sum([QtyIn]) AS SQtyIn, Sum([QtyOut]) AS SQtyOut, Sum([GG_Total]) AS SGG_Total, Sum([G_SolRet]) AS SG_SolRet, [SSend], [TypeE], [Gather], IIf([CodeInv] = 6, [VAT], 0) AS SVAT, [SalesMan], [Pay] From Stock_F_G" _
                                         & " WHERE [Date] >= #" & Format(FDate.Value, R_Date) & "#" _
                                         & " And [Date] <= #" & Format(TDate.Value, R_Date) & "#" _
                                         & S1 & " Group By [Number], [NumInv], [CodeInv], [NoInv], [Date], [Money], [RMoney], [SolM], [Code], [Name], [CCode], [Customer], [Note], [Stock]" _
                                         & S & ", [G_Note], [SSend], [TypeE], [Gather], IIf([CodeInv] = 6, [VAT], 0), [SalesMan], [Pay] Order By [Date], [Number]", AccessConnection)
            AccessDR = AccessCmd.ExecuteReader()
            DT1.Load(AccessDR)
            AccessDR.Close()
        ElseIf DatabaseType = DBType.MySQL Then
            MySQLCmd = New MySqlCommand("Select Number, NumInv, CodeInv, NoInv , Date, Money, RMoney, SolM, Code, Name, CCode, Customer, Note, Stock" _
                                        & S & ", G_Note, Sum(QtyIn) AS SQtyIn, Sum(QtyOut) AS SQtyOut, Sum(GG_Total) AS SGG_Total, Sum(G_SolRet) AS SG_SolRet, SSend , TypeE, Gather, CASE WHEN CodeInv = 6 THEN VAT ELSE 0 END AS SVAT, SalesMan, Pay From Stock_F_G" _
                                        & " WHERE Date >= '" & Format(FDate.Value, R_Date) & "'" _
                                        & " And Date <= '" & Format(TDate.Value, R_Date) & "'" _
                                        & S1 & " Group By Number, NumInv, CodeInv, NoInv , Date, Money, RMoney, SolM, Code, Name, CCode, Customer, Note, Stock" _
                                        & S & ", G_Note, SSend , TypeE, Gather, CASE WHEN CodeInv = 6 THEN VAT ELSE 0 END, SalesMan, Pay Order By Date, Number", MySQLConnection)
            MyDR = MySQLCmd.ExecuteReader()
            DT1.Load(MyDR)
            MyDR.Close()
        End If
        ' Under On Error Resume Next, Err still holds any error raised since the method began, so
        ' a failure anywhere above aborts here.
        MoveFailed = (Err.Number <> 0)
        If MoveFailed Then
            MsgBox(Err.Description, MsgBoxStyle.Critical)
            ' Closes everything opened so far and returns with MoveFailed True, so CmdOk disposes
            ' the viewer without showing it.
            DT1.Clear() : TDataRc.Close() : dbTemp.Close()
            Me.Cursor = Cursors.Default
            Exit Sub
        End If
        ' DoEvents keeps the form responsive and lets the title counter repaint during long
        ' copies.
        For X = 0 To DT1.Rows.Count - 1
            Add_To_Ti(1, X)
            Application.DoEvents()
        Next
        ' Clears DT1's rows so a later load does not mix them with another database's rows.
        DT1.Clear()
        TDataRc.Close()
        Dim TRecords As Integer, DataBaseName As String
        ' Walks the database chain starting at Users_DataBase. PassGo reports whether
        ' OldGeneralConnection opened the database; an empty DataBaseName ends the loop.
        If Check19.Checked Then
            TRecords = 0 : DataBaseName = Users_DataBase
            Do While DataBaseName <> ""
                ' Numbering restarts at 1 for each database; the final renumbering pass merges the
                ' sequences.
                CN = 0

                OldGeneralConnection(DataBaseName, False)
                If PassGo Then
                    ' In a single-line If both statements are conditional, so TTi1 is created only
                    ' for the first successful database, and later ones append to it.
                    If TRecords = 0 Then TTi1 = Get_TableName() : Create_Tables(TTi1, 1)
                    ' Clears earlier errors so only failures in this database's read are reported
                    ' below.
                    Err.Clear()
                    Open_Rec(dbTemp, TDataRc, "Select * From [" & TTi1 & "]")
                    If DatabaseType = DBType.SqlServer Then
                        ' No date filter is applied here: Number > 0 is a neutral first condition
                        ' so S1 can be appended as-is.
                        OldGSQLCmd = New SqlCommand("Select [Number], [NumInv], [CodeInv], [NoInv], [Date], [Money], [RMoney], [SolM], [Code], [Name], [CCode], [Customer], [Note], [Stock]" _
                                                           & S & ", [G_Note], Sum([QtyIn]) AS SQtyIn, Sum([QtyOut]) AS SQtyOut, Sum([GG_Total]) AS SGG_Total, Sum([G_SolRet]) AS SG_SolRet, [SSend], [TypeE], [Gather], CASE WHEN [CodeInv] = 6 THEN [VAT] ELSE 0 END AS SVAT, [SalesMan], [Pay] From Stock_F_G" _
                                                           & " WHERE [Number] > 0" & S1 & " Group By [Number], [NumInv], [CodeInv], [NoInv], [Date], [Money], [RMoney], [SolM], [Code], [Name], [CCode], [Customer], [Note], [Stock]" _
                                                           & S & ", [G_Note], [SSend], [TypeE], [Gather], CASE WHEN [CodeInv] = 6 THEN [VAT] ELSE 0 END, [SalesMan], [Pay] Order By [Date], [Number]", OldGSQLConnection)
                        OldGDR = OldGSQLCmd.ExecuteReader()
                        DT1.Load(OldGDR)
                        OldGDR.Close()
                    ElseIf DatabaseType = DBType.Access Then
                        OldAccessCmd = New OleDbCommand("Select [Number], [NumInv], [CodeInv], [NoInv], [Date], [Money], [RMoney], [SolM], [Code], [Name], [CCode], [Customer], [Note], [Stock]" _
                                                         & S & ", [G_Note], Sum([QtyIn]) AS SQtyIn, Sum([QtyOut]) AS SQtyOut, Sum([GG_Total]) AS SGG_Total, Sum([G_SolRet]) AS SG_SolRet, [SSend], [TypeE], [Gather], IIf([CodeInv] = 6, [VAT], 0) AS SVAT, [SalesMan], [Pay] From Stock_F_G" _
                                                         & " WHERE [Number] > 0" & S1 & " Group By [Number], [NumInv], [CodeInv], [NoInv], [Date], [Money], [RMoney], [SolM], [Code], [Name], [CCode], [Customer], [Note], [Stock]" _
                                                         & S & ", [G_Note], [SSend], [TypeE], [Gather], IIf([CodeInv] = 6, [VAT], 0), [SalesMan], [Pay] Order By [Date], [Number]", OldAccessConnection)
                        OldAccessDR = OldAccessCmd.ExecuteReader()
                        DT1.Load(OldAccessDR)
                        OldAccessDR.Close()
                    ElseIf DatabaseType = DBType.MySQL Then
                        OldMySQLCmd = New MySqlCommand("Select Number, NumInv, CodeInv, NoInv , Date, Money, RMoney, SolM, Code, Name, CCode, Customer, Note, Stock" _
                                                           & S & ", G_Note, Sum(QtyIn) AS SQtyIn, Sum(QtyOut) AS SQtyOut, Sum(GG_Total) AS SGG_Total, Sum(G_SolRet) AS SG_SolRet, SSend , TypeE, Gather, CASE WHEN CodeInv = 6 THEN VAT ELSE 0 END AS SVAT, SalesMan, Pay From Stock_F_G" _
                                                           & " WHERE Number > 0" & S1 & " Group By Number, NumInv, CodeInv, NoInv , Date, Money, RMoney, SolM, Code, Name, CCode, Customer, Note, Stock" _
                                                           & S & ", G_Note, SSend , TypeE, Gather, CASE WHEN CodeInv = 6 THEN VAT ELSE 0 END, SalesMan, Pay Order By Date, Number", OldMySQLConnection)
                        OldMyDR = OldMySQLCmd.ExecuteReader()
                        DT1.Load(OldMyDR)
                        OldMyDR.Close()
                    End If
                    ' An error marks the whole run as failed, which stops the viewer from opening,
                    ' but any rows that loaded are still copied and the chain continues.
                    If Err.Number <> 0 Then MoveFailed = True : MsgBox(Err.Description, MsgBoxStyle.Critical)
                    For X = 0 To DT1.Rows.Count - 1
                        Add_To_Ti(1, X)
                        Application.DoEvents()
                    Next
                    DT1.Clear()
                    TDataRc.Close()
                    TRecords = TRecords + 1
                    ' Reset before the Constants read, so a failed read leaves the name empty and
                    ' ends the loop.
                    DataBaseName = ""
                    If DatabaseType = DBType.SqlServer Then
                        ' Reuses the command object for the same connection; SDataBase in the
                        ' first Constants row names the next database to visit.
                        OldGSQLCmd.CommandText = "SELECT * FROM [Constants]"
                        OldGDR = OldGSQLCmd.ExecuteReader()
                        OldGDR.Read()
                        DataBaseName = OldGDR("SDataBase")
                        OldGDR.Close()
                    ElseIf DatabaseType = DBType.Access Then
                        OldAccessCmd.CommandText = "SELECT * FROM [Constants]"
                        OldAccessDR = OldAccessCmd.ExecuteReader()
                        OldAccessDR.Read()
                        DataBaseName = OldAccessDR("SDataBase")
                        OldAccessDR.Close()
                    ElseIf DatabaseType = DBType.MySQL Then
                        OldMySQLCmd.CommandText = "SELECT * FROM Constants"
                        OldMyDR = OldMySQLCmd.ExecuteReader()
                        OldMyDR.Read()
                        DataBaseName = OldMyDR("SDataBase")
                        OldMyDR.Close()
                    End If
                Else
                    DataBaseName = ""
                    ' A database that cannot be opened ends the walk and takes one off TRecords;
                    ' if the very first one fails, the count goes to -1 and renumbering is
                    ' skipped.
                    TRecords = TRecords - 1
                End If
                ' All three old connections are closed on every pass, whatever the database type.
                OldGSQLConnection.Close()
                OldAccessConnection.Close()
                OldMySQLConnection.Close()
            Loop
            ' Rewrites Number as a single sequence in Date, Number order. Two databases yielding
            ' Numbers 1,2,3 and 1,2 end up numbered 1 to 5 by date, with same-date rows ordered by
            ' their old Number.
            If TRecords > 0 Then
                CN = 1
                Open_Rec(dbTemp, TDataRc, "Select * From [" & TTi1 & "] Order By [Date], [Number]")
                Do While TDataRc.EOF = False
                    With TDataRc
                        .Fields("Number").Value = CN
                        .Update()
                        .MoveNext()
                        Application.DoEvents()
                        CN = CN + 1
                    End With
                Loop
                TDataRc.Close()
            End If
        End If
        dbTemp.Close()
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Fills the two checked lists of document kinds. A kind the user has rights to is added
    ''' checked to both lists; otherwise it is added unchecked to List2 only. MoveAC matches kinds
    ''' by item text, not by position.
    ''' </summary>
    Private Sub Add_List1()
        On Error Resume Next
        List1.Items.Clear() : List2.Items.Clear()
        If Users_CheckL(61) Then
            List1.Items.Add("مبيعات", True) : List1.Items.Add("مر.مبيعات", True)
            List2.Items.Add("مبيعات", True) : List2.Items.Add("مر.مبيعات", True)
        Else
            List2.Items.Add("مبيعات", False) : List2.Items.Add("مر.مبيعات", False)
        End If

        If Users_CheckL(71) Then
            List1.Items.Add("إخراج", True)
            List2.Items.Add("إخراج", True)
        Else
            List2.Items.Add("إخراج", False)
        End If

        ' This kind is gated by Users_EmpChk(31) rather than Users_CheckL.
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
            List1.Items.Add("تجميع", True) : List1.Items.Add("تفكيك", True)
            List1.Items.Add("تصحيح", True)
            List2.Items.Add("تجميع", True) : List2.Items.Add("تفكيك", True)
            List2.Items.Add("تصحيح", True)
        Else
            List2.Items.Add("تجميع", False) : List2.Items.Add("تفكيك", False)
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
        ' Selects the first entry in each list; under On Error Resume Next, an empty List1 does
        ' not stop the load.
        List1.SelectedIndex = 0 : List2.SelectedIndex = 0
    End Sub
    ''' <summary>
    ''' Loads filter sources and defaults. Read_Money fills SMoney with LRMoney and LSolM in
    ''' parallel, and the appended entry gets a blank rate and a factor of 1 at the same index,
    ''' which keeps the three lists aligned.
    ''' </summary>
    Private Sub FrmBAA46_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Get_Dates(FDate.Value, TDate.Value, "Stock_F")
        Read_Text(SalesMan, "Stock_F", "SalesMan") : Read_SGroup(SGroup) : Read_Stock(SStock) : Add_List1() : Read_Money(SMoney, LRMoney, LSolM)
        SMoney.Items.Add("مختلفة") : LRMoney.Items.Add("") : LSolM.Items.Add("1") : SMoney.Text = "مختلفة"
        SName.Text = "" : SalesMan.Text = ""
        ' tGroup is written back by CmdOk_Click, so the last used stock is preselected next time.
        SStock.Text = tGroup
    End Sub
    Private Sub CmdOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdOk.Click
        Dim FrmView As New FrmBNA46
        ' The button stays disabled while MoveAC runs, because the DoEvents calls inside it would
        ' otherwise let a second click start an overlapping run.
        CmdOk.Enabled = False
        Call MoveAC()
        CmdOk.Enabled = True
        Me.Text = "حركة مستودع محدد ..."
        ' Nothing is published or shown after a failed run.
        If MoveFailed Then FrmView.Dispose() : Exit Sub
        ' Publishes the selections to shared variables before opening the viewer; tColor receives
        ' code and name, tCodeR the currency and tMensure the salesman.
        tColor = SCode.Text & " - " & SName.Text : tCodeR = SMoney.Text : tGroup = SStock.Text
        F_Date = FDate.Value : T_Date = TDate.Value
        Checks(1) = Check01.Checked : Checks(2) = Check02.Checked : Checks(6) = Check06.Checked
        Checks(10) = Check10.Checked : Checks(19) = Check19.Checked : tMensure = SalesMan.Text
        ' Users_Check(10) chooses a modeless viewer; otherwise it opens as a modal dialog.
        If Users_Check(10) Then FrmView.Show(Me) Else FrmView.ShowDialog(Me)
    End Sub
    Private Sub CmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdCancel.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Resolves the typed account code to its name; an empty or unknown code leaves SName empty,
    ''' which turns off the code filter in MoveAC.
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
            ' Emptying the ACC_A table in DS ensures the next lookup's Rows(0) is that lookup's
            ' own match.
            DS.Tables("ACC_A").Clear()
        Else
            SName.Text = ""
        End If
    End Sub
    ''' <summary>
    ''' F4 opens the FrmALA2 picker when Users_EmpChk(11) allows it, preset through tCode and tName.
    ''' </summary>
    Private Sub SCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SCode.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.F4 And Users_EmpChk(11) Then
            Dim FrmA2 As New FrmALA2 : tCode = SCode.Text : tName = SName.Text
            Dim Result As Integer = FrmA2.ShowDialog(Me)
            ' Column 1 of the picked grid row is taken as the account code.
            If Result = Windows.Forms.DialogResult.OK Or Result = Windows.Forms.DialogResult.Yes Then SCode.Text = FrmA2.DG.Item(1, FrmA2.DG.CurrentRow.Index).Value
        End If
    End Sub
    ''' <summary>
    ''' Keeps the hidden lists on the same index as SMoney, so the rate and factor shown match the
    ''' chosen currency.
    ''' </summary>
    Private Sub SMoney_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SMoney.SelectedIndexChanged
        LRMoney.SelectedIndex = SMoney.SelectedIndex : LSolM.SelectedIndex = SMoney.SelectedIndex
        SolM.Text = LSolM.Text : RMoney.Text = LRMoney.Text
    End Sub
    ''' <summary>
    ''' Keeps SolM numeric and nonzero, so the selected-rate side of R1 in Add_To_Ti is never 0.
    ''' Setting the text fires the event once more, where Val gives 1 and it stops.
    ''' </summary>
    Private Sub SolM_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SolM.TextChanged
        If Val(SolM.Text) = 0 Then SolM.Text = 1
    End Sub
    ''' <summary>
    ''' Enables OK only when a stock is chosen, since MoveAC always filters by stock.
    ''' </summary>
    Private Sub SStock_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SStock.SelectedIndexChanged
        If SStock.Text = "" Then CmdOk.Enabled = False Else CmdOk.Enabled = True
    End Sub
    ''' <summary>
    ''' A Shift+left click passes List1 to Change_CheckedListBox and stores the list it returns back
    ''' in List1.
    ''' </summary>
    Private Sub List1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles List1.MouseDown
        MyBase.OnMouseDown(e)
        If e.Button = MouseButtons.Left Then
            If (ModifierKeys And Keys.Shift) <> 0 Then List1 = Change_CheckedListBox(List1)
        End If
    End Sub
End Class
