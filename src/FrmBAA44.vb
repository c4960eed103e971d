' Builds a movement ledger for one item into a temporary Access table, starting from an opening
' balance and keeping two running balances row by row. The form gathers filters, and MoveAC turns
' them into the shared clause S1. MoveAC then sums the matching movements dated before FDate into
' Rased1 and Rased2, writes an opening row, and copies each movement in the date range through
' Add_To_Ti. Add_To_Ti converts the amounts, updates the balances and stores them on each row.
' Because the balances carry from call to call, the opening sums must come first and the rows must
' arrive in date order. CmdOk_Click runs this work, copies the choices into globals, and then
' opens FrmBNA44.
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient

Public Class FrmBAA44
    ''' <summary>
    ''' Filter clause shared by every query in MoveAC. Each piece begins with " And ", because it is
    ''' always appended after a condition on G_Code.
    ''' </summary>
    Private S1 As String
    ''' <summary>
    ''' Text of the current query. It is rebuilt before each Sum query, and the date bound is added
    ''' only when the command is created.
    ''' </summary>
    Private S2 As String
    ''' <summary>
    ''' Shared DataSet for the Stock_A, Stock_G and ACC_A lookups. Each table is cleared after use,
    ''' so the next Fill does not pile rows on top of old ones.
    ''' </summary>
    Private DS As New DataSet
    ''' <summary>
    ''' Receives the one-row result of each Sum query. It is cleared after every read, so the next
    ''' Load starts empty.
    ''' </summary>
    Private DT1 As New DataTable
    ''' <summary>
    ''' Movement rows being copied; Add_To_Ti reads row X from it. It is cleared after each pass so
    ''' that the next Load does not append to old rows.
    ''' </summary>
    Private DT2 As New DataTable
    ''' <summary>
    ''' Number of the item found by the BCode lookup, or 0 when none matches. It is written into
    ''' NumCodeI on every temp row and handed on as T_NumRec.
    ''' </summary>
    Private NumCode As Integer
    ''' <summary>
    ''' Row counter for the temp table. Add_To_Ti increments it before writing, so after a reset to
    ''' 0 the first row gets Number 1.
    ''' </summary>
    Private CN As Integer
    ''' <summary>
    ''' One adapter per database type. Each lookup builds a new adapter, and only the one matching
    ''' DatabaseType is used.
    ''' </summary>
    Private Adapt As New SqlDataAdapter
    ''' <summary>
    ''' Conversion factor for the current row, set only when the row's currency differs from the
    ''' chosen one.
    ''' </summary>
    Private R1 As Double
    ''' <summary>
    ''' Running balances. With Users_Check(11) on, Rased1 follows type SType.Items(0) and Rased2
    ''' follows SType.Items(1); otherwise Rased1 follows QtyIn/QtyOut and Rased2 follows
    ''' SerialIn/SerialOut.
    ''' </summary>
    Private Rased1 As Double
    Private Rased2 As Double
    ''' <summary>
    ''' Recordset over the temp table. MoveAC must open it before any call to Add_To_Ti.
    ''' </summary>
    Private TDataRc As New ADODB.Recordset
    Private AAdapt As New OleDbDataAdapter
    Private MAdapt As New MySqlDataAdapter
    ''' <summary>
    ''' Hidden lists kept in step with SMoney by index. Choosing a currency at index i picks RMoney
    ''' text and SolM rate from the same index i.
    ''' </summary>
    Private LRMoney As New ListBox, LSolM As New ListBox
    ''' <summary>
    ''' Blocks CmdOk from running again while MoveAC is busy. Application.DoEvents inside the loops
    ''' lets clicks through.
    ''' </summary>
    Private Running As Boolean

    ''' <summary>
    ''' Makes text safe to place inside single-quoted SQL literals. Quotes are doubled for every
    ''' backend, and on MySQL backslashes are doubled as well. Example: it's becomes it''s, and on
    ''' MySQL a\b becomes a\\b. Nothing becomes an empty string.
    ''' </summary>
    Private Function SqlText(ByVal V As String) As String
        If V Is Nothing Then Return ""
        If DatabaseType = DBType.MySQL Then V = V.Replace("\", "\\")
        Return V.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Appends one row to TDataRc. Sam 0 writes the opening row from the form's choices and the
    ''' current Rased values. Any other Sam copies row X of DT2, converts its amounts, and adds its
    ''' movement to Rased1 and Rased2 before storing them.
    ''' </summary>
    Private Sub Add_To_Ti(ByVal Sam As Byte, ByVal X As Integer)
        ' A field assignment that raises an error is skipped, and the row is still saved with the
        ' fields that were set.
        On Error Resume Next
        With TDataRc
            If Sam = 0 Then
                ' The opening row has NumInv 0, CodeInv 20, all three dates set to FDate, and zero
                ' for quantities, prices and totals. Only Rased1 and Rased2 carry the balance.
                .AddNew()
                CN = CN + 1
                .Fields("Number").Value = CN
                .Fields("NumInv").Value = 0
                .Fields("RecInv").Value = ""
                .Fields("CodeInv").Value = 20
                .Fields("NoInv").Value = "رصيد مدور"
                .Fields("Date").Value = FDate.Value
                ' The opening row takes the currency, text and rate chosen on the form.
                .Fields("Money").Value = SMoney.Text
                .Fields("RMoney").Value = RMoney.Text
                .Fields("SolM").Value = Val(SolM.Text)
                .Fields("CodeA").Value = ""
                .Fields("NameA").Value = ""
                .Fields("CCode").Value = ""
                .Fields("Customer").Value = ""
                .Fields("SalesMan").Value = ""
                .Fields("Pay").Value = ""
                .Fields("NoteA").Value = "رصيد مدور"
                .Fields("Stock").Value = SStock.Text
                .Fields("SGroup").Value = SGroup.Text
                .Fields("NumCodeI").Value = NumCode
                .Fields("CodeI").Value = BCode.Text
                .Fields("NameI").Value = BName.Text
                .Fields("Type").Value = SType.Text
                .Fields("Serial").Value = Serial.Text
                .Fields("Note").Value = ""
                .Fields("Mensure").Value = Mensure.Text
                .Fields("Color").Value = SColor.Text
                .Fields("Discount").Value = 0
                .Fields("VAT").Value = 0
                .Fields("QtyIn").Value = 0
                .Fields("QtyOut").Value = 0
                .Fields("UPrice").Value = 0
                .Fields("Total").Value = 0
                .Fields("SolRet").Value = 0
                .Fields("SSend").Value = ""
                .Fields("Date1").Value = FDate.Value
                .Fields("Date2").Value = FDate.Value

                ' These values are the sums MoveAC computed over movements dated before FDate.
                .Fields("Rased1").Value = Rased1
                .Fields("Rased2").Value = Rased2
                .Update()
                ' The title shows the row count as progress while the loop runs.
                Me.Text = "حركة مادة محددة ..." & CN
            Else
                .AddNew()
                CN = CN + 1
                .Fields("Number").Value = CN
                ' The source row's Number goes into NumInv and its NumInv goes into RecInv.
                .Fields("NumInv").Value = DT2.Rows(X).Item("Number").ToString
                .Fields("RecInv").Value = DT2.Rows(X).Item("NumInv").ToString
                .Fields("CodeInv").Value = DT2.Rows(X).Item("CodeInv").ToString
                .Fields("NoInv").Value = DT2.Rows(X).Item("NoInv").ToString
                .Fields("Date").Value = DT2.Rows(X).Item("Date").ToString

                ' When the row is already in the chosen currency, amounts are copied unchanged and
                ' the form's rate is stored.
                If DT2.Rows(X).Item("Money").ToString = SMoney.Text Then
                    .Fields("Money").Value = SMoney.Text
                    .Fields("RMoney").Value = RMoney.Text
                    .Fields("SolM").Value = Val(SolM.Text)
                    .Fields("UPrice").Value = DT2.Rows(X).Item("UPrice").ToString
                    .Fields("Total").Value = DT2.Rows(X).Item("GG_Total").ToString
                    .Fields("SolRet").Value = DT2.Rows(X).Item("G_SolRet").ToString
                Else
                    ' Users_Check(33) decides the direction of the rate. Example: the row's SolM
                    ' is 1500 and the chosen SolM is 1. With the check R1 = 1500, without it R1 =
                    ' 1/1500. SolM_Leave keeps the chosen SolM from being zero.
                    If Users_Check(33) = True Then
                        R1 = Val(DT2.Rows(X).Item("SolM").ToString) / Val(SolM.Text)
                    Else
                        R1 = Val(SolM.Text) / Val(DT2.Rows(X).Item("SolM").ToString)
                    End If

                    ' When "مختلفة" is chosen, every row keeps its own currency, rate and amounts,
                    ' and R1 goes unused.
                    If SMoney.Text = "مختلفة" Then
                        .Fields("Money").Value = DT2.Rows(X).Item("Money").ToString
                        .Fields("RMoney").Value = DT2.Rows(X).Item("RMoney").ToString
                        .Fields("SolM").Value = DT2.Rows(X).Item("SolM").ToString
                        .Fields("UPrice").Value = DT2.Rows(X).Item("UPrice").ToString
                        .Fields("Total").Value = DT2.Rows(X).Item("GG_Total").ToString
                        .Fields("SolRet").Value = DT2.Rows(X).Item("G_SolRet").ToString
                    Else
                        ' Otherwise amounts are scaled by R1 and rounded to Users_Digits. Example:
                        ' UPrice 3000 with R1 = 1/1500 and 2 digits gives 2, and GG_Total 6000
                        ' gives 4. VB converts the ToString text to a number before multiplying.
                        .Fields("Money").Value = SMoney.Text
                        .Fields("RMoney").Value = RMoney.Text
                        .Fields("SolM").Value = Val(SolM.Text)
                        .Fields("UPrice").Value = Math.Round(DT2.Rows(X).Item("UPrice").ToString * R1, Users_Digits)
                        .Fields("Total").Value = Math.Round(DT2.Rows(X).Item("GG_Total").ToString * R1, Users_Digits)
                        .Fields("SolRet").Value = Math.Round(DT2.Rows(X).Item("G_SolRet").ToString * R1, Users_Digits)
                    End If
                End If

                ' Account fields come from the row's Code and Name. NoteA takes the row's Note,
                ' while Note takes G_Note.
                .Fields("CodeA").Value = DT2.Rows(X).Item("Code").ToString
                .Fields("NameA").Value = DT2.Rows(X).Item("Name").ToString
                .Fields("CCode").Value = DT2.Rows(X).Item("CCode").ToString
                .Fields("Customer").Value = DT2.Rows(X).Item("Customer").ToString
                .Fields("SalesMan").Value = DT2.Rows(X).Item("SalesMan").ToString
                .Fields("Pay").Value = DT2.Rows(X).Item("Pay").ToString
                .Fields("NoteA").Value = DT2.Rows(X).Item("Note").ToString
                .Fields("Stock").Value = DT2.Rows(X).Item("Stock").ToString
                .Fields("SGroup").Value = DT2.Rows(X).Item("SGroup").ToString
                .Fields("NumCodeI").Value = NumCode
                .Fields("CodeI").Value = BCode.Text
                .Fields("NameI").Value = BName.Text
                .Fields("Type").Value = DT2.Rows(X).Item("Type").ToString
                .Fields("Note").Value = DT2.Rows(X).Item("G_Note").ToString
                .Fields("Mensure").Value = DT2.Rows(X).Item("Mensure").ToString
                .Fields("Color").Value = DT2.Rows(X).Item("Color").ToString
                .Fields("Discount").Value = DT2.Rows(X).Item("G_Discount").ToString
                .Fields("VAT").Value = DT2.Rows(X).Item("G_VAT").ToString

                ' With Users_Check(11) on, Serial, QtyIn and QtyOut are copied by name. Otherwise
                ' Serial takes Qty, and QtyIn and QtyOut take SerialIn and SerialOut.
                If Users_Check(11) = True Then
                    .Fields("Serial").Value = DT2.Rows(X).Item("Serial").ToString
                    .Fields("QtyIn").Value = DT2.Rows(X).Item("QtyIn").ToString
                    .Fields("QtyOut").Value = DT2.Rows(X).Item("QtyOut").ToString
                Else
                    .Fields("Serial").Value = DT2.Rows(X).Item("Qty").ToString
                    .Fields("QtyIn").Value = DT2.Rows(X).Item("SerialIn").ToString
                    .Fields("QtyOut").Value = DT2.Rows(X).Item("SerialOut").ToString
                End If

                .Fields("SSend").Value = DT2.Rows(X).Item("SSend").ToString
                .Fields("Date1").Value = DT2.Rows(X).Item("Date1").ToString
                .Fields("Date2").Value = DT2.Rows(X).Item("Date2").ToString

                ' For "تصحيح" rows the sign of NNoInv decides which balance moves. These updates
                ' mirror the correction sums in MoveAC, so the running balance continues from the
                ' opening row. Example with Users_Check(11) on: NNoInv -1 with QtyOut 5 and QtyIn
                ' 5 moves Rased1 down 5 and Rased2 up 5.
                If .Fields("NoInv").Value = "تصحيح" Then
                    If Users_Check(11) = True Then
                        ' The text is converted to a number for the comparison. Any NNoInv other
                        ' than -1 takes the second branch.
                        If DT2.Rows(X).Item("NNoInv").ToString = -1 Then
                            Rased1 = Math.Round(Rased1 - DT2.Rows(X).Item("QtyOut").ToString, Users_Digits)
                            Rased2 = Math.Round(Rased2 + DT2.Rows(X).Item("QtyIn").ToString, Users_Digits)
                        Else
                            Rased1 = Math.Round(Rased1 + DT2.Rows(X).Item("QtyIn").ToString, Users_Digits)
                            Rased2 = Math.Round(Rased2 - DT2.Rows(X).Item("QtyOut").ToString, Users_Digits)
                        End If
                    Else
                        ' Without Users_Check(11), a correction changes only Rased2. NNoInv 1 adds
                        ' SerialIn, and any other value subtracts SerialOut.
                        If DT2.Rows(X).Item("NNoInv").ToString = 1 Then
                            Rased2 = Math.Round(Rased2 + DT2.Rows(X).Item("SerialIn").ToString, Users_Digits)
                        Else
                            Rased2 = Math.Round(Rased2 - DT2.Rows(X).Item("SerialOut").ToString, Users_Digits)
                        End If
                    End If
                Else
                    ' With Users_Check(11) on, the row's Type decides the balance: SType.Items(0)
                    ' updates Rased1, and any other type updates Rased2. Example: Rased1 10, QtyIn
                    ' 4, QtyOut 1 gives 13.
                    If Users_Check(11) Then
                        If DT2.Rows(X).Item("Type").ToString = SType.Items(0) Then
                            Rased1 = Math.Round(Rased1 + DT2.Rows(X).Item("QtyIn").ToString - DT2.Rows(X).Item("QtyOut").ToString, Users_Digits)
                        Else
                            Rased2 = Math.Round(Rased2 + DT2.Rows(X).Item("QtyIn").ToString - DT2.Rows(X).Item("QtyOut").ToString, Users_Digits)
                        End If
                    Else
                        Rased1 = Math.Round(Rased1 + DT2.Rows(X).Item("QtyIn").ToString - DT2.Rows(X).Item("QtyOut").ToString, Users_Digits)
                        Rased2 = Math.Round(Rased2 + DT2.Rows(X).Item("SerialIn").ToString - DT2.Rows(X).Item("SerialOut").ToString, Users_Digits)
                    End If
                End If

                ' Each row stores the balances as they stand after its own movement.
                .Fields("Rased1").Value = Rased1
                .Fields("Rased2").Value = Rased2
                .Update()
                Me.Text = "حركة مادة محددة ..." & CN
            End If
        End With
    End Sub

    ''' <summary>
    ''' Runs the whole build. It opens Temp.mdb, creates a fresh table, builds S1, sums the opening
    ''' balances, adds the opening row, then copies the rows in range. With Check19 checked it also
    ''' copies every row from a chain of other databases into a second table.
    ''' </summary>
    Private Sub MoveAC()
        On Error Resume Next
        Me.Cursor = Cursors.WaitCursor

        ' ADODB state 1 means open. Closing first lets Open succeed on a second run.
        If dbTemp.State = 1 Then dbTemp.Close()
        dbTemp.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath &
                    "\Temp\Temp.mdb", "", "", -1)

        ' Each run writes into a newly created table; TDataRc opens that table below.
        TTi = Get_TableName()
        Create_Tables(TTi, 1)

        ' These fields keep the last run's values, so they must be zeroed before any sum is added.
        Rased1 = 0 : Rased2 = 0
        S1 = "" : CN = 0
        ' Unless Check09 is checked, only rows with SSend 'مرحل' are included.
        If Check09.Checked = False Then S1 = S1 & " And [SSend] = 'مرحل'"

        ' A movement kind left unchecked in either list is excluded by NoInv. Many kinds appear in
        ' both lists.
        For I As Integer = 0 To List1.Items.Count - 1
            If List1.GetItemChecked(I) = False Then S1 = S1 & " And [NoInv] <> '" & List1.Items(I) & "'"
        Next
        For I As Integer = 0 To List2.Items.Count - 1
            If List2.GetItemChecked(I) = False Then S1 = S1 & " And [NoInv] <> '" & List2.Items(I) & "'"
        Next

        ' When Users_Check(34) is off, rows are limited by SP. SQL Server compares SP to the text
        ' 'False', and the other backends compare it to a boolean literal. When the check is on,
        ' no SP condition is added.
        If Users_Check(34) = False And DatabaseType = DBType.SqlServer Then
            S1 = S1 & " And [SP] = 'False'"
        ElseIf Users_Check(34) = False And DatabaseType <> DBType.SqlServer Then
            S1 = S1 & " And [SP] = False"
        End If

        ' Both stored spellings of the Pay value are accepted. Any other Pay.Text adds no
        ' condition.
        If Pay.Text = "صالحة" Then
            S1 = S1 & " And ([Pay] = 'صالحة' Or [Pay] = 'Valid')"
        ElseIf Pay.Text = "تالفة" Then
            S1 = S1 & " And ([Pay] = 'تالفة' Or [Pay] = 'InValid')"
        End If

        ' The account filter depends on SName, which SCode_TextChanged fills only when SCode
        ' matches an ACC_A row. An unknown code therefore adds no filter.
        If SName.Text <> "" Then S1 = S1 & " And [Code] = '" & SqlText(SCode.Text) & "'"
        If SStock.Text <> "" Then S1 = S1 & " And [Stock] = '" & SqlText(SStock.Text) & "'"
        If SGroup.Text <> "" Then S1 = S1 & " And [SGroup] = '" & SqlText(SGroup.Text) & "'"
        If Serial.Text <> "" Then S1 = S1 & " And [Serial] = '" & SqlText(Serial.Text) & "'"
        If SType.Text <> "" Then S1 = S1 & " And [Type] = '" & SqlText(SType.Text) & "'"
        If SColor.Text <> "" Then S1 = S1 & " And [Color] = '" & SqlText(SColor.Text) & "'"
        If Mensure.Text <> "" Then S1 = S1 & " And [Mensure] = '" & SqlText(Mensure.Text) & "'"
        If SalesMan.Text <> "" Then S1 = S1 & " And [SalesMan] = '" & SqlText(SalesMan.Text) & "'"

        ' These two exclusions are added on every run.
        S1 = S1 & " And [NoInv] <> 'نموذج صنع' And [CodeInv] <> 4"
        ' S1 goes through Replace_MySql here once. Each full MySQL query text below is passed
        ' through it again.
        If DatabaseType = DBType.MySQL Then S1 = Replace_MySql(S1)

        ' Opened before the first call to Add_To_Ti, which writes through this recordset.
        Open_Rec(dbTemp, TDataRc, "Select * From [" & TTi & "]")

        ' First opening sum: every non-correction movement before FDate, limited to type
        ' SType.Items(0) when Users_Check(11) is on. A sum over no rows returns one null value.
        ' The addition then fails, and On Error Resume Next leaves Rased1 unchanged.
        S2 = "Select Sum([QtyIn] - [QtyOut]) AS Rased1 From Stock_F_G WHERE [G_Code] = '" & SqlText(BCode.Text) & "'" & S1 &
             " And [NoInv] <> 'تصحيح'"
        If Users_Check(11) Then S2 = S2 & " And [Type] = '" & SqlText(SType.Items(0).ToString) & "'"

        ' The bound is strictly before FDate, so rows dated FDate land in the range query instead.
        ' Access takes #-delimited dates; the other backends take quoted dates.
        If DatabaseType = DBType.SqlServer Then
            GSQLCmd = New SqlCommand(S2 & " And [Date] < '" & Format(FDate.Value, R_Date) & "'", GSQLConnection)
            GDR = GSQLCmd.ExecuteReader
            DT1.Load(GDR)
            GDR.Close()
        ElseIf DatabaseType = DBType.Access Then
            AccessCmd = New OleDbCommand(S2 & " And [Date] < #" & Format(FDate.Value, R_Date) & "#",
                                         AccessConnection)
            AccessDR = AccessCmd.ExecuteReader
            DT1.Load(AccessDR)
            AccessDR.Close()

        ElseIf DatabaseType = DBType.MySQL Then
            S2 = Replace_MySql(S2)
            MySQLCmd = New MySqlCommand(S2 & " And Date < '" & Format(FDate.Value, R_Date) & "'", MySQLConnection)
            MyDR = MySQLCmd.ExecuteReader
            DT1.Load(MyDR)
            MyDR.Close()
        End If

        If DT1.Rows.Count > 0 Then Rased1 = Math.Round(Rased1 + DT1.Rows(0).Item("Rased1").ToString, Users_Digits)
        DT1.Clear()

        ' Correction terms for Rased1 are added only when Users_Check(11) is on, which matches the
        ' branches in Add_To_Ti.
        If Users_Check(11) = True Then
            S2 = "Select Sum([QtyOut]) AS Rased1 From Stock_F_G WHERE [G_Code] = '" & SqlText(BCode.Text) & "'" & S1 &
                 " And [NoInv] = 'تصحيح' And [NNoInv] = -1"

            If DatabaseType = DBType.SqlServer Then
                GSQLCmd = New SqlCommand(S2 & " And [Date] < '" & Format(FDate.Value, R_Date) & "'", GSQLConnection)
                GDR = GSQLCmd.ExecuteReader
                DT1.Load(GDR)
                GDR.Close()
            ElseIf DatabaseType = DBType.Access Then
                AccessCmd = New OleDbCommand(S2 & " And [Date] < #" & Format(FDate.Value, R_Date) & "#",
                                             AccessConnection)
                AccessDR = AccessCmd.ExecuteReader
                DT1.Load(AccessDR)
                AccessDR.Close()

            ElseIf DatabaseType = DBType.MySQL Then
                S2 = Replace_MySql(S2)
                MySQLCmd = New MySqlCommand(S2 & " And Date < '" & Format(FDate.Value, R_Date) & "'", MySQLConnection)
                MyDR = MySQLCmd.ExecuteReader
                DT1.Load(MyDR)
                MyDR.Close()
            End If

            ' Out-quantity of corrections with NNoInv -1 leaves Rased1.
            If DT1.Rows.Count > 0 Then Rased1 = Math.Round(Rased1 - DT1.Rows(0).Item("Rased1").ToString, Users_Digits)
            DT1.Clear()

            S2 = "Select Sum([QtyIn]) AS Rased1 From Stock_F_G WHERE [G_Code] = '" & SqlText(BCode.Text) & "'" & S1 &
                 " And [NoInv] = 'تصحيح' And [NNoInv] = 1"

            If DatabaseType = DBType.SqlServer Then
                GSQLCmd = New SqlCommand(S2 & " And [Date] < '" & Format(FDate.Value, R_Date) & "'", GSQLConnection)
                GDR = GSQLCmd.ExecuteReader
                DT1.Load(GDR)
                GDR.Close()
            ElseIf DatabaseType = DBType.Access Then
                AccessCmd = New OleDbCommand(S2 & " And [Date] < #" & Format(FDate.Value, R_Date) & "#",
                                             AccessConnection)
                AccessDR = AccessCmd.ExecuteReader
                DT1.Load(AccessDR)
                AccessDR.Close()

            ElseIf DatabaseType = DBType.MySQL Then
                S2 = Replace_MySql(S2)
                MySQLCmd = New MySqlCommand(S2 & " And Date < '" & Format(FDate.Value, R_Date) & "'", MySQLConnection)
                MyDR = MySQLCmd.ExecuteReader
                DT1.Load(MyDR)
                MyDR.Close()
            End If

            ' In-quantity of corrections with NNoInv 1 joins Rased1.
            If DT1.Rows.Count > 0 Then Rased1 = Math.Round(Rased1 + DT1.Rows(0).Item("Rased1").ToString, Users_Digits)
            DT1.Clear()
        End If

        ' Rased2 uses type SType.Items(1) when Users_Check(11) is on, and serial counts otherwise.
        If Users_Check(11) Then
            S2 = "Select Sum([QtyIn] - [QtyOut]) AS Rased2 From Stock_F_G WHERE [G_Code] = '" & SqlText(BCode.Text) & "'" & S1 &
                 " And [NoInv] <> 'تصحيح'"
            S2 = S2 & " And [Type] = '" & SqlText(SType.Items(1).ToString) & "'"
        Else
            S2 = "Select Sum([SerialIn] - [SerialOut]) AS Rased2 From Stock_F_G WHERE [G_Code] = '" & SqlText(BCode.Text) &
                 "'" & S1 & " And [NoInv] <> 'تصحيح'"
        End If

        If DatabaseType = DBType.SqlServer Then
            GSQLCmd = New SqlCommand(S2 & " And [Date] < '" & Format(FDate.Value, R_Date) & "'", GSQLConnection)
            GDR = GSQLCmd.ExecuteReader
            DT1.Load(GDR)
            GDR.Close()
        ElseIf DatabaseType = DBType.Access Then
            AccessCmd = New OleDbCommand(S2 & " And [Date] < #" & Format(FDate.Value, R_Date) & "#",
                                         AccessConnection)
            AccessDR = AccessCmd.ExecuteReader
            DT1.Load(AccessDR)
            AccessDR.Close()

        ElseIf DatabaseType = DBType.MySQL Then
            S2 = Replace_MySql(S2)
            MySQLCmd = New MySqlCommand(S2 & " And Date < '" & Format(FDate.Value, R_Date) & "'", MySQLConnection)
            MyDR = MySQLCmd.ExecuteReader
            DT1.Load(MyDR)
            MyDR.Close()
        End If

        If DT1.Rows.Count > 0 Then Rased2 = Math.Round(Rased2 + DT1.Rows(0).Item("Rased2").ToString, Users_Digits)
        DT1.Clear()

        ' Correction terms for Rased2 take the same signs that Add_To_Ti applies per row.
        If Users_Check(11) = True Then
            S2 = "Select Sum([QtyOut]) AS Rased2 From Stock_F_G WHERE [G_Code] = '" & SqlText(BCode.Text) & "'" & S1 &
                 " And [NoInv] = 'تصحيح' And [NNoInv] = 1"
        Else
            S2 = "Select Sum([SerialOut]) AS Rased2 From Stock_F_G WHERE [G_Code] = '" & SqlText(BCode.Text) & "'" & S1 &
                 " And [NoInv] = 'تصحيح' And [NNoInv] = -1"
        End If

        If DatabaseType = DBType.SqlServer Then
            GSQLCmd = New SqlCommand(S2 & " And [Date] < '" & Format(FDate.Value, R_Date) & "'", GSQLConnection)
            GDR = GSQLCmd.ExecuteReader
            DT1.Load(GDR)
            GDR.Close()
        ElseIf DatabaseType = DBType.Access Then
            AccessCmd = New OleDbCommand(S2 & " And [Date] < #" & Format(FDate.Value, R_Date) & "#",
                                         AccessConnection)
            AccessDR = AccessCmd.ExecuteReader
            DT1.Load(AccessDR)
            AccessDR.Close()

        ElseIf DatabaseType = DBType.MySQL Then
            S2 = Replace_MySql(S2)
            MySQLCmd = New MySqlCommand(S2 & " And Date < '" & Format(FDate.Value, R_Date) & "'", MySQLConnection)
            MyDR = MySQLCmd.ExecuteReader
            DT1.Load(MyDR)
            MyDR.Close()
        End If

        ' Out-amounts are subtracted from the opening Rased2.
        If DT1.Rows.Count > 0 Then Rased2 = Math.Round(Rased2 - DT1.Rows(0).Item("Rased2").ToString, Users_Digits)
        DT1.Clear()

        If Users_Check(11) = True Then
            S2 = "Select Sum([QtyIn]) AS Rased2 From Stock_F_G WHERE [G_Code] = '" & SqlText(BCode.Text) & "'" & S1 &
                 " And [NoInv] = 'تصحيح' And [NNoInv] = -1"
        Else
            S2 = "Select Sum([SerialIn]) AS Rased2 From Stock_F_G WHERE [G_Code] = '" & SqlText(BCode.Text) & "'" & S1 &
                 " And [NoInv] = 'تصحيح' And [NNoInv] = 1"
        End If

        If DatabaseType = DBType.SqlServer Then
            GSQLCmd = New SqlCommand(S2 & " And [Date] < '" & Format(FDate.Value, R_Date) & "'", GSQLConnection)
            GDR = GSQLCmd.ExecuteReader
            DT1.Load(GDR)
            GDR.Close()
        ElseIf DatabaseType = DBType.Access Then
            AccessCmd = New OleDbCommand(S2 & " And [Date] < #" & Format(FDate.Value, R_Date) & "#",
                                         AccessConnection)
            AccessDR = AccessCmd.ExecuteReader
            DT1.Load(AccessDR)
            AccessDR.Close()

        ElseIf DatabaseType = DBType.MySQL Then
            S2 = Replace_MySql(S2)
            MySQLCmd = New MySqlCommand(S2 & " And Date < '" & Format(FDate.Value, R_Date) & "'", MySQLConnection)
            MyDR = MySQLCmd.ExecuteReader
            DT1.Load(MyDR)
            MyDR.Close()
        End If

        ' In-amounts are added to the opening Rased2.
        If DT1.Rows.Count > 0 Then Rased2 = Math.Round(Rased2 + DT1.Rows(0).Item("Rased2").ToString, Users_Digits)
        DT1.Clear()

        ' An opening row is written only when at least one balance is nonzero. With both at 0, the
        ' table starts at the first movement.
        If Rased1 = 0 And Rased2 = 0 Then
        Else
            Add_To_Ti(0, 0)
        End If

        ' Both date bounds are inclusive. The sort by Date, NumB, Number and Num sets the order in
        ' which Add_To_Ti accumulates the balances.
        If DatabaseType = DBType.SqlServer Then
            GSQLCmd = New SqlCommand(
                "Select * From Stock_F_G WHERE [Date] >= '" & Format(FDate.Value, R_Date) & "' And [Date] <= '" &
                Format(TDate.Value, R_Date) & "' And [G_Code] = '" & SqlText(BCode.Text) & "'" & S1 &
                " Order By [Date], [NumB], [Number], [Num]", GSQLConnection)
            GDR = GSQLCmd.ExecuteReader
            DT2.Load(GDR)
            GDR.Close()
        ElseIf DatabaseType = DBType.Access Then
            AccessCmd = New OleDbCommand(
                "Select * From Stock_F_G WHERE [Date] >= #" & Format(FDate.Value, R_Date) & "# And [Date] <= #" &
                Format(TDate.Value, R_Date) & "# And [G_Code] = '" & SqlText(BCode.Text) & "'" & S1 &
                " Order By [Date], [NumB], [Number], [Num]", AccessConnection)
            AccessDR = AccessCmd.ExecuteReader
            DT2.Load(AccessDR)
            AccessDR.Close()

        ElseIf DatabaseType = DBType.MySQL Then
            MySQLCmd = New MySqlCommand(
                "Select * From Stock_F_G WHERE Date >= '" & Format(FDate.Value, R_Date) & "' And Date <= '" &
                Format(TDate.Value, R_Date) & "' And G_Code = '" & SqlText(BCode.Text) & "'" & S1 &
                " Order By Date, NumB, Number, Num", MySQLConnection)
            MyDR = MySQLCmd.ExecuteReader
            DT2.Load(MyDR)
            MyDR.Close()
        End If

        ' DoEvents repaints the progress title between rows.
        For I As Integer = 0 To DT2.Rows.Count - 1
            Add_To_Ti(1, I) : Application.DoEvents()
        Next

        ' DT2 is cleared so that the next Load starts empty, and the recordset is closed before it
        ' is reopened on the second table.
        DT2.Clear() : TDataRc.Close() '--------------------------------------------------------

        ' With Check19 checked, the loop walks a chain of databases starting at Users_DataBase.
        ' Each database's Constants row names the next one. All of an item's rows are copied with
        ' no date bounds, and the balances restart at 0 for each database.
        If Check19.Checked Then
            Dim SS As String, J As Integer = 0

            SS = Users_DataBase
            Do While SS <> ""
                CN = 0 : Rased1 = 0 : Rased2 = 0

                OldGeneralConnection(SS, False)
                ' A failed connection clears SS, which ends the loop, and lowers J. The
                ' renumbering below runs only when J ends above zero.
                If PassGo = False Then
                    SS = ""
                    J = J - 1
                Else
                    ' The second table is created once, for the first database; later databases
                    ' append to it.
                    If J = 0 Then
                        TTi1 = Get_TableName()
                        Create_Tables(TTi1, 1)
                    End If

                    ' Reopened on each pass because it is closed after every database.
                    Open_Rec(dbTemp, TDataRc, "Select * From [" & TTi1 & "]")
                    If DatabaseType = DBType.SqlServer Then
                        OldGSQLCmd = New SqlCommand(
                            "Select * From Stock_F_G WHERE [G_Code] = '" & SqlText(BCode.Text) & "'" & S1 &
                            " Order By [Date], [NumB], [Number], [Num]", OldGSQLConnection)
                        OldGDR = OldGSQLCmd.ExecuteReader
                        DT2.Load(OldGDR)
                        OldGDR.Close()
                    ElseIf DatabaseType = DBType.Access Then
                        OldAccessCmd = New OleDbCommand(
                            "Select * From Stock_F_G WHERE [G_Code] = '" & SqlText(BCode.Text) & "'" & S1 &
                            " Order By [Date], [NumB], [Number], [Num]", OldAccessConnection)
                        OldAccessDR = OldAccessCmd.ExecuteReader
                        DT2.Load(OldAccessDR)
                        OldAccessDR.Close()

                    ElseIf DatabaseType = DBType.MySQL Then
                        OldMySQLCmd = New MySqlCommand(
                            "Select * From Stock_F_G WHERE G_Code = '" & SqlText(BCode.Text) & "'" & S1 &
                            " Order By Date, NumB, Number, Num", OldMySQLConnection)
                        OldMyDR = OldMySQLCmd.ExecuteReader
                        DT2.Load(OldMyDR)
                        OldMyDR.Close()
                    End If
                    For I As Integer = 0 To DT2.Rows.Count - 1
                        Add_To_Ti(1, I) : Application.DoEvents()
                    Next
                    DT2.Clear() : TDataRc.Close()

                    ' SS is cleared before the read. If reading Constants fails, the loop ends
                    ' instead of repeating the same database.
                    J = J + 1
                    SS = ""
                    If DatabaseType = DBType.SqlServer Then
                        OldGSQLCmd.CommandText = "SELECT * FROM [Constants]"
                        OldGDR = OldGSQLCmd.ExecuteReader
                        OldGDR.Read() : SS = OldGDR.Item("SDataBase")
                        OldGDR.Close()
                    ElseIf DatabaseType = DBType.Access Then
                        OldAccessCmd.CommandText = "SELECT * FROM [Constants]"
                        OldAccessDR = OldAccessCmd.ExecuteReader
                        OldAccessDR.Read() : SS = OldAccessDR.Item("SDataBase")
                        OldAccessDR.Close()
                    ElseIf DatabaseType = DBType.MySQL Then
                        OldMySQLCmd.CommandText = "SELECT * FROM Constants"
                        OldMyDR = OldMySQLCmd.ExecuteReader
                        OldMyDR.Read() : SS = OldMyDR.Item("SDataBase")
                        OldMyDR.Close()
                    End If
                End If
                ' All three old connections are closed on every pass, whichever one was used.
                OldGSQLConnection.Close() : OldAccessConnection.Close() : OldMySQLConnection.Close()
            Loop

            ' Each database restarted CN, so Number values repeat. The rows are renumbered in Date
            ' then Number order. Example: two databases with 3 rows each end up numbered 1 to 6.
            If J > 0 Then
                CN = 1
                Open_Rec(dbTemp, TDataRc, "Select * From [" & TTi1 & "] Order By [Date], [Number]")
                Do While TDataRc.EOF = False
                    TDataRc.Fields("Number").Value = CN : TDataRc.Update() : TDataRc.MoveNext()
                    Application.DoEvents() : CN = CN + 1
                Loop : TDataRc.Close()
            End If
        End If

        ' The temp file is closed only after every recordset on it has been closed.
        dbTemp.Close()
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Fills the two kind lists from permissions. An allowed kind goes into both lists, checked. A
    ''' kind that is not allowed goes only into List2, unchecked, so MoveAC excludes it unless the
    ''' user checks it.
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
            List1.Items.Add("إخراج", True) : List2.Items.Add("إخراج", True)
        Else
            List2.Items.Add("إخراج", False)
        End If

        If Users_EmpChk(31) Then
            List1.Items.Add("مر.إخراج", True) : List2.Items.Add("مر.إخراج", True)
        Else
            List2.Items.Add("مر.إخراج", False)
        End If

        If Users_CheckL(51) Then
            List1.Items.Add("إدخال", True) : List2.Items.Add("إدخال", True)
        Else
            List2.Items.Add("إدخال", False)
        End If

        If Users_CheckL(101) Then
            List1.Items.Add("نقاط البيع", True) : List2.Items.Add("نقاط البيع", True)
        Else
            List2.Items.Add("نقاط البيع", False)
        End If

        If Users_CheckL(81) Then
            List1.Items.Add("تجميع", True) : List1.Items.Add("تفكيك", True) : List1.Items.Add("تصحيح", True)
            List2.Items.Add("تجميع", True) : List2.Items.Add("تفكيك", True) : List2.Items.Add("تصحيح", True)
        Else
            List2.Items.Add("تجميع", False) : List2.Items.Add("تفكيك", False) : List2.Items.Add("تصحيح", False)
        End If

        If Users_CheckL(91) Then
            List1.Items.Add("مناقلة", True) : List2.Items.Add("مناقلة", True)
        Else
            List2.Items.Add("مناقلة", False)
        End If

        If Users_CheckL(121) Then
            List1.Items.Add("تحميل", True) : List1.Items.Add("تفريغ", True)
            List2.Items.Add("تحميل", True) : List2.Items.Add("تفريغ", True)
        Else
            List2.Items.Add("تحميل", False) : List2.Items.Add("تفريغ", False)
        End If

        ' If List1 is empty, this line raises an error. On Error Resume Next skips it, and List2
        ' is still set.
        List1.SelectedIndex = 0
        List2.SelectedIndex = 0
    End Sub


    ''' <summary>
    ''' Fills the combos and restores the previous choices from globals that CmdOk_Click sets.
    ''' </summary>
    Private Sub FrmBAA44_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load

        Get_Dates(FDate.Value, TDate.Value, "Stock_F")

        Read_Text(SalesMan, "Stock_F", "SalesMan")
        Read_Text(SColor, "Stock_B", "Color")
        Read_Text(Mensure, "Stock_B", "Mensure")

        Read_SGroup(SGroup)
        Read_Stock(SStock) : Add_List1()
        ' "مختلفة" is added with an empty RMoney and rate 1 in the hidden lists, so all three
        ' lists stay aligned by index.
        Read_Money(SMoney, LRMoney, LSolM) : SMoney.Items.Add("مختلفة")
        LRMoney.Items.Add("") : LSolM.Items.Add("1")

        SMoney.Text = "مختلفة" : SColor.Text = tColor : Mensure.Text = tMensure
        SName.Text = "" : SalesMan.Text = "" : BName.Text = ""

        ' Setting BCode fires BCode_TextChanged. On a match, its lookup overwrites BName, NumCode
        ' and the SGroup value set just before.
        SGroup.Text = tGroup : NumCode = 0 : BCode.Text = tCode : SType.Enabled = Users_Check(11)
        Serial.Enabled = Users_Check(11)
        ' Without Users_Check(11), type, serial, Check05 and Check08 are disabled, and the two
        ' boxes are forced checked.
        Check05.Checked = Not Users_Check(11) : Check05.Enabled = Users_Check(11)
        Check08.Checked = Not Users_Check(11) : Check08.Enabled = Users_Check(11)
    End Sub

    ''' <summary>
    ''' SolM is normalised before the build so that Add_To_Ti never divides by zero. Running is
    ''' cleared before FrmBNA44 opens.
    ''' </summary>
    Private Sub CmdOk_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CmdOk.Click
        If Running Then Exit Sub
        Dim F1 As New FrmBNA44
        Running = True : SolM_Leave(SolM, e) : MoveAC() : Running = False : Me.Text = "حركة مادة محددة ..."
        ' These globals carry the choices to FrmBNA44 and back into Load the next time the form
        ' opens.
        tCode = BCode.Text : tName = BName.Text
        tColor = SCode.Text & " - " & SName.Text : tCodeR = SMoney.Text
        T_NumRec = NumCode : F_Date = FDate.Value : T_Date = TDate.Value
        tMensure = SalesMan.Text : tGroup = SGroup.Text
        ' Each checkbox is stored at its own number. Check09 already acts through S1 inside
        ' MoveAC.
        Checks(1) = Check01.Checked : Checks(2) = Check02.Checked
        Checks(3) = Check03.Checked : Checks(4) = Check04.Checked
        Checks(5) = Check05.Checked : Checks(6) = Check06.Checked
        Checks(7) = Check07.Checked : Checks(8) = Check08.Checked
        Checks(10) = Check10.Checked : Checks(19) = Check19.Checked
        ' With Users_Check(10) on, the result form opens modeless and stays alive. Otherwise it
        ' opens modal and is disposed when it closes.
        If Users_Check(10) = True Then
            F1.Show(Me)
        Else
            F1.ShowDialog(Me) : F1.Dispose()
        End If
    End Sub

    Private Sub CmdCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CmdCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Lists the distinct serials of the current item. GROUP BY with HAVING on Code gives one row
    ''' per serial.
    ''' </summary>
    Private Sub Read_Serial()
        On Error Resume Next
        Serial.Items.Clear()

        If DatabaseType = DBType.SqlServer Then
            Adapt = New SqlDataAdapter(
                "Select [Serial], [Code] FROM [Stock_G] GROUP BY [Serial], [Code] HAVING [Code] = '" & SqlText(BCode.Text) & "'",
                GSQLConnection)
            Adapt.Fill(DS, "Stock_G")
        ElseIf DatabaseType = DBType.Access Then
            AAdapt = New OleDbDataAdapter(
                "Select [Serial], [Code] FROM [Stock_G] GROUP BY [Serial], [Code] HAVING [Code] = '" & SqlText(BCode.Text) & "'",
                AccessConnection)
            AAdapt.Fill(DS, "Stock_G")
        ElseIf DatabaseType = DBType.MySQL Then
            MAdapt = New MySqlDataAdapter(
                "Select Serial, Code FROM Stock_G GROUP BY Serial, Code HAVING Code = '" & SqlText(BCode.Text) & "'",
                MySQLConnection)
            MAdapt.Fill(DS, "Stock_G")
        End If

        For I As Integer = 0 To DS.Tables("Stock_G").Rows.Count - 1
            Serial.Items.Add(DS.Tables("Stock_G").Rows(I).Item("Serial").ToString)
        Next

        DS.Tables("Stock_G").Clear()
    End Sub

    ''' <summary>
    ''' Reads the Stock_A row still held in DS, so it must run before BCode_TextChanged clears that
    ''' table. Items(0) and Items(1) are the types that MoveAC and Add_To_Ti compare against.
    ''' </summary>
    Private Sub Read_SType()
        SType.Items.Clear() : SType.Items.Add(DS.Tables("Stock_A").Rows(0).Item("Type1").ToString) _
        : SType.Items.Add(DS.Tables("Stock_A").Rows(0).Item("Type2").ToString)
    End Sub

    ''' <summary>
    ''' Looks up the item on every text change. CmdOk is enabled only when a Stock_A row matches.
    ''' </summary>
    Private Sub BCode_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles BCode.TextChanged
        On Error Resume Next
        If BCode.Text <> "" Then
            If DatabaseType = DBType.SqlServer Then
                Adapt = New SqlDataAdapter(
                    "SELECT * FROM [Stock_A] Where [Code] = '" & SqlText(BCode.Text) & "'" & SSP(1), GSQLConnection)
                Adapt.Fill(DS, "Stock_A")
            ElseIf DatabaseType = DBType.Access Then
                AAdapt = New OleDbDataAdapter(
                    "SELECT * FROM [Stock_A] Where [Code] = '" & SqlText(BCode.Text) & "'" & SSP(1), AccessConnection)
                AAdapt.Fill(DS, "Stock_A")
            ElseIf DatabaseType = DBType.MySQL Then
                MAdapt = New MySqlDataAdapter(
                    "SELECT * FROM Stock_A Where Code = '" & SqlText(BCode.Text) & "'" & SSP(1), MySQLConnection)
                MAdapt.Fill(DS, "Stock_A")
            End If

            If DS.Tables("Stock_A").Rows.Count > 0 Then
                BName.Text = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                NumCode = Val(DS.Tables("Stock_A").Rows(0).Item("Number").ToString)
                SGroup.Text = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString
                ' The item's Money goes into the global tMoney.
                tMoney = DS.Tables("Stock_A").Rows(0).Item("Money").ToString
                Read_Serial() : Read_SType() : CmdOk.Enabled = True
            Else
                SType.Items.Clear() : Serial.Items.Clear() : CmdOk.Enabled = False
                BName.Text = "" : NumCode = 0
            End If
            ' Cleared after Read_SType has used it, so the next lookup starts empty.
            DS.Tables("Stock_A").Clear()
        Else
            SType.Items.Clear() : Serial.Items.Clear() : CmdOk.Enabled = False
            BName.Text = "" : NumCode = 0
        End If
    End Sub

    ''' <summary>
    ''' Fills SName only when the code matches an ACC_A row; MoveAC relies on this to decide the
    ''' account filter.
    ''' </summary>
    Private Sub SCode_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles SCode.TextChanged
        On Error Resume Next
        If SCode.Text <> "" Then
            Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & SqlText(SCode.Text) & "'", "ACC_A", DS)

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

    Private Sub BCode_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles BCode.KeyDown
        On Error Resume Next
        ' F4 opens the picker when Users_CheckL(11) allows it. A result of 1 or 6 (OK or Yes)
        ' copies column 1 of the current grid row into BCode, which triggers the lookup.
        If e.KeyCode = Keys.F4 And Users_CheckL(11) Then
            Dim F1 As New FrmALA6
            tCode = BCode.Text : tName = BName.Text : tGroup = SGroup.Text
            Select Case F1.ShowDialog(Me)
                Case 1, 6 : BCode.Text = F1.DG.Item(1, F1.DG.CurrentRow.Index).Value
            End Select
        End If
    End Sub

    Private Sub SCode_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles SCode.KeyDown
        On Error Resume Next
        ' Same picker flow for the account code, gated by Users_EmpChk(11).
        If e.KeyCode = Keys.F4 And Users_EmpChk(11) Then
            Dim F1 As New FrmALA2
            tCode = SCode.Text : tName = SName.Text
            Select Case F1.ShowDialog(Me)
                Case 1, 6 : SCode.Text = F1.DG.Item(1, F1.DG.CurrentRow.Index).Value
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Both hidden lists follow SMoney's index, so SolM and RMoney come from the same currency.
    ''' </summary>
    Private Sub SMoney_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles SMoney.SelectedIndexChanged
        LRMoney.SelectedIndex = SMoney.SelectedIndex : LSolM.SelectedIndex = SMoney.SelectedIndex
        SolM.Text = LSolM.Text : RMoney.Text = LRMoney.Text
    End Sub

    Private Sub SolM_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles SolM.Leave
        ' An empty or zero rate becomes 1 when the box is left or OK runs, so the conversion in
        ' Add_To_Ti never divides by zero.
        If Val(SolM.Text) = 0 Then SolM.Text = 1
    End Sub

    ''' <summary>
    ''' Shift with a left click replaces List1 with the result of Change_CheckedListBox.
    ''' </summary>
    Private Sub List1_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles List1.MouseDown
        MyBase.OnMouseDown(e)
        If e.Button = MouseButtons.Left Then
            If (Control.ModifierKeys And Keys.Shift) Then
                List1 = Change_CheckedListBox(List1)
            End If
        End If
    End Sub
End Class
