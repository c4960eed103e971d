' Builds a running-balance statement for one account, chosen by its code, into a temporary Access
' table, then opens FrmINE1 after copying the form's settings into shared variables. MoveAC opens
' the temp database and builds filter text from the form. It loads the in-range ledger rows into
' DT2 and all matching rows into DT1, derives the opening balance from DT1, and passes each DT2
' row to Add_To_Ti. Add_To_Ti appends one or more rows through TDataRc and keeps the running
' Rased. CN, Rased, LastInv, IsView and IsInvoice are shared between the two methods: MoveAC
' resets or sets them, Add_To_Ti reads and advances them, and TDataRc must already be open on the
' target table before any Add_To_Ti call. With Check19 the same pass is repeated over a chain of
' older databases into a second table, which is then renumbered.
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient
Imports ADODB

Public Class FrmIAE1
    Dim DDT As Date
    ''' <summary>
    ''' Holds the invoice-line table that Add_To_Ti fills under the name in S6, and the "ACC_A"
    ''' lookup table that SCode_TextChanged fills; both callers clear their table after use, so the
    ''' next Fill does not append to old rows.
    ''' </summary>
    Dim DS As New DataSet
    ''' <summary>
    ''' Rased is the running balance in the selected currency: each row adds Maden minus Daen, after
    ''' multiplying by R1 when the row's currency differs. R1 is the conversion factor computed most
    ''' recently.
    ''' </summary>
    Dim Rased, R1 As Double
    ''' <summary>
    ''' Every row for the account with no date limit; MoveAC uses it only to work out the opening
    ''' balance, then clears it.
    ''' </summary>
    Dim DT1 As New DataTable
    ''' <summary>
    ''' The rows Add_To_Ti reads, addressed by the index X it receives: in-range rows for the
    ''' current database, or all rows for an older one.
    ''' </summary>
    Dim DT2 As New DataTable
    ''' <summary>
    ''' One adapter per database type; Add_To_Ti replaces the one matching DatabaseType on each
    ''' invoice-line fetch.
    ''' </summary>
    Dim Adapt As New SqlDataAdapter
    ''' <summary>
    ''' Recordset over the temporary table; every statement row is written to it with AddNew, field
    ''' assignments and Update.
    ''' </summary>
    Dim TDataRc As New ADODB.Recordset
    Dim AAdapt As New OleDbDataAdapter
    Dim MAdapt As New MySqlDataAdapter
    ''' <summary>
    ''' NumCode is the Number of the looked-up account, CN is the row counter written to the Number
    ''' field and shown in the title, and LastInv is the Number of the invoice last seen, so that
    ''' only the first row of an invoice is expanded.
    ''' </summary>
    Dim NumCode, CN, LastInv As Integer
    ''' <summary>
    ''' S1 holds the account filter and S3 the extra filters added to the WHERE clause; S6 and S7
    ''' are the line table name and its extra condition; S4 and S5 are the column names read from
    ''' each line.
    ''' </summary>
    Dim S1, S2, S3, S4, S5, S6, S7 As String
    ''' <summary>
    ''' IsView and IsInvoice are copied into every row Add_To_Ti writes; MoveAC sets them per row
    ''' before each call.
    ''' </summary>
    Dim IsView, IsLast, IsInvoice As Boolean
    ''' <summary>
    ''' Set for the duration of MoveAC. MoveAC calls Application.DoEvents, so a second OK click can
    ''' be processed mid-build; this flag makes that click return at once.
    ''' </summary>
    Dim IsBuilding As Boolean
    ''' <summary>
    ''' Appends statement rows for DT2 row X. Sam 0 writes one opening-balance row from the current
    ''' Rased. Sam 1 or 5 writes one ledger row and adds its amount to Rased. Sam 2 or 3 fetches the
    ''' invoice's lines and writes one row per line with Detail set to True; Sam 3 posts each line
    ''' Total into the balance, while Sam 2 writes zero amounts. Old selects the older-database
    ''' connections for that fetch.
    ''' </summary>
    Private Sub Add_To_Ti(ByVal Sam As Byte, ByVal X As Integer, ByVal Old As Boolean)
        ' With this in effect, a statement that fails (for example a missing column or a failed
        ' CDate) is skipped and the rest of the row is still assigned and updated.
        On Error Resume Next
        Dim I As Integer

        With TDataRc
            ' Opening row: code 20, note "Open Balance", dated at the start of the range. Rased
            ' itself is not changed. Example with Users_Digits = 2 and Rased = -150.456: SRased is
            ' "Credit", and Daen and Rased are both 150.46 while Maden stays 0.
            If Sam = 0 Then
                .AddNew()
                CN += 1
                .Fields("Number").Value = CN
                .Fields("NumRec").Value = 0
                .Fields("NumInv").Value = 0
                .Fields("RecInv").Value = ""
                .Fields("NoInv").Value = ""
                .Fields("Code").Value = 20
                .Fields("Date").Value = FDate.Value
                .Fields("Maden").Value = 0
                .Fields("Daen").Value = 0
                .Fields("Rased").Value = 0
                .Fields("SRased").Value = ""

                ' When Rased is exactly 0, neither branch runs and the row keeps zero amounts and
                ' an empty SRased; MoveAC only calls Sam 0 when Rased is nonzero.
                If Rased > 0 Then
                    .Fields("SRased").Value = "Debit"
                    .Fields("Maden").Value = Math.Round(Rased, Users_Digits)
                    .Fields("Rased").Value = Math.Round(Rased, Users_Digits)
                End If
                If Rased < 0 Then
                    .Fields("SRased").Value = "Credit"
                    .Fields("Daen").Value = Math.Round(Math.Abs(Rased), Users_Digits)
                    .Fields("Rased").Value = Math.Round(Math.Abs(Rased), Users_Digits)
                End If

                ' The opening row always carries the currency currently chosen on the form,
                ' because Rased is already expressed in that currency.
                .Fields("Money").Value = SMoney.Text
                .Fields("RMoney").Value = RMoney.Text
                .Fields("SolM").Value = Val(SolM.Text)
                .Fields("CodeA").Value = SCode.Text
                .Fields("NameA").Value = SName.Text
                .Fields("NumCodeA").Value = NumCode
                .Fields("NoteA").Value = "Open Balance"
                .Fields("CCode").Value = ""
                .Fields("Customer").Value = ""
                .Fields("NCustomer").Value = 0
                .Fields("Detail").Value = False
                .Fields("SalesMan").Value = ""
                .Fields("Pay").Value = ""
                .Fields("Stock").Value = ""
                .Fields("SGroup").Value = ""
                .Fields("NumCodeI").Value = 0
                .Fields("CodeI").Value = ""
                .Fields("NameI").Value = ""
                .Fields("Type").Value = ""
                .Fields("Serial").Value = ""
                .Fields("Note").Value = ""
                .Fields("Mensure").Value = ""
                .Fields("Color").Value = ""
                .Fields("Discount").Value = 0
                .Fields("VAT").Value = 0
                .Fields("Qty").Value = 0
                .Fields("UPrice").Value = 0
                .Fields("Total").Value = 0
                .Fields("SSend").Value = ""
                .Fields("Date1").Value = ""
                .Fields("Date2").Value = ""
                .Fields("TDate").Value = ""
                .Fields("ChequeV").Value = 0
                .Fields("Cheque").Value = ""
                .Fields("SNumInv").Value = ""
                .Fields("SNumDoc").Value = ""
                .Fields("NumDoc").Value = 0
                .Fields("IsView").Value = IsView
                .Fields("IsInvoice").Value = IsInvoice
                .Update()

                Me.Text = "Supplier Statement ..." & CN
            ElseIf Sam = 1 Or Sam = 5 Then
                .AddNew()
                CN += 1
                .Fields("Number").Value = CN
                ' When the entry has no NumInv (Val of an empty string is 0), the entry's own
                ' Number is used as the invoice number instead.
                .Fields("NumRec").Value = DT2.Rows(X).Item("ACC_D_E.NumB").ToString
                If Val(DT2.Rows(X).Item("ACC_D_E.NumInv").ToString) = 0 Then
                    .Fields("NumInv").Value = DT2.Rows(X).Item("ACC_D_E.Number").ToString
                Else
                    .Fields("NumInv").Value = DT2.Rows(X).Item("ACC_D_E.NumInv").ToString
                End If
                .Fields("RecInv").Value = DT2.Rows(X).Item("ACC_D_E.NumRec").ToString
                .Fields("NoInv").Value = DT2.Rows(X).Item("ACC_D_E.NoInvE").ToString
                .Fields("Code").Value = DT2.Rows(X).Item("ACC_D_E.Code").ToString
                .Fields("Date").Value = DT2.Rows(X).Item("E_Date").ToString
                ' Same currency as the form: amounts are copied unchanged and added to Rased as
                ' they are.
                If DT2.Rows(X).Item("E_Money").ToString = SMoney.Text Then
                    Rased += Val(DT2.Rows(X).Item("E_Maden").ToString) - Val(DT2.Rows(X).Item("E_Daen").ToString)
                    .Fields("Maden").Value = DT2.Rows(X).Item("E_Maden").ToString
                    .Fields("Daen").Value = DT2.Rows(X).Item("E_Daen").ToString
                    .Fields("Money").Value = SMoney.Text
                    .Fields("RMoney").Value = RMoney.Text
                    .Fields("SolM").Value = Val(SolM.Text)
                Else
                    ' Users_Check(33) chooses the direction of the conversion ratio. Example:
                    ' E_SolM 3.75 and SolM 1 give R1 = 3.75 when it is set and about 0.2667 when
                    ' it is not, so a Maden of 100 adds 375 or 26.67 to Rased.
                    If Users_Check(33) Then
                        R1 = Val(DT2.Rows(X).Item("E_SolM").ToString) / Val(SolM.Text)
                    Else
                        R1 = Val(SolM.Text) / Val(DT2.Rows(X).Item("E_SolM").ToString)
                    End If
                    Rased += (Val(DT2.Rows(X).Item("E_Maden").ToString) - Val(DT2.Rows(X).Item("E_Daen").ToString)) * R1

                    ' With "Different" selected, the row keeps its own currency and unconverted
                    ' amounts, but Rased still accumulates the converted value, so the balance
                    ' column stays in one unit (SolM is 1 for "Different").
                    If SMoney.Text = "Different" Then
                        .Fields("Maden").Value = DT2.Rows(X).Item("E_Maden").ToString
                        .Fields("Daen").Value = DT2.Rows(X).Item("E_Daen").ToString
                        .Fields("Money").Value = DT2.Rows(X).Item("E_Money").ToString
                        .Fields("RMoney").Value = DT2.Rows(X).Item("E_RMoney").ToString
                        .Fields("SolM").Value = DT2.Rows(X).Item("E_SolM").ToString
                    Else
                        .Fields("Maden").Value = Math.Round(Val(DT2.Rows(X).Item("E_Maden").ToString) * R1, Users_Digits)
                        .Fields("Daen").Value = Math.Round(Val(DT2.Rows(X).Item("E_Daen").ToString) * R1, Users_Digits)
                        .Fields("Money").Value = SMoney.Text
                        .Fields("RMoney").Value = RMoney.Text
                        .Fields("SolM").Value = Val(SolM.Text)
                    End If
                End If
                ' Rased and SRased hold the balance after this row: the absolute value, with the
                ' sign carried by "Debit" or "Credit". A balance of exactly 0 leaves 0 and "".
                .Fields("Rased").Value = 0
                .Fields("SRased").Value = ""

                If Rased > 0 Then
                    .Fields("SRased").Value = "Debit"
                    .Fields("Rased").Value = Math.Round(Rased, Users_Digits)
                End If
                If Rased < 0 Then
                    .Fields("SRased").Value = "Credit"
                    .Fields("Rased").Value = Math.Round(Math.Abs(Rased), Users_Digits)
                End If

                .Fields("CodeA").Value = DT2.Rows(X).Item("E_Code").ToString
                .Fields("NameA").Value = DT2.Rows(X).Item("ACC_D_E.Name").ToString
                .Fields("NumCodeA").Value = DT2.Rows(X).Item("ACC_D_E.NumCode").ToString
                ' IsView marks the first row of a grouped invoice; there the entry's own note is
                ' preferred, falling back to E_Note when that note is empty or the code is 2.
                If IsView Then
                    If DT2.Rows(X).Item("ACC_D_E.Note").ToString = "" Or .Fields("Code").Value = 2 Then
                        .Fields("NoteA").Value = DT2.Rows(X).Item("E_Note").ToString
                    Else
                        .Fields("NoteA").Value = DT2.Rows(X).Item("ACC_D_E.Note").ToString
                    End If
                Else
                    .Fields("NoteA").Value = DT2.Rows(X).Item("E_Note").ToString
                End If

                ' Codes up to 2 have no customer. Otherwise, the Stock_F customer columns are used
                ' when this entry is on the selected account; for the other side of the entry, the
                ' Stock_F account columns (NumCode, Code, Name) are used instead.
                If .Fields("Code").Value <= 2 Then
                    .Fields("CCode").Value = ""
                    .Fields("NCustomer").Value = 0
                    .Fields("Customer").Value = ""
                Else
                    If .Fields("CodeA").Value = SCode.Text Then
                        .Fields("NCustomer").Value = DT2.Rows(X).Item("Stock_F.NCustomer").ToString
                        .Fields("CCode").Value = DT2.Rows(X).Item("Stock_F.CCode").ToString
                        .Fields("Customer").Value = DT2.Rows(X).Item("Stock_F.Customer").ToString
                    Else
                        .Fields("NCustomer").Value = DT2.Rows(X).Item("Stock_F.NumCode").ToString
                        .Fields("CCode").Value = DT2.Rows(X).Item("Stock_F.Code").ToString
                        .Fields("Customer").Value = DT2.Rows(X).Item("Stock_F.Name").ToString
                    End If
                End If

                .Fields("Pay").Value = DT2.Rows(X).Item("Pay").ToString
                .Fields("SalesMan").Value = DT2.Rows(X).Item("SalesMan").ToString
                .Fields("Detail").Value = False
                .Fields("Stock").Value = ""
                .Fields("SGroup").Value = ""
                .Fields("NumCodeI").Value = 0
                .Fields("CodeI").Value = ""
                .Fields("NameI").Value = ""
                .Fields("Type").Value = ""
                .Fields("Serial").Value = ""
                .Fields("Note").Value = ""
                .Fields("Mensure").Value = ""
                .Fields("Color").Value = ""
                .Fields("Discount").Value = 0
                .Fields("VAT").Value = 0
                .Fields("Qty").Value = 0
                .Fields("UPrice").Value = 0
                .Fields("Total").Value = 0
                .Fields("SSend").Value = DT2.Rows(X).Item("ACC_D_E.SSendE").ToString
                .Fields("Date1").Value = ""
                .Fields("Date2").Value = ""
                .Fields("IsView").Value = IsView
                .Fields("IsInvoice").Value = IsInvoice
                ' The ACC_D_E CCode, Customer and NCustomer columns are stored in the TDate,
                ' Cheque and ChequeV fields of the statement row.
                .Fields("TDate").Value = DT2.Rows(X).Item("ACC_D_E.CCode").ToString
                .Fields("Cheque").Value = DT2.Rows(X).Item("ACC_D_E.Customer").ToString
                .Fields("ChequeV").Value = DT2.Rows(X).Item("ACC_D_E.NCustomer").ToString
                .Fields("SNumDoc").Value = DT2.Rows(X).Item("SNumDoc").ToString
                .Fields("NumDoc").Value = DT2.Rows(X).Item("NumDoc").ToString

                ' The invoice reference text is kept only for codes up to 2 and left empty for
                ' every other code.
                If .Fields("Code").Value <= 2 Then
                    .Fields("SNumInv").Value = DT2.Rows(X).Item("SNumInv").ToString
                Else
                    .Fields("SNumInv").Value = ""
                End If

                .Update()

                Me.Text = "Supplier Statement ..." & CN

            ElseIf Sam = 2 Or Sam = 3 Then
                ' MoveAC passes Sam 2 or 3 only for codes 4 to 8 and 10, so this condition holds
                ' on those calls. Line rows come from Stock_G, limited to those with an empty
                ' TypeE.
                If DT2.Rows(X).Item("ACC_D_E.Code").ToString <= 8 Or DT2.Rows(X).Item("ACC_D_E.Code").ToString = 10 Then
                    S6 = "Stock_G"
                    S7 = " And TypeE = ''"
                End If
                ' Fetches the invoice's lines by its NumInv, ordered by Num, into DS under the
                ' name S6. The connection set (old or current) follows the Old flag, and the
                ' syntax follows DatabaseType.
                If Old Then
                    If DatabaseType = DBType.SqlServer Then
                        Adapt = New SqlDataAdapter("SELECT * FROM " & S6 & " Where [Number] = " & DT2.Rows(X).Item("ACC_D_E.NumInv").ToString & S7 & " Order By [Num]", OldGSQLConnection)
                        Adapt.Fill(DS, S6)
                    ElseIf DatabaseType = DBType.Access Then
                        AAdapt = New OleDbDataAdapter("SELECT * FROM " & S6 & " Where [Number] = " & DT2.Rows(X).Item("ACC_D_E.NumInv").ToString & S7 & " Order By [Num]", OldAccessConnection)
                        AAdapt.Fill(DS, S6)
                    ElseIf DatabaseType = DBType.MySQL Then
                        MAdapt = New MySqlDataAdapter("SELECT * FROM " & S6 & " Where Number = " & DT2.Rows(X).Item("ACC_D_E.NumInv").ToString & S7 & " Order By Num", OldMySQLConnection)
                        MAdapt.Fill(DS, S6)
                    End If
                Else
                    If DatabaseType = DBType.SqlServer Then
                        Adapt = New SqlDataAdapter("SELECT * FROM " & S6 & " Where [Number] = " & DT2.Rows(X).Item("ACC_D_E.NumInv").ToString & S7 & " Order By [Num]", GSQLConnection)
                        Adapt.Fill(DS, S6)
                    ElseIf DatabaseType = DBType.Access Then
                        AAdapt = New OleDbDataAdapter("SELECT * FROM " & S6 & " Where [Number] = " & DT2.Rows(X).Item("ACC_D_E.NumInv").ToString & S7 & " Order By [Num]", AccessConnection)
                        AAdapt.Fill(DS, S6)
                    ElseIf DatabaseType = DBType.MySQL Then
                        MAdapt = New MySqlDataAdapter("SELECT * FROM " & S6 & " Where Number = " & DT2.Rows(X).Item("ACC_D_E.NumInv").ToString & S7 & " Order By Num", MySQLConnection)
                        MAdapt.Fill(DS, S6)
                    End If
                End If
                ' The line columns that supply the amount (Total) and the unit price (UPrice).
                S4 = "Total"
                S5 = "UPrice"
                ' Sam 3 runs only with Check03 off and writes no summary row of its own, so an
                ' invoice with no lines still gets one ledger row here carrying its amount. Sam 2
                ' follows a Sam 1 row, which already holds the amount, so Check03 on skips this
                ' block.
                If (Not DS.Tables.Contains(S6) OrElse DS.Tables(S6).Rows.Count = 0) And Check03.Checked = False Then
                    .AddNew()
                    CN += 1
                    .Fields("Number").Value = CN
                    .Fields("NumRec").Value = DT2.Rows(X).Item("ACC_D_E.NumB").ToString
                    If Val(DT2.Rows(X).Item("ACC_D_E.NumInv").ToString) = 0 Then
                        .Fields("NumInv").Value = DT2.Rows(X).Item("ACC_D_E.Number").ToString
                    Else
                        .Fields("NumInv").Value = DT2.Rows(X).Item("ACC_D_E.NumInv").ToString
                    End If
                    .Fields("RecInv").Value = DT2.Rows(X).Item("ACC_D_E.NumRec").ToString
                    .Fields("NoInv").Value = DT2.Rows(X).Item("ACC_D_E.NoInvE").ToString
                    .Fields("Code").Value = DT2.Rows(X).Item("ACC_D_E.Code").ToString
                    .Fields("Date").Value = DT2.Rows(X).Item("E_Date").ToString
                    If DT2.Rows(X).Item("E_Money").ToString = SMoney.Text Then
                        Rased += Val(DT2.Rows(X).Item("E_Maden").ToString) - Val(DT2.Rows(X).Item("E_Daen").ToString)
                        .Fields("Maden").Value = DT2.Rows(X).Item("E_Maden").ToString
                        .Fields("Daen").Value = DT2.Rows(X).Item("E_Daen").ToString
                        .Fields("Money").Value = SMoney.Text
                        .Fields("RMoney").Value = RMoney.Text
                        .Fields("SolM").Value = Val(SolM.Text)
                    Else
                        If Users_Check(33) Then
                            R1 = Val(DT2.Rows(X).Item("E_SolM").ToString) / Val(SolM.Text)
                        Else
                            R1 = Val(SolM.Text) / Val(DT2.Rows(X).Item("E_SolM").ToString)
                        End If
                        Rased += (Val(DT2.Rows(X).Item("E_Maden").ToString) - Val(DT2.Rows(X).Item("E_Daen").ToString)) * R1
                        If SMoney.Text = "Different" Then
                            .Fields("Maden").Value = DT2.Rows(X).Item("E_Maden").ToString
                            .Fields("Daen").Value = DT2.Rows(X).Item("E_Daen").ToString
                            .Fields("Money").Value = DT2.Rows(X).Item("E_Money").ToString
                            .Fields("RMoney").Value = DT2.Rows(X).Item("E_RMoney").ToString
                            .Fields("SolM").Value = DT2.Rows(X).Item("E_SolM").ToString
                        Else
                            .Fields("Maden").Value = Math.Round(Val(DT2.Rows(X).Item("E_Maden").ToString) * R1, Users_Digits)
                            .Fields("Daen").Value = Math.Round(Val(DT2.Rows(X).Item("E_Daen").ToString) * R1, Users_Digits)
                            .Fields("Money").Value = SMoney.Text
                            .Fields("RMoney").Value = RMoney.Text
                            .Fields("SolM").Value = Val(SolM.Text)
                        End If
                    End If
                    .Fields("Rased").Value = 0
                    .Fields("SRased").Value = ""
                    If Rased > 0 Then
                        .Fields("SRased").Value = "Debit"
                        .Fields("Rased").Value = Math.Round(Rased, Users_Digits)
                    End If
                    If Rased < 0 Then
                        .Fields("SRased").Value = "Credit"
                        .Fields("Rased").Value = Math.Round(Math.Abs(Rased), Users_Digits)
                    End If

                    .Fields("CodeA").Value = DT2.Rows(X).Item("E_Code").ToString
                    .Fields("NameA").Value = DT2.Rows(X).Item("ACC_D_E.Name").ToString
                    .Fields("NumCodeA").Value = DT2.Rows(X).Item("ACC_D_E.NumCode").ToString
                    ' Unlike the Sam 1 path, this row takes its note from Stock_F.Note and leaves
                    ' the cheque and document fields empty.
                    .Fields("NoteA").Value = DT2.Rows(X).Item("Stock_F.Note").ToString
                    If .Fields("CodeA").Value = SCode.Text Then
                        .Fields("NCustomer").Value = DT2.Rows(X).Item("Stock_F.NCustomer").ToString
                        .Fields("CCode").Value = DT2.Rows(X).Item("Stock_F.CCode").ToString
                        .Fields("Customer").Value = DT2.Rows(X).Item("Stock_F.Customer").ToString
                    Else
                        .Fields("NCustomer").Value = DT2.Rows(X).Item("Stock_F.NumCode").ToString
                        .Fields("CCode").Value = DT2.Rows(X).Item("Stock_F.Code").ToString
                        .Fields("Customer").Value = DT2.Rows(X).Item("Stock_F.Name").ToString
                    End If
                    .Fields("Pay").Value = DT2.Rows(X).Item("Pay").ToString
                    .Fields("SalesMan").Value = DT2.Rows(X).Item("SalesMan").ToString
                    .Fields("Detail").Value = False
                    .Fields("Stock").Value = ""
                    .Fields("SGroup").Value = ""
                    .Fields("NumCodeI").Value = 0
                    .Fields("CodeI").Value = ""
                    .Fields("NameI").Value = ""
                    .Fields("Type").Value = ""
                    .Fields("Serial").Value = ""
                    .Fields("Note").Value = ""
                    .Fields("Mensure").Value = ""
                    .Fields("Color").Value = ""
                    .Fields("Discount").Value = 0
                    .Fields("VAT").Value = 0
                    .Fields("Qty").Value = 0
                    .Fields("UPrice").Value = 0
                    .Fields("Total").Value = 0
                    .Fields("SSend").Value = DT2.Rows(X).Item("ACC_D_E.SSendE").ToString
                    .Fields("Date1").Value = ""
                    .Fields("Date2").Value = ""
                    .Fields("TDate").Value = ""
                    .Fields("IsView").Value = IsView
                    .Fields("Cheque").Value = ""
                    .Fields("ChequeV").Value = ""
                    .Fields("SNumDoc").Value = ""
                    .Fields("NumDoc").Value = 0
                    .Fields("SNumInv").Value = ""
                    .Fields("IsInvoice").Value = IsInvoice
                    .Update()

                    Me.Text = "Supplier Statement ..." & CN
                End If

                ' One detail row per invoice line. Example for Sam 3 in the form's currency: with
                ' E_Maden 500, lines totalling 200 and 300, and Rased 1000 before the call, the
                ' rows get Maden 200 and 300 and balances 1200 and 1500.
                For I = 0 To DS.Tables(S6).Rows.Count - 1
                    .AddNew()
                    CN += 1
                    .Fields("Number").Value = CN
                    .Fields("NumRec").Value = DT2.Rows(X).Item("ACC_D_E.NumB").ToString
                    If IsLast = True Then
                        .Fields("NumInv").Value = 0
                    Else
                        If Val(DT2.Rows(X).Item("ACC_D_E.NumInv").ToString) = 0 Then
                            .Fields("NumInv").Value = DT2.Rows(X).Item("ACC_D_E.Number").ToString
                        Else
                            .Fields("NumInv").Value = DT2.Rows(X).Item("ACC_D_E.NumInv").ToString
                        End If
                    End If
                    .Fields("RecInv").Value = DT2.Rows(X).Item("ACC_D_E.NumRec").ToString
                    .Fields("NoInv").Value = DT2.Rows(X).Item("ACC_D_E.NoInvE").ToString
                    .Fields("Code").Value = DT2.Rows(X).Item("ACC_D_E.Code").ToString
                    .Fields("Date").Value = DT2.Rows(X).Item("E_Date").ToString
                    ' Same currency: UPrice and Total are copied as stored. Sam 2 writes zero
                    ' amounts, because the Sam 1 row written just before carries the invoice's
                    ' money.
                    If DT2.Rows(X).Item("E_Money").ToString = SMoney.Text Then
                        If Sam = 2 Then
                            .Fields("Maden").Value = 0
                            .Fields("Daen").Value = 0
                        ElseIf Sam = 3 Then
                            ' The sign of the invoice entry decides the side for every line: a
                            ' positive E_Maden puts each line Total into Maden and adds it to
                            ' Rased, and otherwise into Daen, subtracting it from Rased.
                            If Val(DT2.Rows(X).Item("E_Maden").ToString) > 0 Then
                                .Fields("Daen").Value = 0
                                Rased += Val(DS.Tables(S6).Rows(I).Item(S4).ToString)
                                .Fields("Maden").Value = Val(DS.Tables(S6).Rows(I).Item(S4).ToString)
                            Else
                                .Fields("Maden").Value = 0
                                Rased -= Val(DS.Tables(S6).Rows(I).Item(S4).ToString)
                                .Fields("Daen").Value = Val(DS.Tables(S6).Rows(I).Item(S4).ToString)
                            End If
                        End If
                        .Fields("Money").Value = SMoney.Text
                        .Fields("RMoney").Value = RMoney.Text
                        .Fields("SolM").Value = Val(SolM.Text)
                        .Fields("UPrice").Value = Val(DS.Tables(S6).Rows(I).Item(S5).ToString)
                        .Fields("Total").Value = Val(DS.Tables(S6).Rows(I).Item(S4).ToString)
                    Else
                        ' Same R1 rule as for single rows, applied to the line Total and UPrice
                        ' instead of the entry amounts.
                        If Users_Check(33) Then
                            R1 = Val(DT2.Rows(X).Item("E_SolM").ToString) / Val(SolM.Text)
                        Else
                            R1 = Val(SolM.Text) / Val(DT2.Rows(X).Item("E_SolM").ToString)
                        End If
                        If Sam = 2 Then
                            .Fields("Maden").Value = 0
                            .Fields("Daen").Value = 0
                        ElseIf Sam = 3 Then
                            If Val(DT2.Rows(X).Item("E_Maden").ToString) > 0 Then
                                Rased += Val(DS.Tables(S6).Rows(I).Item(S4).ToString) * R1
                                ' As for single rows, "Different" keeps the line amounts
                                ' unconverted in the row while Rased still moves by the converted
                                ' amount.
                                If SMoney.Text = "Different" Then
                                    .Fields("Daen").Value = 0
                                    .Fields("Maden").Value = Val(DS.Tables(S6).Rows(I).Item(S4).ToString)
                                Else
                                    .Fields("Daen").Value = 0
                                    .Fields("Maden").Value = Math.Round(Val(DS.Tables(S6).Rows(I).Item(S4).ToString) * R1, Users_Digits)
                                End If
                            Else
                                Rased -= Val(DS.Tables(S6).Rows(I).Item(S4).ToString) * R1
                                If SMoney.Text = "Different" Then
                                    .Fields("Maden").Value = 0
                                    .Fields("Daen").Value = Val(DS.Tables(S6).Rows(I).Item(S4).ToString)
                                Else
                                    .Fields("Maden").Value = 0
                                    .Fields("Daen").Value = Math.Round(Val(DS.Tables(S6).Rows(I).Item(S4).ToString) * R1, Users_Digits)
                                End If
                            End If
                        End If
                        If SMoney.Text = "Different" Then
                            .Fields("Money").Value = DT2.Rows(X).Item("E_Money").ToString
                            .Fields("RMoney").Value = DT2.Rows(X).Item("E_RMoney").ToString
                            .Fields("SolM").Value = DT2.Rows(X).Item("E_SolM").ToString
                            .Fields("UPrice").Value = Val(DS.Tables(S6).Rows(I).Item(S5).ToString)
                            .Fields("Total").Value = Val(DS.Tables(S6).Rows(I).Item(S4).ToString)
                        Else
                            .Fields("Money").Value = SMoney.Text
                            .Fields("RMoney").Value = RMoney.Text
                            .Fields("SolM").Value = Val(SolM.Text)
                            ' Outside "Different", the price and total shown are converted and
                            ' rounded to Users_Digits.
                            .Fields("UPrice").Value = Math.Round(Val(DS.Tables(S6).Rows(I).Item(S5).ToString) * R1, Users_Digits)
                            .Fields("Total").Value = Math.Round(Val(DS.Tables(S6).Rows(I).Item(S4).ToString) * R1, Users_Digits)
                        End If
                    End If

                    .Fields("Rased").Value = 0
                    .Fields("SRased").Value = ""
                    ' Only Sam 3 fills the balance column for line rows; Sam 2 line rows keep
                    ' Rased 0 and an empty SRased, since the balance was already shown on the
                    ' summary row.
                    If Sam = 3 Then
                        If Rased > 0 Then
                            .Fields("SRased").Value = "Debit"
                            .Fields("Rased").Value = Math.Round(Rased, Users_Digits)
                        End If
                        If Rased < 0 Then
                            .Fields("SRased").Value = "Credit"
                            .Fields("Rased").Value = Math.Round(Math.Abs(Rased), Users_Digits)
                        End If
                    End If

                    .Fields("CodeA").Value = DT2.Rows(X).Item("E_Code").ToString
                    .Fields("NameA").Value = DT2.Rows(X).Item("ACC_D_E.Name").ToString
                    .Fields("NumCodeA").Value = DT2.Rows(X).Item("ACC_D_E.NumCode").ToString
                    ' Customer selection follows the same rule as for single rows: this account's
                    ' own entries show the Stock_F customer, and other entries show the Stock_F
                    ' account.
                    .Fields("NoteA").Value = DT2.Rows(X).Item("Stock_F.Note").ToString
                    If .Fields("CodeA").Value = SCode.Text Then
                        .Fields("NCustomer").Value = DT2.Rows(X).Item("Stock_F.NCustomer").ToString
                        .Fields("CCode").Value = DT2.Rows(X).Item("Stock_F.CCode").ToString
                        .Fields("Customer").Value = DT2.Rows(X).Item("Stock_F.Customer").ToString
                    Else
                        .Fields("NCustomer").Value = DT2.Rows(X).Item("Stock_F.NumCode").ToString
                        .Fields("CCode").Value = DT2.Rows(X).Item("Stock_F.Code").ToString
                        .Fields("Customer").Value = DT2.Rows(X).Item("Stock_F.Name").ToString
                    End If
                    .Fields("Pay").Value = DT2.Rows(X).Item("Pay").ToString
                    .Fields("SalesMan").Value = DT2.Rows(X).Item("SalesMan").ToString
                    .Fields("Detail").Value = True
                    .Fields("Stock").Value = ""
                    .Fields("SGroup").Value = ""
                    .Fields("NumCodeI").Value = 0
                    .Fields("CodeI").Value = ""
                    .Fields("NameI").Value = ""

                    .Fields("Type").Value = ""
                    .Fields("Serial").Value = ""
                    .Fields("Note").Value = ""
                    .Fields("Mensure").Value = ""
                    .Fields("Color").Value = ""
                    .Fields("Discount").Value = 0
                    .Fields("VAT").Value = 0
                    .Fields("Qty").Value = 0
                    .Fields("SSend").Value = DT2.Rows(X).Item("ACC_D_E.SSendE").ToString
                    .Fields("Date1").Value = ""
                    .Fields("Date2").Value = ""
                    .Fields("TDate").Value = ""
                    .Fields("IsView").Value = IsView
                    .Fields("Cheque").Value = ""
                    .Fields("ChequeV").Value = ""
                    .Fields("SNumDoc").Value = ""
                    .Fields("NumDoc").Value = 0
                    .Fields("SNumInv").Value = ""
                    ' Line rows are never flagged as invoices, whatever IsInvoice holds.
                    .Fields("IsInvoice").Value = False

                    ' The item, quantity, discount, VAT and date columns are copied for codes up
                    ' to 8 or 10. Date1 and Date2 go through CDate, so an empty or unparsable
                    ' value fails that assignment and leaves the field as set above.
                    If .Fields("Code").Value <= 8 Or .Fields("Code").Value = 10 Then
                        .Fields("Stock").Value = DS.Tables(S6).Rows(I)("Stock").ToString
                        .Fields("SGroup").Value = DS.Tables(S6).Rows(I)("SGroup").ToString
                        .Fields("NumCodeI").Value = DS.Tables(S6).Rows(I)("NumCode").ToString
                        .Fields("CodeI").Value = DS.Tables(S6).Rows(I)("Code").ToString
                        .Fields("Type").Value = DS.Tables(S6).Rows(I)("Type").ToString
                        .Fields("Serial").Value = DS.Tables(S6).Rows(I)("Serial").ToString
                        .Fields("Mensure").Value = DS.Tables(S6).Rows(I)("Mensure").ToString
                        .Fields("Color").Value = DS.Tables(S6).Rows(I)("Color").ToString
                        .Fields("Qty").Value = DS.Tables(S6).Rows(I)("Qty").ToString
                        .Fields("Discount").Value = DS.Tables(S6).Rows(I)("Discount").ToString
                        .Fields("VAT").Value = DS.Tables(S6).Rows(I)("VAT").ToString
                        .Fields("Date1").Value = CDate(DS.Tables(S6).Rows(I)("Date1").ToString)
                        .Fields("Date2").Value = CDate(DS.Tables(S6).Rows(I)("Date2").ToString)
                    End If

                    ' The item name and line note are copied for every code.
                    .Fields("NameI").Value = DS.Tables(S6).Rows(I)("Name").ToString
                    .Fields("Note").Value = DS.Tables(S6).Rows(I)("Note").ToString

                    .Update()

                    Me.Text = "Supplier Statement ..." & CN
                Next I
                ' Fill appends to an existing table, so it is emptied here to make the next
                ' invoice's fetch start empty.
                DS.Tables(S6).Clear()
            End If
        End With
    End Sub
    ''' <summary>
    ''' Builds the whole statement. It opens the temp database, creates the table, builds the
    ''' filters, loads the in-range rows (DT2) and all rows (DT1), and sums the opening balance. It
    ''' then writes an opening row and walks DT2, choosing the Add_To_Ti mode per row. With Check19
    ''' it also walks the chain of older databases into a second table.
    ''' </summary>
    Private Sub MoveAC()
        On Error Resume Next
        ' Starts unflagged, so rows outside grouped invoices are written with IsView False.
        IsView = False
        Me.Cursor = Cursors.WaitCursor
        ' State 1 is the ADO open state; an open connection is closed first so Open can be called
        ' again on the same object.
        If dbTemp.State = 1 Then dbTemp.Close()
        dbTemp.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\Temp\Temp.mdb")
        ' A fresh table name is taken on each run and the table is created before TDataRc is
        ' opened on it.
        TTi = Get_TableName()
        Create_Tables(TTi, 2)
        ' Resets the shared state, so each run starts numbering from 1 with a zero balance and no
        ' invoice seen.
        S2 = ""
        S3 = ""
        CN = 0
        Rased = 0
        LastInv = 0
        ' Limits rows to the selected account code, with single quotes doubled so a quote in the
        ' code stays inside the literal.
        S1 = "ACC_D_E.E_Code = '" & SCode.Text.Replace("'", "''") & "'"
        ' When Users_Check(36) is off, rows with SP set are excluded; SQL Server compares SP with
        ' the text 'False', and the other engines with the literal False.
        If Users_Check(36) = False And DatabaseType = DBType.SqlServer Then
            S3 = " And ACC_D_E.SP = 'False'"
        ElseIf Users_Check(36) = False And Not DatabaseType = DBType.SqlServer Then
            S3 = " And ACC_D_E.SP = False"
        End If
        ' Unless Check20 is checked, entries whose Maden plus Daen is zero are dropped.
        If Check20.Checked = False Then S3 &= " And (ACC_D_E.E_Maden + ACC_D_E.E_Daen) <> 0"
        ' Unless Check21 is checked, only entries whose SSend equals that fixed text are kept.
        If Check21.Checked = False Then S3 &= " And ACC_D_E.SSend = 'مرحل'"

        ' Every unchecked entry in either list adds an exclusion on NoInvE; a value present in
        ' both lists is simply excluded twice.
        For I As Integer = 0 To List1.Items.Count - 1
            If Not List1.GetItemChecked(I) Then S3 &= " And ACC_D_E.NoInvE <> '" & List1.Items(I) & "'"
        Next
        For I As Integer = 0 To List2.Items.Count - 1
            If Not List2.GetItemChecked(I) Then S3 &= " And ACC_D_E.NoInvE <> '" & List2.Items(I) & "'"
        Next

        ' TDataRc must be open on the new table before any Add_To_Ti call below.
        Open_Rec(dbTemp, TDataRc, "Select * From [" & TTi & "]")
        ' In-range rows for the account. The LEFT JOIN keeps entries with no Stock_F row, and an
        ' entry with several Stock_F rows appears once per match. Access delimits the dates with
        ' #, and the other engines with quotes.
        If DatabaseType = DBType.SqlServer Then
            GSQLCmd = New SqlCommand("Select * From ACC_D_E LEFT JOIN Stock_F ON ACC_D_E.Number = Stock_F.NumRec" & _
                                     " WHERE ACC_D_E.E_Date >= '" & Format(FDate.Value, R_Date) & "' And ACC_D_E.E_Date <= '" & _
                                     Format(TDate.Value, R_Date) & "' And " & S1 & S2 & S3 & _
                                     " Order By ACC_D_E.E_Date, ACC_D_E.NumB, ACC_D_E.Number, ACC_D_E.Num", GSQLConnection)
            GDR = GSQLCmd.ExecuteReader
            DT2.Load(GDR)
            GDR.Close()
        ElseIf DatabaseType = DBType.Access Then
            AccessCmd = New OleDbCommand("Select * From ACC_D_E LEFT JOIN Stock_F ON ACC_D_E.Number = Stock_F.NumRec" & _
                                     " WHERE ACC_D_E.E_Date >= #" & Format(FDate.Value, R_Date) & "# And ACC_D_E.E_Date <= #" & _
                                     Format(TDate.Value, R_Date) & "# And " & S1 & S2 & S3 & _
                                     " Order By ACC_D_E.E_Date, ACC_D_E.NumB, ACC_D_E.Number, ACC_D_E.Num", AccessConnection)
            AccessDR = AccessCmd.ExecuteReader()
            ' Access and MySQL readers go through Load_Joined with the two table names, while SQL
            ' Server loads straight into the DataTable.
            Load_Joined(DT2, AccessDR, "ACC_D_E", "Stock_F")
            AccessDR.Close()
        ElseIf DatabaseType = DBType.MySQL Then
            MySQLCmd = New MySqlCommand("Select * From ACC_D_E LEFT JOIN Stock_F ON ACC_D_E.Number = Stock_F.NumRec" & _
                                     " WHERE ACC_D_E.E_Date >= '" & Format(FDate.Value, R_Date) & "' And ACC_D_E.E_Date <= '" & _
                                     Format(TDate.Value, R_Date) & "' And " & S1 & S2 & S3 & _
                                     " Order By ACC_D_E.E_Date, ACC_D_E.NumB, ACC_D_E.Number, ACC_D_E.Num", MySQLConnection)
            MyDR = MySQLCmd.ExecuteReader()
            Load_Joined(DT2, MyDR, "ACC_D_E", "Stock_F")
            MyDR.Close()
        End If
        ' The same query without the date range, giving every filtered row for the account, for
        ' the opening balance.
        If DatabaseType = DBType.SqlServer Then
            GSQLCmd = New SqlCommand("Select * From ACC_D_E LEFT JOIN Stock_F ON ACC_D_E.Number = Stock_F.NumRec" & _
                                     " WHERE " & S1 & S3 & _
                                     " Order By ACC_D_E.E_Date, ACC_D_E.NumB, ACC_D_E.Number, ACC_D_E.Num", GSQLConnection)
            GDR = GSQLCmd.ExecuteReader
            DT1.Load(GDR)
            GDR.Close()
        ElseIf DatabaseType = DBType.Access Then
            AccessCmd = New OleDbCommand("Select * From ACC_D_E LEFT JOIN Stock_F ON ACC_D_E.Number = Stock_F.NumRec" & _
                                     " WHERE " & S1 & S3 & _
                                     " Order By ACC_D_E.E_Date, ACC_D_E.NumB, ACC_D_E.Number, ACC_D_E.Num", AccessConnection)
            AccessDR = AccessCmd.ExecuteReader()
            Load_Joined(DT1, AccessDR, "ACC_D_E", "Stock_F")
            AccessDR.Close()
        ElseIf DatabaseType = DBType.MySQL Then
            MySQLCmd = New MySqlCommand("Select * From ACC_D_E LEFT JOIN Stock_F ON ACC_D_E.Number = Stock_F.NumRec" & _
                                     " WHERE " & S1 & S3 & _
                                     " Order By ACC_D_E.E_Date, ACC_D_E.NumB, ACC_D_E.Number, ACC_D_E.Num", MySQLConnection)
            MyDR = MySQLCmd.ExecuteReader()
            Load_Joined(DT1, MyDR, "ACC_D_E", "Stock_F")
            MyDR.Close()
        End If

        ' DT1 is sorted by date, so the loop stops at the first row on or after the first in-range
        ' date. Because both tables share the same filters, the rows summed are exactly those
        ' before the range. Example: rows on the 1st (Maden 100) and the 3rd (Daen 40) before an
        ' in-range row on the 5th give Rased = 60.
        If DT2.Rows.Count > 0 Then
            For I As Integer = 0 To DT1.Rows.Count - 1
                If CDate(DT1.Rows(I).Item("E_Date").ToString) < CDate(DT2.Rows(0).Item("E_Date").ToString) Then
                    If DT1.Rows(I).Item("E_Money").ToString = SMoney.Text Then
                        Rased += Val(DT1.Rows(I).Item("E_Maden").ToString) - Val(DT1.Rows(I).Item("E_Daen").ToString)
                    Else
                        If Users_Check(33) Then
                            R1 = Val(DT1.Rows(I).Item("E_SolM").ToString) / Val(SolM.Text)
                        Else
                            R1 = Val(SolM.Text) / Val(DT1.Rows(I).Item("E_SolM").ToString)
                        End If
                        Rased += (Val(DT1.Rows(I).Item("E_Maden").ToString) - Val(DT1.Rows(I).Item("E_Daen").ToString)) * R1
                    End If
                Else
                    Exit For
                End If
                Application.DoEvents()
            Next
        ElseIf DT1.Rows.Count > 0 Then
            For I As Integer = 0 To DT1.Rows.Count - 1
                If DT1.Rows(I).Item("E_Date").ToString <= TDate.Value Then
                    If DT1.Rows(I).Item("E_Money").ToString = SMoney.Text Then
                        Rased += Val(DT1.Rows(I).Item("E_Maden").ToString) - Val(DT1.Rows(I).Item("E_Daen").ToString)
                    Else
                        If Users_Check(33) Then
                            R1 = Val(DT1.Rows(I).Item("E_SolM").ToString) / Val(SolM.Text)
                        Else
                            R1 = Val(SolM.Text) / Val(DT1.Rows(I).Item("E_SolM").ToString)
                        End If
                        Rased += (Val(DT1.Rows(I).Item("E_Maden").ToString) - Val(DT1.Rows(I).Item("E_Daen").ToString)) * R1
                    End If
                Else
                    Exit For
                End If
                Application.DoEvents()
            Next
        End If
        ' DT1 is emptied so the next run's Load does not add to these rows.
        DT1.Clear()

        ' The opening-balance row is written only when the earlier rows leave a nonzero balance.
        If Not Rased = 0 Then
            Add_To_Ti(0, 0, False)
        End If

        ' Codes up to 3, code 9 and from 11 up are always single ledger rows. Codes 4 to 8 and 10
        ' are invoices, and their layout depends on Check02 and Check03.
        For I As Integer = 0 To DT2.Rows.Count - 1
            ' The code column is text, so these comparisons convert it to a number. An empty code
            ' compares as 0 and takes this first branch.
            If DT2.Rows(I).Item("ACC_D_E.Code").ToString <= 3 Then
                IsInvoice = False
                Add_To_Ti(1, I, False)
            ElseIf DT2.Rows(I).Item("ACC_D_E.Code").ToString >= 11 Or DT2.Rows(I).Item("ACC_D_E.Code").ToString = 9 Then
                IsInvoice = False
                Add_To_Ti(1, I, False)
            Else
                ' With Check02 off, invoice codes are written as single ledger rows like every
                ' other code.
                If Check02.Checked = False Then
                    IsInvoice = False
                    Add_To_Ti(1, I, False)
                Else
                    ' Check03 on: the first row of each invoice Number gets IsView, and also
                    ' IsInvoice unless Num is above 2, followed by a Sam 1 summary row and Sam 2
                    ' line rows. Example: two rows with Number 7 and Num 1 and 2 give a summary
                    ' plus line rows for the first, and a plain unflagged row for the second.
                    If Check03.Checked = True Then
                        If LastInv = DT2.Rows(I).Item("ACC_D_E.Number").ToString Then
                            IsView = False
                            IsInvoice = False
                        Else
                            IsView = True
                            IsInvoice = True
                        End If

                        If Val(DT2.Rows(I).Item("Num").ToString) > 2 Then
                            IsInvoice = False
                        End If

                        Add_To_Ti(1, I, False)
                        If Not LastInv = DT2.Rows(I).Item("ACC_D_E.Number").ToString And Val(DT2.Rows(I).Item("Num").ToString) <= 2 Then
                            Add_To_Ti(2, I, False)
                        End If
                        LastInv = DT2.Rows(I).Item("ACC_D_E.Number").ToString
                    Else
                        ' Check03 off: the first row of a new invoice with Num up to 2 is expanded
                        ' by Sam 3 into line rows carrying the amounts; every other row goes
                        ' through Sam 1.
                        If Check03.Checked = False Then
                            If LastInv = DT2.Rows(I).Item("ACC_D_E.Number").ToString Then
                                IsView = False
                                IsInvoice = False
                            Else
                                IsView = True
                                IsInvoice = False
                            End If
                            If Not LastInv = DT2.Rows(I).Item("ACC_D_E.Number").ToString And Val(DT2.Rows(I).Item("Num").ToString) <= 2 Then
                                Add_To_Ti(3, I, False)
                            Else
                                Add_To_Ti(1, I, False)
                            End If
                            LastInv = DT2.Rows(I).Item("ACC_D_E.Number").ToString
                        End If
                    End If
                End If
            End If
            Application.DoEvents()
        Next I
        ' Empties DT2 and closes the recordset so that the older-database pass can reuse both.
        DT2.Clear()
        TDataRc.Close()

        ' Walks a chain of older databases, starting from Users_DataBase, and writes them into
        ' TTi1, which is created on the first successful pass. No date range and no opening
        ' balance apply there; CN, Rased and LastInv restart for each database, so the running
        ' balance restarts too.
        If Check19.Checked Then
            Dim X As Integer = 0
            Dim Vv$ = Users_DataBase
            Do Until Vv = ""
                CN = 0
                Rased = 0
                LastInv = 0
                OldGeneralConnection(Vv, False)
                ' PassGo comes from OldGeneralConnection; when it is False the chain stops, and X
                ' is decremented so that it counts only the completed passes.
                If PassGo Then
                    If X = 0 Then
                        TTi1 = Get_TableName()
                        Create_Tables(TTi1, 2)
                    End If
                    Open_Rec(dbTemp, TDataRc, "Select * From [" & TTi1 & "]")
                    If DatabaseType = DBType.SqlServer Then
                        OldGSQLCmd = New SqlCommand("Select * From ACC_D_E LEFT JOIN Stock_F ON ACC_D_E.Number = Stock_F.NumRec" & _
                                                 " WHERE " & S1 & S3 & _
                                                 " Order By ACC_D_E.E_Date, ACC_D_E.NumB, ACC_D_E.Number, ACC_D_E.Num", OldGSQLConnection)
                        OldGDR = OldGSQLCmd.ExecuteReader
                        DT2.Load(OldGDR)
                        OldGDR.Close()
                    ElseIf DatabaseType = DBType.Access Then
                        OldAccessCmd = New OleDbCommand("Select * From ACC_D_E LEFT JOIN Stock_F ON ACC_D_E.Number = Stock_F.NumRec" & _
                                                 " WHERE " & S1 & S3 & _
                                                 " Order By ACC_D_E.E_Date, ACC_D_E.NumB, ACC_D_E.Number, ACC_D_E.Num", OldAccessConnection)
                        OldAccessDR = OldAccessCmd.ExecuteReader()
                        DT2.Load(OldAccessDR)
                        OldAccessDR.Close()
                    ElseIf DatabaseType = DBType.MySQL Then
                        OldMySQLCmd = New MySqlCommand("Select * From ACC_D_E LEFT JOIN Stock_F ON ACC_D_E.Number = Stock_F.NumRec" & _
                                                 " WHERE " & S1 & S3 & _
                                                 " Order By ACC_D_E.E_Date, ACC_D_E.NumB, ACC_D_E.Number, ACC_D_E.Num", OldMySQLConnection)
                        OldMyDR = OldMySQLCmd.ExecuteReader()
                        DT2.Load(OldMyDR)
                        OldMyDR.Close()
                    End If

                    ' Same per-row choice of Add_To_Ti mode as for the current database, with Old
                    ' set to True so that invoice lines are read from the older connections.
                    For I As Integer = 0 To DT2.Rows.Count - 1
                        If DT2.Rows(I).Item("ACC_D_E.Code").ToString <= 3 Then
                            IsInvoice = False
                            Add_To_Ti(1, I, True)
                        ElseIf DT2.Rows(I).Item("ACC_D_E.Code").ToString >= 11 Or DT2.Rows(I).Item("ACC_D_E.Code").ToString = 9 Then
                            IsInvoice = False
                            Add_To_Ti(1, I, True)
                        Else
                            If Check02.Checked = False Then
                                IsInvoice = False
                                Add_To_Ti(1, I, True)
                            Else
                                If Check03.Checked = True Then
                                    If LastInv = DT2.Rows(I).Item("ACC_D_E.Number").ToString Then
                                        IsView = False
                                        IsInvoice = False
                                    Else
                                        IsView = True
                                        IsInvoice = True
                                    End If
                                    If Val(DT2.Rows(I).Item("Num").ToString) > 2 Then
                                        IsInvoice = False
                                    End If
                                    Add_To_Ti(1, I, True)
                                    If Not LastInv = DT2.Rows(I).Item("ACC_D_E.Number").ToString And Val(DT2.Rows(I).Item("Num").ToString) <= 2 Then
                                        Add_To_Ti(2, I, True)
                                    End If
                                    LastInv = DT2.Rows(I).Item("ACC_D_E.Number").ToString
                                Else
                                    If Check03.Checked = False Then
                                        If LastInv = DT2.Rows(I).Item("ACC_D_E.Number").ToString Then
                                            IsView = False
                                            IsInvoice = False
                                        Else
                                            IsView = True
                                            IsInvoice = False
                                        End If
                                        If Not LastInv = DT2.Rows(I).Item("ACC_D_E.Number").ToString And Val(DT2.Rows(I).Item("Num").ToString) <= 2 Then
                                            Add_To_Ti(3, I, True)
                                        Else
                                            Add_To_Ti(1, I, True)
                                        End If
                                        LastInv = DT2.Rows(I).Item("ACC_D_E.Number").ToString
                                    End If
                                End If
                            End If
                        End If
                        Application.DoEvents()
                    Next I
                    DT2.Clear()
                    TDataRc.Close()

                    ' The next database name is read from the SDataBase column of this database's
                    ' Constants table; an empty value ends the loop.
                    X += 1
                    Vv$ = ""
                    If DatabaseType = DBType.SqlServer Then
                        OldGSQLCmd.CommandText = "SELECT * FROM [Constants]"
                        OldGDR = OldGSQLCmd.ExecuteReader
                        OldGDR.Read()
                        Vv$ = OldGDR("SDataBase")
                        OldGDR.Close()
                    ElseIf DatabaseType = DBType.Access Then
                        OldAccessCmd.CommandText = "SELECT * FROM [Constants]"
                        OldAccessDR = OldAccessCmd.ExecuteReader
                        OldAccessDR.Read()
                        Vv$ = OldAccessDR("SDataBase")
                        OldAccessDR.Close()
                    ElseIf DatabaseType = DBType.MySQL Then
                        OldMySQLCmd.CommandText = "SELECT * FROM Constants"
                        OldMyDR = OldMySQLCmd.ExecuteReader
                        OldMyDR.Read()
                        Vv$ = OldMyDR("SDataBase")
                        OldMyDR.Close()
                    End If
                Else
                    Vv$ = ""
                    X = X - 1
                End If
                ' All three old connections are closed after every pass, whichever type was used.
                OldGSQLConnection.Close()
                OldAccessConnection.Close()
                OldMySQLConnection.Close()
            Loop
            ' Numbers restart at 1 in each database, so the combined table is renumbered in order
            ' of Date and then the old Number, giving one sequence across all passes.
            If X > 0 Then
                CN = 1
                Open_Rec(dbTemp, TDataRc, "Select * From [" & TTi1 & "] Order By [Date], [Number]")
                Do Until TDataRc.EOF = True
                    TDataRc.Fields("Number").Value = CN
                    TDataRc.Update()
                    TDataRc.MoveNext()
                    Application.DoEvents()
                    CN += 1
                Loop
                TDataRc.Close()
            End If
        End If

        ' The temp database stays closed between runs; MoveAC reopens it at the start.
        dbTemp.Close()

        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Fills the two checked lists whose unchecked entries MoveAC turns into NoInvE exclusions.
    ''' List1 gets only the entries that Users_CheckL allows, all checked. List2 always gets all
    ''' three entries, checked only when allowed, so disallowed types start excluded.
    ''' </summary>
    Private Sub Add_List1()
        On Error Resume Next
        List1.Items.Clear()
        List2.Items.Clear()

        If Users_CheckL(31) Or Users_CheckL(21) Then
            List1.Items.Add("Receipt Voucher", True)
            List1.Items.Add("Payment Voucher", True)
            List2.Items.Add("Receipt Voucher", True)
            List2.Items.Add("Payment Voucher", True)
        Else
            List2.Items.Add("Receipt Voucher", False)
            List2.Items.Add("Payment Voucher", False)
        End If
        If Users_CheckL(51) Then
            List1.Items.Add("Products In", True)
            List2.Items.Add("Products In", True)
        Else
            List2.Items.Add("Products In", False)
        End If

        ' List2 always has entries; if List1 is empty this assignment fails, and the error
        ' handling moves on to the next line.
        List1.SelectedIndex = 0
        List2.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Hidden lists kept parallel to SMoney: item i holds the RMoney text and the SolM value for
    ''' currency i. Items added to SMoney must be added to both lists at the same position.
    ''' </summary>
    Dim LRMoney As New ListBox
    Dim LSolM As New ListBox
    ''' <summary>
    ''' Read_Money fills SMoney and both parallel lists. "Different" is appended to all three so
    ''' that the indexes stay aligned, with an empty RMoney and a SolM of 1. Setting SCode last
    ''' triggers the account lookup, which may replace SMoney with the account's own currency.
    ''' </summary>
    Private Sub FrmIAE1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Get_Dates(FDate.Value, TDate.Value, "ACC_E")
        Add_List1()
        Read_Money(SMoney, LRMoney, LSolM)
        SMoney.Items.Add("Different")
        LRMoney.Items.Add("")
        LSolM.Items.Add("1")
        SMoney.Text = "Different"
        SName.Text = ""
        NumCode = 0
        SCode.Text = tCode
    End Sub
    ''' <summary>
    ''' Builds the statement, then copies the code, name, currency, dates and check states into
    ''' shared variables before showing FrmINE1. Users_Check(10) chooses a modeless window or a
    ''' modal one, and only the modal one is disposed here.
    ''' </summary>
    Private Sub CmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdOk.Click
        Dim FrmNewStatement As New FrmINE1

        ' Prevents a second build while MoveAC is running, since its DoEvents calls let this click
        ' handler run again.
        If IsBuilding Then Exit Sub
        IsBuilding = True
        MoveAC()
        IsBuilding = False
        Me.Text = "Supplier Statement ..."

        tCode = SCode.Text
        tName = SName.Text
        tCodeR = SMoney.Text
        T_NumRec = NumCode
        F_Date = FDate.Value
        T_Date = TDate.Value
        Checks(1) = Check01.Checked
        Checks(2) = Check02.Checked
        Checks(3) = Check03.Checked
        Checks(4) = Check04.Checked
        Checks(5) = Check05.Checked
        Checks(7) = Check07.Checked
        Checks(8) = Check08.Checked
        Checks(9) = Check09.Checked
        Checks(11) = Check11.Checked
        Checks(12) = Check12.Checked
        Checks(13) = Check13.Checked
        Checks(19) = Check19.Checked
        Checks(20) = Check20.Checked
        Checks(21) = Check21.Checked
        If Users_Check(10) Then
            FrmNewStatement.Show(Me)
        Else
            FrmNewStatement.ShowDialog(Me)
            FrmNewStatement.Dispose()
        End If
    End Sub
    Private Sub CmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCancel.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Looks up the typed code in ACC_A with Mos = 2 plus the text from SSP(0). A match fills the
    ''' name, NumCode and currency and enables OK; no match, or an empty code, clears them and
    ''' disables OK.
    ''' </summary>
    Private Sub SCode_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SCode.TextChanged
        On Error Resume Next
        If Not SCode.Text = "" Then
            Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & SCode.Text.Replace("'", "''") & "' And [Mos] = 2" & SSP(0), "ACC_A", DS)
            If DS.Tables("ACC_A").Rows.Count > 0 Then
                SName.Text = DS.Tables("ACC_A").Rows(0).Item("Name").ToString
                NumCode = Val(DS.Tables("ACC_A").Rows(0).Item("Number").ToString)
                tMoney = DS.Tables("ACC_A").Rows(0).Item("Money").ToString
                SMoney.Text = DS.Tables("ACC_A").Rows(0).Item("Money").ToString
                CmdOk.Enabled = True
            Else
                SName.Text = ""
                NumCode = 0
                CmdOk.Enabled = False
            End If
            ' The lookup table in DS is emptied so that the next lookup does not see these rows.
            DS.Tables("ACC_A").Clear()
        Else
            SName.Text = ""
            NumCode = 0
            CmdOk.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' F4, when Users_CheckL(1) allows it, opens FrmALE1 with the current code and name in tCode
    ''' and tName. On Yes or OK, the chosen value is written into SCode, which runs the lookup
    ''' above.
    ''' </summary>
    Private Sub SCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SCode.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.F4 And Users_CheckL(1) Then
            Dim FrmKhalah As New FrmALE1
            Dim F As Integer
            tCode = SCode.Text
            tName = SName.Text
            F = FrmKhalah.ShowDialog(Me)
            If F = DialogResult.Yes Or F = DialogResult.OK Then
                SCode.Text = FrmKhalah.DG(1, FrmKhalah.DG.CurrentRow.Index).Value
            End If
            FrmKhalah.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Moves both hidden lists to the same index as SMoney and copies their values into SolM and
    ''' RMoney, keeping the conversion factor matched to the chosen currency.
    ''' </summary>
    Private Sub SMoney_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SMoney.SelectedIndexChanged
        LRMoney.SelectedIndex = SMoney.SelectedIndex
        LSolM.SelectedIndex = SMoney.SelectedIndex
        SolM.Text = LSolM.Text
        RMoney.Text = LRMoney.Text
    End Sub

    ''' <summary>
    ''' A zero or non-numeric SolM is replaced by 1. SolM is a divisor or dividend in every R1
    ''' computation, so this keeps it nonzero after any change.
    ''' </summary>
    Private Sub SolM_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SolM.TextChanged
        If Val(SolM.Text) = 0 Then SolM.Text = 1
    End Sub

    ''' <summary>
    ''' Check03 follows Check02 whenever Check02 changes; Check03 can still be changed on its own
    ''' afterwards.
    ''' </summary>
    Private Sub Check02_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Check02.CheckedChanged
        Check03.Checked = Check02.Checked
    End Sub

    ''' <summary>
    ''' A Shift plus left click on List1 replaces List1 with the result of Change_CheckedListBox.
    ''' </summary>
    Private Sub List1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles List1.MouseDown
        MyBase.OnMouseDown(e)
        If e.Button = MouseButtons.Left Then
            If ModifierKeys And Keys.Shift Then List1 = Change_CheckedListBox(List1)
        End If
    End Sub

End Class
