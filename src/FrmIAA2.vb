' Builds a movement listing for one account code in a temporary Jet table, then shows FrmINA2.
' MoveAC reads filtered ledger rows (ACC_D_E left-joined to Stock_F) from SQL Server, Access or
' MySQL, and works out a carried-forward balance from earlier history. It passes each row to
' Add_To_Ti, which appends report rows through the shared recordset TDataRc. The running figure is
' kept in Rased and the row counter in CN. Entries of codes 4 to 8 and 10 can be expanded into
' their Stock_G item lines, placed beside the header line or in its place. With Check19, matching
' rows from a chain of older databases are gathered into a second table and renumbered by date,
' while the event handlers resolve typed codes and keep the currency combo aligned with its hidden
' rate lists.
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Public Class FrmIAA2
    ''' <summary>
    ''' Date column of the account found by SCode_TextChanged. When Check16 is set, MoveAC uses it
    ''' as the start date instead of the date the user picked.
    ''' </summary>
    Private DDT As Date
    ''' <summary>
    ''' Shared DataSet used for account lookups and item-line fills. Each user clears its table
    ''' after reading, because a later Fill into the same table name adds to the rows already there.
    ''' </summary>
    Private DS As New DataSet
    ''' <summary>
    ''' Rased is the running balance, Maden minus Daen, converted into the selected currency and
    ''' carried across all Add_To_Ti calls of one pass. R1 is the most recent factor between a row's
    ''' E_SolM and the form's SolM.
    ''' </summary>
    Private Rased, R1 As Double
    ''' <summary>
    ''' DT1 holds every matching ledger row whatever its date and is used only for the
    ''' carried-forward balance. DT2 holds the rows to list. Both are cleared after use so the next
    ''' Load starts empty.
    ''' </summary>
    Private DT1, DT2 As New DataTable
    Private Adapt As New SqlDataAdapter
    ''' <summary>
    ''' Recordset over the temporary table being filled. Add_To_Ti appends to whichever table it was
    ''' last opened on, so MoveAC opens it before any call.
    ''' </summary>
    Private TDataRc As New ADODB.Recordset
    Private AAdapt As New OleDbDataAdapter
    Private MAdapt As New MySqlDataAdapter
    ''' <summary>
    ''' NumCode is the Number of the selected account. CN numbers report rows and is raised before
    ''' each AddNew. LastInv is the ACC_D_E.Number of the previous ledger row and is used to spot
    ''' the first row of each entry.
    ''' </summary>
    Dim NumCode, CN, LastInv As Integer
    ''' <summary>
    ''' S1 holds the account-code condition, S2 the E_Abeer condition and S3 the remaining filters.
    ''' S4 and S5 name the amount and unit-price columns of item lines. S6 and S7 name the item
    ''' table and its extra filter, and they keep their values between Add_To_Ti calls.
    ''' </summary>
    Private S1, S2, S3, S4, S5, S6, S7 As String
    ''' <summary>
    ''' MoveAC sets IsView and IsInvoice before each Add_To_Ti call, and they are copied into the
    ''' IsView and IsInvoice columns of the rows written.
    ''' </summary>
    Private IsView, IsLast, IsInvoice As Boolean
