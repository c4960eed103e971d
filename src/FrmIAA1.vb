' Builds a movement statement for one account into a temporary Jet table, then shows it in
' FrmINA1. The user picks an account code, which is looked up in ACC_A, plus a date range, a
' currency and filter options. CmdOk_Click runs MoveAC, which reads the matching ACC_D_E entries
' joined to Stock_F from SQL Server, Access or MySQL, works out the opening balance, and calls
' Add_To_Ti for each output row or group of rows. Add_To_Ti appends to the recordset TDataRc and
' carries the running balance in the field Rased, so entries must arrive in date order and Rased
' must be reset before each build. When Check19 is ticked, the same dispatch repeats over a chain
' of older databases into a second temp table, which is renumbered at the end.
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient
Public Class FrmIAA1
    Private DDT As New Date
    ''' <summary>
    ''' Shared scratch DataSet. Add_To_Ti fills invoice lines into the table named by S6, and
    ''' SCode_TextChanged fills ACC_A. Each caller clears its table after use, because a DataAdapter
    ''' Fill into an existing table adds rows to it instead of replacing them, and the next lookup
    ''' would otherwise see stale rows.
    ''' </summary>
    Dim DS As New DataSet
    ''' <summary>
    ''' Rased is the running balance carried from one Add_To_Ti call to the next. MoveAC zeroes it,
    ''' seeds it with the opening balance, and each amount-bearing row then adds its debit minus its
    ''' credit, converted to the report currency. R1 holds the most recent conversion ratio.
    ''' </summary>
    Dim Rased, R1 As Double
    ''' <summary>
    ''' DT2 holds the entries to report: the in-range entries for the current database, or all
    ''' entries of the account for an older one. DT1 holds every entry of the account and is used
    ''' only to work out the opening balance. Both are cleared after use so the next build starts
    ''' empty.
    ''' </summary>
    Dim DT1, DT2 As New DataTable

    Dim Adapt As New SqlDataAdapter
    ''' <summary>
    ''' ADO recordset open on the temp table. Every AddNew and Update in Add_To_Ti goes through it,
    ''' so MoveAC opens it with Open_Rec before the first Add_To_Ti call and closes it once a table
    ''' is complete.
    ''' </summary>
    Dim TDataRc As New ADODB.Recordset
    Dim AAdapt As New OleDbDataAdapter
    Dim MAdapt As New MySqlDataAdapter

    ''' <summary>
    ''' CN numbers the output rows consecutively and also shows in the caption as progress. LastInv
    ''' holds the ACC_D_E.Number of the previously dispatched entry, so MoveAC can tell the first
    ''' entry of an invoice from the ones after it. NumCode is the Number of the selected account
    ''' row in ACC_A.
    ''' </summary>
    Dim NumCode, CN, LastInv As Integer
    ''' <summary>
    ''' Query fragments shared between MoveAC and Add_To_Ti. S1 is the account filter and S2/S3 are
    ''' appended WHERE conditions. S6/S7 name the line table and its extra condition, and S4/S5 name
    ''' the line columns read as total and unit price.
    ''' </summary>
    Dim S1, S2, S3, S4, S5, S6, S7 As String
    ''' <summary>
    ''' Flags copied into the IsView and IsInvoice columns of each written row. MoveAC sets them
    ''' before each Add_To_Ti call, and IsView also decides which note a single-entry row takes.
    ''' </summary>
    Dim IsView, IsLast, IsInvoice As Boolean
    ''' <summary>
    ''' Set while MoveAC runs. MoveAC calls Application.DoEvents in its loops, so without this flag
    ''' a second click on CmdOk could start a second build over the same recordset.
    ''' </summary>
    Dim IsBuilding As Boolean
    ''' <summary>
    ''' Lists kept in step with SMoney by index: item N holds the RMoney text and the rate of the
    ''' currency at SMoney item N. SMoney_SelectedIndexChanged copies the matching entries into
    ''' RMoney and SolM.
    ''' </summary>
    Dim LRMoney, LSolM As New ListBox
    ''' <summary>
    ''' Writes rows for entry X of DT2 into TDataRc. Sam 0 writes the opening-balance row from
    ''' Rased. Sam 1 or 5 writes one row with the entry's own amounts. Sam 2 writes the invoice's
    ''' line rows with zero debit and credit. Sam 3 writes line rows that carry the amounts and the
    ''' running balance. Old selects the older-database connections for the line query.
    ''' </summary>
    Private Sub Add_To_Ti(ByVal Sam As Byte, ByVal X As Integer, ByVal Old As Boolean)
        ' Under Resume Next a failing statement is skipped and execution continues, so the
        ' remaining fields and the Update call still run for that row.
        On Error Resume Next
        Dim I As Integer
        With TDataRc
            ' Sam 0 is the carried-balance row: code 20, dated at the start of the range, with no
            ' invoice or item data. It is written before any entry row, so the running balance
            ' continues from it.
            If Sam = 0 Then 'Add Own Balance
                '=================================================
                ' Add E for Account
                '=================================================
                .AddNew()
                CN = CN + 1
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
                ' The sign of Rased picks the side. For example, Rased = -250.456 with
                ' Users_Digits = 2 gives Daen and Rased 250.46 and the credit label. A zero
                ' balance leaves both sides 0 and the label empty, but MoveAC only calls Sam 0
                ' when Rased is nonzero.
                If Rased > 0 Then
                    .Fields("SRased").Value = "مدين"
                    .Fields("Maden").Value = Math.Round(Rased, Users_Digits)
                    .Fields("Rased").Value = Math.Round(Rased, Users_Digits)
                End If
                If Rased < 0 Then
                    .Fields("SRased").Value = "دائن"
                    .Fields("Daen").Value = Math.Round(Math.Abs(Rased), Users_Digits)
                    .Fields("Rased").Value = Math.Round(Math.Abs(Rased), Users_Digits)
                End If
                ' The opening balance was already converted into the selected currency in MoveAC,
                ' so this row takes the form's currency, RMoney and rate rather than any entry's.
                .Fields("Money").Value = SMoney.Text
                .Fields("RMoney").Value = RMoney.Text
                .Fields("SolM").Value = Val(SolM.Text)

                .Fields("CodeA").Value = SCode.Text
                .Fields("NameA").Value = SName.Text
                .Fields("NumCodeA").Value = NumCode
                .Fields("NoteA").Value = "رصيد مدور"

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

                ' MoveAC clears IsView at its start and changes it only in the invoice branches,
                ' so on this row it is False.
                .Fields("IsView").Value = IsView
                .Fields("IsInvoice").Value = False
                .Update()

                Me.Text = "حركة مورد محدد ..." & CN
            Else
                ' Single row per accounting entry, used for all codes in MoveAC's dispatch and for
                ' invoice entries that do not start a line listing.
                If Sam = 1 Or Sam = 5 Then
                    '=================================================
                    'Add E for Name
                    '=================================================
                    .AddNew()
                    CN = CN + 1
                    .Fields("Number").Value = CN
                    ' A NumInv of 0 means the entry is not tied to another document, so its own
                    ' Number is stored instead. For example, NumInv 0 and Number 345 give NumInv
                    ' 345, while NumInv 12 keeps 12.
                    .Fields("NumRec").Value = DT2.Rows(X).Item("ACC_D_E.NumB").ToString()
                    If CDbl(DT2.Rows(X).Item("ACC_D_E.NumInv").ToString()) = 0 Then
                        .Fields("NumInv").Value = DT2.Rows(X).Item("ACC_D_E.Number").ToString()
                    Else
                        .Fields("NumInv").Value = DT2.Rows(X).Item("ACC_D_E.NumInv").ToString()
                    End If
                    .Fields("RecInv").Value = DT2.Rows(X).Item("ACC_D_E.NumRec").ToString()
                    .Fields("NoInv").Value = DT2.Rows(X).Item("ACC_D_E.NoInv").ToString()
                    .Fields("Code").Value = DT2.Rows(X).Item("ACC_D_E.Code").ToString()
                    .Fields("Date").Value = DT2.Rows(X).Item("E_Date").ToString()
                    ' An entry already in the report currency adds its debit minus credit
                    ' directly. For example, Maden 100 and Daen 0 with Rased 50 gives Rased 150.
                    If DT2.Rows(X).Item("E_Money").ToString() = SMoney.Text Then
                        Rased = Rased + CDbl(DT2.Rows(X).Item("E_Maden").ToString()) - CDbl(DT2.Rows(X).Item("E_Daen").ToString())
                        .Fields("Maden").Value = DT2.Rows(X).Item("E_Maden").ToString()
                        .Fields("Daen").Value = DT2.Rows(X).Item("E_Daen").ToString()
                        .Fields("Money").Value = SMoney.Text
                        .Fields("RMoney").Value = RMoney.Text
                        .Fields("SolM").Value = Val(SolM.Text)
                    Else
                        ' R1 scales the entry into the report currency, and Users_Check(33) picks
                        ' the direction of the ratio. With entry rate 3.75 and SolM 1, R1 is 3.75
                        ' when the check holds, or 1/3.75 ≈ 0.2667 otherwise. A debit of 100 then
                        ' adds 375 or about 26.67.
                        If Users_Check(33) Then
                            R1 = (Val(DT2.Rows(X).Item("E_SolM").ToString()) / Val(SolM.Text))
                        Else
                            R1 = (Val(SolM.Text) / Val(DT2.Rows(X).Item("E_SolM").ToString()))
                        End If
                        Rased = Rased + (CDbl(DT2.Rows(X).Item("E_Maden").ToString()) - CDbl(DT2.Rows(X).Item("E_Daen").ToString())) * R1
                        ' When the report currency is the mixed choice, each row keeps the entry's
                        ' own currency, rate and unconverted amounts. Rased still accumulates
                        ' converted values using R1, which with the mixed choice's rate of 1 is
                        ' the entry rate or its inverse.
                        If SMoney.Text = "مختلفة" Then
                            .Fields("Maden").Value = DT2.Rows(X).Item("E_Maden").ToString()
                            .Fields("Daen").Value = DT2.Rows(X).Item("E_Daen").ToString()
                            .Fields("Money").Value = DT2.Rows(X).Item("E_Money").ToString()
                            .Fields("RMoney").Value = DT2.Rows(X).Item("E_RMoney").ToString()
                            .Fields("SolM").Value = DT2.Rows(X).Item("E_SolM").ToString()
                        Else
                            .Fields("Maden").Value = Math.Round(CDbl(DT2.Rows(X).Item("E_Maden").ToString()) * R1, Users_Digits)
                            .Fields("Daen").Value = Math.Round(CDbl(DT2.Rows(X).Item("E_Daen").ToString()) * R1, Users_Digits)
                            .Fields("Money").Value = SMoney.Text
                            .Fields("RMoney").Value = RMoney.Text
                            .Fields("SolM").Value = Val(SolM.Text)
                        End If
                    End If

                    ' The running balance after this entry is shown as an absolute value with a
                    ' side label. Zero leaves Rased 0 and the label empty.
                    .Fields("Rased").Value = 0
                    .Fields("SRased").Value = ""
                    If Rased > 0 Then
                        .Fields("SRased").Value = "مدين"
                        .Fields("Rased").Value = Math.Round(Rased, Users_Digits)
                    End If
                    If Rased < 0 Then
                        .Fields("SRased").Value = "دائن"
                        .Fields("Rased").Value = Math.Round(Math.Abs(Rased), Users_Digits)
                    End If
                    .Fields("CodeA").Value = DT2.Rows(X).Item("E_Code").ToString()
                    .Fields("NameA").Value = DT2.Rows(X).Item("ACC_D_E.Name").ToString()
                    .Fields("NumCodeA").Value = DT2.Rows(X).Item("ACC_D_E.NumCode").ToString()
                    ' On the first entry of an invoice, when IsView is set, the header note from
                    ' ACC_D_E is preferred. The entry note E_Note is used when that header note is
                    ' empty, for code 2, and for all rows where IsView is False.
                    If IsView Then
                        If DT2.Rows(X).Item("ACC_D_E.Note").ToString() = "" Or .Fields("Code").Value = 2 Then
                            .Fields("NoteA").Value = DT2.Rows(X).Item("E_Note").ToString()
                        Else
                            .Fields("NoteA").Value = DT2.Rows(X).Item("ACC_D_E.Note").ToString()
                        End If
                    Else
                        .Fields("NoteA").Value = DT2.Rows(X).Item("E_Note").ToString()
                    End If

                    ' Codes up to 2 carry no counterparty. For other codes, when the entry belongs
                    ' to the selected account itself, the counterparty comes from Stock_F's
                    ' customer columns. Otherwise Stock_F's own number, code and name are used.
                    If .Fields("Code").Value <= 2 Then
                        .Fields("CCode").Value = ""
                        .Fields("NCustomer").Value = 0
                        .Fields("Customer").Value = ""
                    Else
                        If .Fields("CodeA").Value = SCode.Text Then
                            .Fields("NCustomer").Value = DT2.Rows(X).Item("Stock_F.NCustomer").ToString()
                            .Fields("CCode").Value = DT2.Rows(X).Item("Stock_F.CCode").ToString()
                            .Fields("Customer").Value = DT2.Rows(X).Item("Stock_F.Customer").ToString()
                        Else
                            .Fields("NCustomer").Value = DT2.Rows(X).Item("Stock_F.NumCode").ToString()
                            .Fields("CCode").Value = DT2.Rows(X).Item("Stock_F.Code").ToString()
                            .Fields("Customer").Value = DT2.Rows(X).Item("Stock_F.Name").ToString()
                        End If
                    End If

                    .Fields("Pay").Value = DT2.Rows(X).Item("Pay").ToString()
                    .Fields("SalesMan").Value = DT2.Rows(X).Item("SalesMan").ToString()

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
                    .Fields("SSend").Value = DT2.Rows(X).Item("ACC_D_E.SSend").ToString()
                    .Fields("Date1").Value = ""
                    .Fields("Date2").Value = ""

                    .Fields("IsView").Value = IsView
                    .Fields("IsInvoice").Value = IsInvoice

                    ' TDate, Cheque and ChequeV are filled from the ACC_D_E columns CCode,
                    ' Customer and NCustomer. This happens only on Sam 1 rows; the other row kinds
                    ' blank them.
                    .Fields("TDate").Value = DT2.Rows(X).Item("ACC_D_E.CCode").ToString()
                    .Fields("Cheque").Value = DT2.Rows(X).Item("ACC_D_E.Customer").ToString()
                    .Fields("ChequeV").Value = DT2.Rows(X).Item("ACC_D_E.NCustomer").ToString()
                    .Fields("SNumDoc").Value = DT2.Rows(X).Item("SNumDoc").ToString()
                    .Fields("NumDoc").Value = DT2.Rows(X).Item("NumDoc").ToString()
                    ' SNumInv is copied only for codes up to 2, which are also the codes that
                    ' carry no counterparty. Higher codes get an empty string.
                    If .Fields("Code").Value <= 2 Then
                        .Fields("SNumInv").Value = DT2.Rows(X).Item("SNumInv").ToString()
                    Else
                        .Fields("SNumInv").Value = ""
                    End If
                    .Update()

                    Me.Text = "حركة مورد محدد ..." & CN


                Else
                    ' Line listing for one invoice entry, read from the line table by the entry's
                    ' NumInv.
                    If Sam = 2 Or Sam = 3 Then
                        '=================================================
                        'Add E for detail
                        '=================================================
                        If CDbl(DT2.Rows(X).Item("ACC_D_E.Code").ToString()) <= 8 Or CDbl(DT2.Rows(X).Item("ACC_D_E.Code").ToString()) = 10 Then
                            S6 = "Stock_G" : S7 = " And TypeE = ''"
                        End If 'Dema & Pay

                        ' Old picks the connections of the older database currently being read.
                        ' SQL Server and Access take bracketed names, while MySQL takes bare
                        ' names. Ordering by Num keeps the lines in their stored order.
                        If Old Then
                            If DatabaseType = DBType.SqlServer Then
                                Adapt = New SqlDataAdapter("SELECT * FROM " & S6 & " Where [Number] = " & DT2.Rows(X).Item("ACC_D_E.NumInv").ToString() & S7 & " Order By [Num]", OldGSQLConnection)
                                Adapt.Fill(DS, S6)
                            Else
                                If DatabaseType = DBType.Access Then
                                    AAdapt = New OleDbDataAdapter("SELECT * FROM " & S6 & " Where [Number] = " & DT2.Rows(X).Item("ACC_D_E.NumInv").ToString() & S7 & " Order By [Num]", OldAccessConnection)
                                    AAdapt.Fill(DS, S6)
                                Else
                                    If DatabaseType = DBType.MySQL Then
                                        MAdapt = New MySqlDataAdapter("SELECT * FROM " & S6 & " Where Number = " & DT2.Rows(X).Item("ACC_D_E.NumInv").ToString() & S7 & " Order By Num", OldMySQLConnection)
                                        MAdapt.Fill(DS, S6)
                                    End If
                                End If
                            End If
                        Else
                            If DatabaseType = DBType.SqlServer Then
                                Adapt = New SqlDataAdapter("SELECT * FROM " & S6 & " Where [Number] = " & DT2.Rows(X).Item("ACC_D_E.NumInv").ToString() & S7 & " Order By [Num]", GSQLConnection)
                                Adapt.Fill(DS, S6)
                            Else
                                If DatabaseType = DBType.Access Then
                                    AAdapt = New OleDbDataAdapter("SELECT * FROM " & S6 & " Where [Number] = " & DT2.Rows(X).Item("ACC_D_E.NumInv").ToString() & S7 & " Order By [Num]", AccessConnection)
                                    AAdapt.Fill(DS, S6)
                                Else
                                    If DatabaseType = DBType.MySQL Then
                                        MAdapt = New MySqlDataAdapter("SELECT * FROM " & S6 & " Where Number = " & DT2.Rows(X).Item("ACC_D_E.NumInv").ToString() & S7 & " Order By Num", MySQLConnection)
                                        MAdapt.Fill(DS, S6)
                                    End If
                                End If
                            End If
                        End If
                        ' Column names read from each line: S4 for the line total and S5 for the
                        ' unit price.
                        S4 = "Total" : S5 = "UPrice"
                        ' If the invoice has no lines and Check03 is clear, this is a Sam 3 call
                        ' and no summary row was written for the entry. A single full-amount row
                        ' is written instead so its amount still enters Rased. With Check03
                        ' ticked, the Sam 1 summary row already carries the amount, so nothing is
                        ' added here.
                        If (Not DS.Tables.Contains(S6) OrElse DS.Tables(S6).Rows.Count = 0) And Not Check03.Checked Then
                            .AddNew()
                            CN = CN + 1
                            .Fields("Number").Value = CN
                            .Fields("NumRec").Value = DT2.Rows(X).Item("ACC_D_E.NumB").ToString()
                            If CDbl(DT2.Rows(X).Item("ACC_D_E.NumInv").ToString()) = 0 Then
                                .Fields("NumInv").Value = DT2.Rows(X).Item("ACC_D_E.Number").ToString()
                            Else
                                .Fields("NumInv").Value = DT2.Rows(X).Item("ACC_D_E.NumInv").ToString()
                            End If
                            .Fields("RecInv").Value = DT2.Rows(X).Item("ACC_D_E.NumRec").ToString()
                            .Fields("NoInv").Value = DT2.Rows(X).Item("ACC_D_E.NoInv").ToString()
                            .Fields("Code").Value = DT2.Rows(X).Item("ACC_D_E.Code").ToString()
                            .Fields("Date").Value = DT2.Rows(X).Item("E_Date").ToString()
                            If DT2.Rows(X).Item("E_Money").ToString() = SMoney.Text Then
                                Rased = Rased + CDbl(DT2.Rows(X).Item("E_Maden").ToString()) - CDbl(DT2.Rows(X).Item("E_Daen").ToString())
                                .Fields("Maden").Value = DT2.Rows(X).Item("E_Maden").ToString()
                                .Fields("Daen").Value = DT2.Rows(X).Item("E_Daen").ToString()
                                .Fields("Money").Value = SMoney.Text
                                .Fields("RMoney").Value = RMoney.Text
                                .Fields("SolM").Value = Val(SolM.Text)
                            Else
                                If Users_Check(33) Then
                                    R1 = (Val(DT2.Rows(X).Item("E_SolM").ToString()) / Val(SolM.Text))
                                Else
                                    R1 = (Val(SolM.Text) / Val(DT2.Rows(X).Item("E_SolM").ToString()))
                                End If
                                Rased = Rased + (CDbl(DT2.Rows(X).Item("E_Maden").ToString()) - CDbl(DT2.Rows(X).Item("E_Daen").ToString())) * R1
                                If SMoney.Text = "مختلفة" Then
                                    .Fields("Maden").Value = DT2.Rows(X).Item("E_Maden").ToString()
                                    .Fields("Daen").Value = DT2.Rows(X).Item("E_Daen").ToString()
                                    .Fields("Money").Value = DT2.Rows(X).Item("E_Money").ToString()
                                    .Fields("RMoney").Value = DT2.Rows(X).Item("E_RMoney").ToString()
                                    .Fields("SolM").Value = DT2.Rows(X).Item("E_SolM").ToString()
                                Else
                                    .Fields("Maden").Value = Math.Round(CDbl(DT2.Rows(X).Item("E_Maden").ToString()) * R1, Users_Digits)
                                    .Fields("Daen").Value = Math.Round(CDbl(DT2.Rows(X).Item("E_Daen").ToString()) * R1, Users_Digits)
                                    .Fields("Money").Value = SMoney.Text
                                    .Fields("RMoney").Value = RMoney.Text
                                    .Fields("SolM").Value = Val(SolM.Text)
                                End If
                            End If

                            .Fields("Rased").Value = 0
                            .Fields("SRased").Value = ""
                            If Rased > 0 Then
                                .Fields("SRased").Value = "مدين"
                                .Fields("Rased").Value = Math.Round(Rased, Users_Digits)
                            End If
                            If Rased < 0 Then
                                .Fields("SRased").Value = "دائن"
                                .Fields("Rased").Value = Math.Round(Math.Abs(Rased), Users_Digits)
                            End If
                            .Fields("CodeA").Value = DT2.Rows(X).Item("E_Code").ToString()
                            .Fields("NameA").Value = DT2.Rows(X).Item("ACC_D_E.Name").ToString()
                            .Fields("NumCodeA").Value = DT2.Rows(X).Item("ACC_D_E.NumCode").ToString()
                            ' Unlike Sam 1, this fallback row takes its note from Stock_F.Note and
                            ' leaves the cheque and document fields blank.
                            .Fields("NoteA").Value = DT2.Rows(X).Item("Stock_F.Note").ToString()

                            If .Fields("CodeA").Value = SCode.Text Then
                                .Fields("NCustomer").Value = DT2.Rows(X).Item("Stock_F.NCustomer").ToString()
                                .Fields("CCode").Value = DT2.Rows(X).Item("Stock_F.CCode").ToString()
                                .Fields("Customer").Value = DT2.Rows(X).Item("Stock_F.Customer").ToString()
                            Else
                                .Fields("NCustomer").Value = DT2.Rows(X).Item("Stock_F.NumCode").ToString()
                                .Fields("CCode").Value = DT2.Rows(X).Item("Stock_F.Code").ToString()
                                .Fields("Customer").Value = DT2.Rows(X).Item("Stock_F.Name").ToString()
                            End If

                            .Fields("Pay").Value = DT2.Rows(X).Item("Pay").ToString()
                            .Fields("SalesMan").Value = DT2.Rows(X).Item("SalesMan").ToString()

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
                            .Fields("SSend").Value = DT2.Rows(X).Item("ACC_D_E.SSend").ToString()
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

                            Me.Text = "حركة مورد محدد ..." & CN
                        End If

                        ' One output row per invoice line, in Num order. Every line row of an
                        ' entry shares that entry's NumRec, NumInv, code, date and counterparty.
                        For I = 0 To DS.Tables(S6).Rows.Count - 1
                            .AddNew()
                            CN = CN + 1
                            .Fields("Number").Value = CN
                            .Fields("NumRec").Value = DT2.Rows(X).Item("ACC_D_E.NumB").ToString()
                            ' When IsLast is set, line rows get NumInv 0 instead of the invoice
                            ' number.
                            If IsLast Then
                                .Fields("NumInv").Value = 0
                            Else
                                If CDbl(DT2.Rows(X).Item("ACC_D_E.NumInv").ToString()) = 0 Then
                                    .Fields("NumInv").Value = DT2.Rows(X).Item("ACC_D_E.Number").ToString()
                                Else
                                    .Fields("NumInv").Value = DT2.Rows(X).Item("ACC_D_E.NumInv").ToString()
                                End If
                            End If
                            .Fields("RecInv").Value = DT2.Rows(X).Item("ACC_D_E.NumRec").ToString()
                            .Fields("NoInv").Value = DT2.Rows(X).Item("ACC_D_E.NoInv").ToString()
                            .Fields("Code").Value = DT2.Rows(X).Item("ACC_D_E.Code").ToString()
                            .Fields("Date").Value = DT2.Rows(X).Item("E_Date").ToString()
                            If DT2.Rows(X).Item("E_Money").ToString() = SMoney.Text Then
                                ' Sam 2 lines carry no amounts, because the summary row already
                                ' holds the entry's total. Sam 3 puts each line total on the side
                                ' the entry used: a positive E_Maden means debit. For example,
                                ' lines of 200 and 300 under a debit entry give Maden 200 then
                                ' 300, and Rased rises by 200 then 300. Under a credit entry, both
                                ' go to Daen and are subtracted.
                                If Sam = 2 Then
                                    .Fields("Maden").Value = 0
                                    .Fields("Daen").Value = 0
                                Else
                                    If Sam = 3 Then
                                        If CDbl(DT2.Rows(X).Item("E_Maden").ToString()) > 0 Then
                                            .Fields("Daen").Value = 0
                                            Rased = Rased + Val(DS.Tables(S6).Rows(I).Item(S4).ToString())
                                            .Fields("Maden").Value = Val(DS.Tables(S6).Rows(I).Item(S4).ToString())
                                        Else
                                            .Fields("Maden").Value = 0
                                            Rased = Rased - Val(DS.Tables(S6).Rows(I).Item(S4).ToString())
                                            .Fields("Daen").Value = Val(DS.Tables(S6).Rows(I).Item(S4).ToString())
                                        End If
                                    End If
                                End If
                                .Fields("Money").Value = SMoney.Text
                                .Fields("RMoney").Value = RMoney.Text
                                .Fields("SolM").Value = Val(SolM.Text)
                                .Fields("UPrice").Value = Val(DS.Tables(S6).Rows(I).Item(S5).ToString())
                                .Fields("Total").Value = Val(DS.Tables(S6).Rows(I).Item(S4).ToString())
                            Else
                                ' Same ratio rule as for single rows. It is also computed for Sam
                                ' 2, because the unit price and total below are scaled even when
                                ' debit and credit stay zero.
                                If Users_Check(33) Then
                                    R1 = (Val(DT2.Rows(X).Item("E_SolM").ToString()) / Val(SolM.Text))
                                Else
                                    R1 = (Val(SolM.Text) / Val(DT2.Rows(X).Item("E_SolM").ToString()))
                                End If
                                If Sam = 2 Then
                                    .Fields("Maden").Value = 0
                                    .Fields("Daen").Value = 0
                                Else
                                    If Sam = 3 Then
                                        If CDbl(DT2.Rows(X).Item("E_Maden").ToString()) > 0 Then
                                            Rased = Rased + Val(DS.Tables(S6).Rows(I).Item(S4).ToString()) * R1
                                            If SMoney.Text = "مختلفة" Then
                                                .Fields("Daen").Value = 0
                                                .Fields("Maden").Value = Val(DS.Tables(S6).Rows(I).Item(S4).ToString())
                                            Else
                                                .Fields("Daen").Value = 0
                                                .Fields("Maden").Value = Math.Round(Val(DS.Tables(S6).Rows(I).Item(S4).ToString()) * R1, Users_Digits)
                                            End If
                                        Else
                                            Rased = Rased - Val(DS.Tables(S6).Rows(I).Item(S4).ToString()) * R1
                                            If SMoney.Text = "مختلفة" Then
                                                .Fields("Maden").Value = 0
                                                .Fields("Daen").Value = Val(DS.Tables(S6).Rows(I).Item(S4).ToString())
                                            Else
                                                .Fields("Maden").Value = 0
                                                .Fields("Daen").Value = Math.Round(Val(DS.Tables(S6).Rows(I).Item(S4).ToString()) * R1, Users_Digits)
                                            End If
                                        End If
                                    End If
                                End If

                                ' With the mixed currency choice, line rows keep the entry's
                                ' currency and unconverted prices. Otherwise the unit price and
                                ' total are scaled by R1 and rounded. For example, 40 × 3.75 gives
                                ' 150.
                                If SMoney.Text = "مختلفة" Then
                                    .Fields("Money").Value = DT2.Rows(X).Item("E_Money").ToString()
                                    .Fields("RMoney").Value = DT2.Rows(X).Item("E_RMoney").ToString()
                                    .Fields("SolM").Value = DT2.Rows(X).Item("E_SolM").ToString()
                                    .Fields("UPrice").Value = Val(DS.Tables(S6).Rows(I).Item(S5).ToString())
                                    .Fields("Total").Value = Val(DS.Tables(S6).Rows(I).Item(S4).ToString())
                                Else
                                    .Fields("Money").Value = SMoney.Text
                                    .Fields("RMoney").Value = RMoney.Text
                                    .Fields("SolM").Value = Val(SolM.Text)
                                    .Fields("UPrice").Value = Math.Round(Val(DS.Tables(S6).Rows(I).Item(S5).ToString()) * R1, Users_Digits)
                                    .Fields("Total").Value = Math.Round(Val(DS.Tables(S6).Rows(I).Item(S4).ToString()) * R1, Users_Digits)
                                End If
                            End If
                            ' Only Sam 3 line rows show the running balance. Sam 2 lines leave it
                            ' 0 with an empty label, since their amounts never changed Rased.
                            .Fields("Rased").Value = 0
                            .Fields("SRased").Value = ""
                            If Sam = 3 Then
                                If Rased > 0 Then
                                    .Fields("SRased").Value = "مدين"
                                    .Fields("Rased").Value = Math.Round(Rased, Users_Digits)
                                End If
                                If Rased < 0 Then
                                    .Fields("SRased").Value = "دائن"
                                    .Fields("Rased").Value = Math.Round(Math.Abs(Rased), Users_Digits)
                                End If
                            End If

                            .Fields("CodeA").Value = DT2.Rows(X).Item("E_Code").ToString()
                            .Fields("NameA").Value = DT2.Rows(X).Item("ACC_D_E.Name").ToString()
                            .Fields("NumCodeA").Value = DT2.Rows(X).Item("ACC_D_E.NumCode").ToString()
                            .Fields("NoteA").Value = DT2.Rows(X).Item("Stock_F.Note").ToString()

                            If .Fields("CodeA").Value = SCode.Text Then
                                .Fields("NCustomer").Value = DT2.Rows(X).Item("Stock_F.NCustomer").ToString()
                                .Fields("CCode").Value = DT2.Rows(X).Item("Stock_F.CCode").ToString()
                                .Fields("Customer").Value = DT2.Rows(X).Item("Stock_F.Customer").ToString()
                            Else
                                .Fields("NCustomer").Value = DT2.Rows(X).Item("Stock_F.NumCode").ToString()
                                .Fields("CCode").Value = DT2.Rows(X).Item("Stock_F.Code").ToString()
                                .Fields("Customer").Value = DT2.Rows(X).Item("Stock_F.Name").ToString()
                            End If

                            .Fields("Pay").Value = DT2.Rows(X).Item("Pay").ToString()
                            .Fields("SalesMan").Value = DT2.Rows(X).Item("SalesMan").ToString()
                            ' Detail marks line rows. Single-entry and fallback rows set it False.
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
                            .Fields("SSend").Value = DT2.Rows(X).Item("ACC_D_E.SSend").ToString()
                            .Fields("Date1").Value = ""
                            .Fields("Date2").Value = ""

                            .Fields("TDate").Value = ""
                            .Fields("IsView").Value = IsView
                            .Fields("Cheque").Value = ""
                            .Fields("ChequeV").Value = ""
                            .Fields("SNumDoc").Value = ""
                            .Fields("NumDoc").Value = 0
                            .Fields("SNumInv").Value = ""
                            .Fields("IsInvoice").Value = False

                            ' Item columns are copied only for the codes whose lines come from
                            ' Stock_G, which is the same test that set S6. Date1 and Date2 go
                            ' through CDate, so they are stored as dates rather than text.
                            If .Fields("Code").Value <= 8 Or .Fields("Code").Value = 10 Then
                                .Fields("Stock").Value = DS.Tables(S6).Rows(I).Item("Stock").ToString()
                                .Fields("SGroup").Value = DS.Tables(S6).Rows(I).Item("SGroup").ToString()
                                .Fields("NumCodeI").Value = DS.Tables(S6).Rows(I).Item("NumCode").ToString()
                                .Fields("CodeI").Value = DS.Tables(S6).Rows(I).Item("Code").ToString()
                                .Fields("Type").Value = DS.Tables(S6).Rows(I).Item("Type").ToString()
                                .Fields("Serial").Value = DS.Tables(S6).Rows(I).Item("Serial").ToString()
                                .Fields("Mensure").Value = DS.Tables(S6).Rows(I).Item("Mensure").ToString()
                                .Fields("Color").Value = DS.Tables(S6).Rows(I).Item("Color").ToString()
                                .Fields("Qty").Value = DS.Tables(S6).Rows(I).Item("Qty").ToString()
                                .Fields("Discount").Value = DS.Tables(S6).Rows(I).Item("Discount").ToString()
                                .Fields("VAT").Value = DS.Tables(S6).Rows(I).Item("VAT").ToString()
                                .Fields("Date1").Value = CDate(DS.Tables(S6).Rows(I).Item("Date1").ToString())
                                .Fields("Date2").Value = CDate(DS.Tables(S6).Rows(I).Item("Date2").ToString())
                            End If

                            ' Every line row gets the line's name and note, whatever its code.
                            .Fields("NameI").Value = DS.Tables(S6).Rows(I).Item("Name").ToString()
                            .Fields("Note").Value = DS.Tables(S6).Rows(I).Item("Note").ToString()
                            .Update()

                            Me.Text = "حركة مورد محدد ..." & CN
                        Next
                        ' Cleared so the next invoice's Fill into the same named table does not
                        ' also return this invoice's lines.
                        DS.Tables(S6).Clear()
                    End If
                End If
            End If
        End With
    End Sub
    ''' <summary>
    ''' Rebuilds the temp report table for the selected account. It opens the temp database and
    ''' creates a fresh table. It then builds the filters, loads in-range entries into DT2 and all
    ''' entries into DT1, sums the opening balance, and dispatches each DT2 entry to Add_To_Ti. It
    ''' optionally repeats the dispatch for older databases. The caller must have a valid account
    ''' code in SCode and a nonzero rate in SolM.
    ''' </summary>
    Private Sub MoveAC()
        On Error Resume Next
        IsView = False
        Dim R As Integer
        Me.Cursor = Cursors.WaitCursor

        ' The temp database is closed first if still open, then reopened from the application
        ' folder. Get_TableName supplies a new table name, which Create_Tables(TTi, 2) creates
        ' before any row is written.
        If dbTemp.State = 1 Then dbTemp.Close()
        dbTemp.Open(("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\Temp\Temp.mdb"), "", "", ADODB.ConnectOptionEnum.adConnectUnspecified)
        TTi = Get_TableName()
        Create_Tables(TTi, 2)

        ' The counters and balance are reset, so a second build on the same form does not continue
        ' numbering or balances from the first. S1 doubles single quotes in the code before
        ' embedding it in the SQL text.
        S2 = "" : S3 = ""
        CN = 0 : Rased = 0 : LastInv = 0
        S1 = "ACC_D_E.E_Code = '" & Replace(SCode.Text, "'", "''") & "'"

        ' Unless Users_Check(36) holds, entries with SP set are excluded. SQL Server compares SP
        ' with the string 'False', while Access and MySQL compare it with the boolean False.
        If Not Users_Check(36) And DatabaseType = DBType.SqlServer Then
            S3 = " And ACC_D_E.SP = 'False'"
        Else
            If Not Users_Check(36) And DatabaseType <> DBType.SqlServer Then
                S3 = " And ACC_D_E.SP = False"
            End If
        End If
        ' Check20 keeps entries whose debit and credit are both zero. Check21 keeps entries whose
        ' SSend differs from the literal tested here. When a box is clear, its condition is added
        ' to S3.
        If Not Check20.Checked Then S3 = S3 & " And (ACC_D_E.E_Maden + ACC_D_E.E_Daen) <> 0"
        If Not Check21.Checked Then S3 = S3 & " And ACC_D_E.SSend = 'مرحل'"

        ' Each unchecked item in either list excludes entries whose NoInv equals that item's text.
        ' Add_List1 may leave items in List2 unchecked, and those types are then filtered out
        ' unless the user ticks them.
        For R = 0 To List1.Items.Count - 1
            If Not List1.GetItemChecked(R) Then
                S3 = S3 & " And ACC_D_E.NoInv <> '" & List1.Items(R) & "'"
            End If
        Next R

        For R = 0 To List2.Items.Count - 1
            If Not List2.GetItemChecked(R) Then
                S3 = S3 & " And ACC_D_E.NoInv <> '" & List2.Items(R) & "'"
            End If
        Next R

        ' The recordset is opened before loading, because the opening-balance row may be written
        ' as soon as the balance is known.
        Open_Rec(dbTemp, TDataRc, "Select * From [" & TTi & "]")
        If DatabaseType = DBType.SqlServer Then
            ' Date bounds are formatted with R_Date, quoted for SQL Server and MySQL and wrapped
            ' in # for Access. The ORDER BY puts entries in date order, and Add_To_Ti's running
            ' balance depends on that order.
            GSQLCmd = New SqlCommand("Select * From ACC_D_E LEFT JOIN Stock_F ON ACC_D_E.Number = Stock_F.NumRec WHERE ACC_D_E.E_Date >= '" & Format(FDate.Value, R_Date) & "' And ACC_D_E.E_Date <= '" & Format(TDate.Value, R_Date) & "' And " & S1 & S2 & S3 & " Order By ACC_D_E.E_Date, ACC_D_E.NumB, ACC_D_E.Number, ACC_D_E.Num", GSQLConnection)
            GDR = GSQLCmd.ExecuteReader
            DT2.Load(GDR)
            GDR.Close()
        Else
            If DatabaseType = DBType.Access Then
                AccessCmd = New OleDbCommand("Select * From ACC_D_E LEFT JOIN Stock_F ON ACC_D_E.Number = Stock_F.NumRec WHERE ACC_D_E.E_Date >= #" & Format(FDate.Value, R_Date) & "# And ACC_D_E.E_Date <= #" & Format(TDate.Value, R_Date) & "# And " & S1 & S2 & S3 & " Order By ACC_D_E.E_Date, ACC_D_E.NumB, ACC_D_E.Number, ACC_D_E.Num", AccessConnection)
                AccessDR = AccessCmd.ExecuteReader
                Load_Joined(DT2, AccessDR, "ACC_D_E", "Stock_F")
                AccessDR.Close()
            Else
                If DatabaseType = DBType.MySQL Then
                    MySQLCmd = New MySql.Data.MySqlClient.MySqlCommand("Select * From ACC_D_E LEFT JOIN Stock_F ON ACC_D_E.Number = Stock_F.NumRec WHERE ACC_D_E.E_Date >= '" & Format(FDate.Value, R_Date) & "' And ACC_D_E.E_Date <= '" & Format(TDate.Value, R_Date) & "' And " & S1 & S2 & S3 & " Order By ACC_D_E.E_Date, ACC_D_E.NumB, ACC_D_E.Number, ACC_D_E.Num", MySQLConnection)
                    MyDR = MySQLCmd.ExecuteReader
                    Load_Joined(DT2, MyDR, "ACC_D_E", "Stock_F")
                    MyDR.Close()
                End If
            End If
        End If

        'Search 
        If DatabaseType = DBType.SqlServer Then
            ' Same account and S3 filters without the date range or S2. The full history is needed
            ' to sum everything before the range.
            GSQLCmd = New SqlCommand("Select * From ACC_D_E LEFT JOIN Stock_F ON ACC_D_E.Number = Stock_F.NumRec WHERE " & S1 & S3 & " Order By ACC_D_E.E_Date, ACC_D_E.NumB, ACC_D_E.Number, ACC_D_E.Num", GSQLConnection)
            GDR = GSQLCmd.ExecuteReader
            DT1.Load(GDR)
            GDR.Close()
        Else
            If DatabaseType = DBType.Access Then
                AccessCmd = New OleDbCommand("Select * From ACC_D_E LEFT JOIN Stock_F ON ACC_D_E.Number = Stock_F.NumRec WHERE " & S1 & S3 & " Order By ACC_D_E.E_Date, ACC_D_E.NumB, ACC_D_E.Number, ACC_D_E.Num", AccessConnection)
                AccessDR = AccessCmd.ExecuteReader
                Load_Joined(DT1, AccessDR, "ACC_D_E", "Stock_F")
                AccessDR.Close()
            Else
                If DatabaseType = DBType.MySQL Then
                    MySQLCmd = New MySql.Data.MySqlClient.MySqlCommand("Select * From ACC_D_E LEFT JOIN Stock_F ON ACC_D_E.Number = Stock_F.NumRec WHERE " & S1 & S3 & " Order By ACC_D_E.E_Date, ACC_D_E.NumB, ACC_D_E.Number, ACC_D_E.Num", MySQLConnection)
                    MyDR = MySQLCmd.ExecuteReader
                    Load_Joined(DT1, MyDR, "ACC_D_E", "Stock_F")
                    MyDR.Close()
                End If
            End If
        End If

        ' With entries in range, the opening balance is the sum of all entries dated strictly
        ' before the first in-range entry. For example, with the first in-range entry on 3 March
        ' and earlier entries of debit 100 on 1 January and credit 40 on 15 February, Rased
        ' becomes 60. The loop stops at the first entry that is not earlier.
        If DT2.Rows.Count > 0 Then
            For R = 0 To DT1.Rows.Count - 1
                If CDate(DT1.Rows(R).Item("E_Date").ToString()) < CDate(DT2.Rows(0).Item("E_Date").ToString()) Then
                    If DT1.Rows(R).Item("E_Money").ToString() = SMoney.Text Then
                        Rased = Rased + CDbl(DT1.Rows(R).Item("E_Maden").ToString()) - CDbl(DT1.Rows(R).Item("E_Daen").ToString())
                    Else
                        If Users_Check(33) Then
                            R1 = (Val(DT1.Rows(R).Item("E_SolM").ToString()) / Val(SolM.Text))
                        Else
                            R1 = (Val(SolM.Text) / Val(DT1.Rows(R).Item("E_SolM").ToString()))
                        End If
                        Rased = Rased + (CDbl(DT1.Rows(R).Item("E_Maden").ToString()) - CDbl(DT1.Rows(R).Item("E_Daen").ToString())) * R1
                    End If
                Else
                    ' Stopping at the first non-earlier date is correct only because DT1 is
                    ' ordered by E_Date.
                    Exit For
                End If
                Application.DoEvents()
            Next R

        Else
            ' With nothing in range, every entry up to the end date is summed, so the statement
            ' still shows the balance standing at that date.
            If DT1.Rows.Count > 0 Then
                For R = 0 To DT1.Rows.Count - 1
                    If CDate(DT1.Rows(R).Item("E_Date").ToString()) <= TDate.Value Then
                        If DT1.Rows(R).Item("E_Money").ToString() = SMoney.Text Then
                            Rased = Rased + CDbl(DT1.Rows(R).Item("E_Maden").ToString()) - CDbl(DT1.Rows(R).Item("E_Daen").ToString())
                        Else
                            If Users_Check(33) Then
                                R1 = (Val(DT1.Rows(R).Item("E_SolM").ToString()) / Val(SolM.Text))
                            Else
                                R1 = (Val(SolM.Text) / Val(DT1.Rows(R).Item("E_SolM").ToString()))
                            End If
                            Rased = Rased + (CDbl(DT1.Rows(R).Item("E_Maden").ToString()) - CDbl(DT1.Rows(R).Item("E_Daen").ToString())) * R1
                        End If
                    Else
                        Exit For
                    End If
                    Application.DoEvents()
                Next R
            End If
        End If

        DT1.Clear()
        ' The carried-balance row is written only when the opening balance is nonzero, so a fresh
        ' account starts directly with its first entry.
        If Rased <> 0 Then Add_To_Ti(0, 0, False)

        ' Codes up to 3, code 9 and from 11 upward always give one row per entry. Codes 4 to 8 and
        ' 10 give one row unless Check02 is ticked. With Check02 and Check03 both ticked, each invoice gets a
        ' summary row followed by its line rows. With Check02 ticked and Check03 clear, the line
        ' rows replace the summary row.
        For R = 0 To DT2.Rows.Count - 1
            If CDbl(DT2.Rows(R).Item("ACC_D_E.Code").ToString()) <= 3 Then
                IsInvoice = False
                Add_To_Ti(1, R, False)
            Else
                If CDbl(DT2.Rows(R).Item("ACC_D_E.Code").ToString()) >= 11 Or CDbl(DT2.Rows(R).Item("ACC_D_E.Code").ToString()) = 9 Then
                    IsInvoice = False
                    Add_To_Ti(1, R, False)
                Else
                    If Not Check02.Checked Then
                        IsInvoice = False
                        Add_To_Ti(1, R, False)
                    Else
                        If Check03.Checked Then
                            ' First entry of a new invoice Number: IsView and IsInvoice are set,
                            ' and a Sam 2 listing follows the summary row when Num is at most 2.
                            ' For example, two entries of invoice 17 with Num 1 and 2 give a
                            ' summary row plus lines for the first entry, then only a Sam 1 row
                            ' for the second.
                            If LastInv = CDbl(DT2.Rows(R).Item("ACC_D_E.Number").ToString) Then
                                IsView = False
                                IsInvoice = False
                            Else
                                IsView = True
                                IsInvoice = True
                            End If
                            If CDbl(DT2.Rows(R).Item("Num").ToString) > 2 Then IsInvoice = False

                            Add_To_Ti(1, R, False)
                            If LastInv <> CDbl(DT2.Rows(R).Item("ACC_D_E.Number").ToString) And CDbl(DT2.Rows(R).Item("Num").ToString) <= 2 Then
                                Add_To_Ti(2, R, False)
                            End If
                            LastInv = DT2.Rows(R).Item("ACC_D_E.Number").ToString
                        Else
                            If Not Check03.Checked Then
                                If LastInv = CDbl(DT2.Rows(R).Item("ACC_D_E.Number").ToString) Then
                                    IsView = False
                                    IsInvoice = False
                                Else
                                    IsView = True
                                    IsInvoice = False
                                End If
                                ' Without Check03, only the first entry of an invoice with Num at
                                ' most 2 is expanded into amount-bearing lines (Sam 3). Later
                                ' entries of the same invoice stay single rows.
                                If LastInv <> DT2.Rows(R).Item("ACC_D_E.Number").ToString And CDbl(DT2.Rows(R).Item("Num").ToString) <= 2 Then
                                    Add_To_Ti(3, R, False)
                                Else
                                    Add_To_Ti(1, R, False)
                                End If
                                LastInv = DT2.Rows(R).Item("ACC_D_E.Number").ToString
                            End If
                        End If
                    End If
                End If
            End If
            Application.DoEvents()
        Next R
        ' DT2 is cleared and the recordset closed, because the older-database pass below reuses
        ' both.
        DT2.Clear()

        TDataRc.Close()
        '===============Old Data===================
        If Check19.Checked Then
            Dim TDB As String
            Dim I As Integer = 0
            TDB = Users_DataBase
            Do While TDB <> ""
                ' Numbering, balance and invoice tracking restart for each database, so running
                ' balances in the second table run per database and start from zero. No
                ' carried-balance row is written.
                CN = 0
                Rased = 0
                LastInv = 0
                ' OldGeneralConnection opens the older database's connections and reports the
                ' outcome in PassGo.
                OldGeneralConnection(TDB, False)
                If PassGo Then
                    ' The second table is created only on the first successfully opened database.
                    ' Later databases append to it.
                    If I = 0 Then TTi1 = Get_TableName() : Create_Tables(TTi1, 2)
                    Open_Rec(dbTemp, TDataRc, "Select * From [" & TTi1 & "]")
                    ' No date range is applied here: every entry of the account in the older
                    ' database is loaded.
                    If DatabaseType = DBType.SqlServer Then
                        OldGSQLCmd = New SqlCommand("Select * From ACC_D_E LEFT JOIN Stock_F ON ACC_D_E.Number = Stock_F.NumRec WHERE " & S1 & S3 & " Order By ACC_D_E.E_Date, ACC_D_E.NumB, ACC_D_E.Number, ACC_D_E.Num", OldGSQLConnection)
                        OldGDR = OldGSQLCmd.ExecuteReader
                        DT2.Load(OldGDR)
                        OldGDR.Close()
                    Else
                        If DatabaseType = DBType.Access Then
                            OldAccessCmd = New OleDbCommand("Select * From ACC_D_E LEFT JOIN Stock_F ON ACC_D_E.Number = Stock_F.NumRec WHERE " & S1 & S3 & " Order By ACC_D_E.E_Date, ACC_D_E.NumB, ACC_D_E.Number, ACC_D_E.Num", OldAccessConnection)
                            OldAccessDR = OldAccessCmd.ExecuteReader
                            DT2.Load(OldAccessDR)
                            OldAccessDR.Close()
                        Else
                            If DatabaseType = DBType.MySQL Then
                                OldMySQLCmd = New MySql.Data.MySqlClient.MySqlCommand("Select * From ACC_D_E LEFT JOIN Stock_F ON ACC_D_E.Number = Stock_F.NumRec WHERE " & S1 & S3 & " Order By ACC_D_E.E_Date, ACC_D_E.NumB, ACC_D_E.Number, ACC_D_E.Num", OldMySQLConnection)
                                OldMyDR = OldMySQLCmd.ExecuteReader
                                DT2.Load(OldMyDR)
                                OldMyDR.Close()
                            End If
                        End If
                    End If
                    '=============================================================================================================
                    For R = 0 To DT2.Rows.Count - 1
                        If CDbl(DT2.Rows(R).Item("ACC_D_E.Code").ToString()) <= 3 Then
                            IsInvoice = False
                            Add_To_Ti(1, R, True)
                        Else
                            If CDbl(DT2.Rows(R).Item("ACC_D_E.Code").ToString()) >= 11 Or CDbl(DT2.Rows(R).Item("ACC_D_E.Code").ToString()) = 9 Then
                                IsInvoice = False
                                Add_To_Ti(1, R, True)
                            Else
                                If Not Check02.Checked Then
                                    IsInvoice = False
                                    Add_To_Ti(1, R, True)
                                Else
                                    If Check03.Checked Then 'عرض تفصيلي
                                        If LastInv = CDbl(DT2.Rows(R).Item("ACC_D_E.Number").ToString) Then
                                            IsView = False
                                            IsInvoice = False
                                        Else
                                            IsView = True
                                            IsInvoice = True
                                        End If
                                        If CDbl(DT2.Rows(R).Item("Num").ToString) > 2 Then IsInvoice = False

                                        Add_To_Ti(1, R, True)
                                        If LastInv <> CDbl(DT2.Rows(R).Item("ACC_D_E.Number").ToString) And CDbl(DT2.Rows(R).Item("Num").ToString) <= 2 Then
                                            Add_To_Ti(2, R, True)
                                        End If
                                        LastInv = DT2.Rows(R).Item("ACC_D_E.Number").ToString
                                    Else
                                        If Not Check03.Checked Then
                                            If LastInv = CDbl(DT2.Rows(R).Item("ACC_D_E.Number").ToString) Then
                                                IsView = False
                                                IsInvoice = False
                                            Else
                                                IsView = True
                                                IsInvoice = False
                                            End If
                                            If LastInv <> DT2.Rows(R).Item("ACC_D_E.Number").ToString And CDbl(DT2.Rows(R).Item("Num").ToString) <= 2 Then
                                                Add_To_Ti(3, R, True)
                                            Else
                                                Add_To_Ti(1, R, True)
                                            End If
                                            LastInv = DT2.Rows(R).Item("ACC_D_E.Number").ToString
                                        End If
                                    End If
                                End If
                            End If
                        End If
                        Application.DoEvents()
                    Next R
                    DT2.Clear()

                    TDataRc.Close()
                    I = I + 1
                    ' The next database name is read from the Constants row of the one just
                    ' processed. An empty value ends the loop.
                    TDB = ""
                    If DatabaseType = DBType.SqlServer Then
                        OldGSQLCmd.CommandText = "SELECT * FROM [Constants]"
                        OldGDR = OldGSQLCmd.ExecuteReader
                        OldGDR.Read()
                        TDB = OldGDR("SDataBase")
                        OldGDR.Close()
                    Else
                        If DatabaseType = DBType.Access Then
                            OldAccessCmd.CommandText = "SELECT * FROM [Constants]"
                            OldAccessDR = OldAccessCmd.ExecuteReader
                            OldAccessDR.Read()
                            TDB = OldAccessDR("SDataBase")
                            OldAccessDR.Close()
                        Else
                            If DatabaseType = DBType.MySQL Then
                                OldMySQLCmd.CommandText = "SELECT * FROM Constants"
                                OldMyDR = OldMySQLCmd.ExecuteReader
                                OldMyDR.Read()
                                TDB = OldMyDR("SDataBase")
                                OldMyDR.Close()
                            End If
                        End If

                    End If

                Else
                    TDB = ""
                    I = I - 1
                End If
                ' All three kinds of older connection are closed on each pass, whatever the
                ' database type.
                OldGSQLConnection.Close()
                OldAccessConnection.Close()
                OldMySQLConnection.Close()
            Loop
            ' Each database started CN at 0, which repeats numbers across databases. This pass
            ' renumbers all rows from 1 in order of date and then old number.
            If I > 0 Then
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
        '=====================================================================================================================================
        dbTemp.Close()
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Fills the document-type filter lists used by MoveAC. With Users_CheckL(31) or (21), the two
    ''' receipt types are listed checked in both lists; otherwise they appear only in List2,
    ''' unchecked. Users_CheckL(51) controls the entry type the same way.
    ''' </summary>
    Private Sub Add_List1()
        On Error Resume Next
        List1.Items.Clear()
        List2.Items.Clear()
        If Users_CheckL(31) Or Users_CheckL(21) Then
            List1.Items.Add("إيصال قبض", True)
            List1.Items.Add("إيصال دفع", True)
            List2.Items.Add("إيصال قبض", True)
            List2.Items.Add("إيصال دفع", True)
        Else
            List2.Items.Add("إيصال قبض", False)
            List2.Items.Add("إيصال دفع", False)
        End If
        If Users_CheckL(51) Then
            List1.Items.Add("إدخال", True)
            List2.Items.Add("إدخال", True)
        Else
            List2.Items.Add("إدخال", False)
        End If

        List1.SelectedIndex = 0 : List2.SelectedIndex = 0
    End Sub
    ''' <summary>
    ''' Sets the default date range and filter lists. It loads the currency list together with its
    ''' RMoney and rate lists, then adds the mixed choice with an empty RMoney and a rate of 1, so
    ''' all three lists keep the same indexes.
    ''' </summary>
    Private Sub FrmIAA1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Module2.Get_Dates(FDate.Value, TDate.Value, "ACC_E")

        Add_List1()

        Read_Money(SMoney, LRMoney, LSolM)
        SMoney.Items.Add("مختلفة") : LRMoney.Items.Add("") : LSolM.Items.Add("1")
        SMoney.Text = "مختلفة"
        SName.Text = "" : NumCode = 0

        ' Assigning the shared code raises SCode_TextChanged. When the code is found, that handler
        ' replaces the name, number and currency just defaulted here.
        SCode.Text = tCode
    End Sub
    '==========================================================
    'Ok Cancel Ended
    '==========================================================
    Private Sub CmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdOk.Click
        ' Ignores clicks while a build is running. The build runs synchronously, and the flag is
        ' cleared before the viewer opens.
        If IsBuilding Then Exit Sub
        Dim FrmIAA12 As New FrmINA1
        IsBuilding = True : MoveAC() : IsBuilding = False
        Me.Text = "حركة مورد محدد ..."
        ' The selections are copied into shared variables before FrmINA1 is shown.
        tCode = SCode.Text : tName = SName.Text : tCodeR = SMoney.Text : T_NumRec = NumCode
        F_Date = FDate.Value : T_Date = TDate.Value

        ' Each Checks slot takes the value of the check box with the same number.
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

        ' When Users_Check(10) holds, the viewer opens modeless and owned by this form. Otherwise
        ' it opens modally and is disposed when it closes.
        If Users_Check(10) Then
            FrmIAA12.Show(Me)
        Else
            FrmIAA12.ShowDialog(Me) : FrmIAA12.Dispose()
        End If
    End Sub
    '==========================================================
    Private Sub CmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCancel.Click
        Me.Close()
    End Sub
    '==========================================================
    Private Sub SCode_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SCode.TextChanged
        ' Looks up the typed code in ACC_A with Mos = 2 and the SSP(0) condition. On a match it
        ' fills the name, account number and the account's currency, and enables CmdOk. An empty
        ' or unknown code clears the name and number and disables CmdOk, so MoveAC only runs for a
        ' found account.
        On Error Resume Next
        If SCode.Text <> "" Then
            Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & Replace(SCode.Text, "'", "''") & "' And [Mos] = 2" & SSP(0), "ACC_A", DS)
            If DS.Tables("ACC_A").Rows.Count > 0 Then
                SName.Text = DS.Tables("ACC_A").Rows(0).Item("Name").ToString
                NumCode = Val(DS.Tables("ACC_A").Rows(0).Item("Number").ToString)
                ' Setting SMoney to the account's currency also sets the report currency; tMoney
                ' receives the same value.
                tMoney = DS.Tables("ACC_A").Rows(0).Item("Money").ToString
                SMoney.Text = DS.Tables("ACC_A").Rows(0).Item("Money").ToString
                CmdOk.Enabled = True
            Else
                SName.Text = ""
                NumCode = 0
                CmdOk.Enabled = False
            End If
            ' Cleared so the next lookup reads only its own result.
            DS.Tables("ACC_A").Clear()
        Else
            SName.Text = ""
            NumCode = 0
            CmdOk.Enabled = False
        End If
    End Sub
    '==========================================================
    Private Sub SCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SCode.KeyDown
        On Error Resume Next
        ' F4 opens the account picker when Users_CheckL(1) allows it. The current code and name
        ' are passed through shared variables.
        If e.KeyCode = Keys.F4 And Users_CheckL(1) Then
            Dim FrmALA1 As New FrmALA1
            tCode = SCode.Text : tName = SName.Text
            Select Case FrmALA1.ShowDialog(Me)
                ' DialogResult 1 (OK) or 6 (Yes) takes column 1 of the picker's current row as the
                ' new code, which triggers the lookup above.
                Case 1, 6
                    SCode.Text = FrmALA1.DG.Item(1, FrmALA1.DG.CurrentRow.Index).Value
            End Select
            FrmALA1.Dispose()
        End If
    End Sub
    '==========================================================
    Private Sub SMoney_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SMoney.SelectedIndexChanged
        ' The hidden lists share SMoney's indexes, so selecting a currency loads its RMoney text
        ' and rate.
        LRMoney.SelectedIndex = SMoney.SelectedIndex
        LSolM.SelectedIndex = SMoney.SelectedIndex
        SolM.Text = LSolM.Text
        RMoney.Text = LRMoney.Text
    End Sub
    '==========================================================
    Private Sub SolM_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SolM.TextChanged
        ' An empty or zero rate is replaced by 1. SolM serves as a divisor in the ratio when
        ' Users_Check(33) holds.
        If Val(SolM.Text) = 0 Then
            SolM.Text = 1
        End If
    End Sub
    '===========================================================================
    Private Sub Check02_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check02.CheckedChanged
        ' Ticking Check02 also ticks Check03, so the default detailed view writes a summary row
        ' followed by zero-amount line rows. The user can clear Check03 afterwards to get
        ' amount-bearing lines instead.
        Check03.Checked = Check02.Checked
    End Sub
    '==========================================================
    Private Sub List1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles List1.MouseDown
        MyBase.OnMouseDown(e)

        ' A left click with Shift held passes List1 to Change_CheckedListBox, and List1 is
        ' replaced by the result.
        If e.Button = MouseButtons.Left Then
            'Verify Key is pressed
            If (Control.ModifierKeys And Keys.Shift) <> 0 Then
                List1 = Change_CheckedListBox(List1)
            End If
        End If
    End Sub
    '========================================================================================================
End Class
