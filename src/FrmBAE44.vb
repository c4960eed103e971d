' Builds a movement statement for one product over a date range. It sums earlier movements into
' two opening balances, then copies each matching Stock_F_G row into a temporary Jet table with
' running balances, and finally opens FrmBNE44. MoveAC drives the work: it builds one shared
' filter in S1, whose values S1Param stores in S1Vals, and Add_Params binds BCode as @P0, then
' those values, then any extras, to each command. Add_To_Ti writes one temp row per call through
' TDataRc and advances CN, Rased1 and Rased2, so MoveAC resets these and opens TDataRc before the
' first call. Each query is issued for SQL Server, Access or MySQL as DatabaseType selects.
Imports ADODB
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient

Public Class FrmBAE44
    ''' <summary>
    ''' S1 holds the filter text shared by the statement queries, each clause starting with " And ";
    ''' S2 holds the query being run.
    ''' </summary>
    Dim S1, S2 As String
    ''' <summary>
    ''' DS caches lookup results by table name; each handler clears its table after reading so the
    ''' next Fill does not stack rows on old ones.
    ''' </summary>
    Dim DS As New DataSet
    ''' <summary>
    ''' DT1 receives the single-row SUM results for the opening balances; DT2 receives the movement
    ''' rows that Add_To_Ti copies.
    ''' </summary>
    Dim DT1, DT2 As New DataTable
    ''' <summary>
    ''' NumCode is the product's Number from Stock_A, 0 when none is found; CN numbers the temp rows
    ''' and starts again from 1 after each reset.
    ''' </summary>
    Dim NumCode, CN As Integer
    Dim Adapt As New SqlDataAdapter
    ''' <summary>
    ''' R1 is the currency ratio applied to one row; Rased1 and Rased2 are running balances that
    ''' each written row adds to.
    ''' </summary>
    Dim R1, Rased1, Rased2 As Double
    ''' <summary>
    ''' ADODB recordset over the temporary table; Add_To_Ti appends to it, so it must be open before
    ''' any call.
    ''' </summary>
    Dim TDataRc As New Recordset
    Dim AAdapt As New OleDbDataAdapter
    Dim MAdapt As New MySqlDataAdapter
    ''' <summary>
    ''' Hidden lists kept index-aligned with SMoney: LRMoney holds each currency's RMoney text and
    ''' LSolM its SolM rate.
    ''' </summary>
    Dim LRMoney, LSolM As New ListBox
    Dim S1Vals As New System.Collections.Generic.List(Of Object)
    ''' <summary>
    ''' Set while MoveAC runs; its DoEvents calls let a second OK click arrive, and this flag makes
    ''' that click return at once.
    ''' </summary>
    Dim Running As Boolean
    ''' <summary>
    ''' Sam 0 writes the opening-balance row from the form fields and the current Rased1 and Rased2;
    ''' any other value copies DT2 row X, converting money and advancing the balances first. Example
    ''' under option 11: Rased1 of 5 and a row whose Type is SType.Items(0), with QtyIn 3 and QtyOut
    ''' 1, stores Rased1 as 7 on that row.
    ''' </summary>
    Sub Add_To_Ti(ByVal Sam As Byte, ByVal X As Integer)
        ' A field that is missing or fails to convert is skipped, and the row is still saved with
        ' the remaining fields.
        On Error Resume Next
        With TDataRc
            If Sam = 0 Then
                .AddNew()
                CN = CN + 1
                .Fields("Number").Value = CN
                .Fields("NumInv").Value = 0
                .Fields("RecInv").Value = ""
                ' CodeInv 20 and NoInv "Open Balance" mark the opening row; its quantities, price
                ' and totals are zero, and only Rased1 and Rased2 carry the balances.
                .Fields("CodeInv").Value = 20
                .Fields("NoInv").Value = "Open Balance"
                .Fields("Date").Value = FDate.Value
                .Fields("Money").Value = SMoney.Text
                .Fields("RMoney").Value = RMoney.Text
                .Fields("SolM").Value = Val(SolM.Text)

                .Fields("CodeA").Value = ""
                .Fields("NameA").Value = ""
                .Fields("CCode").Value = ""
                .Fields("Customer").Value = ""
                .Fields("SalesMan").Value = ""
                .Fields("Pay").Value = ""
                .Fields("NoteA").Value = "Open Balance"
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

                ' These are the balances MoveAC summed from movements dated before FDate.
                .Fields("Rased1").Value = Rased1
                .Fields("Rased2").Value = Rased2

                ' Update commits the new row before the caption shows the running count.
                .Update()
                Me.Text = "Product Statement ..." & CN
            Else
                .AddNew()
                CN = CN + 1
                .Fields("Number").Value = CN
                .Fields("NumInv").Value = DT2.Rows(X)("Number").ToString
                .Fields("RecInv").Value = DT2.Rows(X)("NumInv").ToString
                .Fields("CodeInv").Value = DT2.Rows(X)("CodeInv").ToString
                .Fields("NoInv").Value = DT2.Rows(X)("NoInvE").ToString
                .Fields("Date").Value = DT2.Rows(X)("Date").ToString
                ' A row already in the selected currency is copied unchanged and given the form's
                ' RMoney and SolM.
                If DT2.Rows(X)("Money").ToString = SMoney.Text Then
                    .Fields("Money").Value = SMoney.Text
                    .Fields("RMoney").Value = RMoney.Text
                    .Fields("SolM").Value = Val(SolM.Text)
                    .Fields("UPrice").Value = DT2.Rows(X)("UPrice").ToString
                    .Fields("Total").Value = DT2.Rows(X)("GG_Total").ToString
                    .Fields("SolRet").Value = DT2.Rows(X)("G_SolRet").ToString
                Else
                    ' Rows in another currency are converted by the SolM ratio, and option 33 sets
                    ' its direction. Example: a row SolM of 1500 and a selected SolM of 1 with
                    ' option 33 set give R1 = 1500, so a unit price of 2 becomes 3000.
                    ' SolM_Leave keeps the selected SolM nonzero.
                    If Users_Check(33) Then
                        R1 = Val(DT2.Rows(X)("SolM").ToString) / Val(SolM.Text)
                    Else
                        R1 = Val(SolM.Text) / Val(DT2.Rows(X)("SolM").ToString)
                    End If
                    ' With "Different" selected, each row keeps its own currency, rate and
                    ' amounts, and R1 goes unused.
                    If SMoney.Text = "Different" Then
                        .Fields("Money").Value = DT2.Rows(X)("Money").ToString
                        .Fields("RMoney").Value = DT2.Rows(X)("RMoney").ToString
                        .Fields("SolM").Value = DT2.Rows(X)("SolM").ToString
                        .Fields("UPrice").Value = DT2.Rows(X)("UPrice").ToString
                        .Fields("Total").Value = DT2.Rows(X)("GG_Total").ToString
                        .Fields("SolRet").Value = DT2.Rows(X)("G_SolRet").ToString
                    Else
                        .Fields("Money").Value = SMoney.Text
                        .Fields("RMoney").Value = RMoney.Text
                        .Fields("SolM").Value = Val(SolM.Text)
                        ' Amounts are multiplied by R1 and rounded to Users_Digits places.
                        .Fields("UPrice").Value = Math.Round(DT2.Rows(X)("UPrice").ToString * R1, Users_Digits)
                        .Fields("Total").Value = Math.Round(DT2.Rows(X)("GG_Total").ToString * R1, Users_Digits)
                        .Fields("SolRet").Value = Math.Round(DT2.Rows(X)("G_SolRet").ToString * R1, Users_Digits)
                    End If
                End If
                ' These columns are copied as text from the source row, whichever currency branch
                ' ran.
                .Fields("CodeA").Value = DT2.Rows(X)("Code").ToString
                .Fields("NameA").Value = DT2.Rows(X)("Name").ToString
                .Fields("CCode").Value = DT2.Rows(X)("CCode").ToString
                .Fields("Customer").Value = DT2.Rows(X)("Customer").ToString
                .Fields("SalesMan").Value = DT2.Rows(X)("SalesMan").ToString
                .Fields("Pay").Value = DT2.Rows(X)("Pay").ToString
                .Fields("NoteA").Value = DT2.Rows(X)("Note").ToString
                .Fields("Stock").Value = DT2.Rows(X)("Stock").ToString
                .Fields("SGroup").Value = DT2.Rows(X)("SGroup").ToString
                .Fields("NumCodeI").Value = NumCode
                .Fields("CodeI").Value = BCode.Text
                .Fields("NameI").Value = BName.Text
                .Fields("Type").Value = DT2.Rows(X)("Type").ToString
                .Fields("Note").Value = DT2.Rows(X)("G_Note").ToString
                .Fields("Mensure").Value = DT2.Rows(X)("Mensure").ToString
                .Fields("Color").Value = DT2.Rows(X)("Color").ToString
                .Fields("Discount").Value = DT2.Rows(X)("G_Discount").ToString
                .Fields("VAT").Value = DT2.Rows(X)("G_VAT").ToString
                ' Under option 11, Serial, QtyIn and QtyOut come from the columns of the same
                ' names; without it, Serial takes Qty and the quantities take SerialIn and
                ' SerialOut.
                If Users_Check(11) Then
                    .Fields("Serial").Value = DT2.Rows(X)("Serial").ToString
                    .Fields("QtyIn").Value = DT2.Rows(X)("QtyIn").ToString
                    .Fields("QtyOut").Value = DT2.Rows(X)("QtyOut").ToString
                Else
                    .Fields("Serial").Value = DT2.Rows(X)("Qty").ToString
                    .Fields("QtyIn").Value = DT2.Rows(X)("SerialIn").ToString
                    .Fields("QtyOut").Value = DT2.Rows(X)("SerialOut").ToString
                End If
                .Fields("SSend").Value = DT2.Rows(X)("SSendE").ToString
                .Fields("Date1").Value = DT2.Rows(X)("Date1").ToString
                .Fields("Date2").Value = DT2.Rows(X)("Date2").ToString
                ' Correction rows move quantity between the two balances, and NNoInv gives the
                ' direction. MoveAC's correction sums use the same split, so the opening and
                ' running balances agree. Example under option 11: Rased1 10, Rased2 4 and a row
                ' with NNoInv -1, QtyOut 3 and QtyIn 3 give Rased1 7 and Rased2 7.
                If .Fields("NoInv").Value = "Correction Items" Then
                    If Users_Check(11) Then
                        If DT2.Rows(X)("NNoInv").ToString = -1 Then
                            Rased1 = Math.Round(Rased1 - DT2.Rows(X)("QtyOut").ToString, Users_Digits)
                            Rased2 = Math.Round(Rased2 + DT2.Rows(X)("QtyIn").ToString, Users_Digits)
                        Else
                            Rased1 = Math.Round(Rased1 + DT2.Rows(X)("QtyIn").ToString, Users_Digits)
                            Rased2 = Math.Round(Rased2 - DT2.Rows(X)("QtyOut").ToString, Users_Digits)
                        End If
                    Else
                        ' Without option 11 a correction changes only Rased2: NNoInv 1 adds
                        ' SerialIn, and any other value subtracts SerialOut.
                        If DT2.Rows(X)("NNoInv").ToString = 1 Then
                            Rased2 = Math.Round(Rased2 + DT2.Rows(X)("SerialIn").ToString, Users_Digits)
                        Else
                            Rased2 = Math.Round(Rased2 - DT2.Rows(X)("SerialOut").ToString, Users_Digits)
                        End If
                    End If
                Else
                    ' Under option 11, an ordinary row's net quantity goes to Rased1 when its Type
                    ' is the product's first type, and to Rased2 otherwise.
                    If Users_Check(11) Then
                        If DT2.Rows(X)("Type").ToString = SType.Items(0) Then
                            Rased1 = Math.Round(Rased1 + DT2.Rows(X)("QtyIn").ToString - DT2.Rows(X)("QtyOut").ToString, Users_Digits)
                        Else
                            Rased2 = Math.Round(Rased2 + DT2.Rows(X)("QtyIn").ToString - DT2.Rows(X)("QtyOut").ToString, Users_Digits)
                        End If
                    Else
                        ' Without option 11 both balances move on every ordinary row: Rased1 by
                        ' the quantity columns, Rased2 by the serial columns.
                        Rased1 = Math.Round(Rased1 + DT2.Rows(X)("QtyIn").ToString - DT2.Rows(X)("QtyOut").ToString, Users_Digits)
                        Rased2 = Math.Round(Rased2 + DT2.Rows(X)("SerialIn").ToString - DT2.Rows(X)("SerialOut").ToString, Users_Digits)
                    End If
                End If
                ' The stored balances include this row, so each row shows the balance after
                ' itself.
                .Fields("Rased1").Value = Rased1
                .Fields("Rased2").Value = Rased2
                .Update()
                Me.Text = "Product Statement ..." & CN
            End If
        End With
    End Sub
    ''' <summary>
    ''' Rebuilds the temp statement in order: the filter text, opening balances from movements
    ''' before FDate, one row per movement from FDate to TDate inclusive, and then, if Check19 is
    ''' set, rows from chained older databases.
    ''' </summary>
    Sub MoveAC()
        On Error Resume Next
        Me.Cursor = Cursors.WaitCursor
        ' State 1 is the ADO open state; opening an already open connection fails, so it is closed
        ' first on a repeated run.
        If dbTemp.State = 1 Then dbTemp.Close()
        dbTemp.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\Temp\Temp.mdb")
        ' Each run gets a fresh table name, so earlier output is never appended to.
        TTi = Get_TableName()
        Create_Tables(TTi, 1)
        ' Per-run reset; S1Vals is emptied with S1 so placeholders restart at @P1 and match the
        ' values Add_Params binds.
        Rased1 = 0 : Rased2 = 0 : S1 = "" : CN = 0
        S1Vals.Clear()
        ' PType holds the extra type value that some balance queries bind after S1Vals.
        Dim PType As New System.Collections.Generic.List(Of Object)

        ' Leaving Check09 unchecked keeps only rows whose SSend holds the one stored status
        ' literal.
        If Not Check09.Checked Then S1 = S1 & " And [SSend] = 'مرحل'"

        ' Every unchecked entry in either list excludes that NoInvE value. Entries appear in both
        ' lists, so a type is kept only if it is checked in each list that shows it. Example: a
        ' user without permission 61 finds "Sales" unchecked in List2 and gets no sales rows
        ' unless they check it.
        For I As Integer = 0 To List1.Items.Count - 1
            If List1.GetItemChecked(I) = False Then
                S1 = S1 & " And [NoInvE] <> '" & List1.Items(I) & "'"
            End If
        Next I

        For I As Integer = 0 To List2.Items.Count - 1
            If List2.GetItemChecked(I) = False Then
                S1 = S1 & " And [NoInvE] <> '" & List2.Items(I) & "'"
            End If
        Next I

        ' Without option 34, rows with SP set are dropped; SQL Server compares SP to the text
        ' 'False', the other engines to a boolean literal.
        If Users_Check(34) = False And DatabaseType = DBType.SqlServer Then
            S1 = S1 & " And [SP] = 'False'"
        ElseIf Users_Check(34) = False And DatabaseType <> DBType.SqlServer Then
            S1 = S1 & " And [SP] = False"
        End If
        ' "Valid" and "InValid" each match either of two stored spellings; any other Pay text adds
        ' no filter.
        If Pay.Text = "Valid" Then
            S1 = S1 & " And ([Pay] = 'صالحة' Or [Pay] = 'Valid')"
        ElseIf Pay.Text = "InValid" Then
            S1 = S1 & " And ([Pay] = 'تالفة' Or [Pay] = 'InValid')"
        End If

        ' The account filter takes SCode only when SName is filled, and SCode_TextChanged fills
        ' SName only for a code found in ACC_A, so an unknown code adds no filter.
        If SName.Text <> "" Then
            S1 = S1 & " And [Code] = " & S1Param(SCode.Text)
        End If
        If SStock.Text <> "" Then
            S1 = S1 & " And [Stock] = " & S1Param(SStock.Text)
        End If
        If SGroup.Text <> "" Then
            S1 = S1 & " And [SGroup] = " & S1Param(SGroup.Text)
        End If
        If Serial.Text <> "" Then
            S1 = S1 & " And [Serial] = " & S1Param(Serial.Text)
        End If
        If SType.Text <> "" Then
            S1 = S1 & " And [Type] = " & S1Param(SType.Text)
        End If
        If SColor.Text <> "" Then
            S1 = S1 & " And [Color] = " & S1Param(SColor.Text)
        End If
        If Mensure.Text <> "" Then
            S1 = S1 & " And [Mensure] = " & S1Param(Mensure.Text)
        End If
        If SalesMan.Text <> "" Then
            S1 = S1 & " And [SalesMan] = " & S1Param(SalesMan.Text)
        End If

        ' These two exclusions apply on every run, whatever the lists hold.
        S1 = S1 & " And [NoInv] <> 'نموذج صنع' And [CodeInv] <> 4"

        ' S1 is converted for MySQL once here, because the detail query below embeds it without
        ' converting it again.
        If DatabaseType = DBType.MySQL Then S1 = Replace_MySql(S1)

        ' The recordset must be open before the opening row can be written.
        Open_Rec(dbTemp, TDataRc, "Select * From [" & TTi & "]")
        '-----------------------------------------------------------------------------------------------------
        S2 = "Select Sum([QtyIn] - [QtyOut]) AS Rased1 From Stock_F_G WHERE [G_Code] = @P0" & S1 & " And [NoInv] <> 'تصحيح'"
        PType.Clear()
        ' Both statements after Then belong to the single-line If. Example: with SCode and SStock
        ' filters, S1Vals holds two values at @P1 and @P2, so the type clause gets @P3, and
        ' Add_Params binds PType right after S1Vals, at index 3.
        If Users_Check(11) Then S2 = S2 & " And [Type] = @P" & (S1Vals.Count + 1) : PType.Add(SType.Items(0))
        If DatabaseType = DBType.SqlServer Then
            ' Only movements dated before FDate count toward the opening balance; the date is
            ' formatted with R_Date and wrapped in quotes or # to suit each engine.
            GSQLCmd = New SqlCommand(S2 & " And [Date] < '" & Format(FDate.Value, R_Date) & "'", GSQLConnection)
            Add_Params(GSQLCmd, PType.ToArray())
            GDR = GSQLCmd.ExecuteReader
            DT1.Load(GDR)
            GDR.Close()
        ElseIf DatabaseType = DBType.Access Then
            AccessCmd = New OleDbCommand(S2 & " And [Date] < #" & Format(FDate.Value, R_Date) & "#", AccessConnection)
            Add_Params(AccessCmd, PType.ToArray())
            AccessDR = AccessCmd.ExecuteReader
            DT1.Load(AccessDR)
            AccessDR.Close()
        ElseIf DatabaseType = DBType.MySQL Then
            S2 = Replace_MySql(S2)
            MySQLCmd = New MySqlCommand(S2 & " And Date < '" & Format(FDate.Value, R_Date) & "'", MySQLConnection)
            Add_Params(MySQLCmd, PType.ToArray())
            MyDR = MySQLCmd.ExecuteReader
            DT1.Load(MyDR)
            MyDR.Close()
        End If
        ' SUM over no rows gives NULL. Converting its empty text fails, On Error Resume Next skips
        ' the assignment, and the balance stays as it was.
        If DT1.Rows.Count > 0 Then
            Rased1 = Math.Round(Rased1 + DT1.Rows(0)("Rased1").ToString, Users_Digits)
        End If
        ' DT1 is cleared after each sum so the next Load leaves a single result row at Rows(0).
        DT1.Clear()
        '-----------------------------------------------------------------------------------------------------
        If Users_Check(11) Then
            ' Under option 11, corrections adjust Rased1 the same way Add_To_Ti does: NNoInv -1
            ' subtracts QtyOut and NNoInv 1 adds QtyIn. These sums have no type clause, so
            ' Add_Params gets no extras.
            S2 = "Select Sum([QtyOut]) AS Rased1 From Stock_F_G WHERE [G_Code] = @P0" & S1 & " And [NoInv] = 'تصحيح' And [NNoInv] = -1"
            If DatabaseType = DBType.SqlServer Then
                GSQLCmd = New SqlCommand(S2 & " And [Date] < '" & Format(FDate.Value, R_Date) & "'", GSQLConnection)
                Add_Params(GSQLCmd)
                GDR = GSQLCmd.ExecuteReader
                DT1.Load(GDR)
                GDR.Close()
            ElseIf DatabaseType = DBType.Access Then
                AccessCmd = New OleDbCommand(S2 & " And [Date] < #" & Format(FDate.Value, R_Date) & "#", AccessConnection)
                Add_Params(AccessCmd)
                AccessDR = AccessCmd.ExecuteReader
                DT1.Load(AccessDR)
                AccessDR.Close()
            ElseIf DatabaseType = DBType.MySQL Then
                S2 = Replace_MySql(S2)
                MySQLCmd = New MySqlCommand(S2 & " And Date < '" & Format(FDate.Value, R_Date) & "'", MySQLConnection)
                Add_Params(MySQLCmd)
                MyDR = MySQLCmd.ExecuteReader
                DT1.Load(MyDR)
                MyDR.Close()
            End If
            If DT1.Rows.Count > 0 Then
                Rased1 = Math.Round(Rased1 - DT1.Rows(0)("Rased1").ToString, Users_Digits)
            End If
            DT1.Clear()
            '-----------------------------------------------------------------------------------------------------
            S2 = "Select Sum([QtyIn]) AS Rased1 From Stock_F_G WHERE [G_Code] = @P0" & S1 & " And [NoInv] = 'تصحيح' And [NNoInv] = 1"
            If DatabaseType = DBType.SqlServer Then
                GSQLCmd = New SqlCommand(S2 & " And [Date] < '" & Format(FDate.Value, R_Date) & "'", GSQLConnection)
                Add_Params(GSQLCmd)
                GDR = GSQLCmd.ExecuteReader
                DT1.Load(GDR)
                GDR.Close()
            ElseIf DatabaseType = DBType.Access Then
                AccessCmd = New OleDbCommand(S2 & " And [Date] < #" & Format(FDate.Value, R_Date) & "#", AccessConnection)
                Add_Params(AccessCmd)
                AccessDR = AccessCmd.ExecuteReader
                DT1.Load(AccessDR)
                AccessDR.Close()
            ElseIf DatabaseType = DBType.MySQL Then
                S2 = Replace_MySql(S2)
                MySQLCmd = New MySqlCommand(S2 & " And Date < '" & Format(FDate.Value, R_Date) & "'", MySQLConnection)
                Add_Params(MySQLCmd)
                MyDR = MySQLCmd.ExecuteReader
                DT1.Load(MyDR)
                MyDR.Close()
            End If
            If DT1.Rows.Count > 0 Then
                Rased1 = Math.Round(Rased1 + DT1.Rows(0)("Rased1").ToString, Users_Digits)
            End If
            DT1.Clear()
        End If
        '-----------------------------------------------------------------------------------------------------
        '****************************************************************************************************
        '-----------------------------------------------------------------------------------------------------
        If Users_Check(11) Then
            ' The second balance covers the product's second type under option 11, or the serial
            ' columns otherwise.
            S2 = "Select Sum([QtyIn] - [QtyOut]) AS Rased2 From Stock_F_G WHERE [G_Code] = @P0" & S1 & " And [NoInv] <> 'تصحيح'"
            S2 = S2 & " And [Type] = @P" & (S1Vals.Count + 1)
            PType.Clear()
            PType.Add(SType.Items(1))
        Else
            S2 = "Select Sum([SerialIn] - [SerialOut]) AS Rased2 From Stock_F_G WHERE [G_Code] = @P0" & S1 & " And [NoInv] <> 'تصحيح'"
            PType.Clear()
        End If
        If DatabaseType = DBType.SqlServer Then
            GSQLCmd = New SqlCommand(S2 & " And [Date] < '" & Format(FDate.Value, R_Date) & "'", GSQLConnection)
            Add_Params(GSQLCmd, PType.ToArray())
            GDR = GSQLCmd.ExecuteReader
            DT1.Load(GDR)
            GDR.Close()
        ElseIf DatabaseType = DBType.Access Then
            AccessCmd = New OleDbCommand(S2 & " And [Date] < #" & Format(FDate.Value, R_Date) & "#", AccessConnection)
            Add_Params(AccessCmd, PType.ToArray())
            AccessDR = AccessCmd.ExecuteReader
            DT1.Load(AccessDR)
            AccessDR.Close()
        ElseIf DatabaseType = DBType.MySQL Then
            S2 = Replace_MySql(S2)
            MySQLCmd = New MySqlCommand(S2 & " And Date < '" & Format(FDate.Value, R_Date) & "'", MySQLConnection)
            Add_Params(MySQLCmd, PType.ToArray())
            MyDR = MySQLCmd.ExecuteReader
            DT1.Load(MyDR)
            MyDR.Close()
        End If
        If DT1.Rows.Count > 0 Then
            Rased2 = Math.Round(Rased2 + DT1.Rows(0)("Rased2").ToString, Users_Digits)
        End If
        DT1.Clear()
        '-----------------------------------------------------------------------------------------------------
        If Users_Check(11) Then
            ' Under option 11, corrections with NNoInv 1 lower Rased2 by QtyOut and those with -1
            ' raise it by QtyIn. Without it, NNoInv -1 lowers Rased2 by SerialOut and 1 raises it
            ' by SerialIn, matching Add_To_Ti.
            S2 = "Select Sum([QtyOut]) AS Rased2 From Stock_F_G WHERE [G_Code] = @P0" & S1 & " And [NoInv] = 'تصحيح' And [NNoInv] = 1"
        Else
            S2 = "Select Sum([SerialOut]) AS Rased2 From Stock_F_G WHERE [G_Code] = @P0" & S1 & " And [NoInv] = 'تصحيح' And [NNoInv] = -1"
        End If
        If DatabaseType = DBType.SqlServer Then
            GSQLCmd = New SqlCommand(S2 & " And [Date] < '" & Format(FDate.Value, R_Date) & "'", GSQLConnection)
            Add_Params(GSQLCmd)
            GDR = GSQLCmd.ExecuteReader
            DT1.Load(GDR)
            GDR.Close()
        ElseIf DatabaseType = DBType.Access Then
            AccessCmd = New OleDbCommand(S2 & " And [Date] < #" & Format(FDate.Value, R_Date) & "#", AccessConnection)
            Add_Params(AccessCmd)
            AccessDR = AccessCmd.ExecuteReader
            DT1.Load(AccessDR)
            AccessDR.Close()
        ElseIf DatabaseType = DBType.MySQL Then
            S2 = Replace_MySql(S2)
            MySQLCmd = New MySqlCommand(S2 & " And Date < '" & Format(FDate.Value, R_Date) & "'", MySQLConnection)
            Add_Params(MySQLCmd)
            MyDR = MySQLCmd.ExecuteReader
            DT1.Load(MyDR)
            MyDR.Close()
        End If
        If DT1.Rows.Count > 0 Then
            Rased2 = Math.Round(Rased2 - DT1.Rows(0)("Rased2").ToString, Users_Digits)
        End If
        DT1.Clear()
        '-----------------------------------------------------------------------------------------------------
        If Users_Check(11) Then
            S2 = "Select Sum([QtyIn]) AS Rased2 From Stock_F_G WHERE [G_Code] = @P0" & S1 & " And [NoInv] = 'تصحيح' And [NNoInv] = -1"
        Else
            S2 = "Select Sum([SerialIn]) AS Rased2 From Stock_F_G WHERE [G_Code] = @P0" & S1 & " And [NoInv] = 'تصحيح' And [NNoInv] = 1"
        End If
        If DatabaseType = DBType.SqlServer Then
            GSQLCmd = New SqlCommand(S2 & " And [Date] < '" & Format(FDate.Value, R_Date) & "'", GSQLConnection)
            Add_Params(GSQLCmd)
            GDR = GSQLCmd.ExecuteReader
            DT1.Load(GDR)
            GDR.Close()
        ElseIf DatabaseType = DBType.Access Then
            AccessCmd = New OleDbCommand(S2 & " And [Date] < #" & Format(FDate.Value, R_Date) & "#", AccessConnection)
            Add_Params(AccessCmd)
            AccessDR = AccessCmd.ExecuteReader
            DT1.Load(AccessDR)
            AccessDR.Close()
        ElseIf DatabaseType = DBType.MySQL Then
            S2 = Replace_MySql(S2)
            MySQLCmd = New MySqlCommand(S2 & " And Date < '" & Format(FDate.Value, R_Date) & "'", MySQLConnection)
            Add_Params(MySQLCmd)
            MyDR = MySQLCmd.ExecuteReader
            DT1.Load(MyDR)
            MyDR.Close()
        End If
        If DT1.Rows.Count > 0 Then
            Rased2 = Math.Round(Rased2 + DT1.Rows(0)("Rased2").ToString, Users_Digits)
        End If
        DT1.Clear()
        ' The opening row is written only when either balance is nonzero, and before the detail
        ' rows, so it gets Number 1.
        If Rased1 <> 0 Or Rased2 <> 0 Then Add_To_Ti(0, 0)
        '-----------------------------------------------------------------------------------------------------
        If DatabaseType = DBType.SqlServer Then
            ' Rows inside the inclusive range are fetched in date and document order, which is the
            ' order the running balances build up in.
            GSQLCmd = New SqlCommand("Select * From Stock_F_G WHERE [Date] >= '" & Format(FDate.Value, R_Date) & "' And [Date] <= '" & Format(TDate.Value, R_Date) & "' And [G_Code] = @P0" & S1 & " Order By [Date], [NumB], [Number], [Num]", GSQLConnection)
            Add_Params(GSQLCmd)
            GDR = GSQLCmd.ExecuteReader
            DT2.Load(GDR)
            GDR.Close()
        ElseIf DatabaseType = DBType.Access Then
            AccessCmd = New OleDbCommand("Select * From Stock_F_G WHERE [Date] >= #" & Format(FDate.Value, R_Date) & "# And [Date] <= #" & Format(TDate.Value, R_Date) & "# And [G_Code] = @P0" & S1 & " Order By [Date], [NumB], [Number], [Num]", AccessConnection)
            Add_Params(AccessCmd)
            AccessDR = AccessCmd.ExecuteReader
            DT2.Load(AccessDR)
            AccessDR.Close()
        ElseIf DatabaseType = DBType.MySQL Then
            MySQLCmd = New MySqlCommand("Select * From Stock_F_G WHERE Date >= '" & Format(FDate.Value, R_Date) & "' And Date <= '" & Format(TDate.Value, R_Date) & "' And G_Code = @P0" & S1 & " Order By Date, NumB, Number, Num", MySQLConnection)
            Add_Params(MySQLCmd)
            MyDR = MySQLCmd.ExecuteReader
            DT2.Load(MyDR)
            MyDR.Close()
        End If
        ' DoEvents keeps the form responsive while rows are written, which is why CmdOk_Click
        ' guards against reentry.
        For I As Integer = 0 To DT2.Rows.Count - 1
            Add_To_Ti(1, I)
            Application.DoEvents()
        Next
        DT2.Clear()
        ' Closed here because the older-database pass reopens the recordset on another table.
        TDataRc.Close()
        '------------------------------------------------------------------------------------------------------
        If Check19.Checked Then
            Dim Busey As Integer = 0
            Dim DB As String
            DB = Users_DataBase
            Do Until DB = ""
                ' Numbering and balances restart for each database, so each database's rows carry
                ' balances built only from its own movements.
                CN = 0 : Rased1 = 0 : Rased2 = 0
                OldGeneralConnection(DB, False)
                If PassGo Then
                    ' The second table is created once, on the first database that opens, and
                    ' every later database appends to it.
                    If Busey = 0 Then TTi1 = Get_TableName() : Create_Tables(TTi1, 1)
                    Open_Rec(dbTemp, TDataRc, "Select * From [" & TTi1 & "]")
                    If DatabaseType = DBType.SqlServer Then
                        ' Older databases are read without the date range, so every row for the
                        ' product that passes S1 is copied.
                        OldGSQLCmd = New SqlCommand("Select * From Stock_F_G WHERE [G_Code] = @P0" & S1 & " Order By [Date], [NumB], [Number], [Num]", OldGSQLConnection)
                        Add_Params(OldGSQLCmd)
                        OldGDR = OldGSQLCmd.ExecuteReader
                        DT2.Load(OldGDR)
                        OldGDR.Close()
                    ElseIf DatabaseType = DBType.Access Then
                        OldAccessCmd = New OleDbCommand("Select * From Stock_F_G WHERE [G_Code] = @P0" & S1 & " Order By [Date], [NumB], [Number], [Num]", OldAccessConnection)
                        Add_Params(OldAccessCmd)
                        OldAccessDR = OldAccessCmd.ExecuteReader
                        DT2.Load(OldAccessDR)
                        OldAccessDR.Close()
                    ElseIf DatabaseType = DBType.MySQL Then
                        OldMySQLCmd = New MySqlCommand("Select * From Stock_F_G WHERE G_Code = @P0" & S1 & " Order By Date, NumB, Number, Num", OldMySQLConnection)
                        Add_Params(OldMySQLCmd)
                        OldMyDR = OldMySQLCmd.ExecuteReader
                        DT2.Load(OldMyDR)
                        OldMyDR.Close()
                    End If
                    For I As Integer = 0 To DT2.Rows.Count - 1
                        Add_To_Ti(1, I)
                        Application.DoEvents()
                    Next
                    DT2.Clear()
                    TDataRc.Close()
                    Busey += 1
                    DB = ""
                    If DatabaseType = DBType.SqlServer Then
                        ' Parameters are cleared so the Constants query can reuse the same command
                        ' without leftover bindings.
                        OldGSQLCmd.Parameters.Clear()
                        OldGSQLCmd.CommandText = "SELECT * FROM [Constants]"
                        OldGDR = OldGSQLCmd.ExecuteReader : OldGDR.Read()
                        DB = OldGDR.Item("SDataBase") : OldGDR.Close()
                    ElseIf DatabaseType = DBType.Access Then
                        OldAccessCmd.Parameters.Clear()
                        OldAccessCmd.CommandText = "SELECT * FROM [Constants]"
                        OldAccessDR = OldAccessCmd.ExecuteReader : OldAccessDR.Read()
                        DB = OldAccessDR.Item("SDataBase") : OldAccessDR.Close()
                    ElseIf DatabaseType = DBType.MySQL Then
                        OldMySQLCmd.Parameters.Clear()
                        OldMySQLCmd.CommandText = "SELECT * FROM Constants"
                        OldMyDR = OldMySQLCmd.ExecuteReader : OldMyDR.Read()
                        DB = OldMyDR.Item("SDataBase") : OldMyDR.Close()
                    End If
                Else
                    ' A failed connection ends the walk and lowers Busey; reading two databases
                    ' and then failing on a third leaves Busey at 1.
                    DB = ""
                    Busey -= 1
                End If
                ' All three old connections are closed on every pass, whichever engine was used.
                OldGSQLConnection.Close()
                OldAccessConnection.Close()
                OldMySQLConnection.Close()
            Loop
            ' CN restarted for each database, so Number repeats across them; this pass renumbers
            ' the combined table from 1 in Date, then Number, order.
            If Busey > 0 Then
                CN = 1
                Open_Rec(dbTemp, TDataRc, "Select * From [" & TTi1 & "] Order By [Date], [Number]")
                Do While Not TDataRc.EOF
                    TDataRc.Fields("Number").Value = CN
                    TDataRc.Update()
                    TDataRc.MoveNext()
                    Application.DoEvents()
                    CN = CN + 1
                Loop
                TDataRc.Close()
            End If
        End If
        '------------------------------------------------------------------------------------------------------
        dbTemp.Close()
        Me.Cursor = Cursors.Default
    End Sub
    Private Function S1Param(ByVal Value As Object) As String
        S1Vals.Add(Value)
        Return "@P" & S1Vals.Count
    End Function
    Private Sub Add_Params(ByVal Cmd As System.Data.Common.DbCommand, ByVal ParamArray Extra() As Object)
        Dim Values As New System.Collections.Generic.List(Of Object)
        Values.Add(BCode.Text)
        Values.AddRange(S1Vals)
        Values.AddRange(Extra)
        For I As Integer = 0 To Values.Count - 1
            Dim P As System.Data.Common.DbParameter = Cmd.CreateParameter()
            P.ParameterName = "@P" & I
            P.Value = Values(I)
            Cmd.Parameters.Add(P)
        Next
    End Sub
    ''' <summary>
    ''' List1 shows only the movement types the user is permitted, all checked; List2 shows every
    ''' type, checked only where permitted. MoveAC excludes any type left unchecked in either list.
    ''' </summary>
    Private Sub Add_List1()
        On Error Resume Next
        List1.Items.Clear()
        List2.Items.Clear()
        ' Each permission flag decides both whether a type joins List1 and how it starts in List2.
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
            List1.Items.Add("Correction Items", True)

            List2.Items.Add("Collection Of Items", True)
            List2.Items.Add("Dismantling Items", True)
            List2.Items.Add("Correction Items", True)
        Else
            List2.Items.Add("Collection Of Items", False)
            List2.Items.Add("Dismantling Items", False)
            List2.Items.Add("Correction Items", False)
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

        ' If List1 is empty this assignment fails and On Error Resume Next moves on.
        List1.SelectedIndex = 0
        List2.SelectedIndex = 0
    End Sub
    ''' <summary>
    ''' Restores the previous run's choices from the shared t values; setting BCode.Text runs the
    ''' product lookup.
    ''' </summary>
    Private Sub FrmBAE44_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Get_Dates(FDate.Value, TDate.Value, "Stock_F")
        Read_Text(SalesMan, "Stock_F", "SalesMan")
        Read_Text(SColor, "Stock_B", "Color")
        Read_Text(Mensure, "Stock_B", "Mensure")
        Read_SGroup(SGroup)
        Read_Stock(SStock)
        Add_List1()
        Read_Money(SMoney, LRMoney, LSolM)

        ' "Different" is appended to SMoney with matching entries in LRMoney and LSolM, keeping
        ' the three lists index-aligned.
        SMoney.Items.Add("Different") : LRMoney.Items.Add("") : LSolM.Items.Add("1")
        SMoney.Text = "Different"

        SColor.Text = tColor
        Mensure.Text = tMensure
        SName.Text = ""
        SalesMan.Text = ""
        BName.Text = ""
        SGroup.Text = tGroup
        NumCode = 0
        BCode.Text = tCode

        ' The type and serial filters apply only under option 11; without it Check05 and Check08
        ' are forced on and locked.
        SType.Enabled = Users_Check(11)
        Serial.Enabled = Users_Check(11)
        Check05.Checked = Not Users_Check(11)
        Check05.Enabled = Users_Check(11)
        Check08.Checked = Not Users_Check(11)
        Check08.Enabled = Users_Check(11)
    End Sub
    ''' <summary>
    ''' SolM_Leave runs first so Add_To_Ti never divides by zero; MoveAC then builds the table, and
    ''' the form's choices are copied into shared values before FrmBNE44 opens.
    ''' </summary>
    Private Sub CmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdOk.Click
        If Running Then Exit Sub
        Dim T As New FrmBNE44
        Running = True
        SolM_Leave(SolM, e)
        MoveAC()
        Running = False
        Me.Text = "Product Statement ..."
        tCode = BCode.Text
        tName = BName.Text
        ' tColor receives the account code and name joined with " - ", and tMensure receives the
        ' salesman text.
        tColor = SCode.Text & " - " & SName.Text
        tCodeR = SMoney.Text
        T_NumRec = NumCode
        F_Date = FDate.Value
        T_Date = TDate.Value
        tMensure = SalesMan.Text
        tGroup = SGroup.Text
        Checks(1) = Check01.Checked
        Checks(2) = Check02.Checked
        Checks(3) = Check03.Checked
        Checks(4) = Check04.Checked
        Checks(5) = Check05.Checked
        Checks(6) = Check06.Checked
        Checks(7) = Check07.Checked
        Checks(8) = Check08.Checked
        Checks(10) = Check10.Checked
        Checks(19) = Check19.Checked
        ' Option 10 opens the report modeless; otherwise it is modal and disposed once closed.
        If Users_Check(10) Then
            T.Show(Me)
        Else
            T.ShowDialog(Me)
            T.Dispose()
        End If
    End Sub
    Private Sub CmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCancel.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Loads the distinct serials of the current product; grouping on Serial and Code yields one
    ''' row per serial.
    ''' </summary>
    Private Sub Read_Serial()
        On Error Resume Next
        Serial.Items.Clear()
        If DatabaseType = DBType.SqlServer Then
            Adapt = New SqlDataAdapter("Select [Serial], [Code] FROM [Stock_G] GROUP BY [Serial], [Code] HAVING [Code] = @P0", GSQLConnection)
            Adapt.SelectCommand.Parameters.AddWithValue("@P0", BCode.Text)
            Adapt.Fill(DS, "Stock_G")
        ElseIf DatabaseType = DBType.Access Then
            AAdapt = New OleDbDataAdapter("Select [Serial], [Code] FROM [Stock_G] GROUP BY [Serial], [Code] HAVING [Code] = @P0", AccessConnection)
            AAdapt.SelectCommand.Parameters.AddWithValue("@P0", BCode.Text)
            AAdapt.Fill(DS, "Stock_G")
        ElseIf DatabaseType = DBType.MySQL Then
            MAdapt = New MySqlDataAdapter("Select Serial, Code FROM Stock_G GROUP BY Serial, Code HAVING Code = @P0", MySQLConnection)
            MAdapt.SelectCommand.Parameters.AddWithValue("@P0", BCode.Text)
            MAdapt.Fill(DS, "Stock_G")
        End If

        For I As Integer = 0 To DS.Tables("Stock_G").Rows.Count - 1
            Serial.Items.Add(DS.Tables("Stock_G").Rows(I)("Serial").ToString)
        Next
        ' Clearing keeps the next Fill from adding rows to old ones.
        DS.Tables("Stock_G").Clear()
    End Sub
    ''' <summary>
    ''' Reads the product's two type names from the Stock_A row that BCode_TextChanged still holds,
    ''' so it must run before that table is cleared. Items 0 and 1 are the two types that Add_To_Ti
    ''' and MoveAC split the balances by.
    ''' </summary>
    Private Sub Read_SType()
        SType.Items.Clear()
        SType.Items.Add(DS.Tables("Stock_A").Rows(0)("Type1").ToString)
        SType.Items.Add(DS.Tables("Stock_A").Rows(0)("Type2").ToString)
    End Sub
    ''' <summary>
    ''' Looks up the typed code in Stock_A. A match fills the name, NumCode, group, tMoney, serials
    ''' and types and enables OK; no match or an empty code clears them and disables OK, so MoveAC
    ''' runs only for a product that was found.
    ''' </summary>
    Private Sub BCode_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BCode.TextChanged
        On Error Resume Next
        If BCode.Text <> "" Then
            If DatabaseType = DBType.SqlServer Then
                Adapt = New SqlDataAdapter("SELECT * FROM [Stock_A] Where [Code] = @P0" & SSP(1), GSQLConnection)
                Adapt.SelectCommand.Parameters.AddWithValue("@P0", BCode.Text)
                Adapt.Fill(DS, "Stock_A")
            ElseIf DatabaseType = DBType.Access Then
                AAdapt = New OleDbDataAdapter("SELECT * FROM [Stock_A] Where [Code] = @P0" & SSP(1), AccessConnection)
                AAdapt.SelectCommand.Parameters.AddWithValue("@P0", BCode.Text)
                AAdapt.Fill(DS, "Stock_A")
            ElseIf DatabaseType = DBType.MySQL Then
                MAdapt = New MySqlDataAdapter("SELECT * FROM Stock_A Where Code = @P0" & SSP(1), MySQLConnection)
                MAdapt.SelectCommand.Parameters.AddWithValue("@P0", BCode.Text)
                MAdapt.Fill(DS, "Stock_A")
            End If

            If DS.Tables("Stock_A").Rows.Count > 0 Then
                BName.Text = DS.Tables("Stock_A").Rows(0)("NameA").ToString
                NumCode = Val(DS.Tables("Stock_A").Rows(0)("Number").ToString)
                SGroup.Text = DS.Tables("Stock_A").Rows(0)("SGroup").ToString
                tMoney = DS.Tables("Stock_A").Rows(0)("Money").ToString
                ' Both run before the Clear below, because Read_SType reads the cached row.
                Read_Serial()
                Read_SType()
                CmdOk.Enabled = True
            Else
                SType.Items.Clear()
                Serial.Items.Clear()
                CmdOk.Enabled = False
                BName.Text = ""
                NumCode = 0
            End If
            DS.Tables("Stock_A").Clear()
        Else
            SType.Items.Clear()
            Serial.Items.Clear()
            CmdOk.Enabled = False
            BName.Text = ""
            NumCode = 0
        End If
    End Sub
    ''' <summary>
    ''' Fills SName from ACC_A for the typed account code or blanks it; MoveAC treats a filled SName
    ''' as the sign that the account filter applies.
    ''' </summary>
    Private Sub SCode_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SCode.TextChanged
        On Error Resume Next
        If SCode.Text <> "" Then
            If DatabaseType = DBType.SqlServer Then
                Adapt = New SqlDataAdapter("SELECT * FROM [ACC_A] Where [Code] = @P0", GSQLConnection)
                Adapt.SelectCommand.Parameters.AddWithValue("@P0", SCode.Text)
                Adapt.Fill(DS, "ACC_A")
            ElseIf DatabaseType = DBType.Access Then
                AAdapt = New OleDbDataAdapter("SELECT * FROM [ACC_A] Where [Code] = @P0", AccessConnection)
                AAdapt.SelectCommand.Parameters.AddWithValue("@P0", SCode.Text)
                AAdapt.Fill(DS, "ACC_A")
            ElseIf DatabaseType = DBType.MySQL Then
                MAdapt = New MySqlDataAdapter("SELECT * FROM ACC_A Where Code = @P0", MySQLConnection)
                MAdapt.SelectCommand.Parameters.AddWithValue("@P0", SCode.Text)
                MAdapt.Fill(DS, "ACC_A")
            End If
            If DS.Tables("ACC_A").Rows.Count > 0 Then
                SName.Text = DS.Tables("ACC_A").Rows(0)("Name").ToString
            Else
                SName.Text = ""
            End If
            DS.Tables("ACC_A").Clear()
        Else
            SName.Text = ""
        End If
    End Sub
    ''' <summary>
    ''' F4 opens the product picker when permission 11 allows it; tCode, tName and tGroup pass the
    ''' current values to the picker.
    ''' </summary>
    Private Sub BCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles BCode.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.F4 And Users_CheckL(11) Then
            Dim X As New FrmALE6
            tCode = BCode.Text
            tName = BName.Text
            tGroup = SGroup.Text
            Dim p As Integer = X.ShowDialog(Me)
            ' Setting BCode triggers the product lookup in BCode_TextChanged.
            If p = Windows.Forms.DialogResult.OK Or p = Windows.Forms.DialogResult.Yes Then
                BCode.Text = X.DG(1, X.DG.CurrentRow.Index).Value
            End If
        End If
    End Sub

    ''' <summary>
    ''' F4 opens the account picker under employee permission 11; setting SCode then runs
    ''' SCode_TextChanged.
    ''' </summary>
    Private Sub SCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SCode.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.F4 And Users_EmpChk(11) Then
            Dim X As New FrmALE2
            tCode = SCode.Text
            tName = SName.Text
            Dim p As Integer = X.ShowDialog(Me)
            If p = Windows.Forms.DialogResult.OK Or p = Windows.Forms.DialogResult.Yes Then
                SCode.Text = X.DG(1, X.DG.CurrentRow.Index).Value
            End If
        End If
    End Sub

    ''' <summary>
    ''' Keeps the hidden rate lists on the same index as SMoney and copies that currency's SolM and
    ''' RMoney into the boxes.
    ''' </summary>
    Private Sub SMoney_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SMoney.SelectedIndexChanged
        LRMoney.SelectedIndex = SMoney.SelectedIndex
        LSolM.SelectedIndex = SMoney.SelectedIndex
        SolM.Text = LSolM.Text
        RMoney.Text = LRMoney.Text
    End Sub

    Private Sub SolM_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SolM.Leave
        ' Keeps SolM nonzero when the box is left or OK runs, since Add_To_Ti divides by it.
        If Val(SolM.Text) = 0 Then SolM.Text = 1
    End Sub

    ''' <summary>
    ''' A left click with Shift held replaces List1 with what Change_CheckedListBox returns.
    ''' </summary>
    Private Sub List1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles List1.MouseDown
        MyBase.OnMouseDown(e)
        If e.Button = MouseButtons.Left Then
            If ModifierKeys And Keys.Shift Then
                List1 = Change_CheckedListBox(List1)
            End If
        End If
    End Sub
End Class