#Region "Declaration"
    ''' <summary>
    ''' Hidden lists filled by Read_Money alongside SMoney. The entry at a given index holds the
    ''' RMoney text and SolM value for the currency at the same index of SMoney, which is what
    ''' SMoney_SelectedIndexChanged relies on.
    ''' </summary>
    Private LRMoney As New ListBox
    Private LSolM As New ListBox
#End Region
    ''' <summary>
    ''' Appends report rows for source row X of DT2 to TDataRc, with the shape chosen by Sam. Sam 0
    ''' writes the opening row from Rased and uses no source row. Sam 1 and 5 are handled alike and
    ''' copy the ledger row as one line. Sam 2 and 3 fetch the entry's item lines and write one
    ''' Detail row per item, and only 3 carries amounts in them. Old picks the older-database
    ''' connections for that fetch.
    ''' </summary>
    Private Sub Add_To_Ti(ByVal Sam As Byte, ByVal X As Integer, ByVal Old As Boolean)
        '0 أول مدة
        '1 سطر بالكامل
        '2 فاتورة
        '3 فاتورة بدون تفاصيل
        On Error Resume Next
        ' Every branch follows the same pattern: AddNew, raise CN, fill every column, then Update.
        ' Columns that do not apply are set to 0 or an empty string rather than left unset.
        With TDataRc
            ' The opening row uses code 20 and the FDate date. It shows the sign of Rased through
            ' which amount column is filled, and it does not change Rased.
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
                ' A positive balance goes to Maden and a negative one to Daen as its absolute
                ' value, both rounded to Users_Digits. MoveAC calls this case only when Rased is
                ' non-zero, so one of the two branches always applies.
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
                ' Currency columns take the form's current selection, since the opening balance
                ' was already converted into it.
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
                .Fields("IsView").Value = IsView
                .Fields("IsInvoice").Value = False
                .Update()
                ' The caption shows CN so the user can follow progress during long runs.
                Me.Text = "حركة زبون محدد ..." & CN
            Else
                If Sam = 1 Or Sam = 5 Then
                    .AddNew()
                    CN += 1
                    .Fields("Number").Value = CN
                    .Fields("NumRec").Value = DT2.Rows(X).Item("ACC_D_E.NumB").ToString
                    ' When the ledger row's NumInv is 0, its own ACC_D_E.Number identifies the
                    ' entry instead.
                    If DT2.Rows(X).Item("ACC_D_E.NumInv").ToString = 0 Then
                        .Fields("NumInv").Value = DT2.Rows(X).Item("ACC_D_E.Number").ToString
                    Else
                        .Fields("NumInv").Value = DT2.Rows(X).Item("ACC_D_E.NumInv").ToString
                    End If
                    .Fields("RecInv").Value = DT2.Rows(X).Item("ACC_D_E.NumRec").ToString
                    .Fields("NoInv").Value = DT2.Rows(X).Item("ACC_D_E.NoInv").ToString
                    .Fields("Code").Value = DT2.Rows(X).Item("ACC_D_E.Code").ToString
                    .Fields("Date").Value = DT2.Rows(X).Item("E_Date").ToString
                    ' Same currency as selected, so the amounts are used as they are. Example:
                    ' Maden 250 and Daen 0 add 250 to Rased.
                    If DT2.Rows(X).Item("E_Money").ToString = SMoney.Text Then
                        Rased += DT2.Rows(X).Item("E_Maden").ToString - DT2.Rows(X).Item("E_Daen").ToString
                        .Fields("Maden").Value = DT2.Rows(X).Item("E_Maden").ToString
                        .Fields("Daen").Value = DT2.Rows(X).Item("E_Daen").ToString
                        .Fields("Money").Value = SMoney.Text
                        .Fields("RMoney").Value = RMoney.Text
                        .Fields("SolM").Value = Val(SolM.Text)
                    Else
                        ' Different currency, so R1 converts the row's amounts. With
                        ' Users_Check(33) the factor is E_SolM / SolM, otherwise SolM / E_SolM.
                        ' For E_SolM 4 and SolM 1 the first gives 4, so Maden 10 adds 40 to Rased.
                        If Users_Check(33) Then
                            R1 = Val(DT2.Rows(X).Item("E_SolM").ToString) / Val(SolM.Text)
                        Else
                            R1 = Val(SolM.Text) / Val(DT2.Rows(X).Item("E_SolM").ToString)
                        End If
                        Rased += (DT2.Rows(X).Item("E_Maden").ToString - DT2.Rows(X).Item("E_Daen").ToString) * R1
                        ' With the extra SMoney entry chosen, the row keeps its own amounts and
                        ' currency columns, but Rased still gets the converted value.
                        If SMoney.Text = "مختلفة" Then
                            .Fields("Maden").Value = DT2.Rows(X).Item("E_Maden").ToString
                            .Fields("Daen").Value = DT2.Rows(X).Item("E_Daen").ToString
                            .Fields("Money").Value = DT2.Rows(X).Item("E_Money").ToString
                            .Fields("RMoney").Value = DT2.Rows(X).Item("E_RMoney").ToString
                            .Fields("SolM").Value = DT2.Rows(X).Item("E_SolM").ToString
                        Else
                            ' Otherwise the shown amounts are converted and rounded. Rased keeps
                            ' the unrounded sum, so per-row rounding does not pile up in the
                            ' balance.
                            .Fields("Maden").Value = Math.Round(DT2.Rows(X).Item("E_Maden").ToString * R1, Users_Digits)
                            .Fields("Daen").Value = Math.Round(DT2.Rows(X).Item("E_Daen").ToString * R1, Users_Digits)
                            .Fields("Money").Value = SMoney.Text
                            .Fields("RMoney").Value = RMoney.Text
                            .Fields("SolM").Value = Val(SolM.Text)
                        End If
                    End If
                    ' SRased labels the sign of the balance after this row's amount is added, and
                    ' Rased holds its rounded absolute value. A zero balance leaves the label
                    ' empty and the value 0.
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
                    ' CodeA keeps the row's own E_Code, which may be a child account when Check14
                    ' widened the account filter.
                    .Fields("CodeA").Value = DT2.Rows(X).Item("E_Code").ToString
                    .Fields("NameA").Value = DT2.Rows(X).Item("ACC_D_E.Name").ToString
                    .Fields("NumCodeA").Value = DT2.Rows(X).Item("ACC_D_E.NumCode").ToString
                    ' For the first row of an entry (IsView), the ledger-level note is used,
                    ' falling back to E_Note when that note is empty or the code is 2. All other
                    ' rows use E_Note.
                    If IsView Then
                        If DT2.Rows(X).Item("ACC_D_E.Note").ToString = "" Or .Fields("Code").Value = 2 Then
                            .Fields("NoteA").Value = DT2.Rows(X).Item("E_Note").ToString
                        Else
                            .Fields("NoteA").Value = DT2.Rows(X).Item("ACC_D_E.Note").ToString
                        End If
                    Else
                        .Fields("NoteA").Value = DT2.Rows(X).Item("E_Note").ToString
                    End If
                    ' Codes up to 2 get no customer columns. For other codes, a row of the
                    ' selected account takes Stock_F's CCode, Customer and NCustomer. A row of any
                    ' other account takes Stock_F's own Code, Name and NumCode.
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
                    .Fields("SSend").Value = DT2.Rows(X).Item("ACC_D_E.SSend").ToString
                    .Fields("Date1").Value = ""
                    .Fields("Date2").Value = ""
                    .Fields("IsView").Value = IsView
                    .Fields("IsInvoice").Value = IsInvoice
                    ' TDate, Cheque and ChequeV are filled from ACC_D_E's CCode, Customer and
                    ' NCustomer columns. This happens only in this full-line branch.
                    .Fields("TDate").Value = DT2.Rows(X).Item("ACC_D_E.CCode").ToString
                    .Fields("Cheque").Value = DT2.Rows(X).Item("ACC_D_E.Customer").ToString
                    .Fields("ChequeV").Value = DT2.Rows(X).Item("ACC_D_E.NCustomer").ToString
                    .Fields("SNumDoc").Value = DT2.Rows(X).Item("SNumDoc").ToString
                    .Fields("NumDoc").Value = DT2.Rows(X).Item("NumDoc").ToString
                    ' SNumInv is kept only for codes up to 2 and is blank for everything else.
                    If .Fields("Code").Value <= 2 Then
                        .Fields("SNumInv").Value = DT2.Rows(X).Item("SNumInv").ToString
                    Else
                        .Fields("SNumInv").Value = ""
                    End If
                    .Update()
                    Me.Text = "حركة زبون محدد ..." & CN
                Else
                    ' MoveAC reaches Sam 2 and 3 only for codes 4 to 8 and 10, so this condition
                    ' holds and S6 and S7 are set on those paths. For other codes they would keep
                    ' their values from an earlier call.
                    If Sam = 2 Or Sam = 3 Then
                        If DT2.Rows(X).Item("ACC_D_E.Code").ToString <= 8 Or DT2.Rows(X).Item("ACC_D_E.Code").ToString = 10 Then
                            S6 = "Stock_G"
                            S7 = " And TypeE = ''"
                        End If
                        ' Old selects the connections of the database currently being walked in
                        ' MoveAC's Check19 loop. The three query texts differ only in bracket
                        ' quoting, which MySQL does not use.
                        If Old Then
                            If DatabaseType = DBType.SqlServer Then
                                ' Item lines are those whose Number equals the entry's NumInv and
                                ' whose TypeE is empty, in Num order. They are filled into DS
                                ' under the table name held in S6.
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
                        ' Total supplies the item amount and UPrice the unit price for the rows
                        ' written below.
                        S4 = "Total"
                        S5 = "UPrice"
                        ' Fallback for an entry with no item lines while Check03 is off, which is
                        ' the Sam 3 path. One plain row is written from the ledger row so its
                        ' amount still reaches Rased. Under Check03, MoveAC has already written
                        ' the header through a Sam 1 call.
                        If (Not DS.Tables.Contains(S6) OrElse DS.Tables(S6).Rows.Count = 0) And Check03.Checked = False Then
                            .AddNew()
                            CN += 1
                            .Fields("Number").Value = CN
                            .Fields("NumRec").Value = DT2.Rows(X).Item("ACC_D_E.NumB").ToString
                            ' NumInv follows the same rule as the full-line case: 0 means the
                            ' entry's own Number is used.
                            If DT2.Rows(X).Item("ACC_D_E.NumInv").ToString = 0 Then
                                .Fields("NumInv").Value = DT2.Rows(X).Item("ACC_D_E.Number").ToString
                            Else
                                .Fields("NumInv").Value = DT2.Rows(X).Item("ACC_D_E.NumInv").ToString
                            End If
                            .Fields("RecInv").Value = DT2.Rows(X).Item("ACC_D_E.NumRec").ToString
                            .Fields("NoInv").Value = DT2.Rows(X).Item("ACC_D_E.NoInv").ToString
                            .Fields("Code").Value = DT2.Rows(X).Item("ACC_D_E.Code").ToString
                            .Fields("Date").Value = DT2.Rows(X).Item("E_Date").ToString
                            If DT2.Rows(X).Item("E_Money").ToString = SMoney.Text Then
                                Rased += DT2.Rows(X).Item("E_Maden").ToString - DT2.Rows(X).Item("E_Daen").ToString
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
                                Rased += (DT2.Rows(X).Item("E_Maden").ToString - DT2.Rows(X).Item("E_Daen").ToString) * R1
                                If SMoney.Text = "مختلفة" Then
                                    .Fields("Maden").Value = DT2.Rows(X).Item("E_Maden").ToString
                                    .Fields("Daen").Value = DT2.Rows(X).Item("E_Daen").ToString
                                    .Fields("Money").Value = DT2.Rows(X).Item("E_Money").ToString
                                    .Fields("RMoney").Value = DT2.Rows(X).Item("E_RMoney").ToString
                                    .Fields("SolM").Value = DT2.Rows(X).Item("E_SolM").ToString
                                Else
                                    .Fields("Maden").Value = Math.Round(DT2.Rows(X).Item("E_Maden").ToString * R1, Users_Digits)
                                    .Fields("Daen").Value = Math.Round(DT2.Rows(X).Item("E_Daen").ToString * R1, Users_Digits)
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
                            .Fields("CodeA").Value = DT2.Rows(X).Item("E_Code").ToString
                            .Fields("NameA").Value = DT2.Rows(X).Item("ACC_D_E.Name").ToString
                            .Fields("NumCodeA").Value = DT2.Rows(X).Item("ACC_D_E.NumCode").ToString
                            ' Unlike the full-line case, NoteA comes from Stock_F.Note, and the
                            ' cheque, document and invoice-number columns stay blank.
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
                            .Fields("SSend").Value = DT2.Rows(X).Item("ACC_D_E.SSend").ToString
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
                            Me.Text = "حركة زبون محدد ..." & CN
                        End If
                        ' One Detail row per item line. Each carries the NumRec, RecInv, NoInv,
                        ' Code and date of the ledger row it came from.
                        For Y As Integer = 0 To DS.Tables(S6).Rows.Count - 1
                            .AddNew()
                            CN += 1
                            .Fields("Number").Value = CN
                            .Fields("NumRec").Value = DT2.Rows(X).Item("ACC_D_E.NumB").ToString
                            ' With IsLast set, item rows get NumInv 0. Otherwise they use the same
                            ' NumInv rule as the header.
                            If IsLast Then
                                .Fields("NumInv").Value = 0
                            Else
                                If DT2.Rows(X).Item("ACC_D_E.NumInv").ToString = 0 Then
                                    .Fields("NumInv").Value = DT2.Rows(X).Item("ACC_D_E.Number").ToString
                                Else
                                    .Fields("NumInv").Value = DT2.Rows(X).Item("ACC_D_E.NumInv").ToString
                                End If
                            End If
                            .Fields("RecInv").Value = DT2.Rows(X).Item("ACC_D_E.NumRec").ToString
                            .Fields("NoInv").Value = DT2.Rows(X).Item("ACC_D_E.NoInv").ToString
                            .Fields("Code").Value = DT2.Rows(X).Item("ACC_D_E.Code").ToString
                            .Fields("Date").Value = DT2.Rows(X).Item("E_Date").ToString
                            If DT2.Rows(X).Item("E_Money").ToString = SMoney.Text Then
                                ' Sam 2 rows show zero amounts because the header line already
                                ' carried the entry's total into Rased. Sam 3 rows put the item
                                ' Total on the Maden side when the ledger row is a debit (E_Maden
                                ' > 0), and on the Daen side otherwise. Example: a debit entry
                                ' with items of 60 and 40 adds 60 and then 40 to Rased, the same
                                ' total one header line would add.
                                If Sam = 2 Then
                                    .Fields("Maden").Value = 0
                                    .Fields("Daen").Value = 0
                                ElseIf Sam = 3 Then
                                    If DT2.Rows(X).Item("E_Maden").ToString > 0 Then
                                        .Fields("Daen").Value = 0
                                        Rased += Val(DS.Tables(S6).Rows(Y).Item(S4).ToString)
                                        .Fields("Maden").Value = Val(DS.Tables(S6).Rows(Y).Item(S4).ToString)
                                    Else
                                        .Fields("Maden").Value = 0
                                        Rased -= Val(DS.Tables(S6).Rows(Y).Item(S4).ToString)
                                        .Fields("Daen").Value = Val(DS.Tables(S6).Rows(Y).Item(S4).ToString)
                                    End If
                                End If
                                .Fields("Money").Value = SMoney.Text
                                .Fields("RMoney").Value = RMoney.Text
                                .Fields("SolM").Value = Val(SolM.Text)
                                .Fields("UPrice").Value = Val(DS.Tables(S6).Rows(Y).Item(S5).ToString)
                                .Fields("Total").Value = Val(DS.Tables(S6).Rows(Y).Item(S4).ToString)
                            Else
                                ' Converted case, with R1 derived as in the full-line case.
                                ' Amounts, UPrice and Total are shown converted and rounded unless
                                ' the extra SMoney entry keeps the row's own currency. Rased
                                ' always receives the converted, unrounded value.
                                If Users_Check(33) Then
                                    R1 = Val(DT2.Rows(X).Item("E_SolM").ToString) / Val(SolM.Text)
                                Else
                                    R1 = Val(SolM.Text) / Val(DT2.Rows(X).Item("E_SolM").ToString)
                                End If
                                If Sam = 2 Then
                                    .Fields("Maden").Value = 0
                                    .Fields("Daen").Value = 0
                                ElseIf Sam = 3 Then
                                    If DT2.Rows(X).Item("E_Maden").ToString > 0 Then
                                        Rased += Val(DS.Tables(S6).Rows(Y).Item(S4).ToString) * R1
                                        If SMoney.Text = "مختلفة" Then
                                            .Fields("Daen").Value = 0
                                            .Fields("Maden").Value = Val(DS.Tables(S6).Rows(Y).Item(S4).ToString)
                                        Else
                                            .Fields("Daen").Value = 0
                                            .Fields("Maden").Value = Math.Round(Val(DS.Tables(S6).Rows(Y).Item(S4).ToString) * R1, Users_Digits)
                                        End If
                                    Else
                                        Rased -= Val(DS.Tables(S6).Rows(Y).Item(S4).ToString) * R1
                                        If SMoney.Text = "مختلفة" Then
                                            .Fields("Maden").Value = 0
                                            .Fields("Daen").Value = Val(DS.Tables(S6).Rows(Y).Item(S4).ToString)
                                        Else
                                            .Fields("Maden").Value = 0
                                            .Fields("Daen").Value = Math.Round(Val(DS.Tables(S6).Rows(Y).Item(S4).ToString) * R1, Users_Digits)
                                        End If
                                    End If
                                End If
                                If SMoney.Text = "مختلفة" Then
                                    .Fields("Money").Value = DT2.Rows(X).Item("E_Money").ToString
                                    .Fields("RMoney").Value = DT2.Rows(X).Item("E_RMoney").ToString
                                    .Fields("SolM").Value = DT2.Rows(X).Item("E_SolM").ToString
                                    .Fields("UPrice").Value = Val(DS.Tables(S6).Rows(Y).Item(S5).ToString)
                                    .Fields("Total").Value = Val(DS.Tables(S6).Rows(Y).Item(S4).ToString)
                                Else
                                    .Fields("Money").Value = SMoney.Text
                                    .Fields("RMoney").Value = RMoney.Text
                                    .Fields("SolM").Value = Val(SolM.Text)
                                    .Fields("UPrice").Value = Math.Round(Val(DS.Tables(S6).Rows(Y).Item(S5).ToString) * R1, Users_Digits)
                                    .Fields("Total").Value = Math.Round(Val(DS.Tables(S6).Rows(Y).Item(S4).ToString) * R1, Users_Digits)
                                End If
                            End If
                            ' Balance columns are filled only for Sam 3, the only case here that
                            ' changed Rased. Sam 2 item rows keep 0 and an empty label.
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
                            .Fields("CodeA").Value = DT2.Rows(X).Item("E_Code").ToString
                            .Fields("NameA").Value = DT2.Rows(X).Item("ACC_D_E.Name").ToString
                            .Fields("NumCodeA").Value = DT2.Rows(X).Item("ACC_D_E.NumCode").ToString
                            .Fields("NoteA").Value = DT2.Rows(X).Item("Stock_F.Note").ToString
                            ' Customer columns follow the same selected-account test as the
                            ' full-line case, without the blanking for codes up to 2.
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
                            ' Detail is True only on item rows, which separates them from header
                            ' and plain lines in the same table.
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
                            .Fields("SSend").Value = DT2.Rows(X).Item("ACC_D_E.SSend").ToString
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
                            ' Stock, group, item code, type, serial, measure, colour, quantity,
                            ' discount, VAT and both dates are copied from the item line only for
                            ' codes up to 8 and code 10. NameI and Note are copied for every item.
                            If .Fields("Code").Value <= 8 Or .Fields("Code").Value = 10 Then
                                .Fields("Stock").Value = DS.Tables(S6).Rows(Y).Item("Stock").ToString
                                .Fields("SGroup").Value = DS.Tables(S6).Rows(Y).Item("SGroup").ToString
                                .Fields("NumCodeI").Value = DS.Tables(S6).Rows(Y).Item("NumCode").ToString
                                .Fields("CodeI").Value = DS.Tables(S6).Rows(Y).Item("Code").ToString
                                .Fields("Type").Value = DS.Tables(S6).Rows(Y).Item("Type").ToString
                                .Fields("Serial").Value = DS.Tables(S6).Rows(Y).Item("Serial").ToString
                                .Fields("Mensure").Value = DS.Tables(S6).Rows(Y).Item("Mensure").ToString
                                .Fields("Color").Value = DS.Tables(S6).Rows(Y).Item("Color").ToString
                                .Fields("Qty").Value = DS.Tables(S6).Rows(Y).Item("Qty").ToString
                                .Fields("Discount").Value = DS.Tables(S6).Rows(Y).Item("Discount").ToString
                                .Fields("VAT").Value = DS.Tables(S6).Rows(Y).Item("VAT").ToString
                                .Fields("Date1").Value = CDate(DS.Tables(S6).Rows(Y).Item("Date1").ToString)
                                .Fields("Date2").Value = CDate(DS.Tables(S6).Rows(Y).Item("Date2").ToString)
                            End If
                            .Fields("NameI").Value = DS.Tables(S6).Rows(Y).Item("Name").ToString
                            .Fields("Note").Value = DS.Tables(S6).Rows(Y).Item("Note").ToString
                            .Update()
                            Me.Text = "حركة زبون محدد ..." & CN
                        Next
                        ' Clearing is required. The next Fill into S6 would otherwise add this
                        ' entry's items to the next entry's, and the emptiness test above would
                        ' see stale rows.
                        DS.Tables(S6).Clear()
                    End If
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' Rebuilds the report table for the selected account. The order is fixed: open the temp
    ''' database and create a fresh table, build the filter strings, load the period rows and the
    ''' full history, derive the carried-forward balance, then write the opening row and the rows
    ''' for each ledger row. Rased, CN, LastInv and IsView are reset first, because Add_To_Ti builds
    ''' on them across calls.
    ''' </summary>
    Private Sub MoveAC()
        On Error Resume Next
        IsView = False
        Me.Cursor = Cursors.WaitCursor
        ' Closing an already open connection first lets the report be run again in the same
        ' session.
        If dbTemp.State = ADODB.ObjectStateEnum.adStateOpen Then dbTemp.Close()
        dbTemp.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\Temp\Temp.mdb")
        ' The new table name goes into TTi, and Create_Tables makes the table that TDataRc is
        ' opened on below.
        TTi = Get_TableName()
        Create_Tables(TTi, 2)
        S2 = ""
        S3 = ""
        CN = 0
        Rased = 0
        LastInv = 0
        ' S1 is an OR group in parentheses so the And filters after it apply to every code inside.
        ' Example: code A1 with Check14 and two accounts whose CodeR is A1, say A11 and A12, gives
        ' (ACC_D_E.E_Code = 'A1' Or ACC_D_E.E_Code = 'A11' Or ACC_D_E.E_Code = 'A12').
        S1 = "(ACC_D_E.E_Code = '" & SqlText(SCode.Text) & "'"
        If Check14.Checked Then
            Read_To_DataSet("SELECT * FROM ACC_A Where [CodeR] = '" & SqlText(SCode.Text) & "'", "ACC_A", DS)
            For X As Integer = 0 To DS.Tables("ACC_A").Rows.Count - 1
                S1 &= " Or ACC_D_E.E_Code = '" & SqlText(DS.Tables("ACC_A").Rows(X).Item("Code").ToString) & "'"
            Next
            ' DS is cleared so later ACC_A reads do not find these rows.
            DS.Clear()
        End If
        S1 &= ")"
        ' Check16 replaces the start date with DDT from the account record and drops rows whose
        ' E_Abeer is set. SQL Server is given the text 'False' and the other engines a boolean
        ' literal.
        If Check16.Checked Then
            FDate.Value = DDT
            If DatabaseType = DBType.SqlServer Then
                S2 = " And ACC_D_E.E_Abeer = 'False'"
            Else
                S2 = " And ACC_D_E.E_Abeer = False"
            End If
        End If
        ' The SP condition is added only when Users_Check(36) is false, with the same
        ' text-versus-boolean split as above.
        If Users_Check(36) = False And DatabaseType = DBType.SqlServer Then
            S3 = " And ACC_D_E.SP = 'False'"
        ElseIf Users_Check(36) = False And DatabaseType <> DBType.SqlServer Then
            S3 = " And ACC_D_E.SP = False"
        End If
        ' Unless Check20 is on, rows whose Maden plus Daen is zero are left out. Unless Check21 is
        ' on, only rows with the given SSend value are kept.
        If Check20.Checked = False Then
            S3 &= " And (ACC_D_E.E_Maden + ACC_D_E.E_Daen) <> 0"
        End If
        If Check21.Checked = False Then
            S3 &= " And ACC_D_E.SSend = 'مرحل'"
        End If
        ' Each unchecked entry of either list adds an exclusion on NoInv. With every entry
        ' checked, no NoInv condition is added.
        For X As Integer = 0 To List1.Items.Count - 1
            If List1.GetItemChecked(X) = False Then
                S3 &= " And ACC_D_E.NoInv <> '" & List1.Items(X) & "'"
            End If
        Next
        For X As Integer = 0 To List2.Items.Count - 1
            If List2.GetItemChecked(X) = False Then
                S3 &= " And ACC_D_E.NoInv <> '" & List2.Items(X) & "'"
            End If
        Next
        ' The customer and salesman filters apply to the joined Stock_F columns, so ledger rows
        ' with no Stock_F match fail them whenever they are set.
        If CCode.Text <> "" Then
            S3 &= " And Stock_F.CCode = '" & SqlText(CCode.Text) & "'"
        End If
        If SalesMan.Text <> "" Then
            S3 &= " And Stock_F.SalesMan = '" & SqlText(SalesMan.Text) & "'"
        End If
        ' Each Pay choice matches either its own text or the English value Valid or InValid. Any
        ' other Pay text adds no condition.
        If Pay.Text = "صالحة" Then
            S3 &= " And (Stock_F.Pay = 'صالحة' Or Stock_F.Pay = 'Valid')"
        ElseIf Pay.Text = "تالفة" Then
            S3 &= " And (Stock_F.Pay = 'تالفة' Or Stock_F.Pay = 'InValid')"
        End If
        ' TDataRc must be open on the new table before the first Add_To_Ti call.
        Open_Rec(dbTemp, TDataRc, "Select * From [" & TTi & "]")
        If DatabaseType = DBType.SqlServer Then
            ' DT2 holds the rows from FDate to TDate inclusive with all filters. They are ordered
            ' by date, NumB, Number and Num so the rows of one entry sit together, which the
            ' LastInv tests below rely on. Access needs # around dates, while the other engines
            ' take quoted text.
            GSQLCmd = New SqlCommand("Select * From ACC_D_E LEFT JOIN Stock_F ON ACC_D_E.Number = Stock_F.NumRec WHERE ACC_D_E.E_Date >= '" & Format(FDate.Value, R_Date) & "' And ACC_D_E.E_Date <= '" & Format(TDate.Value, R_Date) & "' And " & S1 & S2 & S3 & " Order By ACC_D_E.E_Date, ACC_D_E.NumB, ACC_D_E.Number, ACC_D_E.Num", GSQLConnection)
            GDR = GSQLCmd.ExecuteReader
            DT2.Load(GDR)
            GDR.Close()
        ElseIf DatabaseType = DBType.Access Then
            AccessCmd = New OleDbCommand("Select * From ACC_D_E LEFT JOIN Stock_F ON ACC_D_E.Number = Stock_F.NumRec WHERE ACC_D_E.E_Date >= #" & Format(FDate.Value, R_Date) & "# And ACC_D_E.E_Date <= #" & Format(TDate.Value, R_Date) & "# And " & S1 & S2 & S3 & " Order By ACC_D_E.E_Date, ACC_D_E.NumB, ACC_D_E.Number, ACC_D_E.Num", AccessConnection)
            AccessDR = AccessCmd.ExecuteReader
            Load_Joined(DT2, AccessDR, "ACC_D_E", "Stock_F")
            AccessDR.Close()
        ElseIf DatabaseType = DBType.MySQL Then
            MySQLCmd = New MySqlCommand("Select * From ACC_D_E LEFT JOIN Stock_F ON ACC_D_E.Number = Stock_F.NumRec WHERE ACC_D_E.E_Date >= '" & Format(FDate.Value, R_Date) & "' And ACC_D_E.E_Date <= '" & Format(TDate.Value, R_Date) & "' And " & S1 & S2 & S3 & " Order By ACC_D_E.E_Date, ACC_D_E.NumB, ACC_D_E.Number, ACC_D_E.Num", MySQLConnection)
            MyDR = MySQLCmd.ExecuteReader
            Load_Joined(DT2, MyDR, "ACC_D_E", "Stock_F")
            MyDR.Close()
        End If

        If DatabaseType = DBType.SqlServer Then
            ' DT1 uses the same account and S3 filters but no date range and no S2 condition. This
            ' gives the full history the carried-forward balance is taken from.
            GSQLCmd = New SqlCommand("Select * From ACC_D_E LEFT JOIN Stock_F ON ACC_D_E.Number = Stock_F.NumRec WHERE " & S1 & S3 & " Order By ACC_D_E.E_Date, ACC_D_E.NumB, ACC_D_E.Number, ACC_D_E.Num", GSQLConnection)
            GDR = GSQLCmd.ExecuteReader
            DT1.Load(GDR)
            GDR.Close()
        ElseIf DatabaseType = DBType.Access Then
            AccessCmd = New OleDbCommand("Select * From ACC_D_E LEFT JOIN Stock_F ON ACC_D_E.Number = Stock_F.NumRec WHERE " & S1 & S3 & " Order By ACC_D_E.E_Date, ACC_D_E.NumB, ACC_D_E.Number, ACC_D_E.Num", AccessConnection)
            AccessDR = AccessCmd.ExecuteReader
            Load_Joined(DT1, AccessDR, "ACC_D_E", "Stock_F")
            AccessDR.Close()
        ElseIf DatabaseType = DBType.MySQL Then
            MySQLCmd = New MySqlCommand("Select * From ACC_D_E LEFT JOIN Stock_F ON ACC_D_E.Number = Stock_F.NumRec WHERE " & S1 & S3 & " Order By ACC_D_E.E_Date, ACC_D_E.NumB, ACC_D_E.Number, ACC_D_E.Num", MySQLConnection)
            MyDR = MySQLCmd.ExecuteReader
            Load_Joined(DT1, MyDR, "ACC_D_E", "Stock_F")
            MyDR.Close()
        End If

        ' With period rows present, every DT1 row dated before the first DT2 row is summed, and
        ' the loop stops at the first later row because DT1 is in date order. Example: earlier
        ' rows of Maden 100 and Daen 30 give Rased 70.
        If DT2.Rows.Count > 0 Then
            For X As Integer = 0 To DT1.Rows.Count - 1
                If CDate(DT1.Rows(X).Item("E_Date").ToString) < CDate(DT2.Rows(0).Item("E_Date").ToString) Then
                    ' Conversion matches Add_To_Ti's: a same-currency row adds directly, and any
                    ' other row adds through R1.
                    If DT1.Rows(X).Item("E_Money").ToString = SMoney.Text Then
                        Rased += DT1.Rows(X).Item("E_Maden").ToString - DT1.Rows(X).Item("E_Daen").ToString
                    Else
                        If Users_Check(33) Then
                            R1 = Val(DT1.Rows(X).Item("E_SolM").ToString) / Val(SolM.Text)
                        Else
                            R1 = Val(SolM.Text) / Val(DT1.Rows(X).Item("E_SolM").ToString)
                        End If
                        Rased += (DT1.Rows(X).Item("E_Maden").ToString - DT1.Rows(X).Item("E_Daen").ToString) * R1
                    End If
                Else
                    Exit For
                End If
                ' DoEvents lets the window repaint and respond during long loops.
                Application.DoEvents()
            Next
        ElseIf DT1.Rows.Count > 0 Then
            For X As Integer = 0 To DT1.Rows.Count - 1
                If CDate(DT1.Rows(X).Item("E_Date").ToString) <= TDate.Value Then
                    If DT1.Rows(X).Item("E_Money").ToString = SMoney.Text Then
                        Rased += DT1.Rows(X).Item("E_Maden").ToString - DT1.Rows(X).Item("E_Daen").ToString
                    Else
                        If Users_Check(33) Then
                            R1 = Val(DT1.Rows(X).Item("E_SolM").ToString) / Val(SolM.Text)
                        Else
                            R1 = Val(SolM.Text) / Val(DT1.Rows(X).Item("E_SolM").ToString)
                        End If
                        Rased += (DT1.Rows(X).Item("E_Maden").ToString - DT1.Rows(X).Item("E_Daen").ToString) * R1
                    End If
                Else
                    Exit For
                End If
                Application.DoEvents()
            Next
        End If
        DT1.Clear()
        ' The opening row is written only for a non-zero balance, so a zero carry-forward produces
        ' no opening row.
        If Rased <> 0 Then Add_To_Ti(0, 0, False)
        For X As Integer = 0 To DT2.Rows.Count - 1
            ' Codes up to 3, code 9, and from 11 up, always give one full row. Codes 4 to 8 and 10
            ' are expanded only when Check02 is set.
            If DT2.Rows(X).Item("ACC_D_E.Code").ToString <= 3 Then
                IsInvoice = False
                Add_To_Ti(1, X, False)
            ElseIf DT2.Rows(X).Item("ACC_D_E.Code").ToString >= 11 Or DT2.Rows(X).Item("ACC_D_E.Code").ToString = 9 Then
                IsInvoice = False
                Add_To_Ti(1, X, False)
            Else
                ' Without Check02 these codes are also written as single full lines, and IsView
                ' keeps its last value.
                If Check02.Checked = False Then
                    IsInvoice = False
                    Add_To_Ti(1, X, False)
                Else
                    ' Check03 on: every ledger row is written as a full line, and the first row of
                    ' a new entry with Num up to 2 is followed by its item lines as Sam 2. Only
                    ' that first row gets IsView, and it also gets IsInvoice unless Num is above
                    ' 2. Example: rows with Number 7 (Num 1), 7 (Num 2) and 8 (Num 1) give line
                    ' plus items, then a line, then line plus items.
                    If Check03.Checked = True Then
                        If LastInv = DT2.Rows(X).Item("ACC_D_E.Number").ToString Then
                            IsView = False
                            IsInvoice = False
                        Else
                            IsView = True
                            IsInvoice = True
                        End If
                        If DT2.Rows(X).Item("Num").ToString > 2 Then
                            IsInvoice = False
                        End If
                        Add_To_Ti(1, X, False)
                        If LastInv <> DT2.Rows(X).Item("ACC_D_E.Number").ToString And DT2.Rows(X).Item("Num").ToString <= 2 Then
                            Add_To_Ti(2, X, False)
                        End If
                        ' LastInv is updated after the calls, so the test above compares with the
                        ' previous ledger row.
                        LastInv = DT2.Rows(X).Item("ACC_D_E.Number").ToString
                    Else
                        ' Check03 off: the first row of a new entry with Num up to 2 is replaced
                        ' by its item lines as Sam 3, which carry the amounts. The entry's other
                        ' rows are written as full lines.
                        If Check03.Checked = False Then
                            If LastInv = DT2.Rows(X).Item("ACC_D_E.Number").ToString Then
                                IsView = False
                                IsInvoice = False
                            Else
                                IsView = True
                                IsInvoice = False
                            End If
                            If LastInv <> DT2.Rows(X).Item("ACC_D_E.Number").ToString And DT2.Rows(X).Item("Num").ToString <= 2 Then
                                Add_To_Ti(3, X, False)
                            Else
                                Add_To_Ti(1, X, False)
                            End If
                            LastInv = DT2.Rows(X).Item("ACC_D_E.Number").ToString
                        End If
                    End If
                End If
            End If
            Application.DoEvents()
        Next
        ' TDataRc is closed here so it can be reopened on TTi1 for the older databases.
        DT2.Clear()
        TDataRc.Close()
        ' Check19 walks a chain of older databases. It starts from Users_DataBase and follows each
        ' one's Constants.SDataBase value. All matching rows from them, with no date range and no
        ' S2 condition, go into a second table TTi1 with Old set.
        If Check19.Checked = True Then
            Dim Y As Integer = 0
            Dim SDataBase As String = Users_DataBase
            Do While SDataBase <> ""
                ' The counters restart for each database, so each database's rows are numbered
                ' from 1 and its balance starts at zero.
                CN = 0
                Rased = 0
                LastInv = 0
                OldGeneralConnection(SDataBase, False)
                If PassGo Then
                    ' TTi1 is created only for the first database, and later ones append to the
                    ' same table.
                    If Y = 0 Then
                        TTi1 = Get_TableName()
                        Create_Tables(TTi1, 2)
                    End If
                    ' The recordset is reopened on TTi1 for every database because it is closed at
                    ' the end of each pass.
                    Open_Rec(dbTemp, TDataRc, "Select * From [" & TTi1 & "]")
                    If DatabaseType = DBType.SqlServer Then
                        OldGSQLCmd = New SqlCommand("Select * From ACC_D_E LEFT JOIN Stock_F ON ACC_D_E.Number = Stock_F.NumRec WHERE " & S1 & S3 & " Order By ACC_D_E.E_Date, ACC_D_E.NumB, ACC_D_E.Number, ACC_D_E.Num", OldGSQLConnection)
                        OldGDR = OldGSQLCmd.ExecuteReader
                        DT2.Load(OldGDR)
                        OldGDR.Close()
                    ElseIf DatabaseType = DBType.Access Then
                        OldAccessCmd = New OleDbCommand("Select * From ACC_D_E LEFT JOIN Stock_F ON ACC_D_E.Number = Stock_F.NumRec WHERE " & S1 & S3 & " Order By ACC_D_E.E_Date, ACC_D_E.NumB, ACC_D_E.Number, ACC_D_E.Num", OldAccessConnection)
                        OldAccessDR = OldAccessCmd.ExecuteReader
                        DT2.Load(OldAccessDR)
                        OldAccessDR.Close()
                    ElseIf DatabaseType = DBType.MySQL Then
                        OldMySQLCmd = New MySqlCommand("Select * From ACC_D_E LEFT JOIN Stock_F ON ACC_D_E.Number = Stock_F.NumRec WHERE " & S1 & S3 & " Order By ACC_D_E.E_Date, ACC_D_E.NumB, ACC_D_E.Number, ACC_D_E.Num", OldMySQLConnection)
                        OldMyDR = OldMySQLCmd.ExecuteReader
                        DT2.Load(OldMyDR)
                        OldMyDR.Close()
                    End If
                    ' Same dispatch as the main pass, with Old True so item lines are read through
                    ' the older connections.
                    For X As Integer = 0 To DT2.Rows.Count - 1
                        If DT2.Rows(X).Item("ACC_D_E.Code").ToString <= 3 Then
                            IsInvoice = False
                            Add_To_Ti(1, X, True)
                        ElseIf DT2.Rows(X).Item("ACC_D_E.Code").ToString >= 11 Or DT2.Rows(X).Item("ACC_D_E.Code").ToString = 9 Then
                            IsInvoice = False
                            Add_To_Ti(1, X, True)
                        Else
                            If Check02.Checked = False Then
                                IsInvoice = False
                                Add_To_Ti(1, X, True)
                            Else
                                If Check03.Checked = True Then
                                    If LastInv = DT2.Rows(X).Item("ACC_D_E.Number").ToString Then
                                        IsView = False
                                        IsInvoice = False
                                    Else
                                        IsView = True
                                        IsInvoice = True
                                    End If
                                    If DT2.Rows(X).Item("Num").ToString > 2 Then
                                        IsInvoice = False
                                    End If
                                    Add_To_Ti(1, X, True)
                                    If LastInv <> DT2.Rows(X).Item("ACC_D_E.Number").ToString And DT2.Rows(X).Item("Num").ToString <= 2 Then
                                        Add_To_Ti(2, X, True)
                                    End If
                                    LastInv = DT2.Rows(X).Item("ACC_D_E.Number").ToString
                                Else
                                    If Check03.Checked = False Then
                                        If LastInv = DT2.Rows(X).Item("ACC_D_E.Number").ToString Then
                                            IsView = False
                                            IsInvoice = False
                                        Else
                                            IsView = True
                                            IsInvoice = False
                                        End If
                                        If LastInv <> DT2.Rows(X).Item("ACC_D_E.Number").ToString And DT2.Rows(X).Item("Num").ToString <= 2 Then
                                            Add_To_Ti(3, X, True)
                                        Else
                                            Add_To_Ti(1, X, True)
                                        End If
                                        LastInv = DT2.Rows(X).Item("ACC_D_E.Number").ToString
                                    End If
                                End If
                            End If
                        End If
                        Application.DoEvents()
                    Next
                    DT2.Clear()
                    TDataRc.Close()
                    ' Y counts the databases processed. The next name is read from the Constants
                    ' row of the current database, and an empty name ends the loop.
                    Y += 1
                    SDataBase = ""
                    If DatabaseType = DBType.SqlServer Then
                        OldGSQLCmd.CommandText = "SELECT * FROM [Constants]"
                        OldGDR = OldGSQLCmd.ExecuteReader
                        OldGDR.Read()
                        SDataBase = OldGDR("SDataBase")
                        OldGDR.Close()
                    ElseIf DatabaseType = DBType.Access Then
                        OldAccessCmd.CommandText = "SELECT * FROM [Constants]"
                        OldAccessDR = OldAccessCmd.ExecuteReader
                        OldAccessDR.Read()
                        SDataBase = OldAccessDR.Item("SDataBase")
                        OldAccessDR.Close()
                    ElseIf DatabaseType = DBType.MySQL Then
                        OldMySQLCmd.CommandText = "SELECT * FROM Constants"
                        OldMyDR = OldMySQLCmd.ExecuteReader
                        OldMyDR.Read()
                        SDataBase = OldMyDR("SDataBase")
                        OldMyDR.Close()
                    End If
                Else
                    ' When PassGo is false after OldGeneralConnection, the walk ends and Y is
                    ' lowered by one.
                    SDataBase = ""
                    Y -= 1
                End If
                ' All three older connections are closed every pass so OldGeneralConnection can
                ' open the next name.
                OldGSQLConnection.Close()
                OldAccessConnection.Close()
                OldMySQLConnection.Close()
            Loop
            ' Each database restarted CN at 1, so Number values repeat. They are rewritten as 1,
            ' 2, 3 and so on in Date and then Number order. Example: two databases of three rows
            ' each, numbered 1 to 3 twice, become 1 to 6 by date.
            If Y > 0 Then
                CN = 1
                Open_Rec(dbTemp, TDataRc, "Select * From [" & TTi1 & "] Order By [Date], [Number]")
                Do While Not TDataRc.EOF
                    TDataRc.Fields("Number").Value = CN
                    TDataRc.Update()
                    TDataRc.MoveNext()
                    Application.DoEvents()
                    CN += 1
                Loop
                TDataRc.Close()
            End If
        End If
        dbTemp.Close()
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Fills the two document-type lists that MoveAC turns into NoInv exclusions. List2 always
    ''' receives all seven types, checked only where the matching permission check passes. List1
    ''' receives only the permitted types, all checked. By default, no permitted type is excluded,
    ''' and every type without permission is excluded through its unchecked List2 entry.
    ''' </summary>
    Private Sub Add_List1()
        On Error Resume Next
        List1.Items.Clear()
        List2.Items.Clear()
        ' The first two types are permitted when either Users_CheckL(31) or Users_CheckL(21)
        ' passes.
        If Users_CheckL(31) Or Users_CheckL(21) Then
            List1.Items.Add("إيصال قبض", True)
            List1.Items.Add("إيصال دفع", True)
            List2.Items.Add("إيصال قبض", True)
            List2.Items.Add("إيصال دفع", True)
        Else
            List2.Items.Add("إيصال قبض", False)
            List2.Items.Add("إيصال دفع", False)
        End If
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
        ' This type's permission uses Users_EmpChk(31) instead of a Users_CheckL check.
        If Users_EmpChk(31) Then
            List1.Items.Add("مر.إخراج", True)
            List2.Items.Add("مر.إخراج", True)
        Else
            List2.Items.Add("مر.إخراج", False)
        End If
        If Users_CheckL(101) Then
            List1.Items.Add("نقاط البيع", True)
            List2.Items.Add("نقاط البيع", True)
        Else
            List2.Items.Add("نقاط البيع", False)
        End If
        ' The first entry of each list is selected after filling.
        List1.SelectedIndex = 0
        List2.SelectedIndex = 0
    End Sub
    ''' <summary>
    ''' The date range and lists are set before SCode is assigned, because assigning SCode.Text
    ''' raises SCode_TextChanged. That handler looks up the account and can replace SMoney.Text with
    ''' the account's currency.
    ''' </summary>
    Private Sub FrmIAA2_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Read_Text(SalesMan, "Stock_F", "SalesMan")
        Get_Dates(FDate.Value, TDate.Value, "ACC_E")
        Add_List1()
        Read_Money(SMoney, LRMoney, LSolM)
        ' The extra SMoney entry is added together with an empty RMoney and a SolM of 1 at the
        ' same index in the hidden lists. Choosing it therefore keeps the index mapping aligned
        ' and sets SolM to 1.
        SMoney.Items.Add("مختلفة")
        LRMoney.Items.Add("")
        LSolM.Items.Add("1")
        SMoney.Text = "مختلفة"
        SName.Text = ""
        NumCode = 0
        SCode.Text = tCode
    End Sub
    ''' <summary>
    ''' Runs MoveAC first, then copies the account, currency, dates, filter texts and check boxes
    ''' into shared variables and the Checks array before opening FrmINA2. The form opens modeless
    ''' when Users_Check(10) is true and modal otherwise. NForm is created before MoveAC but shown
    ''' only after the temp table is filled.
    ''' </summary>
    Private Sub CmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdOk.Click
        Dim NForm As New FrmINA2
        MoveAC()
        Me.Text = "حركة زبون محدد ..."
        tCode = SCode.Text
        tName = SName.Text
        ' The currency text goes into tCodeR, the salesman filter into tColor and the Pay filter
        ' into tMensure.
        tCodeR = SMoney.Text
        T_NumRec = NumCode
        F_Date = FDate.Value
        T_Date = TDate.Value
        tColor = SalesMan.Text
        tMensure = Pay.Text
        Checks(1) = Check01.Checked
        Checks(2) = Check02.Checked
        Checks(3) = Check03.Checked
        Checks(4) = Check04.Checked
        Checks(5) = Check05.Checked
        Checks(6) = Check06.Checked
        Checks(7) = Check07.Checked
        Checks(8) = Check08.Checked
        Checks(9) = Check09.Checked
        Checks(11) = Check11.Checked
        Checks(12) = Check12.Checked
        Checks(13) = Check13.Checked
        Checks(14) = Check14.Checked
        Checks(16) = Check16.Checked
        Checks(19) = Check19.Checked
        Checks(20) = Check20.Checked
        Checks(21) = Check21.Checked
        If Users_Check(10) Then
            NForm.Show(Me)
        Else
            NForm.ShowDialog(Me)
        End If
    End Sub
    Private Sub CmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCancel.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Resolves the typed code against ACC_A rows with Mos = 1, plus the SSP(14) condition. A match
    ''' fills the name, NumCode, the account's currency (also into tMoney) and DDT, and enables
    ''' CmdOk. No match or an empty code clears the name, zeroes NumCode and disables CmdOk.
    ''' </summary>
    Private Sub SCode_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SCode.TextChanged
        On Error Resume Next
        If SCode.Text <> "" Then
            Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & SqlText(SCode.Text) & "' And [Mos] = 1" & SSP(14), "ACC_A", DS)
            If DS.Tables("ACC_A").Rows.Count > 0 Then
                SName.Text = DS.Tables("ACC_A").Rows(0).Item("Name").ToString
                NumCode = Val(DS.Tables("ACC_A").Rows(0).Item("Number").ToString)
                tMoney = DS.Tables("ACC_A").Rows(0).Item("Money").ToString
                DDT = DS.Tables("ACC_A").Rows(0).Item("Date").ToString
                SMoney.Text = DS.Tables("ACC_A").Rows(0).Item("Money").ToString
                CmdOk.Enabled = True
            Else
                SName.Text = ""
                NumCode = 0
                CmdOk.Enabled = False
            End If
            ' The table is cleared so the next lookup starts empty.
            DS.Tables("ACC_A").Clear()
        Else
            SName.Text = ""
            NumCode = 0
            CmdOk.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Resolves the customer filter code the same way, but only the displayed name is set. MoveAC
    ''' filters on the code text itself.
    ''' </summary>
    Private Sub CCode_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CCode.TextChanged
        On Error Resume Next
        If CCode.Text <> "" Then
            Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & SqlText(CCode.Text) & "' And [Mos] = 1" & SSP(14), "ACC_A", DS)
            If DS.Tables("ACC_A").Rows.Count > 0 Then
                Customer.Text = DS.Tables("ACC_A").Rows(0).Item("Name").ToString
            Else
                Customer.Text = ""
            End If
            DS.Tables("ACC_A").Clear()
        Else
            Customer.Text = ""
        End If
    End Sub

    Private Sub SCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SCode.KeyDown
        On Error Resume Next
        ' F4 opens FrmALA2 seeded through tCode and tName, but only when Users_EmpChk(11) passes.
        If e.KeyCode = Keys.F4 And Users_EmpChk(11) Then
            Dim NForm As New FrmALA2
            tCode = SCode.Text
            tName = SName.Text
            Dim Result As Integer = NForm.ShowDialog(Me)
            ' On Cancel or Yes, the second column of the grid's current row becomes the code. That
            ' assignment raises SCode_TextChanged and resolves the account.
            If Result = Windows.Forms.DialogResult.Cancel Or Result = Windows.Forms.DialogResult.Yes Then
                SCode.Text = NForm.DG.Item(1, NForm.DG.CurrentRow.Index).Value
            End If
        End If
    End Sub
    Private Sub CCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CCode.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.F4 And Users_EmpChk(11) Then
            Dim NForm As New FrmALA2
            tCode = CCode.Text
            tName = Customer.Text
            Dim Result As Integer = NForm.ShowDialog(Me)
            ' Same picker as for SCode. Setting CCode.Text raises CCode_TextChanged to show the
            ' customer name.
            If Result = Windows.Forms.DialogResult.Cancel Or Result = Windows.Forms.DialogResult.Yes Then
                CCode.Text = NForm.DG.Item(1, NForm.DG.CurrentRow.Index).Value
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies the combo's index into the hidden lists to pick up the matching SolM and RMoney
    ''' texts. Example: choosing the third currency sets SolM to the third entry of LSolM.
    ''' </summary>
    Private Sub SMoney_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SMoney.SelectedIndexChanged
        LRMoney.SelectedIndex = SMoney.SelectedIndex
        LSolM.SelectedIndex = SMoney.SelectedIndex
        SolM.Text = LSolM.Text
        RMoney.Text = LRMoney.Text
    End Sub

    Private Sub SolM_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SolM.TextChanged
        ' SolM is set back to 1 whenever it reads as 0, which includes non-numeric text. R1
        ' divides by SolM when Users_Check(33) is true.
        If Val(SolM.Text) = 0 Then SolM.Text = 1
    End Sub

    Private Sub Check02_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Check02.CheckedChanged
        ' Turning Check02 on also turns Check03 on, so item lines start beside the headers.
        ' Turning it off clears Check03 as well.
        Check03.Checked = Check02.Checked
    End Sub

    Private Sub Check16_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Check16.CheckedChanged
        ' FDate is hidden while Check16 is on because MoveAC replaces it with DDT.
        FDate.Visible = Not Check16.Checked
    End Sub
    Private Sub List1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles List1.MouseDown
        ' A Shift left click passes List1 to Change_CheckedListBox and keeps the list it returns.
        MyBase.OnMouseDown(e)
        If e.Button = MouseButtons.Left Then
            If (Control.ModifierKeys And Keys.Shift) <> 0 Then
                List1 = Change_CheckedListBox(List1)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Escapes text for use inside SQL string literals by doubling single quotes, after first
    ''' doubling backslashes for MySQL. Example: it's becomes it''s, and under MySQL a\b becomes
    ''' a\\b.
    ''' </summary>
    Private Function SqlText(ByVal Value As String) As String
        If DatabaseType = DBType.MySQL Then Value = Replace(Value, "\", "\\")
        Return Replace(Value, "'", "''")
    End Function
End Class
